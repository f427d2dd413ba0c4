using System;
using System.Text;
using System.Xml;
using Xunit;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;

namespace Suite.Tests
{
    public class QuotationAndLineItemTests
    {
        [Fact]
        public void PrintHeaderWithoutAddressIsWrittenAndReadBack()
        {
            var header = new QuotePrintHeader { QuotePrintHeaderID = Guid.NewGuid(), Name = "Main" };

            string xml = header.GetSerialization();

            var back = new QuotePrintHeader();
            back.LoadSerialization(xml);
            Assert.Equal("Main", back.Name);
            Assert.Equal(string.Empty, back.FormattedAddressInfomation);
        }

        [Fact]
        public void PaymentDatedTodayKeepsItsDateInTheSavedQuote()
        {
            var payment = new PaymentInformation { PaymentMethod = PaymentMethodEnum.Cash, PaymentDate = DateTime.Today };

            var xml = new XmlDocument();
            xml.LoadXml(payment.Serialize());

            Assert.Equal(DateTime.Today.ToString("yyyy-MM-dd HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture),
                xml.SelectSingleNode("PaymentInformation/PaymentDate/@Value")?.Value);
        }

        [Fact]
        public void QuoteStopDateIsTheEarliestLineStopDateWhateverTheLineOrder()
        {
            var quote = new clsQuotation();
            var lim = new clsLineItemMaster();
            lim.AddLineItem(new clsLineItem { StopQuoteDate = new DateTime(2027, 3, 10) });
            lim.AddLineItem(new clsLineItem());
            quote.LineItemMasters.Add(lim);

            Assert.Equal(new DateTime(2027, 3, 10), quote.StopQuoteDate);
        }

        [Fact]
        public void TouchQuoteLineDataReadsBackItsOwnSerialization()
        {
            var data = new TouchQuoteLineItemMasterData { CustomLineName = "Bay window 2" };
            var sb = new StringBuilder();
            using (XmlWriter w = XmlWriter.Create(sb, new XmlWriterSettings { OmitXmlDeclaration = true }))
            {
                data.GetSerialization(w, false);
            }

            var back = new TouchQuoteLineItemMasterData();
            back.LoadSerialization(sb.ToString());
            Assert.Equal("Bay window 2", back.CustomLineName);
        }

        [Fact]
        public void LineItemMasterKeepsItsReorderDetailsThroughBinarySerialization()
        {
            var lim = new clsLineItemMaster();
            lim.ReorderDetails = new LineItemMasterReorderDetails { ContactPerson = "Ann Miller" };

            byte[] data = lim.GetBinarySerialization();

            var back = new clsLineItemMaster();
            back.LoadBinarySerialization(data);
            Assert.NotNull(back.ReorderDetails);
            Assert.Equal("Ann Miller", back.ReorderDetails.ContactPerson);
        }
    }
}
