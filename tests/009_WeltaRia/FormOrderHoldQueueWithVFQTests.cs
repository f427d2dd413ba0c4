/*
 * Builds a throwaway application folder with an encrypted configuration and an empty IP
 * configuration, then gives the application object a mocked remote SQL data access whose quote
 * search returns one held quote. The order hold queue window is shown and driven through its
 * buttons, which are found by their captions. Release Hold is checked against the mock's recorded
 * calls, and Open is checked through the form's DialogResult and SelectedQuote.
 */
using System;
using System.IO;
using System.Windows.Forms;
using Moq;
using Xunit;
using WeltaRia.ClientApplication;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.AdvancedSearch;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.IDataAccess;
using ZALDETIA.User;

namespace Suite.Tests
{
    public class FormOrderHoldQueueWithVFQTests
    {
        // The order hold queue lists the held quotes the server search returns; Release Hold clears the selected
        // quote's hold, Open closes with OK and the quote to open.
        [Fact]
        public void Queue_ListsHeldQuotes_ReleasesAHold_AndOpensTheSelectedQuote()
        {
            // Each run gets its own folder: the "N" format gives 32 hex digits with no hyphens.
            string dir = Path.Combine(Path.GetTempPath(), "ohq-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            new Encryption().Encrypt("<CONFIGURATION><config RemoteServer1=\"http://127.0.0.1:1/\"/></CONFIGURATION>", Path.Combine(dir, "Paradigm.config.enc"));
            File.WriteAllText(Path.Combine(dir, "paradigmIP.config"), "<CONFIGURATION/>");
            var user = new clsUser { UserID = Guid.NewGuid() };
            var app = new clsApplicationObject(new ApplicationObjectCreationParams
                { AppPath = dir, AppConfig = new clsApplicationConfiguration(dir), SkipLocalDataAccessInitialization = true, User = user });
            Guid held = Guid.NewGuid();
            var data = new Mock<ARemoteDataAccessSQL>();
            // The mock returns the list only when the search carries this user's ID and exactly
            // one SQL parameter.
            data.Setup(d => d.SearchForQuote(It.Is<SqlSearchParameters>(p => p.UserID == user.UserID && p.SqlParameters.Count == 1)))
                .Returns(new QuoteSearchResultList { new QuoteSearchResult { QuotationID = held, QuoteNumber = "Q-7" } });
            app.RemoteDataAccessSQL = data.Object;

            using (var form = new FormOrderHoldQueueWithVFQ(null, app, null))
            {
                form.Show();
                Button open = null, release = null;
                // The search covers only the form's direct children and their children, so a
                // button nested deeper stays null and the click below throws.
                foreach (Control c in form.Controls)
                    foreach (Control b in c.Controls)
                    {
                        if (b.Text == "Open") open = (Button)b;
                        if (b.Text == "Release Hold") release = (Button)b;
                    }
                release.PerformClick();
                // Verify throws unless ClearOrderHoldForOrder was called with the held quote, the
                // user's ID and true.
                data.Verify(d => d.ClearOrderHoldForOrder(held, user.UserID, true));
                open.PerformClick();
                Assert.Equal(DialogResult.OK, form.DialogResult);
                Assert.Equal(held, form.SelectedQuote);
            }
        }
    }
}
