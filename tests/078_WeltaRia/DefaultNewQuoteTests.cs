using System;
using System.Collections;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using WeltaRia;
using Xunit;
using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationPrefs;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.GeneralUI;

namespace Suite.Tests
{
    // File > New > New quote (FormNewQuote with its default window, DefaultNewQuote) for a dealer with two active clients,
    // on the local database the application object makes in a new folder.
    public class DefaultNewQuoteTests
    {
        static clsApplicationObject CreateDealer(string dir, out Guid clientID)
        {
            clientID = Guid.Empty;
            Guid userID = Guid.NewGuid();
            clsApplicationObject app = ProjectTreeAndQuoteTests.CreateApp(dir, userID);
            app.User.ApplicationPreferences = new ZALDETIA.ApplicationPrefs.ApplicationPrefs(QuoteTabs.RequiredData, false, LineItemControlViews.Full, false, 0);
            foreach (string name in new[] { "Smith Windows", "Lakeside Homes" })
            {
                clientID = Guid.NewGuid();
                LocalDataAccessTests.AddClient(app.LocalDataAccess, clientID, name, (int)StatusTypes.Active);
                app.LocalDataAccess.InsertUsersToClientsRecord(userID, clientID);
            }
            return app;
        }

        static FormNewQuote ShowNewQuote(clsApplicationObject app, clsQuotation quote)
        {
            var form = new FormNewQuote(new ArrayList(), "", "", false, Guid.Empty, quote, false, app, new WeltaRia.ProgrammingPoints.ProgrammingPoints(), false, null);
            form.Show();
            return form;
        }

        static T Find<T>(Control parent, string name) where T : Control
        {
            return parent.Controls.Find(name, true).OfType<T>().Single();
        }

        // The client list's columns in the order the user dragged them into (a column's display index) are saved when the
        // window closes, and the next window of the session shows them in that order, each with its own data.
        [Fact]
        public void TheNextNewQuoteWindow_ShowsTheClientColumnsInTheOrderTheUserLeftThem()
        {
            string dir = Path.Combine(Path.GetTempPath(), "nq-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            clsApplicationObject app = CreateDealer(dir, out _);
            using (FormNewQuote first = ShowNewQuote(app, new clsQuotation()))
            {
                ListView clients = Find<ListView>(first, "listClients");
                clients.Columns[1].DisplayIndex = 0;   // Name dragged before Client Number
                Find<Button>(first, "BtnCancel").PerformClick();
            }
            using (FormNewQuote second = ShowNewQuote(app, new clsQuotation()))
            {
                ListView clients = Find<ListView>(second, "listClients");
                ColumnHeader[] shown = clients.Columns.Cast<ColumnHeader>().OrderBy(c => c.DisplayIndex).ToArray();
                Assert.Equal(new[] { "Name", "Client Number", "Address1" }, shown.Take(3).Select(c => c.Text));
                Assert.Equal(new[] { "Lakeside Homes", "Smith Windows" }, clients.Items.Cast<ListViewItem>().Select(i => i.SubItems[shown[0].Index].Text).OrderBy(n => n));
            }
            Directory.Delete(dir, true);
        }

        // The window's project Search: the project of the quote found and opened in the search comes back into the window
        // and to the new quote.
        [Fact]
        public void AProjectFoundAndOpenedInTheProjectSearch_FillsTheWindow()
        {
            string dir = Path.Combine(Path.GetTempPath(), "nq-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            clsApplicationObject app = CreateDealer(dir, out Guid clientID);
            // What the login's synchronisation leaves, without which the application is disabled and searches nothing.
            Assert.True(app.LocalDataAccess.AddUser(app.User));
            app.LocalDataAccess.UpdateUserLastServerLoginTime(app.User.UserID, DateTime.Now);
            app.LocalDataAccess.GetMID();
            app.LocalDataAccess.SaveServerTimeStamp(DateTime.Now);
            PersonalInfoTag tag;
            tag.gUserID = app.User.UserID;
            tag.gMachineID = app.User.MachineID;
            Assert.True(new SimpleQuoteOperations(app).SaveQuote(new clsQuotation(tag) { QuotationName = "Porch doors", ProjectName = "Harbor View", ClientID = clientID }, true, true));
            var quote = new clsQuotation();
            using (FormNewQuote window = ShowNewQuote(app, quote))
            {
                EventHandler search = null;
                search = (s, e) =>
                {
                    FormQuoteSearch found = Application.OpenForms.OfType<FormQuoteSearch>().SingleOrDefault();
                    if (found == null || !found.Visible) return;
                    Application.Idle -= search;
                    QuoteSearch list = Find<QuoteSearch>(found, "ctlQuoteSearch");
                    list.FindButton.PerformClick();
                    Find<ListView>(list, "listView1").Items[0].Selected = true;
                    Find<Button>(list, "butOpen").PerformClick();
                };
                Application.Idle += search;
                Find<Button>(window, "btnProjSearch").PerformClick();

                Assert.Equal("Harbor View", Find<ComboBox>(window, "comboProjectName").Text);
                Assert.Equal("Harbor View", quote.ProjectInfo.ProjectName);
            }
            Directory.Delete(dir, true);
        }
    }
}
