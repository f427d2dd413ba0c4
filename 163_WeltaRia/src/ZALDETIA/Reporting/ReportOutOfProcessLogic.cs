/*
 * Runs ActiveReports work in a separate ReportViewer.exe process and passes everything through
 * files in a fresh, randomly named temp directory. Those files are the report definition XML, a
 * serialized AllReports list, and a ReportViewerArgs XML file whose quoted path is the child's
 * only command-line argument. RunAndExportReportInSeperateProcess is self-contained and deletes
 * its own directory. PerformReportActionOutOfProcess writes the same files and sets a Results.xml
 * path, but it leaves the directory in place so that callers such as PrintReportOutOfProcess can
 * read the results and then delete it. InitializeOutOfProcessArguments builds the starting
 * arguments from application configuration, and PerformReportActionOutOfProcess then extends them.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using ZALDETIA.IReportInterface;
using ReportingAR;
using System.Diagnostics;
using ZALDETIA.ApplicationObject;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.CommonLibrary.Quotation;
using System.IO;
using System.Threading;
using ZALDETIA.CommonLibrary;
using System.Drawing;

namespace ZALDETIA.Reporting
{
    /// <summary>
    /// Common methods used by ReportViewer interfaces that want to utilize an out of process report running app
    /// </summary>
    public static class ReportOutOfProcessLogic
    {
        /// <summary>
        /// Run and export a report in a seperate process
        /// </summary>
        /// <param name="ExportType"></param>
        /// <param name="ReportSource"></param>
        /// <param name="ReportSourceIsFile"></param>
        /// <param name="XMLDefinition"></param>
        /// <param name="RecordSetPattern"></param>
        /// <param name="AllActiveReports"></param>
        /// <param name="DestinationFileName"></param>
        /// <param name="LayoutType"></param>
        public static void RunAndExportReportInSeperateProcess(ReportExportTypes ExportType, string ReportSource, bool ReportSourceIsFile, string XMLDefinition, string RecordSetPattern, ActiveReportList AllActiveReports,
            string DestinationFileName, ActiveReportLayoutType LayoutType, List<ZALDETIA.CommonLibrary.ScriptReference> ScriptReferences, int? ActiveReportsTimeout)
        {
            // Create files in the temp directory
            string rootPath = System.IO.Path.Combine(System.IO.Path.GetTempPath(), System.IO.Path.GetRandomFileName());
            // All three files share one per-call directory. GetRandomFileName makes that directory
            // unique, so concurrent exports do not overwrite each other's files.
            string ReportDefinitionFile = System.IO.Path.Combine(rootPath, "ReportDefinition.xml");
            string AllReportsFile = System.IO.Path.Combine(rootPath, "AllReports.xml");
            string ReportViewerArgsFile = System.IO.Path.Combine(rootPath, "ReportViewerArgs.xml");

            // The finally block removes the temp directory whether the export succeeds, a file
            // write throws, or the process fails to start.
            try
            {
                // Make the directory
                System.IO.Directory.CreateDirectory(rootPath);

                // Write the report definition
                FileInfo _fileInfo = new FileInfo(ReportDefinitionFile);
                using (FileStream _fileStream = _fileInfo.OpenWrite())
                {
                    using (StreamWriter _streamWriter = new StreamWriter(_fileStream))
                    {
                        // The definition string is written unchanged. OpenWrite does not truncate
                        // an existing file, but this file is always new because its directory was
                        // just created.
                        _streamWriter.Write(XMLDefinition);
                        _streamWriter.Flush();
                        _streamWriter.Close();
                    }
                }

                // Write the ActiveReportsCollection
                using (System.Xml.XmlWriter _xmlWriter = System.Xml.XmlWriter.Create(AllReportsFile))
                {
                    _xmlWriter.WriteStartElement("AllReports");
                    // Only subreports are serialized here; the main report definition goes to the
                    // child separately through ReportPath.
                    foreach (ActiveReport report in AllActiveReports)
                    {
                        if (report.SubReport)
                        { report.GetSerialization(_xmlWriter); }
                    }
                    _xmlWriter.WriteEndElement();
                    _xmlWriter.Flush();
                    _xmlWriter.Close();
                }

                // Setup Arguments
                ReportViewerArgs args = new ReportViewerArgs()
                {
                    Action = Actions.Export,
                    ReportPath = ReportDefinitionFile,
                    QuoteXmlPath = ReportSource,
                    AllReportsPath = AllReportsFile,
                    RecordsetPattern = RecordSetPattern,
                    ReportSourceIsFile = ReportSourceIsFile,
                    DestinationFileName = DestinationFileName,
                    ActiveReportsTimeOut = ActiveReportsTimeout,
                    InterfaceCulture = Thread.CurrentThread.CurrentCulture.LCID,
                    LayoutType = LayoutType,
                    ScriptReferences = ScriptReferences
                };
                // Save the arguments
                args.SaveXml(ReportViewerArgsFile);

                // Retrieve ReportViewer exe path
                const string REPORT_EXE_NAME = "ReportViewer.exe";

                string path = REPORT_EXE_NAME;

                // Create a report viewer process
                Process Viewer = System.Diagnostics.Process.Start(path, "\"" + ReportViewerArgsFile + "\"");
                // Blocks the calling thread until the child exits, with no timeout, so the temp
                // files stay in place for the whole run.
                Viewer.WaitForExit();
            }
            finally
            {
                // Cleanup failures, such as a file that is still open, are swallowed so that they
                // cannot replace an exception thrown from the try block.
                try
                {
                    if (System.IO.Directory.Exists(rootPath))
                    {
                        System.IO.Directory.Delete(rootPath, true);
                    }
                }
                catch
                { }
            }
        }

        /// <summary>
        /// Preform an action in an out of process manner
        /// </summary>
        /// <param name="OutOfProcessArguments">Outofprocess arguments class - these args are fleshed out</param>
        /// <param name="RootPath">Root directory</param>
        /// <param name="Action">Action</param>
        /// <param name="reportDataSourcePath">Path to the datasource</param>
        /// <param name="reportName">Name of the report</param>
        /// <param name="reportDefinition">Definition of the report (XML)</param>
        /// <param name="recordSetPattern">Recordset pattern</param>
        /// <param name="allActiveReports">All active reports</param>
        /// <param name="printReportOnly">Print the report only? If so - don't show the UI</param>
        /// <param name="showPrintDialog">Show the print dialog?</param>
        /// <param name="LayoutType">The layout type of the report</param>
        /// <returns></returns>
        public static bool PerformReportActionOutOfProcess(ref ReportViewerArgs OutOfProcessArguments, string RootPath, Actions Action,
            string reportDataSourcePath, string reportName, string reportDefinition, string recordSetPattern, ActiveReportList allActiveReports,
            bool printReportOnly, bool showPrintDialog, ActiveReportLayoutType LayoutType, List<ZALDETIA.CommonLibrary.ScriptReference> ScriptReferences, int? ActiveReportsTimeout,
            Point Location, Size Size, bool InTabletMode, string CustomerName, string UserName, string QuoteName, string QuoteNumber, int SignatureWidth, int SignatureHeight, 
            TabletReportViewerAction TabletModeAction, bool QuoteIsReadOnly, string overridePath = null)
        {
            // Create files in the temp directory
            bool valueToReturn = true;

            // Here the directory comes from the caller and is not deleted. The caller has to read
            // Results.xml, whose path is sent to the child as ResultPath, after this method
            // returns.
            string ReportDefinitionFile = System.IO.Path.Combine(RootPath, "ReportDefinition.xml");
            string AllReportsFile = System.IO.Path.Combine(RootPath, "AllReports.xml");
            string ReportViewerArgsFile = System.IO.Path.Combine(RootPath, "ReportViewerArgs.xml");
            string ResultsFile = System.IO.Path.Combine(RootPath, "Results.xml");

            // Make the directory
            System.IO.Directory.CreateDirectory(RootPath);

            // Write the report definition
            FileInfo _fileInfo = new FileInfo(ReportDefinitionFile);
            using (FileStream _fileStream = _fileInfo.OpenWrite())
            {
                using (StreamWriter _streamWriter = new StreamWriter(_fileStream))
                {
                    _streamWriter.Write(reportDefinition);
                    _streamWriter.Flush();
                    _streamWriter.Close();
                }
            }

            // Write the ActiveReportsCollection
            using (System.Xml.XmlWriter _xmlWriter = System.Xml.XmlWriter.Create(AllReportsFile))
            {
                _xmlWriter.WriteStartElement("AllReports");
                foreach (ActiveReport report in allActiveReports)
                {
                    // The named report, matched case-insensitively under the current culture, is
                    // serialized along with every subreport. If no name matches, only subreports
                    // are written.
                    if (report.Name.Equals(reportName, StringComparison.CurrentCultureIgnoreCase)
                        || report.SubReport)
                    { report.GetSerialization(_xmlWriter); }
                }
                _xmlWriter.WriteEndElement();
                _xmlWriter.Flush();
                _xmlWriter.Close();
            }

            // Setup Arguments
            OutOfProcessArguments = new ReportViewerArgs(OutOfProcessArguments)
            {
                Action = Action,
                ReportName = reportName,
                ReportPath = ReportDefinitionFile,
                QuoteXmlPath = reportDataSourcePath,
                ReportSourceIsFile = true,
                AllReportsPath = AllReportsFile,
                RecordsetPattern = recordSetPattern,
                ShowPrintDialog = showPrintDialog,
                PrintReportOnly = printReportOnly,
                LocationX = Location.X,
                LocationY = Location.Y,
                Width = Size.Width,
                Height = Size.Height,
                ResultPath = ResultsFile,
                ActiveReportsTimeOut = ActiveReportsTimeout,
                InterfaceCulture = Thread.CurrentThread.CurrentCulture.LCID,
                LayoutType = LayoutType,
                ScriptReferences = ScriptReferences,
                
                InTabletMode = InTabletMode,
                CustomerName = CustomerName,
                UserName = UserName,
                QuoteName = QuoteName,
                QuoteNumber = QuoteNumber,
                SignatureWidth = SignatureWidth,
                SignatureHeight = SignatureHeight,
                TabletModeAction = TabletModeAction,
                QuoteIsReadOnly = QuoteIsReadOnly
            };
            
            // If reading the current process's main window handle throws, zero is sent instead, so
            // this value never stops the report from running.
            try
            { OutOfProcessArguments.CenterpointWindow = System.Diagnostics.Process.GetCurrentProcess().MainWindowHandle.ToInt64(); }
            catch
            { OutOfProcessArguments.CenterpointWindow = IntPtr.Zero.ToInt64(); }

            // Save the arguments
            OutOfProcessArguments.SaveXml(ReportViewerArgsFile);

            // Retrieve ReportViewer exe path
            const string REPORT_EXE_NAME = "ReportViewer.exe";

            // Without overridePath the bare exe name is started; with one, for example a
            // configured debug path, the exe is taken from that directory.
            string path = REPORT_EXE_NAME;
            if (!string.IsNullOrWhiteSpace(overridePath))
            {
                path = System.IO.Path.Combine(overridePath, REPORT_EXE_NAME);
            }

            // Create a report viewer process
            Process viewer = System.Diagnostics.Process.Start(path, "\"" + ReportViewerArgsFile + "\"");

            // If we're printing the report only, we can't accurately detect when the print dialog has popped up.
            // Force the print dialog to be the topmost window.
            if (OutOfProcessArguments.PrintReportOnly)
            {
                Win32Utilities.SearchData sdata;
                // Polls for a window found by the search text "Print" in the viewer process. Each
                // pass waits up to 250 ms for the process to exit:
                // TimeSpan.FromSeconds(0.25).Milliseconds is the millisecond component, 250. The
                // loop ends when the window is found and made foreground and topmost, or when the
                // process exits first.
                while (true)
                {
                    sdata = Win32Utilities.SearchForWindow(viewer.Id, "Print");
                    if (sdata.Window_hWnd != IntPtr.Zero)
                    {
                        Win32Utilities.SetForegroundWindow(sdata.Window_hWnd);
                        Win32Utilities.SetWindowAsTopmost(sdata.Window_hWnd);
                        break;
                    }
                    else if (viewer.WaitForExit((TimeSpan.FromSeconds(0.25)).Milliseconds))
                    { break; }
                }
            }

            // Wait for exit
            viewer.WaitForExit();

            // valueToReturn is set to true and never changed, so a normal return is always true.
            // Failures appear as exceptions from the file writes or from Process.Start instead.
            return valueToReturn;
        }

        /// <summary>
        /// Initialize the out of process reporting arguments based on the information provided
        /// </summary>
        /// <param name="AppObject"></param>
        /// <param name="Quote"></param>
        /// <param name="ProgrammingPoints"></param>
        /// <returns></returns>
        public static ReportViewerArgs InitializeOutOfProcessArguments(ZALDETIA.ApplicationObject.clsApplicationObject AppObject, ZALDETIA.CommonLibrary.Quotation.clsQuotation Quote, WeltaRia.ProgrammingPoints.AProgrammingPoints ProgrammingPoints)
        {
            // When AppObject or its AppConfig is null, a default ReportViewerArgs is returned with
            // none of the settings below.
            ReportViewerArgs args = new ReportViewerArgs();

            if (AppObject != null && AppObject.AppConfig != null)
            {
                args = new ReportViewerArgs();
                args.AllowPdfExportForReports = AppObject.AppConfig.AllowPdfExportForReports;
                args.AllowRtfExportForReports = AppObject.AppConfig.AllowRtfExportForReports;
                args.AllowTextExportForReports = AppObject.AppConfig.AllowTextExportForReports;
                args.AllowTiffExportForReports = AppObject.AppConfig.AllowTiffExportForReports;

                // The application icon is saved into a byte array and stored on the arguments as
                // IconData.
                if (AppObject.AppConfig != null && AppObject.AppConfig.ApplicationIconActual != null)
                {
                    using (MemoryStream ms = new MemoryStream())
                    {
                        AppObject.AppConfig.ApplicationIconActual.Save(ms);
                        args.IconData = ms.ToArray();
                    }
                }

                // External launch process
                args.ReportingExternalApp = AppObject.User.ValidateSecurity("ReportingExternalAppLaunch1");
                args.ReportingExternalAppLaunchButtonCaption = AppObject.AppConfig.ReportingExternalAppLaunchButtonCaption1;
                args.ReportingExternalAppLaunchPath = AppObject.AppConfig.ReportingExternalAppLaunchPath1;
                args.ReportingExternalAppLaunchParameter1 = AppObject.AppConfig.ReportingExternalAppLaunch1Parameter1;
                args.ReportingExternalAppLaunchParameter2 = AppObject.AppConfig.ReportingExternalAppLaunch1Parameter2;

                args.UseEmailQueueForReports = AppObject.AppConfig.UseEmailQueueForReports;
                args.DisplaySpecialReportButtons = AppObject.AppConfig.DisplaySpecialReportButtons;
                args.SystemNameRetailQuoteSingularCaps = AppObject.AppConfig.SystemNameRetailQuoteSingularCaps;

                // A quote that has no number yet disables the email and print buttons; a null
                // quote leaves them at their defaults.
                if (Quote != null && string.IsNullOrEmpty(Quote.QuoteNumber))
                {
                    args.EmailButtonEnabled = false;
                    args.PrintSocButtonEnabled = false;
                }
            }
            return args;
        }

        /// <summary>
        /// Preform an ActiveReport report in an out of process manner.
        /// This method returns after the report has been printed (possibly showing the print dialog),
        /// no UI is shown when printing
        /// </summary>
        /// <param name="Path"></param>
        /// <param name="ReportName"></param>
        /// <param name="XMLDefinition"></param>
        /// <param name="RecordSetPattern"></param>
        /// <param name="AllActiveReports"></param>
        /// <param name="ShowPrintDialog">Show the print dialog?</param>
        /// <returns></returns>
        public static bool PrintReportOutOfProcess(ZALDETIA.ApplicationObject.clsApplicationObject AppObject, clsQuotation Quote, AProgrammingPoints ProgrammingPoints, string Path, string ReportName, string XMLDefinition,
            string RecordSetPattern, ActiveReportList AllActiveReports, ActiveReportLayoutType LayoutType, List<ZALDETIA.CommonLibrary.ScriptReference> ScriptReferences, bool ShowPrintDialog, int? ActiveReportsTimeout, out int PageCount)
        {
            // PageCount stays 0 unless the finally block finds and reads a results file.
            PageCount = 0;
            ReportViewerArgs args = InitializeOutOfProcessArguments(AppObject, Quote, ProgrammingPoints);
            // This method owns the temp directory: PerformReportActionOutOfProcess fills it, and
            // this method deletes it.
            string rootPath = System.IO.Path.Combine(System.IO.Path.GetTempPath(), System.IO.Path.GetRandomFileName());
            bool valueToReturn = false;
            try
            {
                string overridePath = !string.IsNullOrEmpty(AppObject.AppConfig.DebugAppPath) ? AppObject.AppConfig.DebugAppPath : null;

                // Print is requested with printReportOnly true, so the print-window polling runs.
                // The remaining display-only parameters are filled with placeholder values:
                // location (0,0), size 1x1, empty names, -1 signature sizes, no tablet action and
                // read-only true.
                valueToReturn = PerformReportActionOutOfProcess(ref args, rootPath, Actions.Print, Path, ReportName, XMLDefinition, RecordSetPattern, AllActiveReports,
                    true, ShowPrintDialog, LayoutType, ScriptReferences, ActiveReportsTimeout, new Point(0, 0), new Size(1, 1), false, string.Empty, string.Empty, string.Empty, string.Empty, -1, -1, TabletReportViewerAction.None, true, overridePath);
            }
            finally
            {
                // Any failure while reading results or deleting the directory is swallowed, which
                // leaves PageCount at 0 or at whatever was already read.
                try
                {
                    if (System.IO.Directory.Exists(rootPath))
                    {
                        // args now refers to the object built inside
                        // PerformReportActionOutOfProcess, so ResultPath is the Results.xml path
                        // under rootPath. The results are read before the directory is deleted.
                        if (File.Exists(args.ResultPath))
                        {
                            ReportViewerResults results = ReportViewerResults.LoadXml(args.ResultPath);
                            PageCount = results.PageCount;
                        }

                        System.IO.Directory.Delete(rootPath, true);
                    }
                }
                catch
                { }

            }

            return valueToReturn;
        }
    }
}
