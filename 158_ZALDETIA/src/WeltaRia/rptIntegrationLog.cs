/*
 * Two report classes load their layouts from embedded .rpx resources and bind section and control
 * fields by name and position. IntegrationLogReport takes a start and end date and writes them,
 * with today's date, into its page header once the layout is loaded. WSIDReport only loads its
 * layout and hooks an empty detail handler. Each exposes the layout's data source as the public
 * field ds, cast to XMLDataSource. InitializeReport must run before any control field is used,
 * because every field stays null until it does.
 */
using System;
using DataDynamics.ActiveReports;
using DataDynamics.ActiveReports.Document;


namespace WeltaRia
{
	internal class IntegrationLogReport : DataDynamics.ActiveReports.ActiveReport
	{
		public DataDynamics.ActiveReports.DataSources.XMLDataSource ds;
		private DataDynamics.ActiveReports.PageHeader PageHeader;
		private DataDynamics.ActiveReports.Label Label1;
		private DataDynamics.ActiveReports.Label Label3;
		private DataDynamics.ActiveReports.Label Label2;
		private DataDynamics.ActiveReports.Label Label4;
		private DataDynamics.ActiveReports.TextBox textBoxStart;
		private DataDynamics.ActiveReports.TextBox textBoxEnd;
		private DataDynamics.ActiveReports.TextBox textBoxCurrentDate;
		private DataDynamics.ActiveReports.Detail Detail;
		private DataDynamics.ActiveReports.TextBox txtCreationDate;
		private DataDynamics.ActiveReports.TextBox txtIntegrationLogType;
		private DataDynamics.ActiveReports.TextBox txtTransactionID;
		private DataDynamics.ActiveReports.TextBox txtSourceName;
		private DataDynamics.ActiveReports.TextBox txtMessage;
		private DataDynamics.ActiveReports.PageFooter PageFooter;

		/// <summary>
		/// Start and End are only displayed; nothing here uses them to filter rows.
		/// </summary>
		public IntegrationLogReport(DateTime Start, DateTime End)
		{
			InitializeReport();

			// These assignments must follow InitializeReport, which creates the TextBox
			// references. Now is read once, so a report rendered later still shows the day it was
			// constructed. All three dates use the current culture's short date pattern.
			this.textBoxCurrentDate.Text = System.DateTime.Now.ToShortDateString();
			this.textBoxEnd.Text = End.ToShortDateString();
            this.textBoxStart.Text = Start.ToShortDateString();
        }

		#region ActiveReports Designer generated code
		public void InitializeReport()
		{
            // The resource name must match the embedded manifest name exactly, or no layout loads.
            this.LoadLayout(this.GetType(), "ZALDETIA.ActiveReports.IntegrationLogReport.rpx");
            // A layout whose data source is another kind throws InvalidCastException here; a
            // layout with no data source leaves ds null.
            ds = (DataDynamics.ActiveReports.DataSources.XMLDataSource)this.DataSource;
            this.PageHeader = ((DataDynamics.ActiveReports.PageHeader)(this.Sections["PageHeader"]));
			this.Detail = ((DataDynamics.ActiveReports.Detail)(this.Sections["Detail"]));
			this.PageFooter = ((DataDynamics.ActiveReports.PageFooter)(this.Sections["PageFooter"]));
			// Controls are bound by position, so the layout's PageHeader must hold these seven
			// controls in this order. Reordering them in the designer breaks the casts or sends
			// the dates to the wrong box.
			this.Label1 = ((DataDynamics.ActiveReports.Label)(this.PageHeader.Controls[0]));
			this.Label3 = ((DataDynamics.ActiveReports.Label)(this.PageHeader.Controls[1]));
			this.Label2 = ((DataDynamics.ActiveReports.Label)(this.PageHeader.Controls[2]));
			this.Label4 = ((DataDynamics.ActiveReports.Label)(this.PageHeader.Controls[3]));
			this.textBoxStart = ((DataDynamics.ActiveReports.TextBox)(this.PageHeader.Controls[4]));
			this.textBoxEnd = ((DataDynamics.ActiveReports.TextBox)(this.PageHeader.Controls[5]));
			this.textBoxCurrentDate = ((DataDynamics.ActiveReports.TextBox)(this.PageHeader.Controls[6]));
			// The Detail section is bound the same way: five text boxes at indices 0 to 4.
			this.txtCreationDate = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[0]));
			this.txtIntegrationLogType = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[1]));
			this.txtTransactionID = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[2]));
			this.txtSourceName = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[3]));
			this.txtMessage = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[4]));
		}
		#endregion
	}

	internal class WSIDReport : DataDynamics.ActiveReports.ActiveReport
	{
		public DataDynamics.ActiveReports.DataSources.XMLDataSource ds;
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

		public WSIDReport()
		{
			InitializeReport();

		}

		#region ActiveReports Designer generated code
		public void InitializeReport()
		{
            this.LoadLayout(this.GetType(), "ZALDETIA.ActiveReports.WSIDReport.rpx");
            // Like IntegrationLogReport, this gives callers the layout's XMLDataSource through ds.
            ds = (DataDynamics.ActiveReports.DataSources.XMLDataSource)this.DataSource;
			this.PageHeader = ((DataDynamics.ActiveReports.PageHeader)(this.Sections["PageHeader"]));
			this.Detail = ((DataDynamics.ActiveReports.Detail)(this.Sections["Detail"]));
			this.PageFooter = ((DataDynamics.ActiveReports.PageFooter)(this.Sections["PageFooter"]));
			// All seven controls come from Detail, labels first at 0 to 2 and text boxes at 3 to
			// 6; the page header and footer have no bound controls.
			this.Label1 = ((DataDynamics.ActiveReports.Label)(this.Detail.Controls[0]));
			this.Label2 = ((DataDynamics.ActiveReports.Label)(this.Detail.Controls[1]));
			this.Label3 = ((DataDynamics.ActiveReports.Label)(this.Detail.Controls[2]));
			this.txtID = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[3]));
			this.txtDisplayName = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[4]));
			this.txtNumberWide = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[5]));
			this.txtErrorMessage = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[6]));
			// Detail_Format has an empty body, so this subscription does not change the output.
			this.Detail.Format += new System.EventHandler(this.Detail_Format);
		}
		#endregion

		private void Detail_Format(object sender, System.EventArgs eArgs)
        {

		}

    }
}
