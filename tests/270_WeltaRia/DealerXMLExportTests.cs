using System;
using System.IO;
using System.Xml;
using Xunit;
using ZALDETIA.CommonLibrary.Quotation;

namespace Suite.Tests
{
    public class DealerXMLExportTests
    {
        // The dealer XML export: each field of the format file becomes an element named as the file says, holding the
        // quote property it names; a field not marked exportable says so, and one hidden from two-step users is empty
        // for them.
        [Fact]
        public void ExportWritesTheFormatsQuoteFieldsAsTheQuoteHoldsThem()
        {
            // The format file stands beside the export's assembly (the program's folder); the test takes it away again.
            string file = Path.GetDirectoryName(typeof(WeltaRia.DealerXMLExport).Assembly.Location) + "\\DealerXMLFormat.xml";
            var format = new WeltaRia.DealerXMLInput(null);
            format.QuoteFields.Add(new WeltaRia.XMLField { Name = "Name", Data = "QuotationName" });
            format.QuoteFields.Add(new WeltaRia.XMLField { Name = "Margin", Data = "MarginAmtPreference" });
            format.QuoteFields.Add(new WeltaRia.XMLField { Name = "Deposit", Data = "DepositRequired" });
            File.WriteAllText(file, format.CreateData());
            try
            {
                Assert.True(WeltaRia.DealerXMLExport.HaveInputXML());
                var quote = new clsQuotation { QuotationName = "Kitchen" };

                XmlDocument xml = new XmlDocument();
                xml.LoadXml(new WeltaRia.DealerXMLExport(null).ExportQuote(quote, false, true));
                Assert.Equal("Kitchen", xml.DocumentElement.SelectSingleNode("Name").InnerText);
                Assert.Equal("this field cannot be exported", xml.DocumentElement.SelectSingleNode("Margin").InnerText);
                Assert.Equal("", xml.DocumentElement.SelectSingleNode("Deposit").InnerText);
                Assert.NotNull(xml.DocumentElement.SelectSingleNode("LineItemMasters"));
            }
            finally
            {
                File.Delete(file);
            }
        }
    }
}
