using System;
using Xunit;
using ZALDETIA.CommonLibrary;
using ZALDETIA.PKTesting;

namespace Suite.Tests
{
    public class PKTestQuoteTests
    {
        // The quote a PK test hands the configurator (the run settings' brands, the test case editor's configuration, the
        // sizing grids, the quote import) carries the test's business and market segments and its attribute pricing in
        // the quote header's custom header.
        [Fact]
        public void APKTestsQuoteCarriesItsSegmentsInItsHeader()
        {
            var quote = CommonFunctions.GetQuote(new ZALDETIA.ApplicationObject.clsApplicationObject(true), Guid.Empty,
                new BusinessSegment { ID = 4, Code = "RES" }, "M7", true);

            var header = new System.Xml.XmlDocument();
            header.LoadXml(quote.QuoteHeader.QuoteHeaderXML);
            Assert.Equal("RES", header.SelectSingleNode("/QuoteHeaderXML/QuoteHeaderData/QuoteHeader/customcontrol/CustomQuoteHeader/BusinessSegment").InnerText);
            Assert.Equal("M7", header.SelectSingleNode("//CustomQuoteHeader/MarketSegment").InnerText);
            Assert.Equal("True", header.SelectSingleNode("//CustomQuoteHeader/AttributePricing").InnerText);
        }
    }
}
