using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace ZALDETIA.QuoteManagement
{
	/// <summary>
	/// The form for reporting on the list of Quotes that could not be restored from Archive
	/// </summary>
	public class RestoreQuotesFromArchiveReport : System.Windows.Forms.Form
	{
		#region Designer Variables

		private System.Windows.Forms.HelpProvider hpHelpProvider;

		private System.ComponentModel.IContainer components;
        private ListView listViewReport;
        private ColumnHeader columnHeaderQuoteNumber;
        private ColumnHeader columnHeaderMessage;

		#endregion

		#region Read/Write Variables

		private const string HELP_FILE_NAME				= "CenterPoint.chm";
		private const string HELP_FILE_TOPIC			= "CenterPoint/The_CenterPoint_Toolbar/Restoring_Archived_Quotes.htm";

		#endregion

		#region Constructors / Destructors

		/// <summary>
		/// Public Constructor
		/// </summary>
		/// <param name="data">List of data that needs to be reported on</param>
		/// <param name="FormIcon">Icon to use for the form</param>
		public RestoreQuotesFromArchiveReport(ArchiveRestoreReportList data,System.Drawing.Icon FormIcon)
		{			
			this.InitializeComponent();
            this.Icon = FormIcon;
			#region Help File Setup

			this.hpHelpProvider			= new HelpProvider();
			// The caption help button only appears when the form has no minimize or maximize box.
			this.HelpButton				= true;
			this.hpHelpProvider.HelpNamespace	= HELP_FILE_NAME;

			// With the Topic navigator, F1 opens this page inside the help file named above.
			this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
			this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
			this.hpHelpProvider.SetShowHelp(this, true);

			#endregion

			// Once the form is initialized, display the data
			this.DisplayData(data);
		}

		#endregion

		#region Private Functions		

		/// <summary>
		/// Function used to handle the displaying of the restore report entries in the list
		/// </summary>
		/// <param name="data">Report entries that need to be displayed</param>
		private void DisplayData(ArchiveRestoreReportList data)
		{
            // BeginUpdate and EndUpdate stop a redraw for each item. Clear makes a repeat call
            // replace the rows instead of appending.
            listViewReport.BeginUpdate();
            listViewReport.Items.Clear();

            foreach (ArchiveRestoreReport oReport in data)
            {
                ListViewItem newItem = new ListViewItem();
                newItem.Text = oReport.QuoteNumber;
                // The Tag keeps the whole report, so a double-click can reach its exception.
                newItem.Tag = oReport;
                newItem.SubItems.Add( oReport.Status );
                listViewReport.Items.Add(newItem);
            }

            listViewReport.EndUpdate();
		}
		#endregion

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(RestoreQuotesFromArchiveReport));
            this.listViewReport = new System.Windows.Forms.ListView();
            this.columnHeaderQuoteNumber = new System.Windows.Forms.ColumnHeader();
            this.columnHeaderMessage = new System.Windows.Forms.ColumnHeader();
            this.SuspendLayout();
            // 
            // listViewReport
            // 
            this.listViewReport.Columns.AddRange(new System.Windows.Forms.ColumnHeader[] {
            this.columnHeaderQuoteNumber,
            this.columnHeaderMessage});
            resources.ApplyResources(this.listViewReport, "listViewReport");
            this.listViewReport.FullRowSelect = true;
            this.listViewReport.MultiSelect = false;
            this.listViewReport.Name = "listViewReport";
            this.listViewReport.UseCompatibleStateImageBehavior = false;
            this.listViewReport.View = System.Windows.Forms.View.Details;
            this.listViewReport.DoubleClick += new System.EventHandler(this.listViewReport_DoubleClick);
            // 
            // columnHeaderQuoteNumber
            // 
            resources.ApplyResources(this.columnHeaderQuoteNumber, "columnHeaderQuoteNumber");
            // 
            // columnHeaderMessage
            // 
            resources.ApplyResources(this.columnHeaderMessage, "columnHeaderMessage");
            // 
            // RestoreQuotesFromArchiveReport
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.listViewReport);
            this.Name = "RestoreQuotesFromArchiveReport";
            this.ResumeLayout(false);
        }
		#endregion

        private void listViewReport_DoubleClick(object sender, EventArgs e)
        {
            // MultiSelect is off, so at most one row is selected. A double-click on empty space
            // selects nothing.
            if (listViewReport.SelectedItems != null && listViewReport.SelectedItems.Count == 1)
            {
                // Every row's Tag is set by DisplayData, so this cast holds.
                ArchiveRestoreReport report = (ArchiveRestoreReport)listViewReport.SelectedItems[0].Tag;
                if (report.Exception != null)
                {
                    using (ZALDETIA.Errorhandler.ErrorHandler oEH = new ZALDETIA.Errorhandler.ErrorHandler(this.Icon, report.Exception))
                    {
                        oEH.ShowDialog(this);
                    }
                }
            }
        }
	}
}
