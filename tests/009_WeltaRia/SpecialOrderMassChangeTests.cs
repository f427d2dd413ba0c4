/*
 * Runs the special order mass change window end to end against a mocked remote data access. A
 * fresh temporary folder gets an encrypted configuration and a plain one before the configuration
 * object is built from it. The mock returns one special order line, its master and its quote, and
 * reports the quote lock as held. Clicking OK on the shown form must close it with OK and save the
 * master through AddSmartLineItemMaster, with the line's approval and completion flags still
 * false.
 */
using System;
using System.IO;
using System.Windows.Forms;
using Moq;
using Xunit;
using WeltaRia;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationConfiguration.CustomProcess;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.IDataAccess;
using ZALDETIA.User;

namespace Suite.Tests
{
    public class SpecialOrderMassChangeTests
    {
        // The special order list's Mass Change window, OK with the approval left unpicked: the selected line is saved
        // not approved and not complete.
        [Fact]
        public void MassChange_WithoutApproval_SavesTheLineNotApproved()
        {
            // A new Guid in the folder name keeps repeated or parallel runs from reading each
            // other's configuration files.
            string dir = Path.Combine(Path.GetTempPath(), "somc-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            // The configured remote server is a loopback address on port 1; the calls this test
            // checks go to the mock set on the application object below, not to that address.
            new Encryption().Encrypt("<CONFIGURATION><config RemoteServer1=\"http://127.0.0.1:1/\"/></CONFIGURATION>", Path.Combine(dir, "Paradigm.config.enc"));
            File.WriteAllText(Path.Combine(dir, "paradigmIP.config"), "<CONFIGURATION/>");
            // The user's ID is reused in the lock setup, so the mocked lock only matches calls
            // made for this user.
            var user = new clsUser { UserID = Guid.NewGuid() };
            // SkipLocalDataAccessInitialization is set so the remote mock is the data source the
            // test controls.
            var app = new clsApplicationObject(new ApplicationObjectCreationParams
                { AppPath = dir, AppConfig = new clsApplicationConfiguration(dir), SkipLocalDataAccessInitialization = true, User = user });
            // The line is added to its master before the mock is set up, because every setup below
            // matches on the IDs of these objects.
            var line = new clsLineItem { SpecialOrderUnit = true };
            var master = new clsLineItemMaster(0);
            master.LineItems.Add(line);
            var quote = new clsQuotation();
            // Declared only for the out parameter in the lock setup; Moq hands its value, false
            // here, back to the caller.
            bool newLock;
            var data = new Mock<ARemoteDataAccessSQL>();
            // A call with any other ID falls through to the loose mock's default and gets null.
            data.Setup(d => d.LoadLineItem(line.LineItemID, It.IsAny<QuoteRowSchemaVersions>())).Returns(line);
            data.Setup(d => d.LoadLineItemMaster(master.LineItemMasterID)).Returns(master);
            data.Setup(d => d.LoadQuote(quote.QuotationID)).Returns(quote);
            data.Setup(d => d.GetAllLineItemMasters(quote.QuotationID)).Returns(new LineItemMasterList());
            // Returning true reports the quote as locked for this user.
            data.Setup(d => d.LockQuoteOrContinueLock(quote.QuotationID, user.UserID, out newLock)).Returns(true);
            app.RemoteDataAccessSQL = data.Object;

            using (var form = new frmSpecialOrderMassChange())
            {
                Guid[] lines = { line.LineItemID }, masters = { master.LineItemMasterID }, quotes = { quote.QuotationID };
                form.Initialize(System.Drawing.SystemIcons.Application, app, ref lines, ref masters, ref quotes, new CustomProcessStep(), null, null);
                // Show makes the button visible; PerformClick only raises Click on a button that
                // can be selected.
                form.Show();
                ((Button)form.Controls.Find("btnOK", true)[0]).PerformClick();

                Assert.Equal(DialogResult.OK, form.DialogResult);
                // The save must carry this exact master, an empty Guid, false and two nulls; only
                // the hash version may be anything.
                data.Verify(d => d.AddSmartLineItemMaster(quote.QuotationID, master, Guid.Empty, false, null, null, It.IsAny<WeltaRia.WebCommon.QuoteHashCodeTypeVersion?>()));
                Assert.False(line.SpecialOrderApproval);
                Assert.False(line.SpecialOrderProcessComplete);
            }
        }
    }
}
