namespace WeltaRia
{
    /// <summary>
    /// Each member is the schema level a feature needs, so compare values numerically and append
    /// new versions with a higher number; 11, 60 and 61 are skipped and must not be reused for
    /// other meanings.
    /// </summary>
    public enum DBSchemaVersions
    {
        /// <summary>
        /// Zero means no version has been recorded, which is also the default value.
        /// </summary>
        NotSet = 0,
        Initial = 1,
        AttributeEffectiveDates = 2,
        IncludeInAttributeDisplay = 3,
        TreeTokens = 4,
        AlternateTreeDescriptions = 5,
        AutoPK1 = 6,
        DrawingOffsets = 7,
        PriceBooks = 8,
        Translations = 9,
        HelpImages = 10,
        WindowGroupDimensions = 12,
        ExtendedMulls = 13,
        DimensionStopTypes = 14,
        DefaultExpandedState = 15,
        NonSP = 16,
        PlaceHolder = 17,
        ScriptNotes = 18,
        GrilleQuestionGroup = 19,
        Brands = 20,
        Templates = 21,
        ScriptBackup = 22,
        ShortLongInfo = 23,
        Boneyard = 24,
        ShowAlternateUOM = 25,
        SGGrooveOption = 26,
        PGandBSPricing = 27,
        FullyConfiguredQuickCodes = 28,
        EditorLocking = 29,
        ItemMasterExtracts = 30,
        NFRC = 31,
        WindowDimensionGroups = 32,
        ConsistencyChecks = 33,
        SimpleRulesEditorCreated = 34,
        ProductSelectionQuickCodesAndImages = 35,
        QuickCodeAddEditStoredProcedure = 36,
        TemplateSettings = 37,
        SimpleRuleVisibilityCondition = 38,
        EntryDoorTemplates = 39,
        PerformanceStoredProcedures = 40,
        PricingEnhancement = 41,
        DatabaseBasedMeasurementType = 42,
        WrapperPKFramework = 43,
        WebConfiguratorSP = 44,
        MullRuleConditions = 45,
        UnitTestTemplatingWindowsetSelection = 46,
        TreeQuestionName = 47,
        MullHelpImages = 48,
        ProductSelectionSectionTranslations = 49,
        GrilleQuestionStopTypes = 50,
        WildCardsInPKRules = 51,
        ProductGroupsInPKRules = 52,
        ExtraFieldsInNFRCValues = 53,
        WindowSetFlankerCallSizeAvailability = 54,
        PriceBookTablesIdentityID = 55,
        LimitationPKRules = 56,
        PKTransformations = 57,
        WindowCallSizeMeetsEgress = 58,
        Nomenclature = 59,
        ProductTreeInfoLinks = 62,
        GrilleStandardization = 63,
        ProductTreeInfoLinksActual = 64,
        EntryDoorGroups = 65,
        ShortSideAndRadiusDimensionFiltering = 66,
        WindowsetCallSizes = 67,
        ProductFilters = 68,
        CPDInNFRCValues = 69,
        PriceModsTranslations = 70,
        PublishVersion = 71,
        NewNFRC_Schema = 72,
        QuestionExtraFields = 73,
        UITranslations = 74,
        LimitationTranslations = 75,
        ImageLocationRetailProductCategoriesTranslation = 76,
        StandardSizeGrid = 77,
        Looks = 78,
        Profiles = 79,
        ExtraFields = 80,
        StandardSizeRecAwards = 81,
        MarketingText = 82,
        SeriesImageLocation = 83,
        PKClientGroupings = 84,
        AnswerHoverCustomStream = 85,
        EntryDoorDaylightOpeningOffsets = 86,
        AnswerHoverStandardStream = 87,
        GrilleAppTypeAndGrillePatternAnswerHover = 88,
        GuidedProductSelection = 89,
        ProductNodeReOrder = 90,
        NomenclatureMappingRulesToGrilleApps = 91,
        Steps = 92,
        IndexedItemMasterExtract = 93,
        GrilleQuestionMarketingText = 94,
        ProductLists = 95,
        TouchQuoteCatalogSupport = 96,
        TouchQuoteCatalogWindowsetFilteringSupport = 97,
        GrillePatternTranslations = 98,
        StepsTranslations = 99,
        StandardSizeRecAwardsTranslations = 100,
        CallSizeGridHeadersTranslations = 101,
        I18NForFeb2019MajorRelease = 102,
        AttributeTableInternationalized = 103,
        ProductListDisplayOrder = 104,
        ImportMapping = 105,
        NominalSizeEdsTemplates = 106,
        ProductListFilters = 107,
        ProductListKeywords = 108,
        ProductListTileOrderPerList = 109,
        RemoveUnusedTablesIn3045 = 110,
        BomTemplateIDs = 111,
        ProductFilterLevel = 112,
        SchemaVersion_1_10 = 11,
        Version600 = 60,
        AllDimensionsUsedInPerformance = SchemaVersion_1_10
    }

    /// <summary>
    /// Numbers are explicit, so stored limitation levels keep their meaning when members are added.
    /// </summary>
    public enum LimitationLevels
    {
        User = 0,
        Manufacturer = 1,
        StandardLimitation = 2,
        SoftWarning = 3,
        UnitIsComplete = 4,
        MullAssessment = 5,
        CannotBuild = 6,
        Error = 7,
        Fatal = 8,
        MustCreateBackOrder = 9,
        Information = 10,
        // Members the business logic names (appended).
        HardStopE = 11,
        NoRestriction = 12,
        OK = 13,
        Unit = 14,
        Unknown = 15,
        // Named by 152's helpers (ZALDETIA.HelperClasses).
        Option = 16,
        // 154's name for the soft level (3, what LimitationForUpdatePK.DetermineLevels counts as soft).
        SoftLimitation = SoftWarning,
        // Named by 009 (WeltaRia.ClientApplication).
        Warning = SoftWarning,
        // Members the PK libraries name (appended).
        App = 36,
        AutoAdjust = 37,
        Catastrophic = 38,
        Common = 39,
        ConfigurationRules = 40,
        ConflictError = 41,
        Critical = 42,
        HardLimit = 43,
        Level0 = 44,
        Level2 = 45,
        Log_Warning_Only = 46,
        Notice = 47,
        Prevent = 48,
        Product = 49,
        REQUIRE_ENGINEERING_MODIFICATIONS = 50,
        REQUIRE_SPECIFICATIONS_MODIFICATIONS = 51,
        Recommendation = 52,
        Recommended = 53,
        Reject = 54,
        Required = 55,
        Required_Input_Warning = 56,
        SalesOrder = 57,
        Sash = 58,
        SizingRules = 59,
        SpecialOrder = 60,
        SupportIssue = 61,
        Vision_IMP = 62,
        Width_Height_INPUT = 63,
        Window = 64,
        WindowGroup = 65,
        WindowLevel = 66,
        WindowSet = 67,
        Wrap = 68,
        impliedinfo = 69,
        llStatusAllWindows = 70,
        llStatusOnlySelectedWindow = 71,
        // Named by the older DEC controls (243).
        PartLevel = 72,
        // Named by the configurator's screens (132).
        Aggregate = 73,
        Black = 74,
        Informational = Information,
        LimitationDefined = 76,
        Red = 77,
        // Members the brickmould PK library (008, 184) names (appended).
        HardStop = 78,
        // 059's ConfiguratorEDI names the parts' own limitations, which an order's unit does not report.
        Part = 79,
        // Named by the configurator's screens (132).
        Advisory = 80,
        Coded = 81,
        NotifyOnly = 82,
        UnitCompleteError = 83,
        UnitCompleteWarning = 84,
        UnitIsCompleteCheck = 85,
        // Named by the room editor (193): the soft level, and a limitation the user overrode (both mark the wall).
        SoftStop = SoftWarning,
        Override = 86,
        // Named by 059's window and door configurator (appended).
        HardLimitation = HardLimit,
        JustInformation = Information,
        // Named by 132's steps configurator (appended).
        Info = Information,
        HighestNotificationLevel = 87,
        LevelUnconfigurable = 88,
        LevelUnconfigurableMulling = 89,
        LimitAccepted = 90
    }

    public enum LimitationSources
    {
        Question = 0,
        Dimension = 1,
        Other = 2,
        Dimensions = Dimension,
        // Members the business logic names (appended).
        Configuration = 3,
        DrawingTooBig = 4,
        System = 5,
        // Named by the configurator's screens (132).
        Locked = 6,
        Questions = 7,
        Uncorrectable = 8,
        // Named by the room editor (193): a wall's dimension.
        WallDimension = Dimension,
        // Named by the graphic DEC screen (132's FormMain).
        WindowQuestion = Question,
        WindowDimension = Dimension,
        // Named by 132's steps configurator (appended).
        Tooling = 9
    }

    /// <summary>
    /// Explicit values from 0 to 8; add new types with the next number.
    /// </summary>
    public enum LimitationTypes
    {
        Window = 0,
        Windowset = 1,
        Mull = 2,
        Grille = 3,
        Stack = 4,
        MulledGroup = 5,
        GrillePattern = 6,
        GrilleApplication = 7,
        Configuration = 8,
        SingleValue = 9,
        // Members the business logic names (appended).
        GeneralMessage = 10,
        GrilleTypeQuestion = 11,
        Hard = 12,
        NomenclatureReverseLookup = 13,
        // Members the PK libraries name (appended).
        None = 14, General = GeneralMessage, Restrict = 15, Frame, DrawingErrorLimitation,
        // Members the PK libraries name (appended).
        AutoCorrectingValueCalculation = 35,
        Both = 36,
        CalcLimitation = 37,
        Constrain = 38,
        CustomerUserEdit = 39,
        EXCEEDS_MAXIMUM_FRAME_SIZE = 40,
        Error = 41,
        Exclusion = 42,
        FrameWidth = 43,
        General_Limitations = 44,
        Ignore = 45,
        Information = 46,
        InformationOnly = 47,
        KV = 48,
        LimitToValueEqualTo = 49,
        LimitationOnEntry = 50,
        MethodT = 51,
        Modelless = 52,
        NotSet = 53,
        Operating = 54,
        Options = 55,
        PriceLimitation = 56,
        Product = 57,
        Rule = 58,
        Show = 59,
        Sizing = 60,
        Standard = 61,
        System = 62,
        TOTAL_OPENING_EXCEEDS_MAXIMUM = 63,
        TransomRelated = 64,
        User = 65,
        VSAE = 66,
        Validation = 67,
        generic = 68,
        ltUserReviewRecommended = 69,
        // Members the brickmould PK library (008, 184) names (appended).
        Other = 70,
        // Named by the configurator's screens (132).
        Coded = 71,
        Dimension = 72,
        DimensionValue = 73,
        GrilleType = 74,
        LimitationDimension = 75,
        LimitationQuestion = 76,
        Misc = 77,
        PreferredChoice = 78,
        WindowGroup = 79,
        WindowGroupQuestion = 80,
        WindowSetLimitation = 81,
        WorkAreaLimitation = 82,
        // Named by the graphic DEC screen (132's FormMain): a mull's limitation (it refers to the mull) and an obsolete
        // product's.
        AsymmetricalMull = Mull,
        ObsoleteProduct = 83,
        // Named by 132's steps configurator (appended).
        Limitation = GeneralMessage,
        DECUnitCompleteNotification = 84
    }

    /// <summary>
    /// Versions step up by one, so a higher number means every earlier change is in place.
    /// </summary>
    public enum RaptorDBAttributeSchemaVersion
    {
        Initial = 0,
        TrimTrailingSpaces = 1,
        Version1 = TrimTrailingSpaces
    }
}
