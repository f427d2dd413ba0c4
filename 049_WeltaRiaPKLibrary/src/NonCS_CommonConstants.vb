' Holds the settings the PK libraries read as compile-time constants: library IDs and names,
' geometric tolerances, drawing-order numbers, on/off feature flags, and the backend names of
' layers, sub-units, questions, dimensions and answers that scripts match by exact text. The
' compiler copies a Const value into each assembly that reads it, so a change here reaches another
' assembly only after that assembly is rebuilt. A Const can't hold a Color or a list, so those
' values are Shared ReadOnly members. The properties near the end build their collections from the
' string constants above, so renaming a dimension here also changes what those lists contain.
Imports System.Drawing

''' <summary>
''' Nothing in this class belongs to an instance. Each Const is implicitly Shared and the other
''' fields and properties are declared Shared, so members are read as NonCS_CommonConstants.Name
''' without creating an object. The nested enums are reached the same way, for example
''' NonCS_CommonConstants.DrawingLayerTypes.
''' </summary>
Public Class NonCS_CommonConstants

#Region "PK Library Constants"
    'IMPORTANT: If you need to add a constant for another Library Level, follow the code organization below and create a new constant file
    'under the "Constants" sub-directory.
    '
    'The shared constants are either not dependent on calculation to acquire the value or the library relies on constants to be set prior to usage.

    'PK Constants - Library IDs for Libraries with commonly used services
    Public Const PKLib_NonCS_ConstantsLibraryID As Integer = 1
    ''' <summary>
    ''' The asterisk marker is part of the stored text, so any comparison against this library name
    ''' has to include the marker. The ID of 1 stands apart from the 205 to 240 block used by the
    ''' other libraries.
    ''' </summary>
    Public Const PKLib_NonCS_ConstantsLibraryName As String = "NonCS_ConstantsAndDefinitions_**DO_NOT_MODIFY**"
    ''' <summary>
    ''' Holds the same text as the name of the class it sits in. It is a literal, not a reference to
    ''' the type, so renaming the class leaves this string at the old name.
    ''' </summary>
    Public Const PKLib_NonCS_ConstantsLibraryClassName As String = "NonCS_CommonConstants"

    ''' <summary>
    ''' From here the library IDs rise in steps of five, from 205 to 240. Each ID is paired with a
    ''' library name and a class name. A new entry needs an ID that none of these uses, so that each
    ''' ID still belongs to one library.
    ''' </summary>
    Public Const PKLib_InitialSetupLibraryID As Integer = 205
    Public Const PKLib_InitialSetupLibraryName As String = "WindowsetInitialSetup"
    Public Const PKLib_InitialSetupLibraryClassName As String = "WindowsetInitialSetup"

    ''' <summary>
    ''' Question filtering at 210 and dimension logic at 215 follow the setup entry's pattern: the
    ''' name and the class name hold identical text.
    ''' </summary>
    Public Const PKLib_QuestionFilteringLibraryID As Integer = 210
    Public Const PKLib_QuestionFilteringLibraryName As String = "WindowQuestionFiltering"
    Public Const PKLib_QuestionFilteringLibraryClassName As String = "WindowQuestionFiltering"

    Public Const PKLib_DimensionLogicLibraryID As Integer = 215
    Public Const PKLib_DimensionLogicLibraryName As String = "WindowDimensionLogic"
    Public Const PKLib_DimensionLogicLibraryClassName As String = "WindowDimensionLogic"

    Public Const PKLib_DrawingLogicLibraryID As Integer = 220
    Public Const PKLib_DrawingLogicLibraryName As String = "WindowDrawing"
    Public Const PKLib_DrawingLogicLibraryClassName As String = "WindowDrawing"

    ''' <summary>
    ''' Here, unlike the entries above, the library name and the class name differ: Limitations
    ''' against CalcLimitations. Code that needs the class has to read the ClassName constant, not
    ''' the Name one.
    ''' </summary>
    Public Const PKLib_LimitationsLibraryID As Integer = 225
    Public Const PKLib_LimitationsLibraryName As String = "Limitations"
    Public Const PKLib_LimitationsLibraryClassName As String = "CalcLimitations"

    Public Const PKLib_DescriptionLibraryID As Integer = 230
    Public Const PKLib_DescriptionLibraryName As String = "Description"
    Public Const PKLib_DescriptionLibraryClassName As String = "Description"

    ''' <summary>
    ''' Pricing at 235 and BillOfMaterials at 240 keep an identical name and class name. 240 is the
    ''' highest ID in the block.
    ''' </summary>
    Public Const PKLib_PricingLibraryID As Integer = 235
    Public Const PKLib_PricingLibraryName As String = "Pricing"
    Public Const PKLib_PricingLibraryClassName As String = "Pricing"

    Public Const PKLib_BillOfMaterialsLibraryID As Integer = 240
    Public Const PKLib_BillOfMaterialsLibraryName As String = "BillOfMaterials"
    Public Const PKLib_BillOfMaterialsLibraryClassName As String = "BillOfMaterials"

    'PK Constants - Enumerated/Default Values PK Constants
    Public Const PKLib_DefaultAnsweredBy As AnsweredBy = AnsweredBy.Sales

    'PK Constants - Tolerances/Precision
    Public Const GenericLineTolerance As Double = 0.001
    ''' <summary>
    ''' Double.Epsilon is the smallest positive Double, about 4.94E-324, and not the rounding gap
    ''' near 1.0. A difference passes a check against it only when it is zero or a subnormal value,
    ''' so comparing with this precision is close to an exact comparison.
    ''' </summary>
    Public Const GenericLinePrecision As Double = Double.Epsilon
    ''' <summary>
    ''' This is ten times tighter than GenericLineTolerance: an angle difference of 0.00005 falls
    ''' inside it and 0.0002 does not.
    ''' </summary>
    Public Const GenericAngleTolerance As Double = 0.0001
    ''' <summary>
    ''' It has the same value as GenericLineTolerance, 0.001, but is a separate constant. Tangent
    ''' detection can therefore be tightened or loosened without moving the general line tolerance.
    ''' </summary>
    Public Const TangentDetectionAngleTolerance As Double = 0.001
    ''' <summary>default value for the ComponentHelper.TangentDetectionTolerance.</summary>
    ''' <remarks>ComponentHelper.TangentDetectionTolerance and this can be changed by the user 
    ''' at runtime via the Calcconstant window.  This tolerance is used in ComponentPairing.vb code.</remarks>
    Public Const ComponentPairingTolerance As Double = 0.002
    ''' <summary>
    ''' At 1.0E-06 this is a thousand times smaller than GenericLineTolerance. Apart from
    ''' GenericLinePrecision, it is the tightest tolerance in this block.
    ''' </summary>
    Public Const HalfPlanIntersectionTolerance As Double = 1.0E-06
    ''' <summary>
    ''' Half a unit, five hundred times GenericLineTolerance. Offset deltas of 0.4 and 0.6 fall on
    ''' opposite sides of it.
    ''' </summary>
    Public Const OffsettingDeltaOffsetTolerance As Double = 0.5
    ''' <summary>Used to reduce code-duplication.  If you change the value here, it will change the tolerance 
    ''' for all functions using this code.</summary>
    Public Const GrilleLitesTestingResolutionTolerance As Double = 0.1
    ''' <summary>
    ''' Enlarges components that are specifically bisecting other components.
    ''' </summary>
    Public Const GridManagerFactoryBisectingComponentsLengthenAmount As Double = 0.1

    ''' <summary>
    ''' Ensures that Points used to test in a point inside test do not line up with frame components.
    ''' </summary>
    Public Const PointInsideTestingLineLength As Double = 5000

    ''' <summary>
    ''' This constant is used to determine the length for a line that is created to test whether or not two lines intersect with one another. 
    ''' </summary>
    Public Const GenericIntersectionTestLineLength As Double = 5000

    'PK Constants - Offset/Spacing PK Constants
    'DefaultSashOffset is the value in inches for how far the sash is offset from the outside edge of the window
    'frame. Sash is represented by the filled in polygon.
    Public Const DefaultSashOffset As Single = 1
    ''' <summary>
    ''' The glass offset defaults to the same 1 as DefaultSashOffset, and the DLO offset to half of
    ''' that. All three are Single. Both 1 and 0.5 convert to Double exactly when mixed into Double
    ''' geometry.
    ''' </summary>
    Public Const DefaultGlassOffset As Single = 1
    Public Const DefaultDLOOffset As Single = 0.5

    'PK Constants - Drawing PK Constants
    Public Const StandardDrawingFont As String = "GenericSansSerif"
    ''' <summary>
    ''' Paired with TemperedLabel just below. The tempered logo also has its own drawing order
    ''' further down, DrawingOrder_TemperedLogo at 999.
    ''' </summary>
    Public Const DrawTemperedLabel As Boolean = True
    Public Const TemperedLabel As String = "T"
    ''' <summary>
    ''' The head and seat board flags are independent switches. Offset calculation and board drawing
    ''' start False, while the dimension line flag after them starts True.
    ''' </summary>
    Public Const BayBowHeadAndSeatBoard_CalculateOffsets As Boolean = False
    Public Const DrawBayBowHeadAndSeatBoards As Boolean = False
    Public Const DrawBayBowHeadAndSeatBoardDimensionLine As Boolean = True
    ''' <summary>
    ''' Twice DrawingWindowHeightDimensionLineCoordinate: 200 against 100. Both are Single values.
    ''' </summary>
    Public Const BayBowHeadAndSeatBoard_DimensionLineCoordinate As Single = 200
    ''' <summary>
    ''' A plain layer name string, like the layer names in the drawing layers region further down.
    ''' </summary>
    Public Const BayBowHeadAndSeatBoard_DrawingLayerName As String = "Bay Bow Head and Seat Board"

    ''' <summary>
    ''' The group, question and answer names that follow are exact backend strings. Each has to
    ''' match the configured name letter for letter, including the word Custom in the custom
    ''' variants.
    ''' </summary>
    Public Const BayBowHeadAndSeatBoard_IsSetByWrappingQuestions As Boolean = False
    Public Const BayBowHeadAndSeatBoard_DefaultTotalOffset As Single = 3
    Public Const BayBowHeadAndSeatBoard_WrappingQuestionGroup As String = "Head and Seat Board"
    ''' <summary>
    ''' Head and seat each come as a pair: a thickness question and a Custom thickness question with
    ''' its own name.
    ''' </summary>
    Public Const BayBowHeadAndSeatBoard_HeadBoard_WrapQuestionName As String = "Head Board Thickness"
    Public Const BayBowHeadAndSeatBoard_CustomHead_WrapQuestionName As String = "Custom Head Board Thickness"
    Public Const BayBowHeadAndSeatBoard_SeatBoard_WrapQuestionName As String = "Seat Board Thickness"
    Public Const BayBowHeadAndSeatBoard_CustomSeat_WrapQuestionName As String = "Custom Seat Board Thickness"
    'backend name of the second answer in question BayBowHeadAndSeatBoard_HeadBoard_WrapQuestionName and BayBowHeadAndSeatBoard_SeatBoard_WrapQuestionName
    Public Const BayBowHeadAndSeatBoard_CustomHeadSeatAnswerName As String = "Custom"

    Public Const DrawBayBowPlanView As Boolean = True
    ''' <summary>
    ''' Updated bay bow dimension line logic starts off, as does UsingUpdatedBayBowLogic further
    ''' down.
    ''' </summary>
    Public Const UsingUpdatedBayBowDimensionLineLogic As Boolean = False
    ''' <summary>
    ''' VB lets a constant refer to one declared after it, as long as no cycle forms. This evaluates
    ''' to 5 * -1 = -5, and changing BayBowPlanViewThickness moves this offset with it.
    ''' </summary>
    Public Const BayBowPlanViewBaseYOffset As Double = BayBowPlanViewThickness * -1
    Public Const BayBowPlanViewThickness As Double = 5
    Public Const DrawCornerUnitTopDownView As Boolean = True
    ''' <summary>
    ''' The same forward reference as the bay bow offset. CornerUnitTopDownViewThickness of 5 makes
    ''' this -5, so the base offset always mirrors the thickness below it.
    ''' </summary>
    Public Const CornerUnitTopDownViewBaseYOffset As Double = CornerUnitTopDownViewThickness * -1
    Public Const CornerUnitTopDownViewThickness As Double = 5

    'PK Constants - ELM Testing Constants
    Public Const ELMUnusedConnectionTestingTolerance As Double = 0.001
    ''' <summary>
    ''' These are integer counts, not tolerances. The next constant bounds a retrying calculation at
    ''' fifty attempts.
    ''' </summary>
    Public Const ComponentIPTestingCount As Integer = 1
    Public Const MaxParredPointCalculationAttempts As Integer = 50

    ''' <summary>
    ''' Indicates whether the entry door parametric is set up for the user or not.
    ''' </summary>
    ''' <remarks>Should not be enabled if not a Door line.</remarks>
    Public Const UseEntryDoorParametric As Boolean = False

    ''' <summary>
    ''' Indicates whether the window fashion parametric is set up for the user or not.
    ''' </summary>
    Public Const UseWindowFashionParametric As Boolean = False

    ''' <summary>
    ''' ObsoleteAttribute with its error flag False raises only a compiler warning where the
    ''' constant is used, so existing callers still build.
    ''' </summary>
    <Obsolete("This has been replaced by SVCS-1846", False)>
    Public Const UseMultiPanelSlidingDoorParametric As Boolean = False

    ''' <summary>
    ''' The same warning-only obsolete marking as the sliding door flag above. Compare
    ''' GlassOffsetTableIDSettingName further down, where the error flag is True and any use stops
    ''' compilation.
    ''' </summary>
    <Obsolete("This has been replaced by SVCS-1846", False)>
    Public Const UseMultiBifoldDoorParametric As Boolean = False

    ''' <summary>
    ''' Unlike the two flags above, these two have no obsolete marking. Both start False, as do
    ''' UseEntryDoorParametric and UseWindowFashionParametric.
    ''' </summary>
    Public Const UseMultiPanelDoorParametric As Boolean = False
    ''' <summary>
    ''' Image region support is off. ImageRegionParametricName further down gives its shape name.
    ''' </summary>
    Public Const UseImageRegionParametric As Boolean = False

#End Region

#Region "Component Drawing Constants"
    Public Const DrawingDimensionFontFamily As String = "Arial"
    ''' <summary>
    ''' The font size is an Integer, so this constant can't express a fractional size.
    ''' </summary>
    Public Const DrawingDimensionFontSize As Integer = 10
    ''' <summary> LineWidth = 0 is OS equip default width </summary>
    Public Const DrawingDimensionLineWidth As Integer = 0
    ''' <summary>
    ''' Detail drawings and stile and rail detail dimensions both start disabled.
    ''' </summary>
    Public Const DetailDrawingsEnabled As Boolean = False
    Public Const EnableSnRDetailDimensionDrawing As Boolean = False

    'Dimension Line smartText suffixes 
    Public Const DimensionTextSuffixImperal As String = Chr(34)
    Public Const DimensionTextSuffixMetric As String = ""
    ''' <summary>
    ''' A color name held as text, not a System.Drawing.Color value. Code using it has to turn the
    ''' name into a color itself.
    ''' </summary>
    Public Const DimensionDetailSectionColor As String = "Blue"
#End Region

    '------------------------------------------------------------

#Region "Dimension Line Guide Constants"

    ''' <summary>
    ''' A quarter as a Single. 0.25 is exactly representable in binary, so scaling by it adds no
    ''' rounding error of its own.
    ''' </summary>
    Public Const DimensionLineGuideGapScale As Single = 0.25
    ''' <summary>
    ''' Guides start with overlap disallowed.
    ''' </summary>
    Public Const DimensionLineGuideCanOverlap As Boolean = False

#End Region

    '------------------------------------------------------------

#Region "Top Down Drawing Constants"
    Public Const TopDownDrawingValid As Boolean = False ' This bool can be set to Yes if you're ready to have Top Down
    'drawings of the product display in the commercial project windowset
    'tab. Please see the CalculateTopDownImageGraphic function in the 
    'WindowDrawing script.
    Public Const TopDownInteriorDoorImageName As String = "Top Down Person.jpg" '<-- Do not misspell this image name
    Public Const TopDownExteriorDoorImageName As String = "WelcomeMat.jpg"
    'The mat image must not be a scaled image.
    Public Const TopDownOperatingAngle As Double = 15 'Note: Try to avoid exact 45 degree angles when choosing an Angle.

#End Region

    '------------------------------------------------------------

#Region "Drawing Window Dimension Height Coordinate Constants"
    ''' <summary>
    ''' A Single coordinate, half of the 200 used by the bay bow head and seat board dimension line.
    ''' </summary>
    Public Const DrawingWindowHeightDimensionLineCoordinate As Single = 100
#End Region

    '------------------------------------------------------------

#Region "CornerUnit Bore Hole Drawing Constants"
    ''' <summary>
    ''' Bore hole drawing starts disabled. The layer name beside it stays defined while drawing is
    ''' off, so turning the flag on needs no new name.
    ''' </summary>
    Public Const BoreHoleDrawingValid As Boolean = False
    Public Const BoreHoleDrawingLayerName As String = "Bore Holes"
#End Region

    '------------------------------------------------------------

#Region "Tempered and Egress Constants"
    'Used File: Images\DrawingImages\EgressImage.gif
    '        Images\DrawingImages\TemperedImage.gif
    Public Const TemperedAndEgressImageScalingCoefficient As Single = 1
    ''' <summary>
    ''' A coefficient of 1 leaves a size unchanged and 3 triples it. The two image kinds come out
    ''' the same size only if this constant is lowered to 1.
    ''' </summary>
    Public Const TouchQuoteImageScalingCoefficient As Single = 3
#End Region


#Region "Sky Wall Drawing Constants"
    ''' <summary>
    ''' The elevation view is on and is shifted by 10 along X and not at all along Y. These offsets
    ''' are Double, while most drawing coordinates above are Single.
    ''' </summary>
    Public Const SkyWallElevationView As Boolean = True
    Public Const SkyWallElevationViewXOffset As Double = 10
    Public Const SkyWallElevationViewYOffset As Double = 0
#End Region


#Region "ADP Drawing Constants"

    ''' <summary>
    ''' The master switch for ADP drawing debugging, followed by two specific debug switches. All
    ''' three are False.
    ''' </summary>
    Public Const EnableADPDrawingDebugging As Boolean = False
    Public Const ADPDD_ShapeCalculation As Boolean = False
    Public Const ADPDD_InvalidOffsetShape As Boolean = False

    ''' <summary>
    ''' With True as its second argument, ObsoleteAttribute turns any reference to this constant
    ''' into a compile error. The value remains only as a declaration, so custom code needs its own
    ''' constant for the same text.
    ''' </summary>
    <Obsolete("The GlassOffsetTableIDSettingName and DLOOffsetTableIDSettingName standard PK constants are obsolete and no longer used by standard PK scripts. Any custom code using them can instead be updated to use custom constants.", True)>
    Public Const GlassOffsetTableIDSettingName As String = "Glass Offset Table ID"
    ''' <summary>
    ''' The same compile-error marking applies to the DLO offset setting name.
    ''' </summary>
    <Obsolete("The GlassOffsetTableIDSettingName and DLOOffsetTableIDSettingName standard PK constants are obsolete and no longer used by standard PK scripts. Any custom code using them can instead be updated to use custom constants.", True)>
    Public Const DLOOffsetTableIDSettingName As String = "DLO Offset Table ID"

#End Region

#Region "Frame/Sash Copy Attribute Table Handlers"

    'When skipping the windowid table, no WindowID answers get copied to an empty rule.
    Public Const SkipWindowIDAttributeTable As Boolean = True

    ''' <summary>
    ''' The constant names tie attribute table 6 to the glass examples table and 11 to the operation
    ''' table. Both are plain Integers.
    ''' </summary>
    Public Const GlassExamplesAttrTable As Integer = 6
    'the operation table has the glass code operation dimensions.
    Public Const OperationAttrTable As Integer = 11

#End Region

    '------------------------------------------------------------

#Region "Nomenclature Dimension Defaults Table ID Filtering"

    'Don't modify the 1 in the next value of constant
    Public Const NomenclatureDimensionDefaultsTable As Integer = 1

#End Region

#Region " Drawing Layers "

#Region "Parametric Basic Shape Names"
    ''' <summary>
    ''' Parametric names are matched by their string values, not by the constant names, and several
    ''' values differ from their constants. For example, OvalRaceTrackParametricName holds
    ''' ElongatedCircle and StileAndRailParametric holds StileRailDoor.
    ''' </summary>
    Public Const RectangleParametricName As String = "Rectangle"
    Public Const RightTriangleParametricName As String = "RightTriangle"
    Public Const IsoscelesTriangleParametricName As String = "IsoscelesTriangle"
    Public Const ClipCornerParametricName As String = "ClipCorner"
    Public Const DoubleClipCornerParametricName As String = "DoubleClipCorner"
    Public Const TruncatedHipParametricName As String = "TruncatedHip"
    Public Const OctagonParametricName As String = "Octagon"
    Public Const HexagonParametricName As String = "Hexagon"
    Public Const ParallelogramParametricName As String = "Parallelogram"
    Public Const PitchedParallelogramParametricName As String = "PitchedParallelogram"
    ''' <summary>
    ''' Diamond, HalfRound and the circle, eyebrow and ellipse shapes hold values equal to their
    ''' constant names minus the ParametricName suffix.
    ''' </summary>
    Public Const DiamondParametricName As String = "Diamond"
    Public Const HalfRoundParametricName As String = "HalfRound"
    Public Const QuarterCircleParametricName As String = "QuarterCircle"
    Public Const EyebrowParametricName As String = "Eyebrow"
    Public Const QuarterEyebrowParametricName As String = "QuarterEyebrow"
    Public Const EllipseParametricName As String = "Ellipse"
    Public Const QuarterEllipseParametricName As String = "QuarterEllipse"
    Public Const GothicEyebrowParametricName As String = "GothicEyebrow"
    Public Const FullCircleParametricName As String = "FullCircle"
    Public Const FullOvalParametricName As String = "FullOval"
    Public Const OgeeEyebrowParametricName As String = "OgeeEyebrow"
    Public Const OvalRaceTrackParametricName As String = "ElongatedCircle"
    Public Const HalfOvalRaceTrackParametricName As String = "ElongatedHalfCircle"
    Public Const PieParametricName As String = "Pie"
    ''' <summary>
    ''' The value reverses the word order of the constant name: DoubleHungEyebrow for
    ''' EyebrowDoubleHung. The next two drop the Rectangle prefix, giving SingleHung and DoubleHung.
    ''' </summary>
    Public Const EyebrowDoubleHungParametricName As String = "DoubleHungEyebrow"
    Public Const RectangleSingleHungParametricName As String = "SingleHung"
    Public Const RectangleDoubleHungParametricName As String = "DoubleHung"
    Public Const SliderParametricName As String = "Slider"
    Public Const DoubleSliderParametricName As String = "DoubleSlider"
    Public Const TripleSliderParametricName As String = "TripleSlider"
    Public Const QuadSliderParametricName As String = "QuadSlider"
    ''' <summary>
    ''' The multi-panel sliding door and bifold door shape names remain in place, although their Use
    ''' flags above carry obsolete markings.
    ''' </summary>
    Public Const MultiPanelSlidingDoorParametricName As String = "MultiPanelSlidingDoor"
    Public Const MultiBifoldDoorParametricName As String = "MultiBifoldDoor"
    Public Const LouverParametricName As String = "Louver"
    Public Const MultiPanelDoorParametricName As String = "MultiPanelDoor"
    Public Const EyebrowFrenchParametricName As String = "EyebrowFrench"
    Public Const EllipseFrenchParametricName As String = "EllipseFrench"
    ''' <summary>
    ''' The one entry in this list whose constant name lacks the ParametricName suffix. Its value is
    ''' StileRailDoor.
    ''' </summary>
    Public Const StileAndRailParametric As String = "StileRailDoor"
    Public Const EntryDoorParametricName As String = "EntryDoor"
    Public Const QuadEntryDoorParametricName As String = "QuadEntryDoor"
    Public Const WindowFashionParametricName As String = "WindowFashion"
    Public Const ShutterParametricName As String = "Shutter"
    Public Const TripleHungParametricName As String = "TripleHung"
    Public Const ImageRegionParametricName As String = "ImageRegion"
    Public Const QuadDoorParametricName As String = "QuadDoor"
#End Region

#Region "ComponentDrawing Layer Names"
    ''' <summary>
    ''' Layer names come in three families: glass, daylight opening and operation. Each family has a
    ''' plain name plus Top, Bottom, Left, Center, Left Center, Right Center and Right variants.
    ''' Layer names say Top and Bottom, while the glass and sash sub-unit names further down say
    ''' Upper and Lower for the same positions.
    ''' </summary>
    Public Const GlassLayerName As String = "Glass"
    Public Const TopGlassLayerName As String = "Top Glass"
    Public Const BottomGlassLayerName As String = "Bottom Glass"
    Public Const LeftGlassLayerName As String = "Left Glass"
    ''' <summary>
    ''' Left Center and Right Center sit between Left, Center and Right. That gives five positions
    ''' across, plus Top and Bottom, in each family.
    ''' </summary>
    Public Const CenterGlassLayerName As String = "Center Glass"
    Public Const LeftCenterGlassLayerName As String = "Left Center Glass"
    Public Const RightCenterGlassLayerName As String = "Right Center Glass"
    Public Const RightGlassLayerName As String = "Right Glass"
    ''' <summary>
    ''' The DLO family spells out Daylight Opening in its values, so none of its stored names
    ''' contains the letters DLO.
    ''' </summary>
    Public Const DLOLayerName As String = "Daylight Opening"
    ''' <summary>
    ''' The constant string for the DLO Layer Name. Used for 
    ''' Stile and Rail Doors specifically, to calculate glass panel positions more accurately for door conversion.
    ''' </summary>
    Public Const TopDLOLayerName As String = "Top Daylight Opening"
    Public Const BottomDLOLayerName As String = "Bottom Daylight Opening"
    Public Const LeftDLOLayerName As String = "Left Daylight Opening"
    Public Const CenterDLOLayerName As String = "Center Daylight Opening"
    Public Const LeftCenterDLOLayerName As String = "Left Center Daylight Opening"
    Public Const RightCenterDLOLayerName As String = "Right Center Daylight Opening"
    Public Const RightDLOLayerName As String = "Right Daylight Opening"
    Public Const OperationLayerName As String = "Operation"
    Public Const TopOperationLayerName As String = "Top Operation"
    Public Const BottomOperationLayerName As String = "Bottom Operation"
    Public Const LeftOperationLayerName As String = "Left Operation"
    Public Const CenterOperationLayerName As String = "Center Operation"
    Public Const LeftCenterOperationLayerName As String = "Left Center Operation"
    Public Const RightCenterOperationLayerName As String = "Right Center Operation"
    Public Const RightOperationLayerName As String = "Right Operation"
    ''' <summary>
    ''' The value reads Bow Bay, the reverse of the constant name. Matching uses this exact text.
    ''' </summary>
    Public Const BayBowPlanViewLayerName As String = "Bow Bay Section"
    Public Const TopDownDrawingLayerName As String = "Top Down View"
    Public Const TopDownDrawingMatLayerName As String = "Welcome Mat"
    Public Const SkyWallElevationViewLayerName As String = "Sky Wall Section"
    ''' <summary>
    ''' A plain layer name, separate from the DrawingLayerTypes enum at the end of this class, whose
    ''' members are numbers rather than names.
    ''' </summary>
    Public Const DimensionsLayerName As String = "Dimensions"
#End Region

#Region "Drawing Layers Hierarchal"
    ' Runs From higher drawing layers to lower drawing layers

    ' Mulls are drawn over grilles in almost all cases; If we want the grilles to show up we need to draw the
    ' grilles under the mulls.
    Public Const DrawingOrder_Grilles As Integer = 300

    ' Tempered Logo is essentially a text/smartText object
    Public Const DrawingOrder_TemperedLogo As Integer = 999

#Region "SnR Sash Hierarchy"
    ''' <summary>
    ''' The stile and rail door and its rails, stiles, wood panels and glass panels all share order
    ''' 100, so these numbers alone don't order them against each other. Only the intermediate
    ''' pieces at 110 and continuous intermediate rails at 105 are set apart.
    ''' </summary>
    Public Const DrawingOrder_SnRDoor As Integer = 100

    Public Const DrawingOrder_SnRRail As Integer = 100 'Use at own risk.
    Public Const DrawingOrder_SnRStile As Integer = 100 'Use at own risk.

    ''' <summary>
    ''' Intermediate rails and intermediate stiles share 110, so nothing here orders one over the
    ''' other.
    ''' </summary>
    Public Const DrawingOrder_SnRIntermediateRail As Integer = 110
    Public Const DrawingOrder_SnRIntermediateStile As Integer = 110
    ''' <summary>
    ''' At 105, the continuous rail falls between the base 100 of the door parts and the 110 of the
    ''' intermediate pieces.
    ''' </summary>
    Public Const DrawingOrder_SnRContinuousIntermediateRail As Integer = 105 'Rails Must be drawn over Stiles, Stiles should be drawn only through Rails.
    Public Const DrawingOrder_SnRWoodPanel As Integer = 100
    Public Const DrawingOrder_SnRGlassPanel As Integer = 100
#End Region

    ''' <summary>
    ''' Slab images at 20 come before glass images at 30 in numeric order. Both are well below the
    ''' 100 used by the stile and rail pieces.
    ''' </summary>
    Public Const DrawingOrder_SnEDSSlabImages As Integer = 20
    Public Const DrawingOrder_SnEDSGlassImages As Integer = 30
    ''' <summary>Drawing order for the EDS polygon snr frames.</summary>
    Public Const DrawingOrder_EDSFrame As Integer = 1000

    ''' <summary>Drawing order for the SurroundAdornerBase that we put on top of E+DS windows to draw extra pieces of
    ''' molding, keystone, parting stop, etc.</summary>
    Public Const DrawingOrder_EDSSurroundAdornerBase As Integer = 1500

    ''' <summary>
    ''' This equals DrawingOrder_EDSFrame at 1000, so a generic ADP mull and an EDS frame get the
    ''' same number. The surround adorner at 1500 is higher than both.
    ''' </summary>
    Public Const DrawingOrder_GenericADPMull As Integer = 1000

    ''' <summary>
    ''' Applied images at 9999 have the largest drawing order listed, about ten times the tempered
    ''' logo's 999. The top-down image, at 0, has the smallest.
    ''' </summary>
    Public Const DrawingOrder_AppliedImages As Integer = 9999

    Public Const DrawingOrder_TopDownImage As Integer = 0

    ' Detail Drawing Ranges.
    Public Const DrawingSections_CrossSectionedElevationDrawings As Integer = 100
    ''' <summary>
    ''' Cross-sectioned elevations take 100 and cross sections take 101. Detail dimensions use 200
    ''' to 299, and detail drawings start at 10000, so none of these ranges overlap.
    ''' </summary>
    Public Const DrawingSections_CrossSectionDrawings As Integer = 101
    Public Const DrawingSections_DetailDrawings As Integer = 10000 ' Detail Drawings should be calculated in the 10000 and above range.
    ''' <summary>
    ''' If both ends are included, RangeStart and RangeEnd bound a block of 100 section numbers,
    ''' from 200 to 299.
    ''' </summary>
    Public Const DrawingSections_DetailDimensionsRangeStart As Integer = 200
    Public Const DrawingSections_DetailDimensionsRangeEnd As Integer = 299

#End Region

#Region "Sash Drawing Constants"
    ''' <summary>
    ''' Sash line drawing starts disabled.
    ''' </summary>
    Public Const DrawSashLines As Boolean = False
    ''' <summary>
    ''' Sash Width and Sash Height are dimension names. The limitation names further down add a Min
    ''' or Max prefix, as in Min Sash Width, and are separate strings.
    ''' </summary>
    Public Const SashWidthDimensionName As String = "Sash Width"
    Public Const SashHeightDimensionName As String = "Sash Height"
    Public Const SashSubUnitName As String = "Sash"  ' IMPORTANT: Not to be used to PreCalc Sash functions. This is prepared for Nomenclature purposes, in which case it is critical 
    'that all Operation subunit types are accounted for. When Lookup Subunits is called for Nomenclature, it will return all subunits with "Sash" at the end, as a result they
    'all need to be unique from each other so that the information lookup grabs all the sashes, but only the sashes, from the frame.
    Public Const TopSashSubUnitName As String = "Upper Sash"
    Public Const BottomSashSubUnitName As String = "Lower Sash"
    ''' <summary>
    ''' Left, Left Center, Center, Right Center and Right give five positions across a single row.
    ''' </summary>
    Public Const LeftSashSubUnitName As String = "Left Sash"
    Public Const LeftCenterSashSubUnitName As String = "Left Center Sash"
    Public Const CenterSashSubUnitName As String = "Center Sash"
    Public Const RightCenterSashSubUnitName As String = "Right Center Sash"
    Public Const RightSashSubUnitName As String = "Right Sash"
    ''' <summary>
    ''' Two-word positions such as Bottom Left combine a row and a column. This keeps them distinct
    ''' from the one-word Left Sash and Center Sash above.
    ''' </summary>
    Public Const BottomLeftSashSubUnitName As String = "Bottom Left Sash"
    Public Const BottomCenterSashSubUnitName As String = "Bottom Center Sash"
    Public Const BottomRightSashSubUnitName As String = "Bottom Right Sash"
    Public Const CenterLeftSashSubUnitName As String = "Center Left Sash"
    Public Const CenterRightSashSubUnitName As String = "Center Right Sash"
    Public Const TopLeftSashSubUnitName As String = "Top Left Sash"
    Public Const TopRightSashSubUnitName As String = "Top Right Sash"

#End Region

#End Region

    '------------------------------------------------------------

#Region "Tree Based Mull Grouping Option Constants"

    ' true if using calculate starty v1 hooks
    Public Const SupportsCalculateStartYsV1 As Boolean = False

    ''' <summary>
    ''' Each default picks the MullIntersectionActions member for one case of mulls meeting. When
    ''' both are through, the gap fills with the shortest. When one is through, it fills with the
    ''' through mull. When none is through, it fills with the horizontal.
    ''' </summary>
    Public Const DefaultMullActionIfBothThrough As MullIntersectionActions = MullIntersectionActions.FillWithShortest
    Public Const DefaultMullActionIfHorzThrough As MullIntersectionActions = MullIntersectionActions.FillWithThroughMull
    Public Const DefaultMullActionIfVertThrough As MullIntersectionActions = MullIntersectionActions.FillWithThroughMull
    Public Const DefaultMullActionIfNoneThrough As MullIntersectionActions = MullIntersectionActions.FillWithHorizontal

    'Mull Filtering Question Constants

    Public Const MullFilteringAttTableID As Integer = -1
    ''' <summary>
    ''' vbNullString is Nothing, so this delimiter is a null String reference, not a character. The
    ''' table ID above is -1.
    ''' </summary>
    Public Const MullFilteringAttr3Delimiter As String = vbNullString
    ''' <summary>
    ''' The comma and the equals sign are part of one delimiter string. Splitting on it removes all
    ''' sixteen characters together.
    ''' </summary>
    Public Const MullFilteringAttr2QuestionDelimiter As String = ",QuestionAnswer="
    ''' <summary>
    ''' The question-answer delimiter and the value delimiter on the next line are both a colon.
    ''' They hold the same character.
    ''' </summary>
    Public Const MullFilteringAttr2QADelimiter As String = ":"
    Public Const MullFilteringAttrValueMullQADelimiter As String = ":"

#End Region

    '------------------------------------------------------------

#Region "Sash Split Constant (Used for Recommendations)"

    'there is no guarantee that a given line supports every sash split

    Public Const SplitDimensionName As String = "Split Dimension"

    ''' <summary>
    ''' Set to the Windowset member of SashSplitApplicationScopes.
    ''' </summary>
    Public Const SashSplitApplicationScope As SashSplitApplicationScopes = SashSplitApplicationScopes.Windowset

#End Region

    '------------------------------------------------------------

#Region "Recommendations Constants"

    ' stepped lines enabled
    Public Const SteppedConfigurationsValid As Boolean = False

    ' setting the DH vent sizing method
    Public Const DHVentSizingMethod As VentFrameSizingMethod = VentFrameSizingMethod.FramePropToGlassProp

    ''' <summary>
    ''' Mull recommendations are off, as are stepped configurations. The DH vent sizing method above
    ''' is the one recommendations setting that holds an enum member instead of a flag.
    ''' </summary>
    Public Const UsingMullRecommendations As Boolean = False
#End Region

    '------------------------------------------------------------

#Region "Non Symmetrical Configuration Flag Constant"
    ''' <summary>
    ''' All four NonSymmetrical flags, for radius, bay, bow and isosceles triangle configurations,
    ''' share the default False.
    ''' </summary>
    Public Const NonSymmetricalRadiusConfigurationsValid As Boolean = False

    ' This constant is used to limit symmetrically the various types
    ' of configurations possible in the system.
    'All applications of this should be in the Limitations.vb Script.
    Public Const NonSymmetricalBayConfigurationsValid As Boolean = False
    Public Const NonSymmetricalBowConfigurationsValid As Boolean = False
    ' NS Trapezoid constant is defined and used relative to IsoscelesTriangle
    Public Const NonSymmetricalIsoscelesTriangleConfigurationsValid As Boolean = False

#End Region

    '------------------------------------------------------------
#Region "Minimum Width and Height Dimension Input Constants"

    ' These two constants define the maximum and minimum allowed values
    ' that can be entered in a free numeric editable dimension field.
    ' This is used to make sure that the entered value is within a range
    ' that can be handled.  This should not be confused with the width and height
    ' limitation ranges.
    Public Const MaximumFreeNumericDimensionInputValue As Single = 0
    Public Const MinimumFreeNumericDimensionInputValue As Single = 0

    ' These two constants define the minimum width and height
    ' that is allowed for a StileRailDoorPanel when Standard Dimensioning is calculating
    ' a StileRailDoorPanels width and height.  This value is calculated
    ' from other dimensions that can be manipulated by the user.  This
    ' constant is used in the script to keep the calculated value decent.
    ' these two values must NEVER be 0.  Doing so can cause problems.
    Public Const MinimumWidthStileRailDoorPanel As Single = 2
    ''' <summary>
    ''' The minimum width and height are equal at 2 and typed Single, like the other dimension input
    ''' constants in this region.
    ''' </summary>
    Public Const MinimumHeightStileRailDoorPanel As Single = 2

    Public Const SyncFrameSizeToCallSize As Boolean = True

    ' Flanker Dimension Backend Name and appropriate
    ' answer values for functionality used for
    ' Flankers enabled by the "Use Call Size for Flankers"
    ' Dimension.
    Public Const UseCallSizeForFlankersDimensionBackendName As String = "Use Call Size for Flankers"
    ''' <summary>
    ''' The Yes and No answers for the flanker dimension are plain backend strings. Several other
    ''' Yes answer constants in this file hold the same text but are kept separate.
    ''' </summary>
    Public Const UseCallSizeForFlankersDimensionYesAnswerBackendName As String = "Yes"
    Public Const UseCallSizeForFlankersDimensionNoAnswerBackendName As String = "No"
    ' Enables functionality which sets
    ' Flanker size calculations to their call
    ' sizes.
    Public Const EnableCallSizeForFlankersDimensionCalculations As Boolean = False
    Public Const SetKeepSizeForNonFrameSizeMeasurementType As Boolean = True

    ''' <summary>
    ''' Specifies the absolute tolerance for the outer primes sort routine.
    ''' </summary>
    Public Const OuterPrimeSortTol As Single = 0.02

    ''' <summary>
    ''' Specifies the absolute tolerance for identifying closed loops in the Outer Prime
    ''' list, and excluding the shortest outer prime if an inner mull is present.
    ''' </summary>
    Public Const OuterPrimeLoopTol As Single = 0.005

    ''' <summary>
    ''' Offers the option to disable the call size grid.
    ''' </summary>
    Public Const CallSizeGridAvailable As Boolean = True

    ''' <summary>
    ''' Enables Use of calculated grow size questions.
    ''' </summary>
    Public Const StandardPKManagesGrowSize As Boolean = False

#End Region

#Region "Measurement Type Enhancements"

    Public Const UseStandardTTTMeasurementTypeWorkflow As Boolean = True

#End Region

#Region "Window Group Enhancements"

    Public Const UseDimensionForWindowSetFacing As Boolean = False

#End Region

#Region "Door Vendor Workflow Insertion"

    ''' <summary>
    ''' Door vendor workflow insertion starts off, as do the measurement and window group
    ''' enhancements above.
    ''' </summary>
    Public Const EnableDoorVendorWorkFlow As Boolean = False

#End Region

#Region "Dimensional Framework Constants"

    ''' <summary>
    ''' The TipToTip variants begin with Desired TipToTip where the plain ones begin with just
    ''' Desired. Desired Width and Desired Height are also the values of the nomenclature desired
    ''' dimension names further down, so both pairs name the same dimensions.
    ''' </summary>
    Public Const TipToTipUserEnteredWidthDimensionName As String = "Desired TipToTip Width"
    Public Const TipToTipUserEnteredHeightDimensionName As String = "Desired TipToTip Height"
    Public Const UserEnteredWidthDimensionName As String = "Desired Width"
    Public Const UserEnteredHeightDimensionName As String = "Desired Height"

    '--Unit Frame ratio
    Public Const UnitFrameRatioDimensionName As String =
                    "Unit Frame Ratio" ' Determines the ratio in which the sash/glass arrangement should be done for the object
    ''' <summary>
    ''' The answer text uses spaced hyphens: 1/4 - 1/2 - 1/4. Its parts add to one: 0.25 + 0.5 +
    ''' 0.25.
    ''' </summary>
    Public Const UnitFrameRatioQuarterHalfQuarterAnswerName As String = "1/4 - 1/2 - 1/4"
    ''' <summary>
    ''' A single capital X. With VB's default binary string comparison, a lowercase x would not
    ''' equal it.
    ''' </summary>
    Public Const UnitFrameRatioAnswerName As String = "X"

#Region "Door Dimensional Workflow Constants"
    ''' <summary>
    ''' The door dimensional workflow names are a question group, the cut-down question with its Yes
    ''' answer, and two cut-down value questions.
    ''' </summary>
    Public Const DoorDimWorkFlowDimensionalOptionsQGName As String = "Dimensional Options"
    Public Const DoorDimWorkFlowDoorCutDownQName As String = "Door Cut Down"
    ''' <summary>
    ''' Door Cut Down Value and Door Cut Down Width Value are separate questions, so a width
    ''' cut-down is read under its own name.
    ''' </summary>
    Public Const DoorDimWorkFlowDoorCutDownValueQName As String = "Door Cut Down Value"
    Public Const DoorDimWorkFlowDoorCutDownYesAnswerName As String = "Yes"
    ''' <summary>
    ''' The settings table ID is 0, while several other table ID constants in this file are -1.
    ''' </summary>
    Public Const DoorDimWorkFlowSettingsTable As Integer = 0
    Public Const DoorDimWorkFlowDoorWidthCutDownValueQName As String = "Door Cut Down Width Value"

    ''' <summary>
    ''' The width and height offset questions share the Call ... to Frame Offset pattern in their
    ''' names.
    ''' </summary>
    Public Const DoorDimWorkFlowCallToFrameWidthOffsetQuestionName As String = "Call Width to Frame Offset"
    Public Const DoorDimWorkFlowCallToFrameHeightOffsetQuestionName As String = "Call Height to Frame Offset"

#End Region
    ''' <summary>
    ''' Checking that the frame matches the call size on custom sizes starts off.
    ''' </summary>
    Public Const CustomSizeCheckFrameMatchesCallSize As Boolean = False

    Public Const DoorDimWorkflowCallWidthPrefixDoor As String = "Door" 'NOTE: These are not question answers, they are the other prefix used by the vendor dimension.
    Public Const DoorDimWorkflowCallWidthPrefixSidelite As String = "Sidelite" 'NOTE: These are not question answers, they are the other prefix used by the vendor dimension.

#Region "Call Size Tolerance Constants"

    ' Vendor Call Size Tolerance: This is the maximum difference between custom call sizes and standard call sizes allowed before 
    ' the standard get a higher weight then custom selected size.
    Public Const VendorCallSizeTolerance As Single = 2.0
    ' Vendor Call Size Tolerance in Metric
    Public Const VendorCallSizeToleranceMetric As Single = 50.0

    ' In Home Call Size Tolerance: This is the maximum difference between custom call sizes and standard call sizes allowed before 
    ' the standard get a higher weight then custom selected size.
    Public Const InHomeCallSizeTolerance As Single = 1.0
    ' In Home Call Size Tolerance in Metric
    Public Const InHomeCallSizeToleranceMetric As Single = 25.0

    ''' <summary>
    ''' If there is a call size that is too large to ordered normally then indicates if it should default to when EDS is being used.
    ''' </summary>
    Public Const UseLargestCallSizeForOversizedEDS As Boolean = False

#End Region

    ''' <summary>
    ''' The -98 suffix is part of the custom mull answer's backend text, and a separate display name
    ''' holds the shown text. Comparisons against a backend answer need the suffixed form.
    ''' </summary>
    Public Const CustomMullCallSizeAnswerName As String = "Custom Mull-98"
    Public Const CustomMullCallSizeDisplayName As String = "With Custom Mull"

    ''' <summary>
    ''' Syncing of custom call sizes starts off.
    ''' </summary>
    Public Const SyncCustomCallSizes As Boolean = False
#End Region

    ''' <summary>
    ''' These two are ordinary backend names that sit outside any region: the question group and the
    ''' workflow type question.
    ''' </summary>
    Public Const WrappingBackendQuestionGroupName As String = "Backend Questions"
    Public Const DimensionWorkflowTypeQuestionName As String = "Dimension Workflow Type"

#Region "In Home WorkFlow Constants"

    ''' <summary>
    ''' Constant controls visibility of the In-Home Allowed Opening Size List question.
    ''' </summary>
    Public Const InHomeWF_UnansweredCallSizeFilteringVisibility As Boolean = True

    ''' <summary>
    ''' Constant provides the common location for the In Home Desired Dimension Menu Display Name
    ''' </summary>
    Public Const InHomeWF_DesiredDimensionDisplayName As String = "Assessment"

    ''' <summary>
    ''' The Limitation level when assessment size is over the maximum size.
    ''' </summary>
    Public Const InHomeWF_OverAssessmentSizeLimitationLevel As LimitationLevels = LimitationLevels.Information
#End Region

#Region "In Store WorkFlow Constants"

    ''' <summary>
    ''' The in-store sidelite rule that requires all units to be selected starts off.
    ''' </summary>
    Public Const InStoreWF_SideliteRequiresAllUnitsSelected As Boolean = False

    ''' <summary>
    ''' The in-store custom mull maximum comes as a pair, 2.0 and a metric 50.0, like the call size
    ''' tolerances above. Both have to be changed together to keep the two units in step.
    ''' </summary>
    Public Const InStoreWF_MaxCustomMullSize As Single = 2.0
    Public Const InStoreWF_MaxCustomMullSizeMetric As Single = 50.0

    ' Custom Opening Option
    Public Const InStoreWF_CustomOpeningDimensionName As String = "Custom Opening Option"

#End Region


#Region "Product Nomenclature - Leg Part Dimension Constants"
    ''' <summary>
    ''' The nomenclature desired width and height names repeat Desired Width and Desired Height from
    ''' the dimensional framework constants. The measurement type name repeats TipToTip Measurement
    ''' Type, so each pair refers to one dimension by value.
    ''' </summary>
    Public Const NomenclatureToleranceDimensionName As String = "Tolerance"
    Public Const NomenclatureDesiredWidthDimensionName As String = "Desired Width"
    Public Const NomenclatureDesiredHeightDimensionName As String = "Desired Height"
    Public Const NomenclatureTipToTipMeasurementTypeDimensionName As String = "TipToTip Measurement Type"
#End Region

#Region "Before Windowset Dimension Change"

    ''' <summary>
    ''' The enhanced logic before a windowset dimension change starts off.
    ''' </summary>
    Public Const BeforeWindowsetDimensionChangeLogicEnhanced As Boolean = False

#End Region

#Region "Multiplanar DoorBifolds"

    ''' <summary>
    ''' MultiPanel Sliding Door slabs should expose call sizes.
    ''' </summary>
    Public Const MultiPanelSlabCallSize As Boolean = False

#End Region

#Region "Disable Standard Dimension Answer Reset"

    ''' <summary>
    ''' If TRUE, disables the two standard calculations that reset dimension answers on an initial question wrapping event to the default answer.
    ''' </summary>
    Public Const DisableStandardDimensionAnswerResetVisible As Boolean = False

#End Region

#Region "Standard Window Dimension Constants"

    ' Window Set Constants
#Region "Frame Width/Height"
    ''' <summary>
    ''' These four names put Overall in front of the product-level names further down, such as Frame
    ''' Width and Call Width. All four appear in the windowset name list built near the end.
    ''' </summary>
    Public Const OverallFrameWidthDimensionName As String = "Overall Frame Width"
    Public Const OverallFrameHeightDimensionName As String = "Overall Frame Height"
    Public Const OverallCallWidthDimensionName As String = "Overall Call Width"
    Public Const OverallCallHeightDimensionName As String = "Overall Call Height"
#End Region
    Public Const CustomCallSizeAnswerName As String = "Custom-99" ' This answer identifies a user entering their own Custom Call Width and Height

    ''' <summary>
    ''' The cut-down answer has a -97 suffix in its backend text, and its display name has no
    ''' suffix. DefaultCutDownValue further down is 0.
    ''' </summary>
    Public Const CutDownAnswerName As String = "Cut Down-97"
    Public Const CutDownAnswerDisplayName As String = "Cut Down" 'Provided to support language translation with standard PK.

    ''' <summary>
    ''' The windowset name list near the end includes every overall frame name here except Overall
    ''' Track Length and Pocket Length.
    ''' </summary>
    Public Const OverallFrameShortSideDimensionName As String = "Overall Frame Short Side"
    Public Const OverallFrameHeadLengthDimensionName As String = "Overall Frame Head Length"
    Public Const OverallFrameSillLengthDimensionName As String = "Overall Frame Sill Length"
    Public Const OverallFrameLeftHeadLengthDimensionName As String = "Overall Frame Left Head Length"
    ''' <summary>
    ''' The left and right head lengths exist both as overall names and as product-level names:
    ''' Frame Left Head Length and Frame Right Head Length further down.
    ''' </summary>
    Public Const OverallFrameRightHeadLengthDimensionName As String = "Overall Frame Right Head Length"
    Public Const OverallFrameRadiusDimensionName As String = "Overall Frame Radius"
    Public Const OverallFrameMinorRadiusDimensionName As String = "Overall Frame Minor Radius"
    Public Const OverallFrameMajorRadiusDimensionName As String = "Overall Frame Major Radius"
    Public Const OverallTrackLengthDimensionName As String = "Overall Track Length"
    Public Const PocketLengthDimensionName As String = "Pocket Length"

#Region "Roof/Pitch Constants"
    ''' <summary>
    ''' All three roof pitch names go into the windowset name list. They are separate from
    ''' WindowGroup_RoofPitchDimensionBackendName, whose value is Roof Pitch.
    ''' </summary>
    Public Const RoofPitchEntryDimensionName As String = "Roof Pitch Entry"
    Public Const RoofPitchRiseDimensionName As String = "Roof Pitch Rise"
    Public Const RoofPitchRunDimensionName As String = "Roof Pitch Run"

#End Region
    ''' <summary>
    ''' Overall Frame Pitch Offset is not in the windowset name list, while Frame Pitch Offset is in
    ''' the window name list.
    ''' </summary>
    Public Const OverallFramePitchOffsetDimensionName As String = "Overall Frame Pitch Offset"

    '------------------------------------

#Region "ANGLE OF DEFLECTION CONSTANTS"

    'DimensionName Constants
    ' Angle of deflection dimensions representing the angle between two consecutive windows in a WindowSet.
    ' This usually applies to Bay and Bow configurations.
    Public Const AngleOfDeflectionDimensionName As String = "Angle Of Deflection" 'The dimension contains a list of answers from 0-360 degrees, answered by the user.

    Public Const CornerAngleDimensionName As String = "Corner Angle" 'The dimension contains a list of answers from 0-360 degrees, answered by the user.
    ''' <summary>
    ''' The custom corner angle and custom angle of deflection questions pair with custom answer
    ''' names below. The corner angle uses Custom, and deflection uses Custom-99, the same text as
    ''' CustomCallSizeAnswerName.
    ''' </summary>
    Public Const CustomCornerAngleDimensionName As String = "Custom Corner Angle"
    Public Const MiteredUnitDimensionName As String =
                    "Mitered Unit" 'set to true or false if there is a mitered corner unit on the wall

    Public Const CustomAngleOfDeflectionDimensionName As String = "Custom Angle Of Deflection"
    Public Const ProjectionDimensionName As String = "Projection"

    'Angle Dimensions to be used for Corner Units [Angled with Side 1/Side 2 Width]
    Public Const CornerUnitTypeDimensionName As String = "Corner Unit Type" 'Contains Answers "Standard or Inverted"
    ''' <summary>
    ''' Side 1 Width and Side 2 Width have TipToTip counterparts further down: TipToTip Side 1 Width
    ''' and TipToTip Side 2 Width.
    ''' </summary>
    Public Const CornerUnitSide1WidthDimensionName As String = "Side 1 Width"
    Public Const CornerUnitSide2WidthDimensionName As String = "Side 2 Width"

    'Value Constants
    Public Const CornerAngleCustomAnswerName As String = "Custom"
    Public Const AngleOfDeflectionCustomAnswerName As String = "Custom-99"

    ''' <summary>
    ''' These strings name which inputs are entered. Some values list the inputs in a different
    ''' order from their constant names; for example, OverallWidth_Flanker_Center holds Flanker,
    ''' Center, Overall Width. Code has to use the constant, not rebuild the text from the name.
    ''' </summary>
    Public Const Flanker_Center_Angle As String = "Flanker and Center Width, Angle"
    Public Const OverallWidth_Center_Angle As String = "Overall Width, Center Width, Angle"
    Public Const OverallWidth_Flanker_Angle As String = "Overall Width, Flanker Width, Angle"
    Public Const OverallWidth_Flanker_Center As String = "Flanker, Center, Overall Width"
    Public Const OverallWidth_Flanker_Projection As String = "Overall, Flanker Width, Projection"
    ''' <summary>
    ''' Projection appears in two of these entry methods, one with a flanker width and one with an
    ''' angle. The same word is the value of ProjectionDimensionName.
    ''' </summary>
    Public Const OverallWidth_Projection_Angle As String = "Overall Width, Projection, Angle"
    Public Const IndividualWidth_Angle As String = "Individual Width, Angle"
    Public Const OverallWidth_Angle As String = "Overall Width, Angle"
    Public Const IndividualFrameWidthDimensionName As String = "Individual Frame Width"
    ''' <summary>
    ''' The question is later filtered into the FrameWidth Dimension for Bay/Bows.
    ''' </summary>
    Public Const FlankerFrameWidthDimensionName As String = "Flanker Frame Width"
    Public Const CenterFrameWidthDimensionName As String = "Center Frame Width"

    ' Constant Used for PreRounding the Center/Flanker Frame widths and Angle of Deflection Questions.
    ' Everything is rounded out to the 5th decimal place.
    Public Const BayBowRoundingNumber As Integer = 5

    ''' <summary>
    ''' Updated bay bow logic starts False, as does the updated bay bow dimension line logic.
    ''' </summary>
    Public Const UsingUpdatedBayBowLogic As Boolean = False

#End Region

#Region "Sky Wall Constants"

    'Needed to provide backend names for Overalls as defined in SharedLibrary.
    Public Const OverallOpeningWidthDimensionName As String = "Overall Opening Width"
    ''' <summary>
    ''' Overall Opening Width and Overall Opening Height are in neither name list built near the
    ''' end. The product-level Opening Width and Opening Height are in the window list.
    ''' </summary>
    Public Const OverallOpeningHeightDimensionName As String = "Overall Opening Height"

    'Angled Openings - Garden Window 
    Public Const GardenWindowSlopeDimensionName As String = "Garden Window Slope"
    ''' <summary>
    ''' The garden window slope and flanker width names sit among the sky wall names under the
    ''' angled openings heading.
    ''' </summary>
    Public Const GardenWindowFlankerWidthDimensionName As String = "Garden Window Flanker Width"

    ''' <summary>
    ''' Face Height Dimension as defined in Sky Wall Standard.
    ''' </summary>
    Public Const SkyWallFaceHeightDimensionName As String = "Sky Wall Face Height"
    ''' <summary>
    ''' The transom height pairs with the face height above. The entry type answer further down that
    ''' includes Transom Height names it as an input.
    ''' </summary>
    Public Const SkyWallTransomHeightDimensionName As String = "Sky Wall Transom Height"
    ''' <summary>
    ''' Dimension that notifies the Sky Wall Standard Scripts which values are entered by the user.
    ''' </summary>
    Public Const DimensionalEntryTypeDimensionName As String = "Dimensional Entry Type" 'This value contains answers for the Entry Types for Sky Wall.
    ''' <summary>
    ''' The linear tolerance, 0.001, equals GenericLineTolerance. The angular one, 0.0625, is one
    ''' sixteenth, far looser than GenericAngleTolerance of 0.0001.
    ''' </summary>
    Public Const SkyWallToleranceLinearDimension As Double = 0.001
    Public Const SkyWallToleranceAngularDimension As Double = 0.0625

#Region "Base Look Dimensions"

    ''' <summary>
    ''' Used by Base Lines. Used to enable/disable the use of Look-Based Dimensions.
    ''' </summary>
    Public Const LookEnterByLookDimensionsDimensionName As String = "Enter By Overall Size"
    ''' <summary>
    ''' The look-based dimension names begin with Look. The base look names further down have no
    ''' prefix, such as Center Size, and get BaseLookPrefix only when a name is composed.
    ''' </summary>
    Public Const LookEnterByLookDimensionsAnswerName As String = "Yes"
    Public Const LookCenterSizeDimensionName As String = "Look Center Size"
    Public Const LookFlankerSizeDimensionName As String = "Look Flanker Size"
    Public Const LookFirstSizeDimensionName As String = "Look First Size"
    Public Const LookSecondSizeDimensionName As String = "Look Second Size"

    ''' <summary>
    ''' The TipToTip forms, Look TipToTip Width and Look TipToTip Height, put TipToTip after Look,
    ''' not before it.
    ''' </summary>
    Public Const LookWidthDimensionName As String = "Look Width"
    Public Const LookHeightDimensionName As String = "Look Height"
    Public Const LookTipToTipWidthDimensionName As String = "Look TipToTip Width"
    Public Const LookTipToTipHeightDimensionName As String = "Look TipToTip Height"

    ''' <summary>
    ''' Look Width Ratio and Look Height Ratio have bare base look forms further down: Width Ratio
    ''' and Height Ratio.
    ''' </summary>
    Public Const LookWidthRatioDimensionName As String = "Look Width Ratio"
    Public Const LookHeightRatioDimensionName As String = "Look Height Ratio"

    ''' <summary>
    ''' Original dimension names used with the "Base Look" prefix.
    ''' </summary>
    Public Const BaseLookCenterSizeDimensionName As String = "Center Size"
    ''' <summary>
    ''' Neither BaseLookPrefix nor these names carry the joining space. Composing BaseLookPrefix, a
    ''' space and BaseLookFlankerSizeDimensionName gives Base Look Flanker Size; without the space
    ''' the words run together.
    ''' </summary>
    Public Const BaseLookFlankerSizeDimensionName As String = "Flanker Size"
    Public Const BaseLookFirstSizeDimensionName As String = "First Size"
    Public Const BaseLookSecondSizeDimensionName As String = "Second Size"

    ''' <summary>
    ''' These ratio names are the bare forms of Look Width Ratio and Look Height Ratio above.
    ''' </summary>
    Public Const BaseLookWidthRatioDimensionName As String = "Width Ratio"
    Public Const BaseLookHeightRatioDimensionName As String = "Height Ratio"

    ''' <summary>
    ''' Constant is used to indicate the prefix that is required on Look-Based Frame Size Dimensions.
    '''  i.e. Base Look Center Size, Base Look Flanker Size, Base Look First Size, Base Look Second Size
    ''' </summary>
    Public Const BaseLookPrefix As String = "Base Look"

    ''' <summary>
    ''' Constant for the dimensional entry type of FaceHeight_Projection_Angle. 
    ''' </summary>
    Public Const SkyWallDimEntryTypeAnswer_FaceHeight_Projection_Angle As String = "Face Height, Projection, Angle"

    ''' <summary>
    ''' Question answer for the dimensional entry type of "Face Height, Projection, Transom Height".
    ''' </summary>
    ''' <remarks>Transom Height is only visible/relevant for Gable configurations.</remarks>
    Public Const SkyWallDimEntryTypeAnswer_FaceHeight_Projection_TransomHeight As String = "Face Height, Projection, Transom Height"

#End Region

#End Region

    '------------------------------------

#Region "Corner Unit Dimension Constants"
    ''' <summary>
    ''' Standard and Inverted are the two answers of the Corner Unit Type dimension named in the
    ''' angle of deflection block.
    ''' </summary>
    Public Const StandardCornerUnitTypeAnswerName As String = "Standard"
    Public Const InvertedCornerUnitTypeAnswerName As String = "Inverted"
#End Region
    ''' <summary>
    ''' Of the TipToTip switches, only measurement filtering starts True. Window group measurements,
    ''' measurements, true geometric offsets and layer sub-units all start False.
    ''' </summary>
    Public Const TipToTipWindowGroupMeasurementsAvailable As Boolean = False
    Public Const TipToTipMeasurementsAvailable As Boolean = False
    Public Const TipToTipTrueGeometricOffsets As Boolean = False
    Public Const TipToTipMeasurementFilteringFromAvailable As Boolean = True
    Public Const UseTipToTipLayerSubUnits As Boolean = False

    'TipToTip Object Name/Backend String Constants - To be used with the dimension, smartText, or wrapping answers. DO NOT CHANGE THESE STRING VALUES.
    Public Const TipToTipBaseIdentifierString As String = "TipToTip"
    ''' <summary>
    ''' Identifier strings replace the TipToTip text inside dimension names. The windowset list near
    ''' the end uses seven of them, from Rough Opening through Custom2, and leaves out Call Size and
    ''' Finished Opening.
    ''' </summary>
    Public Const TipToTipRoughOpeningIdentifierString As String = "Rough Opening"
    Public Const TipToTipBrickmouldIdentifierString As String = "Brickmould"
    Public Const TipToTipMasonryIdentifierString As String = "Masonry"
    Public Const TipToTipInsideJambIdentifierString As String = "Inside Jamb"
    ''' <summary>
    ''' Glass as an identifier has the same text as GlassLayerName, GlassSubUnitName and other Glass
    ''' constants, so a search by value finds all of them.
    ''' </summary>
    Public Const TipToTipGlassIdentifierString As String = "Glass"
    Public Const TipToTipCustom1IdentifierString As String = "Custom1"
    Public Const TipToTipCustom2IdentifierString As String = "Custom2"
    Public Const TipToTipCallSizeIdentifierString As String = "Call Size"
    Public Const TipToTipFinishedOpeningIdentifierString As String = "Finished Opening"

    ''' <summary>
    ''' TipToTip Name Format. Takes in Measurement Identifier Strings.
    ''' </summary>
    Public Const TipToTipDisplayOnlyNameFormat As String = "{0} Display Only"

    ' TipToTip StartX/StartY/Width/Height/ShortSide/HeadLength/Radius/MinorRadius/MajorRadius Dimension Names.
    Public Const TipToTipStartXDimensionName As String = "TipToTip StartX"
    ''' <summary>
    ''' These nine names are the ones the windowset list expands. Each contains TipToTip exactly
    ''' once, at the start, so one replacement yields one name: TipToTip StartY with Masonry becomes
    ''' Masonry StartY.
    ''' </summary>
    Public Const TipToTipStartYDimensionName As String = "TipToTip StartY"
    Public Const TipToTipWidthDimensionName As String = "TipToTip Width"
    Public Const TipToTipHeightDimensionName As String = "TipToTip Height"
    Public Const TipToTipShortSideDimensionName As String = "TipToTip Short Side"
    Public Const TipToTipHeadLengthDimensionName As String = "TipToTip Head Length"
    Public Const TipToTipRadiusDimensionName As String = "TipToTip Radius"
    Public Const TipToTipMinorRadiusDimensionName As String = "TipToTip Minor Radius"
    Public Const TipToTipMajorRadiusDimensionName As String = "TipToTip Major Radius"

    ''' <summary>
    ''' The measurement type name goes into the windowset list unchanged, with no identifier
    ''' expansion. The Side 1 and Side 2 TipToTip widths are in neither list.
    ''' </summary>
    Public Const TipToTipMeasurementTypeDimensionName As String = "TipToTip Measurement Type"
    Public Const TipToTipSide1WidthDimensionName As String = "TipToTip Side 1 Width"
    Public Const TipToTipSide2WidthDimensionName As String = "TipToTip Side 2 Width"

    'Measurement Question Answers - Generic, applicable to most PK Lines.
    Public Const TipToTipFrameSizeMeasurementName As String = "Frame Size"
    ''' <summary>
    ''' Most measurement answers equal the identifier strings above; for example, Rough Opening
    ''' appears in both. Frame Size has no identifier, and Finished Opening has no measurement
    ''' answer here.
    ''' </summary>
    Public Const TipToTipRoughOpeningMeasurementName As String = "Rough Opening"
    Public Const TipToTipBrickmouldMeasurementName As String = "Brickmould"
    Public Const TipToTipMasonryMeasurementName As String = "Masonry"
    Public Const TipToTipInsideJambMeasurementName As String = "Inside Jamb"
    Public Const TipToTipGlassMeasurementName As String = "Glass"
    Public Const TipToTipCustom1MeasurementName As String = "Custom1"
    Public Const TipToTipCustom2MeasurementName As String = "Custom2"

    ''' <summary>
    ''' This is the Vendor Measurement Type that is populated to the Original Vendor Custom Size Dimension
    ''' </summary>
    Public Const TipToTipCallSizeMeasurementName As String = "Call Size"

#End Region

    '------------------------------------

#Region "Product Dimension Constants"

    ''' <summary>
    ''' The window name list near the end contains every name in this block except Call Width and
    ''' Call Height.
    ''' </summary>
    Public Const CallWidthDimensionName As String = "Call Width"
    Public Const CallHeightDimensionName As String = "Call Height"
    Public Const FrameWidthDimensionName As String = "Frame Width"
    Public Const FrameHeightDimensionName As String = "Frame Height"
    Public Const SlabWidthDimensionName As String = "Slab Width"
    ''' <summary>
    ''' Slab Width and Slab Height here have the same text as SUSlabWidthDimensionName and
    ''' SuSlabHeightDimensionName.
    ''' </summary>
    Public Const SlabHeightDimensionName As String = "Slab Height"
    Public Const OpeningWidthDimensionName As String = "Opening Width"
    Public Const OpeningHeightDimensionName As String = "Opening Height"
    Public Const FrameShortSideDimensionName As String = "Frame Short Side"
    Public Const FrameHeadLengthDimensionName As String = "Frame Head Length"
    Public Const FrameSillLengthDimensionName As String = "Frame Sill Length"
    Public Const FrameLeftHeadLengthDimensionName As String = "Frame Left Head Length"
    Public Const FrameRightHeadLengthDimensionName As String = "Frame Right Head Length"
    Public Const FramePitchOffsetDimensionName As String = "Frame Pitch Offset"
    Public Const FramePitchedHeadLengthDimensionName As String = "Frame Pitched Head Length"
    Public Const FramePitchAngleDimensionName As String = "Frame Pitch Angle"
    Public Const FrameMinorAngleDimensionName As String = "Frame Minor Angle"
    Public Const FrameMajorAngleDimensionName As String = "Frame Major Angle"
    Public Const FrameRadiusDimensionName As String = "Frame Radius"
    Public Const FrameMinorRadiusDimensionName As String = "Frame Minor Radius"
    Public Const FrameMajorRadiusDimensionName As String = "Frame Major Radius"
    Public Const FrameXAxisDimensionName As String = "Frame X-Axis"
    Public Const FrameYAxisDimensionName As String = "Frame Y-Axis"
    ''' <summary>
    ''' The value spells out Frame Radius Point Offset, while the constant name shortens it to RPO.
    ''' Lookups use the spelled-out text.
    ''' </summary>
    Public Const FrameRPODimensionName As String = "Frame Radius Point Offset"
    Public Const SashSplitDimensionName As String = "Sash Split"
    Public Const CustomSashSplitDimensionName As String = "Custom Sash Split"
#End Region

    '------------------------------------

#Region "SideLite Dimension Constants"
    Public Const NavigateToFrameSizeDimensionAfterSelectCustomCallSize As Boolean = False
    ' Panel widths
    Public Const LeftPanelWidthDimensionName As String = "Left Panel Width"
    Public Const RightPanelWidthDimensionName As String = "Right Panel Width"

    ' Corner location
    Public Const CornerUnitLocationDimensionName As String = "Corner Unit Location"
    ''' <summary>
    ''' The corner unit location answers are Side 1 and Side 2, the same wording as the Side 1 Width
    ''' and Side 2 Width dimension names.
    ''' </summary>
    Public Const LeftCornerUnitLocationAnswerName As String = "Side 1"
    Public Const RightCornerUnitLocationAnswerName As String = "Side 2"

#End Region

#Region "Glass-Based Dimension Constants"
    ''' <summary>
    ''' Glass Width and Glass Height are separate from the glass limitation names further down,
    ''' which add a Min or Max prefix.
    ''' </summary>
    Public Const GlassWidthDimensionName As String = "Glass Width"
    Public Const GlassHeightDimensionName As String = "Glass Height"
#End Region

#Region "SU Slab Based Dimension Constants"
    ''' <summary>
    ''' These hold the same text as SlabWidthDimensionName and SlabHeightDimensionName, so both
    ''' pairs name one dimension by value. Changing only one pair would split them.
    ''' </summary>
    Public Const SUSlabWidthDimensionName As String = "Slab Width"
    Public Const SuSlabHeightDimensionName As String = "Slab Height"
#End Region

#Region "Wall Based Dimension Constants"
    ''' <summary>
    ''' Number of Rows matches WindowGroup_NumberOfRowsDimensionBackendName. Number of Panels
    ''' matches the multi-panel and garage door panel count questions further down.
    ''' </summary>
    Public Const WallRowCountDimensionName As String = "Number of Rows"
    Public Const WallPanelCountDimensionName As String = "Number of Panels"

#End Region

#Region "Layout Questions Constants"
    ''' <summary>
    ''' Each count question, for width and for height, has a Custom counterpart. The side-specific
    ''' Number Wide questions below add a Side 1 or Side 2 prefix.
    ''' </summary>
    Public Const LayoutQuestions_NumberWideName As String = "Number Wide"
    Public Const LayoutQuestions_CustomNumberWideName As String = "Custom Number Wide"
    Public Const LayoutQuestions_NumberHighName As String = "Number High"
    Public Const LayoutQuestions_CustomNumberHighName As String = "Custom Number High"
    ''' <summary>
    ''' Looks is plural here, while the look dimension names use the singular Look.
    ''' </summary>
    Public Const LayoutQuestions_Look As String = "Looks"

    Public Const LayoutQuestions_GardenWindowTransomCount As String = "Garden Window Transom Count"

    Public Const LayoutQuestions_SkyWallTransomCount As String = "Sky Wall Transom Count"
    Public Const LayoutQuestions_Side1NumberWideName As String = "Side 1 Number Wide"
    Public Const LayoutQuestions_Side2NumberWideName As String = "Side 2 Number Wide"
#End Region

#Region "Common Question Dimension Constants"

#Region "Product List Tile Question Constants"
    ''' <summary>
    ''' Both tile question names are Nothing, a null String reference. Code reading them has to
    ''' handle a null before using it as a name.
    ''' </summary>
    Public Const ProductListTileDisplayQuestionName As String = Nothing
    Public Const ProductListTileBackendQuestionName As String = Nothing
#End Region

#Region "Window Functionality Constants"
    ''' <summary>
    ''' The group and the question share the text Unit Type, as does RatingQuestionGroupName further
    ''' down, so all three match the same name.
    ''' </summary>
    Public Const UnitTypeQuestionGroupName As String = "Unit Type" '<-Backend Name of the Unit Type Question Group
    Public Const UnitTypeQuestionName As String = "Unit Type"
    Public Const OperationQuestionName As String = "Operation / Venting"
    Public Const SwingTypeQuestionName As String = "Swing Type"
    Public Const ActiveInactivePanelDesignQuestionName As String = "Active / Inactive Panel Design"
    Public Const CombinationOperationQuestionName As String = "Combination Operation / Venting"
    Public Const CombinationOperationCustomAnswerName As String = "Custom"
    ''' <summary>
    ''' The combination operation answer delimiter is a pipe, the same character as the description
    ''' EDI pair delimiter.
    ''' </summary>
    Public Const CombinationOperationAnswerDelimeter As String = "|"
    Public Const ReplacementPartLocationQuestionName As String = "Replacement Part Location"

#Region "Glass Type Constants"
    ''' <summary>
    ''' Tempered and Egress each have a Yes answer constant. Only Tempered also defines No.
    ''' </summary>
    Public Const GlassTemperedQuestionName As String = "Tempered"
    Public Const GlassTemperedYesAnswerName As String = "Yes"
    Public Const GlassTemperedNoAnswerName As String = "No"
    Public Const GlassEgressQuestionName As String = "Egress"
    Public Const GlassEgressYesAnswerName As String = "Yes"
#End Region

    ''' <summary>
    ''' The intermediate rail and stile counts, like the continuous rail count below, each come as a
    ''' plain question and a Custom question.
    ''' </summary>
    Public Const IntermediateRailsQuestionName As String = "Number of Intermediate Rails"
    Public Const CustomIntermediateRailsQuestionName As String = "Custom Number of Intermediate Rails"
    Public Const IntermediateStilesQuestionName As String = "Number of Intermediate Stiles"
    Public Const CustomIntermediateStilesQuestionName As String = "Custom Number of Intermediate Stiles"
    ''' <summary>Inlite question that will determine what kind of a sash panel is being worked on (be it a wood, glass or something else)</summary>
    Public Const SRPanelTypeQuestionName As String = "Panel Type"
    ''' <summary>
    ''' Glass as the panel type answer has the same text as the other Glass constants.
    ''' </summary>
    Public Const SRGlassPanelTypeAnswerName As String = "Glass"

    Public Const ContinuousIntermediateRailsQuestionName As String = "Continuous Rail Count"
    Public Const CustomContinuousIntermediateRailsQuestionName As String = "Custom Continuous Rail Count"

    'RAILS
    Public Const SRStileShapeQuestionName As String = "Stile Shape"
    ''' <summary>
    ''' Stiles, general rails, head rails and sill rails each have their own shape question.
    ''' </summary>
    Public Const SRRailShapeQuestionName As String = "Rail Shape"
    Public Const SRHeadRailShapeQuestionName As String = "Head Rail Shape"
    Public Const SRSillRailShapeQuestionName As String = "Sill Rail Shape"
    ''' <summary>
    ''' Window Configuration Question that will utilize Rail Face/Rail Shape/Custom Insets
    ''' </summary>
    Public Const SRRailConfigTypeQuestionName As String = "Rail Configuration Type"
    ''' <summary>
    ''' Panel connected to the Rail Configuration.
    ''' </summary>
    ''' <remarks>
    ''' SRPanelConfigurationQuestionName should be used in its place.
    ''' </remarks>
    Public Const SRRailConfigPanelTypeQuestionName As String = "Rail Configuration Panel Type"

    ''' <summary>
    ''' Bullet and Diamond Bullet carry Prefab Answer notes. Standard has none.
    ''' </summary>
    Public Const SRRailConfigTypeBulletAnswerName As String = "Bullet" 'Prefab Answer
    Public Const SRRailConfigTypeDiamondBulletAnswerName As String = "Diamond Bullet" 'Prefab Answer
    Public Const SRRailConfigTypeStandardAnswerName As String = "Standard"

    'PANEL CONFIGURATION
    Public Const SRPanelConfigurationQuestionName As String = "Panel Configuration"
    ''' <summary>
    ''' Option available for panel configuration question.
    ''' </summary>
    Public Const SRStickingOptionQuestionName As String = "Sticking Option"
    ''' <summary>
    ''' Used as subpanel type for specific configuration types. 
    ''' </summary>
    Public Const SRSubPanelTypeQuestionName As String = "Sub Panel Type"
    ''' <summary>
    ''' The configuration radius entry and the configuration radius are separate questions.
    ''' </summary>
    Public Const SRConfigRadiusEntryQuestionName As String = "Configuration Radius Entry"
    Public Const SRConfigRadiusQuestionName As String = "Configuration Radius"
    ''' <summary>
    ''' Question determines to which face each panel in a configuration is related (by default will be external face)
    ''' Three Answers available: Center, Interior or Exterior
    ''' </summary>
    Public Const SRConfigRailFaceQuestionName As String = "Configuration Rail Face"

    ''' <summary>
    ''' The custom rail face pairs with the rail face question above, like the intermediate rail
    ''' configuration face pair further down.
    ''' </summary>
    Public Const SRConfigCustomRailFaceQuestionName As String = "Configuration Custom Rail Face"

    Public Const SRPanelConfigCrossBuckAnswerName As String = "Cross Buck" 'Prefab Answer
#Region "CrossBuck Split"

    ''' <summary>
    ''' Question allowing the selection of the split CrossBuck location. This question will only be visible
    ''' when the Panel Configuration is set to CrossBuck
    ''' </summary>
    Public Const SRCrossbuckSplitQuestionName As String = "Crossbuck Split"
    ''' <summary>
    ''' The split answers name the rail that splits the crossbuck. The Only answers below name a
    ''' single rail with no split, using the same top left and bottom left wording.
    ''' </summary>
    Public Const SRCrossbuckSplitTopleftToBottomRightAnswerName As String = "Split by Top Left to Bottom Right Rail"
    Public Const SRCrossbuckSplitBottomLeftToTopRightAnswerName As String = "Split by Bottom Left to Top Right Rail"

    ''' <summary>
    ''' Crossbuck configuration answer value if not split by rails. "Top Left to Bottom Right Rail Only"
    ''' </summary>
    Public Const SRCrossBuckTopLeftToBottomRightOnlyAnswerName As String = "Top Left to Bottom Right Rail Only"
    Public Const SRCrossBuckBottomLeftToTopRightOnlyAnswerName As String = "Bottom Left to Top Right Rail Only"

#End Region

    ''' <summary>
    ''' Circle Inset and 3 Bottom 2 Top carry Prefab Answer notes. Clipped Corners does not.
    ''' </summary>
    Public Const SRPanelConfigCircleInsetAnswerName As String = "Circle Inset" 'Prefab Answer
    Public Const SRPanelConfig3Bottom2TopAnswerName As String = "3 Bottom 2 Top" 'Prefab Answer
    Public Const SRPanelConfigClippedCornersAnswerName As String = "Clipped Corners"

    Public Const SRPanelConfigCustomAnswerName As String = "Custom" 'Prefab Answer

#Region "Rail Groove"
    'Groove Type
    Public Const SRGrooveTypeQuestionName As String = "Groove Type"
    ''' <summary>
    ''' The groove type None has the same text as SRClavosTypeNoneAnswerName.
    ''' </summary>
    Public Const SRGrooveTypeNoneAnswerName As String = "None"

    Public Const SRGrooveThicknessQuestionName As String = "Groove Thickness"

    'Groove Orientation
    Public Const SRGrooveOrientationQuestionName As String = "Groove Orientation"
    ''' <summary>
    ''' The orientation answers are Horizontal and Vertical.
    ''' </summary>
    Public Const SRGrooveOrientationHorizontalAnswerName As String = "Horizontal"
    Public Const SRGrooveOrientationVerticalAnswerName As String = "Vertical"

    'Groove Spacing
    Public Const SRGrooveMinDistanceQuestionName As String = "Groove Minimum Distance" ' Affects the location of Grooves on a given Rail.
    ''' <summary>
    ''' Grooves are entered either by desired distance or by number of grooves, the two answer names
    ''' that follow.
    ''' </summary>
    Public Const SRGrooveEntryTypeQuestionName As String = "Groove Entered By"
    Public Const SRGrooveEntryTypeDesiredSizeAnswerName As String =
                    "Desired Distance Between Grooves"
    Public Const SRGrooveEntryTypeNumberOfGroovesAnswerName As String = "Number of Grooves"

    'Hidden Details Generated Based on Inputs from Groove Menu
    Public Const SRGrooveCountQuestionName As String = "Groove Count"
    Public Const SRGrooveDesiredSpacingQuestionName As String = "Groove Desired Distance"
    ''' <summary>
    ''' Groove Count, Groove Desired Distance and Groove Spacing are three distinct names, so the
    ''' entered distance and the resulting spacing sit in separate questions.
    ''' </summary>
    Public Const SRGrooveSpacingQuestionName As String = "Groove Spacing"

#Region "Groove Division Size Offset"
    ''' <summary>
    ''' The division size offset comes as one general question plus left and right variants.
    ''' </summary>
    Public Const SRDrawGrooveToOffsetQuestionName As String = "Draw Groove To Offset"
    Public Const SRGrooveDivisionSizeOffsetQuestionName As String = "Division Size Offset"
    Public Const SRGrooveLeftDivisionSizeOffsetQuestionName As String = "Left Division Size Offset"
    Public Const SRGrooveRightDivisionSizeOffsetQuestionName As String = "Right Division Size Offset"
#End Region

#End Region

#End Region

#Region "Rail Clavo Information"
    ''' <summary>
    ''' The clavos types are None, Circle, Square and Diamond, with size and offset questions beside
    ''' them.
    ''' </summary>
    Public Const SRClavosTypeQuestionName As String = "Clavos Type"
    Public Const SRClavosTypeNoneAnswerName As String = "None"
    Public Const SRClavosTypeCircleAnswerName As String = "Circle Clavos"
    Public Const SRClavosTypeSquareAnswerName As String = "Square Clavos"
    Public Const SRClavosTypeDiamondAnswerName As String = "Diamond Clavos"
    Public Const SRClavosSizeQuestionName As String = "Clavos Size"
    Public Const SRClavosOffsetQuestionName As String = "Clavos Offset"
#End Region

#Region "Intermediate Rail Configurations"
    ' Refers to Panel Configuration defined on the Intermediate Rail.

    Public Const SRIntRailConfigurationRailFace As String = "Rail Configuration Face"
    ' Values of SRIntRailConfigurationRailFace
    ' Internal
    ' Center
    ' External

    Public Const SRIntRailConfigurationCustomRailFace As String = "Rail Configuration Custom Face"

#End Region

#Region "UValue/SHGC/AL/CR/VT/DP Based Constants"

    ''' <summary>
    ''' The DP rating questions come in three forms for overall, positive and negative: entered,
    ''' calculated, and calculated metric.
    ''' </summary>
    Public Const RatingRequiredQuestionName As String = "Rating Required"
    Public Const OverallRatingQuestionName As String = "Overall Rating"
    Public Const PositiveRatingQuestionName As String = "Positive DP Rating"
    Public Const NegativeRatingQuestionName As String = "Negative DP Rating"
    Public Const CalculatedOverallRatingQuestionName As String = "Calculated Overall Rating"
    Public Const CalculatedPositiveRatingQuestionName As String = "Calculated Positive DP Rating"
    Public Const CalculatedNegativeRatingQuestionName As String = "Calculated Negative DP Rating"
    ''' <summary>
    ''' The metric forms repeat the calculated names with Metric inserted after Calculated.
    ''' </summary>
    Public Const CalculatedMetricOverallRatingQuestionName As String = "Calculated Metric Overall Rating"
    Public Const CalculatedMetricPositiveRatingQuestionName As String =
                    "Calculated Metric Positive DP Rating"
    Public Const CalculatedMetricNegativeRatingQuestionName As String =
                    "Calculated Metric Negative DP Rating"
    ''' <summary>
    ''' The backend name reads DP Rule ID, although the constant is called
    ''' RatingClassIDQuestionName.
    ''' </summary>
    Public Const RatingClassIDQuestionName As String = "DP Rule ID"
    ''' <summary>
    ''' The members have fixed Integer values, 0, 5, 8 and 13, so their stored numbers don't shift
    ''' if the declarations are reordered. The enum is nested, so outside this class it is written
    ''' NonCS_CommonConstants.RatingValidationTypes.
    ''' </summary>
    Public Enum RatingValidationTypes As Integer
        Limitations = 0
        QAFiltering = 5
        ' Members the PK libraries name (appended).
        None = 8
        ' Members the PK libraries name (appended).
        QuestionsOnly = 13
    End Enum
    ''' <summary>
    ''' Defaults to Limitations, the member with value 0.
    ''' </summary>
    Public Const RatingValidationType As RatingValidationTypes = RatingValidationTypes.Limitations

    Public Const RatingTypeQuestionName As String = "Rating Type"
    Public Const RatingDescriptionTextQuestionName As String = "Description Text"
    Public Const RatingExtraFieldQuestionName As String = "Rating Extra Field"
    ''' <summary>
    ''' The rating type answer for none is the text No.
    ''' </summary>
    Public Const RatingTypeNoneAnswerName As String = "No"
    Public Const RatingSetStopTypes As Boolean = False
    Public Const RatingQuestionGroupName As String = "Unit Type"

#End Region

    Public Const UseStandardUnitRatingFunctionality As Boolean = False
#End Region

    '------------------------------------

#Region "Specialty Window Questions"

    ''' <summary>
    ''' Number of Walls here has the same text as RoomQuestion_NumberOfWallsBackendName further
    ''' down.
    ''' </summary>
    Public Const RoomNumberOfWallsQuestionName As String = "Number of Walls"
    Public Const RoomConfigurationQuestionName As String = "Configuration"
    Public Const RoomSeriesQuestionName As String = "Series"

    ''' <summary>
    ''' Obsolete with no error flag, so code that uses it compiles with a warning. The message
    ''' points to the answer's IsBlankAnswer property instead.
    ''' </summary>
    <Obsolete("Use the IsBlankAnswer property on the answer")>
    Public Const UnansweredQuestionAnswerName As String = "Unanswered"
    ''' <summary>
    ''' The dimension form carries a -1 suffix in its text and the same warning-only obsolete
    ''' marking.
    ''' </summary>
    <Obsolete("Use the IsBlankAnswer property on the answer")>
    Public Const UnansweredDimensionAnswerName As String = "Unanswered-1"

#Region "SideLite Location Question Constants"
    Public Const SideLiteLocationQuestionName As String = "Sidelite Mulling Location"

#End Region

#End Region

    '------------------------------------

#Region "Door Hardware Dimension Questions"
    ''' <summary>
    ''' The lockset and the deadbolt each have backset, height and diameter questions.
    ''' </summary>
    Public Const LocksetBacksetQuestionName As String = "Lockset Backset"
    Public Const LocksetHeightQuestionName As String = "Lockset Height"
    Public Const LocksetDiameterQuestionName As String = "Lockset Diameter"
    Public Const DeadboltBacksetQuestionName As String = "Deadbolt Backset"
    Public Const DeadboltHeightQuestionName As String = "Deadbolt Height"
    Public Const DeadboltDiameterQuestionName As String = "Deadbolt Diameter"
#End Region

    ''' <summary>
    ''' Number of Panels here matches WallPanelCountDimensionName and
    ''' GarageDoorNumberOfPanelsQuestionName by value.
    ''' </summary>
    Public Const MultiPanelNumberOfTracksQuestionName As String = "Number of Tracks"
    Public Const MultiPanelNumberOfPanelsQuestionName As String = "Number of Panels"

    Public Const MultiPanelPanelOperationQuestionName As String = "Panel Operation"

    'Bifold stacking
    Public Const MultiPanelPanelStackingQuestionName As String = "Panel Stacking"
    ''' <summary>
    ''' The stacking answers are Standard and Reversed. Standard is also the text of other answer
    ''' constants, such as the standard corner unit type.
    ''' </summary>
    Public Const MultiPanelPanelStackingStandardAnswerName As String = "Standard"
    Public Const MultiPanelPanelStackingReverseAnswerName As String = "Reversed"

    Public Const MultiPanelPocketLocationQuestionName As String = "Pocket Location"
    ''' <summary>
    ''' The pocket location answers are Right, Left and Both.
    ''' </summary>
    Public Const MultiPanelPocketLocationRightAnswerName As String = "Right"
    Public Const MultiPanelPocketLocationLeftAnswerName As String = "Left"
    Public Const MultiPanelPocketLocationBothAnswerName As String = "Both"

#Region "Sash Replacement Part Number Filtering"

    ''' <summary>
    ''' The remake question and its question group share the same _StdPK-suffixed name. The room
    ''' location names use the same suffix; the assessment questions below don't.
    ''' </summary>
    Public Const RemakeQuestionName As String = "Remake_StdPK"

    Public Const OriginalOrderNumberQuestionName As String = "OriginalOrderNumber_StdPK"

    Public Const RemakeQuestionGroupName As String = "Remake_StdPK"

    Public Const RoomLocationName As String = "RoomLocation_StdPK"
    Public Const CustomRoomLocationName As String = "Custom_RoomLocation_StdPK"

    Public Const FromTakeOffAssessmentRoomQuestionName As String = "Assessment Room"
    Public Const FromTakeOffAssessmentZipCodeQuestionName As String = "Assessment Zip Code"
    ''' <summary>
    ''' Year Built drops the Assessment prefix used by the room and zip code questions.
    ''' </summary>
    Public Const FromTakeOffAssessmentYearBuiltQuestionName As String = "Year Built"

#End Region

#Region "louvers"

    ''' <summary>
    ''' The louver group, count, material and egress count are separate names. Glass as a louver
    ''' material has the same text as the other Glass constants.
    ''' </summary>
    Public Const LouverOptionsQuestionGroupName As String = "Louver Options"
    Public Const LouverCountQuestionName As String = "Louver Count"
    Public Const LouverMaterialQuestionName As String = "Louver Material"
    Public Const LouverMaterialGlassAnswerName As String = "Glass"
    ''' <summary>
    ''' Egress Louver Count is separate from Louver Count, so egress louvers are counted under their
    ''' own question.
    ''' </summary>
    Public Const LouverEgressCountQuestionName As String = "Egress Louver Count"
#End Region
    '------------------------------------

#Region "Operation Name Constants - Localizes Operation Custom Answer Strings to a Shared Library Class for Maintenance"

#Region "Operation Dimension Answer Name Constants"

    'CASEMENT
    Public Const OperationValue_CasementLeft As String = "Left"
    ''' <summary>
    ''' Operation values are compared as exact strings. The casement Left and Right are the same
    ''' text as the single sliding, swinging, entry and tilt-turn door values, so the value alone
    ''' doesn't tell which product it belongs to.
    ''' </summary>
    Public Const OperationValue_CasementRight As String = "Right"
    Public Const OperationValue_Awning As String = "Awning"
    Public Const OperationValue_Hopper As String = "Hopper"

    'SINGLEHUNG
    Public Const OperationValue_SingleHungOperation As String = "Single Hung"
    Public Const OperationValue_DoubleHungOperation As String = "Double Hung"

    'SLIDER
    Public Const OperationValue_SingleSliderXOOperation As String = "XO"
    ''' <summary>
    ''' Slider values are strings of X and O, such as XO, OX and OO. The two OXO variants add Left
    ''' or Right because their letters alone are identical.
    ''' </summary>
    Public Const OperationValue_SingleSliderOXOperation As String = "OX"
    Public Const OperationValue_SingleSliderOOOperation As String = "OO"
    Public Const OperationValue_DoubleSliderOperation As String = "XX"
    Public Const OperationValue_TripleSliderXOXOperation As String = "XOX"
    Public Const OperationValue_TripleSliderOXOLeftOperation As String = "OXO Left"
    Public Const OperationValue_TripleSliderOXORightOperation As String = "OXO Right"
    Public Const OperationValue_TripleSliderXOOOperation As String = "XOO"
    Public Const OperationValue_TripleSliderOOXOperation As String = "OOX"
    Public Const OperationValue_QuadSliderXOOXOperation As String = "XOOX"
    Public Const OperationValue_QuadSliderOXXOOperation As String = "OXXO"

    'TILT/SLIDER
    Public Const OperationValue_TiltSingleSliderXOOperation As String = "XO"
    ''' <summary>
    ''' The tilt slider values repeat XO, OX and OO from the plain slider, so the string can't tell
    ''' the two products apart.
    ''' </summary>
    Public Const OperationValue_TiltSingleSliderOXOperation As String = "OX"
    Public Const OperationValue_TiltSingleSliderOOOperation As String = "OO"

    'SLIDING DOOR
    Public Const OperationValue_SingleSlidingDoorLeftOperation As String = "Left"
    Public Const OperationValue_SingleSlidingDoorRightOperation As String = "Right"
    Public Const OperationValue_DoubleSlidingDoorXOOperation As String = "XO"
    Public Const OperationValue_DoubleSlidingDoorOXOperation As String = "OX"
    Public Const OperationValue_TripleSlidingDoorXOXOperation As String = "XOX"
    Public Const OperationValue_TripleSlidingDoorOXOLeftOperation As String = "OXO Left"
    Public Const OperationValue_TripleSlidingDoorOXORightOperation As String = "OXO Right"
    Public Const OperationValue_TripleSlidingDoorXOOOperation As String = "XOO"
    Public Const OperationValue_TripleSlidingDoorOOXOperation As String = "OOX"
    Public Const OperationValue_QuadSlidingDoorXOOXOperation As String = "XOOX"
    Public Const OperationValue_QuadSlidingDoorOXXOOperation As String = "OXXO"

    'SWINGING DOOR
    Public Const OperationValue_SingleSwingingDoorLeftOperation As String = "Left"
    Public Const OperationValue_SingleSwingingDoorRightOperation As String = "Right"
    ''' <summary>
    ''' Swinging door codes join one token per panel with hyphens. XL-O has two tokens, XL then O,
    ''' for a two-panel door.
    ''' </summary>
    Public Const OperationValue_DoubleSwingingDoorXL_O As String = "XL-O"
    Public Const OperationValue_DoubleSwingingDoorO_XL As String = "O-XL"
    Public Const OperationValue_DoubleSwingingDoorXR_O As String = "XR-O"
    Public Const OperationValue_DoubleSwingingDoorO_XR As String = "O-XR"
    Public Const OperationValue_DoubleSwingingDoorXL_XL As String = "XL-XL"
    Public Const OperationValue_DoubleSwingingDoorXR_XR As String = "XR-XR"
    Public Const OperationValue_DoubleSwingingDoorXL_XR As String = "XL-XR" ' "XL-XR" and "XR-XL" are not the same.
    Public Const OperationValue_DoubleSwingingDoorXR_XL As String = "XR-XL"
    ''' <summary>
    ''' Triple codes have three tokens and quad codes have four, so splitting a value on the hyphen
    ''' gives the panel count: XL-O-XR splits into three parts.
    ''' </summary>
    Public Const OperationValue_TripleSwingingDoorXL_O_O As String = "XL-O-O"
    Public Const OperationValue_TripleSwingingDoorO_XL_O As String = "O-XL-O"
    Public Const OperationValue_TripleSwingingDoorO_O_XL As String = "O-O-XL"
    Public Const OperationValue_TripleSwingingDoorXL_XL_O As String = "XL-XL-O"
    Public Const OperationValue_TripleSwingingDoorO_XL_XL As String = "O-XL-XL"
    Public Const OperationValue_TripleSwingingDoorXL_O_XL As String = "XL-O-XL"
    Public Const OperationValue_TripleSwingingDoorXL_XL_XL As String = "XL-XL-XL"
    Public Const OperationValue_TripleSwingingDoorXR_O_O As String = "XR-O-O"
    Public Const OperationValue_TripleSwingingDoorO_XR_O As String = "O-XR-O"
    Public Const OperationValue_TripleSwingingDoorO_O_XR As String = "O-O-XR"
    Public Const OperationValue_TripleSwingingDoorXR_XR_O As String = "XR-XR-O"
    Public Const OperationValue_TripleSwingingDoorO_XR_XR As String = "O-XR-XR"
    Public Const OperationValue_TripleSwingingDoorXR_O_XR As String = "XR-O-XR"
    Public Const OperationValue_TripleSwingingDoorXR_XR_XR As String = "XR-XR-XR"
    Public Const OperationValue_TripleSwingingDoorXL_XR_O As String = "XL-XR-O"
    Public Const OperationValue_TripleSwingingDoorXR_XL_O As String = "XR-XL-O"
    Public Const OperationValue_TripleSwingingDoorO_XL_XR As String = "O-XL-XR"
    Public Const OperationValue_TripleSwingingDoorO_XR_XL As String = "O-XR-XL"
    Public Const OperationValue_TripleSwingingDoorXL_O_XR As String = "XL-O-XR"
    Public Const OperationValue_TripleSwingingDoorXR_O_XL As String = "XR-O-XL"
    Public Const OperationValue_TripleSwingingDoorXL_XL_XR As String = "XL-XL-XR"
    Public Const OperationValue_TripleSwingingDoorXL_XR_XR As String = "XL-XR-XR"
    Public Const OperationValue_TripleSwingingDoorXR_XL_XL As String = "XR-XL-XL" ' "XR-XL-XL" and "XL-XR-XR" are not the same.
    Public Const OperationValue_TripleSwingingDoorXR_XR_XL As String = "XR-XR-XL"
    Public Const OperationValue_TripleSwingingDoorXR_XL_XR As String = "XR-XL-XR"
    Public Const OperationValue_TripleSwingingDoorXL_XR_XL As String = "XL-XR-XL"
    ''' <summary>
    ''' This block declares 68 quad swinging door codes, each four hyphen-joined tokens drawn from
    ''' XL, XR and O.
    ''' </summary>
    Public Const OperationValue_QuadSwingingDoorXL_O_O_O As String = "XL-O-O-O"
    Public Const OperationValue_QuadSwingingDoorO_XL_O_O As String = "O-XL-O-O"
    Public Const OperationValue_QuadSwingingDoorO_O_XL_O As String = "O-O-XL-O"
    Public Const OperationValue_QuadSwingingDoorO_O_O_XL As String = "O-O-O-XL"
    Public Const OperationValue_QuadSwingingDoorXL_XL_O_O As String = "XL-XL-O-O"
    Public Const OperationValue_QuadSwingingDoorO_XL_XL_O As String = "O-XL-XL-O"
    Public Const OperationValue_QuadSwingingDoorO_O_XL_XL As String = "O-O-XL-XL"
    Public Const OperationValue_QuadSwingingDoorXL_O_O_XL As String = "XL-O-O-XL"
    Public Const OperationValue_QuadSwingingDoorXL_XL_XL_O As String = "XL-XL-XL-O"
    Public Const OperationValue_QuadSwingingDoorO_XL_XL_XL As String = "O-XL-XL-XL"
    Public Const OperationValue_QuadSwingingDoorXL_XL_O_XL As String = "XL-XL-O-XL"
    Public Const OperationValue_QuadSwingingDoorXL_O_XL_XL As String = "XL-O-XL-XL"
    Public Const OperationValue_QuadSwingingDoorXL_XL_XL_XL As String = "XL-XL-XL-XL"
    Public Const OperationValue_QuadSwingingDoorXR_O_O_O As String = "XR-O-O-O"
    Public Const OperationValue_QuadSwingingDoorO_XR_O_O As String = "O-XR-O-O"
    Public Const OperationValue_QuadSwingingDoorO_O_XR_O As String = "O-O-XR-O"
    Public Const OperationValue_QuadSwingingDoorO_O_O_XR As String = "O-O-O-XR"
    Public Const OperationValue_QuadSwingingDoorXR_XR_O_O As String = "XR-XR-O-O"
    Public Const OperationValue_QuadSwingingDoorO_XR_XR_O As String = "O-XR-XR-O"
    Public Const OperationValue_QuadSwingingDoorO_O_XR_XR As String = "O-O-XR-XR"
    Public Const OperationValue_QuadSwingingDoorXR_O_O_XR As String = "XR-O-O-XR"
    Public Const OperationValue_QuadSwingingDoorXR_XR_XR_O As String = "XR-XR-XR-O"
    Public Const OperationValue_QuadSwingingDoorO_XR_XR_XR As String = "O-XR-XR-XR"
    Public Const OperationValue_QuadSwingingDoorXR_XR_O_XR As String = "XR-XR-O-XR"
    Public Const OperationValue_QuadSwingingDoorXR_O_XR_XR As String = "XR-O-XR-XR"
    Public Const OperationValue_QuadSwingingDoorXR_XR_XR_XR As String = "XR-XR-XR-XR"
    Public Const OperationValue_QuadSwingingDoorXL_XR_O_O As String = "XL-XR-O-O"
    Public Const OperationValue_QuadSwingingDoorXR_XL_O_O As String = "XR-XL-O-O"
    Public Const OperationValue_QuadSwingingDoorO_XL_XR_O As String = "O-XL-XR-O"
    Public Const OperationValue_QuadSwingingDoorO_XR_XL_O As String = "O-XR-XL-O"
    Public Const OperationValue_QuadSwingingDoorO_O_XL_XR As String = "O-O-XL-XR"
    Public Const OperationValue_QuadSwingingDoorO_O_XR_XL As String = "O-O-XR-XL"
    Public Const OperationValue_QuadSwingingDoorXL_O_O_XR As String = "XL-O-O-XR"
    Public Const OperationValue_QuadSwingingDoorXR_O_O_XL As String = "XR-O-O-XL"
    Public Const OperationValue_QuadSwingingDoorXL_XL_XR_O As String = "XL-XL-XR-O"
    Public Const OperationValue_QuadSwingingDoorXL_XR_XR_O As String = "XL-XR-XR-O"
    Public Const OperationValue_QuadSwingingDoorXR_XR_XL_O As String = "XR-XR-XL-O"
    Public Const OperationValue_QuadSwingingDoorXR_XL_XL_O As String = "XR-XL-XL-O"
    Public Const OperationValue_QuadSwingingDoorXL_XR_XL_O As String = "XL-XR-XL-O"
    Public Const OperationValue_QuadSwingingDoorXR_XL_XR_O As String = "XR-XL-XR-O"
    Public Const OperationValue_QuadSwingingDoorO_XL_XL_XR As String = "O-XL-XL-XR"
    Public Const OperationValue_QuadSwingingDoorO_XL_XR_XR As String = "O-XL-XR-XR"
    Public Const OperationValue_QuadSwingingDoorO_XR_XR_XL As String = "O-XR-XR-XL"
    Public Const OperationValue_QuadSwingingDoorO_XR_XL_XL As String = "O-XR-XL-XL"
    Public Const OperationValue_QuadSwingingDoorO_XL_XR_XL As String = "O-XL-XR-XL"
    Public Const OperationValue_QuadSwingingDoorO_XR_XL_XR As String = "O-XR-XL-XR"
    Public Const OperationValue_QuadSwingingDoorXL_O_XL_XR As String = "XL-O-XL-XR"
    Public Const OperationValue_QuadSwingingDoorXL_O_XR_XR As String = "XL-O-XR-XR"
    Public Const OperationValue_QuadSwingingDoorXR_O_XR_XL As String = "XR-O-XR-XL"
    Public Const OperationValue_QuadSwingingDoorXR_O_XL_XL As String = "XR-O-XL-XL"
    Public Const OperationValue_QuadSwingingDoorXL_O_XR_XL As String = "XL-O-XR-XL"
    Public Const OperationValue_QuadSwingingDoorXR_O_XL_XR As String = "XR-O-XL-XR"
    Public Const OperationValue_QuadSwingingDoorXL_XL_O_XR As String = "XL-XL-O-XR"
    Public Const OperationValue_QuadSwingingDoorXL_XR_O_XR As String = "XL-XR-O-XR"
    Public Const OperationValue_QuadSwingingDoorXR_XR_O_XL As String = "XR-XR-O-XL"
    Public Const OperationValue_QuadSwingingDoorXR_XL_O_XL As String = "XR-XL-O-XL"
    Public Const OperationValue_QuadSwingingDoorXL_XR_O_XL As String = "XL-XR-O-XL"
    Public Const OperationValue_QuadSwingingDoorXR_XL_O_XR As String = "XR-XL-O-XR"
    Public Const OperationValue_QuadSwingingDoorXL_XL_XL_XR As String = "XL-XL-XL-XR"
    Public Const OperationValue_QuadSwingingDoorXL_XL_XR_XR As String = "XL-XL-XR-XR"
    Public Const OperationValue_QuadSwingingDoorXL_XR_XR_XR As String = "XL-XR-XR-XR"
    Public Const OperationValue_QuadSwingingDoorXR_XR_XR_XL As String = "XR-XR-XR-XL"
    Public Const OperationValue_QuadSwingingDoorXR_XR_XL_XL As String = "XR-XR-XL-XL"
    Public Const OperationValue_QuadSwingingDoorXR_XL_XL_XL As String = "XR-XL-XL-XL"
    Public Const OperationValue_QuadSwingingDoorXL_XR_XR_XL As String = "XL-XR-XR-XL"
    Public Const OperationValue_QuadSwingingDoorXR_XL_XL_XR As String = "XR-XL-XL-XR"
    Public Const OperationValue_QuadSwingingDoorXL_XL_XR_XL As String = "XL-XL-XR-XL"
    Public Const OperationValue_QuadSwingingDoorXL_XR_XL_XL As String = "XL-XR-XL-XL"

    'ENTRY DOOR
    Public Const OperationValue_SingleEntryDoorLeftOperation As String = "Left"
    ''' <summary>
    ''' The entry door values repeat the swinging door codes from Left and Right through the
    ''' four-panel codes, so the text is the same across both product families.
    ''' </summary>
    Public Const OperationValue_SingleEntryDoorRightOperation As String = "Right"
    Public Const OperationValue_DoubleEntryDoorXL_O As String = "XL-O"
    Public Const OperationValue_DoubleEntryDoorO_XL As String = "O-XL"
    Public Const OperationValue_DoubleEntryDoorXR_O As String = "XR-O"
    Public Const OperationValue_DoubleEntryDoorO_XR As String = "O-XR"
    Public Const OperationValue_DoubleEntryDoorXL_XL As String = "XL-XL"
    Public Const OperationValue_DoubleEntryDoorXR_XR As String = "XR-XR"
    Public Const OperationValue_DoubleEntryDoorXL_XR As String = "XL-XR" ' "XL-XR" and "XR-XL" are not the same.
    Public Const OperationValue_DoubleEntryDoorXR_XL As String = "XR-XL"
    Public Const OperationValue_TripleEntryDoorXL_O_O As String = "XL-O-O"
    Public Const OperationValue_TripleEntryDoorO_XL_O As String = "O-XL-O"
    Public Const OperationValue_TripleEntryDoorO_O_XL As String = "O-O-XL"
    Public Const OperationValue_TripleEntryDoorXL_XL_O As String = "XL-XL-O"
    Public Const OperationValue_TripleEntryDoorO_XL_XL As String = "O-XL-XL"
    Public Const OperationValue_TripleEntryDoorXL_O_XL As String = "XL-O-XL"
    Public Const OperationValue_TripleEntryDoorXL_XL_XL As String = "XL-XL-XL"
    Public Const OperationValue_TripleEntryDoorXR_O_O As String = "XR-O-O"
    Public Const OperationValue_TripleEntryDoorO_XR_O As String = "O-XR-O"
    Public Const OperationValue_TripleEntryDoorO_O_XR As String = "O-O-XR"
    Public Const OperationValue_TripleEntryDoorXR_XR_O As String = "XR-XR-O"
    Public Const OperationValue_TripleEntryDoorO_XR_XR As String = "O-XR-XR"
    Public Const OperationValue_TripleEntryDoorXR_O_XR As String = "XR-O-XR"
    Public Const OperationValue_TripleEntryDoorXR_XR_XR As String = "XR-XR-XR"
    Public Const OperationValue_TripleEntryDoorXL_XR_O As String = "XL-XR-O"
    Public Const OperationValue_TripleEntryDoorXR_XL_O As String = "XR-XL-O"
    Public Const OperationValue_TripleEntryDoorO_XL_XR As String = "O-XL-XR"
    Public Const OperationValue_TripleEntryDoorO_XR_XL As String = "O-XR-XL"
    Public Const OperationValue_TripleEntryDoorXL_O_XR As String = "XL-O-XR"
    Public Const OperationValue_TripleEntryDoorXR_O_XL As String = "XR-O-XL"
    Public Const OperationValue_TripleEntryDoorXL_XL_XR As String = "XL-XL-XR"
    Public Const OperationValue_TripleEntryDoorXL_XR_XR As String = "XL-XR-XR"
    Public Const OperationValue_TripleEntryDoorXR_XL_XL As String = "XR-XL-XL" ' "XR-XL-XL" and "XL-XR-XR" are not the same.
    Public Const OperationValue_TripleEntryDoorXR_XR_XL As String = "XR-XR-XL"
    Public Const OperationValue_TripleEntryDoorXR_XL_XR As String = "XR-XL-XR"
    Public Const OperationValue_TripleEntryDoorXL_XR_XL As String = "XL-XR-XL"
    Public Const OperationValue_QuadEntryDoorXL_O_O_O As String = "XL-O-O-O"
    Public Const OperationValue_QuadEntryDoorO_XL_O_O As String = "O-XL-O-O"
    Public Const OperationValue_QuadEntryDoorO_O_XL_O As String = "O-O-XL-O"
    Public Const OperationValue_QuadEntryDoorO_O_O_XL As String = "O-O-O-XL"
    Public Const OperationValue_QuadEntryDoorXL_XL_O_O As String = "XL-XL-O-O"
    Public Const OperationValue_QuadEntryDoorO_XL_XL_O As String = "O-XL-XL-O"
    Public Const OperationValue_QuadEntryDoorO_O_XL_XL As String = "O-O-XL-XL"
    Public Const OperationValue_QuadEntryDoorXL_O_O_XL As String = "XL-O-O-XL"
    Public Const OperationValue_QuadEntryDoorXL_XL_XL_O As String = "XL-XL-XL-O"
    Public Const OperationValue_QuadEntryDoorO_XL_XL_XL As String = "O-XL-XL-XL"
    Public Const OperationValue_QuadEntryDoorXL_XL_O_XL As String = "XL-XL-O-XL"
    Public Const OperationValue_QuadEntryDoorXL_O_XL_XL As String = "XL-O-XL-XL"
    Public Const OperationValue_QuadEntryDoorXL_XL_XL_XL As String = "XL-XL-XL-XL"
    Public Const OperationValue_QuadEntryDoorXR_O_O_O As String = "XR-O-O-O"
    Public Const OperationValue_QuadEntryDoorO_XR_O_O As String = "O-XR-O-O"
    Public Const OperationValue_QuadEntryDoorO_O_XR_O As String = "O-O-XR-O"
    Public Const OperationValue_QuadEntryDoorO_O_O_XR As String = "O-O-O-XR"
    Public Const OperationValue_QuadEntryDoorXR_XR_O_O As String = "XR-XR-O-O"
    Public Const OperationValue_QuadEntryDoorO_XR_XR_O As String = "O-XR-XR-O"
    Public Const OperationValue_QuadEntryDoorO_O_XR_XR As String = "O-O-XR-XR"
    Public Const OperationValue_QuadEntryDoorXR_O_O_XR As String = "XR-O-O-XR"
    Public Const OperationValue_QuadEntryDoorXR_XR_XR_O As String = "XR-XR-XR-O"
    Public Const OperationValue_QuadEntryDoorO_XR_XR_XR As String = "O-XR-XR-XR"
    Public Const OperationValue_QuadEntryDoorXR_XR_O_XR As String = "XR-XR-O-XR"
    Public Const OperationValue_QuadEntryDoorXR_O_XR_XR As String = "XR-O-XR-XR"
    Public Const OperationValue_QuadEntryDoorXR_XR_XR_XR As String = "XR-XR-XR-XR"
    Public Const OperationValue_QuadEntryDoorXL_XR_O_O As String = "XL-XR-O-O"
    Public Const OperationValue_QuadEntryDoorXR_XL_O_O As String = "XR-XL-O-O"
    Public Const OperationValue_QuadEntryDoorO_XL_XR_O As String = "O-XL-XR-O"
    Public Const OperationValue_QuadEntryDoorO_XR_XL_O As String = "O-XR-XL-O"
    Public Const OperationValue_QuadEntryDoorO_O_XL_XR As String = "O-O-XL-XR"
    Public Const OperationValue_QuadEntryDoorO_O_XR_XL As String = "O-O-XR-XL"
    Public Const OperationValue_QuadEntryDoorXL_O_O_XR As String = "XL-O-O-XR"
    Public Const OperationValue_QuadEntryDoorXR_O_O_XL As String = "XR-O-O-XL"
    Public Const OperationValue_QuadEntryDoorXL_XL_XR_O As String = "XL-XL-XR-O"
    Public Const OperationValue_QuadEntryDoorXL_XR_XR_O As String = "XL-XR-XR-O"
    Public Const OperationValue_QuadEntryDoorXR_XR_XL_O As String = "XR-XR-XL-O"
    Public Const OperationValue_QuadEntryDoorXR_XL_XL_O As String = "XR-XL-XL-O"
    Public Const OperationValue_QuadEntryDoorXL_XR_XL_O As String = "XL-XR-XL-O"
    Public Const OperationValue_QuadEntryDoorXR_XL_XR_O As String = "XR-XL-XR-O"
    Public Const OperationValue_QuadEntryDoorO_XL_XL_XR As String = "O-XL-XL-XR"
    Public Const OperationValue_QuadEntryDoorO_XL_XR_XR As String = "O-XL-XR-XR"
    Public Const OperationValue_QuadEntryDoorO_XR_XR_XL As String = "O-XR-XR-XL"
    Public Const OperationValue_QuadEntryDoorO_XR_XL_XL As String = "O-XR-XL-XL"
    Public Const OperationValue_QuadEntryDoorO_XL_XR_XL As String = "O-XL-XR-XL"
    Public Const OperationValue_QuadEntryDoorO_XR_XL_XR As String = "O-XR-XL-XR"
    Public Const OperationValue_QuadEntryDoorXL_O_XL_XR As String = "XL-O-XL-XR"
    Public Const OperationValue_QuadEntryDoorXL_O_XR_XR As String = "XL-O-XR-XR"
    Public Const OperationValue_QuadEntryDoorXR_O_XR_XL As String = "XR-O-XR-XL"
    Public Const OperationValue_QuadEntryDoorXR_O_XL_XL As String = "XR-O-XL-XL"
    Public Const OperationValue_QuadEntryDoorXL_O_XR_XL As String = "XL-O-XR-XL"
    Public Const OperationValue_QuadEntryDoorXR_O_XL_XR As String = "XR-O-XL-XR"
    Public Const OperationValue_QuadEntryDoorXL_XL_O_XR As String = "XL-XL-O-XR"
    Public Const OperationValue_QuadEntryDoorXL_XR_O_XR As String = "XL-XR-O-XR"
    Public Const OperationValue_QuadEntryDoorXR_XR_O_XL As String = "XR-XR-O-XL"
    Public Const OperationValue_QuadEntryDoorXR_XL_O_XL As String = "XR-XL-O-XL"
    Public Const OperationValue_QuadEntryDoorXL_XR_O_XL As String = "XL-XR-O-XL"
    Public Const OperationValue_QuadEntryDoorXR_XL_O_XR As String = "XR-XL-O-XR"
    Public Const OperationValue_QuadEntryDoorXL_XL_XL_XR As String = "XL-XL-XL-XR"
    Public Const OperationValue_QuadEntryDoorXL_XL_XR_XR As String = "XL-XL-XR-XR"
    Public Const OperationValue_QuadEntryDoorXL_XR_XR_XR As String = "XL-XR-XR-XR"
    Public Const OperationValue_QuadEntryDoorXR_XR_XR_XL As String = "XR-XR-XR-XL"
    Public Const OperationValue_QuadEntryDoorXR_XR_XL_XL As String = "XR-XR-XL-XL"
    Public Const OperationValue_QuadEntryDoorXR_XL_XL_XL As String = "XR-XL-XL-XL"
    Public Const OperationValue_QuadEntryDoorXL_XR_XR_XL As String = "XL-XR-XR-XL"
    Public Const OperationValue_QuadEntryDoorXR_XL_XL_XR As String = "XR-XL-XL-XR"
    Public Const OperationValue_QuadEntryDoorXL_XL_XR_XL As String = "XL-XL-XR-XL"
    Public Const OperationValue_QuadEntryDoorXL_XR_XL_XL As String = "XL-XR-XL-XL"

    'FRENCH CASEMENT
    Public Const OperationValue_FrenchCasementXL_O As String = "XL-O"
    ''' <summary>
    ''' French casement has only two-panel codes: eight of them, from XL-O to XR-XL.
    ''' </summary>
    Public Const OperationValue_FrenchCasementO_XL As String = "O-XL"
    Public Const OperationValue_FrenchCasementXR_O As String = "XR-O"
    Public Const OperationValue_FrenchCasementO_XR As String = "O-XR"
    Public Const OperationValue_FrenchCasementXL_XL As String = "XL-XL"
    Public Const OperationValue_FrenchCasementXR_XR As String = "XR-XR"
    Public Const OperationValue_FrenchCasementXL_XR As String = "XL-XR" ' "XL-XR" and "XR-XL" are not the same
    Public Const OperationValue_FrenchCasementXR_XL As String = "XR-XL"

    'TILT-TURN SINGLE DOOR
    Public Const OperationValue_TiltTurnLeft As String = "Left"
    ''' <summary>
    ''' Left and Right appear here for tilt-turn and again in the door block below, the same text
    ''' under different constants.
    ''' </summary>
    Public Const OperationValue_TiltTurnRight As String = "Right"

    'TILT-TURN DOOR
    Public Const OperationValue_TiltTurnSingleDoorLeftOperation As String = "Left"
    ''' <summary>
    ''' The tilt-turn door values repeat the entry door codes, from single Left and Right up to four
    ''' panels.
    ''' </summary>
    Public Const OperationValue_TiltTurnSingleDoorRightOperation As String = "Right"
    Public Const OperationValue_TiltTurnDoubleDoorXL_O As String = "XL-O"
    Public Const OperationValue_TiltTurnDoubleDoorO_XL As String = "O-XL"
    Public Const OperationValue_TiltTurnDoubleDoorXR_O As String = "XR-O"
    Public Const OperationValue_TiltTurnDoubleDoorO_XR As String = "O-XR"
    Public Const OperationValue_TiltTurnDoubleDoorXL_XL As String = "XL-XL"
    Public Const OperationValue_TiltTurnDoubleDoorXR_XR As String = "XR-XR"
    Public Const OperationValue_TiltTurnDoubleDoorXL_XR As String = "XL-XR" ' "XL-XR" and "XR-XL" are not the same
    Public Const OperationValue_TiltTurnDoubleDoorXR_XL As String = "XR-XL"
    Public Const OperationValue_TiltTurnTripleDoorXL_O_O As String = "XL-O-O"
    Public Const OperationValue_TiltTurnTripleDoorO_XL_O As String = "O-XL-O"
    Public Const OperationValue_TiltTurnTripleDoorO_O_XL As String = "O-O-XL"
    Public Const OperationValue_TiltTurnTripleDoorXL_XL_O As String = "XL-XL-O"
    Public Const OperationValue_TiltTurnTripleDoorO_XL_XL As String = "O-XL-XL"
    Public Const OperationValue_TiltTurnTripleDoorXL_O_XL As String = "XL-O-XL"
    Public Const OperationValue_TiltTurnTripleDoorXL_XL_XL As String = "XL-XL-XL"
    Public Const OperationValue_TiltTurnTripleDoorXR_O_O As String = "XR-O-O"
    Public Const OperationValue_TiltTurnTripleDoorO_XR_O As String = "O-XR-O"
    Public Const OperationValue_TiltTurnTripleDoorO_O_XR As String = "O-O-XR"
    Public Const OperationValue_TiltTurnTripleDoorXR_XR_O As String = "XR-XR-O"
    Public Const OperationValue_TiltTurnTripleDoorO_XR_XR As String = "O-XR-XR"
    Public Const OperationValue_TiltTurnTripleDoorXR_O_XR As String = "XR-O-XR"
    Public Const OperationValue_TiltTurnTripleDoorXR_XR_XR As String = "XR-XR-XR"
    Public Const OperationValue_TiltTurnTripleDoorXL_XR_O As String = "XL-XR-O"
    Public Const OperationValue_TiltTurnTripleDoorXR_XL_O As String = "XR-XL-O"
    Public Const OperationValue_TiltTurnTripleDoorO_XL_XR As String = "O-XL-XR"
    Public Const OperationValue_TiltTurnTripleDoorO_XR_XL As String = "O-XR-XL"
    Public Const OperationValue_TiltTurnTripleDoorXL_O_XR As String = "XL-O-XR"
    Public Const OperationValue_TiltTurnTripleDoorXR_O_XL As String = "XR-O-XL"
    Public Const OperationValue_TiltTurnTripleDoorXL_XL_XR As String = "XL-XL-XR"
    Public Const OperationValue_TiltTurnTripleDoorXL_XR_XR As String = "XL-XR-XR"
    Public Const OperationValue_TiltTurnTripleDoorXR_XL_XL As String = "XR-XL-XL" ' "XR-XL-XL" and "XL-XR-XR" are not the same
    Public Const OperationValue_TiltTurnTripleDoorXR_XR_XL As String = "XR-XR-XL"
    Public Const OperationValue_TiltTurnTripleDoorXR_XL_XR As String = "XR-XL-XR"
    Public Const OperationValue_TiltTurnTripleDoorXL_XR_XL As String = "XL-XR-XL"

    ''' <summary>
    ''' The quad tilt-turn block also declares 68 codes, matching the quad swinging door list.
    ''' </summary>
    Public Const OperationValue_TiltTurnQuadDoorXL_O_O_O As String = "XL-O-O-O"
    Public Const OperationValue_TiltTurnQuadDoorO_XL_O_O As String = "O-XL-O-O"
    Public Const OperationValue_TiltTurnQuadDoorO_O_XL_O As String = "O-O-XL-O"
    Public Const OperationValue_TiltTurnQuadDoorO_O_O_XL As String = "O-O-O-XL"
    Public Const OperationValue_TiltTurnQuadDoorXL_XL_O_O As String = "XL-XL-O-O"
    Public Const OperationValue_TiltTurnQuadDoorO_XL_XL_O As String = "O-XL-XL-O"
    Public Const OperationValue_TiltTurnQuadDoorO_O_XL_XL As String = "O-O-XL-XL"
    Public Const OperationValue_TiltTurnQuadDoorXL_O_O_XL As String = "XL-O-O-XL"
    Public Const OperationValue_TiltTurnQuadDoorXL_XL_XL_O As String = "XL-XL-XL-O"
    Public Const OperationValue_TiltTurnQuadDoorO_XL_XL_XL As String = "O-XL-XL-XL"
    Public Const OperationValue_TiltTurnQuadDoorXL_XL_O_XL As String = "XL-XL-O-XL"
    Public Const OperationValue_TiltTurnQuadDoorXL_O_XL_XL As String = "XL-O-XL-XL"
    Public Const OperationValue_TiltTurnQuadDoorXL_XL_XL_XL As String = "XL-XL-XL-XL"
    Public Const OperationValue_TiltTurnQuadDoorXR_O_O_O As String = "XR-O-O-O"
    Public Const OperationValue_TiltTurnQuadDoorO_XR_O_O As String = "O-XR-O-O"
    Public Const OperationValue_TiltTurnQuadDoorO_O_XR_O As String = "O-O-XR-O"
    Public Const OperationValue_TiltTurnQuadDoorO_O_O_XR As String = "O-O-O-XR"
    Public Const OperationValue_TiltTurnQuadDoorXR_XR_O_O As String = "XR-XR-O-O"
    Public Const OperationValue_TiltTurnQuadDoorO_XR_XR_O As String = "O-XR-XR-O"
    Public Const OperationValue_TiltTurnQuadDoorO_O_XR_XR As String = "O-O-XR-XR"
    Public Const OperationValue_TiltTurnQuadDoorXR_O_O_XR As String = "XR-O-O-XR"
    Public Const OperationValue_TiltTurnQuadDoorXR_XR_XR_O As String = "XR-XR-XR-O"
    Public Const OperationValue_TiltTurnQuadDoorO_XR_XR_XR As String = "O-XR-XR-XR"
    Public Const OperationValue_TiltTurnQuadDoorXR_XR_O_XR As String = "XR-XR-O-XR"
    Public Const OperationValue_TiltTurnQuadDoorXR_O_XR_XR As String = "XR-O-XR-XR"
    Public Const OperationValue_TiltTurnQuadDoorXR_XR_XR_XR As String = "XR-XR-XR-XR"
    Public Const OperationValue_TiltTurnQuadDoorXL_XR_O_O As String = "XL-XR-O-O"
    Public Const OperationValue_TiltTurnQuadDoorXR_XL_O_O As String = "XR-XL-O-O"
    Public Const OperationValue_TiltTurnQuadDoorO_XL_XR_O As String = "O-XL-XR-O"
    Public Const OperationValue_TiltTurnQuadDoorO_XR_XL_O As String = "O-XR-XL-O"
    Public Const OperationValue_TiltTurnQuadDoorO_O_XL_XR As String = "O-O-XL-XR"
    Public Const OperationValue_TiltTurnQuadDoorO_O_XR_XL As String = "O-O-XR-XL"
    Public Const OperationValue_TiltTurnQuadDoorXL_O_O_XR As String = "XL-O-O-XR"
    Public Const OperationValue_TiltTurnQuadDoorXR_O_O_XL As String = "XR-O-O-XL"
    Public Const OperationValue_TiltTurnQuadDoorXL_XL_XR_O As String = "XL-XL-XR-O"
    Public Const OperationValue_TiltTurnQuadDoorXL_XR_XR_O As String = "XL-XR-XR-O"
    Public Const OperationValue_TiltTurnQuadDoorXR_XR_XL_O As String = "XR-XR-XL-O"
    Public Const OperationValue_TiltTurnQuadDoorXR_XL_XL_O As String = "XR-XL-XL-O"
    Public Const OperationValue_TiltTurnQuadDoorXL_XR_XL_O As String = "XL-XR-XL-O"
    Public Const OperationValue_TiltTurnQuadDoorXR_XL_XR_O As String = "XR-XL-XR-O"
    Public Const OperationValue_TiltTurnQuadDoorO_XL_XL_XR As String = "O-XL-XL-XR"
    Public Const OperationValue_TiltTurnQuadDoorO_XL_XR_XR As String = "O-XL-XR-XR"
    Public Const OperationValue_TiltTurnQuadDoorO_XR_XR_XL As String = "O-XR-XR-XL"
    Public Const OperationValue_TiltTurnQuadDoorO_XR_XL_XL As String = "O-XR-XL-XL"
    Public Const OperationValue_TiltTurnQuadDoorO_XL_XR_XL As String = "O-XL-XR-XL"
    Public Const OperationValue_TiltTurnQuadDoorO_XR_XL_XR As String = "O-XR-XL-XR"
    Public Const OperationValue_TiltTurnQuadDoorXL_O_XL_XR As String = "XL-O-XL-XR"
    Public Const OperationValue_TiltTurnQuadDoorXL_O_XR_XR As String = "XL-O-XR-XR"
    Public Const OperationValue_TiltTurnQuadDoorXR_O_XR_XL As String = "XR-O-XR-XL"
    Public Const OperationValue_TiltTurnQuadDoorXR_O_XL_XL As String = "XR-O-XL-XL"
    Public Const OperationValue_TiltTurnQuadDoorXL_O_XR_XL As String = "XL-O-XR-XL"
    Public Const OperationValue_TiltTurnQuadDoorXR_O_XL_XR As String = "XR-O-XL-XR"
    Public Const OperationValue_TiltTurnQuadDoorXL_XL_O_XR As String = "XL-XL-O-XR"
    Public Const OperationValue_TiltTurnQuadDoorXL_XR_O_XR As String = "XL-XR-O-XR"
    Public Const OperationValue_TiltTurnQuadDoorXR_XR_O_XL As String = "XR-XR-O-XL"
    Public Const OperationValue_TiltTurnQuadDoorXR_XL_O_XL As String = "XR-XL-O-XL"
    Public Const OperationValue_TiltTurnQuadDoorXL_XR_O_XL As String = "XL-XR-O-XL"
    Public Const OperationValue_TiltTurnQuadDoorXR_XL_O_XR As String = "XR-XL-O-XR"
    Public Const OperationValue_TiltTurnQuadDoorXL_XL_XL_XR As String = "XL-XL-XL-XR"
    Public Const OperationValue_TiltTurnQuadDoorXL_XL_XR_XR As String = "XL-XL-XR-XR"
    Public Const OperationValue_TiltTurnQuadDoorXL_XR_XR_XR As String = "XL-XR-XR-XR"
    Public Const OperationValue_TiltTurnQuadDoorXR_XR_XR_XL As String = "XR-XR-XR-XL"
    Public Const OperationValue_TiltTurnQuadDoorXR_XR_XL_XL As String = "XR-XR-XL-XL"
    Public Const OperationValue_TiltTurnQuadDoorXR_XL_XL_XL As String = "XR-XL-XL-XL"
    Public Const OperationValue_TiltTurnQuadDoorXL_XR_XR_XL As String = "XL-XR-XR-XL"
    Public Const OperationValue_TiltTurnQuadDoorXR_XL_XL_XR As String = "XR-XL-XL-XR"
    Public Const OperationValue_TiltTurnQuadDoorXL_XL_XR_XL As String = "XL-XL-XR-XL"
    Public Const OperationValue_TiltTurnQuadDoorXL_XR_XL_XL As String = "XL-XR-XL-XL"

    'Porch/Garden Door Operations
    Public Const OperationValue_GardenDoorXL_O As String = "XL_O"
    Public Const OperationValue_GardenDoorXR_O As String = "XR_O"
    Public Const OperationValue_GardenDoorO_XL As String = "O_XL"
    Public Const OperationValue_GardenDoorO_XR As String = "O_XR"
    Public Const OperationValue_GardenDoorXL_XL As String = "XL-XL"
    Public Const OperationValue_GardenDoorXR_XR As String = "XR-XR"
    Public Const OperationValue_GardenDoorXL_XR As String = "XL-XR" ' "XL-XR" and "XR-XL" are not the same
    Public Const OperationValue_GardenDoorXR_XL As String = "XR-XL"

    'TRIPLE HUNG
    'An 'X' in the Operation column indicates that the sash is an operational sash which can be moved.
    'An 'O' in the Operation column indicates that the sash is a fixed sash which can not be moved.
    Public Const OperationValue_TripleHungOOOOperation As String = "OOO"
    ''' <summary>
    ''' Triple hung codes are three letters with no separator, so XOX has X in the first and last
    ''' positions and O in the middle.
    ''' </summary>
    Public Const OperationValue_TripleHungXOOOperation As String = "XOO"
    Public Const OperationValue_TripleHungXXOOperation As String = "XXO"
    Public Const OperationValue_TripleHungXXXOperation As String = "XXX"
    Public Const OperationValue_TripleHungOXXOperation As String = "OXX"
    Public Const OperationValue_TripleHungOOXOperation As String = "OOX"
    Public Const OperationValue_TripleHungXOXOperation As String = "XOX"
    Public Const OperationValue_TripleHungOXOOperation As String = "OXO"

#End Region

#End Region

    '------------------------------------

#Region "NFRC Calculation Constants"

#Region "NFRC Rating Calculation - Enable/Disable Flags"
    ''' <summary>
    ''' The NFRC Rating Must be calculated only when SHGC, U-Value, Condensation Resistance (CR) and/or the Visible Transmittance (VT)
    ''' values are requested on a rated unit.
    ''' </summary>
    Public Const NFRC_Calculated_Enabled As Boolean = False

    ''' <summary>
    ''' The per-glass-sub-unit and per-common-frame calculation flags sit under the main enable flag
    ''' above. All three are False.
    ''' </summary>
    Public Const NFRC_Calculated_PerGlassSubunit As Boolean = False

    Public Const NFRC_Calculated_PerCommonFrame As Boolean = False

    Public Const NFRC_SubunitQuestionPrefix As String = ""
#End Region

#Region "NFRC Rating Calculation - Based Questions"
    ''' <summary>
    ''' Question Group for the NFRC Rating Calculations
    ''' </summary>
    Public Const NFRC_Calculated_QuestionGroupName As String = "Ratings"
    ''' <summary>
    ''' NFRC Windowgroup QA - Calculated U-Factor: Performance Incremental
    ''' </summary>
    Public Const NFRC_UFactor_Calculated_QuestionName As String = "U-Factor"
    ''' <summary>
    ''' NFRC WindowGroup QA - Calculated CR(Condensation Resistance): Performance Incremental
    ''' </summary>
    Public Const NFRC_CondensationResistance_Calculated_QuestionName As String = "CR"
    ''' <summary>
    ''' NFRC Windowgroup QA - Calculated SHGC: Performance Incremental
    ''' </summary>
    Public Const NFRC_SolarHeatGainCoefficient_Calculated_QuestionName As String = "SHGC"
    ''' <summary>
    ''' NFRC Windowgroup QA - Calculated VT: Performance Incremental
    ''' </summary>
    Public Const NFRC_VisibleTransmittance_Calculated_QuestionName As String = "VT"
    ''' <summary>
    ''' NFRC Windowgroup QA - Calculated AL: Performance Incremental
    ''' </summary>
    Public Const NFRC_AirLeakage_Calculated_QuestionName As String = "AL"
    ''' <summary>
    ''' NFRC Windowgroup QA - Calculated CPD: Performance Incremental
    ''' </summary>
    Public Const NFRC_CPD_Calculated_QuestionName As String = "CPD"

#End Region

#End Region

    '------------------------------------

#Region "Mull Angle Type Constants"

    ''' <summary>
    ''' The mull angle type takes Angled Mull or Non-Angled Mull. The corner mull width questions
    ''' are named by side, Side 1 and Side 2, like the corner unit dimensions.
    ''' </summary>
    Public Const MullAngleTypeQuestionName As String = "Mull Angle Type"
    Public Const Side1CornerMullWidthQuestionName As String = "Side 1 Corner Mull Width"
    Public Const Side2CornerMullWidthQuestionName As String = "Side 2 Corner Mull Width"

    Public Const MullAngleTypeAngledAnswerName As String = "Angled Mull"
    Public Const MullAngleTypeNonAngledAnswerName As String = "Non-Angled Mull"

#End Region

    '------------------------------------

#Region "Performance Ratings Not Rated Constants"
    Public Const PerfRatings_UValue_NotRated As String = ""
    Public Const PerfRatings_UValue2_NotRated As String = ""
    Public Const PerfRatings_SolarHeatGain_NotRated As String = ""
    Public Const PerfRatings_SolarHeatGain2_NotRated As String = ""
    Public Const PerfRatings_VisibleLightTransmittence_NotRated As String = ""
    Public Const PerfRatings_VisibleLightTransmittence2_NotRated As String = ""
    Public Const PerfRatings_DesignPressure_NotRated As String = ""
#End Region

#Region "Description Constants"
    ''' <summary>
    ''' The description attribute table IDs 500, 501 and 502 are stored as text. The extra data
    ''' table ID below is an Integer and the EDI customization one is a Single, so each is compared
    ''' in its own type.
    ''' </summary>
    Public Const Description_AttrTableID_OverallSettings As String = "500"
    Public Const Description_AttrTableID_GroupSettings As String = "501"
    Public Const Description_AttrTableID_OptionSettings As String = "502"
    Public Const Description_AttrTableID_ConditionTable As String = "-1"
    Public Const WindowGroup_Description_AttrTableID_OverallSettings As String = ""
    Public Const WindowGroup_Description_AttrTableID_GroupSettings As String = ""
    Public Const WindowGroup_Description_AttrTableID_OptionSettings As String = ""
    Public Const WindowGroup_Description_AttrTableID_ConditionTable As String = ""
    Public Const Description_Use_Template_Structure As Boolean = False
    Public Const Description_Use_Rule_Builder As Boolean = False
    Public Const Description_Generate_All_Rule_Templates As Boolean = False
    Public Const Description_After_Build_Debug_Filename As String = ""
    Public Const Description_After_Modify_Debug_Filename As String = ""
    Public Const Description_AttrTableID_ExtraDataQuestions As Integer = -1
    Public Const Description_AttrTableID_EDIStringCustomization As Single = 0
    ''' <summary>
    ''' The pair delimiter is a pipe, the same as CombinationOperationAnswerDelimeter. The
    ''' question-answer delimiter is an equals sign.
    ''' </summary>
    Public Const Description_EDIStringQuestionPairDelimiter As String = "|"
    Public Const Description_EDIStringQuestionAnswerDelimiter As String = "="
    Public Const Description_EDIStringReportInvisibleQuestion As Boolean = False
    Public Const Description_EDIStringIncludeUnitIdentifiers As Boolean = False
    Public Const Description_Partial_UseTrueQAVisibility As Boolean = False
    ''' <summary>
    ''' The same 0.0001 as CommonValueCompareTolerance, and also typed Single.
    ''' </summary>
    Public Const Description_Default_Rounding_Tolerance As Single = 0.0001
#End Region

#Region "Limitation Name Constants"
    ''' <summary>
    ''' Limitations are looked up by text, and the text doesn't always follow the constant name. The
    ''' minor and major radius limits read Min Minor Frame Radius and Max Major Frame Radius.
    ''' </summary>
    Public Const MinFrameWidthLimitationName As String = "Min Frame Width"
    Public Const MaxFrameWidthLimitationName As String = "Max Frame Width"
    Public Const MinFrameHeightLimitationName As String = "Min Frame Height"
    Public Const MaxFrameHeightLimitationName As String = "Max Frame Height"
    Public Const MinFrameShortSideLimitationName As String = "Min Frame Short Side"
    Public Const MaxFrameShortSideLimitationName As String = "Max Frame Short Side"
    Public Const MinFrameHeadLengthLimitationName As String = "Min Frame Head Length"
    Public Const MaxFrameHeadLengthLimitationName As String = "Max Frame Head Length"
    Public Const MinFrameRadiusLimitationName As String = "Min Frame Radius"
    Public Const MaxFrameRadiusLimitationName As String = "Max Frame Radius"
    Public Const MinFrameMinorRadiusLimitationName As String = "Min Minor Frame Radius"
    Public Const MaxFrameMinorRadiusLimitationName As String = "Max Minor Frame Radius"
    Public Const MinFrameMajorRadiusLimitationName As String = "Min Major Frame Radius"
    Public Const MaxFrameMajorRadiusLimitationName As String = "Max Major Frame Radius"
    Public Const MinOverallWidthLimitationName As String = "Min Overall Width"
    Public Const MaxOverallWidthLimitationName As String = "Max Overall Width"
    Public Const MinOverallHeightLimitationName As String = "Min Overall Height"
    Public Const MaxOverallHeightLimitationName As String = "Max Overall Height"
    Public Const MinFrameAreaLimitationName As String = "Min Frame Area"
    Public Const MaxFrameAreaLimitationName As String = "Max Frame Area"
    Public Const MinFrameUnitedInchLimitationName As String = "Min Frame United Inch"
    Public Const MaxFrameUnitedInchLimitationName As String = "Max Frame United Inch"
    ''' <summary>
    ''' The glass limits follow the frame pattern: width, height, area and united inch, each with a
    ''' Min and a Max.
    ''' </summary>
    Public Const MinGlassWidthLimitationName As String = "Min Glass Width"
    Public Const MaxGlassWidthLimitationName As String = "Max Glass Width"
    Public Const MinGlassHeightLimitationName As String = "Min Glass Height"
    Public Const MaxGlassHeightLimitationName As String = "Max Glass Height"
    Public Const MinGlassAreaLimitationName As String = "Min Glass Area"
    Public Const MaxGlassAreaLimitationName As String = "Max Glass Area"
    Public Const MinGlassUnitedInchLimitationName As String = "Min Glass United Inch"
    Public Const MaxGlassUnitedInchLimitationName As String = "Max Glass United Inch"
    ''' <summary>
    ''' Overall united inch and overall area have only a maximum. The area name includes its unit in
    ''' parentheses.
    ''' </summary>
    Public Const MaxOverallUILimitationName As String = "Max Overall United Inch"
    Public Const MaxOverallSqFtAreaLimitationName As String = "Max Overall Area (sq ft)"
    ''' <summary>
    ''' These two pitch angle constants lack the LimitationName suffix their neighbours have, but
    ''' they hold limitation names all the same.
    ''' </summary>
    Public Const MinFramePitchAngle As String = "Min Frame Pitch Angle"
    Public Const MaxFramePitchAngle As String = "Max Frame Pitch Angle"
    ''' <summary>
    ''' The sash limits cover the same four measures as glass, with united inch shortened to UI in
    ''' the text.
    ''' </summary>
    Public Const MinSashWidthLimitationName As String = "Min Sash Width"
    Public Const MaxSashWidthLimitationName As String = "Max Sash Width"
    Public Const MinSashHeightLimitationName As String = "Min Sash Height"
    Public Const MaxSashHeightLimitationName As String = "Max Sash Height"
    Public Const MinSashAreaLimitationName As String = "Min Sash Area"
    Public Const MaxSashAreaLimitationName As String = "Max Sash Area"
    Public Const MinSashUnitedInchLimitationName As String = "Min Sash UI"
    Public Const MaxSashUnitedInchLimitationName As String = "Max Sash UI"
#End Region

#Region "Limitation Logic Constants"
    ''' <summary>
    ''' The overhanging stacked windows check starts disabled. Its message text is a constant beside
    ''' the flag.
    ''' </summary>
    Public Const UseStandardStopTypeLogic As Boolean = False
    Public Const UseLimitation_OverhangingStackedWindows As Boolean = False
    Public Const LimitationMessage_OverhangingStackedWindows As String = "Stacked units must not overhang any lower windows."
#End Region

#Region "Window Configuration Constants"
    Public Const BaseWindowID As Integer = 1
    ''' <summary>
    ''' The minimum unit counts are: bay 3, bow 4, single sidelite 2, double sidelite 3, garden
    ''' window 4, and at least one per side of a corner unit.
    ''' </summary>
    Public Const MinNumberWide_BayConfiguration As Integer = 3
    Public Const MinNumberWide_BowConfiguration As Integer = 4
    Public Const MinNumberWide_SingleSideliteConfiguration As Integer = 2
    Public Const MinNumberWide_DoubleSideliteConfiguration As Integer = 3
    Public Const MinNumberWide_GardenWindowConfiguration As Integer = 4
    Public Const MinNumberWidePerSide_CornerUnitConfiguration As Integer = 1
    Public Const SkipFillWindowsInWrappingQuestionChange As Boolean = False
    ''' <summary>
    ''' The cut-down default is 0, typed Single.
    ''' </summary>
    Public Const DefaultCutDownValue As Single = 0
    ''' <summary>
    ''' Grille application gets at most five attempts, against the 50 allowed for paired point
    ''' calculation above.
    ''' </summary>
    Public Const GrilleApplicationMaxAttempts As Integer = 5
    ''' <summary>
    ''' 0.0001 is ten times tighter than GenericLineTolerance and equals
    ''' Description_Default_Rounding_Tolerance.
    ''' </summary>
    Public Const CommonValueCompareTolerance As Single = 0.0001
    Public Const UEFSyncingEnabled As Boolean = False
    Public Const UEFSyncingRunRequiredLegacyLogic As Boolean = True
    Public Const UseBackendNameForDescriptionFormatting As Boolean = False
    Public Const UseDisplayNameForDescriptionFormatting As Boolean = False
    ''' <summary>
    ''' These three table IDs are -1, like MullFilteringAttTableID and
    ''' Description_AttrTableID_ExtraDataQuestions.
    ''' </summary>
    Public Const SuppressConflictNotificationsTableID As Integer = -1
    Public Const ClientGroupingDimensionSettingTable As Integer = -1
    Public Const ClientGroupingDimensionFilteringTable As Integer = -1
    Public Const UseClientGroupingDimenionFiltering As Boolean = False
    ''' <summary>
    ''' The product tree filter tables are 12 and 13, with the client filter at -1.
    ''' </summary>
    Public Const ProductTreeFilter_TreeNode As Integer = 12
    Public Const ProductTreeFilter_WSIDImage As Integer = 13
    Public Const ProductTreeFilter_Client As Integer = -1
    Public Const RemoveEmptyWindowBOMNodes As Boolean = False
    Public Const PartInstructionsToCalculatePartValue As String = ""
    Public Const UseStandardGrilleBOMReporting As Boolean = False
    Public Const GetGrilleBOMSettingsFromQA As Boolean = False
    Public Const UseStandardCommonFrameGroupingLogic As Boolean = False
    Public Const UseStandardLouverProductTypeLogic As Boolean = True
    Public Const ValidateCurrentAnswerSharedToDefault As Boolean = False
    Public Const AlwaysSetCommonLockedToCheckWindowQuestions As Boolean = True
#End Region

#Region "SubUnit Breakout Constants"
    ''' <summary>
    ''' Sub-unit breakouts start off overall. Of the per-type breakout flags, only stile and rail
    ''' doors start True, and BreakoutGarageDoorSubUnits further down also starts True.
    ''' </summary>
    Public Const SubUnitBreakoutsEnabled As Boolean = False
    ''' <summary>
    ''' Slab, sash and glass sub-units default to Frame as their parent. Wood panels default to
    ''' StileRailContainer, and rails, stiles and containers to StileRailDoor; all are SubUnitTypes
    ''' members.
    ''' </summary>
    Public Const DefaultSlabSubUnitParent As SubUnitTypes = SubUnitTypes.Frame
    Public Const DefaultSashSubUnitParent As SubUnitTypes = SubUnitTypes.Frame
    Public Const DefaultGlassSubUnitParent As SubUnitTypes = SubUnitTypes.Frame
    Public Const DefaultWoodPanelSubUnitParent As SubUnitTypes = SubUnitTypes.StileRailContainer
    Public Const DefaultRailSubUnitParent As SubUnitTypes = SubUnitTypes.StileRailDoor
    Public Const DefaultStileSubUnitParent As SubUnitTypes = SubUnitTypes.StileRailDoor
    Public Const DefaultStileRailContainerSubUnitParent As SubUnitTypes = SubUnitTypes.StileRailDoor
    Public Const BreakoutGlassSubUnits As Boolean = False
    Public Const BreakoutSashSubUnits As Boolean = False
    Public Const BreakoutSlabSubUnits As Boolean = False
    Public Const BreakoutStileRailDoorSubUnits As Boolean = True
#End Region

#Region "SubUnit Name Constants"
    ''' <summary>
    ''' The glass sub-unit names use Upper and Lower for top and bottom, while the glass layer names
    ''' read Top Glass and Bottom Glass. Both sets otherwise share the Left, Center and Right
    ''' wording.
    ''' </summary>
    Public Const GlassSubUnitName As String = "Glass"
    Public Const TopGlassSubUnitName As String = "Upper Glass"
    Public Const BottomGlassSubUnitName As String = "Lower Glass"
    Public Const LeftGlassSubUnitName As String = "Left Glass"
    Public Const LeftCenterGlassSubUnitName As String = "Left Center Glass"
    Public Const CenterGlassSubUnitName As String = "Center Glass"
    Public Const RightCenterGlassSubUnitName As String = "Right Center Glass"
    Public Const RightGlassSubUnitName As String = "Right Glass"
    ''' <summary>
    ''' The two-word positions such as Bottom Left Glass mirror the sash sub-unit names, with Glass
    ''' in place of Sash.
    ''' </summary>
    Public Const BottomLeftGlassSubUnitName As String = "Bottom Left Glass"
    Public Const BottomCenterGlassSubUnitName As String = "Bottom Center Glass"
    Public Const BottomRightGlassSubUnitName As String = "Bottom Right Glass"
    Public Const CenterLeftGlassSubUnitName As String = "Center Left Glass"
    Public Const CenterRightGlassSubUnitName As String = "Center Right Glass"
    Public Const TopLeftGlassSubUnitName As String = "Top Left Glass"
    Public Const TopRightGlassSubUnitName As String = "Top Right Glass"
    ''' <summary>
    ''' The slab names cover left, center and right positions but have no top or bottom variants.
    ''' </summary>
    Public Const SlabSubUnitName As String = "Slab"
    Public Const LeftSlabSubUnitName As String = "Left Slab"
    Public Const RightSlabSubUnitName As String = "Right Slab"
    Public Const CenterSlabSubUnitName As String = "Center Slab"
    Public Const LeftCenterSlabSubUnitName As String = "Left Center Slab"
    Public Const RightCenterSlabSubUnitName As String = "Right Center Slab"
    ''' <summary>
    ''' The top and bottom rails are named Head Rail and Sill Rail, different words from the
    ''' constant names.
    ''' </summary>
    Public Const TopRailSubUnitName As String = "Head Rail"
    Public Const BottomRailSubUnitName As String = "Sill Rail"
    Public Const LeftStileSubUnitName As String = "Left Stile"
    Public Const RightStileSubUnitName As String = "Right Stile"
    ''' <summary>
    ''' Opening, Row and Column name the stile and rail container sub-units.
    ''' </summary>
    Public Const OpeningSRContainerSubUnitName As String = "Opening"
    Public Const RowSRContainerSubUnitName As String = "Row"
    Public Const ColumnSRContainerSubUnitName As String = "Column"
    Public Const IntermediateRailSubUnitName As String = "Intermediate Rail"
    Public Const IntermediateStileSubUnitName As String = "Intermediate Stile"
    Public Const WoodPanelSubUnitName As String = "Wood Panel"
    Public Const BottomWoodPanelSubUnitName As String = "Bottom Wood Panel"
    Public Const TopWoodPanelSubUnitName As String = "Top Wood Panel"
    Public Const LeftWoodPanelSubUnitName As String = "Left Wood Panel"
    Public Const RightWoodPanelSubUnitName As String = "Right Wood Panel"
    Public Const BottomLeftWoodPanelSubUnitName As String = "Bottom Left Wood Panel"
    Public Const BottomCenterWoodPanelSubUnitName As String = "Bottom Center Wood Panel"
    Public Const BottomRightWoodPanelSubUnitName As String = "Bottom Right Wood Panel"
    Public Const CenterLeftWoodPanelSubUnitName As String = "Center Left Wood Panel"
    Public Const CenterWoodPanelSubUnitName As String = "Center Wood Panel"
    Public Const CenterRightWoodPanelSubUnitName As String = "Center Right Wood Panel"
    Public Const TopLeftWoodPanelSubUnitName As String = "Top Left Wood Panel"
    Public Const TopRightWoodPanelSubUnitName As String = "Top Right Wood Panel"
    ''' <summary>
    ''' The clipped corner configuration names its inner panels Inside Wood Panel and Inside Glass
    ''' Panel.
    ''' </summary>
    Public Const ClippedCornerConfigurationInsideWoodPanelSubUnitName As String = "Inside Wood Panel"
    Public Const ClippedCornerConfigurationInsideGlassPanelSubUnitName As String = "Inside Glass Panel"
#End Region

#Region "Garage Door Constants"
    ''' <summary>
    ''' Garage door sub-units break out by default. The image paths and most question names in this
    ''' block are Nothing, a null String reference.
    ''' </summary>
    Public Const BreakoutGarageDoorSubUnits As Boolean = True
    Public Const GarageDoorQuestionGroupName As String = "Garage Door Questions"
    Public Const GarageDoorLayerName As String = "Garage Door"
    Public Const GarageDoorSectionSubUnitName As String = "Garage Door Section"
    Public Const GarageDoorPanelSubUnitName As String = "Garage Door Panel"
    Public Const GarageDoorNumberOfSectionsQuestionName As String = "Number of Sections"
    Public Const GarageDoorCustomNumberOfSectionsQuestionName As String = "Custom Number of Sections"
    Public Const GarageDoorNumberOfPanelsQuestionName As String = "Number of Panels"
    Public Const GarageDoorCustomNumberOfPanelsQuestionName As String = "Custom Number of Panels"
    Public Const GarageDoorImagePath As String = Nothing
    Public Const GarageDoorSectionImagePath As String = Nothing
    Public Const GarageDoorPanelImagePath As String = Nothing
    Public Const GarageDoorAdornerImagePath As String = Nothing
    Public Const GarageDoorFinishedOpeningWidth As String = Nothing
    Public Const GarageDoorFinishedOpeningHeight As String = Nothing
    Public Const GarageDoorTrackWidth As String = Nothing
    Public Const GarageDoorTrackHeight As String = Nothing
    Public Const GarageDoorFinishedSideOffsetQuestionName As String = Nothing
    Public Const GarageDoorFinishedTopOffsetQuestionName As String = Nothing
    Public Const GarageDoorTrackSideOffsetQuestionName As String = Nothing
    Public Const GarageDoorTrackTopOffsetQuestionName As String = Nothing
    Public Const GarageDoorSectionNumberQuestionName As String = Nothing
    Public Const GarageDoorPanelNumberQuestionName As String = Nothing
    Public Const GarageDoorPanelSectionNumberQuestionName As String = Nothing
    Public Const GarageDoorImageQuestionName As String = Nothing
    Public Const GarageDoorImageOffsetQuestionName As String = Nothing
    Public Const GarageDoorImageColorMatrixQuestionName As String = Nothing
    Public Const GarageDoorSectionImageQuestionName As String = Nothing
    Public Const GarageDoorSectionImageOffsetQuestionName As String = Nothing
    Public Const GarageDoorSectionImageColorMatrixQuestionName As String = Nothing
    Public Const GarageDoorPanelImageQuestionName As String = Nothing
    Public Const GarageDoorPanelImageOffsetQuestionName As String = Nothing
    Public Const GarageDoorPanelImageColorMatrixQuestionName As String = Nothing
    Public Const GarageDoorFillColorQuestionName As String = Nothing
    Public Const GarageDoorImageAdornerQuestionGroupName As String = Nothing
    ''' <summary>
    ''' Each pattern takes one argument. String.Format(GarageDoorImageAdornerLayerPattern, X) gives
    ''' X Image, and the same X gives X Size, X Offset and X Positions with the next three patterns.
    ''' </summary>
    Public Const GarageDoorImageAdornerLayerPattern As String = "{0} Image"
    Public Const GarageDoorImageAdornerSizePattern As String = "{0} Size"
    Public Const GarageDoorImageAdornerOffsetPattern As String = "{0} Offset"
    Public Const GarageDoorImageAdornerPositionPattern As String = "{0} Positions"
    Public Const GarageDoorUseSimpleLayerNames As Boolean = False
#End Region

#Region "Logging Constants"
    ''' <summary>
    ''' The log size cap is 2000000. The error and warning markers wrap their word in double
    ''' asterisks, which makes them easy to search for in a log.
    ''' </summary>
    Public Const MaxLogFileSize As Integer = 2000000
    Public Const ErrorIndicator As String = "**ERROR**"
    Public Const WarningIndicator As String = "**WARNING**"
    ''' <summary>
    ''' Overall logging starts False, while most of the area logging flags below start True. Of
    ''' those, only detailed drawing logging is False.
    ''' </summary>
    Public Const EnableLogging As Boolean = False
    Public Const DetailedErrorLoggingEnabled As Boolean = True
    Public Const HelperRoutineLoggingEnabled As Boolean = True
    Public Const EnableDrawingLogging As Boolean = True
    Public Const EnableDetailedDrawingLogging As Boolean = False
    Public Const BayBowCalculationLoggingEnabled As Boolean = True
    Public Const BillOfMaterialsLoggingEnabled As Boolean = True
    Public Const ADPLoggingEnabled As Boolean = True
    Public Const SnRLoggingEnabled As Boolean = True
#End Region

#Region "Pricing Constants"
    ''' <summary>
    ''' Cost calculation is off, and every discount code generation flag is False.
    ''' DiscardPriceOver999999 is the only pricing flag set True.
    ''' </summary>
    Public Const CalculateCost As Boolean = False
    Public Const CostingOverrideQuestionGroup As String = "Costing Override"
    Public Const AutoDiscountCodeWindowQuestionGroupBackendName As String = ""
    Public Const AutoDiscountCodeWindowQuestionBackendName As String = ""
    Public Const AutoDiscountCodePrefix As String = ""
    Public Const GenerateDiscountCodesForSeries As Boolean = False
    Public Const GenerateDiscountCodesForPriceMods As Boolean = False
    Public Const GenerateDiscountCodesForProfileSeries As Boolean = False
    Public Const GenerateDiscountCodesForProfileCategories As Boolean = False
    Public Const DiscardPriceOver999999 As Boolean = True
#End Region

#Region "PerformanceRatings Constants"
    ' These constants protect the calculation of performance ratings from changes in answer names.

    Public Const PERFORMANCE_RATINGS_UVALUE As String = "U-Value"

    ''' <summary>
    ''' SHGC, VT, AL, CR and CPD have the same text as the calculated rating question names above.
    ''' U-Value differs from U-Factor.
    ''' </summary>
    Public Const PERFORMANCE_RATINGS_SHGC As String = "SHGC"

    Public Const PERFORMANCE_RATINGS_VT As String = "VT"

    Public Const PERFORMANCE_RATINGS_AL As String = "AL"

    Public Const PERFORMANCE_RATINGS_CR As String = "CR"

    ''' <summary>
    ''' DP+ and DP- differ from DP only by the trailing sign, so a prefix match on DP finds all
    ''' three.
    ''' </summary>
    Public Const PERFORMANCE_RATINGS_DP_PLUS As String = "DP+"

    Public Const PERFORMANCE_RATINGS_DP_MINUS As String = "DP-"

    Public Const PERFORMANCE_RATINGS_DP As String = "DP"

    'CPD and more
    Public Const NFRC_NOT_SET_VALUE As Single = -1

    Public Const NFRC_CPDNumber_Display_NotRated As Boolean = False

    ''' <summary>
    ''' -1 is exactly representable as a Single, so an equality test against DP_NOT_SET_VALUE or
    ''' NFRC_NOT_SET_VALUE matches a stored -1 exactly.
    ''' </summary>
    Public Const DP_NOT_SET_VALUE As Single = -1

    Public Const PERFORMANCE_RATINGS_CPD As String = "CPD"

#End Region

    '------------------------------------

#Region "Door Model Library Constants"

    'Doors are built using multiple Parametric shapes.
    Public Const EnableDoorModels As Boolean = False

    ''' <summary>
    ''' Door Model question's backend name is stored in a Question Name constant in order to use with a translate table. 
    ''' </summary>
    Public Const DoorModelBackendNameQuestionName As String = Nothing

    ''' <summary>
    ''' Door Model question's display name is stored in a Question Name constant in order to use with a translate table. 
    ''' </summary>
    Public Const DoorModelDisplayNameQuestionName As String = Nothing

    ''' <summary>
    ''' Question that triggers the Custom Door Model Library feature. 
    ''' </summary>
    Public Const CustomizeDoorModelQuestionName As String = Nothing

    ''' <summary>
    ''' Answer that triggers the Custom Door Model Library feature. 
    ''' </summary>
    Public Const CustomizeDoorModelQuestionYesAnswerBackendName As String = "Yes"

#End Region

    '------------------------------------

#Region "Grille Pattern and Application Constants"
    ''' <summary>
    ''' None uses 0 for both the pattern ID and the application ID, and unanswered uses 1000 for
    ''' both, so the two states stay distinguishable.
    ''' </summary>
    Public Const NoneGrillePatternID As Integer = 0
    Public Const NoneGrilleAppID As Integer = 0

    Public Const UnansweredGPI As Integer = 1000
    Public Const UnansweredGAI As Integer = 1000
    ''' <summary>
    ''' The explicit values step by five up to 20, then run from 26 to 29, so stored Integers keep
    ''' their meaning whatever the declaration order. The default below is DoNotCombine, value 0.
    ''' </summary>
    Public Enum CombineGrillePatternQAType As Integer
        DoNotCombine = 0
        CombineOnBackendName = 5
        CombineOnDisplayName = 10
        CombineOnPatternAndBackendName = 15
        CombineOnPatternAndDisplayName = 20
        ' Members the PK libraries name (appended).
        Product = 26
        ProductWithDisplayName = 27
        UniqueProduct = 28
        UniqueProductWithDisplayName = 29
    End Enum

    Public Const CombineGrillePatternQADefault As CombineGrillePatternQAType = CombineGrillePatternQAType.DoNotCombine

    Public Const GrilleAppBarThicknessQuestionName As String = "Grille App Bar Thickness"
    Public Const GrilleAppMinDistanceQuestionName As String = "Grille App Min Distance"
    Public Const GrilleAppLightSpeedHeightOffsetQuestionName As String = "Grille App LightSpeed Height Offset"
    Public Const GrilleAppLightSpeedWidthOffsetQuestionName As String = "Grille App  LightSpeed Width Offset"

    'Questions that are used to build/identify Grille Patterns.
    Public Const GrillePatternNumberOfLitesQuestionName As String = "Number of Lites"
    ''' <summary>
    ''' The lite count questions are split by lite type: rectangle, radius, spider and gothic.
    ''' Radius bars and hub type have their own questions.
    ''' </summary>
    Public Const GrillePatternNumberOfRectangleLitesQuestionName As String = "Number of Rectangle Lites"
    Public Const GrillePatternNumberOfRadiusLitesQuestionName As String = "Number of Radius Lites"
    Public Const GrillePatternNumberOfSpiderLitesQuestionName As String = "Number of Spider Lites"
    Public Const GrillePatternNumberOfGothicLitesQuestionName As String = "Number of Gothic Lites"
    Public Const GrillePatternNumberOfRadiusBarsQuestionName As String = "Number of Radius Bars"
    Public Const GrillePatternHubTypeQuestionName As String = "Hub Type"
    ''' <summary>
    ''' Solid Hub is an answer of the Hub Type question above.
    ''' </summary>
    Public Const GrillePatternSolidHubTypeAnswerName As String = "Solid Hub"
#End Region

    '------------------------------------

#Region "Window Group Dimension Constants"
    'Window group dimension and answer constants
    Public Const WindowGroupDimension_WidthBackendName As String = "Wall Width"
    ''' <summary>
    ''' Wall Width and Wall Height are the window group size names. Rows and columns follow as
    ''' separate counts.
    ''' </summary>
    Public Const WindowGroupDimension_HeightBackendName As String = "Wall Height"
#End Region
    ''' <summary>
    ''' Number of Rows matches WallRowCountDimensionName by value.
    ''' </summary>
    Public Const WindowGroup_NumberOfRowsDimensionBackendName As String = "Number of Rows"
    Public Const WindowGroup_NumberOfColumnsDimensionBackendName As String = "Number of Columns"

#Region "Sunroom Row and Column Maximums Constants"
    ''' <summary>
    ''' The Maximum number of rows that can be supported/anticipated in the basic sunroom configurations.
    ''' </summary>
    Public Const SunroomMaxRowCount As Integer = 8
    ''' <summary>
    ''' The Maximum number of columns that can be supported/anticipated in the basic sunroom configurations.
    ''' </summary>
    Public Const SunroomMaxColumnCount As Integer = 8

#End Region

    Public Const WindowGroup_CornerPostHeightDimensionBackendName As String = "Corner Post Height"
    Public Const WindowGroup_RoofPitchDimensionBackendName As String = "Roof Pitch"
    Public Const WindowGroup_WallTypeDimensionBackendName As String = "Wall Type"

#Region "Room Question Consts"
    ''' <summary>
    ''' The same Number of Walls text as RoomNumberOfWallsQuestionName.
    ''' </summary>
    Public Const RoomQuestion_NumberOfWallsBackendName As String = "Number of Walls"

    Public Const RoomQuestion_RoomStyleBackendName As String = "Room Style"
    Public Const RoomQuestion_UnderExistingStructure As String = "Under Existing Structure"
    ''' <summary>
    ''' Gable and Studio are the room style answers. SunroomGable and SunroomStudio further down
    ''' hold the same two words.
    ''' </summary>
    Public Const RoomAnswer_GableRoomStyleBackendName As String = "Gable"
    Public Const RoomAnswer_StudioRoomStyleBackendName As String = "Studio"

#End Region

#Region "Roof Type Constants"
    'Names of Gable Roof Types
    Public Const SunroomGableWallAName As String = "Gable Wall A"
    ''' <summary>
    ''' The gable wall and studio wall names each run from A to C.
    ''' </summary>
    Public Const SunroomGableWallBName As String = "Gable Wall B"
    Public Const SunroomGableWallCName As String = "Gable Wall C"

    'Names of Studio Roof Types
    Public Const SunroomStudioWallAName As String = "Studio Wall A"
    Public Const SunroomStudioWallBName As String = "Studio Wall B"
    Public Const SunroomStudioWallCName As String = "Studio Wall C"

    'Windowset Questions and Answers
    Public Const SunroomGable As String = "Gable"
    Public Const SunroomStudio As String = "Studio"

#End Region

#Region "Common Sunroom Post/Bar Cut Constants"
    ''' <summary>
    ''' A Single value of 3.
    ''' </summary>
    Public Const SunroomPost_TopBarValue As Single = 3
#End Region

#Region "Equation vs. Fixed Unit Default Priority Constants"

    ''' <summary>
    ''' The priorities step down from equation 20000 to fixed unit 10000, call size 5000, user
    ''' entered 2500 and mull 100. Each source has its own number, and sorting by value keeps this
    ''' order.
    ''' </summary>
    Public Const EquationDefaultPriority As Integer = 20000
    Public Const FixedUnitDefaultPriority As Integer = 10000
    Public Const CallSizePriority As Integer = 5000
    Public Const UserEnteredPriority As Integer = 2500
    Public Const MullPriority As Integer = 100

#End Region

#Region "Base Style Sunroom"
    ''' <summary>
    ''' The new sunroom setting starts True.
    ''' </summary>
    Public Const UsingNewSunroom As Boolean = True
#End Region

#Region "Adp Offset Shape Version"
    ''' <summary>
    ''' The default value of the AdpOffsetCalcRules.AdpGenerateShapeVersion property
    ''' used by the AdpOffsetCalculationHelper for offsetting the ADP.
    ''' </summary>
    Public Const AdpGenerateShapeVersionDefault As AdpOffsetShapeVersion = AdpOffsetShapeVersion.Original

#End Region

#Region "Enable fully isolated Entry Door ADP"
    ''' <summary>
    ''' Line Specific. To enable fully isolated methods to define ADP geometry for entry doors separate from the common frame defined ADP path.
    ''' </summary>
    Public Const UseEntryDoorAdp As Boolean = False

#End Region

#Region "Standard Entry Door Questions"
#Region "EDS ADP"
    ''' <summary>
    ''' The EDS ADP question names are Nothing, a null String reference, except
    ''' EntryDoorIncludeTransomAnswerBackendName, which is Yes.
    ''' </summary>
    Public Const EdsAdpNominalWidthQuestionName As String = Nothing
    Public Const EdsAdpNominalHeightQuestionName As String = Nothing
    Public Const EdsAdpNominalSideLiteWidthQuestionName As String = Nothing
    Public Const EdsAdpNominalSideLiteHeightQuestionName As String = Nothing

    Public Const EntryDoorIncludeTransomQuestionBackendName As String = Nothing
    Public Const EntryDoorIncludeTransomAnswerBackendName As String = "Yes"
    Public Const EdsAdpTransomWidthQuestionName As String = Nothing
    Public Const EdsAdpTransomHeightQuestionName As String = Nothing
    ''' <summary>
    ''' Used for Mulled Nominal Custom Sizes or instances when there's a Custom Looks
    ''' with full frame offsets.
    ''' </summary>
    Public Const EdsAdpTransomCustomWidthQuestionName As String = Nothing
    ''' <summary>
    ''' Used for Mulled Nominal Custom Sizes or instances when there's a Custom Looks
    ''' with full frame offsets.
    ''' </summary>
    Public Const EdsAdpTransomCustomHeightQuestionName As String = Nothing
    Public Const EdsAdpTransomShoulderHeightQuestionName As String = Nothing
    Public Const EdsAdpTransomNumberWideQuestionName As String = Nothing
    Public Const EdsAdpTransomNominalGlassWidthQuestionName As String = Nothing
    Public Const EdsAdpTransomNominalGlassHeightQuestionName As String = Nothing
    Public Const EdsAdpTransomNominalToActualWidthQuestionName As String = Nothing
    Public Const EdsAdpTransomNominalToActualHeightQuestionName As String = Nothing
    Public Const EdsAdpTransomUseNominalGlassSizeQuestionName As String = Nothing
    Public Const EdsAdpFrameOffsetLeftQuestionName As String = Nothing
    Public Const EdsAdpFrameOffsetRightQuestionName As String = Nothing
    Public Const EdsAdpFrameOffsetTopQuestionName As String = Nothing
    Public Const EdsAdpFrameOffsetBottomQuestionName As String = Nothing
    Public Const EdsAdpSlabPrefitLeftQuestionName As String = Nothing
    Public Const EdsAdpSlabPrefitRightQuestionName As String = Nothing
    Public Const EdsAdpSlabPrefitTopQuestionName As String = Nothing
    Public Const EdsAdpSlabPrefitBottomQuestionName As String = Nothing
    ''' <summary>
    ''' Question Name for the Slab Nominal to Actual Width question.
    ''' </summary>
    Public Const EdsAdpSlabNominalToActualWidthQuestionName As String = Nothing
    ''' <summary>
    ''' Question Name for the Slab Nominal to Actual Height question.
    ''' </summary>
    Public Const EdsAdpSlabNominalToActualHeightQuestionName As String = Nothing
    ''' <summary>
    ''' Slab Left Cutdown Question Name. This is distinct from the Standard Rule Slab Cutdown Question.
    ''' </summary>
    Public Const EdsAdpSlabCutdownLeftQuestionName As String = Nothing
    ''' <summary>
    ''' Slab Right Cutdown Question. This is distinct from the Standard Rule Slab Cutdown Question.
    ''' </summary>
    Public Const EdsAdpSlabCutdownRightQuestionName As String = Nothing
    Public Const EdsAdpSlabCutdownTopQuestionName As String = Nothing
    Public Const EdsAdpSlabCutdownBottomQuestionName As String = Nothing
    Public Const EdsAdpSlabLeftAstragalQuestionName As String = Nothing
    Public Const EdsAdpFrameColorQuestionName As String = Nothing
    Public Const EdsAdpPrefitColorQuestionName As String = Nothing

    ''' <summary>
    ''' The default colors of the ADP knife line geometry. Default is Transparent.
    ''' </summary>
    Public Shared ReadOnly GarageDoorLineDefaultColor As Color = Color.Transparent

#End Region
#End Region

#Region "EDS-ADP Product Types"
    ''' <summary>
    ''' Shared ReadOnly fixes the reference, which is set once by the type initializer. The
    ''' IReadOnlyList type exposes only read members. EdsAdpProductTypes returns these five product
    ''' types, and CurvedEntryDoor is also in SideliteProductTypes.
    ''' </summary>
    Private Shared ReadOnly mEdsAdpProductTypes As IReadOnlyList(Of ProductTypes) = New List(Of ProductTypes) _
        From {
            ProductTypes.ShutterDoor,
            ProductTypes.PanelDoor,
            ProductTypes.Louver,
            ProductTypes.MultiPanelDoor,
            ProductTypes.CurvedEntryDoor
        }

#End Region

#Region "Dimension Name Lists"

    ''' <summary>
    ''' With the error flag True, any reference to this property stops compilation.
    ''' </summary>
    <Obsolete("Use SharedLibrary.StandardWindowDimensionNames()", True)>
    Public Shared ReadOnly Property StandardWindowDimensionNames As String()
        Get
            ' Builds a new 24-element array on each call, so a caller that writes to it changes
            ' only its own copy. The order runs frame and slab sizes, lengths, angles, radii,
            ' axes, sash split, then opening.
            Return New String() {
                FrameWidthDimensionName,
                FrameHeightDimensionName,
                SlabWidthDimensionName,
                SlabHeightDimensionName,
                FrameShortSideDimensionName,
                FrameHeadLengthDimensionName,
                FrameSillLengthDimensionName,
                FrameLeftHeadLengthDimensionName,
                FrameRightHeadLengthDimensionName,
                FramePitchOffsetDimensionName,
                FramePitchedHeadLengthDimensionName,
                FrameMajorAngleDimensionName,
                FrameMinorAngleDimensionName,
                FramePitchAngleDimensionName,
                FrameRadiusDimensionName,
                FrameMinorRadiusDimensionName,
                FrameMajorRadiusDimensionName,
                FrameXAxisDimensionName,
                FrameYAxisDimensionName,
                FrameRPODimensionName,
                SashSplitDimensionName,
                CustomSashSplitDimensionName,
                OpeningWidthDimensionName,
                OpeningHeightDimensionName
            }
        End Get
    End Property

    ''' <summary>
    ''' The same compile-error obsolete marking as the window list above.
    ''' </summary>
    <Obsolete("Use SharedLibrary.StandardWindowsetDimensionNames()", True)>
    Public Shared ReadOnly Property StandardWindowsetDimensionNames As String()
        Get
            ' Builds the windowset names in three stages on each call: 16 base names, then the 9
            ' TipToTip names, then 63 derived display-only names, for 88 in total.
            Dim names As New List(Of String)(83)
            names.Add(OverallFrameWidthDimensionName)
            names.Add(OverallFrameHeightDimensionName)
            names.Add(OverallFrameShortSideDimensionName)
            names.Add(OverallFrameHeadLengthDimensionName)
            names.Add(OverallFrameSillLengthDimensionName)
            names.Add(OverallFrameLeftHeadLengthDimensionName)
            names.Add(OverallFrameRightHeadLengthDimensionName)
            names.Add(OverallFrameRadiusDimensionName)
            names.Add(OverallFrameMinorRadiusDimensionName)
            names.Add(OverallFrameMajorRadiusDimensionName)
            names.Add(OverallCallWidthDimensionName)
            names.Add(OverallCallHeightDimensionName)
            names.Add(RoofPitchEntryDimensionName)
            names.Add(RoofPitchRiseDimensionName)
            names.Add(RoofPitchRunDimensionName)
            names.Add(TipToTipMeasurementTypeDimensionName)

            ' A separate list because it is both appended to the result and used as the source of
            ' the derived names below.
            Dim tipToTipNames As New List(Of String)(9)
            tipToTipNames.Add(TipToTipStartXDimensionName)
            tipToTipNames.Add(TipToTipStartYDimensionName)
            tipToTipNames.Add(TipToTipWidthDimensionName)
            tipToTipNames.Add(TipToTipHeightDimensionName)
            tipToTipNames.Add(TipToTipShortSideDimensionName)
            tipToTipNames.Add(TipToTipHeadLengthDimensionName)
            tipToTipNames.Add(TipToTipRadiusDimensionName)
            tipToTipNames.Add(TipToTipMinorRadiusDimensionName)
            tipToTipNames.Add(TipToTipMajorRadiusDimensionName)
            names.AddRange(tipToTipNames)

            ' Seven identifiers. Call Size and Finished Opening are not among them, so no
            ' display-only name is derived for those two.
            Dim measurementIdentifiers As New List(Of String)(7)
            measurementIdentifiers.Add(TipToTipRoughOpeningIdentifierString)
            measurementIdentifiers.Add(TipToTipBrickmouldIdentifierString)
            measurementIdentifiers.Add(TipToTipMasonryIdentifierString)
            measurementIdentifiers.Add(TipToTipInsideJambIdentifierString)
            measurementIdentifiers.Add(TipToTipGlassIdentifierString)
            measurementIdentifiers.Add(TipToTipCustom1IdentifierString)
            measurementIdentifiers.Add(TipToTipCustom2IdentifierString)

            ' The outer loop runs over dimensions and the inner loop over identifiers, so the
            ' derived names come grouped by dimension. Rough Opening StartX Display Only through
            ' Custom2 StartX Display Only come first, then the StartY group.
            For Each tipToTipName As String In tipToTipNames
                For Each identifier As String In measurementIdentifiers
                    ' Replace swaps the TipToTip text for the identifier, then the suffix is
                    ' appended. TipToTip Width with Brickmould gives Brickmould Width Display
                    ' Only, the same shape TipToTipDisplayOnlyNameFormat produces.
                    names.Add(tipToTipName.Replace(TipToTipBaseIdentifierString, identifier) & " Display Only")
                Next
            Next

            ' ToArray copies the working list into a new array, so the caller's array is separate
            ' from it.
            Return names.ToArray()
        End Get
    End Property

#End Region

#Region "Product Type Lists"

    ''' <summary>
    ''' Carries a warning-only obsolete marking. The getter builds a new list of 56 door product
    ''' types on each call, so a caller can add or remove entries without affecting later calls.
    ''' </summary>
    <Obsolete("Use IsDoor product type extension.")>
    Public Shared ReadOnly Property DoorProductTypes As List(Of ProductTypes)
        Get
            Dim types As New List(Of ProductTypes)
            types.Add(ProductTypes.EntryDoor)
            types.Add(ProductTypes.DoubleEntryDoor)
            types.Add(ProductTypes.TripleEntryDoor)
            types.Add(ProductTypes.SwingingDoor)
            types.Add(ProductTypes.SlidingDoor)
            types.Add(ProductTypes.DoubleSlidingDoor)
            types.Add(ProductTypes.TripleSlidingDoor)
            types.Add(ProductTypes.QuadSlidingDoor)
            types.Add(ProductTypes.ShutterDoor)
            types.Add(ProductTypes.PanelDoor)
            types.Add(ProductTypes.Louver)
            types.Add(ProductTypes.MultiPanelDoor)
            types.Add(ProductTypes.FrenchDoor)
            types.Add(ProductTypes.DoubleFrenchDoor)
            types.Add(ProductTypes.TripleFrenchDoor)
            types.Add(ProductTypes.QuadFrenchDoor)
            types.Add(ProductTypes.PatioDoor)
            types.Add(ProductTypes.StileRailDoor)
            types.Add(ProductTypes.DoubleStileRailDoor)
            types.Add(ProductTypes.TripleStileRailDoor)
            types.Add(ProductTypes.QuadStileRailDoor)
            types.Add(ProductTypes.TiltTurnDoor)
            types.Add(ProductTypes.DoubleTiltTurnDoor)
            types.Add(ProductTypes.TripleTiltTurnDoor)
            types.Add(ProductTypes.QuadTiltTurnDoor)
            types.Add(ProductTypes.MultiPanelSlidingDoor)
            types.Add(ProductTypes.MultiBifoldDoor)
            types.Add(ProductTypes.PocketDoor)
            types.Add(ProductTypes.LiftSlideDoor)
            types.Add(ProductTypes.FoldingDoor)
            types.Add(ProductTypes.GardenDoor)
            types.Add(ProductTypes.DoubleGardenDoor)
            types.Add(ProductTypes.TripleGardenDoor)
            types.Add(ProductTypes.QuadGardenDoor)
            types.Add(ProductTypes.StormDoor)
            types.Add(ProductTypes.SteelDoor)
            types.Add(ProductTypes.DoubleSteelDoor)
            types.Add(ProductTypes.TripleSteelDoor)
            types.Add(ProductTypes.QuadSteelDoor)
            types.Add(ProductTypes.FiberglassDoor)
            types.Add(ProductTypes.DoubleFiberglassDoor)
            types.Add(ProductTypes.TripleFiberglassDoor)
            types.Add(ProductTypes.QuadFiberglassDoor)
            types.Add(ProductTypes.WoodDoor)
            types.Add(ProductTypes.DoubleWoodDoor)
            types.Add(ProductTypes.TripleWoodDoor)
            types.Add(ProductTypes.QuadWoodDoor)
            types.Add(ProductTypes.CustomEntryDoor)
            types.Add(ProductTypes.DoubleCustomEntryDoor)
            types.Add(ProductTypes.TripleCustomEntryDoor)
            types.Add(ProductTypes.QuadCustomEntryDoor)
            types.Add(ProductTypes.InteriorDoor)
            types.Add(ProductTypes.DoubleInteriorDoor)
            types.Add(ProductTypes.TripleInteriorDoor)
            types.Add(ProductTypes.QuadInteriorDoor)
            types.Add(ProductTypes.BarnDoor)
            Return types
        End Get
    End Property

    ''' <summary>
    ''' Carries a warning-only obsolete marking. The getter builds a fresh list of 11 sidelite
    ''' product types on each call.
    ''' </summary>
    <Obsolete("Use IsSidelite product type extension.")>
    Public Shared ReadOnly Property SideliteProductTypes As List(Of ProductTypes)
        Get
            Dim types As New List(Of ProductTypes)
            types.Add(ProductTypes.EntryDoorSidelite)
            types.Add(ProductTypes.SwingingDoorSidelite)
            types.Add(ProductTypes.SlidingDoorSidelite)
            types.Add(ProductTypes.CurvedEntryDoor)
            types.Add(ProductTypes.PatioDoorSidelite)
            types.Add(ProductTypes.StileRailDoorSidelite)
            types.Add(ProductTypes.TiltTurnDoorSidelite)
            types.Add(ProductTypes.SteelDoorSidelite)
            types.Add(ProductTypes.FiberglassDoorSidelite)
            types.Add(ProductTypes.WoodDoorSidelite)
            types.Add(ProductTypes.CustomEntryDoorSidelite)
            Return types
        End Get
    End Property

    ''' <summary>
    ''' Concatenates the door list and then the sidelite list, 56 + 11 = 67 entries. None of the
    ''' sidelite types are in the door list, so the result has no duplicates. Each call builds all
    ''' three lists afresh.
    ''' </summary>
    <Obsolete("Use IsDoorOrSidelite product type extension.")>
    Public Shared ReadOnly Property DoorAndSideliteProductTypes As List(Of ProductTypes)
        Get
            Dim types As New List(Of ProductTypes)
            types.AddRange(DoorProductTypes)
            types.AddRange(SideliteProductTypes)
            Return types
        End Get
    End Property

#End Region

#Region "Sunroom Dimension Names"

    ''' <summary>
    ''' Builds a new dictionary on each call, with keys from 1 to SunroomMaxRowCount. With the count
    ''' at 8, key 3 maps to Row 3 Height. Keys start at 1, so looking up 0 throws
    ''' KeyNotFoundException.
    ''' </summary>
    Public Shared ReadOnly Property SunroomRowHeightDimensionNames As Dictionary(Of Integer, String)
        Get
            Dim names As New Dictionary(Of Integer, String)
            For row As Integer = 1 To SunroomMaxRowCount
                names.Add(row, "Row " & row.ToString() & " Height")
            Next
            Return names
        End Get
    End Property

    ''' <summary>
    ''' The same construction for columns, with keys 1 through SunroomMaxColumnCount, 8 here, so key
    ''' 8 maps to Column 8 Width. Raising the count constant extends the dictionary with no other
    ''' change.
    ''' </summary>
    Public Shared ReadOnly Property SunroomColumnWidthDimensionNames As Dictionary(Of Integer, String)
        Get
            Dim names As New Dictionary(Of Integer, String)
            For column As Integer = 1 To SunroomMaxColumnCount
                names.Add(column, "Column " & column.ToString() & " Width")
            Next
            Return names
        End Get
    End Property

#End Region

    ''' <summary>
    ''' The standard list of product types for determining if we are using EDS-ADP
    ''' </summary>
    Public Shared ReadOnly Property EdsAdpProductTypes As IReadOnlyList(Of ProductTypes)
        Get
            ' Returns the same shared list instance on every call, unlike the properties above,
            ' which build new collections.
            Return mEdsAdpProductTypes
        End Get
    End Property

    ''' <summary>
    ''' The explicit values rise with declaration order from 0 to 73, so sorting by the underlying
    ''' Integer reproduces this order. Gaps such as 50 to 60 leave numbers unused between members.
    ''' </summary>
    Public Enum DrawingLayerTypes As Integer
        OutsideFrame = 0
        InsideFrame = 10
        Sash = 20
        Glass = 30
        DaylightOpening = 40
        LouverDetail = 45
        Operation = 50
        Text = 60
        ' Members the PK libraries name (appended).
        AboveDimensions = 69
        Base = 70
        Dimensions3MaxDim = 71
        LineAboveSash = 72
        SectionBase = 73
    End Enum

End Class
