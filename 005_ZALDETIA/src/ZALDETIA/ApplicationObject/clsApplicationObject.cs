namespace ZALDETIA.ApplicationObject
{
	using System;
	using System.IO;
	using System.Xml;
	using System.Text;
	using System.Globalization;
	using System.Collections;
	using System.Collections.Generic;
	using System.Threading;
	using System.Windows.Forms;
	using System.Data.SqlTypes;
	using WeltaRia;
	using ZALDETIA.CommonLibrary.Quotation;
	using ZALDETIA.CommonLibrary.DealerVendor;
	using ZALDETIA.LocalDataAccess;
	using ZALDETIA.IDataAccess;
	using ZALDETIA.RemoteDataAccess;
	using ZALDETIA.User;
	using ZALDETIA.CommonLibrary;
	using ZALDETIA.CommonLibrary.Brands;
	using ZALDETIA.CommonLibrary.NameValue;
	using ZALDETIA.CommonLibrary.PerformanceData;
	using PerformanceData = ZALDETIA.CommonLibrary.PerformanceData;
	using ZALDETIA.ApplicationConfiguration;
	using WeltaRia.Log;
	using WeltaRia.DaltaRix;
	using ZALDETIA.CommonLibrary.Constants;
	using WeltaRia.WebCommon;
	using ZALDETIA.CommonLibrary.ABTesting;
    using System.Reflection;
    using System.Linq;

	public class clsApplicationObject : IAddPerformanceData
	{
		private clsApplicationConfiguration oAC;	//app config data
		private clsDataAccess oLD;					//local data
		private IDataAccess oDataAccess;			//protected counterpart, one we'll use for almost all operations due to remoting
		private clsUser oUO;						//user object
		private IRemoteDataAccess oRDA;				//old style remote data access
		private ARemoteDataAccessSQL oRDASQL;		//new style remote data access
		private System.Guid m_gVersionIDNoAppDomain;
		private bool m_bRunningFromTestHarness;
		private DateTime m_dtStartTime;
		private DateTime m_dtUserLastLoggedIn;
		private DateTime m_dtLastLoggedTimeStamp;
		private IPKTestDataAccess m_oPKTestDataAccess;
		private int m_iRemoteSQLServerID = -1;
		private clsDataAccess m_oThreadDataAccess; //component specific data access, only used for threads to avoid conflicts with the main memory DataAccess
		private string m_oThreadLocker = "locker";
		private WeltaRia.Log.LogUtility	m_oLogUtility;
		private LogUtilityXml m_oErrorLog;
        private string m_sAppPath;
        private bool m_bRootPKPathSet;
        private string m_sRootPKPath;
		private bool m_bVendorMode;
        private string m_sVendorModePortFile;
        private bool m_bRunningRemoteVendorFunction;
		private object m_oLogLocker = new object();
		private object m_oPerformanceDataLock = new object();
		private bool m_bQuoteSaveSecondPass;
		private bool m_bQuoteReOpen;
		private static string CacheLock = "locker";
		private static ConfiguratorPKCacheList m_alConfiguratorPKCache;
		private ConfiguratorLatestVersionList m_alConfiguratorLatestVersions;
		private SpecialOrderStatusList m_oSpecialOrderStatuses;
		private NetworkMonitorThread m_oMonitorThread;
		private NewApplicationVersionThread m_oApplicationVersionThread;
		private LocalSynchronizationThread m_oLocalSynchronizationThread;      //Remote to Local Syncronization
		private NewCatalogVersionThread m_oCatalogVersionThread;
		private LocalSynchronizationThreadOptions m_oLocalSyncThreadOptions;
		private string m_sLocalEncryptionKey;
		private Object m_oStartPagePostData;
		//this is to save calls to public bool UseCustomerListPriceCodes( System.Guid ClientID )
		Dictionary<System.Guid, bool> oUseCustomerListPriceForUser;
        Dictionary<System.Guid, List<VersionFilterRule>> m_oCurrentBrandVersionFilterRules;
        Dictionary<System.Guid, List<VersionFilterRule>> m_oCurrentCentralizedProductFilterVersionRules;

		private PerformanceData.ParadigmPerformanceData m_oPerformanceData;
		private PerformanceData.ConfiguratorPerformanceData m_oConfiguratorPerformanceData = null;
		private System.Guid m_gParadigmGuid;
		private CultureInfo[] m_alInstalledCultures;
		private ProjectConfigQuestionList m_lProjectQuestions;
		private PreferenceGroupsCache m_oCachedPreferenceGroup = new PreferenceGroupsCache();

		public DealerVendorDefinitionList VendorDefinitionList;

        public clsApplicationObject(bool skipInitialization)
            : this(new ApplicationObjectCreationParams { SkipInitialization = skipInitialization })
        {
        }

		public clsApplicationObject(clsApplicationConfiguration appconfig)
            : this ( appconfig,
			// create the default clsUser for this ApplicationObject
			new clsUser( (QuoteTabs)appconfig.DefaultTabToDisplay,
			appconfig.AlwaysUseConfigDefaultTab,
			appconfig.LineItemControlView,
			appconfig.ShowChildLineItemsOnLineItemControl,
			appconfig.ImageToolTipSizeForLineItemControl)) { }

		public clsApplicationObject(clsApplicationConfiguration appconfig, clsUser userObject) : this(new ApplicationObjectCreationParams
		{
			AppConfig = appconfig,
			User = userObject
		})
        {}

        public clsApplicationObject() : this(new clsApplicationConfiguration()){}
        
		public clsApplicationObject(string AppPath, bool InitLocalDataAccess) : this(new ApplicationObjectCreationParams
        {
			AppPath = AppPath,
            SkipLocalDataAccessInitialization = !InitLocalDataAccess
        }){}

		public clsApplicationObject(string AppPath) : this(AppPath, true)
        {}

		public clsApplicationObject(ApplicationObjectCreationParams parameters)
		{
			this.SkipLocalDataAccessInitialization = parameters.SkipLocalDataAccessInitialization;
			if (!parameters.SkipInitialization)
			{
				this.Initialize(parameters);
			}
		}

		private void Initialize(ApplicationObjectCreationParams parameters)
		{
			//initialize the SettingsFile
			this.oAC = parameters.AppConfig ?? new clsApplicationConfiguration(parameters.AppPath);
			m_sAppPath = parameters.AppPath;
			// With no path given, the folder of this assembly is used.
			if(string.IsNullOrEmpty(m_sAppPath))
			{
				m_sAppPath = typeof(clsApplicationObject).Assembly.Location;
				m_sAppPath = System.IO.Path.GetDirectoryName(m_sAppPath); //strip off the file name
			}
            m_bRootPKPathSet = false;
            m_sRootPKPath = string.Empty;

			//set the right username and prefgroupid
			this.oUO = parameters.User ?? new clsUser((QuoteTabs)this.oAC.DefaultTabToDisplay, 
				this.oAC.AlwaysUseConfigDefaultTab,
				this.oAC.LineItemControlView,
				this.oAC.ShowChildLineItemsOnLineItemControl,
				this.oAC.ImageToolTipSizeForLineItemControl);

			//initialize the RemoteDataAccess component
			this.oRDA = new ZALDETIA.RemoteDataAccess.RemoteDataAccess(this.oAC, this.oUO);

			//initialize the LocalDataAccess component - moved before the RDA's initialization because, the local datastore as a potential database as well.
			if(!parameters.SkipLocalDataAccessInitialization)
			{
				this.oLD = this.CreateLocalDataAccess();
			}

			//don't crash if the LDA is never initialized, doesn't have anything to hook up to!
			if(this.oLD != null)
			{
				// The local store asks this object for network status; Dispose unhooks it again.
				oLD.IsNetworkAvailable += new OnCheckNetworkIsAvailable(this.CheckNetworkIsAvailable);
			}

			//save the current directory to see if it changes after we create the prefs object.  This is the quick fix to have the
			//apppath be the default directory in vendor mode.
			string sPrefsDirectory = ZALDETIA.ApplicationPrefs.ApplicationPrefs.PreferencesDirectory;

			//Now tell the preferences object where it lives, it can load the local copy, remote copy and the blended copy if necessary
			//if the user has passed up a db directory, and we are on a terminal server set the pref directory to the db directory
			//else use the apppath var
			string sDir = this.oAC.UseSharedAppFolderForTerminalServices && ZALDETIA.CommonLibrary.TerminalServer.TerminalServer.IsTerminalSession() ? this.oAC.TerminalServerDatabaseDirectory : m_sAppPath;

			// A trailing backslash is ensured so callers can append file names directly.
			ZALDETIA.ApplicationPrefs.ApplicationPrefs.PreferencesDirectory = sDir.EndsWith("\\") ? sDir : sDir + @"\";
			if (!parameters.FromWebService)
			{
				// Web-service sessions skip the preferences reload.
				this.User.ApplicationPreferences.ReloadPreferencesIfNeeded(sPrefsDirectory);
			}

			//initialize variables				
			this.m_bRunningFromTestHarness = false;
			this.m_dtStartTime = System.DateTime.Now;
			this.m_bQuoteSaveSecondPass = false;
			this.m_bQuoteReOpen = false;

			this.InitializeSpecialOrderStatuses();
			
			oUseCustomerListPriceForUser = new Dictionary<System.Guid, bool>();

			m_oPerformanceData = new PerformanceData.ParadigmPerformanceData();
			m_oConfiguratorPerformanceData = new PerformanceData.ConfiguratorPerformanceData();
			m_gParadigmGuid = System.Guid.Empty;

			this.m_oCurrentBrandVersionFilterRules = new Dictionary<System.Guid, List<VersionFilterRule>>();
			this.m_oCurrentCentralizedProductFilterVersionRules = new Dictionary<System.Guid, List<VersionFilterRule>>();
			
			CalnoVioApi = new CalnoVioApi();
			CalnoVioApi.Initialize(this.oAC.CalnoVioApiPath, oUO);
		}

		/// <summary> Handles setting up local syncing queue for various synched items
		/// </summary>
		public void InitializeLocalSyncThreadOptions(LocalSynchronizationThreadOptions LocalSynchronizationThreadOptions)
		{
			this.m_oLocalSyncThreadOptions = LocalSynchronizationThreadOptions;
		}

		/// <summary>Whether the local data access was left uncreated at start (a terminal session on the shared application folder).</summary>
		public bool SkipLocalDataAccessInitialization { get; private set; }

		public void InitializeAfterTerminalServicesStartup()
		{
			this.LocalDataAccess = this.CreateLocalDataAccess();
			this.InitializeSpecialOrderStatuses();
		}

		public string CustomerIntegrationSessionID { get; set; }

		public string CustomerIntegrationSSOToken { get; set; }

		public string CustomerIntegrationStoreNumber { get; set; }
		
		public string CustomerIntegrationStoreName { get; set; }

        public bool IsQuoteMissingPK(clsQuotation quote)
        {
            bool missingPK = false;
            foreach (clsLineItemMaster liMaster in quote.LineItemMasters)
            {
                if (!liMaster.IsDealerVendorLine)
                {
                    List<int> iBrandList = new List<int>();
                    iBrandList.Add(liMaster.BrandID);
                    if (this.LocalDataAccess.ConfiguratorExists(liMaster.ConfiguratorID))
                    {
                        if (!this.LocalDataAccess.CheckForPKVersion(liMaster.ConfiguratorID, 
                                                                    liMaster.ProductKnowledgeVer, 
                                                                    false, 
                                                                    false, 
                                                                    iBrandList))
                        {
                            missingPK = true;
                            break;
                        }
                    }
                }
            }
            return missingPK;
        }

		#region Remote Data Access SQL Methods

		/// <summary>
		/// Creates the remote data access SQL module for the current session.  This should be called immediately after the user has logged in.
		/// Pops a message box if the remoting module could not be created for any reason, and sets up to use a direct SQL connection.
		/// </summary>
		/// <param name="loggingAction">Action to perform when something is written to the log from the data access module.</param>
		public void CreateRemoteDataAccessSQL(Action<DataAccessLoggingMessage> loggingAction = null)
		{
			CreateRemoteDataAccessSQL(false, loggingAction);
		}

		/// <summary>
		/// Creates the remote data access SQL module for the current session.  This should be called immediately after the user has logged in.
		/// Pops a message box if the remoting module could not be created for any reason, and sets up to use a direct SQL connection.
		/// </summary>
		/// <param name="neverUseRemoting">whether to use the direct connection method, or to use remoting if both are available</param>
		public void CreateRemoteDataAccessSQL(bool neverUseRemoting)
		{
			CreateRemoteDataAccessSQL(neverUseRemoting, true, false, null);
		}

		/// <summary>
		/// Creates the remote data access SQL module for a login made without a screen (the launcher's sync of the internal users):
		/// with actOnLoginWebservice a remote connection that can't be made throws instead of popping up a message.
		/// </summary>
		public void CreateRemoteDataAccessSQL(bool actOnLoginWebservice, clsUser authenticationUser = null)
		{
			CreateRemoteDataAccessSQL(false, !actOnLoginWebservice, actOnLoginWebservice, authenticationUser);
		}

		/// <summary>
		/// Creates the remote data access SQL module for the current session.  This should be called immediately after the user has logged in.
		/// Pops a message box if the remoting module could not be created for any reason, and sets up to use a direct SQL connection.
		/// </summary>
		/// <param name="neverUseRemoting">whether to use the direct connection method, or to use remoting if both are available</param>
		/// <param name="loggingAction">Action to perform when something is written to the log from the data access module.</param>
		public void CreateRemoteDataAccessSQL(bool neverUseRemoting, Action<DataAccessLoggingMessage> loggingAction)
		{
			CreateRemoteDataAccessSQL(neverUseRemoting, true, false, null, loggingAction);
		}

		/// <summary>
		/// Creates the remote data access SQL module for the current session.  This should be called immediately after the user has logged in.
		/// Pops a message box if the remoting module could not be created for any reason, and sets up to use a direct SQL connection.
		/// </summary>
		/// <param name="neverUseRemoting">whether to use the direct connection method, or to use remoting if both are available</param>
		/// <param name="popUpRemotingErrors">whether to pop up a message box if the remote connection cannot be made</param>
        /// <param name="throwRemotingErrors"> whether to throw an exception if the remote connection cannot be made, useful for keeping client apps from auto-resetting to a direct connection
        /// set this to true to be handled with a try-catch block</param>
        /// <param name="AuthenticationUser"> If this connection is for an unauthenticated FENMERO call then
        /// the overriden authentication user should be passed in from the client.  rarely used, generally accpet the default of null</param>
        /// <param name="loggingAction">Action to perform when something is written to the log from the data access module.</param>
        public void CreateRemoteDataAccessSQL( bool neverUseRemoting, bool popUpRemotingErrors, bool throwRemotingErrors, clsUser AuthenticationUser, Action<DataAccessLoggingMessage> loggingAction = null)
		{
			//what db server will we use for this session?
			FENMERORemotingConfiguration activeConfig = this.AppConfig.FENMERORemotingConfiguration.GetActiveConfig(this.User.RemoteSQLServerID);
            // A disabled config is treated like no config, so the direct connection is used.
            if (activeConfig != null && !activeConfig.Enabled)
            {
                activeConfig = null;
            }

            if (neverUseRemoting)
            {
                oRDASQL = this.CreateRDASQLModule(loggingAction);
                activeConfig = null;
            }
            else if (this.AppConfig.FENMERORemotingConfiguration.ConfigurationErrorMessage != null && this.AppConfig.FENMERORemotingConfiguration.ConfigurationErrorMessage.Length > 0)
            {
                if (popUpRemotingErrors)
                {
                    ZALDETIABox.Show(this.AppConfig.FENMERORemotingConfiguration.ConfigurationErrorMessage, ApplicationObjectResources.Strings.ERROR);
                }
                if (throwRemotingErrors)
                {
                    throw new ApplicationException(this.AppConfig.FENMERORemotingConfiguration.ConfigurationErrorMessage);
                }
                oRDASQL = CreateRDASQLModule(loggingAction);
                activeConfig = null;
            }
            else if (activeConfig == null)
            {
                //no FENMERO config or not available at this time; call the FENMERO
				oRDASQL = this.CreateRDASQLModule(loggingAction);
			}
            else if (m_iRemoteSQLServerID > 0 && activeConfig.ServerID != m_iRemoteSQLServerID)
            {
                if (popUpRemotingErrors)
                {
                    ZALDETIABox.Show(ApplicationObjectResources.Strings.YouCannotConnectToTwoDifferentServersInTheSameSessionYouMustReStartTheApplicationInOrderToUseRemotingAgianTheApplicationWillTryToConnectViaDirectSQLConnection, ApplicationObjectResources.Strings.ConnectionError);
                }
                if (throwRemotingErrors)
                {
                    throw new System.ApplicationException("You cannot connect to two different servers in the same session.");
                }
                oRDASQL = this.CreateRDASQLModule(loggingAction);
                activeConfig = null;
			}
			else
			{
				try
				{
					//try and use the FENMERO
					oRDASQL = this.CreateRDARemoteModule(AuthenticationUser, activeConfig, loggingAction);

					//store this serverid value so if the user switches servers that are defined in multiple FENMERO configurations
					//we keep connected to the same server (i.e. server 5 may be defined in both the report settings FENMERO access
					//settings and in the order submit settings.  The Remoting module can handle one connection for both
					//without a problem, so don't reinitialize for each).
                    m_iRemoteSQLServerID = activeConfig.ServerID;
				}
				catch (System.Net.Sockets.SocketException ex)
				{
					// Only a refused connection falls back to direct SQL. Any other socket error
					// is rethrown as a general exception.
					if (ex.SocketErrorCode == System.Net.Sockets.SocketError.ConnectionRefused)
					{
                        if (popUpRemotingErrors)
                        {
                            ZALDETIABox.Show(ApplicationObjectResources.Strings.TheServerHasRefusedTheRemoteConnectionContactAnAdministratorToHaveThisResolvedTheApplicationWillUseADirectSQLConnectionForDatabaseAccessTheApplicationMayRunSlowerUntilThisErrorIsCorrected, ApplicationObjectResources.Strings.ConnectionError);
                        }
                        if (throwRemotingErrors)
                        {
                            throw new ApplicationException("The server has refused the remote connection. Verify your remoting settings.", ex);
                        }
						oRDASQL = this.CreateRDASQLModule(loggingAction);
                        activeConfig = null;
					}
					else
					{
						throw new Exception("Unable to connect to the remote server; verify your remoting settings", ex);
					}
				}
			}
            // The data access used everywhere, and PK testing, both switch to the module chosen
            // here. The active config stays null whenever a direct connection was used.
            this.ActiveRemotingConfig = activeConfig;
            this.DataAccess = oRDASQL;
			this.PKTestDataAccess = oRDASQL;
			// Without a local store, special order statuses can only come from SQL, so they are
			// loaded once this module exists.
			if (this.oLD == null)
			{
				this.InitializeSpecialOrderStatuses();
			}
		}

		public void CreateRemoteUnitConfigurationDataAccess(bool neverUseRemoting)
		{
			IUnitConfigurationDataAccess unitConfigurationDataAccess;
			//what db server will we use for this session?

			if (!neverUseRemoting && ActiveRemotingConfig != null)
			{
				unitConfigurationDataAccess = new FENMERO.UnitConfigurationDataAccess.RemotedUnitConfigurationDataAccess(ActiveRemotingConfig,
					new RemotedUnitConfigurationDataAccessConfiguration(this.AppConfig.SQLServerConnectionString, this.AppConfig.EnablePOFunctionality));
			}
			else
			{
				unitConfigurationDataAccess = new FENMERO.UnitConfigurationDataAccess.RemoteUnitConfigurationDataAccess(AppConfig.GetUnitConfigurationBlobStorageOnDemandConfiguration());
			}

			clsLineItemMaster.UnitConfigurationDataAccess = unitConfigurationDataAccess;
		}

		/// <summary>
		/// Changes the current user identity, and fills in the user information.  This needs to be called after FillUser has been called,
		/// to initialize the basic user fields and to authenticate the user
		/// NOTE: clientId is an optional parameter.  If the UserId is for an External Management User, clientId will be used in the db query if specified. 
		/// If it is not specified, when the UserId is for an External Management User, the 1st client that the External Management User is associated with will be used.
		/// So if the UserId is for an External Management User, the clientId argument should be supplied.
		/// </summary>
		/// <param name="userId">The primary key for the new user</param>
		public void FillUserFromSqlServer(System.Guid userId, System.Guid? clientId)
		{
			this.User.UserID = userId;

			if (this.LocalDataAccess != null)
			{
				this.LocalDataAccess.UserID = userId;
			}

			if (this.ThreadDataAccess != null)
			{
				this.ThreadDataAccess.UserID = userId;
			}

			if (this.RemoteDataAccessSQL != null)
			{
				this.RemoteDataAccessSQL.UserID = userId;
			}

			// A remoted module cannot fill the user itself, so a temporary direct connection does
			// it and is disposed right after.
			RemoteDataAccessSQL.RemoteDataAccessSQL directRDA = this.RemoteDataAccessSQL as RemoteDataAccessSQL.RemoteDataAccessSQL;
			if (directRDA != null)
			{
				directRDA.FillUserAndSecurity(this.User, clientId);
			}
			else
			{
				using (RemoteDataAccessSQL.RemoteDataAccessSQL directDataAccess = new ZALDETIA.RemoteDataAccessSQL.RemoteDataAccessSQL())
				{
					directDataAccess.UserID = userId;
					directDataAccess.Initialize(null, AppConfig, null);
					directDataAccess.FillUserAndSecurity(this.User, clientId);
				}
			}
		}

		#endregion

		/// <summary>This is to create and have access to the ThreadDataAccess for the different threads running in the ApplicationObject.</summary>
		public void CreateThreadLocalDataAccess()
		{
			clsDataAccess oDataAccess = this.CreateLocalDataAccess();
			oDataAccess.UpdateQuoteCacheOptions(this.User.CacheOptions);

			// Lock IDs are cleared before the new thread store is set, so the old thread store's
			// locks are cleared and the new one is not touched.
			this.ClearProcessingLockID();
			this.ThreadDataAccess = oDataAccess;
		}

		/// <summary>
		/// obtains a new processing lock ID for LDA and ThreadDataAccess
		/// </summary>
		public Guid ObtainProcessingLockID()
		{
			// The lock ID is shared by the main local store and the thread store, so work on
			// either is blocked.
			return clsDataAccess.ObtainProcessingLockID(this.oLD, m_oThreadDataAccess);
		}

		/// <summary>
		/// removes processing lock ID from both ThreadDataAccess and LocalDataAccess
		/// </summary>
		public void RemoveProcessingLockID(Guid LockID)
		{
			clsDataAccess.RemoveProcessingLockID(LockID, this.oLD, m_oThreadDataAccess);
		}

		public void ClearProcessingLockID()
		{
			if (this.oLD != null)
			{
				this.oLD.ClearProcessingLockID();
			}
			
			if (this.m_oThreadDataAccess != null)
			{
				this.m_oThreadDataAccess.ClearProcessingLockID();
			}
		}

		#region Properties

		public clsDataAccess ThreadDataAccess
		{
			get { return this.m_oThreadDataAccess; }
			set { this.m_oThreadDataAccess = value; }
		}

		public static ConfiguratorPKCacheList ConfiguratorPKCaches
		{
			get
			{
				// The cache is static and shared by every instance; only the reference swap is
				// guarded, not use of the list.
				lock (ApplicationObject.clsApplicationObject.CacheLock)
				{
					return m_alConfiguratorPKCache;
				}
			}
			set
			{
				lock (CacheLock)
				{
					m_alConfiguratorPKCache = value;
				}
			}
		}

		public bool QuoteSaveSecondPass
		{
			get { return this.m_bQuoteSaveSecondPass; }
			set { this.m_bQuoteSaveSecondPass = value; }
		}

		public bool QuoteReOpen
		{
			get { return this.m_bQuoteReOpen; }
			set { this.m_bQuoteReOpen = value; }
		}

		public bool VendorMode
		{
			get { return this.m_bVendorMode; }
			set
			{
				this.m_bVendorMode = value;
				if (this.LocalDataAccess != null)
				{
					this.LocalDataAccess.VendorMode = this.m_bVendorMode;
				}
			}
		}

		public bool RunningRemoteVendorFunction
		{
			get { return this.m_bRunningRemoteVendorFunction; }
			set { this.m_bRunningRemoteVendorFunction = value; }
		}

		public IList VendorProcessList { get; set; }

		public string VendorModePortFile
		{
			get { return m_sVendorModePortFile; }
			set { m_sVendorModePortFile = value; }
		}

		public ConfiguratorLatestVersionList ConfiguratorLatestVersions
		{
			get { return m_alConfiguratorLatestVersions; }
			set { m_alConfiguratorLatestVersions = value; }
		}

		public IDataAccess DataAccess
		{
			get { return this.oDataAccess; }
			set { this.oDataAccess = value; }
		}

		public clsDataAccess LocalDataAccess
		{
			get { return this.oLD; }
			set { 
				this.oLD = value;
				if (this.oLD != null)
				{
					// A newly assigned store picks up the current vendor mode.
					this.oLD.VendorMode = this.VendorMode;
				}
			}
		}

		public WeltaRia.Log.LogUtility LogUtility
		{
			get
			{
				// Checked twice so only one log object is created when threads race.
				if (this.m_oLogUtility == null)
				{
                    lock (m_oLogLocker)
                    {
                        if (this.m_oLogUtility == null)
                        {
                            this.m_oLogUtility = new WeltaRia.Log.LogUtility(this.AppPath, "trace.log", false);
                        }
                    }
				}
				return this.m_oLogUtility;
			}
		}

		public LogUtilityXml ErrorLog
		{
			get
			{
				if (this.m_oErrorLog == null)
				{
                    lock (m_oLogLocker)
                    {
                        if (this.m_oErrorLog == null)
                        {
                            this.m_oErrorLog = new LogUtilityXml(this.AppPath, "MainError.xml");
                        }
                    }
				}
				return this.m_oErrorLog;
			}
		}

		public IRemoteDataAccess RemoteDataAccess
		{
			get { return this.oRDA; }
			set { this.oRDA = value; }
		}

		public ARemoteDataAccessSQL RemoteDataAccessSQL
		{
			get { return this.oRDASQL; }
			set { this.oRDASQL = value; }
		}

		public WeltaRia.CalnoVioApi CalnoVioApi { get; private set; }

	    public IPKTestDataAccess PKTestDataAccess
	    {
	        get
	        {
	            // Resolved lazily from the SQL module if one exists, otherwise from the old remote
	            // module.
	            if (m_oPKTestDataAccess == null)
	            {
	                if (RemoteDataAccessSQL != null)
	                {
	                    m_oPKTestDataAccess = RemoteDataAccessSQL;
	                }
	                else
	                {
	                    m_oPKTestDataAccess = (IPKTestDataAccess)RemoteDataAccess;
	                }
	            }

	            return m_oPKTestDataAccess;
	        }
	        set { m_oPKTestDataAccess = value; }
	    }

	    public clsUser User { get { return this.oUO; } set { this.oUO = value; } }

		public System.Guid VersionIDNoAppDomain
		{
			get { return this.m_gVersionIDNoAppDomain; }
			set { this.m_gVersionIDNoAppDomain = value; }
		}

		public bool RunningFromTestHarness
		{
			get { return this.m_bRunningFromTestHarness; }
			set { this.m_bRunningFromTestHarness = value; }
		}
		public clsApplicationConfiguration AppConfig { get { return this.oAC; } set { this.oAC = value; } }

		public TranslationConfiguration TranslationConfig { get; set; }

		#endregion

		public FENMERORemotingConfiguration ActiveRemotingConfig { get; private set; }

		public SpecialOrderStatusList SpecialOrderStatuses
		{
			get{ return this.m_oSpecialOrderStatuses; }
			private set { m_oSpecialOrderStatuses = value; }
		}

		public string LocalDataEncryptionKey
		{
			get{ return this.m_sLocalEncryptionKey; }
			set{ this.m_sLocalEncryptionKey = value; }
		}

		public object StartPagePostData
		{
			get { return m_oStartPagePostData; }
			set { m_oStartPagePostData = value; }
		}

		public ProjectConfigQuestionList ProjectQuestions
		{
			get
			{
				// An empty list is reloaded on every access. A user that is null returns null.
				if (m_lProjectQuestions == null || m_lProjectQuestions.Count == 0)
				{
					if (User != null && User.Manufacturer)
					{
						m_lProjectQuestions = this.oRDASQL.LoadProjectQuestionsConfig();
					}
					else if (User != null && !(User.Manufacturer))
					{
						m_lProjectQuestions = this.oLD.LoadProjectQuestionsConfig();
					}
				}	

				return m_lProjectQuestions;
			}
		}

		public void Dispose()
		{
			this.StopNetworkMonitor();
			if (this.oLD != null)
			{
				this.oLD.IsNetworkAvailable -= new OnCheckNetworkIsAvailable(this.CheckNetworkIsAvailable);
				this.oLD.Dispose();
			}
			
			if (this.oRDASQL != null)
			{
				this.oRDASQL.Dispose();
			}
		}

		#region Monitor Methods

		public void CreateCatalogMonitor()
		{
			lock (this.m_oThreadLocker)
			{
				// The config value is in seconds; the thread takes milliseconds.
				this.m_oCatalogVersionThread = new NewCatalogVersionThread(this.oAC.CatalogVersionMonitorTime * 1000, this);
				this.m_oCatalogVersionThread.NewCatalogVersionFound += new NewCatalogVersionThread.OnNewCatalogVersion(m_oCatalogVersionThread_NewCatalogVersion);
			}
		}

		public void StartCatalogMonitor()
		{
			lock (this.m_oThreadLocker)
			{
				if (this.m_oCatalogVersionThread != null)
				{
					this.m_oCatalogVersionThread.Start();
				}
			}
		}

		public void StopCatalogMonitor()
		{
			lock (this.m_oThreadLocker)
			{
				if (this.m_oCatalogVersionThread != null)
				{
					this.m_oCatalogVersionThread.NewCatalogVersionFound -= new NewCatalogVersionThread.OnNewCatalogVersion(m_oCatalogVersionThread_NewCatalogVersion);
					this.m_oCatalogVersionThread.Abort();
					this.m_oCatalogVersionThread = null;
				}
			}
		}

		public void CreateLocalSynchronizationMonitor()
		{
			lock (this.m_oThreadLocker)
			{
				this.m_oLocalSynchronizationThread = new LocalSynchronizationThread(this);
			}
		}

		public void StartLocalSynchronizationMonitor()
		{
			lock (this.m_oThreadLocker)
			{
				if (this.m_oLocalSynchronizationThread != null)
				{
					this.m_oLocalSynchronizationThread.Start();
				}
			}
		}


		public void StopLocalSynchronizationMonitor()
		{
			lock (this.m_oThreadLocker)
			{
				if (this.m_oLocalSynchronizationThread != null)
				{
					this.m_oLocalSynchronizationThread.Abort();
					this.m_oLocalSynchronizationThread = null;
				}

				if (this.m_oLocalSyncThreadOptions != null)
				{
					this.m_oLocalSyncThreadOptions.ResetSyncOptions();
				}
			}
		}


		public void CreateApplicationMonitor()
		{
			lock (this.m_oThreadLocker)
			{
				this.m_oApplicationVersionThread = new NewApplicationVersionThread(this.oAC.ApplicationVersionMonitorTime * 1000, this);
				this.m_oApplicationVersionThread.NewApplicationVersionFound += new NewApplicationVersionThread.OnNewApplicationVersion(m_oApplicationVersionThread_NewApplicationVersion);
			}
		}

		public void StartApplicationMonitor()
		{
			lock (this.m_oThreadLocker)
			{
				if (this.m_oApplicationVersionThread != null)
				{
					this.m_oApplicationVersionThread.Start();
				}
			}
		}

		public void StopApplicationMonitor()
		{
			lock (this.m_oThreadLocker)
			{
				if (this.m_oApplicationVersionThread != null)
				{
					this.m_oApplicationVersionThread.NewApplicationVersionFound -= new NewApplicationVersionThread.OnNewApplicationVersion(m_oApplicationVersionThread_NewApplicationVersion);
					this.m_oApplicationVersionThread.Abort();
					this.m_oApplicationVersionThread = null;
				}
			}
		}

		public void CreateNetworkMonitor()
		{
			lock (this.m_oThreadLocker)
			{
				this.m_oMonitorThread = new NetworkMonitorThread(this);
				this.m_oMonitorThread.NetworkStatusChanged += new NetworkMonitorThread.OnNetworkStatusChanged(m_oMonitorThread_NetworkStatusChanged);
			}
		}

		public void StartNetworkMonitor()
		{
			lock (this.m_oThreadLocker)
			{
				if (this.m_oMonitorThread != null)
				{
					this.m_oMonitorThread.Start();
				}
			}
		}

		/// <summary>
		/// Unlike the other stop methods, this one does not take the thread lock.
		/// </summary>
		public void StopNetworkMonitor()
		{
			if (this.m_oMonitorThread != null)
			{
				this.m_oMonitorThread.NetworkStatusChanged -= new NetworkMonitorThread.OnNetworkStatusChanged(m_oMonitorThread_NetworkStatusChanged);
				this.m_oMonitorThread.Abort();
				this.m_oMonitorThread = null;
			}
		}

		
		public void CheckNetworkIsAvailable(out bool NetworkAvailable)
		{
			NetworkAvailable = this.NetworkIsAvailable;
		}

		[Obsolete("Use the NetworkIsAvailable property")]
		public bool NetworkIsAvaliable
		{
			get { return NetworkIsAvailable; }
		}

		public bool NetworkIsAvailable
		{
			get
			{	lock(this.m_oThreadLocker)
				{
					// A newer application version forces offline mode, whatever the monitor says.
					if (this.NewApplicationVersion)
					{
						return false;
					}

					if (this.m_oMonitorThread != null)
					{
						return this.m_oMonitorThread.NetworkIsAvailable; 
					}

					//default to true if there is no monitor and the user is the manufacturer
					if (this.oUO != null && this.oUO.Manufacturer)
					{
						return true;
					}

					//all new code is not compatible with OLD HIG connections
					return false;
				}
			}
		}

		/// <summary>
		/// Gets the versioning forthe current instance of the application
		/// </summary>
		public WeltaRia.WebCommon.FENMEROApplicationVersions ApplicationVersions
		{
			get
			{
				// Local versioning is re-initialised on every read, so the values reflect the
				// current path.
				ZALDETIA.Versioning.ApplicationVersioning.InitializeLocalVersioning(m_sAppPath);	//for vendor this gets overwritten multiple times

				//create return object
				WeltaRia.WebCommon.FENMEROApplicationVersions oVersions = new WeltaRia.WebCommon.FENMEROApplicationVersions();

				//add in app version
				WeltaRia.WebCommon.FENMEROApplicationVersion oVersion = new WeltaRia.WebCommon.FENMEROApplicationVersion();
				oVersion.Name = ZALDETIA.CommonLibrary.Constants.GeneralConstants.APP_VERSION_FILE;	
				oVersion.Version = ZALDETIA.Versioning.ApplicationVersioning.ApplicationVersion.ToString();
				oVersions.Add(oVersion);

				//add in custom app version
				oVersion = new WeltaRia.WebCommon.FENMEROApplicationVersion();
				oVersion.Name = ZALDETIA.CommonLibrary.Constants.GeneralConstants.CUSTOM_APP_VERSION_FILE;
				oVersion.Version = ZALDETIA.Versioning.ApplicationVersioning.ApplicationCustomVersion.ToString();
				oVersions.Add(oVersion);

				return oVersions;
			}
		}

		/// <summary>Determines if ParadigmPlus is prohibited from running and why.</summary>
		public bool ApplicationDisabled
		{
			get
			{
				//see if the app has expired.
				if (this.ApplicationHasExpired)
				{
					return true;
				}
					//see if the user is an internal user and a newer version of the app has been found.
				else if (this.User.Manufacturer && this.NewApplicationVersion)
				{
					return true;
				}

				return false;
			}

		}

		public bool NewApplicationVersion
		{
			get
			{	lock(this.m_oThreadLocker)
				{
					//a new version is only avaiable after the first monitor timeout.
					if (this.m_oApplicationVersionThread != null)
					{
						return this.m_oApplicationVersionThread.NewApplicationVersion;
					}

					return false;
				}
			}
		}

		public LocalSynchronizationThreadOptions LocalSyncThreadOptions
		{
			get{ return this.m_oLocalSyncThreadOptions; }
		}
		
		public List<CatalogVersion> NewCatalogVersions
		{
			get
			{	lock(this.m_oThreadLocker)
				{
					//a new version is only avaiable after the first monitor timeout.
					if (this.m_oCatalogVersionThread != null)
					{
						return this.m_oCatalogVersionThread.NewCatalogVersions;
					}

					return null;
				}
			}
		}

        public Dictionary<int, int> NewProductFilteringVersions
        {
            get
            {
                lock (this.m_oThreadLocker)
                {
                    //a new version is only avaiable after the first monitor timeout.
                    if (this.m_oCatalogVersionThread != null)
                    {
                        return this.m_oCatalogVersionThread.NewProductFilteringVersions;
                    }

                    return null;
                }
            }
        }
		#endregion Monitor Methods

		#region Custom Properties

		/// <summary>Verifies if the app has expired.</summary>
		/// <remarks>Does not check version because a new version may be thare for requirements for the next upgrade.</remarks>
		public bool ApplicationHasExpired
		{
			get
			{
				bool bTimeExpired = false;

				if (this.oLD != null)
				{
					//check that the first time and last time are the same as current time.  doing this
					//prevents the user from running the app by setting their clock back but only if the 
					//User.LastLoggedIn is populated.  Otherwise, datetime.minvalue will not work
					//because the app will use now() which is greater than datetime.minvalue as the current time.
					DateTime dtCurrTime = System.DateTime.Now;
                    
                    // The last login time is read from local data only once, while it is still
                    // MinValue. ClearCacheDateTime resets it so the next check reads it again.
                    if ( this.m_dtUserLastLoggedIn == System.DateTime.MinValue )
                    {
                        this.m_dtUserLastLoggedIn = this.oLD.GetUserLastServerLoginTime(oUO.UserID);
                    }

                    //if date(now) > date(lastusertime + 60days)
                    //          - ONLY COMPARE DATES
                    //          - NO USER HAS LOGGED IN DURING THE LENGTH OF THE ALLOWED LOGIN PERIOD
                    //OR time(now) is greater than time(firstserverloginruntime) + (60days->seconds) 
                    //          - NO ONE HAS BEEN ABLE TO LOG IN THIS ALLOWED LOGIN PERIOD
					if (dtCurrTime.Date > this.m_dtUserLastLoggedIn.AddDays(this.oAC.LastLoginDayLimit).Date)
					{
						return true;
					}

					// A second limit counts from when this object was created. With a limit of 60
					// that is 60*24*60*60 = 5,184,000 seconds, so a session left running that long
					// expires even without a new login.
					if (dtCurrTime.Subtract(m_dtStartTime).TotalSeconds > this.oAC.LastLoginDayLimit * 24 * 60 * 60)
					{
						return true;
					}

					//don't keep checking once it's been found.
					if (this.m_dtLastLoggedTimeStamp == DateTime.MinValue)
					{
						this.m_dtLastLoggedTimeStamp = this.oLD.GetLastServerTimeStamp();
					}
					
					//also make sure we have a valid server time stamp and one hasn't been tampered with.
					if (
						(this.m_dtLastLoggedTimeStamp == DateTime.MinValue) || 	//if the lastservertimestamp isn't initialized then something is wrong
						DateTime.Today.Date < this.m_dtLastLoggedTimeStamp.AddDays(-1).Date
						)
					{
						return true;
					}
				}

				return bTimeExpired;
			}

		}

		///<summary>
		///makes sure that the user is only allowed to use an appropriate level of days to keep setting before an upload.
		///the administrator should be able to turn of these weird settings but for some point it would need to be when
		///the user is not logged in (hence this method)
		///</summary>
		public void VerifyAutoPKManagementSetting()
		{
			if (this.AppConfig != null && this.User != null && this.User.ApplicationPreferences != null)
			{
				bool bChanged = false;

				// Config can switch automated PK management off for the user but never on.
				if (this.AppConfig.AutomatedPKManagementEnabled == false && this.User.ApplicationPreferences.AutomatedPKManagementEnabled == true)
				{
					this.User.ApplicationPreferences.AutomatedPKManagementEnabled = false;
					bChanged = true;
				}

				// A setting below the minimum is replaced by the default, not by the minimum.
				if (this.User.ApplicationPreferences.DaysToKeepPK < this.AppConfig.AutomatedPKManagementMinDays)
				{
					this.User.ApplicationPreferences.DaysToKeepPK = this.AppConfig.AutomatedPKManagementDefaultDays;
					bChanged = true;
				}

				if (bChanged)
				{
					this.User.ApplicationPreferences.Save();
				}
			}
		}

		/// <summary>
		/// Houses the properties that aren't closely tied to any class, but are still being commonly used throughout the application
		/// The source for these values is from the AppConfig file.  
		/// </summary>
		public void SetStaticVariables()
		{
			if (this.AppConfig != null)
			{
				// These are static, so the last object to call this sets them for the whole
				// process.
				clsQuotation.LineNumberSeed = this.AppConfig.LineNumberSeed;
				clsQuotation.UniqueMinorLineNumber = this.AppConfig.UniqueMinorLineNumber;
				clsQuotation.LineNumberStart = this.AppConfig.LineItemStartNumber;
				clsQuotation.RetainOriginalShipDateOnAlternate = this.AppConfig.RetainOriginalShipDateOnAlternate;
				clsQuotation.DisableLineRenumberingForSpecialOrder = this.AppConfig.DisableLineRenumberingForSpecialOrder;
				clsQuotation.AllowManualLineRenumbering = this.AppConfig.AllowLineRenumbering;
				clsQuotation.RoundPricesBeforeStoring = this.AppConfig.RoundPricesBeforeStoring;
				clsQuotation.PercentRoundingPrecision = this.AppConfig.PercentRoundingPrecision;
				clsQuotation.GrossMarginRoundingPrecision = this.AppConfig.GrossMarginRoundingPrecision;
				clsQuotation.EnablePOFunctionality = this.oAC.EnablePOFunctionality;

				clsLineItemMaster.UseAlternativeItemID = this.AppConfig.UseAlternativeItemID;
				clsLineItem.KeepBackorderStatusOnLICopy = this.AppConfig.KeepBackorderStatusOnLICopy;
				clsLineItem.LIFieldsToResetOnCopy = this.AppConfig.LIFieldsToResetOnCopy;
				clsQuotation.DefaultEffectiveDate = this.AppConfig.DefaultQuoteEffectiveDate;

				ZALDETIA.CommonLibrary.Pricing.AllowDiscountTypeForTwoStepQuotes = this.AppConfig.EnableTwoStepCompanyPricingFields;
				ZALDETIA.CommonLibrary.Pricing.EnablePriceTotalsTrace = this.AppConfig.EnablePriceTotalsTrace;
			}
			else
			{
				throw new NullReferenceException(ApplicationObjectResources.Strings.NullAppConfig);
			}
		}

		#endregion

		#region Client Sync
		
		public bool SyncClientData(System.Guid ClientID, bool UseThreadedDialogBox)
		{
			bool result = SyncClientData(ClientID, null, UseThreadedDialogBox, null);
			
			// Orphaned local records are cleared only for online non-manufacturer users after a
			// successful sync. The non-short-circuit & still evaluates result in every case.
			if ((!this.User.Manufacturer && NetworkIsAvailable) & result)
			{
				LocalDataAccess.ClearOrphanedRecords();
			}

			return result;
		}

		public bool SyncClientDisclaimers(Guid clientID, Guid userID)
		{
			return SyncClientDisclaimers(clientID, userID, true);
		}

		private bool SyncClientDisclaimers(Guid clientID, Guid userID, bool CheckServer)
		{
			bool res = true;

			ClientDisclaimerList disclaimers = new ClientDisclaimerList();
			ReturnCodes oReturnCode;

			if (CheckServer)
			{
				oReturnCode = this.RemoteDataAccess.GetClientDisclaimersForUser(out disclaimers, userID, clientID);
			}
			else
			{
				oReturnCode = ReturnCodes.Success;
			}

			if (oReturnCode == ReturnCodes.Success)
			{
				if (!this.LocalDataAccess.AddClientDisclaimers(disclaimers, clientID))
				{
					res = false;
				}
			}
			else
			{
				res = false;
			}

			return res;
		}

		private bool SyncClientData(System.Guid ClientID, Clients client, bool UseThreadedDialogBox, PKVendor Vendor)
		{
			// Manufacturers and offline sessions skip the sync and report success.
			if (!this.User.Manufacturer && NetworkIsAvailable)
			{
				//we need a container so we can set exceptions if the thread fails
				ClientSyncData oData = new ClientSyncData();
				oData.client = client;
				oData.clientID = ClientID;
				oData.error = null;
				oData.Vendor = Vendor;

				if (UseThreadedDialogBox)
				{
					ASITBox.Show(
						new System.Threading.Thread(new System.Threading.ParameterizedThreadStart(this.SyncClientDataThread)),
						ApplicationObjectResources.Strings.DownloadingData,
						ApplicationObjectResources.Strings.ClientSync,
						false,
						oData,
						true,
						new ZALDETIAThreadBox.SetThreadBoxInData(ClientSyncData.SetThreadedDialog));
				}
				else
				{
					//run the thread method on this thread
					this.SyncClientDataThread(oData);
				}

				//we have to check for errors here because if we throw from the above
				//method its an unrecoverable error that leaves the system in an unknown state
				if (oData.error != null)
				{
					throw new ApplicationException("Failed to download this client's data from the server.", oData.error);
				}

				// The failed field holds the success result (it is set to !ThreadFailed), so this
				// returns true when the sync completed.
				return oData.failed;
			}
			else
			{
				//client sync disabled, consider it done
				return true;
			}
		}

		/// <summary> prepare connection </summary>
		public void InstantiateRDAWebServices(object data)
		{
			this.oRDA.InstantiateWebServices(this.oAC.SecureService);
		}

		private bool CheckClientNeedsUpdate(clsDataAccess LocalDataAccess, Guid ClientID, PKVendor Vendor)
		{
			DateTime LocalTime = LocalDataAccess.GetClientExternalClientSearchUpdateTimeStamp(ClientID);
			DateTime RemoteTime = DateTime.MinValue;
			this.RemoteDataAccess.GetClientExternalClientSearchUpdateTimeStamp(ClientID, Vendor, out RemoteTime);

			//we need to check that the UpdateTimesStamp on the Remote as it might not be populated.
			//if it is the minvalue the comparison will return -1
			IFormatProvider provider = CultureInfo.InvariantCulture;
			// Both times go through a seconds-precision invariant string, so fractions of a second
			// are dropped. Local 12:00:00.7 against remote 12:00:00.2 compares equal and no update
			// is made. A remote time left at MinValue never compares greater.
			return DateTime.ParseExact(RemoteTime.ToString("yyyy-MM-dd HH:mm:ss", provider), "yyyy-MM-dd HH:mm:ss",provider).CompareTo( DateTime.ParseExact (LocalTime.ToString("yyyy-MM-dd HH:mm:ss", provider), "yyyy-MM-dd HH:mm:ss", provider)) > 0;
		}

		private void SyncClientDataThread(object data)
		{
			LoginSynchronizationCategories LoginSyncCategories = default(LoginSynchronizationCategories);
			//re-create unpack the thread data
			ClientSyncData oData = (ClientSyncData)data;

			//the dialog used to show progress, if any
			ZALDETIAThreadBox tb = oData.threadeddialog;

			//a container for remote function return codes
			ReturnCodes oReturnCode;

			//did we fail
			bool ThreadFailed = false;

			//do the real work
			try
			{
				clsDataAccess DataAccessToUse = this.LocalDataAccess;
				if (oData.Vendor != null)
				{
					DataAccessToUse = (clsDataAccess)this.LocalDataAccess.GetPKVendorDataAccess(oData.Vendor);
				}

				oReturnCode = this.RemoteDataAccess.GetLoginSynchronizationCategories(true, true, true, oData.Vendor, out LoginSyncCategories);

				// Falling back to All syncs every category; oReturnCode is reset to Success so the
				// later steps gated on it run, and their own failures mark the sync failed.
				if (oReturnCode != ReturnCodes.Success)
				{
					LoginSyncCategories = LoginSynchronizationCategories.All;
					oReturnCode = ReturnCodes.Success;
				}

				// Favorites sync only for the base (non-vendor) sync. Any exception or failed call in
				// this block is swallowed, so a favorites failure never fails or stops the client sync.
				if (oReturnCode == ReturnCodes.Success && !ThreadFailed && oData.Vendor == null && LoginSyncCategories.HasFlag(LoginSynchronizationCategories.MyFavorites))
				{
                    try
                    {
					    if (null != tb)
					    {
						    tb.Invoke(new ZALDETIAThreadBox.UpdateStatusMessageDelegate(tb.SetLabel), "Syncing favorites");
					    }

						Favorites localFavorites = DataAccessToUse.GetAllUserFavorites(User.UserID, false, false);
						// When favorites already exist locally, only the server's differences are
						// applied. With none locally, the full remote set is downloaded.
						if (localFavorites.Count > 0)
						{
							Favorites remoteFavoritesToSync = new Favorites();

							oReturnCode = this.RemoteDataAccess.GetUserSyncFavorites(localFavorites, User.UserID, remoteFavoritesToSync);

							if (oReturnCode == ReturnCodes.Success && remoteFavoritesToSync.Count > 0)
							{
								foreach (Favorite favorite in remoteFavoritesToSync)
								{
									if (favorite.UserAction == FavoriteActions.Insert || favorite.UserAction == FavoriteActions.Update)
									{
										DataAccessToUse.SaveFavorite(favorite);
									}
									else if (favorite.UserAction == FavoriteActions.Delete)
									{
										DataAccessToUse.DeleteFavorite(favorite.FavoriteID, favorite.UserID);
									}
								}
							}

							foreach (Favorite localFavorite in localFavorites)
							{
								// A favorite whose files are missing locally is fetched again and
								// saved as an insert.
								if (!DataAccessToUse.IsFavoriteFilesExist(localFavorite.FavoriteID))
								{
									Favorite favorite = new Favorite();
									oReturnCode = this.RemoteDataAccess.GetUserFavorite(localFavorite.FavoriteID, favorite, true);
									if (oReturnCode == ReturnCodes.Success)
									{
										favorite.UserAction = FavoriteActions.Insert;
										DataAccessToUse.SaveFavoriteFile(favorite);
									}
								}
							}

						}
						else
						{
							//Start from scratch 
							Favorites remoteFavorites = new Favorites();
							oReturnCode = this.RemoteDataAccess.GetAllUserFavorites(User.UserID, remoteFavorites, true);
							if (oReturnCode == ReturnCodes.Success && remoteFavorites.Count > 0)
							{
								foreach (Favorite favorite in remoteFavorites)
								{
									DataAccessToUse.SaveFavorite(favorite);
								}
							}
						}

					}
					catch
					{ }
					oReturnCode = ReturnCodes.Success;
				}

				// All client data below is refreshed only when the remote update time stamp is
				// newer than the local one, to the second.
				if (CheckClientNeedsUpdate(DataAccessToUse, oData.clientID, oData.Vendor))
				{
					// The local cache is cleared before any table is rewritten, so later reads do
					// not return rows that were replaced.
					DataAccessToUse.ClearCache();
					//first get any related clients
					ClientsList ClientRelations = new ClientsList();
					ClientsList LocalList = new ClientsList();
					
					DateTime LastSync = DateTime.MinValue;
					// When a client is passed in (a related client during recursion), it is used
					// as is and the FillClientsClass step below is skipped.
					if (oData.client != null)
					{
						LocalList.Add(oData.client);
					}

					//clients to report get downloaded as a string list, we parse them back into GUIDs here
					if (oReturnCode == ReturnCodes.Success && !ThreadFailed && oData.Vendor == null)
					{
						if (null != tb)
						{
							tb.Invoke(new ZALDETIAThreadBox.UpdateStatusMessageDelegate(tb.SetLabel), "Syncing client reports");
						}
						string ReportsList = String.Empty;
						oReturnCode = this.RemoteDataAccess.DoGetClientsToReports(ref ReportsList, oData.clientID);

						if (oReturnCode == ReturnCodes.Success)
						{
							if (!DataAccessToUse.AddClientToReports(ReportsList, oData.clientID))
							{
								ThreadFailed = true;
							}
						}
						else
						{
							ThreadFailed = true;
						}
					}

					if (oData.Vendor == null)
					{
						// Disclaimers are stored even when the category is off; with CheckServer
						// false an empty list is stored. The result does not affect ThreadFailed.
						SyncClientDisclaimers(oData.clientID, User.UserID, LoginSyncCategories.HasFlag(LoginSynchronizationCategories.ClientDisclaimers));
					}
					//get the related clients and the default client if needed
					if (oReturnCode == ReturnCodes.Success && !ThreadFailed && oData.client == null)
					{

						if (null != tb)
						{
							tb.Invoke(new ZALDETIAThreadBox.UpdateStatusMessageDelegate(tb.SetLabel), "Syncing client");
						}

						oReturnCode = this.RemoteDataAccess.FillClientsClass(LocalList, this.User.UserID, this.User.Password, oData.clientID, oData.Vendor);

						if (oReturnCode == ReturnCodes.Success)
						{
							//we don't need to save the client's related client info so pull it out before storing it
							foreach (Clients oClientRelation in LocalList)
							{
								if (oClientRelation.ClientID != oData.clientID)
								{
									ClientRelations.Add(oClientRelation);
								}
							}

							//find the last sync time
							LastSync = DataAccessToUse.GetLastClientSync(LocalList);

							//remove the related clients, now that we got the last sync
							foreach (Clients oClientRelation in ClientRelations)
							{
								LocalList.Remove(oClientRelation);
							}

							//wipe out any local clients for the user that are not the base client
							if (!DataAccessToUse.DeleteClientsForUser(
								this.User.UserID,
								this.User.Manufacturer,
								oData.clientID))
							{
								ThreadFailed = true;
							}

							//now add the default client
							if (!DataAccessToUse.AddUserClients(LocalList, User.UserID, false))
							{
								ThreadFailed = true;
							}

							//get a list of the ones we want to update
							ClientsList RelationsForUpdate = new ClientsList();
							// Only related clients whose server time stamp is newer are rewritten
							// locally.
							foreach (Clients oClientRelation in ClientRelations)
							{
								if (CheckClientNeedsUpdate(DataAccessToUse, oClientRelation.ClientID, oData.Vendor))
								{
									RelationsForUpdate.Add(oClientRelation);
								}
							}

							//now add the related clients
							if (!DataAccessToUse.AddUserClients(RelationsForUpdate, User.UserID, false))
							{
								ThreadFailed = true;
							}
						}
						else
						{
							ThreadFailed = true;
						}

					}

					//get two step companies
					if (oReturnCode == ReturnCodes.Success && !ThreadFailed && oData.Vendor == null)
					{
						// do not show progress message when running in the background  
						// after login synchronization takes place 
						if (null != tb)
						{
							tb.Invoke(new ZALDETIAThreadBox.UpdateStatusMessageDelegate(tb.SetLabel), "Syncing companies");
						}

						// Exceptions in this step are swallowed and leave ThreadFailed unchanged,
						// so the steps after it still run.
						try
						{
							TwoStepCompanyDataList TwoStepCompanies = new WeltaRia.WebCommon.TwoStepCompanyDataList();

							if (LoginSyncCategories.HasFlag(LoginSynchronizationCategories.TwoStepCompany))
							{
								oReturnCode = this.RemoteDataAccess.FillTwoStepCompanyClass(ref TwoStepCompanies, LocalList);
							}
							else
							{
								oReturnCode = ReturnCodes.Success;
							}

							if (oReturnCode == ReturnCodes.Success)
							{
								if (!DataAccessToUse.AddTwoStepCompanies(TwoStepCompanies, LocalList))
								{
									ThreadFailed = true;
								}
							}
							else
							{
								ThreadFailed = true;
							}
						}
						catch 
						{ }
					}

					//get companies-2 step users associations
					if (oReturnCode == ReturnCodes.Success && !ThreadFailed)
					{
						// do not show progress message when running in the background  
						// after login synchronization takes place 
						if (null != tb)
						{
							tb.Invoke(new ZALDETIAThreadBox.UpdateStatusMessageDelegate(tb.SetLabel), "Syncing users to two step companies");
						}

						try
						{
							UserToTwoStepCompanyList UserToTwoStepCompanies = new UserToTwoStepCompanyList();

							if (LoginSyncCategories.HasFlag(LoginSynchronizationCategories.UserToTwoStepCompany))
							{
								oReturnCode = this.RemoteDataAccess.GetUsersToTwoStepCompanies(this.User.UserID, LocalList, out UserToTwoStepCompanies);
							}
							else
							{
								oReturnCode = ReturnCodes.Success;
							}

							if (oReturnCode == ReturnCodes.Success)
							{
								string TwoStepCompaniesSqlInsert = String.Empty;
								if (!DataAccessToUse.AddUsersToTwoStepCompanies(this.User.UserID, UserToTwoStepCompanies, ref TwoStepCompaniesSqlInsert))
								{
									ThreadFailed = true;
								}
							}
							else
							{
								ThreadFailed = true;
							}
						}
						catch
						{ }
					}

					//get discounts
					if (oReturnCode == ReturnCodes.Success && !ThreadFailed)
					{
						// do not show progress message when running in the background  
						// after login synchronization takes place 
						if (null != tb)
						{
							tb.Invoke(new ZALDETIAThreadBox.UpdateStatusMessageDelegate(tb.SetLabel), "Syncing discounts");
						}

						DiscountsList Discounts = new DiscountsList();
						if (LoginSyncCategories.HasFlag(LoginSynchronizationCategories.Discounts))
						{
							oReturnCode = this.RemoteDataAccess.FillDiscountsClass(ref Discounts, this.User.UserID, this.User.Password, oData.clientID, oData.Vendor);
						}
						else
						{
							oReturnCode = ReturnCodes.Success;
						}
						if (oReturnCode == ReturnCodes.Success)
						{
							if (!DataAccessToUse.AddDiscounts(Discounts, false))
							{
								ThreadFailed = true;
							}
						}
						else
						{
							ThreadFailed = true;
						}
					}


					//get user discounts
					if (oReturnCode == ReturnCodes.Success && !ThreadFailed)
					{
						UserDiscountsList UserDiscounts = new UserDiscountsList();
						ClientShipAddrDiscountsList ClientShipToAddressDiscounts = new ClientShipAddrDiscountsList(); 
						DiscountBucketList UserDiscountBuckets = new DiscountBucketList();

						if (LoginSyncCategories.HasFlag(LoginSynchronizationCategories.Discounts))
						{
							oReturnCode = this.RemoteDataAccess.FillUserDiscountsClass(ref UserDiscounts,
								ref ClientShipToAddressDiscounts,
								ref UserDiscountBuckets,
								this.User.UserID, 
								this.User.Password, 
								oData.clientID, 
								oData.Vendor);
						}
						else
						{
							oReturnCode = ReturnCodes.Success;
						}
						if (oReturnCode == ReturnCodes.Success)
						{
							if (!DataAccessToUse.AddClientDiscounts(UserDiscounts, LocalList))
							{
								ThreadFailed = true;
							}
							if (!DataAccessToUse.AddClientShipAddrDiscounts(ClientShipToAddressDiscounts, LocalList))
							{
								ThreadFailed = true;
							}
							if (!DataAccessToUse.AddDiscountBuckets(UserDiscountBuckets, false))
							{
								ThreadFailed = true;
							}
						}
						else
						{
							ThreadFailed = true;
						}
					}


					//tax codes for billings
					if (oReturnCode == ReturnCodes.Success && !ThreadFailed && oData.Vendor == null)
					{
						// do not show progress message when running in the background  
						// after login synchronization takes place 
						if (null != tb)
						{
							tb.Invoke(new ZALDETIAThreadBox.UpdateStatusMessageDelegate(tb.SetLabel), "Syncing tax codes");
						}

						GuidIntList TaxCodeList = new GuidIntList();
						if (LoginSyncCategories.HasFlag(LoginSynchronizationCategories.TaxCode2))
						{
							oReturnCode = this.RemoteDataAccess.FillTaxCodeForBillingList(ref TaxCodeList, oData.clientID, DateTime.MinValue);
						}
						else
						{
							oReturnCode = ReturnCodes.Success;
						}
						if (oReturnCode == ReturnCodes.Success)
						{
							if (!DataAccessToUse.AddTaxCodeForBillingList(TaxCodeList, oData.clientID))
							{
								ThreadFailed = true;
							}
						}
						else
						{
							ThreadFailed = true;
						}
					}


					//payterms
					if (oReturnCode == ReturnCodes.Success && !ThreadFailed && oData.Vendor == null)
					{
						// do not show progress message when running in the background  
						// after login synchronization takes place 
						if (null != tb)
						{
							tb.Invoke(new ZALDETIAThreadBox.UpdateStatusMessageDelegate(tb.SetLabel), "Syncing pay terms");
						}

						PayTermsList PayTerms = new PayTermsList();
						if (LoginSyncCategories.HasFlag(LoginSynchronizationCategories.PayTerms))
						{
							oReturnCode = this.RemoteDataAccess.FillPayTermsClass(ref PayTerms, LocalList);
						}
						else
						{
							oReturnCode = ReturnCodes.Success;
						}
						if (oReturnCode == ReturnCodes.Success)
						{
							if (!DataAccessToUse.AddPayTerms(PayTerms, false))
							{
								ThreadFailed = true;
							}
						}
						else
						{
							ThreadFailed = true;
						}
					}


					//clients' payterms
					if (oReturnCode == ReturnCodes.Success && !ThreadFailed && oData.Vendor == null)
					{
						string ClientsPayTermsSqlInsert = String.Empty;
						if (LoginSyncCategories.HasFlag(LoginSynchronizationCategories.PayTerms))
						{
							oReturnCode = this.RemoteDataAccess.FillClientsPayTermsClass(ref ClientsPayTermsSqlInsert, LocalList);
						}
						else
						{
							oReturnCode = ReturnCodes.Success;
						}
						if (oReturnCode == ReturnCodes.Success)
						{
							if (!DataAccessToUse.AddClientsPayTerms(ClientsPayTermsSqlInsert, oData.clientID))
							{
								ThreadFailed = true;
							}
						}
						else
						{
							ThreadFailed = true;
						}
					}


					//sales reps
					if (oReturnCode == ReturnCodes.Success && !ThreadFailed && oData.Vendor == null)
					{
						// do not show progress message when running in the background  
						// after login synchronization takes place 
						if (null != tb)
						{
							tb.Invoke(new ZALDETIAThreadBox.UpdateStatusMessageDelegate(tb.SetLabel), "Syncing sales reps");
						}

						SalesRepList SalesReps = new SalesRepList();
						if (LoginSyncCategories.HasFlag(LoginSynchronizationCategories.SalesRep))
						{
							oReturnCode = this.RemoteDataAccess.FillSalesRepClass(ref SalesReps, LocalList);
						}
						else
						{
							oReturnCode = ReturnCodes.Success;
						}
						if (oReturnCode == ReturnCodes.Success)
						{
							if (!DataAccessToUse.AddSalesRep(SalesReps, false))
							{
								ThreadFailed = true;
							}
						}
						else
						{
							ThreadFailed = true;
						}

					}



					//clients' sales reps
					if (oReturnCode == ReturnCodes.Success && !ThreadFailed && oData.Vendor == null)
					{
						string ClientsSalesRepsSqlInsert = String.Empty;
						if (LoginSyncCategories.HasFlag(LoginSynchronizationCategories.SalesRep))
						{
							oReturnCode = this.RemoteDataAccess.FillClientsSalesRepClass(ref ClientsSalesRepsSqlInsert, LocalList);
						}
						else
						{
							oReturnCode = ReturnCodes.Success;
						}
						if (oReturnCode == ReturnCodes.Success)
						{
							if (!DataAccessToUse.AddClientsSalesRep(ClientsSalesRepsSqlInsert, LocalList))
							{
								ThreadFailed = true;
							}
						}
						else
						{
							ThreadFailed = true;
						}
					}


					//installers
					if (oReturnCode == ReturnCodes.Success && !ThreadFailed && oData.Vendor == null)
					{
						// do not show progress message when running in the background  
						// after login synchronization takes place 
						if (null != tb)
						{
							tb.Invoke(new ZALDETIAThreadBox.UpdateStatusMessageDelegate(tb.SetLabel), "Syncing installers");
						}

						ClientInstallersList ClientInstallers = new ClientInstallersList();
						if (LoginSyncCategories.HasFlag(LoginSynchronizationCategories.Installers))
						{
							oReturnCode = this.RemoteDataAccess.FillClientInstallersClass(LocalList, ref ClientInstallers);
						}
						else
						{
							oReturnCode = ReturnCodes.Success;
						}
						if (oReturnCode == ReturnCodes.Success)
						{
							if (!DataAccessToUse.AddClientInstallers(ClientInstallers, LocalList))
							{
								ThreadFailed = true;
							}
						}
						else
						{
							ThreadFailed = true;
						}
					}


					//promotions
					if (oReturnCode == ReturnCodes.Success && !ThreadFailed)
					{
						// do not show progress message when running in the background  
						// after login synchronization takes place 
						if (null != tb)
						{
							tb.Invoke(new ZALDETIAThreadBox.UpdateStatusMessageDelegate(tb.SetLabel), "Syncing promotions");
						}

						PromotionClientList ClientPromotions = new PromotionClientList();
						if (LoginSyncCategories.HasFlag(LoginSynchronizationCategories.Promotions))
						{
							oReturnCode = this.RemoteDataAccess.FillPromotionsForClients(ref ClientPromotions, LocalList, oData.Vendor);
						}
						else
						{
							oReturnCode = ReturnCodes.Success;
						}
						if (oReturnCode == ReturnCodes.Success)
						{
							if (!DataAccessToUse.AddPromotionClients(ClientPromotions, LocalList))
							{
								ThreadFailed = true;
							}
						}
						else
						{
							ThreadFailed = true;
						}
					}


					//promotion discount overrides
					if (oReturnCode == ReturnCodes.Success && !ThreadFailed)
					{
						PromotionClientDiscountOverrideList ClientPromoOverrides = new PromotionClientDiscountOverrideList();
						// This is the same flag test as HasFlag, written with a mask.
						if ((LoginSyncCategories & LoginSynchronizationCategories.SyncPromotionClientDiscountOverrides) == LoginSynchronizationCategories.SyncPromotionClientDiscountOverrides)
						{
							oReturnCode = this.RemoteDataAccess.FillPromotionDiscountOverridesForClients(ref ClientPromoOverrides, LocalList, oData.Vendor);
						}
						else
						{
							oReturnCode = ReturnCodes.Success;
						}
						if (oReturnCode == ReturnCodes.Success)
						{
							if (!DataAccessToUse.AddPromotionClientDiscountOverrides(ClientPromoOverrides, LocalList))
							{
								ThreadFailed = true;
							}
						}
						else
						{
							ThreadFailed = true;
						}
					}


					//client notes
					if (oReturnCode == ReturnCodes.Success && !ThreadFailed && oData.Vendor == null)
					{
						// do not show progress message when running in the background  
						// after login synchronization takes place 
						if (null != tb)
						{
							tb.Invoke(new ZALDETIAThreadBox.UpdateStatusMessageDelegate(tb.SetLabel), "Syncing notes");
						}

						ClientNoteList ClientNotes = new ClientNoteList();
						if (LoginSyncCategories.HasFlag(LoginSynchronizationCategories.ClientNotes))
						{
							oReturnCode = this.RemoteDataAccess.FillClientNotes(ref ClientNotes, this.User.UserID, oData.clientID);
						}
						else
						{
							oReturnCode = ReturnCodes.Success;
						}
						if (oReturnCode == ReturnCodes.Success)
						{
							if (!DataAccessToUse.AddClientNotes(ClientNotes, oData.clientID))
							{
								ThreadFailed = true;
							}
						}
						else
						{
							ThreadFailed = true;
						}
					}
					
					
					//price books
					if (oReturnCode == ReturnCodes.Success && !ThreadFailed && oData.Vendor == null)
					{
						// do not show progress message when running in the background  
						// after login synchronization takes place 
						if (null != tb)
						{
							tb.Invoke(new ZALDETIAThreadBox.UpdateStatusMessageDelegate(tb.SetLabel), "Syncing price books");
						}
						clsPriceBookList PriceBooks = new clsPriceBookList();
						PriceBookClientAssociationList PriceBookClients = null;

						if (LoginSyncCategories.HasFlag(LoginSynchronizationCategories.PriceBooks))
						{
							// PriceBookClients is filled by the remote call. When the category is
							// off it is given an empty list, so AddPriceBooks never gets null.
							oReturnCode = this.RemoteDataAccess.FillPriceBooks(ref PriceBooks, LocalList, ref PriceBookClients);
						}
						else
						{
							PriceBookClients = new PriceBookClientAssociationList();
							oReturnCode = ReturnCodes.Success;
						}

						if (oReturnCode == ReturnCodes.Success)
						{

							if (!DataAccessToUse.AddPriceBooks(PriceBooks, PriceBookClients, oData.clientID))
							{
								ThreadFailed = true;
							}
						}
						else
						{
							ThreadFailed = true;
						}
					}


                    //brand version filtering rules
                    if (oReturnCode == ReturnCodes.Success && !ThreadFailed && oData.Vendor == null)
                    {
                        // do not show progress message when running in the background  
                        // after login synchronization takes place 
                        if (null != tb)
                        {
                            tb.Invoke(new ZALDETIAThreadBox.UpdateStatusMessageDelegate(tb.SetLabel), "Syncing brand version filtering rules");
                        }
                        BrandVersionFilteringRuleList BrandVersionFilteringRules = null;

                        if (LoginSyncCategories.HasFlag(LoginSynchronizationCategories.BrandVersionFilterRule))
                        {
                            oReturnCode = this.RemoteDataAccess.FillBrandVersionFilteringRules(LocalList, ref BrandVersionFilteringRules);
                        }
                        else
                        {
                            BrandVersionFilteringRules = new BrandVersionFilteringRuleList();
                            oReturnCode = ReturnCodes.Success;
                        }

                        // Filtering rules switched off on the order site are treated as success,
                        // so the local rules are still written from whatever list came back.
                        if (oReturnCode == ReturnCodes.Success || oReturnCode == ReturnCodes.BRAND_FILTERING_RULES_DISABLED_ON_ORDER_SITE)
                        {
                            if (!DataAccessToUse.AddBrandVersionFilteringRules(BrandVersionFilteringRules, LocalList))
                            {
                                ThreadFailed = true;
                            }
                        }
                        else
                        {
                            ThreadFailed = true;
                        }
                    }


					//Installation charges 
					if (oReturnCode == ReturnCodes.Success && !ThreadFailed)
					{
						// do not show progress message when running in the background  
						// after login synchronization takes place 
						if (null != tb)
						{
							tb.Invoke(new ZALDETIAThreadBox.UpdateStatusMessageDelegate(tb.SetLabel), "Syncing installation category/charges");
						}

						InstallationCategoryList InstallationCategories = null;
						// clientIDs stays empty when the category is off, and that empty list is
						// passed to AddInstallationCategories.
						List<System.Guid> clientIDs = new List<Guid>();
						if (LoginSyncCategories.HasFlag(LoginSynchronizationCategories.InstallationCategories))
						{
							for(int i = 0; i < LocalList.Count; i++)
							{
								clientIDs.Add(LocalList[i].ClientID);
							}
							oReturnCode = this.RemoteDataAccess.GetInstallationCategories(ref InstallationCategories, true, -1, false, clientIDs, null);
						}
						else
						{
							InstallationCategories = new InstallationCategoryList();
							oReturnCode = ReturnCodes.Success;
						}

						if (oReturnCode == ReturnCodes.Success)
						{
							if (!DataAccessToUse.AddInstallationCategories(InstallationCategories, clientIDs))
							{
								ThreadFailed = true;
							}
						}
						else
						{
							ThreadFailed = true;
						}
					}


					//templates
					if (oReturnCode == ReturnCodes.Success && !ThreadFailed && oData.Vendor == null)
					{
						// do not show progress message when running in the background  
						// after login synchronization takes place 
						if (null != tb)
						{
							tb.Invoke(new ZALDETIAThreadBox.UpdateStatusMessageDelegate(tb.SetLabel), "Syncing templates");
						}

						clsTemplateList Templates = new clsTemplateList();

						if (LoginSyncCategories.HasFlag(LoginSynchronizationCategories.Templates))
						{
                            // LastSync limits the templates to those changed since the last sync
                            // of this client set. It is MinValue when the clients step did not
                            // run.
                            oReturnCode = this.RemoteDataAccess.FillTemplates(ref Templates, LocalList, LastSync);
						}
						else
						{
							oReturnCode = ReturnCodes.Success;
						}
						if (oReturnCode == ReturnCodes.Success)
						{
							if (!DataAccessToUse.AddTemplates(Templates))
							{
								ThreadFailed = true;
							}

							int numDone = 0;
							int numTotal = Templates.Count;

							// Lock all work for the template quotes
							System.Guid lockGuid = clsDataAccess.ObtainProcessingLockID(DataAccessToUse, null);

							try
							{
								QuoteDownloadBusinessLogic quoteDownloadBusinessLogic = new QuoteDownloadBusinessLogic(this.AppConfig, this.User, DataAccessToUse, lockGuid);

								foreach (clsTemplate template in Templates)
								{
									// numDone is counted before the label update, so the progress
									// reads "1/5" for the first template.
									++numDone;
									if (null != tb)
									{
										tb.Invoke(new ZALDETIAThreadBox.UpdateStatusMessageDelegate(tb.SetLabel), "Loading template " + numDone + "/" + numTotal + " from server");
									}
									if (!quoteDownloadBusinessLogic.DownloadTemplateQuote(template.QuoteID))
									{
										ThreadFailed = true;
									}
								}
							}
							finally
							{
								clsDataAccess.RemoveProcessingLockID(lockGuid, DataAccessToUse, null);
							}
						}
						else
						{
							ThreadFailed = true;
						}
					}

					// do not show progress message when running in the background  
					// after login synchronization takes place 
					if (null != tb)
					{
						tb.Invoke(new ZALDETIAThreadBox.UpdateStatusMessageDelegate(tb.SetLabel), "Syncing related clients");
					}

					//now sync any related clients
					foreach (Clients oClientRelation in ClientRelations)
					{
						// The recursive call passes the relation itself, so FillClientsClass is
						// skipped and relations are not expanded again.
						if (oClientRelation.ClientID != oData.clientID)
						{
							this.SyncClientData(oClientRelation.ClientID, oClientRelation, false, oData.Vendor);
						}
					}

					if (null != tb)
					{
						tb.Invoke(new ZALDETIAThreadBox.UpdateStatusMessageDelegate(tb.SetLabel), "Finished client sync");
					}

					// The sync time is stamped only when every step succeeded, so a partial sync
					// is retried on the next run.
					if (!ThreadFailed)
					{
						DataAccessToUse.UpdateLastClientSync(LocalList, DateTime.Now);
					}
				}
				
				// Vendor client data syncs only after a successful base sync. The recursive calls
				// pass a vendor, so they never reach this loop themselves.
				if (!ThreadFailed && oData.Vendor == null)
				{
					PKVendorList vendors = DataAccessToUse.GetActivePKVendors(true);

					if (vendors.Count > 0)
					{
						Dictionary<int, Guid> vendorClientIDs = DataAccessToUse.GetPKVendorClientIDs(oData.clientID);
						foreach (PKVendor vendor in vendors)
						{
							Guid vendorClientID;
							if (vendorClientIDs.TryGetValue(vendor.ID, out vendorClientID))
							{
								ThreadFailed = !SyncClientData(vendorClientID, null, false, vendor);
								// The first vendor that fails stops the remaining vendor syncs.
								if (ThreadFailed) break;
							}
						}
					}
				}
			}
			catch(Exception e)
			{
				// Any exception marks the sync failed. The exception is kept so the caller can
				// rethrow it.
				ThreadFailed = true;

				//store the exception
				oData.error = e;
			}

			oData.failed = !ThreadFailed;
		}


		//since the client structure is a singleton within the ApplicationObject class, when we clear the cache 
		//expect it to be creating time - it will get initialized every time a new record is selected on the open
		//client form
		public void ClearCacheDateTime()
		{
			this.m_dtLastLoggedTimeStamp = System.DateTime.MinValue;
			this.m_dtUserLastLoggedIn = System.DateTime.MinValue;
		}

		#endregion

		/// <summary>Get hold of dirty data from quote.</summary>
		public void GetQuoteDirtyData(clsQuotation oQuote)
		{
			if (this.FireAcquireDirtyQuoteData != null)
			{
				this.FireAcquireDirtyQuoteData(oQuote);
			}
		}
		
		
		/// <summary>Propigate the Dirty Data closing information to all listening objects.</summary>
		/// <remarks>This method signifies the time at which it will be too late to send dirty data.</remarks>
		public void ClosingQuote()
		{
			if (this.QuoteClosed != null)
			{
				this.QuoteClosed();
			}
		}

		private void InitializeSpecialOrderStatuses()
		{
			if (this.oAC.UseDynamicSpecialOrderStatus)
			{
				try
				{
					// Local statuses win over SQL ones. Any load error leaves an empty list
					// instead of throwing.
					if (this.oLD != null)
					{
						m_oSpecialOrderStatuses = this.oLD.GetSpecialOrderStatuses();
					}
					else if (this.RemoteDataAccessSQL != null)
					{
						m_oSpecialOrderStatuses = this.RemoteDataAccessSQL.GetSpecialOrderStatuses();
					}
					else
					{
						m_oSpecialOrderStatuses = new SpecialOrderStatusList();
					}
				}
				catch
				{
					m_oSpecialOrderStatuses = new SpecialOrderStatusList();
				}
			}
			else
			{
				m_oSpecialOrderStatuses = new SpecialOrderStatusList();
			}
		}

        public void InitializedVersionFilterRules()
        {
            if (this.RemoteDataAccessSQL != null &&
                !string.IsNullOrEmpty(this.CustomerIntegrationStoreNumber))
            {
                // Brand rules are loaded only when the server has catalog version filtering
                // enabled. Otherwise the dictionary keeps its earlier contents.
                if ( this.RemoteDataAccessSQL.CatalogVersionFilteringRulesEnabled )
                {
                    m_oCurrentBrandVersionFilterRules = this.RemoteDataAccessSQL.GetBrandVersionFilteringRulesByClientIntegrationID(this.CustomerIntegrationStoreNumber, 
                                                                                   VersionType.Catalog);

                    System.Guid configuratorID = this.LocalDataAccess.GetConfiguratorID(ConfiguratorTypes.WindowAndDoor);

                    foreach (var brandFilterRuleKvp in m_oCurrentBrandVersionFilterRules)
                    {
                        var clientID = brandFilterRuleKvp.Key;

                        // The loop walks backwards so RemoveAt does not shift entries that have
                        // not been visited yet. Only list items change, not dictionary keys, so
                        // enumerating the dictionary stays valid.
                        for (int i = m_oCurrentBrandVersionFilterRules[clientID].Count - 1; i >= 0; i--)
                        {
                            var filterRule = m_oCurrentBrandVersionFilterRules[clientID][i];
                            var brandIDs = new List<int>();
                            brandIDs.Add(filterRule.BrandID);
                            var remoteUnits = new CPBrandList();

                            // A rule whose version is not installed locally is replaced by the
                            // first available version that is installed. If none is installed the
                            // rule is dropped.
                            if (!this.LocalDataAccess.CheckForPKVersion(configuratorID, filterRule.BrandVersion, true, false, brandIDs, true, out remoteUnits))
                            {
                                var versionList = this.RemoteDataAccessSQL.GetAvailableBrandVersionsByClient(clientID, filterRule.BrandID, filterRule.BrandVersion);
                                VersionFilterRule versionFilterRule = null;

                                foreach (VersionFilterRule versionFilter in versionList)
                                {
                                    if (this.LocalDataAccess.CheckForPKVersion(configuratorID, versionFilter.BrandVersion, true, false, brandIDs, true, out remoteUnits))
                                    {
                                        versionFilterRule = versionFilter;
                                        break;
                                    }
                                }
                                

                                if (versionFilterRule == null)
                                {
                                    m_oCurrentBrandVersionFilterRules[clientID].RemoveAt(i);
                                }
                                else
                                {
                                    m_oCurrentBrandVersionFilterRules[clientID][i] = versionFilterRule;
                                }

                            } 
                        }
                    }
                }

                // The centralized product filter rules are taken from the server without checking
                // for a local install.
                if (this.AppConfig.EnableProductFilterVersionFilteringRules)
                {
                    //NOTE: centralized product filtering does not yet have the version installed locally check;
                    m_oCurrentCentralizedProductFilterVersionRules = this.RemoteDataAccessSQL.GetBrandVersionFilteringRulesByClientIntegrationID(
                                                                                        this.CustomerIntegrationStoreNumber,
                                                                                        VersionType.CentralizedProductFilterVersion);
                }
            }
        }

        public CustomerPriceItemList GetApplicablePromotions( CustomerPriceItemList currentPromotionList, CustomerPriceItem tieredPromotion)
        {
            CustomerPriceItemList applicablePromotions = new CustomerPriceItemList();
            // For a tiered promotion, the result holds the non-promotional per- or
            // all-manufacturer tier items of the same brand plus the tiered promotion itself.
            // Otherwise every item without the full Tiered bit set is kept.
            if (tieredPromotion != null)
            {
                //if the promotion was the tiered promotion, we need to 
                //remove the other lower tiered promotions, and conditional
                //promotions, since they aren't needed for the line item
                foreach (var promo in currentPromotionList)
                {
                    var promoType = promo.DeterminePricingType();
                    if ( !promo.Promotional && 
                         promo.BrandID == tieredPromotion.BrandID && 
                         (promoType == CustomerPriceItem.Types.LineItemMaster_PerManufacturerTier ||
                          promoType == CustomerPriceItem.Types.LineItemMaster_AllManufacturerTier))
                    {
                        applicablePromotions.Add(promo);
                    } 
                }

                applicablePromotions.Add(tieredPromotion);
            }
            else
            {
                foreach (var promo in currentPromotionList)
                {
                    // The mask test needs all bits of Tiered, so an item that
                    // carries only some of them is still added.
                    if ((promo.Type & CustomerPriceItem.Types.Tiered) != CustomerPriceItem.Types.Tiered )
                    {
                        //add any promotions that are not tiered
                        applicablePromotions.Add(promo);
                    } 
                }
            }

            return  applicablePromotions;
        }

		public void UpdateMarginFromQuote(clsLineItemMaster LIM, IPriceFields oLI, clsQuotation Quote, bool RespectPriceLock, bool RecurseThroughChildren, bool UseCustomerListPriceCodes)
		{
			UpdateMarginFromQuote(LIM, oLI, Quote, RespectPriceLock, RecurseThroughChildren, UseCustomerListPriceCodes, null);
		}
		
		public void UpdateMarginFromQuote(clsLineItemMaster LIM, IPriceFields oLI, clsQuotation Quote, bool RespectPriceLock, bool RecurseThroughChildren, bool UseCustomerListPriceCodes, CustomerPriceItem tieredPromotion)
		{
			bool bTwoStep = false;
			bool bTwoStepUser = false;
			UserContexts userContext = UserContexts.NotApplicable;
			// A missing line item master gives brand -1.
			int brandID = LIM != null ? LIM.BrandID : -1;
			if (this.oUO != null)
			{
				bTwoStepUser = this.oUO.ValidateSecurity("TwoStepUser");
				bTwoStep = this.oUO.ValidateSecurity("TwoStep");
				userContext = User.UserContext;
			}

            CustomerPriceItemList promos = null;
            if (AppConfig.EnablePricingProfiles && 
                Quote.PricingProfile != null)
            {
                // Pricing profile items are passed only when profiles are enabled and the quote
                // has one; otherwise null is passed.
                promos = Quote.PricingProfile.GetCustomerPriceItems(brandID);
            } 

            CustomerPriceItemList customerPromos = GetApplicablePromotions(Quote.CustomerPriceItems, tieredPromotion);
			
			ZALDETIA.CommonLibrary.Pricing.UpdateMargin(oLI, customerPromos, bTwoStepUser, bTwoStep, Quote.MarkupType, Quote.QuoteType, this.AppConfig.UseCustomerListPrice, RespectPriceLock, RecurseThroughChildren, UseCustomerListPriceCodes, Quote.CustomerListPriceCodePreferences, Quote.DiscountCodePreferences, this.AppConfig.UseBestDiscountCodePercentage, userContext, brandID, AppConfig.CopyDealerPriceToCustomerPriceForManualLines, Quote.TwoStepCompanyMarkupPriceType, Quote.TwoStepCompanyDiscounts, promos);
		}

		/// <summary>An alternate way to call UpdateMargin, the method below.  Included as a convience for the endless calls that will not need the interface oLi
		/// paramater.</summary>
		public void UpdateMarginFromQuote(clsLineItemMaster LIM, clsQuotation Quote, bool RespectPriceLock, bool UseCustomerListPriceCodes)
		{
			UpdateMarginFromQuote( LIM, Quote, RespectPriceLock, UseCustomerListPriceCodes, null);
		}

		/// <summary>This updates the pricing values in the CUSTOMER margin column.  This will <b>only</b> update the 
		/// customer pricinginformation (i.e., list price, list, list price, planned margins, etc.)   This will not
		/// update the dealer pricing information.  As a result, this can be called wherever to update the customer
		/// information without lumping the calls together.</summary>
		/// <remarks>This method directly calls the static ZALDETIA.CommonLibrary.Pricing.UpdateMargin.</remarks>
		/// <param name="LIM">The line item that has to have it's custom pricing information update.</param>
		/// <param name="Quote">The quote that the line item resides in.</param>
		public void UpdateMarginFromQuote(clsLineItemMaster LIM, clsQuotation Quote, bool RespectPriceLock, bool UseCustomerListPriceCodes, CustomerPriceItem tieredPromotion)
		{
			bool bTwoStep = false;
			bool bTwoStepUser = false;
			UserContexts userContext = UserContexts.NotApplicable;
			if (this.oUO != null)
			{
				// This overload reads LIM.DealerVendor, so LIM and its DealerVendor must not be
				// null when a user is set.
				bTwoStepUser = this.oUO.ValidateSecurity("TwoStepUser", LIM.DealerVendor.VendorID);
				bTwoStep = this.oUO.ValidateSecurity("TwoStep", LIM.DealerVendor.VendorID);
				userContext = User.UserContext;
			}

            CustomerPriceItemList promos = null;
            if (AppConfig.EnablePricingProfiles &&
                Quote.PricingProfile != null)
            {
                promos = Quote.PricingProfile.GetCustomerPriceItems(LIM.BrandID);
            }

			CustomerPriceItemList customerPromos = GetApplicablePromotions(Quote.CustomerPriceItems, tieredPromotion);

			ZALDETIA.CommonLibrary.Pricing.UpdateMargin(LIM, customerPromos , bTwoStepUser, bTwoStep, Quote.MarkupType, Quote.QuoteType, this.AppConfig.UseCustomerListPrice, RespectPriceLock, UseCustomerListPriceCodes, Quote.CustomerListPriceCodePreferences, Quote.DiscountCodePreferences, this.AppConfig.UseBestDiscountCodePercentage, userContext, this.AppConfig.CopyDealerPriceToCustomerPriceForManualLines, Quote.TwoStepCompanyMarkupPriceType, Quote.TwoStepCompanyDiscounts, promos);
		}

        public HashSet<CustomerPriceItem> GetAvailablePromotionListForQuote(clsQuotation quote)
        {
            HashSet<CustomerPriceItem> availablePromotions = new HashSet<CustomerPriceItem>();
            foreach (clsLineItemMaster LIMaster in quote.LineItemMasters)
            {
                var lineMasterPromos = Pricing.GetAvailableCustomerListToCustomerPromotions(LIMaster, 
                                                                                            quote.CustomerPriceItems);
                foreach (var promo in lineMasterPromos)
                {
                    if (!availablePromotions.Contains(promo))
                    {
                        availablePromotions.Add(promo);
                    }
                }
            }

            var appliedPromotions = GetAppliedPromotionsForQuote(quote);
            foreach (var availablePromo in availablePromotions)
            {
                foreach (var appliedPromo in appliedPromotions)
                {
                    // An available promotion counts as manually applied when an applied one
                    // matches its description, start date and end date. Ids are not compared.
                    if (appliedPromo.Description == availablePromo.Description &&
                        appliedPromo.StartDate == availablePromo.StartDate &&
                        appliedPromo.EndDate == availablePromo.EndDate)
                    {
                        availablePromo.ManuallyApplied = true;
                        break;
                    }
                }
            }

            return availablePromotions;
        }

        private List<AppliedCustomerPromotion> GetAppliedPromotionsForQuote(clsQuotation quote)
        {
            List<AppliedCustomerPromotion> appliedCustomerPromotions = new List<AppliedCustomerPromotion>();
            if (quote.LineItemMasters != null && quote.LineItemMasters.Count > 0)
            {
                foreach (clsLineItemMaster rootLineItemMaster in quote.LineItemMasters)
                {
                    GetAppliedPromotionsForLineItemMaster(rootLineItemMaster, appliedCustomerPromotions);
                }
            }

            return appliedCustomerPromotions;
        }

        /// <summary>
        /// Children are collected before this master's own line items, depth first, into the shared
        /// list passed in.
        /// </summary>
        private List<AppliedCustomerPromotion> GetAppliedPromotionsForLineItemMaster(clsLineItemMaster lineItemMaster, List<AppliedCustomerPromotion> appliedPromos)
        {
            if (lineItemMaster.LineItemMasters != null && lineItemMaster.LineItemMasters.Count > 0)
            {
                foreach (clsLineItemMaster childLineItemMaster in lineItemMaster.LineItemMasters)
                {
                    GetAppliedPromotionsForLineItemMaster(childLineItemMaster, appliedPromos);
                }
            }

            if (lineItemMaster.LineItems != null && lineItemMaster.LineItems.Count > 0)
            {
                foreach (clsLineItem li in lineItemMaster.LineItems)
                {
                    foreach (AppliedCustomerPromotion appliedPromo in li.AppliedCustomerPromotions)
                    {
                        appliedPromos.Add(appliedPromo);
                    }
                }
            }

            return appliedPromos;
        }

        public bool HideCustomerPrice( Guid ClientID, bool ignoreUserPreference )
        {
            bool bHideCustomerPrice = false;

            if (this.User != null)
            {
                // The user preference is honoured unless ignoreUserPreference is set. The
                // HideCustomerPrice security right hides prices regardless.
                bHideCustomerPrice = (this.User.ApplicationPreferences.HideCustomerPricing && !ignoreUserPreference) ||
                    this.User.ValidateSecurity("HideCustomerPrice");
            }

            // The client's TwoStep field is read only when nothing hid the price yet, a client is
            // given, and the user is not two-step but holds HideTwoStepCustomerPrice. Only the
            // exact value "1" hides the price.
            if ( !bHideCustomerPrice && 
                (ClientID != System.Guid.Empty) &&
                (this.User != null) &&
                 !this.User.TwoStep &&
                 this.User.ValidateSecurity("HideTwoStepCustomerPrice") )
            {
                string value = this.oDataAccess.GetClientFieldAsString(ClientID, "TwoStep");
                if ( !String.IsNullOrEmpty( value ) && value.Equals("1"))
                {
                    bHideCustomerPrice = true;
                }
            }

            return bHideCustomerPrice;
        }


		public bool UseCustomerListPriceCodes( Guid ClientID )
		{
			bool bUseCustomerPriceCodes;
			
			if( ClientID != System.Guid.Empty )
			{
				string CustomerPriceCodes = this.oDataAccess.GetClientFieldAsString(ClientID, "UseCustomerListPriceCodes");
					
				// Any non-empty value other than "0" turns customer price codes on. The per-client
				// value is read on every call; only the no-client path is cached, per user.
				if ( CustomerPriceCodes.Length > 0 && !CustomerPriceCodes.Equals("0") )
				{
					bUseCustomerPriceCodes = true;
				}
				else
				{
					bUseCustomerPriceCodes = false;
				}
			}
			//If there is no user, set to false
			else if ( oUO == null || oUO.UserID == System.Guid.Empty)
			{
				bUseCustomerPriceCodes = false;
			}
				//if we have the value cached for this user, bail with it.
			else if ( oUseCustomerListPriceForUser.ContainsKey( oUO.UserID ) )
			{
				bUseCustomerPriceCodes = oUseCustomerListPriceForUser[ oUO . UserID ];
			}
			else //Cache the value and return it.
			{
				// The per-user value is cached for the life of this object. Clones made through
				// SetProperties do not copy this cache.
				bUseCustomerPriceCodes = oDataAccess.UseCustomerListPriceCodesForUser( oUO.UserID, oUO.Manufacturer);
				oUseCustomerListPriceForUser[ oUO . UserID ] = bUseCustomerPriceCodes;
			}

			return bUseCustomerPriceCodes;
		}
		
		public Dictionary<Guid, bool> UseCustomerListPriceCodesCache
		{
			get { return oUseCustomerListPriceForUser; }
		}

		/// <summary>This is used when the user changes along the leftmost column to not show line items,
		/// but show the summary and left side only.</summary>
		public bool UserCanChangeInstallableFlag(clsQuotation Quote)
		{
			bool bAllow = true;
			WhenToEnableQuoteInstallable enums = this.oAC.WhenToEnableQuoteInstallable;

			//first check for mfg security
			if (( enums & WhenToEnableQuoteInstallable.Manufacturer) == WhenToEnableQuoteInstallable.Manufacturer)
			{
				// With both flags set, both checks must pass. The server is asked only when the
				// manufacturer check allowed it.
				bAllow = this.oUO.Manufacturer;
			}
			
			//then hit the server for info.
			if (bAllow && (enums & WhenToEnableQuoteInstallable.ClientHasInstaller) == WhenToEnableQuoteInstallable.ClientHasInstaller)
			{
				bAllow = this.oDataAccess.GetWhetherClientAssociatedWithInstaller(Quote.ClientID);
			}

			return bAllow;
		}

		/// <summary>
		/// use to clone the current appobject.  Required for things like customizable launch
		/// </summary>
		/// <returns></returns>
		public clsApplicationObject Clone(ApplicationObjectCreationParams param)
		{
			clsApplicationObject oAppObjectClone = new clsApplicationObject(param);
			this.SetProperties(oAppObjectClone);

			return oAppObjectClone;
		}

		/// <summary>
		/// use to clone the current appobject.  Required for things like customizable launch
		/// </summary>
		/// <returns></returns>
		public clsApplicationObject Clone()
		{
			clsApplicationObject oAppObjectClone = new clsApplicationObject(new ApplicationObjectCreationParams
			{
                AppConfig = AppConfig,
			    User = this.User.Clone(),
			    AppPath = m_sAppPath
			});
			this.SetProperties(oAppObjectClone);

			return oAppObjectClone;
		}

		/// <summary>
		/// Clones share the same data access, log and monitor objects as this instance, so
		/// disposing either one disposes what the other uses.
		/// </summary>
		private void SetProperties(clsApplicationObject oAppObjectClone)
		{
			oAppObjectClone.m_oCachedPreferenceGroup = m_oCachedPreferenceGroup;
			oAppObjectClone.ConfiguratorLatestVersions = this.ConfiguratorLatestVersions;
			oAppObjectClone.DataAccess = this.DataAccess;
			oAppObjectClone.m_oErrorLog = this.m_oErrorLog;
			oAppObjectClone.LocalDataAccess = this.LocalDataAccess;
			oAppObjectClone.LocalDataEncryptionKey = this.LocalDataEncryptionKey;
			oAppObjectClone.m_oLogUtility = this.m_oLogUtility;
			// The network monitor is shared so the clone reports the same network state. The
			// clone's version and catalog monitors start empty.
			oAppObjectClone.m_oMonitorThread = this.m_oMonitorThread;
			oAppObjectClone.PKTestDataAccess = this.PKTestDataAccess;
			oAppObjectClone.QuoteReOpen = this.QuoteReOpen;
			oAppObjectClone.QuoteSaveSecondPass = this.QuoteSaveSecondPass;
			oAppObjectClone.RemoteDataAccess = this.RemoteDataAccess;
			oAppObjectClone.RemoteDataAccessSQL = this.RemoteDataAccessSQL;
			oAppObjectClone.RunningFromTestHarness = this.RunningFromTestHarness;
			oAppObjectClone.RunningRemoteVendorFunction = this.RunningRemoteVendorFunction;
			oAppObjectClone.SpecialOrderStatuses = this.SpecialOrderStatuses;
			oAppObjectClone.ThreadDataAccess = this.ThreadDataAccess;
			oAppObjectClone.VendorDefinitionList = this.VendorDefinitionList;
			oAppObjectClone.VendorProcessList = this.VendorProcessList;
			oAppObjectClone.VendorMode = this.VendorMode;
			oAppObjectClone.VendorModePortFile = this.VendorModePortFile;
			oAppObjectClone.VersionIDNoAppDomain = this.VersionIDNoAppDomain;
			oAppObjectClone.CachedClientOrderIntegrationData = this.CachedClientOrderIntegrationData;
			oAppObjectClone.ActiveRemotingConfig = this.ActiveRemotingConfig;

			// Event delegates are copied as they are now; handlers added to either object later
			// are not seen by the other.
			oAppObjectClone.QuoteClosed = this.QuoteClosed;
			oAppObjectClone.NetworkStatusChanged = this.NetworkStatusChanged;
			oAppObjectClone.FireAcquireDirtyQuoteData = this.FireAcquireDirtyQuoteData;
			oAppObjectClone.ParadigmGuid = this.ParadigmGuid;

            oAppObjectClone.CurrentBrandVersionFilterRules = this.CurrentBrandVersionFilterRules;
            oAppObjectClone.CurrentCentralizedProductFilterVersionRules = this.CurrentCentralizedProductFilterVersionRules;

            oAppObjectClone.TranslationConfig = this.TranslationConfig;
		}

	    public int GetLatestVersionForBrand(int brandID, Guid clientID)
	    {
	        var latestBrandVersion = -1;

            //NOTE: We are relying on the server to correctly determine authorization for this date.
            //if the client and all it's affiliates are not authorized for the filtering rules, this
            //will be empty
            if (CurrentBrandVersionFilterRules != null && CurrentBrandVersionFilterRules.Count > 0)
            {
                if (CurrentBrandVersionFilterRules.ContainsKey(clientID))
                {
                    var rule = CurrentBrandVersionFilterRules[clientID].Find(match => match.BrandID == brandID);
                    if (rule != null)
                    {
                        latestBrandVersion = rule.BrandVersion;
                    }
                }
            }
            else
            {
                // Local data is preferred; the active data access is used only when no local store
                // exists.
                VersionFilterRuleList rules = (this.LocalDataAccess ?? this.DataAccess).GetBrandVersionFilteringRules(clientID, VersionType.Catalog);
                latestBrandVersion = -1;
                var rule = rules.Find(r => r.BrandID == brandID);
                if (rule != null)
                {
                    latestBrandVersion = rule.BrandVersion;
                }
            }

	        return latestBrandVersion;
	    }

	    public bool LinePKVersionIsNotLatest(Guid clientID, CommonLibrary.ConfiguratorStruct cs, int brandID, Guid lineVersionID, int lineVersionNumber)
	    {
	        var latestConfiguratorVersion = cs.Version;
	        var latestFilterVersion = -1;
	        bool applicableToFiltering = false;
            if ((ConfiguratorTypes)cs.ConfiguratorType == ConfiguratorTypes.WindowAndDoor && 
                this.LocalDataAccess != null && 
                this.DataAccess.CatalogVersionFilteringRulesEnabled)
            {
                applicableToFiltering = true;
                latestFilterVersion = GetLatestVersionForBrand(brandID, clientID);
                // Only a positive filter version replaces the configurator's latest version id.
                if (latestFilterVersion > 0)
                {
                    latestConfiguratorVersion = this.LocalDataAccess.GetConfiguratorVersionID(latestFilterVersion, cs.ConfiguratorType);
                }
            }

			// The line is out of date when its version id differs, or, when filtering applies,
			// when its version number differs from the filtered one.
			if (lineVersionID != latestConfiguratorVersion || 
                (applicableToFiltering && lineVersionNumber != latestFilterVersion))
	        {
	            return true;
	        }
	        return false;
	    }

	    public Dictionary<Guid, List<VersionFilterRule>> CurrentBrandVersionFilterRules
        {
            get {return m_oCurrentBrandVersionFilterRules;}
            set { m_oCurrentBrandVersionFilterRules = value; }
        }

        public Dictionary<Guid, List<VersionFilterRule>> CurrentCentralizedProductFilterVersionRules
        {
            get { return m_oCurrentCentralizedProductFilterVersionRules; }
            set { m_oCurrentCentralizedProductFilterVersionRules = value; }
        }

		public static int GetUserLicense(string sModuleToCheck, clsUser user, clsApplicationConfiguration appConfig)
		{
			int CurrentLicense = -1;

			//manufacturers never have limited licenses
			if (user != null && user.Manufacturer)
			{
				return (int)UserLicense.Quotes;
			}

			//dealer system never trigger component mode or cross sell module errors
			if (appConfig != null && appConfig.DealerSystem)
			{
				return (int)UserLicense.Quotes;
			}

			//mobile mode never has limited licenses
			if (user != null && user.UserContext != UserContexts.Standard)
			{
				return (int)UserLicense.Quotes;
			}

			//if it's passed in as an string, we can convert it safely.  we have to do it like this, because Convert strives for robustness
			//which prevents us from determining if a number is not convertable safely, when not using try/catch blocks (the exact type of
			//thing vb customers like)
			if (user != null && user.LicenseIDs[sModuleToCheck] != null && 
				!int.TryParse(user.LicenseIDs[sModuleToCheck].Value, out CurrentLicense))
			{
				CurrentLicense = -1;
			}

			return CurrentLicense;
		}

		public int GetUserLicense(string sModuleToCheck)
		{
			return GetUserLicense(sModuleToCheck, this.User, this.AppConfig);
		}

        /// <summary>
        /// This gets viewed as a useful concept by our customers, this is the folder that is used by the assembly to execute,
        /// so thereby is useful to the customer to determine
        /// NOTE: We had a customer use this property to get to their "external" or "integrated" website files.
        /// </summary>
        public string RootPKPath
        {
            get
            {
                if (!m_bRootPKPathSet)
                {
                    m_sRootPKPath = m_sAppPath;
                    m_bRootPKPathSet = true;
                }

                return m_sRootPKPath;
            }
        }

		public string AppPath
		{
			get{ return this.m_sAppPath; }
		}

		public System.Guid ParadigmGuid
		{
			get { return this.m_gParadigmGuid; }
			set { this.m_gParadigmGuid = value; }
		}

		public ClientOrderIntegrationData CachedClientOrderIntegrationData { get; set; }

		public void SavePKCacheInformation()
		{
            // Only the window-and-door cache is saved.
            if (ApplicationObject.clsApplicationObject.ConfiguratorPKCaches != null &&
                ApplicationObject.clsApplicationObject.ConfiguratorPKCaches.Count > 0 &&
                ApplicationObject.clsApplicationObject.ConfiguratorPKCaches.ContainsKey(ZALDETIA.CommonLibrary.ConfiguratorTypes.WindowAndDoor))
            {
                IWindowAndDoorPKCache cache = (IWindowAndDoorPKCache)ApplicationObject.clsApplicationObject.ConfiguratorPKCaches[ZALDETIA.CommonLibrary.ConfiguratorTypes.WindowAndDoor].PKDataCache;

                cache.Save(ZALDETIA.ApplicationPrefs.ApplicationPrefs.PreferencesDirectory + @"\PKCacheMRU.dat");
            }
		}

		public void SavePKCachePerformanceInformation()
		{
			if (ApplicationObject.clsApplicationObject.ConfiguratorPKCaches != null &&
				ApplicationObject.clsApplicationObject.ConfiguratorPKCaches.Count > 0 &&
				ApplicationObject.clsApplicationObject.ConfiguratorPKCaches.ContainsKey(ZALDETIA.CommonLibrary.ConfiguratorTypes.WindowAndDoor))
			{
				IWindowAndDoorPKCache cache = (IWindowAndDoorPKCache)ApplicationObject.clsApplicationObject.ConfiguratorPKCaches[ZALDETIA.CommonLibrary.ConfiguratorTypes.WindowAndDoor].PKDataCache;

				int pKCacheGrillesAppLimitHits = cache.GetPKCacheHits(LimitedCachingObjectType.GrilleApp);
				int pKCacheGrillePatternLimitHits = cache.GetPKCacheHits(LimitedCachingObjectType.GrillePattern);
				int pKCacheWindowsLimitHits = cache.GetPKCacheHits(LimitedCachingObjectType.Window);

				int pKCacheGrillesAppLimitMisses = cache.GetPKCacheMisses(LimitedCachingObjectType.GrilleApp);
				int pKCacheGrillePatternLimitMisses = cache.GetPKCacheMisses(LimitedCachingObjectType.GrillePattern);
				int pKCacheWindowsLimitMisses = cache.GetPKCacheMisses(LimitedCachingObjectType.Window);

				// Hits and misses are recorded only for caches with a positive limit and some
				// activity. Counters are cleared either way.
				if (this.AppConfig.PKCacheGrilleAppLimit > 0)
				{
					if (pKCacheGrillesAppLimitHits > 0 || pKCacheGrillesAppLimitMisses > 0)
					{
						this.InsertPerformanceRecordOperationTotals(OperationType.PKCacheGrilleAppHit, true, ZALDETIA.CommonLibrary.ConfiguratorTypes.WindowAndDoor, pKCacheGrillesAppLimitHits, true);
						this.InsertPerformanceRecordOperationTotals(OperationType.PKCacheGrilleAppMiss, true, ZALDETIA.CommonLibrary.ConfiguratorTypes.WindowAndDoor, pKCacheGrillesAppLimitMisses, true);
					}
				}
				
				if (this.AppConfig.PKCacheGrillePatternLimit > 0)
				{
					if (pKCacheGrillePatternLimitHits > 0 || pKCacheGrillePatternLimitMisses > 0)
					{
						this.InsertPerformanceRecordOperationTotals(OperationType.PKCacheGrillePatternHit, true, ZALDETIA.CommonLibrary.ConfiguratorTypes.WindowAndDoor, pKCacheGrillePatternLimitHits, true);
						this.InsertPerformanceRecordOperationTotals(OperationType.PKCacheGrillePatternMiss, true, ZALDETIA.CommonLibrary.ConfiguratorTypes.WindowAndDoor, pKCacheGrillePatternLimitMisses, true);
					}
				}
				
				if (this.AppConfig.PKCacheWindowLimit > 0)
				{
					if (pKCacheWindowsLimitHits > 0 || pKCacheWindowsLimitMisses > 0)
					{
						this.InsertPerformanceRecordOperationTotals(OperationType.PKCacheWindowHit, true, ZALDETIA.CommonLibrary.ConfiguratorTypes.WindowAndDoor, pKCacheWindowsLimitHits, true);
						this.InsertPerformanceRecordOperationTotals(OperationType.PKCacheWindowMiss, true, ZALDETIA.CommonLibrary.ConfiguratorTypes.WindowAndDoor, pKCacheWindowsLimitMisses, true);
					}
				}

				cache.ClearCacheHitsAndMisses();
			}
		}
		
		public void UpdatePerformanceData(CustomCodeInfo CustomCodeInfo)
		{
			lock (this.m_oPerformanceDataLock)
			{
				this.m_oPerformanceData.CustomCodeInfo.Add(CustomCodeInfo);
			}
		}

		public void GetAndClearPerformanceDataObjects(out ParadigmPerformanceData PPD, out ConfiguratorPerformanceData CPPD)
		{
			PPD = null;
			CPPD = null;
			lock (m_oPerformanceDataLock)
			{
				// Objects with data are handed to the caller and replaced with empty ones under
				// the lock, so no entry lands in a handed-off object.
				if (m_oPerformanceData.HasData)
				{
					PPD = m_oPerformanceData;
					m_oPerformanceData = new ParadigmPerformanceData();
				}
				if (m_oConfiguratorPerformanceData.HasData)
				{
					CPPD = m_oConfiguratorPerformanceData;
					m_oConfiguratorPerformanceData = new ConfiguratorPerformanceData();
				}
			}
		}
		
		public PreferenceGroupList RetrievePreferenceGroups(System.Guid ClientID, System.Guid ParentClientID)
		{
			PreferenceGroupList PrefGroupsList;
			// The cache is keyed on both client ids; changing either reloads the groups.
			if (this.m_oCachedPreferenceGroup.PreferenceGroups == null || ClientID != this.m_oCachedPreferenceGroup.ClientID || ParentClientID != this.m_oCachedPreferenceGroup.ParentClientID)
			{
				// The allowed brands are read again from data access on every reload.
				PrefGroupsList = PreferenceGroupHelper.LoadGroups(this, CommonLibrary.PreferenceTypes.Client, ClientID, ParentClientID, this.User, this.DataAccess.GetBrandsAllowed(this.AppConfig.BrandFilter, this.User.UserID, ClientID, true), AppConfig.UseProductGroupDates, true);
				this.m_oCachedPreferenceGroup.ClientID = ClientID;
				this.m_oCachedPreferenceGroup.ParentClientID = ParentClientID;
				this.m_oCachedPreferenceGroup.PreferenceGroups = PrefGroupsList;
			}
			else
			{
				PrefGroupsList = this.m_oCachedPreferenceGroup.PreferenceGroups;
			}
			return PrefGroupsList;
		}

		private class PreferenceGroupsCache
		{
			public Guid ClientID { get; set; }
			public Guid ParentClientID { get; set; }
			public PreferenceGroupList PreferenceGroups { get; set; }
		}

		internal class ClientSyncData
		{
			public Clients client;
			public System.Guid clientID;
			public Exception error;
			public bool failed;
			public ZALDETIAThreadBox threadeddialog;
			public PKVendor Vendor;

			public static void SetThreadedDialog(object data, ZALDETIAThreadBox threadedDialog)
			{
				((ClientSyncData)data).threadeddialog = threadedDialog;
			}
		}

        #region Installed Cultures

		public CultureInfo[] InstalledCultures
		{
			get
			{
				if (m_alInstalledCultures == null)
				{
					m_alInstalledCultures = CultureInfo.GetCultures(CultureTypes.InstalledWin32Cultures);
				}
				return m_alInstalledCultures;
			}
		}

		#endregion Installed Cultures

		#region PerformanceData

		/// <summary> This method is used to insert a performance record.</summary>
		/// <remarks>none.</remarks>
		/// <summary>A timed record of the application's own work (not configurator data).</summary>
		public void InsertPerformanceRecordTimed(DateTime StartTime, DateTime EndTime, PerformanceData.TimedInfoOperation Operation, bool LocalOperation, ConfiguratorTypes ConfiguratorType)
		{
			InsertPerformanceRecordTimed(StartTime, EndTime, Operation, LocalOperation, ConfiguratorType, false, null);
		}

		/// <summary>One use of an operation of the application's own (not configurator data).</summary>
		public void InsertPerformanceRecordOperationTotals(PerformanceData.OperationType Operation, bool LocalOperation, ConfiguratorTypes ConfiguratorType)
		{
			InsertPerformanceRecordOperationTotals(Operation, LocalOperation, ConfiguratorType, 1, false, null, string.Empty);
		}

		public void InsertPerformanceRecordTimed(DateTime StartTime, DateTime EndTime, PerformanceData.TimedInfoOperation Operation, bool LocalOperation, ConfiguratorTypes ConfiguratorType, bool IsConfiguratorData)
		{
			InsertPerformanceRecordTimed(StartTime, EndTime, Operation, LocalOperation, ConfiguratorType, IsConfiguratorData, null);
		}
		
		public void InsertPerformanceRecordTimed(DateTime StartTime, DateTime EndTime, PerformanceData.TimedInfoOperation Operation, bool LocalOperation, ConfiguratorTypes ConfiguratorType, bool IsConfiguratorData, int? BrandID)
		{
			if (this.User != null && !this.User.ValidateSecurity("TurnOffPerformanceData") )
			{
				PerformanceData.TimedInfo Entry = new PerformanceData.TimedInfo();

				Entry.Operation = Operation;
				Entry.ConfiguratorType = ConfiguratorType;
				Entry.NumberRecords = 1;
				Entry.LocalOperation = LocalOperation;
				// Duration is the tick difference divided by TimeSpan.TicksPerSecond (10,000,000),
				// i.e. seconds. 25,000,000 ticks gives 2.5, or 2 if Duration is an integer type.
				Entry.Duration = ((DateTime)EndTime).Ticks - ((DateTime)StartTime).Ticks;
				Entry.Duration = Entry.Duration / TimeSpan.TicksPerSecond;
				Entry.DurationMax = Entry.Duration;
				Entry.DurationMin = Entry.Duration;
				Entry.CreationTime = System.DateTime.Now;
				Entry.BrandID = BrandID;

				bool bIsOnLine;
				if (IsConfiguratorData)
				{
					bIsOnLine = true;
				}
				else
				{
					// These operations count as online from the user's local-mode setting; the
					// others use the live network state.
					switch (Operation)
					{
						case PerformanceData.TimedInfoOperation.PPSLookup:
						case PerformanceData.TimedInfoOperation.QuoteSaveProcessing:
						case PerformanceData.TimedInfoOperation.ParadigmPlusOpen:
						case PerformanceData.TimedInfoOperation.QuoteOpen:
							bIsOnLine = !this.User.LocalMode;
							break;
						default:
							bIsOnLine = this.NetworkIsAvailable;
							break;
					}
				}

				Entry.UserType = bIsOnLine ? 
					((this.User.Manufacturer) ? PerformanceData.UserTypes.Manufacturer : PerformanceData.UserTypes.Client) :
					PerformanceData.UserTypes.Dealer;

				lock (m_oPerformanceDataLock)
				{
					if (IsConfiguratorData)
					{
						this.m_oConfiguratorPerformanceData.TimedInfo.Add(Entry);
					}
					else
					{
						this.m_oPerformanceData.TimedInfo.Add(Entry);
					}
				}
			 }

		}

		/// <summary> This method is used to insert a performance record.</summary>
		/// <remarks>none.</remarks>
		public void InsertPerformanceRecordOperationTotals(PerformanceData.OperationType Operation, bool LocalOperation, ConfiguratorTypes ConfiguratorType, int Uses, bool IsConfiguratorData)
		{
			InsertPerformanceRecordOperationTotals(Operation, LocalOperation, ConfiguratorType, Uses, IsConfiguratorData, null, string.Empty);
		}

		public void InsertPerformanceRecordOperationTotals(PerformanceData.OperationType Operation, bool LocalOperation, ConfiguratorTypes ConfiguratorType, int Uses, bool IsConfiguratorData, int? BrandID)
		{
			InsertPerformanceRecordOperationTotals(Operation, LocalOperation, ConfiguratorType, Uses, IsConfiguratorData, BrandID, string.Empty);
		}

		public void InsertPerformanceRecordOperationTotals(PerformanceData.OperationType Operation, bool LocalOperation, ConfiguratorTypes ConfiguratorType, int Uses, bool IsConfiguratorData, int? BrandID, string SubOperationData)
		{
			if (this.User != null && !this.User.ValidateSecurity("TurnOffPerformanceData") )
			{
				bool IsADuplicate = false;
				// The existing list is scanned without the lock; only the increment is locked. Two
				// callers adding the same key at once can each add a new entry.
				foreach (PerformanceData.OperationTotalsInfo Entry in IsConfiguratorData? 
                    this.m_oConfiguratorPerformanceData.OperationTotalsInfo : this.m_oPerformanceData.OperationTotalsInfo)
				{
					// Entries merge only when operation, brand and sub-operation all match. Null
					// brands match each other.
					if (Entry.Operation == Operation && Entry.BrandID == BrandID && Entry.OperationSubType == SubOperationData)
					{
						lock (m_oPerformanceDataLock)
						{
							Entry.NumberUses += Uses;
						}
						IsADuplicate = true;
						break;
					}
				}
				if (!IsADuplicate)
				{
					PerformanceData.OperationTotalsInfo NewEntry = new PerformanceData.OperationTotalsInfo();
					NewEntry.Operation = Operation;
					NewEntry.ConfiguratorType = ConfiguratorType;
					NewEntry.NumberUses = Uses;
					NewEntry.LocalOperation = LocalOperation;
					NewEntry.BrandID = BrandID;
					NewEntry.OperationSubType = SubOperationData;
					NewEntry.UserType = IsConfiguratorData || NetworkIsAvailable ? 
                        (this.User.Manufacturer ? PerformanceData.UserTypes.Manufacturer : PerformanceData.UserTypes.Client) 
                        : PerformanceData.UserTypes.Dealer;
					lock (m_oPerformanceDataLock)
					{
						if (IsConfiguratorData)
						{
							this.m_oConfiguratorPerformanceData.OperationTotalsInfo.Add(NewEntry);
						}
						else
						{
							this.m_oPerformanceData.OperationTotalsInfo.Add(NewEntry);
						}
					}
				}
			}
		}

		/// <summary> This method is used to insert a performance record.</summary>
		/// <remarks>none.</remarks>
		public void InsertPerformanceRecordOperationTotals(PerformanceData.OperationType Operation, bool LocalOperation, ConfiguratorTypes ConfiguratorType, PreferenceTotalsInfoList PrefsList, bool IsConfiguratorData, string operationSubType)
		{
			InsertPerformanceRecordOperationTotals(Operation, LocalOperation, ConfiguratorType, PrefsList, IsConfiguratorData, operationSubType, null);
		}
		public void InsertPerformanceRecordOperationTotals(PerformanceData.OperationType Operation, bool LocalOperation, ConfiguratorTypes ConfiguratorType, PreferenceTotalsInfoList PrefsList, bool IsConfiguratorData, string operationSubType, int? BrandID )
		{
			if (this.User != null && !this.User.ValidateSecurity("TurnOffPerformanceData") )
			{
				PerformanceData.OperationTotalsInfo Entry = new PerformanceData.OperationTotalsInfo();

				Entry.Operation = Operation;
				Entry.ConfiguratorType = ConfiguratorType;
				Entry.NumberUses = 1;
				Entry.LocalOperation = LocalOperation;
				// The preference list is cloned so later changes by the caller do not alter the
				// recorded entry.
				Entry.PreferenceList = PrefsList == null ? new PerformanceData.PreferenceTotalsInfoList() : PrefsList.Clone();
				Entry.OperationSubType = operationSubType;
				Entry.BrandID = BrandID;

				Entry.UserType = IsConfiguratorData || NetworkIsAvailable ? 
					(this.User.Manufacturer ? PerformanceData.UserTypes.Manufacturer : PerformanceData.UserTypes.Client) 
					: PerformanceData.UserTypes.Dealer;

				lock (m_oPerformanceDataLock)
				{
					if (IsConfiguratorData)
					{
						this.m_oConfiguratorPerformanceData.OperationTotalsInfo.Add(Entry);
					}
					else
					{
						this.m_oPerformanceData.OperationTotalsInfo.Add(Entry);
					}
				}
			}
		}

		/// <summary> This method is used to insert a performance record.</summary>
		/// <remarks>none.</remarks>
		public void InsertConfiguratorPerformanceRecordTimed(DateTime StartTime, DateTime EndTime, PerformanceData.TimedInfoOperation Operation, bool LocalOperation, ConfiguratorTypes ConfiguratorType, string configurationDescription, Guid configuratorSessionID, bool newConfiguratorUsed)
		{
			InsertConfiguratorPerformanceRecordTimed(StartTime, EndTime, Operation,	
				LocalOperation, 
				ConfiguratorType,
				configurationDescription, configuratorSessionID, newConfiguratorUsed, null);
		}

		public void InsertConfiguratorPerformanceRecordTimed(DateTime StartTime, DateTime EndTime, PerformanceData.TimedInfoOperation Operation,
			bool LocalOperation, 
			ConfiguratorTypes ConfiguratorType,
			string configurationDescription, Guid configuratorSessionID, bool newConfiguratorUsed, int? BrandID)
		{
			if (this.User != null && !this.User.ValidateSecurity("TurnOffPerformanceData") )
			{
				PerformanceData.TimedInfo Entry = new PerformanceData.TimedInfo();

				Entry.Operation = Operation;
				Entry.ConfiguratorType = ConfiguratorType;
				Entry.NumberRecords = 1;
				Entry.LocalOperation = LocalOperation;
				Entry.Duration = ((DateTime)EndTime).Ticks - ((DateTime)StartTime).Ticks;
				Entry.Duration = Entry.Duration / TimeSpan.TicksPerSecond;
				Entry.DurationMax = Entry.Duration;
				Entry.DurationMin = Entry.Duration;
				Entry.Description = configurationDescription;
				Entry.ConfiguratorSessionID = configuratorSessionID;
				Entry.CreationTime = System.DateTime.Now;
				Entry.NewConfiguratorUsed = newConfiguratorUsed;
				Entry.BrandID = BrandID; 
				// Configurator timed records are always tagged as online, so the user type is
				// Manufacturer or Client, never Dealer.
				bool IsOnLine = true;

				Entry.UserType = IsOnLine ? 
					((this.User.Manufacturer) ? PerformanceData.UserTypes.Manufacturer : PerformanceData.UserTypes.Client) :
					PerformanceData.UserTypes.Dealer;
				
				lock (m_oPerformanceDataLock)
				{
					this.m_oConfiguratorPerformanceData.TimedInfo.Add(Entry);
				}
			}
		}

		/// <summary> This method is used to insert a performance record.</summary>
		/// <remarks>none.</remarks>
		public void InsertPerformanceOperationAverage(int operationCount, PerformanceData.OperationAverageType operation, bool localOperation, ConfiguratorTypes configuratorType, bool isConfiguratorData, int? brandID)
		{
			if (this.User != null && !this.User.ValidateSecurity("TurnOffPerformanceData") )
			{
				PerformanceData.OperationAverageInfo performanceRecord = new PerformanceData.OperationAverageInfo();

				performanceRecord.Operation = operation;
				performanceRecord.ConfiguratorType = configuratorType;
				performanceRecord.NumberRecords = operationCount;
				performanceRecord.NumberOfOccurrences = 1;
				performanceRecord.NumberRecordsMin = operationCount;
				performanceRecord.NumberRecordsMax = operationCount;
				performanceRecord.LocalOperation = localOperation;
				performanceRecord.BrandID = brandID;

				bool bIsOnLine;
				if (isConfiguratorData)
				{
					bIsOnLine = true;
				}
				else
				{
					bIsOnLine = this.NetworkIsAvailable;
				}

				performanceRecord.UserType = bIsOnLine ? (this.User.Manufacturer ? PerformanceData.UserTypes.Manufacturer :
					PerformanceData.UserTypes.Client) :
					PerformanceData.UserTypes.Dealer;

				lock (this.m_oPerformanceDataLock)
				{
					if (isConfiguratorData)
					{
						this.m_oConfiguratorPerformanceData.OperationAverages.Add(performanceRecord);
					}
					else
					{
						this.m_oPerformanceData.OperationAverages.Add(performanceRecord);
					}
				}
			}
		}
		#endregion PerformanceData

		public QuotePricingParams GetQuotePricingParams(clsQuotation quote)
		{
			return GetQuotePricingParams(quote, this.User, this.AppConfig, this.DataAccess.GetClientTaxCode(quote.ClientTaxCodeID), this.UseCustomerListPriceCodes(quote.ClientID));
		}

		public static QuotePricingParams GetQuotePricingParams(clsQuotation quote, clsUser user, clsApplicationConfiguration appConfig, ClientTaxCode taxCode, bool useCustomerListPriceCodes)
		{
			QuotePricingParams retVal = new QuotePricingParams();
			//this is the first check to see if the quote is twostep or not
			retVal.TwoStep = user.ValidateSecurity("TwoStep");
			retVal.TwoStepUser = user.ValidateSecurity("TwoStepUser");

			//this is to see if we are useing two step prices instead of dealer prices
			bool bTwoStepQuote = retVal.TwoStepUser || retVal.TwoStep;

			//this prevents the user from changing the two very basic settings.
			bool bQuoteIsTwoStepEnabled = quote.QuoteType == QuoteTypes.TwoStep || quote.TwoStepMarginAmtPreference > 0 || quote.TwoStepMarginPctPreference > 0;

			retVal.UseCustomerListPriceCodes = useCustomerListPriceCodes;
			retVal.TaxCode = taxCode;
			retVal.DealerSystem = appConfig.DealerSystem;
			retVal.PackingChargeIncludedInHandling = appConfig.PackingChargeIncludedInHandling;
			retVal.PackingChargeIncludeQuantity = appConfig.PackingChargeIncludeQuantity;
			// && binds tighter than |. So UseCustomerListPrice alone turns this on, and the
			// contractor security right only cancels the price-code path.
			retVal.UseCustomerPrice = appConfig.UseCustomerListPrice | useCustomerListPriceCodes && !user.ValidateSecurity(appConfig.ContractorSecuritySetting);
			retVal.InsuranceCharges = appConfig.InsuranceCharges;
			retVal.SpecialOrderBeforePricingSetDisplayTBD = appConfig.SpecialOrderBeforePricingSetDisplayTBD;
			retVal.CopyDealerPriceToCustomerPriceForManualLines = appConfig.CopyDealerPriceToCustomerPriceForManualLines;
			retVal.IncludeIncompletePaymentsInTotals = appConfig.IncludeIncompletePaymentsInTotals;
			retVal.CalculateTwoStepTaxesUsingDealerData = appConfig.CalculateTwoStepTaxesUsingDealerData;
			// Two-step prices are used only on a two-step-enabled quote for a user with neither
			// TwoStep nor TwoStepUser rights.
			retVal.UseTwoStepPrice = bQuoteIsTwoStepEnabled && !bTwoStepQuote;

			return retVal;
		}

		public void ValidateTaxCodeAndPaymentTerms(clsQuotation quote)
		{
			//Make sure quote's tax code is available for this session, else set it to None
			TaxCodeBillingList oTaxCodeBillingList = this.DataAccess.GetTaxCodeBillingList(quote.ClientID);
			bool bFoundTaxCode = false;
			
			foreach (TaxCodeBilling oObj in oTaxCodeBillingList)
			{
				if (oObj.TaxCodeID == quote.CustomerTaxCodeID)
				{
					bFoundTaxCode = true;
					break;
				}
			}
			
			if (!bFoundTaxCode)
			{
				// -1 marks "none" when the stored tax code is not available to this client.
				quote.CustomerTaxCodeID = -1;
			}

			//Make sure quote's payment terms are available for this session, else set it to None
			bFoundTaxCode = false;
			DealerCustomerPaymentTermList oDealerCustomerPaymentTermList = this.DataAccess.GetDealerCustomerPaymentTerms(quote.ClientID);
			
			foreach (DealerCustomerPaymentTerm oObj in oDealerCustomerPaymentTermList)
			{
				if (oObj.PaymentTermsID == quote.CustomerPaymentTermsID)
				{
					bFoundTaxCode = true;
					break;
				}
			}

			if (!bFoundTaxCode)
			{
				quote.CustomerPaymentTermsID = -1;
			}
		}

		#region Serialization

		public string GetSerialization(bool includeAppConfig, bool includeUser)
		{
			System.Text.StringBuilder sb = new System.Text.StringBuilder();

			using (XmlWriter writer = System.Xml.XmlWriter.Create(sb, XmlSettingHelper.GetSettings()))
			{
				//Start ApplicationObject
				writer.WriteStartElement("ApplicationObject");

				if (!string.IsNullOrEmpty(AppPath))
				{
					//write app path
					writer.WriteStartElement("AppPath");
					writer.WriteString(this.AppPath);
					writer.WriteEndElement();
				}

                if (includeAppConfig && this.AppConfig != null)
                {
			        // add the Appconfiguration serialized XML
			        writer.WriteStartElement("AppConfig");
			        writer.WriteRaw(this.AppConfig.GetSerialization());
			        writer.WriteEndElement();
                }

                if (includeUser && this.User != null)
                {
			        //add the user serialized data too
			        writer.WriteStartElement("User");
			        writer.WriteRaw(this.User.GetSerialization());
			        writer.WriteEndElement();
                }

				if (this.oRDASQL != null)
				{
					writer.WriteStartElement("CreateRDASQL");
					writer.WriteString(true.ToString());
					writer.WriteEndElement();
				}

				// A missing local store is written explicitly so the loaded object also skips
				// creating one.
				if (this.oLD == null)
				{
					writer.WriteElementString("SkipLocalDataAccessInitialization", "true");
				}

                if (this.ParadigmGuid != System.Guid.Empty)
                {
                    writer.WriteStartElement("ParadigmGuid");
                    writer.WriteString(this.ParadigmGuid.ToString());
                    writer.WriteEndElement(); 
                }

                if (this.RunningFromTestHarness)
                {
                    writer.WriteStartElement("RunningFromTestHarness");
                    writer.WriteString(this.RunningFromTestHarness.ToString());
                    writer.WriteEndElement(); 
                }

                if (this.VendorMode)
                {
                    writer.WriteStartElement("VendorMode");
                    writer.WriteString(this.VendorMode.ToString());
                    writer.WriteEndElement();
                }

				// Close ApplicationObject
				writer.WriteEndElement();
			}

			return sb.ToString();
		}

		public void LoadSerialization(string serializedData)
		{
			LoadSerialization(serializedData, null);
		}

		public void LoadSerialization(string serializedData, ApplicationObjectCreationParams parameters)
		{
			if (!string.IsNullOrEmpty(serializedData))
			{
				//loadup xml data
				XmlDocument xmlDocument = new XmlDocument();
				xmlDocument.LoadXml(serializedData);
				
				//iterate through serialized XML searching for properties
				if (xmlDocument.DocumentElement != null)
				{
					LoadSerialization(xmlDocument.DocumentElement, parameters);
				}
			}
		}

		/// <summary>
		/// Values already set in parameters take precedence over the serialized ones.
		/// </summary>
		private void LoadSerialization(XmlNode rootNode, ApplicationObjectCreationParams parameters)
		{
			parameters = parameters ?? new ApplicationObjectCreationParams();

			XmlNode node;
			if (string.IsNullOrEmpty(parameters.AppPath))
			{
				node = rootNode.SelectSingleNode("AppPath");
				if (node != null)
				{
					parameters.AppPath = node.InnerText;
				}
			}

			if (parameters.AppConfig == null)
			{
				node = rootNode.SelectSingleNode("AppConfig");
				if (node != null)
				{
					parameters.AppConfig = new clsApplicationConfiguration(null, true);
					parameters.AppConfig.LoadSerialization(node.InnerXml);
				}
			}

            if (parameters.User == null)
            {
                node = rootNode.SelectSingleNode("User");
                if (node != null)
                {
                    parameters.User = new clsUser();
                    parameters.User.LoadSerialization(node.InnerXml);
                }
            }

			node = rootNode.SelectSingleNode("SkipLocalDataAccessInitialization");
			// Convert.ToBoolean throws on text other than "True" or "False" in any case.
			if (node != null && Convert.ToBoolean(node.InnerText))
			{
				parameters.SkipLocalDataAccessInitialization = true;
			}

			// Initialize must run before the data access is chosen, because it creates the local
			// store and user that the steps below use.
			Initialize(parameters);
			
			node = rootNode.SelectSingleNode("CreateRDASQL");
			if (node != null && Convert.ToBoolean(node.InnerText))
			{
				// A restored object always uses the direct SQL connection, never remoting.
				this.CreateRemoteDataAccessSQL(true);
			}
			else
			{
				// Without the flag, the local store becomes the main data access, and PK test
				// access falls back to the old remote module.
				this.DataAccess = this.LocalDataAccess;
				this.PKTestDataAccess = (IPKTestDataAccess)this.RemoteDataAccess;
			}

			node = rootNode.SelectSingleNode("ParadigmGuid");
			if (node != null)
			{
				// The Guid constructor throws if the stored text is not a valid Guid.
				this.ParadigmGuid = new System.Guid(node.InnerText);
			}

			node = rootNode.SelectSingleNode("RunningFromTestHarness");
			if (node != null)
			{
				this.RunningFromTestHarness = Convert.ToBoolean(node.InnerText);
			}

            node = rootNode.SelectSingleNode("VendorMode");
            if (node != null)
            {
                this.VendorMode = Convert.ToBoolean(node.InnerText);
            }
		}

		#endregion

		#region Translation

		public string GetTranslationXml(bool getPreferenceXML)
		{
			string xml = String.Empty;

			// Decide whether to use culture info when fetching translated XML data
			if (AppConfig.CheckForTranslatedPrefsGlobalChanges)
			{
				xml = this.LocalDataAccess.GetLocalTranslatedXml(null, CultureInfo.CurrentCulture.LCID, getPreferenceXML);
			}
			else
			{
				xml = this.LocalDataAccess.GetLocalTranslatedXml(null, -1, getPreferenceXML);
			}

			return xml;
		}

	    #endregion

		#region Vendor Integration

		public string GetWindowAndDoorConfiguratorImagesPathForLineItemMasterVendor( clsLineItemMaster lineItemMaster )
		{
			string configImagesPath = null;

			if ((lineItemMaster != null) && lineItemMaster.IsDealerVendorLine && (VendorDefinitionList != null))
			{
				DealerVendorDefinition vendorDefinition = VendorDefinitionList.GetVendor( lineItemMaster.DealerVendor.VendorID );
				
				if (vendorDefinition != null)
				{
					configImagesPath = vendorDefinition.GetWindowAndDoorConfiguratorImagesPath();
				}
			}

			return configImagesPath; 
		}

		#endregion

		#region Remoting Wrapper Methods

		private ARemoteDataAccessSQL CreateRDASQLModule(Action<DataAccessLoggingMessage> loggingAction)
		{
			ARemoteDataAccessSQL oRDASQL = new RemoteDataAccessSQL.RemoteDataAccessSQL();
			SetRDASQLCommonProperties(oRDASQL, loggingAction);

			return oRDASQL;
		}

        private ARemoteDataAccessSQL CreateRDARemoteModule(clsUser AuthenticationUser, FENMERORemotingConfiguration activeConfig, Action<DataAccessLoggingMessage> loggingAction)
		{
            // The remoted module wraps its own direct module, so both are configured with the same
            // logging.
            ARemoteDataAccessSQL oRDASQL = new RemoteDataAccessSQL.RemotedDataAccessSQL(this.User, this.CreateRDASQLModule(loggingAction), AuthenticationUser, activeConfig);
			SetRDASQLCommonProperties(oRDASQL, loggingAction);

			return oRDASQL;
        }

		private void SetRDASQLCommonProperties(ARemoteDataAccessSQL oRDASQL, Action<DataAccessLoggingMessage> loggingAction)
		{
			if (this.User != null)
			{
				oRDASQL.UserID = this.User.UserID;
				oRDASQL.MachineID = this.User.MachineID;
			}
			oRDASQL.RunningFromApplication = true;

			oRDASQL.Initialize(null, this.AppConfig, loggingAction);
		}
		#endregion

		public clsDataAccess CreateLocalDataAccess()
		{
			clsDataAccess oLDA = new clsDataAccess(this.AppConfig.ClientTaxCodeLocation, this.RootPKPath, AppConfig.BrandFilter, AppConfig);
			oLDA.Initialize(this.AppConfig.LocalUserDatabase);
			oLDA.UserID = this.User.UserID;
			return oLDA;
		}

		#region EventHandlers
		private void m_oApplicationVersionThread_NewApplicationVersion(FENMEROApplicationVersionDifferences versions)
		{
			// Finding a new version disables server access before listeners are told.
			this.RemoteDataAccess.ServerAccessDisabled = true;

			//bubble down the new application version event
			if (this.NewApplicationVersionFound != null)
			{
				this.NewApplicationVersionFound(versions);
			}
		}
		
		private void m_oCatalogVersionThread_NewCatalogVersion(List<CatalogVersion> versions, bool newVersionReleased, bool canNotInstalled, bool newProductFilterVersionReleased)
		{
			//bubble down the new catalog version event
			if (this.NewCatalogVersionFound != null)
			{
				this.NewCatalogVersionFound(versions, newVersionReleased, canNotInstalled, newProductFilterVersionReleased);
			}
		}

		private bool m_oMonitorThread_NetworkStatusChanged(bool NetworkStatus)
		{
			if (this.NetworkStatusChanged != null)
			{
				return this.NetworkStatusChanged(NetworkStatus);
			}

			return false;
		}
		#endregion

		/// <summary> Gets LocalSyncCompletedStatus</summary>
		public bool GetLocalSyncCompletedStatus(LoginSynchronizationCategories oLoginSynchronizationCategories) 
		{
			lock (this.m_oThreadLocker)
			{
				if (this.m_oLocalSynchronizationThread != null)
				{
					return this.m_oLocalSynchronizationThread.GetCompletedStatus(oLoginSynchronizationCategories);
				}
				
				// With no sync thread, every category counts as complete.
				return true;
			}
		}

		#region ABTesting

		ABTestDefinitionCollection m_oABTestDefinitions;
		public ABTestDefinitionCollection GetABTestDefinitions()
		{
			if (this.m_oABTestDefinitions == null && this.DataAccess != null)
			{
				// Fetched once and cached. It stays null while no data access is set.
				this.m_oABTestDefinitions = this.DataAccess.GetAllABTests();
			}

			return this.m_oABTestDefinitions;
		}

		#endregion

		#region Quote Notes

		public List<ApplicationConfiguration.NoteRuntimeInformation> GetLineItemNotesForDisplay(clsQuotation Quote, clsLineItem Line, bool ForTouchQuote, out bool HasAnyVisibleNotesFields, GetNoteVisibility GetNoteVisibility, GetNoteEnabled GetNoteEnabled)
		{
			HasAnyVisibleNotesFields = false;
			clsApplicationConfiguration AppConfig = this.AppConfig;

			List<ApplicationConfiguration.NoteRuntimeInformation> NoteConfigList = new List<ApplicationConfiguration.NoteRuntimeInformation>();
			// The note configs must hold at least NoteTypes.Count entries, indexed by note type.
			for (int i = 0; i < (int)NoteTypes.Count; i++)
			{
				QuoteNoteConfiguration NoteConfig = AppConfig.QuoteNoteConfigs[i];
				NoteTypes NoteType = (NoteTypes)NoteConfig.NoteType;
				ApplicationConfiguration.NoteRuntimeInformation NoteRuntimeInfo = new ApplicationConfiguration.NoteRuntimeInformation(NoteConfig);
				bool IsEnabled, IsVisible;
				// Without a visibility callback, visibility comes from config and security and
				// every note is enabled. With one, GetNoteEnabled must also be supplied.
				if (GetNoteVisibility == null)
				{
					IsVisible = GetDefaultLineItemNoteIsVisible(NoteType, ForTouchQuote);
					IsEnabled = true;
				}
				else
				{
					IsVisible = GetNoteVisibility(this, Quote, Line, NoteType, ForTouchQuote);
					IsEnabled = GetNoteEnabled(this, NoteType);
				}
				HasAnyVisibleNotesFields |= IsVisible;
				NoteRuntimeInfo.IsVisible = IsVisible;
				NoteRuntimeInfo.IsEnabled = IsEnabled;

				NoteConfigList.Add(NoteRuntimeInfo);
			}
			return NoteConfigList;
		}

		public bool GetDefaultLineItemNoteIsVisible(NoteTypes noteType, bool ForTouchQuote)
		{
			int index = Convert.ToInt32(noteType);
			ApplicationConfiguration.QuoteNoteConfiguration QuoteNoteConfig = AppConfig.QuoteNoteConfigs[index];
			if (QuoteNoteConfig.VisibleAtLineItemLevel)
			{
				// Security names are 1-based: note index 0 is hidden by "CommentTabHide1".
				if (!User.ValidateSecurity("CommentTabHide" + (index + 1).ToString()))
				{
					return (!ForTouchQuote || QuoteNoteConfig.VisibleInTouchQuote);
				}
			}

			return false;
		}

        public string GetLineItemNotesAreDisabledMessage(clsQuotation Quote, clsLineItemMaster LIM, clsLineItem LI)
        {
            string message = string.Empty;

            // A line past its earliest last revision date takes precedence over the engineering
            // wait message.
            if (LI != null &&
                LI.EarliestLastRevisionDate != System.DateTime.MinValue &&
                System.DateTime.Compare(LI.EarliestLastRevisionDate, System.DateTime.Now) < 0)
            {
                message = ApplicationObjectResources.Strings.LineIsPastLRDChangesWillNotBeSaved;
            }
            else if (!this.User.Manufacturer && Quote != null && Quote.Status == QuoteStatus.Engineering)
            {
                if (LI == null || !LI.SpecialOrderProcessComplete)
                {
                    // The engineering message needs a recorded engineering time no later than the
                    // quote's engineering date.
                    if (LIM != null && Quote.EngineeringDate >=LIM.LastEngineeringTime && LIM.LastEngineeringTime != System.DateTime.MinValue)
                    {
                        message = ApplicationObjectResources.Strings.LineIsCurrentlyWaitingForEngineeringChangesWillNotBeSaved;
                    }
                }
            }           

            return message;
        }

		#endregion

		/// <summary> Sends OnNetworkStatusChanged event and returns IsOnline value</summary>
		public event OnNetworkStatusChanged NetworkStatusChanged;
        public delegate bool OnNetworkStatusChanged(bool NetWorkRunning);

		/// <summary> Indicates that the quote has a <b>dirty</b> data that has not been updated in it.</summary>
		public event AquireDirtyQuoteData FireAcquireDirtyQuoteData; 
        public delegate void AquireDirtyQuoteData(clsQuotation oQuote);

		/// <summary> Indicates that the user should close the quote -- typically from a trigger event.</summary>
		public event OnQuoteClosed QuoteClosed; public delegate void OnQuoteClosed();

		/// <summary>Sends OnNewApplicationVersion event.</summary>
		public event OnNewApplicationVersion NewApplicationVersionFound; 
        public delegate void OnNewApplicationVersion(FENMEROApplicationVersionDifferences versions);

		/// <summary>Sends OnNewCatalogVersion event.</summary>
		public event OnNewCatalogVersion NewCatalogVersionFound; 
        public delegate void OnNewCatalogVersion(List<CatalogVersion> versions, bool newVersionReleased, bool canNotInstalled, bool newProductFilterVersionReleased);


		public delegate bool GetNoteVisibility(clsApplicationObject AppObject, clsQuotation Quote, clsLineItem Line, NoteTypes NoteType, bool ForTouchQuote);
		public delegate bool GetNoteEnabled(clsApplicationObject AppObject, NoteTypes NoteType);
	}
}
