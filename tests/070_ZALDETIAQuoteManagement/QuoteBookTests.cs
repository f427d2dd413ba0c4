using System;
using Xunit;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.QuoteManagement;

namespace Suite.Tests
{
    public class QuoteBookTests
    {
        // Booking starts from PrepareQuoteForBook: a quote whose header fails the submit requirements gives no quote
        // to book (the main window then lists the header errors); one that passes is booked with its header change
        // time stamped.
        [Fact]
        public void PrepareQuoteForBookRefusesAFailedHeaderAndStampsAPassedOne()
        {
            var booker = new QuoteBook(null);
            var quote = new clsQuotation();
            quote.LastQuoteHeaderChange = DateTime.MinValue;

            Assert.Null(booker.PrepareQuoteForBook(quote, false, null));
            Assert.Equal(DateTime.MinValue, quote.LastQuoteHeaderChange);

            DateTime before = DateTime.Now;
            Assert.Same(quote, booker.PrepareQuoteForBook(quote, true, null));
            Assert.True(quote.LastQuoteHeaderChange >= before);
        }
    }
}
