using System.Collections.Generic;

namespace ZALDETIA.SchedulerNET
{
    /// <summary>
    /// A client's invoice sending plug-in (implemented by 046's ElviVik and 267's MelleRix): the invoicing host creates
    /// the class a client names (InvoiceInfo's InvoiceEDIAssembly and InvoiceEDIClass) and hands it the invoices to
    /// send, the scheduler database's connection string and the client's InvoiceEDIPath, where the files are written.
    /// </summary>
    public interface IInvoiceSending
    {
        bool Run(List<string> InvoiceIDs, string ConnectionString, string Path);
    }
}
