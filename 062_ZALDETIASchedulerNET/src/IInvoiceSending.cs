using System.Collections.Generic;

namespace ZALDETIA.SchedulerNET
{
    /// <summary>
    /// A client's invoice sending plug-in (declared nowhere in the first commit; written from its implementations, 046's
    /// ElviVik and 267's MelleRix): the invoicing host creates the class a client names (InvoiceInfo's InvoiceEDIAssembly
    /// and InvoiceEDIClass) and hands it the invoices to send, the scheduler database's connection string and the
    /// client's InvoiceEDIPath, where the files are written.
    /// </summary>
    public interface IInvoiceSending
    {
        bool Run(List<string> InvoiceIDs, string ConnectionString, string Path);
    }
}
