using System.Windows.Forms;
using Xunit;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.IASIQuoteHeader;

namespace Suite.Tests
{
    public class QuoteHeaderStaticTests
    {
        // A configured header field is shown only on the quote types it names, and its label takes the configured name.
        [Fact]
        public void ConfiguredFieldShowsOnItsQuoteTypesUnderItsName()
        {
            var config = new BaseQuoteHeaderConfiguration("<QuoteHeader><PONumber><Visible>true</Visible><Name>PO No.</Name>" +
                "<VisibleForQuoteTypes>Return,Credit</VisibleForQuoteTypes></PONumber></QuoteHeader>");
            BaseQuoteHeaderField field = config.ConfigValues["PONumber"];

            Assert.True(QuoteHeaderStatic.GetControlVisibility(field, DealerClientType.Builder, StandardQuoteHeaderFieldVisibilityOptions.VisibleOnly, null, ChildQuoteTypes.Credit));
            Assert.False(QuoteHeaderStatic.GetControlVisibility(field, DealerClientType.Builder, StandardQuoteHeaderFieldVisibilityOptions.VisibleOnly, null, ChildQuoteTypes.Remake));

            var label = new Label { Text = "PO" };
            var box = new TextBox();
            QuoteHeaderStatic.SetFieldDisplay(field, label, box, null);
            Assert.Equal("PO No.", label.Text);
        }

        // A drop-down without a blank entry keeps a quote's missing value as a placeholder, and the next quote's value is
        // still found past it.
        [Fact]
        public void AMissingValueKeepsAPlaceholderAndTheNextValueIsStillFound()
        {
            var doc = new System.Xml.XmlDocument();
            doc.LoadXml("<Options><Option Name=\"Retail\" /><Option Name=\"Builder\" /></Options>");
            var options = new ComboBoxOptionList(doc.DocumentElement);
            var combo = new ComboBox();
            options.PopulateComboBox(combo, null, false);

            options.SetComboBoxOption(combo, null);
            Assert.Null(((ComboBoxOption)combo.SelectedItem).Name);

            options.SetComboBoxOption(combo, "Contract");
            Assert.Equal("Contract", ((ComboBoxOption)combo.SelectedItem).Name);
        }
    }
}
