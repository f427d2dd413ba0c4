/*
 * Defines a report whose design lives in an embedded RPX layout rather than in code. The
 * constructor calls InitializeReport, which loads that layout and then fills each field. It does
 * so by casting the layout's data source, the sections looked up by name, and each section's
 * controls looked up by position. The fields are only as correct as the layout's contents and
 * control order. The public ds field is the one handle callers can reach to configure the report's
 * XML data.
 */
namespace ZALDETIA.TrackingShared
{
    internal class DefaultCostingReport : DataDynamics.ActiveReports.ActiveReport
	{
        /// <summary>
        /// Public so callers can set properties of the XML data source, such as FileURL; it stays
        /// null until InitializeReport assigns it.
        /// </summary>
        public DataDynamics.ActiveReports.DataSources.XMLDataSource ds;
        private DataDynamics.ActiveReports.ReportHeader ReportHeader;
        private DataDynamics.ActiveReports.Label lblHeader;
        private DataDynamics.ActiveReports.Line Line;
        private DataDynamics.ActiveReports.Label lblOrderDate;
        private DataDynamics.ActiveReports.Label lblOrderCost;
        private DataDynamics.ActiveReports.Label lblTodaysCost;
        private DataDynamics.ActiveReports.TextBox TextBox1;
        private DataDynamics.ActiveReports.Label lblQuoteNumber;
        private DataDynamics.ActiveReports.Label lblLineNumber;
        private DataDynamics.ActiveReports.Label lblToday;
        private DataDynamics.ActiveReports.TextBox TextBox3;
        private DataDynamics.ActiveReports.TextBox TextBox6;
        private DataDynamics.ActiveReports.TextBox TextBox;
        private DataDynamics.ActiveReports.TextBox TextBox4;
        private DataDynamics.ActiveReports.TextBox TextBox5;
        private DataDynamics.ActiveReports.PageHeader PageHeader;
        private DataDynamics.ActiveReports.GroupHeader GroupHeader1;
        private DataDynamics.ActiveReports.Shape Shape;
        private DataDynamics.ActiveReports.Label Label;
        private DataDynamics.ActiveReports.Label lblPartQty;
        private DataDynamics.ActiveReports.Label lblPartOrderedCost;
        private DataDynamics.ActiveReports.Label lblPartTodayCost;
        private DataDynamics.ActiveReports.Label lblOrderedCost;
        private DataDynamics.ActiveReports.Detail Detail;
        private DataDynamics.ActiveReports.TextBox txtPartQuantity;
        private DataDynamics.ActiveReports.TextBox txtOrderCost;
        private DataDynamics.ActiveReports.TextBox txtCurrentCost;
        private DataDynamics.ActiveReports.TextBox TextBox2;
        private DataDynamics.ActiveReports.TextBox txtOrderCostPerPart;
        private DataDynamics.ActiveReports.GroupFooter GroupFooter1;
        private DataDynamics.ActiveReports.PageFooter PageFooter;
        private DataDynamics.ActiveReports.TextBox txtPageNumber;
        private DataDynamics.ActiveReports.Label Label1;
        private DataDynamics.ActiveReports.TextBox txtPages;
        private DataDynamics.ActiveReports.ReportFooter ReportFooter;

        /// <summary>
        /// Every instance loads its layout during construction, so no field is usable before the
        /// constructor returns.
        /// </summary>
        public DefaultCostingReport()
		{
			//
			// Required for Designer support
			//
			InitializeReport();

		}

	

		#region ActiveReport Designer generated code
        /// <summary>
        /// InitializeReport method
        /// </summary>
        public void InitializeReport()
        {
            // The layout is an embedded resource found through this type's assembly, so the name
            // string must match the resource's manifest name exactly. That name uses the
            // ZALDETIA.ActiveReports prefix, not this class's ZALDETIA.TrackingShared namespace.
            this.LoadLayout(this.GetType(), "ZALDETIA.ActiveReports.DefaultCostingReport.rpx");
            // Must run after LoadLayout, since the data source is defined by the layout. The cast
            // throws InvalidCastException if the layout defines a different kind of data source.
            this.ds = ((DataDynamics.ActiveReports.DataSources.XMLDataSource)(this.DataSource));
            // Sections are looked up by the names given in the layout, so renaming a section in
            // the RPX requires changing the matching string here.
            this.ReportHeader = ((DataDynamics.ActiveReports.ReportHeader)(this.Sections["ReportHeader"]));
            this.PageHeader = ((DataDynamics.ActiveReports.PageHeader)(this.Sections["PageHeader"]));
            this.GroupHeader1 = ((DataDynamics.ActiveReports.GroupHeader)(this.Sections["GroupHeader1"]));
            this.Detail = ((DataDynamics.ActiveReports.Detail)(this.Sections["Detail"]));
            this.GroupFooter1 = ((DataDynamics.ActiveReports.GroupFooter)(this.Sections["GroupFooter1"]));
            this.PageFooter = ((DataDynamics.ActiveReports.PageFooter)(this.Sections["PageFooter"]));
            this.ReportFooter = ((DataDynamics.ActiveReports.ReportFooter)(this.Sections["ReportFooter"]));
            // Controls are taken by their position in the section's Controls collection, which
            // follows their order in the layout. Adding, removing or reordering controls in the
            // RPX shifts these indices. That binds a field to the wrong control, or throws
            // InvalidCastException when the type at an index changes. The report header supplies
            // fourteen controls, indices 0 to 13.
            this.lblHeader = ((DataDynamics.ActiveReports.Label)(this.ReportHeader.Controls[0]));
            this.Line = ((DataDynamics.ActiveReports.Line)(this.ReportHeader.Controls[1]));
            this.lblOrderDate = ((DataDynamics.ActiveReports.Label)(this.ReportHeader.Controls[2]));
            this.lblOrderCost = ((DataDynamics.ActiveReports.Label)(this.ReportHeader.Controls[3]));
            this.lblTodaysCost = ((DataDynamics.ActiveReports.Label)(this.ReportHeader.Controls[4]));
            this.TextBox1 = ((DataDynamics.ActiveReports.TextBox)(this.ReportHeader.Controls[5]));
            this.lblQuoteNumber = ((DataDynamics.ActiveReports.Label)(this.ReportHeader.Controls[6]));
            this.lblLineNumber = ((DataDynamics.ActiveReports.Label)(this.ReportHeader.Controls[7]));
            this.lblToday = ((DataDynamics.ActiveReports.Label)(this.ReportHeader.Controls[8]));
            this.TextBox3 = ((DataDynamics.ActiveReports.TextBox)(this.ReportHeader.Controls[9]));
            this.TextBox6 = ((DataDynamics.ActiveReports.TextBox)(this.ReportHeader.Controls[10]));
            this.TextBox = ((DataDynamics.ActiveReports.TextBox)(this.ReportHeader.Controls[11]));
            this.TextBox4 = ((DataDynamics.ActiveReports.TextBox)(this.ReportHeader.Controls[12]));
            this.TextBox5 = ((DataDynamics.ActiveReports.TextBox)(this.ReportHeader.Controls[13]));
            // The group header's six controls, indices 0 to 5, are bound the same positional way.
            this.Shape = ((DataDynamics.ActiveReports.Shape)(this.GroupHeader1.Controls[0]));
            this.Label = ((DataDynamics.ActiveReports.Label)(this.GroupHeader1.Controls[1]));
            this.lblPartQty = ((DataDynamics.ActiveReports.Label)(this.GroupHeader1.Controls[2]));
            this.lblPartOrderedCost = ((DataDynamics.ActiveReports.Label)(this.GroupHeader1.Controls[3]));
            this.lblPartTodayCost = ((DataDynamics.ActiveReports.Label)(this.GroupHeader1.Controls[4]));
            this.lblOrderedCost = ((DataDynamics.ActiveReports.Label)(this.GroupHeader1.Controls[5]));
            // The Detail section is repeated once per data record, so these five text boxes,
            // indices 0 to 4, show values for each record.
            this.txtPartQuantity = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[0]));
            this.txtOrderCost = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[1]));
            this.txtCurrentCost = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[2]));
            this.TextBox2 = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[3]));
            this.txtOrderCostPerPart = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[4]));
            // Only the page footer's three controls are bound here. PageHeader, GroupFooter1 and
            // ReportFooter are fetched as sections, but none of their controls get fields.
            this.txtPageNumber = ((DataDynamics.ActiveReports.TextBox)(this.PageFooter.Controls[0]));
            this.Label1 = ((DataDynamics.ActiveReports.Label)(this.PageFooter.Controls[1]));
            this.txtPages = ((DataDynamics.ActiveReports.TextBox)(this.PageFooter.Controls[2]));
        }

		#endregion
	}
}
