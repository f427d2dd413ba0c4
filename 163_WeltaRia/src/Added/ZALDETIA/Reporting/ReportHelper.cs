// ReportHelper: missing from the first commit; written from its callers (the report viewers release their report
// through it before the viewer control).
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
    }
}
