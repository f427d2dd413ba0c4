using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml;
using DorroTo.PropControl;
using Xunit;
using ZALDETIA.ApplicationObject;
using ZALDETIA.ApplicationPrefs;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.AdvancedSearch;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.GeneralUI;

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

        // Search > Find quote as the project list opens it for a dealer, on the local data holding two quotes (Q-1001,
        // open, made on 5 March 2020, Q-1002, ordered, on 10 June 2021): the test works its criteria (the search's property control) and
        // clicks Find.
        static ListViewItem[] FindQuote(Action<QuoteSearch, PropControl, List<Field>> criteria)
        {
            string dir = Path.Combine(Path.GetTempPath(), "qs-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            Guid userID = Guid.NewGuid(), clientID = Guid.NewGuid();
            clsApplicationObject app = ProjectTreeAndQuoteTests.CreateApp(dir, userID);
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
            foreach (var quote in new[] { Tuple.Create("Q-1001", new DateTime(2020, 3, 5), QuoteStatus.None), Tuple.Create("Q-1002", new DateTime(2021, 6, 10), QuoteStatus.Ordered) })
                Assert.True(sqo.SaveQuote(new clsQuotation(tag) { QuoteNumber = quote.Item1, QuotationName = "Kitchen " + quote.Item1, ProjectName = "Smith", ClientID = clientID, CreationDate = quote.Item2, Status = quote.Item3 }, true, true));

            using (var form = new FormQuoteSearch(app.DataAccess, app, false, true, true, true, false, false, false))
            {
                form.Show();
                QuoteSearch search = form.Controls.Find("ctlQuoteSearch", true).OfType<QuoteSearch>().Single();
                criteria(search, search.GetQuoteOptionsControl(), search.GetAdvancedSearch().SearchObject.FieldsList);
                search.FindButton.PerformClick();
                ListViewItem[] found = search.Controls.Find("listView1", true).OfType<ListView>().Single().Items.Cast<ListViewItem>().ToArray();
                Directory.Delete(dir, true);
                return found;
            }
        }

        static Guid Row(List<Field> fields, string name)
        {
            return fields.Single(f => f.FieldName == name).ID;
        }

        // The quote number typed into the criteria (a general text row) finds that quote and no other.
        [Fact]
        public void FindQuote_ANumberTypedIntoTheCriteria_FindsThatQuote()
        {
            ListViewItem found = Assert.Single(FindQuote((search, criteria, fields) =>
            {
                Assert.True(criteria.SelectControl(Row(fields, "QuoteNumber")));
                Assert.True(criteria.ActiveComboBox.Visible);
                criteria.ActiveComboBox.Text = "Q-1001";
            }));
            Assert.Contains("Q-1001", found.SubItems.Cast<ListViewItem.ListViewSubItem>().Select(i => i.Text));
        }

        // New search empties the criteria and keeps their rows: a number typed after it still finds its quote.
        [Fact]
        public void FindQuote_AfterANewSearch_TheCriteriaCanBeFilledAgain()
        {
            ListViewItem found = Assert.Single(FindQuote((search, criteria, fields) =>
            {
                search.Controls.Find("butNew", true).OfType<Button>().Single().PerformClick();
                Assert.True(criteria.SelectControl(Row(fields, "QuoteNumber")));
                criteria.ActiveComboBox.Text = "Q-1001";
            }));
            Assert.Contains("Q-1001", found.SubItems.Cast<ListViewItem.ListViewSubItem>().Select(i => i.Text));
        }

        // The status row's "Active" entry stands for the open quote (None): it finds the open quote and not the ordered one.
        [Fact]
        public void FindQuote_TheActiveStatus_FindsTheOpenQuoteAndNotTheOrderedOne()
        {
            ListViewItem found = Assert.Single(FindQuote((search, criteria, fields) =>
            {
                Assert.True(criteria.SelectControl(Row(fields, "Status")));
                criteria.ActiveComboBox.Text = CommonLibraryResources.Strings.ActiveQuoteStatusName;
            }));
            Assert.Contains("Q-1001", found.SubItems.Cast<ListViewItem.ListViewSubItem>().Select(i => i.Text));
        }

        // The creation date row (a date row of the criteria) takes a range from its two date pickers, and the search
        // finds the quote made within it and not the other.
        [Fact]
        public void FindQuote_ACreationDateRangeChosenInTheCriteria_FindsTheQuotesMadeWithinIt()
        {
            ListViewItem found = Assert.Single(FindQuote((search, criteria, fields) =>
            {
                Assert.True(criteria.SelectControl(Row(fields, "CreationDate")));
                DateTimePicker[] range = criteria.Controls.OfType<DateTimePicker>().ToArray();
                Assert.All(range, picker => Assert.True(picker.Visible));
                range[0].Checked = range[1].Checked = true;
                range[0].Value = new DateTime(2020, 3, 1);
                range[1].Value = new DateTime(2020, 3, 31);
            }));
            Assert.Contains("Q-1001", found.SubItems.Cast<ListViewItem.ListViewSubItem>().Select(i => i.Text));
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
