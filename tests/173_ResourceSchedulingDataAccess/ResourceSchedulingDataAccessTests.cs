/*
 * Checks that parsing a quote header's shipping address fills each ship field from its node's v
 * attribute. A field whose node is absent, the phone here, keeps its earlier value.
 */
using ResourceSchedulingClassLibrary;
using Xunit;

namespace Suite.Tests
{
    public class ResourceSchedulingDataAccessTests
    {
        [Fact]
        public void TheShipToAddressIsReadFromTheQuoteHeaderAndMissingNodesLeaveTheQuoteAsItWas()
        {
            // The phone is set beforehand and the XML has no phone node, so its value must survive
            // the parse.
            QuoteInformation quote = new QuoteInformation { ShipPhone = "555-0100" };

            ResourceSchedulingDataAccess.ResourceSchedulingDataAccess.ParseShippingFromQuoteHeader(
                "<QuoteHeader><Shipping><ShippingAddress><name v=\"Jane Doe\"/><address1 v=\"1 Main St\"/><city v=\"Springfield\"/><zip v=\"12345\"/></ShippingAddress></Shipping></QuoteHeader>", quote);

            Assert.Equal("Jane Doe", quote.ShipName);
            Assert.Equal("1 Main St", quote.ShipAddress1);
            Assert.Equal("Springfield", quote.ShipCity);
            Assert.Equal("12345", quote.ShipZip);
            Assert.Equal("555-0100", quote.ShipPhone);
        }
    }
}
