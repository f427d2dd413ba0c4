using System.Drawing;
using System.Windows.Forms;
using System.Xml;
using Xunit;
using ZALDETIA.ApplicationPrefs;
using ZALDETIA.CommonLibrary;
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
