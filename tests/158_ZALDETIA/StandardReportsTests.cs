using System.IO;
using System.Linq;
using Xunit;
using ZALDETIA.ActiveReports;

namespace Suite.Tests
{
    public class StandardReportsTests
    {
        // The purchase order barcode label: the PO number is both the barcode and its readable text, the part's
        // fields print beside it, and the label's own margins override the layout's.
        [Fact]
        public void TheBarcodeLabelPrintsThePONumberTwiceWithThePartsFields()
        {
            string path = Path.GetTempFileName();
            using (ActiveReportWrapper label = ActiveReportStandardReports.GetBarcodeLabelReport("PO1042", "Sash lock", "12", "12/20/2026", "Acme", "Ordered"))
            {
                Assert.Equal(0.6f, label.PageSettings.TopMargin);
                Assert.Equal(0.2f, label.PageSettings.LeftMargin);

                label.RunReport(false);
                label.GetDocument().ExportTextToFile(path);
            }
            string[] lines = File.ReadAllLines(path);
            File.Delete(path);
            Assert.Equal(2, lines.Count(l => l == "PO1042"));
            Assert.Equal(new[] { "Sash lock", "12", "12/20/2026", "Acme", "Ordered" }, lines.Where(l => l != "PO1042"));
        }
    }
}
