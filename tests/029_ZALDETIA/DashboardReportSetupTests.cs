using System.Data;
using System.Reflection;
using Xunit;
using ZALDETIA.GeneralUI;

namespace Suite.Tests
{
    public class DashboardReportSetupTests
    {
        // The dashboard window asks its report editor on closing whether the report list has unsaved edits:
        // a saved list has none, an edited or a deleted row counts.
        [Fact]
        public void ReportEditorTellsUnsavedEditsFromASavedList()
        {
            using (var setup = new ctlDashboardReportSetup())
            {
                var reports = new DataTable();
                reports.Columns.Add("ReportName", typeof(string));
                reports.Columns.Add("ReportType", typeof(byte));
                reports.Rows.Add("Open quotes", (byte)DashboardReportTypes.Report);
                reports.Rows.Add("Sales by month", (byte)DashboardReportTypes.Chart);
                reports.AcceptChanges();
                // The list LoadData would have read from DashboardReportSetup.
                typeof(ctlDashboardReportSetup).GetField("m_dtReports", BindingFlags.NonPublic | BindingFlags.Instance).SetValue(setup, reports);

                Assert.False(setup.DataHasBeenModified());
                reports.Rows[1].Delete();
                Assert.True(setup.DataHasBeenModified());
            }
        }
    }
}
