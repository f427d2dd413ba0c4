/*
 * Shows a certify report for a single quote in a maximized dialog with Accept and Decline buttons,
 * which close it with OK or Cancel. The constructor caches the icon, title, application object and
 * quote, and picks the data access source. When the form loads, DisplayReport builds an
 * IInvoiceCreator by reflection from configuration and has it write the quote to a temporary XML
 * file. It then finds the report definition named by the CertifyReport setting, generates that
 * report from the XML and hosts a viewer in panel4. Dispose releases the generated report and the
 * viewer.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using ZALDETIA.ActiveReports;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.Errorhandler;
using ZALDETIA.IDataAccess;
using ZALDETIA.IInvoiceCreator;
using ZALDETIA.Reporting;


namespace WeltaRia.DisplayCertifyReport
{
    internal class FormShowReport : Form
    {
        //Help System variables
        private HelpProvider hpHelpProvider;
        private const String HELP_FILE_NAME = "CenterPoint.chm";
        private const String HELP_FILE_TOPIC = "CenterPoint/The_CenterPoint_Toolbar/Select_Report_Form.htm";

        clsApplicationObject oAppObject;
        clsQuotation oQuote;
        IDataAccess oDataAccess;
        ActiveReportWrapper m_oActiveReport;
        private System.Windows.Forms.Panel panel1;
        private System.Windows.Forms.Panel panel2;
        private System.Windows.Forms.Panel panel3;
        private System.Windows.Forms.Panel panel4;
        private System.Windows.Forms.Label label1;
        private ActiveReportViewer viewer1;
        private System.Windows.Forms.Button btnDecline;
        private System.Windows.Forms.Button btnAccept;
		
		private System.ComponentModel.Container components = null;

        // Constructor 
        public FormShowReport(System.Drawing.Icon icon, string Name, clsApplicationObject AppObject, clsQuotation Quote)
        {
            // Required for Win Form Designer support
            InitializeComponent();

            //Set up the help provider
            //assicate help topic with this form
            hpHelpProvider = new System.Windows.Forms.HelpProvider();
            this.HelpButton = true;
			hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			hpHelpProvider.SetHelpKeyword(this,HELP_FILE_TOPIC);
			hpHelpProvider.SetHelpNavigator(this,HelpNavigator.Topic);
            hpHelpProvider.SetShowHelp(this, true);

            //Cache the Icon & Set the Text Form Header
            Icon = icon;
            Text = Name;
            oAppObject = AppObject;
            oQuote = Quote;
            // Manufacturer users package the quote through the remote SQL data access; all other
            // users go through the local one.
            if (oAppObject.User.Manufacturer)
            {
                oDataAccess = oAppObject.RemoteDataAccessSQL;
            }
            else
            {
                oDataAccess = oAppObject.LocalDataAccess;
            }
        }

		protected override void Dispose(bool Disposing)
		{
            if (Disposing)
            {
                // viewer1 is created at run time rather than by the designer, so it is not in
                // components and must be disposed here. It is still null if no report was ever
                // shown.
                ReportHelper.DisposeReport(ref m_oActiveReport);

                if (viewer1 != null)
                {
                    viewer1.Dispose();
                    viewer1 = null;
                }
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(Disposing);
		}



        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(FormShowReport));
            this.panel1 = new System.Windows.Forms.Panel();
            this.btnDecline = new System.Windows.Forms.Button();
            this.btnAccept = new System.Windows.Forms.Button();
            this.panel2 = new System.Windows.Forms.Panel();
            this.panel4 = new System.Windows.Forms.Panel();
            this.panel3 = new System.Windows.Forms.Panel();
            this.label1 = new System.Windows.Forms.Label();
            this.panel1.SuspendLayout();
            this.panel2.SuspendLayout();
            this.panel3.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.btnDecline);
            this.panel1.Controls.Add(this.btnAccept);
            resources.ApplyResources(this.panel1, "panel1");
            this.panel1.Name = "panel1";
            // 
            // btnDecline
            // 
            resources.ApplyResources(this.btnDecline, "btnDecline");
            this.btnDecline.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnDecline.Name = "btnDecline";
            // 
            // btnAccept
            // 
            resources.ApplyResources(this.btnAccept, "btnAccept");
            this.btnAccept.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnAccept.Name = "btnAccept";
            // 
            // panel2
            // 
            this.panel2.Controls.Add(this.panel4);
            this.panel2.Controls.Add(this.panel3);
            resources.ApplyResources(this.panel2, "panel2");
            this.panel2.Name = "panel2";
            // 
            // panel4
            // 
            resources.ApplyResources(this.panel4, "panel4");
            this.panel4.Name = "panel4";
            // 
            // panel3
            // 
            this.panel3.Controls.Add(this.label1);
            resources.ApplyResources(this.panel3, "panel3");
            this.panel3.Name = "panel3";
            // 
            // label1
            // 
            resources.ApplyResources(this.label1, "label1");
            this.label1.Name = "label1";
            // 
            // FormShowReport
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.panel2);
            this.Controls.Add(this.panel1);
            this.Name = "FormShowReport";
            this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
            this.Load += new System.EventHandler(this.FormShowReport_Load);
            this.panel1.ResumeLayout(false);
            this.panel2.ResumeLayout(false);
            this.panel3.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        private void FormShowReport_Load(object sender, EventArgs e)
        {
            // ok show the report
            DisplayReport();
        }

        /// <summary>
        /// Creates the configured Invoice XML Writer used to package the selected quote
        /// </summary>
        private IInvoiceCreator CreateInvoiceObject()
        {
            string sAssemblyPath;
            string sClassName;
            IInvoiceCreator obj = null;

            sAssemblyPath = oAppObject.AppConfig.InvoiceXMLAssembly;
            sClassName = oAppObject.AppConfig.InvoiceXMLClass;

            // Assembly.Load expects an assembly name, not a file path. It throws when the assembly
            // cannot be found, and DisplayReport's catch block reports that exception.
            Assembly assembly = Assembly.Load(sAssemblyPath);
            if (assembly != null)
            {
                // Matches the class name case-insensitively. CreateInstance returns null when no
                // type matches, which becomes the exception below. A type that does not implement
                // IInvoiceCreator makes the cast throw instead.
                obj = (IInvoiceCreator)assembly.CreateInstance(sClassName, true);
                if (obj == null)
                    throw new ApplicationException("Could not create Invoice XML object " + sAssemblyPath + "." + sClassName);
            }
            
            return obj;
        }

        // Show the report to the user
        private void DisplayReport()
        {
            // Holds the quote's client ID as its only entry; it is the filter passed to
            // GetAllActiveReports.
            List<Guid> manName = new List<Guid>();
            try
            {
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor;
                string sTempXML = "";
                // With no quote the form stays empty and no error is shown.
                if (oQuote != null)
                {
                    bool bShowTwoStepPrices = (oAppObject.User.ValidateSecurity("TwoStepUser") || oAppObject.User.ValidateSecurity("TwoStep"));
                    bool bManufViewOrders = (oAppObject.User.Manufacturer || oAppObject.User.ValidateSecurity("CanViewManufacturerReports"));

                    // create the XML using the configured Invoice XML creator
                    IInvoiceCreator xmlWriter = CreateInvoiceObject();
                    
                    string AssemblyPath = System.Reflection.Assembly.GetExecutingAssembly().Location;
                    // Builds a file name next to the executing assembly from a new GUID, for
                    // example "<dir>\<guid>.xml", or "<dir>\<guid>.xml.enc" when encryption is
                    // configured. A fresh GUID on each call keeps separate forms from sharing one
                    // file.
                    sTempXML = System.IO.Path.GetDirectoryName(AssemblyPath) + "\\" + Guid.NewGuid().ToString() + ".xml";
                    if (oAppObject.AppConfig.EncryptReportingXMLFile)
                        sTempXML += ".enc";

                    xmlWriter.PackageQuote(sTempXML, oQuote, oAppObject.User, oDataAccess, oAppObject.AppConfig);

                    manName.Add(oQuote.ClientID);

                    // now download the report definitions
                    var fileType = oAppObject.LocalDataAccess.GetAllActiveReports(manName, true, oAppObject.AppConfig.ManufacturerSeeAllReports, new List<ReportQuoteNum>(new ReportQuoteNum[1]));
                    
                    // check to see if certify reporting is enabled
                    ActiveReport currentReport = null;
                    foreach (ActiveReport oReport in fileType)
                    {
                        // Uses exact, case-sensitive string equality, and the first match wins. If
                        // nothing matches, no viewer is created and panel4 stays blank without any
                        // message.
                        if (oReport.Name == oAppObject.AppConfig.CertifyReport)
                        {
                            // this is a certify report
                            currentReport = oReport;
                            break;
                        }
                    }

                    var sourceFile = oAppObject.AppConfig.CertifyReport;
                    if (currentReport != null)
                    {
                        // The whole fetched report list is passed along with the chosen
                        // definition.
                        m_oActiveReport = ReportHelper.GenerateReport(sTempXML, true, currentReport.Definition, currentReport.RecordSetPattern, fileType,
                            false, currentReport.LayoutType,currentReport.ScriptReferences, oAppObject.AppConfig.ActiveReportsTimeout);

                        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;

                        viewer1 = new ActiveReportViewer(m_oActiveReport.LayoutType);
                        panel4.Controls.Add(viewer1.ViewerControl);
                        // ok now that we have the data and the tools, put the whole thing together and call it a day
                        viewer1.SetDocument(m_oActiveReport);
                    }
                    // Cleanup files created when generating the report.
                    FileInfo df = new FileInfo(sTempXML);
                    // This deletion runs only after GenerateReport has returned, so the XML is
                    // still present while the report is generated.
                    if(df.Exists)
                        df.Delete();
                }
            }
            catch (Exception ex)
            {
                // Any exception from loading the creator, packaging, fetching or generating is
                // shown in a dialog owned by this form. The form stays open.
                ErrorHandler e = new ErrorHandler(ex);
                e.ShowDialog(this);
            }
            // Runs on the success path, the error path and the null-quote path, so the wait cursor
            // never outlives this method.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default;
        }
    }
}
