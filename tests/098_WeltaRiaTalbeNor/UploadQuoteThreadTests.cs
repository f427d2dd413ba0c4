using System;
using Xunit;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.TalbeNor;

namespace Suite.Tests
{
    public class UploadQuoteThreadTests
    {
        // An order made while the server is away is queued in the local database (Form1's order, offline); the upload
        // thread fails to send it then and keeps it queued, and sends it once the server answers: the quote gets its
        // number and the pending order status, and leaves the queue.
        [Fact]
        public void OfflineOrder_IsSentByTheUploadThreadOnceTheServerAnswers()
        {
            using (var server = new DealerServer())
            {
                clsApplicationObject app = server.Installation("office");
                clsQuotation quote = DealerServer.SaveNewQuote(app, "Porch doors");
                app.LocalDataAccess.SetQuoteBackgroundProcess(quote.QuotationID, QueueBackgroundProcess.Order, app.User.UserID);
                var upload = new UploadQuoteThread(app, new WeltaRia.ProgrammingPoints.ProgrammingPoints(), true);

                Assert.False(upload.DoProcessQuote(quote.QuotationID, true));
                Assert.Equal(QueueBackgroundProcess.Order, BackgroundProcess(app, quote.QuotationID));

                server.Start();
                Assert.True(upload.DoProcessQuote(quote.QuotationID, true), string.Join(" ", upload.ErrorMessages));
                Assert.Equal(QueueBackgroundProcess.None, BackgroundProcess(app, quote.QuotationID));
                clsQuotation sent = app.LocalDataAccess.LoadQuote(quote.QuotationID, true, false);
                Assert.False(string.IsNullOrEmpty(sent.UserQuoteNumber));
                Assert.Equal(QuoteStatus.PendingOrder, sent.Status);
                upload.Dispose();
            }
        }

        // A manufacturer's quote goes to the server through the same single upload as a dealer's.
        [Fact]
        public void AManufacturersQuote_IsSentByTheSingleUploadThread()
        {
            using (var server = new DealerServer())
            {
                clsApplicationObject app = server.Installation("office");
                clsQuotation quote = DealerServer.SaveNewQuote(app, "Porch doors");
                app.User.Manufacturer = true;
                server.Start();
                var upload = new UploadQuoteThread(app, new WeltaRia.ProgrammingPoints.ProgrammingPoints(), true);

                Assert.True(upload.DoProcessQuote(quote.QuotationID, true), string.Join(" ", upload.ErrorMessages));
                Assert.False(string.IsNullOrEmpty(app.LocalDataAccess.LoadQuote(quote.QuotationID, true, false).UserQuoteNumber));
                upload.Dispose();
            }
        }

        private static QueueBackgroundProcess BackgroundProcess(clsApplicationObject app, Guid quoteID)
        {
            Guid process;
            int count;
            return app.LocalDataAccess.GetQuoteBackgroundProcess(quoteID, out process, out count);
        }
    }
}
