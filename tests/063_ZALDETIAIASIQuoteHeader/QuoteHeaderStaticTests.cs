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
    }
}
