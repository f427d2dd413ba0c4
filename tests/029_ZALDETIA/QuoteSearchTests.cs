using System;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml;
using DorroTo.PropControl;
using Xunit;
using ZALDETIA.ApplicationConfiguration;
using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationPrefs;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.GeneralUI;
using ZALDETIA.User;

namespace Suite.Tests
{
    public class QuoteSearchTests
    {
        // The quote search screen builds its layout (search panel, result list) from its resources.
        [Fact]
        public void QuoteSearchControlBuildsItsLayout()
        {
            using (var search = new QuoteSearch())
            {
                Assert.NotEmpty(search.Controls);
            }
        }

        // Search > Find quote as the project list opens it for a dealer (on the local data): the quote number typed into its
        // criteria (a general text row of the search's property control) finds that quote and no other.
        [Fact]
        public void FindQuote_ANumberTypedIntoTheCriteria_FindsThatQuote()
        {
            string dir = Path.Combine(Path.GetTempPath(), "qs-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            new Encryption().Encrypt("<CONFIGURATION><config RemoteServer1=\"http://127.0.0.1:1/\"/></CONFIGURATION>", Path.Combine(dir, "Paradigm.config.enc"));
            File.WriteAllText(Path.Combine(dir, "paradigmIP.config"), "<CONFIGURATION/>");
            Guid userID = Guid.NewGuid(), clientID = Guid.NewGuid();
            var app = new clsApplicationObject(new ApplicationObjectCreationParams { AppPath = dir, AppConfig = new clsApplicationConfiguration(dir), User = new clsUser { UserID = userID } });
            app.LocalDataAccess.UserID = userID;
            app.DataAccess = app.LocalDataAccess;
            app.LocalDataAccess.InsertUsersToClientsRecord(userID, clientID);
            // What the login's synchronisation leaves (the user's last server login, the server's time stamp), without
            // which the application is disabled and searches nothing.
            Assert.True(app.LocalDataAccess.AddUser(app.User));
            app.LocalDataAccess.UpdateUserLastServerLoginTime(userID, DateTime.Now);
            app.LocalDataAccess.GetMID();
            app.LocalDataAccess.SaveServerTimeStamp(DateTime.Now);
            var sqo = new WeltaRia.SimpleQuoteOperations(app);
            PersonalInfoTag tag;
            tag.gUserID = userID;
            tag.gMachineID = app.User.MachineID;
            foreach (string number in new[] { "Q-1001", "Q-1002" })
                Assert.True(sqo.SaveQuote(new clsQuotation(tag) { QuoteNumber = number, QuotationName = "Kitchen " + number, ProjectName = "Smith", ClientID = clientID }, true, true));

            using (var form = new FormQuoteSearch(app.DataAccess, app, false, true, true, true, false, false, false))
            {
                form.Show();
                QuoteSearch search = form.Controls.Find("ctlQuoteSearch", true).OfType<QuoteSearch>().Single();
                PropControl criteria = search.GetQuoteOptionsControl();
                Guid numberRow = search.GetAdvancedSearch().SearchObject.FieldsList.Cast<ZALDETIA.CommonLibrary.AdvancedSearch.Field>().Single(f => f.FieldName == "QuoteNumber").ID;
                Assert.True(criteria.SelectControl(numberRow));
                Assert.True(criteria.ActiveComboBox.Visible);
                criteria.ActiveComboBox.Text = "Q-1001";
                search.FindButton.PerformClick();

                ListView results = search.Controls.Find("listView1", true).OfType<ListView>().Single();
                ListViewItem found = Assert.Single(results.Items.Cast<ListViewItem>());
                Assert.Contains("Q-1001", found.SubItems.Cast<ListViewItem.ListViewSubItem>().Select(i => i.Text));
            }
            Directory.Delete(dir, true);
        }

        // What the quote search form keeps for the user (where it was, maximized or not, the sort column and the
        // columns' order and widths) comes back from the user's saved preferences.
        [Fact]
        public void QuoteSearchFormSettingsSurviveTheUsersPreferences()
        {
            var prefs = new ApplicationPrefs(default(QuoteTabs), false, default(LineItemControlViews), false, 0);
            prefs.FormQuoteSearchCoordinates = new Rectangle(40, 30, 900, 600);
            prefs.FormQuoteSearchWindowState = FormWindowState.Maximized;
            prefs.FormQuoteSearchSortedColumnName = "Quote #";
            prefs.FormQuoteSearchSortedColumnOrder = SortOrder.Descending.ToString();
            prefs.QuoteSearchColumns.Add(new ApplicationPrefs.ColumnHeader { Text = "Quote #", Width = 120, DisplayIndex = 1 });

            var document = new XmlDocument();
            document.LoadXml(prefs.GetSerialization());
            var loaded = new ApplicationPrefs(default(QuoteTabs), false, default(LineItemControlViews), false, 0);
            loaded.LoadSerialization(document.DocumentElement);

            Assert.Equal(new Rectangle(40, 30, 900, 600), loaded.FormQuoteSearchCoordinates);
            Assert.Equal(FormWindowState.Maximized, loaded.FormQuoteSearchWindowState);
            Assert.Equal("Descending", loaded.FormQuoteSearchSortedColumnOrder);
            Assert.Equal(120, loaded.QuoteSearchColumns[0].Width);
            Assert.Equal(1, loaded.QuoteSearchColumns[0].DisplayIndex);
        }
    }
}
