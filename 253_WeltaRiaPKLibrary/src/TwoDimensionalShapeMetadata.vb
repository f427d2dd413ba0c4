' Describes a two-dimensional outline by counts of its straight and arc components and a few
' geometric flags, then uses those counts to find which named shapes the outline could be.
' GenerateMetadataInformation walks the components of an AAdvacnedDrawingParametric and fills a
' fresh instance. It records line orientation and slope direction, classifies each arc by its
' start and end angles, and records sweep direction, shared centers and pairwise radius
' comparisons. It also runs a chord test between neighbours, casts vertical scanlines across the
' bounding box and sets an overall orientation. Two shared builders return dictionaries of
' hand-written template instances keyed by ExtendedShapes. DoesMetadataMatch compares an instance
' with one template, always on the basic counts and on optional checks only where either side set
' the matching Compair flag, and the two GetMatched functions run a generated instance against
' every template and return every key that passes.
Option Strict On
Imports System.Drawing

Public Class TwoDimensionalShapeMetadata
    ''' <summary>
    ''' Total component count. GenerateMetadataInformation adds one for every component before it
    ''' looks at the type, so a component that is neither a line nor a radius still counts here
    ''' while adding to no other counter. DoesMetadataMatch always requires this to be equal, with
    ''' no flag to turn the check off.
    ''' </summary>
    Private iLineCount As Integer = 0
    Public Property LineCount() As Integer
        Get
            Return iLineCount
        End Get
        Set(ByVal value As Integer)
            iLineCount = value
        End Set
    End Property

    ''' <summary>
    ''' Number of Line components. In each template entry this plus RadiusLineCount equals
    ''' LineCount, so a generated shape with any other component type can't match one. Equality is
    ''' always required.
    ''' </summary>
    Private iStraightLineCount As Integer = 0
    Public Property StraightLineCount() As Integer
        Get
            Return iStraightLineCount
        End Get
        Set(ByVal value As Integer)
            iStraightLineCount = value
        End Set
    End Property

    ''' <summary>
    ''' Number of radius components. In generated metadata each radius also adds to exactly one of
    ''' ClockwiseRadiusLines and CounterClockwiseRadiusLines, so those two always sum to this value.
    ''' </summary>
    Private iRadiusLineCount As Integer = 0
    Public Property RadiusLineCount() As Integer
        Get
            Return iRadiusLineCount
        End Get
        Set(ByVal value As Integer)
            iRadiusLineCount = value
        End Set
    End Property


    ''' <summary>
    ''' Lines whose GetLineOrientation reports Vertical. Vertical, Horizontal and Sloped are filled
    ''' from one Select Case, so a line adds to at most one of the three, and all three are compared
    ''' with no flag in DoesMetadataMatch.
    ''' </summary>
    Private iVerticalLineCount As Integer = 0
    Public Property VerticalLineCount() As Integer
        Get
            Return iVerticalLineCount
        End Get
        Set(ByVal value As Integer)
            iVerticalLineCount = value
        End Set
    End Property

    ''' <summary>
    ''' Lines reported as Horizontal; like the vertical count it must always match exactly.
    ''' </summary>
    Private iHorizontalLineCount As Integer = 0
    Public Property HorizontalLineCount() As Integer
        Get
            Return iHorizontalLineCount
        End Get
        Set(ByVal value As Integer)
            iHorizontalLineCount = value
        End Set
    End Property
    ''' <summary>
    ''' Lines reported as Sloped. Each of these also adds to exactly one X-direction count and one
    ''' Y-direction count, so in generated metadata the positive and negative X counts sum to this
    ''' value, and likewise the Y counts.
    ''' </summary>
    Private iSlopedLineCount As Integer = 0
    Public Property SlopedLineCount() As Integer
        Get
            Return iSlopedLineCount
        End Get
        Set(ByVal value As Integer)
            iSlopedLineCount = value
        End Set
    End Property

    ''' <summary>
    ''' Arcs whose start and end angles both lie in the upper range [0, PI] within 0.0001 and sit at
    ''' 0 and PI, in either order. It is compared on its own or folded into an upper-arch total,
    ''' depending on CompairPartialToFull.
    ''' </summary>
    Private iFullArchCount As Integer = 0
    Public Property FullArchCount() As Integer
        Get
            Return iFullArchCount
        End Get
        Set(ByVal value As Integer)
            iFullArchCount = value
        End Set
    End Property
    ''' <summary>
    ''' Lower-range counterpart of FullArchCount: both angles lie between PI and 2 PI within 0.0001,
    ''' one at PI and the other at 2 PI.
    ''' </summary>
    Private iFullInverseArchCount As Integer = 0
    Public Property FullInverseArchCount() As Integer
        Get
            Return iFullInverseArchCount
        End Get
        Set(ByVal value As Integer)
            iFullInverseArchCount = value
        End Set
    End Property
    ''' <summary>
    ''' Upper-range arcs with one end at PI / 2 and the other at 0 or PI. Example: start 0 and end
    ''' PI / 2 are PI / 2 and 0 away from PI / 2, so the arc is counted here.
    ''' </summary>
    Private iFullQuarterArchCount As Integer = 0
    Public Property FullQuarterArchCount() As Integer
        Get
            Return iFullQuarterArchCount
        End Get
        Set(ByVal value As Integer)
            iFullQuarterArchCount = value
        End Set
    End Property
    ''' <summary>
    ''' Lower-range arcs with one end at 3 PI / 2 and the other at PI or 2 PI, within 0.0001.
    ''' </summary>
    Private iFullInverseQuarterArchCount As Integer = 0
    Public Property FullInverseQuarterArchCount() As Integer
        Get
            Return iFullInverseQuarterArchCount
        End Get
        Set(ByVal value As Integer)
            iFullInverseQuarterArchCount = value
        End Set
    End Property

    ''' <summary>
    ''' Upper-range arcs whose ends are the same distance from PI / 2 but not at 0 and PI. Example:
    ''' PI / 4 to 3 PI / 4 gives distances of PI / 4 and PI / 4, which are equal but not PI / 2, so
    ''' the arc lands here rather than in FullArchCount.
    ''' </summary>
    Private iPartialArchCount As Integer = 0
    Public Property PartialArchCount() As Integer
        Get
            Return iPartialArchCount
        End Get
        Set(ByVal value As Integer)
            iPartialArchCount = value
        End Set
    End Property
    ''' <summary>
    ''' Lower-range arcs that are symmetric about 3 PI / 2 and whose ends are not at PI and 2 PI.
    ''' </summary>
    Private iPartialInverseArchCount As Integer = 0
    Public Property PartialInverseArchCount() As Integer
        Get
            Return iPartialInverseArchCount
        End Get
        Set(ByVal value As Integer)
            iPartialInverseArchCount = value
        End Set
    End Property
    ''' <summary>
    ''' Upper-range arcs that fit none of the other three upper cases. Example: 0.2 to 1.0 gives
    ''' distances of about 1.3708 and 0.5708 from PI / 2. These are unequal and are not the pair PI
    ''' / 2 and 0, so the arc is counted here.
    ''' </summary>
    Private iPartialQuarterArchCount As Integer = 0
    Public Property PartialQuarterArchCount() As Integer
        Get
            Return iPartialQuarterArchCount
        End Get
        Set(ByVal value As Integer)
            iPartialQuarterArchCount = value
        End Set
    End Property
    ''' <summary>
    ''' Lower-range arcs that fit none of the other three lower cases.
    ''' </summary>
    Private iPartialInverseQuarterArchCount As Integer = 0
    Public Property PartialInverseQuarterArchCount() As Integer
        Get
            Return iPartialInverseQuarterArchCount
        End Get
        Set(ByVal value As Integer)
            iPartialInverseQuarterArchCount = value
        End Set
    End Property

    ''' <summary>
    ''' Radius components whose SweepAngle is zero or positive. A zero sweep lands here because the
    ''' test only looks for values below zero. DoesMetadataMatch always compares this count.
    ''' </summary>
    Private iClockwiseRadiusLines As Integer = 0
    Public Property ClockwiseRadiusLines() As Integer
        Get
            Return iClockwiseRadiusLines
        End Get
        Set(ByVal value As Integer)
            iClockwiseRadiusLines = value
        End Set
    End Property
    ''' <summary>
    ''' Radius components with a negative SweepAngle. This count is always compared, with no flag to
    ''' switch the check off.
    ''' </summary>
    Private iCounterClockwiseRadiusLines As Integer = 0
    Public Property CounterClockwiseRadiusLines() As Integer
        Get
            Return iCounterClockwiseRadiusLines
        End Get
        Set(ByVal value As Integer)
            iCounterClockwiseRadiusLines = value
        End Set
    End Property

    ''' <summary>
    ''' Number of radius components with at least one end angle on a multiple of PI / 2, within
    ''' 0.0001. A radius adds at most one even when both ends qualify, because the end angle is
    ''' tested only after the start angle fails. Compared only when either side sets
    ''' CompairStartEndRadiusComponents.
    ''' </summary>
    Private iRadiusComponentStartEndAtQuarterCount As Integer = 0
    Public Property RadiusComponentStartEndAtQuarterCount() As Integer
        Get
            Return iRadiusComponentStartEndAtQuarterCount
        End Get
        Set(ByVal value As Integer)
            iRadiusComponentStartEndAtQuarterCount = value
        End Set
    End Property
    ''' <summary>
    ''' Count over ordered pairs of distinct radius components whose centers agree within 0.001 on
    ''' both axes and whose Radius values differ. Each unordered pair is seen twice: two concentric
    ''' arcs of radius 5 and 7 give 2, and three concentric arcs of three different radii give 6.
    ''' </summary>
    Private iParallelRadiusComponents As Integer = 0
    Public Property ParallelRadiusComponents() As Integer
        Get
            Return iParallelRadiusComponents
        End Get
        Set(ByVal value As Integer)
            iParallelRadiusComponents = value
        End Set
    End Property

    ''' <summary>
    ''' Overall proportion of the bounding box. It starts as NotSpecified,
    ''' GenerateMetadataInformation sets it from the X and Y extents, and DoesMetadataMatch compares
    ''' it only under CompairGeneralOrientations.
    ''' </summary>
    Private oGeneralOrientation As GeneralOrientations = GeneralOrientations.NotSpecified
    Public Property GeneralOrientation() As GeneralOrientations
        Get
            Return oGeneralOrientation
        End Get
        Set(ByVal value As GeneralOrientations)
            oGeneralOrientation = value
        End Set
    End Property

    ''' <summary>
    ''' Number of components at each ComponentLocations value. The getter returns the live
    ''' dictionary, so template code that calls Add on it changes this instance, while the setter
    ''' swaps in a different dictionary outright. GenerateMetadataInformation adds a key the first
    ''' time a location is seen.
    ''' </summary>
    Private oComponentLocationCounts As New Generic.Dictionary(Of ComponentLocations, Integer)
    Public Property ComponentLocationCounts() As Generic.Dictionary(Of ComponentLocations, Integer)
        Get
            Return oComponentLocationCounts
        End Get
        Set(ByVal value As Generic.Dictionary(Of ComponentLocations, Integer))
            oComponentLocationCounts = value
        End Set
    End Property

    'Used to check for component equality
    Private iVerticalScanlineTestCount As Integer = 2
    ''' <summary>
    ''' Number of vertical scanlines GenerateMetadataInformation casts across the bounding box. That
    ''' method reads the value from the fresh instance it creates, so generation always uses the
    ''' default of 2, and setting it on another instance has no effect there.
    ''' </summary>
    Public Property VerticalScanlineTestCount() As Integer
        Get
            Return iVerticalScanlineTestCount
        End Get
        Set(ByVal value As Integer)
            iVerticalScanlineTestCount = value
        End Set
    End Property
    ''' <summary>
    ''' True when every scanline that met the outline at exactly two points found the same gap
    ''' between them, within 0.001. Scanlines with any other number of intersections are skipped, so
    ''' if fewer than two scanlines qualify the value stays True.
    ''' </summary>
    Private bVerticalScanlinesEqual As Boolean = False
    Public Property VerticalScanlinesEqual() As Boolean
        Get
            Return bVerticalScanlinesEqual
        End Get
        Set(ByVal value As Boolean)
            bVerticalScanlinesEqual = value
        End Set
    End Property

    ''' <summary>
    ''' Sloped lines whose vector direction is in [0, PI / 2) or outside [0, 3 PI / 2). Compared
    ''' only under CompairPositiveNegativeSlopedXLineCount.
    ''' </summary>
    Private iPositiveXSlopedLineCount As Integer = 0
    Public Property PositiveXSlopedLineCount() As Integer
        Get
            Return iPositiveXSlopedLineCount
        End Get
        Set(ByVal value As Integer)
            iPositiveXSlopedLineCount = value
        End Set
    End Property
    ''' <summary>
    ''' Sloped lines whose direction is in [PI / 2, 3 PI / 2). Compared together with
    ''' PositiveXSlopedLineCount under the same flag.
    ''' </summary>
    Private iNegativeXSlopedLineCount As Integer = 0
    Public Property NegativeXSlopedLineCount() As Integer
        Get
            Return iNegativeXSlopedLineCount
        End Get
        Set(ByVal value As Integer)
            iNegativeXSlopedLineCount = value
        End Set
    End Property
    ''' <summary>
    ''' Sloped lines whose direction is in [0, PI). Compared only under
    ''' CompairPositiveNegativeSlopedYLineCount, which no entry in either template builder sets.
    ''' </summary>
    Private iPositiveYSlopedLineCount As Integer = 0
    Public Property PositiveYSlopedLineCount() As Integer
        Get
            Return iPositiveYSlopedLineCount
        End Get
        Set(ByVal value As Integer)
            iPositiveYSlopedLineCount = value
        End Set
    End Property
    ''' <summary>
    ''' Sloped lines whose direction is outside [0, PI), which includes directions below zero and at
    ''' or above 2 PI that fall to the last branch.
    ''' </summary>
    Private iNegativeYSlopedLineCount As Integer = 0
    Public Property NegativeYSlopedLineCount() As Integer
        Get
            Return iNegativeYSlopedLineCount
        End Get
        Set(ByVal value As Integer)
            iNegativeYSlopedLineCount = value
        End Set
    End Property

    ''' <summary>
    ''' Starts True, so metadata with no radius components reports a shared center.
    ''' GenerateMetadataInformation sets it True on the first radius and False as soon as a later
    ''' radius center differs from the first one by 0.001 or more on either axis.
    ''' </summary>
    Private bRadiiShareCommonCenterPoint As Boolean = True
    Public Property RadiiShareCommonCenterPoint() As Boolean
        Get
            Return bRadiiShareCommonCenterPoint
        End Get
        Set(ByVal value As Boolean)
            bRadiiShareCommonCenterPoint = value
        End Set
    End Property
    ''' <summary>
    ''' Starts True and is only ever cleared. Any two radius components whose Radius values are not
    ''' exactly equal set it False, and with zero or one radius it stays True.
    ''' </summary>
    Private bAllRadiiSame As Boolean = True
    Public Property AllRadiiSame() As Boolean
        Get
            Return bAllRadiiSame
        End Get
        Set(ByVal value As Boolean)
            bAllRadiiSame = value
        End Set
    End Property

    ''' <summary>
    ''' Starts False, and GenerateMetadataInformation only ever sets it True. That happens once the
    ''' chord between any pair of neighbouring components has an even crossing number against the
    ''' vertices, and no later chord can undo it.
    ''' </summary>
    Private bIsConvex As Boolean = False
    Public Property IsConvex() As Boolean
        Get
            Return bIsConvex
        End Get
        Set(ByVal value As Boolean)
            bIsConvex = value
        End Set
    End Property

    'Quadrant Radius Component Counts

    Private iSingleQuadRadiusCount As Integer = 0
    ''' <summary>
    ''' Counts of radius components by how many quadrants GetRadiusLineOrientation says they span:
    ''' one, two, three or four for Single, Double, Triple and Quad. A radius whose orientation is
    ''' in none of the four groups adds to none of them. These counts are compared only under
    ''' CompareQuadrantRadiusCount.
    ''' </summary>
    Public Property SingleQuadrantRadiusCount() As Integer
        Get
            Return iSingleQuadRadiusCount
        End Get
        Set(ByVal value As Integer)
            iSingleQuadRadiusCount = value
        End Set
    End Property
    Private iDoubleQuadRadiusCount As Integer = 0
    ''' <summary>
    ''' Radii spanning two adjacent quadrant segments, filled from the second group in the same
    ''' Select Case.
    ''' </summary>
    Public Property DoubleQuadrantRadiusCount() As Integer
        Get
            Return iDoubleQuadRadiusCount
        End Get
        Set(ByVal value As Integer)
            iDoubleQuadRadiusCount = value
        End Set
    End Property
    Private iTripleQuadRadiusCount As Integer = 0
    ''' <summary>
    ''' Radii spanning three quadrant segments.
    ''' </summary>
    Public Property TripleQuadrantRadiusCount() As Integer
        Get
            Return iTripleQuadRadiusCount
        End Get
        Set(ByVal value As Integer)
            iTripleQuadRadiusCount = value
        End Set
    End Property
    Private iQuadQuadRadiusCount As Integer = 0
    ''' <summary>
    ''' Radii spanning all four quadrant segments.
    ''' </summary>
    Public Property QuadQuadrantRadiusCount() As Integer
        Get
            Return iQuadQuadRadiusCount
        End Get
        Set(ByVal value As Integer)
            iQuadQuadRadiusCount = value
        End Set
    End Property
    Private bCompairQuadrantRadiusCount As Boolean = False
    ''' <summary>
    ''' Turns on all four quadrant-span checks. Only the two rail entries that set
    ''' SingleQuadrantRadiusCount use it, and they leave the other span counts at 0, so a generated
    ''' shape with any multi-quadrant radius fails against them.
    ''' </summary>
    Public Property CompareQuadrantRadiusCount() As Boolean
        Get
            Return bCompairQuadrantRadiusCount
        End Get
        Set(ByVal value As Boolean)
            bCompairQuadrantRadiusCount = value
        End Set
    End Property

    Private bCompairPartialToFull As Boolean = True
    ''' <summary>
    ''' Chooses how arc counts are compared. Unlike every other Compair flag it starts True, and
    ''' DoesMetadataMatch compares arcs one class at a time when either side is True. The totals
    ''' comparison therefore runs only when both sides have set this False, and
    ''' GenerateMetadataInformation never changes it.
    ''' </summary>
    Public Property CompairPartialToFull() As Boolean
        Get
            Return bCompairPartialToFull
        End Get
        Set(ByVal value As Boolean)
            bCompairPartialToFull = value
        End Set
    End Property

    Private bCompairGeneralOrientations As Boolean = False
    ''' <summary>
    ''' When set on either side, DoesMetadataMatch also requires GeneralOrientation to be equal.
    ''' Only the template builders set Compair flags, so against generated metadata the template's
    ''' setting decides, except for CompairPartialToFull, whose default is True.
    ''' </summary>
    Public Property CompairGeneralOrientations() As Boolean
        Get
            Return bCompairGeneralOrientations
        End Get
        Set(ByVal value As Boolean)
            bCompairGeneralOrientations = value
        End Set
    End Property
    Private bCompairStartEndRadiusComponents As Boolean = False
    ''' <summary>
    ''' Adds the RadiusComponentStartEndAtQuarterCount check.
    ''' </summary>
    Public Property CompairStartEndRadiusComponents() As Boolean
        Get
            Return bCompairStartEndRadiusComponents
        End Get
        Set(ByVal value As Boolean)
            bCompairStartEndRadiusComponents = value
        End Set
    End Property
    Private bCompairComponentLocationCounts As Boolean = False
    ''' <summary>
    ''' Adds the per-location check over ComponentLocationCounts. That check walks only the keys of
    ''' the instance DoesMetadataMatch is called on.
    ''' </summary>
    Public Property CompairComponentLocationCounts() As Boolean
        Get
            Return bCompairComponentLocationCounts
        End Get
        Set(ByVal value As Boolean)
            bCompairComponentLocationCounts = value
        End Set
    End Property

    Private bCompairSharedCommonCenterPoint As Boolean = False
    ''' <summary>
    ''' Adds the RadiiShareCommonCenterPoint check.
    ''' </summary>
    Public Property CompairSharedCommonCenterPoint() As Boolean
        Get
            Return bCompairSharedCommonCenterPoint
        End Get
        Set(ByVal value As Boolean)
            bCompairSharedCommonCenterPoint = value
        End Set
    End Property
    Private bCompairParallelComponents As Boolean = False
    ''' <summary>
    ''' Adds the ParallelRadiusComponents check. An entry that fills ParallelRadiusComponents
    ''' without this flag has that value ignored unless the other side sets the flag.
    ''' </summary>
    Public Property CompairParallelComponents() As Boolean
        Get
            Return bCompairParallelComponents
        End Get
        Set(ByVal value As Boolean)
            bCompairParallelComponents = value
        End Set
    End Property
    Private bCompairSameRadii As Boolean = False
    ''' <summary>
    ''' Adds the AllRadiiSame check, which compares the flag only, never the radius values
    ''' themselves.
    ''' </summary>
    Public Property CompairSameRadii() As Boolean
        Get
            Return bCompairSameRadii
        End Get
        Set(ByVal value As Boolean)
            bCompairSameRadii = value
        End Set
    End Property

    Private bCompairIsConvex As Boolean = False
    ''' <summary>
    ''' Adds the IsConvex check.
    ''' </summary>
    Public Property CompairIsConvex() As Boolean
        Get
            Return bCompairIsConvex
        End Get
        Set(ByVal value As Boolean)
            bCompairIsConvex = value
        End Set
    End Property
    Private bCompairVerticalScanlineEquality As Boolean = False
    ''' <summary>
    ''' Adds the VerticalScanlinesEqual check.
    ''' </summary>
    Public Property CompairVerticalScanlineEquality() As Boolean
        Get
            Return bCompairVerticalScanlineEquality
        End Get
        Set(ByVal value As Boolean)
            bCompairVerticalScanlineEquality = value
        End Set
    End Property
    Private bCompairPositiveNegativeSlopedXLineCount As Boolean = False
    ''' <summary>
    ''' Adds equality checks on both PositiveXSlopedLineCount and NegativeXSlopedLineCount together.
    ''' </summary>
    Public Property CompairPositiveNegativeSlopedXLineCount() As Boolean
        Get
            Return bCompairPositiveNegativeSlopedXLineCount
        End Get
        Set(ByVal value As Boolean)
            bCompairPositiveNegativeSlopedXLineCount = value
        End Set
    End Property
    Private bCompairPositiveNegativeSlopedYLineCount As Boolean = False
    ''' <summary>
    ''' Adds equality checks on both Y-direction slope counts together.
    ''' </summary>
    Public Property CompairPositiveNegativeSlopedYLineCount() As Boolean
        Get
            Return bCompairPositiveNegativeSlopedYLineCount
        End Get
        Set(ByVal value As Boolean)
            bCompairPositiveNegativeSlopedYLineCount = value
        End Set
    End Property


    ''' <summary>
    ''' Builds a new dictionary of template metadata for the standard shapes on every call, so
    ''' callers can change the returned objects without affecting later calls. One variable is
    ''' reused, but each entry gets its own New instance before its properties are set, so no two
    ''' keys share an object. Dictionary.Add throws on a repeated key, so each ExtendedShapes value
    ''' may appear only once. Fields left unset keep their defaults and still take part in the
    ''' checks that are always made.
    ''' </summary>
    Public Shared Function GetStandardExtendedShapesMetadataDictionary() As Generic.Dictionary(Of ExtendedShapes, TwoDimensionalShapeMetadata)
        Dim oDictionary As New Generic.Dictionary(Of ExtendedShapes, TwoDimensionalShapeMetadata)
        Dim nTwoDimensionalShapeMetadata As TwoDimensionalShapeMetadata

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        ' Two horizontal and two vertical lines and nothing else. No optional check is set, so any
        ' outline with exactly these counts and no radii matches, whatever its proportions.
        nTwoDimensionalShapeMetadata.LineCount = 4
        nTwoDimensionalShapeMetadata.StraightLineCount = 4
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 2
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        oDictionary.Add(ExtendedShapes.Rectangle, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        ' Four sloped lines. Slope directions are not compared, so any outline of four sloped
        ' lines and no other components matches.
        nTwoDimensionalShapeMetadata.LineCount = 4
        nTwoDimensionalShapeMetadata.StraightLineCount = 4
        nTwoDimensionalShapeMetadata.SlopedLineCount = 4
        oDictionary.Add(ExtendedShapes.Diamond, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 3
        nTwoDimensionalShapeMetadata.StraightLineCount = 3
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 1
        nTwoDimensionalShapeMetadata.VerticalLineCount = 1
        nTwoDimensionalShapeMetadata.SlopedLineCount = 1
        ' The X-direction check is on, with one positive-X line and the default of zero negative-X
        ' lines. The single sloped line's direction must therefore be in [0, PI / 2) or outside
        ' [0, 3 PI / 2).
        nTwoDimensionalShapeMetadata.CompairPositiveNegativeSlopedXLineCount = True
        nTwoDimensionalShapeMetadata.PositiveXSlopedLineCount = 1
        oDictionary.Add(ExtendedShapes.RightTriangle, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        ' The same counts as the right triangle plus one more vertical line, with the same
        ' X-direction requirement.
        nTwoDimensionalShapeMetadata.LineCount = 4
        nTwoDimensionalShapeMetadata.StraightLineCount = 4
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 1
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        nTwoDimensionalShapeMetadata.SlopedLineCount = 1
        nTwoDimensionalShapeMetadata.CompairPositiveNegativeSlopedXLineCount = True
        nTwoDimensionalShapeMetadata.PositiveXSlopedLineCount = 1
        oDictionary.Add(ExtendedShapes.ExtendedRightTriangle, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 3
        nTwoDimensionalShapeMetadata.StraightLineCount = 3
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 1
        nTwoDimensionalShapeMetadata.SlopedLineCount = 2
        ' Location check: one component each at LeftHead, RightHead and Sill. DoesMetadataMatch
        ' walks the generated side's keys, so every location the generated shape uses must appear
        ' here with the same count.
        nTwoDimensionalShapeMetadata.CompairComponentLocationCounts = True
        nTwoDimensionalShapeMetadata.ComponentLocationCounts.Add(ComponentLocations.LeftHead, 1)
        nTwoDimensionalShapeMetadata.ComponentLocationCounts.Add(ComponentLocations.RightHead, 1)
        nTwoDimensionalShapeMetadata.ComponentLocationCounts.Add(ComponentLocations.Sill, 1)
        oDictionary.Add(ExtendedShapes.IsoscelesTriangle, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 5
        nTwoDimensionalShapeMetadata.StraightLineCount = 5
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 1
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        nTwoDimensionalShapeMetadata.SlopedLineCount = 2
        nTwoDimensionalShapeMetadata.CompairComponentLocationCounts = True
        nTwoDimensionalShapeMetadata.ComponentLocationCounts.Add(ComponentLocations.LeftSide, 1)
        nTwoDimensionalShapeMetadata.ComponentLocationCounts.Add(ComponentLocations.LeftHead, 1)
        nTwoDimensionalShapeMetadata.ComponentLocationCounts.Add(ComponentLocations.RightHead, 1)
        nTwoDimensionalShapeMetadata.ComponentLocationCounts.Add(ComponentLocations.RightSide, 1)
        nTwoDimensionalShapeMetadata.ComponentLocationCounts.Add(ComponentLocations.Sill, 1)
        ' Besides five location counts, the scanline gaps must agree and IsConvex must be False.
        ' IsConvex False means that no neighbouring chord in the generated shape produced an even
        ' crossing number.
        nTwoDimensionalShapeMetadata.CompairVerticalScanlineEquality = True
        nTwoDimensionalShapeMetadata.VerticalScanlinesEqual = True
        nTwoDimensionalShapeMetadata.CompairIsConvex = True
        nTwoDimensionalShapeMetadata.IsConvex = False
        oDictionary.Add(ExtendedShapes.ExtendedIsoscelesTriangle, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 5
        ' One sloped line with two horizontal and two vertical lines; no optional check is set.
        nTwoDimensionalShapeMetadata.StraightLineCount = 5
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 2
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        nTwoDimensionalShapeMetadata.SlopedLineCount = 1
        oDictionary.Add(ExtendedShapes.ClippedCorner, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 6
        ' Two sloped lines where the single-clipped entry has one; the other counts are the same.
        nTwoDimensionalShapeMetadata.StraightLineCount = 6
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 2
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        nTwoDimensionalShapeMetadata.SlopedLineCount = 2
        oDictionary.Add(ExtendedShapes.DoubleClippedCorner, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 6
        ' Two horizontal and four sloped lines with no vertical line.
        nTwoDimensionalShapeMetadata.StraightLineCount = 6
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 2
        nTwoDimensionalShapeMetadata.SlopedLineCount = 4
        oDictionary.Add(ExtendedShapes.Hexagon, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 8
        ' Two horizontal, two vertical and four sloped lines; no slope direction is checked.
        nTwoDimensionalShapeMetadata.StraightLineCount = 8
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 2
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        nTwoDimensionalShapeMetadata.SlopedLineCount = 4
        oDictionary.Add(ExtendedShapes.Octagon, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 2
        nTwoDimensionalShapeMetadata.StraightLineCount = 1
        ' One horizontal line and one arc counted as a full upper arch with a negative sweep.
        ' Because CompairPartialToFull stays True, the arc must be classed as full, not partial.
        nTwoDimensionalShapeMetadata.RadiusLineCount = 1
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 1
        nTwoDimensionalShapeMetadata.FullArchCount = 1
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 1
        oDictionary.Add(ExtendedShapes.HalfRound, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 4
        ' HalfRound plus two vertical lines, with the same full-arch requirement.
        nTwoDimensionalShapeMetadata.StraightLineCount = 3
        nTwoDimensionalShapeMetadata.RadiusLineCount = 1
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 1
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        nTwoDimensionalShapeMetadata.FullArchCount = 1
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 1
        oDictionary.Add(ExtendedShapes.ExtendedHalfRound, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 2
        nTwoDimensionalShapeMetadata.StraightLineCount = 1
        ' This entry differs from HalfRound only in counting the arc as a partial arch. With
        ' CompairPartialToFull left True on both entries, a shape can't match both.
        nTwoDimensionalShapeMetadata.RadiusLineCount = 1
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 1
        nTwoDimensionalShapeMetadata.PartialArchCount = 1
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 1
        oDictionary.Add(ExtendedShapes.Eyebrow, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 4
        ' The eyebrow with two vertical lines added.
        nTwoDimensionalShapeMetadata.StraightLineCount = 3
        nTwoDimensionalShapeMetadata.RadiusLineCount = 1
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 1
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        nTwoDimensionalShapeMetadata.PartialArchCount = 1
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 1
        oDictionary.Add(ExtendedShapes.ExtendedEyebrow, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 3
        ' One horizontal and one vertical line with a full quarter arch; the arc must run between
        ' PI / 2 and 0 or PI, or between 3 PI / 2 and PI or 2 PI.
        nTwoDimensionalShapeMetadata.StraightLineCount = 2
        nTwoDimensionalShapeMetadata.RadiusLineCount = 1
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 1
        nTwoDimensionalShapeMetadata.VerticalLineCount = 1
        nTwoDimensionalShapeMetadata.FullQuarterArchCount = 1
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 1
        oDictionary.Add(ExtendedShapes.QuarterRound, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 4
        ' The quarter round with a second vertical line.
        nTwoDimensionalShapeMetadata.StraightLineCount = 3
        nTwoDimensionalShapeMetadata.RadiusLineCount = 1
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 1
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        nTwoDimensionalShapeMetadata.FullQuarterArchCount = 1
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 1
        oDictionary.Add(ExtendedShapes.ExtendedQuarterRound, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 3
        ' The same line counts as the quarter round, but the arc must be classed as a partial
        ' quarter arch.
        nTwoDimensionalShapeMetadata.StraightLineCount = 2
        nTwoDimensionalShapeMetadata.RadiusLineCount = 1
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 1
        nTwoDimensionalShapeMetadata.VerticalLineCount = 1
        nTwoDimensionalShapeMetadata.PartialQuarterArchCount = 1
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 1
        oDictionary.Add(ExtendedShapes.QuarterEyebrow, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 4
        ' The quarter eyebrow with a second vertical line.
        nTwoDimensionalShapeMetadata.StraightLineCount = 3
        nTwoDimensionalShapeMetadata.RadiusLineCount = 1
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 1
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        nTwoDimensionalShapeMetadata.PartialQuarterArchCount = 1
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 1
        oDictionary.Add(ExtendedShapes.ExtendedQuarterEyebrow, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 3
        nTwoDimensionalShapeMetadata.StraightLineCount = 1
        nTwoDimensionalShapeMetadata.RadiusLineCount = 2
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 1
        nTwoDimensionalShapeMetadata.PartialQuarterArchCount = 2
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 2
        ' Two partial quarter arcs, with CompairPartialToFull set False. DoesMetadataMatch reads
        ' that flag from both sides, so the arcs are only compared as totals when the other
        ' metadata has also been set False.
        nTwoDimensionalShapeMetadata.CompairPartialToFull = False
        oDictionary.Add(ExtendedShapes.GothicEyebrow, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 5
        nTwoDimensionalShapeMetadata.StraightLineCount = 3
        nTwoDimensionalShapeMetadata.RadiusLineCount = 2
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 1
        nTwoDimensionalShapeMetadata.PartialQuarterArchCount = 2
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 2
        nTwoDimensionalShapeMetadata.CompairPartialToFull = False
        ' The gothic eyebrow with two vertical lines, which also requires AllRadiiSame True: both
        ' arcs must share an exact Radius value.
        nTwoDimensionalShapeMetadata.CompairSameRadii = True
        nTwoDimensionalShapeMetadata.AllRadiiSame = True
        oDictionary.Add(ExtendedShapes.ExtendedGothicEyebrow, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 4
        nTwoDimensionalShapeMetadata.StraightLineCount = 1
        ' Three radii made up of two partial quarter arcs and one partial arch, with unequal radii
        ' and IsConvex False. Exactly two of the radii must start or end on a multiple of PI / 2.
        nTwoDimensionalShapeMetadata.RadiusLineCount = 3
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 1
        nTwoDimensionalShapeMetadata.CompairIsConvex = True
        nTwoDimensionalShapeMetadata.IsConvex = False
        nTwoDimensionalShapeMetadata.CompairSameRadii = True
        nTwoDimensionalShapeMetadata.AllRadiiSame = False
        nTwoDimensionalShapeMetadata.PartialQuarterArchCount = 2
        nTwoDimensionalShapeMetadata.CompairStartEndRadiusComponents = True
        nTwoDimensionalShapeMetadata.RadiusComponentStartEndAtQuarterCount = 2
        nTwoDimensionalShapeMetadata.PartialArchCount = 1
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 3
        oDictionary.Add(ExtendedShapes.Ellipse, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 6
        nTwoDimensionalShapeMetadata.StraightLineCount = 3
        ' The ellipse with two vertical lines and two more straight lines in total; the arc
        ' requirements are the same.
        nTwoDimensionalShapeMetadata.RadiusLineCount = 3
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 1
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        nTwoDimensionalShapeMetadata.CompairIsConvex = True
        nTwoDimensionalShapeMetadata.IsConvex = False
        nTwoDimensionalShapeMetadata.CompairSameRadii = True
        nTwoDimensionalShapeMetadata.AllRadiiSame = False
        nTwoDimensionalShapeMetadata.PartialQuarterArchCount = 2
        nTwoDimensionalShapeMetadata.CompairStartEndRadiusComponents = True
        nTwoDimensionalShapeMetadata.RadiusComponentStartEndAtQuarterCount = 2
        nTwoDimensionalShapeMetadata.PartialArchCount = 1
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 3
        oDictionary.Add(ExtendedShapes.ExtendedEllipse, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 4
        nTwoDimensionalShapeMetadata.StraightLineCount = 2
        ' Two partial quarter arcs of unequal radius, with a horizontal and a vertical line and
        ' IsConvex False.
        nTwoDimensionalShapeMetadata.RadiusLineCount = 2
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 1
        nTwoDimensionalShapeMetadata.VerticalLineCount = 1
        nTwoDimensionalShapeMetadata.CompairIsConvex = True
        nTwoDimensionalShapeMetadata.IsConvex = False
        nTwoDimensionalShapeMetadata.CompairSameRadii = True
        nTwoDimensionalShapeMetadata.AllRadiiSame = False
        nTwoDimensionalShapeMetadata.PartialQuarterArchCount = 2
        nTwoDimensionalShapeMetadata.CompairStartEndRadiusComponents = True
        nTwoDimensionalShapeMetadata.RadiusComponentStartEndAtQuarterCount = 2
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 2
        oDictionary.Add(ExtendedShapes.QuarterEllipse, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 5
        nTwoDimensionalShapeMetadata.StraightLineCount = 3
        ' The quarter ellipse with a second vertical line.
        nTwoDimensionalShapeMetadata.RadiusLineCount = 2
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 1
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        nTwoDimensionalShapeMetadata.CompairIsConvex = True
        nTwoDimensionalShapeMetadata.IsConvex = False
        nTwoDimensionalShapeMetadata.CompairSameRadii = True
        nTwoDimensionalShapeMetadata.AllRadiiSame = False
        nTwoDimensionalShapeMetadata.PartialQuarterArchCount = 2
        nTwoDimensionalShapeMetadata.CompairStartEndRadiusComponents = True
        nTwoDimensionalShapeMetadata.RadiusComponentStartEndAtQuarterCount = 2
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 2
        oDictionary.Add(ExtendedShapes.ExtendedQuarterEllipse, nTwoDimensionalShapeMetadata)


        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        ' One radius and no arch class at all. An arc from 0 to 2 PI fits neither angle range in
        ' GenerateMetadataInformation, so it adds to no arch counter, which is what this entry
        ' expects.
        nTwoDimensionalShapeMetadata.LineCount = 1
        nTwoDimensionalShapeMetadata.RadiusLineCount = 1
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 1
        oDictionary.Add(ExtendedShapes.FullCircle, nTwoDimensionalShapeMetadata)


        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 4
        ' Four radii, but the arch counts cover only two of them. For a generated shape to match,
        ' the other two must be arcs whose angles do not both fall in one half-turn range, since
        ' GenerateMetadataInformation leaves those out of every arch counter.
        nTwoDimensionalShapeMetadata.RadiusLineCount = 4
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 4
        nTwoDimensionalShapeMetadata.PartialArchCount = 1
        nTwoDimensionalShapeMetadata.PartialInverseArchCount = 1
        oDictionary.Add(ExtendedShapes.FullOval, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 4
        ' Same basic counts as the TruncatedHip entry that follows, so only the optional checks
        ' tell the two apart.
        nTwoDimensionalShapeMetadata.StraightLineCount = 4
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 2
        nTwoDimensionalShapeMetadata.SlopedLineCount = 2
        ' The two sides run in opposite X directions, which keeps the truncated hip below, whose
        ' sides share one X direction, from matching here first.
        nTwoDimensionalShapeMetadata.CompairPositiveNegativeSlopedXLineCount = True
        nTwoDimensionalShapeMetadata.PositiveXSlopedLineCount = 1
        nTwoDimensionalShapeMetadata.NegativeXSlopedLineCount = 1
        oDictionary.Add(ExtendedShapes.Parallelogram, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 4
        nTwoDimensionalShapeMetadata.StraightLineCount = 4
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 2
        nTwoDimensionalShapeMetadata.SlopedLineCount = 2
        ' Same line counts as the parallelogram. This entry instead checks one component each at
        ' LeftSide, RightSide, Head and Sill and requires equal scanline gaps.
        nTwoDimensionalShapeMetadata.CompairComponentLocationCounts = True
        nTwoDimensionalShapeMetadata.CompairVerticalScanlineEquality = True
        nTwoDimensionalShapeMetadata.VerticalScanlinesEqual = True
        nTwoDimensionalShapeMetadata.ComponentLocationCounts.Add(ComponentLocations.LeftSide, 1)
        nTwoDimensionalShapeMetadata.ComponentLocationCounts.Add(ComponentLocations.RightSide, 1)
        nTwoDimensionalShapeMetadata.ComponentLocationCounts.Add(ComponentLocations.Head, 1)
        nTwoDimensionalShapeMetadata.ComponentLocationCounts.Add(ComponentLocations.Sill, 1)

        'Studies/Preliminary Guides/Custom Shapes/Studies/Two-dimensional Dynamic Shape Studies.xls

        oDictionary.Add(ExtendedShapes.TruncatedHip, nTwoDimensionalShapeMetadata)

        ' Every standard entry goes back in the one dictionary built above.
        Return oDictionary
    End Function
    ''' <summary>
    ''' Builds the rail templates the same way, with a new dictionary and new instances on each
    ''' call. Many entries here share their line counts, so they are told apart by sweep directions,
    ''' concentric-radius counts, quarter-angle ends, equal radii, location counts and the IsConvex
    ''' value.
    ''' </summary>
    Public Shared Function GetSnRRailExtendedShapesMetadataDictionary() As Generic.Dictionary(Of ExtendedShapes, TwoDimensionalShapeMetadata)
        Dim oDictionary As New Generic.Dictionary(Of ExtendedShapes, TwoDimensionalShapeMetadata)
        Dim nTwoDimensionalShapeMetadata As TwoDimensionalShapeMetadata

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 4
        nTwoDimensionalShapeMetadata.StraightLineCount = 4
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 2
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        ' Orientation check on, with the orientation left at NotSpecified. This entry only matches
        ' four-line rectangles whose X and Y extents agree within 0.001.
        nTwoDimensionalShapeMetadata.CompairGeneralOrientations = True
        oDictionary.Add(ExtendedShapes.StandardRect, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 4
        nTwoDimensionalShapeMetadata.StraightLineCount = 4
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 2
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        ' Matches only when the Y extent exceeds the X extent, which GenerateMetadataInformation
        ' reports as Vertical.
        nTwoDimensionalShapeMetadata.GeneralOrientation = GeneralOrientations.Vertical
        nTwoDimensionalShapeMetadata.CompairGeneralOrientations = True
        oDictionary.Add(ExtendedShapes.StandardVerticalRect, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 4
        nTwoDimensionalShapeMetadata.StraightLineCount = 4
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 2
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        ' Matches only when the X extent is the larger. Together with the two entries above, this
        ' splits four-line rectangles by proportion.
        nTwoDimensionalShapeMetadata.GeneralOrientation = GeneralOrientations.Horizontal
        nTwoDimensionalShapeMetadata.CompairGeneralOrientations = True
        oDictionary.Add(ExtendedShapes.StandardHorizontalRect, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 4
        nTwoDimensionalShapeMetadata.StraightLineCount = 2
        nTwoDimensionalShapeMetadata.RadiusLineCount = 2
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        nTwoDimensionalShapeMetadata.PartialArchCount = 2
        nTwoDimensionalShapeMetadata.ClockwiseRadiusLines = 1
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 1
        nTwoDimensionalShapeMetadata.CompairPartialToFull = False
        ' Two partial arches swept in opposite directions between two vertical lines. The
        ' concentric count of 2 is one pair of concentric arcs with different radii, counted in
        ' both orders.
        nTwoDimensionalShapeMetadata.ParallelRadiusComponents = 2
        nTwoDimensionalShapeMetadata.CompairParallelComponents = True
        oDictionary.Add(ExtendedShapes.ArchOutArchIn, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 4
        nTwoDimensionalShapeMetadata.StraightLineCount = 3
        nTwoDimensionalShapeMetadata.RadiusLineCount = 1
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 1
        nTwoDimensionalShapeMetadata.PartialArchCount = 1
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 1
        ' The arc sweeps counter-clockwise; this is the only difference from RectOutArchIn below.
        nTwoDimensionalShapeMetadata.CompairPartialToFull = False
        oDictionary.Add(ExtendedShapes.ArchOutRectIn, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 4
        nTwoDimensionalShapeMetadata.StraightLineCount = 3
        nTwoDimensionalShapeMetadata.RadiusLineCount = 1
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 1
        nTwoDimensionalShapeMetadata.PartialArchCount = 1
        ' Clockwise counterpart of ArchOutRectIn, with the same line and arch counts.
        nTwoDimensionalShapeMetadata.ClockwiseRadiusLines = 1
        nTwoDimensionalShapeMetadata.CompairPartialToFull = False
        oDictionary.Add(ExtendedShapes.RectOutArchIn, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 4
        nTwoDimensionalShapeMetadata.StraightLineCount = 2
        nTwoDimensionalShapeMetadata.RadiusLineCount = 2
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        ' Lower-range counterpart of ArchOutArchIn: two partial inverse arches, one pair of
        ' concentric arcs with different radii, and opposite sweeps.
        nTwoDimensionalShapeMetadata.PartialInverseArchCount = 2
        nTwoDimensionalShapeMetadata.ClockwiseRadiusLines = 1
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 1
        nTwoDimensionalShapeMetadata.CompairPartialToFull = False
        nTwoDimensionalShapeMetadata.ParallelRadiusComponents = 2
        nTwoDimensionalShapeMetadata.CompairParallelComponents = True
        oDictionary.Add(ExtendedShapes.InvArchOutInvArchIn, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 4
        nTwoDimensionalShapeMetadata.StraightLineCount = 3
        nTwoDimensionalShapeMetadata.RadiusLineCount = 1
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 1
        nTwoDimensionalShapeMetadata.PartialInverseArchCount = 1
        ' A partial inverse arch swept clockwise; it differs from RectOutInvArchIn below only in
        ' the sweep.
        nTwoDimensionalShapeMetadata.ClockwiseRadiusLines = 1
        nTwoDimensionalShapeMetadata.CompairPartialToFull = False
        oDictionary.Add(ExtendedShapes.InvArchOutRectIn, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 4
        nTwoDimensionalShapeMetadata.StraightLineCount = 3
        nTwoDimensionalShapeMetadata.RadiusLineCount = 1
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 1
        nTwoDimensionalShapeMetadata.PartialInverseArchCount = 1
        ' Counter-clockwise counterpart of InvArchOutRectIn.
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 1
        nTwoDimensionalShapeMetadata.CompairPartialToFull = False
        oDictionary.Add(ExtendedShapes.RectOutInvArchIn, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 4
        nTwoDimensionalShapeMetadata.StraightLineCount = 2
        nTwoDimensionalShapeMetadata.RadiusLineCount = 2
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        nTwoDimensionalShapeMetadata.PartialArchCount = 1
        nTwoDimensionalShapeMetadata.PartialInverseArchCount = 1
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 2
        nTwoDimensionalShapeMetadata.CompairPartialToFull = False
        ' One upper and one lower partial arch of exactly equal radius whose centers must differ,
        ' since RadiiShareCommonCenterPoint False is compared.
        nTwoDimensionalShapeMetadata.RadiiShareCommonCenterPoint = False
        nTwoDimensionalShapeMetadata.CompairSharedCommonCenterPoint = True
        nTwoDimensionalShapeMetadata.AllRadiiSame = True
        nTwoDimensionalShapeMetadata.CompairSameRadii = True
        oDictionary.Add(ExtendedShapes.ArchOutInvArchIn, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 8
        nTwoDimensionalShapeMetadata.StraightLineCount = 2
        nTwoDimensionalShapeMetadata.RadiusLineCount = 6
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        ' Six equal radii: two partial arches and four partial lower-quarter arcs, three swept
        ' each way. Exactly four of the radii must start or end on a multiple of PI / 2.
        nTwoDimensionalShapeMetadata.PartialArchCount = 2
        nTwoDimensionalShapeMetadata.PartialInverseQuarterArchCount = 4
        nTwoDimensionalShapeMetadata.ClockwiseRadiusLines = 3
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 3
        nTwoDimensionalShapeMetadata.CompairPartialToFull = False
        nTwoDimensionalShapeMetadata.RadiusComponentStartEndAtQuarterCount = 4
        nTwoDimensionalShapeMetadata.CompairStartEndRadiusComponents = True
        nTwoDimensionalShapeMetadata.AllRadiiSame = True
        nTwoDimensionalShapeMetadata.CompairSameRadii = True
        oDictionary.Add(ExtendedShapes.OgeeOutOgeeIn, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 6
        nTwoDimensionalShapeMetadata.StraightLineCount = 3
        nTwoDimensionalShapeMetadata.RadiusLineCount = 3
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 1
        nTwoDimensionalShapeMetadata.PartialArchCount = 1
        nTwoDimensionalShapeMetadata.PartialInverseQuarterArchCount = 2
        ' Two clockwise and one counter-clockwise radius. The split in the other direction is what
        ' identifies RectOutOgeeIn below.
        nTwoDimensionalShapeMetadata.ClockwiseRadiusLines = 2
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 1
        nTwoDimensionalShapeMetadata.CompairPartialToFull = False
        nTwoDimensionalShapeMetadata.RadiusComponentStartEndAtQuarterCount = 2
        nTwoDimensionalShapeMetadata.CompairStartEndRadiusComponents = True
        nTwoDimensionalShapeMetadata.AllRadiiSame = True
        nTwoDimensionalShapeMetadata.CompairSameRadii = True
        oDictionary.Add(ExtendedShapes.OgeeOutRectIn, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 6
        nTwoDimensionalShapeMetadata.StraightLineCount = 3
        nTwoDimensionalShapeMetadata.RadiusLineCount = 3
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 1
        nTwoDimensionalShapeMetadata.PartialArchCount = 1
        nTwoDimensionalShapeMetadata.PartialInverseQuarterArchCount = 2
        ' The ogee entry above with the sweep split reversed: one clockwise and two
        ' counter-clockwise radii.
        nTwoDimensionalShapeMetadata.ClockwiseRadiusLines = 1
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 2
        nTwoDimensionalShapeMetadata.CompairPartialToFull = False
        nTwoDimensionalShapeMetadata.RadiusComponentStartEndAtQuarterCount = 2
        nTwoDimensionalShapeMetadata.CompairStartEndRadiusComponents = True
        nTwoDimensionalShapeMetadata.AllRadiiSame = True
        nTwoDimensionalShapeMetadata.CompairSameRadii = True
        oDictionary.Add(ExtendedShapes.RectOutOgeeIn, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 5
        nTwoDimensionalShapeMetadata.StraightLineCount = 3
        nTwoDimensionalShapeMetadata.RadiusLineCount = 2
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 1
        nTwoDimensionalShapeMetadata.PartialQuarterArchCount = 1
        nTwoDimensionalShapeMetadata.PartialInverseQuarterArchCount = 1
        nTwoDimensionalShapeMetadata.ClockwiseRadiusLines = 1
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 1
        nTwoDimensionalShapeMetadata.CompairPartialToFull = False
        nTwoDimensionalShapeMetadata.RadiusComponentStartEndAtQuarterCount = 2
        nTwoDimensionalShapeMetadata.CompairStartEndRadiusComponents = True
        ' Identical to RectOutHalfOgeeIn below except that IsConvex must be False, so the chord
        ' test alone separates the two.
        nTwoDimensionalShapeMetadata.CompairIsConvex = True
        nTwoDimensionalShapeMetadata.IsConvex = False
        nTwoDimensionalShapeMetadata.AllRadiiSame = True
        nTwoDimensionalShapeMetadata.CompairSameRadii = True
        oDictionary.Add(ExtendedShapes.HalfOgeeOutRectIn, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 5
        nTwoDimensionalShapeMetadata.StraightLineCount = 3
        nTwoDimensionalShapeMetadata.RadiusLineCount = 2
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 1
        nTwoDimensionalShapeMetadata.PartialQuarterArchCount = 1
        nTwoDimensionalShapeMetadata.PartialInverseQuarterArchCount = 1
        nTwoDimensionalShapeMetadata.ClockwiseRadiusLines = 1
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 1
        nTwoDimensionalShapeMetadata.CompairPartialToFull = False
        nTwoDimensionalShapeMetadata.RadiusComponentStartEndAtQuarterCount = 2
        nTwoDimensionalShapeMetadata.CompairStartEndRadiusComponents = True
        nTwoDimensionalShapeMetadata.CompairIsConvex = True
        ' IsConvex must be True, meaning at least one neighbouring chord in the generated shape
        ' gave an even crossing number.
        nTwoDimensionalShapeMetadata.IsConvex = True
        nTwoDimensionalShapeMetadata.AllRadiiSame = True
        nTwoDimensionalShapeMetadata.CompairSameRadii = True
        oDictionary.Add(ExtendedShapes.RectOutHalfOgeeIn, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 8
        nTwoDimensionalShapeMetadata.StraightLineCount = 2
        nTwoDimensionalShapeMetadata.RadiusLineCount = 6
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        ' Mirror of OgeeOutOgeeIn in angle range: two partial inverse arches and four partial
        ' upper-quarter arcs, all of equal radius.
        nTwoDimensionalShapeMetadata.PartialInverseArchCount = 2
        nTwoDimensionalShapeMetadata.PartialQuarterArchCount = 4
        nTwoDimensionalShapeMetadata.ClockwiseRadiusLines = 3
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 3
        nTwoDimensionalShapeMetadata.CompairPartialToFull = False
        nTwoDimensionalShapeMetadata.RadiusComponentStartEndAtQuarterCount = 4
        nTwoDimensionalShapeMetadata.CompairStartEndRadiusComponents = True
        nTwoDimensionalShapeMetadata.AllRadiiSame = True
        nTwoDimensionalShapeMetadata.CompairSameRadii = True
        oDictionary.Add(ExtendedShapes.InvOgeeOutInvOgeeIn, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 6
        nTwoDimensionalShapeMetadata.StraightLineCount = 3
        nTwoDimensionalShapeMetadata.RadiusLineCount = 3
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 1
        nTwoDimensionalShapeMetadata.PartialInverseArchCount = 1
        nTwoDimensionalShapeMetadata.PartialQuarterArchCount = 2
        ' One clockwise and two counter-clockwise equal radii; this sweep split separates it from
        ' RectOutInvOgeeIn below.
        nTwoDimensionalShapeMetadata.ClockwiseRadiusLines = 1
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 2
        nTwoDimensionalShapeMetadata.CompairPartialToFull = False
        nTwoDimensionalShapeMetadata.RadiusComponentStartEndAtQuarterCount = 2
        nTwoDimensionalShapeMetadata.CompairStartEndRadiusComponents = True
        nTwoDimensionalShapeMetadata.AllRadiiSame = True
        nTwoDimensionalShapeMetadata.CompairSameRadii = True
        oDictionary.Add(ExtendedShapes.InvOgeeOutRectIn, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 6
        nTwoDimensionalShapeMetadata.StraightLineCount = 3
        nTwoDimensionalShapeMetadata.RadiusLineCount = 3
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 1
        nTwoDimensionalShapeMetadata.PartialInverseArchCount = 1
        nTwoDimensionalShapeMetadata.PartialQuarterArchCount = 2
        ' Two clockwise and one counter-clockwise radius, otherwise the same as InvOgeeOutRectIn.
        nTwoDimensionalShapeMetadata.ClockwiseRadiusLines = 2
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 1
        nTwoDimensionalShapeMetadata.CompairPartialToFull = False
        nTwoDimensionalShapeMetadata.RadiusComponentStartEndAtQuarterCount = 2
        nTwoDimensionalShapeMetadata.CompairStartEndRadiusComponents = True
        nTwoDimensionalShapeMetadata.AllRadiiSame = True
        nTwoDimensionalShapeMetadata.CompairSameRadii = True
        oDictionary.Add(ExtendedShapes.RectOutInvOgeeIn, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 8
        nTwoDimensionalShapeMetadata.StraightLineCount = 2
        nTwoDimensionalShapeMetadata.RadiusLineCount = 6
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        nTwoDimensionalShapeMetadata.PartialArchCount = 1
        nTwoDimensionalShapeMetadata.PartialInverseArchCount = 1
        nTwoDimensionalShapeMetadata.PartialQuarterArchCount = 2
        nTwoDimensionalShapeMetadata.PartialInverseQuarterArchCount = 2
        ' One arc of each of four classes plus one more of each quarter class, with four clockwise
        ' and two counter-clockwise radii.
        nTwoDimensionalShapeMetadata.ClockwiseRadiusLines = 4
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 2
        nTwoDimensionalShapeMetadata.CompairPartialToFull = False
        nTwoDimensionalShapeMetadata.RadiusComponentStartEndAtQuarterCount = 4
        nTwoDimensionalShapeMetadata.CompairStartEndRadiusComponents = True
        nTwoDimensionalShapeMetadata.AllRadiiSame = True
        nTwoDimensionalShapeMetadata.CompairSameRadii = True
        oDictionary.Add(ExtendedShapes.OgeeOutInvOgeeIn, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 8
        nTwoDimensionalShapeMetadata.StraightLineCount = 2
        nTwoDimensionalShapeMetadata.RadiusLineCount = 6
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        nTwoDimensionalShapeMetadata.PartialArchCount = 1
        nTwoDimensionalShapeMetadata.PartialInverseArchCount = 1
        nTwoDimensionalShapeMetadata.PartialQuarterArchCount = 2
        nTwoDimensionalShapeMetadata.PartialInverseQuarterArchCount = 2
        ' The same arc counts as OgeeOutInvOgeeIn with the sweep split reversed.
        nTwoDimensionalShapeMetadata.ClockwiseRadiusLines = 2
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 4
        nTwoDimensionalShapeMetadata.CompairPartialToFull = False
        nTwoDimensionalShapeMetadata.RadiusComponentStartEndAtQuarterCount = 4
        nTwoDimensionalShapeMetadata.CompairStartEndRadiusComponents = True
        nTwoDimensionalShapeMetadata.AllRadiiSame = True
        nTwoDimensionalShapeMetadata.CompairSameRadii = True
        oDictionary.Add(ExtendedShapes.InvOgeeOutOgeeIn, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 6
        nTwoDimensionalShapeMetadata.StraightLineCount = 2
        nTwoDimensionalShapeMetadata.RadiusLineCount = 4
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        nTwoDimensionalShapeMetadata.PartialArchCount = 2
        nTwoDimensionalShapeMetadata.PartialInverseArchCount = 2
        nTwoDimensionalShapeMetadata.ClockwiseRadiusLines = 2
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 2
        nTwoDimensionalShapeMetadata.CompairPartialToFull = False
        ' Four radii as two partial and two partial inverse arches, identified by requiring equal
        ' scanline gaps.
        nTwoDimensionalShapeMetadata.CompairVerticalScanlineEquality = True
        nTwoDimensionalShapeMetadata.VerticalScanlinesEqual = True
        oDictionary.Add(ExtendedShapes.FrenchOgeeOutFrenchOgeeIn, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 5
        nTwoDimensionalShapeMetadata.StraightLineCount = 3
        nTwoDimensionalShapeMetadata.RadiusLineCount = 2
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 1
        nTwoDimensionalShapeMetadata.PartialArchCount = 1
        nTwoDimensionalShapeMetadata.PartialInverseArchCount = 1
        nTwoDimensionalShapeMetadata.ClockwiseRadiusLines = 1
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 1
        nTwoDimensionalShapeMetadata.CompairPartialToFull = False
        nTwoDimensionalShapeMetadata.ComponentLocationCounts.Add(ComponentLocations.LeftSide, 1)
        nTwoDimensionalShapeMetadata.ComponentLocationCounts.Add(ComponentLocations.RightSide, 1)
        ' Two Head components and one Sill here, and the reverse in RectOutFrenchOgeeIn below; the
        ' location counts are the only difference.
        nTwoDimensionalShapeMetadata.ComponentLocationCounts.Add(ComponentLocations.Head, 2)
        nTwoDimensionalShapeMetadata.ComponentLocationCounts.Add(ComponentLocations.Sill, 1)
        nTwoDimensionalShapeMetadata.CompairComponentLocationCounts = True
        oDictionary.Add(ExtendedShapes.FrenchOgeeOutRectIn, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 5
        nTwoDimensionalShapeMetadata.StraightLineCount = 3
        nTwoDimensionalShapeMetadata.RadiusLineCount = 2
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 1
        nTwoDimensionalShapeMetadata.PartialArchCount = 1
        nTwoDimensionalShapeMetadata.PartialInverseArchCount = 1
        nTwoDimensionalShapeMetadata.ClockwiseRadiusLines = 1
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 1
        nTwoDimensionalShapeMetadata.CompairPartialToFull = False
        nTwoDimensionalShapeMetadata.ComponentLocationCounts.Add(ComponentLocations.LeftSide, 1)
        nTwoDimensionalShapeMetadata.ComponentLocationCounts.Add(ComponentLocations.RightSide, 1)
        nTwoDimensionalShapeMetadata.ComponentLocationCounts.Add(ComponentLocations.Head, 1)
        ' Two Sill components and one Head, which distinguishes it from FrenchOgeeOutRectIn above.
        nTwoDimensionalShapeMetadata.ComponentLocationCounts.Add(ComponentLocations.Sill, 2)
        nTwoDimensionalShapeMetadata.CompairComponentLocationCounts = True
        oDictionary.Add(ExtendedShapes.RectOutFrenchOgeeIn, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 8
        nTwoDimensionalShapeMetadata.StraightLineCount = 6
        nTwoDimensionalShapeMetadata.RadiusLineCount = 2
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        ' Four horizontal and two vertical lines with one partial arch and one partial inverse
        ' arch, both swept counter-clockwise.
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 4
        nTwoDimensionalShapeMetadata.PartialArchCount = 1
        nTwoDimensionalShapeMetadata.PartialInverseArchCount = 1
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 2
        nTwoDimensionalShapeMetadata.CompairPartialToFull = False
        oDictionary.Add(ExtendedShapes.BulletRail, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 4
        nTwoDimensionalShapeMetadata.StraightLineCount = 2
        nTwoDimensionalShapeMetadata.RadiusLineCount = 2
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        nTwoDimensionalShapeMetadata.PartialArchCount = 1
        nTwoDimensionalShapeMetadata.PartialInverseArchCount = 1
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 2
        nTwoDimensionalShapeMetadata.CompairPartialToFull = False
        ' The two arcs must share a center within 0.001. Equal radius is not checked here, so the
        ' arcs may differ in size.
        nTwoDimensionalShapeMetadata.RadiiShareCommonCenterPoint = True
        nTwoDimensionalShapeMetadata.CompairSharedCommonCenterPoint = True
        oDictionary.Add(ExtendedShapes.TrueCircleRail, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 6
        nTwoDimensionalShapeMetadata.StraightLineCount = 6
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        ' Straight lines only, four of them sloped, with IsConvex required to be False.
        nTwoDimensionalShapeMetadata.SlopedLineCount = 4
        nTwoDimensionalShapeMetadata.CompairIsConvex = True
        nTwoDimensionalShapeMetadata.IsConvex = False
        oDictionary.Add(ExtendedShapes.PeakedOutInvPeakedIn, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 8
        nTwoDimensionalShapeMetadata.StraightLineCount = 6
        nTwoDimensionalShapeMetadata.RadiusLineCount = 2
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 4
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        nTwoDimensionalShapeMetadata.PartialArchCount = 2
        nTwoDimensionalShapeMetadata.ClockwiseRadiusLines = 1
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 1
        nTwoDimensionalShapeMetadata.CompairPartialToFull = False
        ' ParallelRadiusComponents is filled but its flag is not set here, so the value only
        ' counts when the other metadata sets CompairParallelComponents.
        nTwoDimensionalShapeMetadata.ParallelRadiusComponents = 2
        oDictionary.Add(ExtendedShapes.ArchDefRectOutArchDefRectIn, nTwoDimensionalShapeMetadata)


        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 4
        nTwoDimensionalShapeMetadata.StraightLineCount = 2
        nTwoDimensionalShapeMetadata.RadiusLineCount = 2
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        nTwoDimensionalShapeMetadata.PartialQuarterArchCount = 2
        nTwoDimensionalShapeMetadata.ClockwiseRadiusLines = 1
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 1
        nTwoDimensionalShapeMetadata.CompairPartialToFull = False
        ' Two partial quarter arcs swept in opposite directions that must form one concentric pair
        ' of different radii.
        nTwoDimensionalShapeMetadata.ParallelRadiusComponents = 2
        nTwoDimensionalShapeMetadata.CompairParallelComponents = True
        oDictionary.Add(ExtendedShapes.QuarterArchOutQuarterArchIn, nTwoDimensionalShapeMetadata)


        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 4
        nTwoDimensionalShapeMetadata.StraightLineCount = 3
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 1
        nTwoDimensionalShapeMetadata.RadiusLineCount = 1
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        nTwoDimensionalShapeMetadata.PartialQuarterArchCount = 1
        ' One clockwise partial quarter arc with three straight lines.
        nTwoDimensionalShapeMetadata.ClockwiseRadiusLines = 1
        nTwoDimensionalShapeMetadata.CompairPartialToFull = False
        oDictionary.Add(ExtendedShapes.RectOutQuarterArchIn, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 4
        nTwoDimensionalShapeMetadata.StraightLineCount = 4
        ' Slope-direction counts and a Vertical orientation are filled, but none of their flags
        ' are set. Against generated metadata only the basic counts decide, and the
        ' VerticalLineCount of 0 only restates the default.
        nTwoDimensionalShapeMetadata.VerticalLineCount = 0
        nTwoDimensionalShapeMetadata.PositiveXSlopedLineCount = 2
        nTwoDimensionalShapeMetadata.PositiveYSlopedLineCount = 1
        nTwoDimensionalShapeMetadata.NegativeYSlopedLineCount = 1
        nTwoDimensionalShapeMetadata.SlopedLineCount = 2
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 2
        nTwoDimensionalShapeMetadata.GeneralOrientation = GeneralOrientations.Vertical
        'Studies/Preliminary Guides/Custom Shapes/Studies/Two-dimensional Dynamic Shape Studies.xls
        oDictionary.Add(ExtendedShapes.TruncatedHipStile, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 5
        nTwoDimensionalShapeMetadata.StraightLineCount = 5
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 1
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        nTwoDimensionalShapeMetadata.SlopedLineCount = 2
        nTwoDimensionalShapeMetadata.PositiveXSlopedLineCount = 0
        nTwoDimensionalShapeMetadata.PositiveYSlopedLineCount = 1
        nTwoDimensionalShapeMetadata.NegativeXSlopedLineCount = 2
        nTwoDimensionalShapeMetadata.NegativeYSlopedLineCount = 1
        ' Requires IsConvex True, equal scanline gaps and five locations, with the two sloped
        ' lines at LeftSill and RightSill. The X and Y direction counts are filled without their
        ' flags.
        nTwoDimensionalShapeMetadata.CompairIsConvex = True
        nTwoDimensionalShapeMetadata.IsConvex = True
        nTwoDimensionalShapeMetadata.CompairVerticalScanlineEquality = True
        nTwoDimensionalShapeMetadata.VerticalScanlinesEqual = True
        nTwoDimensionalShapeMetadata.CompairComponentLocationCounts = True
        nTwoDimensionalShapeMetadata.ComponentLocationCounts.Add(ComponentLocations.LeftSide, 1)
        nTwoDimensionalShapeMetadata.ComponentLocationCounts.Add(ComponentLocations.Head, 1)
        nTwoDimensionalShapeMetadata.ComponentLocationCounts.Add(ComponentLocations.RightSide, 1)
        nTwoDimensionalShapeMetadata.ComponentLocationCounts.Add(ComponentLocations.RightSill, 1)
        nTwoDimensionalShapeMetadata.ComponentLocationCounts.Add(ComponentLocations.LeftSill, 1)
        'Studies/Preliminary Guides/Custom Shapes/Studies/Two-dimensional Dynamic Shape Studies.xls
        oDictionary.Add(ExtendedShapes.RectOutPeakIn, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 6
        nTwoDimensionalShapeMetadata.StraightLineCount = 4
        nTwoDimensionalShapeMetadata.RadiusLineCount = 2
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 2
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        nTwoDimensionalShapeMetadata.FullInverseQuarterArchCount = 1
        nTwoDimensionalShapeMetadata.FullQuarterArchCount = 1
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 2
        ' A full quarter arch and a full inverse quarter arch, with CompairPartialToFull set True
        ' explicitly. The radii must be equal but have different centers, and IsConvex must be
        ' True.
        nTwoDimensionalShapeMetadata.CompairPartialToFull = True
        nTwoDimensionalShapeMetadata.CompairSameRadii = True
        nTwoDimensionalShapeMetadata.AllRadiiSame = True
        nTwoDimensionalShapeMetadata.CompairSharedCommonCenterPoint = True
        nTwoDimensionalShapeMetadata.RadiiShareCommonCenterPoint = False
        nTwoDimensionalShapeMetadata.CompairIsConvex = True
        nTwoDimensionalShapeMetadata.IsConvex = True
        nTwoDimensionalShapeMetadata.CompairVerticalScanlineEquality = False
        oDictionary.Add(ExtendedShapes.RectHalfCircleOutRectHalfCircleIn, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 8
        nTwoDimensionalShapeMetadata.StraightLineCount = 6
        nTwoDimensionalShapeMetadata.RadiusLineCount = 2
        ' Same radius requirements as RectHalfCircleOutRectHalfCircleIn, but with four vertical
        ' lines and eight components in total.
        nTwoDimensionalShapeMetadata.VerticalLineCount = 4
        nTwoDimensionalShapeMetadata.HorizontalLineCount = 2
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 2
        nTwoDimensionalShapeMetadata.FullInverseQuarterArchCount = 1
        nTwoDimensionalShapeMetadata.FullQuarterArchCount = 1
        nTwoDimensionalShapeMetadata.CompairPartialToFull = True
        nTwoDimensionalShapeMetadata.CompairSameRadii = True
        nTwoDimensionalShapeMetadata.AllRadiiSame = True
        nTwoDimensionalShapeMetadata.CompairSharedCommonCenterPoint = True
        nTwoDimensionalShapeMetadata.RadiiShareCommonCenterPoint = False
        nTwoDimensionalShapeMetadata.CompairIsConvex = True
        nTwoDimensionalShapeMetadata.IsConvex = True
        nTwoDimensionalShapeMetadata.CompairVerticalScanlineEquality = False
        oDictionary.Add(ExtendedShapes.RectHalfOvalOutRectHalfOvalIn, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 8
        nTwoDimensionalShapeMetadata.RadiusLineCount = 6
        nTwoDimensionalShapeMetadata.StraightLineCount = 2
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        nTwoDimensionalShapeMetadata.ClockwiseRadiusLines = 3
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 3
        nTwoDimensionalShapeMetadata.CompairParallelComponents = True
        ' ParallelRadiusComponents of 6 means three unordered concentric pairs with differing
        ' radii, each counted in both orders. The location dictionary is replaced with a
        ' collection-initialised one instead of being filled with Add.
        nTwoDimensionalShapeMetadata.ParallelRadiusComponents = 6
        nTwoDimensionalShapeMetadata.PartialQuarterArchCount = 4
        nTwoDimensionalShapeMetadata.PartialArchCount = 2
        nTwoDimensionalShapeMetadata.RadiusComponentStartEndAtQuarterCount = 2
        nTwoDimensionalShapeMetadata.CompairSameRadii = True
        nTwoDimensionalShapeMetadata.AllRadiiSame = False
        nTwoDimensionalShapeMetadata.CompairSharedCommonCenterPoint = True
        nTwoDimensionalShapeMetadata.RadiiShareCommonCenterPoint = False
        nTwoDimensionalShapeMetadata.CompairStartEndRadiusComponents = True
        nTwoDimensionalShapeMetadata.CompairComponentLocationCounts = True
        nTwoDimensionalShapeMetadata.ComponentLocationCounts = New Generic.Dictionary(Of ComponentLocations, Integer) From {{ComponentLocations.LeftSide, 1}, {ComponentLocations.RightSide, 1}, {ComponentLocations.Head, 3}, {ComponentLocations.Sill, 3}}
        nTwoDimensionalShapeMetadata.CompairVerticalScanlineEquality = True
        nTwoDimensionalShapeMetadata.VerticalScanlinesEqual = True
        oDictionary.Add(ExtendedShapes.EllipticalEyebrowOutEllipseIn, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 6
        nTwoDimensionalShapeMetadata.RadiusLineCount = 4
        nTwoDimensionalShapeMetadata.StraightLineCount = 2
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        nTwoDimensionalShapeMetadata.ClockwiseRadiusLines = 3
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 1
        nTwoDimensionalShapeMetadata.CompairParallelComponents = True
        ' Four radii, three of them clockwise, with one concentric pair of different radii.
        ' Exactly one Head component and three Sill components are required.
        nTwoDimensionalShapeMetadata.ParallelRadiusComponents = 2
        nTwoDimensionalShapeMetadata.PartialQuarterArchCount = 2
        nTwoDimensionalShapeMetadata.PartialArchCount = 2
        nTwoDimensionalShapeMetadata.RadiusComponentStartEndAtQuarterCount = 2
        nTwoDimensionalShapeMetadata.CompairSameRadii = True
        nTwoDimensionalShapeMetadata.AllRadiiSame = False
        nTwoDimensionalShapeMetadata.CompairSharedCommonCenterPoint = True
        nTwoDimensionalShapeMetadata.RadiiShareCommonCenterPoint = False
        nTwoDimensionalShapeMetadata.CompairStartEndRadiusComponents = True
        nTwoDimensionalShapeMetadata.CompairComponentLocationCounts = True
        nTwoDimensionalShapeMetadata.ComponentLocationCounts = New Generic.Dictionary(Of ComponentLocations, Integer) From {{ComponentLocations.LeftSide, 1}, {ComponentLocations.RightSide, 1}, {ComponentLocations.Head, 1}, {ComponentLocations.Sill, 3}}
        nTwoDimensionalShapeMetadata.CompairVerticalScanlineEquality = True
        nTwoDimensionalShapeMetadata.VerticalScanlinesEqual = True
        oDictionary.Add(ExtendedShapes.ArchOutEllipseIn, nTwoDimensionalShapeMetadata)


        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 5
        nTwoDimensionalShapeMetadata.ClockwiseRadiusLines = 2
        nTwoDimensionalShapeMetadata.ComponentLocationCounts = New Generic.Dictionary(Of ComponentLocations, Integer) From {{ComponentLocations.LeftSide, 1}, {ComponentLocations.RightSide, 1}, {ComponentLocations.Head, 1}, {ComponentLocations.Sill, 2}}
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 1
        nTwoDimensionalShapeMetadata.ParallelRadiusComponents = 2
        ' Three partial quarter arcs, two of them clockwise, with one concentric pair of different
        ' radii. All three must start or end on a multiple of PI / 2.
        nTwoDimensionalShapeMetadata.PartialQuarterArchCount = 3
        nTwoDimensionalShapeMetadata.RadiusComponentStartEndAtQuarterCount = 3
        nTwoDimensionalShapeMetadata.RadiusLineCount = 3
        nTwoDimensionalShapeMetadata.StraightLineCount = 2
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        nTwoDimensionalShapeMetadata.RadiiShareCommonCenterPoint = False
        nTwoDimensionalShapeMetadata.CompairComponentLocationCounts = True
        nTwoDimensionalShapeMetadata.CompairParallelComponents = True
        nTwoDimensionalShapeMetadata.CompairSameRadii = True
        nTwoDimensionalShapeMetadata.AllRadiiSame = False
        nTwoDimensionalShapeMetadata.CompairSharedCommonCenterPoint = True
        nTwoDimensionalShapeMetadata.CompairStartEndRadiusComponents = True
        oDictionary.Add(ExtendedShapes.QuarterArchOutQuarterEllipseIn, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 6
        nTwoDimensionalShapeMetadata.ClockwiseRadiusLines = 2
        nTwoDimensionalShapeMetadata.ComponentLocationCounts = New Generic.Dictionary(Of ComponentLocations, Integer) From {{ComponentLocations.LeftSide, 1}, {ComponentLocations.RightSide, 1}, {ComponentLocations.Head, 2}, {ComponentLocations.Sill, 2}}
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 2
        nTwoDimensionalShapeMetadata.ParallelRadiusComponents = 4
        ' Four partial quarter arcs forming two concentric pairs of different radii; exactly three
        ' of the four must end on a quarter angle.
        nTwoDimensionalShapeMetadata.PartialQuarterArchCount = 4
        nTwoDimensionalShapeMetadata.RadiusComponentStartEndAtQuarterCount = 3
        nTwoDimensionalShapeMetadata.RadiusLineCount = 4
        nTwoDimensionalShapeMetadata.StraightLineCount = 2
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        nTwoDimensionalShapeMetadata.RadiiShareCommonCenterPoint = False
        nTwoDimensionalShapeMetadata.CompairComponentLocationCounts = True
        nTwoDimensionalShapeMetadata.CompairParallelComponents = True
        nTwoDimensionalShapeMetadata.CompairSameRadii = True
        nTwoDimensionalShapeMetadata.AllRadiiSame = False
        nTwoDimensionalShapeMetadata.CompairSharedCommonCenterPoint = True
        nTwoDimensionalShapeMetadata.CompairStartEndRadiusComponents = True
        oDictionary.Add(ExtendedShapes.QuarterEllipticalEyebrowOutQuarterEllipseIn, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 6
        nTwoDimensionalShapeMetadata.RadiusLineCount = 4
        nTwoDimensionalShapeMetadata.StraightLineCount = 2
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        nTwoDimensionalShapeMetadata.ClockwiseRadiusLines = 2
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 2
        nTwoDimensionalShapeMetadata.CompairParallelComponents = True
        nTwoDimensionalShapeMetadata.ParallelRadiusComponents = 4
        nTwoDimensionalShapeMetadata.PartialQuarterArchCount = 4
        nTwoDimensionalShapeMetadata.PartialArchCount = 0
        ' Like the entry above, except that only one radius may end on a quarter angle. The
        ' quadrant-span check also requires all four radii to be single-quadrant segments.
        nTwoDimensionalShapeMetadata.RadiusComponentStartEndAtQuarterCount = 1
        nTwoDimensionalShapeMetadata.CompairSameRadii = True
        nTwoDimensionalShapeMetadata.AllRadiiSame = False
        nTwoDimensionalShapeMetadata.CompairSharedCommonCenterPoint = True
        nTwoDimensionalShapeMetadata.RadiiShareCommonCenterPoint = False
        nTwoDimensionalShapeMetadata.CompairStartEndRadiusComponents = True
        nTwoDimensionalShapeMetadata.CompairComponentLocationCounts = True
        nTwoDimensionalShapeMetadata.ComponentLocationCounts = New Generic.Dictionary(Of ComponentLocations, Integer) From {{ComponentLocations.LeftSide, 1}, {ComponentLocations.RightSide, 1}, {ComponentLocations.Head, 2}, {ComponentLocations.Sill, 2}}
        nTwoDimensionalShapeMetadata.CompareQuadrantRadiusCount = True
        nTwoDimensionalShapeMetadata.SingleQuadrantRadiusCount = 4
        oDictionary.Add(ExtendedShapes.QtrEllipticalEyebrowOutQtrEllipticalMajorEyebrowIn, nTwoDimensionalShapeMetadata)

        nTwoDimensionalShapeMetadata = New TwoDimensionalShapeMetadata
        nTwoDimensionalShapeMetadata.LineCount = 5
        nTwoDimensionalShapeMetadata.RadiusLineCount = 3
        nTwoDimensionalShapeMetadata.StraightLineCount = 2
        nTwoDimensionalShapeMetadata.VerticalLineCount = 2
        nTwoDimensionalShapeMetadata.ClockwiseRadiusLines = 2
        nTwoDimensionalShapeMetadata.CounterClockwiseRadiusLines = 1
        nTwoDimensionalShapeMetadata.CompairParallelComponents = True
        nTwoDimensionalShapeMetadata.ParallelRadiusComponents = 2
        nTwoDimensionalShapeMetadata.PartialQuarterArchCount = 3
        nTwoDimensionalShapeMetadata.PartialArchCount = 0
        ' Three partial quarter arcs with one quarter-angle end; the span check requires all three
        ' to be single-quadrant segments and none to span more.
        nTwoDimensionalShapeMetadata.RadiusComponentStartEndAtQuarterCount = 1
        nTwoDimensionalShapeMetadata.CompairSameRadii = True
        nTwoDimensionalShapeMetadata.AllRadiiSame = False
        nTwoDimensionalShapeMetadata.CompairSharedCommonCenterPoint = True
        nTwoDimensionalShapeMetadata.RadiiShareCommonCenterPoint = False
        nTwoDimensionalShapeMetadata.CompairStartEndRadiusComponents = True
        nTwoDimensionalShapeMetadata.CompairComponentLocationCounts = True
        nTwoDimensionalShapeMetadata.ComponentLocationCounts = New Generic.Dictionary(Of ComponentLocations, Integer) From {{ComponentLocations.LeftSide, 1}, {ComponentLocations.RightSide, 1}, {ComponentLocations.Head, 1}, {ComponentLocations.Sill, 2}}
        nTwoDimensionalShapeMetadata.CompareQuadrantRadiusCount = True
        nTwoDimensionalShapeMetadata.SingleQuadrantRadiusCount = 3
        oDictionary.Add(ExtendedShapes.QuarterArchOutQuarterEllipticalMajorEyebrowIn, nTwoDimensionalShapeMetadata)

        Return oDictionary
    End Function

    ''' <summary>
    ''' Builds metadata from a drawing's components in one pass. Each component is counted, used to
    ''' stretch the bounding box, classified by type and tallied by location, then compared with
    ''' every other component for shared centers, equal radii and the neighbouring-chord test. After
    ''' the loop, the bounding box drives the scanline test and the orientation, while the Compair
    ''' flags on the result keep their defaults.
    ''' </summary>
    Public Shared Function GenerateMetadataInformation(ByVal SourceADP As AAdvacnedDrawingParametric) As TwoDimensionalShapeMetadata
        Dim nTwoDimensionalShapeMetadata As New TwoDimensionalShapeMetadata
        ' The bounds start at the opposite extremes so that the first component's coordinates
        ' replace them; if no Line or Radius component is seen they keep these values.
        Dim iMinX_AllComponents As Double = Double.MaxValue 'MinX
        Dim iMinY_AllComponents As Double = Double.MaxValue 'MinY
        Dim iMaxX_AllComponents As Double = Double.MinValue 'MaxX
        Dim iMaxY_AllComponents As Double = Double.MinValue 'MaxY
        ' iTotalheight is later set to the X extent and iTotalWidth to the Y extent. Both start at
        ' Double.MinValue and keep it when no bounds were found.
        Dim iTotalWidth As Double = Double.MinValue 'Used for general orientation determination
        Dim iTotalheight As Double = Double.MinValue 'Used for general orientation determination
        ' Holds the center of the first radius seen; PointD.Empty here marks that none has been
        ' recorded yet.
        Dim oFirstRadiusComponentCenterPoint As PointD = PointD.Empty
        Dim oComponents As List(Of IComponent) = SourceADP.Components
        ' Vertex list used by the crossing-number chord test in the pairwise loop.
        Dim aVerticies() As PointD = SourceADP.GetAllVerticies

        For Each nIComponent As IComponent In oComponents
            With nTwoDimensionalShapeMetadata
                ' Counted before the type switch, so every component adds one whatever its type.
                .LineCount += 1
            End With 'line count
            Select Case nIComponent.ComponentType
                Case ComponentTypes.Line
                    Dim nLineComponent As LineComponent = CType(nIComponent, LineComponent)
                    ' A line widens the box by both end points. No point of a straight segment can
                    ' lie outside its ends, so this covers the whole line.
                    If nIComponent.StartPoint.X < iMinX_AllComponents Then
                        iMinX_AllComponents = nIComponent.StartPoint.X
                    End If
                    If nIComponent.EndPoint.X < iMinX_AllComponents Then
                        iMinX_AllComponents = nIComponent.EndPoint.X
                    End If
                    If nIComponent.StartPoint.Y < iMinY_AllComponents Then
                        iMinY_AllComponents = nIComponent.StartPoint.Y
                    End If
                    If nIComponent.EndPoint.Y < iMinY_AllComponents Then
                        iMinY_AllComponents = nIComponent.EndPoint.Y
                    End If

                    If nIComponent.StartPoint.X > iMaxX_AllComponents Then
                        iMaxX_AllComponents = nIComponent.StartPoint.X
                    End If
                    If nIComponent.EndPoint.X > iMaxX_AllComponents Then
                        iMaxX_AllComponents = nIComponent.EndPoint.X
                    End If
                    If nIComponent.StartPoint.Y > iMaxY_AllComponents Then
                        iMaxY_AllComponents = nIComponent.StartPoint.Y
                    End If
                    If nIComponent.EndPoint.Y > iMaxY_AllComponents Then
                        iMaxY_AllComponents = nIComponent.EndPoint.Y
                    End If


                Case ComponentTypes.Radius
                    Dim nRadiusComponent As RadiusComponent = CType(nIComponent, RadiusComponent)
                    ' A radius widens the box by the rectangle GetRadiusBox returns rather than by
                    ' its end points, because an arc can bulge past both ends. Bottom feeds the
                    ' minimum Y and Top the maximum Y.
                    Dim oRadiusBox As RectangleF = nRadiusComponent.GetRadiusBox
                    If oRadiusBox.Left < iMinX_AllComponents Then
                        iMinX_AllComponents = oRadiusBox.Left
                    End If
                    If oRadiusBox.Bottom < iMinY_AllComponents Then
                        iMinY_AllComponents = oRadiusBox.Bottom
                    End If

                    If oRadiusBox.Right > iMaxX_AllComponents Then
                        iMaxX_AllComponents = oRadiusBox.Right
                    End If
                    If oRadiusBox.Top > iMaxY_AllComponents Then
                        iMaxY_AllComponents = oRadiusBox.Top
                    End If

            End Select
            ' A second switch on the same type does the classification; the first one only handled
            ' the bounds.
            Select Case nIComponent.ComponentType
                Case ComponentTypes.Line
                    Dim nLineComponent As LineComponent = CType(nIComponent, LineComponent)
                    With nTwoDimensionalShapeMetadata
                        .StraightLineCount += 1
                    End With 'stright line count
                    ' A line adds to at most one orientation count, and only sloped lines go on to
                    ' the direction split.
                    Select Case nLineComponent.GetLineOrientation
                        Case LineComponent.LineComponentOrientations.Vertical
                            With nTwoDimensionalShapeMetadata
                                .VerticalLineCount += 1
                            End With 'vertical line count
                        Case LineComponent.LineComponentOrientations.Horizontal
                            With nTwoDimensionalShapeMetadata
                                .HorizontalLineCount += 1
                            End With 'Horizontal line count
                        Case LineComponent.LineComponentOrientations.Sloped
                            With nTwoDimensionalShapeMetadata
                                .SlopedLineCount += 1
                            End With 'Sloped line count
                            Dim oVectorComponent As VectorComponent = CType(nIComponent, LineComponent).GetVector
                            ' Direction ranges split sloped lines by quadrant: [0, PI / 2) adds +X
                            ' and +Y, [PI / 2, PI) adds -X and +Y, [PI, 3 PI / 2) adds -X and -Y,
                            ' and everything else adds +X and -Y. Example: a direction of 3 PI / 4
                            ' falls in the second range and adds to NegativeX and PositiveY.
                            If oVectorComponent.Direction >= 0 And oVectorComponent.Direction < (Math.PI / 2) Then
                                'Quadrant One
                                With nTwoDimensionalShapeMetadata
                                    .PositiveXSlopedLineCount += 1
                                    .PositiveYSlopedLineCount += 1
                                End With
                            ElseIf oVectorComponent.Direction >= CDbl(Math.PI / 2) And oVectorComponent.Direction < Math.PI Then
                                'Quadrant two
                                With nTwoDimensionalShapeMetadata
                                    .NegativeXSlopedLineCount += 1
                                    .PositiveYSlopedLineCount += 1
                                End With
                            ElseIf oVectorComponent.Direction >= Math.PI And oVectorComponent.Direction < CDbl((3 * Math.PI) / 2) Then
                                'Quadrant three
                                With nTwoDimensionalShapeMetadata
                                    .NegativeXSlopedLineCount += 1
                                    .NegativeYSlopedLineCount += 1
                                End With
                            Else
                                'Quadrant four
                                With nTwoDimensionalShapeMetadata
                                    .PositiveXSlopedLineCount += 1
                                    .NegativeYSlopedLineCount += 1
                                End With
                            End If
                    End Select
                Case ComponentTypes.Radius
                    With nTwoDimensionalShapeMetadata
                        ' Besides this count, each radius gets an arch class, a sweep direction, a
                        ' center check, a quarter-angle-end check and a quadrant span.
                        .RadiusLineCount += 1
                    End With 'Radius Line Count
                    Dim nRadiusComponent As RadiusComponent = CType(nIComponent, RadiusComponent)
                    Dim dStartAngleComparison As Double = 0.0
                    Dim dEndAngleComparison As Double = 0.0

                    ' Upper test: both angles must lie within 0.0001 of [0, PI], and their
                    ' distances from PI / 2 then pick the class. Example: 0 to PI gives PI / 2 and
                    ' PI / 2, which are equal and both PI / 2, so the arc is a full arch. An arc
                    ' from PI / 2 to 3 PI / 2 fails both this test and the lower one, and joins no
                    ' arch counter.
                    If ((nRadiusComponent.StartAngle > (0 - 0.0001)) And (nRadiusComponent.StartAngle < Math.PI + 0.0001) And (nRadiusComponent.EndAngle > (0 - 0.0001)) And (nRadiusComponent.EndAngle < Math.PI + 0.0001)) Then
                        'Standard Circle
                        Dim dRadialComparismMin As Double = Math.PI / 2
                        dStartAngleComparison = Math.Abs(dRadialComparismMin - nRadiusComponent.StartAngle)
                        dEndAngleComparison = Math.Abs(dRadialComparismMin - nRadiusComponent.EndAngle)
                        ' Equal distances mean the arc is symmetric about PI / 2. Only the 0-to-PI
                        ' case counts as full, and any other symmetric arc is partial.
                        If Math.Abs(dStartAngleComparison - dEndAngleComparison) < 0.0001 Then 'full or partial arch selection begin

                            If ((Math.Abs(dStartAngleComparison - (Math.PI / 2)) < 0.0001) And (Math.Abs(dEndAngleComparison - (Math.PI / 2)) < 0.0001)) Then
                                'This is a FULL arch
                                With nTwoDimensionalShapeMetadata
                                    .FullArchCount += 1
                                End With 'Full Arch Counter
                            Else
                                'This is a partial arch
                                With nTwoDimensionalShapeMetadata
                                    .PartialArchCount += 1
                                End With 'Partial Arch Counter
                            End If
                        ElseIf ((Math.Abs(dStartAngleComparison - (Math.PI / 2)) < 0.0001) And Math.Abs(dEndAngleComparison) < 0.0001) Or ((Math.Abs(dEndAngleComparison - (Math.PI / 2)) < 0.0001) And (Math.Abs(dStartAngleComparison)) < 0.0001) Then
                            'If a 90 degree radius does not have a sweep angle of PI/2 you have a problem!
                            With nTwoDimensionalShapeMetadata
                                ' Reached when one end is at 0 or PI and the other is at PI / 2,
                                ' giving distances of PI / 2 and 0 in either order.
                                .FullQuarterArchCount += 1
                            End With 'Full Quarter arch selection
                        Else
                            'This is a partial arch
                            With nTwoDimensionalShapeMetadata
                                ' Any upper arc that is neither symmetric about PI / 2 nor a
                                ' quarter running between PI / 2 and 0 or PI.
                                .PartialQuarterArchCount += 1
                            End With 'Partial Quarter Arch Counter
                        End If
                    ElseIf nRadiusComponent.StartAngle > (Math.PI) - 0.0001 And nRadiusComponent.StartAngle < (Math.PI * 2) + 0.0001 And (nRadiusComponent.EndAngle > ((Math.PI) - 0.0001) And nRadiusComponent.EndAngle < (Math.PI * 2) + 0.0001) Then
                        'Lower half circle
                        Dim dRadialComprisonMin As Double = (Math.PI * 3) / 2
                        ' Only tried when the upper test fails, and mirrors it around 3 PI / 2.
                        ' Example: PI to 2 PI gives PI / 2 and PI / 2, a full inverse arch, while
                        ' PI to 3 PI / 2 gives PI / 2 and 0, a full inverse quarter arch.
                        dStartAngleComparison = Math.Abs(dRadialComprisonMin - nRadiusComponent.StartAngle)
                        dEndAngleComparison = Math.Abs(dRadialComprisonMin - nRadiusComponent.EndAngle)
                        If Math.Abs(dStartAngleComparison - dEndAngleComparison) < 0.0001 Then 'Full or Partial inverse arch selection
                            If ((Math.Abs(dStartAngleComparison - (Math.PI / 2)) < 0.0001) And (Math.Abs(dEndAngleComparison - (Math.PI / 2)) < 0.0001)) Then
                                'This is a full inverse arch
                                With nTwoDimensionalShapeMetadata
                                    .FullInverseArchCount += 1
                                End With 'Full inverse arch counter
                            Else
                                'This is a partial inverse arch
                                With nTwoDimensionalShapeMetadata
                                    .PartialInverseArchCount += 1
                                End With 'Partial inverse arch counter
                            End If
                        ElseIf ((Math.Abs(dStartAngleComparison - (Math.PI / 2)) < 0.0001) And Math.Abs(dEndAngleComparison) < 0.0001) Or ((Math.Abs(dEndAngleComparison - (Math.PI / 2)) < 0.0001) And (Math.Abs(dStartAngleComparison)) < 0.0001) Then
                            'If a 90 degree radius does not have a sweep angle of PI/2 you have a problem!
                            With nTwoDimensionalShapeMetadata
                                .FullInverseQuarterArchCount += 1
                            End With 'Full inverse quarter arch selection
                        Else
                            'This is a partial arch
                            With nTwoDimensionalShapeMetadata
                                .PartialInverseQuarterArchCount += 1
                            End With 'Partial inverse quarter arch counter
                        End If
                    End If
                    ' A negative sweep counts as counter-clockwise; a zero or positive sweep
                    ' counts as clockwise.
                    If nRadiusComponent.SweepAngle < 0 Then
                        With nTwoDimensionalShapeMetadata
                            .CounterClockwiseRadiusLines += 1
                        End With 'Counter clockwise Radius Line Count
                    Else
                        With nTwoDimensionalShapeMetadata
                            .ClockwiseRadiusLines += 1
                        End With 'Clockwise Radius Line Count
                    End If
                    ' The first radius sets the reference center and the flag. Later radii are
                    ' compared only with that first center, not with each other, within 0.001 on
                    ' each axis.
                    If oFirstRadiusComponentCenterPoint = PointD.Empty Then
                        oFirstRadiusComponentCenterPoint = nRadiusComponent.CenterPoint
                        nTwoDimensionalShapeMetadata.RadiiShareCommonCenterPoint = True
                    Else
                        If Math.Abs(oFirstRadiusComponentCenterPoint.X - nRadiusComponent.CenterPoint.X) < 0.001 And Math.Abs(oFirstRadiusComponentCenterPoint.Y - nRadiusComponent.CenterPoint.Y) < 0.001 Then
                            'Nothing to do here, all ok
                        Else
                            nTwoDimensionalShapeMetadata.RadiiShareCommonCenterPoint = False
                        End If
                    End If
                    ' An angle is a multiple of PI / 2 when the angle divided by PI / 2 has a
                    ' fractional part within 0.0001 of 0 or of 1. Example: StartAngle PI gives 2
                    ' with fraction 0 and is counted, while 0.3 gives about 0.191, so the end
                    ' angle is tried next. VB Mod on a Double keeps the dividend's sign, and
                    ' Math.Abs makes negative angles behave the same way.
                    If Math.Abs((nRadiusComponent.StartAngle / (Math.PI / 2)) Mod 1) < 0.0001 Or (1 - Math.Abs((nRadiusComponent.StartAngle / (Math.PI / 2)) Mod 1)) < 0.0001 Then
                        With nTwoDimensionalShapeMetadata
                            .RadiusComponentStartEndAtQuarterCount += 1
                        End With 'RadiusComponentStartEndAtQuarterCount
                    ElseIf Math.Abs((nRadiusComponent.EndAngle / (Math.PI / 2)) Mod 1) < 0.0001 Or (1 - Math.Abs((nRadiusComponent.EndAngle / (Math.PI / 2)) Mod 1)) < 0.0001 Then
                        With nTwoDimensionalShapeMetadata
                            .RadiusComponentStartEndAtQuarterCount += 1
                        End With 'RadiusComponentStartEndAtQuarterCount

                    End If

                    ' Single-quadrant values, two-quadrant runs, three-quadrant runs and
                    ' four-quadrant runs each feed one counter; any other orientation value
                    ' changes none of them.
                    Select Case nRadiusComponent.GetRadiusLineOrientation
                        Case RadiusComponent.RadiusComponentOrientations.TopRightQuadrantSegment, RadiusComponent.RadiusComponentOrientations.TopLeftQuadrantSegment, RadiusComponent.RadiusComponentOrientations.BottomLeftQuadrantSegment, RadiusComponent.RadiusComponentOrientations.BottomRightQuadrantSegment
                            With nTwoDimensionalShapeMetadata
                                .SingleQuadrantRadiusCount += 1
                            End With
                        Case RadiusComponent.RadiusComponentOrientations.TR_TL_QuadrantSegment, RadiusComponent.RadiusComponentOrientations.TL_BL_QuadrantSegment, RadiusComponent.RadiusComponentOrientations.BL_BR_QuadrantSegment, RadiusComponent.RadiusComponentOrientations.BR_TR_QuadrantSegment
                            With nTwoDimensionalShapeMetadata
                                .DoubleQuadrantRadiusCount += 1
                            End With
                        Case RadiusComponent.RadiusComponentOrientations.TR_TL_BL_QuadrantSegment, RadiusComponent.RadiusComponentOrientations.TL_BL_BR_QuadrantSegment, RadiusComponent.RadiusComponentOrientations.BL_BR_TR_QuadrantSegment, RadiusComponent.RadiusComponentOrientations.BR_TR_TL_QuadrantSegment
                            With nTwoDimensionalShapeMetadata
                                .TripleQuadrantRadiusCount += 1
                            End With
                        Case RadiusComponent.RadiusComponentOrientations.TR_TL_BL_BR_QuadrantSegment, RadiusComponent.RadiusComponentOrientations.TL_BL_BR_TR_QuadrantSegment, RadiusComponent.RadiusComponentOrientations.BL_BR_TR_TL_QuadrantSegment, RadiusComponent.RadiusComponentOrientations.BR_TR_TL_BL_QuadrantSegment
                            With nTwoDimensionalShapeMetadata
                                .QuadQuadrantRadiusCount += 1
                            End With
                    End Select
            End Select

            ' Location tally: the first component at a location adds its key with 1, and later
            ' ones increment it.
            If nTwoDimensionalShapeMetadata.ComponentLocationCounts.ContainsKey(nIComponent.ComponentLocation) Then
                nTwoDimensionalShapeMetadata.ComponentLocationCounts(nIComponent.ComponentLocation) += 1
            Else
                nTwoDimensionalShapeMetadata.ComponentLocationCounts.Add(nIComponent.ComponentLocation, 1)
            End If
            ' Pairwise pass over every other component, skipped only for the same reference, so
            ' each unordered pair is visited twice.
            For Each nIComponentComparison As IComponent In oComponents
                If nIComponent IsNot nIComponentComparison Then
                    'Radii share a common radius center point
                    If nIComponent.ComponentType = ComponentTypes.Radius And nIComponentComparison.ComponentType = ComponentTypes.Radius Then
                        Dim nRadiusComponentOne As RadiusComponent = CType(nIComponent, RadiusComponent)
                        Dim nRadiusCompoenntTwo As RadiusComponent = CType(nIComponentComparison, RadiusComponent)
                        ' Centers are compared within 0.001 while Radius uses exact equality, so
                        ' radii that differ only by rounding still count as unequal here.
                        If Math.Abs(nRadiusComponentOne.CenterPoint.X - nRadiusCompoenntTwo.CenterPoint.X) < 0.001 And Math.Abs(nRadiusComponentOne.CenterPoint.Y - nRadiusCompoenntTwo.CenterPoint.Y) < 0.001 Then
                            If Not nRadiusComponentOne.Radius = nRadiusCompoenntTwo.Radius Then
                                'Radius Components share a common center point and are not equal lengths!
                                With nTwoDimensionalShapeMetadata
                                    .ParallelRadiusComponents += 1
                                End With
                            End If
                        End If
                    End If
                    If nIComponent.ComponentType = ComponentTypes.Radius And nIComponentComparison.ComponentType = ComponentTypes.Radius Then
                        ' Exact Radius comparison again. Any differing pair clears AllRadiiSame,
                        ' and nothing in this loop sets it back.
                        If Not CType(nIComponent, RadiusComponent).Radius = CType(nIComponentComparison, RadiusComponent).Radius Then
                            'Radii have different radius lengths
                            nTwoDimensionalShapeMetadata.AllRadiiSame = False
                        End If
                    End If
                    'component detection convex shape
                    Dim bIsCascadeShape As Boolean = False
                    ' The chord test runs only between neighbours in list order: the component at
                    ' the next index, or index 0 when the current one is last, so the list is
                    ' treated as a closed loop. IndexOf is looked up for every pair and returns
                    ' the first matching position.
                    Dim iIndexOfBasisTestedShape As Integer = oComponents.IndexOf(nIComponent)
                    If iIndexOfBasisTestedShape < oComponents.Count - 1 Then
                        If oComponents.IndexOf(nIComponentComparison) = iIndexOfBasisTestedShape + 1 Then
                            'nIComponentComparison is a comparison to the next index along
                            bIsCascadeShape = True
                        End If
                    Else
                        If oComponents.IndexOf(nIComponentComparison) = 0 Then
                            'nIComponentComparison is a comparison to the first index (wrap around)
                            bIsCascadeShape = True
                        End If
                    End If
                    If bIsCascadeShape Then
                        'Generate test Line
                        Dim oTestLine As New LineComponent(nIComponent.StartPoint, nIComponentComparison.EndPoint, False)
                        Dim iCrossingNumber As Integer = SharedLibrary.MathHelpers.GetCrossingNumber(oTestLine.MidPoint, aVerticies)
                        If iCrossingNumber Mod 2 = 0 Then
                            nTwoDimensionalShapeMetadata.IsConvex = True
                        End If
                    End If
                End If
            Next
        Next

        ' The X extent is stored in iTotalheight only once real bounds exist; with no components
        ' it stays at Double.MinValue.
        If iMinX_AllComponents < Double.MaxValue And iMaxX_AllComponents > Double.MinValue Then 'A new minimum value has been supplied
            iTotalheight = iMaxX_AllComponents - iMinX_AllComponents 'This cannot be less than 0 as is verified above
        End If
        If iMinY_AllComponents < Double.MaxValue And iMinY_AllComponents > Double.MinValue Then
            ' The Y extent goes into iTotalWidth. With no components both extents stay at
            ' Double.MinValue, compare as equal below, and give NotSpecified.
            iTotalWidth = iMaxY_AllComponents - iMinY_AllComponents
        End If
        ' Double.MinValue marks that no scanline has produced a gap yet.
        Dim dLastDistance As Double = Double.MinValue



        ' Reset to True before the scan so that only a measured mismatch can clear it.
        nTwoDimensionalShapeMetadata.VerticalScanlinesEqual = True
        ' VB's / operator on two Integers gives a Double, so with the default count of 2 the
        ' scanlines sit at 1/3 and 2/3 of the X extent. Example: X from 0 to 30 puts lines at x =
        ' 10 and x = 20, each running from the minimum Y to the maximum Y.
        For i As Integer = 1 To nTwoDimensionalShapeMetadata.VerticalScanlineTestCount ' - Used to test line component equality (width)


            Dim nTestLine As New LineComponent(New PointD((iMinX_AllComponents + (iTotalheight * (i / (nTwoDimensionalShapeMetadata.VerticalScanlineTestCount + 1)))), iMinY_AllComponents), New PointD((iMinX_AllComponents + (iTotalheight * (i / (nTwoDimensionalShapeMetadata.VerticalScanlineTestCount + 1)))), iMaxY_AllComponents), False)
            ' Intersections are taken against all components, and only scanlines that cross
            ' exactly twice are measured.
            Dim oPoints As List(Of PointD) = nTestLine.GetIntersectionPoints(oComponents.ToArray)
            If oPoints.Count = 2 Then
                Dim dDistance As Double = Math.Abs(oPoints(0).Y - oPoints(1).Y)
                If dLastDistance > Double.MinValue Then 'Because last distance is set to min value it will always automatically bypass the first pass
                    If Not Math.Abs(dDistance - dLastDistance) > 0.001 Then 'Check to see if the distances match within a standard tolerance
                        'All ok, nothing to do... these vertical line sets match
                    Else
                        nTwoDimensionalShapeMetadata.VerticalScanlinesEqual = False
                        Exit For
                    End If
                Else
                    ' dLastDistance is set only here, so every later gap is compared with the
                    ' first measured gap, not with the one just before it. Any difference over
                    ' 0.001 clears the flag and ends the scan.
                    dLastDistance = dDistance
                End If
            End If
        Next

        ' Extents within 0.001 of each other give NotSpecified, a larger X extent gives
        ' Horizontal, and a larger Y extent gives Vertical. Example: X from 0 to 30 and Y from 0
        ' to 10 compare 30 against 10, giving Horizontal.
        If (Math.Abs(iTotalheight - iTotalWidth) < 0.001) Then
            'This is a perfect square (potentially rotated) - Order should not matter here.
            nTwoDimensionalShapeMetadata.GeneralOrientation = GeneralOrientations.NotSpecified

        ElseIf iTotalheight > iTotalWidth Then
            'This is more wide..
            nTwoDimensionalShapeMetadata.GeneralOrientation = GeneralOrientations.Horizontal

        ElseIf iTotalWidth > iTotalheight Then
            'This is more tall
            nTwoDimensionalShapeMetadata.GeneralOrientation = GeneralOrientations.Vertical
        End If
        Return nTwoDimensionalShapeMetadata
    End Function
    ''' <summary>
    ''' Compares this instance with one template and returns False at the first difference.
    ''' Component, line-orientation and sweep-direction counts are always compared, and the arc
    ''' counts are compared one class at a time unless both sides have CompairPartialToFull False.
    ''' Every other check runs when its Compair flag is set on either side. Location counts are
    ''' walked from this side only, so swapping the two instances can change the result.
    ''' </summary>
    Public Function DoesMetadataMatch(ByVal SourceMetadataComparison As TwoDimensionalShapeMetadata) As Boolean
        If Not Me.LineCount = SourceMetadataComparison.LineCount Then Return False
        If Not Me.StraightLineCount = SourceMetadataComparison.StraightLineCount Then Return False
        If Not Me.RadiusLineCount = SourceMetadataComparison.RadiusLineCount Then Return False
        If Not Me.VerticalLineCount = SourceMetadataComparison.VerticalLineCount Then Return False
        If Not Me.HorizontalLineCount = SourceMetadataComparison.HorizontalLineCount Then Return False
        If Not Me.SlopedLineCount = SourceMetadataComparison.SlopedLineCount Then Return False
        ' AndAlso skips the orientation comparison when neither side asks for it, while the Or in
        ' front always evaluates both flags.
        If (Me.CompairGeneralOrientations = True Or SourceMetadataComparison.CompairGeneralOrientations = True) AndAlso Not Me.GeneralOrientation = SourceMetadataComparison.GeneralOrientation Then Return False


        If (Me.CompairPartialToFull = True Or SourceMetadataComparison.CompairPartialToFull = True) Then 'Full and partial counts are compared individually

            ' Individual branch: each of the eight arc classes must match exactly, so a full arch
            ' never stands in for a partial one.
            If Not Me.FullArchCount = SourceMetadataComparison.FullArchCount Then Return False
            If Not Me.FullInverseArchCount = SourceMetadataComparison.FullInverseArchCount Then Return False

            If Not Me.FullQuarterArchCount = SourceMetadataComparison.FullQuarterArchCount Then Return False
            If Not Me.FullInverseQuarterArchCount = SourceMetadataComparison.FullInverseQuarterArchCount Then Return False

            If Not Me.PartialArchCount = SourceMetadataComparison.PartialArchCount Then Return False
            If Not Me.PartialInverseArchCount = SourceMetadataComparison.PartialInverseArchCount Then Return False

            If Not Me.PartialQuarterArchCount = SourceMetadataComparison.PartialQuarterArchCount Then Return False
            If Not Me.PartialInverseQuarterArchCount = SourceMetadataComparison.PartialInverseQuarterArchCount Then Return False

        Else
            'Full and partial counts are compared as totals
            Dim iSourceTotalFull As Integer = 0
            ' Totals branch: each full class is paired with its partial class, so full and partial
            ' arcs of the same family can stand in for each other. Example: one FullArchCount on
            ' one side and one PartialArchCount on the other both total 1 and pass.
            Dim iSourceTotalInverseFull As Integer = 0
            Dim iSourceTotalFullQuarter As Integer = 0
            Dim iSourceTotalInverseFullQuarter As Integer = 0

            Dim iComparisonTotalFull As Integer = 0
            Dim iComparisonTotalInverseFull As Integer = 0
            Dim iComparisonTotalFullQuarter As Integer = 0
            Dim iComparisonTotalInverseFullQuarter As Integer = 0

            iSourceTotalFull += Me.FullArchCount
            iSourceTotalFull += Me.PartialArchCount
            iSourceTotalInverseFull += Me.FullInverseArchCount
            iSourceTotalInverseFull += Me.PartialInverseArchCount
            iSourceTotalFullQuarter += Me.FullQuarterArchCount
            iSourceTotalFullQuarter += Me.PartialQuarterArchCount
            iSourceTotalInverseFullQuarter += Me.FullInverseQuarterArchCount
            iSourceTotalInverseFullQuarter += Me.PartialInverseQuarterArchCount

            iComparisonTotalFull += SourceMetadataComparison.FullArchCount
            iComparisonTotalFull += SourceMetadataComparison.PartialArchCount
            iComparisonTotalInverseFull += SourceMetadataComparison.FullInverseArchCount
            iComparisonTotalInverseFull += SourceMetadataComparison.PartialInverseArchCount
            iComparisonTotalFullQuarter += SourceMetadataComparison.FullQuarterArchCount
            iComparisonTotalFullQuarter += SourceMetadataComparison.PartialQuarterArchCount
            iComparisonTotalInverseFullQuarter += SourceMetadataComparison.FullInverseQuarterArchCount
            iComparisonTotalInverseFullQuarter += SourceMetadataComparison.PartialInverseQuarterArchCount


            ' All four family totals must agree; a full and a partial arch count as the same
            ' family only within upper, lower, upper-quarter or lower-quarter.
            If Not iSourceTotalFull = iComparisonTotalFull Then Return False
            If Not iSourceTotalInverseFull = iComparisonTotalInverseFull Then Return False
            If Not iSourceTotalFullQuarter = iComparisonTotalFullQuarter Then Return False
            If Not iSourceTotalInverseFullQuarter = iComparisonTotalInverseFullQuarter Then Return False

        End If


        ' The remaining flagged checks each compare one stored value, and only when either side
        ' asked for it.
        If (Me.CompairStartEndRadiusComponents = True Or SourceMetadataComparison.CompairStartEndRadiusComponents = True) AndAlso Not Me.RadiusComponentStartEndAtQuarterCount = SourceMetadataComparison.RadiusComponentStartEndAtQuarterCount Then Return False
        If (Me.CompairParallelComponents = True Or SourceMetadataComparison.CompairParallelComponents = True) AndAlso Not Me.ParallelRadiusComponents = SourceMetadataComparison.ParallelRadiusComponents Then Return False
        If (Me.CompairComponentLocationCounts = True Or SourceMetadataComparison.CompairComponentLocationCounts = True) Then
            ' Walks only this instance's entries, and each must exist in the other dictionary with
            ' the same count. Keys found only in the argument are never looked at. Example:
            ' generated {LeftSide 1, Sill 1} against a template {LeftSide 1, Sill 1, Head 1}
            ' passes.
            For Each oComponentLocationKVP In Me.ComponentLocationCounts
                If SourceMetadataComparison.ComponentLocationCounts.ContainsKey(oComponentLocationKVP.Key) Then
                    If Not oComponentLocationKVP.Value = SourceMetadataComparison.ComponentLocationCounts.Item(oComponentLocationKVP.Key) Then
                        Return False
                    End If
                Else
                    Return False
                End If
            Next
        End If
        If (Me.CompairSharedCommonCenterPoint = True Or SourceMetadataComparison.CompairSharedCommonCenterPoint = True) AndAlso Not Me.RadiiShareCommonCenterPoint = SourceMetadataComparison.RadiiShareCommonCenterPoint Then Return False
        If (Me.CompairSameRadii = True Or SourceMetadataComparison.CompairSameRadii = True) AndAlso Not Me.AllRadiiSame = SourceMetadataComparison.AllRadiiSame Then Return False

        ' Sweep-direction counts are compared with no flag, so a template that leaves either at 0
        ' rejects any shape with radii swept that way.
        If Not Me.ClockwiseRadiusLines = SourceMetadataComparison.ClockwiseRadiusLines Then Return False
        If Not Me.CounterClockwiseRadiusLines = SourceMetadataComparison.CounterClockwiseRadiusLines Then Return False

        If (Me.CompairIsConvex = True Or SourceMetadataComparison.CompairIsConvex = True) AndAlso Not Me.IsConvex = SourceMetadataComparison.IsConvex Then Return False


        ' VerticalScanlinesEqual is compared as a plain Boolean, so a template expecting False
        ' matches only shapes where a measured gap differed.
        If Me.CompairVerticalScanlineEquality = True Or SourceMetadataComparison.CompairVerticalScanlineEquality = True Then
            If Not Me.VerticalScanlinesEqual = SourceMetadataComparison.VerticalScanlinesEqual Then Return False
        End If


        If Me.CompairPositiveNegativeSlopedXLineCount = True Or SourceMetadataComparison.CompairPositiveNegativeSlopedXLineCount = True Then
            If Not Me.PositiveXSlopedLineCount = SourceMetadataComparison.PositiveXSlopedLineCount Then Return False
            If Not Me.NegativeXSlopedLineCount = SourceMetadataComparison.NegativeXSlopedLineCount Then Return False
        End If

        If Me.CompairPositiveNegativeSlopedYLineCount = True Or SourceMetadataComparison.CompairPositiveNegativeSlopedYLineCount = True Then
            If Not Me.PositiveYSlopedLineCount = SourceMetadataComparison.PositiveYSlopedLineCount Then Return False
            If Not Me.NegativeYSlopedLineCount = SourceMetadataComparison.NegativeYSlopedLineCount Then Return False
        End If
        ' All four span counts must agree, so a template can require not only how many
        ' single-quadrant radii there are but also that no radius spans more.
        If Me.CompareQuadrantRadiusCount = True Or SourceMetadataComparison.CompareQuadrantRadiusCount = True Then
            If Not Me.SingleQuadrantRadiusCount = SourceMetadataComparison.SingleQuadrantRadiusCount Then Return False
            If Not Me.DoubleQuadrantRadiusCount = SourceMetadataComparison.DoubleQuadrantRadiusCount Then Return False
            If Not Me.TripleQuadrantRadiusCount = SourceMetadataComparison.TripleQuadrantRadiusCount Then Return False
            If Not Me.QuadQuadrantRadiusCount = SourceMetadataComparison.QuadQuadrantRadiusCount Then Return False
        End If

        ' Reached only when every applicable check has passed.
        Return True
    End Function
    ''' <summary>
    ''' Compares this instance with a freshly built standard template dictionary and returns every
    ''' key whose template passes, so zero, one or several shapes may come back. The list order
    ''' follows the dictionary's enumeration.
    ''' </summary>
    Public Function GetMatchedStandardExtendedShapes() As List(Of ExtendedShapes)
        Dim lShapes As New List(Of ExtendedShapes)
        For Each nKeyValuePair As KeyValuePair(Of ExtendedShapes, TwoDimensionalShapeMetadata) In GetStandardExtendedShapesMetadataDictionary()
            If DoesMetadataMatch(nKeyValuePair.Value) Then lShapes.Add(nKeyValuePair.Key)
        Next
        Return lShapes
    End Function
    ''' <summary>
    ''' Works like GetMatchedStandardExtendedShapes but against the rail templates, which are
    ''' rebuilt on each call.
    ''' </summary>
    Public Function GetMatchedRailExtendedShapes() As List(Of ExtendedShapes)
        Dim lShapes As New List(Of ExtendedShapes)
        For Each nKeyValuePair As KeyValuePair(Of ExtendedShapes, TwoDimensionalShapeMetadata) In GetSnRRailExtendedShapesMetadataDictionary()
            If DoesMetadataMatch(nKeyValuePair.Value) Then lShapes.Add(nKeyValuePair.Key)
        Next
        Return lShapes
    End Function
End Class
