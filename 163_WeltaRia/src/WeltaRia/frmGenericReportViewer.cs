/*
 * Hosts a report wrapper in a dialog-style form. The constructor builds an ActiveReportViewer for
 * the report's layout type, adds its control to the form and hands it the report. The File menu's
 * export items ask the viewer for its current document and export it as PDF or RTF, while Exit
 * closes the form with an OK result. Context help on the form opens a fixed topic in a compiled
 * help file. On dispose the form releases the report, then the viewer, then the designer
 * components.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using ZALDETIA.ActiveReports;
using ZALDETIA.Reporting;
using ZALDETIA.ApplicationObject;
using System.Xml.XPath;

namespace WeltaRia
{
    public class frmGenericReportViewer : System.Windows.Forms.Form
    {
        private HelpProvider hpHelpProvider;
        private const string HELP_FILE_NAME = "CalnoVio.chm";
        private const string HELP_FILE_TOPIC = @"CalnoVio/Intro_to_CalnoVio/Introduction_to_CalnoVio.htm";
        private System.Type m_assemblyType;
		private ZALDETIA.ActiveReports.ActiveReportWrapper m_oActiveReport;
        private ZALDETIA.ActiveReports.ActiveReportViewer viewer1;
        private System.Windows.Forms.MainMenu mainMenu1;
        private System.Windows.Forms.MenuItem menuItemFile;
        private System.Windows.Forms.MenuItem menuItemFileExport;
        private System.Windows.Forms.MenuItem menuItemFileExportPDF;
        private System.Windows.Forms.MenuItem menuItemFileExit;
        private System.Windows.Forms.MenuItem menuItem5;
		private System.Windows.Forms.MenuItem menuItemFileExportRichText;
        // Required designer variable.
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// InitializeComponent runs first so the menu and components container exist before the
        /// help provider and viewer are set up. assemblyType is only stored; nothing in this form
        /// reads it back.
        /// </summary>
        public frmGenericReportViewer(System.Type assemblyType, System.Drawing.Icon FormIcon, ZALDETIA.ActiveReports.ActiveReportWrapper report)
        {
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();
            //Ensure the help provider is initialized
            hpHelpProvider = new HelpProvider();
            //Set the HelpButtonFlag
            this.HelpButton = true;
            //Set the namespace of of the help file
            this.hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
            //Set the help keyword of the current control
            this.hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
            //Set the help navigator
            this.hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
            //Set the showhelp flag
            this.hpHelpProvider.SetShowHelp(this, true);
            m_assemblyType = assemblyType;
            this.Icon = FormIcon;
            // The viewer cannot be created in InitializeComponent, because its constructor needs
            // report.LayoutType, which is only available from the constructor argument.
            this.viewer1 = new ActiveReportViewer(report.LayoutType);

            // The viewer's ViewerControl joins the form's control tree, not the viewer object
            // itself.
            this.Controls.Add(this.viewer1.ViewerControl);
            m_oActiveReport = report;
            // The same report object is also kept in m_oActiveReport so that Dispose can release
            // it.
            viewer1.SetDocument(report);
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            if( disposing )
            {
				// The report is released before the viewer that displays it. The field is passed
				// by ref, so the helper works on the field itself rather than on a copy of the
				// reference.
				ZALDETIA.Reporting.ReportHelper.DisposeReport(ref this.m_oActiveReport);

                // This needs to be properly garbage collected
                if (viewer1 != null)
                {
                    viewer1.Dispose();
                    // Nulling the field after disposal makes a repeated Dispose call skip this
                    // block.
                    viewer1 = null;
                }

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
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmGenericReportViewer));
            this.mainMenu1 = new System.Windows.Forms.MainMenu(this.components);
            this.menuItemFile = new System.Windows.Forms.MenuItem();
            this.menuItemFileExport = new System.Windows.Forms.MenuItem();
            this.menuItemFileExportPDF = new System.Windows.Forms.MenuItem();
            this.menuItemFileExportRichText = new System.Windows.Forms.MenuItem();
            this.menuItem5 = new System.Windows.Forms.MenuItem();
            this.menuItemFileExit = new System.Windows.Forms.MenuItem();
            this.SuspendLayout();
            this.mainMenu1.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
                    this.menuItemFile});
            this.menuItemFile.Index = 0;
            this.menuItemFile.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
                    this.menuItemFileExport,
                    this.menuItem5,
                    this.menuItemFileExit});
            resources.ApplyResources(this.menuItemFile, "menuItemFile");
            this.menuItemFileExport.Index = 0;
            this.menuItemFileExport.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
                    this.menuItemFileExportPDF,
                    this.menuItemFileExportRichText});
            resources.ApplyResources(this.menuItemFileExport, "menuItemFileExport");
            this.menuItemFileExportPDF.Index = 0;
            resources.ApplyResources(this.menuItemFileExportPDF, "menuItemFileExportPDF");
            this.menuItemFileExportPDF.Click += new System.EventHandler(this.menuItemFileExportPDF_Click);
            this.menuItemFileExportRichText.Index = 1;
            resources.ApplyResources(this.menuItemFileExportRichText, "menuItemFileExportRichText");
            this.menuItemFileExportRichText.Click += new System.EventHandler(this.menuItemFileExportRichText_Click);
            this.menuItem5.Index = 1;
            resources.ApplyResources(this.menuItem5, "menuItem5");
            this.menuItemFileExit.Index = 2;
            resources.ApplyResources(this.menuItemFileExit, "menuItemFileExit");
            this.menuItemFileExit.Click += new System.EventHandler(this.menuItemFileExit_Click);
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Menu = this.mainMenu1;
            this.Name = "frmGenericReportViewer";
            this.ShowInTaskbar = false;
            this.ResumeLayout(false);
        }
        #endregion

        private void menuItemFileExportPDF_Click(object sender, System.EventArgs e)
        {
			// Exports whatever document the viewer holds at the time of the click, passing this
			// form to the export call.
			viewer1.GetDocument().ExportPDFToUserSpecifiedFile(this);
        }
        private void menuItemFileExit_Click(object sender, System.EventArgs e)
        {
			// Setting DialogResult means a ShowDialog caller receives OK even though the form is
			// closed from a menu item rather than a dialog button.
			this.DialogResult = DialogResult.OK;
            this.Close();
        }
        private void menuItemFileExportRichText_Click(object sender, System.EventArgs e)
        {
			viewer1.GetDocument().ExportRTFToUserSpecifiedFile(this);
        }
    }
}
