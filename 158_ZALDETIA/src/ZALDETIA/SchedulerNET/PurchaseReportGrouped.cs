/*
 * Wraps a report layout loaded by resource name and exposes its data source. InitializeReport
 * loads the layout and casts the layout's DataSource to an XMLDataSource, keeping it in the public
 * ds field. It then takes fifteen detail-section text boxes by position. No event handlers are
 * attached and no control text is set in this class.
 */
namespace ZALDETIA.SchedulerNET
{
	using System.ComponentModel;
	using DataDynamics.ActiveReports;
	using DataDynamics.ActiveReports.Document;

	/// <summary>
	/// Summary description for PurchaseReportGrouped.
	/// </summary>
	internal class PurchaseReportGrouped : ActiveReport
	{
		/// <summary>
		/// Holds the DataSource the layout defined, cast to XMLDataSource. It is public, so code
		/// outside the class can reach the data source.
		/// </summary>
		public DataDynamics.ActiveReports.DataSources.XMLDataSource ds;
        private DataDynamics.ActiveReports.Detail Detail;
        private DataDynamics.ActiveReports.TextBox TextBox9;
        private DataDynamics.ActiveReports.TextBox TextBox10;
        private DataDynamics.ActiveReports.TextBox TextBox47;
        private DataDynamics.ActiveReports.TextBox txtSALESORDERNUMBER;
        private DataDynamics.ActiveReports.TextBox txtWORKORDERNUMBER;
        private DataDynamics.ActiveReports.TextBox txtQUANTITY;
        private DataDynamics.ActiveReports.TextBox txtCUSTOMER;
        private DataDynamics.ActiveReports.TextBox TextBox50;
        private DataDynamics.ActiveReports.TextBox TextBox51;
        private DataDynamics.ActiveReports.TextBox TextBox52;
        private DataDynamics.ActiveReports.TextBox TextBox53;
        private DataDynamics.ActiveReports.TextBox TextBox55;
        private DataDynamics.ActiveReports.TextBox TextBox48;
        private DataDynamics.ActiveReports.TextBox TextBox49;
        private DataDynamics.ActiveReports.TextBox TextBox56;

		/// <summary>
		/// The layout is loaded in the constructor, so ds and the controls are usable as soon as an
		/// instance exists.
		/// </summary>
		public PurchaseReportGrouped()
		{
			InitializeReport();
		}

		// NOTE: The following procedure is required by the ActiveReports Designer
		// It can be modified using the ActiveReports Designer.
		// Do not modify it using the code editor.
		public void InitializeReport()
		{
			this.LoadLayout(this.GetType(), "ZALDETIA.ActiveReports.PurchaseReportGrouped.rpx");
			// If the layout has no data source, DataSource is null and so is ds. If it has a data
			// source of another type, the cast throws InvalidCastException.
			this.ds = ((DataDynamics.ActiveReports.DataSources.XMLDataSource)(this.DataSource));
            this.Detail = ((DataDynamics.ActiveReports.Detail)(this.Sections["Detail"]));
            // Controls are bound by position, so indices 0 to 14 must match the order of the
            // TextBoxes in the layout's Detail section.
            this.TextBox9 = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[0]));
            this.TextBox10 = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[1]));
            this.TextBox47 = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[2]));
            this.txtSALESORDERNUMBER = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[3]));
            this.txtWORKORDERNUMBER = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[4]));
            this.txtQUANTITY = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[5]));
            this.txtCUSTOMER = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[6]));
            this.TextBox50 = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[7]));
            this.TextBox51 = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[8]));
            this.TextBox52 = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[9]));
            this.TextBox53 = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[10]));
            this.TextBox55 = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[11]));
            this.TextBox48 = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[12]));
            this.TextBox49 = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[13]));
            this.TextBox56 = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[14]));
		}
	}
}
