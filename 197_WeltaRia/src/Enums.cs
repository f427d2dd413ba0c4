using System;
using System.Windows.Controls;
using ZALDETIA.CommonLibrary;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Windows.Media.Imaging;
using System.ComponentModel;
using WeltaRia.BillOfMaterials;

namespace WeltaRia
{
    public enum AnsweredBy
    {
        User,
        Code,
        Initialization,
        UnAnswered,
        Preferences,
        GlobalChanges,
        Standard,
        System, Mirroring, Unknown, Individual, Default, None, BACKEND,
        Custom,
        Application, Conflicting, XML, PartNumberGlobalChange,
        AppliedStandard = Standard,
        DefaultConfiguratorPreference = Preferences,
        OrderUpdate = GlobalChanges,
        SpecSource = BACKEND,
        LayoutEngine = Default,
        LeftHand = Default,
        Either = User,
        NA = None,
        // Members the business logic names (appended).
        Back_End = BACKEND,
        Auto_Answer = 19,
        EngineeringRule = 20,
        FilterDefault = 21,
        Frontend = 22,
        PredictiveAnswer = 23,
        PreviouslySelectedAnswer = 24,
        ProductDefault = 25,
        QuestionDefault = 26,
        ReconstructWindowGroup = 27,
        UserSelection = 28,
        // 165's name for a question nobody answered.
        NotAnswered = UnAnswered
    }

    public enum AssemblyTypes
    {
        Complete,
        FrameOnly,
        SashOnly,
        GlassOnly,
        ScreenOnly,
        None
    }
    
    public enum AttributesTableFormat
    {
        Original,
        Internationalized,
        Classic = Original,
        Pivot = Original,
        Format2 = Original,
        Modernized = Internationalized,
        Normalized = Internationalized,
        Unicode = Internationalized
    }
    
    public enum AttributesTableType
    {
        Attributes,
        AttributesPricing,
        All,
        ATTR_TABLE_TYPE_ATTRIBUTES = Attributes,
        ATTR_TABLE_TYPE_PRICING_ATTRIBUTES = AttributesPricing,
        Pricing = AttributesPricing
    }

    public enum AvailableStepQuestionTypes
    {
        WindowQuestion,
        WrappingQuestion,
        WindowGroupDimension,
        WindowSetDimension,
        WindowDimension,
        GrilleAppQuestion,
        GrillePatternQuestion,
        GrilleQuestion,
        ExtensibleMullQuestion,
        MullQuestion,
        GeneralQuestion,
        WindowSetProperty,
        SpecialConfigurator,
        SpecialConfigurator_EW,
        SpecialConfigurator_LiteApp,
        ExtensibleMull = ExtensibleMullQuestion,
        GrilleApp = GrilleAppQuestion,
        GrillePattern = GrillePatternQuestion,
        Grille = GrilleQuestion,
        Question = WindowQuestion,
        Wrapping = WrappingQuestion,
        // Members the business logic names (appended).
        GrilleDetailsQuestions = 15,
        GrilleTypeQuestion = 16,
        MullExtensibleQuestion = 17,
        OrderAndRoomCaptureQuestions = 18,
        WindowSetQuestion = 19
    }

    public enum CalculateStartYsVersions
    {
        Original,
        AddSideBySide,
        None,
        GroupedPositions,
        MulledOnly,
        StartYsDoneWithDrawMeCalls,
        ShelfPosition,
        // Members the business logic names (appended).
        V2 = 7,
        Version0 = 8,
        Version1 = 9
    }

    public enum CommonLock
    {
        Locked,
        Unlocked,
        CheckWindowQuestions,
        Default,
        SetToValue,
        AutoScale,
        Confirmation, UseLockingProperty,
        AlwaysLocked = Locked,
        AlwaysUnLocked = Unlocked,
        // Members the business logic names (appended).
        LockCommon = 8,
        OnCommon = 9
    }

    public enum CommonLogicValues
    {
        Normal,
        VisibleOnOne,
        AlwaysDisplay,
        NeverDisplay,
        None,
        Auto,
        Manual,
        CalculatedNonEditable,
        SometimesVisible, CommonIfPossible, VisibleInBothCommonOnly, ClearAlwaysVisible, ClearSometimesVisible, ExistenceOnly,
        Relevant = AlwaysDisplay,
        AlwaysVisible = AlwaysDisplay,
        NeverVisible = NeverDisplay,
        // Members the business logic names (appended).
        ALWAYS_DISPLAY = AlwaysDisplay,
        Common = 14,
        Display = 15,
        ReadyOnly = 16,
        VisibilityHide = 17
    }

    public enum CompiledPKDLLTypes
    {
        VSA,
        VBNET,
    }

    public enum CustomLocation
    {
        Top,
        Side,
        Both,
        None,
        Upper = Top,
        Side1 = Top,
        Lower = Side,
        Side2 = Side,
        All = Both
    }
    
    public enum DaylightOpeningOffsetType
    {
        HeadOffset,        
        SideOffset,
        SillOffset,
        LeftSideOffset,
        RightSideOffset,
    }

    public enum DecDefaultViewDataOptions
    {
        None,
        BomFlat,
        BomMultiText,
        BomMultiForm,
        BomMultiXml,
        Pricing,
        WindowInformation,
        SizingCalculations,
    }

    public enum DllTypes
    {
        Window,
        WindowSet,
        Parametric,
        Grille,
    }

    public enum DrawingSectionType
    {
        Drawing,
        Photo,
    }
    
    public enum EntryDoorCallSizeFilterLevel
    {
        Door,
        Sidelite,
    }

    public enum EntryDoorQuestionCategories
    {
        NotSet = 0,
        Glass,
        Slab,
        GlassDefinitionSize = Glass,
        MainGlass = Glass
    }

    public enum ExpandedState
    {
        Expanded,
        Collapsed,
        Normal = Expanded,
        // Members the business logic names (appended).
        DEFAULT_TO_EXPANDED = 2
    }

    /// <summary>
    /// Backed by a byte, so only values from 0 to 255 fit.
    /// </summary>
    public enum ExtraFieldBaseType : byte
    {
        Question = 0,
        Answer = 1,
    }

    public enum FacingTypes
    {
        Left,
        Right,
        NotSupported,
        DoNotChange,
        Exterior,
        Interior,
        Unknown = NotSupported,
        Paired = NotSupported,
        // Members the business logic names (appended).
        Backface = 6,
        DoesNotFace = 7,
        Frontface = 8,
        Inside = 9,
        Inward = 10,
        None = 11,
        Outside = 12,
        Outward = 13,
        Unspecified = 14
    }

    /// <summary>
    /// Byte-backed; NotSpecified is kept apart from Unavailable so that an absent setting is not
    /// read as unavailable.
    /// </summary>
    public enum FlankerCallSizeAvailability : byte
    {
        Unavailable = 0,
        Available = 1,
        NotSpecified = 2,
        InsideHardware = 3,
        ShowBoth = 4,
        Default = NotSpecified,
        Exclusion = Unavailable,
        NonFlankerSizeAvailable = Available
    }

    public enum GeneralShapeTypesApp
    {
        NotSet = 0,
        Rectangle = 1,
        Polygon = 2,
        Radius = 3,
        Special = 4,
    }

    public enum GrilleBarFillType
    {
        Solid,
        None,
        SolidNoBorder,
        FILLED, HOLLOW, SOLIDHATCH
    }

    public enum GrilleBarTypes
    {
        Vertical,
        Horizontal,
        Other,
        Radius,
        Hub,
        Surround,
        LineLeft, LineRight, Concentric, POLYGON,
        Left,
        Maximum,
        Modular,
        Single,
        Sticking,
        StraightLine,
        Top,
        Trapezoid
    }

    public enum GrilleQuestionType
    {
        GrilleType,
        GrillePattern,
        Apps = GrilleType,
        Patterns = GrillePattern,
    }
    
    internal interface IAnswerGridCell
    {
        double ImageWidth { get; set; }
        double ImageHeight { get; set; }
        string DisplayText { get; set; }
        WindowCallSizeAnswer CallSizeAnswer { get; set; }
        string ImageName { get; set; }
    }

    internal interface IAnswerGrid<T, U> 
        where T : IAnswerGridCell
        where U : ObservableCollection<string>
    {
        List<U> Widths { get; set; }
        List<U> Heights { get; set; }
        U Header { get; set; }
        string WidthsHeader { get; set; }
        string HeightsHeader { get; set; }
        List<List<T>> Answers { get; set; }

    }
    
    public interface ICommonQAndA
    {
        AnswerList Answers { get; set; }
        Answer CurrentAnswer { get; set; }
        QuestionTypes QuestionType { get; set; }
        CommonLogicValues CommonLogicValue { get; set; }
        bool Visible { get; set; }
        bool Locked { get; set; }
        string BackendName { get; set; }
        CommonLock CommonLocked { get; set; }
    }

    public interface ICommonQAndA2 : ICommonQAndA
    {
        AnsweredBy AnsweredBy { get; set; }
    }

    public interface IInfoLinkEntity
    {
        string InfoLinkURL { get; set; }
        string InfoLinkIconURL { get; set; }
        string InfoLinkToolTipMessage { get; set; }
        bool InfoLinkDefined();
        bool InfoLinkIconDefined();
        bool InfoLinkToolTipMessageDefined();
    }

    /// <summary>
    /// A mulled unit is placed by its start and end coordinates, and the mull lists hold the mulls
    /// on each of its four sides.
    /// </summary>
    public interface IMulled
    {
        Guid ID { get; }

        float StartX { get; }
        float StartY { get; }

        float EndX { get; }
        float EndY { get; }
        float Width { get; }
        float Height { get; }
        /// <summary>
        /// Checks whether the unit's X extent shares any part of the given range.
        /// </summary>
        bool OverlapsX(float RangeStartX, float RangeEndX);
        bool OverlapsY(float RangeStartY, float RangeEndY);

        MullList LeftMulls { get; }
        MullList RightMulls { get; }
        MullList TopMulls { get; }
        MullList BottomMulls { get; }
    }

    public interface IProductDefinition
    {
        int ProductTypeID { get; }
        ProductTypes ProductType { get; }
        int BaseProductTypeID { get; }
        ProductTypes BaseProductType { get; }
        int ShapeID { get; }
        WindowTypes Shape { get; }
        int SeriesID { get; }
        string SeriesName { get; }
        int ProductConfigurationID { get; }
        ProductConfigurations ProductConfiguration { get; }
    }

    public interface IStandardSizeRecommendation
    {
        string Description { get; set; }
        double Price { get; set; }
        string PriceLabel { get; set; }
        string HeightText { get; set; }
        string WidthText { get; set; }
        BitmapImage Image { get; set; }
        /// <summary>
        /// For example, a target of 36 by 48 and a recommendation of 35 by 50 would differ by 1 in
        /// width and 2 in height, if the differences are absolute.
        /// </summary>
        float TotalDifference { get; set; } // Total difference between target height and width and recommendation height and width
        float LargestDifference { get; set; }
        float NextLargestDifference { get; set; }
        float WidthDifference { get; set; }
        float HeightDifference { get; set; }
        bool IsLargerThanIdeal { get; set; }
        bool ContainsCustomSizes { get; set; }
        bool IsSelected { get; set; }
        List<IStandardSizeRecommendationAward> Awards { get; set; }
    }

    public interface IStandardSizeRecommendationAward
    {
        BitmapImage Image { get; set; }
        string Name { get; set; }
        StandardSizeRecommendationAwardTypes Type { get; set; }
    }

    public interface IStandardSizeRecommendationCollection
    {
        ObservableCollectionAsync<IStandardSizeRecommendation> Recommendations { get; set; }
        string MissingDimensionsMessage { get; set; }
        ObservableCollectionAsync<string> MissingDimensions { get; set; }
        string NoRecommendationsMessage { get; set; }
        string RecommendationsFilteredMessage { get; set; }
        bool GenerationIsComplete { get; set; }
        float TargetWidth { get; set; }
        float TargetHeight { get; set; }
        string TargetWidthName { get; set; }
        string TargetHeightName { get; set; }
        List<IStandardSizeRecommendationAward> Awards { get; set; }
    }

    public interface IStandardSizeRecommendationFilterTolerance
    {
        float Tolerance { get; }
        string Display { get; }
    }

    /// <summary>
    /// Properties and IsAscending pair up by index, so both lists need the same length.
    /// </summary>
    public interface IStandardSizeRecommendationSortMethod
    {
        List<string> Properties { get; }
        List<bool> IsAscending { get; }
        string Display { get; }
        /// <summary>
        /// Custom comparer used for sorting; it may stand in for the property list.
        /// </summary>
        System.Collections.IComparer CustomComparer { get; }
    }

    public enum LayoutQuestionTypes
    {
        NumberWide,
        NumberHigh,
        Other,
        Look,
        // Members the business logic names (appended).
        FramedWidth = 4,
        NumberWideSide = 5,
        WindowWidthDecimal = 6
    }

    public enum LimitationUserTypes
    {
        External,
        Manufacturer,
    }

    public enum LookConfigurations
    {
        Columns,
        Rows,
        Custom,
        Matrix,
        Stitched,
        Horizontal = Columns
    }

    public enum LookStatusFlag
    {
        NoAction,
        ApplyRecommendation,
        FillLook,
        BaseLookRatiosChanged
    }
    
    public enum MeasurementTypes
    {
        Width,
        Height,
        Other,
        CalloutWidth,
        CalloutHeight,
        Radius,
        ShortSide,
        HeadLength,
        Face,
        CalloutFace,
        SashSplit,
        CustomSashSplit,
        FacingDirection,
        MinorRadius,
        MajorRadius,
        MinorAngle,
        MajorAngle,
        XAxis,
        YAxis,
        RadiusPointOffset,
        RoofPitchEntry,
        RoofPitchRise,
        RoofPitchRun,
        PitchOffset,
        PitchAngle,
        PitchedHeadLength,
        SideLength,
        AngleOfDeflection,
        Projection,
        LocationEntry,
        Location,
        HorizontalDistance,
        WallPanelCount,
        WallRowCount,
        WidthSizing,
        HeightSizing,
        SizingMethod,
        MeasurementType,
        ManageSizing,
        WidthRatio,
        HeightRatio,
        StandardSizeRecommendation,
        FabricWidth,
        HasPercentage,
        Lookup,
        Normal,
        Scalable,
        SpecialShapeCornerMullFractional,
        horzmisc,
        sill,
        Both,
        MT_CallHeight = CalloutHeight,
        MT_CallWidth = CalloutWidth,
        // Members the business logic names (appended).
        ActualWidthMeasurement = 51,
        CallHeight = 52,
        CallWidth = 53,
        EuroOpenHerraje = 54,
        GlideHerraje = 55,
        HeightMeasurement = 57,
        MULL = 58,
        WidthMeasurement = 59
    }

    public enum MirrorMullTypes
    {
        No,
        Yes,
        NotSpecified,
        Always, UserChooses
    }

    public enum MullCustomAnswer
    {
        AlwaysAddCustomAnswer,
        DoNotAddCustomAnswer,
        Default,
    }

    public enum MullOrientations
    {
        Vertical,
        Horizontal,
        Undefined,
        Door,
        Hmull = Horizontal,
        Vmull = Vertical,
        Interior = Horizontal,
        // Members the business logic names (appended).
        Horizonal = Horizontal
    }

    /// <summary>
    /// The explicit values are fixed, so renumbering would change the meaning of any stored values.
    /// </summary>
    public enum MullQuestionTypes
    {
        MultiChoiceNumeric = 0,
        FreeNumeric = 1,
        MultiChoiceAndFree = 2,
        Locked = 3,
        Classic, NTypes,
        Answered,
        Best,
        NotQuestion,
        Dynamic = FreeNumeric,
        Numeric = FreeNumeric,
        Standard = MultiChoiceNumeric,
        Options = MultiChoiceNumeric
    }

    /// <summary>
    /// The explicit values are fixed, so they must not be renumbered.
    /// </summary>
    public enum MullTypes
    {
        AlignedWith = 0,
        FactoryMull = 1,
        FieldMull = 2,
        CommonFrame = 3,
        Horizontal, None, Custom,
        CornerMull,
        Groove,
        Joint,
        LeftMull,
        MedianMull,
        PostMull,
        PreMull,
        RightMull,
        Structural,
        Sash,
        Vertical,
        Wrap,
        CurrentRow = AlignedWith,
        Height = AlignedWith,
        Dynamic = Custom,
        Unknown = None,
        // Members the business logic names (appended).
        CustomMull = 19,
        Default = 20
    }

    /// <summary>
    /// Top, Bottom and Left take 0, 1 and 2, but Right is set to 4, so the members are not
    /// contiguous and 3 is not a named side.
    /// </summary>
    public enum MullingSides
    {
        Top,
        Bottom,
        Left,
        Right = 4,
        Upper = Top,
        Lower = Bottom
    }

    /// <summary>
    /// NotSet is 0, so a default-initialized field reads as NotSet.
    /// </summary>
    public enum MullingWorkflows
    {
        NotSet = 0,
        StandardStacking = 1,
        CustomMullingGrid = 2,
        AddSideBySide = 3,
        SunRoom = 4,
        StainedGlass = 5,
        Solar,
        Intelligent,
        PKManaged,
        SingleFrame,
        StandardStack = StandardStacking,
        SidebySide = AddSideBySide,
        // Members the business logic names (appended).
        CustomMulling = 10,
        DesignWindows = 11,
        DesignWindowset = 12,
        FullySpecified = 13,
        MullingGrid = 14,
        MullingInTheTree = 15,
        Normal = 16,
        ProvideDimensions = 17,
        Stacked = 18,
        Stacking = 19,
        Standard = 20,
        // Members the business logic names (appended).
        StackingMulling = 21
    }

    public enum NomenclatureRoles
    {
        ProductSearch,
        Assessment,
        GuidedProductSelection,
        View,
        MullType1,
        // Members the business logic names (appended).
        AssessmentDefaults = 5,
        None = 6,
        NotApplicable = 7,
        ProductSearchNomenclature = 8,
        ProductSelectionNomenclature = 9,
        historical = 10
    }
        
    public enum PKConversionErrorLevels
    {
        Error,
        Warning,
        FatalError,
        Unit,
        Information,
        NoDefaultAnswer,
        RemovedAnswer,
        RequiresInput
    }
    
    public enum PKConversionErrorsType
    {
        Question,
        Dimension,
        QuestionAnswer,
        DimensionAnswer,
        LayoutQuestion,
        LayoutQuestionAnswer,
        QuestionGroup,
        AnswerRemoved, QuestionRemoved,
        Mull,
        QuestionAdded,
        // Members the business logic names (appended).
        AnswerMissing = 11,
        QuestionMissing = 12
    }

    public enum PKDataMethods
    {
        DetermineFromPKVersion,
        DBDriven,
        FromPK,
        CLEAR_TEXT_XML = DBDriven,
        DBContent = DBDriven,
        DBRetrieved = DBDriven,
        Database = DBDriven,
        USE_DB = DBDriven,
        tSQLHelperFunctions = DBDriven,
        PKDataMethods_SQLCE = DBDriven,
        Local = DBDriven,
        GetSQLReady = DBDriven,
        RAPTOR_DB = FromPK,
        Injected = FromPK,
        PKDataMethods_Injected = FromPK,
        FullyPKGenerated = FromPK,
        PKDLL = FromPK,
        USE_XML = FromPK,
        DLLBusinessLogic = FromPK,
        PackageKiteObject = FromPK
    }

    public enum ParametricItemType
    {
        None,
        StringString,
        StringFloat,
    }

    public enum PerformanceDataVisibility
    {
        AlwaysHide,
        AlwaysShow,
        HideIfEmpty,
    }

    public enum PerformanceRatingDefinitionVisibility
    {
        Always,
        Never,
        OnValue,
    }

    public enum PerformanceRatingValueType
    {
        Image,
        Text,
    }
    
    public enum PricingVariableDimensions
    {
        NotSet,
        Frame,
        Glass,
        RoughOpening,
        Wrapping,
        WindowGroup,
        SubUnit,
        Sash,
        Windowset,
        Mull, SplitSash, GrilleApplication
    }
    
    /// <summary>
    /// The members have implicit values in declaration order, so any insertion shifts every later
    /// value.
    /// </summary>
    public enum ProductConfigurations
    {
        Standard, Bay, Bow, Transom, SingleSidelite, DoubleSidelite, GardenWindow, Stack, SkyWall, CommonFrame, CornerUnit,
        NotSpecified = -1,
        None = NotSpecified,
        none = NotSpecified,
        AnyConfiguration = NotSpecified
    }

    /// <summary>
    /// The numbers are explicit and stored by value, so new members go at the end with new numbers
    /// and existing numbers are never reused.
    /// </summary>
    public enum ProductTypes : int
    {
        NotSpecified = 0,
        DirectSet = 1,
        SashSet = 2,
        Casement = 3,
        FixedCasement = 4,
        Awning = 5,
        FixedAwning = 6,
        Hopper = 7,
        FixedHopper = 8,
        SingleHung = 9,
        FixedSingleHung = 10,
        DoubleHung = 11,
        FixedDoubleHung = 12,
        TripleHung = 13,
        FixedTripleHung = 14,
        SingleSlider = 15,
        FixedSingleSlider = 16,
        DoubleSlider = 17,
        FixedDoubleSlider = 18,
        TripleSlider = 19,
        FixedTripleSlider = 20,
        QuadSlider = 21,
        FixedQuadSlider = 22,
        FrenchCasement = 23,
        DoubleSlidingDoor = 24,
        TripleSlidingDoor = 25,
        QuadSlidingDoor = 26,
        SlidingDoorSidelite = 27,
        GardenDoor = 28,
        GardenDoorSidelite = 29,
        SwingingDoor = 30,
        DoubleSwingingDoor = 31,
        TripleSwingingDoor = 32,
        QuadSwingingDoor = 33,
        SwingingDoorSidelite = 34,
        EntryDoor = 35,
        DoubleEntryDoor = 36,
        TripleEntryDoor = 37,
        QuadEntryDoor = 38,
        EntryDoorSidelite = 39,
        StormDoor = 40,
        DoubleStormDoor = 41,
        TripleStormDoor = 42,
        QuadStormDoor = 43,
        SixInchBlockDirectSet = 44,
        SixInchBlockCasement = 45,
        EightInchBlockDirectSet = 46,
        EightInchBlockCasement = 47,
        PocketDoor = 48,
        PocketDoorSidelite = 49,
        StileAndRailDoor = 50,
        DoubleStileAndRailDoor = 51,
        TripleStileAndRailDoor = 52,
        QuadStileAndRailDoor = 53,
        StileAndRailDoorSidelite = 54,
        SingleAstragalTransom = 55,
        DoubleAstragalTransom = 56,
        TripleAstragalTransom = 57,
        QuadAstragalTransom = 58,
        SingleDutchDoor = 59,
        DoubleDutchDoor = 60,
        TripleDutchDoor = 61,
        QuadDutchDoor = 62,
        DutchDoorSidelite = 63,
        SingleSlidingDoor = 64,
        DoublePocketDoor = 65,
        MultiSlidingDoor = 66,
        MultiPocketDoor = 67,
        MultiBiFoldDoor = 68,
        TiltTurnWindow = 69,
        TiltTurnSingleDoor = 70,
        TiltTurnDoubleDoor = 71,
        TiltTurnTripleDoor = 72,
        TiltTurnQuadDoor = 73,
        TiltTurnSidelite = 74,
        GarageDoor = 75,
        Post = 76,
        Louver = 77,
        DoubleHungSashKit = 78,
        SingleHungSashKit = 79,
        RoofPanel = 80,
        FillerPanel = 81,
        EmptyPanel = 82,
        Accessory = 83,
        InswingDoor = 84,
        DoubleInswingDoor = 85,
        TripleInswingDoor = 86,
        QuadInswingDoor = 87,
        InswingDoorSidelite = 88,
        OutswingDoor = 89,
        DoubleOutswingDoor = 90,
        TripleOutswingDoor = 91,
        QuadOutswingDoor = 92,
        OutswingDoorSidelite = 93,
        InswingEntryDoor = 94,
        DoubleInswingEntryDoor = 95,
        TripleInswingEntryDoor = 96,
        QuadInswingEntryDoor = 97,
        InswingEntryDoorSidelite = 98,
        OutswingEntryDoor = 99,
        DoubleOutswingEntryDoor = 100,
        TripleOutswingEntryDoor = 101,
        QuadOutswingEntryDoor = 102,
        OutswingEntryDoorSidelite = 103,
        MiteredCorner = 104,
        InswingCasement = 105,
        InswingFrenchCasement = 106,
        PushOutCasement = 107,
        PushOutFrenchCasement = 108,
        Skylight = 109,
        Custom = 110,
        AluminumBlind = 111,
        WoodBlind = 112,
        FauxWoodBlind = 113,
        VinylBlind = 114,
        VerticalBlind = 115,
        RollerShade = 116,
        NaturalAndWovenRomanShade = 117,
        FabricRomanShade = 118,
        CellularBlind = 119,
        ExteriorRollUpShade = 120,
        VinylShutter = 121,
        WoodShutter = 122,
        FauxShutter = 123,
        FabricOnly = 124,
        VanesOnly = 125,
        ValanceOnly = 126,
        HeadrailOnly = 127,
        SlabOnly = 128,
        PleatedShade = 129,
        SlidingPanel = 130,
        BypassDoor = 131,
        DoubleBypassDoor = 132,
        TripleBypassDoor = 133,
        QuadBypassDoor = 134,
        MultiBypassDoor = 135,
        Roofing = 136,
        Gutters = 137,
        Insulation = 138,
        Siding = 139,
        Bath = 140,
        Shower = 141,
        PushOutAwning = 142,
        TiltSingleSlider = 143,
        None = NotSpecified,
        AnyProductType = NotSpecified
    }
    
    /// <summary>
    /// Answer kinds equal the matching question kind plus 100, so WindowDimension 3 pairs with
    /// WindowDimensionAnswer 103. Question kinds without an answer form have no 1xx entry.
    /// </summary>
    public enum QuestionExtraFieldType : int
    {
        None = 0,
        Window = 1,
        Wrapping = 2,
        WindowDimension = 3,
        WindowsetDimension = 4,
        GrilleApp = 5,
        GrilleAppQuestion = 6,
        GrillePattern = 7,
        GrillePatternQuestion = 8,
        MullType = 9,
        MullOption = 10,
        MullValue = 11,
        MullCustomValue = 12,
        MullExtensibleQuestion = 13,
        MullMirror = 14,
        WindowGroupDimension = 15,
        WindowsetLayout = 16,
        WindowAnswer = 101,
        WrappingAnswer = 102,
        WindowDimensionAnswer = 103,
        WindowsetDimensionAnswer = 104,
        GrilleAppQuestionAnswer = 106,
        GrillePatternQuestionAnswer = 108,
        MullExtensibleQuestionAnswer = 113,
        WindowGroupDimensionAnswer = 115,
        WindowsetLayoutAnswer = 116,
    }
    
    /// <summary>
    /// The explicit values are fixed, so they must not be renumbered.
    /// </summary>
    public enum QuestionTypes
    {
        MultiChoiceNumeric = 0,
        FreeNumeric = 1,
        FreeText = 2,
        MultiChoiceText = 3,
        Separator,
        Combo_Edit, Combo_NoEdit, TextBox, RadioButton, List, Remark, SingleChoice, Continuous, Discrete, Integer, String,
        Numeric = FreeNumeric,
        WholeNumeric = MultiChoiceNumeric,
        MultipleChoice = MultiChoiceText,
        OptionBox = FreeText,
        PercentageQuestion = FreeNumeric,
        ValueQuestion = MultiChoiceNumeric,
        RepeaterQuestion = MultiChoiceText,
        BooleanQuestion = FreeText,
        estFreeNumeric = FreeNumeric,
        estFreeString = FreeText,
        // Members the business logic names (appended).
        Alphanumeric = 16,
        Answer = 17,
        AnswerList = 18,
        Answered = 19,
        Boolean = 20,
        BooleanValue = 21,
        Checkbox = 22,
        Choice = 23,
        Combo = 24,
        ComboBox = 25,
        Dimension = 26,
        Float = 27,
        FloatValue = 28,
        FreeEntryNumeric = 29,
        FreeForm = 30,
        FreeNumericOrNull = 31,
        InchesOrFractionOnly = 32,
        InputFromList = 33,
        MullIntUniqueSelectionCommonLogic = 34,
        Multi = 35,
        MultiChoice = 36,
        MultiSelect = 37,
        NumberFractional = 38,
        OpenText = 39,
        Pick = 40,
        PickCheckBox = 41,
        PickList = 42,
        SelectOne = 43,
        SelectOneOrNone = 44,
        SetList = 45,
        StringValue = 46,
        Text = 47,
        TextSelect = 48,
        TypeAnswerDoubleInput = 49,
        TypeAnswerIntegerInput = 50,
        TypeAnswerList = 51,
        TypeAnswerText = 52,
        editablemenu = 53,
        multichoicemenu = 54,
        Note = 55,
        MultiColumnCombo = 56,
        enumNumeric = MultiChoiceNumeric,
        enumText = MultiChoiceText
    }

    public enum QuickCodeTypes
    {
        Normal,
        WindowsetXML,
        WindowSetNoXML,
        FullyConfigured,
        WindowStandards = WindowsetXML,
        WSQC = WindowsetXML,
        MiscItems = WindowSetNoXML,
        WSQC2 = WindowSetNoXML,
        UnconfiguredQuickCode = Normal,
        Standard = Normal,
        FullyConfiguredQuickCode = FullyConfigured,
        WindowSetStandard = FullyConfigured,
        // Members the business logic names (appended).
        Standard2 = 4,
        WindowGroup = 5,
        WindowStandard = 6,
        ProductTreeSelect = 7
    }

    public enum RatingComparisonType
    {
        NegativeWithPositiveTieBreaker,
        PositiveWithNegativeTieBreaker,
        OverallWithPositiveThenNegativeTieBreaker,
        OverallWithNegativeThenPositiveTieBreaker,
    }

    public enum RatingDimensionType
    {
        Frame,
        Glass,
        Panel,
        Overall,
        RoughOpeningOverall,
    }

    public enum RatingLookupType
    {
        None,
        PositiveNegative,
        PositiveOnly,
        NegativeOnly,
        OverallRating,
    }
    
    /// <summary>
    /// The explicit values are fixed, so they must not be renumbered.
    /// </summary>
    public enum RatioTypes
    {
        EqualSplit = 0,
        SpecifyFlankers = 1,
        SpecifyCenter = 2,
        SpecifyLeftOrBottom = 3,
        SpecifyRightOrTop = 4,
        SpecifyRatios = 5,
    }

    public enum RoundingDirectionsApplication
    {
        None,
        Nearest,
        Up,
        Down,
    }
    
    public enum SegmentTypes
    {
        Line,
        Radius,
    }

    public enum StackingTypes
    {
        NotSet,
        OneWide,
        MatchLowerUnit,
        Custom,
        CenterDualMullWithOneWindow,
        Stacked,
        None = NotSet,
        SideBySide = OneWide,
        MatchProportions = MatchLowerUnit,
        CustomAlignment = Custom,
        // Members the business logic names (appended).
        One_Wide = OneWide,
        BottomCenter = 6,
        Match = 7,
        // 165's name for matching the lower unit (its stacking rules preselect Match for it).
        Inline = MatchLowerUnit
    }
    
    public enum StandardSizeRecommendationAwardTypes
    {
        Other,
        BestFit,
        BestPrice,
    }

    public enum StandardTypes
    {
        WindowBased,
        DimensionBased,
        WindowSetStandard = WindowBased,
        WindowSetStandards = WindowBased,
        StandardSet = DimensionBased,
        Stack = DimensionBased,
        GroupStandards = DimensionBased,
        // Members the business logic names (appended).
        WindowGroupStandard = 2,
        windowset = 3,
        // Named by 165's standard images generator.
        NewWindow = 4
    }

    public enum StandardWindowLocations
    {
        NotSpecified,
        Standard,
        LeftFlank,
        RightFlank,
        LeftCenter,
        RightCenter,
        Center,
        Top,
    }

    /// <summary>
    /// The explicit values are fixed, and NotSpecified 0 is the default.
    /// </summary>
    public enum SubUnitTypes
    {
        NotSpecified = 0,
        Glass = 1,
        Sash = 2,
        Slab = 3,
        WoodPanel = 4,
        Rail = 5,
        Stile = 6,
        StileRailContainer = 7,
        IntermediateRail = 8,
        IntermediateStile = 9,
        ContinuousIntermediateRail = 10,
        StileAndRailDoorSystem = 11,
        GarageDoorSection = 12,
        GarageDoorPanel = 13,
        TipToTipLayer = 14,
        Panel = 15,
        Insert = 16,
        Normal, None,
        SubUnit,
        Unknown = NotSpecified,
        // Members the business logic names (appended).
        Fixed = 20,
        NotSubUnit = 21
    }

    /// <summary>
    /// The explicit values are fixed, so they must not be renumbered.
    /// </summary>
    public enum TQWinAssessmentTypes
    {
        None = 0,
        Main = 1,
        Mulled = 2,
        Unknown = None,
        // Members the business logic names (appended).
        AssessmentOnly = 3,
        OrderEntry = 4,
        Stacked = 5,
        StackedLevel = 6,
        Unit = 7,
        UnitLevel = 8
    }

    /// <summary>
    /// The explicit values are fixed, and NotSpecified 0 is the default.
    /// </summary>
    public enum TemplateTypes
    {
        NotSpecified = 0,
        Series = 1,
        ProductType = 2,
        Shape = 3,
        ProductConfiguration = 4,
        BaseProductType = 5,
        SubUnitType = 6,
        SeriesFamily = 7,
        Product = ProductType,
        SubUnit = SubUnitType
    }

    /// <summary>
    /// The explicit values are fixed, and FrameSize 0 is the default for an unset field.
    /// </summary>
    public enum TipToTipTypes : int
    {
        FrameSize = 0,
        Masonry = 1,
        RoughOpening = 2,
        BrickMould = 3,
        SashOpening = 4,
        Glass = 5,
        InsideJamb = 6,
        Screen = 7,
        Grille = 8,
        UpperSashOnly = 9,
        LowerSashOnly = 10,
        Custom1 = 11,
        Custom2 = 12,
        CallSize = 13,
        None,
        All,
        JamToJam,
        DimensionAngleSide,
        DimensionAngleSideDefault,
        // Members the business logic names (appended).
        ALLCalc = 19,
        FrameNTipToRO = 20,
        FrameToRO = 21,
        NexCalc = 22,
        Per40984 = 23,
        RO = 24,
        ROCalc = 25,
        ROToFrame = 26,
        ROToFrameNT = 27,
        SDForm = 28,
        SROForm = 29
    }


}
