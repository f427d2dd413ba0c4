/*
 * Builds an error report for unit-test window sets by loading its layout from an embedded resource
 * and then wiring the report's sections, controls and data source to fields. The constructor calls
 * InitializeReport, which must complete before any field is used, because every field is filled
 * from the loaded layout rather than created in code. Controls are found by section name and by
 * position, so the layout file and this code must stay in step.
 */
using System;
using System.Windows.Forms;
using DataDynamics.ActiveReports;
using DataDynamics.ActiveReports.Document;

namespace WeltaRia
{
    /// <summary>
    /// A report to report unit test errors
    /// </summary>
    public class WSIDReport : ActiveReport
    {
        /// <summary>
        /// The XML Data Source
        /// </summary>
        public DataDynamics.ActiveReports.DataSources.XMLDataSource ds;

        /// <summary>
        /// The page header
        /// </summary>
        private DataDynamics.ActiveReports.PageHeader PageHeader;
        private DataDynamics.ActiveReports.Detail Detail;
        private DataDynamics.ActiveReports.Label Label1;
        private DataDynamics.ActiveReports.Label Label2;
        private DataDynamics.ActiveReports.Label Label3;
        private DataDynamics.ActiveReports.TextBox txtID;
        private DataDynamics.ActiveReports.TextBox txtDisplayName;
        private DataDynamics.ActiveReports.TextBox txtNumberWide;
        private DataDynamics.ActiveReports.TextBox txtErrorMessage;
        private DataDynamics.ActiveReports.PageFooter PageFooter;

        /// <summary>
        /// A constructor to create the report
        /// </summary>
        public WSIDReport()
        {
            InitializeReport();
        }

        /// <summary>
        /// A method to initialize the report
        /// </summary>
        public void InitializeReport()
        {
            // Must run first: the data source, sections and controls read below exist only after
            // the layout is loaded from the resource embedded alongside this type.
            LoadLayout(this.GetType(),
            "WeltaRia.WSIDReport.rpx");
            // The cast throws InvalidCastException if the layout's data source is not an
            // XMLDataSource.
            ds = (DataDynamics.ActiveReports.DataSources.XMLDataSource)this.DataSource;
            PageHeader = (DataDynamics.ActiveReports.PageHeader)this.Sections["PageHeader"];
            Detail = (DataDynamics.ActiveReports.Detail)this.Sections["Detail"];
            PageFooter = (DataDynamics.ActiveReports.PageFooter)this.Sections["PageFooter"];
            // Controls are bound by index in the Detail section, so reordering them in the layout
            // binds the wrong control or makes a cast throw.
            Label1 = (DataDynamics.ActiveReports.Label)Detail.Controls[0];
            Label2 = (DataDynamics.ActiveReports.Label)Detail.Controls[1];
            Label3 = (DataDynamics.ActiveReports.Label)Detail.Controls[2];
            txtID = (DataDynamics.ActiveReports.TextBox)Detail.Controls[3];
            txtDisplayName = (DataDynamics.ActiveReports.TextBox)Detail.Controls[4];
            txtNumberWide = (DataDynamics.ActiveReports.TextBox)Detail.Controls[5];
            txtErrorMessage = (DataDynamics.ActiveReports.TextBox)Detail.Controls[6];
            // Each call to InitializeReport adds another subscription, so Detail_Format then runs
            // once per call for every detail record.
            Detail.Format +=new EventHandler(Detail_Format);
        }

        private void Detail_Format(object sender, EventArgs eArgs)
        {

        }
    }
}
