/*
 * Opens a PricingWorksheetControl on a quote built by hand and reads its text boxes by name.
 * OpenWorksheet gives each run a temporary application folder with an encrypted configuration. It
 * builds an application object without local data access, for a user allowed the custom worksheet.
 * It then shows the control on a form and passes it to the check, after which everything is
 * disposed and the folder deleted.
 */
using System;
using System.IO;
using System.Windows.Forms;
using DorroTo.LineItemControl;
using Moq;
using WeltaRia.ProgrammingPoints;
using Xunit;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.User;

namespace Suite.Tests
{
    public class PricingWorksheetQuoteValuesTests
    {
        // The quote window's pricing worksheet opens on the quote's values: a quote of one line shows that line's freight
        // and markup.
        [Fact]
        public void AQuoteOfOneLineShowsThatLinesValues()
        {
            var quote = new clsQuotation { QuotationID = Guid.NewGuid() };
            var lim = new clsLineItemMaster(0);
            // One line with a freight charge of 40 and a markup stored as the fraction 0.25.
            lim.LineItems.Add(new clsLineItem { FreightCharge = 40, MarkupPct = 0.25 });
            quote.LineItemMasters.Add(lim);

            OpenWorksheet(quote, worksheet =>
            {
                Assert.Equal("40", Box(worksheet, "txtFreightAmt").Text);
                // The fraction 0.25 shows as 25, a percentage.
                Assert.Equal("25", Box(worksheet, "txtMarkupPct").Text);
            });
        }

        // A discount quote without lines shows its pricing preferences; the multiplier is 1 less the discount, so no
        // discount shows a multiplier of 1.
        [Fact]
        public void ADiscountQuoteWithoutLinesShowsTheMultiplierOfItsPreferences()
        {
            var quote = new clsQuotation { QuotationID = Guid.NewGuid(), MarkupType = MarkupTypes.Discount };

            // With no discount, 1 - 0 gives a multiplier of 1.
            OpenWorksheet(quote, worksheet => Assert.Equal("1", Box(worksheet, "txtGMPctOrMultiplier").Text));
        }

        private static void OpenWorksheet(clsQuotation quote, Action<PricingWorksheetControl> check)
        {
            string dir = Path.Combine(Path.GetTempPath(), "pw-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            try
            {
                // The configuration is written encrypted, with RemoteServer1 set to port 1 on the
                // local host.
                new Encryption().Encrypt("<CONFIGURATION><config RemoteServer1=\"http://127.0.0.1:1/\"/></CONFIGURATION>", Path.Combine(dir, "Paradigm.config.enc"));
                File.WriteAllText(Path.Combine(dir, "paradigmIP.config"), "<CONFIGURATION/>");
                var app = new clsApplicationObject(new ApplicationObjectCreationParams
                {
                    AppPath = dir, AppConfig = new clsApplicationConfiguration(dir), SkipLocalDataAccessInitialization = true,
                    User = new clsUser { UserName = "ann", SecurityXML = "<Security><ShowCustomPricingWorksheet value='true'/></Security>" }
                });
                using (var form = new Form())
                using (var worksheet = new PricingWorksheetControl())
                {
                    // The form is shown before Initialize, so the control has been created when
                    // its boxes are filled.
                    form.Controls.Add(worksheet);
                    form.Show();
                    // CallBase makes the mock run AProgrammingPoints' own members for everything
                    // not set up.
                    worksheet.Initialize(quote, app, new Mock<AProgrammingPoints> { CallBase = true }.Object, true, false, false);
                    check(worksheet);
                }
            }
            finally
            {
                Directory.Delete(dir, true);
            }
        }

        private static TextBox Box(Control worksheet, string name)
        {
            // Find searches nested controls as well, and [0] throws if no control has that name.
            return (TextBox)worksheet.Controls.Find(name, true)[0];
        }
    }
}
