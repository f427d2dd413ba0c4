using System;
using System.IO;
using System.Windows.Forms;
using ZALDETIA.AutoloaderLib;
using System.Collections.Generic;
using Ionic.Zip;
using System.Threading;
using System.Web.Security;
using System.DirectoryServices;
using System.ServiceModel;
using System.Collections;
using System.Security.Cryptography;
using System.Security.Authentication;
using ZALDETIA.AutoloaderLib.Shared;
using System.Reflection;
namespace ZALDETIA.Autoloader
{
    [SupportIPCCredentials]
    public partial class Autoloader
    {
        #region Fields
        /// <summary>
        /// Public so the caller can switch silent mode on after construction.
        /// </summary>
        public bool IsSilentMode = false; // Indicate if the Autoloader is running in silent-mode or not.

        private Guid UserID;
        private string Username;
        private string Password;
        private string SessionID;

        private static System.Threading.Timer oThrottlingTimer;

        private const string CENTERPOINT = "CENTERPOINT";
        private const string CALNOVIO = "CALNOVIO";
        private const string INVENTORY = "INVENTORY";
        private const string NONE = "NONE";
        private const string PPEDITOR = "ZALNOTIX";
        private const string BOMGENERATOR = "BOMGENERATOR";
        private const string AUTOLOADERSERVICE = "AUTOLOADERSERVICE";

        private const string APP_ME = "ME"; 
        private const string APP_BC_RUN = "BC";

        private Guid ConfiguratorID;
        private string ImageDirectory;
        private string ConfigFileDirectory;
        private string RootDirectory;
        private string TempDirectory;
        private string UpdateServer;
        private string AuthenticateServer;
        private int PKVersion = 0;
        private const string LICENSE_ENC = "license.enc";
        private const string m_sDeletedXML = "deleted.xml";

        private PKBrandDependenciesList MainlinePKBrandDependencies = null;

        private string ConfiguratorPath = "";
        private Guid ConfiguratorVersionID = Guid.Empty;
        private int LocalDataAccessType = 0;
        private int PKType = 0;
        private int IncrementalPKType = 0;
        private int CompiledDLLType = 0;
        private DateTime m_dtPKReleaseDate = DateTime.MinValue;
        private PKDLLInfoList m_oPKDLLInfo = null;
        private string m_sPKDLLListXML = "";
        private PKDependencyList m_lPKDependencies = null;

        private FileStructList alFiles = new FileStructList();
        private FileStructList alConfiguratorFiles = new FileStructList();

        private ArrayList alDBIntegrationXml = new ArrayList();
        private ArrayList alConfigurators = new ArrayList();
        private DBStruct[] arDBIntegration = null;

        private DBStruct[] BrandedDatabases = null;
        private ArrayList BrandedDatabasesXml = new ArrayList();
        private List<FileStructList> m_alAdditionalBrandedDatabaseDownloads = new List<FileStructList>();

        private DBStruct[] SqlToAccessDatabases = null;
        private bool bUpdateSqlToAccessDatabases = false;
        private bool bUpdateZipFiles = false;

        private ApplicationInstalls m_lApplicationInstalls = null; // List of application to install 
        private bool m_bUpdateApplicationInstalls = false;

        private List<FileStructList> m_alAdditionalDownloads = new List<FileStructList>();
        private List<ZipFileStruct> m_alZipFileDownloads = new List<ZipFileStruct>();
        private List<ZipFileStruct> m_alCentralizedFilteringRuleDownloads = new List<ZipFileStruct>();
        private int m_nTotalChunks = 0;
        private float m_fLastAvgTransferRate = 0;
        private clsDownloadInfo m_oDownloadInfo = null;

        private Guid m_gMachineID = Guid.Empty;
        private clsMachineInfo m_oMachineInfo = null;
        private clsProxySettings m_oProxy;

        private bool bUpdateConfigurator = false;
        private int ConfiguratorVersion = 0;
        private int localConfiguratorVersion = 0;

        private bool bUpdatePK = false;
        private int ProductKnowledgeVersion = 0;
        private int localPKVersion = 0;

        private VersionsSetList m_oCenterpointDatabaseUpdateSets = null;
        private bool m_bDBSchemaUpdaterIsValid = false;

        // Added for vendor clients dbs
        private List<PKVendorAutoloaderInformation> m_oPKVendorClientsDBUpdateInformation = null;

        // Added Nov. 30, 2005 --> To update Reporting database
        private bool bUpdateReportingDB = false;
        private bool m_bConvertCenterpointDB = false;
        private bool m_bChangeCenterpointDBPassword = false;
        private int ReportingDBVersion = 0;
        private DateTime ReportingDBReleaseDate;
        private int localReportingDBVersion = 0;
        /// <summary>
        /// -1 is the initial value.
        /// </summary>
        private int m_iSetZeroLocalVersion = -1;

        private bool bUpdateDBIntegration = false;
        private bool bUpdateBrandedDatabases = false;

        private AutoloaderLib.AutoloaderLib oAutoloaderLib;

        private AutoloaderLib.AutoloaderLib.AutoloaderProgressStatusTypes m_eAutoloaderProgressStatus;
        private string m_sAutoloaderErrorMessage;

        private AutoloaderServerSideUpdateRecordList m_alCacheValidationErrors;
        // m_sCacheLock is used as a synchronization object for ZALDETIA_ACCESS_LOCK and ZALDETIA_ALREADY_RUNNING_LOCK caches, during their creation at autoloader runtime.
        private string m_sCacheLock = string.Empty;

        // # Dec 27th 2006 --> Hidden temporary folder prefix
        private const string HiddenTemporaryFolderPrefix = "ZALDETIA_temp_";
        private const string CenterpointBasePath = @"\Centerpoint";

        private string m_sApplicationType = null;
        private const string DBRowUpdaterXml = "\\DBRowsUpdater.xml";
        private const string DBSchemaUpdaterXml = @"\DBSchemaUpdater.xml";

        // Added this for CENTERPOINT 17
        private const string ZALDETIAFileCompressorLog = "ZALDETIACompressor.log";

        /// <summary>
        /// Count and time values used when cleaning up processes.
        /// </summary>
        private const int CLEAN_UP_ITERATIONS = 30;
        private const int ProcessCleanUpTime = 10000;


        private const int CENTERPOINT_VERSION = 17; // Major version of Centerpoint - 3)Complete schema, 4)help file major changes, 6)32/16color fix, 7)30->31, 9) 32 -> 33, 11) 33 -> 35, 13) 35->36
        private const string MDB_PATH_LIST_FILE = "MDBFileList.txt";

        private const string RemoveFileName = "RemoveFiles.txt";
        /// <summary>
        /// Static, so every Autoloader instance in the process shares it.
        /// </summary>
        public static bool m_bAutoloaderPreventLogin = false; // 8/25/2008 -- reset to false in constructor.


        private bool m_bRunningFromService = false; // True if the autoloader is run as a service.

        // Performance tracking.
        private static AutoloaderPerformanceData m_oAutoloaderPerformanceDataContainer = null;

        private AutoloaderStatusThreadHelper m_oALThreadHelper;

        //Directory which contains the extracted pk
        private string ZipTempDirectory;
        // This represents the temporary number attached to the end of the extracted pk's directory and the final archive.
        private int ZipTempNumber;


        private bool m_bPKUpdateDeclined;

        /// <summary>
        /// Earlier temp folders read from the list file. They are filled only by the first instance
        /// and are candidates for deletion.
        /// </summary>
        private List<string> m_alPreviousTempDirectories = new List<string>();

        /// <summary>
        /// Hidden file in RootDirectory listing temp folders, newest first.
        /// </summary>
        private const string m_scPreviousTempDirectoryFile = "PreviousTempDirectory";

        // Added Nov. 21, 2005 --> Create emergency rollback plan
        private bool m_bIsFirstAutoloader = false;

        // Added Nov. 21, 2006 --> Log all download messages to the server
        private AutoloaderServerSideUpdateRecordList m_lAutoloaderUpdateRecords = null;
        private AutoLoaderUpdateLogList m_lAutoLoaderDownloadLogs = null;

        private const string ERROR_MESSAGE_USER_LOGIN_UNSUCCESSFUL = "Invalid username or password!";
        private const string ERROR_MESSAGE_AUTO_LOGIN_UNSUCCESSFUL = "This is due to either Invalid Username/Password or General Network Error!";
        private const string ERROR_MESSAGE_INVALID_AUTOLOADER_CONFIG_FILE = "There are no valid config files to run Autoloader.exe manually!";

        #endregion
        #region Constructors

        /// <summary>
        /// Same as passing no override: the folder of the running assembly is used as the root.
        /// </summary>
        public Autoloader() : this(null) 
        {
            
        }

        /// <summary>
        /// Sets up folders and settings for a run. It reads the config files, picks a new temp
        /// folder, records it, and may delete temp folders left by earlier runs.
        /// </summary>
        public Autoloader(string OverriddenAppPath)
        {
            string sRootOrOverridenAppPath = OverriddenAppPath;
            // A null or empty override falls back to the folder holding the running assembly.
            // Root, config and image folders all derive from this one path.
            if (string.IsNullOrEmpty(sRootOrOverridenAppPath))
            sRootOrOverridenAppPath = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location);
            

            this.RootDirectory = sRootOrOverridenAppPath;
            
            this.ConfigFileDirectory = sRootOrOverridenAppPath + @"\";
            
            // Plain string concatenation is used, so the path must not end with a backslash or the
            // result contains a doubled separator.
            ImageDirectory = sRootOrOverridenAppPath + @"\Images";
            m_oProxy = new clsProxySettings();	// new Proxy class...
            oAutoloaderLib = new AutoloaderLib.AutoloaderLib(RootDirectory);

            // Used to check for the existence of all Config files (Silent config xml file[s])
            bool bHasInvalidConfigFile = false;
            // Settings must be read before the temp folder is chosen. ExtractToClientTempDirectory
            // and IgnoreTempDirectories both come from this call.
            oAutoloaderLib.ParseConfigFile(ConfigFileDirectory, ref bHasInvalidConfigFile);
            m_oMachineInfo = oAutoloaderLib.GetMachineInformation();
            
            if (oAutoloaderLib.ExtractToClientTempDirectory == false)
            {
                
                // Uses a fresh, randomly named folder under the user temp path for each instance.
                // The prefix marks it as one of this program's folders, for example
                // "ZALDETIA_temp_" plus a random name such as "ab12cd34.xyz".
                TempDirectory = Path.Combine(Path.GetTempPath(), HiddenTemporaryFolderPrefix + Path.GetRandomFileName());
            }
            else
            {
                // Same naming as above, but the folder goes under the install or overridden
                // folder, so extracted data stays on that drive.
                TempDirectory = Path.Combine(sRootOrOverridenAppPath, HiddenTemporaryFolderPrefix + Path.GetRandomFileName());
                
            }
            
            // This field is static and shared by all instances, so each new instance resets it.
            m_bAutoloaderPreventLogin = false;
            
            // Populate m_alPreviousTempDirectories
            m_alPreviousTempDirectories = new List<string>();
            // Only the first instance to get here reads and rewrites the list of earlier temp
            // folders. The flag is cleared at the end of this block, so later instances in the
            // same process leave the list file alone.
            if (m_bFirstAutoloader)
            {
                string sPrevTempDirList = Path.Combine(RootDirectory, m_scPreviousTempDirectoryFile);
                // Getting a FileInfo should be faster than actually touching the file as long as we are not reading contents.
                FileInfo fi = new FileInfo(sPrevTempDirList);
                if (File.Exists(sPrevTempDirList))
                {
                    // The list file is kept hidden between runs. Its attributes are reset to
                    // Normal before each read or write so the file can be opened, then set back to
                    // Hidden.
                    fi.Attributes = FileAttributes.Normal;
                    using (StreamReader sr = new StreamReader(sPrevTempDirList))
                    {
                        while (!sr.EndOfStream)
                        {
                            var sLine = sr.ReadLine();
                            // Blank lines and folders that no longer exist are skipped, so the
                            // cleanup below only ever sees paths it can delete.
                            if (!string.IsNullOrEmpty(sLine) && Directory.Exists(sLine))
                            {
                                m_alPreviousTempDirectories.Add(sLine);
                            }
                        }
                    }
                    fi.Attributes = FileAttributes.Hidden | FileAttributes.Normal;
                }
                // Checked again because the file may not have existed before this run. In that
                // case the attribute reset is skipped and StreamWriter creates the file.
                if (File.Exists(sPrevTempDirList))
                    fi.Attributes = FileAttributes.Normal;
                // The file is rewritten in full, not appended to. The new TempDirectory goes
                // first, followed by every earlier folder that still exists. Folders already gone
                // drop out of the list here.
                using (StreamWriter sw = new StreamWriter(sPrevTempDirList, false))
                {
                    // Write the new as the first entry.
                    sw.WriteLine(TempDirectory);
                    foreach (var s in m_alPreviousTempDirectories)
                    {
                        sw.WriteLine(s);
                    }
                }
                // FileInfo was built before the file was created. Setting Attributes here still
                // works because it acts on the path, which exists once the writer has closed.
                fi.Attributes = FileAttributes.Hidden | FileAttributes.Normal;
                // Set a flag that we are the first autoloader so we can cleanup the previous temporary files.
                m_bIsFirstAutoloader = m_bFirstAutoloader;
                m_bFirstAutoloader = false;
            }


            // This is only used to further decrease download time by reducing the hard drive reading and writing 
            // if this setting is set to true and the start autoloader creates one directory ONLY, all of the other instances will bypass the temp dir creation
            // This has been done to stop autoloader from filling up the temp dir, if different instances are running
            //
            if (oAutoloaderLib.IgnoreTempDirectories == true)
            {
                // A failure while deleting a folder is logged and does not stop construction. In
                // that case the list is not cleared, and TempDirectory is still set for this run.
                try
                {
                    if (m_alPreviousTempDirectories.Count > 0)
                    {
                        oAutoloaderLib.PostMessageToLogFile("Deleting previous temp directories", "Autoloader", false);
                        // Clean up all of the temp directories except this one.
                        foreach (string s in m_alPreviousTempDirectories)
                        {
                            if (Directory.Exists(s))
                            {
                                // Deletes recursively, including everything left in that folder by
                                // earlier runs. TempDirectory has not been created yet and is not
                                // in m_alPreviousTempDirectories, so it is never deleted here.
                                Directory.Delete(s, true);
                            }
                        }
                    }
                    if (File.Exists(m_scPreviousTempDirectoryFile))
                    {
                        File.Delete(m_scPreviousTempDirectoryFile);
                    }
                    // Cleared so that nothing later in this run treats the deleted folders as
                    // still present.
                    m_alPreviousTempDirectories.Clear();
                }
                catch
                {
                    oAutoloaderLib.PostMessageToLogFile("Failed to delete temp directories while using the IgnoreTempDirectories setting", "Autoloader", false);
                }
            }
        }
        #endregion
    }
}
