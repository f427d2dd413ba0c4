/*
 * Shows a rendered report in a viewer window with a File menu for exporting it. A caller hands
 * over the document, plus an XML string kept in m_sXml, through SetReport before showing the form.
 * The PDF and rich-text handlers then write viewer1.Document to a file the user picks. Each export
 * handler records the process's current directory and restores it afterwards. Exit closes the form
 * with DialogResult.OK, and the help button or F1 opens the introduction topic of the help file.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.IO;



namespace WeltaRia
{
	public class frmReportViewer : System.Windows.Forms.Form
	{
        private const string HELP_FILE_NAME = "CenterPoint.chm";
        private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";
        private System.Windows.Forms.HelpProvider hpHelpProvider;
        private System.Windows.Forms.MainMenu mainMenu1;
        private System.Windows.Forms.MenuItem menuItemFile;
        private System.Windows.Forms.MenuItem menuItemFileExport;
        private System.Windows.Forms.MenuItem menuItemFileExportPDF;
        private System.Windows.Forms.MenuItem menuItemFileExit;
        private System.Windows.Forms.MenuItem menuItem5;
        private System.Windows.Forms.MenuItem menuItemFileExportRichText;
        private System.Windows.Forms.MenuItem menuItemExportDataSource;
        private System.ComponentModel.IContainer components;
        private string m_sXml;
        private DataDynamics.ActiveReports.Viewer.Viewer viewer1;

		public frmReportViewer()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

            hpHelpProvider = new System.Windows.Forms.HelpProvider();
            this.HelpButton = true;
            hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);
		}


        /// <summary>
        /// Must be called before any export, because the export handlers read viewer1.Document. The
        /// xml argument is only stored.
        /// </summary>
        public void SetReport(DataDynamics.ActiveReports.Document.Document doc, string sXml)
        {
            this.viewer1.Document = doc;
            m_sXml = sXml;
        }

        
        /// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// disposing is false when this runs from the finalizer, and managed components must
			// not be touched then. components owns mainMenu1 through the container given to its
			// constructor.
			if( disposing )
			{
				if (components != null) 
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
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmReportViewer));
            this.viewer1 = new DataDynamics.ActiveReports.Viewer.Viewer();
            this.mainMenu1 = new System.Windows.Forms.MainMenu(this.components);
            this.menuItemFile = new System.Windows.Forms.MenuItem();
            this.menuItemFileExport = new System.Windows.Forms.MenuItem();
            this.menuItemFileExportPDF = new System.Windows.Forms.MenuItem();
            this.menuItemFileExportRichText = new System.Windows.Forms.MenuItem();
            this.menuItemExportDataSource = new System.Windows.Forms.MenuItem();
            this.menuItem5 = new System.Windows.Forms.MenuItem();
            this.menuItemFileExit = new System.Windows.Forms.MenuItem();
            this.SuspendLayout();
            // 
            // viewer1
            // 
            this.viewer1.BackColor = System.Drawing.SystemColors.Control;
            resources.ApplyResources(this.viewer1, "viewer1");
            this.viewer1.Name = "viewer1";
            this.viewer1.ReportViewer.CurrentPage = 0;
            this.viewer1.ReportViewer.MultiplePageCols = 3;
            this.viewer1.ReportViewer.MultiplePageRows = 2;
            this.viewer1.ReportViewer.ViewType = DataDynamics.ActiveReports.Viewer.ViewType.Normal;
            this.viewer1.TableOfContents.Text = "Contents";
            this.viewer1.TableOfContents.Width = 200;
            this.viewer1.Toolbar.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            // 
            // mainMenu1
            // 
            this.mainMenu1.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuItemFile});
            // 
            // menuItemFile
            // 
            this.menuItemFile.Index = 0;
            this.menuItemFile.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuItemFileExport,
            this.menuItem5,
            this.menuItemFileExit});
            resources.ApplyResources(this.menuItemFile, "menuItemFile");
            // 
            // menuItemFileExport
            // 
            this.menuItemFileExport.Index = 0;
            this.menuItemFileExport.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuItemFileExportPDF,
            this.menuItemFileExportRichText,
            this.menuItemExportDataSource});
            resources.ApplyResources(this.menuItemFileExport, "menuItemFileExport");
            // 
            // menuItemFileExportPDF
            // 
            this.menuItemFileExportPDF.Index = 0;
            resources.ApplyResources(this.menuItemFileExportPDF, "menuItemFileExportPDF");
            this.menuItemFileExportPDF.Click += new System.EventHandler(this.menuItemFileExportPDF_Click);
            // 
            // menuItemFileExportRichText
            // 
            this.menuItemFileExportRichText.Index = 1;
            resources.ApplyResources(this.menuItemFileExportRichText, "menuItemFileExportRichText");
            this.menuItemFileExportRichText.Click += new System.EventHandler(this.menuItemFileExportRichText_Click);
            // 
            // menuItemExportDataSource
            // 
            this.menuItemExportDataSource.Index = 2;
            resources.ApplyResources(this.menuItemExportDataSource, "menuItemExportDataSource");
            this.menuItemExportDataSource.Click += new System.EventHandler(this.menuItemExportDataSource_Click);
            // 
            // menuItem5
            // 
            this.menuItem5.Index = 1;
            resources.ApplyResources(this.menuItem5, "menuItem5");
            // 
            // menuItemFileExit
            // 
            this.menuItemFileExit.Index = 2;
            resources.ApplyResources(this.menuItemFileExit, "menuItemFileExit");
            this.menuItemFileExit.Click += new System.EventHandler(this.menuItemFileExit_Click);
            // 
            // frmReportViewer
            // 
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this.viewer1);
            this.Menu = this.mainMenu1;
            this.Name = "frmReportViewer";
            this.ShowInTaskbar = false;
            this.ResumeLayout(false);

		}
        #endregion

        private void menuItemFileExportPDF_Click(object sender, System.EventArgs e)
        {
            // The directory is saved here and set back at the end, so the dialog cannot leave the
            // working directory changed.
            String sDirectory = Directory.GetCurrentDirectory();

            DataDynamics.ActiveReports.Export.Pdf.PdfExport pdf = new DataDynamics.ActiveReports.Export.Pdf.PdfExport();
            SaveFileDialog resultsFile = new SaveFileDialog();
            resultsFile.DefaultExt = "pdf";
            resultsFile.Filter = "PDF Files(*.pdf)|*.pdf|All files (*.*)|*.*";
            resultsFile.Title = "Save File As";
            resultsFile.AddExtension = true;
            resultsFile.CreatePrompt = false;
            resultsFile.RestoreDirectory = true;

            DialogResult diagResults = resultsFile.ShowDialog(this);
            // Cancelling writes nothing. The using block closes the chosen file's stream once the
            // PDF is written, before the dialog is disposed.
            if (diagResults == DialogResult.OK)
            {
                using (Stream exportStream = resultsFile.OpenFile())
                {
                    pdf.Export(viewer1.Document, exportStream);
                }
            }
            resultsFile.Dispose();
            resultsFile = null;
            pdf = null;

            Directory.SetCurrentDirectory(sDirectory);
        }

        private void menuItemFileExit_Click(object sender, System.EventArgs e)
        {
            // Setting DialogResult lets a caller of ShowDialog see OK, and Close then ends the
            // form.
            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        private void menuItemFileExportRichText_Click(object sender, System.EventArgs e)
        {
            String sDirectory = Directory.GetCurrentDirectory();

            // Follows the same flow as the PDF handler, with an RTF exporter and .rtf as the
            // default extension.
            DataDynamics.ActiveReports.Export.Rtf.RtfExport pdf = new DataDynamics.ActiveReports.Export.Rtf.RtfExport();
            SaveFileDialog resultsFile = new SaveFileDialog();
            resultsFile.DefaultExt = "rtf";
            resultsFile.Filter = "Rich Text Files(*.rtf)|*.rtf|All files (*.*)|*.*";
            resultsFile.Title = "Save File As";
            resultsFile.AddExtension = true;
            resultsFile.CreatePrompt = false;
            resultsFile.RestoreDirectory = true;

            DialogResult diagResults = resultsFile.ShowDialog(this);
            if (diagResults == DialogResult.OK)
            {
                using (Stream exportStream = resultsFile.OpenFile())
                {
                    pdf.Export(viewer1.Document, exportStream);
                }
            }
            resultsFile.Dispose();
            resultsFile = null;
            pdf = null;

            Directory.SetCurrentDirectory(sDirectory);
        }

        private void menuItemExportDataSource_Click(object sender, System.EventArgs e)
        {
            // This handler also saves the current directory and restores it after the dialog
            // closes.
            String sDirectory = Directory.GetCurrentDirectory();

            SaveFileDialog resultsFile = new SaveFileDialog();
            resultsFile.DefaultExt = "rtf";
            resultsFile.Filter = "XML Files(*.xml)|*.xml|All files (*.*)|*.*";
            resultsFile.Title = "Save File As";
            resultsFile.AddExtension = true;
            resultsFile.CreatePrompt = false;
            resultsFile.RestoreDirectory = true;

            resultsFile.ShowDialog(this);
            MessageBox.Show("TODO: save file to file system");
            
            Directory.SetCurrentDirectory(sDirectory);
        }
	}
}
