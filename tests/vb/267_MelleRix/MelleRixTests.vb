Imports System.IO
Imports System.Reflection
Imports Xunit
Imports ZALDETIA.SchedulerNET

' The MelleRix invoice sending plug-in as its host creates it: the assembly and class a client names (InvoiceInfo's
' InvoiceEDIAssembly, InvoiceEDIClass), cast to IInvoiceSending, run on the invoices to send.
Public Class MelleRixTests
    ' With nothing to send it opens no connection and writes no file; an invoice to send needs the scheduler database,
    ' and a database that can't be reached stops the run with its error.
    <Fact>
    Public Sub SendsOnlyWhatItIsGiven_AndStopsWhenTheDatabaseIsAway()
        Dim folder = Path.Combine(Path.GetTempPath(), "edi-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim invoice As New InvoiceInfo With {.InvoiceID = Guid.NewGuid(), .InvoiceEDIAssembly = "MelleRix", .InvoiceEDIClass = "MelleRix.MelleRix", .InvoiceEDIPath = folder}
        Dim sending = DirectCast(Assembly.Load(invoice.InvoiceEDIAssembly).CreateInstance(invoice.InvoiceEDIClass, True), IInvoiceSending)
        Const NoServer As String = "Data Source=localhost,1;Initial Catalog=Scheduler;Integrated Security=false;User ID=u;Password=p;Connect Timeout=2"

        Assert.True(sending.Run(New List(Of String)(), NoServer, invoice.InvoiceEDIPath))
        Assert.Empty(Directory.GetFiles(folder))
        Assert.ThrowsAny(Of Exception)(Function() sending.Run(New List(Of String) From {invoice.InvoiceID.ToString()}, NoServer, invoice.InvoiceEDIPath))
        Assert.Empty(Directory.GetFiles(folder))
        Directory.Delete(folder, True)
    End Sub
End Class
