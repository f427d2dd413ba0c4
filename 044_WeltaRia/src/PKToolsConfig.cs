/*
 * Builds the application's runtime settings from XML configuration files kept in the folder of the
 * running assembly. The constructor records which tool is running and fills in defaults.
 * LoadConfiguration then reads either the encrypted pktools.config.enc, or editor.config followed
 * by a tool-specific file, and matches attributes by name so that each one overwrites or appends
 * to a field. It then works out where the local Centerpoint.mdb lives, which can be redirected for
 * terminal sessions. Callers read the results through properties, and SetBrandInformation later
 * swaps the database name inside the PPlus connection string.
 */
using System;
using System.Xml;
using System.IO;
using System.Collections.Generic;

using ZALDETIA.CommonLibrary;
using ZALDETIA.CommonLibrary.Security;
using ZALDETIA.CommonLibrary.TerminalServer;
using ApplicationConfiguration = ZALDETIA.ApplicationConfiguration;

namespace WeltaRia
{
    /// <summary>
    /// Implements the login configuration interface, but several of its members return fixed values
    /// rather than configured ones. Until LoadConfiguration is called, every file-driven property
    /// returns the defaults set by SetDefaultValues.
    /// </summary>
    public class PKToolsConfig : ApplicationConfiguration.ILoginConfiguration
    {
        #region Fields

        /// <summary>
        /// Decides which extra file LoadConfiguration reads after editor.config: TestHarness,
        /// BOMGenerator and CreateLocal each add one, while NotSet and Editor add none. The numbers
        /// are explicit, so reordering the members does not change their values.
        /// </summary>
        public enum PKTools { NotSet = 0, TestHarness = 1, Editor = 2, BOMGenerator = 3, CreateLocal = 4,
            // Named by 073's unit test form (appended): it reads editor.config alone, as the Editor does.
            MDC = 5 };

        /// <summary>
        /// Becomes true only when the encrypted pktools.config.enc was found and read; the plain
        /// editor.config route leaves it false.
        /// </summary>
        bool m_LoadedPKToolsFile = false;
        /// <summary>
        /// Fixed by the constructor. It selects the second config file in LoadConfiguration, and it
        /// gates the CenterpointPath attribute, which is honoured only for TestHarness.
        /// </summary>
        PKTools m_eAppl;

        /// <summary>
        /// Filled only from the CenterpointPath attribute under TestHarness. When it is non-empty,
        /// it replaces the assembly folder as the base for Centerpoint.mdb and for locating
        /// TerminalServerPaths.xml.
        /// </summary>
        string m_sOverrideCenterPointPath;

        /// <summary>
        /// Records whether an EnablePOTab attribute appeared at all, so callers can tell an
        /// explicit false apart from an absent setting.
        /// </summary>
        bool m_EnablePOTabSet = false;
        bool m_EnablePOTab = false;
        /// <summary>
        /// Starts true from this initialiser and SetDefaultValues does not reset it. A
        /// VersionValidationIsHardWarning value that is not a boolean turns it false, because
        /// TryParse writes false on failure.
        /// </summary>
        bool m_bVersionValidationIsHardWarning = true;

        string m_sPOLineControlAssembly = null;
        string m_sPOLineControlClass = null;
        string m_sPOLineControlAssemblyPath = null;
        /// <summary>
        /// The back-end unit system can come from any of three attribute spellings. The Set flags
        /// below record whether each unit type was configured, and DisplayMeasurementType uses
        /// these flags to fall back to the back-end type.
        /// </summary>
        ManufacturerMeasurementTypes m_eBackendType;
        ManufacturerMeasurementTypes m_eDisplayType;
        bool m_BackendTypeSet = false;
        bool m_DisplayTypeSet = false;
        bool m_bDisplayCultureSelection = false;
        string m_sDefaultCultureOption;
        /// <summary>
        /// Each CultureSelectionOption attribute met while parsing appends one trimmed entry.
        /// Entries build up across elements and files, and duplicates are kept.
        /// </summary>
        List<string> m_lCultureOptions;
        bool m_bEnableRoomConfigurator = false;

        /// <summary>
        /// Show/Hide the EDI menu items.
        /// </summary>
        bool bShowEDIMenu = false;
        /// <summary>
        /// Use OVD(true) or Preferences(false) in image library sidebar.
        /// </summary>
        bool bPreferencesFilterVisble = false;

        /// <summary>
        /// Keeps the connection string exactly as read from config. SetBrandInformation always
        /// derives the brand string from this value, so each brand switch starts from the
        /// configured database name rather than from the previous brand's.
        /// </summary>
        string m_sMainPPlusConnectionString = null; // this one never gets modified
        /// <summary>
        /// The brand-adjusted PPlus connection string. It equals the main string until
        /// SetBrandInformation is called with a brand.
        /// </summary>
        string pplusConnectionString = null;
        string centerpointConnectionString = null;
        string integrationConnectionString = null;
        string sNonConfiguredConnectionString = null;
        string pplusOLEConnectionString = null;
        string sParadigmPlusSchedulerConnectionString = null;
        string m_sPPlusPartsConnectionString = null;
        string m_sPPlusPartsOLEConnectionString = null;

        bool m_bUseTemplateEnhancements = false;

        /// <summary>
        /// Defaults to Tax. The ClientTaxCodeLocation attribute casts the parsed integer straight
        /// to this enum, so whatever integer is configured is stored.
        /// </summary>
        ClientTaxCodeLocations m_eClientTaxCodeLocation;

        bool m_bUseFENMEROSchema = false;
        bool m_bEnableTranslator = false;
        string m_sTranslatorDefaultCulture;
        List<string> m_lTranslatorCultures;
        bool m_bUseBizSegmentProductGroupEnhancements = false;

        // note to self: don't set to -1
        int m_nMaxTreeTags;

        // note to self: don't set to -1
        public int QAAssignmentGridSizeLimit { get; private set; }

        /// <summary>
        /// Also reachable through the public UseRemoting setter, so the value callers see can
        /// differ from the config file after loading.
        /// </summary>
        bool m_bIsUseRemoting = false;
        string m_sRemotingURL;

        string m_sSqlServerPPlustIP;
        string m_sSqlServerCenterPointIP;
        string m_sSqlServerIntegration;
        string m_sSqlServerNonConfigured;
        bool m_bUseExtendedMullDatabaseStructure = false;
        string m_sClientOverrideNamePlural;
        string m_sClientOverrideNameSingular;
        bool m_UseProductGroupDates = false;
        bool m_UsePreferenceGroups = false;
        bool m_bEnableBrands = false;
        string m_sDiffViewerApplication;
        string m_sDiffViewerParameters;

        /// <summary>
        /// Service and remote-server values are stored as the raw attribute text, without trimming,
        /// and default to empty strings.
        /// </summary>
        string m_sSecureService;
        string m_sRemoteServer1;
        string m_sRemoteServer2;
        string m_sRemoteServer3;
        string m_sRemoteServer4;
        string m_sWebAuthenticationKey;
        string m_sAutoloaderService;

        string m_sHelpLogo;
        bool m_HideFENMEROLogo = false;

        /// <summary>
        /// Defaults to -1. A DaysToWarnBeforePasswordExpiration value that cannot be parsed leaves
        /// whatever was stored before.
        /// </summary>
        int m_iDaysToWarnBeforePasswordExpiration;
        /// <summary>
        /// The default text carries a #DAYS# token. This class returns the message unchanged, with
        /// the token still in place.
        /// </summary>
        string m_sPasswordExpirationApproachingMessage;
        string m_sPasswordExpiredMessage;
        bool m_PasswordExpirationDisallowsLocalLogon= false;

        /// <summary>
        /// Defaults to images\splash.bmp under the assembly folder. A SplashImage attribute or the
        /// public setter replaces it.
        /// </summary>
        string m_sSplashImage;
        /// <summary>
        /// Set only at the end of LoadConfiguration; it is null before that.
        /// </summary>
        string m_sCenterPointMDB;

        /// <summary>
        /// LoadConfiguration asks whether the process runs in a terminal session only when this
        /// flag is true; otherwise IsTerminalSession stays false.
        /// </summary>
        bool m_UseSharedAppFolderForTerminalServices = false;
        /// <summary>
        /// Can be set first from the TerminalServerDatabaseDirectory attribute.
        /// TerminalServerPaths.xml is read after all config parsing, and it overwrites that value
        /// when it has a tsdatabasepath element.
        /// </summary>
        string m_sTerminalServerDatabaseDirectory;
        bool m_IsTerminalSession = false;

        // flag for personnel that may select to have their pkTools instance from overriding the
        // sql server default command timeout instance.
        bool m_bCreateLocalUseBulkInsertVisible = false;

        // Configurable SQL timeout for command execution for Create Local.  
        int m_iCreateLocalSqlCommandTimeout;

        // Flag to identify if Business Segments on Product Group edit form should use 'updated' advanced search screen.  
        bool m_bShowBizSegmentsOnProductGroupScreen = false;

        /// <summary>
        /// False by default. It is read with TryParse, so a malformed value also gives false.
        /// </summary>
        bool m_Boneyard;

        /// <summary>
        /// Configurable option to show advanced options on template edit page.
        /// </summary>
        bool m_bShowAdvancedTemplateOptions;
        /// <summary>
        /// Configurable option to use ZALDETIA rule view or marketview.
        /// This will have no effect on marketview rule viewer functionality, that is independent of this setting.
        /// </summary>
        bool m_bUseZALDETIARuleView;

        /// <summary>
        /// SetDefaultValues does not reset this field, so it starts as the bool default, false.
        /// </summary>
        bool m_bEnableTELDATORDesigner;
        /// <summary>
        /// Holds a node from the parsed config document, so that whole XmlDocument stays referenced
        /// for as long as this object does.
        /// </summary>
        XmlElement m_oTELDATORSettings;

        // ShowLocalLogin indicates that pktools can show the pkplus local login form when
        // the build is connected to a remote database.  The default is false since most installations
        // will only support running remotely.
        bool m_bShowLocalLogin = false;

        // default to hide the option to change a password in the UI.
        bool m_bHideChangePasswordOption = false;

        // PasswordExpirationConfiguration
        bool m_bAllowChangeExpiredPassword = false;

        // Internal and External password differentiation.
        int m_iPasswordExpirationDaysInternal;
        /// <summary>
        /// Both day counts default to 90. A negative configured value is reset to 90, while a value
        /// that cannot be parsed becomes 0.
        /// </summary>
        int m_iPasswordExpirationDaysExternal;

        /// <summary>
        /// Defaults to 100. The attribute is read with int.Parse, so non-numeric text throws out of
        /// LoadConfiguration.
        /// </summary>
        public int RulesPerGeneratePriceModsSubfunction { get; private set; }

        #endregion

        #region Constructor

        /// <summary>
        /// Applies defaults but reads nothing from disk; file-driven values appear only after
        /// LoadConfiguration runs.
        /// </summary>
        public PKToolsConfig(PKTools WhichApp)
        {
            m_eAppl = WhichApp;
            SetDefaultValues();
            m_LoadedPKToolsFile = false;
        }

        /// <summary>
        /// Assigns the fields it lists. Some fields are not listed here and keep their initialisers
        /// or type defaults: the TELDATOR pair, the advanced template flag, the version-validation
        /// flag, the terminal-services fields and EnablePOFunctionality.
        /// </summary>
        private void SetDefaultValues()
        {
            m_sHelpLogo = null;

            m_EnablePOTab = false;
            m_EnablePOTabSet = false;
            m_sPOLineControlAssembly = null;
            m_sPOLineControlAssemblyPath = null;
            m_sPOLineControlClass = null;
            m_eDisplayType = ManufacturerMeasurementTypes.Imperial;
            m_eBackendType = ManufacturerMeasurementTypes.Imperial;
            m_BackendTypeSet = false;
            m_DisplayTypeSet = false;

            m_sOverrideCenterPointPath = null;
            m_bEnableRoomConfigurator = false;
            m_bDisplayCultureSelection = false;
            // Both lists are created fresh here, so the Add calls made during parsing never meet a
            // null list.
            m_lCultureOptions = new List<string>();
            m_sDefaultCultureOption = string.Empty;
            bShowEDIMenu = false;
            bPreferencesFilterVisble = false;

            m_bUseTemplateEnhancements = false;

            m_sMainPPlusConnectionString = null; // this one never gets modified
            pplusConnectionString = null;
            centerpointConnectionString = null;
            integrationConnectionString = null;
            sNonConfiguredConnectionString = null;
            pplusOLEConnectionString = null;
            sParadigmPlusSchedulerConnectionString = null;
            m_sPPlusPartsConnectionString = null;
            m_sPPlusPartsOLEConnectionString = null;

            m_eClientTaxCodeLocation = ClientTaxCodeLocations.Tax;

            m_bUseFENMEROSchema = false;
            m_bEnableTranslator = false;
            m_sTranslatorDefaultCulture = string.Empty;
            m_lTranslatorCultures = new List<string>(0);
            m_bUseBizSegmentProductGroupEnhancements = false;
            m_bShowBizSegmentsOnProductGroupScreen = false;

            // The default of 20 holds until a MaximumTreeTags attribute replaces it.
            m_nMaxTreeTags = 20;
            QAAssignmentGridSizeLimit = 200000;

            m_bIsUseRemoting = false;
            m_sRemotingURL = null;

            // setting the connections to empty strings instead of null, since these are set in the property
            // anyway and don't really need to be initialized as null.
            m_sSqlServerPPlustIP = "";
            m_sSqlServerCenterPointIP = "";
            m_sSqlServerIntegration = "";
            m_sSqlServerNonConfigured = "";

            m_bUseExtendedMullDatabaseStructure = false;
            // These labels apply when no ClientOverridePlural or ClientOverrideSingular attribute
            // is given.
            m_sClientOverrideNamePlural = "Clients";
            m_sClientOverrideNameSingular = "Client";

            m_UseProductGroupDates = false;
            m_UsePreferenceGroups = false;

            m_bEnableRoomConfigurator = false;
            m_bEnableBrands = false;

            m_sDiffViewerApplication = string.Empty;
            m_sDiffViewerParameters = string.Empty;

            // setting the connections to empty strings instead of null, since these are set in the property
            // anyway and don't really need to be initialized as null.
            m_sSecureService = "";
            m_sAutoloaderService = "";
            m_sRemoteServer1 = "";
            m_sRemoteServer2 = "";
            m_sRemoteServer3 = "";
            m_sRemoteServer4 = "";
            m_sWebAuthenticationKey = "";

            m_HideFENMEROLogo = false;

            m_iDaysToWarnBeforePasswordExpiration = -1;
            m_sPasswordExpirationApproachingMessage = "You have #DAYS# until your password expires. Please change your password.";
            m_sPasswordExpiredMessage = "Your password has expired. Please change your password.";
            m_PasswordExpirationDisallowsLocalLogon = false;

            m_Boneyard = false;

            // Assembly.Location is the file path of the loaded assembly, and its directory is the
            // base folder. For example, C:\App gives the splash path C:\App\images\splash.bmp.
            string AppPath = Path.GetDirectoryName(GetType().Assembly.Location);
            m_sSplashImage = AppPath + @"\images\splash.bmp";

            m_bCreateLocalUseBulkInsertVisible = false;

            // Default 120.  120 is a lot of wait for most people's time that selects the visibility select control on the chk box.  
            m_iCreateLocalSqlCommandTimeout = 120;

            // Unlike most flags here, this one defaults to on. Both the attribute format and the
            // BOM Setting format can turn it off.
            m_bUseZALDETIARuleView = true;
            m_bShowLocalLogin = false;

            m_bHideChangePasswordOption = false;
            m_bAllowChangeExpiredPassword = false;

            // ProcessConfigNode also restores these 90-day values whenever a configured count is
            // negative.
            m_iPasswordExpirationDaysInternal = 90;
            m_iPasswordExpirationDaysExternal = 90;

            RulesPerGeneratePriceModsSubfunction = 100;
        }

        #endregion

        #region Methods

        /// <summary>
        /// Call once after construction. editor.config is parsed before the tool file, so an
        /// attribute present in both ends with the tool file's value. Missing plain files are
        /// skipped silently. Malformed XML, or a bad value for a strictly parsed attribute, throws
        /// out of this method after earlier fields have already been assigned.
        /// </summary>
        public void LoadConfiguration()
        {
            string AppPath = Path.GetDirectoryName(GetType().Assembly.Location);

            #region Editor Config

            string FileToRead;
            string XMLDoc;

            // When present, the encrypted file replaces both editor.config and the tool-specific
            // file; neither of those is read on this route.
            string encPath = Path.Combine(AppPath, "pktools.config.enc");
            if (File.Exists(encPath))
            {
                string ipPath = Path.Combine(AppPath, "pktoolsIP.config");
                XMLDoc = LoadEncFile(encPath, ipPath);
                LoadConfigsFromXML(XMLDoc);
                m_LoadedPKToolsFile = true; // don't load later
            }
            else
            {
                FileToRead = Path.Combine(AppPath, "editor.config");
                // Passing false makes LoadTextFile check for the file itself. A missing file
                // returns null, and LoadConfigsFromXML then does nothing.
                XMLDoc = LoadTextFile(FileToRead, false);
                LoadConfigsFromXML(XMLDoc);

                // Editor and NotSet fall through this switch with no case, just as MDC does, so
                // they get no second file.
                switch (m_eAppl)
                {
                    case PKTools.TestHarness:
                        FileToRead = Path.Combine(AppPath, "TestHarness.config");
                        XMLDoc = LoadTextFile(FileToRead, false);
                        LoadConfigsFromXML(XMLDoc);
                        break;

                    case PKTools.BOMGenerator:
                        FileToRead = Path.Combine(AppPath, "bomgenerator.config");
                        XMLDoc = LoadTextFile(FileToRead, false);
                        // BOMGenerator's file uses a different layout, Setting elements carrying
                        // Name and Value attributes, so it goes through LoadSettingsFromXML
                        // instead of the attribute scanner.
                        LoadSettingsFromXML(XMLDoc);
                        break;

                    case PKTools.CreateLocal:
                        FileToRead = Path.Combine(AppPath, "config.config");
                        XMLDoc = LoadTextFile(FileToRead, false);
                        LoadConfigsFromXML(XMLDoc);
                        break;
                }
            }

            #endregion

            // The override comes only from TestHarness configs. For example, CenterpointPath set
            // to D:\Data makes the database D:\Data\Centerpoint.mdb, and it also becomes the
            // folder passed on to the terminal-services lookup below.
            if (m_sOverrideCenterPointPath != null && m_sOverrideCenterPointPath.Length != 0)
                AppPath = m_sOverrideCenterPointPath;

            m_sCenterPointMDB = Path.Combine(AppPath, "Centerpoint.mdb");

            if (m_UseSharedAppFolderForTerminalServices)
            {
                // The session check runs only when the shared-folder option is on, and its result
                // is kept for the IsTerminalSession property.
                m_IsTerminalSession = TerminalServer.IsTerminalSession();
                if (m_IsTerminalSession)
                {
                    // Looks one folder above AppPath for TerminalServerPaths.xml. If that file or
                    // its element is missing, the directory keeps any value taken from the config
                    // attribute.
                    FindTerminalServicesDatabaseDirectory (AppPath);
                    // With no terminal directory, the path computed from AppPath stays in place.
                    if (!string.IsNullOrEmpty(m_sTerminalServerDatabaseDirectory))
                        m_sCenterPointMDB = Path.Combine(m_sTerminalServerDatabaseDirectory, "Centerpoint.mdb");
                }
            }
        }

        /// <summary>
        /// If brand is null, sets pplusconnectionstring back to m_sMainPPlusConnectionString, 
        /// otherwise replaces the database name in m_sMainPPlusConnectionString with the database name from
        /// the brand.
        /// </summary>
        /// <param name="SelectedBrand"></param>
        public void SetBrandInformation(ZALDETIA.CommonLibrary.Brands.Brand SelectedBrand)
        {
            // A null brand restores the unmodified configured string, undoing any earlier brand
            // choice.
            if (SelectedBrand == null)
                this.pplusConnectionString = m_sMainPPlusConnectionString;
            else
            {
                // Reads the database field from the main string and then replaces that text. For
                // example, server=S;database=PPlus with brand database BrandA gives
                // server=S;database=BrandA. String.Replace swaps every occurrence of the old name
                // anywhere in the string.
                string databasename =
                    ZALDETIA.CommonLibrary.SQLHelper.GetConnectionStringField(m_sMainPPlusConnectionString, "database");
                this.pplusConnectionString = m_sMainPPlusConnectionString.Replace(databasename, SelectedBrand.DatabaseName);
            }
        }

        #endregion

        #region Properties

        /// <summary>
        /// Null until LoadConfiguration has run.
        /// </summary>
        public string LocalCenterPointDatabase
        {
            get { return m_sCenterPointMDB; }
        }

        public string SplashImage
        {
            get { return m_sSplashImage; }
            set { m_sSplashImage = value; }
        }

        /// <summary>
        /// These interface members return fixed values, and no config attribute changes them.
        /// </summary>
        public bool MessageOfTheDay { get { return false; } }
        public bool AllowMultipleSessions { get { return true; } }
        public bool DisconnectedApplication { get { return false; } }
        public int LastLoginDayLimit { get { return 1000; } }
        public bool RunInRetailMode { get { return false; } }
        public string DebugAppPath { get { return ""; } }
        public string ForgotPasswordURL { get { return ""; } }

        public bool UseSharedAppFolderForTerminalServices { get { return m_UseSharedAppFolderForTerminalServices; } }
        public bool IsTerminalSession { get { return m_IsTerminalSession; } }
        public string TerminalServerDatabaseDirectory { get { return m_sTerminalServerDatabaseDirectory; } }

        public bool LoadedPKToolsFile { get { return m_LoadedPKToolsFile; } }

        public int DaysToWarnBeforePasswordExpiration { get { return m_iDaysToWarnBeforePasswordExpiration; } }
        public string PasswordExpirationApproachingMessage { get { return m_sPasswordExpirationApproachingMessage; } }
        public string PasswordExpiredMessage { get { return m_sPasswordExpiredMessage; } }
        public bool PasswordExpirationDisallowsLocalLogon { get { return m_PasswordExpirationDisallowsLocalLogon; } }

        public string HelpLogo { get { return m_sHelpLogo; } }
        public bool HideFENMEROLogo { get { return m_HideFENMEROLogo; } }

        public bool SkipAutoLoaderUpdate { get { return false; } }

        /// <summary>
        ///     Culture Selection properties
        /// </summary>
        public bool DisplayCultureSelection { get { return m_bDisplayCultureSelection; } }
        /// <summary>
        /// Returns the live list, so a caller that adds or removes entries changes this object's
        /// state.
        /// </summary>
        public List<string> CultureOptions { get { return m_lCultureOptions; } }
        public string DefaultCultureOption { get { return m_sDefaultCultureOption; } }

        public bool EnableRoomConfigurator { get { return m_bEnableRoomConfigurator; } }

        public ManufacturerMeasurementTypes BackendMeasurementType { get { return m_eBackendType; } }
        public bool BackendMeasurementTypeSet { get { return m_BackendTypeSet; } }

        /// <summary>
        /// Falls back to the back-end type when no DisplayMeasurementType attribute was read. If
        /// only MeasurementType was configured, both properties report that same value.
        /// </summary>
        public ManufacturerMeasurementTypes DisplayMeasurementType
        {
            get
            {
                if (!m_DisplayTypeSet)
                    return BackendMeasurementType;

                return m_eDisplayType;
            }
        }
        public bool DisplayMeasurementTypeSet { get { return m_DisplayTypeSet; } }

        public bool EnablePOTabSet { get { return m_EnablePOTabSet; } }

        public bool EnablePOTab { get { return m_EnablePOTab; } }
        public string POLineControlAssembly { get { return m_sPOLineControlAssembly; } }
        public string POLineControlClass { get { return m_sPOLineControlClass; } }
        public string POLineControlAssemblyPath { get { return m_sPOLineControlAssemblyPath; } }

        /// <summary>
        /// Gets and sets IsUseRemoting indicating whether to use remote database.
        /// </summary>
        public bool UseRemoting
        {
            get { return m_bIsUseRemoting; }
            // The public setter lets callers override the configured remoting choice at any time
            // after loading.
            set { m_bIsUseRemoting = value; }
        }

        public string RemotingURL { get { return m_sRemotingURL; } }

        /// <summary>
        /// Gets the IP address string for the remote PPlus database server machine.
        /// </summary>
        public string SqlServerPPlusIP { get { return m_sSqlServerPPlustIP; } }

        /// <summary>
        /// Gets the IP address string for the remote Interface database server machine.
        /// </summary>
        public string SqlServerCenterPointIP { get { return m_sSqlServerCenterPointIP; } }

        /// <summary>
        /// Gets the IP address string for the remote Integration database server machine.
        /// </summary>
        public string SqlServerIntegration { get { return m_sSqlServerIntegration; } }

        /// <summary>
        /// Gets the IP address string for the remote (conPPlus) database server machine.
        /// </summary>
        public string SqlServerNonConfigured { get { return m_sSqlServerNonConfigured; } }

        public bool UseFENMEROSchema { get { return m_bUseFENMEROSchema; } }

        public bool EnableTranslator { get { return m_bEnableTranslator; } }
        public bool UseExtendedMullDatabaseStructure { get { return m_bUseExtendedMullDatabaseStructure; } }

        public string TranslatorDefaultCulture { get { return m_sTranslatorDefaultCulture; } }
        public List<string> TranslatorCultures { get { return m_lTranslatorCultures; } }

        public string ClientOverrideNameSingular { get { return m_sClientOverrideNameSingular; } }
        public string ClientOverrideNamePlural { get { return m_sClientOverrideNamePlural; } }

        public bool UsePreferenceGroups { get { return m_UsePreferenceGroups; } }

        // Set this true to get the product group start/end dates on the pkTools
        // product group screen, and use widened fields in tables in the CP DB.
        public bool UseProductGroupDates { get { return m_UseProductGroupDates; } }

        // Set this to true iff Business Segments to be moved from list in left panel
        // of Scope tab to a separate part of scope tab.
        public bool UseBizSegmentProductGroupEnhancements { get { return m_bUseBizSegmentProductGroupEnhancements; } }

        // Set this to true to see new layout of business segment arrangement on Product Group Edit Screen Advanced Search panel.
        public bool ShowBizSegmentsOnProductGroupScreen { get { return m_bShowBizSegmentsOnProductGroupScreen; } }

        /// <summary>
        /// Gets the scheduler database connection string.
        /// </summary>
        public string SchedulerConnectionString { get { return sParadigmPlusSchedulerConnectionString; } }
        /// <summary>
        /// These connection-string properties return the raw attribute text, or null when the
        /// attribute was absent.
        /// </summary>
        public string NonConfiguredConnectionString { get { return ( this.sNonConfiguredConnectionString); } }
        public string IntegrationConnectionString
        {
            get
            {
                return (integrationConnectionString);
            }
        }
        public string CenterpointConnectionString
        {
            get { return (this.centerpointConnectionString); }
        }
        public string PPlusConnectionString
        {
            // Reflects SetBrandInformation. Before any brand call, it equals
            // ParadigmPlusConnectionString.
            get { return (this.pplusConnectionString); }
        }

        // Any property that uses the database name should use this
        // rather than PPlusConnectionString to get the Brand-modified or unmodified version
        // possibly use m_sPPlusConnectionString instead (don't modify it)
        public string ParadigmPlusConnectionString
        {
            // Always the string read from config, whatever brand is selected; it is assigned only
            // during default setup and config parsing.
            get { return (m_sMainPPlusConnectionString); }
        }

        public string PPlusOLEConnectionString { get { return pplusOLEConnectionString; } }
        public string PartsConnectionString { get { return (this.m_sPPlusPartsConnectionString); } }
        public string PartsOLEConnectionString { get { return (this.m_sPPlusPartsOLEConnectionString); } }

        public bool PreferencesFilterVisible { get { return (this.bPreferencesFilterVisble); } }

        public bool UseTemplateEnhancements { get { return m_bUseTemplateEnhancements; } }

        public int MaxTreeTags { get { return m_nMaxTreeTags; } }

        public bool EDIVisible { get { return this.bShowEDIMenu; } }

        public bool EnableBrands { get { return m_bEnableBrands; } }
        public string DiffViewerApplication { get { return m_sDiffViewerApplication; } }
        public string DiffViewerParameters { get { return m_sDiffViewerParameters; } }

        /// <summary>
        /// Gets the catalog name from the PPlus connection string.
        /// </summary>
        public string ParadigmPlusDBName
        {
            get
            {
                // Parses the brand-adjusted string, so after SetBrandInformation this reports the
                // brand's database rather than the configured one.
                return (SQLHelper.GetConnectionStringField(pplusConnectionString,
                    "database"));
            }
        }

        /// <summary>
        /// Gets the server name from the PPlus connection string.
        /// </summary>
        public string ParadigmPlusDBServer
        {
            get
            {
                // Also parses the brand-adjusted string, not the main one.
                return (SQLHelper.GetConnectionStringField(pplusConnectionString,
                    "server"));
            }
        }

        /// <summary>
        /// Gets the catalog name from the INTERFACE connection string.
        /// </summary>
        public string CenterPointDBName
        {
            get
            {
                // Brands do not affect this; it parses the Centerpoint string directly.
                return (SQLHelper.GetConnectionStringField(centerpointConnectionString,
                    "database"));
            }
        }

        public string SecureService { get { return m_sSecureService; } }
        public string AutoloaderService { get { return m_sAutoloaderService; } }
        public string RemoteServer1 { get { return m_sRemoteServer1; } }
        public string RemoteServer2 { get { return m_sRemoteServer2; } }
        public string RemoteServer3 { get { return m_sRemoteServer3; } }
        public string RemoteServer4 { get { return m_sRemoteServer4; } }
        public string WebAuthenticationKey { get { return m_sWebAuthenticationKey; } }
        public string OverrideCenterPointPath { get { return m_sOverrideCenterPointPath; } }

        public bool CreateLocalUseBulkInsertVisible { get { return m_bCreateLocalUseBulkInsertVisible; } }

        public int CreateLocalSqlCommandTimeout { get { return m_iCreateLocalSqlCommandTimeout; } }

        public bool Boneyard { get { return m_Boneyard; } }

        /// <summary>
        /// The protected setter writes only when the value differs, which gives the same result as
        /// a direct assignment. Config parsing bypasses the setter and writes the field itself.
        /// </summary>
        public bool ShowAdvancedTemplateOptions
        {
            get
            {
                return m_bShowAdvancedTemplateOptions;
            }
            protected set
            {
                if (m_bShowAdvancedTemplateOptions != value)
                {
                    m_bShowAdvancedTemplateOptions = value;
                }
            }
        }

        public ClientTaxCodeLocations ClientTaxCodeLocation { get { return m_eClientTaxCodeLocation; } }

        /// <summary>
        /// When using brands, determine whether to filter admin screens.
        /// </summary>
        public ZALDETIA.CommonLibrary.Brands.BrandFilterType BrandFilter
        {
            get
            {
                // Fixed at LocalData; no config attribute affects it.
                return ZALDETIA.CommonLibrary.Brands.BrandFilterType.LocalData;
            }
        }

        public bool UseZALDETIARuleView
        {
            get { return m_bUseZALDETIARuleView; }
        }

        /// <summary>
        /// Config parsing writes the backing field directly with TryParse, so this protected setter
        /// is not used on that path.
        /// </summary>
        public bool EnableTELDATORDesigner
        {
            get
            {
                return m_bEnableTELDATORDesigner;
            }
            protected set
            {
                if (m_bEnableTELDATORDesigner != value)
                {
                    m_bEnableTELDATORDesigner = value;
                }
            }
        }

        /// <summary>
        /// ProcessConfigNode assigns this through the protected setter. It stays null if no element
        /// carrying EnableTELDATORDesigner supplied a settings node.
        /// </summary>
        public System.Xml.XmlElement TELDATORSettings
        {
            get
            {
                return m_oTELDATORSettings;
            }
            protected set
            {
                if (m_oTELDATORSettings != value)
                {
                    m_oTELDATORSettings = value;
                }
            }
        }

        public bool VersionValidationIsHardWarning { get { return m_bVersionValidationIsHardWarning; } }

        public bool ShowLocalLogin
        {
            get
            {
                return m_bShowLocalLogin;
            }
        }

        public bool HideChangePasswordOption { get { return m_bHideChangePasswordOption; } }

        public bool AllowChangeExpiredPassword { get { return m_bAllowChangeExpiredPassword; } }

        public int PasswordExpirationDaysInternal { get { return m_iPasswordExpirationDaysInternal; } }
        public int PasswordExpirationDaysExternal { get { return m_iPasswordExpirationDaysExternal; } }

        /// <summary>
        /// Nothing assigns a default here, so it is false until an EnablePOFunctionality attribute
        /// is parsed. bool.Parse throws on any text other than true or false.
        /// </summary>
        public bool EnablePOFunctionality { get; private set; }

        #endregion

        #region Support Methods

        /// <summary>
        /// Load an encoded file, and return the unencoded data.
        /// </summary>
        /// <param name="EncFileName"></param>
        /// <param name="IPFileName"></param>
        /// <returns></returns>
        private string LoadEncFile(string EncFileName, string IPFileName)
        {
            // The decrypted text goes to LoadConfigsFromXML, so it must follow the same attribute
            // layout as editor.config.
            Encryption oEnc = new Encryption();
            // the following method decrypts the file, returns the contents, and refreshes the IPFile
            string sXMLDoc = oEnc.DecryptAndUpdateIP(EncFileName, IPFileName);

            return sXMLDoc;
        }

        /// <summary>
        /// Passing true skips the existence check, while false checks File.Exists. Returns the
        /// whole file as text, or null when the file is missing, and callers treat null as no
        /// settings.
        /// </summary>
        private string LoadTextFile(string FileName, bool FileExists)
        {
            FileExists = FileExists ? FileExists : File.Exists(FileName);

            if (FileExists)
            {
                string XMLstream = File.ReadAllText(FileName);
                return XMLstream;
            }

            return null;
        }

        private void LoadConfigsFromXML(string XMLDoc)
        {
            // Null or empty text means there was no file; returning here keeps all current values.
            if (XMLDoc == null || XMLDoc.Length == 0)
                return;

            XmlDocument config = new XmlDocument();
            // A null resolver stops the parser from fetching external DTDs or entities while
            // loading the text.
            config.XmlResolver = null;
            config.LoadXml(XMLDoc);

            // Only the root element is handed on; ProcessConfigTree visits it and then its direct
            // children.
            ProcessConfigTree(config.DocumentElement);
        }

        /// <summary>
        /// Processes the given node, then each of its immediate children in document order.
        /// Grandchildren are never scanned, so settings must sit on the root or one level below it,
        /// and a later element overwrites values from an earlier one.
        /// </summary>
        private void ProcessConfigTree(XmlNode node)
        {
            // first process the node we are given
            if (node != null)
                ProcessConfigNode(node);

            // now process any child nodes
            if (node.HasChildNodes)
            {
                node = node.FirstChild;
                while (node != null)
                {
                    ProcessConfigNode(node);
                    node = node.NextSibling;
                }
            }
        }

        /// <summary>
        /// Only element nodes carry settings; comments, text and other node types are skipped.
        /// Attribute names are matched exactly and case-sensitively, and unknown names are ignored.
        /// </summary>
        private void ProcessConfigNode(XmlNode node)
        {
            if (XmlNodeType.Element == node.NodeType)
            {
                XmlNamedNodeMap Keys = node.Attributes;

                // Attributes are applied in their order on the element. XML allows each name only
                // once per element, so a list setting such as CultureSelectionOption gathers one
                // entry per element.
                foreach (XmlNode strVal in Keys)
                {
                    switch (strVal.Name)
                    {
                        case "HelpLogo":
                            m_sHelpLogo = strVal.Value;
                            break;

                        // Three spellings feed one setting. Convert.ToInt32 throws on non-numeric
                        // text, and the number is cast to the enum without a range check.
                        case "BackEndMeasurementType":
                        case "MeasurementType":
                        case "MeasurmentType":
                            m_eBackendType = (ManufacturerMeasurementTypes)Convert.ToInt32(strVal.Value);
                            m_BackendTypeSet = true;
                            break;

                        case "DisplayMeasurementType":
                            m_eDisplayType = (ManufacturerMeasurementTypes)Convert.ToInt32(strVal.Value);
                            m_DisplayTypeSet = true;
                            break;

                        case "EnablePOTab":
                            // Boolean.Parse accepts true or false in any letter case and throws on
                            // anything else, which aborts LoadConfiguration.
                            m_EnablePOTab = Boolean.Parse(strVal.Value);
                            m_EnablePOTabSet = true;
                            break;

                        case "POLineControlAssembly":
                            m_sPOLineControlAssembly = strVal.Value;
                            break;

                        case "POLineControlClass":
                            m_sPOLineControlClass = strVal.Value;
                            break;

                        case "POLineControlAssemblyPath":
                            m_sPOLineControlAssemblyPath = strVal.Value;
                            break;

                        case "CenterpointPath":
                            // Ignored for every tool except TestHarness.
                            if (m_eAppl == PKTools.TestHarness)
                                m_sOverrideCenterPointPath = strVal.Value;
                            break;

                        case "DisplayCultureSelection":
                            m_bDisplayCultureSelection = Boolean.Parse(strVal.Value);
                            break;

                        case "CultureSelectionOption":
                            // Trim strips the surrounding spaces, so " en-US " is stored as en-US.
                            m_lCultureOptions.Add(strVal.Value.Trim());
                            break;

                        case "DefaultCultureSelectionOption":
                            m_sDefaultCultureOption = strVal.Value.Trim();
                            break;

                        case "SqlSeverConnectionString":
                        case "SqlServerConnectionString":
                            // Both fields receive the same text, which also resets any
                            // brand-adjusted string back to the configured one.
                            pplusConnectionString = strVal.Value;
                            m_sMainPPlusConnectionString = strVal.Value;
                            break;

                        case "ParadigmPlusOLE":
                        case "SqlSeverConnectionStringOLE":
                        case "SqlServerConnectionStringOLE":
                            pplusOLEConnectionString = strVal.Value;
                            break;

                        case "CenterPointConnectionString":
                            centerpointConnectionString = strVal.Value;
                            break;

                        case "IntegrationConnectionString":
                            integrationConnectionString = strVal.Value;
                            break;

                        case "NonConfiguredConnectionString":
                            sNonConfiguredConnectionString = strVal.Value;
                            break;

                        case "ParadigmPlusPartsConnectionString":
                            m_sPPlusPartsConnectionString = strVal.Value;
                            break;

                        case "ParadigmPlusPartsOLE":
                            m_sPPlusPartsOLEConnectionString = strVal.Value;
                            break;

                        case "ParadigmPlusScheduler":
                            sParadigmPlusSchedulerConnectionString = strVal.Value;
                            break;

                        case "EDIVisible":
                            // Convert.ToBoolean accepts the same true/false text as Boolean.Parse
                            // and throws on anything else.
                            this.bShowEDIMenu = Convert.ToBoolean(strVal.Value);
                            break;

                        case "MaximumTreeTags":
                            // Int32.Parse throws on non-numeric text, and the number is stored
                            // without any bounds check.
                            this.m_nMaxTreeTags = Int32.Parse(strVal.Value);
                            break;

                        case "QAAssignmentGridSizeLimit":
                            this.QAAssignmentGridSizeLimit = Int32.Parse(strVal.Value);
                            break;

                        case "UseRemoting":
                            // Writes the same field as the public UseRemoting setter.
                            this.m_bIsUseRemoting = Boolean.Parse(strVal.Value);
                            break;

                        case "RemotingURL":
                            m_sRemotingURL = strVal.Value;
                            break;

                        case "SqlServerPPlusIP":
                            m_sSqlServerPPlustIP = strVal.Value;
                            break;

                        case "SqlServerCenterPointIP":
                            m_sSqlServerCenterPointIP = strVal.Value;
                            break;

                        case "SqlServerIntegrationIP":
                            m_sSqlServerIntegration = strVal.Value;
                            break;

                        case "SqlServerNonConfiguredIP":
                            m_sSqlServerNonConfigured = strVal.Value;
                            break;

                        case "PreferencesFilterVisble":
                        case "PreferencesFilterVisible":
                            this.bPreferencesFilterVisble = Boolean.Parse(strVal.Value);
                            break;

                        case "UseTemplateEnhancements":
                            this.m_bUseTemplateEnhancements = Boolean.Parse(strVal.Value);
                            break;

                        case "ClientOverridePlural":
                            m_sClientOverrideNamePlural = strVal.Value;
                            break;

                        case "ClientOverrideSingular":
                            m_sClientOverrideNameSingular = strVal.Value;
                            break;

                        case "UseProductGroupDates":
                            m_UseProductGroupDates = Boolean.Parse(strVal.Value);
                            break;

                        case "UseBizSegmentProductGroupEnhancements":
                            m_bUseBizSegmentProductGroupEnhancements = Boolean.Parse(strVal.Value);
                            break;

                        case "ShowBizSegmentsOnProductGroupScreen":
                            // On text that is not a boolean, TryParse writes false, so a bad value
                            // turns the option off instead of keeping the earlier value.
                            Boolean.TryParse(strVal.Value, out m_bShowBizSegmentsOnProductGroupScreen);
                            break;

                        case "UsePreferenceGroups":
                            m_UsePreferenceGroups = Boolean.Parse(strVal.Value);
                            break;

                        case "UseFENMEROSchema":
                            m_bUseFENMEROSchema = Boolean.Parse(strVal.Value);
                            break;

                        case "EnableTranslator":
                            m_bEnableTranslator = Boolean.Parse(strVal.Value);
                            break;

                        case "TranslatorCulture":
                            // Appends in the same way as CultureSelectionOption. The default
                            // culture is a separate attribute and is not checked against this
                            // list.
                            m_lTranslatorCultures.Add(strVal.Value.Trim());
                            break;

                        case "TranslatorDefaultCulture":
                            m_sTranslatorDefaultCulture = strVal.Value.Trim();
                            break;

                        case "UseExtendedMullDatabaseStructure":
                            m_bUseExtendedMullDatabaseStructure = Boolean.Parse(strVal.Value);
                            break;

                        case "EnableRoomConfigurator":
                            m_bEnableRoomConfigurator = Boolean.Parse(strVal.Value);
                            break;

                        case "EnableBrands":
                            Boolean.TryParse(strVal.Value, out m_bEnableBrands);
                            break;

                        case "DiffViewerApplication":
                            m_sDiffViewerApplication = strVal.Value.Trim();
                            break;

                        case "DiffViewerParameters":
                            m_sDiffViewerParameters = strVal.Value.Trim();
                            break;

                        case "RemoteServer1":
                            m_sRemoteServer1 = strVal.Value;
                            break;

                        case "RemoteServer2":
                            m_sRemoteServer2 = strVal.Value;
                            break;

                        case "RemoteServer3":
                            m_sRemoteServer3 = strVal.Value;
                            break;

                        case "RemoteServer4":
                            m_sRemoteServer4 = strVal.Value;
                            break;

                        case "SecureService":
                            m_sSecureService = strVal.Value;
                            break;

                        case "AutoloaderService":
                            m_sAutoloaderService = strVal.Value;
                            break;

                        case "WebAuthenticationKey":
                            m_sWebAuthenticationKey = strVal.Value;
                            break;

                        case "HideFENMEROLogo":
                            m_HideFENMEROLogo = Boolean.Parse(strVal.Value);
                            break;

                        case "DaysToWarnBeforePasswordExpiration":
                            // Unlike most numeric settings, a bad value is swallowed here, and the
                            // previous number (-1 by default) stays.
                            try
                            {
                                m_iDaysToWarnBeforePasswordExpiration = Int32.Parse(strVal.Value);
                            }
                            catch { }
                            break;

                        case "PasswordExpirationApproachingMessage":
                            m_sPasswordExpirationApproachingMessage = strVal.Value;
                            break;

                        case "PasswordExpiredMessage":
                            m_sPasswordExpiredMessage = strVal.Value;
                            break;

                        case "SplashImage":
                            m_sSplashImage = strVal.Value;
                            break;

                        case "UseSharedAppFolderForTerminalServices":
                            m_UseSharedAppFolderForTerminalServices = Boolean.Parse(strVal.Value);
                            break;

                        case "TerminalServerDatabaseDirectory":
                            if (strVal.Value.Length > 0)
                            {
                                m_sTerminalServerDatabaseDirectory = strVal.Value;
                                string username = System.Environment.GetEnvironmentVariable("USERNAME");
                                if (username != null && username.Length > 0)
                                    m_sTerminalServerDatabaseDirectory = Path.Combine(m_sTerminalServerDatabaseDirectory, username);

                                if (m_sTerminalServerDatabaseDirectory.EndsWith("\\"))
                                    m_sTerminalServerDatabaseDirectory = m_sTerminalServerDatabaseDirectory.Substring(0,
                                        m_sTerminalServerDatabaseDirectory.LastIndexOf("\\"));
                            }
                            break;

                        case "PasswordExpirationDisallowsLocalLogon":
                            Boolean.TryParse(strVal.Value, out m_PasswordExpirationDisallowsLocalLogon);
                            break;

                        case "CreateLocalUseBulkInsertVisible":
                            Boolean.TryParse(strVal.Value, out m_bCreateLocalUseBulkInsertVisible);
                            break;

                        case "CreateLocalSqlCommandTimeout":
                            // On failure TryParse stores 0, not the 120 default.
                            Int32.TryParse(strVal.Value, out m_iCreateLocalSqlCommandTimeout);
                            break;

                        case "Boneyard":
                            Boolean.TryParse(strVal.Value, out m_Boneyard);
                            break;

                        case "ShowAdvancedTemplateOptions":
                            Boolean.TryParse(strVal.Value, out m_bShowAdvancedTemplateOptions);
                            break;

                        case "ClientTaxCodeLocation":
                            // int.Parse throws on non-numeric text, and any integer is then cast
                            // to the enum as it is.
                            this.m_eClientTaxCodeLocation = (ClientTaxCodeLocations)(int.Parse(strVal.Value));
                            break;

                        case "UseZALDETIARuleView":
                            bool.TryParse(strVal.Value, out m_bUseZALDETIARuleView);
                            break;

                        case "EnableTELDATORDesigner":
                            // The flag is stored before the settings lookup, so it holds even when
                            // no settings node is found.
                            bool.TryParse(strVal.Value, out m_bEnableTELDATORDesigner);
                            // The settings are taken from the first child of the element that
                            // carries the attribute. If that child is not an element, the cast
                            // throws, the exception is swallowed, and TELDATORSettings keeps its
                            // previous value.
                            try
                            {
                                if (strVal.ChildNodes.Count > 0)
                                {
                                    this.TELDATORSettings = (XmlElement)node.FirstChild;
                                }
                            }
                            catch { }
                            break;

                        case "VersionValidationIsHardWarning":
                            Boolean.TryParse(strVal.Value, out m_bVersionValidationIsHardWarning);
                            break;

                        case "ShowLocalLogin":
                            Boolean.TryParse(strVal.Value, out m_bShowLocalLogin);
                            break;

                        case "HideChangePasswordOption":
                            m_bHideChangePasswordOption = Boolean.Parse(strVal.Value);
                            break;

                        case "AllowChangeExpiredPassword":
                            Boolean.TryParse(strVal.Value, out m_bAllowChangeExpiredPassword);
                            break;

                        case "PasswordExpirationDaysInternal":
                            // For example, -5 becomes 90, text like abc becomes 0 because TryParse
                            // writes 0 and 0 is not negative, and 30 stays 30.
                            Int32.TryParse(strVal.Value, out m_iPasswordExpirationDaysInternal);
                            if (m_iPasswordExpirationDaysInternal < 0)
                                m_iPasswordExpirationDaysInternal = 90;
                            break;

                        case "PasswordExpirationDaysExternal":
                            // Follows the same rules as the internal count above.
                            Int32.TryParse(strVal.Value, out m_iPasswordExpirationDaysExternal);
                            if (m_iPasswordExpirationDaysExternal < 0)
                                m_iPasswordExpirationDaysExternal = 90;
                            break;

                        case "RulesPerGeneratePriceModsSubfunction":
                            RulesPerGeneratePriceModsSubfunction = int.Parse(strVal.Value);
                            break;

                        case "EnablePOFunctionality":
                            EnablePOFunctionality = bool.Parse(strVal.Value);
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Read Settings from XML
        /// </summary>
        /// <param name="XMLDoc"></param>
        private void LoadSettingsFromXML(string XMLDoc)
        {
            if (XMLDoc == null || XMLDoc.Length == 0)
                return;

            XmlDocument config = new XmlDocument();
            config.XmlResolver = null;
            config.LoadXml(XMLDoc);
            // GetElementsByTagName finds Setting elements at any depth, in document order, so when
            // a Name appears twice the later one wins.
            XmlNodeList settings = config.GetElementsByTagName("Setting");
            string setting;
            string value;
            foreach (XmlNode node in settings)
            {
                // Elements that lack either attribute are skipped rather than causing an error.
                if (node.Attributes["Name"] != null && node.Attributes["Value"] != null)
                {
                    setting = node.Attributes["Name"].Value;
                    value = node.Attributes["Value"].Value;
                    // Only these two names are recognised, and any other Setting entries are
                    // ignored by this class.
                    switch (setting)
                    {
                        case "ConnectionString":
                            // Like the SqlServerConnectionString attribute, this sets both the
                            // main string and the brand-adjusted string.
                            pplusConnectionString = value;
                            m_sMainPPlusConnectionString = value;
                            break;
                        case "UseZALDETIARuleView":
                            bool.TryParse(value, out m_bUseZALDETIARuleView);
                            break;
                    }
                }
            }
        }

        /// <summary>
        /// Reads TerminalServerPaths.xml from the parent of the given folder and takes the first
        /// tsdatabasepath child of its root. The directory is left unchanged when the file or that
        /// element is missing.
        /// </summary>
        private void FindTerminalServicesDatabaseDirectory (string sAppPath)
        {
            string	sPathFile;
            string	username;

            // Cuts at the last backslash, so C:\Apps\PK gives C:\Apps and the file read is
            // C:\Apps\TerminalServerPaths.xml.
            sPathFile = sAppPath.Substring(0, sAppPath.LastIndexOf("\\"));
            sPathFile += @"\TerminalServerPaths.xml";

            if (File.Exists(sPathFile))
            {
                XmlDocument PathsDocument = new XmlDocument();
                PathsDocument.XmlResolver = null;

                // load the object stream into a new xml document
                PathsDocument.Load(sPathFile);
                XmlNode docNode = PathsDocument.DocumentElement;

                foreach (XmlNode Node in docNode.ChildNodes)
                {
                    // Lower-casing the name lets TSDatabasePath or tsDatabasePath match as well.
                    if (Node.Name.ToLower().Trim() == "tsdatabasepath")
                    {
                        // InnerText is used without trimming. The username and trailing-backslash
                        // steps that follow match the attribute case in ProcessConfigNode.
                        m_sTerminalServerDatabaseDirectory = Node.InnerText;
                        username = System.Environment.GetEnvironmentVariable("USERNAME");
                        if (username != null && username.Length > 0)
                            m_sTerminalServerDatabaseDirectory = Path.Combine(m_sTerminalServerDatabaseDirectory, username);

                        if (m_sTerminalServerDatabaseDirectory.EndsWith("\\"))
                            m_sTerminalServerDatabaseDirectory = m_sTerminalServerDatabaseDirectory.Substring (0, m_sTerminalServerDatabaseDirectory.LastIndexOf("\\"));
                        // Stops at the first match, so later tsdatabasepath elements are not read.
                        break;
                    }
                }
            }
        }

        #endregion
    }
}
