/*
 * Checks that the column widths of both the full and the lite line item views survive a round trip
 * through the preferences' XML serialization.
 */
using System.Xml;
using ZALDETIA.ApplicationPrefs;
using ZALDETIA.CommonLibrary;
using Xunit;

namespace Suite.Tests
{
    public class LineItemControlColumnsPrefsTests
    {
        [Fact]
        public void TheLineItemHeadersColumnWidthsAreKeptWithThePreferences()
        {
            ApplicationPrefs prefs = new ApplicationPrefs(QuoteTabs.LineItems, false, LineItemControlViews.Full, true, 200);
            prefs.LineItemControlColumnsFull.SetWidthForColumn(LineItemDisplayColumns.Description, 240);
            // Setting the same column again replaces its width, so the full view keeps one entry
            // at 260, which Assert.Single checks after loading.
            prefs.LineItemControlColumnsFull.SetWidthForColumn(LineItemDisplayColumns.Description, 260);
            prefs.LineItemControlColumnsLite.SetWidthForColumn(LineItemDisplayColumns.Price, 80);

            XmlDocument document = new XmlDocument();
            document.LoadXml(prefs.GetSerialization());
            // The loaded object is built with the same constructor arguments, so only the
            // serialized XML can account for the widths it ends up with.
            ApplicationPrefs loaded = new ApplicationPrefs(QuoteTabs.LineItems, false, LineItemControlViews.Full, true, 200);
            loaded.LoadSerialization(document.DocumentElement);

            Assert.Single(loaded.LineItemControlColumnsFull);
            Assert.Equal(260, loaded.LineItemControlColumnsFull[LineItemDisplayColumns.Description].Width);
            Assert.Equal(80, loaded.LineItemControlColumnsLite[LineItemDisplayColumns.Price].Width);
        }
    }
}
