using System;
using System.Resources;
namespace ZALDETIA.AutoloaderLib
{
    /// <summary>
    /// Members are numbered by position from 0, so Success is 4. The first 28 match
    /// BaseCampReturnCodes in name and value, and reordering breaks any stored or compared integer.
    /// </summary>
    public enum AutoloaderReturnCode
    {
        BadUserNameOrPassword, 
        NetworkProblems,
        InvalidSessionID,
        BadUserID,
        Success,
        SystemClosed,
        UserLocked,
        SystemError,
        QuoteExpired,
        QuoteInvalid,
        ServerError,
        DataConcurrencyError,
        DBNull,
        AccessServerDatabaseError,
        InvalidDirectory,
        InvalidFile,
        QuoteLocked,
        UserNotFound,
        Canceled,
        SupportIssue,
        SuccessButPasswordAboutToExpire,
        PasswordExpired,
        DataNotFoundInDatabase,
        NotFinished,
        InvalidUserForApplication,
        InvalidAuthenticationKey,
        InactiveUser,
        QuoteHasBeenArchived,
        InvalidDeviceForUser,
        ServerUpdating,
        IncompatibleVersion,
        FileNotFound,
    };

    /// <summary>
    /// None is 0, the default value of an unset field.
    /// </summary>
    public enum AutoloaderCacheCode
    {
        None, 
        Success,
        NeedReadLock,
        NeedWriteLock,
        Error,
    }

    public enum ConfiguratorAction
    {
        None, 
        New, 
        Edit, 
        UpdateVersion,
    }

    public static class AutoloaderConstants
    {
        #region "Constants"

        public const string SERVICE_CANCELATION_FILE = "Cancel";
        /// <summary>
        /// The leading backslash lets this be appended directly to a root path.
        /// </summary>
        public const string SERVER_CHECK_FILENAME = @"\check.ontheserver";   //The filename that must exist at the root of the product catalog server.
        public const string SERVICE_HEARTBEAT_FILE = "Heartbeat";

        /// <summary>
        /// It starts with a backslash so it can be appended to a base folder path.
        /// </summary>
        public const string IMAGES_FOLDER = @"\Images";

        public const string AUTOLOADER_CACHE_FOLDER = @"\AutoloaderFiles";

        /// <summary>
        /// No leading backslash, because registry subkey paths are relative to a hive.
        /// </summary>
        public const string APP_INSTALLER_REGKEY = @"SOFTWARE\MelviNia\ApplicationInstaller";

        /// <summary>
        /// This is the name of the PK delete file to search for in the script processing folder on the Autoloader cache server.
        /// </summary>
        public const string PKDELETE_FILE_NAME_SEARCH = "PKToDelete*.del";

        /// <summary>
        /// This is the name of the PK delete file extension used in the script processing folder on the Autoloader cache server.
        /// </summary>
        public const string PKDELETE_FILE_NAME_EXT = ".del";

        /// <summary>
        /// This is the name of the PK delete file extension after had been processed in the script processing folder on the Autoloader cache server.
        /// </summary>
        public const string PKDELETE_FILE_NAME_PROCESSED_EXT = ".don";


        /// <summary>
        /// This is the buffer size used when copying client image and PK files from the catalog server.  It is 33,554,432 bytes or 32 MB.
        /// </summary>
        public const int STREAM_TO_STREAM_COPY_BUFFER_SIZE = 33554432;

        public const string MANUAL_IMAGE_MANIFEST = "ManualManifest.xml";

        #endregion
    }
}
