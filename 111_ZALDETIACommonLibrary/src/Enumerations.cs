using System;


namespace ZALDETIA.CommonLibrary
{
    /// <summary>
    /// Members have no explicit values, so each takes its position as its number; insert new
    /// actions only at the end or stored and compared values shift.
    /// </summary>
    public enum ServerProcessingAuditAction
    {
        BeginQueueSave,
        QueueSaveError,
        EndQueueSave,
        BeginAutoSave,
        AutoSaveError,
        EndAutoSave,
        BeginCertify,
        CertifyError,
        EndCerify,
        BeginLeadTime,
        LeadTimeError,
        EndLeadTime,
        BeginOrder,
        OrderError,
        EndOrder,
        GeneralError,
        Unknown,
        InvalidQuote,
        BeginFaxXmlCreation,
        FaxXmlCreationError,
        EndFaxXmlCrreation,
        BeginWorkOrderCreation,
        WorkOrderCreationError,
        EndWorkOrderCreation,
        BeginBooking,
        BookingError,
        EndBooking,
        WorkOrderNumberAssignment,
        BeginPrinting,
        PrintError,
        EndPrinting,
        BeginImportQueue,
        ImportQueueError,
        EndImportQueue,
        All,
        BeginIntegration,
        IntegrationError,
        EndIntegration,
        BeginCreateQuoteVerificationHold,
        EndCreateQuoteVerificationHold,
        CreateQuoteVerificationHoldError,
        BeginMachineIntegration,
        EndMachineIntegration,
        MachineIntegrationError,
        BeginBOMUpdate,
        BOMUpdateError,
        EndBOMUpdate,
        BeginWorkOrderBOMProcess,
        EndWorkOrderBOMProcess,
        WorkOrderBOMProcessError,
        BeginMultiSiteSync,
        EndMultiSiteSync,
        MultiSiteSyncError,
        BeginSetQuoteShipDate,
        EndSetQuoteShipDate,
        BeginQuoteTransformation,
        QuoteTransformationError,
        EndQuoteTransformation,
        BeginPKUpdate,
        PKUpdateError,
        EndPKUpdate,
    }

    /// <summary>
    /// Chooses where setup charge discounts are taken from.
    /// </summary>
    public enum SetupChargeDiscountTypes
    {
        CalculatedFromLine, // Base them on a quote line
        FromDiscountCode // Base them on the global setup charge discount code
    }

    public enum SetupChargePriceTypes
    {
        Qty, // Base on the number of line items
        Flat, // Base on the total price of the quote's line items
        FixedAmount
    }

    /// <summary>
    /// Selects how a setup charge rule measures a quote; ValueIgnoreLineQty is a separate case from
    /// Value.
    /// </summary>
    public enum SetupChargeRuleTypes
    {
        Qty,
        Value,
        ValueIgnoreLineQty,
        QtyPerInches
    }

    /// <summary>
    /// A Bit Field enumerated type to describe shareable SQL CE databases.
    /// </summary>
    [Flags]
    public enum SharedDatabasesForTerminalServices
    {
        /// <summary>
        /// All is -1, so every bit is set and any flag test against it is true, including flags
        /// added later.
        /// </summary>
        All = -1,
        None = 0,
        PK = 1,
        Reporting = 2,
        Parts = 4,
        StockUnits = 8,
        SqlToAccess = 16,
        // Use power of 2 values for each database name 
        SqlServerAndSharedPKFile = 32,
        // Named by the parts configurator (099): the application folder itself is shared (no app-server specific one).
        App = 64
    }

    /// <summary>
    /// Backed by byte, so values must stay within 0 to 255.
    /// </summary>
    public enum ShipDateExclusionTypes : byte
    {
        Unknown = 0,
        PKLeadTime = 1,
        LaborCapacityExceeded = 2,
        UnitCapacityExceeded = 3,
        InsufficientInventory = 4,
        ClientShippingCalendar = 5,
        ShippingExclusionDate = 6,
        MinDaysFromToday = 7,
        MaxDaysFromToday = 8,
        InvalidAssemblyStartDates = 9,
        ShippingCalendarGrid = 10,
        LeadTimeBranchMfgDaysRegion = 11,
        // Named by 123 (BaseQuoteHeader).
        OrderIndependent = 12
    }

    /// <summary>
    /// Combining Certify and Order gives 3, which lets both actions through.
    /// </summary>
    [Flags()]
    public enum StopTypeAllowableAction
    {
        None = 0,
        Certify = 1,
        Order = 2,
        // Named by 152's helpers (ZALDETIA.HelperClasses).
        OrderOutside = 0x4, Proceed = 0x8, OrderPending = 0x10, PerformPK = 0x20,
        ProceedAny = Certify | Order | OrderOutside | Proceed | OrderPending | PerformPK
    }

    public enum SpecialOrderBOMResetType
    {
        Keep,
        Discard,
        PromptWithSecurity,
        All
    }

    public enum SpecialOrderBeforePricingSetDisplayTBD
    {
        None,
        DealerManufacturer,
        CustomerDealerManufacturer,
        DisplayAsTBD,
        FillWithPriceZero,
        AlwaysTBD = 5,
        Off,
        On,
        ToolOrderOnly,
        // Named by 087 (the invoice XML creator) (appended).
        NoTBD = None, always = AlwaysTBD, All = CustomerDealerManufacturer, later = DisplayAsTBD
    }

    /// <summary>
    /// Values after Active follow on from 0, so Inactive is 1, Deleted 2 and Hold 3; reordering
    /// changes stored values.
    /// </summary>
    public enum StatusTypes
    {
        Active = 0,
        Inactive,
        Deleted,
        Hold,
        Prospect,
        statusEnabled = 5,
        statusDisabled = 6,
        statusGray = 7,
        // Named by 078 (new quote: the clients the list leaves out).
        Temporary = 8
    }

    /// <summary>
    /// Not a flags type; each stop is a single value, unlike StopTypeAllowableAction.
    /// </summary>
    public enum StopTypeEnum
    {
        None = 0,
        TAG_StopType_None = None, // 016's names for these three stops
        SoftStop = 1,
        TAG_StopType_Soft = SoftStop,
        HardStop = 2,
        TAG_StopType_Hard = HardStop,
        DontAllowCertify = 3,
        DontAllowOrder = 4,
        Stop = 5,
        Alert = 6,
        Required = 7,
        Default = 8,
        ZeroQuestion = 9,
        WarnOnce = 10,
        Queued = 11,
        FailedBacked = 12,
        Locked = 13,
        Successful = 14,
        // Members the business logic names (appended).
        AlwaysStop = 15,
        ConfiguratorFlagged = 16,
        Continue = 17,
        EscapeStop = 18,
        Information = 19,
        LayoutQuestion = 20,
        NotRequired = 21,
        Off = 22,
        Soft = 23,
        Unset = 27,
        Windows = 28,
        // Named by 152's helpers (ZALDETIA.HelperClasses).
        ProceedIfNotOrdered = 29, ServiceSubmission,
        HOLD_AND_SERVICE_ONLY = 31,
        Immediate = 32,
        // Named by 009 (WeltaRia.ClientApplication).
        NagtoCorrect = 68,
        // Named by 009 (Form1).
        GenericLocator = 69, InventoryOnly,
        BlockingError,
        CertificationStop,
        OrderingStop,
        Warnings,
        Unknown = 75,
        // Named by 269 (PK testing: sizing grids).
        HardStopIgnorableAccessory = 76,
        // Members the PK libraries name (appended).
        Zone = 77,
        // Members the PK libraries name (appended).
        Ignored = 123,
        NewLevel = 124,
        SameLevel = 125,
        // Named by the line configurators (139, 225, 254).
        PriceStop = 126, StopBeforeAndAfter = 127,
        // Named by the configurator's screens (132).
        CWFIX = 129,
        SoftAlert = 130,
        WRFIX = 131,
        // Members the brickmould PK library (008, 184) names (appended).
        Fatal = 132,
        Green = 133,
        NA = 134,
        Recommended = 135,
        Resolving = 136,
        // Named by 059's window and door configurator (appended).
        DoNotSendToOrders = 137,
        Incomplete = 138,
        ResultsChanged = 139,
        StopAll = 140
    }

    public enum TransactionStatuses
    {
        None,
        Incomplete,
        Processed,
        Integrated,
        Error,
        Success = Processed,
        eComplete = Processed,
        Not_Processed = Error + 1,
        VoidCriteriaNotMetVoidCanceled,
        VoidTransactionDenied,
        Voided,
        Refunded,
        Complete = Processed,
        Hold = 10,
        Normal = 11,
        // Named by 087 (the invoice XML creator) (appended).
        Pending = Incomplete
    }

    /// <summary>
    /// Values are implicit from 0, so new types go at the end to keep existing numbers.
    /// </summary>
    public enum TabletQuoteType
    {
        NonTablet = 0,
        Project,
        Quote,
        WebAPIQuote,
        Project2,
        Quote2,
        ProjectForWindows,
        QuoteForWindows,
        ProjectManager = 8,
        LimitedProjectManager = 9,
        POM = 10,
        Ottimate = 11,
        Assessment = 12,
        Service = 13,
        // Named by 152's helpers (ZALDETIA.HelperClasses).
        Desktop_Suite = 14, Desktop_Suite_Simplified, Desktop_Suite_Touchscreen,
        // Named by 009 (WeltaRia.ClientApplication).
        SiteMeasurement = 32,
        Requote,
        SpecifierFirst = 34,
    }

    /// <summary>
    /// Numbered implicitly from 0; adding members in the middle renumbers every later task type.
    /// </summary>
    public enum TaskTypes
    {
        CustomMessage = 0,
        ScheduleAppointment,
        CompleteAppointment,
        SetQuoteStatus,
        PerformIntegration,
        ManufactureLines,
        ReceiveLines,
        ShipLines,
        InstallLines,
        InvoiceLines,
        AdvanceWorkflow,
        StartEngineering,
        LineItemProcess,
        OrderOnComplete,
        CompleteOnOrder,
        CustomProcess = 15,
        CustomProcessTask = 16,
        // Named by 152's helpers (ZALDETIA.HelperClasses).
        Custom = 17, GenerateFinalDrawings, Order, StartFabrication,
        CustomProccess = CustomProcess,
        Email = 21, SQL = 22, Tasklist = 23, CreateStartEngineeringFolder = 24, Main = 25, CustomProcessStart = 26,
        // Named by 219 (the workflow screens).
        CustomTask = CustomProcessTask,
        Authorized_Exception = 27, Discount_Eligibility_RFH_Retail_Size = 28, Exceptional_Discount = 29, External_Task = 30,
        Generic_Discount = 31, Internal_External_Task = 32, Loyalty_Discount = 33, Milestone = 34, Placeholder = 35,
        Regular_Discount = 36, Regular_Task = 37,
        // Named by 006 (special order screens: the re-engineering task of a line).
        RESPECIAL_ORDER = 38,
        // Named by 078 (workflow queue and custom items tabs).
        Normal = 39, Emailer = 40, PurchaseOrder = 41, DecisionFork = 42, SubProcess = 43, Routing = 44, QRAFA = 45, SpecialOrder = 46,
        // Named by 078 (FormSpecialOrder).
        EngineerAssignment = 47
    }

    /// <summary>
    /// Unit of measurement for an ElementVariance
    /// </summary>
    public enum UnitOfMeasurement
    {
        none,
        inch,
        // Named by 107.
        Inches = inch
    }

    /// <summary>
    /// Unit context for a user.  Used to determine which applications are distributed.
    /// </summary>
    public enum UserContexts
    {
        DCP = 0,
        MCP = 1,
        DMS = 2,
        Production = 3,
        NotApplicable = 4,
        Default = 5,
        Internal = 6,
        Staging = 7,
        Standard = 8, Contractor = 9, Normal = Standard,
        FENMERO = 10,
        QSR = 11,
        ManualItem = 12,
        Desktop = 13,
        Local = 14,
        // Named by 152's helpers (ZALDETIA.HelperClasses).
        Client = 15,
        // Named by 078 (CenterpointQuoteControls).
        QuoteTool = 16,
        SERVICE_DEALER = 17,
        // Named by 123 (BaseQuoteHeader).
        AlwaysThreeStep_QuoteHeader = 18,
        // Named by 009 (WeltaRia.ClientApplication).
        REMOTE_ON_SITE = 19,
        // Named by 233 (PreferencesDisplay).
        User = 20,
        // Named by 009 (Form1).
        SalesPerson = 21, Service,
        // Named by 078 (new quote: service orders).
        Retail = 23,
        ZALDETIAUser = 24,
        // Named by 091 (the XML EDI import) (appended).
        QuickQuote = 25,
        // Named by 106 (the local database: like a manufacturer, a distributor takes every application's licence).
        Distributor = 26
    }

    public enum UserInfoTabEnum
    {
        General,
        Clients,
        Company,
        Permissions
    }

    public enum UserTypeForReports
    {
        Dealer,
        Manufacturer,
        TwoStepper,
        Both = 3
    }

    public enum VersionType
    {
        Catalog,
        CentralizedProductFilterVersion,
        PK,
        VersionID = 3,
        PKConfigurator = PK,
        Product = PK
    }

    /// <summary>
    /// NotSet is 0, so an unassigned field reads as NotSet rather than True or False.
    /// </summary>
    public enum VisibleFlag
    {
        NotSet, // Equal to default(int)
        True,
        False,
        Disabled,
        Enabled,
        Unknown
    }

    /// <summary>
    /// All is -1 and so includes every workflow bit.
    /// </summary>
    [Flags()]
    public enum UserConfigurationChangeWorkflows
    {
        All = -1,
        None = 0,
        GlobalChange = 1,
        LineDefaults = 2,
        // Members the business logic names (appended).
        ApplyLineDefaults = 4,
        PrimarySession = 8,
        SecondarySession = 16,
        SubsessionMulling = 32,
        ConfiguratorUIChangeWorkflow = 64,
        // Named by 009 (WeltaRia.ClientApplication).
        Assessments = 128, LineItem = 256,
        Quoting = 512,
        // Named by the configurator's screens (132).
        AssessmentModeFinish = 1024, RollOver = 2048,
        // Named by the configurator's screens (132).
        AddMullPanel = 4096,
        ChangeMull = 8192,
        ClearAnswers = 16384,
        Configurator = 32768,
        ConfiguratorBalancerClicked = 65536,
        FlexMull = 131072,
        FromMullViewToMainProduct = 262144,
        MainProduct = 524288,
        MullUnit = 1048576,
        Nomenclature = 2097152,
        ProductChanged = 4194304,
        ProductSelection = 8388608,
        SuggestedChanges = 16777216,
    }

    public enum WPFTextAlignment
    {
        Left,
        Right,
        Center,
        Justify,
        FromStyle
    }

    // Values to store in the WebTemplatePart.MullingLocation column.
    public enum FENMEROMullingLocation
    {
        /// <summary>
        /// Values are chosen so Bottom plus Left would make 3; keep Right at 4.
        /// </summary>
        Top = 0,
        Bottom = 1,
        Left = 2,
        // 3 is reserved for Bottom & Left (for possible future use).
        Right = 4
    }

    public enum WarrantyStatus
    {
        InActive,   // equal to enum not initialized
        Active
    }

    /// <summary>
    /// Marked as flags but numbered 0, 1, 2, so Always is 0 and tests such as HasFlag(Always) are
    /// true for every value.
    /// </summary>
    [Flags()]
    public enum WhenToEnableQuoteInstallable
    {
        Always = 0,
        Manufacturer,
        ClientHasInstaller,
        QuoteLeadTimeAndCustomLineInstallable
    }

    public enum WorkflowLinkTypes
    {
        Always,
        OnComplete,
        OnDismissed,
        OnError,
        /// <summary>
        /// Numbered by position, so AfterEngineering is 4.
        /// </summary>
        AfterEngineering, // Used only by "Engineering" Task Types.
        Approval = 5, PDFOutput = 6, AnyTime = 7, Never = 8, When_Appropriate = 9
    }

    public enum TrainingStatus
    {
        None = 0,
        Active = 1,
        Inactive = 2,
        Unknown = None,
        Deleted = 3,
        System = 4,
        NotSet = None,
        // A training area picked for a module, or not (214's EditTrainingModule).
        Selected = 5,
        Unselected = 6,
    }

    public static class TrainingCodes
    {
        public const string CENTERPOINT_CODE = "CP";
        public const string CONFIGURATOR_CODE = "CFG";
    }

    public enum TranslatorReturnCodes
    {
        Success,
        TranslationsNotImplemented,
        CultureNotImplemented,
        NoAction = 3,
        UNKNOWN,
        // Named by 059's window and door configurator (appended).
        UnknownError = UNKNOWN
    }

    public enum TranslationTables
    {
        CustomerPriceItems,
        ImportDefinition,
        Correct = 2,
        LocalizationRequestTypes = 3,
    }

    public enum TaxExemptChanges
    {
        NoChange,
        Yes,
        No
    }

    public enum TaxCalculationTypes
    {
        No,
        Yes,
        Tax1Only,
        Tax2Only,
        // Named by 078 (CenterpointQuoteControls).
        eTaxInTax1 = 4, eTaxInTax2, eTaxInTax3, Manual
    }

    public enum TaxFieldTypes
    {
        CustomerTax1 = 0,
        CustomerTax2,
        DealerTax1,
        DealerTax2
    }

    /// <summary>
    /// Parser states numbered from 0; order follows a root, row, field and attribute sequence.
    /// </summary>
    internal enum State
    {
        Initial = 0,
        Root,
        Row,
        Field,
        FieldValue,
        EndField,
        EndRow,
        Attr,
        AttrValue,
        EndRoot,
        Eof
    }

    /// <summary>
    /// Represents context for Touch Time method. 
    /// Depending on Context 
    /// In case of Zero: TouchTime Model Id and Quote Line Item Id can be used. 
    /// In case of Non Zero: Entered Quantity needs to be passed to TouchTime method.  
    /// </summary>
    public enum TouchTimesContext
    {
        /// <summary>
        /// Zero and nonzero values lead callers to pass different inputs, as the summary describes.
        /// </summary>
        TouchTimes = 0,
        TouchTimeServices,
        TouchTimeComponents,
        TouchTimeProblems,
        Survey,
        Install,
        Removal,
        Client,
        Site,
        UnitType,
        // Members the business logic names (appended).
        Components = 10,
        Problems = 11,
        Services = 12,
        Touch = 13,
        // Named by 194 (its search control fills its components and problems lists with them).
        Parts = Components, Events = Problems
    }

    /// <summary>
    /// Represents Rate type for TouchTimes methods
    /// </summary>
    public enum TouchTimeRateType
    {
        /// <summary>
        /// 0 means no rate type was given.
        /// </summary>
        NotSpecified = 0,
        Builder,
        HomeOwner, 
        Direct = HomeOwner + 1,
    }

}
