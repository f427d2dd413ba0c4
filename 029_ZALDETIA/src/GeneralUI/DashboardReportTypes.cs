namespace ZALDETIA.GeneralUI
{
    /// <summary>
    /// Kind of a report set up for the dashboard (DashboardReportSetup.ReportType, a byte). The
    /// report setup offers these values by their text.
    /// </summary>
    public enum DashboardReportTypes : byte
    {
        Report = 0,
        Chart = 1
    }
}
