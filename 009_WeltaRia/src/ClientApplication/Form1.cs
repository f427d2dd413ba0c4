/*
 * Declares the state of the application's main window: the menu bar, toolbar, status strip, panels
 * and quote controls, plus fields for the application object, programming points, open quotes
 * keyed by Guid, login results and background-thread settings. InitThreadDelegates builds the
 * thread manager from the application object and the programming points, so both fields must be
 * assigned before it runs. OnBeforeVendorShutDown handles a server event by raising the
 * vendor-shutdown flag and nothing else. The subscription tokens, the next quoting UI property and
 * the public thread-message delegate all start null.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Windows.Forms;
using System.Data;
using System.Text;
using System.Runtime.InteropServices;
using System.Drawing;
using System.Threading;
using System.Reflection;
using ZALDETIA.GeneralUI;
using ZALDETIA.AutoloaderLib;
using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Quotation;
using WeltaRia.ThreadManager;
using ZALDETIA.HelperClasses;
using System.Runtime.Remoting;
using WeltaRia.ProgrammingPoints;
using System.Threading.Tasks;
using ZALDETIA.WorkflowProject;
using DorroTo;
using System.ServiceModel;

namespace WeltaRia.ClientApplication
{
	/// <summary>
	/// Summary description for Form1.
	/// </summary>
	public partial class Form1 : System.Windows.Forms.Form
	{
		#region " Windows Form Designer generated code "
		/// <summary>
		/// A HelpProvider attaches help to individual controls, with a help file, keyword and
		/// navigator set per control, and shows it when the user presses F1 on that control.
		/// </summary>
		private System.Windows.Forms.HelpProvider hpHelpProvider;
		private ToolStripButton toolBarButtonOrderIntegration;
		private ToolStripMenuItem tsmiPrint;
		private ToolStripMenuItem tsmiEmail;
		private ToolStripButton toolBarButtonCopyQuote;
		private ToolStripButton toolBarButtonCreateAlternate;
		private QuoteHeaderControl2 m_oQuoteHeaderControl2;
		private ToolStripButton toolBarButtonExitSupport;
		private ToolStripButton toolBarButtonPrintNoDropdown;
		private ToolStripButton toolBarButtonReject;
		private ToolStripButton toolBarButtonCustom1;
		private ToolStripButton toolStripButtonCreateQuoteFromTemplate;
		private ToolStripButton toolBarButtonSaveToSKU;
		private MenuStrip mainMenu1;
		private ToolStripMenuItem mnuFile;
		private ToolStripMenuItem mnuTools;
		private ToolStripMenuItem mnuSearch;
		private ToolStripMenuItem mnuHelp;
		private ToolStripMenuItem mnuNew;
		private ToolStripMenuItem menuItemEdit;
		private ToolStripMenuItem mnuCloseQuote;
		private ToolStripMenuItem closeAllButToolStripMenuItem;
		private ToolStripMenuItem closeAllToolStripMenuItem;
		private ToolStripSeparator sepFileMenu1;
		private ToolStripMenuItem mnuSaveQuote;
		private ToolStripMenuItem saveAllToolStripMenuItem;
		private ToolStripSeparator menuItemImportSeperator;
		private ToolStripMenuItem menuItemImportQuote;
		private ToolStripMenuItem menuItemIntegrationExport;
		private ToolStripMenuItem menuItemExportQuote;
		private ToolStripSeparator menuItemExportSeperator;
		private ToolStripMenuItem menuItemCredit;
		private ToolStripSeparator sepFileMenu2;
		private ToolStripMenuItem mnuPrintReport;
		private ToolStripSeparator sepFileMenu3;
		private ToolStripMenuItem mnuExit;
		private ToolStripMenuItem mnuNewContact;
		private ToolStripMenuItem mnuNewProject;
		private ToolStripMenuItem menuItemFileNewQuote;
		private ToolStripMenuItem menuItemFileNewPO;
		private ToolStripMenuItem menuItemEditContact;
		private ToolStripMenuItem mnuIntegrationExportToFile;
		private ToolStripMenuItem mnuIntegrationExportToFileNoImages;
		private ToolStripMenuItem mnuIntegrationExportToClipboard;
		private ToolStripMenuItem mnuIntegrationExportToClipboardNoImages;
		private ToolStripMenuItem menuItemChooseExportFields;
		private ToolStripMenuItem menuItemExportQuoteToFile;
		private ToolStripMenuItem menuItemExportQuoteToFileNoImages;
		private ToolStripMenuItem menuItemExportQuoteToClipBoard;
		private ToolStripMenuItem menuItemExportQuoteToClipBoardNoImages;
		private ToolStripMenuItem mnuUserPreferences;
		private ToolStripMenuItem mnuMessageManagement;
		private ToolStripMenuItem menuItemExportManagement;
		private ToolStripMenuItem mnuUploadQuotes;
		private ToolStripMenuItem menuItemPKManagement;
		private ToolStripMenuItem menuItemQuoteImportExport;
		private ToolStripMenuItem menuImportEDI;
		private ToolStripMenuItem menuImportXMLEDI;
		private ToolStripMenuItem menuItemCentralContacts;
		private ToolStripMenuItem menuItemCustomItems;
		private ToolStripMenuItem mnuItmToolsAdmin;
		private ToolStripMenuItem toolStripMenuItemQBMSIntegration;
		private ToolStripMenuItem toolStripMenuItemVendors;
		private ToolStripMenuItem toolStripMenuItemWorkflowQ;
		private ToolStripMenuItem toolStripMenuItemInstallationCharges;
		private ToolStripMenuItem mnuItmToolsBatchPrinting;
		private ToolStripSeparator sepToolsMenu1;
		private ToolStripMenuItem menuItemGroupSecurity;
		private ToolStripMenuItem menuItemCustomSetupCharges;
		private ToolStripMenuItem menuItemUserMangement;
		private ToolStripMenuItem menuItemClientMangement;
		private ToolStripMenuItem menuItemClientGroupingMangement;
		private ToolStripMenuItem menuItemInstaller;
		private ToolStripMenuItem miReasonCodes;
		private ToolStripMenuItem toolStripMenuItemClientDisclaimers;
		private ToolStripMenuItem menuItemRequiredData;
		private ToolStripMenuItem menuExclusionDates;
		private ToolStripMenuItem miManageMOTD;
		private ToolStripMenuItem menuSetupDiscountCodes;
		private ToolStripMenuItem mnuToolsProductTypes;
		private ToolStripMenuItem mnuToolsSetupHeldItemTypes;
		private ToolStripMenuItem menuSetupPromotions;
		private ToolStripMenuItem menuItemSetupTaxCodes;
		private ToolStripMenuItem menuItemTranslator;
		private ToolStripMenuItem tsmiPricingSettings;
		private ToolStripMenuItem menuResourceScheduling;
		private ToolStripMenuItem mnuTouchTimes;
		private ToolStripMenuItem mnuTraining;
		private ToolStripMenuItem tsmiWarranties;
		private ToolStripMenuItem menuItemOrderHoldQueue;
		private ToolStripMenuItem mnuChangePassword;
		private ToolStripMenuItem mnuToolsAttributeSignOffDisclaimer;
		private ToolStripMenuItem mnuToolsSupportUser;
		private ToolStripSeparator sepToolsMenu2;
		private ToolStripMenuItem mnuDeveloperTools;
		private ToolStripMenuItem menuConnectivityTests;
		private ToolStripMenuItem menuItemOptions;
		private ToolStripMenuItem menuItemRepriceQuotes;
		private ToolStripSeparator sepToolsMenu3;
		private ToolStripMenuItem menuServerLogs;
		private ToolStripMenuItem IntegrationManagerMenu;
		private ToolStripMenuItem menuItemCreditMemoAll;
		private ToolStripMenuItem menuItemFaxQueue;
		private ToolStripMenuItem menuItemPKTesting;
		private ToolStripMenuItem menuItemSKUManagement;
		private ToolStripMenuItem menuLimitedActionsIO;
		private ToolStripMenuItem menuItemCustomerPriceManagement;
		private ToolStripMenuItem menuItemCentralizedProductFilter;
		private ToolStripMenuItem menuItemBrandVersionFilterRule;
		private ToolStripMenuItem menuItemBrandFilteringByClient;
		private ToolStripMenuItem menuItemShippingCalendars;
		private ToolStripMenuItem menuSetupPricingProfiles;
		private ToolStripMenuItem menuFavoriteProducts;
		private ToolStripMenuItem menuItemTouchQuote;
		private ToolStripMenuItem userSettingsToolStripMenuItemVendorUserSettings;
		private ToolStripMenuItem vendorSettingsToolStripMenuItem;
		private ToolStripMenuItem WorkflowQtoolStripMenuStatus;
		private ToolStripMenuItem WorkflowQtoolStripMenuGroup;
		private ToolStripMenuItem WorkflowManagementMenuItem;
		private ToolStripMenuItem GroupManagementMenuItem;
		private ToolStripMenuItem WorkflowUnavailableDatesMenuItem;
		private ToolStripMenuItem CustomProcessWorkFlowMenuItem;
		private ToolStripMenuItem miResourceGroups;
		private ToolStripMenuItem miSchedulableUsers;
		private ToolStripMenuItem miCancellationReasons;
		private ToolStripMenuItem mnuTouchTimeSetup;
		private ToolStripMenuItem mnuTouchTimePricing;
		private ToolStripMenuItem menuItemIntegrationLog;
		private ToolStripMenuItem menuItemServerProcessingLog;
		private ToolStripMenuItem menuItemHashCodeLog;
		private ToolStripMenuItem remoteSQLLogToolStripMenuItem;
		private ToolStripMenuItem applicationErrorsToolStripMenuItem;
		private ToolStripMenuItem auditLogToolStripMenuItem;
		private ToolStripMenuItem exceptionLogToolStripMenuItem;
		private ToolStripMenuItem functionLogToolStripMenuItem;
		private ToolStripMenuItem currentSessionsToolStripMenuItem;
		private ToolStripMenuItem archiveDBToolStripMenuItem;
		private ToolStripMenuItem archiveCenterpointDBToolStripMenuItem;
		private ToolStripMenuItem centerpointDBToolStripMenuItem;
		private ToolStripMenuItem menuItemCreditMemoType;
		private ToolStripMenuItem menuItemCreditMemo;
		private ToolStripMenuItem menuItemCenterpointViews;
		private ToolStripMenuItem menuItemSetCenterpointPassword;
		private ToolStripMenuItem menuCatalogManagementTool;
		private ToolStripMenuItem mnuQuickFind;
		private ToolStripMenuItem mnuFindQuote;
		private ToolStripMenuItem mnuFindCustomer;
		private ToolStripSeparator mnuSearchSeparator;
		private ToolStripMenuItem mnuSearchOrders;
		private ToolStripMenuItem mnuPurchaseOrderSearch;
		private ToolStripMenuItem menuItemHelpContents;
		private ToolStripMenuItem menuItemHelpIndex;
		private ToolStripMenuItem menuItemHelpSearch;
		private ToolStripMenuItem customHelpToolStripMenuItem;
		private ToolStripMenuItem menuItemSupport;
		private ToolStripSeparator sepHelpMenu1;
		private ToolStripMenuItem menuItemAbout;
		private ToolStripMenuItem menuItemSendFiles;
		private ToolStripMenuItem menuItemReceiveFiles;
		private ToolStrip toolBar1;
		private ToolStripButton toolBarButtonNewQuote;
		private ToolStripButton toolStripButtonQuotes;
		private ToolStripButton toolBarButtonCredit;
		private ToolStripButton toolBarButtonRemake;
		private ToolStripButton toolBarButtonNewReturn;
		private ToolStripButton toolBarButtonContractAdjustment;
		private ToolStripButton toolBarButtonCreatePO;
		private ToolStripButton toolbarButtonCreateQuoteFromOpportunity;
		/// <summary>
		/// As a ToolStripSplitButton, its button face and its drop-down arrow raise separate
		/// events, ButtonClick and DropDownOpening, so a click on the face need not open the list.
		/// </summary>
		private ToolStripSplitButton tssbFind;
		private ToolStripButton toolBarButtonFindQuote;
		private ToolStripButton toolBarButtonSaveQuote;
		private ToolStripButton toolBarButtonSaveQuoteAs;
		private ToolStripButton toolBarButtonSendQuote;
		private ToolStripButton toolBarButtonOpenQuote;
		private ToolStripButton toolBarButtonCloseQuote;
		private ToolStripSeparator toolBarButton5;
		private ToolStripButton toolBarButtonLeadTime;
		private ToolStripButton toolBarButtonEngineering;
		private ToolStripButton toolBarButtonCertify;
		private ToolStripButton toolBarButtonContractBook;
		private ToolStripButton toolBarButtonOrder;
		private ToolStripButton toolBarButtonStartWorkflow;
		private ToolStripButton toolBarButtonCreateTemplate;
		private ToolStripSeparator toolBarButton15;
		/// <summary>
		/// Also a split button: a click on the face and a pick from its drop-down list are separate
		/// user actions.
		/// </summary>
		private ToolStripSplitButton toolBarButtonPrint;
		private ToolStripSeparator toolBarButton6;
		private ToolStripButton toolBarButtonMessages;
		private ToolStripButton toolBarButtonReports;
		private ToolStripButton toolBarButtonExternalApp1;
		private ToolStripButton toolBarButtonExternalApp2;
		private ToolStripButton toolBarButtonExternalApp3;
		private ToolStripButton toolBarButtonServiceOrder;
		private ToolStripButton toolBarButtonReleaseScreens;
		private ToolStripButton toolBarButtonResourceScheduling;
		private ToolStripButton toolBarButtonPurchaseOrders;
		private ToolStripButton toolStripButtonHelp;
		private ToolStripButton toolBarButtonLogOff;
		private ToolStripButton toolBarButtonTouchQuote;
		private Panel panel1;
		/// <summary>
		/// A Splitter resizes the control docked just before it in the docking order, so this
		/// control's position among the panels decides which panel the user drags wider or
		/// narrower.
		/// </summary>
		private Splitter splitter1;
		private Panel panel2;
		private Panel panelContactUserControl;
		private ContextMenuStrip contextMenuProjectWindow;
		private ToolStripMenuItem menuItem19;
		private ToolStripMenuItem menuItem20;
		private ToolStripMenuItem menuItem21;
		private Panel panel5;
		/// <summary>
		/// Under the usual WinForms pattern, the designer places non-visual components such as the
		/// image list and the help provider in this container so that they are disposed along with
		/// the form.
		/// </summary>
		private System.ComponentModel.IContainer components;
		private ContextMenuStrip contextMenu1;
		private ToolStripMenuItem menuItem26;
		private ToolStripMenuItem menuItem27;
		private ToolStripMenuItem menuItem28;
		/// <summary>
		/// An ImageList keeps every image at one shared size, so images of another size are scaled
		/// when they are added.
		/// </summary>
		private ImageList imageList1;
		/// <summary>
		/// A WebBrowser hosts the system browser control, so pages shown here run in that engine
		/// rather than in managed code.
		/// </summary>
		private WebBrowser wb1;
		private DorroTo.TextControl textControl1;
		/// <summary>
		/// A status strip holding the user, message count, network, update and support-session
		/// labels declared below it.
		/// </summary>
		private StatusStrip statusStripMain;
		private ToolStripStatusLabel toolStripStatusLabelUser;
		private ToolStripStatusLabel toolStripStatusLabelMessageCount;
		private ToolStripStatusLabel toolStripStatusLabelNetworkStatus;
		private ToolStripStatusLabel toolStripStatusLabelApplicationUpdate;
		private ToolStripStatusLabel toolStripStatusLabelSupportSession;
		private ToolStripMenuItem tsmiDashboardOpen;
		private ToolStripMenuItem tsmiDashboardLaunchBrowser;
		private ToolStripMenuItem tsmiFindQuote;
		private ToolStripMenuItem tsmiFindCustomer;

		#region CTOR and other main functions
		// Invokes the libary, in .NET 2.0 this frees up the
		// native DLLs, including the ones that control the history list.
		// Clearing out the native dlls frees memory resources
		[DllImport("ole32.dll")]
		private static extern void CoFreeUnusedLibraries();
		/// <summary>
		/// The name of a compiled HTML Help file, which is looked up relative to the application
		/// unless a path is added.
		/// </summary>
		private const string HELP_FILE_NAME = "CenterPoint.chm";
		/// <summary>
		/// A topic path inside that help file; it is used together with HELP_FILE_NAME to open one
		/// page instead of the file's default page.
		/// </summary>
		private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";
		/// <summary>
		/// Both strings are null until they are assigned, so any code that reads them before then
		/// gets null, not an empty string.
		/// </summary>
		private string m_sHtmlTitleBarPath, m_sStartUrl;
		private string sAppPath;

		/// <summary>
		/// The constructor receives the values that AppObject and m_oProgrammingPoints hold at the
		/// moment of the call. If either field is reassigned later, this thread manager keeps the
		/// old reference until the method runs again and builds a new one.
		/// </summary>
		private void InitThreadDelegates()
		{
			this.th = new WeltaRia.ThreadManager.ThreadManager(this.AppObject, this.m_oProgrammingPoints);
		}


		private void _StartBackgroundTasks()
		{
		}
		#endregion
		#endregion

		/// <summary>
		/// Holds the most recent ThreadManager built by InitThreadDelegates; each call replaces it,
		/// and this form then keeps no reference to the earlier instance.
		/// </summary>
		private WeltaRia.ThreadManager.ThreadManager th;

		#region variable declarations

		/*****************************************************************************
		 * Class instance variables                                                  *
		 *****************************************************************************/
        private ZALDETIA.ApplicationObject.clsApplicationObject AppObject;
		/// <summary>
		/// Passed into the thread manager's constructor, so it must be set before
		/// InitThreadDelegates is called.
		/// </summary>
		private AProgrammingPoints m_oProgrammingPoints;
		/// <summary>
		/// Open quotes, each keyed by a Guid; a Dictionary rejects duplicate keys through Add but
		/// silently overwrites an existing entry through the indexer.
		/// </summary>
		private Dictionary<Guid, CurrentQuote> m_oCQ;
		private SimpleQuoteOperations oSQO;
		private ExportManager em;
		/// <summary>
		/// Initialised to an empty list, so code can add to it or iterate it without a null check.
		/// </summary>
		private List<Guid> m_alDownloadQuotes = new List<Guid>();

		/// <summary>
		/// Like the other bool fields here, it starts false and keeps that value until something
		/// assigns it.
		/// </summary>
		private bool m_bLatestPKVersionIsValid = false;
		private bool fIsManufacturer = false;

		private bool bSaveServerVisible = false;

		private bool mbUpdatePricing = false;

		private bool mbActivated = false;

		/// <summary>
		/// Starts false, meaning no save is in progress when the form is constructed.
		/// </summary>
		private bool gbSaving = false;

		private ZALDETIA.IDataAccess.IDataAccess oDataAccess;

		// track visibility settings so we dont set it if we dont have to
		private bool bLeadTimeVisible = false;
		/// <summary>
		/// Null, not empty, until assigned; code that compares it with a string or reads its length
		/// must expect null first.
		/// </summary>
		private string sCertifyName = null;
		private bool bCertifyVisible = false;


		/// <summary>
		/// The current quotation object; null until one is assigned.
		/// </summary>
		private clsQuotation gcoQuote;
		private bool gbSaveQuote = false;
		/// <summary>
		/// No initializer, so it takes the bool default of false, the same as the explicitly
		/// initialised flags above it.
		/// </summary>
		private bool gbDirty;
		private ZALDETIA.GeneralUI.DashboardForm m_DashboardForm;
        private ZALDETIA.CustomContactSearch.ICustomContactSearch m_oCustomContactSearch;

		//Easter Egg
		private StringBuilder sbEasterEgg;

		// These have been made class memebers so they must be present for the life
		// of Paradigm Plus. Refer to Task 3767 for the exact bug details
		private Form m_oTrackingForm;
		/// <summary>
		/// Each form field stays null until it is created. Because the field holds the reference, a
		/// form that is closed but not disposed or cleared still occupies the field.
		/// </summary>
		private Form m_frmResSched;
		private Form m_frmPurchaseOrder;
		private Form m_frmSearchPurchaseOrders;
		/// <summary>
		/// Typed as object, so any code that uses these two values must cast them to their concrete
		/// types first.
		/// </summary>
		private object m_oBaseDataAccess;
		private object m_oSchedulerConfig;

		private ZALDETIA.CommonLibrary.LoginState m_sSplashScreenLoginResult;
		private bool m_bIsColdStartHelper;
		/// <summary>
		/// A thread reference that stays null until a thread is created and assigned; a thread
		/// stored here must not be started twice.
		/// </summary>
		private System.Threading.Thread m_oPreLoadDisplayQuote;
		private ZALDETIA.CommonLibrary.PKVersionInfoList m_oPKVersionList;
		/// <summary>
		/// A nullable bool, so it can hold a third state besides true and false; it starts as null.
		/// </summary>
		private bool? m_bBaseCampOnDemandIntegrationVisible;
		private WeltaRia.ProgrammingPoints.AfterLaunchCenterpointInfo m_oLaunchCenterpointInfo;
		/// <summary>
		/// A TimeSpan field defaults to TimeSpan.Zero until a login time is stored in it.
		/// </summary>
		private TimeSpan m_oProgrammingPointLoginTime;
		private QuoteBusinessLogic m_oQuoteBusinessLogic;
		private ZALDETIA.HelperClasses.QuoteVerificationHelper m_oQVH;
		private bool m_bOpenFromOrderHoldForm;
		private ZALDETIA.WorkflowProject.WorkflowHelper m_oWorkflowHelper;
		private QuoteControl m_oQuoteControl;
		/// <summary>
		/// A DateTime field defaults to DateTime.MinValue, so any elapsed time measured from it
		/// before it is set comes out very large.
		/// </summary>
		private DateTime m_dtAppStartTime;
		private bool m_bAttributeConsistencyChecked;
		private LoginResult m_eLoginResult;
		/// <summary>
		/// Two separate fields of the same type, so the set chosen for load and the set chosen for
		/// activation are held independently and can differ.
		/// </summary>
		private WeltaRia.ThreadManager.CenterpointBackgroundThreads m_eCenterpointBackgroundThreadsOnLoad;
		private WeltaRia.ThreadManager.CenterpointBackgroundThreads m_eCenterpointBackgroundThreadsOnActivation;
		/// <summary>
		/// Starts false; it is a separate flag and does not check the field th directly.
		/// </summary>
		private bool m_bHasThreadManager;

		/// <summary>
		/// Null until set, and only this class can set it because the setter is private, while any
		/// caller can read it.
		/// </summary>
		public ZALDETIA.AutoloaderLib.QuotingApplicationUI? NextQuotingAppUI
		{
			get;
			private set;
		}

		#endregion

		#region Event Subscription
		/// <summary>
		/// Each subscription token starts null; a token stays null until a subscription to the
		/// custom UI framework event returns one.
		/// </summary>
		private ZALDETIA.CustomUIFramework.Events.SubscriptionToken
			m_oCreateAltEventToken = null;
		private ZALDETIA.CustomUIFramework.Events.SubscriptionToken
			m_oCopyQuoteEventToken = null;
		private ZALDETIA.CustomUIFramework.Events.SubscriptionToken
			m_oSendQuoteEventToken = null;
		private ZALDETIA.CustomUIFramework.Events.SubscriptionToken
			m_oSuggestionTriggeredActionEventToken = null;
		private ZALDETIA.CustomUIFramework.Events.SubscriptionToken
			m_oRefreshQuoteDisplayEventToken = null;
		private ZALDETIA.CustomUIFramework.Events.SubscriptionToken
			m_oPrintQuoteEventToken = null;
		private ZALDETIA.CustomUIFramework.Events.SubscriptionToken
			m_oSaveAsQuoteEventToken = null;
		#endregion

		#region Public Objects
        #region Public Quote Business logics

        /// <summary>
        /// The quote header control, declared alongside the second header control field
        /// m_oQuoteHeaderControl2.
        /// </summary>
        private QuoteHeaderControl m_oQuoteHeaderControl1;
        /// <summary>
        /// A SplitContainer keeps its two panels and their splitter together in one control, unlike
        /// the separate Splitter and panels above.
        /// </summary>
        private SplitContainer scProjectAndContact;
        private ContactUserControl contactUserControl1;
        private ProjectControl projectControl1;
		#endregion

		#endregion

		#region constant values declarations



		#endregion

		/// <summary>
		/// Paradigm Plus HTML Help file name
		/// </summary>
		private const string PARADIGM_PLUS_CHM = "ParadigmPlus.chm";



		#region UnInit


        private ToolStripButton toolBarButtonCustomIntegration;
        /// <summary>
        /// Stays null until a vendor host is created and assigned; it is declared next to the
        /// dealer callback channel below.
        /// </summary>
        private VendorRemoteHost m_oVendorHost;
        private DealerCallbackChannel m_oDealerCallbackChannel;

		#endregion //delegations


		#region WCF
		/// <summary>
		/// Starts false and becomes true only through OnBeforeVendorShutDown.
		/// </summary>
		private bool m_bShuttingDownVendor;
        /// <summary>
        /// The handler follows the standard sender and event-arguments signature. It ignores both
        /// and only sets the flag, so it is safe to call more than once.
        /// </summary>
        private void OnBeforeVendorShutDown(object sender, SubscribeServerEventArgs eventArgs)
        {
            this.m_bShuttingDownVendor = true;
        }
		#endregion

		#region CopyQuote Event Subscription Handler

		// subscribe copy quote event to custom ui framework
		// we moved copy quote logic to this method
		// so A, clientmenu, and bullet can derive the same results
		// without complications
		private ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuoteCopy;
        /// <summary>
        /// Starts false, before any loading has happened.
        /// </summary>
        private bool m_bLoaded = false;
        /// <summary>
        /// No initializer, so it starts false like m_bLoaded.
        /// </summary>
        private bool m_bOrderIntegrationExport;


		#endregion

		#region Add More Form


		#endregion

		#region Methods
		#region Helper Method
		#region Switch the quote information

		
		#endregion
		#endregion

		#region LauncerInterface Members

		/// <summary>
		/// A public delegate field, not an event, so any outside code can replace or clear the
		/// whole invocation list. It is null until assigned, and invoking it while null throws
		/// NullReferenceException.
		/// </summary>
		public OnAfterRecieveMessageFromThread AfterRecieveMessageFromThread;

		#endregion
		#region PPQ-Functions (Moved)

        #region Public Methods (For Other Forms/Launcher Interface)
        #region Not Implemented

        #endregion
        #region Implemented
        #endregion
        #endregion
        #endregion
        #endregion


    }
}
