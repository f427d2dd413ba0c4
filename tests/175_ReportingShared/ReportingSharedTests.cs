using System;
using System.Collections;
using System.Drawing.Printing;
using System.IO;
using System.Linq;
using DataDynamics.ActiveReports;
using DataDynamics.ActiveReports.DataSources;
using Xunit;
using StoredReport = ZALDETIA.CommonLibrary.ActiveReport;

namespace Suite.Tests
{
    public class ReportingSharedTests : IDisposable
    {
        private readonly string m_sFolder = Path.Combine(Path.GetTempPath(), "reporting-" + Guid.NewGuid().ToString("N"));

        public ReportingSharedTests()
        {
            Directory.CreateDirectory(m_sFolder);
        }

        public void Dispose()
        {
            Directory.Delete(m_sFolder, true);
        }

        private static string Layout(string subReportName)
        {
            return "<Report><Section Name=\"Detail\" Type=\"Detail\"><Control Type=\"TextBox\" Name=\"Title\" Text=\"Order\" />" +
                (subReportName == null ? "" : "<Control Type=\"SubReport\" Name=\"Sub\" ReportName=\"" + subReportName + "\" />") + "</Section></Report>";
        }

        // The data file's path as the scheduler passes it (Windows form; its folder takes the layouts' temporary file).
        private string DataPath { get { return m_sFolder + "\\orders.xml"; } }

        // A stored report's sub-report controls get the stored reports of their names, with the same data file, each
        // with its own record pattern, down through the sub-reports' own sub-reports; the temporary layout file goes.
        [Fact]
        public void SubReportsAreLoadedFromTheStoredReportsByName()
        {
            var report = new ActiveReport();
            report.LoadLayout(new MemoryStream(System.Text.Encoding.UTF8.GetBytes(Layout("Lines"))));
            var stored = new ArrayList
            {
                new StoredReport { Name = "Lines", Definition = Layout("Glass"), RecordSetPattern = "//Line" },
                new StoredReport { Name = "Glass", Definition = Layout(null), RecordSetPattern = "//Glass" },
                new StoredReport { Name = "Unused", Definition = "not a layout", RecordSetPattern = "//X" }
            };
            new ReportingShared.ReportingShared().LoadSubReports(DataPath, report, stored);

            SubReport lines = report.Sections[0].Controls.OfType<SubReport>().Single();
            Assert.Equal("//Line", ((XMLDataSource)lines.Report.DataSource).RecordsetPattern);
            Assert.Equal(DataPath, ((XMLDataSource)lines.Report.DataSource).FileURL);
            SubReport glass = lines.Report.Sections[0].Controls.OfType<SubReport>().Single();
            Assert.Equal("//Glass", ((XMLDataSource)glass.Report.DataSource).RecordsetPattern);
            Assert.False(File.Exists(Path.Combine(m_sFolder, "temp.rpx")));
        }

        // A report whose stored layout can't be read fails; in the background the error goes to the caller. (Printing
        // itself needs a printer, which this machine lacks.)
        [Fact]
        public void ABadLayoutFailsToTheBackgroundCaller()
        {
            Assert.Throws<System.Xml.XmlException>(() => new ReportingShared.ReportingShared().PrintReport(DataPath, "Orders", "<Report>", "//Order",
                new ArrayList(), new PrinterSettings(), true, "", ""));
        }
    }
}
