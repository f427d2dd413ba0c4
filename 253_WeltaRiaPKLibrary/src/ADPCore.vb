Imports WeltaRia.Common
Imports ZALDETIA.CommonLibrary
Imports DorroTo.RenderControl.Primes
Imports DorroTo.RenderControl.Drawing2D
Imports System.Drawing.Drawing2D
Imports System.Text
Imports WeltaRia.Data
Imports WeltaRia.PKLibrary.PkGeometry

''' <summary>
''' General Orientation for components being dimensioned by the Template
''' </summary>
''' <remarks></remarks>
Public Enum GeneralOrientations
    Horizontal
    Vertical
    NotSpecified
    ' Members the PK libraries name (appended).
    None = 5
End Enum
''' <summary>
''' Types of measurements vailable to be measured on a Dimension Template
''' </summary>
''' <remarks></remarks>
Public Enum ComponentMeasurementTypes
    Length
    Radius
    DynamicRadius
    VerticalDistance
    HorizontalDistance
    StartAngle
    EndAngle
    Rise
    Run
End Enum
''' <summary>
''' How to align the start and end points of a Dimendining template component
''' </summary>
''' <remarks></remarks>
Public Enum ComponentAlignmentOptions
    ''' <summary>
    ''' Explicit values pin each option to its number, so reordering the members leaves the
    ''' numbers alone, while editing a value changes what a stored or compared integer maps to.
    ''' </summary>
    ModifyStartEnd = 0
    Transition = 1
    ModifyStartEndVector = 2
End Enum
''' <summary>
''' Which point of a component should be considered the anchor for Angle Pair measurement
''' </summary>
''' <remarks></remarks>
Public Enum ComponentAnglePairAnchors
    Primary = 0
    Secondary = 1
End Enum
''' <summary>
''' How To pair two components
''' </summary>
''' <remarks></remarks>
Public Enum ComponentPairingDetailPairingMethods
    Standard = 0
    Mitered = 1
End Enum


''' <summary>
''' Used to define the point of a component being measured as potential anchor for that measurement
''' </summary>
''' <remarks></remarks>
Public Enum ComponentMeasurementAnchors
    StartPoint = 0
    EndPoint = 1
End Enum
Public Enum BayBowHeightOffsetTypes
    HeadOffset
    SeatOffset
    CustomOffset
    ' Members the PK libraries name (appended).
    HeadBoard = 8
    HeadBoardHeightOffset = 9
    SeatBoard = 10
    SeatBoardHeightOffset = 11
End Enum
''' <summary>
''' Used by defined Components to indicate to a measurement what Anchor Point to use in measuring it's value.
''' </summary>
''' <remarks></remarks>
Public Enum ComponentLocations
    NotSpecified
    LeftSide
    RightSide
    Head
    Sill
    LeftHead
    RightHead
    LeftSill
    RightSill
    ' Members the PK libraries name (appended).
    Bottom = 17
    BottomLeft = 18
    BottomRight = 19
    Horizontal = 20
    Top = 21
    TopLeft = 22
    TopRight = 23
End Enum
''' <summary>
''' Options for how to fill each cell in the grid
''' </summary>
''' <remarks></remarks>
Public Enum ADPCellFillOptions
    Absolute
    Flood
    Proportional
End Enum

''' <summary>
''' Options for how each row or column should be sized
''' </summary>
''' <remarks></remarks>
Public Enum ADPGridManagerColumnSizingMethods

    ''' <summary>
    ''' The Column or Row should have a given width or height. If this is set as the last item it should generate an error if it does not equal the remaining Width or Height of the grid
    ''' </summary>
    ''' <remarks></remarks>
    Absolute

    ''' <summary>
    ''' The Column or Row should be proportionally sized based on it's settings value compared to all other percentage settings after sizing has been accounted for.
    ''' </summary>
    ''' <remarks></remarks>
    Percentage

    ''' <summary>
    ''' The column or row has a fixed width or height as a percentage of the sizing available to the grid
    ''' </summary>
    ''' <remarks></remarks>
    FixedPercentage


    ''' <summary>
    ''' The Column or Row should fill all remaing available space in the grid. Only one column or row can be set to fill
    ''' </summary>
    ''' <remarks></remarks>
    Fill
End Enum

''' <summary>
''' Mirrors ADPGridManagerColumnSizingMethods member for member, so both number Absolute 0,
''' Percentage 1, FixedPercentage 2 and Fill 3. They are still separate types.
''' </summary>
Public Enum ADPGridManagerRowSizingMethods

    ''' <summary>
    ''' The Column or Row should have a given width or height. If this is set as the last item it should generate an error if it does not equal the remaining Width or Height of the grid
    ''' </summary>
    ''' <remarks></remarks>
    Absolute

    ''' <summary>
    ''' The Column or Row should be proportionally sized based on it's settings value compared to all other percentage settings after sizing has been accounted for.
    ''' </summary>
    ''' <remarks></remarks>
    Percentage

    ''' <summary>
    ''' The column or row has a fixed width or height as a percentage of the sizing available to the grid
    ''' </summary>
    ''' <remarks></remarks>
    FixedPercentage


    ''' <summary>
    ''' The Column or Row should fill all remaing available space in the grid. Only one column or row can be set to fill
    ''' </summary>
    ''' <remarks></remarks>
    Fill
End Enum
''' <summary>
''' The type Parametric ADP
''' </summary>
''' <remarks></remarks>
Public Enum AdvancedDrawingParametricTypes
    NotSpecified
    GeneralShape
    StandardFrame
    StandardSash
    StandardSlab
    StandardGlass
    SnRDoorSystem
    SnRDoor
    SnRSlab
    SnRStile
    SnRRail
    SnRContinuousIntermediateRail
    SnRConfigurationPanel
    SnRGlassPanel
    SnRWoodPanel
    SnRSpecialPanel
    SnRIntermediateRail
    SnRIntermediateStile
    GarageDoor
    GarageDoorSection
    GarageDoorPanel
    SunroomOverallGrid
    SunroomPrimaryGrid
    SunroomPostManager
    SunroomWindowset
    SunroomWindow
End Enum
Public Enum ExtendedTwoDimensionalShapes
    Square
    Rectangle
    RightTriangle
    EquilateralTriangle
    IsocelesTriangle
    ScaleneTriangle
End Enum
''' <summary>
''' Drawing precidence
''' </summary>
''' <remarks></remarks>
Public Enum ADPDrawingTypes
    Standard
    Dashed
    ' Members the PK libraries name (appended).
    Line = 4
End Enum
Public Enum ADPGroupSizingMethods
    KeepSize
    GrowSize
End Enum
''' <summary>
''' KeepSize 0 and GrowSize 1 match ADPGroupSizingMethods by number, but the two enums are
''' distinct types.
''' </summary>
Public Enum ADPGridSizingMethods
    KeepSize
    GrowSize
End Enum
Public Enum ADPAssignedItemTypes
    NotSpecified
    Window
    Windowset
    WindowGroup
    Mull
End Enum
Public Enum ADPManagerTypes
    NotSpecified
    SetManager
    GridManager
    PairManager
    GroupManager
    ' Members the PK libraries name (appended).
    ADPGROUP_MANAGED_SIZING = 8
    ADPGroupManager = 9
End Enum
Public Enum ADPPairingMethods
    NotSpecified
    Top
    Bottom
    Left
    Right
End Enum
Public Enum ComponentTypes
    Line
    Radius
    Text
    Region
    ' Members the PK libraries name (appended).
    Vector = 4
End Enum
Public Enum ELMParametricTypes
    NotSpecified
    Standard
    Dynamic
    ELMChain
End Enum
Public Enum BisectionSplitOptions
    StileSplitsRail
    RailSplitsStile
End Enum
Public Enum CappingOptions
    Standard
    Extend
End Enum
Public Enum ContainerParametricTypes
    NotSpecified
    GenericContainer
    GridItem
    GridLayout
End Enum
Public Enum DrawingDirections
    Clockwise
    CounterClockwise
End Enum
''' <summary>
''' Values 0 to 32 run without gaps and higher groups are spaced apart. The head (11000s) and
''' sill (11100s) groups end in the same digit for Radius, Minor and Major, e.g. HeadMajorRadius
''' 11002 pairs with SillMajorRadius 11102.
''' </summary>
Public Enum ExtendedMeasurementTypes
    Width = 0
    Height = 1
    Other = 2
    CalloutWidth = 3
    CalloutHeight = 4
    Radius = 5
    ShortSide = 6
    HeadLength = 7
    Face = 8
    CalloutFace = 9
    SashSplit = 10
    CustomSashSplit = 11
    FacingDirection = 12
    MinorRadius = 13
    MajorRadius = 14
    MinorAngle = 15
    MajorAngle = 16
    XAxis = 17
    YAxis = 18
    RadiusPointOffset = 19
    RoofPitchEntry = 20
    RoofPitchRise = 21
    RoofPitchRun = 22
    PitchOffset = 23
    PitchAngle = 24
    PitchedHeadLength = 25
    SideLength = 26
    AngleOfDeflection = 27
    Projection = 28
    LocationEntry = 29
    Location = 30
    HorizontalDistance = 31
    TallSide = 32
    StartX = 10000
    StartY = 10001
    SubMajorAxis = 10002
    SubMinorAxis = 10003
    HeadRadius = 11000
    HeadMinorRadius = 11001
    HeadMajorRadius = 11002
    SillRadius = 11100
    SillMinorRadius = 11101
    SillMajorRadius = 11102
    ' Members the PK libraries name (appended).
    FaceDimension = 11103
    ' Members the PK libraries name (appended).
    Angle = 11170
    AngleA = 11171
    AngleB = 11172
    CornerX = 11173
    CornerY = 11174
    Depth = 11175
    Diameter = 11176
    Facing = 11177
    HeightRight = 11178
    InnerDiameter = 11179
    InnerRadius = 11180
    Length = 11181
    OuterDiameter = 11182
    OuterRadius = 11183
    Radius1 = 11184
    Radius2 = 11185
    Radius3 = 11186
    Radius4 = 11187
    ShapeSpecificWidth = 11188
    SweepAngle = 11189
    Thickness = 11190
    WidthLeft = 11191
End Enum
''' <summary>
''' Values are explicit and do not follow declaration order, e.g. RightTriangle is 5 while
''' ExtendedRightTriangle, declared after it, is 3. A new member needs a value not already in
''' use, and position says nothing about the number.
''' </summary>
Public Enum ExtendedShapes
    NotSpecified = 0
    Rectangle = 1
    RightTriangle = 5
    ExtendedRightTriangle = 3
    IsoscelesTriangle = 11
    ExtendedIsoscelesTriangle = 4
    ClippedCorner = 6
    DoubleClippedCorner = 7
    Hexagon = 29
    Octagon = 8
    HalfRound = 12
    ExtendedHalfRound = 14
    QuarterRound = 13
    ExtendedQuarterRound = 15
    Eyebrow = 18
    ExtendedEyebrow = 16
    QuarterEyebrow = 19
    ExtendedQuarterEyebrow = 17
    Ellipse = 21
    ExtendedEllipse = 22
    QuarterEllipse = 23
    ExtendedQuarterEllipse = 24
    GothicEyebrow = 26
    ExtendedGothicEyebrow = 27
    FullCircle = 20
    FullOval = 25
    TruncatedHip = 28
    Diamond = 30
    ExtendedOgeeEyebrow = 37
    ExtendedInverseEyebrow = 1000
    StandardRect = 10000
    ArchOutArchIn = 10001
    ArchOutRectIn = 10002
    RectOutArchIn = 10003
    AsymmetricalArchOutArchIn = 10004
    InvArchOutInvArchIn = 10011
    InvArchOutRectIn = 10012
    RectOutInvArchIn = 10013
    ArchOutInvArchIn = 10021
    InvArchOutArchIn = 10022
    QuarterArchOutQuarterArchIn = 10031
    QuarterArchOutRectIn = 10032
    RectOutQuarterArchIn = 10033
    InvQuarterArchOutInvQuarterArchIn = 10041
    InvQuarterArchOutRectIn = 10042
    RectOutInvQuarterArchIn = 10043
    QuarterArchOutInvQuarterArchIn = 10051
    InvQuarterArchOutQuarterArchIn = 10052
    OgeeOutOgeeIn = 10061
    OgeeOutRectIn = 10062
    RectOutOgeeIn = 10063
    InvOgeeOutInvOgeeIn = 10071
    InvOgeeOutRectIn = 10072
    RectOutInvOgeeIn = 10073
    OgeeOutInvOgeeIn = 10081
    InvOgeeOutOgeeIn = 10082
    HalfOgeeOutHalfOgeeIn = 10091
    HalfOgeeOutRectIn = 10092
    RectOutHalfOgeeIn = 10093
    InvHalfOgeeOutInvHalfOgeeIn = 10101
    InvHalfOgeeOutRectIn = 10102
    RectOutInvHalfOgeeIn = 10103
    HalfOgeeOutInvHalfOgeeIn = 10111
    InvHalfOgeeOutHalfOgeeIn = 10112
    GothicOutGothicIn = 10121
    GothicOutRectIn = 10122
    RectOutGothicIn = 10123
    InvGothicOutInvGothicIn = 10131
    InvGothicOutRectIn = 10132
    RectOutInvGothicIn = 10133
    GothicOutInvGothicIn = 10141
    InvGothicOutGothicIn = 10142
    QuarterGothicOutQuarterGothicIn = 10151
    QuarterGothicOutRectIn = 10152
    RectOutQuarterGothicIn = 10153
    InvQuarterGothicOutInvQuarterGothicIn = 10161
    InvQuarterGothicOutRectIn = 10162
    RectOutInvQuarterGothicIn = 10163
    QuarterGothicOutInvQuarterGothicIn = 10171
    InvQuarterGothicOutQuarterGothicIn = 10172
    BulletRail = 10181
    StandardVerticalRect = 10191
    StandardHorizontalRect = 10192
    FrenchOgeeOutFrenchOgeeIn = 10201
    FrenchOgeeOutRectIn = 10202
    RectOutFrenchOgeeIn = 10203
    TrueCircleRail = 10211
    PeakedOutInvPeakedIn = 10221
    ScallopOutInvScallopIn = 10231
    RectOutDoubleArchIn = 10243
    ExtendedAsymmetricalEyebrow = 10251
    ArchDefRectOutArchDefRectIn = 15001
    Parallelogram = 30010
    FlatParallelogram = 10
    PitchedParallelogram = 9
    AngleOutAngleIn = 10009
    AngleRectOutAngleRectIn = 10007
    AngleRectOutAngleIn = 11007
    RectOutAngleRectIn = 11008
    RectOutAngleIn = 11009
    TruncatedHipStile = 30028
    RectOutPeakIn = 20001
    RectHalfCircleOutRectHalfCircleIn = 20002
    RectHalfOvalOutRectHalfOvalIn = 20003
    ExtendedQuarterEllipticalMajorEyebrow = 1301
    EllipticalEyebrowOutEllipseIn = 2100
    ArchOutEllipseIn = 2101
    QuarterEllipticalEyebrowOutQuarterEllipseIn = 2110
    QuarterArchOutQuarterEllipseIn = 2111
    QuarterArchOutQuarterEllipticalMajorEyebrowIn = 2112
    QtrEllipticalEyebrowOutQtrEllipticalMajorEyebrowIn = 2113
    ' Members the PK libraries name (appended).
    ArchElip = 30282
    ArchRad = 30283
    ArchSeg = 30284
    ArchedDesignStyle_3 = 30285
    BulletS = 30286
    Circle = 30287
    ClosedX = 30288
    ClosedXFromTop = 30289
    ConfigurableFlattop = 30290
    ContinuousRailBase = 30291
    ContinuousRailBullet = 30292
    ContinuousRailEliptical = 30293
    ContinuousRailMitt = 30294
    ContinuousRailOverlay = 30295
    ContinuousRailScallop = 30296
    CrossBar = 30297
    CrossSquared = 30298
    Deco = 30299
    Dome = 30300
    Door_Quarter_UL = 30301
    Door_Quarter_UR = 30302
    DoubleTrapezoid = 30303
    EdgeGuard = 30304
    Ellipse_Bottom = 30305
    Ellipse_CCW = 30306
    Ellipse_CW = 30307
    Ellipse_Left = 30308
    Ellipse_Quarter_UR = 30309
    Ellipse_Right = 30310
    Ellipse_Special2 = 30311
    Ellipse_Top = 30312
    ExitDevice_NarrowStile = 30313
    ExitDevice_Wide = 30314
    ExitDevice_wwl = 30315
    ExtendedGallery_RailTriangleShape = 30316
    Fixed_One_Curved_Side = 30317
    Fixed_One_Curved_Side2 = 30318
    Fixed_One_Curved_Side_Different_Heights = 30319
    Fixed_One_Curved_Side_Equal_Heights = 30320
    Fixed_One_Curved_Side_Equal_Heights2 = 30321
    Fixed_One_Rectangular_Side = 30322
    Fixed_One_Rectangular_Side2 = 30323
    Glass_Spandrel = 30324
    Gothic_Bottom10 = 30325
    Gothic_Bottom11 = 30326
    Gothic_Bottom12 = 30327
    Gothic_Bottom7 = 30328
    Gothic_Left1 = 30329
    Gothic_Left10 = 30330
    Gothic_Left11 = 30331
    Gothic_Left12 = 30332
    Gothic_Left2 = 30333
    Gothic_Left3 = 30334
    Gothic_Left4 = 30335
    Gothic_Left5 = 30336
    Gothic_Left6 = 30337
    Gothic_Right1 = 30338
    Gothic_Right10 = 30339
    Gothic_Right11 = 30340
    Gothic_Right12 = 30341
    Gothic_Right2 = 30342
    Gothic_Right3 = 30343
    Gothic_Right4 = 30344
    Gothic_Right5 = 30345
    Gothic_Right6 = 30346
    Gothic_Top1 = 30347
    Gothic_Top10 = 30348
    Gothic_Top7 = 30349
    IcrossHDoorInclusiveCrossbar = 30350
    InsideRailDefault = 30351
    InsideStileDefault = 30352
    IntermediateRailBase = 30353
    IntermediateRailBullet = 30354
    IntermediateRailDiamondBullet = 30355
    IntermediateRailMitt = 30356
    IntermediateRailOverlay = 30357
    IntermediateRailScallop = 30358
    IntermediateRailTriangle = 30359
    LeftTriangleWide = 30360
    Louver_A = 30361
    Louver_B = 30362
    Louver_C = 30363
    None = 30364
    Parametric = 30365
    PentagonB = 30366
    PentagonS = 30367
    PentagonW = 30368
    Pentagonal13A16A = 30369
    Pentagonal9C = 30370
    PortDoor_Insert_Bottom = 30371
    PortDoor_Insert_Top = 30372
    PortDoor_Insert_TopBottom = 30373
    PortTriangle_Left = 30374
    PortTriangle_Right = 30375
    Port_Circle = 30376
    PullBar = 30377
    QuarterCircle_LL = 30378
    QuarterCircle_LR = 30379
    QuarterCircle_UL = 30380
    QuarterCircle_UR = 30381
    Radius = 30382
    RectangleTBF = 30383
    RectangularArch = 30384
    RoundBackOval = 30385
    RoundBackShape = 30386
    RoundFrontOval = 30387
    ShapeStandard = 30388
    SideLite_Notch = 30389
    Slab = 30390
    SnRElipticalRail = 30391
    SnRGable = 30392
    SnRGableDamaged = 30393
    SnRJetSeries51 = 30394
    SnRStandardShape = 30395
    SnRTriangleFan = 30396
    SnRcrossbuck = 30397
    SnRcrossbucktwobottomtwotop = 30398
    SnRthreebottomandtwotop = 30399
    SnRthreebottomandtwotop2 = 30400
    Special_Triangle_Shape_00 = 30401
    Special_Triangle_Shape_15 = 30402
    SquareArch = 30403
    StandardShapes = 30404
    ThreeBottomTwoTop = 30405
    ThreeBottomTwoTop1301 = 30406
    Trapezoid = 30407
    Trapezoid13A16A = 30408
    TrapezoidDoor = 30409
    TriangleA = 30410
    TriangleB = 30411
    TriangleC = 30412
    TriangleD = 30413
    TriangleE = 30414
    TriangleWide = 30415
    WeepHole_A = 30416
    WeepHole_B = 30417
    WeepHole_C = 30418
    WeepHole_D = 30419
    WeepHole_E = 30420
    cShapeFlatWithBeading = 30421
    cShapeOverlayStileLock = 30422
    cShapeUglyArched = 30423
End Enum

Namespace PkGeometry

    ''' <summary>
    ''' A value type, so every assignment copies it. Derived tolerances are cached in nullable
    ''' fields on first read, and that cache only lives in the copy whose property was read. The
    ''' default value has scale 0 and tolerance 0 and reports IsEmpty.
    ''' </summary>
    Public Structure ClipperScaleData
        Implements IClipperScale, System.Collections.Generic.IEqualityComparer(Of WeltaRia.PKLibrary.PkGeometry.ClipperScaleData)
        Dim _scaleFactor As UInteger
        Dim _pointTolerance As Double
        Dim _pointToleranceSquared As Double?
        Dim _axisTolerance As Double?

        Public Sub New(ByVal scale As UInteger, ByVal pointTolerance As Double)
            ' Both inputs are validated before any field is set, so a rejected value throws
            ' without producing a partly filled instance.
            Call ParadigmClipperError.ValidateScale(scale)
            Call ParadigmClipperError.ValidateToleranceDelta(pointTolerance)
            ' Set field data
            Me._scaleFactor = scale
            Me._pointTolerance = pointTolerance
        End Sub
        Public Sub New(ByVal scale As UInteger)
            ' Uses the same default tolerance of 1.415 as the other default constructors and the
            ' presets.
            Me.New(scale, 1.415)
        End Sub
        Public Sub New(ByVal clipperScalable As IClipperScale)
            ' Copies only scale and tolerance. A Nothing argument throws NullReferenceException on
            ' the first member access.
            Me.New(clipperScalable.ScaleFactor, clipperScalable.PointTolerance)
        End Sub
        Public Sub New(ByVal da As IDataAccess, ByVal pointTolerance As Double)
            ' Only the tolerance is validated on this path. The scale comes from
            ' ParadigmClipper.GetScaleFactor and does not go through ValidateScale.
            Call ParadigmClipperError.ValidateToleranceDelta(pointTolerance)
            ' A Nothing data access falls back to the Decimal measurement type, the same one the
            ' Imperial preset uses.
            Dim measureType = ManufacturerMeasurementTypes.Decimal
            ' Handle the nothing reference
            If da IsNot Nothing Then
                ' Set the state values
                measureType = da.BackendMeasurementType
            End If
            ' Set the state values (scaleFactor will assign the correct values and return)
            Me._scaleFactor = ParadigmClipper.GetScaleFactor(measureType)
            Me._pointTolerance = pointTolerance
        End Sub
        Public Sub New(ByVal da As IDataAccess)
            Me.New(da, 1.415)
        End Sub


        Public Function Equals(ByVal x As ClipperScaleData, ByVal y As ClipperScaleData) As Boolean Implements System.Collections.Generic.IEqualityComparer(Of ClipperScaleData).Equals
            ' Tolerance is compared with exact Double equality and the cached fields are ignored,
            ' so 1.415 and 1.4150001 give unequal values even with the same scale.
            If (x.ScaleFactor <> y.ScaleFactor) OrElse (x.PointTolerance <> y.PointTolerance) Then Return False
            Return True
        End Function

        Public Function GetHashCode(ByVal obj As ClipperScaleData) As Integer Implements System.Collections.Generic.IEqualityComparer(Of ClipperScaleData).GetHashCode
            ' There is no need to check for nothing as all properties are value types
            Return ShiftAndWrap(obj.PointTolerance.GetHashCode(), 2) Xor obj.ScaleFactor.GetHashCode()
        End Function
        ''' <summary>
        ''' Rotates the 32 bits of value left by positions. Example with positions 2: &amp;H80000001
        ''' shifts to &amp;H00000004, the top bit wraps in as &amp;H2, and the result is &amp;H6.
        ''' </summary>
        Private Function ShiftAndWrap(ByVal value As Integer, ByVal positions As Integer) As Integer
            ' Keeps positions in 0 to 31. At 0 the language masks the right shift by 32 to a shift
            ' of 0, and OR-ing number with itself still returns value unchanged.
            positions = positions And &H1F

            ' Save the existing bit pattern, but interpret it as an unsigned integer.
            Dim number As UInteger = BitConverter.ToUInt32(BitConverter.GetBytes(value), 0)
            ' Preserve the bits to be discarded.
            Dim wrapped As UInteger = number >> (32 - positions)
            ' Shift and wrap the discarded bits.

            Return BitConverter.ToInt32(BitConverter.GetBytes((number << positions) Or wrapped), 0)
        End Function

        Public ReadOnly Property AxisTolerance As Double Implements IClipperScale.AxisTolerance
            Get
                ' Derived from the squared point tolerance, not the tolerance itself: 1.415
                ' squared is 2.002225, which halves to 1.0011125.
                If _axisTolerance.HasValue = False Then _axisTolerance = PointToleranceSquared / 2
                Return _axisTolerance.Value
            End Get
        End Property

        Public ReadOnly Property PointTolerance As Double Implements IClipperScale.PointTolerance
            Get
                Return Me._pointTolerance
            End Get
        End Property

        Public ReadOnly Property PointToleranceSquared As Double Implements IClipperScale.PointToleranceSquared
            Get
                ' _pointTolerance is only set in the constructors, so this cached square cannot go
                ' stale.
                If Me._pointToleranceSquared.HasValue = False Then Me._pointToleranceSquared = PointTolerance ^ 2
                Return Me._pointToleranceSquared.Value
            End Get
        End Property

        Public ReadOnly Property ScaleFactor As UInteger Implements IClipperScale.ScaleFactor
            Get
                Return Me._scaleFactor
            End Get
        End Property

        Public ReadOnly Property IsEmpty As Boolean
            Get
                ' True for the structure's default value, whose scale is 0.
                Return Me._scaleFactor = 0
            End Get
        End Property

        ''' <summary>
        ''' Returns a default ClipperScaleData none scale.
        ''' </summary>
        Public Shared ReadOnly Property None As ClipperScaleData
            Get
                ' Builds a new instance on every read, with scale factor 1.
                Return New Pkgeometry.ClipperScaleData(1, 1.415)
            End Get
        End Property
        ''' <summary>
        ''' Returns a default ClipperScaleData for imerpial scale.
        ''' </summary>
        Public Shared ReadOnly Property Imperial As ClipperScaleData
            Get
                ' Imperial maps to the Decimal measurement type.
                Return New Pkgeometry.ClipperScaleData(ParadigmClipper.GetScaleFactor(ManufacturerMeasurementTypes.Decimal), 1.415)
            End Get
        End Property
        ''' <summary>
        ''' Returns a default ClipperScaleData for metric scale.
        ''' </summary>
        Public Shared ReadOnly Property Metric As ClipperScaleData
            Get
                Return New Pkgeometry.ClipperScaleData(ParadigmClipper.GetScaleFactor(ManufacturerMeasurementTypes.Metric), 1.415)
            End Get
        End Property

    End Structure

End Namespace
