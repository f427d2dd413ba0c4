/*
 * Configurator states as integer values: the first six members take 0 to 5 implicitly, the rest
 * are given explicit numbers, and several names share a value with another member.
 */
namespace WeltaRia.BusinessLogic
{
    public enum CurrentConfiguratorState
    {
        /// <summary>
        /// ProductSelectionForNewLine is 0, the default of the type, and the next five take 1 to 5,
        /// so NormalOperation's explicit 6 continues the run without a gap.
        /// </summary>
        ProductSelectionForNewLine,
        ProductSelectionForMulledUnit,
        ProductSelectionForChange,
        DEC,
        SelectPart,
        NomenclatureSelection,
        // Members the business logic names (appended).
        NormalOperation = 6,
        ProductSelection = 7,
        // Named by the configurator's screens (132).
        ComboSelection = 8,
        NoPartsEntered = 9,
        NoSelection = 10,
        PartsEnteredOrderAdded = 11,
        PartsEnteredOrderNotPriced = 12,
        UnitSelection = 13,
        // Named by the configurator's drawing (132).
        ConfigClearedForNewBlock = 14,
        NotYetStarted = 15,
        // Named by the configurator's screens (132).
        AssessmentReview = 16,
        BillOfMaterials = 17,
        ConfigurationMode = 18,
        ConfiguratorType = 19,
        EditingProductSelection = 20,
        HasAbortedACustomSDL = 21,
        IncompatibilityReview = 22,
        LayoutQuestionsNotCompleted = 23,
        MultipleMullsCreated = 24,
        NoMullsCreated = 25,
        Nomenclature = 26,
        Normal = 27,
        PartSelection = 28,
        PartsConfigurator = 29,
        ProductSearchResultsMode = 30,
        ProductSelectionInProgress = 31,
        ProductSelectionOver = 32,
        SingleMullCreated = 33,
        UnitConfigurator = 34,
        WindowLevelAssessment = 35,
        // Named by 132's steps configurator (appended).
        DisplayingQandAForProductSelection = ProductSelection,
        /// <summary>
        /// Subconfigurator equals UnitConfigurator (34), like the aliases next to it, so a switch
        /// cannot list both names as separate cases and ToString may return either name.
        /// </summary>
        Subconfigurator = UnitConfigurator,
        Configuration = ConfigurationMode,
        /// <summary>
        /// New values resume at 36, after WindowLevelAssessment (35), because the alias names above
        /// take no number of their own.
        /// </summary>
        AddMullion = 36,
        DefaultAnswers = 37,
        DisplayPriceInformation = 38,
        DisplayProduct = 39,
        DisplayQuestionsOverWholeWindow = 40,
        DisplayingQandAForMulling = 41,
        DisplayingQandAForSpecifyingUnits = 42,
        UnitComplete = 43,
        ViewConfiguration = 44
    }
}
