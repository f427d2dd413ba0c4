using System;

namespace WeltaRia.WebCommon
{
	// Do NOT CHANGE, you can add, but not change, the order of these properties!!
	public enum AuthApplications
	{
		/// <summary>
		/// This value should only be used in cases where the authenticated application is not
		/// known or should not otherwise be considered.
		/// </summary>
		NotSpecified = 0,
		CenterPoint = 1,
		CalnoVio = 2,
		ZalnoTix = 3,
		BOMGenerator = 4,
		PKTestHarness = 5,
		CreateLocalDatabase = 6,
		Autoloader = 7,
		Upgrader = 8,
        CacheManager = 9,
        B5 = 10, PAR = 11, PM3 = 12, ADT = 13, AdvancedPackage = CenterPoint, StandardPackage = 15, WHIT = 16, PKVendor = 17, VendorManager = 18,
        Calnovio = CalnoVio,
        Centerpoint = CenterPoint,
		// Named by 009 (Form1).
		PriceUpdate = 19
	}

    public static class ConfiguratorConstants
    {
        public const string WindowAndDoorConfiguratorImagesRelativePath = @"Configurators\PP\Images";
    }



    /// <summary>
    /// This is the list of return codes which may be passed back from the server
    /// to the client for the access provider web service.
    /// </summary>
    public enum ReturnCodes
	{
		/// <summary>
		/// Members have no explicit values, so each number comes from position:
		/// BadUserNameOrPassword = 0, Success = 4. Inserting or reordering shifts every later
		/// number, so new codes go at the end.
		/// </summary>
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
        // Codes the data access names that no member above stands for.
        Failure,
        AccessDenied,
        MethodNotImplemented,
        AlreadyLoggedIn,
        AlreadyUpToDate,
        FAILURE_DUPLICATE_KEY,
        ServerBusy,
        UnexpectedError,
        InvalidOperation,
        NotEnoughParameters,
        BRAND_FILTERING_RULES_DISABLED_ON_ORDER_SITE,
        // Other names the data access uses for the codes above (same values). Keep them last:
        // a member without a value after them would take the number after the alias.
        FAILURE = Failure, GeneralFailure = Failure, Unsuccessful = Failure,
        NO_ACCESS = AccessDenied, RDAMETHODNOTIMPLEMENTED = MethodNotImplemented, DATA_ACCESS_NOT_SUPPORTED = MethodNotImplemented,
        NotImplemented = MethodNotImplemented,
		prc_NOCONTENT = 41,
		prc_INVALID_VALUES_PASSED_TO_API = 42,
		RecordsInDataSetAndAppended = 43,
		NoMessageOfTheDay = 44,
		EmailNotFound = 45,
		UpdateFailed = Failure,
		eFailure = Failure, eProcessingFailure = 46, eVoiceAuthorizationError = 47, eTransactionNotFoundProcessRefund = 48,
        QuoteNewerLineItemMastersMissing = 49, MissingLineItemMasterInfo = 50, BusinessLogicFailed = 51, SaveMergeRequiredReturnShortMessage = 52,
        rdarcFail = Failure,
        rdarcQuoteNewerLineItemMastersMissing = QuoteNewerLineItemMastersMissing,
        ERR_GENERAL = Failure,
        ERR_MISSING_LINEITEM_MASTER_INFO = MissingLineItemMasterInfo,
		BadSessionTicket = 53,
		Warning = 54,
		NoPOGenerated = 55,
		ErrorServerDataNeedsRefreshServerSideOnly = 56,
		// Named by 009 (Form1).
		BadProgram = 57,
		// Named by 009 (Form1.SaveToServerAndExport, Form1.CloseQuoteAndStatusActions).
		Q_SAVE_OTHER_COMPUTER_STATUS = 58, CompanyBlockedForOrders = 59,
	    // Named by 118 (the load test wrapper): its own failures, before and at the server.
	    InternalError = 60, InternalServerError = 61
	}

    /// <summary>
    /// This is the list of synchronization tables which may be synced via file transfer.  To add a new
    /// table, append to the bottom of this list, and add the corresponding file name suffix into a case
    /// statement in SyncUtilityMethodsDatabase.FileTransferDataSuffix().
    /// </summary>
    public enum LocalSynchronizationTableType
    {
        /// <summary>
        /// None is 0, the value of an unset field.
        /// </summary>
        None,
        LeadTimeCodes,
        Unknown,
    }

    public enum LocalSyncType
    {
        Unknown,
        ProductTypes,
        HeldItemTypes,
        HeldItems = HeldItemTypes
    }

    public enum AutoloaderMode
    {
        Enabled,
        FileDownloadsDisabled
    }

    /// <summary>
    /// Identifies a message that can be sent as a compressed charm or image message when Citrix messages are too long and blown up into 100-char chunks.
    /// </summary>
    public enum CompressedMessagesNQuotesTables
    {
        Quote,
        LineItemMaster,
        FaxReport,
        SupportInfo
    }

    /// <summary>
    /// This is the list of login synchronization categories which may be synced at login.  Each
    /// category should be one bit in a long value.  Once a category is added the bit should never
    /// be changed.
    /// </summary>
    [Flags]
    public enum LoginSynchronizationCategories : long
    {
        /// <summary>
        /// Categories combine with |. Example: BusinessSegments | ClientNotes = 10.
        /// </summary>
        None = 0,
        AccessoryManagement = 1,
        BusinessSegments = 2,
        ClientDisclaimers = 4,
        ClientNotes = 8,
        ClientNoteTypes = 16,
        ClientsTaxCodes = 32,
        CustomLineTypes = 64,
        CustomSetupCharges = 128,
        DealerCustomerPaymentTerms = 256,
        DealerVendors = 512,
        DiscountCodes = 1024,
        Discounts = 2048,
        ExcludedDates = 4096,
        HeldItemTypes = 8192,
        InstallationCategories = 16384,
        Installers = 32768,
        Licenses = 65536,
        OrderTypes = 131072,
        PayTerms = 262144,
        PriceBooks = 524288,
        ProductTypes = 1048576,
        Promotions = 2097152,
        QuoteHeaderExpandableFields = 4194304,
        ReasonCodes = 8388608,
        ResponsibilityCodes = 16777216,
        SalesRep = 33554432,
        ShippingBranch = 67108864,
        ShippingMethods = 134217728,
        ShippingZone = 268435456,
        TaxCode2 = 536870912,
        Templates = 1073741824,
        /// <summary>
        /// From here on, values exceed int range (2^31 = 2147483648), which is why the enum is
        /// backed by long. Each member is one bit, 2^0 through 2^50.
        /// </summary>
        TouchTimes = 2147483648,
        TwoStepCompany = 4294967296,
        Warranties = 8589934592,
        WorkflowGroup = 17179869184,
        WorkflowGroups = 34359738368,
        WorkflowStatuses = 68719476736,
        WorkflowUnavailableDates = 137438953472,
        PKVendors = 274877906944,
        TrainingData = 549755813888,
        ProjectsQandAConfig = 1099511627776,
        CenterPointViews = 2199023255552,
        CustomerPriceItems = 4398046511104,
        BrandVersionFilterRule = 8796093022208,
        UserQuotePrintHeaders = 17592186044416,
        GlobalSettings = 35184372088832,
        MyFavorites = 70368744177664,
        PricingProfile = 140737488355328,
        ProductTreeNodeOverlayImages = 281474976710656,
        ABTests = 562949953421312,
        UserToTwoStepCompany = 1125899906842624,
        ClientInstallers = 2251799813685248, DiscountsAndDistributors = 4503599627370496, PromotionsClientOverride = 9007199254740992, PromotionsDistributorOverride = 18014398509481984, ClientSynchronization = 36028797018963968, All = -1,
        // Named by 078 (new quote: the last category synchronized).
        CrossUserMessages = 72057594037927936,
        // Named by 078 (MasterControl: the template tab waits on the global price changes).
        HandleGlobalPriceChanges = 144115188075855872,
        SyncPromotionClientDiscountOverrides = PromotionsClientOverride,
    }

    [Flags]
    public enum LimitedActionsAcceptedActions : long
    {
        None = 0,
        Cancel = 1,
        Delete = 2,
        EditLine = 4,
        EditQuoteHeader = 8,
        Copy = 16,
        QuoteSearch = 32,
        DragDropLine = 64,
        SendToCustomIntegration = 128,
        /// <summary>
        /// All is its own bit, not the union of the others (that would be 255). A value with only
        /// All set has no other flag set.
        /// </summary>
        All = 256,
        EditEverything = 512,
        Edit = 1024,
        Duplicate = 2048,
        Download = 4096,
        Order = 8192,
        Print = 16384,
        Email = 32768,
    }

    public struct Margin
    {
        /// <summary>
        /// All four fields are 0 in a default Margin.
        /// </summary>
        public float MinMarkupPct;
        public float MaxMarkupPct;
        public float MinMarkupAmt;
        public float MaxMarkupAmt;
    }

    public enum QuoteSearchContext
    {
        General,
        ServiceOrder,
        Returns,
        TemplateOption,
        Projects,
        ROVendorQuotes,
        ChangeOrders,
        // Members the business logic names (appended).
        COPPED = 7,
        Exports = 8,
        GeneralForDrawingRequest = 9,
        GeneralForOrder = 10,
        GeneralForQuoteTemplate = 11,
        None = 12,
        ProjectQuote = 13,
        ProjectScheduler = 14,
        QuoteTemplate = 16,
        ServiceOrdering = 17,
        SpecifyReturns = 18,
        SpecifyTemplates = 19,
        // Named by 009 (Form1).
        LoadReturn = 20, Service, Template
    }

    public enum TwoStepCompanyMarkupTypes
    {
        /// <summary>
        /// Discount and Neither take 1 and 2 from their position.
        /// </summary>
        Markup = 0,
        /// <summary>
        /// Markup Value field value for the Two Step Company areas that are only Discounts (like the Transaction Type markups).
        /// </summary>
        Discount,
        /// <summary>
        /// Markup Value field value for the Two Step Company areas that can be Discounts OR Markups (like the Product Type markups).
        /// </summary>
        Neither,
        /// <summary>
        /// No markup type: stored as NULL.
        /// </summary>
        NA,
        /// <summary>
        /// The company's markups are amounts, not percentages.
        /// </summary>
        Amount,
        /// <summary>
        /// The company's areas have different markup types.
        /// </summary>
        Different,
        None = 6,
        NoMarkUp = 7,
        NoMarkup = NoMarkUp, NotSet = None,
        // Named by 152's helpers (ZALDETIA.HelperClasses).
        ClientDefault = 8, Installation, SupplyOnly, TwoStepCompanyDefault, TwoStepCompanyMarginSpecific, TwoStepCompanyMarkupSpecific,
        // Named by 078 (CenterpointQuoteControls).
        Margin = 14
    }

    public enum TwoStepCompanyMarkupPriceTypes
    {
        /// <summary>
        /// This should not be used, except for default value for comparisons, in which this might
        /// match the default value of items.
        /// </summary>
        NotSet = 0,
        DealerPrice,
        ListPrice,
        TwoStepPrice,
        // Named by 152's helpers (ZALDETIA.HelperClasses).
        Fixed = 7,
        // Named by 161 (ClientInfo: a new company's markup price type).
        SuggestedRetail = 8, ManufacturerCost = 9
    }

    public interface IOwnedDataSerializable
    {
        void SerializeOwnedData(SerializationWriter writer, object context);
        void DeserializeOwnedData(SerializationReader reader, object context);
    }

    public interface IFastSerializationTypeSurrogate
    {
        bool SupportsType(Type type);
        void Serialize(SerializationWriter writer, object value);
        object Deserialize(SerializationReader reader, Type type);
    }

    public interface IWTSWebServicesCommonBinarySerialization
    {
        byte[] GetBinarySerialization();
        byte[] GetBinarySerialization(SerializationWriter writer);
        void LoadBinarySerialization(byte[] data);
        void LoadBinarySerialization(SerializationReader reader);
    }

    /// <summary>
    /// Tells the server what hash code algorithm to use when calculating the hash code.
    /// </summary>
    public enum QuoteHashCodeType
    {
        UnitConfiguration,
        UnitDrawingWithMD5SettingOn,   //CP/MP & PP Editor
        UnitDrawingWithMD5SettingOff,  //PP Editor
        LineItemMasterHashes,   //Or LineItemMasterStuff
        LineItemBOM,   //for Test Coverage
        /// <summary>
        /// This value is for creating testing data with a customized milestone. It is not recommended for other uses.
        /// </summary>
        CustomMD5,
        /// <summary>
        /// This value is for creating testing data with a backward-compatible customized milestone. It is not recommended for other uses.
        /// </summary>
        CustomOriginallySHA512,
        MD5_Cannonical_BOM_XML,
        // Members the business logic names (appended).
        MD5 = 8,
        Old = 9,
        // Named by 254 (the custom line's hash).
        MD5WithBargaining = 10,
        // Named by 021 (the custom line's hash).
        LineNumber = 11,
    }

    public enum QuoteHashCodeTypeVersion
    {
        /// <summary>
        /// Legacy is 0 and UTF8 is 1, by position.
        /// </summary>
        Legacy,
        UTF8,
        /// <summary>
        /// No version stored.
        /// </summary>
        Unknown,
        OriginalWithIncorrectDouble = 3,
        VERSION_4_0_0_0 = 4,
    }

    public static class QuoteHashTypeStatic
    {
        internal const WeltaRia.WebCommon.Encryption.Hash.Provider FormerlySHA512HashProvider = WeltaRia.WebCommon.Encryption.Hash.Provider.MD5;

        /// <summary>
        /// A const is copied into referencing assemblies at compile time, so a change reaches them
        /// only after they are rebuilt.
        /// </summary>
        public const QuoteHashCodeTypeVersion LatestHashTypeVersion = QuoteHashCodeTypeVersion.UTF8;

        internal const WeltaRia.WebCommon.Encryption.Hash.Provider StockUnitHashCodeProvider = WeltaRia.WebCommon.Encryption.Hash.Provider.MD5;

        /// <summary>
        /// error is true, so any reference to this member fails to compile.
        /// </summary>
        [Obsolete("The boneyard feature has been removed.", true)]
        internal const WeltaRia.WebCommon.Encryption.Hash.Provider BoneyardHashCodeProvider = WeltaRia.WebCommon.Encryption.Hash.Provider.MD5;
    }

    /// <summary>
    /// Identifies the type of brand Paradigm Plus version database info (quote print headers, etc.).
    /// </summary>
    public enum BrandedParadigmPlusDatabaseInfoType : int
    {
        /// <summary>
        /// Later members are numbered by position from 1: Template = 1, MullValues = 10.
        /// </summary>
        None = 0,
        Template,
        GrilleAppQnA,
        WindowQnA,
        WrappingQnA,
        WindowSetDimensionBackendNames,
        WindowDimensionBackendNames,
        WindowSetDimensionDisplayName,
        WindowDimensionDisplayName,
        MullAnswers,
        MullValues,
        // The name the line item options give WrappingQnA (appended), and the requests of the dealer integration's
        // own answers.
        MainProductAnswer = 11, MainProductPartNumber, PreentryCondition, QuestionAnswerCondition, QuestionBasicQuantity,
        QuestionMultipleChoice, QuestionMultipleChoiceMultipleAnswers, QuestionMultipleChoiceQuantity, QuestionShortAnswer,
        QuestionUserNumericQuantity
    }

    /// <summary>
    /// Identifies where the BrandParadigmPlusVersionDatabaseInfo creation method was called.
    /// </summary>
    public enum BrandParadigmPlusVersionDatabaseInfoContext : int
    {
        Server = 0,
        Client = 1,
        WebService = 2,
        // appended: the line item options on a brand database of their own, the dealer integration
        Disconnected = 3,
        DealerIntegration = 4
    }


}//namespace
