' Builds a numeric profile of a two-dimensional outline and uses it to recognise named shapes. The
' profile counts straight lines by direction, arcs by angular range and sweep sign, and components
' by location, and it also holds a few geometric flags. GenerateMetadataInformation walks an
' outline's component list to build a profile. The two shared template functions each build a
' fresh dictionary of expected profiles keyed by shape. DoesMetadataMatch compares one profile
' with one template, and the two GetMatched functions run that comparison over a whole template
' dictionary. Each optional check is controlled by a Compair flag and runs when either of the two
' compared objects enables it.
Imports System.Drawing
Imports WeltaRia.PKLibrary.SharedLibrary.MathHelpers

''' <summary>
''' Plain state holder in which every field is exposed through a read/write property with no
''' validation, so values can be edited after generation or after a profile is placed in a template
''' dictionary. The defaults describe an empty outline: all counts are zero, orientation is
''' NotSpecified, both radius flags are True, convex is False, and only the partial/full arch
''' comparison is enabled.
''' </summary>
Public Class TwoDimensionalShapeMetadata

#Region " CTor "

    ''' <summary>
    ''' Leaves every field at its declared default; templates and generated profiles both start from
    ''' this state and then set only the values that differ.
    ''' </summary>
    Public Sub New()

    End Sub

#End Region

#Region " Fields "

    ''' <summary>
    ''' Total number of components of any type; generation adds one per component, so types other
    ''' than line and radius still raise it.
    ''' </summary>
    Private iLineCount As Integer = 0
    ''' <summary>
    ''' Line components; during generation each one also lands in exactly one of the vertical,
    ''' horizontal or sloped counts, so those three add up to this value.
    ''' </summary>
    Private iStraightLineCount As Integer = 0
    ''' <summary>
    ''' Radius components; during generation each one also adds to exactly one of the two
    ''' sweep-direction counts and to at most one arch bucket.
    ''' </summary>
    Private iRadiusLineCount As Integer = 0
    ''' <summary>
    ''' Lines whose start and end X differ by less than 0.001; this test runs first, so a line of
    ''' near-zero length is counted here.
    ''' </summary>
    Private iVerticalLineCount As Integer = 0
    ''' <summary>
    ''' Lines that fail the vertical test but whose start and end Y differ by less than 0.001.
    ''' </summary>
    Private iHorizontalLineCount As Integer = 0
    ''' <summary>
    ''' Lines that fail both tolerance tests; each one also adds one to an X-sign count and one to a
    ''' Y-sign count below.
    ''' </summary>
    Private iSlopedLineCount As Integer = 0

    ''' <summary>
    ''' Arch buckets for arcs that lie wholly in [0, pi]. The Inverse buckets hold arcs that lie
    ''' wholly in [pi, 2pi).
    ''' </summary>
    Private iFullArchCount As Integer = 0
    ''' <summary>
    ''' Counted when both angles fall in [pi, 2pi) and each lies pi/2 (within 0.001) from 3pi/2.
    ''' </summary>
    Private iFullInverseArchCount As Integer = 0
    ''' <summary>
    ''' Upper-range arc whose two angles sit at unequal distances from pi/2, with one of them pi/2
    ''' away, e.g. an arc from 0 to pi/2 (distances pi/2 and 0).
    ''' </summary>
    Private iFullQuarterArchCount As Integer = 0
    ''' <summary>
    ''' Same rule as the upper quarter bucket, but measured from 3pi/2 for arcs in the lower range.
    ''' </summary>
    Private iFullInverseQuarterArchCount As Integer = 0
    ''' <summary>
    ''' Upper-range arc whose two angles sit at equal distances from pi/2 that are not pi/2, e.g.
    ''' pi/6 to 5pi/6 (both pi/3 away).
    ''' </summary>
    Private iPartialArchCount As Integer = 0
    ''' <summary>
    ''' Lower-range counterpart of the partial arch bucket, measured from 3pi/2.
    ''' </summary>
    Private iPartialInverseArchCount As Integer = 0
    ''' <summary>
    ''' Upper-range arc with unequal distances from pi/2 where neither is pi/2, e.g. pi/6 to pi/2
    ''' (distances pi/3 and 0).
    ''' </summary>
    Private iPartialQuarterArchCount As Integer = 0
    ''' <summary>
    ''' Lower-range counterpart of the partial quarter bucket, measured from 3pi/2.
    ''' </summary>
    Private iPartialInverseQuarterArchCount As Integer = 0

    ''' <summary>
    ''' Radius components whose SweepAngle is zero or positive.
    ''' </summary>
    Private iClockwiseRadiusLines As Integer = 0
    ''' <summary>
    ''' Radius components whose SweepAngle is negative.
    ''' </summary>
    Private iCounterClockwiseRadiusLines As Integer = 0

    ''' <summary>
    ''' Radius components whose start angle, or failing that whose end angle, is a whole multiple of
    ''' pi/2 within 0.0001; each component adds at most one.
    ''' </summary>
    Private iRadiusComponentStartEndAtQuarterCount As Integer = 0

    ''' <summary>
    ''' Counted over ordered pairs: generation visits each concentric pair with different radius
    ''' values from both sides, so one such pair yields 2.
    ''' </summary>
    Private iParallelRadiusComponents As Integer = 0

    ''' <summary>
    ''' Derived from the bounding-box width compared with the height; NotSpecified when they agree
    ''' within 0.001.
    ''' </summary>
    Private oGeneralOrientation As GeneralOrientations = GeneralOrientations.NotSpecified
    ''' <summary>
    ''' Keyed by each component's ComponentLocation. Generated profiles get an entry for every
    ''' location seen, while templates list only the locations they require.
    ''' </summary>
    Private oComponentLocationCounts As New Dictionary(Of ComponentLocations, Integer)
    ''' <summary>
    ''' Number of evenly spaced vertical scanlines. Generation reads it from the object it has just
    ''' created, so the default 2 is what is used there; scanline i sits at fraction i/(count+1) of
    ''' the width.
    ''' </summary>
    Private iVerticalScanlineTestCount As Integer = 2
    ''' <summary>
    ''' True when every scanline that crosses the outline exactly twice measured the same vertical
    ''' gap within 0.001.
    ''' </summary>
    Private bVerticalScanlinesEqual As Boolean = False

    'sloped line count values
    Private iPositiveXSlopedLineCount As Integer = 0
    ''' <summary>
    ''' Sloped lines whose direction lies in [pi/2, 3pi/2).
    ''' </summary>
    Private iNegativeXSlopedLineCount As Integer = 0
    ''' <summary>
    ''' Sloped lines whose direction lies in [0, pi).
    ''' </summary>
    Private iPositiveYSlopedLineCount As Integer = 0
    ''' <summary>
    ''' Sloped lines whose direction lies in [pi, 3pi/2) or that fall through to the final quadrant
    ''' branch.
    ''' </summary>
    Private iNegativeYSlopedLineCount As Integer = 0

    'Radii shared center point flag
    Private bRadiiShareCommonCenterPoint As Boolean = True

    'Flag if all the radii are the same
    Private bAllRadiiSame As Boolean = True

    'flag for convex or not
    Private bIsConvex As Boolean = False

    'Shape comparison parameters
    Private bCompairPartialToFull As Boolean = True
    ''' <summary>
    ''' Flags from here down choose the optional checks in DoesMetadataMatch. A check runs when
    ''' either side has its flag True, so a template that enables a check also applies it to a
    ''' generated profile whose own flag is False.
    ''' </summary>
    Private bCompairGeneralOrientations As Boolean = False
    Private bCompairStartEndRadiusComponents As Boolean = False
    Private bCompairComponentLocationCounts As Boolean = False
    Private bCompairSharedCommonCenterPoint As Boolean = False
    Private bCompairParallelComponents As Boolean = False
    Private bCompairSameRadii As Boolean = False
    Private bCompairIsConvex As Boolean = False
    Private bCompairVerticalScanlineEquality As Boolean = False
    Private bCompairPositiveNegativeSlopedXLineCount As Boolean = False
    Private bCompairPositiveNegativeSlopedYLineCount As Boolean = False

#End Region

#Region " Properties "

    Public Property LineCount() As Integer
        Get
            Return iLineCount
        End Get
        Set(ByVal value As Integer)
            iLineCount = value
        End Set
    End Property

    Public Property StraightLineCount() As Integer
        Get
            Return iStraightLineCount
        End Get
        Set(ByVal value As Integer)
            iStraightLineCount = value
        End Set
    End Property

    Public Property RadiusLineCount() As Integer
        Get
            Return iRadiusLineCount
        End Get
        Set(ByVal value As Integer)
            iRadiusLineCount = value
        End Set
    End Property

    Public Property VerticalLineCount() As Integer
        Get
            Return iVerticalLineCount
        End Get
        Set(ByVal value As Integer)
            iVerticalLineCount = value
        End Set
    End Property

    Public Property HorizontalLineCount() As Integer
        Get
            Return iHorizontalLineCount
        End Get
        Set(ByVal value As Integer)
            iHorizontalLineCount = value
        End Set
    End Property

    Public Property SlopedLineCount() As Integer
        Get
            Return iSlopedLineCount
        End Get
        Set(ByVal value As Integer)
            iSlopedLineCount = value
        End Set
    End Property

    Public Property FullArchCount() As Integer
        Get
            Return iFullArchCount
        End Get
        Set(ByVal value As Integer)
            iFullArchCount = value
        End Set
    End Property

    Public Property FullInverseArchCount() As Integer
        Get
            Return iFullInverseArchCount
        End Get
        Set(ByVal value As Integer)
            iFullInverseArchCount = value
        End Set
    End Property

    Public Property FullQuarterArchCount() As Integer
        Get
            Return iFullQuarterArchCount
        End Get
        Set(ByVal value As Integer)
            iFullQuarterArchCount = value
        End Set
    End Property

    Public Property FullInverseQuarterArchCount() As Integer
        Get
            Return iFullInverseQuarterArchCount
        End Get
        Set(ByVal value As Integer)
            iFullInverseQuarterArchCount = value
        End Set
    End Property

    Public Property PartialArchCount() As Integer
        Get
            Return iPartialArchCount
        End Get
        Set(ByVal value As Integer)
            iPartialArchCount = value
        End Set
    End Property

    Public Property PartialInverseArchCount() As Integer
        Get
            Return iPartialInverseArchCount
        End Get
        Set(ByVal value As Integer)
            iPartialInverseArchCount = value
        End Set
    End Property

    Public Property PartialQuarterArchCount() As Integer
        Get
            Return iPartialQuarterArchCount
        End Get
        Set(ByVal value As Integer)
            iPartialQuarterArchCount = value
        End Set
    End Property

    Public Property PartialInverseQuarterArchCount() As Integer
        Get
            Return iPartialInverseQuarterArchCount
        End Get
        Set(ByVal value As Integer)
            iPartialInverseQuarterArchCount = value
        End Set
    End Property

    Public Property ClockwiseRadiusLines() As Integer
        Get
            Return iClockwiseRadiusLines
        End Get
        Set(ByVal value As Integer)
            iClockwiseRadiusLines = value
        End Set
    End Property

    Public Property CounterClockwiseRadiusLines() As Integer
        Get
            Return iCounterClockwiseRadiusLines
        End Get
        Set(ByVal value As Integer)
            iCounterClockwiseRadiusLines = value
        End Set
    End Property

    Public Property RadiusComponentStartEndAtQuarterCount() As Integer
        Get
            Return iRadiusComponentStartEndAtQuarterCount
        End Get
        Set(ByVal value As Integer)
            iRadiusComponentStartEndAtQuarterCount = value
        End Set
    End Property

    Public Property ParallelRadiusComponents() As Integer
        Get
            Return iParallelRadiusComponents
        End Get
        Set(ByVal value As Integer)
            iParallelRadiusComponents = value
        End Set
    End Property

    ''' <summary>
    ''' Generation sets this from the bounding box; it only affects matching when a
    ''' CompairGeneralOrientations flag is set on either side.
    ''' </summary>
    Public Property GeneralOrientation() As GeneralOrientations
        Get
            Return oGeneralOrientation
        End Get
        Set(ByVal value As GeneralOrientations)
            oGeneralOrientation = value
        End Set
    End Property

    ''' <summary>
    ''' The setter stores the caller's dictionary reference rather than copying entries, so later
    ''' changes made through either reference appear in both.
    ''' </summary>
    Public Property ComponentLocationCounts() As Dictionary(Of ComponentLocations, Integer)
        Get
            Return oComponentLocationCounts
        End Get
        Set(value As Dictionary(Of ComponentLocations, Integer))
            oComponentLocationCounts = value
        End Set
    End Property

    ''' <summary>
    ''' Read only inside GenerateMetadataInformation, on the object that method creates, so setting
    ''' it on an existing instance does not change an already computed VerticalScanlinesEqual.
    ''' </summary>
    Public Property VerticalScanlineTestCount() As Integer
        Get
            Return iVerticalScanlineTestCount
        End Get
        Set(value As Integer)
            iVerticalScanlineTestCount = value
        End Set
    End Property

    Public Property VerticalScanlinesEqual() As Boolean
        Get
            Return bVerticalScanlinesEqual
        End Get
        Set(value As Boolean)
            bVerticalScanlinesEqual = value
        End Set
    End Property

    Public Property PositiveXSlopedLineCount() As Integer
        Get
            Return iPositiveXSlopedLineCount
        End Get
        Set(value As Integer)
            iPositiveXSlopedLineCount = value
        End Set
    End Property

    Public Property NegativeXSlopedLineCount() As Integer
        Get
            Return iNegativeXSlopedLineCount
        End Get
        Set(value As Integer)
            iNegativeXSlopedLineCount = value
        End Set
    End Property

    Public Property PositiveYSlopedLineCount() As Integer
        Get
            Return iPositiveYSlopedLineCount
        End Get
        Set(value As Integer)
            iPositiveYSlopedLineCount = value
        End Set
    End Property

    Public Property NegativeYSlopedLineCount() As Integer
        Get
            Return iNegativeYSlopedLineCount
        End Get
        Set(value As Integer)
            iNegativeYSlopedLineCount = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to True and stays True in a generated profile that has no radius components or only
    ''' one.
    ''' </summary>
    Public Property RadiiShareCommonCenterPoint() As Boolean
        Get
            Return bRadiiShareCommonCenterPoint
        End Get
        Set(value As Boolean)
            bRadiiShareCommonCenterPoint = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to True; generation only ever clears it, so with zero or one radius components it
    ''' remains True.
    ''' </summary>
    Public Property AllRadiiSame() As Boolean
        Get
            Return bAllRadiiSame
        End Get
        Set(value As Boolean)
            bAllRadiiSame = value
        End Set
    End Property

    ''' <summary>
    ''' Generation only ever sets this to True, never back to False, so a single qualifying
    ''' neighbour test is enough to make it True.
    ''' </summary>
    Public Property IsConvex() As Boolean
        Get
            Return bIsConvex
        End Get
        Set(value As Boolean)
            bIsConvex = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to True, unlike the other Compair flags. Because the two sides are combined with
    ''' Or, the summed full-plus-partial comparison runs only when both objects have this set to
    ''' False.
    ''' </summary>
    Public Property CompairPartialToFull() As Boolean
        Get
            Return bCompairPartialToFull
        End Get
        Set(value As Boolean)
            bCompairPartialToFull = value
        End Set
    End Property

    Public Property CompairGeneralOrientations() As Boolean
        Get
            Return bCompairGeneralOrientations
        End Get
        Set(value As Boolean)
            bCompairGeneralOrientations = value
        End Set
    End Property

    Public Property CompairStartEndRadiusComponents() As Boolean
        Get
            Return bCompairStartEndRadiusComponents
        End Get
        Set(value As Boolean)
            bCompairStartEndRadiusComponents = value
        End Set
    End Property

    Public Property CompairComponentLocationCounts() As Boolean
        Get
            Return bCompairComponentLocationCounts
        End Get
        Set(value As Boolean)
            bCompairComponentLocationCounts = value
        End Set
    End Property

    Public Property CompairSharedCommonCenterPoint() As Boolean
        Get
            Return bCompairSharedCommonCenterPoint
        End Get
        Set(value As Boolean)
            bCompairSharedCommonCenterPoint = value
        End Set
    End Property

    Public Property CompairParallelComponents() As Boolean
        Get
            Return bCompairParallelComponents
        End Get
        Set(value As Boolean)
            bCompairParallelComponents = value
        End Set
    End Property

    Public Property CompairSameRadii() As Boolean
        Get
            Return bCompairSameRadii
        End Get
        Set(value As Boolean)
            bCompairSameRadii = value
        End Set
    End Property

    Public Property CompairIsConvex() As Boolean
        Get
            Return bCompairIsConvex
        End Get
        Set(value As Boolean)
            bCompairIsConvex = value
        End Set
    End Property

    Public Property CompairVerticalScanlineEquality() As Boolean
        Get
            Return bCompairVerticalScanlineEquality
        End Get
        Set(value As Boolean)
            bCompairVerticalScanlineEquality = value
        End Set
    End Property

    Public Property CompairPositiveNegativeSlopedXLineCount() As Boolean
        Get
            Return bCompairPositiveNegativeSlopedXLineCount
        End Get
        Set(value As Boolean)
            bCompairPositiveNegativeSlopedXLineCount = value
        End Set
    End Property

    Public Property CompairPositiveNegativeSlopedYLineCount() As Boolean
        Get
            Return bCompairPositiveNegativeSlopedYLineCount
        End Get
        Set(value As Boolean)
            bCompairPositiveNegativeSlopedYLineCount = value
        End Set
    End Property

#End Region

#Region " Dictionary of standard extended shape metadata "

    ''' <summary>
    ''' Builds a new dictionary on every call, with one profile for each standard shape, so callers
    ''' may change the returned objects without affecting later calls. None of these templates
    ''' changes CompairPartialToFull, so arch buckets are compared one by one. Dictionary.Add throws
    ''' on a repeated key, so each ExtendedShapes value can be added only once.
    ''' </summary>
    Public Shared Function GetStandardExtendedShapesMetadataDictionary() As Dictionary(Of ExtendedShapes, TwoDimensionalShapeMetadata)
        Dim oExtendedShapeDictionary As New Dictionary(Of ExtendedShapes, TwoDimensionalShapeMetadata)
        Dim oNewMetadata As TwoDimensionalShapeMetadata

        Rem Rectangle parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        ' Rectangle: the arch buckets and sloped count stay zero, so any radius component or
        ' sloped line prevents a match. Orientation is not compared, so any aspect ratio fits.
        oNewMetadata.LineCount = 4
        oNewMetadata.StraightLineCount = 4
        oNewMetadata.HorizontalLineCount = 2
        oNewMetadata.VerticalLineCount = 2
        oExtendedShapeDictionary.Add(ExtendedShapes.Rectangle, oNewMetadata)

        Rem Diamond parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        ' Diamond: four straight lines, none vertical or horizontal. Slope signs are not compared,
        ' so any four sloped lines fit.
        oNewMetadata.LineCount = 4
        oNewMetadata.StraightLineCount = 4
        oNewMetadata.SlopedLineCount = 4
        oExtendedShapeDictionary.Add(ExtendedShapes.Diamond, oNewMetadata)

        Rem Right triangle parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        oNewMetadata.LineCount = 3
        oNewMetadata.StraightLineCount = 3
        oNewMetadata.HorizontalLineCount = 1
        oNewMetadata.VerticalLineCount = 1
        oNewMetadata.SlopedLineCount = 1
        ' With the X-sign check on and NegativeXSlopedLineCount left at 0, the one sloped line
        ' must fall in [0, pi/2) or in the final quadrant branch. A line heading into [pi/2,
        ' 3pi/2) fails the match.
        oNewMetadata.CompairPositiveNegativeSlopedXLineCount = True
        oNewMetadata.PositiveXSlopedLineCount = 1
        oExtendedShapeDictionary.Add(ExtendedShapes.RightTriangle, oNewMetadata)

        Rem Extended right triangle parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        ' Extended right triangle: same slope-sign rule as the right triangle, with a second
        ' vertical line and four lines in total.
        oNewMetadata.LineCount = 4
        oNewMetadata.StraightLineCount = 4
        oNewMetadata.HorizontalLineCount = 1
        oNewMetadata.VerticalLineCount = 2
        oNewMetadata.SlopedLineCount = 1
        oNewMetadata.CompairPositiveNegativeSlopedXLineCount = True
        oNewMetadata.PositiveXSlopedLineCount = 1
        oExtendedShapeDictionary.Add(ExtendedShapes.ExtendedRightTriangle, oNewMetadata)

        Rem Isosceles triangle parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        oNewMetadata.LineCount = 3
        oNewMetadata.StraightLineCount = 3
        oNewMetadata.HorizontalLineCount = 1
        oNewMetadata.SlopedLineCount = 2
        ' The location check walks only the keys of the profile being tested. With three
        ' components in total, that profile must have exactly one component at each of LeftHead,
        ' RightHead and Sill and at no other location.
        oNewMetadata.CompairComponentLocationCounts = True
        oNewMetadata.ComponentLocationCounts.Add(ComponentLocations.LeftHead, 1)
        oNewMetadata.ComponentLocationCounts.Add(ComponentLocations.RightHead, 1)
        oNewMetadata.ComponentLocationCounts.Add(ComponentLocations.Sill, 1)
        oExtendedShapeDictionary.Add(ExtendedShapes.IsoscelesTriangle, oNewMetadata)

        Rem Extended isosceles triangle parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        ' Extended isosceles triangle: the isosceles location rule, widened by one LeftSide and
        ' one RightSide vertical, five lines in total.
        oNewMetadata.LineCount = 5
        oNewMetadata.StraightLineCount = 5
        oNewMetadata.HorizontalLineCount = 1
        oNewMetadata.VerticalLineCount = 2
        oNewMetadata.SlopedLineCount = 2
        oNewMetadata.CompairComponentLocationCounts = True
        oNewMetadata.ComponentLocationCounts.Add(ComponentLocations.LeftSide, 1)
        oNewMetadata.ComponentLocationCounts.Add(ComponentLocations.LeftHead, 1)
        oNewMetadata.ComponentLocationCounts.Add(ComponentLocations.RightHead, 1)
        oNewMetadata.ComponentLocationCounts.Add(ComponentLocations.RightSide, 1)
        oNewMetadata.ComponentLocationCounts.Add(ComponentLocations.Sill, 1)
        ' Requires the generated profile to report equal gaps on every vertical scanline that
        ' crosses the outline twice.
        oNewMetadata.CompairVerticalScanlineEquality = True
        oNewMetadata.VerticalScanlinesEqual = True
        oNewMetadata.CompairIsConvex = True
        ' Requires a generated profile in which no neighbouring pair produced an even crossing
        ' count, since any such pair would set IsConvex to True.
        oNewMetadata.IsConvex = False
        oExtendedShapeDictionary.Add(ExtendedShapes.ExtendedIsoscelesTriangle, oNewMetadata)

        Rem Clipped corner parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        ' Clipped corner: a rectangle with one corner replaced by a single sloped line.
        oNewMetadata.LineCount = 5
        oNewMetadata.StraightLineCount = 5
        oNewMetadata.HorizontalLineCount = 2
        oNewMetadata.VerticalLineCount = 2
        oNewMetadata.SlopedLineCount = 1
        oExtendedShapeDictionary.Add(ExtendedShapes.ClippedCorner, oNewMetadata)

        Rem Double clipped corner parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        ' Double clipped corner: two sloped lines replace two corners; slope signs are not
        ' checked, so any two corners qualify.
        oNewMetadata.LineCount = 6
        oNewMetadata.StraightLineCount = 6
        oNewMetadata.HorizontalLineCount = 2
        oNewMetadata.VerticalLineCount = 2
        oNewMetadata.SlopedLineCount = 2
        oExtendedShapeDictionary.Add(ExtendedShapes.DoubleClippedCorner, oNewMetadata)

        Rem Hexagon parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        ' Hexagon: two horizontal lines and four sloped lines, with no vertical lines allowed.
        oNewMetadata.LineCount = 6
        oNewMetadata.StraightLineCount = 6
        oNewMetadata.HorizontalLineCount = 2
        oNewMetadata.SlopedLineCount = 4
        oExtendedShapeDictionary.Add(ExtendedShapes.Hexagon, oNewMetadata)

        Rem Octagon parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        ' Octagon: two of each axis-aligned direction plus four sloped lines.
        oNewMetadata.LineCount = 8
        oNewMetadata.StraightLineCount = 8
        oNewMetadata.HorizontalLineCount = 2
        oNewMetadata.VerticalLineCount = 2
        oNewMetadata.SlopedLineCount = 4
        oExtendedShapeDictionary.Add(ExtendedShapes.Octagon, oNewMetadata)

        Rem Half round parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        ' Half round: one straight horizontal line and one upper-range arc whose ends both lie
        ' pi/2 from pi/2 (for example 0 to pi), with a negative sweep.
        oNewMetadata.LineCount = 2
        oNewMetadata.StraightLineCount = 1
        oNewMetadata.RadiusLineCount = 1
        oNewMetadata.HorizontalLineCount = 1
        oNewMetadata.FullArchCount = 1
        oNewMetadata.CounterClockwiseRadiusLines = 1
        oExtendedShapeDictionary.Add(ExtendedShapes.HalfRound, oNewMetadata)

        Rem Extended half round parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        ' Extended half round: the half round plus two vertical lines, four lines in total.
        oNewMetadata.LineCount = 4
        oNewMetadata.StraightLineCount = 3
        oNewMetadata.RadiusLineCount = 1
        oNewMetadata.HorizontalLineCount = 1
        oNewMetadata.VerticalLineCount = 2
        oNewMetadata.FullArchCount = 1
        oNewMetadata.CounterClockwiseRadiusLines = 1
        oExtendedShapeDictionary.Add(ExtendedShapes.ExtendedHalfRound, oNewMetadata)

        Rem Eyebrow parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        ' Eyebrow: as the half round, but the arc must be a partial arch, e.g. pi/6 to 5pi/6,
        ' rather than a full one.
        oNewMetadata.LineCount = 2
        oNewMetadata.StraightLineCount = 1
        oNewMetadata.RadiusLineCount = 1
        oNewMetadata.HorizontalLineCount = 1
        oNewMetadata.PartialArchCount = 1
        oNewMetadata.CounterClockwiseRadiusLines = 1
        oExtendedShapeDictionary.Add(ExtendedShapes.Eyebrow, oNewMetadata)

        Rem Extended eyebrow parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        ' Extended eyebrow: the eyebrow plus two vertical lines.
        oNewMetadata.LineCount = 4
        oNewMetadata.StraightLineCount = 3
        oNewMetadata.RadiusLineCount = 1
        oNewMetadata.HorizontalLineCount = 1
        oNewMetadata.VerticalLineCount = 2
        oNewMetadata.PartialArchCount = 1
        oNewMetadata.CounterClockwiseRadiusLines = 1
        oExtendedShapeDictionary.Add(ExtendedShapes.ExtendedEyebrow, oNewMetadata)

        Rem Quarter round parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        ' Quarter round: one horizontal line, one vertical line and one full quarter arc such as 0
        ' to pi/2, swept negatively.
        oNewMetadata.LineCount = 3
        oNewMetadata.StraightLineCount = 2
        oNewMetadata.RadiusLineCount = 1
        oNewMetadata.HorizontalLineCount = 1
        oNewMetadata.VerticalLineCount = 1
        oNewMetadata.FullQuarterArchCount = 1
        oNewMetadata.CounterClockwiseRadiusLines = 1
        oExtendedShapeDictionary.Add(ExtendedShapes.QuarterRound, oNewMetadata)

        Rem Extended quarter round parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        ' Extended quarter round: the quarter round plus a second vertical line.
        oNewMetadata.LineCount = 4
        oNewMetadata.StraightLineCount = 3
        oNewMetadata.RadiusLineCount = 1
        oNewMetadata.HorizontalLineCount = 1
        oNewMetadata.VerticalLineCount = 2
        oNewMetadata.FullQuarterArchCount = 1
        oNewMetadata.CounterClockwiseRadiusLines = 1
        oExtendedShapeDictionary.Add(ExtendedShapes.ExtendedQuarterRound, oNewMetadata)

        Rem Quarter eyebrow parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        ' Quarter eyebrow: like the quarter round, but the arc must be a partial quarter with
        ' neither end pi/2 from pi/2.
        oNewMetadata.LineCount = 3
        oNewMetadata.StraightLineCount = 2
        oNewMetadata.RadiusLineCount = 1
        oNewMetadata.HorizontalLineCount = 1
        oNewMetadata.VerticalLineCount = 1
        oNewMetadata.PartialQuarterArchCount = 1
        oNewMetadata.CounterClockwiseRadiusLines = 1
        oExtendedShapeDictionary.Add(ExtendedShapes.QuarterEyebrow, oNewMetadata)

        Rem Gothic eyebrow parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        ' Gothic eyebrow: two partial quarter arcs, both with negative sweep, over one horizontal
        ' line.
        oNewMetadata.LineCount = 3
        oNewMetadata.StraightLineCount = 1
        oNewMetadata.RadiusLineCount = 2
        oNewMetadata.HorizontalLineCount = 1
        oNewMetadata.PartialQuarterArchCount = 2
        oNewMetadata.CounterClockwiseRadiusLines = 2
        oExtendedShapeDictionary.Add(ExtendedShapes.GothicEyebrow, oNewMetadata)

        Rem Extended gothic eyebrow parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        ' Extended gothic eyebrow: the gothic eyebrow plus two vertical lines.
        oNewMetadata.LineCount = 5
        oNewMetadata.StraightLineCount = 3
        oNewMetadata.RadiusLineCount = 2
        oNewMetadata.VerticalLineCount = 2
        oNewMetadata.HorizontalLineCount = 1
        oNewMetadata.PartialQuarterArchCount = 2
        oNewMetadata.CounterClockwiseRadiusLines = 2
        oExtendedShapeDictionary.Add(ExtendedShapes.ExtendedGothicEyebrow, oNewMetadata)

        Rem Full circle parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        ' Full circle: one radius component and no lines. Every arch bucket is expected to be
        ' zero, so the circle's angles must not place it in any arch bucket.
        oNewMetadata.LineCount = 1
        oNewMetadata.RadiusLineCount = 1
        oNewMetadata.CounterClockwiseRadiusLines = 1
        oExtendedShapeDictionary.Add(ExtendedShapes.FullCircle, oNewMetadata)

        Return oExtendedShapeDictionary
    End Function

#End Region

#Region " Dictionary of Rail extended shape metadata "

    ''' <summary>
    ''' Built the same way as the standard dictionary, as a new object on each call. Most entries
    ''' set CompairPartialToFull to False so full and partial buckets would be summed, but that only
    ''' applies when the compared profile also has the flag False.
    ''' </summary>
    Public Shared Function GetSnRRailExtendedShapesMetadataDictionary() As Dictionary(Of ExtendedShapes, TwoDimensionalShapeMetadata)
        Dim oExtendedShapeDictionary As New Dictionary(Of ExtendedShapes, TwoDimensionalShapeMetadata)
        Dim oNewMetadata As TwoDimensionalShapeMetadata


        Rem standard rectangle parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        ' CompairGeneralOrientations is True while the orientation is left at NotSpecified, so
        ' only outlines whose width and height agree within 0.001 match, e.g. 20 by 20.
        oNewMetadata.LineCount = 4
        oNewMetadata.StraightLineCount = 4
        oNewMetadata.HorizontalLineCount = 2
        oNewMetadata.VerticalLineCount = 2
        'set the general orientation comparison flag
        oNewMetadata.CompairGeneralOrientations = True
        oExtendedShapeDictionary.Add(ExtendedShapes.StandardRect, oNewMetadata)

        Rem standard vertical rectangle parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        ' Matches only outlines taller than they are wide, e.g. 10 wide by 40 tall.
        oNewMetadata.LineCount = 4
        oNewMetadata.StraightLineCount = 4
        oNewMetadata.HorizontalLineCount = 2
        oNewMetadata.VerticalLineCount = 2
        oNewMetadata.GeneralOrientation = GeneralOrientations.Vertical
        'set the general orientation comparison flag
        oNewMetadata.CompairGeneralOrientations = True
        oExtendedShapeDictionary.Add(ExtendedShapes.StandardVerticalRect, oNewMetadata)

        Rem standard horizontal rectangle parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        ' Matches only outlines wider than they are tall, e.g. 40 wide by 10 tall.
        oNewMetadata.LineCount = 4
        oNewMetadata.StraightLineCount = 4
        oNewMetadata.HorizontalLineCount = 2
        oNewMetadata.VerticalLineCount = 2
        oNewMetadata.GeneralOrientation = GeneralOrientations.Horizontal
        'set the general orientation comparison flag
        oNewMetadata.CompairGeneralOrientations = True
        oExtendedShapeDictionary.Add(ExtendedShapes.StandardHorizontalRect, oNewMetadata)

        Rem Arch out, arch in parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        ' Two concentric arcs with different radius values make ParallelRadiusComponents 2,
        ' because generation counts the pair from both sides. One arc must sweep each way.
        oNewMetadata.LineCount = 4
        oNewMetadata.StraightLineCount = 2
        oNewMetadata.RadiusLineCount = 2
        oNewMetadata.VerticalLineCount = 2
        oNewMetadata.PartialArchCount = 2
        oNewMetadata.ClockwiseRadiusLines = 1
        oNewMetadata.CounterClockwiseRadiusLines = 1
        oNewMetadata.CompairPartialToFull = False
        oNewMetadata.ParallelRadiusComponents = 2
        oNewMetadata.CompairParallelComponents = True
        oExtendedShapeDictionary.Add(ExtendedShapes.ArchOutArchIn, oNewMetadata)

        Rem Arch out, rect in parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        ' Arch out, rect in: one partial upper arc swept negatively, with a horizontal line on the
        ' other side.
        oNewMetadata.LineCount = 4
        oNewMetadata.StraightLineCount = 3
        oNewMetadata.RadiusLineCount = 1
        oNewMetadata.VerticalLineCount = 2
        oNewMetadata.HorizontalLineCount = 1
        oNewMetadata.PartialArchCount = 1
        oNewMetadata.CounterClockwiseRadiusLines = 1
        oNewMetadata.CompairPartialToFull = False
        oExtendedShapeDictionary.Add(ExtendedShapes.ArchOutRectIn, oNewMetadata)

        Rem rect out, arch in parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        ' Same counts as arch out, rect in, except that the single arc must have a zero or
        ' positive sweep.
        oNewMetadata.LineCount = 4
        oNewMetadata.StraightLineCount = 3
        oNewMetadata.RadiusLineCount = 1
        oNewMetadata.VerticalLineCount = 2
        oNewMetadata.HorizontalLineCount = 1
        oNewMetadata.PartialArchCount = 1
        oNewMetadata.ClockwiseRadiusLines = 1
        oNewMetadata.CompairPartialToFull = False
        oExtendedShapeDictionary.Add(ExtendedShapes.RectOutArchIn, oNewMetadata)

        Rem inv arch out, inv arch in parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        ' Inverse form of arch out, arch in: two partial lower-range arcs forming one concentric
        ' pair counted twice.
        oNewMetadata.LineCount = 4
        oNewMetadata.StraightLineCount = 2
        oNewMetadata.RadiusLineCount = 2
        oNewMetadata.VerticalLineCount = 2
        oNewMetadata.PartialInverseArchCount = 2
        oNewMetadata.ClockwiseRadiusLines = 1
        oNewMetadata.CounterClockwiseRadiusLines = 1
        oNewMetadata.CompairPartialToFull = False
        oNewMetadata.ParallelRadiusComponents = 2
        oNewMetadata.CompairParallelComponents = True
        oExtendedShapeDictionary.Add(ExtendedShapes.InvArchOutInvArchIn, oNewMetadata)

        Rem inv arc out, rect in parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        ' One partial lower-range arc with zero or positive sweep, plus a horizontal line.
        oNewMetadata.LineCount = 4
        oNewMetadata.StraightLineCount = 3
        oNewMetadata.RadiusLineCount = 1
        oNewMetadata.VerticalLineCount = 2
        oNewMetadata.HorizontalLineCount = 1
        oNewMetadata.PartialInverseArchCount = 1
        oNewMetadata.ClockwiseRadiusLines = 1
        oNewMetadata.CompairPartialToFull = False
        oExtendedShapeDictionary.Add(ExtendedShapes.InvArchOutRectIn, oNewMetadata)

        Rem rect out, inv arc in parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        ' One partial lower-range arc with negative sweep, plus a horizontal line.
        oNewMetadata.LineCount = 4
        oNewMetadata.StraightLineCount = 3
        oNewMetadata.RadiusLineCount = 1
        oNewMetadata.VerticalLineCount = 2
        oNewMetadata.HorizontalLineCount = 1
        oNewMetadata.PartialInverseArchCount = 1
        oNewMetadata.CounterClockwiseRadiusLines = 1
        oNewMetadata.CompairPartialToFull = False
        oExtendedShapeDictionary.Add(ExtendedShapes.RectOutInvArchIn, oNewMetadata)

        Rem arch out, inv arc in parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        ' One upper and one lower partial arc, both swept negatively. Their centres must differ
        ' and their radius values must be equal.
        oNewMetadata.LineCount = 4
        oNewMetadata.StraightLineCount = 2
        oNewMetadata.RadiusLineCount = 2
        oNewMetadata.VerticalLineCount = 2
        oNewMetadata.PartialArchCount = 1
        oNewMetadata.PartialInverseArchCount = 1
        oNewMetadata.CounterClockwiseRadiusLines = 2
        oNewMetadata.CompairPartialToFull = False
        oNewMetadata.RadiiShareCommonCenterPoint = False
        oNewMetadata.CompairSharedCommonCenterPoint = True
        oNewMetadata.AllRadiiSame = True
        oNewMetadata.CompairSameRadii = True
        oExtendedShapeDictionary.Add(ExtendedShapes.ArchOutInvArchIn, oNewMetadata)

        Rem ogee out, ogee in parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        ' Six arcs, four of which must start or end on a quarter angle, all with the same radius
        ' value and split three and three by sweep direction.
        oNewMetadata.LineCount = 8
        oNewMetadata.StraightLineCount = 2
        oNewMetadata.RadiusLineCount = 6
        oNewMetadata.VerticalLineCount = 2
        oNewMetadata.PartialArchCount = 2
        oNewMetadata.PartialInverseQuarterArchCount = 4
        oNewMetadata.ClockwiseRadiusLines = 3
        oNewMetadata.CounterClockwiseRadiusLines = 3
        oNewMetadata.CompairPartialToFull = False
        oNewMetadata.RadiusComponentStartEndAtQuarterCount = 4
        oNewMetadata.CompairStartEndRadiusComponents = True
        oNewMetadata.AllRadiiSame = True
        oNewMetadata.CompairSameRadii = True
        oExtendedShapeDictionary.Add(ExtendedShapes.OgeeOutOgeeIn, oNewMetadata)

        Rem ogee out, rect in parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        ' Ogee out, rect in: half of the ogee set, with a horizontal line; two of three arcs must
        ' touch a quarter angle.
        oNewMetadata.LineCount = 6
        oNewMetadata.StraightLineCount = 3
        oNewMetadata.RadiusLineCount = 3
        oNewMetadata.VerticalLineCount = 2
        oNewMetadata.HorizontalLineCount = 1
        oNewMetadata.PartialArchCount = 1
        oNewMetadata.PartialInverseQuarterArchCount = 2
        oNewMetadata.ClockwiseRadiusLines = 2
        oNewMetadata.CounterClockwiseRadiusLines = 1
        oNewMetadata.CompairPartialToFull = False
        oNewMetadata.RadiusComponentStartEndAtQuarterCount = 2
        oNewMetadata.CompairStartEndRadiusComponents = True
        oNewMetadata.AllRadiiSame = True
        oNewMetadata.CompairSameRadii = True
        oExtendedShapeDictionary.Add(ExtendedShapes.OgeeOutRectIn, oNewMetadata)

        Rem rect out, ogee in parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        ' Mirror of ogee out, rect in with the sweep counts swapped: one with zero or positive
        ' sweep, two negative.
        oNewMetadata.LineCount = 6
        oNewMetadata.StraightLineCount = 3
        oNewMetadata.RadiusLineCount = 3
        oNewMetadata.VerticalLineCount = 2
        oNewMetadata.HorizontalLineCount = 1
        oNewMetadata.PartialArchCount = 1
        oNewMetadata.PartialInverseQuarterArchCount = 2
        oNewMetadata.ClockwiseRadiusLines = 1
        oNewMetadata.CounterClockwiseRadiusLines = 2
        oNewMetadata.CompairPartialToFull = False
        oNewMetadata.RadiusComponentStartEndAtQuarterCount = 2
        oNewMetadata.CompairStartEndRadiusComponents = True
        oNewMetadata.AllRadiiSame = True
        oNewMetadata.CompairSameRadii = True
        oExtendedShapeDictionary.Add(ExtendedShapes.RectOutOgeeIn, oNewMetadata)

        Rem inv ogee out, inv ogee in parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        ' Inverse ogee on both sides: the upper and lower roles of the ogee template are
        ' exchanged.
        oNewMetadata.LineCount = 8
        oNewMetadata.StraightLineCount = 2
        oNewMetadata.RadiusLineCount = 6
        oNewMetadata.VerticalLineCount = 2
        oNewMetadata.PartialInverseArchCount = 2
        oNewMetadata.PartialQuarterArchCount = 4
        oNewMetadata.ClockwiseRadiusLines = 3
        oNewMetadata.CounterClockwiseRadiusLines = 3
        oNewMetadata.CompairPartialToFull = False
        oNewMetadata.RadiusComponentStartEndAtQuarterCount = 4
        oNewMetadata.CompairStartEndRadiusComponents = True
        oNewMetadata.AllRadiiSame = True
        oNewMetadata.CompairSameRadii = True
        oExtendedShapeDictionary.Add(ExtendedShapes.InvOgeeOutInvOgeeIn, oNewMetadata)

        Rem inv ogee out, rectin parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        ' Inverse ogee out, rect in: one lower partial arch and two upper partial quarters, all
        ' with the same radius value.
        oNewMetadata.LineCount = 6
        oNewMetadata.StraightLineCount = 3
        oNewMetadata.RadiusLineCount = 3
        oNewMetadata.VerticalLineCount = 2
        oNewMetadata.HorizontalLineCount = 1
        oNewMetadata.PartialInverseArchCount = 1
        oNewMetadata.PartialQuarterArchCount = 2
        oNewMetadata.ClockwiseRadiusLines = 1
        oNewMetadata.CounterClockwiseRadiusLines = 2
        oNewMetadata.CompairPartialToFull = False
        oNewMetadata.RadiusComponentStartEndAtQuarterCount = 2
        oNewMetadata.CompairStartEndRadiusComponents = True
        oNewMetadata.AllRadiiSame = True
        oNewMetadata.CompairSameRadii = True
        oExtendedShapeDictionary.Add(ExtendedShapes.InvOgeeOutRectIn, oNewMetadata)

        Rem rect out, ogeeinv in parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        ' Mirror of inverse ogee out, rect in with the sweep counts swapped.
        oNewMetadata.LineCount = 6
        oNewMetadata.StraightLineCount = 3
        oNewMetadata.RadiusLineCount = 3
        oNewMetadata.VerticalLineCount = 2
        oNewMetadata.HorizontalLineCount = 1
        oNewMetadata.PartialInverseArchCount = 1
        oNewMetadata.PartialQuarterArchCount = 2
        oNewMetadata.ClockwiseRadiusLines = 2
        oNewMetadata.CounterClockwiseRadiusLines = 1
        oNewMetadata.CompairPartialToFull = False
        oNewMetadata.RadiusComponentStartEndAtQuarterCount = 2
        oNewMetadata.CompairStartEndRadiusComponents = True
        oNewMetadata.AllRadiiSame = True
        oNewMetadata.CompairSameRadii = True
        oExtendedShapeDictionary.Add(ExtendedShapes.RectOutInvOgeeIn, oNewMetadata)

        Rem ogee out, inv ogee in parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        ' Mixed ogee: one of each partial arch kind and two of each partial quarter kind, with
        ' four arcs swept zero-or-positive and two negative.
        oNewMetadata.LineCount = 8
        oNewMetadata.StraightLineCount = 2
        oNewMetadata.RadiusLineCount = 6
        oNewMetadata.VerticalLineCount = 2
        oNewMetadata.PartialArchCount = 1
        oNewMetadata.PartialInverseArchCount = 1
        oNewMetadata.PartialQuarterArchCount = 2
        oNewMetadata.PartialInverseQuarterArchCount = 2
        oNewMetadata.ClockwiseRadiusLines = 4
        oNewMetadata.CounterClockwiseRadiusLines = 2
        oNewMetadata.CompairPartialToFull = False
        oNewMetadata.RadiusComponentStartEndAtQuarterCount = 4
        oNewMetadata.CompairStartEndRadiusComponents = True
        oNewMetadata.AllRadiiSame = True
        oNewMetadata.CompairSameRadii = True
        oExtendedShapeDictionary.Add(ExtendedShapes.OgeeOutInvOgeeIn, oNewMetadata)

        Rem inv ogee out, ogee in parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        ' Mirror of the mixed ogee with the sweep counts swapped: two zero-or-positive, four
        ' negative.
        oNewMetadata.LineCount = 8
        oNewMetadata.StraightLineCount = 2
        oNewMetadata.RadiusLineCount = 6
        oNewMetadata.VerticalLineCount = 2
        oNewMetadata.PartialArchCount = 1
        oNewMetadata.PartialInverseArchCount = 1
        oNewMetadata.PartialQuarterArchCount = 2
        oNewMetadata.PartialInverseQuarterArchCount = 2
        oNewMetadata.ClockwiseRadiusLines = 2
        oNewMetadata.CounterClockwiseRadiusLines = 4
        oNewMetadata.CompairPartialToFull = False
        oNewMetadata.RadiusComponentStartEndAtQuarterCount = 4
        oNewMetadata.CompairStartEndRadiusComponents = True
        oNewMetadata.AllRadiiSame = True
        oNewMetadata.CompairSameRadii = True
        oExtendedShapeDictionary.Add(ExtendedShapes.InvOgeeOutOgeeIn, oNewMetadata)

        Rem French ogee out, frenchOgee in parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        ' French ogee on both sides: two upper and two lower partial arcs, with equal gaps
        ' required on the scanlines that cross the outline twice.
        oNewMetadata.LineCount = 6
        oNewMetadata.StraightLineCount = 2
        oNewMetadata.RadiusLineCount = 4
        oNewMetadata.VerticalLineCount = 2
        oNewMetadata.PartialArchCount = 2
        oNewMetadata.PartialInverseArchCount = 2
        oNewMetadata.ClockwiseRadiusLines = 2
        oNewMetadata.CounterClockwiseRadiusLines = 2
        oNewMetadata.CompairPartialToFull = False
        oNewMetadata.CompairVerticalScanlineEquality = True
        oNewMetadata.VerticalScanlinesEqual = True
        oExtendedShapeDictionary.Add(ExtendedShapes.FrenchOgeeOutFrenchOgeeIn, oNewMetadata)

        Rem French ogee out, rect in parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        ' Location counts require two components at Head and one each at LeftSide, RightSide and
        ' Sill, five in all, matching LineCount.
        oNewMetadata.LineCount = 5
        oNewMetadata.StraightLineCount = 3
        oNewMetadata.RadiusLineCount = 2
        oNewMetadata.VerticalLineCount = 2
        oNewMetadata.HorizontalLineCount = 1
        oNewMetadata.PartialArchCount = 1
        oNewMetadata.PartialInverseArchCount = 1
        oNewMetadata.ClockwiseRadiusLines = 1
        oNewMetadata.CounterClockwiseRadiusLines = 1
        oNewMetadata.CompairPartialToFull = False
        oNewMetadata.ComponentLocationCounts.Add(ComponentLocations.LeftSide, 1)
        oNewMetadata.ComponentLocationCounts.Add(ComponentLocations.RightSide, 1)
        oNewMetadata.ComponentLocationCounts.Add(ComponentLocations.Head, 2)
        oNewMetadata.ComponentLocationCounts.Add(ComponentLocations.Sill, 1)
        oNewMetadata.CompairComponentLocationCounts = True
        oExtendedShapeDictionary.Add(ExtendedShapes.FrenchOgeeOutRectIn, oNewMetadata)

        Rem rect out, frenchOgee in parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        ' The reverse of the previous entry: one component at Head and two at Sill.
        oNewMetadata.LineCount = 5
        oNewMetadata.StraightLineCount = 3
        oNewMetadata.RadiusLineCount = 2
        oNewMetadata.VerticalLineCount = 2
        oNewMetadata.HorizontalLineCount = 1
        oNewMetadata.PartialArchCount = 1
        oNewMetadata.PartialInverseArchCount = 1
        oNewMetadata.ClockwiseRadiusLines = 1
        oNewMetadata.CounterClockwiseRadiusLines = 1
        oNewMetadata.CompairPartialToFull = False
        oNewMetadata.ComponentLocationCounts.Add(ComponentLocations.LeftSide, 1)
        oNewMetadata.ComponentLocationCounts.Add(ComponentLocations.RightSide, 1)
        oNewMetadata.ComponentLocationCounts.Add(ComponentLocations.Head, 1)
        oNewMetadata.ComponentLocationCounts.Add(ComponentLocations.Sill, 2)
        oNewMetadata.CompairComponentLocationCounts = True
        oExtendedShapeDictionary.Add(ExtendedShapes.RectOutFrenchOgeeIn, oNewMetadata)

        Rem rail parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        ' Rail with four horizontal lines, one upper and one lower partial arc, both swept
        ' negatively.
        oNewMetadata.LineCount = 8
        oNewMetadata.StraightLineCount = 6
        oNewMetadata.RadiusLineCount = 2
        oNewMetadata.VerticalLineCount = 2
        oNewMetadata.HorizontalLineCount = 4
        oNewMetadata.PartialArchCount = 1
        oNewMetadata.PartialInverseArchCount = 1
        oNewMetadata.CounterClockwiseRadiusLines = 2
        oNewMetadata.CompairPartialToFull = False
        oExtendedShapeDictionary.Add(ExtendedShapes.BulletRail, oNewMetadata)

        ' True circle rail: one upper and one lower partial arc that must share a centre within
        ' 0.001, both swept negatively.
        oNewMetadata = New TwoDimensionalShapeMetadata
        oNewMetadata.LineCount = 4
        oNewMetadata.StraightLineCount = 2
        oNewMetadata.RadiusLineCount = 2
        oNewMetadata.VerticalLineCount = 2
        oNewMetadata.PartialArchCount = 1
        oNewMetadata.PartialInverseArchCount = 1
        oNewMetadata.CounterClockwiseRadiusLines = 2
        oNewMetadata.CompairPartialToFull = False
        oNewMetadata.RadiiShareCommonCenterPoint = True
        oNewMetadata.CompairSharedCommonCenterPoint = True
        oExtendedShapeDictionary.Add(ExtendedShapes.TrueCircleRail, oNewMetadata)

        'peaked out, inv peaked in parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        ' Six straight lines with four sloped, and the generated IsConvex must stay False.
        oNewMetadata.LineCount = 6
        oNewMetadata.StraightLineCount = 6
        oNewMetadata.VerticalLineCount = 2
        oNewMetadata.SlopedLineCount = 4
        oNewMetadata.CompairIsConvex = True
        oNewMetadata.IsConvex = False
        oExtendedShapeDictionary.Add(ExtendedShapes.PeakedOutInvPeakedIn, oNewMetadata)

        'arch def rect out, arch def rect in parameters
        oNewMetadata = New TwoDimensionalShapeMetadata
        ' ParallelRadiusComponents is set to 2 while CompairParallelComponents stays False, so
        ' that value is only compared when the other profile enables the check.
        oNewMetadata.LineCount = 8
        oNewMetadata.StraightLineCount = 6
        oNewMetadata.RadiusLineCount = 2
        oNewMetadata.HorizontalLineCount = 4
        oNewMetadata.VerticalLineCount = 2
        oNewMetadata.PartialArchCount = 2
        oNewMetadata.ClockwiseRadiusLines = 1
        oNewMetadata.CounterClockwiseRadiusLines = 1
        oNewMetadata.CompairPartialToFull = False
        oNewMetadata.ParallelRadiusComponents = 2
        oExtendedShapeDictionary.Add(ExtendedShapes.ArchDefRectOutArchDefRectIn, oNewMetadata)

        Return oExtendedShapeDictionary
    End Function

#End Region

#Region " Generate metadata information from an ADP "

    ''' <summary>
    ''' Produces a profile from SourceADP in one pass over its components. For each component it
    ''' widens the bounding box, classifies the component, updates the location counts and then
    ''' tests it against every other component for the pair-based values. After the loop it derives
    ''' width and height, runs the vertical scanline test and sets the orientation. Compair flags
    ''' are left at their defaults.
    ''' </summary>
    Public Shared Function GenerateMetadataInformation(ByVal SourceADP As AAdvacnedDrawingParametric) As TwoDimensionalShapeMetadata
        'create a new metadata object and instantiate values
        Dim oNewMetadata As New TwoDimensionalShapeMetadata

        ' Minimums start at +MaxValue and maximums at -MaxValue so the first coordinate seen
        ' replaces them; with no components they keep these starting values.
        Dim dXMin As Double = System.Double.MaxValue
        Dim dYMin As Double = System.Double.MaxValue
        Dim dXMax As Double = -System.Double.MaxValue
        Dim dYMax As Double = -System.Double.MaxValue

        Dim dWidth As Double = -System.Double.MaxValue
        Dim dHeight As Double = -System.Double.MaxValue

        ' Holds the centre of the first radius component met, against which every later centre is
        ' compared.
        Dim oRadiiCommonPoint As PointD = PointD.Empty
        Dim bRadiiCommonPointSet As Boolean = False

        'Get the source adp components
        Dim oSourceComponents As List(Of IComponent) = SourceADP.Components


        ' Outer loop. Every component, whatever its type, adds to LineCount and to its location
        ' count.
        For Each oComponent As IComponent In oSourceComponents
            'get a reference to the new metadata

            oNewMetadata.LineCount += 1

            'determine the expanded bounds of the shape
            Select Case oComponent.ComponentType
                Case ComponentTypes.Line
                    ' The implicit conversion relies on a component reporting ComponentTypes.Line
                    ' being a LineComponent instance.
                    Dim oLine As LineComponent = oComponent

                    'update the min/max values
                    If oLine.StartPoint.X < dXMin Then dXMin = oComponent.StartPoint.X
                    If oLine.EndPoint.X < dXMin Then dXMin = oComponent.EndPoint.X

                    If oLine.StartPoint.Y < dYMin Then dYMin = oComponent.StartPoint.Y
                    If oLine.EndPoint.Y < dYMin Then dYMin = oComponent.EndPoint.Y

                    If oLine.StartPoint.X > dXMax Then dXMax = oComponent.StartPoint.X
                    If oLine.EndPoint.X > dXMax Then dXMax = oComponent.EndPoint.X

                    If oLine.StartPoint.Y > dYMax Then dYMax = oComponent.StartPoint.Y
                    If oLine.EndPoint.Y > dYMax Then dYMax = oComponent.EndPoint.Y
                ' For arcs the extents come from GetRadiusBox rather than the endpoints: Left and
                ' Right bound X, Bottom is taken as the lowest Y and Top as the highest.
                Case ComponentTypes.Radius
                    Dim oRadius As RadiusComponent = oComponent
                    Dim oRadiusComponentBox As RectangleF = oRadius.GetRadiusBox()

                    If oRadiusComponentBox.Left < dXMin Then dXMin = oRadiusComponentBox.Left
                    If oRadiusComponentBox.Bottom < dYMin Then dYMin = oRadiusComponentBox.Bottom
                    If oRadiusComponentBox.Right > dXMax Then dXMax = oRadiusComponentBox.Right
                    If oRadiusComponentBox.Top > dYMax Then dYMax = oRadiusComponentBox.Top
            End Select

            'do an initial metadata sort
            'also determine if we have radius with a shared center point

            'determine the component type
            Select Case oComponent.ComponentType
                ' Second pass over the same component that classifies it into the count fields.
                Case ComponentTypes.Line

                    oNewMetadata.StraightLineCount += 1

                    'determine the line orientation
                    'first check if it is a vertical line
                    If Math.Abs(oComponent.StartPoint.X - oComponent.EndPoint.X) < 0.001 Then
                        'we have a vertical line
                        oNewMetadata.VerticalLineCount += 1
                    ElseIf Math.Abs(oComponent.StartPoint.Y - oComponent.EndPoint.Y) < 0.001 Then
                        ' Checked only after the vertical test fails, with the same 0.001
                        ' tolerance on Y.
                        oNewMetadata.HorizontalLineCount += 1

                    Else

                        'we have a sloped line
                        oNewMetadata.SlopedLineCount += 1

                        'do a cartesian line quadrant sort

                        'get the line vector
                        Dim oLineVector As VectorComponent = CType(oComponent, LineComponent).GetVector

                        'positive x, positive y
                        If oLineVector.Direction >= 0 And oLineVector.Direction < Math.PI / 2 Then

                            ' Direction in [0, pi/2): for example a line from (0,0) to (3,4) has
                            ' direction about 0.93 and adds one to both positive counts. Every
                            ' sloped line adds exactly one X-sign count and one Y-sign count.
                            oNewMetadata.PositiveXSlopedLineCount += 1
                            oNewMetadata.PositiveYSlopedLineCount += 1

                            'negative x, positive y
                        ElseIf oLineVector.Direction >= Math.PI / 2 And oLineVector.Direction < Math.PI Then

                            ' Direction in [pi/2, pi): heads toward negative X while Y still
                            ' rises.
                            oNewMetadata.NegativeXSlopedLineCount += 1
                            oNewMetadata.PositiveYSlopedLineCount += 1

                            'negative x, negative y
                        ElseIf oLineVector.Direction >= Math.PI And oLineVector.Direction < 1.5 * Math.PI Then

                            ' Direction in [pi, 1.5pi): both X and Y fall.
                            oNewMetadata.NegativeXSlopedLineCount += 1
                            oNewMetadata.NegativeYSlopedLineCount += 1

                            'positive x, negative y
                        Else

                            ' Final branch also catches any direction outside [0, 1.5pi), such as
                            ' 5.5 or a negative value.
                            oNewMetadata.PositiveXSlopedLineCount += 1
                            oNewMetadata.NegativeYSlopedLineCount += 1

                        End If

                    End If
                ' Radius branch: buckets the arc by angular range, records its sweep sign, tracks
                ' centre agreement and runs the quarter-angle test. That test checks
                ' StartAngle/(pi/2) Mod 1 for nearness to 0 or 1: a start of pi gives 2 Mod 1 = 0
                ' and counts, while a start of pi/3 gives about 0.667 and falls back to testing
                ' the end angle. Each component adds at most one.
                Case ComponentTypes.Radius

                    oNewMetadata.RadiusLineCount += 1

                    'cast the radius
                    Dim oRadiusComponent As RadiusComponent = CType(oComponent, RadiusComponent)

                    'get the starting and ending angle offsets
                    Dim dStartAngleOffset As Double = 0
                    Dim dEndAngleOffset As Double = 0

                    'check for the arch topped three components
                    'first check for a positive radius upper bound component
                    If oRadiusComponent.StartAngle >= 0 And _
                       oRadiusComponent.StartAngle <= Math.PI And _
                       oRadiusComponent.EndAngle >= 0 And _
                       oRadiusComponent.EndAngle <= Math.PI Then

                        'get the angle offset
                        Dim dQuarterCircleAngleOffset As Double = Math.PI / 2

                        'get the angle offsets from the quarters
                        dStartAngleOffset = Math.Abs(dQuarterCircleAngleOffset - oRadiusComponent.StartAngle)
                        ' Upper range [0, pi] with distances measured from pi/2. Equal distances
                        ' mean the arc is symmetric about the top: 0 to pi gives pi/2 and pi/2, a
                        ' full arch. Unequal distances with one equal to pi/2 give a full quarter.
                        ' An arc whose angles straddle the range edges matches neither range and
                        ' adds to no bucket. An angle of exactly pi takes this branch because it
                        ' is tested first.
                        dEndAngleOffset = Math.Abs(dQuarterCircleAngleOffset - oRadiusComponent.EndAngle)

                        'if the start/end angle offsets are equal, then we have some percentage of an arch
                        If Math.Abs(dStartAngleOffset - dEndAngleOffset) < 0.001 Then

                            'determine if we have a full arch or not
                            If Math.Abs(dStartAngleOffset - Math.PI / 2) < 0.001 And _
                               Math.Abs(dEndAngleOffset - Math.PI / 2) < 0.001 Then
                                'we have a full arch
                                oNewMetadata.FullArchCount += 1
                            Else
                                'we have a partial arch
                                oNewMetadata.PartialArchCount += 1
                            End If

                        Else

                            'determine if we have a full or partial quarter arch
                            If Math.Abs(dStartAngleOffset - Math.PI / 2) < 0.001 Or _
                               Math.Abs(dEndAngleOffset - Math.PI / 2) < 0.001 Then
                                'we have a full quarter arch
                                oNewMetadata.FullQuarterArchCount += 1
                            Else
                                'we have a partial arch
                                oNewMetadata.PartialQuarterArchCount += 1
                            End If

                        End If

                    ElseIf oRadiusComponent.StartAngle >= Math.PI And _
                    oRadiusComponent.StartAngle < 2 * Math.PI And _
                    oRadiusComponent.EndAngle >= Math.PI And _
                    oRadiusComponent.EndAngle < 2 * Math.PI Then

                        'get the angle offset
                        Dim dQuarterCircleAngleOffset As Double = 3 * Math.PI / 2

                        'get the angle offsets from the quarters
                        dStartAngleOffset = Math.Abs(dQuarterCircleAngleOffset - oRadiusComponent.StartAngle)
                        ' Lower range [pi, 2pi) with distances measured from 3pi/2, filling the
                        ' Inverse buckets. For example pi to 3pi/2 gives distances pi/2 and 0, a
                        ' full inverse quarter.
                        dEndAngleOffset = Math.Abs(dQuarterCircleAngleOffset - oRadiusComponent.EndAngle)

                        'if the start/end angle offsets are equal, then we have some percentage of an arch
                        If Math.Abs(dStartAngleOffset - dEndAngleOffset) < 0.001 Then

                            'determine if we have a full arch or not
                            If Math.Abs(dStartAngleOffset - Math.PI / 2) < 0.001 And _
                               Math.Abs(dEndAngleOffset - Math.PI / 2) < 0.001 Then
                                'we have a full arch
                                oNewMetadata.FullInverseArchCount += 1
                            Else
                                'we have a partial arch
                                oNewMetadata.PartialInverseArchCount += 1
                            End If

                        Else

                            'determine if we have a full or partial quarter arch
                            If Math.Abs(dStartAngleOffset - Math.PI / 2) < 0.001 Or _
                               Math.Abs(dEndAngleOffset - Math.PI / 2) < 0.001 Then
                                'we have a full quarter arch
                                oNewMetadata.FullInverseQuarterArchCount += 1
                            Else
                                'we have a partial arch
                                oNewMetadata.PartialInverseQuarterArchCount += 1
                            End If

                        End If
                    End If

                    'set the clock direction
                    If oRadiusComponent.SweepAngle < 0 Then
                        ' A negative sweep is counted as counter-clockwise; zero and positive
                        ' sweeps both go to the clockwise count.
                        oNewMetadata.CounterClockwiseRadiusLines += 1
                    Else
                        oNewMetadata.ClockwiseRadiusLines += 1
                    End If

                    'check the radius center point
                    If Not bRadiiCommonPointSet Then
                        'establish the initial center point
                        oRadiiCommonPoint = oRadiusComponent.CenterPoint
                        ' The first radius fixes the reference centre and resets the flag to True.
                        bRadiiCommonPointSet = True
                        oNewMetadata.RadiiShareCommonCenterPoint = True

                    Else

                        'check the center point
                        Dim bCenterPointsEqual As Boolean = _
                        (Math.Abs(oRadiiCommonPoint.X - oRadiusComponent.CenterPoint.X) < 0.001) And _
                        (Math.Abs(oRadiiCommonPoint.Y - oRadiusComponent.CenterPoint.Y) < 0.001)

                        ' A later centre more than 0.001 away in X or Y clears the flag, and
                        ' nothing sets it back.
                        If bCenterPointsEqual = False Then
                            oNewMetadata.RadiiShareCommonCenterPoint = False
                        End If
                    End If

                    'check for quarter end/start components
                    If Math.Abs(oRadiusComponent.StartAngle / (Math.PI / 2) Mod 1) < 0.0001 Or _
                       (1 - Math.Abs(oRadiusComponent.StartAngle / (Math.PI / 2) Mod 1)) < 0.0001 Then

                        'increment the quarter start end count
                        oNewMetadata.RadiusComponentStartEndAtQuarterCount += 1
                    Else
                        'check the ending component
                        If Math.Abs(oRadiusComponent.EndAngle / (Math.PI / 2) Mod 1) < 0.0001 Or _
                           (1 - Math.Abs(oRadiusComponent.EndAngle / (Math.PI / 2) Mod 1)) < 0.0001 Then
                            'increment the quarter start end count
                            oNewMetadata.RadiusComponentStartEndAtQuarterCount += 1

                        End If
                    End If

            End Select

            'update the shape location counts (before checking for parallel components)
            If oNewMetadata.ComponentLocationCounts.ContainsKey(oComponent.ComponentLocation) Then
                ' Increments an existing location entry or creates it at 1; this runs for every
                ' component type.
                oNewMetadata.ComponentLocationCounts( _
                oComponent.ComponentLocation) += 1
            Else
                oNewMetadata.ComponentLocationCounts.Add( _
                oComponent.ComponentLocation, 1)
            End If

            'do a general component-component check
            For Each oCheckComponent As IComponent In oSourceComponents

                'if the index is the same then skip
                If oComponent Is oCheckComponent Then Continue For

                'check for parallel radius components 
                If (oComponent.ComponentType = ComponentTypes.Radius And _
                    oCheckComponent.ComponentType = ComponentTypes.Radius) Then

                    'cast the radius components
                    Dim oBaseRadius As RadiusComponent = CType(oComponent, RadiusComponent)
                    ' Inner loop over every other component; the same object is skipped, so each
                    ' unordered pair is visited twice, once from each side.
                    Dim oCheckRadius As RadiusComponent = CType(oCheckComponent, RadiusComponent)

                    'check the radii for equal center points and different radius dimensions 
                    If Math.Abs(oBaseRadius.CenterPoint.X - oCheckRadius.CenterPoint.X) < 0.001 And _
                       Math.Abs(oBaseRadius.CenterPoint.Y - oCheckRadius.CenterPoint.Y) < 0.001 Then

                        ' Radius values are compared exactly, with no tolerance. Concentric radii
                        ' of 10 and 12 add 1 on each visit, giving 2 for the pair.
                        If oBaseRadius.Radius <> oCheckRadius.Radius Then
                            'increment the parallel components
                            oNewMetadata.ParallelRadiusComponents += 1
                        End If

                    End If
                End If

                'check if we have all radii being the same
                If (oComponent.ComponentType = ComponentTypes.Radius And _
                    oCheckComponent.ComponentType = ComponentTypes.Radius) Then
                    ' Any differing pair clears AllRadiiSame; this is again an exact comparison,
                    ' and with zero or one radius components the flag stays True.
                    If CType(oComponent, RadiusComponent).Radius <> _
                    CType(oCheckComponent, RadiusComponent).Radius Then
                        'set the all radii flag
                        oNewMetadata.AllRadiiSame = False
                    End If
                End If

                'also check if we have a convex component or not
                If (True) Then

                    'we need to check only the neighboring components 
                    Dim bBorderTest As Boolean = False

                    'get the source component index
                    Dim iSourceComponentIndex As Integer = _
                    oSourceComponents.IndexOf(oComponent)

                    'check if the component index is not the last component
                    If iSourceComponentIndex < oSourceComponents.Count - 1 Then
                        'the check component shoud be the next sequential component
                        If oSourceComponents.IndexOf(oCheckComponent) = _
                           iSourceComponentIndex + 1 Then
                            'set the neighborhood test flag
                            bBorderTest = True
                        End If
                    ElseIf oSourceComponents.IndexOf(oCheckComponent) = 0 Then
                        'set the neighborhood test flag
                        bBorderTest = True
                    End If

                    ' The pair qualifies only when the check component is next in list order, with
                    ' the last wrapping to the first: for four components that is (0,1), (1,2),
                    ' (2,3) and (3,0). A chord from this component's start to the neighbour's end
                    ' is built, and its midpoint's crossing count against SourceADP's vertices is
                    ' taken. An even count sets IsConvex to True.
                    If bBorderTest Then
                        'we are comparing comparing the source and check components first segment line

                        'get the new line
                        Dim oBorderTestLine As New LineComponent(oComponent.StartPoint, _
                            oCheckComponent.EndPoint)


                        'get all the points of the shape
                        Dim aPoints() As PointD = SourceADP.GetAllVerticies()

                        'if there are an even quantity of intersections set the convex flag
                        If GetCrossingNumber(oBorderTestLine.MidPoint, aPoints) Mod 2 = 0 Then

                            'set the is convex flag
                            oNewMetadata.IsConvex = True

                        End If


                    End If

                End If

            Next


        Next

        'now calulate the shape dimensions
        If dXMin < Double.MaxValue And _
           dXMax > Double.MinValue Then
            ' Computed only when at least one X bound was updated, i.e. at least one component was
            ' measured.
            dWidth = dXMax - dXMin
        End If


        ' Height follows from the Y bounds in the same way.
        If dYMin < Double.MaxValue And _
           dYMin > Double.MinValue Then
            dHeight = dYMax - dYMin
        End If

        'set the vertical scan line analysis values
        Dim dVertScanlineSameValue As Double = -Double.MaxValue
        ' Starts as True and is cleared on the first mismatch.
        oNewMetadata.VerticalScanlinesEqual = True
        ' Each scanline runs from dYMin to dYMax at x = dXMin + dWidth*i/(count+1). With dXMin 0,
        ' width 30 and count 2, that gives x = 10 and x = 20. VB's / yields a Double, so 1/3 does
        ' not truncate to 0.
        For iLoopA As Integer = 1 To oNewMetadata.VerticalScanlineTestCount

            'create the new scan line
            Dim oNewVerticalScanline As LineComponent = _
                New LineComponent(New PointD(dXMin + dWidth * (iLoopA / _
                (oNewMetadata.VerticalScanlineTestCount + 1)), dYMin), _
                New PointD(dXMin + dWidth * (iLoopA / _
                (oNewMetadata.VerticalScanlineTestCount + 1)), dYMax))

            'get a set of scanline intersections
            Dim oVertScanlineIntersects As List(Of PointD) = _
                oNewVerticalScanline.GetIntersectionPoints(oSourceComponents.ToArray)

            'currently a static test for 2 vert scanline intersections
            If oVertScanlineIntersects.Count = 2 Then

                ' Only scanlines that cross the outline exactly twice are measured, and others are
                ' ignored. If no scanline has two crossings, the flag stays True.
                Dim dVertScanlineIntervalValue As Double = _
                     Math.Abs(oVertScanlineIntersects(0).Y - oVertScanlineIntersects(1).Y)

                'set the same value if it has not be defined
                If dVertScanlineSameValue > Double.MinValue Then

                    'check the same interval value
                    If Math.Abs(dVertScanlineIntervalValue - dVertScanlineSameValue) > 0.001 Then
                        'set the vertical scanlines equal value to false
                        oNewMetadata.VerticalScanlinesEqual = False
                        ' A gap that differs from the first by more than 0.001 ends the test with
                        ' False.
                        Exit For
                    End If

                Else
                    ' The sentinel -Double.MaxValue equals Double.MinValue, so the first measured
                    ' gap always lands here and becomes the reference; e.g. gaps of 8 then 8.0005
                    ' keep True, while 8 then 9 clear it.
                    dVertScanlineSameValue = dVertScanlineIntervalValue
                End If
            End If
        Next


        'now sort the shape
        Dim oGeneralOrientation As GeneralOrientations = _
            GeneralOrientations.NotSpecified


        ' A box 30 by 10 gives Horizontal, 10 by 30 gives Vertical, and 20 by 20.0005 gives
        ' NotSpecified.
        If Math.Abs(dWidth - dHeight) < 0.001 Then
            oGeneralOrientation = GeneralOrientations.NotSpecified
        ElseIf dWidth > dHeight Then
            oGeneralOrientation = GeneralOrientations.Horizontal
        ElseIf dHeight > dWidth Then
            oGeneralOrientation = GeneralOrientations.Vertical

        End If

        'set the general orientation
        oNewMetadata.GeneralOrientation = oGeneralOrientation

        ' The returned profile carries default Compair flags, CompairPartialToFull True and the
        ' rest False, so matching depends on the template's flags for the optional checks.
        Return oNewMetadata
    End Function

#End Region

#Region " Shape metadata comparison "

    ''' <summary>
    ''' Compares Me against the argument and returns False at the first difference. The six base
    ''' counts and the two sweep-direction counts are always compared; the other checks run only
    ''' when either side's flag enables them. The location check walks only Me's keys, so swapping
    ''' the two objects can change the result.
    ''' </summary>
    Public Function DoesMetadataMatch(ByVal SourceMetadataComparison As TwoDimensionalShapeMetadata) As Boolean

        Rem check base shape values
        If Me.LineCount <> SourceMetadataComparison.LineCount Then Return False
        ' The base counts are compared unconditionally, so a profile only matches a template with
        ' identical line, radius, vertical, horizontal and sloped totals.
        If Me.StraightLineCount <> SourceMetadataComparison.StraightLineCount Then Return False
        If Me.RadiusLineCount <> SourceMetadataComparison.RadiusLineCount Then Return False
        If Me.VerticalLineCount <> SourceMetadataComparison.VerticalLineCount Then Return False
        If Me.HorizontalLineCount <> SourceMetadataComparison.HorizontalLineCount Then Return False
        If Me.SlopedLineCount <> SourceMetadataComparison.SlopedLineCount Then Return False

        Rem check the general orientation if we have enabled the parameter
        If (Me.CompairGeneralOrientations Or SourceMetadataComparison.CompairGeneralOrientations) Then
            ' Orientation must be equal when either side enables the check; a NotSpecified
            ' template then accepts only near-square boxes.
            If Me.GeneralOrientation <> SourceMetadataComparison.GeneralOrientation Then Return False
        End If

        'check full and partial values (we check partial against full consolidated?
        If (Me.CompairPartialToFull Or SourceMetadataComparison.CompairPartialToFull) Then
            ' Bucket-by-bucket comparison: a profile with FullArchCount 1 does not match a
            ' template with PartialArchCount 1.
            If Me.FullArchCount <> SourceMetadataComparison.FullArchCount Then Return False
            If Me.FullInverseArchCount <> SourceMetadataComparison.FullInverseArchCount Then Return False
            If Me.FullQuarterArchCount <> SourceMetadataComparison.FullQuarterArchCount Then Return False
            If Me.FullInverseQuarterArchCount <> SourceMetadataComparison.FullInverseQuarterArchCount Then Return False

            If Me.PartialArchCount <> SourceMetadataComparison.PartialArchCount Then Return False
            If Me.PartialInverseArchCount <> SourceMetadataComparison.PartialInverseArchCount Then Return False
            If Me.PartialQuarterArchCount <> SourceMetadataComparison.PartialQuarterArchCount Then Return False
            If Me.PartialInverseQuarterArchCount <> SourceMetadataComparison.PartialInverseQuarterArchCount Then Return False
        Else
            'we are going to check any partial against any full

            'build the int values
            Dim iSourceMaxArch As Integer = 0
            ' Summed comparison: full and partial of each family are added together, so a 0-to-pi
            ' arc and a pi/6-to-5pi/6 arc both contribute 1 to the arch family. Quarter families
            ' and inverse families stay separate.
            Dim iSourceMaxInverseArch As Integer = 0
            Dim iSourceMaxQuarterArch As Integer = 0
            Dim iSourceMaxInverseQuarterArch As Integer = 0


            'set all equal so the following function call is not true
            Dim iComparisonMaxArch As Integer = 0
            Dim iComparisonMaxInverseArch As Integer = 0
            Dim iComparisonMaxQuarterArch As Integer = 0
            Dim iComparisonMaxInverseQuarterArch As Integer = 0

            'sum the full and partial values
            iSourceMaxArch += Me.FullArchCount
            iSourceMaxArch += Me.PartialArchCount

            iSourceMaxInverseArch += Me.FullInverseArchCount
            iSourceMaxInverseArch += Me.PartialInverseArchCount

            iSourceMaxQuarterArch += Me.FullQuarterArchCount
            iSourceMaxQuarterArch += Me.PartialQuarterArchCount

            iSourceMaxInverseQuarterArch += Me.FullInverseQuarterArchCount
            iSourceMaxInverseQuarterArch += Me.PartialInverseQuarterArchCount


            'sum the full and partial values
            iComparisonMaxArch += SourceMetadataComparison.FullArchCount
            iComparisonMaxArch += SourceMetadataComparison.PartialArchCount

            iComparisonMaxInverseArch += SourceMetadataComparison.FullInverseArchCount
            iComparisonMaxInverseArch += SourceMetadataComparison.PartialInverseArchCount

            iComparisonMaxQuarterArch += SourceMetadataComparison.FullQuarterArchCount
            iComparisonMaxQuarterArch += SourceMetadataComparison.PartialQuarterArchCount

            iComparisonMaxInverseQuarterArch += SourceMetadataComparison.FullInverseQuarterArchCount
            iComparisonMaxInverseQuarterArch += SourceMetadataComparison.PartialInverseQuarterArchCount

            'now do the comparisons
            If iSourceMaxArch <> iComparisonMaxArch Then Return False
            ' Any family total that differs rejects the match.
            If iSourceMaxInverseArch <> iComparisonMaxInverseArch Then Return False
            If iSourceMaxQuarterArch <> iComparisonMaxQuarterArch Then Return False
            If iSourceMaxInverseQuarterArch <> iComparisonMaxInverseQuarterArch Then Return False


        End If

        'check the radius component being at a quarter angle
        If (Me.CompairStartEndRadiusComponents Or SourceMetadataComparison.CompairStartEndRadiusComponents) Then
            ' Number of radius components that start or end on a quarter angle must agree when
            ' either side enables the check.
            If Not Me.RadiusComponentStartEndAtQuarterCount = SourceMetadataComparison.RadiusComponentStartEndAtQuarterCount Then Return False
        End If

        'check for the parallel components
        If (Me.CompairParallelComponents Or SourceMetadataComparison.CompairParallelComponents) Then
            ' The ordered-pair concentric count must agree, so one concentric pair must be
            ' compared against 2, not 1.
            If Not Me.ParallelRadiusComponents = SourceMetadataComparison.ParallelRadiusComponents Then Return False
        End If

        'now check the component location counts 
        If (Me.CompairComponentLocationCounts Or SourceMetadataComparison.CompairComponentLocationCounts) Then

            ' Every location key in Me must exist in the argument with the same count; keys
            ' present only in the argument are never visited.
            For Each oSourceLocationCountPair As KeyValuePair(Of ComponentLocations, Integer) In Me.ComponentLocationCounts

                'check that both dictionaries contains the key
                If SourceMetadataComparison.ComponentLocationCounts.ContainsKey(oSourceLocationCountPair.Key) Then

                    'check if the values match
                    If Not oSourceLocationCountPair.Value = SourceMetadataComparison.ComponentLocationCounts(oSourceLocationCountPair.Key) Then
                        ' Same location but a different number of components rejects the match.
                        Return False
                    End If
                Else
                    ' A location Me has that the argument lacks rejects the match.
                    Return False
                End If

            Next

        End If


        Rem check extended shape metadata

        'check the radii common center point
        If Me.CompairSharedCommonCenterPoint Or SourceMetadataComparison.CompairSharedCommonCenterPoint Then
            ' Shared-centre flags must agree, so a template can demand either concentric or
            ' non-concentric arcs.
            If Not Me.RadiiShareCommonCenterPoint = SourceMetadataComparison.RadiiShareCommonCenterPoint Then Return False
        End If

        'check whether all radii are the same
        If Me.CompairSameRadii Or SourceMetadataComparison.CompairSameRadii Then
            ' Equal-radius flags must agree when either side asks for the check.
            If Not Me.AllRadiiSame = SourceMetadataComparison.AllRadiiSame Then Return False
        End If

        'check the radius rotation counts
        If Me.ClockwiseRadiusLines <> SourceMetadataComparison.ClockwiseRadiusLines Then Return False
        ' Both sweep-direction counts are compared unconditionally, so the same outline drawn with
        ' opposite arc sweeps does not match.
        If Me.CounterClockwiseRadiusLines <> SourceMetadataComparison.CounterClockwiseRadiusLines Then Return False

        'check the convex flag
        If (Me.CompairIsConvex Or SourceMetadataComparison.CompairIsConvex) Then
            ' Convex flags must agree when either side enables the check.
            If Not Me.IsConvex = SourceMetadataComparison.IsConvex Then Return False
        End If

        'check the vertical scanline match
        If (Me.CompairVerticalScanlineEquality Or SourceMetadataComparison.CompairVerticalScanlineEquality) Then
            ' Scanline equality flags must agree when either side enables the check.
            If Not Me.VerticalScanlinesEqual = SourceMetadataComparison.VerticalScanlinesEqual Then Return False
        End If

        'check the cartesian slope line counts
        If (Me.CompairPositiveNegativeSlopedXLineCount Or _
            SourceMetadataComparison.CompairPositiveNegativeSlopedXLineCount) Then

            'check the X cartesian coordinate line count
            If Me.PositiveXSlopedLineCount <> SourceMetadataComparison.PositiveXSlopedLineCount Then Return False
            ' Both X-sign counts must agree, so the direction of each sloped line along X matters.
            If Me.NegativeXSlopedLineCount <> SourceMetadataComparison.NegativeXSlopedLineCount Then Return False
        End If

        ' Neither template function sets this flag, so the Y-sign check runs only if a caller
        ' enables it on one of the two objects.
        If (Me.CompairPositiveNegativeSlopedYLineCount Or _
           SourceMetadataComparison.CompairPositiveNegativeSlopedYLineCount) Then

            'check the y cartesian coordinate line count
            If Me.PositiveYSlopedLineCount <> SourceMetadataComparison.PositiveYSlopedLineCount Then Return False
            If Me.NegativeYSlopedLineCount <> SourceMetadataComparison.NegativeYSlopedLineCount Then Return False

        End If

        ' Reached only when every enabled check passed.
        Return True

    End Function

#End Region

#Region " Get matched standard extended shape list "

    ''' <summary>
    ''' Tests Me against every standard template and returns all matching keys, so the result may be
    ''' empty or hold several shapes. The template dictionary is rebuilt on each call.
    ''' </summary>
    Public Function GetMatchedStandardExtendedShapes() As List(Of ExtendedShapes)
        Dim oExtendedShapes As New List(Of ExtendedShapes)

        For Each oStandardShape As KeyValuePair(Of ExtendedShapes, TwoDimensionalShapeMetadata) _
        In GetStandardExtendedShapesMetadataDictionary()

            ' Me is the profile under test, so its location keys are the ones walked during the
            ' location check.
            If DoesMetadataMatch(oStandardShape.Value) Then
                oExtendedShapes.Add(oStandardShape.Key)
            End If

        Next

        Return oExtendedShapes
    End Function

#End Region

#Region " Get matched rail extended shape list "

    ''' <summary>
    ''' Same procedure against the rail templates: for example, a profile with four axis-aligned
    ''' lines and a 20 by 20 box matches StandardRect but neither oriented rectangle.
    ''' </summary>
    Public Function GetMatchedRailExtendedShapes() As List(Of ExtendedShapes)
        Dim oExtendedShapes As New List(Of ExtendedShapes)

        For Each oStandardShape As KeyValuePair(Of ExtendedShapes, TwoDimensionalShapeMetadata) _
        In GetSnRRailExtendedShapesMetadataDictionary()

            ' Each rail template that passes every applicable check adds its key to the result.
            If DoesMetadataMatch(oStandardShape.Value) Then
                oExtendedShapes.Add(oStandardShape.Key)
            End If

        Next

        Return oExtendedShapes
    End Function

#End Region


End Class
