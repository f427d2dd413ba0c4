/*
 * Shows a generated report in a Windows Forms window where the user can view, print or export it,
 * with a separate tablet layout that replaces the menu with large buttons. A caller sets the
 * tablet properties, calls one of the Initialize overloads, and then calls DisplayReport or
 * DoReport. The report is then either printed at once or placed in a new viewer control inside
 * pnlReport. The arguments stored by Initialize are read later by report generation, the
 * external-app button, signature capture and tablet export, so Initialize must run first. Tablet
 * buttons record the chosen action and PDFLocation, then close the form; the closing handler saves
 * the bounds, may export a PDF and raises InvoiceClosing.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Printing;
using System.IO;
using System.Windows.Forms;

using WeltaRia.ProgrammingPoints;
using ZALDETIA.ActiveReports;
using ZALDETIA.ApplicationObject;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using ZALDETIA.CommonLibrary.UI;
using ZALDETIA.Errorhandler;
using ZALDETIA.IReportInterface;
using ZALDETIA.Reporting;

namespace ReportViewer
{
	/// <summary>
	/// Summary description for invoice.
	/// </summary>
	public class Invoice : System.Windows.Forms.Form, IReportViewerInterface
	{
		#region Data Members
		/// <summary>
		/// Bounds remembered through FormLocation/FormSize or saved when the form closes;
		/// Invoice_Shown restores them in tablet mode.
		/// </summary>
		private Point m_pFormLocation;
		private	Size	m_sFormSize;
		private	bool	m_bReportPrinted;
		/// <summary>
		/// Tool IDs compared against in viewer1_ToolClick.
		/// </summary>
		private const int PRINT_BUTTON_ID = 2;
		private const int EMAIL_BUTTON_ID = 9993;
		private const int PRINT_SOC_BUTTON_ID = 9994;
		/// <summary>
		/// The report currently shown or printed; Dispose releases it through ReportHelper.
		/// </summary>
		private	ActiveReportWrapper	m_oActiveReport = null;
		private bool					m_bInTabletMode	= false;
		/// <summary>
		/// Snapshot of TabletModeAction taken at the end of Initialize. The tablet buttons
		/// overwrite TabletModeAction, so Invoice_Closing checks this copy to learn what the caller
		/// originally asked for.
		/// </summary>
		private TabletReportViewerAction m_eOriginalTabletModeAction;
		/// <summary>
		/// Null until Initialize runs.
		/// </summary>
		private ReportViewerArgs m_oArgs;
		private ActiveReportLayoutType m_eLayoutType;
		#endregion

		#region Controls
		private System.Windows.Forms.MainMenu mainMenu1;
		private System.Windows.Forms.MenuItem menuItem1;
		private System.Windows.Forms.MenuItem menuItem2;
		private System.Windows.Forms.MenuItem menuItemExportPDF;
		private System.Windows.Forms.MenuItem menuItemExportRTF;
		private System.Windows.Forms.MenuItem menuItemExportText;
		private System.Windows.Forms.MenuItem menuItemClose;
		private ActiveReportViewer viewer1;
		private System.Windows.Forms.MenuItem menuItemExportTIFF;
		private System.Windows.Forms.MenuItem menuItemFaxReport;
		private System.Windows.Forms.ImageList imageList1;
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.ToolStrip toolStrip1;
		private System.Windows.Forms.ToolStripButton toolStripButtonExport;
		private Panel pnlTablet;
		private Button btnTabletCancel;
		private Button btnTabletExport;
		private Button btnTabletSign;
		private Button btnTabletPrint;
		private Button btnTabletEmail;
		private Panel pnlReport;
		#endregion

		#region Events
		public event EventHandler InvoiceClosing;
		public event EventHandler FaxInvoice;
		public event SaveQuoteHandler SaveQuote;
		#endregion

		#region Properties
		public ActiveReportLayoutType LayoutType
		{
			get
			{
				// Before a report is generated, the type the caller set.
				return this.m_oActiveReport != null ? this.m_oActiveReport.LayoutType : this.m_eLayoutType;
			}
			set
			{
				this.m_eLayoutType = value;
			}
		}

		/// <summary>
		/// Gets or sets whether event driven code will be executed
		/// </summary>
		public bool InTabletMode
		{
			get
			{
				return this.m_bInTabletMode;
			}
			set
			{
				// If set to true, allow form to overlap toolstrip then
				if (value)
				{
					// The designer opens the form Maximized; switching to Normal without a border
					// lets the Size and Location applied later take effect.
					this.FormBorderStyle = FormBorderStyle.None;
					this.WindowState = FormWindowState.Normal;
				}
				m_bInTabletMode = value;
			}
		}

		/// <summary>
		/// After close, this tells the caller which tablet button was chosen: Email,
		/// ExportToSignatureCaptureApp or None. If the form closes another way, it keeps the value
		/// the caller set.
		/// </summary>
		public TabletReportViewerAction TabletModeAction { get; set; }

		/// <summary>
		/// Path of the exported PDF, set by DoExportTabletAction or by Invoice_Closing.
		/// </summary>
		public string PDFLocation { get; set; }

		/// <summary>
		/// Stays null unless signature capture returned signatures.
		/// </summary>
		public List<SignedDocumentSignature> Signatures { get; set; }

		// What the quoting client tells the viewer when it shows the form in its own process.
		public string DataPath { get; set; }
		public string ReportName { get; set; }
		public string XMLDefinition { get; set; }
		public string RecordSetPattern { get; set; }
		public List<ScriptReference> ScriptReferences { get; set; }
		public ActiveReportList AllActiveReports { get; set; }
		public Guid ID { get; set; }
		public string QuoteNumber { get; set; }
		public clsQuotation Quote { get; set; }
		public bool FaxReportOnly { get; set; }
		public bool QuoteIsReadOnly { get; set; }
		#endregion
		#region "Constructor"
		public Invoice()
		{
			//
			// Required for Windows Form Designer support
			//
			this.InitializeComponent();
			this.m_bReportPrinted	=	false;
			// AllowFax's setter has no body, so nothing shown makes this item visible again;
			// Initialize only renames it.
			menuItemFaxReport.Visible=	false;
			this.Shown+=new EventHandler(Invoice_Shown);
		}

		
		private void Invoice_Shown(object sender, EventArgs e)
		{

			// Reopens the form where the last Closing left it, or at the bounds given through
			// FormLocation/FormSize.
			if (this.InTabletMode)
			{
				this.Location = m_pFormLocation;
				this.Size = m_sFormSize;
			}
			// Setting TopMost on and straight off brings the form in front of other windows
			// without leaving it pinned there.
			this.TopMost = true;
			this.TopMost = false;
		}
		#endregion
		#region"Functions here"

		/// <summary>
		/// Public entry point to class
		/// </summary>
		/// <param name="args"></param>
		public void Initialize(ReportViewerArgs args)
		{
			this.m_oArgs = args;

			// Each export menu item appears only if the arguments allow that format.
			this.menuItemExportPDF.Visible = args.AllowPdfExportForReports;
			this.menuItemExportRTF.Visible = args.AllowRtfExportForReports;
			this.menuItemExportText.Visible = args.AllowTextExportForReports;
			this.menuItemExportTIFF.Visible = args.AllowTiffExportForReports;

			if (args.IconData != null)
			{
				// The icon bytes are copied into a stream and rewound to position 0 so the Icon
				// constructor reads them from the start.
				using (MemoryStream ms = new MemoryStream())				
				{                   
					ms.Write(args.IconData, 0, args.IconData.Length); 
					ms.Position = 0;

					this.Icon = new Icon(ms);
				}
			}

			this.toolStripButtonExport.Visible = args.ReportingExternalApp;	
			this.toolStripButtonExport.Text		= args.ReportingExternalAppLaunchButtonCaption;
			// The toolstrip holds only the external-app button, so it is shown only when that app
			// is configured and the form is not in tablet mode.
			this.toolStrip1.Visible				= !InTabletMode && args.ReportingExternalApp;


			this.Size = new System.Drawing.Size(args.Width, args.Height);
			this.Location = new System.Drawing.Point(args.LocationX, args.LocationY);

			this.pnlTablet.Visible = this.InTabletMode;

			// InTabletMode must already be set by this point; it decides both the panel visibility
			// and the menu clearing below.
			if (this.InTabletMode) 
			{
				// In tablet mode only the tablet panel buttons remain, so the menu is removed
				// entirely.
				mainMenu1.MenuItems.Clear();

				this.btnTabletSign.Enabled = !args.QuoteIsReadOnly;
			}

			if (args.UseEmailQueueForReports)
			{
				this.AllowFax = true;
				// With the email queue in use, the fax item is relabelled as Email. Its click
				// still only shows the not-supported message.
				this.menuItemFaxReport.Text = ReportingResources.Strings.Email;
			}

			this.m_eOriginalTabletModeAction = this.TabletModeAction;
		}

		/// <summary>
		/// Entry point when the quoting client shows the form in its own process: the same arguments the viewer
		/// program gets from it (see ReportViewerOutOfProcess.DisplayReport), so InTabletMode, TabletModeAction,
		/// QuoteIsReadOnly and QuoteNumber are set before this is called.
		/// </summary>
		public void Initialize(clsApplicationObject AppObject, clsQuotation Quote, AProgrammingPoints ProgrammingPoints)
		{
			this.Quote = Quote;

			// Base arguments come from the application object; the form's own bounds and tablet
			// settings are then laid over them.
			ReportViewerArgs args = ReportOutOfProcessLogic.InitializeOutOfProcessArguments(AppObject, Quote, ProgrammingPoints);
			// Until a size is given (FormSize), the form keeps its own bounds.
			Rectangle bounds = this.FormSize.IsEmpty ? this.Bounds : new Rectangle(this.FormLocation, this.FormSize);
			args.LocationX = bounds.X;
			args.LocationY = bounds.Y;
			args.Width = bounds.Width;
			args.Height = bounds.Height;
			args.InTabletMode = this.InTabletMode;
			args.TabletModeAction = this.TabletModeAction;
			args.QuoteIsReadOnly = this.QuoteIsReadOnly;
			args.QuoteNumber = this.QuoteNumber;
			args.QuoteName = (Quote != null) ? Quote.QuotationName : string.Empty;
			args.CustomerName = (Quote != null && Quote.clientinfo != null) ? Quote.clientinfo.JobName : string.Empty;
			args.UserName = (AppObject != null && AppObject.User != null) ? AppObject.User.UserFullName : string.Empty;
			// Without an application object, the signature size is -1 and the timeout is null.
			args.SignatureWidth = AppObject != null ? AppObject.AppConfig.TouchQuoteSignatureWidth : -1;
			args.SignatureHeight = AppObject != null ? AppObject.AppConfig.TouchQuoteSignatureHeight : -1;
			args.ActiveReportsTimeOut = AppObject != null ? AppObject.AppConfig.ActiveReportsTimeout : (int?)null;

			this.Initialize(args);
		}

		#region"Dispose"
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				// The report is released first, then the viewer that displays it. The viewer is
				// nulled so later code sees it as gone.
				ReportHelper.DisposeReport(ref this.m_oActiveReport);

				if (this.viewer1 != null)
				{
					this.viewer1.Dispose();
					this.viewer1 = null;
				}

				mainMenu1.Dispose();
				menuItem1.Dispose();
				menuItem2.Dispose();
				menuItemExportPDF.Dispose();
				menuItemExportRTF.Dispose();
				menuItemExportText.Dispose();
				menuItemClose.Dispose();
				menuItemExportTIFF.Dispose();
				menuItemFaxReport.Dispose();


				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
		#endregion

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Invoice));
            this.mainMenu1 = new System.Windows.Forms.MainMenu(this.components);
            this.menuItem1 = new System.Windows.Forms.MenuItem();
            this.menuItem2 = new System.Windows.Forms.MenuItem();
            this.menuItemExportPDF = new System.Windows.Forms.MenuItem();
            this.menuItemExportTIFF = new System.Windows.Forms.MenuItem();
            this.menuItemExportRTF = new System.Windows.Forms.MenuItem();
            this.menuItemExportText = new System.Windows.Forms.MenuItem();
            this.menuItemFaxReport = new System.Windows.Forms.MenuItem();
            this.menuItemClose = new System.Windows.Forms.MenuItem();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.toolStrip1 = new System.Windows.Forms.ToolStrip();
            this.toolStripButtonExport = new System.Windows.Forms.ToolStripButton();
            this.pnlTablet = new System.Windows.Forms.Panel();
            this.btnTabletCancel = new System.Windows.Forms.Button();
            this.btnTabletExport = new System.Windows.Forms.Button();
            this.btnTabletSign = new System.Windows.Forms.Button();
            this.btnTabletPrint = new System.Windows.Forms.Button();
            this.btnTabletEmail = new System.Windows.Forms.Button();
            this.pnlReport = new System.Windows.Forms.Panel();
            this.toolStrip1.SuspendLayout();
            this.pnlTablet.SuspendLayout();
            this.SuspendLayout();
            // 
            // mainMenu1
            // 
            this.mainMenu1.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuItem1});
            // 
            // menuItem1
            // 
            this.menuItem1.Index = 0;
            this.menuItem1.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuItem2,
            this.menuItemFaxReport,
            this.menuItemClose});
            resources.ApplyResources(this.menuItem1, "menuItem1");
            // 
            // menuItem2
            // 
            this.menuItem2.Index = 0;
            this.menuItem2.MenuItems.AddRange(new System.Windows.Forms.MenuItem[] {
            this.menuItemExportPDF,
            this.menuItemExportTIFF,
            this.menuItemExportRTF,
            this.menuItemExportText});
            resources.ApplyResources(this.menuItem2, "menuItem2");
            // 
            // menuItemExportPDF
            // 
            this.menuItemExportPDF.Index = 0;
            resources.ApplyResources(this.menuItemExportPDF, "menuItemExportPDF");
            this.menuItemExportPDF.Click += new System.EventHandler(this.menuItemExportPDF_Click);
            // 
            // menuItemExportTIFF
            // 
            this.menuItemExportTIFF.Index = 1;
            resources.ApplyResources(this.menuItemExportTIFF, "menuItemExportTIFF");
            this.menuItemExportTIFF.Click += new System.EventHandler(this.menuItemExportTIFF_Click);
            // 
            // menuItemExportRTF
            // 
            this.menuItemExportRTF.Index = 2;
            resources.ApplyResources(this.menuItemExportRTF, "menuItemExportRTF");
            this.menuItemExportRTF.Click += new System.EventHandler(this.menuItemExportRTF_Click);
            // 
            // menuItemExportText
            // 
            this.menuItemExportText.Index = 3;
            resources.ApplyResources(this.menuItemExportText, "menuItemExportText");
            this.menuItemExportText.Click += new System.EventHandler(this.menuItemExportText_Click);
            // 
            // menuItemFaxReport
            // 
            this.menuItemFaxReport.Index = 1;
            resources.ApplyResources(this.menuItemFaxReport, "menuItemFaxReport");
            this.menuItemFaxReport.Click += new System.EventHandler(this.menuItemFaxReport_Click);
            // 
            // menuItemClose
            // 
            this.menuItemClose.Index = 2;
            resources.ApplyResources(this.menuItemClose, "menuItemClose");
            this.menuItemClose.Click += new System.EventHandler(this.menuItemClose_Click);
            // 
            // imageList1
            // 
            this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
            this.imageList1.TransparentColor = System.Drawing.Color.Transparent;
            this.imageList1.Images.SetKeyName(0, "XPMessage.ico");
            // 
            // toolStrip1
            // 
            resources.ApplyResources(this.toolStrip1, "toolStrip1");
            this.toolStrip1.BackColor = System.Drawing.Color.Transparent;
            this.toolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripButtonExport});
            this.toolStrip1.Name = "toolStrip1";
            // 
            // toolStripButtonExport
            // 
            this.toolStripButtonExport.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text;
            resources.ApplyResources(this.toolStripButtonExport, "toolStripButtonExport");
            this.toolStripButtonExport.Name = "toolStripButtonExport";
            this.toolStripButtonExport.Click += new System.EventHandler(this.toolStripButtonExport_Click);
            // 
            // pnlTablet
            // 
            this.pnlTablet.Controls.Add(this.btnTabletCancel);
            this.pnlTablet.Controls.Add(this.btnTabletExport);
            this.pnlTablet.Controls.Add(this.btnTabletSign);
            this.pnlTablet.Controls.Add(this.btnTabletPrint);
            this.pnlTablet.Controls.Add(this.btnTabletEmail);
            resources.ApplyResources(this.pnlTablet, "pnlTablet");
            this.pnlTablet.Name = "pnlTablet";
            // 
            // btnTabletCancel
            // 
            resources.ApplyResources(this.btnTabletCancel, "btnTabletCancel");
            this.btnTabletCancel.Name = "btnTabletCancel";
            this.btnTabletCancel.TabStop = false;
            this.btnTabletCancel.UseVisualStyleBackColor = true;
            this.btnTabletCancel.Click += new System.EventHandler(this.btnTabletCancel_Click);
            // 
            // btnTabletExport
            // 
            resources.ApplyResources(this.btnTabletExport, "btnTabletExport");
            this.btnTabletExport.Name = "btnTabletExport";
            this.btnTabletExport.TabStop = false;
            this.btnTabletExport.UseVisualStyleBackColor = true;
            this.btnTabletExport.Click += new System.EventHandler(this.btnTabletExport_Click);
            // 
            // btnTabletSign
            // 
            resources.ApplyResources(this.btnTabletSign, "btnTabletSign");
            this.btnTabletSign.Name = "btnTabletSign";
            this.btnTabletSign.TabStop = false;
            this.btnTabletSign.UseVisualStyleBackColor = true;
            this.btnTabletSign.Click += new System.EventHandler(this.btnTabletSign_Click);
            // 
            // btnTabletPrint
            // 
            resources.ApplyResources(this.btnTabletPrint, "btnTabletPrint");
            this.btnTabletPrint.Name = "btnTabletPrint";
            this.btnTabletPrint.TabStop = false;
            this.btnTabletPrint.UseVisualStyleBackColor = true;
            this.btnTabletPrint.Click += new System.EventHandler(this.btnTabletPrint_Click);
            // 
            // btnTabletEmail
            // 
            resources.ApplyResources(this.btnTabletEmail, "btnTabletEmail");
            this.btnTabletEmail.Name = "btnTabletEmail";
            this.btnTabletEmail.TabStop = false;
            this.btnTabletEmail.UseVisualStyleBackColor = true;
            this.btnTabletEmail.Click += new System.EventHandler(this.btnTabletEmail_Click);
            // 
            // pnlReport
            // 
            resources.ApplyResources(this.pnlReport, "pnlReport");
            this.pnlReport.Name = "pnlReport";
            // 
            // Invoice
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.pnlReport);
            this.Controls.Add(this.pnlTablet);
            this.Controls.Add(this.toolStrip1);
            this.Menu = this.mainMenu1;
            this.Name = "Invoice";
            this.WindowState = System.Windows.Forms.FormWindowState.Maximized;
            this.Closing += new System.ComponentModel.CancelEventHandler(this.Invoice_Closing);
            this.toolStrip1.ResumeLayout(false);
            this.toolStrip1.PerformLayout();
            this.pnlTablet.ResumeLayout(false);
            this.ResumeLayout(false);

        }
		#endregion

		#region other properties
		/// <summary>
		/// Set only by DoReport's print path and the viewer's print tool; the tablet Print button
		/// does not set it.
		/// </summary>
		public bool ReportPrinted
		{
			get
			{
				return this.m_bReportPrinted;
			}
		}
		/// <summary>
		/// Set by the four menu exports and the tablet Export button; the PDFs written by
		/// DoExportTabletAction or on closing do not set it.
		/// </summary>
		public bool ReportExported { get; private set; }
		public bool ReportViewed { get; private set; }
		/// <summary>
		/// Page count of the last document printed or displayed.
		/// </summary>
		public int PageCount { get; private set; }
		public Point FormLocation
		{
			// Moves the form immediately and remembers the point for Invoice_Shown.
			set
			{
				m_pFormLocation = value;
				this.Location	= m_pFormLocation;
			}
			get
			{
				return m_pFormLocation;
			}

		}
		public Size FormSize
		{
			set
			{
				m_sFormSize = value;
				this.Size	= m_sFormSize;
			}
			get
			{
				return m_sFormSize;
			}

		}
		public bool AllowFax
		{
			set 
			{ 
			}
		}
		#endregion
		#endregion 
		#region Functions
		/// <summary>
		/// Displays without printing; the dialog flag passed on has no effect when nothing is
		/// printed.
		/// </summary>
		public bool DisplayReport(string Path, string ReportName, string XMLDefinition, string RecordSetPattern, 
            ActiveReportList AllActiveReports, ActiveReportLayoutType LayoutType, List<ScriptReference> ScriptReferences)
		{
            return this.DoReport(Path, ReportName, XMLDefinition, RecordSetPattern, AllActiveReports, LayoutType, ScriptReferences, false, true);
		}

		public void DisplayReport(ActiveReportWrapper activeReport)
		{
			this.DoReport(activeReport, false, true);
		}

		/// <summary>
		/// The wrapper is kept and later released in Dispose. The print path never creates a
		/// viewer, so ReportViewed stays false and the form has nothing to display.
		/// </summary>
		public void DoReport(ActiveReportWrapper activeReport, bool PrintReportOnly, bool ShowPrintDialog)
		{
			this.m_oActiveReport = activeReport;

			if (PrintReportOnly)
			{
				activeReport.GetDocument().PrintDocument(ShowPrintDialog, ShowPrintDialog, false);
				this.m_bReportPrinted = true; 
				this.PageCount = activeReport.GetDocument().PageCount;
				return;
			}

			this.SetDocumentInViewer();
		}



		/// <summary>
		/// Generates the report from its definition, then prints it or shows it. Returns false when
		/// there is an expression error message or when an exception is caught.
		/// </summary>
		public bool DoReport(string Path, string ReportName, string XMLDefinition, string RecordSetPattern, 
            ActiveReportList AllActiveReports, ActiveReportLayoutType LayoutType, List<ScriptReference> ScriptReferences, 
            bool PrintReportOnly, bool ShowPrintDialog)
		{
			bool bReturn	=	true;
			// Cleared first so that, if generation throws, the field holds no report from an
			// earlier call.
			this.m_oActiveReport = null;
			
			try
			{

				this.Text =  ReportName;

                // Reads the timeout from m_oArgs. If Initialize(args) has not run, the resulting
                // exception lands in the general catch below, shows the error dialog and returns
                // false.
                this.m_oActiveReport = ReportHelper.GenerateReport(Path, true, XMLDefinition, RecordSetPattern, AllActiveReports, 
                    false, LayoutType, ScriptReferences, this.m_oArgs.ActiveReportsTimeOut);
				// A non-empty expression error message counts as failure. It is shown under the
				// timeout caption, and nothing is printed or displayed.
				if (this.m_oActiveReport.ExpressionErrorMessage == null || this.m_oActiveReport.ExpressionErrorMessage.Length == 0)
				{
					if (PrintReportOnly)
					{
                        ActiveReportDocument oDocument = this.m_oActiveReport.GetDocument();
				        // Here the page count is read before printing; the wrapper overload reads
				        // it after.
				        this.PageCount = oDocument.PageCount;
                        oDocument.PrintDocument(ShowPrintDialog, ShowPrintDialog, false);
						this.m_bReportPrinted = true; 
					}
					else
					{
                        this.SetDocumentInViewer();
					}
				}
				else
				{
					System.Windows.Forms.MessageBox.Show(string.Format(this.m_oActiveReport.ExpressionErrorMessage),
                        ReportingResources.Strings.TimeoutError, System.Windows.Forms.MessageBoxButtons.OK,
                        System.Windows.Forms.MessageBoxIcon.Error);
					bReturn = false;
				}
			}
			catch (System.Reflection.TargetInvocationException eX)
			{
				ErrorHandler er = new ErrorHandler(eX);
				er.ShowDialog(this);
				bReturn = false;
			}
			catch (Exception eX)
			{
                ErrorHandler er = new ErrorHandler(eX);
                er.ShowDialog(this);
				bReturn = false;
			}
			return bReturn;
		}

        /// <summary>
        /// Each call discards any previous viewer control and builds a new one for the current
        /// report's layout type. The new viewer is wired to viewer1_ToolClick and fills pnlReport;
        /// its toolbar is hidden in tablet mode.
        /// </summary>
        private void SetDocumentInViewer()
		{
			if (this.viewer1 != null)
			{
				this.pnlReport.Controls.Remove(viewer1.ViewerControl);
				this.viewer1.Dispose();
			}

			this.viewer1								= new ActiveReportViewer(this.m_oActiveReport.LayoutType);
			this.viewer1.ToolClickHandler				= new ViewerToolClick(viewer1_ToolClick);
			this.viewer1.ViewerControl.Dock				= System.Windows.Forms.DockStyle.Fill;
			this.pnlReport.Controls.Add(viewer1.ViewerControl);
			this.viewer1.SetToolbarVisibility(!InTabletMode);
			this.viewer1.HandleInvoiceFormUI(false, string.Empty);
			this.viewer1.SetDocument(this.m_oActiveReport);

			this.PageCount = this.m_oActiveReport.GetDocument().PageCount;
			this.ReportViewed = true;
		}
     
		private void menuItemExportPDF_Click(object sender, System.EventArgs e)
		{
            // Exports read the document from viewer1, so a report must already be displayed. The
            // flag is set once the call returns without throwing.
            this.viewer1.GetDocument().ExportPDFToUserSpecifiedFile(this);

			this.ReportExported = true;
		}

		private void menuItemExportRTF_Click(object sender, System.EventArgs e)
		{
			this.viewer1.GetDocument().ExportRTFToUserSpecifiedFile(this);

			this.ReportExported = true;
		}

		private void menuItemExportText_Click(object sender, System.EventArgs e)
		{
			this.viewer1.GetDocument().ExportTextToUserSpecifiedFile(this);

			this.ReportExported = true;
		}

		private void menuItemClose_Click(object sender, System.EventArgs e)
		{
            this.Close();
		}
        #endregion
		#region Events

        private void Invoice_Closing(object sender, System.ComponentModel.CancelEventArgs e)
		{
            // Bounds are saved so that the next Shown in tablet mode reopens the form at this
            // place and size.
            this.m_pFormLocation = this.Location;
            this.m_sFormSize = this.Size;

            // The original action is checked, not the current one. For example, if the caller set
            // Email and the user then signs, no PDF is exported here. If the caller set signature
            // capture and the user cancels, a PDF is still exported.
            if (this.m_eOriginalTabletModeAction == TabletReportViewerAction.ExportToSignatureCaptureApp && string.IsNullOrEmpty(this.PDFLocation))
			{
                //Export the PDF now since the action is signature and we can't export after signatures have been added to the report
				this.PDFLocation = Path.GetTempFileName();

				this.viewer1.GetDocument().ExportPDFToFile(this.PDFLocation);
			}
			if (InvoiceClosing != null) 
			{ 
				InvoiceClosing(this, new EventArgs()); 
			}
		}

		private void menuItemExportTIFF_Click(object sender, System.EventArgs e)
		{
			this.viewer1.GetDocument().ExportTIFFToUserSpecifiedFile(this, true);

			this.ReportExported = true;
		}

		private void menuItemFaxReport_Click(object sender, System.EventArgs e)
		{
            MessageBox.Show(ReportingResources.Strings.FaxingIsNotSupportedFromTheExternalReportViewer);
		}

		private void viewer1_ToolClick(long ToolID, string ToolCaption)
		{
			// Only the print tool changes state. The email and special-order tools just show a
			// not-supported message, and other IDs are ignored.
			switch (ToolID)
			{
				case PRINT_BUTTON_ID:
					this.m_bReportPrinted = true; 
					break;
				case EMAIL_BUTTON_ID:
					MessageBox.Show(ReportingResources.Strings.TheEmailToolbarButtonIsNotSupportedFromTheExternalReportViewer);

					break;
				case PRINT_SOC_BUTTON_ID:
					MessageBox.Show(ReportingResources.Strings.TheSpecialOrderContractToolbarButtonIsNotSupportedFromTheExternalReportViewer);
					break;

			}
		}

		private void toolStripButtonExport_Click(object sender, System.EventArgs e)
		{
			// Checks run in this order: empty path, then missing file, then a .dll target, and
			// only then an executable is started.
			if ( this.m_oArgs.ReportingExternalAppLaunchPath.Length == 0)
			{
				MessageBox.Show(ReportingResources.Strings.ThereWasNoApplicationSpecifiedInYourConfigFilePleaseContactYourSystemAdministrator, ReportingResources.Strings.ReportingExternalApplicationLaunch, 
					System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
				return;
			}

			if ( System.IO.File.Exists(this.m_oArgs.ReportingExternalAppLaunchPath)== false)
			{
				MessageBox.Show(String.Format(ReportingResources.Strings.TheFileDoesNotExistPleaseContactYourSystemAdministrator, this.m_oArgs.ReportingExternalAppLaunchPath), ReportingResources.Strings.ReportingExternalApplicationLaunch, 
					System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
				return;
			}

			if (this.m_oArgs.ReportingExternalAppLaunchPath.EndsWith(".dll", StringComparison.CurrentCultureIgnoreCase))
			{
				this.LaunchReportingExternalApp();
				return;
			}

			string strParams = "";

			// Parameter 2 is appended only when parameter 1 is non-empty. For example, "a" and "b"
			// give "a b", while "" and "b" give "".
			if (this.m_oArgs.ReportingExternalAppLaunchParameter1 != string.Empty)
			{
				strParams = this.m_oArgs.ReportingExternalAppLaunchParameter1.ToString();
				if (this.m_oArgs.ReportingExternalAppLaunchParameter2 != string.Empty)
					strParams = strParams + " " + this.m_oArgs.ReportingExternalAppLaunchParameter2;
			}

			try
			{
				// Any launch failure is reported with the exception's message and leaves the form
				// open.
				Process.Start(this.m_oArgs.ReportingExternalAppLaunchPath, strParams);
			}
			catch (Exception ex)
			{
				MessageBox.Show(ReportingResources.Strings.ThereWasAnErrorLaunchingTheApplication + ex.Message + "\n\n" + ReportingResources.Strings.IfTheProblemPersistsPleaseContactYourSystemAdministrator, 
					ReportingResources.Strings.ReportingExternalApplicationLaunch,  System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Error);
			}
		}

		private void LaunchReportingExternalApp()
		{
			MessageBox.Show(ReportingResources.Strings.ProgrammingPointAdditionalOptionsAreNotSupportedFromTheExternalReportViewer);
		}


        #endregion

		private void btnTabletEmail_Click(object sender, EventArgs e)
		{
			this.DoExportTabletAction(TabletReportViewerAction.Email);
		}

		private void btnTabletPrint_Click(object sender, EventArgs e)
		{
			// Prints the stored report directly with the dialog shown; ReportPrinted is not
			// updated.
			this.m_oActiveReport.GetDocument().PrintDocument(true, true, false);
		}

		private void btnTabletSign_Click(object sender, EventArgs e)
		{
            // The capture window gets this form's bounds and icon plus the signature size from the
            // arguments.
            this.Signatures = WeltaRia.SignatureCaptureStatic.GetSignatures(this.m_oArgs.CustomerName, this.m_oArgs.UserName, 
                this.Left, this.Top, this.Width, this.Height, this.Icon, this.m_oArgs.SignatureWidth, this.m_oArgs.SignatureHeight);

			// With no signatures returned the form stays open; otherwise the action switches to
			// signature capture and the form closes.
			if (this.Signatures != null)
			{
				this.TabletModeAction = TabletReportViewerAction.ExportToSignatureCaptureApp;
				this.Close();
			}
		}

		private void btnTabletExport_Click(object sender, EventArgs e)
		{
			// Reuses the menu handler, so it also sets ReportExported.
			this.menuItemExportPDF_Click(null, null);
		}

		private void DoExportTabletAction(TabletReportViewerAction Action)
		{
			// PDFs are written to a "localreports" folder beside the executing assembly, which is
			// created if absent.
			string strSaveAsLocation = System.IO.Path.Combine(new System.IO.FileInfo(System.Reflection.Assembly.GetExecutingAssembly().Location).Directory.FullName, 
                "localreports");

			if (System.IO.Directory.Exists(strSaveAsLocation) == false)
			{
				System.IO.Directory.CreateDirectory(strSaveAsLocation);
			}

            // The file name is built from quote name and number, for example "Kitchen" and "1042"
            // give "Kitchen_1042.pdf" before CreateSafeFileSystemName adjusts it. Setting
            // PDFLocation here keeps Invoice_Closing from exporting again.
            this.PDFLocation = System.IO.Path.Combine(strSaveAsLocation, FileSystemHelper.CreateSafeFileSystemName(this.m_oArgs.QuoteName + "_" + this.m_oArgs.QuoteNumber + ".pdf"));
			this.viewer1.GetDocument().ExportPDFToFile(this.PDFLocation);
			this.TabletModeAction = Action;
			this.Close();
		}

		private void btnTabletCancel_Click(object sender, EventArgs e)
		{
			// Clears the chosen action, but Invoice_Closing still exports a PDF if the original
			// action was signature capture.
			this.TabletModeAction = TabletReportViewerAction.None;
			this.Close();
		}
	}
}
