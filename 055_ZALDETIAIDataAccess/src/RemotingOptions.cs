namespace ZALDETIA.IDataAccess
{
    /// <summary>
    /// Log categories for the remoted data-access server; All comes first, so it has value 0.
    /// </summary>
    public enum RemotedDataAccessServerLogTypes
    {
        All,
        Authentication,
        LogViewers,
        Messaging,
        DealerVendor,
        Data,
        QuoteHistory,
        FaxQueue,
        Templates,
        QuoteLocking,
        SaveQuote,
        LoadQuote,
        QuoteSearch,
        BuildQuoteTree,
        SpecialOrder,
        Workflow,
        ContactSearch,
        Contact,
        ProjectLocking,
        SaveProject,
        LoadProject,
        BuildQuoteGrid,
        CenterpointView
    } // End of enum RemotedDataAccessServerLogTypes

    public enum RemoteDataAccessSQLContext
    {
        Unknown = 0,
        TouchQuote = 1,
        Base = 2,
        Sales = 3,
        Import = 4,
        ItemLink = 5,
        Manufacturer = 6
    }

    /// <summary>
    /// The Sucess spelling is part of the public member name; renaming it breaks any code that
    /// refers to it.
    /// </summary>
    public enum RemotedDataAccessAuthStatus
    {
        Sucess,
        InvalidToken,
        InvalidSecurity,
        InvalidEncryption,
        AuthFailed,
        ExpiredToken
    }

    public enum LocalConversion
    {
        AddContactIDToQuotesTable = 0,
        UserPricingPreferences = 1,
        // the names the local data access uses for the same conversions
        ContactID_QuotesTable = AddContactIDToQuotesTable,
        UserPricingPreferenceConversion = UserPricingPreferences,
        clsQuotationExpirationDate = 2
    }

    #region Locking Enums
    /// <summary>
    /// No explicit values are set, so these members are numbered 0 to 5 by position; inserting a
    /// new member shifts the stored numbers of every member after it.
    /// </summary>
    public enum LockReason
    {
        /// <summary>
        /// Item is not locked.
        /// </summary>
        NotLocked,
        /// <summary>
        /// Item is locked by current user.
        /// </summary>
        LockedByCurrentUser,
        /// <summary>
        /// Item is locked by another user.
        /// </summary>
        LockedByAnotherUser,
        /// <summary>
        /// Item is locked for processing.
        /// </summary>
        LockedForProcessing,
        /// <summary>
        /// Item is not found in the lock database.
        /// </summary>
        NotFound,
        /// <summary>
        /// Item is locked for order processing.
        /// </summary>
        LockedForOrderProcessing,
        // the quote service's lock states
        Active = LockedForOrderProcessing + 1,
        Customer = Active + 1,
        Cognitive,
        InPlace,
        Processing,
        Queued,
        Unknown,
        Error = 13,
        LockedBySourceApp = 14,
        LockedFailed = 15,
        NoReasonGiven = 16,
        Success = 17,
        NotSpecified = NoReasonGiven,
        LockedInDatabaseAndForProcessing = 18,
        Locked = 19,
        UploadInProgress = 20,
        PermissionDenied = 21,
        // Named by 009 (the quote lock checks of FormLISelect and FormSpecialOrderList).
        LOCKED_BY_3PP = 22, LOCKED_UPDATE_PENDING = 23,
        // Named by 009 (Form1).
        GeneralLockFailed = 25, ProcessingControl, ProcessingControlEngineering, ReadOnly, UserOpened,
        New = 30,
        QuoteSave = 31,
        CachedQuote = 32,
    } // End of enum LockReason

    /// <summary>
    /// The values are explicit and out of declaration order (101 is listed before 100), so always
    /// pick a new value that is not already used.
    /// </summary>
    public enum LockTypes
    {
        /// <summary>
        /// Lock type should never be 0, it should be set to an actual type.
        /// </summary>
        NotSet = 0,
        CentralizedProductFilterRule = 101,
        /// <summary>
        /// This is the lock type for Emulating to some user.  
        /// It is placed in this enum because it is actually a lock placed on a user, 
        /// so that there cannot be multiple sessions using that user.
        /// </summary>
        EMULogin = 100,
        /// <summary>
        /// Represents a lock on a CMT user in ECP6.
        /// </summary>
        CMTLogin = 200,
        /// <summary>
        /// Represents a lock on an installation category for a client in the CenterPoint API.
        /// </summary>
        InstallationCategoryClient = 300,

        /// <summary>
        /// Values 400 and 401 fall in the same range as InstallationCategoryClient at 300, with the
        /// other installation locks.
        /// </summary>
        InstallationCharge = 400,
        InstallationChargeClient = 401,
        /// <summary>
        /// Represents a lock on an API message queue message from CenterPointAPI. (CP API Frontend)
        /// </summary>
        ApiMessageQueueMessage = 500,
        /// <summary>
        /// Represents a lock on a message queue message from ErpApi (Messages to CPASI, CP API Backend)
        /// </summary>
        ErpApiMessageQueueMessage = 501,
        /// <summary>
        /// Represents a lock on a message queue message from MasterDataApi (CalnoVio/WebCalnoVio/api/masterdata, CP API Backend)
        /// </summary>
        MasterDataApiMessageQueueMessage = 502,
        /// <summary>
        /// Represents a lock an a message queue message from WebCalnoVio (MWM to CPASI Com and V, CP API Backend)
        /// </summary>
        WebCalnoVioApiMessageQueueMessage = 503,
        // Members the business logic names (appended).
        Installation_Charge_Groups = 504,
        // Named by 009 (Form1).
        FormManageInstallationCharges = 505,
        // Named by 029 (copying installation charges to clients): the client's user-defined units of measure.
        User_Defined_UOM = 506
    }
    #endregion


    /// <summary>
    /// These values are explicit, so new events must take new numbers rather than reuse an existing
    /// one.
    /// </summary>
    public enum LoginEvents
    {
        Login = 0,
        LogOff = 1,
        InvalidLogin = 2,
        Error = 3,
        NoPublicKeyFound = 4
    }
}
