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
using HelperClasses = ZALDETIA.HelperClasses;

namespace WeltaRia.ClientApplication
{
	/// <summary>
	/// Summary description for Form1.
	/// </summary>
	public partial class Form1 : System.Windows.Forms.Form
	{
		#region " Windows Form Designer generated code "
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
		private Splitter splitter1;
		private Panel panel2;
		private Panel panelContactUserControl;
		private ContextMenuStrip contextMenuProjectWindow;
		private ToolStripMenuItem menuItem19;
		private ToolStripMenuItem menuItem20;
		private ToolStripMenuItem menuItem21;
		private Panel panel5;
		private System.ComponentModel.IContainer components;
		private ContextMenuStrip contextMenu1;
		private ToolStripMenuItem menuItem26;
		private ToolStripMenuItem menuItem27;
		private ToolStripMenuItem menuItem28;
		private ImageList imageList1;
		private WebBrowser wb1;
		private DorroTo.TextControl textControl1;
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
		private const string HELP_FILE_NAME = "CenterPoint.chm";
		private const string HELP_FILE_TOPIC = "CenterPoint/Intro_to_CenterPoint/Introduction_to_CenterPoint.htm";
		private string m_sHtmlTitleBarPath, m_sStartUrl;
		private string sAppPath;

		public Form1()
		{
			StatisticsManager.SetupMainForm(this);
            //
            // Required for Windows Form Designer support
            //
            InitializeComponent();
			// Sized from splitter1 after InitializeComponent has placed it, so the contact panel
			// takes half the height above the splitter; the 13 pixels of extra width leave room
			// beside contactUserControl1.
			panelContactUserControl.Size = new Size( contactUserControl1.Width + 13,
						(int)(this.splitter1.Location.Y / 2));

			// AppObject must be created and set up before Form1_Load, which reads the host
			// application name, user name and connection strings from it.
			this.AppObject = new ZALDETIA.ApplicationObject.clsApplicationObject();
			this.AppObject.Setup();
			this.m_bOpenFromOrderHoldForm = false;
			// Both settings are read once here. A title bar path that is null or empty is skipped,
			// and so is a path to a file that does not exist, so wb1 stays blank.
			this.m_sHtmlTitleBarPath = AutoloaderCenterpointLib.QuotingAppSettingsFactory.QuotingAppSettings.TitleBarHtmlDisplayPath;
			this.m_sStartUrl = AutoloaderCenterpointLib.QuotingAppSettingsFactory.QuotingAppSettings.StartUrl;
			if (string.IsNullOrEmpty(this.m_sHtmlTitleBarPath) == false)
			{
				if (File.Exists(this.m_sHtmlTitleBarPath) == true)
				{
					try
					{
						// A navigation failure is only logged, so a bad title bar page never stops
						// the main window from opening.
						this.wb1.Navigate(this.m_sHtmlTitleBarPath);
					}
					catch (Exception webbrowserNavigate)
					{
						Logger.LogError(LocalizableString.GetString(LocalizableString.ResourceKey.QuoteMainForm_WebBrowserNavigationError), this.GetType().ToString(), webbrowserNavigate, new object[] { this.m_sHtmlTitleBarPath });
					}
				}

			}

			CenterpointUIEndpoint.Initialize();

			this.hpHelpProvider = new System.Windows.Forms.HelpProvider();

			// Path.GetDirectoryName returns no trailing separator in most cases, so one backslash
			// is added. The check below removes one character when the result ends in two
			// backslashes, as a drive root like "C:\" would.
			this.sAppPath = (System.IO.Path.GetDirectoryName(Application.ExecutablePath) + "\\");
			if (this.sAppPath.EndsWith(@"\\"))
				this.sAppPath = this.sAppPath.Remove(this.sAppPath.Length - 1, 1);

			// The thread manager is created last in the constructor, after the rest of the form
			// state is set up.
			this.InitThreadDelegates();
		}

		private void InitThreadDelegates()
		{
			this.th = new WeltaRia.ThreadManager.ThreadManager();
		}


        /// <summary>
        /// When the renderer changes, the quote header control is re-added to the first panel and
        /// the opportunity tool is reset so their sizes are worked out again.
        /// </summary>
        private void _ToolStripManager_RendererChanged(object sender, EventArgs e)
        {
            // Reapply the toolbar and panel sizine adjustments.
            this.scProjectAndContact.Panel1.Controls.Add(this.m_oQuoteHeaderControl2);
            this.ResetOpportunityTool(true);
        }

		/// <summary>
		/// If the timing and behavior is correct, it will setup visibility for lead time pending approval
		/// </summary>
		private void SetLeadTimeForHostedAppVisibility()
		{
			
            // Lead Time starts from the role check. Engineering, Create Template and Certify start
            // hidden, and the hosted application name below decides which of them to show.
            this.toolBarButtonLeadTime.Visible = RoleBasedSecurity.IncludeOzSecurity(Security.MessageDispositions.DispositionContent);
			this.toolBarButtonEngineering.Visible = this.toolBarButtonCreateTemplate.Visible = this.toolBarButtonCertify.Visible = false;
			this.sCertifyName = AppObject.HostedApplicationName;

			// An empty hosted application name means a standalone session. Only then can Create
			// Template appear, and only for users with the CREATE_MASTER_QUOTES group right.
			if ((this.sCertifyName.Length == 0) && ((GroupManagement.HasGroupRight(AppObject.CurrentUserName, AppObject.CurrentDBConnectionString, AppObject.CenterpointDBConnectionString,
				HelperClasses.clsApplicationRights.Rights.CREATE_MASTER_QUOTES))))
			{
				this.toolBarButtonCreateTemplate.Visible = true;
			}
			else if (this.sCertifyName.Length > 0)
			{
				// In a hosted session, bLeadTimeVisible is cleared before the host-specific
				// buttons are set.
				this.bLeadTimeVisible = false;
				if (PricingLibrary.HOST_APP_CERTIFY == this.sCertifyName)
				{
					// CERTIFYING WITH PULL ENGINEERING SHOULD ONLY BE ENABLED
					//CERTS_TO_PENNSYLVANIA WAS MADE ESPECIALLY FOR THIS. 
					if (GroupManagement.HasGroupRight(this.AppObject.CurrentUserName, this.AppObject.CurrentDBConnectionString, this.AppObject.CenterpointDBConnectionString, "CERTS_TO_PENNSYLVANIA"))
					{
						// With the CERTS_TO_PENNSYLVANIA right, Engineering is shown but disabled
						// next to Certify, so certifying goes through pull engineering.
						this.toolBarButtonCertify.Visible = true;
						this.toolBarButtonEngineering.Visible = true;
						this.toolBarButtonEngineering.Enabled = false;
					}
					else
					{
						// ParadigmPlus needs a Certify button so mfg. can certify quotes from 
						// their own authority without going through the whole Engineering process
						this.toolBarButtonCertify.Visible = true;
					}
				}
				else if (PricingLibrary.HOST_APP_ENGINEERING == this.sCertifyName)
				{
					// The engineering host always shows and enables Lead Time, whatever the role
					// check above gave, and shows Certify disabled.
					this.toolBarButtonLeadTime.Visible = true;
					this.toolBarButtonEngineering.Visible = false;
					this.toolBarButtonCertify.Visible = true;
					this.toolBarButtonCertify.Enabled = false;
					this.toolBarButtonLeadTime.Enabled = true;
				}
			}
		}

		private void _StartBackgroundTasks()
		{
		}
		/// <summary>
		/// Plug-in programs are added to the Developer Tools menu or to the toolbar. A leading "*"
		/// on a path sends that program to the toolbar, and the "*" is stripped before the path is
		/// used.
		/// </summary>
		private void  LoadPlugins()
		{
			//this one forms
			FormFactory.AddMoreIncludesToKit(AppPreferences.AppPath + @"\PluginForms.dll");
            // The plug-in DLLs are registered before FireOnApplicationStartup, so startup
            // programming points can come from PluginProgrammingPoints.dll.
            ProgrammingPointFactory.AddMoreIncludesToKit(AppPreferences.AppPath + @"\PluginProgrammingPoints.dll");

            ApplicationVersionInfo appVersionInfo = ProductVersionFactory.GetProductVersion (AppObject);
            this.m_oProgrammingPoints.FireOnApplicationStartup(appVersionInfo);

            // Item names start at program10002 and go up by one per plug-in, in list order. For
            // example, the third entry is named program10004.
            int index = 10002;
            List<string> pluginProgPts = AppPreferences.PluginPrograms;
            for (int i = 0; i < pluginProgPts.Count; i++)
			{
				bool inProgramsMenu = true;
				string path  = pluginProgPts[i];
				if (path.StartsWith("*"))
				{
					inProgramsMenu = false;
					path = path.Substring(1);
				}
				ToolStripItem item = new ToolStripMenuItem();
				item.Name = "program" + index.ToString();
				item.Text = PathToolConfiguration.GetShortNameOfPath(this, Path.GetFileName(path));
				item.Tag = path;
                // A single "&" in a ToolStrip tooltip would be taken as a mnemonic marker, so it
                // is doubled to show literally.
                item.ToolTipText = Path.GetFileName(path).Replace("&", "&&");
                item.Image = PathToolConfiguration.GetImageOfPath(path);
               
                if (inProgramsMenu)
				{
					// Inserting at index 0 each time reverses the list order in the menu: the last
					// plug-in appears at the top.
					this.mnuDeveloperTools.DropDownItems.Insert(0, item);
					this.mnuDeveloperTools.Enabled = true;
				}
				else
				{
					this.toolBar1.Items.Add(item);
                    Size iconSize = this.toolBar1.ImageScalingSize;
                    // Each toolbar plug-in makes the toolbar icon size 5 pixels larger, and this
                    // adds up. For example, two toolbar plug-ins grow 16x16 to 26x26.
                    this.toolBar1.ImageScalingSize = new Size(iconSize.Width + 5, iconSize.Height + 5); // Make the icon size slightly larger, as we need to check the gifs
				}
				// This runs for every plug-in item, whether it went to the menu or to the toolbar.
				this.applyPathToolMenu(item);
				index++;
			}
		}
		#endregion
		#endregion

		private WeltaRia.ThreadManager.ThreadManager th;

		#region variable declarations

		/*****************************************************************************
		 * Class instance variables                                                  *
		 *****************************************************************************/
        private ZALDETIA.ApplicationObject.clsApplicationObject AppObject;
		private AProgrammingPoints m_oProgrammingPoints;
		private Dictionary<Guid, CurrentQuote> m_oCQ;
		private SimpleQuoteOperations oSQO;
		private ExportManager em;
		private List<Guid> m_alDownloadQuotes = new List<Guid>();

		private bool m_bLatestPKVersionIsValid = false;
		private bool fIsManufacturer = false;

		private bool bSaveServerVisible = false;

		private bool mbUpdatePricing = false;

		private bool mbActivated = false;

		private bool gbSaving = false;

		private ZALDETIA.IDataAccess.IDataAccess oDataAccess;

		// track visibility settings so we dont set it if we dont have to
		private bool bLeadTimeVisible = false;
		private string sCertifyName = null;
		private bool bCertifyVisible = false;


		private clsQuotation gcoQuote;
		private bool gbSaveQuote = false;
		private bool gbDirty;
		private ZALDETIA.GeneralUI.DashboardForm m_DashboardForm;
        private ZALDETIA.CustomContactSearch.ICustomContactSearch m_oCustomContactSearch;

		//Easter Egg
		private StringBuilder sbEasterEgg;

		// These have been made class memebers so they must be present for the life
		// of Paradigm Plus. Refer to Task 3767 for the exact bug details
		private Form m_oTrackingForm;
		private Form m_frmResSched;
		private Form m_frmPurchaseOrder;
		private Form m_frmSearchPurchaseOrders;
		private object m_oBaseDataAccess;
		private object m_oSchedulerConfig;

		private ZALDETIA.CommonLibrary.LoginState m_sSplashScreenLoginResult;
		private bool m_bIsColdStartHelper;
		private System.Threading.Thread m_oPreLoadDisplayQuote;
		private ZALDETIA.CommonLibrary.PKVersionInfoList m_oPKVersionList;
		private bool? m_bBaseCampOnDemandIntegrationVisible;
		private WeltaRia.ProgrammingPoints.AfterLaunchCenterpointInfo m_oLaunchCenterpointInfo;
		private TimeSpan m_oProgrammingPointLoginTime;
		private QuoteBusinessLogic m_oQuoteBusinessLogic;
		private ZALDETIA.HelperClasses.QuoteVerificationHelper m_oQVH;
		private bool m_bOpenFromOrderHoldForm;
		private ZALDETIA.WorkflowProject.WorkflowHelper m_oWorkflowHelper;
		private QuoteControl m_oQuoteControl;
		private DateTime m_dtAppStartTime;
		private bool m_bAttributeConsistencyChecked;
		private LoginResult m_eLoginResult;
		private WeltaRia.ThreadManager.CenterpointBackgroundThreads m_eCenterpointBackgroundThreadsOnLoad;
		private WeltaRia.ThreadManager.CenterpointBackgroundThreads m_eCenterpointBackgroundThreadsOnActivation;
		private bool m_bHasThreadManager;

		public ZALDETIA.AutoloaderLib.QuotingApplicationUI? NextQuotingAppUI
		{
			get;
			private set;
		}

		#endregion

		#region Event Subscription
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

        private QuoteHeaderControl m_oQuoteHeaderControl1;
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
        private VendorRemoteHost m_oVendorHost;
        private DealerCallbackChannel m_oDealerCallbackChannel;

		#endregion //delegations


		#region WCF
		/// <summary>
		/// Set by OnBeforeVendorShutDown. Once true, vendor server events no longer update the
		/// menus.
		/// </summary>
		private bool m_bShuttingDownVendor;
        private void OnBeforeVendorShutDown(object sender, SubscribeServerEventArgs eventArgs)
        {
            this.m_bShuttingDownVendor = true;
        }
        private void RefreshMenusForVendorShutdown(object sender, SubscribeServerEventArgs eventArgs)
        {
            // If we are shutting down, don't do anything
            if (this.m_oVendorHost.VendorServiceHost == null || this.m_oVendorHost.VendorServiceHost.State == CommunicationState.Closed ||
            this.m_oVendorHost.VendorServiceHost.State == CommunicationState.Closing || this.m_bShuttingDownVendor)
            {
                return;
            }
        
            try
            {
                if (eventArgs != null)
                {
                    // Server events may arrive off the UI thread, so the menu change is marshalled
                    // through Invoke. Any failure here is ignored.
                    this.Invoke((MethodInvoker)delegate
                    {
                        this.userSettingsToolStripMenuItemVendorUserSettings.Enabled = eventArgs.ServerRunning;
                    });
                }
            }
            catch
            {
            }
        }
		#endregion

		#region CopyQuote Event Subscription Handler

		// subscribe copy quote event to custom ui framework
		// we moved copy quote logic to this method
		// so A, clientmenu, and bullet can derive the same results
		// without complications
		private ZALDETIA.CommonLibrary.Quotation.clsQuotation oQuoteCopy;
        private bool m_bLoaded = false;
        private bool m_bOrderIntegrationExport;


		#endregion

		#region Add More Form


		#endregion

		#region Methods
		#region Helper Method
		#region Switch the quote information

		/// <summary>
		/// Set conect to the manfacture
		/// </summary>
		/// <returns>
		/// True - it able to connect to the manfacture
		/// False - it not able to connect to the manfacture
		/// </returns>
		private bool SetUpConnectionForManufacturer()
		{
			// The result is false when the current quote has no dealer. In that case oDataAccess
			// is left unchanged.
			bool result = false;
			// Check is this quote has a manufacturer.
            WeltaRia.Dealer.ClsDealer oDealer = (WeltaRia.Dealer.ClsDealer)this.m_oCQ[gcoQuote.QuoteKey].CurrentDealer;
            if (oDealer != null)
            {
                // When the dealer's database is the Centerpoint database, the default data access
                // is used. Any other database gets a vendor data access built from the dealer's
                // connection string.
                if (PricingLibrary.AreSameDatabases(this.AppObject.CenterpointDBConnectionString, oDealer.DBConnectString))
                {
                    oDataAccess = DataAccessFactory.CreateDataAccess();
                }
                else
                {
                    oDataAccess = DataAccessFactory.CreateVendorDataAccess(oDealer.DBConnectString);
                }
                result = true;
            }
            return result;
		}

		
		#endregion
		#endregion

		#region LauncerInterface Members

		public OnAfterRecieveMessageFromThread AfterRecieveMessageFromThread;

		#endregion
		#region PPQ-Functions (Moved)

		/**********************************************************************************
		 * This code was moved to clsApplicationObject (in AppObject)                     *
		 * However this function is used in other places that we would have had to        *
		 * change all the calling functions to use AppObject.FunctionName. TO simplify    *
		 * the code changes, function shells have stubbed out here to pass control to     *
		 * the new functions in AppObject.  These stubs should be removed once the rest   *
		 * of the application is modified to call AppObject.procedure as required.        *
		 *********************************************************************************/
		private bool GetConnectStrings()
		{
			return AppObject.GetConnectStrings();
		}
		private int StartProcess(string sProcessName, string sArguments)
		{
			return AppObject.StartProcess(sProcessName, sArguments);
		}
		private string GetLastPackMasterCommand(string sCmd)
		{
			return AppObject.GetLastPackMasterCommand(sCmd);
		}
		private string GetMFGDataAccessConnString(string sDatabaseServer, string sDataSource)
		{
			return AppObject.GetMFGDataAccessConnString(sDatabaseServer, sDataSource);
		}
		private bool AreSameDatabases(string sConnectString1, string sConnectString2)
		{
			return PricingLibrary.AreSameDatabases(sConnectString1, sConnectString2);
		}
		private bool AreSameDatabases(string sDataSource1, CenterpointDataAccess.CenterpointDataAccess.DatabaseFlavor eFlavor1,
			string sDataSource2, CenterpointDataAccess.CenterpointDataAccess.DatabaseFlavor eFlavor2)
		{
			return PricingLibrary.AreSameDatabases(sDataSource1, eFlavor1, sDataSource2, eFlavor2);
		}
		private string GetConnectString(ZALDETIA.DataObjects.clsDataObject DB)
		{
			return AppObject.GetConnectString(DB);
		}
        #region Public Methods (For Other Forms/Launcher Interface)
        #region Not Implemented

        #endregion
        #region Implemented
        #endregion
        #endregion
        #endregion
        private void createAppsForOperationsJobsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            try
            {
                clsClientData objClientData = new clsClientData(AppObject);
                string sMsg;
                // Launching needs the OPERATIONS_CONSOLE group right and a successful connection
                // test to the orders server. A failed test shows the server's message and stops.
                if (GroupManagement.HasGroupRight(GetUserName((object)AppObject), objClientData.GetConnectString(), AppObject.OrdersCenterpointConnectString, "OPERATIONS_CONSOLE"))
                {
                    IClientProcessManager fpm = ClientProcessManager.GetNewManager(this.AppObject.OrdersCenterpointConnectString);
                    if (false == fpm.TestConnectionToServer(out sMsg))
                    {
                        MessageBox.Show(sMsg, LocalizableString.GetString(LocalizableString.ResourceKey.CommonCaption_Error));
                        return;
                    }
                    else
                    {
                        // Load OPerations Console Project
                        ApplicationAssistance.StartForm("CenterPoint_Report_Distribution.exe", System.IO.Path.GetDirectoryName(System.Windows.Forms.Application.ExecutablePath));
                    }
                }
                else
                {
                    // A user without the right gets a message naming them. The user record is
                    // looked up by putting GetUserName into FirstName before Get.
                    ClsUser oUser = new ClsUser(this.AppObject.CurrentDBConnectionString);
                    oUser.FirstName = this.GetUserName();
                    oUser.Get();
                    MessageBox.Show(string.Format(LocalizableString.GetString(LocalizableString.ResourceKey.MainWindow_CannotLaunchAppNoAccess),
                        oUser.FirstName, oUser.LastName), LocalizableString.GetString(LocalizableString.ResourceKey.CommonCaption_Error));
                }
            }
            catch (Exception ex)
            {
                // Launch errors are logged with the console name and are not shown to the user.
                Logger.LogError(LocalizableString.GetString(LocalizableString.ResourceKey.MainWindow_CannotLaunchApp), this.GetType().ToString(),
                    ex, new Object[] { "Report Distribution Console" });
                this.Cursor = Cursors.AppStarting;
            }
            this.Cursor = Cursors.AppStarting;
        }
        #endregion


    }
}
