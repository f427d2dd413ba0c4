/*
 * Question classes as integer codes. The early blocks are grouped by hundreds: 100s window group,
 * 200s window set, 300s window, 400s common, 500s search options, 600s mull, 700s special order
 * and shipping, then 800 and 900 to 901 for the filter and stacking members. From 902 upward the
 * codes form a flat run that ignores this grouping, and four names near the end are aliases for
 * other members' values.
 */
namespace WeltaRia.BusinessLogic
{
    /// <summary>
    /// Defines different types of question classes.
    /// </summary>
    public enum QuestionClass
    {
        /// <summary>
        /// Not set.
        /// </summary>
        NotSet = 0,
        /// <summary>
        /// Window group dimension.
        /// </summary>
        WindowGroupDimension = 100,
        /// <summary>
        /// Window group sizing.
        /// </summary>
        WindowGroupSizing = 101,
        /// <summary>
        /// Window group tipto tip.
        /// </summary>
        WindowGroupTipToTipMeasurementEntryType = 102,
        /// <summary>
        /// Integer division by 100 maps 103 and 104 to 1, the same block as WindowGroupDimension;
        /// that rule holds only below 902.
        /// </summary>
        WindowGroupTipToTipDisplayOnly = 103,
        WindowGroupTipToTipDimension = 104,

        /// <summary>
        /// Windowset dimension.
        /// </summary>
        WindowSetDimension = 200,
        /// <summary>
        /// Windowset facing.
        /// </summary>
        WindowSetFacing = 201,
        /// <summary>
        /// Windowset sizing.
        /// </summary>
        WindowSetSizing = 202,
        /// <summary>
        /// Windowset tipto tip.
        /// </summary>
        WindowSetTipToTipMeasurementEntryType = 203,
        WindowSetTipToTipDimension = 204,
        WindowSetTipToTipDimensionDisplayOnly = 205,
        /// <summary>
        /// Each start coordinate has an override member on the next number: StartX 206 and 207,
        /// StartY 208 and 209; the end coordinates at 210 and 211 have none.
        /// </summary>
        WindowSetStartX = 206,
        WindowSetStartXOverride = 207,
        WindowSetStartY = 208,
        WindowSetStartYOverride = 209,
        WindowSetEndX = 210,
        WindowSetEndY = 211,

        /// <summary>
        /// Window question.
        /// </summary>
        WindowQuestion = 300,
        /// <summary>
        /// WindowQuestion (300) starts a block filled without gaps through WindowAppliedImage
        /// (311).
        /// </summary>
        WindowDimension = 301,
        WindowCommonQuestion = 302,
        WindowCommonDimension = 303,
        WindowGrilleType = 304,
        WindowGrillePattern = 305,
        WindowGrilleTypeQuestion = 306,
        WindowGrillePatternQuestion = 307,
        WindowFacing = 308,
        WindowGrilleConnectionPoints = 309,
        WindowStartX = 310,
        WindowAppliedImage = 311,

        /// <summary>
        /// Common question
        /// </summary>
        CommonQuestion = 400,
        /// <summary>
        /// The common grille members 402 to 405 order type, type question, pattern, pattern
        /// question, while the window members 304 to 307 put both types before both questions.
        /// </summary>
        CommonDimension = 401,
        CommonGrilleType = 402,
        CommonGrilleTypeQuestion = 403,
        CommonGrillePattern = 404,
        CommonGrillePatternQuestion = 405,

        /// <summary>
        /// Search options
        /// </summary>
        Brand = 500,
        WindowTreeNode = 501,
        PartTreeNode = 502,
        LayoutQuestion = 503,
        NomenclatureOrBrands = 504,
        MyFavorite = 505,
        ApplyLineDefaults = 506,

        /// <summary>
        /// Mull
        /// </summary>
        MullType = 600,
        /// <summary>
        /// Mull codes run 600 to 605; MullWidth and MullHeight sit apart at 984 and 985.
        /// </summary>
        MullOption = 601,
        MullValue = 602,
        MullCustomValue = 603,
        MullMirror = 604,
        MullExtensibleQuestion = 605,

        /// <summary>
        /// IsSpecialOrder opens the 700 block, and its notes member sits at 704, after the
        /// wrapping, room comment and product match members.
        /// </summary>
        IsSpecialOrder = 700,
        /// <summary>
        /// Shipping
        /// </summary>
        WrappingQuestion = 701,
        RoomComment = 702,
        ProductMatches = 703,
        IsSpecialOrderNotes = 704,

        NonemclatureBrandFilter = 800,
        
        /// <summary>
        /// StackingType (900) and CenterStacked (901) close the hundred-grouped blocks; the flat
        /// run that follows starts at 902.
        /// </summary>
        StackingType = 900,
        CenterStacked= 901,
        // Members the business logic names (appended).
        BaseProduct = 902,
        HorizontalProduct = 903,
        /// <summary>
        /// None is 906 and differs from NotSet (0): default(QuestionClass) and an unassigned field
        /// are NotSet, not None, and 904 and 905 have no member.
        /// </summary>
        None = 906,
        ProductCategoryQuestion = 907,
        ProductNomenclature = 908,
        ProductNomenclatureBrand = 909,
        ProductTypeQuestion = 910,
        VerticalProduct = 911,
        /// <summary>
        /// These tip-to-tip members sit in the flat run, apart from the tip-to-tip members at 102
        /// to 104 and 203 to 205, so a hundreds check does not group them.
        /// </summary>
        WindowGroupModifiedTipToTipDimension = 912,
        WindowGroupTipToTipMeasurementValue = 913,
        WindowSetRODimension = 914,
        WindowSetTipToTipMeasurementValue = 915,
        // Named by the configurator's screens (132).
        AnswerFree = 916,
        ComboPropertyDimension = 917,
        GrilleFree = 918,
        GrilleMultiChoice = 919,
        GrillePattern = 920,
        GrillePatternQuestion = 921,
        GrillePatternQuestionPatternOnly = 922,
        GrilleType = 923,
        GrilleTypeAndPattern = 924,
        LayoutDimension = 925,
        MultiChoice = 926,
        NoAnswer = 927,
        ProductSelectionBrandSelection = 928,
        ProductSelectionFamilySelection = 929,
        ProductSelectionLayoutSelection = 930,
        ProductSelectionSeriesSelection = 931,
        QuestionOrAnswerTypeDimension = 932,
        SingleDimensionWindow = 933,
        SubLayoutDimension = 934,
        // Named by the configurator's screens (132).
        ProductLabel = 935,
        // Named by the configurator's question control (132).
        BeginnerQuestionGroup = 936,
        BeginnerQuestion = 937,
        OptionPackQuestion = 938,
        ExpertQuestion = 939,
        Grille = 940,
        StandaloneGrille = 941,
        StandaloneGrilleType = 942,
        StandaloneGrillePattern = 943,
        AddOn = 944,
        Finish = 945,
        Note = 946,
        Divider = 947,
        Attachment = 948,
        // Named by the configurator's screens (132).
        Cascade_Product = 949,
        Coverage_Product = 950,
        DecimalFractionTextEntryGreaterThanZero = 951,
        DecimalTextEntryGreaterThanZero = 952,
        DimWindowCutOutWidth = 953,
        DimWindowSetCutOutWidth = 954,
        FilterFavorite = 955,
        GrillePatternNoDimensions = 956,
        GrilleTypeNoDimensions = 957,
        GroupBrandAndStyle = 958,
        HeightInput = 959,
        Image = 960,
        LayoutSizeRestrictions = 961,
        LegacyGrille = 962,
        MyFavorites = 963,
        /// <summary>
        /// NotSpecified takes 965, leaving 964 without a member.
        /// </summary>
        NotSpecified = 965,
        OtherWindowDefinitionWrapping = 966,
        ProductSelection = 967,
        Quote_Item_Description = 968,
        Service_Lead = 969,
        Single_Window = 970,
        Style = 971,
        SubConfigurator = 972,
        VentGroup = 973,
        WidthInput = 974,
        WindowDefinitionAndBreakoutWrapping = 975,
        WindowDefinitionWrapping = 976,
        WindowSet = 977,
        YesNoMaybeAnswer = 978,
        YesNoMaybeAnswerGrid = 979,
        YesNoMaybeAnswerWithDimension = 980,
        YesNoMaybeAnswerWithTextEntry = 981,
        YesNoMaybeGrid = 982,
        YesNoMaybeNoGridDimension = 983,
        // Named by the configurator's screens (132).
        MullWidth = 984,
        MullHeight = 985,
        // Named by 132's steps configurator (appended).
        ProductSelectionQuestion = ProductSelection,
        /// <summary>
        /// These alias names reuse existing values, for example HDimension and WidthInput are both
        /// 974, so Enum.GetName or ToString may give either name.
        /// </summary>
        FavoritesQuestion = MyFavorites,
        HDimension = WidthInput,
        VDimension = HeightInput,
        /// <summary>
        /// New members resume at 986, after MullHeight (985), and run to 994.
        /// </summary>
        SetFavoritesForProductsQuestion = 986,
        WindowGroupMenuQuestion = 987,
        WidthPositionQuestion = 988,
        HeightMullIncrementQuestion = 989,
        WidthMullIncrementQuestion = 990,
        HeightMullSizerWrappingGrilleQuestion = 991,
        HeightMullSizerWrappingScreenAndGrilleQuestion = 992,
        WidthMullSizerWrappingQuestion = 993,
        // Named by 132's steps configurator (appended).
        ModifyingProductSelect = 994
    }
}
