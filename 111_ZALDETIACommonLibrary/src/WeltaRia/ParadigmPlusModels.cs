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
        NotLoaded = NotSet,
        SchemaVersion01 = Initial,
        SchemaVersion49 = 49,
        SchemaVersion56 = 56,
        SchemaVersion70 = 70,
        SchemaVersion74 = 74,
        SchemaVersion82 = 82,
        SchemaVersion95 = 95,
        SchemaVersion99 = 99,
        SchemaVersion100 = 100,
        SchemaVersion101 = 101,
        SchemaVersion108 = 108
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
        Information = 10
    }

    public enum LimitationSources
    {
        Question = 0,
        Dimension = 1,
        Other = 2,
        Dimensions = Dimension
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
        SingleValue = 9
    }

    /// <summary>
    /// Versions step up by one, so a higher number means every earlier change is in place.
    /// </summary>
    public enum RaptorDBAttributeSchemaVersion
    {
        Initial = 0,
        TrimTrailingSpaces = 1,
        Version0 = Initial,
        Version1 = TrimTrailingSpaces
    }
}
