/*
 * Shows a GeneralPricingPreferencesControl on a form for a contractor quote. The user has the
 * CPCUser right and displays markup as gross margin. The test reads the amount and percentage
 * boxes. The preferences hold different margin and CPC values, so the boxes reveal which pair the
 * control chose. The application object comes from a temporary folder with an encrypted
 * configuration and no local data access, and the folder is deleted afterwards.
 */
using System;
using System.IO;
using System.Windows.Forms;
using Xunit;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Preferences;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.QuotePreferences;
using ZALDETIA.User;

namespace Suite.Tests
{
    public class GeneralPricingPreferencesControlTests
    {
        // The pricing preferences of a contractor quote, for a user with the CPCUser right, show one pair of values: the
        // margin's amount and the margin's percentage, not the margin's amount beside the CPC percentage.
        [Fact]
        public void ACpcUserSeesTheMarginsAmountAndPercentageOfAContractorQuoteTogether()
        {
            string dir = Path.Combine(Path.GetTempPath(), "gp-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            try
            {
                // The encrypted configuration points RemoteServer1 at port 1 on the local host.
                new Encryption().Encrypt("<CONFIGURATION><config RemoteServer1=\"http://127.0.0.1:1/\"/></CONFIGURATION>", Path.Combine(dir, "Paradigm.config.enc"));
                File.WriteAllText(Path.Combine(dir, "paradigmIP.config"), "<CONFIGURATION/>");
                var user = new clsUser { UserName = "ann", SecurityXML = "<Security><CPCUser value='true'/></Security>", MarkupDisplayType = MarkupDisplayTypes.GrossMargin };
                var app = new clsApplicationObject(new ApplicationObjectCreationParams
                    { AppPath = dir, AppConfig = new clsApplicationConfiguration(dir), SkipLocalDataAccessInitialization = true, User = user });
                var quote = new clsQuotation { QuotationID = Guid.NewGuid(), QuoteType = QuoteTypes.Contractor };
                // Margin 5 and 0.2 stand against CPC 9 and 0.3, so a box showing 9 or 30 would
                // mean a CPC value was used.
                var preferences = new QuotingPreferences { MarginAmt = 5, MarginPct = 0.2f, CPCMarkupAmt = 9, CPCMarkupPct = 0.3f };

                using (var form = new Form())
                using (var control = new GeneralPricingPreferencesControl())
                {
                    form.Controls.Add(control);
                    form.Show();
                    // Initialize runs only after the form is shown.
                    control.Initialize(app, PreferenceTypes.Global, quote, preferences, null, Guid.Empty);

                    Assert.Equal("5", ((TextBox)control.Controls.Find("txtMarkupAmt", true)[0]).Text);
                    // The margin's fraction 0.2 shows as 20, where CPC's 0.3 would have shown as
                    // 30.
                    Assert.Equal("20", ((TextBox)control.Controls.Find("txtMarkupPct", true)[0]).Text);
                }
            }
            finally
            {
                Directory.Delete(dir, true);
            }
        }
    }
}
