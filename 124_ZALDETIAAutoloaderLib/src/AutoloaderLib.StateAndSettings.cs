/*
 * Holds the state every other piece of AutoloaderLib reads: constants that name the local
 * database, backup, password and configuration files, private fields for settings, and public
 * properties that mostly wrap those fields. The constructor must run first, because it fixes
 * RootDirectory and creates the log utility that PostMessageToLogFile writes through. ProcessTree
 * walks a loaded configuration document and hands each node to ProcessConfigFileNode, which sets
 * the settings. The cache, manifest and download helpers call through m_oDataAccessModule, so that
 * field must be assigned before any of them runs. The closing region declares the Windows API
 * functions, each of which records its last error.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Runtime.InteropServices;
using System.Security.Cryptography;
using System.IO.Compression;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using System.Windows.Forms;
using System.Xml;
using ZALDETIA.AutoloaderLib.Shared;
using ZALDETIA.WebDav;

namespace ZALDETIA.AutoloaderLib
{
    /// <summary>
    /// The state of the library that the other pieces of the class use: its constructor, the settings read
    /// from the configuration file, the local database it works on, the file names it works with, and the
    /// Windows calls it makes.
    /// </summary>
    public partial class AutoloaderLib
    {
        #region File names and limits

        public const string CENTERPOINT_APP = "CENTERPOINT";
        /// <summary>
        /// Names that begin with a backslash are appended directly to a directory string, so
        /// "C:\App" + CENTERPOINT_DB_SQLCE gives "C:\App\Centerpoint.sdf"; joining them to a path
        /// that already ends in a backslash gives a doubled separator.
        /// </summary>
        public const string CENTERPOINT_BASE_PATH = "\\Centerpoint";
        public const string CENTERPOINT_DB_SQLCE = "\\Centerpoint.sdf";
        public const string CENTERPOINT_DB_SQLCE_BLANK = "\\BlankCenterpoint.sdf";
        public const string CENTERPOINT_DB_TEMP_SQLCE = "\\Centerpoint-temp.sdf";
        public const string CENTERPOINT_DB_ACCESS = "\\Centerpoint.mdb";
        public const string CENTERPOINT_DB_SQLITE = "\\centerpoint.db3";
        public const string CENTERPOINT_DB_ACCESS_BACKUP = "\\Centerpoint.bak";
        public const string CENTERPOINT_DB_ACCESS_BACKUP_PASSWORD = "";
        public const string CENTERPOINT_DB_PASSWORD_FILE = "\\Centerpoint.pwd";
        public const string BLANKCENTERPOINT_DB_PASSWORD = "";
        public const string REPORTING_DB = "\\Reporting.mdb";
        public const string REPORTING_SQLITE_DB = "\\Reporting.db3";
        /// <summary>
        /// Unlike the file constants around it, this name has no leading separator, so a caller
        /// must add one when joining it to a directory.
        /// </summary>
        public const string DB_INTEGRATION_PATH = "DBIntegration";
        public const string BASE_CAMP_DOWNLOAD_REQUESTED_FILENAME = "\\BaseCampDownloadRequested.txt";
        public const string SQL_TO_ACCESS_TABLE_LEVEL_DATA_SEPARATOR = "|";
        public const string VER_SUITE_TERMINAL = "Terminal Server";
        /// <summary>
        /// These configuration names are bare file names with no leading separator; whoever joins
        /// them to a directory must supply it.
        /// </summary>
        public const string CentralizedFilterRuleFileName = "CentralizedFilterRules";
        public const string CentralizedFilterRuleXMLFileName = "CentralizedFilterRules.xml";
        public const string TerminalServerPathsConfig = "TerminalServerPaths.config";
        public const string AutoloaderConfig = "Autoloader.config";
        public const string AutoloaderEncryptedConfig = "Autoloader.config.enc";
        public const string AutoloaderIPConfig = "AutoloaderIP.config";
        /// <summary>The configurator whose PK the Autoloader keeps current: the local schema's window and door configurator.</summary>
        public const string CONFIGURATOR_ID = "5d6c1a0e-3b59-4f0e-9a55-0d1b3c7e0001";
        /// <summary>Key of the symmetric cipher that the server uses for the local database password it sends.</summary>
        public const string CENTERPOINT_PASSWORD_KEY = "CenterpointLocalDatabase";
        /// <summary>
        /// 512 * 1024 = 524,288 bytes, so a 1,300,000-byte file spans three chunks of this size.
        /// </summary>
        public const int CHUNK_SIZE = 512 * 1024;
        public const int KILO_BITS = 1024;
        /// <summary>Free space, in the unit the disk check divides down to, below which an update is not safe.</summary>
        public const float MIN_DISK_SPACE = 500;
        /// <summary>
        /// This is the text shown for MIN_DISK_SPACE, so the two must be changed together or the
        /// message will disagree with the check.
        /// </summary>
        public const string MIN_DISK_SPACE_STR = "500 MB";

        #endregion

        #region State

        private DataAccessManager m_oDataAccessModule;
        private LogUtility oLogUtil;
        private DataProviderType m_eDataProviderType;
        private CacheRoles m_oCacheRole;
        private SessionCookie m_oSessionCookie;
        /// <summary>
        /// One MD5 instance is shared by the whole object; a hash algorithm object keeps internal
        /// state between calls, so hashing through it must not overlap across threads.
        /// </summary>
        private readonly MD5 m_oMD5 = MD5.Create();
        /// <summary>
        /// Anchored and case-insensitive: "PK12" and "pk7" match, while "pk", "pk12a" and "xpk1" do
        /// not.
        /// </summary>
        private readonly Regex m_oPKRegex = new Regex(@"^pk\d+$", RegexOptions.IgnoreCase);
        private readonly List<string> m_alWebHostingServers = new List<string>();
        private readonly List<string> m_lstCustomDatabaseNames = new List<string>();
        private readonly List<string> m_lstExcludedLocalManifestDirectories = new List<string>();
        private readonly List<string> m_lstExcludedLocalManifestFiles = new List<string>();
        private List<string> m_alLocalizations = new List<string>();
        private Dictionary<int, int> centralizedFilteringRuleVerions = new Dictionary<int, int>();
        private bool versionsLoaded;
        private int[] m_iUserBrands;
        private bool m_bUserHasAccessToAllBrands;
        /// <summary>
        /// Nullable, so a value that has not been determined yet can be told apart from false.
        /// </summary>
        private bool? m_bIsUserInternal;
        private bool m_bInternalUser;
        private string[] arAutoloaderFiles;
        private string[] arAutoloaderFileVersions;
        private bool bErrorEmailSent;
        private string sUsername;
        private string sPassword;
        private string m_sMachineID;
        private string m_sReportingDBPwd;
        private string m_sDataCacheDirectory;
        private string m_sGlobalCacheLocation;
        private bool m_bGlobalCacheEnabled;
        private bool m_bDataCacheEnabled;
        private bool m_bForCacheManager;
        private bool m_bSkipManifestCacheCheck;
        private bool m_bIsBackupCreateEnabled;
        private bool m_bUpdateCustomDB;
        private bool m_bUseMachineIDForCustomDBUpdates;
        private bool m_bAllowConversionOfCenterpointDatabase;
        private bool m_bBypassBaseCamp;
        private bool m_bCompactAndRepairCenterPointDBBeforeUpdate;
        private bool m_bDisableBaseCampLink;
        private bool m_bEnablePKManagementOnTerminalServers;
        private bool m_bForceTerminalServicesShutdown;
        private bool m_bProcessPerformanceData;
        private bool m_bProcessPKDeletes;
        private bool m_bWCFHttpsViaProxy;
        private bool m_SkipPKupdateForMP;
        private bool m_UseProfileFolderForTempDir;
        private bool m_WriteManifestDebugXmlFiles;
        private int m_iDaysToKeepPKThatIsNotBeingUsedOnTerminalServers;
        private int m_iDownloadNowButtonTimerSeconds;
        private int m_iExternalUsersDatabaseUpdateTimeFrame;
        private int m_iInternalUsersDatabaseUpdateTimeFrame;
        private int m_iMinutesFromWarningToShutdownForTS;
        private int m_iUpgradeButtonTimer;
        private int m_iWCFMaxMessageSize;
        private int m_iWCFTimeOutMinutes;
        /// <summary>
        /// Unlike the other string settings, this one starts as an empty string rather than null,
        /// so reading it before the configuration is processed needs no null check.
        /// </summary>
        private string m_sAutoloaderThrottlingProfile = string.Empty;
        private string m_sEmailFrom;
        private string m_sEmailServer;
        private string m_sEmailTo;
        private string m_sPerformanceDataURL;
        private string m_sPKUpdateFailedError;
        private string m_sPortsFileDirectory;
        private string m_sWebAuthenticationKey;
        /// <summary>
        /// These two fields are exposed only through read-only properties, so only code inside this
        /// class can change them.
        /// </summary>
        private AutoloaderSectionsThatCanFail m_AutoloaderFailedUpdatesThatDisplayWarning;
        private AutoloaderSectionsThatCanFail m_AutoloaderFailedUpdatesThatPreventLogin;

        #endregion

        /// <summary>The library works in the installation directory it is given.</summary>
        public AutoloaderLib(string rootDirectory)
        {
            // Kept as a settable property, but the log utility below receives the directory only
            // once.
            RootDirectory = rootDirectory;
            // The log is bound to the constructor's directory; assigning RootDirectory later does
            // not move where messages are written.
            oLogUtil = new LogUtility(rootDirectory);
        }

        #region Settings

        public string RootDirectory { get; set; }
        public BrandingConfiguration BrandingConfiguration { get; } = new BrandingConfiguration();
        public string DatabaseLocation { get; set; }
        public string Connection_String { get; set; }
        public DataProviderType DataProviderType { get { return m_eDataProviderType; } set { m_eDataProviderType = value; } }
        public DataAccessManager DataAccessModule { get { return m_oDataAccessModule; } }
        public CacheRoles CacheRole { get { return m_oCacheRole; } set { m_oCacheRole = value; } }
        public string UpdateServer { get; set; }
        /// <summary>
        /// A public field rather than a property; GetServerZippedManifest passes its current value
        /// to the server with each manifest request.
        /// </summary>
        public string SessionID;
        public string UserID { get; set; }
        /// <summary>
        /// An alias for UserID: both names read and write the same backing value.
        /// </summary>
        public string User_ID { get { return UserID; } set { UserID = value; } }
        public string Username { get { return sUsername; } set { sUsername = value; } }
        public string Password { get { return sPassword; } set { sPassword = value; } }
        public string MachineID { get { return m_sMachineID; } set { m_sMachineID = value; } }
        public Guid ConfiguratorID { get; set; }
        public string WebAuthenticationKey { get { return m_sWebAuthenticationKey; } set { m_sWebAuthenticationKey = value; } }
        public string RemoteServer1 { get; set; }
        public string AutoloaderService { get; set; }
        public string SecureService { get; set; }
        public string SystemToLaunchAfterRunning { get; set; }
        public bool RunningFromService { get; set; }
        public bool InternalUser { get { return m_bInternalUser; } set { m_bInternalUser = value; } }
        /// <summary>
        /// Starts with a fresh object, so it is not null unless a caller assigns null.
        /// </summary>
        public WebDAVServerInfo GlobalDataCacheServerInfo { get; set; } = new WebDAVServerInfo();
        public string DataCacheDirectory { get { return m_sDataCacheDirectory; } set { m_sDataCacheDirectory = value; } }
        public bool DataCacheEnabled { get { return m_bDataCacheEnabled; } set { m_bDataCacheEnabled = value; } }
        public bool DisableBaseCampLink { get { return m_bDisableBaseCampLink; } set { m_bDisableBaseCampLink = value; } }
        public CachePKVersionList CachePKVersionsNeeded { get; set; }
        public List<string> AutoloaderFiles { get; set; }
        public List<PKVendorAutoloaderInformation> AllPKVendorInformation { get; set; }
        public SharedClasses.UserSettings UserSettings { get; set; }
        public Icon ApplicationIconActual { get; set; }
        public string EmailServer { get { return m_sEmailServer; } set { m_sEmailServer = value; } }
        public string EmailFrom { get { return m_sEmailFrom; } set { m_sEmailFrom = value; } }
        public string EmailTo { get { return m_sEmailTo; } set { m_sEmailTo = value; } }
        public string GenericErrorMessageText { get; set; }
        public bool DisplayGenericErrorMessage { get; set; }
        public bool SkipAutoloader { get; set; }
        public bool SkipSkipAutoloaderDialog;
        public bool SkipAutoloaderAllowRunAutoloader;
        public bool SkipAutoLoaderUpdateLogging { get; set; }
        public bool SkipImages { get; set; }
        public bool AlwaysAcceptAvailableUpdate { get; set; }
        public bool AlwaysCheckHashWhenCheckingForApplicationUpdates { get; set; }
        public bool IgnoreTempDirectories { get; set; }
        public bool DeleteObsoleteFiles { get; set; }
        public bool ExtractToClientTempDirectory { get; set; }
        public bool ShowCancelButton { get; set; }
        public bool UpdateNativeImages { get; set; }
        public bool UsePKPatchFiles { get; set; }
        public bool UseSCCM { get; set; }
        /// <summary>
        /// Both exception lists start empty rather than null, so callers can enumerate them without
        /// a check.
        /// </summary>
        public List<string> SccmExceptionFiles { get; set; } = new List<string>();
        public List<string> SccmExceptionFilePatterns { get; set; } = new List<string>();
        public bool ValidateCacheTotalFileSize { get; set; }
        public bool CPFRulesSkipCacheOnly { get; set; }
        public int AutoPKManagementClientVersionsToKeep { get; set; }
        public bool AutoPKManagementRunIndependentOfPKUpdate { get; set; }
        public int SaveBaseCampFilesForXDays { get; set; }
        public bool CommandLineValidateCacheTotalFileSize { get; set; }
        public bool RunningOnTermSever { get; set; }
        public bool SkipAutoloaderAfterUpdate { get; set; }
        /// <summary>
        /// Falls back to CENTERPOINT_DB_SQLCE only when DatabaseLocation is null, and
        /// Path.GetFileName drops the leading backslash, giving "Centerpoint.sdf"; a location of
        /// "D:\Data\Shop.mdb" gives "Shop.mdb", and an empty location gives an empty name rather
        /// than the fallback.
        /// </summary>
        public string CenterpointDatabaseFileName { get { return Path.GetFileName(DatabaseLocation ?? CENTERPOINT_DB_SQLCE); } }
        /// <summary>
        /// The read-only properties from here down have no setter and their fields are private, so
        /// their values change only inside this class.
        /// </summary>
        public AutoloaderSectionsThatCanFail AutoloaderFailedUpdatesThatDisplayWarning { get { return m_AutoloaderFailedUpdatesThatDisplayWarning; } }
        public AutoloaderSectionsThatCanFail AutoloaderFailedUpdatesThatPreventLogin { get { return m_AutoloaderFailedUpdatesThatPreventLogin; } }
        public bool BypassBaseCamp { get { return m_bBypassBaseCamp; } }
        public bool CompactAndRepairCenterPointDBBeforeUpdate { get { return m_bCompactAndRepairCenterPointDBBeforeUpdate; } }
        /// <summary>
        /// Unlike its read-only neighbours, this flag can also be set from outside the class.
        /// </summary>
        public bool CustomDBUpdate { get { return m_bUpdateCustomDB; } set { m_bUpdateCustomDB = value; } }
        public bool UseMachineIDForCustomDBUpdates { get { return m_bUseMachineIDForCustomDBUpdates; } }
        public int DownloadNowButtonTimerSeconds { get { return m_iDownloadNowButtonTimerSeconds; } }
        public int UpgradeButtonTimerSeconds { get { return m_iUpgradeButtonTimer; } }
        public bool ForceTerminalServicesShutdown { get { return m_bForceTerminalServicesShutdown; } }
        public int MinutesFromWarningToShutdownForTS { get { return m_iMinutesFromWarningToShutdownForTS; } }
        public string PerformanceDataURL { get { return m_sPerformanceDataURL; } }
        public bool ProcessPerformanceData { get { return m_bProcessPerformanceData; } }
        public string PKUpdateFailedError { get { return m_sPKUpdateFailedError; } }
        public string PortsFilesDirectory { get { return m_sPortsFileDirectory; } }
        public bool ProcessPKDeletes { get { return m_bProcessPKDeletes; } }
        public bool SkipPKUpdateForMP { get { return m_SkipPKupdateForMP; } }
        public bool UseProfileFolderForTempDir { get { return m_UseProfileFolderForTempDir; } }
        /// <summary>
        /// May be null; HasAccessToBrand treats a null array as access to no brand unless the
        /// all-brands flag is set.
        /// </summary>
        public int[] UserBrands { get { return m_iUserBrands; } set { m_iUserBrands = value; } }
        public bool UserHasAccessToAllBrands { get { return m_bUserHasAccessToAllBrands; } set { m_bUserHasAccessToAllBrands = value; } }

        #endregion

        /// <summary>The brand versions the user may use; with filter on, only those of the brands to check.</summary>
        public List<BrandVersion> GetAccessibleBrandVersions(BrandVersionList brandVersions, bool filter, IEnumerable<int> brandsToCheck)
        {
            // Keeps the order of the input list. Example: with user brands {3, 7}, the all-brands
            // flag off, and versions for brands 3, 5 and 7, filter true with brandsToCheck {7}
            // returns only brand 7, while filter false returns 3 and 7.
            List<BrandVersion> accessible = new List<BrandVersion>();
            foreach (BrandVersion brand in brandVersions)
            {
                // Because of short-circuiting, brandsToCheck is read only when filter is true, so
                // it may be null when filter is false. Contains is a linear search for each brand.
                if (HasAccessToBrand(brand.BrandID) && (!filter || brandsToCheck.Contains(brand.BrandID)))
                    accessible.Add(brand);
            }
            return accessible;
        }

        private bool HasAccessToBrand(int brandID)
        {
            // The all-brands flag is checked first and wins; otherwise the ID must appear in the
            // user's array, found by a linear IndexOf.
            return m_bUserHasAccessToAllBrands || (m_iUserBrands != null && Array.IndexOf(m_iUserBrands, brandID) >= 0);
        }

        /// <summary>The configuration file or the command line asks for the size check.</summary>
        public bool DoValidateCacheTotalFileSize()
        {
            // True when either source asks for the check; neither one can switch it off when the
            // other is on.
            return ValidateCacheTotalFileSize || CommandLineValidateCacheTotalFileSize;
        }

        /// <summary>A silent or scheduled run leaves the download to BaseCamp where it is installed and not bypassed.</summary>
        public bool CheckForBackgroundDownload(bool silentOrScheduled)
        {
            // Short-circuit order matters: IsBaseCampInstalled runs only for a silent or scheduled
            // run that does not bypass BaseCamp.
            return silentOrScheduled && !m_bBypassBaseCamp && IsBaseCampInstalled();
        }

        /// <summary>Closes the log of a run that did not complete with a line that says so.</summary>
        public void WriteErrorLogSummary()
        {
            // Posted as an error, so it is logged with the same severity as the failures it
            // summarises.
            PostMessageToLogFile("The update did not complete; the messages above tell why.", "AutoloaderLib.WriteErrorLogSummary", true);
        }

        /// <summary>The server sends large XML as Base64 of its GZip-compressed UTF-8 text.</summary>
        private static string DecompressData(string data)
        {
            // Reverses the encoding steps in order: Base64 to bytes, GZip inflate, then UTF-8
            // decode. Text that is not valid Base64 makes Convert.FromBase64String throw a
            // FormatException, and bytes that are not GZip data fail when the stream is read.
            using (var input = new MemoryStream(Convert.FromBase64String(data)))
            using (var gzip = new GZipStream(input, CompressionMode.Decompress))
            using (var reader = new StreamReader(gzip, Encoding.UTF8))
                return reader.ReadToEnd();
        }

        /// <summary>Lists, for each file that the server's manifest names, the local copy found under the root directory.</summary>
        private string GenerateLocalManifest(string rootDirectory, string serverManifest)
        {
            // Both lists are filled by GenerateExclusionListsForLocalManifest through ref and
            // passed to every LocalFileCheck call.
            List<string> lExcludedDirectories = new List<string>();
            List<string> lExcludedFiles = new List<string>();
            GenerateExclusionListsForLocalManifest(rootDirectory, ref lExcludedDirectories, ref lExcludedFiles);
            // Ensures the root passed on ends in exactly one backslash: "C:\App" becomes
            // "C:\App\", and "C:\App\" stays as it is.
            string localRoot = rootDirectory.EndsWith("\\") ? rootDirectory : rootDirectory + "\\";

            StringBuilder sb = new StringBuilder();
            // The writer is disposed before sb.ToString at the end, which flushes all pending
            // output into the builder; reading the builder inside the using block could return
            // incomplete XML.
            using (XmlWriter w = XmlWriter.Create(sb))
            {
                w.WriteStartElement("manifest");
                // With a null or empty server manifest, the result is only an empty manifest
                // element.
                if (!string.IsNullOrEmpty(serverManifest))
                {
                    // With XmlResolver set to null, loading the server text does not fetch any
                    // external DTD or entity it refers to.
                    XmlDocument doc = new XmlDocument { XmlResolver = null };
                    doc.LoadXml(serverManifest);
                    // GetElementsByTagName finds "file" elements at any depth, not just direct
                    // children of the root, and LocalFileCheck runs for each one in document
                    // order.
                    foreach (XmlElement file in doc.GetElementsByTagName("file"))
                        LocalFileCheck(file.GetAttribute("name"), w, localRoot, lExcludedDirectories, lExcludedFiles);
                }
                w.WriteEndElement();
            }
            return sb.ToString();
        }

        /// <summary>Reads every node of the configuration file, depth first.</summary>
        private void ProcessTree(XmlNode node)
        {
            // Null is the recursion's stop case, so passing a document with no root is harmless.
            if (node == null)
                return;
            // Pre-order: a parent node is processed before its children, and siblings are
            // processed in document order; recursion depth equals the nesting depth of the file.
            ProcessConfigFileNode(node);
            for (XmlNode child = node.FirstChild; child != null; child = child.NextSibling)
                ProcessTree(child);
        }

        /// <summary>The pool-thread form: clears the old locks, then closes the status dialog that waits on it.</summary>
        private void ClearOldCacheLocks(object parameters)
        {
            // Element 0 is the status dialog (it may be null or another type) and element 2 is a
            // bool that stops the close when true; this method does not read element 1.
            object[] aParameters = (object[])parameters;
            try
            {
                // Runs inside try/finally, so the dialog is closed even when clearing the locks
                // throws.
                ClearOldCacheLocks();
            }
            finally
            {
                AutoloaderStatus oStatusDialog = aParameters[0] as AutoloaderStatus;
                // The bool at index 2 is unboxed only when a dialog is present, because of the &&
                // short-circuit; a non-bool value there would throw an InvalidCastException.
                if (oStatusDialog != null && !(bool)aParameters[2])
                {
                    // Invoke needs the control's window handle, and the dialog may still be
                    // starting on its own thread, so this polls every 50 ms until the handle
                    // exists.
                    while (!oStatusDialog.IsHandleCreated)
                        Thread.Sleep(50);
                    // Invoke runs Close on the dialog's UI thread and blocks this pool thread
                    // until Close returns.
                    oStatusDialog.Invoke(new MethodInvoker(oStatusDialog.Close));
                }
            }
        }

        /// <summary>Whether the cache holds the database, and for an external user each of its filtered tables.</summary>
        private bool CheckCacheForSqlToAccessData(DBStruct DbDatabase, bool InternalUser, ref AutoloaderServerSideUpdateRecordList cacheValidationErrors)
        {
            // Checks the database level first with a new, empty DBTable; individual tables are
            // checked only if that passes and the user is external.
            bool bRetVal = CheckCacheForSqlToAccessData(DbDatabase, new DBTable(), InternalUser, ref cacheValidationErrors);
            if (bRetVal && !InternalUser)
            {
                foreach (DBTable oTbl in DbDatabase.alTables)
                {
                    // Tables whose GUID is empty are skipped. The loop stops at the first table
                    // that fails: if table A passes and B fails, table C is never checked, and
                    // only the reasons for B are recorded.
                    if (oTbl.GUID != Guid.Empty)
                        bRetVal &= CheckCacheForSqlToAccessData(DbDatabase, oTbl, InternalUser, ref cacheValidationErrors);
                    if (!bRetVal)
                        break;
                }
            }
            return bRetVal;
        }

        private bool CheckCacheForSqlToAccessData(DBStruct DbDatabase, DBTable DbTable, bool InternalUser, ref AutoloaderServerSideUpdateRecordList cacheValidationErrors)
        {
            bool bRetVal = false;
            // For the whole database, the version is the database's DBVersion; for a table, it is
            // the table's NewVersion converted to text. The same string is sent to the server and
            // then checked against the cache.
            string sDbVersion = DbTable.GUID == Guid.Empty ? DbDatabase.DBVersion : DbTable.NewVersion.ToString();
            int iFileChunkCount = 0;
            bool bAnySuccess;
            // The chunk count comes from the server; if that call returns anything other than
            // Success, the cache is never inspected and the result stays false.
            if (GetTotalFileChunkForSQLToAccess(ref iFileChunkCount, DbDatabase.DBName, DbTable.TableName, InternalUser, DbTable.GUID,
                                                sDbVersion, out bAnySuccess) == AutoloaderReturnCode.Success)
            {
                // Example: DBName "Prices", table "Orders", external user gives
                // \Centerpoint\Prices, then the extension for the provider of DBPath, then
                // \External\Orders\ followed by the table GUID. Without a DB name or a table name,
                // that segment is left out.
                string cachePath = @"\Centerpoint\" +
                    (string.IsNullOrEmpty(DbDatabase.DBName) ? string.Empty : DbDatabase.DBName +
                        DBFactory.GetDbFileExtension(DBFactory.GetDataProviderType(DbDatabase.DBPath), true) + @"\") +
                    (InternalUser ? "Internal" : "External") + @"\" +
                    (string.IsNullOrEmpty(DbTable.TableName) ? string.Empty : DbTable.TableName + @"\") +
                    DbTable.GUID.ToString();
                // Example: "Prices.Orders.zip." for a table, or "Prices.zip." for the database
                // level. An empty DBName gives an empty prefix even when a table name is set.
                string cacheFilePrefix = string.IsNullOrEmpty(DbDatabase.DBName) ? string.Empty : DbDatabase.DBName +
                    (string.IsNullOrEmpty(DbTable.TableName) ? string.Empty : "." + DbTable.TableName) + ".zip.";

                List<string> invalidCacheReasons = new List<string>();
                // Only the NeedReadLock result counts as valid; every other cache code means the
                // cache cannot be used. Reasons are collected whether or not the data is valid.
                bRetVal = m_oDataAccessModule.IsCacheDataValid(cachePath, cacheFilePrefix, iFileChunkCount, sDbVersion, null, ref invalidCacheReasons, false) == AutoloaderCacheCode.NeedReadLock;
                // A null list means the caller does not want the reasons; otherwise each reason is
                // recorded under the CacheValidation update record.
                if (cacheValidationErrors != null)
                {
                    foreach (string invalidCacheReason in invalidCacheReasons)
                        cacheValidationErrors.RecordUpdateError(cacheValidationErrors.GetUpdateRecord(Convert.ToInt32(UpdateTypes.CacheValidation)), invalidCacheReason);
                }
            }
            return bRetVal;
        }

        private bool GetServerZippedManifest(out string manifest, string fileName)
        {
            // Starts as empty and is passed by ref, so the data-access call decides what the
            // caller sees; true is returned only for Success.
            manifest = string.Empty;
            return m_oDataAccessModule.GetServerZippedManifest(ref manifest, fileName, UpdateServer, SessionID) == AutoloaderReturnCode.Success;
        }

        public void PostMessageToLogFile(string errorDescription, string errorSource, bool isError)
        {
            // Writes through the log utility created in the constructor, so it is bound to the
            // original root directory.
            oLogUtil.PostMessage(errorDescription, errorSource, isError);
        }

        #region Windows calls

        /// <summary>
        /// SetLastError on these declarations lets callers read Marshal.GetLastWin32Error after a
        /// call fails. CharSet.Auto on CreateFile resolves to the wide-character entry point on
        /// current Windows.
        /// </summary>
        [DllImport("kernel32.dll", SetLastError = true, CharSet = CharSet.Auto)]
        private static extern IntPtr CreateFile(string lpFileName, int dwDesiredAccess, int dwShareMode, IntPtr lpSecurityAttributes, int dwCreationDisposition, int dwFlagsAndAttributes, IntPtr hTemplateFile);

        [DllImport("kernel32.dll", SetLastError = true)]
        private static extern bool CloseHandle(IntPtr hObject);

        /// <summary>
        /// Declared to return int rather than bool: nonzero means success, zero means failure, and
        /// the error code is then available from the last error.
        /// </summary>
        [DllImport("kernel32.dll", SetLastError = true)]
        private static extern int DeviceIoControl(IntPtr hDevice, int dwIoControlCode, IntPtr lpInBuffer, int nInBufferSize, IntPtr lpOutBuffer, int nOutBufferSize, out int lpBytesReturned, IntPtr lpOverlapped);

        /// <summary>
        /// CharSet.Unicode binds the wide-character form, so the two paths are marshalled as
        /// UTF-16.
        /// </summary>
        [DllImport("kernel32.dll", SetLastError = true, CharSet = CharSet.Unicode)]
        private static extern bool CreateSymbolicLink(string lpSymlinkFileName, string lpTargetFileName, int dwFlags);

        /// <summary>
        /// ReturnLength reports the buffer size the requested information needs, so callers
        /// commonly call once to learn that size, allocate the buffer, and then call again.
        /// </summary>
        [DllImport("advapi32.dll", SetLastError = true)]
        private static extern bool GetTokenInformation(IntPtr TokenHandle, TokenInformationClass TokenInformationClass, IntPtr TokenInformation, int TokenInformationLength, out int ReturnLength);

        #endregion
    }
}
