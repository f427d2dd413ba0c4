namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// Enum representing the context that this configurator is being used in
    /// </summary>
    public enum ConfigurationSessionContexts
    {
        /// <summary>
        /// New Window(s) or mulled unit
        /// </summary>
        NewLine = 0,
        /// <summary>
        /// Existing line editing
        /// </summary>
        EditLine = 1,
        /// <summary>
        /// The Current unit is selected along with any units that are being "follow" selected
        /// </summary>
        SubconfiguratorForSelected = 2,
        /// <summary>
        /// Called from within the context of a mulled unit including the window before being added to the mull
        /// </summary>
        SubconfiguratorForMulledUnit = 3,
        /// <summary>
        /// Called from within the context of replacing a mull window group with a new product that does not make it a factory mull unit
        /// </summary>
        SubconfiguratorForMullWindowGroup = 4,
        /// <summary>
        /// Called from within the context of a mulled unit where the tree does not get refreshed and refreshed quantities are not carried over from the previous configuration
        /// </summary>
        ChangeToSimilarProduct = 5,
        /// <summary>
        /// Every member has an explicit value, because the int is written into saved session state.
        /// Existing numbers must never change.
        /// </summary>
        BuildFromAssessment = 6,
        // Members the configurator's screens name (appended).
        LinkedProductSelection_Assessment_EditModeLine = 7,
        LinkedProductSelection_Assessment_NewLine = 8,
        // Named by the configurator's drawing (132).
        Wrapping = 9,
        // Named by the configurator's screens (132).
        AddingMull = 10,
        Assessment_Window = 11,
        ChangeProduct = 12,
        Concurrent = 13,
        ConfigurationChange = 14,
        ConfiguratorEnd = 15,
        ConfiguratorPostStacking = 16,
        Customer = 17,
        DEC = 18,
        DECConfiguration = 19,
        DECUnitCompleteView = 20,
        GeniusPatternSaving = 21,
        IntegratedDriverContext = 22,
        LoadFromConfiguration = 23,
        ModifyProductSelection = 24,
        MullUnit = 25,
        NomenclatureFilter = 26,
        OrderChangeConfiguration = 27,
        PlayMode = 28,
        ProductMatch = 29,
        Quote = 30,
        QuoteChangeConfiguration = 31,
        QuoteLineEdit = 32,
        QuoteSpecialOrderLineEdit = 33,
        RFQ = 34,
        SubConfigUnit = 35,
        Subconfigurator = 36,
        TouchAssessment = 37,
        UnitBrowserEdit = 38,
        UnitConfigurator = 39,
        UnitReviewer = 40,
        Unit_View = 41,
        UsingXPress = 42,
        WrappingConfigurator = 43,
        // Named by 132's steps configurator (appended).
        EditQuote = QuoteLineEdit,
        Mull = MullUnit,
        SubconfigWrapping = Wrapping,
        AddOrderOptions = 44,
        Assessment = 45,
        Create_NonProd_FromAssessment = 46,
        EditOrderOptions = 47,
        EditProductSelectionChangeWorkflowOnly = 48,
        EditProductSelectionMergeWorkflowOnly = 49,
        EditProductSelectionWithPostMergeChanges = 50,
        Handrail = 51,
        MasterDetail = 52,
        SideBySide = 53
    }
}
