/*
 * Binds a report layout that has a page header, a group header named ghMaterialCut, a detail
 * section, a group footer and a page footer. InitializeReport loads the layout by resource name
 * and exposes its data source as an XMLDataSource through the public ds field. It looks up each
 * section by its name in the layout, then takes labels, text boxes and lines from those sections
 * by position. Nothing is attached to section events and no text is set in code. References to the
 * group footer and page footer are kept, but no controls are taken from them.
 */
namespace ZALDETIA.SchedulerNET
{
	using System.ComponentModel;
	using DataDynamics.ActiveReports;
	using DataDynamics.ActiveReports.Document;

	/// <summary>
	/// Summary description for QualerixSawOptimizedReport.
	/// </summary>
	internal class QualerixSawOptimizedReport : ActiveReport
	{
		/// <summary>
		/// Holds the layout's DataSource, cast to XMLDataSource. It is public, so code outside the
		/// class can reach it.
		/// </summary>
		public DataDynamics.ActiveReports.DataSources.XMLDataSource ds;
		/// <summary>
		/// Section references are looked up by name, so each name passed to Sections must match a
		/// section name in the layout.
		/// </summary>
		private DataDynamics.ActiveReports.PageHeader PageHeader;
		private DataDynamics.ActiveReports.Label Label1;
		private DataDynamics.ActiveReports.Label Label4;
		private DataDynamics.ActiveReports.TextBox TextBox7;
		private DataDynamics.ActiveReports.GroupHeader ghMaterialCut;
		private DataDynamics.ActiveReports.Label Label3;
		private DataDynamics.ActiveReports.TextBox TextBox4;
		private DataDynamics.ActiveReports.TextBox TextBox5;
		private DataDynamics.ActiveReports.TextBox TextBox6;
		private DataDynamics.ActiveReports.Label Label6;
		private DataDynamics.ActiveReports.Label Label7;
		private DataDynamics.ActiveReports.Label Label8;
		private DataDynamics.ActiveReports.Label Label9;
		private DataDynamics.ActiveReports.Label Label10;
		private DataDynamics.ActiveReports.Label Label11;
		private DataDynamics.ActiveReports.Label Label12;
		private DataDynamics.ActiveReports.Line Line1;
		private DataDynamics.ActiveReports.Detail Detail;
		private DataDynamics.ActiveReports.TextBox TextBox1;
		private DataDynamics.ActiveReports.TextBox TextBox3;
		private DataDynamics.ActiveReports.TextBox TextBox8;
		private DataDynamics.ActiveReports.TextBox TextBox9;
		private DataDynamics.ActiveReports.TextBox TextBox10;
		private DataDynamics.ActiveReports.TextBox TextBox11;
		private DataDynamics.ActiveReports.TextBox TextBox12;
		private DataDynamics.ActiveReports.Line Line2;
		private DataDynamics.ActiveReports.GroupFooter GroupFooter1;
		private DataDynamics.ActiveReports.PageFooter PageFooter;
		/// <summary>
		/// These two fields are declared with the page footer, but InitializeReport takes them from
		/// ghMaterialCut's controls at positions 12 and 13.
		/// </summary>
		private DataDynamics.ActiveReports.Label Label13;
		private DataDynamics.ActiveReports.Label Label14;


		/// <summary>
		/// Calls InitializeReport at construction, so the sections and controls are bound before
		/// any caller uses the report.
		/// </summary>
		public QualerixSawOptimizedReport()
		{
			InitializeReport();
		}

		// NOTE: The following procedure is required by the ActiveReports Designer
		// It can be modified using the ActiveReports Designer.
		// Do not modify it using the code editor.
		public void InitializeReport()
		{
			this.LoadLayout(this.GetType(), "ZALDETIA.ActiveReports.QualerixSawOptimizedReport.rpx");
			this.ds = ((DataDynamics.ActiveReports.DataSources.XMLDataSource)(this.DataSource));
			// The sections must be fetched before any controls are taken from them, because the
			// control lookups below dereference these references.
			this.PageHeader = ((DataDynamics.ActiveReports.PageHeader)(this.Sections["PageHeader"]));
			this.ghMaterialCut = ((DataDynamics.ActiveReports.GroupHeader)(this.Sections["ghMaterialCut"]));
			this.Detail = ((DataDynamics.ActiveReports.Detail)(this.Sections["Detail"]));
			this.GroupFooter1 = ((DataDynamics.ActiveReports.GroupFooter)(this.Sections["GroupFooter1"]));
			this.PageFooter = ((DataDynamics.ActiveReports.PageFooter)(this.Sections["PageFooter"]));
			// In the page header, positions 0 and 1 must be labels and position 2 must be a text
			// box.
			this.Label1 = ((DataDynamics.ActiveReports.Label)(this.PageHeader.Controls[0]));
			this.Label4 = ((DataDynamics.ActiveReports.Label)(this.PageHeader.Controls[1]));
			this.TextBox7 = ((DataDynamics.ActiveReports.TextBox)(this.PageHeader.Controls[2]));
			// ghMaterialCut holds fourteen controls, with three text boxes at positions 1 to 3 and
			// a line at position 11, and the rest labels. Each index must agree with the control
			// order and type in the layout.
			this.Label3 = ((DataDynamics.ActiveReports.Label)(this.ghMaterialCut.Controls[0]));
			this.TextBox4 = ((DataDynamics.ActiveReports.TextBox)(this.ghMaterialCut.Controls[1]));
			this.TextBox5 = ((DataDynamics.ActiveReports.TextBox)(this.ghMaterialCut.Controls[2]));
			this.TextBox6 = ((DataDynamics.ActiveReports.TextBox)(this.ghMaterialCut.Controls[3]));
			this.Label6 = ((DataDynamics.ActiveReports.Label)(this.ghMaterialCut.Controls[4]));
			this.Label7 = ((DataDynamics.ActiveReports.Label)(this.ghMaterialCut.Controls[5]));
			this.Label8 = ((DataDynamics.ActiveReports.Label)(this.ghMaterialCut.Controls[6]));
			this.Label9 = ((DataDynamics.ActiveReports.Label)(this.ghMaterialCut.Controls[7]));
			this.Label10 = ((DataDynamics.ActiveReports.Label)(this.ghMaterialCut.Controls[8]));
			this.Label11 = ((DataDynamics.ActiveReports.Label)(this.ghMaterialCut.Controls[9]));
			this.Label12 = ((DataDynamics.ActiveReports.Label)(this.ghMaterialCut.Controls[10]));
			this.Line1 = ((DataDynamics.ActiveReports.Line)(this.ghMaterialCut.Controls[11]));
			this.Label13 = ((DataDynamics.ActiveReports.Label)(this.ghMaterialCut.Controls[12]));
			this.Label14 = ((DataDynamics.ActiveReports.Label)(this.ghMaterialCut.Controls[13]));
			// The Detail section holds seven text boxes at positions 0 to 6 and a line at position
			// 7.
			this.TextBox1 = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[0]));
			this.TextBox3 = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[1]));
			this.TextBox8 = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[2]));
			this.TextBox9 = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[3]));
			this.TextBox10 = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[4]));
			this.TextBox11 = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[5]));
			this.TextBox12 = ((DataDynamics.ActiveReports.TextBox)(this.Detail.Controls[6]));
			this.Line2 = ((DataDynamics.ActiveReports.Line)(this.Detail.Controls[7]));
		}
	}
}
