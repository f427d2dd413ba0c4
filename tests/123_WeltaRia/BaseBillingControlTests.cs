using System.IO;
using System.Xml;
using WeltaRia;
using Xunit;

namespace Suite.Tests
{
    public class BaseBillingControlTests
    {
        // The billing address copied into the header (as from the shipping tab) marks the quote dirty once and is what the quote header XML saves.
        [Fact]
        public void CopiedAddressIsWrittenToTheBillingXml()
        {
            var control = new baseBillingControl();
            int dirty = 0;
            control.QuoteSetDirty += () => dirty++; // as BaseQuoteHeader wires it
            control.populateBillingControl(new TempAddressObject { Name = "Acme Glass", Address1 = "1 Main St", City = "Springfield", Zip = "12345" });
            Assert.Equal(1, dirty);
            var sw = new StringWriter();
            using (var w = XmlWriter.Create(sw)) control.GenerateBillingXML(w);
            var doc = new XmlDocument();
            doc.LoadXml(sw.ToString());
            Assert.Equal("Acme Glass", doc.SelectSingleNode("/BillingAddress/name/@Value").Value);
            Assert.Equal("1 Main St", doc.SelectSingleNode("/BillingAddress/address1/@Value").Value);
            Assert.Equal("12345", doc.SelectSingleNode("/BillingAddress/zip/@Value").Value);
            Assert.Equal("False", doc.SelectSingleNode("/BillingAddress/ModifyAddress/@Value").Value);
        }
    }
}
