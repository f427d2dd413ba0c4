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
    }
}
