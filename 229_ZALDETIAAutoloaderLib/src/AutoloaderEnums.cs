namespace ZALDETIA.AutoloaderLib
{
    #region AutoloaderRelated

    /// <summary>
    /// Contains all the possible return codes that web methods can return.
    /// </summary>
    public enum AutoloaderReturnCode
    {
        /// <summary>
        /// Bad username or password.
        /// </summary>
        BadUserNameOrPassword,
        /// <summary>
        /// Unable to connect to the server.
        /// </summary>
        NetworkProblems,
        /// <summary>
        /// The session ID sent in to the web method is invalid.
        /// </summary>
        InvalidSessionID,
        /// <summary>
        /// The web method expects the userid to be valid, and it was not valid.
        /// </summary>
        BadUserID,
        /// <summary>
        /// Success.
        /// </summary>
        Success,
        /// <summary>
        /// The database is currently locked and can be only opened exclusively.
        /// </summary>
        SystemClosed,
        /// <summary>
        /// The user is currently locked.
        /// </summary>
        UserLocked,
        /// <summary>
        /// This is a generic system error.
        /// </summary>
        SystemError,
        /// <summary>
        /// The quote is expired.  A quote expires when it is ordered or places on a quote.
        /// </summary>
        QuoteExpired,
        /// <summary>
        /// The quote is invalid.  Quotes can become invalid when someone else locks the quote from your access.
        /// </summary>
        QuoteInvalid,
        /// <summary>
        /// This is a generic server error.
        /// </summary>
        ServerError,
        /// <summary>
        /// Implicitly 11. Unnumbered members count up from BadUserNameOrPassword at 0, so Success
        /// is 4 and FileNotFound is 31. Adding or moving a member renumbers every member after it,
        /// which changes what any code already sent or stored stands for.
        /// </summary>
        DataConcurrencyError,
        /// <summary>
        /// No value is currently assigned to report services or primary bom services.
        /// </summary>
        DBNull,
        /// <summary>
        /// An error occured with the remote access server database backend.  Could be many things.
        /// </summary>
        AccessServerDatabaseError,
        /// <summary>
        /// Directory doesn't exist.
        /// </summary>
        InvalidDirectory,
        /// <summary>
        /// File doesn't exist.
        /// </summary>
        InvalidFile,
        /// <summary>
        /// The quote is locked by another user, and cannot be accessed.
        /// </summary>
        QuoteLocked,
        /// <summary>
        /// The user was not found when attempting to login.
        /// </summary>
        UserNotFound,
        /// <summary>
        /// The user canceled the autoloaders update.
        /// </summary>
        Canceled,
        /// <summary>
        /// The autoloader isn't prepared to handle the failure.
        /// </summary>
        SupportIssue,
        /// <summary>
        /// Login was successful, but it will expire soon.
        /// </summary>
        SuccessButPasswordAboutToExpire,
        /// <summary>
        /// Login was successful, but the password must be changed after.
        /// </summary>
        PasswordExpired,
        /// <summary>
        /// Example: A database version control table is blank.
        /// </summary>
        DataNotFoundInDatabase,
        /// <summary>
        /// Item was not finished for some unknown reason.
        /// </summary>
        NotFinished,

        /// <summary>
        /// Application doesn't exist.
        /// </summary>
        InvalidUserForApplication,
        /// <summary>
        /// Appication Authentication Key doesn't exist.
        /// </summary>
        InvalidAuthenticationKey,
        /// <summary>
        /// User is no longer active.  The status of the user is of #2
        /// </summary>
        InactiveUser,
        /// <summary>
        /// Indicates the quote has been archived.
        /// </summary>
        QuoteHasBeenArchived,
        /// <summary>
        /// Indicates device is not available to this user.
        /// </summary>
        InvalidDeviceForUser,
        /// <summary>
        /// Indiactes server database is being updated.
        /// </summary>
        ServerUpdating,
        /// <summary>
        /// Indicates the versions of the client and the server are incompatible.
        /// </summary>
        IncompatibleVersion,
        /// <summary>
        /// Indicates the name or id provided does not exist.
        /// </summary>
        FileNotFound
    }

    /// <summary>
    /// Contains all configurator types.
    /// </summary>
    public enum ConfiguratorTypes
    {
        /// <summary>
        /// Unknown configurator type.
        /// </summary>
        ErrorCode = -1,
        /// <summary>
        /// Window and door
        /// </summary>
        WindowAndDoor = 0,
        /// <summary>
        /// Hardware
        /// </summary>
        NonConfigPart = 1,
        /// <summary>
        /// Sidewall
        /// </summary>
        Housing = 2,
        /// <summary>
        /// Custom line item
        /// </summary>
        CustomLineItem = 3,
        /// <summary>
        /// No configurator available
        /// </summary>
        NoConfigurator = 4,
        /// <summary>
        /// SKU
        /// </summary>
        SKU = 5,
        /// <summary>
        /// Die
        /// </summary>
        Die = 6,
        /// <summary>
        /// NCP Custom
        /// </summary>
        NonConfigPartCustom = 7,
        /// <summary>
        /// Catalog
        /// </summary>
        Catalog = 8,
        /// <summary>
        /// Non-Configurable Part Catalog
        /// </summary>
        NCPCatalog = 9,
        /// <summary>
        /// Cancellation Fee.
        /// </summary>
        CancellationFee = 10,
        /// <summary>
        /// Manual Line Type.
        /// </summary>
        ManualLineType = 11,
        /// <summary>
        /// Value Add.
        /// </summary>
        ValueAdd = 12,
        /// <summary>
        /// Part.
        /// </summary>
        Part = 13,
        /// <summary>
        /// ServiceOrder.
        /// </summary>
        ServiceOrder = 14,
        /// <summary>
        /// Custom Import.
        /// </summary>
        CustomImport = 15
    }

    /// <summary>
    /// Indicates caching mechanism used.
    /// </summary>
    public enum CacheTypes
    {
        /// <summary>
        /// Not specified.
        /// </summary>
        None = 0,

        /// <summary>
        /// Local.
        /// </summary>
        Local = 1,

        /// <summary>
        /// Network.
        /// </summary>
        Network = 2
    }

    /// <summary>
    /// The results of the cache code parser.
    /// </summary>
    public enum AutoloaderCacheCode
    {
        /// <summary>
        /// Not set
        /// </summary>
        None = 0,
        /// <summary>
        /// There was a success getting locks and downloading data.
        /// </summary>
        Success = 1,
        /// <summary>
        /// A read lock is needed to download.
        /// </summary>
        NeedReadLock = 2,
        /// <summary>
        /// A write lock is needed to download.
        /// </summary>
        NeedWriteLock = 3,
        /// <summary>
        /// There was an unknown error.
        /// </summary>
        Error = 4
    }

    #endregion AutoloaderRelated

    #region AutoloaderUpdaterRelated

    /// <summary>
    /// The context of the autoloader.
    /// </summary>
    public enum AutoloaderUpdaterContext
    {
        /// <summary>
        /// Started by the user via the TaskTray or the Windows Start Menu shortcut
        /// </summary>
        Manual = 1,
        /// <summary>
        /// Started via the autoloader's file repair options.
        /// </summary>
        Repair = 2,
        /// <summary>
        /// Basecamp started it.
        /// </summary>
        BaseCamp = 3,
        /// <summary>
        /// Silent mode was used for "Updating Silent" in Control Panel
        /// </summary>
        SilentMode = 4,
        /// <summary>
        /// Application started it with CenterPoint environment aware not configured to use the MSI.
        /// </summary>
        ApplicationMode = 5
    }

    /// <summary>
    /// When a failure occurs, the autoloader displays a message and also logs a code for where the failure occured. This enumeration is strictly for client usage.
    /// </summary>
    public enum AutoloaderUpdaterFailureCodes
    {
        /// <summary>
        /// No failures.
        /// </summary>
        None = 0,
        /// <summary>
        /// Invalid configuration file info.
        /// </summary>
        InvalidConfigurationFile = 1,
        /// <summary>
        /// Error retrieving list of files to update.
        /// </summary>
        ErrorRetrievingAutoloaderFilesList = 2,
        /// <summary>
        /// Error while downloading files to update.
        /// </summary>
        ErrorDownloadingFiles = 3,
        /// <summary>
        /// Error copying downloaded files to them install directory.
        /// </summary>
        ErrorCopyingFiles = 4
    }

    /// <summary>
    /// Operation types that can possibly be sent in an operation log record.
    /// </summary>
    public enum AutoloaderUpdaterOperationSubTypeOffset
    {
        /// <summary>
        /// Indicates the autoloader started running something.
        /// </summary>
        Run = 100,
        /// <summary>
        /// Indicates the autoloader encountered a failure.
        /// </summary>
        Failure = 200
    }
    #endregion AutoloaderUpdaterRelated

    #region BaseCampRelated

    /// <summary>
    /// Values are set explicitly, so reordering members leaves their numbers as they are. None is
    /// 0, the value of a field never assigned.
    /// </summary>
    public enum AutoloaderBaseCampCancelType
    {
        None = 0,
        UserCanceled = 1,
        UserUpdateNow = 2,
        AutoCancel = 3
    }

    /// <summary>
    /// None is 0 and the four outcomes run from 1 to 4, so zero is never one of the outcomes.
    /// </summary>
    public enum AutoloaderBaseCampBinaryPatchResult
    {
        None = 0,
        /// <summary>
        /// NotIncluded and NotAttempted are separate outcomes, distinct from both Successful and
        /// Unsuccessful.
        /// </summary>
        NotIncluded = 1,
        NotAttempted = 2,
        Successful = 3,
        Unsuccessful = 4
    }

    /// <summary>
    /// No member marks an unset value. BaseCampService is 0, so a field never assigned reads as
    /// BaseCampService.
    /// </summary>
    public enum AutoloaderBaseCampMetricType
    {
        BaseCampService = 0,
        BaseCampSilent = 1,
        SilentMode = 2,
        UIMode = 3
    }

    /// <summary>
    /// Contains basecamp return codes.
    /// </summary>
    public enum BaseCampReturnCodes
    {
        /// <summary>
        /// Bad username or password.
        /// </summary>
        BadUserNameOrPassword,
        /// <summary>
        /// Unable to connect to the server.
        /// </summary>
        NetworkProblems,
        /// <summary>
        /// The session ID sent in to the web method is invalid.
        /// </summary>
        InvalidSessionID,
        /// <summary>
        /// The web method expects the userid to be valid, and it was not valid.
        /// </summary>
        BadUserID,
        /// <summary>
        /// Success.
        /// </summary>
        Success,
        /// <summary>
        /// The database is currently locked and can be only opened exclusively.
        /// </summary>
        SystemClosed,
        /// <summary>
        /// The user is currently locked.
        /// </summary>
        UserLocked,
        /// <summary>
        /// This is a generic system error.
        /// </summary>
        SystemError,
        /// <summary>
        /// The quote is expired.  A quote expires when it is ordered or places on a quote.
        /// </summary>
        QuoteExpired,
        /// <summary>
        /// The quote is invalid.  Quotes can become invalid when someone else locks the quote from your access.
        /// </summary>
        QuoteInvalid,
        /// <summary>
        /// This is a generic server error.
        /// </summary>
        ServerError,
        /// <summary>
        /// Same order as AutoloaderReturnCode, so both number alike from 0 up to
        /// QuoteHasBeenArchived at 27. AutoloaderReturnCode continues to FileNotFound at 31, and
        /// those four codes have no counterpart here. A numeric cast between the two enums holds
        /// only up to 27.
        /// </summary>
        DataConcurrencyError,
        /// <summary>
        /// No value is currently assigned to report services or primary bom services.
        /// </summary>
        DBNull,
        /// <summary>
        /// An error occured with the remote access server database backend.  Could be many things.
        /// </summary>
        AccessServerDatabaseError,
        /// <summary>
        /// Directory doesn't exist.
        /// </summary>
        InvalidDirectory,
        /// <summary>
        /// File doesn't exist.
        /// </summary>
        InvalidFile,
        /// <summary>
        /// The quote is locked by another user, and cannot be accessed.
        /// </summary>
        QuoteLocked,
        /// <summary>
        /// The user was not found when attempting to login.
        /// </summary>
        UserNotFound,
        /// <summary>
        /// The user canceled the autoloaders update.
        /// </summary>
        Canceled,
        /// <summary>
        /// The autoloader isn't prepared to handle the failure.
        /// </summary>
        SupportIssue,
        /// <summary>
        /// Login was successful, but it will expire soon.
        /// </summary>
        SuccessButPasswordAboutToExpire,
        /// <summary>
        /// Login was successful, but the password must be changed after.
        /// </summary>
        PasswordExpired,
        /// <summary>
        /// Example: A database version control table is blank.
        /// </summary>
        DataNotFoundInDatabase,
        /// <summary>
        /// Item was not finished for some unknown reason.
        /// </summary>
        NotFinished,

        /// <summary>
        /// Application doesn't exist.
        /// </summary>
        InvalidUserForApplication,
        /// <summary>
        /// Appication Authentication Key doesn't exist.
        /// </summary>
        InvalidAuthenticationKey,
        /// <summary>
        /// User is no longer active.  The status of the user is of #2
        /// </summary>
        InactiveUser,
        /// <summary>
        /// Indicates the quote has been archived.
        /// </summary>
        QuoteHasBeenArchived
    }

    #endregion BaseCampRelated
}
