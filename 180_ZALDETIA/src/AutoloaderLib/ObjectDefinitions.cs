using System;
using System.IO;
using System.Security.Cryptography;
using System.Security.Cryptography.X509Certificates;
using System.IO.Compression;
using Xceed.Zip;
using Xceed.Compression;
using Xceed.FileSystem;
using System.Data.SqlClient;
using System.Windows.Forms;
using System.Management;
using ZALDETIA.AutoloaderLib.SharedClasses;
using IAutoloaderDataAccess;
using ZALDETIA.AutoloaderDataAccessManagement;
using ZALDETIA.AutoloaderLib.Resources;

namespace ZALDETIA.AutoloaderLib
{
    #region private vars
    #endregion

    #region public vars
    public static class AutoloaderConstants
    {
        public const string SERVICE_CANCELATION_FILE = @"Cancel";
        public const string SERVER_CHECK_FILENAME = @"\check.ontheserver";
        public const string SERVICE_HEARTBEAT_FILE = @"Heartbeat";
        public const string IMAGES_FOLDER = @"\Images";
        public const string AUTOLOADER_CACHE_FOLDER = @"\AutoloaderFiles";
        public const string APP_INSTALLER_REGKEY = @"SOFTWARE\MelviNia\ApplicationInstaller";
        public const string PKDELETE_FILE_NAME_SEARCH = @"PKToDelete*.del";
        public const string PKDELETE_FILE_NAME_EXT = @".del";
        public const string PKDELETE_FILE_NAME_PROCESSED_EXT = @".don";
        public const int STREAM_TO_STREAM_COPY_BUFFER_SIZE = 33554432; //32MB buffer
        // Name of Manifest specifying user manual added files, also used as file name for downloading
        public const string MANUAL_IMAGE_MANIFEST = "ManualManifest.xml";

    }

    public enum CacheRoles
    {
        UpdateFromServer,
        UpdateFromCacheOnly,
        UpdateFromServerAndPopulateFullCache
    }

    public enum CacheTypes
    {
        None,
        Local,
        Network
    }

    [Flags()]
    public enum AutoloaderSectionsThatCanFail
    {
        None = 0,
        ConfiguratorFiles = 1,
        ApplicationFiles = 2,
        PKFiles = 4,
        CenterpointDatabase = 8,
        ReportingDatabase = 16,
        DBIntegrationDatabases = 32,
        SQLToAccessDatabases = 64,
        BrandedDatabases = 128,
        AdditionalFiles = 256,
        ManifestSpecifiedConfigurators = 512,
        ApplicationInstalls = 1024,
        PKVendorClientDatabases = 2048,
        VersionedZipFiles = 4096,
        CentralizedFilteringRules = 8192,
        All = Int32.MaxValue
    }

    public enum DataProviderType
    {
        OleDb,
        SQLite,
        SQLCE
    }

    public struct DotNetFramework
    {
        public float DotNetVersion;
        public string Name;
        public string Folder;
    }

    public enum AutoloaderExitCodes
    {
        Success = 0,
        ErrorOccurred = 1,
        AutoloaderUpdateNeeded = 2,
        AutoloaderRunning = 3,
        LoginFailed = 4,
        NoUpdatesNeeded = 5,
        Canceled = 6,
        InvalidCache = 7,
        ThrottlingDenial = 8,
        AutoloaderDisabled = 9
    }

    public enum DriveType
    {
        Unknown = 0, //The drive type cannot be determined.
        NoRootDirectory = 1, //The root path is invalid; for example, there is no volume mounted at the specified path.
        RemovableDisk = 2, //The drive has removable media; for example, a floppy drive or USB memory stick.
        LocalDisk = 3, //The drive is a local disk.
        NetworkDrive = 4, //The drive is a network drive.
        CompactDisc = 5, //The drive is a compact disc.
        RAMDisk = 6, //The drive is a RAM disk.
    }

    public enum DotNetFrameworkType
    {
        None,
        Invalid,
        DotNet_1_Point_0,
        DotNet_1_Point_1
    }

    public enum DownloadSources
    {
        None, //0
        FromServer, //1
        FromCache, //2
        FromGlobalCache = 4 //4
    }

    public enum DownloadType
    {
        None, //0
        Copy, //1
        Zipped, //2
        Chunked, //3
        ChunkedNZipped, //4
        ChunkedNCompressed //5
    }

    public enum ApplicationTypes
    {
        Other = 0, //0
        Centerpoint, //1
        Calnovio, //2
        Trackpoint
    }

    [Flags()]
    public enum InstallForUsers
    {
        None = 0,
        External = 1,
        Internal = 2
    }
    #endregion
}
