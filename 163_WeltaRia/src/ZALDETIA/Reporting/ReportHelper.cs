// ReportHelper, used by the report viewers, which release their report through it before the viewer control; the
// report viewer program and 174 print and export through it.
using ZALDETIA.ActiveReports;

namespace ZALDETIA.Reporting
{
    public static class ReportHelper
    {
        /// <summary>
        /// Disposes the report with its subreports and clears the caller's field; nothing happens for null.
        /// </summary>
        public static void DisposeReport(ref ActiveReportWrapper report)
        {
            if (report == null)
                return;
            report.Dispose();
            report = null;
        }

        /// <summary>
        /// Builds a report from its definition (XML text, or a file) over the XML data, loads its subreports from
        /// the list of all active reports, and runs it, ready for a viewer. The run happens here, in this process,
        /// so the ActiveReports timeout (which the out-of-process viewer gets) is not applied to it.
        /// </summary>
        public static ActiveReportWrapper GenerateReport(string dataSource, bool dataSourceIsFile, string definition, string recordSetPattern,
            System.Collections.IList allActiveReports, bool definitionIsFile, ZALDETIA.CommonLibrary.ActiveReportLayoutType layoutType,
            System.Collections.Generic.List<ZALDETIA.CommonLibrary.ScriptReference> scriptReferences, int? activeReportsTimeout)
        {
            ActiveReportWrapper report = new ActiveReportWrapper(layoutType, scriptReferences, definition, definitionIsFile, recordSetPattern, dataSource, dataSourceIsFile);
            report.LoadSubReports(dataSource, dataSourceIsFile, allActiveReports);
            report.RunReport(false);
            return report;
        }

        /// <summary>
        /// Runs the report here, in this process, and prints it. False (no page counted) when the report's expressions
        /// failed; the ActiveReports timeout is not applied (see GenerateReport).
        /// </summary>
        public static bool RunAndPrintReport(string dataSource, bool dataSourceIsFile, string definition, string recordSetPattern,
            System.Collections.IList allActiveReports, ZALDETIA.CommonLibrary.ActiveReportLayoutType layoutType,
            System.Collections.Generic.List<ZALDETIA.CommonLibrary.ScriptReference> scriptReferences, bool showPrintDialog,
            int? activeReportsTimeout, out int pageCount)
        {
            pageCount = 0;
            ActiveReportWrapper report = GenerateReport(dataSource, dataSourceIsFile, definition, recordSetPattern, allActiveReports, false,
                layoutType, scriptReferences, activeReportsTimeout);
            try
            {
                if (!string.IsNullOrEmpty(report.ExpressionErrorMessage))
                    return false;
                ActiveReportDocument document = report.GetDocument();
                document.PrintDocument(showPrintDialog, showPrintDialog, false);
                pageCount = document.PageCount;
                return true;
            }
            finally
            {
                DisposeReport(ref report);
            }
        }

        /// <summary>
        /// Runs the report here, in this process, and writes it to the file in the export type asked for (the
        /// in-process twin of ReportOutOfProcessLogic.RunAndExportReportInSeperateProcess). Tiff is written compressed.
        /// </summary>
        public static void RunAndExportReport(ReportExportTypes exportType, string dataSource, bool dataSourceIsFile, string definition,
            string recordSetPattern, System.Collections.IList allActiveReports, string destinationFileName,
            ZALDETIA.CommonLibrary.ActiveReportLayoutType layoutType, System.Collections.Generic.List<ZALDETIA.CommonLibrary.ScriptReference> scriptReferences,
            int? activeReportsTimeout)
        {
            ActiveReportWrapper report = GenerateReport(dataSource, dataSourceIsFile, definition, recordSetPattern, allActiveReports, false,
                layoutType, scriptReferences, activeReportsTimeout);
            try
            {
                ActiveReportDocument document = report.GetDocument();
                switch (exportType)
                {
                    case ReportExportTypes.Pdf:
                        document.ExportPDFToFile(destinationFileName);
                        break;
                    case ReportExportTypes.UncompressedTiff:
                        document.ExportTIFFToFile(destinationFileName, false);
                        break;
                    case ReportExportTypes.MHtml:
                        document.ExportMHTMLToFile(destinationFileName, new ZALDETIA.CommonLibrary.ActiveReports.HTMLExportOptions());
                        break;
                    case ReportExportTypes.Html:
                        document.ExportHTMLToFiles(destinationFileName, new ZALDETIA.CommonLibrary.ActiveReports.HTMLExportOptions());
                        break;
                    default:
                        document.ExportTIFFToFile(destinationFileName, true);
                        break;
                }
            }
            finally
            {
                DisposeReport(ref report);
            }
        }
    }
}
