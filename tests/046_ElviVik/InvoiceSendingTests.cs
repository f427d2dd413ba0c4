using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using Xunit;
using ZALDETIA.SchedulerNET;

namespace Suite.Tests
{
    // An invoice sending plug-in as its host creates it: the assembly and class a client names (InvoiceInfo's
    // InvoiceEDIAssembly, InvoiceEDIClass), cast to IInvoiceSending, run on the invoices to send.
    public class InvoiceSendingTests
    {
        private static IInvoiceSending Create(InvoiceInfo invoice)
        {
            return (IInvoiceSending)Assembly.Load(invoice.InvoiceEDIAssembly).CreateInstance(invoice.InvoiceEDIClass, true);
        }

        // With nothing to send it opens no connection and writes no file; an invoice to send needs the scheduler database,
        // and a database that can't be reached stops the run with its error.
        [Fact]
        public void ElviVikSendsOnlyWhatItIsGivenAndStopsWhenTheDatabaseIsAway()
        {
            string folder = Path.Combine(Path.GetTempPath(), "edi-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(folder);
            InvoiceInfo invoice = new InvoiceInfo { InvoiceID = Guid.NewGuid(), InvoiceEDIAssembly = "ElviVik", InvoiceEDIClass = "ElviVik.ElviVik", InvoiceEDIPath = folder };
            IInvoiceSending sending = Create(invoice);
            const string NoServer = "Data Source=localhost,1;Initial Catalog=Scheduler;Integrated Security=false;User ID=u;Password=p;Connect Timeout=2";

            Assert.True(sending.Run(new List<string>(), NoServer, invoice.InvoiceEDIPath));
            Assert.Empty(Directory.GetFiles(folder));
            Assert.ThrowsAny<Exception>(() => sending.Run(new List<string> { invoice.InvoiceID.ToString() }, NoServer, invoice.InvoiceEDIPath));
            Assert.Empty(Directory.GetFiles(folder));
            Directory.Delete(folder, true);
        }
    }
}
