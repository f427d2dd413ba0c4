using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Runtime.Serialization;
using System.Xml.Linq;
using Xunit;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.DealerIntegration.Framework;

namespace Suite.Tests
{
    public class QuoteProcessorTests
    {
        private static readonly Assembly BaseCamp = Assembly.Load("WeltaRia.BaseCampDealerIntegration");

        private static object Configuration(string xml)
        {
            // As the processor reads BaseCampDealerIntegrationConfiguration.xml: line item options off, extra data fields on.
            return Activator.CreateInstance(BaseCamp.GetType("WeltaRia.BaseCampDealerIntegration.BaseCampDealerIntegrationConfiguration"),
                xml, false, true);
        }

        // The processor's mapping of the downloaded quote's lines (after its server calls) into the standard quote.
        private static StandardLineItemList MapLines(object configuration, bool twoStepUser, bool twoStepQuote, params clsLineItem[] lines)
        {
            Type processorType = BaseCamp.GetType("WeltaRia.BaseCampDealerIntegration.QuoteProcessor");
            object processor = FormatterServices.GetUninitializedObject(processorType);
            var appConfig = (clsApplicationConfiguration)FormatterServices.GetUninitializedObject(typeof(clsApplicationConfiguration));
            var output = new StandardLineItemList();
            object[] args = { output, lines, false, false, configuration, appConfig, null, true, 0m, 0m, new List<Guid>(), new Dictionary<Guid, StandardLineItem>(), twoStepUser, twoStepQuote };
            processorType.GetMethod("ProcessLineItems", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(processor, args);
            return output;
        }

        private static clsLineItem Line(string description, double dealer, double twoStep, double customer)
        {
            var line = new clsLineItem { Description = description, LineItemID = Guid.NewGuid(), DealerPrice = dealer, TwoStepPrice = twoStep, CustomerPrice = customer };
            line.ExtraFields = new ArrayList(new object[12]);
            return line;
        }

        // A downloaded quote's line, with its notes, extra fields, extra data and a child line, becomes a standard line in
        // the standard quote XML: the configured custom fields, the approved extra data fields only, the child line.
        [Fact]
        public void ADownloadedQuotesLinesAreWrittenAsTheStandardQuoteXml()
        {
            object configuration = Configuration("<BaseCamp><CustomFields><LineItemField2 /><LineItemNotes1 /><QuoteField1 /></CustomFields>" +
                "<LineItemExtraDataFields><Field>Color</Field></LineItemExtraDataFields></BaseCamp>");
            clsLineItem line = Line("Casement", 100, 80, 150);
            line.LINotes = "<notes><note1>Deliver to the back door</note1></notes>";
            line.ExtraFields[1] = "Oak";
            string nameValues = "<list><clsnamevalue><name Value=\"Color\" /><value Value=\"White\" /></clsnamevalue>" +
                "<clsnamevalue><name Value=\"Internal\" /><value Value=\"x\" /></clsnamevalue></list>";
            line.ExtraData = "<extradata><extrafields><![CDATA[" + nameValues + "]]></extrafields></extradata>";
            line.LineItems.Add(Line("Screen", 10, 8, 15));

            var quote = new StandardQuote { QuoteNumber = "Q-17" };
            quote.LineItemMasters.Add(new StandardLineItemMaster { LineNumber = 1 });
            quote.LineItemMasters[0].LineItems.AddRange(MapLines(configuration, false, false, line));

            XElement xml = XElement.Parse(quote.GetSerialization());
            Assert.Equal("Q-17", (string)xml.Element("QuoteNumber"));
            XElement lineXml = xml.Element("LineItemMasters").Element("StandardLineItemMaster").Element("LineItems").Element("StandardLineItem");
            Assert.Equal("Casement", (string)lineXml.Element("Description"));
            Assert.Equal(100, (double)lineXml.Element("DealerPrice"));
            var customFields = lineXml.Element("LineItemCustomFields").Elements().ToDictionary(f => (string)f.Element("FieldName"), f => (string)f.Element("Value"));
            Assert.Equal(new Dictionary<string, string> { { "LineItemField2", "Oak" }, { "LineItemNotes1", "Deliver to the back door" } }, customFields);
            XElement extraField = Assert.Single(lineXml.Element("LineItemExtraDataFields").Elements());
            Assert.Equal("Color", (string)extraField.Element("FieldName"));
            Assert.Equal("White", (string)extraField.Element("Value"));
            Assert.Equal("Screen", (string)lineXml.Element("ChildLineItems").Element("StandardLineItem").Element("Description"));
        }

        // A two-step user's dealer price is the two-step price; on a two-step quote a user without that security gets
        // the two-step price as the customer's.
        [Fact]
        public void TwoStepPricesStandInForTheDealersOrTheCustomers()
        {
            object configuration = Configuration(null);
            StandardLineItem asTwoStepUser = MapLines(configuration, true, false, Line("Door", 100, 80, 150)).Single();
            Assert.Equal(80, asTwoStepUser.DealerPrice);
            Assert.Equal(150, asTwoStepUser.CustomerPrice);
            StandardLineItem onTwoStepQuote = MapLines(configuration, false, true, Line("Door", 100, 80, 150)).Single();
            Assert.Equal(100, onTwoStepQuote.DealerPrice);
            Assert.Equal(80, onTwoStepQuote.CustomerPrice);
        }

        // A custom field's node name is its type and index; an unknown type or an index that is no number is skipped,
        // and line fields and notes are kept apart from the quote's.
        [Fact]
        public void CustomFieldNamesGiveTheirTypeAndIndex()
        {
            object configuration = Configuration("<BaseCamp><CustomFields><QuoteCustomTiny3 /><LineItemField12 /><Bogus4 /><QuoteField3a />" +
                "<ClientExtraField25 /></CustomFields></BaseCamp>");
            Func<string, string[]> fields = name => ((IEnumerable)configuration.GetType().GetField(name).GetValue(configuration)).Cast<object>()
                .Select(f => f.GetType().GetField("FieldType").GetValue(f) + ":" + f.GetType().GetField("Index").GetValue(f)).ToArray();
            Assert.Equal(new[] { "QuoteCustomTiny:3", "ClientExtraField:25" }, fields("QuoteCustomFields"));
            Assert.Equal(new[] { "LineItemField:12" }, fields("LineItemCustomFields"));
        }
    }
}
