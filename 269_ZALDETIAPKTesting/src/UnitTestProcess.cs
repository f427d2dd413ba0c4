/*
 * Runs a list of PK test cases in a modal form with one list-view row per case, then lets the user
 * inspect, edit, report on and export the results. A caller drives it through the
 * ...ByDelegateOnly methods. RunConversionByDelegateOnly fills the rows, then ProcessLineItems
 * either hands each case to a PKTestThread or runs it in-line: ProcessTestCase calls
 * RunConfigurator once or twice and CompareData to fill a ResultData. Each row's Tag holds a
 * TagObject with that ResultData, and the selection, report, edit and export handlers all read
 * results back from those tags. When a test group with client IDs is set, a BackgroundWorker
 * reruns each case per client while a semaphore holds the main loop until it finishes.
 */
#region

#region Using Directives

using System;
using System.CodeDom.Compiler;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Text;
using System.Threading;
using System.Timers;
using System.Windows.Forms;
using System.Xml;
using System.Xml.Linq;

using DataDynamics.ActiveReports.Document;

using ZALDETIA.ActiveReports;
using ZALDETIA.CallOldParadigm;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Brands;
using ZALDETIA.CommonLibrary.NameValue;
using ZALDETIA.CommonLibrary.PKConformanceRules;
using ZALDETIA.CommonLibrary.Quotation;
using DorroTo.RenderControl;
using DorroTo.RenderControl.Primes;
using ZALDETIA.Errorhandler;
using WeltaRia.ProgrammingPoints;
using ZALDETIA.ApplicationObject;

#endregion

#endregion

namespace ZALDETIA.PKTesting
{
	/// <summary>
	/// Form 'wrapper' provided to organize processing of testcases.
	/// </summary>
	public class UnitTestProcess : Form
	{
		#region FIELDS

		#region Constants

		/// <summary>
		/// Help file and topic given to the HelpProvider built in the constructor; the whole form
		/// opens this one topic.
		/// </summary>
		private const string HELP_FILE_NAME = "CenterPoint.chm";
		private const string HELP_FILE_TOPIC = "CenterPoint/The_Tools_Menu/PK_Testing.htm";

		/// <summary>
		/// Sub-item positions in each lvwTestResults row. They must match the column order added in
		/// InitializeComponent and the order in which LoadTable adds sub-items; index 0 is the
		/// row's own Text, used as the status cell.
		/// </summary>
		private const Int32 SUBITEM_STATUS = 0;
		private const Int32 SUBITEM_GROUPID = 1;
		private const Int32 SUBITEM_TESTID = 2;
		private const Int32 SUBITEM_NAME = 3;
		private const Int32 SUBITEM_RUNTIME = 4;
		private const Int32 SUBITEM_MAXRUNTIME = 5;
		/// <summary>
		/// Prefix that ProductSearchErrorParser uses to put a nomenclature error line in the total
		/// options list instead of the exact match list.
		/// </summary>
		private const string sTotalOption = "Total Options ";
		private const string sExactMatches = "Exact Matches ";
		#endregion

		#region Controls

		private ImageList ImageListResultIcons;
		private Panel pnlBottom;
		private Button btnEdit;
		private Button btnReport;
		private Button btnCancel;
		private Panel pnlTestsAndResults;
		private Panel pnlTestCases;
		/// <summary>
		/// Holds one row per test in m_lPKTests order, so row i always belongs to test i; each
		/// row's Tag carries its TagObject.
		/// </summary>
		private ListView lvwTestResults;
		private ColumnHeader colStatus;
		private ColumnHeader colName;
		private ColumnHeader colRunTime;
		private Panel pnlResults;
		/// <summary>
		/// Results pane for the selected row; it is reloaded by UpdateResults(int) and receives
		/// progress from the grouping worker and PKTestThread callbacks.
		/// </summary>
		private ResultsControl ctlResults;
		private ColumnHeader colMaxRunTime;
		private Button btnExport;
		private Label lblTestBedErrorCount;
		private Label lblTestBedErrors;
		private Label lblPricingErrorCount;
		private Label lblPricingErrors;
		private ColumnHeader colGroupID;
		private ColumnHeader colID;
		private ContextMenuStrip mnuExport;
		private ToolStripMenuItem mnuExportFull;
		private ToolStripMenuItem mnuExportPriceErrors;
		private ToolStripMenuItem mnuExportPriceErrorSummary;
		private CheckBox chkShowSuccessfulTests;
		private Label lblTotalPKAttributeErrorCount;
		private Label lblTotalPKAttributeErrors;
		private Label lblTestBedPKAttributeErrorCount;
		private Label lblTestBedPKAttributeErrors;
		private ToolStripMenuItem mnuExportPKErrors;
		private Label lblTestBedPricingErrorCount;
		private Label lblTestBedPricingErrors;
		private BackgroundWorker bwRunGrouping;
		private ToolStripMenuItem mnuExportBOMExceptionVariance;
		private HelpProvider hpHelpProvider;

		#endregion

		#region Members

		#region Logic
		// FIELD: [IDE] Standard dispose clean-up process flag.
		private IContainer components = null;

		// FIELD: Flag for determining if the UI has been created.
		private bool m_bUICreated = false;
		// FIELD: Cancel state flag.
		private bool m_bCancel = false;
		// FIELD: Flag to see if testbed can close or not.
		private bool m_bOkToClose = false;
		// FIELD: Thread the worker is assigned to.
		private Thread m_oTargetThread = null;
		#endregion

		#region Data
		// FIELD: Error count
		private int m_iErrorCount = 0;
		// FIELD: Pricing Errors Count
		private int m_iPricingErrorsCount = 0;
		// FIELD: Pricing Errors In Cases Count
		private int m_iPricingErrorsInCasesCount = 0;
		// FIELD: Test cases with PK attribute errors count
		private Int32 m_iTestCasePKAttributeErrorsCount = 0;
		// FIELD: Total PK attribute errors count
		private Int32 m_iTotalPKAttributeErrorsCount = 0;
		// FIELD: Testcases to process
		private PKTestList m_lPKTests = null;
		// FIELD: Testing information
		private PkTestingClass m_oTesting = null;
		// FIELD: Type of Pricing test being processed.
		private ConfiguratorTypes m_eType;
		// FIELD: AppObject
		private clsApplicationObject m_oAppObject = null;
		// FIELD: Client ID
		private Guid m_gClientID;

		/// <summary>
		/// Markup and effective dates passed to the configurator: the unsuffixed pair is used for
		/// the PK1 run and the '2' pair for the PK2 run, picked by the isFirstResult flag in
		/// RunConfigurator.
		/// </summary>
		private DateTime m_dtMarkupDate2;
		private DateTime m_dtMarkupDate;
		private DateTime m_dtEffectiveDate2;
		private DateTime m_dtEffectiveDate;
		/// <summary>
		/// Base quote given to CommonFunctions.SetupQuoteCloneForTestCase, which builds the quote
		/// used for each configurator run or edit; its ClientID is also the default client for
		/// runs.
		/// </summary>
		private clsQuotation m_oQuote;
		/// <summary>
		/// Set in PO mode; makes btnExport_Click go straight to the full export instead of showing
		/// the export menu.
		/// </summary>
		private bool m_HideNewFeatures;
		private const int lineHeight = 15;
		private const int minHeight = 16;
		private const int imageColumnWidth = 4;

		/// <summary>
		/// Configurator class copied into ClassToLoad of every ConfiguratorStruct used here, so the
		/// PK1 run, the PK2 run and the edit dialog all load the same class.
		/// </summary>
		private ConfiguratorClasses m_oConfiguratorClass;

		//Total Test Cases
		private int m_iTotalTestCases = 0;

		//Total Successful Test Cases
		private int m_iTotalTestCasesSuccess = 0;

		/// <summary>
		/// Collector for per-case session results; it may be null and the main loop checks for
		/// that, but ProcessClientGroupingTestCase reads its ID directly, so grouping runs need it
		/// set.
		/// </summary>
		private PKTestRunSessionInformation m_oSessionInformation = null;

		/// <summary>
		/// When true, results collected in the session's TempTestCaseResults are written to the
		/// database in batches during the run and the remainder at the end.
		/// </summary>
		private bool m_bSavePKTestRunInfo = false;

		/// <summary>
		/// Optional extension hooks; may be null. Used for extra per-client grouping attributes and
		/// for the custom BOM compare after the BOM exception export.
		/// </summary>
		private AProgrammingPoints m_oProgrammingPoints = null;
		/// <summary>
		/// When it has a value it overrides each test case's own ConfiguratorContext as the web
		/// context of the configurator; when null the test's context is used.
		/// </summary>
		private WebConfiguratorContext? m_eConfiguratorContext = null;
		private bool m_bRunNomenclatureTest = false;
		private bool m_bRunTotalOptionsCompare = false;
		/// <summary>
		/// Worker for the client grouping pass of the current case; a new one is created for each
		/// case, and btnCancel_Click calls CancelAsync on the latest one.
		/// </summary>
		private BackgroundWorker m_oBackgroundWorker;
		/// <summary>
		/// Semaphore recreated for each case with no free slot; ProcessLineItems waits on it until
		/// the grouping worker or its completion handler releases it.
		/// </summary>
		private Semaphore m_oWorkerSemaphore;
		#endregion

		#endregion

		#endregion

		#region Constructors

		/// <summary>
		/// Class constructor.
		/// </summary>
		/// <param name="pkTests">Testcases to process.</param>
		/// <param name="testing">Testing settings.</param>
		public UnitTestProcess(Icon icon, PKTestList pkTests, PkTestingClass testing, ConfiguratorTypes type,
							   clsApplicationObject AppObject, DateTime MarkupDate, DateTime MarkupDate2,
							   DateTime effectiveDate, DateTime effectiveDate2, PricingVersions pricingVersion, clsQuotation oQuote, ConfiguratorClasses ConfiguratorClass, PKTestRunSessionInformation oSessionInfo, bool bSaveResults, AProgrammingPoints programmingPoints, WebConfiguratorContext? context)
		{
			// Must run first, since every later step sets properties on controls that
			// InitializeComponent creates.
			InitializeComponent();
			// Built here rather than in the designer code; it points the form and its caption help
			// button at the one PK testing topic.
			hpHelpProvider = new HelpProvider();
			HelpButton = true;
			hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
			hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
			hpHelpProvider.SetHelpNavigator(this, HelpNavigator.Topic);
			hpHelpProvider.SetShowHelp(this, true);

			// This is a static switch, so it turns off the cross-thread control check for every
			// control in the application; ProcessClientGroupingTestCase reads lvwTestResults from
			// a worker thread.
			CheckForIllegalCrossThreadCalls = false; // For some reason it started throwing errors when trying to access other frms. Though nothing is changed in this one

			// Counters begin at zero; they are handed to PKTestThread.InitializeTestThreads and
			// incremented case by case in the in-line path.
			m_iErrorCount = 0; //PricingTest Error Count
			m_iPricingErrorsCount = 0; //Count of Price Mods that did not match

			// The test list is kept by reference; LoadTable and ProcessLineItems both index it by
			// the same position as the list view rows.
			m_lPKTests = pkTests;
			m_oTesting = testing;
			m_eType = type;
			m_oAppObject = AppObject;
			Icon = icon;
			// oQuote must not be null, because its ClientID is read here and that ID is the client
			// for every non-grouping configurator run.
			m_gClientID = oQuote.ClientID;
			m_dtEffectiveDate = effectiveDate;
			m_dtEffectiveDate2 = effectiveDate2;
			m_dtMarkupDate = MarkupDate;
			m_dtMarkupDate2 = MarkupDate2;
			m_oQuote = oQuote;
			m_oConfiguratorClass = ConfiguratorClass;
			m_oProgrammingPoints = programmingPoints;
			m_eConfiguratorContext = context;
			// Only the PO-mode and checkbox adjustments are guarded; the InitControls call below
			// reads m_oAppObject without a check, so a usable app object is required in practice.
			if (m_oAppObject != null)
			{
				// PO mode hides the pricing, test-bed and PK attribute count labels and, through
				// m_HideNewFeatures, skips the export menu.
				if (m_oAppObject.AppConfig.EnablePOFunctionality)
				{
					m_HideNewFeatures = true;
					this.btnExport.ContextMenu = null;
					lblPricingErrorCount.Visible = false;
					lblPricingErrors.Visible = false;
					lblTestBedErrors.Visible = false;
					lblTestBedErrorCount.Visible = false;
					//Issue 24993 - PK Testing QTM
					// Hides out new fetures when in in PO mode
					lblTestBedPKAttributeErrors.Visible = lblTestBedPKAttributeErrorCount.Visible = false;
					//Issue 24993 - PK Testing QTM
					// Hides out new fetures when in in PO mode
					lblTotalPKAttributeErrors.Visible = lblTotalPKAttributeErrorCount.Visible = false;
				}
				// With this setting the checkbox gets the 'include successful tests' wording;
				// GetReportXML honours the checkbox only while the same setting is on.
				if (AppObject.AppConfig.PKTestsIncludeSuccessfulTestsAffectsReport) //Issue 24474
				{
					chkShowSuccessfulTests.Text = PKTestingResources.Strings.IncludeSuccessfulTests;
				}
			}
			// Tells the results pane whether customer list price columns apply, whether the user
			// is not a manufacturer, and whether any conformance rules were chosen for this
			// session.
			ctlResults.InitControls(m_oAppObject.AppConfig.UseCustomerListPrice, !m_oAppObject.User.Manufacturer,
									m_oTesting.ConformanceRules.Count > 0);
			// These flags are only read once RunConversionByDelegateOnly starts, so their place
			// after InitControls does not matter.
			m_bSavePKTestRunInfo = bSaveResults;
			m_oSessionInformation = oSessionInfo;
			m_bRunNomenclatureTest = testing.RunNomenclatureTest;
			m_bRunTotalOptionsCompare = testing.RunTotalOptionsNomenclatureCompare;
		}
		#endregion

		#region ClassFinalize

		/// <summary>
		/// Class member function to clean-up control resources
		/// </summary>
		/// <param name="disposing">Dispose flag</param>
		protected override void Dispose(bool disposing)
		{
			// Managed cleanup only runs when disposing is true; the designer container disposes
			// the image list and context menu created with it, and the test list reference is
			// dropped.
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
				m_lPKTests = null;
			}
			// Base disposal must still run in both cases so the form's window handle and child
			// controls are released.
			base.Dispose(disposing);
		}

		#endregion

		#region Windows Form Designer generated code

		private void InitializeComponent()
		{
			this.components = new Container();
			ComponentResourceManager resources = new ComponentResourceManager(typeof(UnitTestProcess));
			this.ImageListResultIcons = new ImageList(this.components);
			this.pnlBottom = new Panel();
			this.lblTestBedPricingErrorCount = new Label();
			this.lblTestBedPricingErrors = new Label();
			this.lblTotalPKAttributeErrorCount = new Label();
			this.lblTotalPKAttributeErrors = new Label();
			this.lblTestBedPKAttributeErrorCount = new Label();
			this.lblTestBedPKAttributeErrors = new Label();
			this.chkShowSuccessfulTests = new CheckBox();
			this.lblPricingErrorCount = new Label();
			this.lblPricingErrors = new Label();
			this.lblTestBedErrorCount = new Label();
			this.lblTestBedErrors = new Label();
			this.btnExport = new Button();
			this.mnuExport = new ContextMenuStrip(this.components);
			this.mnuExportFull = new ToolStripMenuItem();
			this.mnuExportPriceErrors = new ToolStripMenuItem();
			this.mnuExportPriceErrorSummary = new ToolStripMenuItem();
			this.mnuExportPKErrors = new ToolStripMenuItem();
			this.mnuExportBOMExceptionVariance = new ToolStripMenuItem();
			this.btnEdit = new Button();
			this.btnReport = new Button();
			this.btnCancel = new Button();
			this.pnlTestsAndResults = new Panel();
			this.pnlResults = new Panel();
			this.ctlResults = new ResultsControl();
			this.pnlTestCases = new Panel();
			this.lvwTestResults = new ListView();
			this.colStatus = new ColumnHeader();
			this.colGroupID = new ColumnHeader();
			this.colID = new ColumnHeader();
			this.colName = new ColumnHeader();
			this.colRunTime = new ColumnHeader();
			this.colMaxRunTime = new ColumnHeader();
			this.bwRunGrouping = new BackgroundWorker();
			this.pnlBottom.SuspendLayout();
			this.mnuExport.SuspendLayout();
			this.pnlTestsAndResults.SuspendLayout();
			this.pnlResults.SuspendLayout();
			this.pnlTestCases.SuspendLayout();
			this.SuspendLayout();
			// 
			// ImageListResultIcons
			// 
			this.ImageListResultIcons.ImageStream = (ImageListStreamer)resources.GetObject("ImageListResultIcons.ImageStream");
			this.ImageListResultIcons.TransparentColor = Color.Transparent;
			this.ImageListResultIcons.Images.SetKeyName(0, "");
			this.ImageListResultIcons.Images.SetKeyName(1, "");
			this.ImageListResultIcons.Images.SetKeyName(2, "");
			this.ImageListResultIcons.Images.SetKeyName(3, "");
			// 
			// pnlBottom
			// 
			this.pnlBottom.Controls.Add(this.lblTestBedPricingErrorCount);
			this.pnlBottom.Controls.Add(this.lblTestBedPricingErrors);
			this.pnlBottom.Controls.Add(this.lblTotalPKAttributeErrorCount);
			this.pnlBottom.Controls.Add(this.lblTotalPKAttributeErrors);
			this.pnlBottom.Controls.Add(this.lblTestBedPKAttributeErrorCount);
			this.pnlBottom.Controls.Add(this.lblTestBedPKAttributeErrors);
			this.pnlBottom.Controls.Add(this.chkShowSuccessfulTests);
			this.pnlBottom.Controls.Add(this.lblPricingErrorCount);
			this.pnlBottom.Controls.Add(this.lblPricingErrors);
			this.pnlBottom.Controls.Add(this.lblTestBedErrorCount);
			this.pnlBottom.Controls.Add(this.lblTestBedErrors);
			this.pnlBottom.Controls.Add(this.btnExport);
			this.pnlBottom.Controls.Add(this.btnEdit);
			this.pnlBottom.Controls.Add(this.btnReport);
			this.pnlBottom.Controls.Add(this.btnCancel);
			resources.ApplyResources(this.pnlBottom, "pnlBottom");
			this.pnlBottom.Name = "pnlBottom";
			// 
			// lblTestBedPricingErrorCount
			// 
			resources.ApplyResources(this.lblTestBedPricingErrorCount, "lblTestBedPricingErrorCount");
			this.lblTestBedPricingErrorCount.BackColor = Color.Transparent;
			this.lblTestBedPricingErrorCount.Name = "lblTestBedPricingErrorCount";
			// 
			// lblTestBedPricingErrors
			// 
			resources.ApplyResources(this.lblTestBedPricingErrors, "lblTestBedPricingErrors");
			this.lblTestBedPricingErrors.BackColor = Color.Transparent;
			this.lblTestBedPricingErrors.Name = "lblTestBedPricingErrors";
			// 
			// lblTotalPKAttributeErrorCount
			// 
			resources.ApplyResources(this.lblTotalPKAttributeErrorCount, "lblTotalPKAttributeErrorCount");
			this.lblTotalPKAttributeErrorCount.Name = "lblTotalPKAttributeErrorCount";
			// 
			// lblTotalPKAttributeErrors
			// 
			resources.ApplyResources(this.lblTotalPKAttributeErrors, "lblTotalPKAttributeErrors");
			this.lblTotalPKAttributeErrors.Name = "lblTotalPKAttributeErrors";
			// 
			// lblTestBedPKAttributeErrorCount
			// 
			resources.ApplyResources(this.lblTestBedPKAttributeErrorCount, "lblTestBedPKAttributeErrorCount");
			this.lblTestBedPKAttributeErrorCount.Name = "lblTestBedPKAttributeErrorCount";
			// 
			// lblTestBedPKAttributeErrors
			// 
			resources.ApplyResources(this.lblTestBedPKAttributeErrors, "lblTestBedPKAttributeErrors");
			this.lblTestBedPKAttributeErrors.Name = "lblTestBedPKAttributeErrors";
			// 
			// chkShowSuccessfulTests
			// 
			resources.ApplyResources(this.chkShowSuccessfulTests, "chkShowSuccessfulTests");
			this.chkShowSuccessfulTests.Checked = true;
			this.chkShowSuccessfulTests.CheckState = CheckState.Checked;
			this.chkShowSuccessfulTests.Name = "chkShowSuccessfulTests";
			this.chkShowSuccessfulTests.UseVisualStyleBackColor = true;
			// 
			// lblPricingErrorCount
			// 
			resources.ApplyResources(this.lblPricingErrorCount, "lblPricingErrorCount");
			this.lblPricingErrorCount.Name = "lblPricingErrorCount";
			// 
			// lblPricingErrors
			// 
			resources.ApplyResources(this.lblPricingErrors, "lblPricingErrors");
			this.lblPricingErrors.Name = "lblPricingErrors";
			// 
			// lblTestBedErrorCount
			// 
			resources.ApplyResources(this.lblTestBedErrorCount, "lblTestBedErrorCount");
			this.lblTestBedErrorCount.Name = "lblTestBedErrorCount";
			// 
			// lblTestBedErrors
			// 
			resources.ApplyResources(this.lblTestBedErrors, "lblTestBedErrors");
			this.lblTestBedErrors.Name = "lblTestBedErrors";
			// 
			// btnExport
			// 
			this.btnExport.ContextMenuStrip = this.mnuExport;
			resources.ApplyResources(this.btnExport, "btnExport");
			this.btnExport.Name = "btnExport";
			this.btnExport.Click += new EventHandler(this.btnExport_Click);
			// 
			// mnuExport
			// 
			this.mnuExport.Items.AddRange(new ToolStripItem[] {
				this.mnuExportFull,
				this.mnuExportPriceErrors,
				this.mnuExportPriceErrorSummary,
				this.mnuExportPKErrors,
				this.mnuExportBOMExceptionVariance});
			this.mnuExport.Name = "mnuExport";
			resources.ApplyResources(this.mnuExport, "mnuExport");
			// 
			// mnuExportFull
			// 
			this.mnuExportFull.Name = "mnuExportFull";
			resources.ApplyResources(this.mnuExportFull, "mnuExportFull");
			this.mnuExportFull.Click += new EventHandler(this.mnuExportFull_Click);
			// 
			// mnuExportPriceErrors
			// 
			this.mnuExportPriceErrors.Name = "mnuExportPriceErrors";
			resources.ApplyResources(this.mnuExportPriceErrors, "mnuExportPriceErrors");
			this.mnuExportPriceErrors.Click += new EventHandler(this.mnuExportPriceErrors_Click);
			// 
			// mnuExportPriceErrorSummary
			// 
			this.mnuExportPriceErrorSummary.Name = "mnuExportPriceErrorSummary";
			resources.ApplyResources(this.mnuExportPriceErrorSummary, "mnuExportPriceErrorSummary");
			this.mnuExportPriceErrorSummary.Click += new EventHandler(this.mnuExportPriceErrorSummary_Click);
			// 
			// mnuExportPKErrors
			// 
			this.mnuExportPKErrors.Name = "mnuExportPKErrors";
			resources.ApplyResources(this.mnuExportPKErrors, "mnuExportPKErrors");
			this.mnuExportPKErrors.Click += new EventHandler(this.mnuExportPKErrorss_Click);
			// 
			// mnuExportBOMExceptionVariance
			// 
			this.mnuExportBOMExceptionVariance.Name = "mnuExportBOMExceptionVariance";
			resources.ApplyResources(this.mnuExportBOMExceptionVariance, "mnuExportBOMExceptionVariance");
			this.mnuExportBOMExceptionVariance.Click += new EventHandler(this.mnuExportBOMExceptionVariance_Click);
			// 
			// btnEdit
			// 
			resources.ApplyResources(this.btnEdit, "btnEdit");
			this.btnEdit.Name = "btnEdit";
			this.btnEdit.Click += new EventHandler(this.btnEdit_Click);
			// 
			// btnReport
			// 
			resources.ApplyResources(this.btnReport, "btnReport");
			this.btnReport.Name = "btnReport";
			this.btnReport.Click += new EventHandler(this.btnReport_Click);
			// 
			// btnCancel
			// 
			resources.ApplyResources(this.btnCancel, "btnCancel");
			this.btnCancel.DialogResult = DialogResult.Cancel;
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Click += new EventHandler(this.btnCancel_Click);
			// 
			// pnlTestsAndResults
			// 
			this.pnlTestsAndResults.Controls.Add(this.pnlResults);
			this.pnlTestsAndResults.Controls.Add(this.pnlTestCases);
			resources.ApplyResources(this.pnlTestsAndResults, "pnlTestsAndResults");
			this.pnlTestsAndResults.Name = "pnlTestsAndResults";
			// 
			// pnlResults
			// 
			this.pnlResults.Controls.Add(this.ctlResults);
			resources.ApplyResources(this.pnlResults, "pnlResults");
			this.pnlResults.Name = "pnlResults";
			// 
			// ctlResults
			// 
			resources.ApplyResources(this.ctlResults, "ctlResults");
			this.ctlResults.Name = "ctlResults";
			// 
			// pnlTestCases
			// 
			this.pnlTestCases.Controls.Add(this.lvwTestResults);
			resources.ApplyResources(this.pnlTestCases, "pnlTestCases");
			this.pnlTestCases.Name = "pnlTestCases";
			// 
			// lvwTestResults
			// 
			this.lvwTestResults.Columns.AddRange(new ColumnHeader[] {
				this.colStatus,
				this.colGroupID,
				this.colID,
				this.colName,
				this.colRunTime,
				this.colMaxRunTime});
			resources.ApplyResources(this.lvwTestResults, "lvwTestResults");
			this.lvwTestResults.FullRowSelect = true;
			this.lvwTestResults.HeaderStyle = ColumnHeaderStyle.Nonclickable;
			this.lvwTestResults.HideSelection = false;
			this.lvwTestResults.MultiSelect = false;
			this.lvwTestResults.Name = "lvwTestResults";
			this.lvwTestResults.UseCompatibleStateImageBehavior = false;
			this.lvwTestResults.View = View.Details;
			this.lvwTestResults.SelectedIndexChanged += new EventHandler(this.lvwTestResults_SelectedIndexChanged);
			// 
			// colStatus
			// 
			resources.ApplyResources(this.colStatus, "colStatus");
			// 
			// colGroupID
			// 
			resources.ApplyResources(this.colGroupID, "colGroupID");
			// 
			// colID
			// 
			resources.ApplyResources(this.colID, "colID");
			// 
			// colName
			// 
			resources.ApplyResources(this.colName, "colName");
			// 
			// colRunTime
			// 
			resources.ApplyResources(this.colRunTime, "colRunTime");
			// 
			// colMaxRunTime
			// 
			resources.ApplyResources(this.colMaxRunTime, "colMaxRunTime");
			// 
			// UnitTestProcess
			// 
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = AutoScaleMode.Font;
			this.CancelButton = this.btnCancel;
			this.Controls.Add(this.pnlTestsAndResults);
			this.Controls.Add(this.pnlBottom);
			this.MinimizeBox = false;
			this.Name = "UnitTestProcess";
			this.ShowInTaskbar = false;
			this.Load += new EventHandler(this.UnitTestProcess_Load);
			this.pnlBottom.ResumeLayout(false);
			this.pnlBottom.PerformLayout();
			this.mnuExport.ResumeLayout(false);
			this.pnlTestsAndResults.ResumeLayout(false);
			this.pnlResults.ResumeLayout(false);
			this.pnlTestCases.ResumeLayout(false);
			this.ResumeLayout(false);
		}

		#endregion

		#region Properties

		/// <summary>
		/// Gets or sets the cancel state of the processor.
		/// </summary>
		public bool Cancel
		{
			// The flag is written by the cancel button and by the grouping worker and read by the
			// processing loop, so both accessors lock on the form.
			get
			{
				lock (this)
				{
					return m_bCancel;
				}
			}
			set
			{
				lock (this)
				{
					m_bCancel = value;
				}
			}
		}

		#endregion

		#region Implementation
		/// <summary>
		/// Cleared by OnClosing once a close has been accepted, so TerminateByDelegateOnly does not
		/// call Close on a form that is already closing.
		/// </summary>
		private bool m_bRequiresClose = true;
		/// <summary>
		/// Not reassigned anywhere in this class, so ContinueWithOutUserClick reports true.
		/// </summary>
		private bool m_bContinueWithOutUserClick = true;

		/// <summary>
		/// Initializes the worker.
		/// </summary>
		public void InitializeByDelegateOnly()
		{
		}

		/// <summary>
		/// Terminates the worker by closing the form when required.
		/// </summary>
		public void TerminateByDelegateOnly()
		{
			// Still true unless OnClosing has already accepted a close.
			if (m_bRequiresClose)
			{
				// Close raises OnClosing, which refuses until ProcessLineItems has finished and
				// set m_bOkToClose.
				Close();
			}
		}

		/// <summary>
		/// UICreated property implementation
		/// </summary>
		public bool UICreated
		{
			// Set true by the Load handler; the lock lets a caller on another thread poll it
			// safely against the setter.
			get
			{
				lock (this)
				{
					return m_bUICreated;
				}
			}
			set
			{
				lock (this)
				{
					m_bUICreated = value;
				}
			}
		}

		/// <summary>
		/// Gets whether processing continues without a user click.
		/// </summary>
		public bool ContinueWithOutUserClick
		{
			get
			{
				return m_bContinueWithOutUserClick;
			}
		}

		public delegate void NoParameterDelegate();
		public delegate void UpdateControlDelegateBool(bool Value);

		/// <summary>
		/// Sets the dialog result when the worker finishes.
		/// </summary>
		public void FinishByDelegateOnly()
		{
			// Setting DialogResult on a modal form ends its modal loop; Cancel is reported when
			// the user cancelled during the run, otherwise OK. The close still passes through
			// OnClosing.
			DialogResult = Cancel ? DialogResult.Cancel : DialogResult.OK;
		}

		#endregion

		#region Methods
		/// <summary>
		/// Contains processing methods to perform tests
		/// </summary>
		public void RunConversionByDelegateOnly()
		{
            //Change text of CancelBtn
            btnCancel.Text = PKTestingResources.Strings.CancelWithHotkey;
            // Disabled when running the test
            this.btnReport.Enabled = false;
            // Report, export and edit stay disabled during the run because they read row tags,
            // which are only filled as each case finishes.
            this.btnExport.Enabled = false;
            this.btnEdit.Enabled = false;
			// LoadTable must come first: ProcessLineItems indexes lvwTestResults.Items by test
			// position and expects one row per test.
			LoadTable();
			ProcessLineItems();
			// Only relevant when cases run in PKTestThread workers; ProcessLineItems already polls
			// IsComplete before it returns.
			while (!PKTestThread.IsComplete && m_oAppObject.AppConfig.MaxPKTestingProcesses > 0)
			{
				Thread.CurrentThread.Join();
			}
			// Changes back the cancel button only once the test has completed
			this.btnCancel.Text = PKTestingResources.Strings.CloseWithHotkey;
			// btnCancel_Click disables the button after a cancel request, so it is switched back
			// on here.
			this.btnCancel.Enabled = true;
			this.btnReport.Enabled = true;
			this.btnEdit.Enabled = true;
			this.btnExport.Enabled = true;
		}

		#endregion

		/// <summary>
		/// Handles the OnClose event.
		/// </summary>
		/// <param name="e"></param>
		protected override void OnClosing(CancelEventArgs e)
		{
			// A close is refused until ProcessLineItems has finished and set m_bOkToClose, so
			// neither the caption button nor Escape can dismiss the form mid-run.
			if (m_bOkToClose)
			{
				this.m_bRequiresClose = false;
				// Resets PKTestThread's shared cancelled flag so a later run does not begin in the
				// cancelled state.
				PKTestThread._bIsCancelled = false;
				base.OnClosing(e);
			}
			else
			{
				// Cancelling the event keeps the form open.
				e.Cancel = true;
			}
		}

		/// <summary>
		/// Thread Safe Sets the target thread property
		/// </summary>
		/// <param name="target">Thread</param>
		private void SetTargetThread(Thread target)
		{
			// Uses the same lock on the form as the other thread-shared flags.
			lock (this)
			{
				m_oTargetThread = target;
			}
		}

		/// <summary>
		/// Writes the starting counts to the bottom labels and builds one 'Waiting...' row per test
		/// in m_lPKTests order; ProcessLineItems and the PKTestThread callbacks address rows by
		/// that same index.
		/// </summary>
		private void LoadTable()
		{
			// Counts are shown as errors over total tests, e.g. 2 failing cases among 10 tests
			// read '2 / 10'.
			lblTestBedErrorCount.Text = m_iErrorCount + " / " + m_lPKTests.Count;
			lblPricingErrorCount.Text = m_iPricingErrorsCount.ToString();
			lblTestBedPricingErrorCount.Text = m_iPricingErrorsInCasesCount.ToString() + " / " + m_lPKTests.Count;
			lblTestBedPKAttributeErrorCount.Text = Convert.ToString(m_iTestCasePKAttributeErrorsCount) + " / " + Convert.ToString(m_lPKTests.Count);
			lblTotalPKAttributeErrorCount.Text = Convert.ToString(m_iTotalPKAttributeErrorsCount);

			// UPDATE VISUAL TO RESEMBLE NEW DATA
			lvwTestResults.BeginUpdate();
			lvwTestResults.Items.Clear(); // Begin Update / Clear / EndUpdate is done so the 
			// .net listview doesnt keep updating as the items are added
			foreach (PKTest pkTest in m_lPKTests)
			{
				// Sub-items must be added in SUBITEM_* order: the status text is the row Text,
				// then group ID, test ID, name, an empty run time and the max run time.
				ListViewItem sub = new ListViewItem();
				sub.Text = "Waiting...";
				sub.SubItems.Add(pkTest.PKTestGroupID.ToString());
				sub.SubItems.Add(pkTest.PKTestID.ToString());
				sub.SubItems.Add(pkTest.Name);
				sub.SubItems.Add("");
				// A MaxRunTime of zero or less means no limit and shows 'N/A'; a positive limit
				// also lets a slow in-line run turn the row yellow.
				if (pkTest.MaxRunTime > 0)
				{
					sub.SubItems.Add(pkTest.MaxRunTime.ToString());
				}
				else
				{
					sub.SubItems.Add("N/A");
				}

				// Every row gets a tag at once, carrying only the test ID; cancelled rows keep
				// this default tag, so they still appear in reports and exports.
				sub.Tag = new TagObject();
				((TagObject)sub.Tag).ResultData.ID = pkTest.PKTestID;
				lvwTestResults.Items.Add(sub);
			}
			// Selecting the first row raises SelectedIndexChanged, which loads its still-empty
			// results into the pane.
			if (lvwTestResults.Items.Count > 0)
			{
				lvwTestResults.Items[0].Selected = true;
			}
			lvwTestResults.EndUpdate();
			// Repaints immediately, since the run that follows keeps the form busy.
			Refresh();
		}

		/// <summary>
		/// Callback for PKTestThread with its running totals; it only rewrites the labels, the
		/// form's own counter fields are left as they were.
		/// </summary>
		private void UpdateCounts(int ErrorCount, int PricingErrorsCount, int PricingErrorsInCasesCount, int TestCasePKAttributeErrorsCount, int TotalPKAttributeErrorsCount)
		{
            lblTestBedErrorCount.Text = ErrorCount + " / " + m_lPKTests.Count;
            lblPricingErrorCount.Text = PricingErrorsCount.ToString();
            lblTestBedPricingErrorCount.Text = PricingErrorsInCasesCount.ToString() + " / " + m_lPKTests.Count;
            lblTestBedPKAttributeErrorCount.Text = Convert.ToString(TestCasePKAttributeErrorsCount) + " / " + Convert.ToString(m_lPKTests.Count);
            lblTotalPKAttributeErrorCount.Text = Convert.ToString(TotalPKAttributeErrorsCount);
		}

		/// <summary>
		/// Callback for PKTestThread so its error dialogs are owned by this form.
		/// </summary>
		private void ErrorOccured(ZALDETIA.Errorhandler.ErrorHandler ehError)
		{
			ehError.ShowDialog(this);
		}

		/// <summary>
		/// Callback for PKTestThread to change one cell: null or empty text leaves the text alone
		/// and a null colour leaves the background alone, so either can change on its own.
		/// </summary>
		private void UpdateListViewItem(int Index, int SubItem, string Text, Color? Color)
		{
			if (!string.IsNullOrEmpty(Text))
			{
				lvwTestResults.Items[Index].SubItems[SubItem].Text = Text;
			}
			if (Color.HasValue)
			{
				lvwTestResults.Items[Index].SubItems[SubItem].BackColor = Color.Value;
			}
		}

		/// <summary>
		/// Progress callback for the results pane: the message and percentage are both optional and
		/// ID names the test the update belongs to.
		/// </summary>
		private void UpdateResults(string Text, int ID, int? Percentage)
		{
			if (!string.IsNullOrEmpty(Text))
			{
				ctlResults.UpdateProgressMessage(Text, ID);
			}
			if (Percentage.HasValue)
			{
				ctlResults.UpdateProgressValue(Percentage.Value, ID);
			}
		}

		/// <summary>
		/// Runs every test in list order. Each index either starts a PKTestThread or runs in-line,
		/// where the row is coloured, counters and session records updated and, for a client group,
		/// the grouping pass runs and is waited for. Afterwards it waits for any threads, saves the
		/// IDs of the cases run and only then lets the form close.
		/// </summary>
		private void ProcessLineItems()
		{
			ListViewItem item;
			// One slot per test; in the in-line path slot i gets the test ID once that case is
			// processed and cancelled cases stay null. The array goes to
			// SavePKTestSessionTestCases at the end.
			int?[] unsavedTestCases = new int?[m_lPKTests.Count];

			string reportXML = string.Empty;
			string unitXML = string.Empty;

			// PK1 version info is looked up from the version number and configurator type; PK2
			// info is loaded only when a second version above zero was chosen, so cs2 may stay
			// null.
			ConfiguratorStruct cs = m_oAppObject.LocalDataAccess.GetVersionInfo(
				m_oAppObject.LocalDataAccess.GetVersionID(
					m_oTesting.PKVersion1, m_eType)
				);
			ConfiguratorStruct cs2 = null;

			if (m_oTesting.PKVersion2 > 0)
			{
				cs2 =
					m_oAppObject.LocalDataAccess.GetVersionInfo(m_oAppObject.LocalDataAccess.GetVersionID(
						m_oTesting.PKVersion2, m_eType));
			}

			// A positive MaxPKTestingProcesses sends each case to a PKTestThread; zero or less
			// runs every case in-line on this thread.
			bool bForkProcesses = m_oAppObject.AppConfig.MaxPKTestingProcesses > 0;

			if (bForkProcesses)
			{
				// Shared thread state is set once before the loop; the counters are passed as
				// values, so the threads' increments come back only through the UpdateCounts
				// callback.
				PKTestThread.InitializeTestThreads(unsavedTestCases, m_bRunNomenclatureTest, m_bSavePKTestRunInfo, m_iErrorCount, m_iTotalTestCases, m_iTotalTestCasesSuccess, m_iTestCasePKAttributeErrorsCount, m_iTotalPKAttributeErrorsCount, m_iPricingErrorsInCasesCount, m_iPricingErrorsCount, m_oSessionInformation, m_oAppObject, m_oTesting, m_oProgrammingPoints, m_oQuote, unsavedTestCases);
			}

			// RunConfigurator copies ClassToLoad into each new LIM, so both version runs use the
			// session's configurator class.
			cs.ClassToLoad = m_oConfiguratorClass;

			if (cs2 != null)
			{
				cs2.ClassToLoad = m_oConfiguratorClass;
			}

			for (int i = 0; i < m_lPKTests.Count; i++)
			{
				PKTest test = null;
				bool bThereWasSuccessfulTest = false;
				bool bProcessFullGrouping = false;

				// Once Cancel is set, every remaining row is marked 'Canceled' rather than run.
				if (!Cancel)
				{
					// Tells the grouping worker and its completion handler which row they are
					// working on.
					m_iProcessingIndex = i;
					test = m_lPKTests[i];

					string errorMessage = "";
					TagObject tag = null;
					this.Refresh();

					item = lvwTestResults.Items[i];
					// Times the case; the elapsed time goes in the run-time column with two
					// decimals and is compared with MaxRunTime.
					ParadigmPerformance monitor = new ParadigmPerformance();
					monitor.Start();

					// Starts from the saved values of the test: IDs, group name, BOM, drawing,
					// price mods, prices and nomenclature data.
					var result = GenerateDefaultResultData(test);

					// Processes pending window messages, such as a Cancel click, before the case
					// starts.
					Application.DoEvents();

                    // Filled through ProcessTestCase by CompareDataPricing with the number of
                    // price mismatches against the saved data.
                    int mmPK1PriceErrorCount = 0;

                    if (bForkProcesses)
                    {
                        // The thread receives serialized forms of the test and both structs and
                        // reports back only through the four event callbacks wired below.
                        PKTestThread t = new PKTestThread(item)
                            {
                            oPKtestXML = test.GetSerialization(),
                            sReportXML = reportXML,
                            sUnitXML = unitXML,
                            gClientID = m_gClientID,
                            oCSXML = cs.GetSerialization(),
                            oCS2XML = (cs2 == null ? "" : cs2.GetSerialization()),
                            iPK1PriceErrorsCount = mmPK1PriceErrorCount,
                            iBrandID = test.BrandID,
                            bRunNomenclatureTest = m_bRunNomenclatureTest };
                        t.ErrorOccured += ErrorOccured;
                        t.UpdateCounts += UpdateCounts;
                        t.UpdateListViewItem += UpdateListViewItem;
                        t.UpdateResults += UpdateResults;
                        t.Start();
                    }

                    else
                    {

                        // In-line path: the row shows 'Processing...' while this thread runs the
                        // case.
                        item.SubItems[SUBITEM_STATUS].Text = "Processing...";
                        Refresh();

                        // True when the PK1 run and the comparisons raised no fatal or pricing
                        // error; BOM, drawing and nomenclature results are kept in result and
                        // judged below.
                        bThereWasSuccessfulTest = ProcessTestCase(test, ref reportXML, ref unitXML, ref result, m_gClientID, cs, cs2, ref mmPK1PriceErrorCount, test.BrandID);

                        // ProcessTestCase reports the PK1 price error count through its ref
                        // argument, so it is copied into the result here.
                        result.PK1PriceErrorsCount = mmPK1PriceErrorCount;

                        monitor.Stop();
                        item.SubItems[SUBITEM_RUNTIME].Text = monitor.Time.ToString("N2");

                        // The row's existing tag is filled in place; if that throws, the case
                        // counts as an error and the exception text becomes its error message.
                        tag = (TagObject)item.Tag;
                        try
                        {
                            tag.Name = item.SubItems[SUBITEM_NAME].Text;
                            tag.ErrorMessage = errorMessage;
                            tag.UnitData = test.UnitConfigurationNative;
                            tag.ResultData = result;
                            tag.ClientID = m_gClientID;
                            tag.PKTest = test;
                        }
                        catch (Exception exc)
                        {
                            bThereWasSuccessfulTest = false;
                            m_iErrorCount++;
                            tag.ResultData.ErrorMessage = exc.ToString();
                            if (m_oSessionInformation != null)
                            {
                                m_oSessionInformation.AddFatalResult(tag.ResultData.ErrorMessage, false, test);
                            }
                        }

                        // A failed conformance rule in either run does not make the case fail; it
                        // only turns a passing row yellow.
                        var conformanceRulesFailed = result.ConformanceRuleResultsPK1.FailedRules().Count > 0 || result.ConformanceRuleResultsPK2.FailedRules().Count > 0;

                        m_iTotalTestCases++;
                        // A case passes only if ProcessTestCase returned true and the BOM, drawing
                        // and nomenclature all match.
                        if (bThereWasSuccessfulTest && result.BomMatches && result.DrawingMatches && result.NomenclatureMatches)
                        {
                            m_iTotalTestCasesSuccess++;
                            // With a test group, a passing case is not finished yet: its status
                            // reads 'Processing groups...' and bProcessFullGrouping asks the
                            // grouping pass to rerun the configurator for each client.
                            if (m_oTesting.Group != null)
                            {
                                bProcessFullGrouping = true;
                                item.SubItems[SUBITEM_STATUS].Text = "Processing groups...";
                            }
                            else
                            {
                                item.SubItems[SUBITEM_STATUS].Text = "OK";
                                // If no errors occured but the Conversion Error count is greater than 0, lets make it Yellow instead of Green.
                                if (result.PKConversionErrorsCount > 0 | conformanceRulesFailed | (test.MaxRunTime > 0 && Math.Round(monitor.Time) > test.MaxRunTime))
                                {
                                    item.BackColor = Color.Yellow;
                                }
                                else
                                {
                                    item.BackColor = Color.Green;
                                }
                            }
                        }
                        else
                        {
                            // Each failing case adds one error; the pricing counters grow only
                            // when ProcessTestCase itself failed and PK1 price errors were found,
                            // and the mismatch count is added to the total.
                            m_iErrorCount++;
                            if (!bThereWasSuccessfulTest && result.PK1PriceErrorsCount > 0)
                            {
                                m_iPricingErrorsInCasesCount++;
                                m_iPricingErrorsCount += result.PK1PriceErrorsCount;
                            }

                            item.SubItems[SUBITEM_STATUS].Text = "ERROR";
                            item.BackColor = Color.Red;
                        }

						//Increase the PK Attribute Error counter in case they exist
						//For counting errors at the PK Version Conversion
						if (result.PKConversionErrorsCount > 0)
						{
							// Counted whether the case passed or failed: one for a case with
							// conversion messages, plus its message count in the total.
							m_iTestCasePKAttributeErrorsCount++;
							m_iTotalPKAttributeErrorsCount += result.PKConversionErrorsCount;
						}

						//this is where the results are saved
						if (m_bSavePKTestRunInfo && m_oSessionInformation != null)
						{
							if (!result.BomMatches)
							{
								m_oSessionInformation.AddBOMResult(false, test);
							}
							if (!result.DrawingMatches)
							{
								m_oSessionInformation.AddDrawingResult(result.DrawingErrorMessage, false, test);
							}

							if (m_bRunNomenclatureTest && !result.NomenclatureMatches)
							{
								m_oSessionInformation.AddNomenclatureResult(result.NomenclatureErrors, false, test);
							}

							// Each failed rule of either run becomes its own entry carrying the
							// rule ID.
							if (result.ConformanceRuleResultsPK1.FailedRules().Count > 0)
							{
								foreach (PKConformanceRule rule in result.ConformanceRuleResultsPK1.FailedRules())
								{
									m_oSessionInformation.AddPKConformanceRule1Result(rule.RunOutputMessage, false, test, rule.ID.Value);
								}
							}

							if (result.ConformanceRuleResultsPK2.FailedRules().Count > 0)
							{
								foreach (PKConformanceRule rule in result.ConformanceRuleResultsPK2.FailedRules())
								{
									m_oSessionInformation.AddPKConformanceRule2Result(rule.RunOutputMessage, false, test, rule.ID.Value);
								}
							}

							if (!string.IsNullOrEmpty(result.PricingMessage))
							{
								m_oSessionInformation.AddPricingResult(result.PricingMessage, false, test);
							}
							if (result.PricingMessageCustomer != null && result.PricingMessageCustomer.Length > 0)
							{
								m_oSessionInformation.AddCustomerPricingResult(result.PricingMessageCustomer, false, test);
							}
							if (result.PKConversionErrorsCount > 0 && !string.IsNullOrEmpty(result.PKConversionErrors))
							{
								// MessageCount groups every message in the XML by its level,
								// whatever level is passed, and each message is added as a
								// conversion result.
								Dictionary<PKConversionErrorLevels, List<string>> MessageCount = PKTesting.UnitTestProcess.MessageCount(result.PKConversionErrors, PKConversionErrorLevels.Warning);
								foreach (KeyValuePair<PKConversionErrorLevels, List<string>> kvp in MessageCount)
								{
									foreach (string str in kvp.Value)
									{
										m_oSessionInformation.AddConversionResult(str, false, test);
									}
								}
							}

							//save all current results 20 at a time to avoid memory issues with large test groups
							if (i == m_lPKTests.Count - 1 || i % 20 == 0 & i > 0)
							{
								m_oAppObject.PKTestDataAccess.SavePKTestResultInformation(m_oSessionInformation.TempTestCaseResults);
								m_oSessionInformation.TempTestCaseResults.Clear();
							}
						}
						// Marks this case as run so its ID is saved with the session at the end.
						unsavedTestCases[i] = test.PKTestID;
						monitor = null;
						item.Tag = tag;
						tag = null;
						// The labels are refreshed after every in-line case from the form's
						// counters.
						lblTestBedErrorCount.Text = m_iErrorCount + " / " + m_lPKTests.Count;
						lblPricingErrorCount.Text = m_iPricingErrorsCount.ToString();
						lblTestBedPricingErrorCount.Text = m_iPricingErrorsInCasesCount.ToString() + " / " + m_lPKTests.Count;
						lblTestBedPKAttributeErrorCount.Text = Convert.ToString(m_iTestCasePKAttributeErrorsCount) + " / " + Convert.ToString(m_lPKTests.Count);
						lblTotalPKAttributeErrorCount.Text = Convert.ToString(m_iTotalPKAttributeErrorsCount);

						// When the user is viewing this row, the pane is reloaded with the new
						// result.
						if (m_iSelectedIndex == i)
						{
							UpdateResults(m_iSelectedIndex);
						}
						Refresh();

						// Grouping runs for every processed case while a group with clients is
						// set, including failed ones; then bProcessFullGrouping is false and only
						// messages are saved for each client.
						if (!Cancel && m_oTesting.Group != null && m_oTesting.Group.ClientIDs.Count > 0)
						{
							// A new semaphore with no free slot makes WaitOne below block this
							// loop until the worker releases it, so one case's client groups
							// finish before the next case starts. The worker releases it at the
							// end of an uncancelled ProcessClientGroupingTestCase, and the
							// completion handler releases it on error or cancel.
							m_oWorkerSemaphore = new Semaphore(0, 1);

							// A new worker is created for each case; the argument array is
							// unpacked by position in ProcessClientGroupingTestCaseThread, so its
							// order must stay the same.
							m_oBackgroundWorker = new BackgroundWorker() { WorkerReportsProgress = true, WorkerSupportsCancellation = true };
							var returnValues = new object[] { m_oTesting.Group.ClientIDs, test, cs, bProcessFullGrouping };

							m_oBackgroundWorker.DoWork += ProcessClientGroupingTestCaseThread;
							m_oBackgroundWorker.ProgressChanged += BackgroundWorker_ProgressChanged;
							m_oBackgroundWorker.RunWorkerCompleted += BackgroundWorker_RunWorkerCompleted;
							m_oBackgroundWorker.RunWorkerAsync(returnValues);
							m_oWorkerSemaphore.WaitOne();
							Refresh();
						}
					}
				}
				else
				{
					// Cancelled rows keep their default tag with no PKTest, so the report skips
					// their detail rows but still counts them.
					item = lvwTestResults.Items[i];
					item.SubItems[SUBITEM_STATUS].Text = "Canceled";
				}
			}
			// Polls every 250 ms until PKTestThread reports that all of its cases are done.
			while (!PKTestThread.IsComplete)
			{
				System.Threading.Thread.CurrentThread.Join(250);
			}
            // The IDs of the cases run are saved when results are being saved or when a grouping
            // run wrote client results, provided a session exists.
            if (m_bSavePKTestRunInfo || (m_oTesting.Group != null && m_oTesting.Group.ClientIDs.Count > 0))
            {
                if (m_oSessionInformation != null)
                {
                    m_oAppObject.PKTestDataAccess.SavePKTestSessionTestCases(m_oSessionInformation.ID, unsavedTestCases);

                    // After a cancel, records gathered since the last batch of 20 were not flushed
                    // in the loop, so they are saved here.
                    if (m_bSavePKTestRunInfo && Cancel)
                    {
                        m_oAppObject.PKTestDataAccess.SavePKTestResultInformation(m_oSessionInformation.TempTestCaseResults);
                        m_oSessionInformation.TempTestCaseResults.Clear();
                    }
                }
            }

			// Only from here on will OnClosing allow the form to close.
			m_bOkToClose = true;
            cs = null;
            cs2 = null;
		}

		/// <summary>
		/// Runs when a grouping worker ends. An exception marks the row 'Error' in red and a cancel
		/// marks it 'Canceled', both releasing the main loop here. On a normal finish only a row
		/// still reading 'Processing groups...' becomes 'OK', so rows already set to OK or ERROR
		/// keep their text.
		/// </summary>
		void BackgroundWorker_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
		{
			if (e.Error != null)
			{
				ZALDETIA.Errorhandler.ErrorHandler error = new ZALDETIA.Errorhandler.ErrorHandler(e.Error);
				error.ShowDialog(this);
				lvwTestResults.Items[m_iProcessingIndex].SubItems[SUBITEM_STATUS].Text = "Error";
				lvwTestResults.Items[m_iProcessingIndex].BackColor = Color.Red;
				m_oWorkerSemaphore.Release();
			}
			else if (e.Cancelled)
			{
				lvwTestResults.Items[m_iProcessingIndex].SubItems[SUBITEM_STATUS].Text = "Canceled";
				m_oWorkerSemaphore.Release();
			}
			else
			{
				if (m_iProcessingIndex == m_iSelectedIndex)
				{
					// The worker result is the row's ResultData, so its ID selects the pane entry
					// to mark finished.
					ctlResults.UpdateProgressMessage("Finished", ((ResultData)e.Result).ID);
				}
				if (lvwTestResults.Items[m_iProcessingIndex].SubItems[SUBITEM_STATUS].Text == "Processing groups...")
				{
					lvwTestResults.Items[m_iProcessingIndex].SubItems[SUBITEM_STATUS].Text = "OK";
				}
			}
			Refresh();
		}

		/// <summary>
		/// The worker sends two kinds of report. When UserState parses as an int, it is (count,
		/// test ID) and updates the progress value; otherwise it is (test ID, message) and the
		/// percentage slot carries the ID. E.g. ReportProgress(3, 42) sets test 42's progress to 3,
		/// while ReportProgress(42, "Generating...") sets its message. Int32.MinValue is ignored.
		/// </summary>
		private void BackgroundWorker_ProgressChanged(object sender, ProgressChangedEventArgs e)
		{
			if (e.ProgressPercentage != Int32.MinValue)
			{
				int id = 0;
				if (int.TryParse(e.UserState.ToString(), out id))
				{
					ctlResults.UpdateProgressValue(e.ProgressPercentage, id);
				}
				else
				{
					ctlResults.UpdateProgressMessage(e.UserState.ToString(), e.ProgressPercentage);
				}
			}
		}

		/// <summary>
		/// DoWork handler: unpacks the argument array built in ProcessLineItems by position (client
		/// IDs, test, struct, full-grouping flag) and returns the row's ResultData as the worker
		/// result.
		/// </summary>
		private void ProcessClientGroupingTestCaseThread(object sender, DoWorkEventArgs e)
		{
			var returnValues = (object[])e.Argument;
			e.Result = ProcessClientGroupingTestCase((HashSet<Guid>)returnValues[0], (PKTest)returnValues[1], (ConfiguratorStruct)returnValues[2],
																			  (bool)returnValues[3], e);
		}

		/// <summary>
		/// Saves one session client result per client ID for this test. With full grouping it
		/// reruns the configurator for that client; the client is available when that run had no
		/// fatal error and no editable attribute changed, and its rounded price and price mods are
		/// stored. Each result is saved as soon as it is built, and ClientGroupingProcessedCount
		/// counts the clients done for the progress bar.
		/// </summary>
		private ResultData ProcessClientGroupingTestCase(HashSet<Guid> clientIDs, PKTest pkTest, ConfiguratorStruct configStruct, bool processFullGrouping, DoWorkEventArgs e)
		{
			ResultData returnValue;
			Dictionary<string, List<AttributeChange>> attributeChanges = new Dictionary<string, List<AttributeChange>>();
			// Reuses the row's own ResultData so the processed count shows in the pane; a fresh
			// one is used when no row is active.
			if (m_iProcessingIndex >= 0 && lvwTestResults.Items[m_iProcessingIndex].Tag != null)
			{
				returnValue = ((TagObject)lvwTestResults.Items[m_iProcessingIndex].Tag).ResultData;
			}
			else
			{
				returnValue = new ResultData();
			}

			PKTestSessionClientResultList results = new PKTestSessionClientResultList();

            //Issue 27816 - Add ability to select brand when grouping is selected in Test Conformance
            int nBrandId = pkTest.BrandID;
			// A HashSet gives no fixed order, so clients may be processed and saved in any order.
			foreach (Guid clientID in clientIDs)
			{
				// Checked before each client; a pending cancel stops the loop, marks the worker
				// result cancelled and sets the form's Cancel so the main loop stops too.
				if (!m_oBackgroundWorker.CancellationPending)
				{
					string clientName = m_oAppObject.DataAccess.GetClientName(clientID);
					if (!string.IsNullOrEmpty(clientName))
					{
						clientName = clientName.Trim();
					}
					// {0} becomes the configured singular client word in lower case and the
					// trimmed name is appended, e.g. 'client' and 'Client A' give 'Generating and
					// saving test results for client Client A...'.
					string progressMessage = string.Format("Generating and saving test results for {0} " + clientName + "...", m_oAppObject.AppConfig.SystemNameClientSingular.ToLower());
                    // Progress goes to the pane only while the processing row is the selected one,
                    // so the pane never shows another test's progress.
                    if (m_iProcessingIndex == m_iSelectedIndex)
                    {
                        m_oBackgroundWorker.ReportProgress(returnValue.ClientGroupingProcessedCount, returnValue.ID);
                        m_oBackgroundWorker.ReportProgress(returnValue.ID, progressMessage);
                    }

					// A client result starts unavailable with an empty message; only a clean
					// full-grouping run can make it available.
					PKTestSessionClientResult sessionClientResult = new PKTestSessionClientResult
																		{
																		SessionID = m_oSessionInformation.ID,
																		TestCaseID = pkTest.PKTestID,
																		ClientID = clientID,
																		IsAvailable = false,
																		Message = string.Empty
																		};

					// Separate result for this client's run, so the row's ResultData is not
					// overwritten by the rerun.
					ResultData clientResultData = GenerateDefaultResultData(pkTest);
					if (processFullGrouping)
					{
                        //Issue 27816 - Add ability to select brand when grouping is selected in Test Conformance
						bool bGroupFailed = false;
						// Uses the test's own PK version rather than the session's PK1, and the
						// client ID, so the quote built for the run carries that client.
						clsLineItemMaster clientLIM =
							RunConfigurator(pkTest, configStruct, pkTest.PKVersion, ref clientResultData, true, ref bGroupFailed, clientID, nBrandId);
						// Compares the saved unit configuration with the client run's
						// configuration; the changes feed both the availability check and the
						// saved message.
						attributeChanges =
							UnitConfigurationComparisonHelper.GetAttributeChanges(pkTest.UnitConfiguration,
																		   clientLIM.UnitConfiguration, false
                                                                           );
						if (!bGroupFailed)
						{
							sessionClientResult.IsAvailable = true;
							// The price is the sum of the lines' list prices rounded to cents away
							// from zero, e.g. 12.345 becomes 12.35.
							sessionClientResult.Price = Math.Round(Convert.ToDecimal(GetPrice(clientLIM)), 2,
																   MidpointRounding.AwayFromZero);
							sessionClientResult.PriceMods = CommonFunctions.GetPriceMods(clientLIM);
							// Any changed attribute whose old value was editable makes the client
							// unavailable; the two breaks stop at the first such change.
							bool bAttributeChangeMatch = true;
							foreach (KeyValuePair<string, List<AttributeChange>> kvp in attributeChanges)
							{
								foreach (AttributeChange changedAttribute in kvp.Value)
								{
									if (changedAttribute.OldValueEditable.HasValue)
									{
										if (changedAttribute.OldValueEditable.Value)
										{
											sessionClientResult.IsAvailable = false;
											bAttributeChangeMatch = false;
											break;
										}
									}
								}
								if (!bAttributeChangeMatch)
								{
									break;
								}
							}
						}
                        // The optional hook can supply extra attributes for this client's result
                        // from the client run.
                        if (m_oProgrammingPoints != null)
                        {
                            ProcessingPKTestCaseGroupingSettings settings = new ProcessingPKTestCaseGroupingSettings(m_oAppObject, clientLIM);
                            if (m_oProgrammingPoints.ProcessingPKTestCaseGrouping(settings))
                            {
                                sessionClientResult.Attributes = settings.Attributes;
                            }
                        }
					}

					// Built for every client, so a non-full grouping still records the base test's
					// fatal conversion errors.
					sessionClientResult.Message = BuildClientResultMessage(attributeChanges, returnValue, clientResultData);

					results.Add(sessionClientResult);

					// Saved one client at a time and cleared, so a cancel keeps every client
					// already finished.
					m_oAppObject.PKTestDataAccess.SavePKTestSessionClientResults(results);
					results.Clear();

					returnValue.ClientGroupingProcessedCount++;
                    if (m_iProcessingIndex == m_iSelectedIndex)
                    {
                        m_oBackgroundWorker.ReportProgress(returnValue.ClientGroupingProcessedCount, returnValue.ID);
                        m_oBackgroundWorker.ReportProgress(returnValue.ID, progressMessage);
                    }
				}
				else
				{
					e.Cancel = true;
					Cancel = true;
					break;
				}
			}
			// Sent even after a cancel, so the bar shows the final processed count.
			m_oBackgroundWorker.ReportProgress(returnValue.ClientGroupingProcessedCount, returnValue.ID);
			if (!e.Cancel)
			{
				m_oWorkerSemaphore.Release();
			}
			return returnValue;
		}

		/// <summary>
		/// Builds a Messages XML text with an AttributeDifferences block of the serialized changes
		/// and a PKConversionErrors block of fatal messages. The client's own fatal errors win; if
		/// it has none, the base test's are used. When neither block is written the result is an
		/// empty string, not an empty Messages element.
		/// </summary>
		private string BuildClientResultMessage(Dictionary<string, List<AttributeChange>> AttributeChanges, ResultData BaseResult, ResultData ClientResult)
		{
			Dictionary<PKConversionErrorLevels, List<string>> errors;

			bool includeMessage = false;
			StringBuilder sb = new StringBuilder();
			XmlWriter w = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

			w.WriteStartElement("Messages");

			if (AttributeChanges.Count > 0)
			{
				includeMessage = true;
				w.WriteStartElement("AttributeDifferences");
				foreach (KeyValuePair<string, List<AttributeChange>> kvp in AttributeChanges)
				{
					foreach (AttributeChange ac in kvp.Value)
					{
						// Each change writes its own XML fragment, inserted without escaping.
						w.WriteRaw(ac.GetSerialization());
					}
				}
				w.WriteEndElement();
			}

			// A client run with at least one fatal message replaces the base test's errors
			// entirely.
			if (ClientResult.PKConverionErrorDictionary.ContainsKey(PKConversionErrorLevels.FatalError) && ClientResult.PKConverionErrorDictionary[PKConversionErrorLevels.FatalError].Count > 0)
			{
				errors = ClientResult.PKConverionErrorDictionary;
			}
			else
			{
				errors = BaseResult.PKConverionErrorDictionary;
			}

			if (errors.ContainsKey(PKConversionErrorLevels.FatalError) && errors[PKConversionErrorLevels.FatalError].Count > 0)
			{
				includeMessage = true;
				w.WriteStartElement("PKConversionErrors");
				foreach (string sError in errors[PKConversionErrorLevels.FatalError])
				{
					w.WriteStartElement("Error");
					w.WriteString(sError);
					w.WriteEndElement();
				}
				w.WriteEndElement();
			}
			w.WriteEndElement();
			w.Flush();
			w.Close();
			// Nothing worth saving was written, so the buffer holding the bare Messages element is
			// discarded.
			if (!includeMessage)
			{
				sb = new StringBuilder();
			}
			return sb.ToString();
		}

		/// <summary>
		/// Creates a ResultData pre-filled from the stored test: IDs, the group name looked up from
		/// the database, saved BOM, drawing, price mods, prices and nomenclature data, plus the
		/// export settings from the app config. The comparisons later fill the PK1 and PK2 fields
		/// next to these saved values.
		/// </summary>
		private ResultData GenerateDefaultResultData(PKTest pkTest)
		{
			var result = new ResultData();
			result.ID = pkTest.PKTestID;
			result.GroupID = pkTest.PKTestGroupID;
            result.GroupName = m_oAppObject.PKTestDataAccess.GetPKTestGroup(result.GroupID).Name;

			result.BomSavedResult = pkTest.BOMNative;
			result.DrawingSavedResult = pkTest.DrawingNative;

			result.alMods = pkTest.PriceMods;
			result.alCustomerMods = pkTest.PriceModsCustomer;
			result.SavedPrice = pkTest.Price;
			result.SavedPriceCustomer = pkTest.PriceCustomer;
			result.IncludeGroupInformationWithPriceModsOnExport = m_oAppObject.AppConfig.IncludeGroupInformationWithPriceModsOnExport;
			//Issue 20355 - New config file setting for controlling how PK testing outputs to CSV Files
			result.ExportErrorsAsDiscreteRows = m_oAppObject.AppConfig.PKTestsCSVExportErrorsAsDiscreteRows;
			result.IncludeErrorDetailsInExport = m_oAppObject.AppConfig.PKTestsCSVExportIncludeErrorDetails;

			result.EDIImported = pkTest.EDIImported;

			result.SavedNomenclaturePKTestData = pkTest.NomenclaturePKTestData;

			return result;
		}

        /// <summary>
        /// Opens the configurator on a saved unit configuration. The LIM is built with the
        /// session's PK1 version, the configurator IDs for this type, the brand and the chosen
        /// class; a table of all configurators keyed by ID is passed in. Any exception is shown in
        /// a dialog rather than leaving the click handler.
        /// </summary>
        private void EditUnit(string unitConfig, clsQuotation quote, ConfiguratorStruct configStruct, int brandID)
		{
			try
			{
				clsLineItemMaster LIM = new clsLineItemMaster();
				LIM.ProductKnowledgeVer = m_oTesting.PKVersion1;
				LIM.ConfiguratorID = m_oAppObject.LocalDataAccess.GetConfiguratorID(m_eType);
				LIM.ConfiguratorVersion = m_oAppObject.LocalDataAccess.GetConfiguratorVersionID(LIM.ProductKnowledgeVer);
                LIM.BrandID = brandID;
                //Issue #22023
                //Need to reflect the configurator class from the settings the user made
                LIM.ConfiguratorClass = configStruct.ClassToLoad;

				// Hashtable.Add throws on a duplicate ConfiguratorID, which the catch below
				// reports.
				ConfiguratorStructList cl = m_oAppObject.LocalDataAccess.GetAllConfigurators(true, false, false);
				Hashtable hList = new Hashtable();
				foreach (ConfiguratorStruct csTemp in cl)
				{
					hList.Add(csTemp.ConfiguratorID, csTemp);
				}

				CallConfigurator oCallConfigurator = new CallConfigurator(configStruct,
																		  m_oAppObject, null, quote, hList);

				oCallConfigurator.ParentWindowHandle = Handle;
                oCallConfigurator.UseLatestPK = false;
                oCallConfigurator.RespectBrandVersionFilteringRule = false;
                oCallConfigurator.SkipUserBrandAccessChecks = true;

                LIM.UnitConfiguration = unitConfig;

				CallConfiguratorEditParams ccParams = new CallConfiguratorEditParams()
														  {
														  KeepPrices = false,
														  LineItemMaster = LIM,
														  LockMullType = false
														  };
				oCallConfigurator.CallConfiguratorEditLineItemMaster(ccParams);
			}
			catch (Exception exc)
			{
				using (ZALDETIA.Errorhandler.ErrorHandler oErrorHandler = new ZALDETIA.Errorhandler.ErrorHandler(exc))
				{
					oErrorHandler.ShowDialog(this);
				}
			}
		}

		/// <summary>
		/// Runs one test and returns whether it passed. PK1 runs first; a fatal run fails the case
		/// and skips the saved-data compare, otherwise CompareData checks it against the saved test
		/// when that compare is on. With version comparison, PK2 also runs and is compared with
		/// PK1. Any exception fails the case and its text becomes the pricing message.
		/// </summary>
		private bool ProcessTestCase(PKTest pkTest, ref string reportXML, ref string unitXML, ref ResultData resultData, Guid clientID, ConfiguratorStruct configStruct, ConfiguratorStruct configStruct2, ref int pk1PriceErrorsCount, int brandID)
		{
			bool bThereWasSuccessfulTest = true;
			clsLineItemMaster LIM = null;
			try
			{
				bool bFatalErrorsEncountered = false;

				// isFirstResult true picks the first markup and effective dates and stores the
				// outputs in the PK1 fields.
				LIM = RunConfigurator(pkTest, configStruct, m_oTesting.PKVersion1, ref resultData, true,
									  ref bFatalErrorsEncountered, clientID, brandID);

				if (bFatalErrorsEncountered)
				{
					if (m_oSessionInformation != null)
					{
						m_oSessionInformation.AddFatalResult(resultData.ErrorMessage, false, pkTest);
					}
					bThereWasSuccessfulTest = false;
				}
				else if (m_oTesting.CompareSavedData)
				{
					// CompareData returns true only for pricing differences; BOM, drawing and
					// nomenclature outcomes are written into resultData and judged by the caller.
					bFatalErrorsEncountered = CompareData(
						pkTest,
						LIM,
						PKTestingResources.Strings.VersionNameSavedPK,
						PKTestingResources.Strings.VersionNamePK1,
						ref resultData,
						ref pk1PriceErrorsCount
						);
					if (bFatalErrorsEncountered) bThereWasSuccessfulTest = false;
				}

				// PK2 runs even when PK1 failed; a fatal PK2 run is logged, but the failure here
				// is decided by the later pricing compare.
				if (m_oTesting.ComparePKVersions)
				{
					bFatalErrorsEncountered = false;
					clsLineItemMaster LIM2 = RunConfigurator(pkTest, configStruct2, m_oTesting.PKVersion2, ref resultData, false,
															 ref bFatalErrorsEncountered, clientID, brandID);

					if (bFatalErrorsEncountered && m_oSessionInformation != null)
					{
						m_oSessionInformation.AddFatalResult(resultData.ErrorMessage, false, pkTest);
					}

					bool bNomenclatureResultMismatch = false;

					if (m_bRunNomenclatureTest && m_oTesting.ComparePKVersions && m_oTesting.CompareSavedData)
					{
						// Saved nomenclature is also compared with PK2 when both saved data and
						// versions are compared; the outcome lands in
						// resultData.NomenclatureMatches.
						bNomenclatureResultMismatch = CompareNomenclatureWrapper(ref resultData, PKComparisonType.SavedTestCaseVsPK2);
					}

					// Reuses the flag for the PK1 against PK2 pricing result, replacing the PK2
					// run's fatal flag.
					bFatalErrorsEncountered = CompareData(LIM, LIM2, PKTestingResources.Strings.VersionNamePK1,
														  PKTestingResources.Strings.VersionNamePK2,
														  ref resultData);
					if (bFatalErrorsEncountered || bNomenclatureResultMismatch)
						bThereWasSuccessfulTest = false;

					LIM2 = null;
				}
			}
			catch (Exception exc)
			{
				// The full exception text goes into the pricing message, so the row shows it and
				// the report treats the case as having errors.
				resultData.PricingMessage = exc.ToString();
				bThereWasSuccessfulTest = false;
				if (m_oSessionInformation != null)
				{
					m_oSessionInformation.AddFatalResult(exc.ToString(), false, pkTest);
				}
			}
			finally
			{
				// reportXML is always handed back empty, whatever happened in the run.
				reportXML = string.Empty;
				LIM = null;
			}
			return bThereWasSuccessfulTest;
		}

		/// <summary>
		/// Writes one PKTestResult element for the report: IDs, names, comment, error text, pricing
		/// and conversion counts and messages, product search errors, the BOM and drawing flags and
		/// both conformance rule sets. Empty pricing or conversion text is written as 'No Errors'.
		/// </summary>
		private string CreateReportXML(PKTest pkTest, ResultData resultData)
		{
			StringBuilder sb = new StringBuilder();
			XmlWriter w = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

			w.WriteStartElement("PKTestResult");

			w.WriteStartElement("ID");
			w.WriteString(pkTest.PKTestID.ToString());
			w.WriteEndElement();

			w.WriteStartElement("GroupID");
			w.WriteString(pkTest.PKTestGroupID.ToString());
			w.WriteEndElement();

			w.WriteElementString("GroupName", resultData.GroupName);

			w.WriteStartElement("DisplayName");
			w.WriteString(pkTest.Name);
			w.WriteEndElement();

			w.WriteStartElement("Comment");
			w.WriteString(pkTest.Comment);
			w.WriteEndElement();

			w.WriteStartElement("ErrorMessage");
			w.WriteString(resultData.ErrorMessage);
			w.WriteEndElement();

			// A null error list, as on a case that never reached the pricing compare, is written
			// as 0.
			w.WriteElementString("PricingErrorsCount", (resultData.PricingErrors == null ? "0" : resultData.PricingErrors.Count.ToString()));

			w.WriteElementString("PKConversionErrorsCount", resultData.PKConversionErrorsCount.ToString());

			string pricingMessages = string.Empty;
			if (!string.IsNullOrEmpty(resultData.PricingMessage))
			{
				pricingMessages = resultData.PricingMessage;
			}
			else
			{
				pricingMessages = "No Errors";
			}
			w.WriteElementString("PricingErrorMessage", pricingMessages);


			string pkConversionErrorMessages = string.Empty;

			//can contain multiple messages. These messages are Environment.NewLine delimited
			if (!string.IsNullOrEmpty(resultData.PKConversionErrors))
			{
				// Conversion messages are parsed from their XML and joined with newlines into one
				// element.
				List<PKConversionError> pkConversionErrors = CompareAttributesDataHelper.BuildPKConversionErrorListFromXML(resultData.PKConversionErrors);
				foreach (PKConversionError pkConversionError in pkConversionErrors)
				{
					if (pkConversionErrorMessages.Length > 0)
					{
						pkConversionErrorMessages += Environment.NewLine;
					}
					pkConversionErrorMessages += pkConversionError.Value;
				}
			}
			else
			{
				pkConversionErrorMessages = "No Errors";
			}

			w.WriteElementString("PKConversionErrorMessage", pkConversionErrorMessages);

			// The product search XML is copied in as a node, not as escaped text.
			using (StringReader s = new StringReader(CreateProductSearchErrorMessageXML(resultData)))
			{
				using (XmlTextReader xml = new XmlTextReader(s))
				{
					w.WriteNode(xml, false);
				}
			}

			w.WriteStartElement("BomMatches");
			w.WriteString(resultData.BomMatches.ToString());
			w.WriteEndElement();

			w.WriteStartElement("DrawingMatches");
			w.WriteString(resultData.DrawingMatches.ToString());
			w.WriteEndElement();

			// Each rule set writes its own XML fragment under the element name given, without
			// escaping.
			w.WriteRaw(resultData.ConformanceRuleResultsPK1.GetReportXML("ConformanceRuleResultsPK1"));
			w.WriteRaw(resultData.ConformanceRuleResultsPK2.GetReportXML("ConformanceRuleResultsPK2"));

			w.WriteEndElement();
			w.Flush();
			w.Close();
			return sb.ToString();
		}

		/// <summary>
		/// Compares a PK1 run with the saved test. Returns true when a list or customer pricing
		/// message was produced; BOM and drawing mismatches only clear their flags. EDI-imported
		/// tests compare price totals only, skip BOM and drawing, and use the attribute compare
		/// instead of the unit configuration compare.
		/// </summary>
		private bool CompareData(PKTest pkTest, clsLineItemMaster LIM, string firstLIMDescriptor,
								 string secondLIMDescriptor, ref ResultData resultData, ref int pk1PriceErrorsCount)
		{
			bool bFatalErrorsEncountered = false;

			if (m_oTesting.RunPricingTest)
			{
				// EDI-imported tests are always compared on totals only.
				bool bTotalsOnlyCompare = m_oTesting.PricingTestTotalsOnly || resultData.EDIImported;
				// A new error list replaces any earlier one, while the pricing message is appended
				// to, so text from an earlier step stays.
				resultData.PricingErrors = new PricingErrorList();
				resultData.PricingMessage +=
					CompareDataPricing(pkTest, LIM, firstLIMDescriptor, secondLIMDescriptor, ref pk1PriceErrorsCount,
									   bTotalsOnlyCompare, resultData.PricingErrors);

				if (resultData.PricingMessage.Length > 0)
				{
					bFatalErrorsEncountered = true;
				}
				if (m_oAppObject.AppConfig.UseCustomerListPrice)
				{
					resultData.PricingMessageCustomer +=
						CompareDataPricingCustomer(pkTest, LIM, firstLIMDescriptor, secondLIMDescriptor,
												   bTotalsOnlyCompare);
					if (resultData.PricingMessageCustomer.Length > 0)
					{
						bFatalErrorsEncountered = true;
					}
				}
			}

			if (m_oTesting.RunBOMTest && !resultData.EDIImported &&
				!BomHelpers.CompareDataBOM(resultData.BomSavedResult, resultData.BomPKResult1))
			{
				resultData.BomMatches = false;
			}
			if (m_oTesting.RunDrawingTest && !resultData.EDIImported &&
				!CompareDataDrawing(resultData.DrawingSavedResult, resultData.DrawingPKResult1,
									ref resultData.DrawingErrorMessage, firstLIMDescriptor, secondLIMDescriptor))
			{
				resultData.DrawingMatches = false;
			}
			// EDI-imported units go through the attribute comparison helper; others have each
			// changed attribute logged as a conversion warning.
			if (resultData.EDIImported)
			{
				this.CompareAttributesData(pkTest.UnitConfiguration, LIM.UnitConfiguration, ref resultData);
			}
			else
			{
				CompareUnitConfigurations(pkTest.UnitConfiguration, LIM.UnitConfiguration, ref resultData);
			}

			// Its outcome is written into resultData.NomenclatureMatches and does not affect the
			// returned flag.
			CompareNomenclatureWrapper(ref resultData, PKComparisonType.SavedTestCaseVsPK1);

			return bFatalErrorsEncountered;
		}

		/// <summary>
		/// Turns every changed attribute between two unit configurations into a Warning conversion
		/// message and adds it to resultData. With no earlier messages the XML and count are
		/// replaced; otherwise the new message elements go after the last existing one and the
		/// counts add, e.g. 2 existing plus 3 changes gives 5.
		/// </summary>
		public void CompareUnitConfigurations(string firstUnitConfig, string secondUnitConfig, ref ResultData resultData)
		{
			Dictionary<string, List<AttributeChange>> changedAttributes = UnitConfigurationComparisonHelper.GetAttributeChanges(firstUnitConfig, secondUnitConfig, false);
			List<PKConversionError> pkConversionErrorsToLog = new List<PKConversionError>();
			Int32 attirbuteChangedCount = 0;

			foreach (KeyValuePair<string, List<AttributeChange>> kvp in changedAttributes)
			{
				foreach (AttributeChange changedAttribute in kvp.Value)
				{
					string message = string.Format(PKTestingResources.Strings.TheValueForQuestionHasChanged, kvp.Key, changedAttribute.Name, 
						changedAttribute.OldValue, changedAttribute.NewValue);
					pkConversionErrorsToLog.Add(new PKConversionError(PKConversionErrorLevels.Warning, message, message));
					attirbuteChangedCount++;
				}
			}

			// An empty message text or a zero count means there is nothing to merge into.
			if (string.IsNullOrEmpty(resultData.PKConversionErrors) || resultData.PKConversionErrorsCount == 0)
			{
				//generate xml
				resultData.PKConversionErrors = CompareAttributesDataHelper.GeneratePKVersionXML(pkConversionErrorsToLog);
				resultData.PKConversionErrorsCount = attirbuteChangedCount;
			}
			else
			{
				//parse each and add count
				XDocument firstDoc = XDocument.Parse(resultData.PKConversionErrors);
				XDocument secondDoc = XDocument.Parse(CompareAttributesDataHelper.GeneratePKVersionXML(pkConversionErrorsToLog));

				firstDoc.Descendants("message").LastOrDefault().AddAfterSelf(secondDoc.Descendants("message"));
				resultData.PKConversionErrors = firstDoc.ToString();
				resultData.PKConversionErrorsCount = resultData.PKConversionErrorsCount + attirbuteChangedCount;
			}
		}

		public void CompareAttributesData(string firstUnit, string secondUnit, ref ResultData resultData)
		{
			CompareAttributesDataHelper.CompareUnits(firstUnit, secondUnit, ref resultData);
		}

		/// <summary>
		/// Compares two runs' list prices. Totals are summed over the lines and rounded to cents
		/// away from zero before comparing, e.g. 99.996 and 100.004 both become 100.00 and match.
		/// Unless only totals are compared, price mods are then matched line by line in both
		/// directions.
		/// </summary>
		private string CompareDataPricing(clsLineItemMaster firstLIM, clsLineItemMaster secondLIM,
								 string firstLIMDescriptor, string secondLIMDescriptor, bool totalsOnly)
		{
			StringBuilder resultMessage = new StringBuilder();
			//compare total
			double fPrice1 = Math.Round(GetPrice(firstLIM), 2, MidpointRounding.AwayFromZero);
			double fPrice2 = Math.Round(GetPrice(secondLIM), 2, MidpointRounding.AwayFromZero);

			if (fPrice1 != fPrice2)
			{
				CommonFunctions.BuildPriceFailMsg(fPrice1, fPrice2, firstLIMDescriptor, secondLIMDescriptor,
												  ref resultMessage, m_oTesting);
			}
			else if (m_oTesting.UsePercentagesRange)
			{
				if ((m_oTesting.PricingTolTgtPriceLo < 0 && m_oTesting.PricingTolTgtPriceHi < 0) ||
					(m_oTesting.PricingTolTgtPriceLo > 0 && m_oTesting.PricingTolTgtPriceHi > 0))
				{
					CommonFunctions.BuildPriceFailMsg(fPrice1, fPrice2, firstLIMDescriptor, secondLIMDescriptor,
													  ref resultMessage, m_oTesting);
				}
			}

			// Lines are paired by position: line n of one run against line n of the other. Mods
			// match by case-insensitive name; an exact match is tried first through
			// CompareAndFindExactMatch, else the first unused same-named mod is reported as a
			// value difference. foundUsed stops one mod matching twice.
			if (!totalsOnly)
			{
				//note this is really bad n and m since all the line item problems we usually see are the same line items are missing
				//it would be alot better if we could check for matching names of the 2 line items before assuming they are the same
				int count = 0;
				ArrayList foundUsed = new ArrayList();
				foreach (clsLineItem li in firstLIM.LineItems)
				{
					foreach (clsNameValueVisible Mod in li.PricingModifiers)
					{
						// Mod.Value must be numeric text; float.Parse throws otherwise and the
						// exception reaches ProcessTestCase's catch.
						float fModVal = float.Parse(Mod.Value);
						bool bModFound = false;
						// Mods on lines the second run does not have are skipped without a
						// message.
						if (secondLIM.LineItems.Count > count)
						{
							clsLineItem li2 = (clsLineItem)secondLIM.LineItems[count];
							CommonFunctions.GetPriceMods(li2.PricingModifiers, Mod.Name);
							bool ExactMatch = false;
							foreach (clsNameValueVisible Mod2 in li2.PricingModifiers)
							{
								if (!foundUsed.Contains(Mod2) && Mod.Name.ToUpper() == Mod2.Name.ToUpper())
								{
									CommonFunctions.CompareAndFindExactMatch(ref bModFound, ref ExactMatch, ref foundUsed, Mod2, Mod.ValueD, m_oTesting);
									if (bModFound && ExactMatch)
										break;
								}
							}

							if (!ExactMatch)
							{
								foreach (clsNameValueVisible Mod2 in li2.PricingModifiers)
								{
									if (!foundUsed.Contains(Mod2) && Mod.Name.ToUpper() == Mod2.Name.ToUpper())
									{
										int iPriceModFailCount = 0;
										CommonFunctions.BuildModFailMsg(Math.Round(Mod.ValueD, 2, MidpointRounding.AwayFromZero), Math.Round(Mod2.ValueD, 2, MidpointRounding.AwayFromZero), firstLIMDescriptor, secondLIMDescriptor, Mod.Name, ref resultMessage, count, ref iPriceModFailCount, m_oTesting);
										foundUsed.Add(Mod2);
										bModFound = true;
										break;
									}
								}
							}

							if (!bModFound)
							{
								resultMessage.Append("Price mod " + Mod.Name + "(Line " + count + ") was found in " + firstLIMDescriptor + ", but was not defined in " + secondLIMDescriptor);
								resultMessage.Append(Environment.NewLine);
							}
						}
					}
					count++;
				}

				// Reverse pass: each mod of the second run needs an unused same-named mod on the
				// same line of the first run; values are not compared again.
				count = 0;
				foundUsed = new ArrayList();
				foreach (clsLineItem li in secondLIM.LineItems)
				{
					foreach (clsNameValueVisible Mod2 in li.PricingModifiers)
					{
						bool bFound = false;
						if (firstLIM.LineItems.Count > count)
						{
							foreach (clsNameValueVisible Mod in ((clsLineItem)firstLIM.LineItems[count]).PricingModifiers)
							{
								if (Mod2.Name.ToUpper() == Mod.Name.ToUpper() && !foundUsed.Contains(Mod))
								{
									foundUsed.Add(Mod);
									bFound = true;
									break;
								}
							}
						}
						if (!bFound)
						{
							resultMessage.Append("Price mod " + Mod2.Name + "(Line " + count + ") was found in " + secondLIMDescriptor + ", but was not defined in " + firstLIMDescriptor);
							resultMessage.Append(Environment.NewLine);
						}
					}
					count++;
				}
			}
			return resultMessage.ToString();
		}


		//I copied and modified a method above for the cutomer #
		private string CompareDataPricingCustomer(clsLineItemMaster firstLIM, clsLineItemMaster secondLIM,
								 string firstLIMDescriptor, string secondLIMDescriptor, bool totalsOnly)
		{
			// Same checks as the list price version, on customer list prices and customer mods;
			// mod values are parsed from text with double.Parse.
			StringBuilder resultMessage = new StringBuilder();
			//compare total
			double fPrice1 = Math.Round(GetPriceCustomer(firstLIM), 2, MidpointRounding.AwayFromZero);
			double fPrice2 = Math.Round(GetPriceCustomer(secondLIM), 2, MidpointRounding.AwayFromZero);

			if (fPrice1 != fPrice2)
			{
				CommonFunctions.BuildPriceFailMsg(fPrice1, fPrice2, firstLIMDescriptor, secondLIMDescriptor,
												  ref resultMessage, m_oTesting);
			}
			else if (m_oTesting.UsePercentagesRange)
			{
				if ((m_oTesting.PricingTolTgtPriceLo < 0 && m_oTesting.PricingTolTgtPriceHi < 0) ||
					(m_oTesting.PricingTolTgtPriceLo > 0 && m_oTesting.PricingTolTgtPriceHi > 0))
				{
					CommonFunctions.BuildPriceFailMsg(fPrice1, fPrice2, firstLIMDescriptor, secondLIMDescriptor,
													  ref resultMessage, m_oTesting);
				}
			}

			if (!totalsOnly)
			{
				//note this is really bad n and m since all the line item problems we usually see are the same line items are missing
				//it would be alot better if we could check for matching names of the 2 line items before assuming they are the same
				int count = 0;
				ArrayList foundUsed = new ArrayList();
				foreach (clsLineItem li in firstLIM.LineItems)
				{
					foreach (clsNameValueVisible Mod in li.PricingModifiersCustomer)
					{
						// Customer mod values must be numeric text, or parsing throws and the case
						// fails in ProcessTestCase's catch.
						var iModValue = float.Parse(Mod.Value);
						bool bModFound = false;
						if (secondLIM.LineItems.Count > count)
						{
							clsLineItem li2 = (clsLineItem)secondLIM.LineItems[count];
							CommonFunctions.GetPriceMods(li2.PricingModifiersCustomer, Mod.Name);
							bool ExactMatch = false;
							foreach (clsNameValueVisible Mod2 in li2.PricingModifiersCustomer)
							{
								if (!foundUsed.Contains(Mod2) && Mod.Name.ToUpper() == Mod2.Name.ToUpper())
								{
									CommonFunctions.CompareAndFindExactMatch(ref bModFound, ref ExactMatch, ref foundUsed, Mod2, double.Parse(Mod.Value), m_oTesting);
									if (bModFound && ExactMatch)
										break;
								}
							}

							if (!ExactMatch)
							{
								foreach (clsNameValueVisible Mod2 in li2.PricingModifiersCustomer)
								{
									if (!foundUsed.Contains(Mod2) && Mod.Name.ToUpper() == Mod2.Name.ToUpper())
									{
										int iPriceModFailCount = 0;
										CommonFunctions.BuildModFailMsg(Math.Round(double.Parse(Mod.Value), 2, MidpointRounding.AwayFromZero), Math.Round(double.Parse(Mod2.Value), 2, MidpointRounding.AwayFromZero), firstLIMDescriptor, secondLIMDescriptor, Mod.Name, ref resultMessage, count, ref iPriceModFailCount, m_oTesting);
										foundUsed.Add(Mod2);
										bModFound = true;
										break;
									}
								}
							}

							if (!bModFound)
							{
								resultMessage.Append("Price mod " + Mod.Name + "(Line " + count + ") was found in " + firstLIMDescriptor + ", but was not defined in " + secondLIMDescriptor);
								resultMessage.Append(Environment.NewLine);
							}
						}
					}
					count++;
				}

				count = 0;
				foundUsed = new ArrayList();
				foreach (clsLineItem li in secondLIM.LineItems)
				{
					foreach (clsNameValueVisible Mod2 in li.PricingModifiersCustomer)
					{
						bool bFound = false;
						if (firstLIM.LineItems.Count > count)
						{
							foreach (clsNameValueVisible Mod in ((clsLineItem)firstLIM.LineItems[count]).PricingModifiersCustomer)
							{
								if (Mod2.Name.ToUpper() == Mod.Name.ToUpper() && !foundUsed.Contains(Mod))
								{
									foundUsed.Add(Mod);
									bFound = true;
									break;
								}
							}
						}
						if (!bFound)
						{
							resultMessage.Append("Price mod " + Mod2.Name + "(Line " + count + ") was found in " + secondLIMDescriptor + ", but was not defined in " + firstLIMDescriptor);
							resultMessage.Append(Environment.NewLine);
						}
					}
					count++;
				}
			}
			return resultMessage.ToString();
		}

		/// <summary>
		/// Compares the PK1 run with the saved test and builds both the message and a
		/// PricingErrorList for the error exports. priceFailureCount is reset, a total difference
		/// counts only in totals-only mode, each value difference adds what BuildModFailMsg
		/// reports, and each missing or extra mod adds one. Saved mods carry a 1-based
		/// LineItemNumber, so line n maps to LineItems[n - 1].
		/// </summary>
		private string CompareDataPricing(PKTest pkTest, clsLineItemMaster LIM,
										  string firstLIMDescriptor, string secondLIMDescriptor, ref int priceFailureCount, bool totalsOnly, PricingErrorList errorList)
		{
			StringBuilder resultMessage = new StringBuilder();
			StringBuilder resultMessageLine = new StringBuilder();

			priceFailureCount = 0;
			double fPrice1 = Math.Round(GetPrice(LIM), 2, MidpointRounding.AwayFromZero);
			double fPrice2 = Math.Round(pkTest.Price, 2, MidpointRounding.AwayFromZero);

			if (fPrice1 != fPrice2)
			{
				//Issue 17583 - PK Testing
				//This is a must happen to count the failure amount
				if (totalsOnly) priceFailureCount++;
				// The run's price goes first and the saved price second, both in the message and
				// in the PricingError.
				CommonFunctions.BuildPriceFailMsg(fPrice1, fPrice2, secondLIMDescriptor, firstLIMDescriptor,
												  ref resultMessageLine, m_oTesting);
				resultMessage.Append(resultMessageLine);
				errorList.Add(new PricingError(PricingErrorTypes.DifferentTotal, fPrice1, fPrice2, "", resultMessageLine.ToString()));
				// The line buffer is reused for each error so every PricingError carries only its
				// own text.
				resultMessageLine.Length = 0;
			}
			else if (m_oTesting.UsePercentagesRange)
			{
				if ((m_oTesting.PricingTolTgtPriceLo < 0 && m_oTesting.PricingTolTgtPriceHi < 0) ||
					(m_oTesting.PricingTolTgtPriceLo > 0 && m_oTesting.PricingTolTgtPriceHi > 0))
				{
					CommonFunctions.BuildPriceFailMsg(fPrice1, fPrice2, secondLIMDescriptor, firstLIMDescriptor,
													  ref resultMessage, m_oTesting);
				}
			}

			if (!totalsOnly)
			{
				//Issue 17583 - PK Testing
				//This foreach counts the number of failures for the mod value and unknown mods
				ArrayList foundUsed = new ArrayList();
				foreach (PKTestPriceMod Mod in pkTest.PriceMods)
				{
					double iModValue = Math.Round(Mod.ModValue, 2, MidpointRounding.AwayFromZero);
					bool bModFound = false;
					if (LIM.LineItems.Count >= Mod.LineItemNumber)
					{
						clsLineItem li = (clsLineItem)LIM.LineItems[Mod.LineItemNumber - 1];
						CommonFunctions.GetPriceMods(li.PricingModifiers, Mod.ModName);
						bool ExactMatch = false;
						foreach (clsNameValueVisible Mod2 in li.PricingModifiers)
						{
							if (!foundUsed.Contains(Mod2) && Mod.ModName.ToUpper() == Mod2.Name.ToUpper())
							{
								CommonFunctions.CompareAndFindExactMatch(ref bModFound, ref ExactMatch, ref foundUsed, Mod2, iModValue, m_oTesting);
								if (bModFound && ExactMatch)
									break;
							}
						}

						if (!ExactMatch)
						{
							foreach (clsNameValueVisible Mod2 in li.PricingModifiers)
							{
								if (!foundUsed.Contains(Mod2) && Mod.ModName.ToUpper() == Mod2.Name.ToUpper())
								{
									int iPriceModFailCount = 0;
									double ModValue = iModValue;
									double Mod2Value = Math.Round(Mod2.ValueD, 2, MidpointRounding.AwayFromZero);
									CommonFunctions.BuildModFailMsg(ModValue, Mod2Value, firstLIMDescriptor, secondLIMDescriptor, Mod.ModName, ref resultMessageLine, Mod.LineItemNumber, ref iPriceModFailCount, m_oTesting);
									resultMessage.Append(resultMessageLine);
									priceFailureCount += iPriceModFailCount;
									// A mod whose difference BuildModFailMsg does not count as a
									// failure gets no PricingError entry.
									if(iPriceModFailCount != 0)
									{
										errorList.Add(new PricingError(PricingErrorTypes.DifferentModValue, Mod2Value, ModValue, Mod.ModName, resultMessageLine.ToString()));
									}
									resultMessageLine.Length = 0;
									foundUsed.Add(Mod2);
									bModFound = true;
									break;
								}
							}
						}

						if (!bModFound)
						{
							resultMessageLine.Append("Price mod " + Mod.ModName + "(Line " + Mod.LineItemNumber + ") was found in " + firstLIMDescriptor + ", but was not defined in " + secondLIMDescriptor);
							resultMessageLine.Append(Environment.NewLine);
							resultMessage.Append(resultMessageLine);
							priceFailureCount++;
							// A saved mod missing from the run is recorded with 0 as the run's
							// value and the saved value as the other.
							errorList.Add(new PricingError(PricingErrorTypes.RemovedMod, 0, iModValue, Mod.ModName, resultMessageLine.ToString()));
							resultMessageLine.Length = 0;
						}
					}
				}

				// Starts at 1 so the counter lines up with the saved 1-based LineItemNumber.
				int count = 1;
				foundUsed = new ArrayList();
				foreach (clsLineItem li in LIM.LineItems)
				{
					foreach (clsNameValueVisible Mod2 in li.PricingModifiers)
					{
						bool bFound = false;
						foreach (PKTestPriceMod Mod in pkTest.PriceMods)
						{
							if (!foundUsed.Contains(Mod) && Mod.LineItemNumber == count && Mod.ModName.ToUpper() == Mod2.Name.ToUpper())
							{
								bFound = true;
								foundUsed.Add(Mod);
								break;
							}
						}

						if (!bFound)
						{
							resultMessageLine.Append("Price mod " + Mod2.Name + "(Line " + count + ") was found in " + secondLIMDescriptor + ", but was not defined in " + firstLIMDescriptor);
							resultMessageLine.Append(Environment.NewLine);
							resultMessage.Append(resultMessageLine);
							priceFailureCount++;
							double iModValue = Math.Round(Mod2.ValueD, 2, MidpointRounding.AwayFromZero);
							// A mod present only in the run is recorded with its value and 0 for
							// the saved side.
							errorList.Add(new PricingError(PricingErrorTypes.AddedMod, iModValue, 0, Mod2.Name, resultMessageLine.ToString()));
							resultMessageLine.Length = 0;
						}
					}
					count++;
				}
			}
			return resultMessage.ToString();
		}

		//I copied and modified a method above for the cutomer #
		private string CompareDataPricingCustomer(PKTest pkTest, clsLineItemMaster LIM,
										  string firstLIMDescriptor, string secondLIMDescriptor, bool totalsOnly)
		{
			// Customer price version of the saved-data compare: the same total and mod checks, but
			// without a failure count or error list, and its text is only appended to
			// PricingMessageCustomer.
			StringBuilder resultMessage = new StringBuilder();

			double fPrice1 = Math.Round(GetPriceCustomer(LIM), 2, MidpointRounding.AwayFromZero);
			double fPrice2 = Math.Round(pkTest.PriceCustomer, 2, MidpointRounding.AwayFromZero);

			if (fPrice2 != fPrice1)
			{
				CommonFunctions.BuildPriceFailMsg(fPrice2, fPrice1, firstLIMDescriptor, secondLIMDescriptor,
												  ref resultMessage, m_oTesting);
			}
			else if (m_oTesting.UsePercentagesRange)
			{
				if ((m_oTesting.PricingTolTgtPriceLo < 0 && m_oTesting.PricingTolTgtPriceHi < 0) ||
					(m_oTesting.PricingTolTgtPriceLo > 0 && m_oTesting.PricingTolTgtPriceHi > 0))
				{
					CommonFunctions.BuildPriceFailMsg(fPrice1, fPrice2, secondLIMDescriptor, firstLIMDescriptor,
													  ref resultMessage, m_oTesting);
				}
			}

			if (!totalsOnly)
			{
				ArrayList foundUsed = new ArrayList();
				foreach (PKTestPriceMod Mod in pkTest.PriceModsCustomer)
				{
					double iModValue = Math.Round(Mod.ModValue, 2, MidpointRounding.AwayFromZero);
					bool bModFound = false;
					if (LIM.LineItems.Count >= Mod.LineItemNumber)
					{
						clsLineItem li = (clsLineItem)LIM.LineItems[Mod.LineItemNumber - 1];
						CommonFunctions.GetPriceMods(li.PricingModifiersCustomer, Mod.ModName);
						bool ExactMatch = false;
						foreach (clsNameValueVisible Mod2 in li.PricingModifiersCustomer)
						{
							if (!foundUsed.Contains(Mod2) && Mod.ModName.ToUpper() == Mod2.Name.ToUpper())
							{
								CommonFunctions.CompareAndFindExactMatch(ref bModFound, ref ExactMatch, ref foundUsed, Mod2, iModValue, m_oTesting);
								if (bModFound && ExactMatch)
									break;
							}
						}

						if (!ExactMatch)
						{
							foreach (clsNameValueVisible Mod2 in li.PricingModifiersCustomer)
							{
								if (!foundUsed.Contains(Mod2) && Mod.ModName.ToUpper() == Mod2.Name.ToUpper())
								{
									int iPriceModFailCount = 0;
									CommonFunctions.BuildModFailMsg(Math.Round(Mod.ModValue, 2, MidpointRounding.AwayFromZero), Math.Round(double.Parse(Mod2.Value), 2, MidpointRounding.AwayFromZero), firstLIMDescriptor, secondLIMDescriptor, Mod.ModName, ref resultMessage, Mod.LineItemNumber, ref iPriceModFailCount, m_oTesting);
									foundUsed.Add(Mod2);
									bModFound = true;
									break;
								}
							}
						}

						if (!bModFound)
						{
							resultMessage.Append("Price mod " + Mod.ModName + "(Line " + Mod.LineItemNumber + ") was found in " + firstLIMDescriptor + ", but was not defined in " + secondLIMDescriptor);
							resultMessage.Append(Environment.NewLine);
						}
					}
				}

				int count = 1;
				foundUsed = new ArrayList();
				foreach (clsLineItem li in LIM.LineItems)
				{
					foreach (clsNameValueVisible Mod2 in li.PricingModifiersCustomer)
					{
						bool bFound = false;
						foreach (PKTestPriceMod Mod in pkTest.PriceModsCustomer)
						{
							if (!foundUsed.Contains(Mod) && Mod.LineItemNumber == count && Mod.ModName.ToUpper() == Mod2.Name.ToUpper())
							{
								bFound = true;
								foundUsed.Add(Mod);
								break;
							}
						}

						if (!bFound)
						{
							resultMessage.Append("Price mod " + Mod2.Name + "(Line " + count + ") was found in " + secondLIMDescriptor + ", but was not defined in " + firstLIMDescriptor);
							resultMessage.Append(Environment.NewLine);
						}
					}
					count++;
				}
			}
			return resultMessage.ToString();
		}

		/// <summary>
		/// PK1 against PK2 counterpart of the saved-data compare: prices, BOM and drawing compare
		/// the two runs' results, and nomenclature compares PK1 with PK2. Returns true when
		/// PricingMessage is non-empty, which includes text left by the saved-data compare because
		/// the message is appended to.
		/// </summary>
		private bool CompareData(clsLineItemMaster firstLIM, clsLineItemMaster secondLIM,
								 string firstLIMDescriptor, string secondLIMDescriptor, ref ResultData resultData)
		{
			bool bFatalErrorsEncountered = false;

			if (m_oTesting.RunPricingTest)
			{
				bool bTotalsOnlyCompare = m_oTesting.PricingTestTotalsOnly || resultData.EDIImported;
				resultData.PricingMessage +=
					CompareDataPricing(firstLIM, secondLIM, firstLIMDescriptor, secondLIMDescriptor,
									   bTotalsOnlyCompare);

				if (resultData.PricingMessage.Length > 0)
				{
					bFatalErrorsEncountered = true;
				}

				// Compare pricing (Customer #)
				if (m_oAppObject.AppConfig.UseCustomerListPrice)
				{
					resultData.PricingMessageCustomer +=
						CompareDataPricingCustomer(firstLIM, secondLIM, firstLIMDescriptor, secondLIMDescriptor,
												   bTotalsOnlyCompare);
					if (resultData.PricingMessageCustomer.Length > 0)
					{
						bFatalErrorsEncountered = true;
					}
				}
			}
			if (m_oTesting.RunBOMTest && !resultData.EDIImported &&
				!BomHelpers.CompareDataBOM(resultData.BomPKResult1, resultData.BomPKResult2))
			{
				resultData.BomMatches = false;
			}
			if (m_oTesting.RunDrawingTest && !resultData.EDIImported && !CompareDataDrawing(resultData.DrawingPKResult1, resultData.DrawingPKResult2, ref resultData.DrawingErrorMessage, firstLIMDescriptor, secondLIMDescriptor))
			{
				resultData.DrawingMatches = false;
			}

			if (resultData.EDIImported)
			{
				this.CompareAttributesData(firstLIM.UnitConfiguration, secondLIM.UnitConfiguration, ref resultData);
			}
			else
			{
				CompareUnitConfigurations(firstLIM.UnitConfiguration, secondLIM.UnitConfiguration, ref resultData);
			}

			CompareNomenclatureWrapper(ref resultData, PKComparisonType.PK1VsPK2);

			return bFatalErrorsEncountered;
		}

		/// <summary>
		/// Checks that every prime container in each list has a counterpart with CompareTo equal to
		/// 0 in the other, in both directions. Matches are not consumed, so two equal containers on
		/// one side can both match a single one on the other. Each unmatched container appends a
		/// line with its name, ID, layer count and distinct layer names.
		/// </summary>
		private bool CompareDataDrawing(ArrayList firstPCs, ArrayList secondPCs, ref string errorMessage, string firstPKName, string secondPKName)
		{
			bool bReturnValue = true;
			//In the implementation it is expected that you do not put any PrimeContainers that represent sub-assemblies in the drawing.
			//Doesn't work if you do.

			for (int firstCount = 0; firstCount < firstPCs.Count; firstCount++)
			{
				bool foundMatch = false;
				PrimeContainer firstPC = (PrimeContainer)firstPCs[firstCount];
				for (int secondCount = 0; secondCount < secondPCs.Count; secondCount++)
				{
					PrimeContainer secondPC = (PrimeContainer)secondPCs[secondCount];
					if (firstPC.CompareTo(secondPC) == 0)
					{
						foundMatch = true;
						break;
					}
				}
				if (!foundMatch)
				{
					bReturnValue = false;
					errorMessage += string.Format("{0}: Could not find a match in {1} for Prime container {2}", firstPKName, secondPKName, firstPC.sName);
					// The comma after the name is only written when there is a name.
					if (!string.IsNullOrEmpty(firstPC.sName)) { errorMessage += ", "; }
					errorMessage += "with Guid: " + firstPC.ID.ToString();
					errorMessage += ", Number of Layers = " + firstPC.oLayers.Count;
					List<string> firstLayers = new List<string>();
					// Layer names are listed once each even when several layers share a name.
					foreach (LayerContainer lc in firstPC.oLayers)
					{
						if (!firstLayers.Contains(lc.sLayerName))
						{
							firstLayers.Add(lc.sLayerName);
						}
					}
					errorMessage += ", Name of Layers : " + string.Join(",", firstLayers.ToArray());
					errorMessage += Environment.NewLine;
				}
			}
			for (int secondCount = 0; secondCount < secondPCs.Count; secondCount++)
			{
				bool foundMatch = false;
				PrimeContainer secondPC = (PrimeContainer)secondPCs[secondCount];
				for (int firstCount = 0; firstCount < firstPCs.Count; firstCount++)
				{
					PrimeContainer firstPC = (PrimeContainer)firstPCs[firstCount];
					if (secondPC.CompareTo(firstPC) == 0)
					{
						foundMatch = true;
						break;
					}
				}
				if (!foundMatch)
				{
					bReturnValue = false;
					errorMessage += string.Format("{0}: Could not find a match in {1} for Prime container {2}", secondPKName, firstPKName, secondPC.sName);
					if (!string.IsNullOrEmpty(secondPC.sName)) { errorMessage += ", "; }
					errorMessage += "with Guid: " + secondPC.ID.ToString();
					errorMessage += ", Number of Layers = " + secondPC.oLayers.Count;
					List<string> secondLayers = new List<string>();
					foreach (LayerContainer lc in secondPC.oLayers)
					{
						if (!secondLayers.Contains(lc.sLayerName))
						{
							secondLayers.Add(lc.sLayerName);
						}
					}
					errorMessage += ", Name of Layers : " + string.Join(",", secondLayers.ToArray());
					errorMessage += Environment.NewLine;
				}
			}
			return bReturnValue;
		}

		/// <summary>
		/// Unzips both drawings into prime lists and compares them. When both are present and
		/// non-empty they are compared in detail; exactly one null is a mismatch with no message;
		/// anything else, e.g. both null, both empty, or one empty and one non-empty, counts as a
		/// match.
		/// </summary>
		private bool CompareDataDrawing(byte[] firstDrawing, byte[] secondDrawing, ref string errorMessage, string firstPKName, string secondPKName)
		{
			bool bReturnValue = true;
			if ((firstDrawing != null && firstDrawing.Length > 0) && (secondDrawing != null && secondDrawing.Length > 0))
			{
				byte[] output = Zip.UnZipDataByte(firstDrawing);
				ArrayList oFirstPCList = new ArrayList();
				using (MemoryStream responseStream = new MemoryStream(output))
				{
					oFirstPCList = new PrimeConverter().ConvertStreamToPrimes(responseStream);
				}

				byte[] compressedSecondDrawing = Zip.UnZipDataByte(secondDrawing);
				ArrayList oSecondPCList = new ArrayList();
				using (MemoryStream responseStream2 = new MemoryStream(compressedSecondDrawing))
				{
					oSecondPCList = new PrimeConverter().ConvertStreamToPrimes(responseStream2);
				}

				bReturnValue = CompareDataDrawing(oFirstPCList, oSecondPCList, ref errorMessage, firstPKName, secondPKName);
			}
			else if ((firstDrawing != null && secondDrawing == null) || (firstDrawing == null && secondDrawing != null))
			{
				bReturnValue = false;
			}

			return bReturnValue;
		}

		/// <summary>
		/// Sum of the lines' list prices; a LIM with no lines gives 0.
		/// </summary>
		private double GetPrice(clsLineItemMaster LIM)
		{
			double dPrice = 0;
			foreach (clsLineItem LI in LIM.LineItems)
			{
				dPrice += LI.ListPrice;
			}
			return dPrice;
		}

		private double GetPriceCustomer(clsLineItemMaster LIM)
		{
			double dPrice = 0;
			foreach (clsLineItem LI in LIM.LineItems)
			{
				dPrice += LI.CustomerListPrice;
			}
			return dPrice;
		}

		/// <summary>
		/// Builds a fresh LIM from the test's saved unit configuration and runs UpdatePKToLatest
		/// for the given version, client and brand. On success, prices, mods, BOM, drawing,
		/// nomenclature data, description and conformance results go into the PK1 or PK2 fields
		/// chosen by isFirstResult. Only FatalError-level messages fail the run and set
		/// errorHasOccurred; the LIM is returned either way.
		/// </summary>
		private clsLineItemMaster RunConfigurator(PKTest pkTest, ConfiguratorStruct configStruct, int pkVersion, ref ResultData resultData, bool isFirstResult, ref bool errorHasOccurred, Guid clientID, int brandID)
		{
			var newLineItemMaster = new clsLineItemMaster();
			newLineItemMaster.ProductKnowledgeVer = pkVersion;
			newLineItemMaster.ConfiguratorID = m_oAppObject.LocalDataAccess.GetConfiguratorID(m_eType);
			newLineItemMaster.ConfiguratorVersion = m_oAppObject.LocalDataAccess.GetConfiguratorVersionID(newLineItemMaster.ProductKnowledgeVer);
			newLineItemMaster.BrandID = brandID;
			newLineItemMaster.ConfiguratorClass = configStruct.ClassToLoad;

			newLineItemMaster.UnitConfiguration = pkTest.UnitConfiguration;

			//added for Issue#18417 to carry brand info into the test 
			clsQuotation quote = CommonFunctions.SetupQuoteCloneForTestCase(m_oQuote, pkTest, clientID);
			//end add for Issue#18417

			if (configStruct.ConfiguratorType == (int)ConfiguratorTypes.Panel ||
				configStruct.ConfiguratorType == (int)ConfiguratorTypes.PanelUnitCurtainwall ||
				configStruct.ConfiguratorType == (int)ConfiguratorTypes.PanelDoor)
			{
				clsLineItem newLineItem = new clsLineItem();
				newLineItem.ProductCode = pkTest.ProductCode;
				newLineItem.PartNumber = pkTest.PartNumber;
				newLineItem.Description = "";
				newLineItem.Quantity = 1;
				newLineItemMaster.AddLineItem(newLineItem);
			}

			//This code disables looking for PKVersion,ConfigVersion in multi browser situations so that the PK Version# in the test case is opened in the right browser
			//Assume for example that PK Browser(persona) context #1 has a PKVersion 1001 and we sppecified 1002 in the testcase.
			//   We may not find 1002 in our default selected context and this will flag a false negative
			if (m_oAppObject.RunningFromTestHarness)
			{
				// The struct is changed in place, so the cleared version also stays on the shared
				// struct for later cases in the same run.
				newLineItemMaster.ProductKnowledgeVer = -1;
				configStruct.PKVersion = -1;
				configStruct.PKVersionXML = "";
			}

			ConfiguratorStructList cl = m_oAppObject.LocalDataAccess.GetAllConfigurators(true, false, false);
			Hashtable hList = new Hashtable();
			foreach (ConfiguratorStruct csTemp in cl)
			{
				hList.Add(csTemp.ConfiguratorID, csTemp);
			}
			//END OF added for Issue#18417 : used quote + change in parameter

			CallConfigurator cc = new CallConfigurator(configStruct,
				 m_oAppObject, null, quote, hList);
			cc.UseLatestPK = false;
			cc.RespectBrandVersionFilteringRule = false;
			cc.SkipUserBrandAccessChecks = true;
			cc.ParentWindowHandle = Handle;
			//Need to pass this in. If not passed in, we defaulted to the normal web context.
			cc.WebContext = m_eConfiguratorContext ?? pkTest.ConfiguratorContext;

			if (isFirstResult)
			{
				cc.MarkupDate = m_dtMarkupDate;
				cc.EffectiveDate = m_dtEffectiveDate;
			}
			else
			{
				cc.MarkupDate = m_dtMarkupDate2;
				cc.EffectiveDate = m_dtEffectiveDate2;
			}

			string changes = string.Empty;
			var upteToLatestArgs = new CallConfiguratorUpdatePKToLatestParams
				{
					LineItemMaster = newLineItemMaster,
					ChangesXml = changes,
					KeepPrices = false,
					KeepCustomerPrices = false,
					IgnoreChangedPKData = false,
					IgnoreOtherConfigTypes = false,
					OverriddenMinorLineNumber = -1,
					TransformationPKInfoList = null,
					ConformanceRulesToRun = m_oTesting.ConformanceRules,
					ForCopy = false,
					RunNomenclaturePKTest = m_bRunNomenclatureTest
				};

			bool returnValue = cc.UpdatePKToLatest(upteToLatestArgs);
			newLineItemMaster = upteToLatestArgs.LineItemMaster;
			changes = upteToLatestArgs.ChangesXml;
			var conformanceRuleResults = upteToLatestArgs.ConformanceRuleResults;
			string nomenclaturPKTestDataSerialized = upteToLatestArgs.SerializedNomenclaturePKTestData;

			// Reset for every run, so a PK2 run replaces the PK1 count instead of adding to it;
			// CompareUnitConfigurations adds its warnings afterwards.
			resultData.PKConversionErrorsCount = 0;

			// A false return is not final: with no FatalError messages the run counts as a success
			// and the changes XML becomes the conversion messages, else it becomes the error
			// message. E.g. 2 Error and 3 Warning messages and no fatal ones give success with a
			// count of 5.
			if (!returnValue)
			{
				Dictionary<PKConversionErrorLevels, List<string>> MessageCount;
				MessageCount = UnitTestProcess.MessageCount(changes, PKConversionErrorLevels.FatalError);
				// Kept on the result so the client message builder and the attribute and fatal
				// error exports can read messages by level.
				resultData.PKConverionErrorDictionary = MessageCount;

				//anything fatal is a true error
				if (!MessageCount.ContainsKey(PKConversionErrorLevels.FatalError) ||
					MessageCount[PKConversionErrorLevels.FatalError].Count == 0)
				{
					returnValue = true;
					resultData.PKConversionErrors = changes;
				}
				else
				{
					resultData.ErrorMessage = changes;
				}

				if (MessageCount.ContainsKey(PKConversionErrorLevels.Error))
				{
					resultData.PKConversionErrorsCount += MessageCount[PKConversionErrorLevels.Error].Count;
				}

				if (MessageCount.ContainsKey(PKConversionErrorLevels.Warning))
				{
					resultData.PKConversionErrorsCount += MessageCount[PKConversionErrorLevels.Warning].Count;
				}
			}

			if (returnValue)
			{
				if (m_oAppObject.RunningFromTestHarness)
				{
                    newLineItemMaster.ProductKnowledgeVer = -1;
                    newLineItemMaster.ConfiguratorVersion = System.Guid.Empty;
				}

				if (m_oTesting.RunPricingTest)
				{
					if (isFirstResult)
					{
						resultData.alPK1Mods = GetPricingMods(newLineItemMaster);
						resultData.PK1Price = GetPrice(newLineItemMaster);
						resultData.alPK1CustomerMods = GetCustomerPricingMods(newLineItemMaster);
						resultData.PK1PriceCustomer = GetPriceCustomer(newLineItemMaster);
					}
					else
					{
						resultData.alPK2Mods = GetPricingMods(newLineItemMaster);
						resultData.PK2Price = GetPrice(newLineItemMaster);
						resultData.alPK2CustomerMods = GetCustomerPricingMods(newLineItemMaster);
						resultData.PK2PriceCustomer = GetPriceCustomer(newLineItemMaster);
					}
				}
				if (m_oTesting.RunBOMTest)
				{
					// BOM and drawing output is only produced for the Elevations configurator
					// type; other types leave these fields as they were.
					if (m_eType == ConfiguratorTypes.Elevations)
					{
						if (isFirstResult)
						{
							resultData.BomPKResult1 = Zip.ZipData(cc.GenerateBOM(newLineItemMaster));
						}
						else
						{
							resultData.BomPKResult2 = Zip.ZipData(cc.GenerateBOM(newLineItemMaster));
						}
					}
				}
				if (m_oTesting.RunDrawingTest)
				{
					if (m_eType == ConfiguratorTypes.Elevations)
					{
						if (isFirstResult)
						{
							resultData.DrawingPKResult1 =
								Zip.ZipData(GetUnitDrawing(newLineItemMaster.SerializedDrawingPrimes));
						}
						else
						{
							resultData.DrawingPKResult2 =
								Zip.ZipData(GetUnitDrawing(newLineItemMaster.SerializedDrawingPrimes));
						}
					}
				}
				if (m_bRunNomenclatureTest)
				{
					if (isFirstResult)
					{

						resultData.PK1NomenclaturePKTestData = new NomenclaturePKTestResultData();
						resultData.PK1NomenclaturePKTestData.LoadSerialization(nomenclaturPKTestDataSerialized);
					}
					else
					{
						resultData.PK2NomenclaturePKTestData = new NomenclaturePKTestResultData();
						resultData.PK2NomenclaturePKTestData.LoadSerialization(nomenclaturPKTestDataSerialized);
					}
				}

				// Written on both runs, so after a PK2 run it holds the PK2 description, which the
				// price error exports print.
				resultData.DescriptionPKResult1 = GetDescription(newLineItemMaster);

				//Could have been changed based on unit config
				pkTest.BrandID = newLineItemMaster.BrandID; 

				// Conformance results are only stored when rules were chosen for the session.
				if (m_oTesting.ConformanceRules.Count > 0)
				{
					if (isFirstResult)
					{
						resultData.ConformanceRuleResultsPK1 = conformanceRuleResults;
					}
					else
					{
						resultData.ConformanceRuleResultsPK2 = conformanceRuleResults;
					}
				}
			}
			else
			{
				errorHasOccurred = true;
			}

			return newLineItemMaster;
		}

		/// <summary>
		/// Make a count of the states in the collection
		/// </summary>
		/// <param name="xml"></param>
		/// <param name="conversionErrorType"></param>
		/// <returns></returns>
		public static Dictionary<PKConversionErrorLevels, List<string>> MessageCount(string xml, PKConversionErrorLevels conversionErrorType)
		{
			// Groups the messages of a conversion XML by level. Each child of the root must carry
			// the message text as its first attribute and the numeric level as its second, cast to
			// PKConversionErrorLevels. The second parameter does not filter anything. E.g.
			// children at Warning, Warning and Error give two keys holding 2 and 1 messages;
			// malformed XML makes LoadXml throw.
			XmlDocument doc = new XmlDocument();
			doc.LoadXml(xml);

			Dictionary<PKConversionErrorLevels, List<string>> MessageTypeAndMessages = new Dictionary<PKConversionErrorLevels, List<string>>();

			foreach (XmlNode node in doc.DocumentElement)
			{
				PKConversionErrorLevels thistate = (PKConversionErrorLevels)Convert.ToInt32(GetAttrValue(node, 1));
				string messageText = node.Attributes[0].Value;

				List<string> thisErrorMessageType = new List<string>();
				if (MessageTypeAndMessages.ContainsKey(thistate))
				{
					thisErrorMessageType = MessageTypeAndMessages[thistate];
					thisErrorMessageType.Add(messageText);
				}
				else
				{
					thisErrorMessageType.Add(messageText);
					MessageTypeAndMessages.Add(thistate, thisErrorMessageType);
				}
			}
			xml = null;
			return MessageTypeAndMessages;
		}
		/// <summary>
		/// Flattens the customer mods of every line into one list, in line order.
		/// </summary>
		private ArrayList GetCustomerPricingMods(clsLineItemMaster lim)
		{
			ArrayList returnValue = new ArrayList();
			foreach (clsLineItem lineItem in lim.LineItems)
			{
				foreach (clsNameValueVisible mod in lineItem.PricingModifiersCustomer)
				{
					returnValue.Add(mod);
				}
			}
			return returnValue;
		}
		/// <summary>
		/// Flattens the list price mods of every line into one list, in line order.
		/// </summary>
		private ArrayList GetPricingMods(clsLineItemMaster lim)
		{
			ArrayList returnValue = new ArrayList();
			foreach (clsLineItem lineItem in lim.LineItems)
			{
				foreach (clsNameValueVisible mod in lineItem.PricingModifiers)
				{
					returnValue.Add(mod);
				}
			}
			return returnValue;
		}

		/// <summary>
		/// Joins the line descriptions with newlines; a LIM with no lines gives an empty string.
		/// </summary>
		private string GetDescription(clsLineItemMaster lim)
		{
			string description = "";
			if (lim.LineItems.Count > 0)
			{
				description = ((clsLineItem)lim.LineItems[0]).Description;
				for (int count = 1; count < lim.LineItems.Count; count++)
				{
					description += Environment.NewLine + ((clsLineItem)lim.LineItems[count]).Description;
				}
			}
			return description;
		}

		/// <summary>
		/// Reads the whole stream from the start and decodes it as UTF-8; a null or empty stream
		/// gives an empty string. Position is reset first, so a stream that was already read still
		/// yields all of its bytes.
		/// </summary>
		private string GetUnitDrawing(Stream primes)
		{
			string drawingPrimes = "";
			if (primes != null && primes.Length > 0)
			{
				byte[] plainTextBytes = null;
				//Ensure that it is converted back to string as UTF-8. This is in sync with the prime streaming.
				plainTextBytes = new byte[primes.Length];
				primes.Position = 0;
				primes.Read(plainTextBytes, 0, (int)primes.Length);
				StringBuilder sb = new StringBuilder(plainTextBytes.Length);
				drawingPrimes = System.Text.Encoding.UTF8.GetString(plainTextBytes);  
			}
			return drawingPrimes;
		}

		/// <summary>
		/// Builds the report XML from every tagged row. With the successful-tests setting off, each
		/// row with a PKTest is added; with it on, only rows with an error message, a pricing
		/// message or a drawing mismatch, unless the checkbox is ticked. testBedCount is the number
		/// of rows added, while the totals count every tagged row, cancelled ones included.
		/// </summary>
		private string GetReportXML(out int testBedCount)
		{
			testBedCount = 0;
			StringBuilder sb = new StringBuilder();
			XmlWriter w = XmlWriter.Create(sb, XmlSettingHelper.GetSettings());

			int TotalTestCasesRunCount = 0;
			int TotalTestCasesWithFatalErrorsCount = 0;
			int TotalTestCasesWithPricingErrorsCount = 0;
			int TotalTestCasesWithPKErrorsCount = 0;
			int totalTestCasesWithConformanceErrorsCount = 0;
			int TotalTestCasesWithBomComparisonErrorsCount = 0;
			int TotalTestCasesWithDrawingComparisonErrorsCount = 0;
			int TotalTestCasesWithNomenclatureComparisonErrorsCount = 0;

			List<string> alGroupIDs = new List<string>();

			ReportXMLPKTestGroupList aPKTestGroupList = new ReportXMLPKTestGroupList();

			foreach (ListViewItem lvi in lvwTestResults.Items)
			{
				if (lvi.Tag != null)
				{
					TagObject to = (TagObject)lvi.Tag;

					bool hasErrors = !string.IsNullOrEmpty(to.ResultData.ErrorMessage) ||
									 !string.IsNullOrEmpty(to.ResultData.PricingMessage) ||
									 !to.ResultData.DrawingMatches;

					string rowXmlData = string.Empty;
					if (to.PKTest != null) //to.PKTest will be null if testcase was unavailable
					{
						if (!m_oAppObject.AppConfig.PKTestsIncludeSuccessfulTestsAffectsReport || hasErrors ||
							(chkShowSuccessfulTests.Checked &&
							 m_oAppObject.AppConfig.PKTestsIncludeSuccessfulTestsAffectsReport)) //Issue 24474
						{
							rowXmlData = CreateReportXML(to.PKTest, to.ResultData);
							aPKTestGroupList.AddRowXMLDataToList(rowXmlData);
							testBedCount++;
						}
					}

					TotalTestCasesRunCount++;
					if (!string.IsNullOrEmpty(to.ResultData.ErrorMessage))
					{
						TotalTestCasesWithFatalErrorsCount++;
					}
					if (to.ResultData.PK1PriceErrorsCount > 0)
					{
						TotalTestCasesWithPricingErrorsCount++;
					}
					if (to.ResultData.PKConversionErrorsCount > 0)
					{
						TotalTestCasesWithPKErrorsCount++;
					}
					if (to.ResultData.ConformanceRuleResultsPK1.HasFailedRule() ||
						to.ResultData.ConformanceRuleResultsPK2.HasFailedRule())
					{
						totalTestCasesWithConformanceErrorsCount++;
					}
					if (!to.ResultData.BomMatches)
					{
						TotalTestCasesWithBomComparisonErrorsCount++;
					}
					if (!to.ResultData.DrawingMatches)
					{
						TotalTestCasesWithDrawingComparisonErrorsCount++;
					}
					if (!to.ResultData.NomenclatureMatches)
					{
						TotalTestCasesWithNomenclatureComparisonErrorsCount++;
					}

				}
			}

			w.WriteStartElement("XML");
			w.WriteElementString("TotalTestCasesRunCount", TotalTestCasesRunCount.ToString());
			w.WriteElementString("TotalTestCasesWithFatalErrorsCount", TotalTestCasesWithFatalErrorsCount.ToString());
			w.WriteElementString("TotalTestCasesWithPricingErrorsCount", TotalTestCasesWithPricingErrorsCount.ToString());
			w.WriteElementString("TotalTestCasesWithPKErrorsCount", TotalTestCasesWithPKErrorsCount.ToString());
			w.WriteElementString("TotalTestCasesWithConformanceErrorsCount", totalTestCasesWithConformanceErrorsCount.ToString());
			w.WriteElementString("TotalTestCasesWithBomComparisonErrorsCount", TotalTestCasesWithBomComparisonErrorsCount.ToString());
			w.WriteElementString("TotalTestCasesWithDrawingComparisonErrorsCount",
								 TotalTestCasesWithDrawingComparisonErrorsCount.ToString());
			// The product search total is the nomenclature mismatch count under its report name.
			w.WriteElementString("TotalTestCasesWithProductSearchErrorsCount",
								 TotalTestCasesWithNomenclatureComparisonErrorsCount.ToString());

			aPKTestGroupList.GetSerialization(w);

			w.WriteEndElement();
			w.Flush();
			w.Close();

			return sb.ToString();
		}

		/// <summary>
		/// Item returns null for an index past the last attribute, so reading Value then throws
		/// NullReferenceException.
		/// </summary>
		private static string GetAttrValue(XmlNode node, int count)
		{
			return node.Attributes.Item(count).Value;
		}

		#region Event Handling

		private void btnOK_Click(object sender, EventArgs e)
		{
			m_bOkToClose = true;
			DialogResult = DialogResult.OK;
		}

		/// <summary>
		/// Builds the report XML and shows a report only when at least one row qualified.
		/// Manufacturer users with remote SQL access pick a report in a dialog; everyone else gets
		/// the standard PK test report directly.
		/// </summary>
		private void btnReport_Click(object sender, EventArgs e)
		{
			int testBedCount = 0;
			string reportXML = GetReportXML(out testBedCount);

			if (testBedCount > 0 && !string.IsNullOrEmpty(reportXML))
			{
				bool bShowReport = false;
				if (m_oAppObject != null && m_oAppObject.RemoteDataAccessSQL != null && m_oAppObject.User.Manufacturer) //Issue 24474
				{
					using (FormSelectPKTestReport oFrmSelectReport = new FormSelectPKTestReport(this.Icon, m_oAppObject, reportXML))
					{
						bShowReport = oFrmSelectReport.ShowDialog(this) == DialogResult.OK;
					}
				}
				else
				{
					bShowReport = true;
					DisplayReport(reportXML);
				}

				if (bShowReport)
				{
					//Issue 23420 (30860)
					//Add better resource control for Active Reports Integration
					GC.Collect();
					// Waiting for finalizers between two collections lets objects freed by
					// finalizers be reclaimed in the second pass.
					GC.WaitForPendingFinalizers();
					GC.Collect();
				}
			}
		}

		/// <summary>
		/// Opens the selected row's unit in the configurator. The first configurator of the
		/// session's type is used with the session's class, and the quote is built for the test
		/// without a client ID. UnitData is stored zipped and is unzipped before editing; a missing
		/// test gives brand 0.
		/// </summary>
		private void btnEdit_Click(object sender, EventArgs e)
		{
			if (lvwTestResults.SelectedItems.Count == 1)
			{
				if (lvwTestResults.SelectedItems[0].Tag != null)
				{
					if (((TagObject)lvwTestResults.SelectedItems[0].Tag).UnitData != null)
					{
						TagObject t = (TagObject)lvwTestResults.SelectedItems[0].Tag;
						ConfiguratorStructList cl =
							m_oAppObject.LocalDataAccess.GetAllConfigurators(true, false, false);
						// Stays a default struct when no configurator of this type exists.
						ConfiguratorStruct cs = new ConfiguratorStruct();
						foreach (ConfiguratorStruct tempCS in cl)
						{
							if (tempCS.ConfiguratorType == (int)m_eType)
							{
								cs = tempCS;
								break;
							}
						}
						//Use the correct class type
						cs.ClassToLoad = m_oConfiguratorClass;

						//added for Issue#18417 to carry brand info into the test 
						clsQuotation quote = CommonFunctions.SetupQuoteCloneForTestCase(m_oQuote, t.PKTest, null);
						//end add for Issue#18417

						int brandID = 0;

						if (t.PKTest != null) { brandID = t.PKTest.BrandID; } // Default to 0 if a PK test is not available
						
						string data = Zip.UnZipData(t.UnitData);
						EditUnit(data, quote, cs, brandID);
					}
					else
					{
						ZALDETIA.CommonLibrary.ZALDETIABox.Show(PKTestingResources.Strings.NoDataThisWSIDCouldNotBeCreated,
													  PKTestingResources.Strings.Error);
					}
				}
				else
				{
					ZALDETIA.CommonLibrary.ZALDETIABox.Show(PKTestingResources.Strings.NoData, PKTestingResources.Strings.Error);
				}
			}
			else
			{
				ZALDETIA.CommonLibrary.ZALDETIABox.Show(PKTestingResources.Strings.AWSIDMustBeSelected, PKTestingResources.Strings.Error);
			}
		}

		private void butViewXML_Click(object sender, EventArgs e)
		{
			if (lvwTestResults.SelectedItems.Count == 1)
			{
				if (lvwTestResults.SelectedItems[0].Tag != null)
				{
					if (((TagObject)lvwTestResults.SelectedItems[0].Tag).UnitData != null)
					{
						string temp = Zip.UnZipData(((TagObject)lvwTestResults.SelectedItems[0].Tag).UnitData);
						if (temp.Length > 0)
						{
							WeltaRia.formViewError f = new WeltaRia.formViewError(temp);
							f.ShowDialog(this);
						}
					}
					else
					{
						ZALDETIA.CommonLibrary.ZALDETIABox.Show(PKTestingResources.Strings.NoDataThisUnitCouldNotBeCreated,
													  PKTestingResources.Strings.Error);
					}
				}
				else
				{
					ZALDETIA.CommonLibrary.ZALDETIABox.Show(PKTestingResources.Strings.NoDataThisUnitCouldNotBeCreated,
												  PKTestingResources.Strings.Error);
				}
			}
			else
			{
				ZALDETIA.CommonLibrary.ZALDETIABox.Show(PKTestingResources.Strings.AUnitMustBeSelected, PKTestingResources.Strings.Error);
			}
		}
		/// <summary>
		/// -1 when nothing is selected. ProcessLineItems and the grouping worker compare it with
		/// m_iProcessingIndex to decide whether to refresh the pane.
		/// </summary>
		private int m_iSelectedIndex = -1;
		/// <summary>
		/// Row of the case being processed; -1 until the first case starts.
		/// </summary>
		private int m_iProcessingIndex = -1;
		/// <summary>
		/// Reloads only when the selection moves to another row; clearing the selection resets the
		/// index so the running case stops pushing updates to the pane.
		/// </summary>
		private void lvwTestResults_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (lvwTestResults.SelectedItems.Count == 1 && (m_iSelectedIndex != lvwTestResults.SelectedIndices[0]))
			{
				UpdateResults(lvwTestResults.SelectedIndices[0]);
			}
			else if (lvwTestResults.SelectedItems.Count == 0)
			{
				m_iSelectedIndex = -1;
			}
		}

		/// <summary>
		/// Records the index before loading, so even when loading is skipped the running case
		/// treats this row as the one on view.
		/// </summary>
		private void UpdateResults(int index)
		{
			m_iSelectedIndex = index;
			if (lvwTestResults.Items.Count > index && lvwTestResults.SelectedItems.Count > 0 &&
				lvwTestResults.SelectedItems[0].Tag != null)
			{
				var data = ((TagObject)lvwTestResults.Items[index].Tag).ResultData;
				ctlResults.Clear();
				ctlResults.LoadData(((TagObject)lvwTestResults.Items[index].Tag).ErrorMessage,
									data, m_oTesting, data.alMods, data.alPK1Mods, data.alPK2Mods, data.SavedPrice,
									data.PK1Price,
									data.PK2Price, data.alCustomerMods, data.alPK1CustomerMods, data.alPK2CustomerMods,
									data.SavedPriceCustomer, data.PK1PriceCustomer, data.PK2PriceCustomer, m_oAppObject.AppConfig.UseCustomerListPrice);
				Refresh();
			}
		}

		/// <summary>
		/// Lets a caller polling UICreated know the form's window exists.
		/// </summary>
		private void UnitTestProcess_Load(object sender, EventArgs e)
		{
			UICreated = true;
		}

		/// <summary>
		/// The first click during a run sets Cancel, disables the button and asks the grouping
		/// worker to stop; the loop then marks remaining rows 'Canceled'. Later clicks set
		/// DialogResult.Cancel. Because the button's own DialogResult is Cancel, each click also
		/// tries to close the form, which OnClosing refuses until the run has finished.
		/// </summary>
		private void btnCancel_Click(object sender, EventArgs e)
		{
			if (!this.Cancel && !this.m_bOkToClose)
			{
				this.Cancel = true;
				this.btnCancel.Enabled = false;
				Refresh();
				if (m_oBackgroundWorker != null)
				{
					m_oBackgroundWorker.CancelAsync();
				}
			}
			else
			{
				this.DialogResult = DialogResult.Cancel;
			}
		}

		/// <summary>
		/// In PO mode the full export runs directly; otherwise the export menu opens at the
		/// button's top-left corner.
		/// </summary>
		private void btnExport_Click(object sender, EventArgs e)
		{
			if (m_HideNewFeatures)
			{
				mnuExportFull_Click(sender, e);
				return;
			}

			mnuExport.Show(btnExport, new Point(0, 0));
		}

		/// <summary>
		/// Writes the XML to a temporary file, builds the PK test report from it, shows it in the
		/// viewer and deletes the file once the viewer closes.
		/// </summary>
		private void DisplayReport(string sXML)
		{
			// Create report on local file system
			string documentPath = PrepareXMLDocumentForReport(sXML);
			ZALDETIA.ActiveReports.ActiveReportWrapper oReport = ActiveReportStandardReports.GetPKTestingPKTestReport(documentPath);
			oReport.RunReport(false);

			using (WeltaRia.frmGenericReportViewer oFrm = new WeltaRia.frmGenericReportViewer(GetType(), this.Icon, oReport))
			{
				oFrm.ShowDialog(this);
			}

			// Clean up file on system
			FileInfo oInfo = new FileInfo(documentPath);
			oInfo.Delete();
		}



		/// <summary>
		/// The file gets a new GUID name with an .xml extension and a relative path, so it is
		/// created in the current working directory.
		/// </summary>
		private string PrepareXMLDocumentForReport(string sXML)
		{
			//Create file
			string tmpFileName = Guid.NewGuid().ToString() + ".xml";
			StreamWriter sw = new StreamWriter(tmpFileName, false);
			sw.Write(sXML);
			sw.Flush();
			sw.Close();

			//Returns path to file
			return tmpFileName;
		}

		#endregion

		/// <summary>
		/// Result information stored with each list view item.
		/// </summary>
		public class TagObject
		{
			/// <summary>
			/// The name to output when reporting results.
			/// </summary>
			public string Name;
			/// <summary>
			/// Shown in the results pane; the in-line path sets it to an empty string for each
			/// case.
			/// </summary>
			public string ErrorMessage;
			/// <summary>
			/// Stored zipped; btnEdit_Click unzips it before opening the unit.
			/// </summary>
			public byte[] UnitData;
			public ResultData ResultData;
			public Guid ClientID;
			/// <summary>
			/// Stays null for rows that never ran, which GetReportXML and the BOM export check for.
			/// </summary>
			public PKTest PKTest;

			/// <summary>
			/// ResultData starts non-null so LoadTable can set its ID straight away.
			/// </summary>
			public TagObject()
			{
				ErrorMessage = "";
				this.UnitData = null;
				this.ResultData = new ResultData();
			}
		}

		/// <summary>
		/// ArrayList of TagObject items with one CSV builder per export type; every method casts
		/// each element to TagObject.
		/// </summary>
		public class TagObjectList : ArrayList
		{
            /// <summary>
            /// Header row, then each result's own CSV rows in list order.
            /// </summary>
            public string GetCSVString(bool includeSuccessfulTests, bool showOnlyTestsWithPKAttributeErrors, bool includeErrorDetails)
			{
				StringBuilder sb = new StringBuilder();
				sb.Append(CreateHeaderRow(includeErrorDetails));
				foreach (TagObject to in this)
				{
					sb.Append(to.ResultData.GetCSVString(to.Name, includeSuccessfulTests, showOnlyTestsWithPKAttributeErrors));
				}
				return sb.ToString();
			}

			/// <summary>
			/// For each test with a pricing message, or every test when successful ones are
			/// included: a totals row, a row per saved mod with its PK1 and PK2 values, a row per
			/// PK1 mod absent from saved data, and with version comparison a row per PK2 mod found
			/// in neither. Names match case-sensitively here, and match columns compare value text,
			/// so '12.5' and '12.50' differ.
			/// </summary>
			public string GetCSVStringPricing(bool includeSuccessfulTests, PkTestingClass oTesting)
			{
				CSVReportRowList oRowList = new CSVReportRowList();
				CSVReportRowPricing oRow = null;

				//Go through each test result
				foreach (TagObject to in this)
				{
					//Create a row
					bool hasErrors = !string.IsNullOrEmpty(to.ResultData.PricingMessage);
					if (includeSuccessfulTests || hasErrors) //if the flag is true, we must drop the results of the pk prices
					{
						//if there is a pricing error, we have to generate the contents of the pricing mod column
						oRow = new CSVReportRowPricing(to.ResultData.GroupID, to.ResultData.GroupName, to.ResultData.ID, to.Name);

						oRow.PriceModValueSavedPK = to.ResultData.SavedPrice.ToString();
						oRow.PriceModNameSavedPK = "Total Saved Price";
						oRow.PriceModValuePK1 = to.ResultData.PK1Price.ToString();
						oRow.PriceModNamePK1 = "Total PK1 Price";
						oRow.ErrorMessage = to.ResultData.PricingMessage;
						oRow.PriceModValuesMatch = (to.ResultData.SavedPrice == to.ResultData.PK1Price).ToString();
						if (oTesting.ComparePKVersions)
						{
							oRow.PriceModValuePK2 = to.ResultData.PK2Price.ToString();
							oRow.PriceModNamePK2 = "Total PK2 Price";
							oRow.PriceModValuesMatchPK1PK2 = (to.ResultData.PK2Price == to.ResultData.PK1Price).ToString();
						}
						oRowList.Add(oRow);

						bool bMatched = false;
						bool bMatched2 = false;

						if (to.ResultData.alMods != null)
						{
							foreach (PKTestPriceMod priceMod in to.ResultData.alMods)
							{
								//Create a row
								bMatched = false; //Reset bMatched for use
								oRow = new CSVReportRowPricing(to.ResultData.GroupID, to.ResultData.GroupName, to.ResultData.ID,
															   to.Name);
								oRow.PriceModNameSavedPK = priceMod.ModName;
								oRow.PriceModValueSavedPK = priceMod.ModValue.ToString();


								if (to.ResultData.alPK1Mods != null)
								{
									foreach (clsNameValueVisible pkPriceMod in to.ResultData.alPK1Mods)
									{
										if (pkPriceMod.Name == priceMod.ModName)
										{
											bMatched = true;
											oRow.PriceModNamePK1 = pkPriceMod.Name;
											oRow.PriceModValuePK1 = pkPriceMod.Value;
											break;
										}
									}
								}

								bMatched2 = false;

								if (to.ResultData.alPK2Mods != null)
								{
									foreach (clsNameValueVisible pk2PriceMod in to.ResultData.alPK2Mods)
									{
										if (pk2PriceMod.Name == priceMod.ModName)
										{
											bMatched2 = true;
											oRow.PriceModNamePK2 = pk2PriceMod.Name;
											oRow.PriceModValuePK2 = pk2PriceMod.Value;
											break;
										}
									}
								}

								if (!bMatched)
								{
									//Handle if match was not found for PK1
									oRow.PriceModValuePK1 = "0";
									oRow.ErrorMessage = "PK 1 Price Mod does not exist";
								}
								if (oTesting.ComparePKVersions)
								{
									// Computed before a missing PK2 value is set to "0", so it
									// compares against the value as it stood when matching ended.
									oRow.PriceModValuesMatchPK1PK2 = (oRow.PriceModValuePK1 == oRow.PriceModValuePK2).ToString();
									if (!bMatched2)
									{
										//Handle if match was not found for PK2
										oRow.PriceModValuePK2 = "0";

										if (oRow.ErrorMessage != null && oRow.ErrorMessage.Length > 0)
										{
											oRow.ErrorMessage += Environment.NewLine;
										}
										oRow.ErrorMessage += "PK 2 Price Mod does not exist";
									}
								}
								// Computed after a missing PK1 value became "0", so a saved value
								// written as "0" matches it.
								oRow.PriceModValuesMatch = (oRow.PriceModValuePK1 == oRow.PriceModValueSavedPK).ToString();

								oRowList.Add(oRow);
							}
						}
						if (to.ResultData.alPK1Mods != null)
						{
							foreach (clsNameValueVisible pk1PriceMod in to.ResultData.alPK1Mods)
							{
								//Try to find the current item from mod 1 in pk price mod
								bMatched = false; //Reset bMatched for use
								oRow = new CSVReportRowPricing(to.ResultData.GroupID, to.ResultData.GroupName, to.ResultData.ID, to.Name);

								//If there is
								if (to.ResultData.alMods != null)
								{
									foreach (PKTestPriceMod priceMod in to.ResultData.alMods)
									{
										//If there is a match
										if (pk1PriceMod.Name == priceMod.ModName)
										{
											bMatched = true;
											break;
										}
									}
								}

								bMatched2 = false;

								//if it did not find a match in Price Mod
								if (!bMatched)
								{
									//Try to find it something that matches in pk2
									if (to.ResultData.alPK2Mods != null)
									{
										foreach (clsNameValueVisible pkPriceMod2 in to.ResultData.alPK2Mods)
										{
											if (pkPriceMod2.Name == pk1PriceMod.Name)
											{
												bMatched2 = true;
												oRow.PriceModNamePK2 = pkPriceMod2.Name;
												oRow.PriceModValuePK2 = pkPriceMod2.Value;
												break;
											}
										}
									}
									oRow.PriceModNamePK1 = pk1PriceMod.Name;
									oRow.PriceModValuePK1 = pk1PriceMod.Value;
									oRow.PriceModValueSavedPK = "0";
									oRow.ErrorMessage = "Saved PK Price Mod does not exist";
									oRow.PriceModValuesMatch = (oRow.PriceModValuePK1 == oRow.PriceModValueSavedPK).ToString();

									if (oTesting.ComparePKVersions)
									{
										oRow.PriceModValuesMatchPK1PK2 = (oRow.PriceModValuePK1 == oRow.PriceModValuePK2).ToString();
										if (!bMatched2)
										{
											//Handle if match was not found for PK2
											oRow.PriceModValuePK2 = "0";

											if (oRow.ErrorMessage != null && oRow.ErrorMessage.Length > 0)
											{
												oRow.ErrorMessage += Environment.NewLine;
											}
											oRow.ErrorMessage += "PK 2 Price Mod does not exist";
										}
									}
									oRowList.Add(oRow);

								}
							}
						}
						// PK2-only rows are written just for mods found neither in the saved data
						// nor in PK1.
						if (oTesting.ComparePKVersions && to.ResultData.alPK2Mods != null)
						{
							foreach (clsNameValueVisible pkPriceMod2 in to.ResultData.alPK2Mods)
							{
								//Default finding a match to false
								bMatched = false;

								oRow = new CSVReportRowPricing(to.ResultData.GroupID, to.ResultData.GroupName, to.ResultData.ID, to.Name);

								//if there is price mod defined for it
								if (to.ResultData.alMods != null)
								{
									//Search for pricemod matching the current item in pk price mod 2
									foreach (PKTestPriceMod priceMod in to.ResultData.alMods)
									{
										//If there is a match
										if (pkPriceMod2.Name == priceMod.ModName)
										{
											bMatched = true;
											break;
										}
									}
								}

								bMatched2 = false;

								//Try to find it something that matches in pk1
								if (to.ResultData.alPK1Mods != null)
								{
									foreach (clsNameValueVisible pkPriceMod1 in to.ResultData.alPK1Mods)
									{
										if (pkPriceMod2.Name == pkPriceMod1.Name)
										{
											bMatched2 = true;
											oRow.PriceModNamePK1 = pkPriceMod1.Name;
											oRow.PriceModValuePK1 = pkPriceMod1.Value;
											break;
										}
									}
								}

								//if it did not find a match in Price Mod nor in pk1
								if (!bMatched && !bMatched2)
								{
									oRow.PriceModNamePK2 = pkPriceMod2.Name;
									oRow.PriceModValuePK2 = pkPriceMod2.Value;
									oRow.PriceModValueSavedPK = "0";
									oRow.ErrorMessage = "Saved PK Price Mod does not exist";
									oRow.PriceModValuesMatch = (oRow.PriceModValuePK1 == oRow.PriceModValueSavedPK).ToString();
									oRow.PriceModValuesMatchPK1PK2 = (oRow.PriceModValuePK1 == oRow.PriceModValuePK2).ToString();

									if (!bMatched2)
									{
										//Handle if match was not found for PK1
										oRow.PriceModValuePK1 = "0";
										if (oRow.ErrorMessage != null && oRow.ErrorMessage.Length > 0)
										{
											oRow.ErrorMessage += Environment.NewLine;
										}
										oRow.ErrorMessage += "PK 1 Price Mod does not exist";
									}
									oRowList.Add(oRow);

								}
							}
						}
					}
				}

				return (oRowList.WriteCSVString());
			}

			/// <summary>
			/// One row per non-fatal conversion message of each test; a test with none gets a
			/// 'None' row only when successful tests are included.
			/// </summary>
			public string GetCSVStringPKAttributes(bool includeSuccessfulTests)
			{
				CSVReportRowList oRowList = new CSVReportRowList();
				CSVReportRowFatalErrors oRow = null;

				bool bAddedRow = false;
				//Go through each test result

				foreach (TagObject to in this)
				{
					bAddedRow = false;
					foreach (KeyValuePair<PKConversionErrorLevels, List<string>> kvp in to.ResultData.PKConverionErrorDictionary)
					{
						if (kvp.Key != PKConversionErrorLevels.FatalError)
						{
							foreach (string sMessage in kvp.Value)
							{
								oRow = new CSVReportRowFatalErrors(to.ResultData.GroupID, to.ResultData.GroupName, to.ResultData.ID, to.Name);
								oRow.ErrorLevel = kvp.Key.ToString();
								oRow.ErrorMessage = sMessage;

								oRowList.Add(oRow);
								bAddedRow = true;
							}
						}
					}
					//If a test does not have a non-fatal error, we must add in a row for it.
					if (includeSuccessfulTests && !bAddedRow)
					{
						oRow = new CSVReportRowFatalErrors(to.ResultData.GroupID, to.ResultData.GroupName, to.ResultData.ID, to.Name);
						oRow.ErrorLevel = "None";
						oRow.ErrorMessage = "No Errors";
						oRowList.Add(oRow);
					}
				}

				return (oRowList.WriteCSVString());
			}

			//Issue 21095 - PK Testing CSV Export
			//Added Fatal Error Report into CSV Export
			public string GetCSVStringFatalErrors(bool includeSuccessfulTests)
			{
				CSVReportRowList oRowList = new CSVReportRowList();
				CSVReportRowFatalErrors oRow = null;

				bool bAddedRow = false;
				//Go through each test result
				foreach (TagObject to in this)
				{
					bAddedRow = false;
					foreach (KeyValuePair<PKConversionErrorLevels, List<string>> kvp in to.ResultData.PKConverionErrorDictionary)
					{
						if (kvp.Key == PKConversionErrorLevels.FatalError)
						{
							foreach (string sMessage in kvp.Value)
							{
								oRow = new CSVReportRowFatalErrors(to.ResultData.GroupID, to.ResultData.GroupName, to.ResultData.ID, to.Name);
								oRow.ErrorLevel = kvp.Key.ToString();
								oRow.ErrorMessage = sMessage;

								oRowList.Add(oRow);
								bAddedRow = true;
							}
						}
					}
					//For fatal errors only! So if a test does not have a Fatal Error, we must add in a row for it.
					if (includeSuccessfulTests && !bAddedRow)
					{
						oRow = new CSVReportRowFatalErrors(to.ResultData.GroupID, to.ResultData.GroupName, to.ResultData.ID, to.Name);
						oRow.ErrorLevel = "None";
						oRow.ErrorMessage = "No Errors";
						oRowList.Add(oRow);
					}
				}

				return (oRowList.WriteCSVString());
			}

			/// <summary>
			/// Only the PK1 rule results are exported. &amp;&amp; binds tighter than ||, so failed
			/// rules always appear, passed rules only when successful tests are included, and other
			/// statuses never.
			/// </summary>
			public string GetCSVStringConformance(bool includeSuccessfulTests)
			{
				CSVReportRowList oRowList = new CSVReportRowList();
				CSVReportRowConformanceRule oRow = null;

				//Go through each test result
				foreach (TagObject to in this)
				{
					foreach (PKConformanceRule rule in to.ResultData.ConformanceRuleResultsPK1)
					{
						if (includeSuccessfulTests && rule.RunStatus == RuleRunStatuses.Passed || rule.RunStatus == RuleRunStatuses.Failed)
						{
							oRow = new CSVReportRowConformanceRule(to.ResultData.GroupID, to.ResultData.GroupName, to.ResultData.ID, to.Name);
							oRow.RuleType = rule.Name;
							oRow.RuleParameters = rule.ParameterDescriptionMultiLine;
							oRow.RuleResult = rule.RunStatus.ToString();
							oRow.ErrorCount = rule.FailedRecordCount.ToString();
							oRow.ErrorMessage = rule.RunOutputMessage;
							oRowList.Add(oRow);

						}
					}
				}
				return (oRowList.WriteCSVString());
			}

			/// <summary>
			/// Reads as (include and matches) or mismatch: mismatched BOMs always get a row and
			/// matching ones only when included.
			/// </summary>
			public string GetCSVStringBOM(bool includeSuccessfulTests)
			{
				CSVReportRowList oRowList = new CSVReportRowList();
				CSVReportRowBOM oRow = null;

				//Go through each test result
				foreach (TagObject to in this)
				{
					//Create a row
					if (includeSuccessfulTests && to.ResultData.BomMatches || (!to.ResultData.BomMatches))
					{
						oRow = new CSVReportRowBOM(to.ResultData.GroupID, to.ResultData.GroupName, to.ResultData.ID, to.Name);
						oRow.BOMMatches = to.ResultData.BomMatches.ToString();
						oRow.ErrorMessage = to.ResultData.ErrorMessage;
						oRowList.Add(oRow);
					}
				}
				return (oRowList.WriteCSVString());
			}

			/// <summary>
			/// Same rule as the BOM export, using the drawing flag and the drawing error text.
			/// </summary>
			public string GetCSVStringDrawing(bool includeSuccessfulTests)
			{
				CSVReportRowList oRowList = new CSVReportRowList();
				CSVReportRowDrawing oRow = null;

				//Go through each test result
				foreach (TagObject to in this)
				{
					//Create a row
					if (includeSuccessfulTests && to.ResultData.DrawingMatches || (!to.ResultData.DrawingMatches))
					{
						oRow = new CSVReportRowDrawing(to.ResultData.GroupID, to.ResultData.GroupName, to.ResultData.ID,
													   to.Name);
						oRow.DrawingMatches = to.ResultData.DrawingMatches.ToString();
						oRow.ErrorMessage = to.ResultData.DrawingErrorMessage;
						oRowList.Add(oRow);
					}
				}
				return (oRowList.WriteCSVString());
			}

			/// <summary>
			/// Column headers for GetCSVString; the two error detail columns are added only when
			/// includeErrorDetails is true, while row content comes from ResultData.GetCSVString.
			/// </summary>
			private string CreateHeaderRow(bool includeErrorDetails)
			{
				StringBuilder header = new StringBuilder();

				header.Append("GroupID");
				header.Append(",");

				header.Append("ID");
				header.Append(",");

				header.Append("Name");
				header.Append(",");

				header.Append("Has Errors");
				header.Append(",");

				header.Append("Saved Price");
				header.Append(",");

				header.Append("PK 1 Price");
				header.Append(",");

				header.Append("PK 2 Price");
				header.Append(",");
                if (includeErrorDetails)
                {
                    header.Append("Pricing Error");
                    header.Append(",");

                    header.Append("PK Attribute Error");
                    header.Append(",");
                }

				header.Append("Saved Price Mod Name");
				header.Append(",");

				header.Append("Saved Price Mod Value");
				header.Append(",");

				header.Append("Saved List Price Mod Name");
				header.Append(",");

				header.Append("Saved List Price Mod Value");
				header.Append(",");

				header.Append("PK 1 Price Mod Name");
				header.Append(",");

				header.Append("PK 1 Price Mod Value");
				header.Append(",");

				header.Append("PK 1 List Price Mod Name");
				header.Append(",");

				header.Append("PK 1 List Price Mod Value");
				header.Append(",");

				header.Append("PK 2 Price Mod Name");
				header.Append(",");

				header.Append("PK 2 Price Mod Value");
				header.Append(",");

				header.Append("PK 2 List Price Mod Name");
				header.Append(",");

				header.Append("PK 2 List Price Mod Value");

				header.Append(Environment.NewLine);

				return (header.ToString());
			}
		}

		/// <summary>
		/// Splits nomenclature error text into sections. A line containing 'vs.' starts a section
		/// keyed by that line; later lines starting with the total options prefix go to its total
		/// option list and other lines to its exact match list. E.g. 'A vs. B', 'Total Options 3',
		/// 'Item X' give key 'A vs. B' with one entry in each list.
		/// </summary>
		public class ProductSearchErrorParser
		{
			public Dictionary<string, List<string>> ExactMatchErrors { get; private set; }
			public Dictionary<string, List<string>> TotalOptionErrors { get; private set; }

			public ProductSearchErrorParser(string nomenclatureErrorMessages)
			{
				ExactMatchErrors = new Dictionary<string, List<string>>();
				TotalOptionErrors = new Dictionary<string, List<string>>();
				ParseErrorMessages(nomenclatureErrorMessages);
			}

			private void ParseErrorMessages(string nomenclatureErrorMessages)
			{
				// Splitting on both '\r' and '\n' leaves empty entries between CR LF pairs, which
				// the empty check below skips.
				string[] nomenclatureErrorMessageList = nomenclatureErrorMessages.Split(new char[] { '\r', '\n' });
				string TotalOptionTestCaseName = String.Empty;
				//Parse error messages and remove duplicate Total Options
				foreach (string nomenclatureErrorMessage in nomenclatureErrorMessageList)
				{
					if (!string.IsNullOrEmpty(nomenclatureErrorMessage))
					{

						if (nomenclatureErrorMessage.Contains("vs."))
						{
							// A repeated section line is ignored, and the current section stays
							// the earlier one, so following lines keep going to it.
							if (!(ExactMatchErrors.ContainsKey(nomenclatureErrorMessage)))
							{
								ExactMatchErrors.Add(nomenclatureErrorMessage, new List<string>());
								TotalOptionErrors.Add(nomenclatureErrorMessage, new List<string>());
								TotalOptionTestCaseName = nomenclatureErrorMessage;
							}
						}
						else
						{
							if (nomenclatureErrorMessage.StartsWith(sTotalOption))
							{
								if (TotalOptionTestCaseName != String.Empty)
								{
									TotalOptionErrors[TotalOptionTestCaseName].Add(nomenclatureErrorMessage);
								}
							}
							//Always put Exact match errors in the list
							else
							{
								if (TotalOptionTestCaseName != String.Empty)
								{
									ExactMatchErrors[TotalOptionTestCaseName].Add(nomenclatureErrorMessage);
								}
								else
								{
									// Lines before any section go under 'Product Search Error' in
									// ExactMatchErrors only; CreateProductSearchErrorMessageXML
									// walks TotalOptionErrors keys, so these lines are not written
									// to the report.
									if (!(ExactMatchErrors.ContainsKey("Product Search Error")))
									{
										ExactMatchErrors.Add("Product Search Error", new List<string>());
									}
									ExactMatchErrors["Product Search Error"].Add(nomenclatureErrorMessage);
								}
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// Returns true when no differences were found. Total options are always compared; exact
		/// matches are compared too unless only total options were requested, and their errors
		/// follow on a new line. When the first data set is null, a fixed message makes the
		/// comparison fail.
		/// </summary>
		private bool CompareDataNomenclature(NomenclaturePKTestResultData NomenclaturePKTestData, NomenclaturePKTestResultData comparedNomenclaturePKTestData, bool totalNumberOptionsCompareSelected, string pkTestLabel, string comparedPKTestLabel, out string nomenclatureErrors)
		{
			nomenclatureErrors = string.Empty;
			if (NomenclaturePKTestData != null)
			{
				ProductSearchResultsControl.TotalOptionsCompare(NomenclaturePKTestData, comparedNomenclaturePKTestData, pkTestLabel, comparedPKTestLabel, out nomenclatureErrors);

				//Compare the rest of the Exact match if selected
				if (!totalNumberOptionsCompareSelected)
				{
					string exactMatchErrors;
					ProductSearchResultsControl.ExactMatchesCompare(NomenclaturePKTestData, comparedNomenclaturePKTestData, pkTestLabel, comparedPKTestLabel, out exactMatchErrors);
					if (!string.IsNullOrEmpty(exactMatchErrors))
					{
						if (!string.IsNullOrEmpty(nomenclatureErrors))
						{
							nomenclatureErrors += System.Environment.NewLine;
						}
						nomenclatureErrors = (nomenclatureErrors ?? string.Empty) + exactMatchErrors;
					}
				}
			}
			else
			{
				nomenclatureErrors +=
						"The saved test data has not been mapped to the product search answers." +
						"  The Saved Product Search cannot be compared to PK 1 or PK 2." + Environment.NewLine +
						Environment.NewLine;
			}
			return (string.IsNullOrEmpty(nomenclatureErrors));
		}

        /// <summary>
        /// Runs the nomenclature comparison for the chosen pair unless nomenclature testing is off
        /// or the test is EDI-imported. The first failure sets NomenclatureMatches false and stores
        /// its errors; later failures are appended after a blank line, and a later success never
        /// sets the flag back to true.
        /// </summary>
        private bool CompareNomenclatureWrapper(ref ResultData data, PKComparisonType comparison)
		{
			bool isCancel = false;
			bool nomenclatureMatch = false;
			if (m_bRunNomenclatureTest && !data.EDIImported)
			{

				bool totalNumberOptionsCompareSelected = m_oTesting.RunTotalOptionsNomenclatureCompare;
				string nomenclatureErrors = string.Empty;
				switch (comparison)
				{
					case PKComparisonType.SavedTestCaseVsPK1:
						nomenclatureMatch = CompareDataNomenclature(data.SavedNomenclaturePKTestData, data.PK1NomenclaturePKTestData,
						totalNumberOptionsCompareSelected, "Saved Product Search", "PK 1", out nomenclatureErrors);
						break;
					case PKComparisonType.SavedTestCaseVsPK2:
						nomenclatureMatch = CompareDataNomenclature(data.SavedNomenclaturePKTestData, data.PK2NomenclaturePKTestData,
						totalNumberOptionsCompareSelected, "Saved Product Search", "PK 2", out nomenclatureErrors);
						break;
					case PKComparisonType.PK1VsPK2:
						nomenclatureMatch = CompareDataNomenclature(data.PK1NomenclaturePKTestData, data.PK2NomenclaturePKTestData,
						totalNumberOptionsCompareSelected, "PK 1", "PK 2", out nomenclatureErrors);
						break;
				}

				if (data.NomenclatureMatches)
				{
					data.NomenclatureMatches = nomenclatureMatch;
					if (!nomenclatureMatch)
					{
						data.NomenclatureErrors += nomenclatureErrors;
					}
				}
				else if (!nomenclatureMatch)
				{
					data.NomenclatureErrors += System.Environment.NewLine + System.Environment.NewLine + nomenclatureErrors;
				}
			}
			return isCancel;
		}

		/// <summary>
		/// Builds a ProductSearchErrorMessage element with a single ProductSearchResult holding,
		/// for each section in order, its TestCaseName followed by TotalOptions and ExactMatches,
		/// each listing entries or the text 'No Errors'.
		/// </summary>
		private string CreateProductSearchErrorMessageXML(ResultData resultData)
		{
			string XMLResult = string.Empty;

			ProductSearchErrorParser errorDictionaryOfLists = new ProductSearchErrorParser(resultData.NomenclatureErrors);

			XElement element;
			//parse the error message and save it
			XDocument productSearchErrorMessage = new XDocument();
			productSearchErrorMessage.Add(new XElement("ProductSearchErrorMessage"));
			productSearchErrorMessage.Element("ProductSearchErrorMessage").Add(new XElement("ProductSearchResult"));
			foreach (string key in errorDictionaryOfLists.TotalOptionErrors.Keys)
			{
				XElement temp = productSearchErrorMessage.Element("ProductSearchErrorMessage").Element("ProductSearchResult");
				temp.Add(new XElement("TestCaseName", key));
				if (errorDictionaryOfLists.TotalOptionErrors[key].Count == 0)
				{
					element = new XElement("TotalOptions", "No Errors");
				}
				else
				{
					element = (new XElement("TotalOptions",
										  (from entry in errorDictionaryOfLists.TotalOptionErrors[key]
										   select new XElement("TotalOption", entry))));
				}
				temp.Add(element);

				if (errorDictionaryOfLists.ExactMatchErrors[key].Count == 0)
				{
					element = new XElement("ExactMatches", "No Errors");
				}
				else
				{
					element = (new XElement("ExactMatches",
										  (from entry in errorDictionaryOfLists.ExactMatchErrors[key]
										   select new XElement("ExactMatch", entry))));
				}
				temp.Add(element);

			}
			XMLResult = productSearchErrorMessage.ToString();
			return XMLResult;
		}

		/// <summary>
		/// Collects every tagged row and asks which CSV types to write. With no type chosen, the
		/// general CSV goes to the chosen file; otherwise one file per type is written, named from
		/// the chosen name without '.csv', the type without spaces and the short date with '/'
		/// removed, e.g. 'out.csv' and 'Price Mods' give 'outPriceMods' plus the date digits and
		/// '.csv'.
		/// </summary>
		private void mnuExportFull_Click(object sender, EventArgs e)
		{
			TagObjectList tagList = new TagObjectList();
			foreach (ListViewItem li in this.lvwTestResults.Items)
			{
				if (li.Tag != null)
				{
					tagList.Add(li.Tag);
				}
			}
			if (tagList.Count > 0)
			{
				formSelectCSVReportTypes formSelectCSV = new formSelectCSVReportTypes(Icon, m_oTesting);
				if (formSelectCSV.ShowDialog() == DialogResult.OK)
				{
					List<string> listOfReportTypes = null;
					listOfReportTypes = formSelectCSV.getTypesSelected();

					if (listOfReportTypes == null || listOfReportTypes.Count == 0)
					{
						SaveFileDialog saveFileDialog1 = new SaveFileDialog();
						saveFileDialog1.InitialDirectory = ".";
						saveFileDialog1.Filter = "CSV files (*.csv)|*.csv|All files (*.*)|*.*";
						saveFileDialog1.FilterIndex = 1;
						saveFileDialog1.OverwritePrompt = true;

						if (saveFileDialog1.ShowDialog() == DialogResult.OK)
						{
							StreamWriter sw = new StreamWriter(saveFileDialog1.FileName);
                            sw.Write(tagList.GetCSVString(this.chkShowSuccessfulTests.Checked, false, m_oAppObject.AppConfig.PKTestsCSVExportIncludeErrorDetails));
							sw.Close();
						}
					}
					else
					{
						string resultsMessage = "";
						SaveFileDialog saveFileDialog1 = new SaveFileDialog();
						saveFileDialog1.InitialDirectory = ".";
						saveFileDialog1.Filter = "CSV files (*.csv)|*.csv|All files (*.*)|*.*";
						saveFileDialog1.FilterIndex = 1;
						saveFileDialog1.OverwritePrompt = true;

						if (saveFileDialog1.ShowDialog() == DialogResult.OK)
						{
							string saveFileDialogFileName;
							string data;
							foreach (string csvReportType in listOfReportTypes)
							{
								saveFileDialogFileName = string.Format("{0}{1}{2}.csv", saveFileDialog1.FileName.Replace(".csv", ""), csvReportType.Replace(" ", ""), DateTime.Now.ToString("d").Replace("/", ""));
								data = "";
								// Type names are matched in upper case; an unknown type leaves
								// data empty and is reported as not created.
								switch (csvReportType.ToUpper())
								{
									case "PRICING":
                                        data = tagList.GetCSVString(this.chkShowSuccessfulTests.Checked, false, m_oAppObject.AppConfig.PKTestsCSVExportIncludeErrorDetails);
										break;
									case "PRICE MODS":
										data = tagList.GetCSVStringPricing(this.chkShowSuccessfulTests.Checked, m_oTesting);
										break;
									case "PK ATTRIBUTES":
										data = tagList.GetCSVStringPKAttributes(this.chkShowSuccessfulTests.Checked);
										break;
									case "FATAL ERRORS":
										data = tagList.GetCSVStringFatalErrors(this.chkShowSuccessfulTests.Checked);
										break;
									case "CONFORMANCE":
										data = tagList.GetCSVStringConformance(this.chkShowSuccessfulTests.Checked);
										break;
									case "BOM":
										data = tagList.GetCSVStringBOM(this.chkShowSuccessfulTests.Checked);
										break;
									case "DRAWING":
										data = tagList.GetCSVStringDrawing(this.chkShowSuccessfulTests.Checked);
										break;
								}

								if (resultsMessage.Length > 0)
								{
									resultsMessage += System.Environment.NewLine;
								}

								// An empty report writes no file, and the summary message says so
								// for that type.
								if (!string.IsNullOrEmpty(data))
								{
									resultsMessage += string.Format("{0} report successfully created", csvReportType);
									StreamWriter sw = new StreamWriter(saveFileDialogFileName);
									sw.Write(data);
									sw.Close();
								}
								else
								{
									resultsMessage += string.Format("{0} report was not created, no items to report", csvReportType);
								}
							}
						}
						if (!string.IsNullOrEmpty(resultsMessage))
						{
							MessageBox.Show(resultsMessage, "Export Report Result");
						}

					}
				}
			}
		}

		/// <summary>
		/// Only for saved-data comparisons. Writes one line per test with pricing errors: the total
		/// difference from its DifferentTotal entry (0 when totals matched), counts of repriced,
		/// added and removed mods, and a rename guess that is true when added equals removed and is
		/// above zero, e.g. 2 and 2 give True while 0 and 0 give False.
		/// </summary>
		private void mnuExportPriceErrorSummary_Click(object sender, EventArgs e)
		{
			if (!m_oTesting.CompareSavedData)
			{
				MessageBox.Show(this, PKTestingResources.Strings.ThisExportIsOnlyAvailableForComparisonsAgainstSavedDataNotComparisonsBetweenTwoPKVersions, this.Text);
				return;
			}

			TagObjectList tagList = new TagObjectList();
			foreach (ListViewItem li in this.lvwTestResults.Items)
			{
				if (li.Tag != null)
				{
					tagList.Add(li.Tag);
				}
			}
			if (tagList.Count > 0)
			{
				SaveFileDialog saveFileDialog1 = new SaveFileDialog();
				saveFileDialog1.InitialDirectory = ".";
				saveFileDialog1.Filter = "CSV files (*.csv)|*.csv|All files (*.*)|*.*";
				saveFileDialog1.FilterIndex = 1;
				saveFileDialog1.OverwritePrompt = true;
				if (saveFileDialog1.ShowDialog() == DialogResult.OK)
				{
					StringBuilder sb = new StringBuilder();

					foreach (TagObject to in tagList)
					{
						if (to.ResultData != null && to.ResultData.PricingErrors != null && to.ResultData.PricingErrors.Count != 0)
						{
							double totalDifference = 0;
							int modRepricedCount = 0;
							int modAddedCount = 0;
							int modRemovedCount = 0;
							bool renameLikely;

							foreach (PricingError error in to.ResultData.PricingErrors)
							{
								switch (error.ErrorType)
								{
									case PricingErrorTypes.DifferentTotal:
										totalDifference = error.PriceDifference;
										break;
									case PricingErrorTypes.DifferentModValue:
										modRepricedCount++;
										break;
									case PricingErrorTypes.AddedMod:
										modAddedCount++;
										break;
									case PricingErrorTypes.RemovedMod:
										modRemovedCount++;
										break;
								}
							}
							sb.Append(to.ResultData.GroupID.ToString());
							sb.Append(",");
							sb.Append(to.ResultData.ID.ToString());
							sb.Append(",");
							sb.Append(ResultData.CSVSafeString(to.Name));
							sb.Append(",");
							sb.Append(totalDifference.ToString("F2"));
							sb.Append(",");
							sb.Append(modRepricedCount.ToString());
							sb.Append(",");
							sb.Append(modAddedCount.ToString());
							sb.Append(",");
							sb.Append(modRemovedCount.ToString());
							sb.Append(",");
							renameLikely = modAddedCount > 0 && modAddedCount == modRemovedCount;
							sb.Append(renameLikely.ToString());
							sb.Append(",");
							sb.Append(ResultData.CSVSafeString(to.ResultData.DescriptionPKResult1));
							sb.AppendLine();
						}
					}
					if (sb.Length != 0)
					{
						string header = @"Group ID,ID,Name,Total Difference,# Mods Repriced,# Mods Added,# Mods Removed,Rename Likely,Description" + Environment.NewLine;

						StreamWriter sw = new StreamWriter(saveFileDialog1.FileName);
						sw.Write(header + sb.ToString());
						sw.Close();
					}
					else
					{
						MessageBox.Show(this, PKTestingResources.Strings.ThereAreNoPricingErrorsToExport, this.Text);
					}
				}
			}
		}

		/// <summary>
		/// Only for saved-data comparisons; writes one CSV line per PricingError with its type, mod
		/// name, both prices, the difference and the run's description.
		/// </summary>
		private void mnuExportPriceErrors_Click(object sender, EventArgs e)
		{
			if (!m_oTesting.CompareSavedData)
			{
				MessageBox.Show(this, PKTestingResources.Strings.ThisExportIsOnlyAvailableForComparisonsAgainstSavedDataNotComparisonsBetweenTwoPKVersions, this.Text);
				return;
			}
			TagObjectList tagList = new TagObjectList();
			foreach (ListViewItem li in this.lvwTestResults.Items)
			{
				if (li.Tag != null)
				{
					tagList.Add(li.Tag);
				}
			}
			if (tagList.Count > 0)
			{
				SaveFileDialog saveFileDialog1 = new SaveFileDialog();
				saveFileDialog1.InitialDirectory = ".";
				saveFileDialog1.Filter = "CSV files (*.csv)|*.csv|All files (*.*)|*.*";
				saveFileDialog1.FilterIndex = 1;
				saveFileDialog1.OverwritePrompt = true;

				if (saveFileDialog1.ShowDialog() == DialogResult.OK)
				{
					StringBuilder sb = new StringBuilder();

					foreach (TagObject to in tagList)
					{
						if (to.ResultData != null && to.ResultData.PricingErrors != null)
						{
							foreach (PricingError error in to.ResultData.PricingErrors)
							{
								sb.Append(to.ResultData.GroupID.ToString());
								sb.Append(",");
								sb.Append(to.ResultData.ID.ToString());
								sb.Append(",");
								sb.Append(ResultData.CSVSafeString(to.Name));
								sb.Append(",");
								sb.Append(error.ErrorType.ToString());
								sb.Append(",");
								sb.Append(ResultData.CSVSafeString(error.ModName));
								sb.Append(",");
								sb.Append(error.NewPrice.ToString("F2"));
								sb.Append(",");
								sb.Append(error.OldPrice.ToString("F2"));
								sb.Append(",");
								sb.Append(error.PriceDifference.ToString("F2"));
								sb.Append(",");
								sb.Append(ResultData.CSVSafeString(to.ResultData.DescriptionPKResult1));
								sb.AppendLine();
							}
						}
					}
					if (sb.Length != 0)
					{
						string header = @"Group ID,ID,Name,Error Type,Modifier Name,New Price,Old Price,Price Difference,Description" + Environment.NewLine;

						StreamWriter sw = new StreamWriter(saveFileDialog1.FileName);
						sw.Write(header + sb.ToString());
						sw.Close();
					}
					else
					{
						MessageBox.Show(this, PKTestingResources.Strings.ThereAreNoPricingErrorsToExport, this.Text);
					}
				}
			}
		}
		/// <summary>
		/// Exports only rows with conversion messages, using the general CSV with successful tests
		/// left out and only PK attribute errors shown; nothing happens when no row qualifies.
		/// </summary>
		private void mnuExportPKErrorss_Click(object sender, EventArgs e)
		{
			TagObjectList tagList = new TagObjectList();
			foreach (ListViewItem li in this.lvwTestResults.Items)
			{
				if (li.Tag != null && ((TagObject)li.Tag).ResultData.PKConversionErrorsCount > 0)
				{
					tagList.Add(li.Tag);
				}
			}
			if (tagList.Count > 0)
			{
				SaveFileDialog saveFileDialog1 = new SaveFileDialog();
				saveFileDialog1.InitialDirectory = ".";
				saveFileDialog1.Filter = "CSV files (*.csv)|*.csv|All files (*.*)|*.*";
				saveFileDialog1.FilterIndex = 1;
				saveFileDialog1.OverwritePrompt = true;
				if (saveFileDialog1.ShowDialog() == DialogResult.OK)
				{
					StreamWriter sw = new StreamWriter(saveFileDialog1.FileName);
                    sw.Write(tagList.GetCSVString(false, true, m_oAppObject.AppConfig.PKTestsCSVExportIncludeErrorDetails));
					sw.Close();
				}
			}
		}


		#region NEW BOM Exception methods

		/// <summary>
		/// BOM Exception Variance with BOM exception common link 
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void mnuExportBOMExceptionVariance_Click(object sender, EventArgs e)
		{

			// Builds BOM exceptions for every tagged row from its saved, PK1 and PK2 BOMs, stamps
			// each with the test's ID, name and group, writes them to a chosen CSV and then hands
			// the list view and settings to the optional custom compare hook, which runs even when
			// the save dialog was cancelled.
			TagObjectList tagList = new TagObjectList();
			BOMExceptionList bomExceptionList = new BOMExceptionList();
			BomCustomCompare bomCustomCompare;
			foreach (ListViewItem li in this.lvwTestResults.Items)
			{
				if (li.Tag != null)
				{
					BOMExceptionList bomExceptionList1 = new BOMExceptionList();
					byte[] compressedMultiLevelBomSaved = ((TagObject)li.Tag).ResultData.BomSavedResult;
					byte[] compressedMultiLevelBomPK1 = ((TagObject)li.Tag).ResultData.BomPKResult1;
					byte[] compressedMultiLevelBomPK2 = ((TagObject)li.Tag).ResultData.BomPKResult2;
					int pKTestID = 0;
					int pKTestGroupID = 0;
					string pKTestGroupName = string.Empty;
					if (((TagObject)li.Tag).PKTest != null)
					{
						pKTestID = ((TagObject)li.Tag).PKTest.PKTestID;
						pKTestGroupID = ((TagObject)li.Tag).PKTest.PKTestGroupID;
						pKTestGroupName = ((TagObject)li.Tag).PKTest.PKTestGroupName;
					}
					string pKTestName = ((TagObject)li.Tag).Name;

					bomExceptionList1 = GetExceptionList(compressedMultiLevelBomSaved, compressedMultiLevelBomPK1, compressedMultiLevelBomPK2);

					// First pass marks each assembly name: a first sighting stores 0 and any later
					// sighting sets 1, so a value of 1 means the name occurs more than once.
					Dictionary<string, int> bomExceptionCountDictionary = new Dictionary<string, int>();

					foreach (BOMException be in bomExceptionList1)
					{
						if (!string.IsNullOrEmpty(be.AssemblyName))
						{
							if (bomExceptionCountDictionary.ContainsKey(be.AssemblyName))
							{
								bomExceptionCountDictionary[be.AssemblyName] = 1;
							}
							else
							{
								bomExceptionCountDictionary.Add(be.AssemblyName, 0);
							}
						}
					}
					foreach (BOMException be in bomExceptionList1)
					{
						be.TestCaseID = pKTestID;
						be.TestCaseName = pKTestName;
						be.TestGroupID = pKTestGroupID.ToString();
						be.TestGroupName = pKTestGroupName;

						// Repeated assemblies are numbered in order, e.g. names A, A, A, B give A
						// counts 1, 2, 3 while B, seen once, gets no count.
						if (!string.IsNullOrEmpty(be.AssemblyName) && bomExceptionCountDictionary.ContainsKey(be.AssemblyName))
						{
							if (bomExceptionCountDictionary[be.AssemblyName] > 0)
							{
								be.AssemblyCount = bomExceptionCountDictionary[be.AssemblyName];
								bomExceptionCountDictionary[be.AssemblyName]++;
							}
						}
					}
					bomExceptionList.AddRange(bomExceptionList1);
				}
			}

			bomCustomCompare = new BomCustomCompare();
			bomCustomCompare.PKTestBedBomExceptionTypes = m_oAppObject.AppConfig.PKTestBedBomExceptionTypes;
			using (SaveFileDialog saveFileDialog = new SaveFileDialog())
			{
				saveFileDialog.InitialDirectory = ".";
				saveFileDialog.Filter = "CSV files (*.csv)|*.csv|All files (*.*)|*.*";
				saveFileDialog.FilterIndex = 1;
				saveFileDialog.OverwritePrompt = true;
				if (saveFileDialog.ShowDialog() == DialogResult.OK)
				{
					try
					{
						bomCustomCompare.CSVFilePath = saveFileDialog.FileName;
						// A failed write shows a message instead of throwing out of the click
						// handler.
						File.WriteAllText(bomCustomCompare.CSVFilePath, bomExceptionList.GetCSVString(bomCustomCompare.PKTestBedBomExceptionTypes, true, m_oTesting.ComparePKVersions));
					}
					catch
					{
						MessageBox.Show(this, PKTestingResources.Strings.FileWriteFailed);
					}
				}
			}
			bomCustomCompare.lvwTestResults = lvwTestResults;
			bomCustomCompare.Compare2PKVersions = m_oTesting.ComparePKVersions;
			if (m_oProgrammingPoints != null)
			{
				m_oProgrammingPoints.BomCustomCompare(bomCustomCompare);
			}
		}

		/// <summary>
		/// Build BOM Exception List from the saved, PK1 and PK2 BOM
		/// </summary>
		/// <param name="compressedSaved"></param>
		/// <param name="compressedPK1"></param>
		/// <param name="compressedPK2"></param>
		/// <returns></returns>
		private BOMExceptionList GetExceptionList(byte[] compressedSaved, byte[] compressedPK1, byte[] compressedPK2)
		{
			MultilevelBomList savedBomList = BomHelpers.LoadBomList(compressedSaved);
			MultilevelBomList pk1BomList = BomHelpers.LoadBomList(compressedPK1);
			MultilevelBomList pk2BomList = BomHelpers.LoadBomList(compressedPK2);

			//Compare the Saved BOM vs PK1 BOM, PK1 BOM vs Saved BOM
			if (compressedSaved != null && compressedPK1 != null)
			{
				BOMVarianceExceptionHelpers.SetBOMExceptions(savedBomList, pk1BomList, true, true);
				BOMVarianceExceptionHelpers.SetBOMExceptions(pk1BomList, savedBomList, true, false);
			}

            //Compare the Saved BOM vs PK2 BOM, PK2 BOM vs Saved BOM
            if (m_oTesting.ComparePKVersions && compressedSaved != null && compressedPK2 != null)
            {
                BOMVarianceExceptionHelpers.SetBOMExceptions(savedBomList, pk2BomList, false, true);
                BOMVarianceExceptionHelpers.SetBOMExceptions(pk2BomList, savedBomList, false, false);
            }

			BOMExceptionList bomExceptionList = new BOMExceptionList();
			BOMExceptionList bomExceptionListTemp = GetBOMExceptionList(savedBomList);
			bomExceptionList.AddRange(bomExceptionListTemp);

			bomExceptionListTemp = GetBOMExceptionList(pk1BomList);
			bomExceptionList.AddRange(GetStructureBOMExceptionList(bomExceptionListTemp, true));

			bomExceptionListTemp = GetBOMExceptionList(pk2BomList);
			bomExceptionList.AddRange(GetStructureBOMExceptionList(bomExceptionListTemp, false));

			// Add BOMException for missing BOM.
			if (compressedSaved == null || compressedPK1 == null || (m_oTesting.ComparePKVersions && compressedPK2 == null))
			{
				BOMException bomException = new BOMException()
											  {
											  ExceptionType = BOMExceptionType.VarianceMissingBom
											  };
				if (compressedSaved == null)
				{
					bomException.SavedPKValue = PKTestingResources.Strings.BOMExceptionVarianceValueForMissingBOM;
				}
				if (compressedPK1 == null)
				{
					bomException.PK1Value = PKTestingResources.Strings.BOMExceptionVarianceValueForMissingBOM;
				}
				if (compressedPK2 == null && m_oTesting.ComparePKVersions)
				{
					bomException.PK2Value = PKTestingResources.Strings.BOMExceptionVarianceValueForMissingBOM;
				}

				bomExceptionList.Add(bomException);
			}

			return bomExceptionList;
		}

		/// <summary>
		/// Build Exception List for BomList
		/// </summary>
		/// <param name="BomList"></param>
		/// <returns></returns>
		private BOMExceptionList GetBOMExceptionList(MultilevelBomList BomList)
		{
			//Copy all BOM Exception list for each Bom to a BomExceptionList
			BOMExceptionList BomExceptionListTemp;
			BOMExceptionList returnList = new BOMExceptionList();
			BOMExceptionList bomExceptionList = new BOMExceptionList();

			if (BomList != null)
			{
				for (int i = 0; i < BomList.Count; i++)
				{
					BomExceptionListTemp = GetBOMExceptionList(BomList[i]);
					if (BomExceptionListTemp.Count > 0)
					{
						bomExceptionList.AddRange(BomExceptionListTemp);
					}
				}
			}

			//Put the sub-Bom Exception count in to this Bom Exception list.
			if (bomExceptionList.Count > 0)
			{
				returnList.AddRange(bomExceptionList);
			}

			return returnList;
		}

		/// <summary>
		/// Build Exception List for Bom
		/// </summary>
		/// <param name="Bom"></param>
		/// <returns></returns>
		private BOMExceptionList GetBOMExceptionList(MultilevelBom Bom)
		{
			BOMExceptionList returnList = new BOMExceptionList();

			if (Bom != null)
			{
				foreach (MultilevelBom SubBom in Bom)
				{
					returnList.AddRange(GetBOMExceptionList(SubBom));
				}

				foreach (MultilevelBomPart Part in Bom.Parts)
				{
					returnList.AddRange(GetBOMExceptionList(Part));
				}

				foreach (MultilevelBomInstruction instruction in Bom.Instructions)
				{
					returnList.AddRange(GetBOMExceptionList(instruction));
				}

				if (Bom.BOMException != null)
				{
					returnList.Add((Bom.BOMException));
				}
			}

			return returnList;
		}

		/// <summary>
		/// Build Exception List for BomPart
		/// </summary>
		/// <param name="BomPart"></param>
		/// <returns></returns>
		private BOMExceptionList GetBOMExceptionList(MultilevelBomPart BomPart)
		{
			BOMExceptionList returnList = new BOMExceptionList();
			if (BomPart != null)
			{
				foreach (MultilevelBomInstruction instr in BomPart.Instructions)
				{
					returnList.AddRange(GetBOMExceptionList(instr));
				}

				if (BomPart.BOMException != null)
				{
					returnList.Add((BomPart.BOMException));
				}
				foreach (BOMException be in returnList)
				{
					be.AssemblyPartName = BomPart.Description;
				}

			}
			return returnList;
		}

		/// <summary>
		/// Build Exception List for Bom Instruction
		/// </summary>
		/// <param name="BomInstruction"></param>
		/// <returns></returns>
		private BOMExceptionList GetBOMExceptionList(MultilevelBomInstruction BomInstruction)
		{
			BOMExceptionList returnList = new BOMExceptionList();
			if (BomInstruction != null)
			{
				if (BomInstruction.BOMException != null)
				{
					returnList.Add(BomInstruction.BOMException);
				}
			}
			return returnList;
		}
		/// <summary>
		/// Put BOM Exception into a new structure list, and set PK1 and PK2 fileds
		/// </summary>
		/// <param name="lBomExceptionParam"></param>
		/// <param name="bomPK1"></param>
		/// <returns></returns>
		private BOMExceptionList GetStructureBOMExceptionList(BOMExceptionList lBomExceptionParam, bool bomPK1)
		{
			BOMExceptionList lBomExceptionCollResult = new BOMExceptionList();

			if (lBomExceptionParam != null)
			{
				for (int idx = 0; idx < lBomExceptionParam.Count; idx++)
				{
					BOMException newBomException = new BOMException();
					newBomException.AssemblyName = lBomExceptionParam[idx].AssemblyName;
					newBomException.AssemblyPartName = lBomExceptionParam[idx].AssemblyPartName;
					newBomException.ExceptionType = lBomExceptionParam[idx].ExceptionType;
					newBomException.PartInstructionName = lBomExceptionParam[idx].PartInstructionName;
					newBomException.TestCaseID = lBomExceptionParam[idx].TestCaseID;
					newBomException.TestCaseName = lBomExceptionParam[idx].TestCaseName;
					newBomException.TestGroupID = lBomExceptionParam[idx].TestGroupID;
					newBomException.TestGroupName = lBomExceptionParam[idx].TestGroupName;
					newBomException.AssemblyCount = lBomExceptionParam[idx].AssemblyCount;
					newBomException.AssemblyPath = lBomExceptionParam[idx].AssemblyPath;
					//since there may be subassembly, it can contain saved, PK1 and PK2 BOMExceptions.
					if (bomPK1)
					{
						newBomException.SavedPKValue = lBomExceptionParam[idx].PK1Value;
						newBomException.PK1Value = lBomExceptionParam[idx].SavedPKValue;
						newBomException.PK2Value = lBomExceptionParam[idx].PK2Value;
					}
					else
					{
						newBomException.SavedPKValue = lBomExceptionParam[idx].PK2Value;
						newBomException.PK1Value = lBomExceptionParam[idx].PK1Value;
						newBomException.PK2Value = lBomExceptionParam[idx].SavedPKValue;
					}
					lBomExceptionCollResult.Add(newBomException);
				}
			}
			return lBomExceptionCollResult;
		}


		#endregion
	}
}
