/*
 * Builds a throwaway application folder under the temp path. It holds encrypted configuration
 * files, an application object and a custom process configuration read from that folder. With
 * these it initializes the read-only special order form for a line in Pricing status. It runs the
 * form's private Load handler by reflection and reads its private text boxes the same way. The
 * folder is deleted in the finally block even when an assertion fails.
 */
using System;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using Xunit;
using WeltaRia.SpecialOrder;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationConfiguration.CustomProcess;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Security;

namespace Suite.Tests
{
    public class BaseSpecialOrderReadOnlyTests
    {
        // The read-only special order view shows the line's special prices and the custom process step its status waits in.
        [Fact]
        public void ShowsTheLinesPricesAndItsCustomProcessStep()
        {
            // The "N" format gives 32 hex digits with no hyphens, so each run gets its own folder
            // name.
            string dir = Path.Combine(Path.GetTempPath(), "so-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            try
            {
                // Every configuration file is written before the objects that take dir are made.
                new Encryption().Encrypt("<CONFIGURATION><config RemoteServer1=\"http://127.0.0.1:1/\"/></CONFIGURATION>", Path.Combine(dir, "Paradigm.config.enc"));
                File.WriteAllText(Path.Combine(dir, "paradigmIP.config"), "<CONFIGURATION/>");
                // Two steps. The first waits in Pricing and moves to Approval. The line below is
                // in Pricing, so the form should show this step's Name, "Pricing review", not its
                // WaitingName.
                new Encryption().Encrypt("<CustomProcess><Steps>" +
                    "<Step Name=\"Pricing review\" EmailEvery=\"0\" WaitingStatus=\"" + (int)SpecialOrderStatus.Pricing + "\" TargetStatus=\"" + (int)SpecialOrderStatus.Approval + "\" WaitingName=\"Waiting on pricing\" FinalStep=\"false\"><Actions/><Users/></Step>" +
                    "<Step Name=\"Approval\" EmailEvery=\"0\" WaitingStatus=\"" + (int)SpecialOrderStatus.Approval + "\" TargetStatus=\"" + (int)SpecialOrderStatus.Finished + "\" WaitingName=\"Waiting on approval\" FinalStep=\"true\"><Actions/><Users/></Step>" +
                    "</Steps></CustomProcess>", Path.Combine(dir, "CustomProcess.config.enc"));
                var app = new clsApplicationObject(new ApplicationObjectCreationParams
                    { AppPath = dir, AppConfig = new clsApplicationConfiguration(dir), SkipLocalDataAccessInitialization = true });
                var cpc = new CustomProcessConfiguration(dir);

                var quote = new clsQuotation { QuotationID = Guid.NewGuid(), UserQuoteNumber = "2001" };
                var lim = new clsLineItemMaster();
                // ListPrice 125 is expected as "125" in textPrice, and DealerPrice 100 as "100" in
                // textDealerPrice.
                var line = new clsLineItem { Description = "Arched picture window", SpecialUnitPricingSet = true, ListPrice = 125, DealerPrice = 100 };
                line.specialOrderStatus = SpecialOrderStatus.Pricing;
                lim.LineItems.Add(line);

                using (var form = new BaseSpecialOrderReadOnly())
                {
                    form.Initialize(quote, line, ref lim, app, null, cpc);
                    // The handler is private, so it is invoked directly with the form as sender
                    // instead of showing the form.
                    typeof(BaseSpecialOrderReadOnly).GetMethod("BaseSpecialOrderReadOnly_Load", BindingFlags.NonPublic | BindingFlags.Instance)
                        .Invoke(form, new object[] { form, EventArgs.Empty });
                    Assert.Equal("Pricing review", Field(form, "textStatus").Text);
                    Assert.Equal("125", Field(form, "textPrice").Text);
                    Assert.Equal("100", Field(form, "textDealerPrice").Text);
                    Assert.Equal("Arched picture window", Field(form, "textDescription").Text);
                }
            }
            finally
            {
                Directory.Delete(dir, true);
            }
        }

        /// <summary>
        /// Reads a private field by name. GetField gives null for a name that does not exist, so a
        /// renamed control fails here with a NullReferenceException.
        /// </summary>
        private static TextBox Field(Form form, string name)
        {
            return (TextBox)typeof(BaseSpecialOrderReadOnly).GetField(name, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form);
        }
    }
}
