/*
 * Checks what a display request leaves on disk for the out-of-process viewer. The call runs
 * against a fresh temporary folder and is expected to throw, and the files it wrote there before
 * throwing are then read back. The stored report list, the report name and the argument object go
 * in. AllReports.xml, ReportDefinition.xml and ReportViewerArgs.xml come out and are compared with
 * what was passed. The folder is removed in finally whether or not an assertion fails.
 */
using System;
using System.Drawing;
using System.IO;
using Xunit;
using ZALDETIA.CommonLibrary;
using ZALDETIA.Reporting;

namespace Suite.Tests
{
    public class ReportOutOfProcessLogicTests
    {
        // Showing a report hands the separate viewer process its job in files: the definition, the report with its
        // subreports (no other stored report), and the arguments; then it starts the viewer (missing here).
        [Fact]
        public void TheViewerGetsTheReportItsSubReportsAndItsArgumentsInFiles()
        {
            // A GUID in "N" format gives a folder name unique to this run, so separate runs never
            // share files.
            string root = Path.Combine(Path.GetTempPath(), "rv" + Guid.NewGuid().ToString("N"));
            var stored = new ActiveReportList
            {
                new ActiveReport { Name = "Acknowledgement", Definition = "<a/>" },
                new ActiveReport { Name = "Lines", Definition = "<l/>", SubReport = true },
                new ActiveReport { Name = "Invoice", Definition = "<i/>" },
            };
            // Only this field is set beforehand, to see that a caller's own setting survives into
            // the args file; args goes in by ref, so the method may hand back a different object.
            var args = new ReportViewerArgs { SystemNameRetailQuoteSingularCaps = "Quote" };
            try
            {
                // ThrowsAny accepts Exception or any type derived from it. The assertions below
                // depend on the files being written before whatever throws. The same root folder
                // is passed as both the first and the last path argument.
                Assert.ThrowsAny<Exception>(() => ReportOutOfProcessLogic.PerformReportActionOutOfProcess(ref args, root, Actions.Display,
                    "quote.xml", "ACKNOWLEDGEMENT", "<a/>", "//Quote", stored, false, false, ActiveReportLayoutType.Version2, null, 60,
                    new Point(10, 20), new Size(800, 600), false, "Smith", "clerk", "Kitchen", "Q-17", 300, 100,
                    TabletReportViewerAction.None, false, root));

                // Contains is a plain substring test on the file's text, not an XML parse, so a
                // name found anywhere in the file counts.
                string all = File.ReadAllText(Path.Combine(root, "AllReports.xml"));
                Assert.Contains("Acknowledgement", all);
                Assert.Contains("Lines", all);
                Assert.DoesNotContain("Invoice", all);
                Assert.Equal("<a/>", File.ReadAllText(Path.Combine(root, "ReportDefinition.xml")));

                // Read back through the class's own loader, so the check covers what that loader
                // recovers from the file, not just that the file exists.
                ReportViewerArgs sent = ReportViewerArgs.LoadXml(Path.Combine(root, "ReportViewerArgs.xml"));
                Assert.Equal("ACKNOWLEDGEMENT", sent.ReportName);
                Assert.Equal("Quote", sent.SystemNameRetailQuoteSingularCaps);
                // The result file is expected in the same root folder as the viewer's inputs.
                Assert.Equal(Path.Combine(root, "Results.xml"), sent.ResultPath);
                // Width 800 and the timeout of 60 trace back to the Size and the numeric argument
                // passed in the call above.
                Assert.Equal(800, sent.Width);
                Assert.Equal(60, sent.ActiveReportsTimeOut);
            }
            finally
            {
                // The recursive delete clears everything the call wrote; the Exists check covers a
                // call that failed before it created the folder.
                if (Directory.Exists(root)) Directory.Delete(root, true);
            }
        }
    }
}
