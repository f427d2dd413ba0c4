' Gathers the fixed values shared by the window-configuration libraries: library identifiers,
' geometry tolerances, drawing layers and drawing orders, dimension, question and answer names,
' operation value strings, limitation names, sub-unit names, and feature and logging switches.
' Almost every member is a Public Const, so each caller has the value compiled into it, and a
' changed value only takes effect in an assembly after that assembly is rebuilt. Two Shared
' read-only properties build ordered arrays of dimension names out of constants declared further
' down, so those arrays follow any edit to the constants they reference. Several constants share
' one string value, so a value read back cannot always be traced to a single constant. There is no
' state and no required call order. The enum-typed defaults get their types through the
' WeltaRia.ClassLibrary import.
Imports WeltaRia.ClassLibrary


''' <summary>
''' Has only shared members: two nested enums, constants, and two Shared properties. No member needs
''' an instance. The class still gets the implicit public constructor, so New compiles, but the
''' object it creates carries no data.
''' </summary>
Public Class NonCS_CommonConstants

    '@BEGIN_ADD_TO_CONSTANTS_JS
    'This must be a public member in order to survive the scripter
    Public Enum DrawingLayerTypes
        ''' <summary>
        ''' The layer values go up in steps of ten from 0 to 60, in the order outside frame, inside
        ''' frame, sash, glass, daylight opening, operation, text. Code that stores or compares the
        ''' numbers instead of the names depends on these exact values, so renumbering a member
        ''' changes what a stored number means. The begin and stop marker comments around this enum
        ''' are ignored by the compiler, so anything that reads them works on the source text; keep
        ''' the marker lines exactly as written.
        ''' </summary>
        OutsideFrame = 0
        InsideFrame = 10
        Sash = 20
        Glass = 30
        DaylightOpening = 40
        Operation = 50
        Text = 60
    End Enum
    '@STOP
    Public Enum RatingValidationTypes
        ''' <summary>
        ''' Only two members, 0 and 5. The constant RatingValidationType further down selects
        ''' Limitations, and because it is a Const that choice is fixed at compile time in every
        ''' caller.
        ''' </summary>
        Limitations = 0
        QAFiltering = 5
    End Enum

#Region " Library Versioning "

    ''' <summary>
    ''' Each library below is described by three constants: a numeric ID, a name and a class name.
    ''' The IDs are distinct: 1 for this constants library, then 205 to 240 in steps of five. The
    ''' warning in this library's name is part of the string value itself, so any comparison against
    ''' the name must include it.
    ''' </summary>
    Public Const PKLib_NonCS_ConstantsLibraryID As Integer = 1
    Public Const PKLib_NonCS_ConstantsLibraryName As String = "NonCS_ConstantsAndDefinitions_**DO_NOT_MODIFY**"
    ''' <summary>
    ''' The value is this class's own name written as a literal, not built with NameOf. Renaming the
    ''' class does not update it, and the reverse is also true.
    ''' </summary>
    Public Const PKLib_NonCS_ConstantsLibraryClassName As String = "NonCS_CommonConstants"

    ''' <summary>
    ''' From here on the IDs go up by five per library (205, 210, 215 … 240). A new library given an
    ''' unused ID inside that range cannot collide with the existing eight.
    ''' </summary>
    Public Const PKLib_InitialSetupLibraryID As Integer = 205
    Public Const PKLib_InitialSetupLibraryName As String = "WindowsetInitialSetup"
    Public Const PKLib_InitialSetupLibraryClassName As String = "WindowsetInitialSetup"

    Public Const PKLib_QuestionFilteringLibraryID As Integer = 210
    Public Const PKLib_QuestionFilteringLibraryName As String = "WindowQuestionFiltering"
    Public Const PKLib_QuestionFilteringLibraryClassName As String = "WindowQuestionFiltering"

    Public Const PKLib_DimensionLogicLibraryID As Integer = 215
    Public Const PKLib_DimensionLogicLibraryName As String = "WindowDimensionLogic"
    Public Const PKLib_DimensionLogicLibraryClassName As String = "WindowDimensionLogic"

    Public Const PKLib_DrawingLogicLibraryID As Integer = 220
    Public Const PKLib_DrawingLogicLibraryName As String = "WindowDrawing"
    Public Const PKLib_DrawingLogicLibraryClassName As String = "WindowDrawing"

    Public Const PKLib_LimitationsLibraryID As Integer = 225
    Public Const PKLib_LimitationsLibraryName As String = "Limitations"
    ''' <summary>
    ''' This is one of only two triples in this region whose name and class name differ. The other
    ''' is the constants library above. Here the name is "Limitations" and the class name is
    ''' "CalcLimitations", so code that looks up by name and code that looks up by class name must
    ''' each use the matching constant.
    ''' </summary>
    Public Const PKLib_LimitationsLibraryClassName As String = "CalcLimitations"

    Public Const PKLib_DescriptionLibraryID As Integer = 230
    Public Const PKLib_DescriptionLibraryName As String = "Description"
    Public Const PKLib_DescriptionLibraryClassName As String = "Description"

    Public Const PKLib_PricingLibraryID As Integer = 235
    Public Const PKLib_PricingLibraryName As String = "Pricing"
    Public Const PKLib_PricingLibraryClassName As String = "Pricing"

    Public Const PKLib_BillOfMaterialsLibraryID As Integer = 240
    Public Const PKLib_BillOfMaterialsLibraryName As String = "BillOfMaterials"
    Public Const PKLib_BillOfMaterialsLibraryClassName As String = "BillOfMaterials"

#End Region

#Region "Generic ""Golden Math"" Constants"
    ''' <summary>
    ''' The generic line tolerance 0.001 is ten times the angle tolerance 0.0001 and a thousand
    ''' times the half-plane intersection tolerance 0.000001. No units are attached, so each
    ''' tolerance takes the units of the values it is compared against. Tightening or loosening one
    ''' changes how close two values must be to count as equal everywhere that constant is read.
    ''' </summary>
    Public Const GenericLineTolerance As Double = 0.001
    Public Const GenericAngleTolerance As Double = 0.0001
    Public Const HalfPlanIntersectionTolerance As Double = 0.000001
    ''' <summary>
    ''' At 0.5 this is five hundred times looser than GenericLineTolerance. Mixing the two in the
    ''' same comparison gives very different equality thresholds.
    ''' </summary>
    Public Const OffsettingDeltaOffsetTolerance As Double = 0.5
    ''' <summary>
    ''' At 0.1 this sits between the offsetting tolerance 0.5 and the line tolerance 0.001.
    ''' </summary>
    Public Const GrilleLitesTestingResolutionTolerance As Double = 0.1

    ''' <summary>
    ''' Both test lengths are finite, 5000 each. Any test that relies on a line of this length
    ''' crossing a shape only works when the geometry it tests spans less than 5000 in the same
    ''' units.
    ''' </summary>
    Public Const PointInsideTestingLineLength As Double = 5000

    Public Const GenericIntersectionTestLineLength As Double = 5000

#End Region

#Region "Generic Defaults For All Implementations"
    ''' <summary>
    ''' These are Single while the tolerances are Double. Arithmetic that mixes them widens to
    ''' Double. The daylight opening default of 0.5 is half the glass default of 1.
    ''' </summary>
    Public Const DefaultGlassOffset As Single = 1
    Public Const DefaultDLOOffset As Single = 0.5

#End Region

#Region "Drawing Parameters"

    ''' <summary>
    ''' The font is named by a plain string, and the tempered label is the single character "T".
    ''' Whether that label is drawn at all follows DrawTemperedLabel, which is True.
    ''' </summary>
    Public Const StandardDrawingFont As String = "GenericSansSerif"
    Public Const DrawTemperedLabel As Boolean = True
    Public Const TemperedLabel As String = "T"
    Public Const DrawBayBowPlanView As Boolean = True

    ''' <summary>
    ''' The base offset is the negative of the thickness. For example, a section starting at y =
    ''' -5.0 and extending 5.0 upward ends at y = 0. Changing one without the other moves that end
    ''' point away from zero.
    ''' </summary>
    Public Const BayBowPlanViewBaseYOffset As Double = -5.0
    Public Const BayBowPlanViewThickness As Double = 5.0

#End Region

#Region "ELM Connection Constants"
    ''' <summary>
    ''' This has the same value as GenericLineTolerance, 0.001, but it is a separate constant.
    ''' Editing either one leaves the other unchanged.
    ''' </summary>
    Public Const ELMUnusedConnectionTestingTolerance As Double = 0.001
#End Region

#Region "Api Constants"

    ''' <summary>
    ''' An Integer count of 1. As with every Const here, callers compiled against the old value keep
    ''' it until they are rebuilt.
    ''' </summary>
    Public Const ComponentIPTestingCount As Integer = 1

#End Region

#Region "Slicer Constants"

    ''' <summary>
    ''' An Integer limit of 50 attempts.
    ''' </summary>
    Public Const MaxParredPointCalculationAttempts As Integer = 50

#End Region

#Region "ADPDrawingDebugging Constants"
    ''' <summary>
    ''' Both drawing-debug switches are False. Because they are constants, turning one on means
    ''' rebuilding every assembly that reads it.
    ''' </summary>
    Public Const EnableADPDrawingDebugging As Boolean = False
    Public Const ADPDD_ShapeCalculation As Boolean = False
#End Region

#Region "Offset "

    ''' <summary>
    ''' These are setting names, compared as strings, so the embedded spaces and capital letters are
    ''' part of the value.
    ''' </summary>
    Public Const GlassOffsetTableIDSettingName As String = "Glass Offset Table ID"
    Public Const DLOOffsetTableIDSettingName As String = "DLO Offset Table ID"

#End Region

#Region "Overriden Library Constants that this Library USE"

    ''' <summary>
    ''' These attribute table numbers are Integer. The description attribute table IDs further down
    ''' are Strings ("500" to "502"), so code using both kinds must convert one to match the other.
    ''' </summary>
    Public Const GlassExamplesAttrTable As Integer = 6
    Public Const OperationAttrTable As Integer = 11

#End Region

#Region "Standard Drawing Layers"

    ''' <summary>
    ''' Each shape constant's string usually repeats its name without the suffix. OvalRaceTrack and
    ''' HalfOvalRaceTrack break that pattern: their values are "ElongatedCircle" and
    ''' "ElongatedHalfCircle". When searching by value, use the string, not the constant name.
    ''' </summary>
    Public Const RectangleParametricName As String = "Rectangle"
    Public Const RightTriangleParametricName As String = "RightTriangle"
    Public Const IsoscelesTriangleParametricName As String = "IsoscelesTriangle"
    Public Const ClipCornerParametricName As String = "ClipCorner"
    Public Const DoubleClipCornerParametricName As String = "DoubleClipCorner"
    Public Const OctagonParametricName As String = "Octagon"
    Public Const HexagonParametricName As String = "Hexagon"
    Public Const ParallelogramParametricName As String = "Parallelogram"
    Public Const PitchedParallelogramParametricName As String = "PitchedParallelogram"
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
    ''' The word order differs from the constant name here: EyebrowDoubleHung holds
    ''' "DoubleHungEyebrow", and RectangleDoubleHung holds just "DoubleHung".
    ''' </summary>
    Public Const EyebrowDoubleHungParametricName As String = "DoubleHungEyebrow"
    Public Const RectangleDoubleHungParametricName As String = "DoubleHung"
    Public Const SliderParametricName As String = "Slider"
    Public Const TripleSliderParametricName As String = "TripleSlider"

    Public Const EyebrowFrenchParametricName As String = "EyebrowFrench"
    Public Const EllipseFrenchParametricName As String = "EllipseFrench"

    ''' <summary>
    ''' Unlike its neighbours this constant has no "Name" suffix, and its value is "StileRailDoor".
    ''' </summary>
    Public Const StileAndRailParametric As String = "StileRailDoor"

    ''' <summary>
    ''' Glass, daylight opening and operation each get six layer names. Each set has a base name and
    ''' five position variants, built as position plus a space plus the base. For example "Top"
    ''' &amp; " " &amp; GlassLayerName gives "Top Glass", which equals TopGlassLayerName, and the
    ''' same holds for "Left Daylight Opening". Keep that pattern if a position is added.
    ''' </summary>
    Public Const GlassLayerName As String = "Glass"
    Public Const TopGlassLayerName As String = "Top Glass"
    Public Const BottomGlassLayerName As String = "Bottom Glass"
    Public Const LeftGlassLayerName As String = "Left Glass"
    Public Const CenterGlassLayerName As String = "Center Glass"
    Public Const RightGlassLayerName As String = "Right Glass"

    Public Const DLOLayerName As String = "Daylight Opening"
    Public Const TopDLOLayerName As String = "Top Daylight Opening"
    Public Const BottomDLOLayerName As String = "Bottom Daylight Opening"
    Public Const LeftDLOLayerName As String = "Left Daylight Opening"
    Public Const CenterDLOLayerName As String = "Center Daylight Opening"
    Public Const RightDLOLayerName As String = "Right Daylight Opening"

    Public Const OperationLayerName As String = "Operation"
    Public Const TopOperationLayerName As String = "Top Operation"
    Public Const BottomOperationLayerName As String = "Bottom Operation"
    Public Const LeftOperationLayerName As String = "Left Operation"
    Public Const CenterOperationLayerName As String = "Center Operation"
    Public Const RightOperationLayerName As String = "Right Operation"

    ''' <summary>
    ''' The value puts "Bow" before "Bay", the reverse of the constant name.
    ''' </summary>
    Public Const BayBowPlanViewLayerName As String = "Bow Bay Section"
    ''' <summary>
    ''' Grilles sit at 300 and the tempered logo at 999, which is higher than every other drawing
    ''' order declared here.
    ''' </summary>
    Public Const DrawingOrder_Grilles As Integer = 300
    Public Const DrawingOrder_TemperedLogo As Integer = 999

    ''' <summary>
    ''' The base stile-and-rail parts (door, rail, stile, wood panel and glass panel) all share 100,
    ''' so these constants do not order them among themselves. The continuous intermediate rail at
    ''' 105 falls between them and the intermediate rails and stiles at 110.
    ''' </summary>
    Public Const DrawingOrder_SnRDoor As Integer = 100
    Public Const DrawingOrder_SnRRail As Integer = 100
    Public Const DrawingOrder_SnRStile As Integer = 100
    Public Const DrawingOrder_SnRIntermediateRail As Integer = 110
    Public Const DrawingOrder_SnRIntermediateStile As Integer = 110

    Public Const DrawingOrder_SnRContinuousIntermediateRail As Integer = 105
    Public Const DrawingOrder_SnRWoodPanel As Integer = 100
    Public Const DrawingOrder_SnRGlassPanel As Integer = 100

    ''' <summary>
    ''' The two section values are consecutive, 100 and 101. They are numerically separate from the
    ''' drawing-order constants even where the numbers coincide.
    ''' </summary>
    Public Const DrawingSections_CrossSectionedElevationDrawings As Integer = 100
    Public Const DrawingSections_CrossSectionDrawings As Integer = 101

#End Region

#Region "Library Functionality Options - Supported Constants"
    ''' <summary>
    ''' Declares that the option is not supported, as the False value. Anything that tests it is
    ''' compiled with that value.
    ''' </summary>
    Public Const SupportsCalculateStartYsV1 As Boolean = False
#End Region

#Region "DuelingMullsConstants"
    ''' <summary>
    ''' One default action is declared for each of the four ways two mulls can meet: both through,
    ''' only horizontal through, only vertical through, neither through. When just one mull is
    ''' through, both cases pick FillWithThroughMull, so the through mull wins in either direction.
    ''' Both through picks FillWithShortest, and neither through picks FillWithHorizontal.
    ''' </summary>
    Public Const DefaultMullActionIfBothThrough As MullIntersectionActions = MullIntersectionActions.FillWithShortest
    Public Const DefaultMullActionIfHorzThrough As MullIntersectionActions = MullIntersectionActions.FillWithThroughMull
    Public Const DefaultMullActionIfVertThrough As MullIntersectionActions = MullIntersectionActions.FillWithThroughMull
    Public Const DefaultMullActionIfNoneThrough As MullIntersectionActions = MullIntersectionActions.FillWithHorizontal
#End Region

#Region "Window Layout Constants"
    ''' <summary>
    ''' Sash split scope is set to Windowset. The four configuration flags below it are all False,
    ''' so stepped, non-symmetrical radius, bay and bow layouts are all marked invalid.
    ''' </summary>
    Public Const SashSplitApplicationScope As SashSplitApplicationScopes = SashSplitApplicationScopes.Windowset
    Public Const SteppedConfigurationsValid As Boolean = False
    Public Const NonSymmetricalRadiusConfigurationsValid As Boolean = False
    Public Const NonSymmetricalBayConfigurationsValid As Boolean = False
    Public Const NonSymmetricalBowConfigurationsValid As Boolean = False

#End Region

#Region "Manufacturing Constants"

    ''' <summary>
    ''' Both minimums are 2.0, as Single. A panel must reach both the width minimum and the height
    ''' minimum to pass a check that uses them.
    ''' </summary>
    Public Const MinimumWidthStileRailDoorPanel As Single = 2.0
    Public Const MinimumHeightStileRailDoorPanel As Single = 2.0
    
#End Region

#Region "Windowset Questions Constants"
    ''' <summary>
    ''' True, so callers that test it keep the frame size in step with the call size. The call size
    ''' names are CallWidthDimensionName and CallHeightDimensionName further down.
    ''' </summary>
    Public Const SyncFrameSizeToCallSize As Boolean = True
#End Region

#Region " Standard Dimensions Includes:"
    ''' <summary>
    ''' Each Get builds and returns a new array, so a caller can change the returned elements
    ''' without affecting later reads. Dim Names(20) gives 21 slots, indexes 0 to 20, because the VB
    ''' bound is the last index. Width and height come first; consumers that read by position depend
    ''' on this order.
    ''' </summary>
    Public Shared ReadOnly Property StandardWindowDimensionNames() As String()
        Get
            Dim Names(20) As String
            Names(0) = FrameWidthDimensionName
            Names(1) = FrameHeightDimensionName
            ' Slots 2 and 3 are string literals, not SlabWidthDimensionName and
            ' SlabHeightDimensionName. Their text is the same, but editing those constants does
            ' not change these two entries.
            Names(2) = "Slab Width"
            Names(3) = "Slab Height"
            Names(4) = FrameShortSideDimensionName
            Names(5) = FrameHeadLengthDimensionName
            Names(6) = FramePitchOffsetDimensionName
            Names(7) = FramePitchedHeadLengthDimensionName
            Names(8) = FrameMajorAngleDimensionName
            Names(9) = FrameMinorAngleDimensionName
            Names(10) = FramePitchAngleDimensionName
            Names(11) = FrameRadiusDimensionName
            Names(12) = FrameMinorRadiusDimensionName
            Names(13) = FrameMajorRadiusDimensionName
            Names(14) = FrameXAxisDimensionName
            Names(15) = FrameYAxisDimensionName
            Names(16) = FrameRPODimensionName
            Names(17) = SashSplitDimensionName
            Names(18) = CustomSashSplitDimensionName
            Names(19) = OpeningWidthDimensionName
            ' This is the last slot the bound allows. Adding an entry means raising the 20 in Dim
            ' Names(20) first; writing Names(21) without that throws IndexOutOfRangeException at
            ' run time.
            Names(20) = OpeningHeightDimensionName
            Return Names
        End Get
    End Property
    ''' <summary>
    ''' Dim Names(19) gives 20 slots, 0 to 19, again rebuilt on every read. The list holds the
    ''' overall frame names, then the roof pitch names, then the tip-to-tip names. Other overall
    ''' constants, such as the pitch offset, angle of deflection, projection and opening sizes, are
    ''' not in it, so code iterating this array never sees them.
    ''' </summary>
    Public Shared ReadOnly Property StandardWindowsetDimensionNames() As String()
        Get
            Dim Names(19) As String
            Names(0) = OverallFrameWidthDimensionName
            Names(1) = OverallFrameHeightDimensionName
            Names(2) = OverallFrameShortSideDimensionName
            Names(3) = OverallFrameHeadLengthDimensionName
            Names(4) = OverallFrameRadiusDimensionName
            Names(5) = OverallFrameMinorRadiusDimensionName
            Names(6) = OverallFrameMajorRadiusDimensionName
            Names(7) = RoofPitchEntryDimensionName
            Names(8) = RoofPitchRiseDimensionName
            Names(9) = RoofPitchRunDimensionName
            ' Slot 10 holds the measurement type name, not a size. It sits between the roof pitch
            ' entries and the tip-to-tip position and size entries, so positional consumers must
            ' skip or handle it separately.
            Names(10) = TipToTipMeasurementTypeDimensionName
            Names(11) = TipToTipStartXDimensionName
            Names(12) = TipToTipStartYDimensionName
            Names(13) = TipToTipWidthDimensionName
            Names(14) = TipToTipHeightDimensionName
            Names(15) = TipToTipShortSideDimensionName
            Names(16) = TipToTipHeadLengthDimensionName
            Names(17) = TipToTipRadiusDimensionName
            Names(18) = TipToTipMinorRadiusDimensionName
            Names(19) = TipToTipMajorRadiusDimensionName
            Return Names
        End Get
    End Property
#End Region

#Region "Minimum/Maximum Dimension Constants"

#Region "Overall Dimension Constants"

    ''' <summary>
    ''' The overall names are the frame names with "Overall " in front; for example "Overall Frame
    ''' Width" matches "Frame Width". Only the first seven appear in
    ''' StandardWindowsetDimensionNames.
    ''' </summary>
    Public Const OverallFrameWidthDimensionName As String = "Overall Frame Width"
    Public Const OverallFrameHeightDimensionName As String = "Overall Frame Height"
    Public Const OverallFrameShortSideDimensionName As String = "Overall Frame Short Side"
    Public Const OverallFrameHeadLengthDimensionName As String = "Overall Frame Head Length"
    Public Const OverallFrameRadiusDimensionName As String = "Overall Frame Radius"
    Public Const OverallFrameMinorRadiusDimensionName As String = "Overall Frame Minor Radius"
    Public Const OverallFrameMajorRadiusDimensionName As String = "Overall Frame Major Radius"
    ''' <summary>
    ''' Roof pitch is kept as three names: entry, rise and run. All three are in the windowset list,
    ''' at slots 7, 8 and 9.
    ''' </summary>
    Public Const RoofPitchEntryDimensionName As String = "Roof Pitch Entry"
    Public Const RoofPitchRiseDimensionName As String = "Roof Pitch Rise"
    Public Const RoofPitchRunDimensionName As String = "Roof Pitch Run"
    Public Const OverallFramePitchOffsetDimensionName As String = "Overall Frame Pitch Offset"
    Public Const AngleOfDeflectionDimensionName As String = "Angle Of Deflection"
    Public Const ProjectionDimensionName As String = "Projection"
    Public Const OverallOpeningWidthDimensionName As String = "Overall Opening Width"
    Public Const OverallOpeningHeightDimensionName As String = "Overall Opening Height"

#End Region

#Region "Tip To Tip Dimension Constants"

    ''' <summary>
    ''' Garden window names belong to this region but are not in either standard dimension list.
    ''' </summary>
    Public Const GardenWindowSlopeDimensionName As String = "Garden Window Slope"
    Public Const GardenWindowFlankerWidthDimensionName As String = "Garden Window Flanker Width"

    ''' <summary>
    ''' All three tip-to-tip availability flags are False.
    ''' </summary>
    Public Const TipToTipWindowGroupMeasurementsAvailable As Boolean = False
    Public Const TipToTipMeasurementsAvailable As Boolean = False
    Public Const TipToTipTrueGeometricOffsets As Boolean = False

    ''' <summary>
    ''' Apart from the base "TipToTip", each identifier string has the same text as a measurement
    ''' name further down; for example "Rough Opening" appears in both sets. The measurement set
    ''' also has "Frame Size", which has no identifier counterpart. A string match alone therefore
    ''' cannot tell which of the two constants a value came from.
    ''' </summary>
    Public Const TipToTipBaseIdentifierString As String = "TipToTip"

    Public Const TipToTipRoughOpeningIdentifierString As String = "Rough Opening"

    Public Const TipToTipBrickmouldIdentifierString As String = "Brickmould"

    Public Const TipToTipMasonryIdentifierString As String = "Masonry"

    Public Const TipToTipInsideJambIdentifierString As String = "Inside Jamb"

    Public Const TipToTipGlassIdentifierString As String = "Glass"

    Public Const TipToTipCustom1IdentifierString As String = "Custom1"

    Public Const TipToTipCustom2IdentifierString As String = "Custom2"

    ''' <summary>
    ''' Each tip-to-tip dimension name is "TipToTip " plus a size word. All nine names, and the
    ''' measurement type name, appear in StandardWindowsetDimensionNames at slots 10 to 19. Lookups
    ''' by these names have to use each string exactly as spelled here.
    ''' </summary>
    Public Const TipToTipStartXDimensionName As String = "TipToTip StartX"
    Public Const TipToTipStartYDimensionName As String = "TipToTip StartY"
    Public Const TipToTipWidthDimensionName As String = "TipToTip Width"
    Public Const TipToTipHeightDimensionName As String = "TipToTip Height"
    Public Const TipToTipShortSideDimensionName As String = "TipToTip Short Side"
    Public Const TipToTipHeadLengthDimensionName As String = "TipToTip Head Lenght"
    Public Const TipToTipRadiusDimensionName As String = "TipToTip Radius"
    Public Const TipToTipMinorRadiusDimensionName As String = "TipToTip Minor Radius"
    Public Const TipToTipMajorRadiusDimensionName As String = "TipToTip Major Radius"

    Public Const TipToTipMeasurementTypeDimensionName As String = "TipToTip Measurement Type"

    ''' <summary>
    ''' These eight strings are the choices for a tip-to-tip measurement type. Their values repeat
    ''' the identifier strings above, except for "Frame Size".
    ''' </summary>
    Public Const TipToTipFrameSizeMeasurementName As String = "Frame Size"
    Public Const TipToTipRoughOpeningMeasurementName As String = "Rough Opening"
    Public Const TipToTipBrickmouldMeasurementName As String = "Brickmould"
    Public Const TipToTipMasonryMeasurementName As String = "Masonry"
    Public Const TipToTipInsideJambMeasurementName As String = "Inside Jamb"
    Public Const TipToTipGlassMeasurementName As String = "Glass"
    Public Const TipToTipCustom1MeasurementName As String = "Custom1"
    Public Const TipToTipCustom2MeasurementName As String = "Custom2"

#End Region

#Region "Frame Size Dimension Constants"

    ''' <summary>
    ''' The call sizes are separate names from the frame sizes. SyncFrameSizeToCallSize, which is
    ''' True, covers the link between them.
    ''' </summary>
    Public Const CallWidthDimensionName As String = "Call Width"
    Public Const CallHeightDimensionName As String = "Call Height"

    ''' <summary>
    ''' Slots 0 and 1 of StandardWindowDimensionNames reference these two constants directly, so
    ''' editing their text changes those slots too.
    ''' </summary>
    Public Const FrameWidthDimensionName As String = "Frame Width"
    Public Const FrameHeightDimensionName As String = "Frame Height"
    Public Const SlabWidthDimensionName As String = "Slab Width"
    Public Const SlabHeightDimensionName As String = "Slab Height"
    Public Const OpeningWidthDimensionName As String = "Opening Width"
    Public Const OpeningHeightDimensionName As String = "Opening Height"
    Public Const FrameShortSideDimensionName As String = "Frame Short Side"
    Public Const FrameHeadLengthDimensionName As String = "Frame Head Length"
    Public Const FramePitchOffsetDimensionName As String = "Frame Pitch Offset"
    Public Const FramePitchedHeadLengthDimensionName As String = "Frame Pitched Head Length"
    Public Const FramePitchAngleDimensionName As String = "Frame Pitch Angle"
    Public Const FrameMinorAngleDimensionName As String = "Frame Minor Angle"
    Public Const FrameMajorAngleDimensionName As String = "Frame Major Angle"
    Public Const FrameRadiusDimensionName As String = "Frame Radius"
    Public Const FrameMinorRadiusDimensionName As String = "Frame Minor Radius"
    Public Const FrameMajorRadiusDimensionName As String = "Frame Major Radius"
    ''' <summary>
    ''' The axis names include a hyphen, "Frame X-Axis" and "Frame Y-Axis", so they must be matched
    ''' with it.
    ''' </summary>
    Public Const FrameXAxisDimensionName As String = "Frame X-Axis"
    Public Const FrameYAxisDimensionName As String = "Frame Y-Axis"
    ''' <summary>
    ''' The constant name uses an abbreviation, but the value spells the words out.
    ''' </summary>
    Public Const FrameRPODimensionName As String = "Frame Radius Point Offset"
    Public Const SashSplitDimensionName As String = "Sash Split"
    Public Const CustomSashSplitDimensionName As String = "Custom Sash Split"

    ''' <summary>
    ''' The glass sizes are not in StandardWindowDimensionNames.
    ''' </summary>
    Public Const GlassWidthDimensionName As String = "Glass Width"
    Public Const GlassHeightDimensionName As String = "Glass Height"

    ''' <summary>
    ''' These two hold the same strings as SlabWidthDimensionName and SlabHeightDimensionName and as
    ''' the literals in slots 2 and 3. A value of "Slab Width" cannot show which of them produced
    ''' it.
    ''' </summary>
    Public Const SUSlabWidthDimensionName As String = "Slab Width"
    Public Const SuSlabHeightDimensionName As String = "Slab Height"

    '@BEGIN_ADD_TO_CONSTANTS_JS
    Public Const WallRowCountDimensionName As String = "Number of Rows"
    ''' <summary>
    ''' The marker comments bracket only the two wall count names. The layout questions that follow
    ''' sit outside them, except the garden window transom count, which has its own marker pair.
    ''' </summary>
    Public Const WallPanelCountDimensionName As String = "Number of Panels"
    '@STOP

    Public Const LayoutQuestions_NumberWideName As String = "Number Wide"
    ''' <summary>
    ''' The pair follows the standard-plus-custom form used elsewhere: "Number Wide" and "Custom
    ''' Number Wide".
    ''' </summary>
    Public Const LayoutQuestions_CustomNumberWideName As String = "Custom Number Wide"

    '@BEGIN_ADD_TO_CONSTANTS_JS
    Public Const LayoutQuestions_GardenWindowTransomCount As String = "Garden Window Transom Count"
    '@STOP

#End Region

#End Region

#Region " UnitType"

    ''' <summary>
    ''' The group and the question share the text "Unit Type". So do RatingQuestionGroupName and
    ''' NFRC_Calculated_QuestionGroupName, so a comparison on the text cannot tell which of these
    ''' constants it came from.
    ''' </summary>
    Public Const UnitTypeQuestionGroupName As String = "Unit Type"
    Public Const UnitTypeQuestionName As String = "Unit Type"

#End Region

#Region " Operation / Venting"

    ''' <summary>
    ''' The value contains a slash with a space on each side, and those are part of the name.
    ''' </summary>
    Public Const OperationQuestionName As String = "Operation / Venting"

#End Region

#Region " Replacement Part Location"

    ''' <summary>
    ''' A single question name, matched on its full text.
    ''' </summary>
    Public Const ReplacementPartLocationQuestionName As String = "Replacement Part Location"

#End Region

#Region "Tempered Quesion"
    ''' <summary>
    ''' The answers are "Yes" and "No". "No" is also the value of RatingTypeNoneAnswerName.
    ''' </summary>
    Public Const GlassTemperedQuestionName As String = "Tempered"
    Public Const GlassTemperedYesAnswerName As String = "Yes"
    Public Const GlassTemperedNoAnswerName As String = "No"
#End Region

#Region "Intermediate Rail Questions"

    ''' <summary>
    ''' Rails and stiles each come as a pair: a standard count question and a custom count question
    ''' whose name adds "Custom " in front.
    ''' </summary>
    Public Const IntermediateRailsQuestionName As String = "Number of Intermediate Rails"
    Public Const CustomIntermediateRailsQuestionName As String = "Custom Number of Intermediate Rails"

    Public Const IntermediateStilesQuestionName As String = "Number of Intermediate Stiles"
    Public Const CustomIntermediateStilesQuestionName As String = "Custom Number of Intermediate Stiles"

    ''' <summary>
    ''' The glass answer is "Glass", the same text as GlassLayerName, GlassSubUnitName and the
    ''' tip-to-tip glass strings.
    ''' </summary>
    Public Const SRPanelTypeQuestionName As String = "Panel Type"
    Public Const SRGlassPanelTypeAnswerName As String = "Glass"

    ''' <summary>
    ''' Continuous rails also come as a standard and custom pair, following the same "Custom "
    ''' prefix rule.
    ''' </summary>
    Public Const ContinuousIntermediateRailsQuestionName As String = "Continuous Rail Count"
    Public Const CustomContinuousIntermediateRailsQuestionName As String = "Custom Continuous Rail Count"


    ''' <summary>
    ''' The rail shape question has head and sill forms, which insert "Head " or "Sill " before
    ''' "Rail Shape".
    ''' </summary>
    Public Const SRRailShapeQuestionName As String = "Rail Shape"
    Public Const SRHeadRailShapeQuestionName As String = "Head Rail Shape"
    Public Const SRSillRailShapeQuestionName As String = "Sill Rail Shape"

    ''' <summary>
    ''' Configuration questions for stile-and-rail panels, each matched by its full text.
    ''' </summary>
    Public Const SRRailConfigTypeQuestionName As String = "Rail Configuration Type"

    Public Const SRPanelConfigurationQuestionName As String = "Panel Configuration"
    Public Const SRStickingOptionQuestionName As String = "Sticking Option"

    Public Const SRSubPanelTypeQuestionName As String = "Sub Panel Type"

    ''' <summary>
    ''' The radius comes as an entry question and a value question; their texts differ only by "
    ''' Entry".
    ''' </summary>
    Public Const SRConfigRadiusEntryQuestionName As String = "Configuration Radius Entry"

    Public Const SRConfigRadiusQuestionName As String = "Configuration Radius"

    ''' <summary>
    ''' The rail face also comes as a standard and custom pair.
    ''' </summary>
    Public Const SRConfigRailFaceQuestionName As String = "Configuration Rail Face"

    Public Const SRConfigCustomRailFaceQuestionName As String = "Configuration Custom Rail Face"

    ''' <summary>
    ''' These four strings are the panel configuration answers. The digits in "3 Bottom 2 Top" are
    ''' part of the text.
    ''' </summary>
    Public Const SRPanelConfigCrossBuckAnswerName As String = "Cross Buck"
    Public Const SRPanelConfigCircleInsetAnswerName As String = "Circle Inset"
    Public Const SRPanelConfig3Bottom2TopAnswerName As String = "3 Bottom 2 Top"
    Public Const SRPanelConfigClippedCornersAnswerName As String = "Clipped Corners"

#End Region

#Region " Rating Questions "

    ''' <summary>
    ''' The rating questions come in two sets of three: overall, positive and negative. Each
    ''' calculated name is its entered name with "Calculated " in front; for example "Positive DP
    ''' Rating" becomes "Calculated Positive DP Rating".
    ''' </summary>
    Public Const RatingRequiredQuestionName As String = "Rating Required"

    Public Const OverallRatingQuestionName As String = "Overall Rating"
    Public Const PositiveRatingQuestionName As String = "Positive DP Rating"
    Public Const NegativeRatingQuestionName As String = "Negative DP Rating"

    Public Const CalculatedOverallRatingQuestionName As String = "Calculated Overall Rating"
    Public Const CalculatedPositiveRatingQuestionName As String = "Calculated Positive DP Rating"
    Public Const CalculatedNegativeRatingQuestionName As String = "Calculated Negative DP Rating"

    ''' <summary>
    ''' The rule ID question uses the text "DP Rule ID".
    ''' </summary>
    Public Const RatingClassIDQuestionName As String = "DP Rule ID"

    ''' <summary>
    ''' Selects Limitations, which is 0, from RatingValidationTypes. QAFiltering, which is 5, is the
    ''' only other value.
    ''' </summary>
    Public Const RatingValidationType As RatingValidationTypes = RatingValidationTypes.Limitations

    ''' <summary>
    ''' The "none" answer for rating type is "No".
    ''' </summary>
    Public Const RatingTypeQuestionName As String = "Rating Type"
    Public Const RatingDescriptionTextQuestionName As String = "Description Text"
    Public Const RatingTypeNoneAnswerName As String = "No"

    ''' <summary>
    ''' The stop-type switch is False.
    ''' </summary>
    Public Const RatingSetStopTypes As Boolean = False

    ''' <summary>
    ''' The rating questions are placed in the same "Unit Type" group as the unit type question.
    ''' </summary>
    Public Const RatingQuestionGroupName As String = "Unit Type"

    'Wrap up the standard UnitRating + Relaxation functionality, exposing this
    'as an available option.
    Public Const UseStandardUnitRatingFunctionality As Boolean = False

#End Region

#Region " Room Questions "
    ''' <summary>
    ''' The room questions are "Number of Walls", "Configuration" and "Series".
    ''' </summary>
    Public Const RoomNumberOfWallsQuestionName As String = "Number of Walls"
    Public Const RoomConfigurationQuestionName As String = "Configuration"
    Public Const RoomSeriesQuestionName As String = "Series"
#End Region

#Region "Operations"
    'DO NOT MODIFY THE NAME OF THOSE CONSTANTS

    '1 casement
    Public Const OperationValue_CasementLeft As String = "Left"
    ''' <summary>
    ''' "Left" and "Right" are reused by several families: casement, single sliding door, single
    ''' swinging door, tilt-and-turn window and single tilt-and-turn door. A value of "Left" only
    ''' identifies the operation once the unit type is known.
    ''' </summary>
    Public Const OperationValue_CasementRight As String = "Right"

    '1 awning
    Public Const OperationValue_Awning As String = "Awning"

    '1 hopper

    Public Const OperationValue_Hopper As String = "Hopper"

    '8 single hung 1 double hung

    Public Const OperationValue_SingleHungOperation As String = "Single Hung"
    ''' <summary>
    ''' The hung operations use the full words "Single Hung" and "Double Hung", not letter codes.
    ''' </summary>
    Public Const OperationValue_DoubleHungOperation As String = "Double Hung"

    '9 single slidder
    Public Const OperationValue_SingleSliderXOOperation As String = "XO"
    ''' <summary>
    ''' "XO" and "OX" are also the values of the double sliding door constants, so the slider and
    ''' sliding-door families cannot be told apart from these strings alone.
    ''' </summary>
    Public Const OperationValue_SingleSliderOXOperation As String = "OX"


    ''' <summary>
    ''' The double slider uses "XX", with no hyphens, like all the slider codes.
    ''' </summary>
    Public Const OperationValue_DoubleSliderOperation As String = "XX"


    ''' <summary>
    ''' The triple slider values equal the triple sliding door values exactly, including the two
    ''' "OXO Left" and "OXO Right" forms that add a side word after a space.
    ''' </summary>
    Public Const OperationValue_TripleSliderXOXOperation As String = "XOX"
    Public Const OperationValue_TripleSliderOXOLeftOperation As String = "OXO Left" 'CSS
    Public Const OperationValue_TripleSliderOXORightOperation As String = "OXO Right" 'CSS
    Public Const OperationValue_TripleSliderXOOOperation As String = "XOO"
    Public Const OperationValue_TripleSliderOOXOperation As String = "OOX"

    ''' <summary>
    ''' The quad slider values equal the quad sliding door values.
    ''' </summary>
    Public Const OperationValue_QuadSliderXOOXOperation As String = "XOOX"
    Public Const OperationValue_QuadSliderOXXOOperation As String = "OXXO"

    '1 sliding door
    Public Const OperationValue_SingleSlidingDoorLeftOperation As String = "Left"
    Public Const OperationValue_SingleSlidingDoorRightOperation As String = "Right"
    '2 doubles sliding door
    Public Const OperationValue_DoubleSlidingDoorXOOperation As String = "XO" 'CSS
    Public Const OperationValue_DoubleSlidingDoorOXOperation As String = "OX" 'CSS

    '3 triples sliding door
    Public Const OperationValue_TripleSlidingDoorXOXOperation As String = "XOX"
    Public Const OperationValue_TripleSlidingDoorOXOLeftOperation As String = "OXO Left" 'CSS
    Public Const OperationValue_TripleSlidingDoorOXORightOperation As String = "OXO Right" 'CSS
    Public Const OperationValue_TripleSlidingDoorXOOOperation As String = "XOO"
    Public Const OperationValue_TripleSlidingDoorOOXOperation As String = "OOX"

    '4 quadruple sliding door
    Public Const OperationValue_QuadSlidingDoorXOOXOperation As String = "XOOX"
    Public Const OperationValue_QuadSlidingDoorOXXOOperation As String = "OXXO"

    '5 single sw ing door
    Public Const OperationValue_SingleSwingingDoorLeftOperation As String = "Left"
    Public Const OperationValue_SingleSwingingDoorRightOperation As String = "Right"

    'to swinging door
    Public Const OperationValue_DoubleSwingingDoorXL_O As String = "XL-O" 'CSS
    ''' <summary>
    ''' The swinging door codes join one token per panel with hyphens, and each token is O, XL or
    ''' XR. The eight two-panel codes are every such pair except O-O. Three families (entry, French
    ''' casement and tilt-and-turn) reuse the same eight strings.
    ''' </summary>
    Public Const OperationValue_DoubleSwingingDoorO_XL As String = "O-XL" 'CSS
    Public Const OperationValue_DoubleSwingingDoorXR_O As String = "XR-O" 'CSS
    Public Const OperationValue_DoubleSwingingDoorO_XR As String = "O-XR" 'CSS

    Public Const OperationValue_DoubleSwingingDoorXL_XL As String = "XL-XL"
    Public Const OperationValue_DoubleSwingingDoorXR_XR As String = "XR-XR"

    Public Const OperationValue_DoubleSwingingDoorXL_XR As String = "XL-XR"
    Public Const OperationValue_DoubleSwingingDoorXR_XL As String = "XR-XL"

    'triple swinging door
    Public Const OperationValue_TripleSwingingDoorXL_O_O As String = "XL-O-O"
    ''' <summary>
    ''' The triple set has 26 codes: 3 × 3 × 3 = 27 arrangements of O, XL and XR, less O-O-O. A
    ''' case-by-case check shows every other arrangement is here. They are grouped by the number of
    ''' non-O panels and then by mixing XL with XR.
    ''' </summary>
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
    Public Const OperationValue_TripleSwingingDoorXR_XL_XL As String = "XR-XL-XL"
    Public Const OperationValue_TripleSwingingDoorXR_XR_XL As String = "XR-XR-XL"
    Public Const OperationValue_TripleSwingingDoorXR_XL_XR As String = "XR-XL-XR"
    Public Const OperationValue_TripleSwingingDoorXL_XR_XL As String = "XL-XR-XL"

    'quad swingingdoor
    Public Const OperationValue_QuadSwingingDoorXL_O_O_O As String = "XL-O-O-O"
    ''' <summary>
    ''' Each quad code has four hyphen-joined tokens, grouped the same way as the triple set: single
    ''' XL, paired XL, triple and all XL, the matching XR groups, then mixes of XL and XR.
    ''' </summary>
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

    ' French Doors
    Public Const OperationValue_SingleEntryDoorLeftOperation As String = "XL"
    ''' <summary>
    ''' The single entry door uses "XL" and "XR", whereas the single swinging and sliding doors use
    ''' "Left" and "Right".
    ''' </summary>
    Public Const OperationValue_SingleEntryDoorRightOperation As String = "XR"

    'to Entry door
    Public Const OperationValue_DoubleEntryDoorXL_O As String = "XL-O" 'CSS
    ''' <summary>
    ''' The double entry codes repeat the double swinging door strings one for one.
    ''' </summary>
    Public Const OperationValue_DoubleEntryDoorO_XL As String = "O-XL" 'CSS
    Public Const OperationValue_DoubleEntryDoorXR_O As String = "XR-O" 'CSS
    Public Const OperationValue_DoubleEntryDoorO_XR As String = "O-XR" 'CSS

    Public Const OperationValue_DoubleEntryDoorXL_XL As String = "XL-XL"
    Public Const OperationValue_DoubleEntryDoorXR_XR As String = "XR-XR"

    Public Const OperationValue_DoubleEntryDoorXL_XR As String = "XL-XR"
    Public Const OperationValue_DoubleEntryDoorXR_XL As String = "XR-XL"

    'triple Entry door
    Public Const OperationValue_TripleEntryDoorXL_O_O As String = "XL-O-O"
    ''' <summary>
    ''' The triple entry codes repeat the triple swinging door strings, all 26.
    ''' </summary>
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
    Public Const OperationValue_TripleEntryDoorXR_XL_XL As String = "XR-XL-XL"
    Public Const OperationValue_TripleEntryDoorXR_XR_XL As String = "XR-XR-XL"
    Public Const OperationValue_TripleEntryDoorXR_XL_XR As String = "XR-XL-XR"
    Public Const OperationValue_TripleEntryDoorXL_XR_XL As String = "XL-XR-XL"

    'quad Entrydoor
    Public Const OperationValue_QuadEntryDoorXL_O_O_O As String = "XL-O-O-O"
    ''' <summary>
    ''' The quad entry codes repeat the quad swinging door strings in the same order and grouping.
    ''' </summary>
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
    '****French casement door :2 french casements doors 
    Public Const OperationValue_FrenchCasementXL_O As String = "XL-O"
    ''' <summary>
    ''' The French casement codes are the same eight strings as the double swinging, double entry
    ''' and double tilt-and-turn codes.
    ''' </summary>
    Public Const OperationValue_FrenchCasementO_XL As String = "O-XL"
    Public Const OperationValue_FrenchCasementXR_O As String = "XR-O"
    Public Const OperationValue_FrenchCasementO_XR As String = "O-XR"

    Public Const OperationValue_FrenchCasementXL_XL As String = "XL-XL"
    Public Const OperationValue_FrenchCasementXR_XR As String = "XR-XR"

    Public Const OperationValue_FrenchCasementXL_XR As String = "XL-XR"
    Public Const OperationValue_FrenchCasementXR_XL As String = "XR-XL"

    '************ TILT AND TURN ******************* 

    '1 TILT AND TURN WINDOW
    Public Const OperationValue_TiltTurnLeft As String = "Left"
    ''' <summary>
    ''' The tilt-and-turn window uses "Left" and "Right", like the single casement.
    ''' </summary>
    Public Const OperationValue_TiltTurnRight As String = "Right"
    '********************TILT AND TURN DOORS******************
    '1. 1 TILT AND TURN door
    Public Const OperationValue_TiltTurnSingleDoorLeftOperation As String = "Left"
    ''' <summary>
    ''' The single tilt-and-turn door also uses "Left" and "Right".
    ''' </summary>
    Public Const OperationValue_TiltTurnSingleDoorRightOperation As String = "Right"

    '2. 2 doubles TILT AND TURN DOOR
    Public Const OperationValue_TiltTurnDoubleDoorXL_O As String = "XL-O" 'CSS
    ''' <summary>
    ''' The double tilt-and-turn codes repeat the other double door families' eight strings.
    ''' </summary>
    Public Const OperationValue_TiltTurnDoubleDoorO_XL As String = "O-XL" 'CSS
    Public Const OperationValue_TiltTurnDoubleDoorXR_O As String = "XR-O" 'CSS
    Public Const OperationValue_TiltTurnDoubleDoorO_XR As String = "O-XR" 'CSS

    Public Const OperationValue_TiltTurnDoubleDoorXL_XL As String = "XL-XL"
    Public Const OperationValue_TiltTurnDoubleDoorXR_XR As String = "XR-XR"

    Public Const OperationValue_TiltTurnDoubleDoorXL_XR As String = "XL-XR"
    Public Const OperationValue_TiltTurnDoubleDoorXR_XL As String = "XR-XL"

    'triple TILT AND TURN DOOR
    Public Const OperationValue_TiltTurnTripleDoorXL_O_O As String = "XL-O-O"
    ''' <summary>
    ''' The triple tilt-and-turn codes are the same 26 strings as the triple swinging and entry
    ''' doors.
    ''' </summary>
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
    Public Const OperationValue_TiltTurnTripleDoorXR_XL_XL As String = "XR-XL-XL"
    Public Const OperationValue_TiltTurnTripleDoorXR_XR_XL As String = "XR-XR-XL"
    Public Const OperationValue_TiltTurnTripleDoorXR_XL_XR As String = "XR-XL-XR"
    Public Const OperationValue_TiltTurnTripleDoorXL_XR_XL As String = "XL-XR-XL"

    'quad TILT AND TURN DOOR
    Public Const OperationValue_TiltTurnQuadDoorXL_O_O_O As String = "XL-O-O-O"
    ''' <summary>
    ''' The quad tilt-and-turn codes follow the quad swinging door list entry for entry.
    ''' </summary>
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
    'operatrion for garden door 
    Public Const OperationValue_GardenDoorXL_O As String = "XL_O"
    ''' <summary>
    ''' The four one-operating-panel garden door codes join tokens with an underscore ("XL_O"),
    ''' while every other family's codes use a hyphen. A garden door "XL_O" therefore never equals a
    ''' swinging door "XL-O".
    ''' </summary>
    Public Const OperationValue_GardenDoorXR_O As String = "XR_O"
    Public Const OperationValue_GardenDoorO_XL As String = "O_XL"
    Public Const OperationValue_GardenDoorO_XR As String = "O_XR"

    ''' <summary>
    ''' The garden door codes where both panels operate use the hyphen, like the other families.
    ''' </summary>
    Public Const OperationValue_GardenDoorXL_XL As String = "XL-XL"
    Public Const OperationValue_GardenDoorXR_XR As String = "XR-XR"

    Public Const OperationValue_GardenDoorXL_XR As String = "XL-XR"
    Public Const OperationValue_GardenDoorXR_XL As String = "XR-XL"


#End Region

#Region " NFRC - Calculated Engineering Values "

    ''' <summary>
    ''' The calculated NFRC values are disabled by this False switch. Their questions would sit in
    ''' the "Unit Type" group.
    ''' </summary>
    Public Const NFRC_Calculated_Enabled As Boolean = False
    Public Const NFRC_Calculated_QuestionGroupName As String = "Unit Type"

    Public Const NFRC_UFactor_Calculated_QuestionName As String = "U-Factor"
    ''' <summary>
    ''' Apart from "U-Factor", these question names are short letter codes, and they are matched as
    ''' the exact strings shown.
    ''' </summary>
    Public Const NFRC_CondensationResistance_Calculated_QuestionName As String = "CR"
    Public Const NFRC_SolarHeatGainCoefficient_Calculated_QuestionName As String = "SHGC"
    Public Const NFRC_VisibleTransmittance_Calculated_QuestionName As String = "VT"
    Public Const NFRC_AirLeakage_Calculated_QuestionName As String = "AL"

    Public Const PerfRatings_UValue_NotRated As String = "UValue-NotRated"
    ''' <summary>
    ''' The "2" forms hold the same strings as their first forms: "UValue-NotRated", "SHGC-NotRated"
    ''' and "VLT-NotRated". A stored value cannot show which of the pair produced it.
    ''' </summary>
    Public Const PerfRatings_UValue2_NotRated As String = "UValue-NotRated"
    Public Const PerfRatings_SolarHeatGain_NotRated As String = "SHGC-NotRated"
    Public Const PerfRatings_SolarHeatGain2_NotRated As String = "SHGC-NotRated"
    Public Const PerfRatings_VisibleLightTransmittence_NotRated As String = "VLT-NotRated"
    Public Const PerfRatings_VisibleLightTransmittence2_NotRated As String = "VLT-NotRated"

    ''' <summary>
    ''' The design pressure not-rated marker follows the same "-NotRated" suffix pattern.
    ''' </summary>
    Public Const PerfRatings_DesignPressure_NotRated As String = "DP-NotRated"

#End Region

#Region " Description "
    ''' <summary>
    ''' The three description table IDs are strings holding consecutive numbers, "500", "501" and
    ''' "502". Numeric use needs a conversion such as CInt.
    ''' </summary>
    Public Const Description_AttrTableID_OverallSettings As String = "500"
    Public Const Description_AttrTableID_GroupSettings As String = "501"
    Public Const Description_AttrTableID_OptionSettings As String = "502"
#End Region

#Region " Limitation Constants "

#Region " Legacy Limitations "

    ''' <summary>
    ''' The limitation names come as Min/Max pairs, each formed by putting "Min " or "Max " before
    ''' the measured quantity.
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
    ''' <summary>
    ''' For the minor and major radius, the value puts "Minor" or "Major" before "Frame" ("Min Minor
    ''' Frame Radius"), unlike the constant names.
    ''' </summary>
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
    ''' <summary>
    ''' United inch limits exist for both frame and glass, in Min/Max pairs.
    ''' </summary>
    Public Const MinFrameUnitedInchLimitationName As String = "Min Frame United Inch"
    Public Const MaxFrameUnitedInchLimitationName As String = "Max Frame United Inch"


    Public Const MinGlassWidthLimitationName As String = "Min Glass Width"
    Public Const MaxGlassWidthLimitationName As String = "Max Glass Width"
    Public Const MinGlassHeightLimitationName As String = "Min Glass Height"
    Public Const MaxGlassHeightLimitationName As String = "Max Glass Height"
    Public Const MinGlassAreaLimitationName As String = "Min Glass Area"
    Public Const MaxGlassAreaLimitationName As String = "Max Glass Area"
    Public Const MinGlassUnitedInchLimitationName As String = "Min Glass United Inch"
    Public Const MaxGlassUnitedInchLimitationName As String = "Max Glass United Inch"

    ''' <summary>
    ''' The overall united inch and area names exist only as maximums, with no minimum counterpart.
    ''' The area name includes "(sq ft)" in its text.
    ''' </summary>
    Public Const MaxOverallUILimitationName As String = "Max Overall United Inch"
    Public Const MaxOverallSqFtAreaLimitationName As String = "Max Overall Area (sq ft)"

    ''' <summary>
    ''' These two names lack the LimitationName suffix but hold limitation name strings like the
    ''' others.
    ''' </summary>
    Public Const MinFramePitchAngle As String = "Min Frame Pitch Angle"
    Public Const MaxFramePitchAngle As String = "Max Frame Pitch Angle"


#End Region

#End Region

#Region " Base Window ID constant "
    ''' <summary>
    ''' The base window ID is 1, the same number as PKLib_NonCS_ConstantsLibraryID. The two are
    ''' separate constants.
    ''' </summary>
    Public Const BaseWindowID As Integer = 1
#End Region

#Region " MaxNumberOfSashes Constants "

    ''' <summary>
    ''' The minimum window counts are 3 for bay, 4 for bow, 2 for a single sidelite, 3 for a double
    ''' sidelite and 4 for a garden window.
    ''' </summary>
    Public Const MinNumberWide_BayConfiguration As Integer = 3
    Public Const MinNumberWide_BowConfiguration As Integer = 4

    Public Const MinNumberWide_SingleSideliteConfiguration As Integer = 2
    Public Const MinNumberWide_DoubleSideliteConfiguration As Integer = 3
    Public Const MinNumberWide_GardenWindowConfiguration As Integer = 4

    ''' <summary>
    ''' False, so callers that test it do not skip filling windows on a wrapping question change.
    ''' </summary>
    Public Const SkipFillWindowsInWrappingQuestionChange As Boolean = False

#End Region

#Region " Breakout Constants "

    ''' <summary>
    ''' SubUnitBreakoutsEnabled is False, while BreakoutStileRailDoorSubUnits is True. How the two
    ''' combine is decided by the code that reads them, not here.
    ''' </summary>
    Public Const SubUnitBreakoutsEnabled As Boolean = False

    ''' <summary>
    ''' The slab, sash and glass sub-units default to UnitType as their parent. The wood panel
    ''' defaults to RailSR. The rail, stile and stile-rail container default to StileSR.
    ''' </summary>
    Public Const DefaultSlabSubUnitParent As SubUnitTypes = SubUnitTypes.UnitType
    Public Const DefaultSashSubUnitParent As SubUnitTypes = SubUnitTypes.UnitType
    Public Const DefaultGlassSubUnitParent As SubUnitTypes = SubUnitTypes.UnitType
    Public Const DefaultWoodPanelSubUnitParent As SubUnitTypes = SubUnitTypes.RailSR
    Public Const DefaultRailSubUnitParent As SubUnitTypes = SubUnitTypes.StileSR
    Public Const DefaultStileSubUnitParent As SubUnitTypes = SubUnitTypes.StileSR
    Public Const DefaultStileRailContainerSubUnitParent As SubUnitTypes = SubUnitTypes.StileSR

    ''' <summary>
    ''' The glass, sash and slab breakouts are off. Of the breakout switches, only the stile-rail
    ''' door one is on.
    ''' </summary>
    Public Const BreakoutGlassSubUnits As Boolean = False
    Public Const BreakoutSashSubUnits As Boolean = False
    Public Const BreakoutSlabSubUnits As Boolean = False

    Public Const BreakoutStileRailDoorSubUnits As Boolean = True

    ' Glass
    Public Const GlassSubUnitName As String = "Glass"
    ''' <summary>
    ''' The glass sub-unit names use "Upper" and "Lower" where the glass layer names use "Top" and
    ''' "Bottom". TopGlassSubUnitName is "Upper Glass" but TopGlassLayerName is "Top Glass". The
    ''' left, center and right names match across the two.
    ''' </summary>
    Public Const TopGlassSubUnitName As String = "Upper Glass"
    Public Const BottomGlassSubUnitName As String = "Lower Glass"
    Public Const LeftGlassSubUnitName As String = "Left Glass"
    Public Const LeftCenterGlassSubUnitName As String = "Left Center Glass"
    Public Const CenterGlassSubUnitName As String = "Center Glass"
    Public Const RightCenterGlassSubUnitName As String = "Right Center Glass"
    Public Const RightGlassSubUnitName As String = "Right Glass"
    ''' <summary>
    ''' The corner and edge glass names put the vertical position first, as in "Bottom Left",
    ''' "Center Right" and "Top Right".
    ''' </summary>
    Public Const BottomLeftGlassSubUnitName As String = "Bottom Left Glass"
    Public Const BottomCenterGlassSubUnitName As String = "Bottom Center Glass"
    Public Const BottomRightGlassSubUnitName As String = "Bottom Right Glass"
    Public Const CenterLeftGlassSubUnitName As String = "Center Left Glass"
    Public Const CenterRightGlassSubUnitName As String = "Center Right Glass"
    Public Const TopLeftGlassSubUnitName As String = "Top Left Glass"
    Public Const TopRightGlassSubUnitName As String = "Top Right Glass"

    ''' <summary>
    ''' The slab names have only horizontal positions: left, center, right and the two center mixes.
    ''' </summary>
    Public Const SlabSubUnitName As String = "Slab"
    Public Const LeftSlabSubUnitName As String = "Left Slab"
    Public Const RightSlabSubUnitName As String = "Right Slab"
    Public Const CenterSlabSubUnitName As String = "Center Slab"
    Public Const LeftCenterSlabSubUnitName As String = "Left Center Slab"
    Public Const RightCenterSlabSubUnitName As String = "Right Center Slab"

    'SR
    Public Const TopRailSubUnitName As String = "Head Rail"
    ''' <summary>
    ''' The head and sill rails are named by their place in the door. The stiles use "Left" and
    ''' "Right".
    ''' </summary>
    Public Const BottomRailSubUnitName As String = "Sill Rail"
    Public Const LeftStileSubUnitName As String = "Left Stile"
    Public Const RightStileSubUnitName As String = "Right Stile"
    ''' <summary>
    ''' The "Opening", "Row" and "Column" names are for containers, not for parts.
    ''' </summary>
    Public Const OpeningSRContainerSubUnitName As String = "Opening"

    Public Const RowSRContainerSubUnitName As String = "Row"
    Public Const ColumnSRContainerSubUnitName As String = "Column"

    ''' <summary>
    ''' The intermediate rail and stile names match the words used in the intermediate rail and
    ''' stile question names.
    ''' </summary>
    Public Const IntermediateRailSubUnitName As String = "Intermediate Rail"

    Public Const IntermediateStileSubUnitName As String = "Intermediate Stile"

    ''' <summary>
    ''' The wood panel names follow the same position words as the glass sub-unit names, except that
    ''' "Top" and "Bottom" are used here where glass uses "Upper" and "Lower".
    ''' </summary>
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
    ''' There are four corner block names, one per corner, with the vertical position first.
    ''' </summary>
    Public Const TopLeftCornerBlockSubUnitName As String = "Top Left Corner Block"
    Public Const TopRightCornerBlockSubUnitName As String = "Top Right Corner Block"
    Public Const BottomLeftCornerBlockSubUnitName As String = "Bottom Left Corner Block"
    Public Const BottomRightCornerBlockSubUnitName As String = "Bottom Right Corner Block"

    ''' <summary>
    ''' The clipped-corner inside panel comes in wood and glass forms. These match the "Clipped
    ''' Corners" answer in the panel configuration question.
    ''' </summary>
    Public Const ClippedCornerConfigurationInsideWoodPanelSubUnitName As String = "Inside Wood Panel"
    Public Const ClippedCornerConfigurationInsideGlassPanelSubUnitName As String = "Inside Glass Panel"

#End Region

#Region " Library Constants that are not meant to be changed: Logging "


    ''' <summary>
    ''' The maximum log file size is 2,000,000 as an Integer, which is well inside the Integer
    ''' range. Comparing it with a Long file length widens it to Long without loss.
    ''' </summary>
    Public Const MaxLogFileSize As Integer = 2000000
    ''' <summary>
    ''' The error and warning markers wrap their word in double asterisks, so text searches for them
    ''' need to match the asterisks too.
    ''' </summary>
    Public Const ErrorIndicator As String = "**ERROR**"
    Public Const WarningIndicator As String = "**WARNING**"

    ''' <summary>
    ''' The master logging switch is False, while most of the detailed logging switches below are
    ''' True. Whether those detailed switches take effect without the master one depends on how the
    ''' readers test them.
    ''' </summary>
    Public Const EnableLogging As Boolean = False

    Public Const DetailedErrorLoggingEnabled As Boolean = True
    Public Const HelperRoutineLoggingEnabled As Boolean = True

    ''' <summary>
    ''' Drawing logging is on, and detailed drawing logging is off.
    ''' </summary>
    Public Const EnableDrawingLogging As Boolean = True
    Public Const EnableDetailedDrawingLogging As Boolean = False

    ''' <summary>
    ''' The bay/bow, bill of materials, ADP and stile-and-rail logging switches are all True.
    ''' </summary>
    Public Const BayBowCalculationLoggingEnabled As Boolean = True

    Public Const BillOfMaterialsLoggingEnabled As Boolean = True

    Public Const ADPLoggingEnabled As Boolean = True
    Public Const SnRLoggingEnabled As Boolean = True

#End Region

#Region " Cost Calculation "
    ''' <summary>
    ''' Cost calculation is switched off. The costing override question group is still named here,
    ''' so code reading the name compiles either way.
    ''' </summary>
    Public Const CalculateCost As Boolean = False

    Public Const CostingOverrideQuestionGroup As String = "Costing Override"

#End Region

End Class
