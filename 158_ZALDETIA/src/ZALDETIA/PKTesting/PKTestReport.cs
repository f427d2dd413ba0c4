/*
 * Loads the PK test layout, exposes its XMLDataSource as ds, and writes today's short date into
 * the page header control named TextBox1, if one exists.
 */
using System;
using DataDynamics.ActiveReports;
using DataDynamics.ActiveReports.Document;


namespace ZALDETIA.PKTesting
{
	internal class PKTestReport : DataDynamics.ActiveReports.ActiveReport
	{
		public DataDynamics.ActiveReports.DataSources.XMLDataSource ds;
		private DataDynamics.ActiveReports.TextBox txtDate;

		public PKTestReport()
		{

			InitializeReport();

			// txtDate stays null when no header control matches, so the date is written only if
			// one was found.
			if(txtDate!=null)
			{
				this.txtDate.Text = System.DateTime.Now.ToShortDateString();
            }

		}

		#region ActiveReports Designer generated code
		public void InitializeReport()
		{
            this.LoadLayout(this.GetType(), "ZALDETIA.ActiveReports.PKTestReport.rpx");
            ds = (DataDynamics.ActiveReports.DataSources.XMLDataSource)this.DataSource;
			foreach(DataDynamics.ActiveReports.ARControl ctrl in this.Sections["PageHeader"].Controls)
			{
				// Matching is case-insensitive through ToUpper, so "textBox1" also binds. If
				// several controls match, the last one wins.
				switch(ctrl.Name.ToUpper())
				{
					case "TEXTBOX1":
						txtDate=(TextBox)ctrl;
						break;
				} 
			} 
		} 
		#endregion
	}
}
