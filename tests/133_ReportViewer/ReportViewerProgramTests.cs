/*
 * Runs ReportViewer.exe under mono as a separate process from the build's bin folder, passing one
 * argument: the path of a saved ReportViewerArgs file. Each test writes a one-line quote XML and
 * an empty all-reports file into a fresh temporary folder, and points the arguments at the
 * Quote.rpx layout in bin. It then checks the exit code together with the exported HTML, the
 * result file's page count, or the standard error text.
 */
using System;
using System.Diagnostics;
using System.IO;
using Xunit;
using ZALDETIA.CommonLibrary;
using ZALDETIA.Reporting;

namespace Suite.Tests
{
    /// <summary>ReportViewer.exe run as the client runs it out of process: one argument, a ReportViewerArgs file.</summary>
    public class ReportViewerProgramTests
    {
        /// <summary>
        /// The bin folder is two levels above the test assembly's folder, and the viewer runs from
        /// there.
        /// </summary>
        private static readonly string Bin = Path.GetFullPath(Path.Combine(Path.GetDirectoryName(typeof(ReportViewerProgramTests).Assembly.Location), "..", "..", "bin"));

        private static int Run(string argumentFile, out string errors)
        {
            // Standard error is redirected so the refusal message can be checked; the argument
            // path is quoted so it survives spaces.
            var start = new ProcessStartInfo("mono", "ReportViewer.exe \"" + argumentFile + "\"") { WorkingDirectory = Bin, UseShellExecute = false, RedirectStandardError = true };
            // MONO_IOMAP=all tells mono to resolve paths case-insensitively and to accept
            // backslash separators.
            start.EnvironmentVariables["MONO_IOMAP"] = "all";
            using (Process viewer = Process.Start(start))
            {
                // Standard error is read to the end before WaitForExit, so the child cannot stall
                // on a full pipe.
                errors = viewer.StandardError.ReadToEnd();
                viewer.WaitForExit();
                return viewer.ExitCode;
            }
        }

        /// <summary>A quote of one line as the invoice creator writes it, and the arguments that run the shipped quote layout on it.</summary>
        private static ReportViewerArgs QuoteArguments(string folder, Actions action)
        {
            // The folder must exist before the two files are written into it.
            Directory.CreateDirectory(folder);
            File.WriteAllText(Path.Combine(folder, "quote.xml"), "<Order><Header><CustomerQuoteNumber>Q-1001</CustomerQuoteNumber><JobInfo><JobName>Smith residence" +
                "</JobName></JobInfo><TotalExtended>$2,400.00</TotalExtended></Header><LineItemMasters><LineItemMaster><LineItems><LineItem><Description>" +
                "Casement window 36x48</Description><Quantity>2</Quantity><ExtendedPrice>$2,400.00</ExtendedPrice></LineItem></LineItems></LineItemMaster></LineItemMasters></Order>");
            File.WriteAllText(Path.Combine(folder, "all.xml"), "<AllReports/>");
            return new ReportViewerArgs
            {
                Action = action, ReportPath = Path.Combine(Bin, "Quote.rpx"), AllReportsPath = Path.Combine(folder, "all.xml"),
                QuoteXmlPath = Path.Combine(folder, "quote.xml"), ReportSourceIsFile = true, RecordsetPattern = "/Order/LineItemMasters/LineItemMaster/LineItems/LineItem",
                LayoutType = ActiveReportLayoutType.ActiveReportsNine, InterfaceCulture = 1033, ResultPath = Path.Combine(folder, "result.xml")
            };
        }

        [Fact]
        public void ExportWritesTheQuotesNumberAndLines()
        {
            string folder = Path.Combine(Path.GetTempPath(), "reportviewer-" + Guid.NewGuid().ToString("N"));
            ReportViewerArgs args = QuoteArguments(folder, Actions.Export);
            // Export writes HTML to DestinationFileName, the file the test reads back.
            args.ExportType = ReportExportTypes.Html;
            args.DestinationFileName = Path.Combine(folder, "quote.html");
            args.SaveXml(Path.Combine(folder, "args.xml"));

            Assert.Equal(0, Run(Path.Combine(folder, "args.xml"), out _));
            string exported = File.ReadAllText(args.DestinationFileName);
            Directory.Delete(folder, true);
            Assert.Contains("Q-1001", exported);
            // Carriage returns are stripped so the expected paragraphs match whichever line ending
            // the export uses.
            Assert.Contains("<p>Casement window 36x48</p>\n<p>2</p>\n<p>$2,400.00</p>", exported.Replace("\r", ""));
        }

        [Fact]
        public void PrintWritesItsPageCountToTheResultFile()
        {
            string folder = Path.Combine(Path.GetTempPath(), "reportviewer-" + Guid.NewGuid().ToString("N"));
            // Print writes its page count to ResultPath, and one line item fits on one page.
            QuoteArguments(folder, Actions.Print).SaveXml(Path.Combine(folder, "args.xml"));

            Assert.Equal(0, Run(Path.Combine(folder, "args.xml"), out _));
            ReportViewerResults results = ReportViewerResults.LoadXml(Path.Combine(folder, "result.xml"));
            Directory.Delete(folder, true);
            Assert.Equal(1, results.PageCount);
        }

        [Fact]
        public void AMissingArgumentFileIsRefused()
        {
            // The path names a file that was never created, so the viewer must exit with a
            // non-zero code.
            Assert.NotEqual(0, Run(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".xml"), out string errors));
            Assert.Contains("An argument xml file is required.", errors);
        }
    }
}
