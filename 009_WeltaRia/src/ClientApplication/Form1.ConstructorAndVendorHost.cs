/*
 * Sets up and tears down a signed-in session of the main window and answers requests from the
 * vendor host. The constructor stores the passed application object and programming points, builds
 * the designer UI and help, then calls LoginInitialization. That call makes the per-session quote
 * objects, vendor list, menus, monitors and thread manager, and records the set of background work
 * to run. StartBackgroundThreadsInBackground later receives that flag set packed in an object
 * array and runs preloads, monitor starts, thread starts and training off the UI thread. Vendor
 * processes recorded in local data are killed before a vendor list is built and again after one is
 * stopped. The VendorRemoteHost handlers set RunningRemoteVendorFunction, check that the quote
 * exists and queue the real work onto the UI thread with BeginInvoke.
 */
using System;
using System.Runtime.Remoting;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Shell;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing.Printing;
using System.Windows.Forms;
using System.Globalization;
using System.Linq;
using System.Threading;
using ZALDETIA.CommonLibrary;
using ZALDETIA.LocalDataAccess;
using ZALDETIA.ApplicationObject;
using ZALDETIA.Contacts;
using WeltaRia.ProgrammingPoints;
using WeltaRia.Log;
using WeltaRia.ThreadManager;
using ZALDETIA.CommonLibrary.Quotation;
using LogUtility = WeltaRia.Log.LogUtility;

namespace WeltaRia.ClientApplication
{
	public partial class Form1 : System.Windows.Forms.Form
	{
      /// <summary>
      /// Holds DateTime.MinValue until the constructor stores the retailLoginStartTime it was
      /// given.
      /// </summary>
      private DateTime m_dtRetailLoginStartTime = DateTime.MinValue;

        /// <summary>
        /// Readonly, so every lock taken on it uses the same object for the life of the form.
        /// </summary>
        private readonly object HTMLTitleLock = new object();
        private List<string> m_oTempFiles = new List<string>();

        private List<clsLineItemMaster> m_lstNewerVersionedLIMs = new List<clsLineItemMaster>();
        private List<Guid> m_lOrderedQuotesWithSavedButUnOrderedChanges = new List<Guid>();

        private string m_sShippingName = string.Empty;
        private bool m_bReOrderEnabled = true;

        /// <summary>
        /// Kills leftovers first, so processes recorded by an earlier run are gone before new
        /// vendors can start. VendorProcessList is built from VendorDefinitionList, so the
        /// definitions must be assigned first.
        /// </summary>
        private static void SetVendorList(ZALDETIA.ApplicationObject.clsApplicationObject appObject)
        {
            KillOrphanedVendorProcesses(appObject);

            appObject.VendorDefinitionList = appObject.DataAccess.GetVendorList();
            appObject.VendorProcessList = new DealerVendorProcessList(appObject.VendorDefinitionList);
        }

        /// <summary>
        /// The null check covers a session where SetVendorList never ran. After StopAllVendors, the
        /// orphan pass kills any recorded process still alive and clears the records.
        /// </summary>
        private static void DisposeVendorList(ZALDETIA.ApplicationObject.clsApplicationObject appObject)
        {
            if (appObject.VendorProcessList != null)
            {
                ((DealerVendorProcessList)(appObject.VendorProcessList)).StopAllVendors();
            }

            KillOrphanedVendorProcesses(appObject);
        }



        /// <summary>
        /// Reads every recorded process ID, kills each one that is still running under the expected
        /// process name, then deletes all records. IDs that no longer match a process are skipped.
        /// </summary>
        private static void KillOrphanedVendorProcesses(ZALDETIA.ApplicationObject.clsApplicationObject appObject)
        {
            //Stop/kill any previously existing dealer vendor instances..
            List<int> iProcessIDs = appObject.LocalDataAccess.GetAllDealerVendorProcessIDs();
            foreach (int iPID in iProcessIDs)
            {
                Process VendorProcessToStop = null;

                try
                {

                    // Process.GetProcessById throws when no process with that ID is running, which
                    // lands in the catch below.
                    VendorProcessToStop = Process.GetProcessById(iPID);
                }
                catch //Thrown when process with given ID doesn't exist..
                {
                    //Do nothing if the process doesn't exist..
                    continue;
                }

                if (VendorProcessToStop != null)
                {
                    /*
                     * If the process is running and the process is actually a Centerpoint executable file, then kill it
                     **/
                    if (VendorProcessToStop.ProcessName.Equals("ParadigmPlus"))
                    {
                        VendorProcessToStop.Kill();
                    }
                }
            }

            // Records are cleared whether or not anything was killed, so each stored ID is handled
            // at most once.
            appObject.LocalDataAccess.DeleteAllDealerVendorProcesses();
        }

        /// <summary>
        /// The argument is an object array whose slots are: [0] the flag set, [1] the application
        /// object, [2] whether to start the thread manager's threads, [3] a delay in milliseconds,
        /// [4] the culture and [5] the UI culture. A different order makes the casts throw
        /// InvalidCastException. Example: flags NetworkMonitor|ApplicationTraining, [2] true, delay
        /// 0 starts the network monitor, then th.StartThreads, then InitializeTrainingModule.
        /// </summary>
        private void StartBackgroundThreadsInBackground(Object Argument)
        {
            //First do some thread tweaking..
            Object[] argVals = (Object[])Argument;
            CenterpointBackgroundThreads ThreadsToStart = (CenterpointBackgroundThreads)argVals[0];
            clsApplicationObject BackgroundAppObject = (clsApplicationObject)argVals[1];
            bool UseNewThreadingToStartBackgroundThreads = (bool)argVals[2];
            int DelayTimeBeforeStarting = (int)argVals[3];
            CultureInfo CurrentCulture = (CultureInfo)argVals[4];
            CultureInfo CurrentUICulture = (CultureInfo)argVals[5];

            // The caller's cultures are copied onto this thread so resource strings and formatting
            // here match the UI thread. A new thread otherwise takes the system default.
            if (Thread.CurrentThread.CurrentCulture != CurrentCulture)
            {
                Thread.CurrentThread.CurrentCulture = CurrentCulture;
            }

            if (Thread.CurrentThread.CurrentUICulture != CurrentUICulture)
            {
                Thread.CurrentThread.CurrentUICulture = CurrentUICulture;
            }

            // Zero or a negative delay starts the work at once.
            if (DelayTimeBeforeStarting > 0)
            {
                Thread.Sleep(DelayTimeBeforeStarting);
            }

            //Do preloads and stuff..
            if ((ThreadsToStart & CenterpointBackgroundThreads.DisplayQuote) != CenterpointBackgroundThreads.None)
            {
                PreLoadDisplayQuote(BackgroundAppObject);
            }

            if ((ThreadsToStart & CenterpointBackgroundThreads.NetworkMonitor) != CenterpointBackgroundThreads.None)
            {
                BackgroundAppObject.StartNetworkMonitor();
            }

            if ((ThreadsToStart & CenterpointBackgroundThreads.CatalogVersionMonitor) != CenterpointBackgroundThreads.None)
            {
                BackgroundAppObject.StartCatalogMonitor();
            }

            if ((ThreadsToStart & CenterpointBackgroundThreads.ApplicationVersionMonitor) != CenterpointBackgroundThreads.None)
            {
                BackgroundAppObject.StartApplicationMonitor();
            }

            if ((ThreadsToStart & CenterpointBackgroundThreads.LocalSynchronizationMonitor) != CenterpointBackgroundThreads.None)
            {
                BackgroundAppObject.StartLocalSynchronizationMonitor();
            }

            // When the flag is false, the threads made by CreateAllThreads are not started by this
            // method.
            if (UseNewThreadingToStartBackgroundThreads)
            {
                //Finally... Start those background threads!!
                th.StartThreads(ThreadsToStart);
            }

            // Training setup comes after the monitors and threads, so its long initialization does
            // not hold them back.
            if ((ThreadsToStart & CenterpointBackgroundThreads.ApplicationTraining) != CenterpointBackgroundThreads.None)
            {
                //Do long on start initializations here..
                InitializeTrainingModule(BackgroundAppObject);
            }
            // Records whether this session runs under Terminal Services. Manufacturer users report
            // through the SQL remote access object and all others through RemoteDataAccess.
            if ((ThreadsToStart & CenterpointBackgroundThreads.LogTerminalSessionInfo) != CenterpointBackgroundThreads.None)
            {
                bool isTerminalSession = ZALDETIA.CommonLibrary.TerminalServer.TerminalServer.IsTerminalSession();
                if (AppObject.User.Manufacturer)
                {
                    AppObject.RemoteDataAccessSQL.UpdateTerminalServerLoginFlag(AppObject.User.UserID, isTerminalSession);
                }
                else
                {
                    AppObject.RemoteDataAccess.UpdateTerminalServerLoginFlag(AppObject.User.UserID, isTerminalSession);
                }
            }
        }


        /// <summary>
        /// Handler for the thread manager's FinishProjectFolderUpdate. The int is cast to
        /// ReasonForLocalDownloadMessage unchecked, so it must be a value of that enum.
        /// </summary>
        private void FinishProjectFolderUpdate(int oModeCode)
        {
            //We guarantee that this is an archived project in the folder..
            projectControl1.FinishProjectFolderUpdate((ReasonForLocalDownloadMessage)oModeCode);
        }

        /// <summary>
        /// Handler for the thread manager's RetrieveDownloadProgressCallback. It hands back the
        /// quote control's callback for the quote being downloaded.
        /// </summary>
        private IASIProgressCallback4 RetrieveDownloadProgressCallback(Guid quoteID)
        {
            return m_oQuoteControl.GetDownloadingQuoteCallback(quoteID);
        }

        /// <summary>
        /// Handler for the thread manager's UpdateArchiveRestoreError. It passes the message to the
        /// project control for that quote.
        /// </summary>
        private void UpdateErrorMessageForArchivedQuote(Guid quoteID, string errorMessage)
        {
            projectControl1.UpdateArchiveRestoreErrorMessage(quoteID, errorMessage);
        }

        /// <summary>
        /// Parameterless so it fits NoParmDelegate for BeginInvoke calls from other threads.
        /// </summary>
        private void HideMe()
        {
            this.Hide();
        }

        /// <summary>
        /// Calls the base Show directly and fits NoParmDelegate, as VendorRemoteHost_QuoteAction
        /// uses it.
        /// </summary>
        private void ShowMe()
        {
            base.Show();
        }
      
        #region Add Custom Menu Option

        /// <summary>
        /// Keyed by menu item Name. CustomMenuOption_Click looks options up by the sender's Name,
        /// so each item needs a unique Name present here, or the lookup throws
        /// KeyNotFoundException.
        /// </summary>
        private Dictionary<string, ZALDETIA.CommonLibrary.CustomerCPMenuOption> m_dictCustomMenuOptions = new Dictionary<string, ZALDETIA.CommonLibrary.CustomerCPMenuOption>();
        
        /// <summary>
        /// Runs the before programming point, then the option's own ClickEvent, then the after
        /// point. Quotes the after point reports as created are added to the recent list and the
        /// project control is refreshed.
        /// </summary>
        private void CustomMenuOption_Click(Object sender, System.EventArgs e)
        {
            ToolStripMenuItem MenuSender = (ToolStripMenuItem)sender;
            CustomerCPMenuOption CustomOption = m_dictCustomMenuOptions[MenuSender.Name];

            BeforeCustomMenuOptionClickEventInfo info = new BeforeCustomMenuOptionClickEventInfo(AppObject)
            {
                CustomMenuOption = CustomOption,
                SimpleQuoteOperations = oSQO,
                CurrentQuotes = new Dictionary<Guid,CurrentQuote>(m_oCQ),                
            };

            if (!m_oProgrammingPoints.BeforeCustomMenuOptionClickEvent(info))
            {
                //return silently..
                return;
            }

            // Looks up by the same Name as above, so this is the CustomOption entry.
            m_dictCustomMenuOptions[((ToolStripMenuItem)sender).Name].ClickEvent(sender, e);

            AfterCustomMenuOptionClickEventInfo afterCustomMenuOptionClickEventInfo = new AfterCustomMenuOptionClickEventInfo(AppObject)
            {
                CustomMenuOption = CustomOption,
                SimpleQuoteOperations = oSQO
            };

            m_oProgrammingPoints.AfterCustomMenuOptionClickEvent(afterCustomMenuOptionClickEventInfo);

            // Nothing is refreshed when the list is null or empty.
            if (afterCustomMenuOptionClickEventInfo.IDsOfQuotesCreated != null && afterCustomMenuOptionClickEventInfo.IDsOfQuotesCreated.Count > 0)
            {
                ArrayList quoteIdsToForceRefreshFrom = new ArrayList();
                quoteIdsToForceRefreshFrom.AddRange(afterCustomMenuOptionClickEventInfo.IDsOfQuotesCreated.ToList());
                projectControl1.AddRecentQuotes(quoteIdsToForceRefreshFrom);
                projectControl1.UpdateMe();
            }
        }

        #endregion

        #region Search Menu

        /// <summary>
        /// Initialize the search menu based on the user's security settings
        /// </summary>
        private void InitializeSearchMenu()
        {

         // && binds tighter than ||, so the contractor setting is consulted only when AppConfig is
         // not null. Retail users do not get the Find Customer item below.
         bool bIsRetailUser = (AppObject.User.ValidateSecurity("CPCUser")
            || AppObject.User.ValidateSecurity("CorporateAccountUser")
            || AppObject.AppConfig != null && AppObject.User.ValidateSecurity(AppObject.AppConfig.ContractorSecuritySetting));

			mnuSearch				= new System.Windows.Forms.ToolStripMenuItem();
			mnuSearch.DropDown.SuspendLayout();
			mnuSearch.Name			= "mnuSearch";
			mnuSearch.Size			= new System.Drawing.Size(54, 20);
			mnuSearch.Text			= CenterpointResources.Strings.MenuNameSearch;

            // Quick Find appears only when the new toolbar find button is turned off. The
            // HideFindQuote right also removes Find Quote and Find Customer. Example: with the
            // toolbar button on and no HideFindQuote, only Find Quote is added here.
            if (!AppObject.AppConfig.ShowNewToolbarFindQuoteButton && !AppObject.User.ValidateSecurity("HideFindQuote"))
            {
                mnuQuickFind = new System.Windows.Forms.ToolStripMenuItem();
                mnuQuickFind.Name = "mnuQuickFind";
                mnuQuickFind.Size = new System.Drawing.Size(240, 22);
                mnuQuickFind.Text = CenterpointResources.Strings.MenuNameQuickFind;
                mnuQuickFind.Click += new EventHandler(mnuQuickFind_Click);
                mnuSearch.DropDownItems.Add(mnuQuickFind);
            }

            if (!AppObject.User.ValidateSecurity("HideFindQuote"))
            {
                mnuFindQuote = new System.Windows.Forms.ToolStripMenuItem();
                mnuFindQuote.Name = "mnuFindQuote";
                mnuFindQuote.Size = new System.Drawing.Size(240, 22);
                // The item text is filled from the configured singular name for quotes.
                mnuFindQuote.Text = string.Format(CenterpointResources.Strings.MenuNameFindQuote, AppObject.AppConfig.SystemNameRetailQuoteSingularCaps);
                mnuFindQuote.Click += new EventHandler(mnuFindQuote_Click);
                mnuSearch.DropDownItems.Add(mnuFindQuote);
            }
            // Find Customer needs combined quote and customer search turned on, no HideFindQuote
            // right, and a user who is not retail.
            if (AppObject.AppConfig.UseCombinedQuoteAndCustomerSearch && !AppObject.User.ValidateSecurity("HideFindQuote") && !bIsRetailUser)
            {
                mnuFindCustomer = new System.Windows.Forms.ToolStripMenuItem();
                mnuFindCustomer.Name = "mnuFindCustomer";
                mnuFindCustomer.Size = new System.Drawing.Size(240, 22);
                mnuFindCustomer.Text = CenterpointResources.Strings.MenuNameFindCustomer;
                mnuFindCustomer.Click += new System.EventHandler(findCustomerToolStripMenuItem_Click);
                mnuSearch.DropDownItems.Add(mnuFindCustomer);
            }
            // Manufacturing details search needs three things: the manufacturer flag, the user
            // right, and a Calnovio environment reported by the server. The separator is added
            // only together with this item.
            if (fIsManufacturer && AppObject.User.ValidateSecurity("AllowManufacturingDetailsSearch") && AppObject.RemoteDataAccessSQL.IsCalnovioEnvironment())
				{
					mnuSearchSeparator		= new System.Windows.Forms.ToolStripSeparator();
					mnuSearchSeparator.Name = "mnuSearchSeparator";
					mnuSearchSeparator.Size = new System.Drawing.Size(237, 6);
					mnuSearch.DropDownItems.Add(mnuSearchSeparator);

					mnuSearchOrders					= new System.Windows.Forms.ToolStripMenuItem();
					mnuSearchOrders.Name			= "mnuSearchOrders";
					// Gives the manufacturing details item the Ctrl+E shortcut.
					mnuSearchOrders.ShortcutKeys	= System.Windows.Forms.Keys.E    | System.Windows.Forms.Keys.Control;
					mnuSearchOrders.Size			= new System.Drawing.Size(240, 22);
					mnuSearchOrders.Text			= CenterpointResources.Strings.MenuNameManufacturingDetails;
					mnuSearchOrders.Click			+= new System.EventHandler(this.mnuSearchOrders_Click);
					mnuSearch.DropDownItems.Add(mnuSearchOrders);
				}
            // Purchase order search needs a manufacturer user, a dealer system and the
            // TPPurchaseOrderView right. It adds no separator of its own.
            if (fIsManufacturer && AppObject.AppConfig.DealerSystem && AppObject.User.ValidateSecurity("TPPurchaseOrderView"))
				{
					mnuPurchaseOrderSearch			= new System.Windows.Forms.ToolStripMenuItem();
					mnuPurchaseOrderSearch.Name		= "mnuPurchaseOrderSearch";
					mnuPurchaseOrderSearch.Size		= new System.Drawing.Size(240, 22);
					mnuPurchaseOrderSearch.Text		= CenterpointResources.Strings.MenuNameFindPurchaseOrders;
					mnuPurchaseOrderSearch.Click	+= new System.EventHandler(this.miPurchaseOrderSearch_Click);
					mnuSearch.DropDownItems.Add(mnuPurchaseOrderSearch);
				}

				// The menu is put on the bar only if at least one item was added. Otherwise the
				// field is cleared, so it refers to a menu only while one is on the bar.
				if (mnuSearch.DropDownItems.Count > 0)
				{
					mainMenu1.Items.Add(mnuSearch);
				}
				else
				{
					mnuSearch = null;
				}
			}

        /// <summary>
        /// Initializes the help menu
        /// </summary>
        private void InitializeHelpMenu()
        {
			// The Help menu is always added, with Contents, Index, Search and custom help. A
			// Support submenu follows when configured, then a separator and About.
			mnuHelp				= new System.Windows.Forms.ToolStripMenuItem();
			mnuHelp.DropDown.SuspendLayout();
			mnuHelp.Name		= "mnuHelp";
			mnuHelp.Size		= new System.Drawing.Size(44, 20);
			mnuHelp.Text		= CenterpointResources.Strings.MenuNameHelp;
 
			menuItemHelpContents			= new System.Windows.Forms.ToolStripMenuItem();
			menuItemHelpContents.Name		= "menuItemHelpContents";
			menuItemHelpContents.Size		= new System.Drawing.Size(178, 22);
			menuItemHelpContents.Text		= CenterpointResources.Strings.MenuNameHelpContents;
			menuItemHelpContents.Click		+= new System.EventHandler(this.menuItemHelpContents_Click);
			mnuHelp.DropDownItems.Add(menuItemHelpContents);
			//  
			// menuItemHelpIndex
			//  
			menuItemHelpIndex				= new System.Windows.Forms.ToolStripMenuItem();
			menuItemHelpIndex.Name			= "menuItemHelpIndex";
			menuItemHelpIndex.Size			= new System.Drawing.Size(178, 22);
			menuItemHelpIndex.Text			= CenterpointResources.Strings.MenuNameHelpIndex;
			menuItemHelpIndex.Click			+= new System.EventHandler(this.menuItemHelpIndex_Click);
			mnuHelp.DropDownItems.Add(menuItemHelpIndex);
			//  
			// menuItemHelpSearch
			//  
			menuItemHelpSearch				= new System.Windows.Forms.ToolStripMenuItem();
			menuItemHelpSearch.Name			= "menuItemHelpSearch";
			menuItemHelpSearch.Size			= new System.Drawing.Size(178, 22);
			menuItemHelpSearch.Text			= CenterpointResources.Strings.MenuNameHelpSearch;
			menuItemHelpSearch.Click		+= new System.EventHandler(this.menuItemHelpSearch_Click);
			mnuHelp.DropDownItems.Add(menuItemHelpSearch);

			customHelpToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
			customHelpToolStripMenuItem.Name = "customHelpToolStripMenuItem";
			customHelpToolStripMenuItem.Size = new System.Drawing.Size(178, 22);
			customHelpToolStripMenuItem.Text = CenterpointResources.Strings.MenuNameHelpCustom;
			customHelpToolStripMenuItem.Click += new System.EventHandler(this.menuItemCustomHelp_Click);
			mnuHelp.DropDownItems.Add(customHelpToolStripMenuItem);

         // Send Files is the Support submenu's one item for every user. Receive Files is added
         // after it only for manufacturers.
         if (AppObject.AppConfig.ShowSupportHelpMenuItem)
         {
//
				// menuItemSupport
				//  
				menuItemSupport							= new System.Windows.Forms.ToolStripMenuItem();
				menuItemSupport.Name					= "menuItemSupport";
				menuItemSupport.Size					= new System.Drawing.Size(178, 22);
				menuItemSupport.Text					= CenterpointResources.Strings.MenuNameHelpSupport;
				//  
				// menuItemSendFiles
				//  
				menuItemSendFiles						= new System.Windows.Forms.ToolStripMenuItem();
				menuItemSendFiles.Name					= "menuItemSendFiles";
				menuItemSendFiles.Size					= new System.Drawing.Size(149, 22);
				menuItemSendFiles.Text					= CenterpointResources.Strings.MenuNameHelpSupportSendFiles;
				menuItemSendFiles.Click					+= new System.EventHandler(this.menuItemSendFiles_Click);
				menuItemSupport.DropDownItems.Add(menuItemSendFiles);

				if (fIsManufacturer)
				{
					menuItemReceiveFiles				= new System.Windows.Forms.ToolStripMenuItem();
					menuItemReceiveFiles.Name			= "menuItemReceiveFiles";
					menuItemReceiveFiles.Size			= new System.Drawing.Size(149, 22);
					menuItemReceiveFiles.Text			= CenterpointResources.Strings.MenuNameHelpSupportReceiveFiles;
					menuItemReceiveFiles.Click			+= new System.EventHandler(this.menuItemReceiveFiles_Click);
					menuItemSupport.DropDownItems.Add(menuItemReceiveFiles);
				}
				mnuHelp.DropDownItems.Add(menuItemSupport);
			}
			//  
			// sepHelpMenu1
			//  
			sepHelpMenu1							= new System.Windows.Forms.ToolStripSeparator();
			sepHelpMenu1.Name						= "sepHelpMenu1";
			sepHelpMenu1.Size						= new System.Drawing.Size(175, 22);
			mnuHelp.DropDownItems.Add(sepHelpMenu1);
			//  
			// menuItemAbout
			//  
			menuItemAbout							= new System.Windows.Forms.ToolStripMenuItem();
			menuItemAbout.Name						= "menuItemAbout";
			menuItemAbout.Size						= new System.Drawing.Size(178, 22);
			// About's text is filled with the configured application name.
			menuItemAbout.Text						= String.Format(CenterpointResources.Strings.MenuNameHelpAbout, AppObject.AppConfig.ApplicationName);
			menuItemAbout.Click						+= new System.EventHandler(this.menuItemAbout_Click);
			mnuHelp.DropDownItems.Add(menuItemAbout);
			  
			mainMenu1.Items.Add(mnuHelp);
		}

        /// <summary>
        /// Replaced with a new object on each login by LoginInitialization.
        /// </summary>
        private clsContacts ContactsObject { get; set; }
        #endregion

        /// <summary>
        /// Constructor - called by Shell to start Centerpoint, or by our code when a new instance is spawned..
        /// </summary>
        /// <param name="AppPath"></param>
        /// <param name="AppObject"></param>
        /// <param name="ProgrammingPoints"></param>
        /// <param name="ApplicationIcon"></param>
        /// <param name="SplashScreenLoginResult"></param>
        /// <param name="bColdStartHelper"></param>
        /// <param name="ProgrammingPointLogicTime"></param>
        public Form1(string AppPath, clsApplicationObject AppObject, AProgrammingPoints ProgrammingPoints, Icon ApplicationIcon, LoginState SplashScreenLoginResult, bool bColdStartHelper, DateTime retailLoginStartTime, TimeSpan ProgrammingPointLogicTime)
        {
            // Order matters here. The exception handlers are attached before anything else can
            // fail, and LoginInitialization runs only after AppObject and m_oProgrammingPoints are
            // stored and InitializeComponent has run, because it reads these.
            try
            {
               
                
                m_bIsColdStartHelper = bColdStartHelper;
                m_dtRetailLoginStartTime = retailLoginStartTime;
                m_oProgrammingPointLoginTime = ProgrammingPointLogicTime;
                //
                // Add Exception handlers
                //
                Application.ThreadException += new ThreadExceptionEventHandler(this.OnThreadException);
                // Application.ThreadException covers exceptions on the Windows Forms message loop.
                // This handler covers exceptions raised through the WPF dispatcher of the
                // constructing thread.
                System.Windows.Threading.Dispatcher.CurrentDispatcher.UnhandledException += new System.Windows.Threading.DispatcherUnhandledExceptionEventHandler(OnUnhandledWPFException);
                // Set the application folder path
                sAppPath = AppPath;
               
                // Store the application object
                this.AppObject = AppObject;

                // Set the programming points object
                m_oProgrammingPoints = ProgrammingPoints;

                //
                // Required for Windows Form Designer support
                //
                InitializeComponent();
               
                // Pressing F1 on the form opens HELP_FILE_NAME at the HELP_FILE_TOPIC topic.
                hpHelpProvider = new HelpProvider();
                this.HelpButton = true;
                hpHelpProvider.HelpNamespace = HELP_FILE_NAME;
                hpHelpProvider.SetHelpKeyword(this, HELP_FILE_TOPIC);
                hpHelpProvider.SetHelpNavigator(this, System.Windows.Forms.HelpNavigator.Topic);
                hpHelpProvider.SetShowHelp(this, true);

                Icon = ApplicationIcon;

                // Save the result of the splash screen user login
                m_sSplashScreenLoginResult = SplashScreenLoginResult;

                // Keeps the signed-in user's name, salt and hashed password in this form's fields.
                m_sUserName = AppObject.User.UserName;
                m_btSalt = AppObject.User.Salt;
                m_btHashedPassword = AppObject.User.HashedPassword;

                LoginInitialization(true);

                // The window comes up on top (Form1_Shown drops the flag again) only outside vendor
                // mode. In vendor mode it is shown and hidden on request by the vendor host.
                if (AppObject.VendorMode == false)
                {
                    TopMost = true;
                }

                // Hash logging happens only when both configuration switches are on and the
                // process runs in a Terminal Services session. It writes to TLogin.log in the
                // configured database directory.
                if (AppObject.AppConfig.EnableConfiguratorPreferencesHashcodeLogging && AppObject.AppConfig.UseSharedAppFolderForTerminalServices)
                {


                    // If in a terminal server session, datbase in the appconfig shared folder
                    if (ZALDETIA.CommonLibrary.TerminalServer.TerminalServer.IsTerminalSession())

                    {
                        try
                        {
                            string dir = AppObject.AppConfig.TerminalServerDatabaseDirectory;
                            LogUtility logUtil = new LogUtility(dir, "TLogin.log", false, 14);

                            string configuratorGlobalChanges = string.Empty;
                            string configuratorPreferences = string.Empty;
                            // Reads both preference strings from the database file in the same
                            // directory as the log.
                            clsDataAccessStatic.GetConfiguratorPreferencesGlobalChanges(dir + "\\Centerpoint.mdb", new Guid("201891C3-47B7-4B32-926F-68FA57E4834F"), out configuratorGlobalChanges,
                                out configuratorPreferences);

                            logUtil.PostMessage("After launch CenterPoint: HashCode for Configurator Global Changes is " + configuratorGlobalChanges.GetHashCode().ToString() + ", HashCode for Configurator Preferences is " + configuratorPreferences.GetHashCode().ToString());
                        }
                        catch { }
                    }
                }
            }
            catch (Exception lException)
            {
                try
                {
                    // Startup failures are written to Startup.log under sAppPath. A message
                    // starting with AutoloaderUpdateNeeded is logged as that marker alone, and any
                    // other exception is logged in full.
                    LogUtility logUtil = new LogUtility(sAppPath, "Startup.log", false);
                    if (
                        lException.Message.StartsWith(
                            "AutoloaderUpdateNeeded"))
                    {
                        logUtil.PostMessage("AutoloaderUpdateNeeded");
                    }
                    else
                    {
                        logUtil.PostMessage(lException);
                    }
                }
                catch { }
                // A bare throw rethrows with the original stack trace, so the code that created
                // the form still sees the startup failure.
                throw;
            }
		}

        /// <summary>
        /// Sets up what a signed-in user's session needs before the window loads: the open-quote list and the objects
        /// built on it (quote operations, contacts, quote verification, workflow, quote business logic), the menus for
        /// the user's security, the network/version/synchronization monitors and the thread manager. Runs from the
        /// constructor (IsFirstLogin true) and again after a log off and log in (false), once the previous session's
        /// thread manager and monitors have been stopped. Nothing starts here: Form1_Activated starts the work
        /// gathered in m_eCenterpointBackgroundThreadsOnActivation.
        /// </summary>
        private void LoginInitialization(bool IsFirstLogin)
        {
            if (IsFirstLogin)
            {
                // The application close time (performance data) is measured from the first login.
                m_dtAppStartTime = DateTime.Now;
            }

            // Read on every login because the user signed in after a log off may differ.
            fIsManufacturer = AppObject.User.Manufacturer;

            // A new open-quote dictionary per session. It must exist before QuoteBusinessLogic is
            // built, since that object keeps this same instance.
            m_oCQ = new Dictionary<Guid, CurrentQuote>();
            oSQO = new SimpleQuoteOperations(AppObject);
            ContactsObject = new clsContacts(m_oProgrammingPoints, AppObject);
            // The verification helper receives this form's own quote methods as delegates, so its
            // actions run through the form's logic.
            m_oQVH = new ZALDETIA.HelperClasses.QuoteVerificationHelper(DoCertify, Current_EngineerQuote, Current_OrderQuote_Foreground,
                AppObject.RemoteDataAccessSQL, AppObject, m_oProgrammingPoints, ImportQuote, LaunchQuote, Current_CloseQuote, Current_SaveQuote, IsQuoteOpen);
            m_oWorkflowHelper = new ZALDETIA.WorkflowProject.WorkflowHelper(LoadQuoteFromQuoteControlRequest, AppObject);
            // The quote control's workflow queue tab works through the same helper.
            m_oQuoteControl.WorkflowHelper = m_oWorkflowHelper;

            // The business logic shares m_oCQ, so it sees the quotes this form opens; its questions come back here.
            m_oQuoteBusinessLogic = new QuoteBusinessLogic(m_oCQ, AppObject, m_oProgrammingPoints);
            // A new QuoteBusinessLogic is made on every login, so these subscriptions do not pile
            // up on one object.
            m_oQuoteBusinessLogic.BeforeDoOrder += BeforeDoOrder;
            m_oQuoteBusinessLogic.CurrentUpdateToolbarButtons += Current_UpdateToolbarButtons;
            m_oQuoteBusinessLogic.ValidateAllRequiredProjectDataAnswered += m_oQuoteControl.ValidateAllRequiredProjectDataAnswered;
            m_oQuoteBusinessLogic.CheckForQuoteOutOfDatePK += CheckForQuoteOutOfDatePK;
            m_oQuoteBusinessLogic.PerformUpdateLineItems += PerformUpdateLineItems;
            m_oQuoteBusinessLogic.RefreshLines += m_oQuoteControl.RefreshLines;
            m_oQuoteBusinessLogic.FormUpdateTheWorld += Form_UpdateTheWorld;
            m_oQuoteBusinessLogic.ValidateSubmit += m_oQuoteControl.ValidateSubmit;
            m_oQuoteBusinessLogic.ShowOrderValidationError += ShowOrderValidationError;

            // The session's vendors (log off and close dispose them); the tools menu lists them.
            SetVendorList(AppObject);
            BuildMenus(IsFirstLogin);

            // The monitors are made again for each session (logging off stops them); their notices reach this form
            // through the application object's events, which are wired once.
            if (IsFirstLogin)
            {
                // Attaching these again after a later login would run each handler twice per
                // notice.
                AppObject.NetworkStatusChanged += AppObject_NetworkStatusChanged;
                AppObject.NewCatalogVersionFound += AppObject_NewCatalogVersion;
                AppObject.NewApplicationVersionFound += AppObject_NewApplicationVersion;
            }
            // These four flags are always set. Example: a manufacturer user with
            // UseCatalogVersionUpdate on and PreloadQuoteControls off adds only
            // CatalogVersionMonitor, plus whatever CreateAllThreads returns.
            CenterpointBackgroundThreads eThreads = CenterpointBackgroundThreads.NetworkMonitor | CenterpointBackgroundThreads.ApplicationVersionMonitor
                | CenterpointBackgroundThreads.ApplicationTraining | CenterpointBackgroundThreads.LogTerminalSessionInfo;
            // The monitors are only created here. StartBackgroundThreadsInBackground starts each
            // one whose flag is in the set.
            AppObject.CreateNetworkMonitor();
            AppObject.CreateApplicationMonitor();
            if (AppObject.AppConfig.UseCatalogVersionUpdate)
            {
                AppObject.CreateCatalogMonitor();
                eThreads |= CenterpointBackgroundThreads.CatalogVersionMonitor;
            }
            if (!fIsManufacturer)
            {
                // Only a user working on the local database synchronizes it.
                AppObject.CreateLocalSynchronizationMonitor();
                eThreads |= CenterpointBackgroundThreads.LocalSynchronizationMonitor;
            }
            if (AppObject.AppConfig.PreloadQuoteControls)
            {
                eThreads |= CenterpointBackgroundThreads.DisplayQuote;
            }

            // The thread manager passes its threads' events on as its own, so the handlers are attached before the
            // threads are made.
            InitThreadDelegates();
            th.RecieveMessage += MessageProcessed;
            th.RecieveCertifiedMessage += MessageCertify;
            th.RecieveOrderAckMessage += MessageOrder;
            th.MessageCount += MessageCount;
            th.SetMessageBatchMode += SetMessageBatchMode;
            th.FinishProjectFolderUpdate += FinishProjectFolderUpdate;
            th.ContactsChanged += RefreshContactsControl;
            th.DownloadQuote += DownloadQuote;
            th.RetrieveDownloadProgressCallback += RetrieveDownloadProgressCallback;
            th.UpdateArchiveRestoreError += UpdateErrorMessageForArchivedQuote;
            // Initialize runs before CreateAllThreads. The flags CreateAllThreads returns are ORed
            // in, so the later start pass also covers the manager's threads.
            th.Initialize();
            eThreads |= th.CreateAllThreads();
            // Marks that this session now has a thread manager with its handlers attached.
            m_bHasThreadManager = true;

            // Only recorded here; nothing in this method starts the work.
            m_eCenterpointBackgroundThreadsOnActivation = eThreads;
        }

		#region Size and Location constants
      /// <summary>
      /// Fallback size of 600 by 600 pixels, at 10,10 from the top left.
      /// </summary>
      private Size DefaultFormSize = new Size(600, 600);
      private Point DefaultFormLocation = new Point(10, 10);
		#endregion
      
      #region Vendor Logic
      private List<QuoteDownload> m_oDownloadQuoteShells = new List<QuoteDownload>();

	   /// <summary>
	   /// Waits one second at most, once, if the form has not finished loading, then continues
	   /// either way. BeginInvoke queues NewItemVendorLogic on the UI thread and returns without
	   /// waiting for the quote to be created.
	   /// </summary>
	   private void VendorRemoteHost_CreateNewQuote(QuoteInputData InputData)
	   {
            //Signify that a Remote Vendor function is running..
            AppObject.RunningRemoteVendorFunction = true;

            //May need to wait until the form is fully loaded..
            if (m_bLoaded == false)
            {
                Thread.Sleep(1000);
            }

            //Just call the regular New Quote logic.. The flag indicating a remote execution should have been set..
            CreateQuoteDelegate TmpFunct = new CreateQuoteDelegate(NewItemVendorLogic);
            // BeginInvoke needs the form's window handle to exist, or it throws
            // InvalidOperationException.
            BeginInvoke(TmpFunct, new Object[] { InputData });
	   }

        /// <summary>
        /// The flag is set before Close is queued, so it is already true when the closing code runs
        /// on the UI thread.
        /// </summary>
        private void VendorRemoteHost_ShutdownApplication()
        {
            //Signal that we are shutting down vendor..
            m_bShuttingDownVendor = true;

            //User Invokes, because this comes from a separate thread..
            NoParmDelegate Call = new NoParmDelegate(this.Close);
            BeginInvoke(Call);
        }

        
        /// <summary>
        /// Returns false for null input or a quote that VendorQuoteExists does not find. True means
        /// the edit was queued on the UI thread, not that it succeeded.
        /// </summary>
        private bool VendorRemoteHost_EditQuote(QuoteInputData InputData)
        {
            //Exit early if we have null input..
            if (InputData == null)
            {
                return false;
            }

            //Signify that the remote vendory function is running, so save shouldn't prompt for a filename..
            AppObject.RunningRemoteVendorFunction = true;

            //May need to wait until the form is fully loaded..
            if (m_bLoaded == false)
            {
                Thread.Sleep(1000);
            }

            //Perform Early Quote Existence check..
            if (VendorQuoteExists(InputData.QuoteID, false) == false)
            {
                return false;
            }


            //Just call the regular EditItem logic.. The flag indicating a remote execution should have been set..
            EditLineDelegate EditFunct = new EditLineDelegate(EditItemVendorLogic);
            BeginInvoke(EditFunct, new Object[] { InputData });

            //Return true to signify that we have started a new thread to edit quote..
            return true;
        }

        /// <summary>
        /// The events are static on VendorRemoteHost while m_oVendorHost is an instance. Handlers
        /// are attached before Initalize so requests arriving right after it find them. Calling
        /// this twice would attach each handler twice.
        /// </summary>
        private void CreateVendorHostObject()
        {
            m_oVendorHost = new VendorRemoteHost(AppObject, m_sSplashScreenLoginResult, m_oProgrammingPoints);

            VendorRemoteHost.ShutdownApplication += new VendorRemoteHost.OnShutDownApplication(VendorRemoteHost_ShutdownApplication);
            VendorRemoteHost.CreateNewQuote += new VendorRemoteHost.OnCreateNewQuote(VendorRemoteHost_CreateNewQuote);
            VendorRemoteHost.EditQuote += new VendorRemoteHost.OnEditQuote(VendorRemoteHost_EditQuote);
            VendorRemoteHost.QuoteAction += new VendorRemoteHost.OnQuoteAction(VendorRemoteHost_QuoteAction);
            VendorRemoteHost.GetSecurity += new VendorRemoteHost.OnGetVendorSecurity(VendorRemoteHost_GetSecurity);

            m_oVendorHost.Initalize();
        }

        
      /// <summary>
      /// Checks the quote, optionally shows the window, queues the action on the UI thread and
      /// returns true once queued. Example: CertifyQuote with SuppressUI false queues ShowMe, then
      /// Current_CertifyQuote, and the UI thread runs them in that order.
      /// </summary>
      private bool VendorRemoteHost_QuoteAction(QuoteInputData qid, QuoteActions action, bool SuppressUI)
      {
         //Signify that a Remote Vendor function is running..
         AppObject.RunningRemoteVendorFunction = true;

        // Both values are copied before the checks, so the switch uses the same IDs that were
        // checked.
        Guid QuoteID = qid.QuoteID;
         int iPONumber = qid.PONumber;

            //May need to wait until the form is fully loaded..
            if (m_bLoaded == false)
            {
                Thread.Sleep(1000);
            }

         //Perform Early Quote Existence check for all quote actions except copying lines across quotes and template actions..
            if (action != QuoteActions.CopyLineAcrossQuotes && action != QuoteActions.LineAddedToQuote
                && VendorQuoteExists(QuoteID, SuppressUI) == false)
            {
               return false;
            }

         //When copying lines across quotes, check that the origin quote exists..
            if (action == QuoteActions.CopyLineAcrossQuotes
                && VendorQuoteExists(qid.OriginQuoteID, SuppressUI) == false)
            {
               return false;
            }

         //If we are supposed to show the form, make it visible..
            if (SuppressUI == false)
            {
                NoParmDelegate tmpShow = new NoParmDelegate(this.ShowMe);
                BeginInvoke(tmpShow);
            }

            //Set up the function to run..
            switch (action)
            {
                case QuoteActions.CertifyQuote:
                    GuidDelegateReturnBool CertifyFunct = new GuidDelegateReturnBool(Current_CertifyQuote);
                    BeginInvoke(CertifyFunct, new Object[] { QuoteID });
                    break;

                case QuoteActions.OrderQuote:
                    GuidDelegateReturnBool OrderFunct = new GuidDelegateReturnBool(Current_OrderQuote_Foreground);
                    BeginInvoke(OrderFunct, new Object[] { QuoteID });
                    break;
                    
                case QuoteActions.BookQuote:
                    GuidDelegate BookFunct = new GuidDelegate(Current_BookQuote);
                    BeginInvoke(BookFunct, new Object[] { QuoteID });
                    break;

                case QuoteActions.ContractQuote:
                    GuidDelegate ContractFunct = new GuidDelegate(Current_ContractQuote);
                    BeginInvoke(ContractFunct, new Object[] { QuoteID });
                    break;

                case QuoteActions.EngineerQuote:
                    GuidDelegateReturnBool EngineerFunct = new GuidDelegateReturnBool(Current_EngineerQuote);
                    BeginInvoke(EngineerFunct, new Object[] { QuoteID });
                    break;

                case QuoteActions.LastTouchQuote:
                    GuidDelegate LTFunct = new GuidDelegate(Current_LTQuote);
                    BeginInvoke(LTFunct, new Object[] { QuoteID });
                    break;

                case QuoteActions.CopyQuote:
                    CopyQuoteDelegate CopyFunct = new CopyQuoteDelegate(OnCopyQuote);
                    // The copy options travel with the request, so the vendor decides what is
                    // copied.
                    BeginInvoke(CopyFunct, new Object[] { QuoteID, qid.QuoteCopyOptions });
                    break;

                case QuoteActions.ReloadQuote:
                    // Reload uses the load path that shows no UI.
                    GuidDelegateReturnBool ReloadFunct = new GuidDelegateReturnBool(LoadQuoteNoUI);
                    BeginInvoke(ReloadFunct, new Object[] { QuoteID });
                    break;

                case QuoteActions.ImportIntoQuote:
                    GuidBoolDelegateReturnBool ImportFunct = new GuidBoolDelegateReturnBool(ImportQuote);
                    // ImportQuote receives the quote ID and true.
                    BeginInvoke(ImportFunct, new Object[] { QuoteID, true });
                    break;

                case QuoteActions.POChange:
                    UpdatePODelegate UpdatePOChangeFunct = new UpdatePODelegate(UpdateVendorPONumber);
                    // The PO number was read from the request at the top of this method.
                    BeginInvoke(UpdatePOChangeFunct, new Object[] { QuoteID, iPONumber });
                    break;

                case QuoteActions.CopyLineAcrossQuotes:
                    CopyLineAcrossQuotesDelegate CopyLineFunct = new CopyLineAcrossQuotesDelegate(CopyLineAcrossQuoteLogic);
                    // Arguments go in the order origin quote, destination quote, copy options.
                    BeginInvoke(CopyLineFunct, new Object[] { qid.OriginQuoteID, qid.QuoteID, qid.QuoteCopyOptions});
                    break;

                case QuoteActions.LineAddedToQuote:
                    TemplateChangesDelegate TemplateChangesAdd = new TemplateChangesDelegate(TemplateChangesLogic);
                    // Passes the destination quote with the templates to copy and their quantity
                    // changes.
                    BeginInvoke(TemplateChangesAdd, new Object[] { qid.QuoteID, qid.TemplatesToCopy, qid.TemplateQuantityChanges });
                    break;

                case QuoteActions.SaveQuote:
                    GuidBoolDelegateReturnBool SaveFunct = new GuidBoolDelegateReturnBool(SaveVendorQuote);
                    // SaveVendorQuote receives the quote ID and true. RunningRemoteVendorFunction
                    // was set above.
                    BeginInvoke(SaveFunct, new Object[] { QuoteID, true });
                    break;
            }

            // True means only that the request passed its checks and was queued.
            return true;
        }
        #endregion
    }
}
