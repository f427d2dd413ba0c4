' Models a circular arc as a center, a radius and start and end angles in radians. The sign of
' EndAngle minus StartAngle gives the direction, with positive meaning counterclockwise, and every
' point is derived as the center plus the radius times the cosine and sine of an angle.
' Constructors and the CalculateFrom methods fit these values from other drawing types, from
' points, or from a chord and a radius. The transform, flip and update methods rewrite the same
' values, so StartPoint, EndPoint, MidPoint and Length follow them on every read. Conversion
' methods produce DrawArc primes, CompSegment and RadiusSegment records, XAML path data, DXF ARC
' text and XML. Intersection, containment, bounds and quadrant queries compare angles against the
' 0 to 2π seam, with 0.001 tolerances for distances and 0.0001 for angles.
Imports System.Drawing.Drawing2D
Imports System.Text
Imports System.Xml
Imports ZALDETIA.CommonLibrary
Imports DorroTo.RenderControl.Primes
Imports DorroTo.RenderControl.Primes.DrawRegion
Imports WeltaRia
Imports WeltaRia.PKLibrary.PkGeometry
Imports WeltaRia.PKLibrary.SharedLibrary

''' <summary>
''' Arc implementation of IComponent. The geometry lives only in the center, radius and two angle
''' fields, and every derived point is recomputed on each read, so changing an angle moves the
''' matching endpoint at once.
''' </summary>
Public Class RadiusComponent
  Inherits ASerializableADP
  Implements IComponent
#Region "Properties / Fields"
#Region " Generation Properties & Fields "
  ''' <summary>
  ''' Line width handed to the DrawArc built by GeneratePrime. Copy carries it over, but
  ''' GetSerialization does not store it.
  ''' </summary>
  Public DefaultPrimeLineWidth As Double = 0
  ''' <summary>
  ''' Line style code passed unchanged to DrawArc in GeneratePrime. Copy carries it over and it is
  ''' not serialized.
  ''' </summary>
  Public DefaultPrimeLineStyle As Short = 5
#End Region
#Region " Prime Properties & Fields "
  ''' <summary>
  ''' Where the arc sits in the larger shape. GenerateCompSeg maps six of these locations to a
  ''' CompSegment orientation and treats every other value as NA.
  ''' </summary>
  Private oComponentLocation As ComponentLocations = ComponentLocations.NotSpecified
  ''' <summary>
  ''' Identifier that Copy carries over, so CloneComponent keeps it, but GetSerialization does not
  ''' write it.
  ''' </summary>
  Private sID As String = String.Empty
  Private oCenterPoint As PointD = PointD.Empty
  ''' <summary>
  ''' Radius, StartAngle and EndAngle hold Double.MinValue until they are assigned. The
  ''' parameterless constructor leaves them there, so StartPoint, Length and similar reads on such
  ''' an instance compute with that extreme value.
  ''' </summary>
  Private dRadius As Double = Double.MinValue
  ''' <summary>
  ''' Angles are in radians and are not normalized. Values below 0 or above 2π are kept on purpose,
  ''' because they are how the arc's direction and any wrap across the seam are expressed.
  ''' </summary>
  Private dStartAngle As Double = Double.MinValue
  Private dEndAngle As Double = Double.MinValue
  ''' <summary>
  ''' Default arc color. Constructors taking an Integer replace it through Color.FromArgb, and
  ''' serialization stores it as a packed ARGB integer.
  ''' </summary>
  Private oColor As Color = Color.White
  ''' <summary>
  ''' Passed to DrawArc by GeneratePrime and read back by the DrawArc constructor.
  ''' </summary>
  Private bKeepColorWhenSelected As Boolean = False
#End Region
#End Region
#Region "Enumerations"
  '    Default - not set
  '    FullCircle - circle
  '    TopHalfCircle - top half of circle
  '    LeftHalfCircle - left half of circle
  '    BottomHalfCircle - bottom half of circle
  '    RightHalfCircle - right half of circle
  '    TopRightQuadrantSegment - top right quadrant of circle
  '    TopLeftQuadrantSegment - top left quadrant of circle
  '    BottomLeftQuadrantSegment - bottom left quadrant of circle
  '    BottomRightQuadrantSegment - bottom right quadrant of circle
  Enum RadiusComponentOrientations
    NotSpecified
    FullCircle
    TopHalfCircle
    LeftHalfCircle
    BottomHalfCircle
    RightHalfCircle
    TopRightQuadrantSegment
    TopLeftQuadrantSegment
    BottomLeftQuadrantSegment
    BottomRightQuadrantSegment
    ''' <summary>
    ''' From here on the members name every run of two to four adjacent quarters, listed
    ''' counterclockwise from the first one. Both mapping functions return these names for the set
    ''' of quarters covered, whatever the sweep direction. For example, a clockwise arc that runs
    ''' from top-right into bottom-right yields BR_TR_QuadrantSegment.
    ''' </summary>
    TR_TL_QuadrantSegment
    TR_TL_BL_QuadrantSegment
    TR_TL_BL_BR_QuadrantSegment
    TL_BL_QuadrantSegment
    TL_BL_BR_QuadrantSegment
    TL_BL_BR_TR_QuadrantSegment
    BL_BR_QuadrantSegment
    BL_BR_TR_QuadrantSegment
    BL_BR_TR_TL_QuadrantSegment
    BR_TR_QuadrantSegment
    BR_TR_TL_QuadrantSegment
    BR_TR_TL_BL_QuadrantSegment
      ' Members the PK libraries name (appended).
      Left = 31
      LowerLeft = 32
      Top = 33
      TopLeft = 34
      TopRight = 35
      Up = 36
      UpperLeft = 37
      UpperRight = 38
  End Enum

  Enum CircleQuadrants
    TopRight
    TopLeft
    BottomLeft
    BottomRight
  End Enum

  ''' <summary>
  ''' Direction reported by RadiusDirection from the sign of SweepAngle. NotSpecified means the
  ''' sweep is zero.
  ''' </summary>
  Enum ArcDirections
    NotSpecified
    Clockwise
    CounterClockwise
  End Enum

#End Region
#Region "Constructors"
  ''' <summary>
  ''' Leaves all geometry at its unset field defaults. Every other constructor chains here first,
  ''' except the points-and-NegativeSweep one, which calls the base constructor directly to the same
  ''' effect.
  ''' </summary>
  Public Sub New()
    MyBase.New()
  End Sub

  ''' <summary>
  ''' Sets only the location. Radius, center and angles stay unset.
  ''' </summary>
  Public Sub New(ByVal NewComponentLocation As ComponentLocations)
    Me.New()
    Me.ComponentLocation = NewComponentLocation
  End Sub

  ''' <summary>
  ''' Sets center, radius and location only. Both angles remain Double.MinValue, so SweepAngle is
  ''' zero until the angles are set.
  ''' </summary>
  Public Sub New(ByVal NewRadius As Double,
                 ByVal NewCenterPoint As PointD,
                 ByVal NewComponentLocation As ComponentLocations)
    Me.New(NewComponentLocation)
    Radius = NewRadius
    CenterPoint = NewCenterPoint
  End Sub

  ''' <summary>
  ''' Angles are stored exactly as given, in radians. Their difference fixes both the sweep size and
  ''' its direction; for example, 0 and -π/2 give a clockwise quarter arc.
  ''' </summary>
  Public Sub New(ByVal NewRadius As Double,
                 ByVal NewCenterPoint As PointD,
                 ByVal NewStartAngle As Double,
                 ByVal NewEndAngle As Double,
                 ByVal NewComponentLocation As ComponentLocations)
    Me.New(NewRadius, NewCenterPoint, NewComponentLocation)
    StartAngle = NewStartAngle
    EndAngle = NewEndAngle
  End Sub

  ''' <summary>A copy of a radius component (AAdvacnedDrawingParametric copies the components it intersects).</summary>
  Public Sub New(ByVal SourceComponent As IComponent)
    ' DirectCast throws InvalidCastException unless the source really is a RadiusComponent. Only
    ' radius, center, angles and location are taken. ID, color, KeepColorWhenSelected and the
    ' default line settings stay at their defaults, unlike the RadiusComponent overload, which
    ' goes through Copy.
    Me.New(DirectCast(SourceComponent, RadiusComponent).Radius, DirectCast(SourceComponent, RadiusComponent).CenterPoint,
           DirectCast(SourceComponent, RadiusComponent).StartAngle, DirectCast(SourceComponent, RadiusComponent).EndAngle,
           SourceComponent.ComponentLocation)
  End Sub

  ''' <summary>
  ''' Center and radius only. The angles stay unset (zero sweep) and the location stays
  ''' NotSpecified.
  ''' </summary>
  Public Sub New(ByVal NewRadius As Double, ByVal NewCenterPoint As PointD)
    Me.New()
    Radius = NewRadius
    CenterPoint = NewCenterPoint
  End Sub

  ''' <summary>
  ''' NewColor is a packed ARGB integer, the same form that GetSerialization writes.
  ''' </summary>
  Public Sub New(ByVal NewRadius As Double, ByVal NewCenterPoint As PointD, ByVal NewColor As Integer)
    Me.New(NewRadius, NewCenterPoint)
    Me.Color = Color.FromArgb(NewColor)
  End Sub

  Public Sub New(ByVal NewRadius As Double,
                 ByVal NewCenterPoint As PointD,
                 ByVal NewStartAngle As Double,
                 ByVal NewEndAngle As Double)
    Me.New(NewRadius, NewCenterPoint)
    StartAngle = NewStartAngle
    EndAngle = NewEndAngle
  End Sub

  Public Sub New(ByVal NewRadius As Double,
                 ByVal NewCenterPoint As PointD,
                 ByVal NewStartAngle As Double,
                 ByVal NewEndAngle As Double,
                 ByVal NewColor As Integer)
    Me.New(NewRadius, NewCenterPoint, NewStartAngle, NewEndAngle)
    Me.Color = Color.FromArgb(NewColor)
  End Sub

  ''' <summary>
  ''' With TreatEndAngleAsSweep, the segment's EndAngle is a sweep added to its start, so start 1.0
  ''' with EndAngle 0.5 gives EndAngle 1.5. Otherwise it is used as an absolute end angle. The
  ''' location stays NotSpecified either way.
  ''' </summary>
  Public Sub New(ByVal SourceRadiusSeg As RadiusSegment, ByVal TreatEndAngleAsSweep As Boolean)
    Me.New()
    CenterPoint = New PointD(SourceRadiusSeg.CenterX, SourceRadiusSeg.CenterY)
    Radius = SourceRadiusSeg.Radius
    StartAngle = SourceRadiusSeg.StartAngle
    If TreatEndAngleAsSweep = True Then
      EndAngle = StartAngle + SourceRadiusSeg.EndAngle
    Else
      EndAngle = SourceRadiusSeg.EndAngle
    End If
  End Sub

  ''' <summary>
  ''' Rebuilds an arc from a CompSegment. The center comes from its RadSeg, the radius from
  ''' OSRadius, and the end angle is RadiusStartAngle plus RadiusSweepAngle. LineComponent
  ''' translates the segment orientation back into a location.
  ''' </summary>
  Public Sub New(ByVal SourceCompSeg As CompSegment)
    Me.New()
    CenterPoint = New PointD(SourceCompSeg.RadSeg.CenterX, SourceCompSeg.RadSeg.CenterY)
    Radius = SourceCompSeg.OSRadius
    StartAngle = SourceCompSeg.RadiusStartAngle
    EndAngle = SourceCompSeg.RadiusStartAngle + SourceCompSeg.RadiusSweepAngle
    ComponentLocation = LineComponent.GetComponentLocationFromCompSegOrientation(SourceCompSeg.Orientation)
  End Sub

  ''' <summary>
  ''' Uses the DrawArc's radian-valued StartAngleR and EndAngleR unchanged.
  ''' </summary>
  Public Sub New(ByVal SourceDrawArc As DrawArc)
    Me.New(SourceDrawArc, False)
  End Sub

  ''' <summary>
  ''' True reads the raw degree values and converts them to radians; false reads the radian
  ''' properties directly. Color and KeepColorWhenSelected are taken from the DrawArc in both cases.
  ''' </summary>
  Public Sub New(ByVal SourceDrawArc As DrawArc, ByVal TreatEndAngleAsSweep As Boolean)
    Me.New()
    CenterPoint = New PointD(SourceDrawArc.CenterX, SourceDrawArc.CenterY)
    Radius = SourceDrawArc.Radius
    KeepColorWhenSelected = SourceDrawArc.KeepColorWhenSelected
    Color = SourceDrawArc.LineColor
    If TreatEndAngleAsSweep = True Then
      StartAngle = PrimeHelper.ConvertDegreesToRadians(SourceDrawArc.StartAngleRaw)
      EndAngle = PrimeHelper.ConvertDegreesToRadians(SourceDrawArc.EndAngleRaw)
    Else
      StartAngle = SourceDrawArc.StartAngleR
      EndAngle = SourceDrawArc.EndAngleR
    End If
  End Sub

  ' Loads the arc from StartPoint, EndPoint, and Radius.
  ' If NegativeSweep = True the start and end angles are swapped.
  Public Sub New(ByVal StartPoint As PointD, ByVal EndPoint As PointD, ByVal SourceRadius As Double, ByVal NegativeSweep As Boolean)
    ' In the usual case the fit leaves a positive sweep from the first point to the second.
    ' Swapping the angles afterwards makes the sweep negative and makes StartPoint return the
    ' point passed as EndPoint. No location is set.
    MyBase.New()
    CalculateFromStartPointEndPointRadius(StartPoint, EndPoint, SourceRadius)
    If NegativeSweep = True Then
      Dim dTempAngle = StartAngle
      StartAngle = EndAngle
      EndAngle = dTempAngle
    End If
  End Sub

  Public Sub New(ByVal StartPoint As PointD, ByVal EndPoint As PointD, ByVal SourceRadius As Double, ByVal NegativeSweep As Boolean, ByVal NewColor As Integer)
    Me.New(StartPoint, EndPoint, SourceRadius, NegativeSweep)
    Color = Color.FromArgb(NewColor)
  End Sub

#Region " loads arc from StartPoint, StartAngle, EndAngle, and Radius"
  ''' <summary>
  ''' The start point lies at NewStartAngle as seen from the center, so the center is found by
  ''' stepping NewRadius from the start point in the opposite direction. For example, start (5,0),
  ''' angle 0 and radius 2 give center (3,0).
  ''' </summary>
  Public Sub New(ByVal NewStartPoint As PointD, ByVal NewStartAngle As Double, ByVal NewEndAngle As Double, ByVal NewRadius As Double)
    Me.New()
    Dim VCtemp As New VectorComponent
    VCtemp.GenerateFromMagnitudeAndDirection(NewRadius, NewStartAngle - Math.PI)
    CenterPoint = VCtemp.GetDestinationPoint(NewStartPoint)
    Radius = NewRadius
    StartAngle = NewStartAngle
    EndAngle = NewEndAngle
  End Sub

  Public Sub New(ByVal NewStartPoint As PointD, ByVal NewStartAngle As Double, ByVal NewEndAngle As Double, ByVal NewRadius As Double, ByVal NewColor As Integer)
    Me.New(NewStartPoint, NewStartAngle, NewEndAngle, NewRadius)
    Color = Color.FromArgb(NewColor)
  End Sub
#End Region

  ''' <summary>
  ''' Copy constructor. It goes through Copy, so ID, location, color, the selection flag and the
  ''' default line settings come along with the geometry.
  ''' </summary>
  Public Sub New(ByVal SourceItem As RadiusComponent)
    Me.New()
    Copy(SourceItem)
  End Sub

  ''' <summary>
  ''' Treats the region arc's angles as degrees, with EndAngle acting as a sweep, and mirrors the
  ''' span across the x axis. Start 30 with EndAngle 60 (30° to 90°) gives StartAngle 270° and
  ''' EndAngle 330°, stored in radians, so the sweep stays positive.
  ''' </summary>
  Public Sub New(ByVal SourceRegionArc As RegionArc)
    Me.New()
    CenterPoint = New PointD(SourceRegionArc.CenterX, SourceRegionArc.CenterY)
    Radius = SourceRegionArc.Radius
    StartAngle = PrimeHelper.ConvertDegreesToRadians(360 - SourceRegionArc.EndAngle - SourceRegionArc.StartAngle)
    EndAngle = PrimeHelper.ConvertDegreesToRadians(SourceRegionArc.EndAngle) + StartAngle
  End Sub
#End Region

#Region "Conversion Support Methods"
  ''' <summary>
  ''' Builds a single-precision DrawArc with the angles converted back to degrees, the line width
  ''' and style from the Default fields, and the selection-color flag. Location and ID are not
  ''' passed to the prime.
  ''' </summary>
  Public Function GeneratePrime() As DrawArc
    Dim clsNewArc = New DrawArc(CSng(CenterPoint.X), CSng(CenterPoint.Y), CSng(Me.Radius), CSng(PrimeHelper.ConvertRadiansToDegrees(Me.StartAngle)), CSng(PrimeHelper.ConvertRadiansToDegrees(Me.EndAngle)), CSng(DefaultPrimeLineWidth), Color, DefaultPrimeLineStyle)
    clsNewArc.KeepColorWhenSelected = bKeepColorWhenSelected
    Return clsNewArc
  End Function

  ''' <summary>
  ''' Packs the arc into a CompSegment. The location becomes an Orientation (six cases, otherwise
  ''' NA), and the endpoint and radius fields are narrowed to Single.
  ''' </summary>
  Public Function GenerateCompSeg() As CompSegment
    Dim clsTempCompSeg As New CompSegment
    Select Case ComponentLocation
      Case ComponentLocations.Head
        clsTempCompSeg.Orientation = Orientation.Head
      Case ComponentLocations.LeftSide
        clsTempCompSeg.Orientation = Orientation.Left
      Case ComponentLocations.RightSide
        clsTempCompSeg.Orientation = Orientation.Right
      Case ComponentLocations.Sill
        clsTempCompSeg.Orientation = Orientation.Sill
      Case ComponentLocations.LeftHead
        clsTempCompSeg.Orientation = Orientation.LeftHead
      Case ComponentLocations.RightHead
        clsTempCompSeg.Orientation = Orientation.RightHead
      Case Else
        clsTempCompSeg.Orientation = Orientation.NA
    End Select
    ' RadiusSegment takes the sweep, not the end angle, as its last argument, the same form
    ' GenerateSegment uses.
    Dim clsTempRadiusSeg As New RadiusSegment(Me.Radius, Me.CenterPoint.X, Me.CenterPoint.Y, Me.StartAngle, Me.SweepAngle)
    clsTempCompSeg.Seg = clsTempRadiusSeg
    clsTempCompSeg.RadSeg = clsTempCompSeg.Seg
    clsTempCompSeg.StartPoint = New Point(CSng(Me.StartPoint.X), CSng(Me.StartPoint.Y))
    clsTempCompSeg.EndPoint = New Point(CSng(Me.EndPoint.X), CSng(Me.EndPoint.Y))
    clsTempCompSeg.OSRadius = CSng(Me.Radius)
    clsTempCompSeg.RadiusStartAngle = Me.StartAngle
    clsTempCompSeg.RadiusEndAngle = Me.EndAngle
    clsTempCompSeg.RadiusBox = New RadiusBox
    clsTempCompSeg.RadiusBox.StartPoint = New Point(CSng(Me.StartPoint.X), CSng(Me.StartPoint.Y))
    clsTempCompSeg.RadiusBox.EndPoint = New Point(CSng(Me.EndPoint.X), CSng(Me.EndPoint.Y))
    Return clsTempCompSeg
  End Function

#End Region

#Region " Methods returns the current radius orientation based on the radius line quadrants and the radius. "
  ''' <summary>
  ''' Classifies which quarters the arc covers. Angle.GetSweepQuadrants returns quadrant flags for
  ''' the sweep; the flag value 255 is taken as a full circle, and 256 is replaced by 170 before
  ''' mapping. The quadrant holding StartAngle and the sign of the sweep then select one of two
  ''' tables, which walk the flags in the direction the arc travels.
  ''' </summary>
  Public Function GetRadiusLineOrientation() As RadiusComponentOrientations
    Dim intlQuadrant2 As Quadrant
    Dim intlSweepQuadrants = Angle.GetSweepQuadrants(StartAngle, EndAngle, 0.0001)
    If intlSweepQuadrants = 255 Then
      'this is when we are doing a full circle
      Return RadiusComponentOrientations.FullCircle
    Else
      If intlSweepQuadrants = 256 Then '100000000b
        intlSweepQuadrants = CType(170, Quadrant)
      End If
      'the second qudrant is just the quadrant  we are starting in 
      intlQuadrant2 = Angle.GetQuadrant(StartAngle, 0.0001)
      'calling the cyle enumeration to distanguish between a clockwise or ccw sweep
      If Me.SweepAngle > 0 Then
        'radius length goes in counter clockwise sweep angle
        Return MapQuadrantsCounterClockwise(intlQuadrant2, intlSweepQuadrants)
      Else
        'radius length goes in clockwise sweep angle
        Return MapQuadrantsClockwise(intlQuadrant2, intlSweepQuadrants)
      End If
    End If
  End Function

#Region " this orients the radius segment to the quadrant of the section."
  ''' <summary>
  ''' Walks the flags counterclockwise. By the results it returns, the code uses Second, Fourth,
  ''' Sixth and Eighth for the top-right, top-left, bottom-left and bottom-right quarters. GetBounds
  ''' uses the odd members for the axis directions between them. A start on an axis is folded into
  ''' the quarter a counterclockwise arc enters next, so First becomes Second.
  ''' </summary>
  Private Function MapQuadrantsCounterClockwise(ByVal startQuadrant As Quadrant, ByVal sweepQuadrants As Quadrant) As RadiusComponentOrientations
    Select Case startQuadrant
      Case Quadrant.First
        startQuadrant = Quadrant.Second
      Case Quadrant.Third
        startQuadrant = Quadrant.Fourth
      Case Quadrant.Fifth
        startQuadrant = Quadrant.Sixth
      Case Quadrant.Seventh
        startQuadrant = Quadrant.Eighth
    End Select
    ' Each nested test checks the next quarter counterclockwise and stops at the first one
    ' missing. So starting in TR with flags for TR, TL and BR but not BL still gives
    ' TR_TL_QuadrantSegment.
    Select Case startQuadrant
      Case Quadrant.Second
        If sweepQuadrants.HasFlag(Quadrant.Fourth) Then
          If sweepQuadrants.HasFlag(Quadrant.Sixth) Then
            If sweepQuadrants.HasFlag(Quadrant.Eighth) Then
              Return RadiusComponentOrientations.TR_TL_BL_BR_QuadrantSegment
            Else
              Return RadiusComponentOrientations.TR_TL_BL_QuadrantSegment
            End If
          Else
            Return RadiusComponentOrientations.TR_TL_QuadrantSegment
          End If
        Else
          Return RadiusComponentOrientations.TopRightQuadrantSegment
        End If
      Case Quadrant.Fourth
        If sweepQuadrants.HasFlag(Quadrant.Sixth) Then
          If sweepQuadrants.HasFlag(Quadrant.Eighth) Then
            If sweepQuadrants.HasFlag(Quadrant.Second) Then
              Return RadiusComponentOrientations.TL_BL_BR_TR_QuadrantSegment
            Else
              Return RadiusComponentOrientations.TL_BL_BR_QuadrantSegment
            End If
          Else
            Return RadiusComponentOrientations.TL_BL_QuadrantSegment
          End If
        Else
          Return RadiusComponentOrientations.TopLeftQuadrantSegment
        End If
      Case Quadrant.Sixth
        If sweepQuadrants.HasFlag(Quadrant.Eighth) Then
          If sweepQuadrants.HasFlag(Quadrant.Second) Then
            If sweepQuadrants.HasFlag(Quadrant.Fourth) Then
              Return RadiusComponentOrientations.BL_BR_TR_TL_QuadrantSegment
            Else
              Return RadiusComponentOrientations.BL_BR_TR_QuadrantSegment
            End If
          Else
            Return RadiusComponentOrientations.BL_BR_QuadrantSegment
          End If
        Else
          Return RadiusComponentOrientations.BottomLeftQuadrantSegment
        End If
      Case Quadrant.Eighth
        If sweepQuadrants.HasFlag(Quadrant.Second) Then
          If sweepQuadrants.HasFlag(Quadrant.Fourth) Then
            If sweepQuadrants.HasFlag(Quadrant.Sixth) Then
              Return RadiusComponentOrientations.BR_TR_TL_BL_QuadrantSegment
            Else
              Return RadiusComponentOrientations.BR_TR_TL_QuadrantSegment
            End If
          Else
            Return RadiusComponentOrientations.BR_TR_QuadrantSegment
          End If
        Else
          Return RadiusComponentOrientations.BottomRightQuadrantSegment
        End If
    End Select
    ' Reached when the start quadrant value is none of the eight single quadrants.
    Return RadiusComponentOrientations.NotSpecified
  End Function
#End Region

#Region " this orients the radius segment to the quadrant of the section."
  ''' <summary>
  ''' Clockwise counterpart of the table above. A start on an axis folds into the quarter a
  ''' clockwise arc enters next, so First (angle 0) becomes Eighth, the bottom-right quarter, and
  ''' the nested tests move through the quarters clockwise.
  ''' </summary>
  Private Function MapQuadrantsClockwise(ByVal startQuadrant As Quadrant, ByVal sweepQuadrants As Quadrant) As RadiusComponentOrientations
    Select Case startQuadrant
      Case Quadrant.Third
        startQuadrant = Quadrant.Second
      Case Quadrant.Fifth
        startQuadrant = Quadrant.Fourth
      Case Quadrant.Seventh
        startQuadrant = Quadrant.Sixth
      Case Quadrant.First
        startQuadrant = Quadrant.Eighth
    End Select
    ' Results still name the covered quarters in counterclockwise order. Starting top-right and
    ' covering BR and BL but not TL returns BL_BR_TR_QuadrantSegment.
    Select Case startQuadrant
      Case Quadrant.Second
        If sweepQuadrants.HasFlag(Quadrant.Eighth) Then
          If sweepQuadrants.HasFlag(Quadrant.Sixth) Then
            If sweepQuadrants.HasFlag(Quadrant.Fourth) Then
              Return RadiusComponentOrientations.TR_TL_BL_BR_QuadrantSegment
            Else
              Return RadiusComponentOrientations.BL_BR_TR_QuadrantSegment
            End If
          Else
            Return RadiusComponentOrientations.BR_TR_QuadrantSegment
          End If
        Else
          Return RadiusComponentOrientations.TopRightQuadrantSegment
        End If
      Case Quadrant.Fourth
        If sweepQuadrants.HasFlag(Quadrant.Second) Then
          If sweepQuadrants.HasFlag(Quadrant.Eighth) Then
            If sweepQuadrants.HasFlag(Quadrant.Sixth) Then
              Return RadiusComponentOrientations.TL_BL_BR_TR_QuadrantSegment
            Else
              Return RadiusComponentOrientations.BR_TR_TL_QuadrantSegment
            End If
          Else
            Return RadiusComponentOrientations.TR_TL_QuadrantSegment
          End If
        Else
          Return RadiusComponentOrientations.TopLeftQuadrantSegment
        End If
      Case Quadrant.Sixth
        If sweepQuadrants.HasFlag(Quadrant.Fourth) Then
          If sweepQuadrants.HasFlag(Quadrant.Second) Then
            If sweepQuadrants.HasFlag(Quadrant.Eighth) Then
              Return RadiusComponentOrientations.BL_BR_TR_TL_QuadrantSegment
            Else
              Return RadiusComponentOrientations.TR_TL_BL_QuadrantSegment
            End If
          Else
            Return RadiusComponentOrientations.TL_BL_QuadrantSegment
          End If
        Else
          Return RadiusComponentOrientations.BottomLeftQuadrantSegment
        End If
      Case Quadrant.Eighth
        If sweepQuadrants.HasFlag(Quadrant.Sixth) Then
          If sweepQuadrants.HasFlag(Quadrant.Fourth) Then
            If sweepQuadrants.HasFlag(Quadrant.Second) Then
              Return RadiusComponentOrientations.BR_TR_TL_BL_QuadrantSegment
            Else
              Return RadiusComponentOrientations.TL_BL_BR_QuadrantSegment
            End If
          Else
            Return RadiusComponentOrientations.BL_BR_QuadrantSegment
          End If
        Else
          Return RadiusComponentOrientations.BottomRightQuadrantSegment
        End If
    End Select
    Return RadiusComponentOrientations.NotSpecified
  End Function
#End Region
#End Region

#Region "Modification Methods"
  ' Returns the facing of the radius based on its orientation.
  Public Function GetFacing() As FacingTypes Implements IComponent.GetFacing
    ' Arcs on one side, and runs on the right or left, map to a fixed facing. Arcs across the top
    ' or bottom, and arcs covering all four quarters, are decided from their angles. Any
    ' orientation not listed, such as FullCircle or NotSpecified, falls through to Neutral.
    Select Case GetRadiusLineOrientation()
      Case RadiusComponentOrientations.TopRightQuadrantSegment, RadiusComponentOrientations.BottomRightQuadrantSegment, RadiusComponentOrientations.RightHalfCircle, RadiusComponentOrientations.BR_TR_QuadrantSegment
        Return FacingTypes.Inside
      Case RadiusComponentOrientations.TopLeftQuadrantSegment, RadiusComponentOrientations.BottomLeftQuadrantSegment, RadiusComponentOrientations.LeftHalfCircle, RadiusComponentOrientations.TL_BL_QuadrantSegment
        Return FacingTypes.Outside
      Case RadiusComponentOrientations.TopHalfCircle, RadiusComponentOrientations.TR_TL_QuadrantSegment
        ' For a counterclockwise top arc, compares how far the start lies past angle 0 with how
        ' far the end falls short of π. Equal within 0.0001 is Neutral, and a larger start gap is
        ' Outside. For example, start 0.2 and end π - 0.1 compare 0.2 against 0.1, giving Outside.
        If StartAngle < EndAngle Then
          If Math.Abs(Math.Abs(StartAngle - 0) - Math.Abs(EndAngle - System.Math.PI)) < 0.0001 Then
            Return FacingTypes.Neutral
          ElseIf Math.Abs(StartAngle - 0) > Math.Abs(EndAngle - Math.PI) Then
            Return FacingTypes.Outside
          Else
            Return FacingTypes.Inside
          End If
        ElseIf StartAngle > EndAngle Then
          If Math.Abs(Math.Abs(StartAngle - System.Math.PI) - Math.Abs(EndAngle - 0)) < 0.0001 Then
            Return FacingTypes.Neutral
          ElseIf Math.Abs(StartAngle - System.Math.PI) > Math.Abs(EndAngle - 0) Then
            Return FacingTypes.Inside
          Else
            Return FacingTypes.Outside
          End If
        End If
      Case RadiusComponentOrientations.BottomHalfCircle, RadiusComponentOrientations.BL_BR_QuadrantSegment
        ' Bottom arcs use π and 2π as the reference ends. A counterclockwise arc whose start lies
        ' farther from π than its end lies from 2π is Inside; the clockwise case reverses this.
        If StartAngle < EndAngle Then
          If Math.Abs(Math.Abs(StartAngle - System.Math.PI) - Math.Abs(EndAngle - (2 * System.Math.PI))) < 0.0001 Then
            Return FacingTypes.Neutral
          ElseIf Math.Abs(StartAngle - System.Math.PI) > Math.Abs(EndAngle - (2 * System.Math.PI)) Then
            Return FacingTypes.Inside
          Else
            Return FacingTypes.Outside
          End If
        ElseIf StartAngle > EndAngle Then
          If Math.Abs(Math.Abs(StartAngle - (2 * System.Math.PI)) - Math.Abs(EndAngle - System.Math.PI)) < 0.0001 Then
            Return FacingTypes.Neutral
          ElseIf Math.Abs(StartAngle - (2 * System.Math.PI)) > Math.Abs(EndAngle - System.Math.PI) Then
            Return FacingTypes.Outside
          Else
            Return FacingTypes.Inside
          End If
        End If
      Case RadiusComponentOrientations.BL_BR_TR_QuadrantSegment, RadiusComponentOrientations.BR_TR_TL_QuadrantSegment
        Return FacingTypes.Inside
      Case RadiusComponentOrientations.TR_TL_BL_QuadrantSegment, RadiusComponentOrientations.TL_BL_BR_QuadrantSegment
        Return FacingTypes.Outside
      Case RadiusComponentOrientations.TR_TL_BL_BR_QuadrantSegment, RadiusComponentOrientations.TL_BL_BR_TR_QuadrantSegment, RadiusComponentOrientations.BL_BR_TR_TL_QuadrantSegment, RadiusComponentOrientations.BR_TR_TL_BL_QuadrantSegment
        ' Arcs covering all four quarters depend only on where they start. Strictly between π/2
        ' and 3π/2 is Inside, strictly outside that range is Outside, and a start of exactly π/2
        ' or 3π/2 falls through to Neutral.
        If StartAngle > (Math.PI / 2) And StartAngle < ((3 * Math.PI) / 2) Then
          Return FacingTypes.Inside
        ElseIf StartAngle < (Math.PI / 2) Or StartAngle > ((3 * Math.PI) / 2) Then
          Return FacingTypes.Outside
        End If
    End Select
    Return FacingTypes.Neutral
  End Function

  ''' <summary>
  ''' Rotates the start, end and center points about pivotPoint with PrimeHelper.Rotate, which takes
  ''' degrees, so the radians argument is converted first. The points pass through PointF for the
  ''' rotation. The radius is not recomputed.
  ''' </summary>
  Public Sub Rotate(ByVal pivotPoint As PointD, ByVal radians As Double) Implements IComponent.Rotate
    Dim knewStartPoint As New PointD(StartPoint.X, StartPoint.Y)
    Dim knewEndPoint As New PointD(EndPoint.X, EndPoint.Y)
    Dim knewCenterPoint As New PointD(CenterPoint.X, CenterPoint.Y)
    Dim oldSweepAngle As Double = SweepAngle
    Dim vecRotatePoint = pivotPoint.GeneratePointF
    Dim vecStartPoint = knewStartPoint.GeneratePointF
    PrimeHelper.Rotate(vecStartPoint, CType(radians * (180 / Math.PI), Single), vecRotatePoint)
    knewStartPoint = New PointD(vecStartPoint)
    vecStartPoint = knewEndPoint.GeneratePointF
    PrimeHelper.Rotate(vecStartPoint, CType(radians * (180 / Math.PI), Single), vecRotatePoint)
    knewEndPoint = New PointD(vecStartPoint)
    vecStartPoint = knewCenterPoint.GeneratePointF
    PrimeHelper.Rotate(vecStartPoint, CType(radians * (180 / Math.PI), Single), vecRotatePoint)
    knewCenterPoint = New PointD(vecStartPoint)
    ' The new start angle is the direction from the rotated center to the rotated start.
    ' Rebuilding EndAngle from oldSweepAngle, rather than from a rotated end point, keeps the
    ' sweep's sign and any span beyond 2π.
    Dim VecCenterLine As New VectorComponent
    VecCenterLine.GenerateFromStartPointEndPoint(knewCenterPoint, knewStartPoint)
    CenterPoint = knewCenterPoint
    StartAngle = VecCenterLine.Direction
    EndAngle = StartAngle + oldSweepAngle
  End Sub

  ''' <summary>
  ''' Moves only the center, by the vector from referencePoint to destinationPoint. Radius and
  ''' angles are untouched, so the whole arc shifts rigidly.
  ''' </summary>
  Public Sub Translate(ByVal referencePoint As PointD, ByVal destinationPoint As PointD) Implements IComponent.Translate
    Dim vectorVertical As New VectorComponent
    vectorVertical.GenerateFromStartPointEndPoint(referencePoint, destinationPoint)
    CenterPoint = vectorVertical.GetDestinationPoint(CenterPoint)
  End Sub

  ''' <summary>
  ''' Mirrors across the horizontal line y = referencePoint.Y. The start point is first reflected
  ''' across the center's own horizontal line, so its setter stores the negated start direction
  ''' measured from the unmoved center. The center is then reflected, and the end is rebuilt from
  ''' the negated sweep, since a mirror reverses the travel direction. For example, start π/4 with
  ''' sweep π/2 becomes a start pointing at -π/4 with sweep -π/2.
  ''' </summary>
  Public Sub FlipVertically(ByVal referencePoint As PointD) Implements IComponent.FlipVertically
    Dim oldSweepAngle As Double = SweepAngle
    'Flip start and end points
    StartPoint = New PointD(StartPoint.X, StartPoint.Y + ((CenterPoint.Y - StartPoint.Y) * 2))

    CenterPoint = New PointD(CenterPoint.X, CenterPoint.Y + ((referencePoint.Y - CenterPoint.Y) * 2))

    EndAngle = StartAngle - oldSweepAngle
  End Sub

  ''' <summary>
  ''' Mirrors across the vertical line x = referencePoint.X with the same steps as FlipVertically. A
  ''' start direction a becomes π - a, the center is reflected, and the sweep is negated.
  ''' </summary>
  Public Sub FlipHorizontally(ByVal referencePoint As PointD) Implements IComponent.FlipHorizontally
    Dim oldSweepAngle As Double = SweepAngle

    'Flip start and end points
    StartPoint = New PointD((StartPoint.X + ((CenterPoint.X - StartPoint.X) * 2)), StartPoint.Y)

    CenterPoint = New PointD(CenterPoint.X + ((referencePoint.X - CenterPoint.X) * 2), CenterPoint.Y)

    EndAngle = StartAngle - oldSweepAngle
  End Sub

  ' Calculates the center point and the angles of an arc with the given radius between
  ' the start point and the end point.  If the start point is equal to the end point
  ' a full circle is generated.
  Public Sub CalculateFromStartPointEndPointRadius(sourceStartPoint As PointD,
                                                   sourceEndPoint As PointD,
                                                   sourceRadius As Double)
    ' Fits without adding a full turn to the end.
    CalculateFromStartPointEndPointRadius(sourceStartPoint, sourceEndPoint, sourceRadius, False)
  End Sub

  Public Sub CalculateFromStartPointEndPointRadius(sourceStartPoint As PointD,
                                                   sourceEndPoint As PointD,
                                                   sourceRadius As Double,
                                                   invertSegment As Boolean)
    Dim dSSAngle As Double
    Dim vLCToCl As VectorComponent
    Dim vLCLCtoSofC As VectorComponent
    ' Fits an arc of sourceRadius that starts at sourceStartPoint and ends at sourceEndPoint. Only
    ' Radius, CenterPoint and the two angles change.
    Radius = sourceRadius
    ' Coincident points (within 0.001 on both axes) become a full circle whose angle-0 point is
    ' the start point, so the center sits Radius to its left.
    If Math.Abs(sourceStartPoint.X - sourceEndPoint.X) < 0.001 And
       Math.Abs(sourceStartPoint.Y - sourceEndPoint.Y) < 0.001 Then
      CenterPoint = New PointD(sourceStartPoint.X - Radius, sourceStartPoint.Y)
      StartAngle = 0
      EndAngle = 2 * Math.PI
    Else
      vLCToCl = New VectorComponent(sourceEndPoint.X - sourceStartPoint.X,
                                    sourceEndPoint.Y - sourceStartPoint.Y)
      dSSAngle = 0
      ' dSSAngle is the angle between the chord and the line from start to center, since its
      ' cosine is half the chord over the radius. When the radius equals half the chord within
      ' 0.001, it stays 0 and the center is the chord midpoint, a semicircle. For example, start
      ' (0,0), end (2,0) and radius 2 give Acos(0.5) = 60°, center (1, 1.732), start angle 240°,
      ' end angle 300° and sweep +60°.
      If Math.Abs(Radius - (vLCToCl.Magnitude / 2)) > 0.001 Then
        dSSAngle = Math.Acos((vLCToCl.Magnitude / 2) / Radius)
      End If
      vLCLCtoSofC = New VectorComponent
      ' Turning counterclockwise from the chord places the center to the left of the start-to-end
      ' direction. In the usual case this yields the shorter, counterclockwise arc between the
      ' points.
      vLCLCtoSofC.GenerateFromMagnitudeAndDirection(Radius, vLCToCl.Direction + dSSAngle)
      CenterPoint = vLCLCtoSofC.GetDestinationPoint(sourceStartPoint)
      StartAngle = New VectorComponent(sourceStartPoint.X - CenterPoint.X,
                                       sourceStartPoint.Y - CenterPoint.Y).AbsoluteDirection
      EndAngle = New VectorComponent(sourceEndPoint.X - CenterPoint.X,
                                     sourceEndPoint.Y - CenterPoint.Y).AbsoluteDirection
      ' A negative difference means the end direction wrapped past the seam. Moving the start down
      ' a full turn keeps the same start point and makes the sweep positive; for example, start
      ' 5.5 and end 0.5 become about -0.78 and 0.5.
      If SweepAngle < 0 Then
        StartAngle -= (2 * Math.PI)
      End If
      ' invertSegment adds a full turn to the end, so the sweep grows by 2π while both endpoints
      ' stay in place.
      If invertSegment = True Then
        EndAngle += (2 * Math.PI)
      End If
      ' Angles within 0.0001 of 2π are snapped to 0.
      If Math.Abs(StartAngle - (2 * Math.PI)) < 0.0001 Then
        StartAngle = 0
      End If
      If Math.Abs(EndAngle - (2 * Math.PI)) < 0.0001 Then
        EndAngle = 0
      End If
    End If
    ' NaN angles, such as can follow from Acos of a ratio above 1 when the radius is shorter than
    ' half the chord, are reset to 0.
    If Double.IsNaN(StartAngle) Then
      StartAngle = 0
    End If
    If Double.IsNaN(EndAngle) Then
      EndAngle = 0
    End If
  End Sub

  ''' <summary>
  ''' Fits the circle through three points. The triangle's sides give its area by Heron's formula,
  ''' held in perpendicular, and the radius is the product of the sides over four times that area.
  ''' For example, points (1,0), (0,1) and (-1,0) have sides √2, √2 and 2 and area 1, so the radius
  ''' is 4/4 = 1.
  ''' </summary>
  Public Sub CalculateFromStartPointEndPointMidPoint(ByVal sourceStartPoint As PointD, ByVal sourceEndPoint As PointD, ByVal sourceMidPoint As PointD)
    Dim disMidEnd, disMidStart, disStartEnd, perpendicular As Double
    Dim VectorFromCenter, vectorToCenter As VectorComponent
    disMidEnd = sourceMidPoint.DistanceTo(sourceEndPoint)
    disMidStart = sourceMidPoint.DistanceTo(sourceStartPoint)
    disStartEnd = sourceStartPoint.DistanceTo(sourceEndPoint)

    ' When the midpoint coincides with either end within 0.001, nothing is changed.
    If disMidEnd > 0.001 AndAlso disMidStart > 0.001 Then
      If disStartEnd > 0.001 Then
        Dim halfPerimeter As Double = 0.5 * (disMidEnd + disMidStart + disStartEnd)
        perpendicular = Math.Sqrt(halfPerimeter * (halfPerimeter - disMidEnd) * (halfPerimeter - disMidStart) * (halfPerimeter - disStartEnd))
        Radius = disMidEnd * disMidStart * disStartEnd / (4 * perpendicular)

        ' The center is taken where the perpendicular lines built on the mid-to-end and
        ' start-to-mid chords cross. If they report no intersection, CenterPoint keeps its
        ' previous value.
        Dim lineOneStartOne As New LineComponent(sourceMidPoint, sourceEndPoint, False)
        Dim lineOneStartTwo As New LineComponent(sourceStartPoint, sourceMidPoint, False)
        Dim bisectorLine1 = lineOneStartOne.GetPerpendicularNormalComponent(Radius, 0)
        Dim bisectorLine2 = lineOneStartTwo.GetPerpendicularNormalComponent(Radius, 0)
        'The center is where the two perpendicular lines intersect
        Dim centerPoints = bisectorLine1.GetIntersectionPoints(bisectorLine2)
        If centerPoints.Count > 0 Then
          CenterPoint = centerPoints(0)
        End If

        VectorFromCenter = New VectorComponent
        VectorFromCenter.GenerateFromStartPointEndPoint(CenterPoint, sourceStartPoint)
        vectorToCenter = New VectorComponent
        vectorToCenter.GenerateFromStartPointEndPoint(CenterPoint, sourceEndPoint)
        StartAngle = VectorFromCenter.Direction
        EndAngle = vectorToCenter.Direction
        ' A negative sweep is made positive by moving the start back a full turn, because
        ' tempSweep is -(2π + SweepAngle). For example, start 5 and end 1 (sweep -4) become start
        ' 5 - 2π ≈ -1.28 with sweep ≈ 2.28: the same endpoints, traversed counterclockwise.
        If SweepAngle < 0 Then
          Dim tempSweep As Double = (-2 * Math.PI) - SweepAngle
          StartAngle = EndAngle + tempSweep
        End If

      Else
        ' Start and end coincide but the midpoint differs, so the midpoint is taken as
        ' diametrically opposite. This gives a full circle of half the start-to-mid distance,
        ' centered between the two points.
        Dim lineOneStart As New LineComponent(sourceStartPoint, sourceMidPoint, False)
        Radius = lineOneStart.Length / 2
        CenterPoint = lineOneStart.MidPoint
        StartAngle = 0
        EndAngle = 2 * Math.PI
      End If
    End If
  End Sub

#End Region

  Public Property KeepColorWhenSelected As Boolean
    Get
      Return bKeepColorWhenSelected
    End Get
    Set(value As Boolean)
      bKeepColorWhenSelected = value
    End Set
  End Property
#Region "Dimension Properties"
  Public Property ID As String Implements IComponent.ID
    Get
      Return sID
    End Get
    Set(ByVal value As String)
      sID = value
    End Set
  End Property


  Public Property CenterPoint() As PointD
    Get
      Return oCenterPoint
    End Get
    Set(ByVal Value As PointD)
      oCenterPoint = Value
    End Set
  End Property

  ''' <summary>
  ''' Radius, StartAngle and EndAngle all route assignments through
  ''' MathHelpers.FixAproximationError. LoadSerialization writes the fields directly and so bypasses
  ''' it.
  ''' </summary>
  Public Property Radius() As Double
    Get
      Return dRadius
    End Get
    Set(ByVal Value As Double)
      dRadius = MathHelpers.FixAproximationError(Value)
    End Set
  End Property

  ''' <summary>
  ''' Arc length is radius times the absolute sweep; for example, radius 2 with sweep -π/2 gives π.
  ''' A sweep beyond a full turn gives more than the circumference.
  ''' </summary>
  Public ReadOnly Property Length() As Double Implements IComponent.Length
    Get
      Return ((2 * Math.PI) * Radius) * (Math.Abs(SweepAngle) / (2 * Math.PI))
    End Get
  End Property

  Public ReadOnly Property RadiusDirection As ArcDirections
    Get
      If Me.SweepAngle > 0 Then
        Return ArcDirections.CounterClockwise
      ElseIf Me.SweepAngle < 0 Then
        Return ArcDirections.Clockwise
      Else
        Return ArcDirections.NotSpecified
      End If
    End Get
  End Property

  ''' <summary>
  ''' Point halfway along the sweep, at MidAngle. Start 0 with end π gives the point at π/2, while
  ''' start 0 with end -π gives the point at -π/2, so the direction decides which side is returned.
  ''' </summary>
  ReadOnly Property MidPoint As PointD Implements IComponent.MidPoint
    Get
      Dim tempVector As New VectorComponent
      tempVector.GenerateFromMagnitudeAndDirection(Radius, StartAngle + SweepAngle / 2)
      Return tempVector.GetDestinationPoint(CenterPoint)
    End Get
  End Property

  ReadOnly Property MidAngle As Double
    Get
      Return StartAngle + SweepAngle / 2
    End Get
  End Property

  Public Property StartAngle() As Double
    Get
      Return dStartAngle
    End Get
    Set(ByVal Value As Double)
      dStartAngle = MathHelpers.FixAproximationError(Value)
    End Set
  End Property

  Public Property EndAngle() As Double
    Get
      Return dEndAngle
    End Get
    Set(ByVal value As Double)
      dEndAngle = MathHelpers.FixAproximationError(value)
    End Set
  End Property

  ''' <summary>
  ''' The single source of direction, with positive meaning counterclockwise. Many methods rebuild
  ''' EndAngle as StartAngle plus a saved sweep to preserve this value.
  ''' </summary>
  ReadOnly Property SweepAngle As Double
    Get
      Return EndAngle - StartAngle
    End Get
  End Property

  Public Property EndPoint() As PointD Implements IComponent.EndPoint
    Get
      Return New PointD((CenterPoint.X + (Math.Cos(EndAngle) * Radius)),
                        (CenterPoint.Y + (Math.Sin(EndAngle) * Radius)))
    End Get
    Set(ByVal Value As PointD)
      ' Keeps the current sweep sign by adding or subtracting a full turn when the new direction
      ' lies on the wrong side of StartAngle. For example, start 5.0 with a positive sweep and a
      ' new direction of 1.0 gives EndAngle 1.0 + 2π ≈ 7.28. The radius is not changed, so a point
      ' off the circle only sets the direction.
      Dim vecTemp As New VectorComponent
      vecTemp.GenerateFromStartPointEndPoint(CenterPoint, Value)
      If SweepAngle > 0 And vecTemp.Direction < StartAngle Then
        EndAngle = vecTemp.Direction + (2 * Math.PI)
      ElseIf SweepAngle < 0 And vecTemp.Direction > StartAngle Then
        EndAngle = vecTemp.Direction - (2 * Math.PI)
      Else
        EndAngle = vecTemp.Direction
      End If
    End Set
  End Property

  Public Property StartPoint() As PointD Implements IComponent.StartPoint
    Get
      Return New PointD((CenterPoint.X + (Math.Cos(StartAngle) * Radius)),
                        (CenterPoint.Y + (Math.Sin(StartAngle) * Radius)))
    End Get
    Set(ByVal Value As PointD)
      ' Replaces StartAngle with the direction toward the point. Unlike the EndPoint setter, it
      ' makes no full-turn adjustment, so the sweep may change sign or size by a turn.
      Dim vecTemp As New VectorComponent
      vecTemp.GenerateFromStartPointEndPoint(CenterPoint, Value)
      StartAngle = vecTemp.Direction
    End Set
  End Property

  Public ReadOnly Property ComponentType() As ComponentTypes Implements IComponent.ComponentType
    Get
      Return ComponentTypes.Radius
    End Get
  End Property

  Public Property ComponentLocation() As ComponentLocations Implements IComponent.ComponentLocation
    Get
      Return oComponentLocation
    End Get
    Set(ByVal Value As ComponentLocations)
      oComponentLocation = Value
    End Set
  End Property

  Public Property Color() As Color
    Get
      Return oColor
    End Get
    Set(ByVal value As Color)
      oColor = value
    End Set
  End Property
#End Region

#Region "IDrawItem Implementation (for converting PKComps to Primes)"
  Public Function GenerateGeneralPrimeList() As ADrawItems() Implements IComponent.GenerateGeneralPrimeList
    Dim clsTempList(0) As ADrawItems
    ' Wraps the single DrawArc in a one-element array for callers that collect primes from many
    ' components.
    clsTempList(0) = GeneratePrime()
    Return clsTempList
  End Function

#End Region


#Region "Other Properties"
  Public Function GenerateSegment() As ISegment Implements IComponent.GenerateSegment
    ' Start angle plus sweep, the same RadiusSegment form GenerateCompSeg builds.
    Dim radSeg = New RadiusSegment(Radius, CenterPoint.X, CenterPoint.Y, StartAngle, SweepAngle)
    Return radSeg
  End Function

  Public Function GenerateReverseLine() As RadiusComponent
    ' The same arc traversed the other way. The copy keeps ID, color and location and gets swapped
    ' angles, so start and end trade places and the sweep is negated.
    Dim cirRadiusComp = New RadiusComponent(Me)
    cirRadiusComp.StartAngle = Me.EndAngle
    cirRadiusComp.EndAngle = Me.StartAngle
    Return cirRadiusComp
  End Function

  Public Function GenerateInverseLine() As RadiusComponent
    ' Complementary arc in the same rotational direction: it starts at this arc's end and runs the
    ' rest of a full turn back to this arc's start. Start 0 with end π/2 gives start π/2 and end
    ' 2π; start 0 with end -π/2 gives start -π/2 and end -2π.
    Dim compInverse = New RadiusComponent(Me)
    Dim dInverseSweepAngle As Double
    If compInverse.SweepAngle < 0 Then
      dInverseSweepAngle = (-2 * Math.PI) - (compInverse.SweepAngle)
    Else
      dInverseSweepAngle = (2 * Math.PI) - (compInverse.SweepAngle)
    End If
    ' The start is reassigned first, so the next step adds the inverse sweep to what was the end
    ' angle.
    compInverse.StartAngle = compInverse.EndAngle
    compInverse.EndAngle = compInverse.StartAngle + dInverseSweepAngle
    Return compInverse
  End Function

  Public Function ConvertToPolyLine(faceCount As Integer) As LineComponent()
    Dim polyLine = New List(Of LineComponent)
    ' Splits the arc into faceCount chords of equal angular step, so the first chord starts at
    ' StartPoint and the last ends at EndPoint. For example, sweep π/2 with 4 faces gives steps of
    ' π/8. A faceCount of 0 makes the step infinite or NaN, but the loop then runs no times and an
    ' empty array is returned.
    Dim dSweepAnglePerStep = SweepAngle / faceCount
    For i As Integer = 0 To faceCount - 1
      polyLine.Add(New LineComponent(
                   New PointD(CenterPoint.X + Math.Cos(StartAngle + (dSweepAnglePerStep * i)) * Radius,
                   CenterPoint.Y + Math.Sin(StartAngle + (dSweepAnglePerStep * i)) * Radius),
                   New PointD(CenterPoint.X + Math.Cos(StartAngle + (dSweepAnglePerStep * (i + 1))) * Radius,
                   CenterPoint.Y + Math.Sin(StartAngle + (dSweepAnglePerStep * (i + 1))) * Radius), False))

    Next i
    Return polyLine.ToArray
  End Function

  Public Function GetAllPoints() As List(Of PointD) Implements IComponent.GetAllPoints
    Dim allPoints = New List(Of PointD)
    ' Approximates the arc with 64 chords and concatenates the points each chord reports.
    Dim polyLine = ConvertToPolyLine(64)
    For Each Line In polyLine
      allPoints.AddRange(Line.GetAllPoints)
    Next
    Return allPoints
  End Function
#End Region

#Region "Distance Calculation Methods and Routines"
  ' Returns the points were both components intersect.  If
  ' the arcs are almost tangent to the same point the value
  ' may be returned twice even though it is within 0.001 inches
  ' of the original computing value.  If no point they do
  ' not intersect or the values are within 0.001 inches of
  ' being tangent an empty list of doubles is returned.
  Public Function GetIntersectionPoints(compareComponent As IComponent) As List(Of PointD) Implements IComponent.GetIntersectionPoints
    Dim vecLine As VectorComponent
    Dim intersectionPoints = New List(Of PointD)(2)
    ' Only lines and other radius components are handled; any other component type returns the
    ' empty list.
    Select Case compareComponent.ComponentType
      Case Is = ComponentTypes.Line
        Dim dA, dB, dC, dD, dRadius, dU As Double
        Dim dPx, dPy, dCx, dCy As Double
        Dim dXIntersect, dYIntersect As Double
        Dim intersectionPoint = PointD.Empty
        dPx = compareComponent.StartPoint.X
        dPy = compareComponent.StartPoint.Y
        dCx = compareComponent.EndPoint.X
        dCy = compareComponent.EndPoint.Y
        dXIntersect = Me.CenterPoint.X
        dYIntersect = Me.CenterPoint.Y
        dRadius = Me.Radius
        ' y = y0 ± Math.Sqrt(r2 - (x - x0)2)    '
        ' This is taken from Mathworld.wolfram.com/Circle-LineIntersection.html: '
        ' The Points of Intersection of iLine BC with a iRadius r centered at (dx, dy) are given  The "sqrt" denotes "Square Root" of the value. '
        '     x12 = [dD ± dSgn(dU) dSqrt(dRadius2 * dA - dD2)]/dA              '
        '     y12 = [-dD ± Math.Abs(dU) dSqrt(dRadius2 * dA - dD2)]/dA              '
        '  where               '
        dA = ((dCx - dPx) ^ 2) + ((dCy - dPy) ^ 2)
        ' The line is P + u·(C - P), with P its start and C its end. Substituting into the circle
        ' gives a·u² + b·u + c = 0, and dD is the discriminant. For example, a line from (-2,0) to
        ' (2,0) against a unit circle at the origin gives a 16, b -16, c 3, roots 0.75 and 0.25,
        ' and points (1,0) and (-1,0).
        dB = 2 * (((dCx - dPx) * (dPx - dXIntersect)) + ((dCy - dPy) * (dPy - dYIntersect)))
        dC = (dXIntersect ^ 2) + (dYIntersect ^ 2) + (dPx ^ 2) + (dPy ^ 2) - (2 * ((dXIntersect * dPx) + (dYIntersect * dPy))) - (dRadius ^ 2)
        dD = (dB * dB) - (4 * dA * dC)
        ' Two roots. Each point is kept only if it is within this arc's range and on the other
        ' component, and a pair that PointsAreEqual reports as equal is reduced to one.
        If dD > 0.001 Then
          intersectionPoint = PointD.Empty
          dU = ((-dB) + Math.Sqrt((dB ^ 2) - (4 * dA * dC))) / (2 * dA)
          intersectionPoint = New PointD(dPx + (dU * (dCx - dPx)),
                                         dPy + (dU * (dCy - dPy)))
          If IsPointOnLine(intersectionPoint) AndAlso compareComponent.IsPointOnLine(intersectionPoint) Then intersectionPoints.Add(intersectionPoint)
          dU = ((-dB) - Math.Sqrt((dB ^ 2) - (4 * dA * dC))) / (2 * dA)
          intersectionPoint = New PointD(dPx + (dU * (dCx - dPx)),
                                         dPy + (dU * (dCy - dPy)))
          If IsPointOnLine(intersectionPoint) AndAlso compareComponent.IsPointOnLine(intersectionPoint) Then intersectionPoints.Add(intersectionPoint)
          If intersectionPoints.Count = 2 Then
            If MathHelpers.PointsAreEqual(intersectionPoints(0), intersectionPoints(1)) Then
              intersectionPoints.RemoveAt(1)
            End If
          End If
        Else
          ' A discriminant of 0.001 or less, negative included, uses u = -b/2a, the point on the
          ' line closest to the center. IsPointOnLine keeps it only if it lies within 0.001 of the
          ' circle, which filters out lines that miss.
          Dim dPercent As Double
          Dim pTemp = PointD.Empty
          dPercent = (-dB) / (2 * dA)
          pTemp = New PointD(dPx + (dPercent * (dCx - dPx)),
                             dPy + (dPercent * (dCy - dPy)))
          If IsPointOnLine(pTemp) AndAlso compareComponent.IsPointOnLine(pTemp) Then intersectionPoints.Add(pTemp)
        End If
        ' A point whose direction from the center matches this arc's start or end angle within
        ' 0.0001 is replaced by the exact StartPoint or EndPoint; failing that, a point equal to
        ' one of the line's endpoints is replaced by that endpoint. Callers can then compare
        ' against those points exactly. Directions within 0.0001 of 2π are folded to 0 first so
        ' the seam does not defeat the match.
        For Index = 0 To intersectionPoints.Count - 1
          vecLine = New VectorComponent
          vecLine.GenerateFromStartPointEndPoint(CenterPoint, intersectionPoints(Index))
          Dim startVec = New VectorComponent
          startVec.GenerateFromMagnitudeAndDirection(Radius, StartAngle)
          Dim endVec = New VectorComponent
          endVec.GenerateFromMagnitudeAndDirection(Radius, EndAngle)
          If Math.Abs(vecLine.Direction - (2 * Math.PI)) < 0.0001 Then vecLine.Direction = 0
          If Math.Abs(startVec.Direction - (2 * Math.PI)) < 0.0001 Then startVec.Direction = 0
          If Math.Abs(endVec.Direction - (2 * Math.PI)) < 0.0001 Then endVec.Direction = 0
          If Math.Abs(startVec.AbsoluteDirection - vecLine.AbsoluteDirection) < 0.0001 Then
            'Same start point
            intersectionPoints(Index) = StartPoint
          ElseIf Math.Abs(endVec.AbsoluteDirection - vecLine.AbsoluteDirection) < 0.0001 Then
            'Same end point
            intersectionPoints(Index) = EndPoint
          ElseIf MathHelpers.PointsAreEqual(compareComponent.StartPoint, intersectionPoints(Index)) Then
            intersectionPoints(Index) = compareComponent.StartPoint
          ElseIf MathHelpers.PointsAreEqual(compareComponent.EndPoint, intersectionPoints(Index)) Then
            intersectionPoints(Index) = compareComponent.EndPoint
          End If
        Next Index
        ' Removes later duplicates that the snapping may have created.
        For Index = 0 To intersectionPoints.Count - 1
          For IndexTwo As Integer = Index + 1 To intersectionPoints.Count - 1
            If MathHelpers.PointsAreEqual(intersectionPoints(Index), intersectionPoints(IndexTwo)) = True Then
              intersectionPoints.RemoveAt(IndexTwo)
            End If
          Next IndexTwo
        Next Index
      ' Circle-circle case. With the centers d apart, a is the distance from this center to the
      ' foot of the common chord along the center line, and h is half the chord. For example,
      ' centers (0,0) and (2,0) with both radii 2 give a = 1 and h = √3, so the points are (1,
      ' ±1.732).
      Case Is = ComponentTypes.Radius
        'You got here because this is an arc.
        Dim cRad1 As RadiusComponent = Me
        ' DirectCast expects every component reporting the Radius type to be a RadiusComponent;
        ' any other class throws InvalidCastException.
        Dim cRad2 As RadiusComponent = DirectCast(compareComponent, RadiusComponent)
        Dim iX1, iX2, iY1, iY2 As Double
        Dim iCenterToCenter As Double
        iX1 = cRad1.CenterPoint.X
        iY1 = cRad1.CenterPoint.Y
        iX2 = cRad2.CenterPoint.X
        iY2 = cRad2.CenterPoint.Y
        Dim iRad1 As Double = cRad1.Radius
        Dim iRad2 As Double = cRad2.Radius
        Dim iDX As Double = iX2 - iX1
        Dim iDY As Double = iY2 - iY1
        iCenterToCenter = Math.Sqrt((iDY ^ 2) + (iDX ^ 2))
        Dim iA, iH, iXIntersect1, iYIntersect1, iXIntersectOffset, iYIntersectOffset As Double
        ' Centers farther apart than the sum of the radii, or closer than their difference, by
        ' more than 0.001 share no point.
        If iCenterToCenter > (iRad1 + iRad2 + 0.001) Then
          Return intersectionPoints 'no intersection
        End If
        If iCenterToCenter < (Math.Abs(iRad1 - iRad2) - 0.001) Then
          Return intersectionPoints 'no intersection
        Else
          iA = (((iRad1 ^ 2) - (iRad2 ^ 2)) + (iCenterToCenter ^ 2)) / (2 * iCenterToCenter)
          ' Within 0.001 of external or internal tangency, a single point on the center line is
          ' used, since h would be about zero or the root of a slightly negative number.
          If (Math.Abs(iCenterToCenter - (iRad1 + iRad2)) < 0.001) OrElse (Math.Abs(iCenterToCenter - (Math.Abs(iRad1 - iRad2))) < 0.001) Then
            iXIntersect1 = iX1 + (iDX * iA / iCenterToCenter)
            iYIntersect1 = iY1 + (iDY * iA / iCenterToCenter)
            Dim intersectionPoint = New PointD(iXIntersect1, iYIntersect1)
            If IsPointOnLine(intersectionPoint) = True AndAlso compareComponent.IsPointOnLine(intersectionPoint) = True Then
              intersectionPoints.Add(intersectionPoint)
            End If
          Else 'two intersection Points
            iXIntersect1 = iX1 + (iDX * iA / iCenterToCenter)
            iYIntersect1 = iY1 + (iDY * iA / iCenterToCenter)
            iH = Math.Sqrt((iRad1 ^ 2) - (iA ^ 2))
            ' The offset (-dy, dx)·h/d is perpendicular to the center line, so adding and
            ' subtracting it gives the two crossings.
            iXIntersectOffset = -iDY * (iH / iCenterToCenter)
            iYIntersectOffset = iDX * (iH / iCenterToCenter)
            Dim intersectionPoint1 As New PointD(iXIntersect1 + iXIntersectOffset, iYIntersect1 + iYIntersectOffset)
            Dim intersectionPoint2 As New PointD(iXIntersect1 - iXIntersectOffset, iYIntersect1 - iYIntersectOffset)
            If IsPointOnLine(intersectionPoint1) AndAlso compareComponent.IsPointOnLine(intersectionPoint1) Then
              intersectionPoints.Add(intersectionPoint1)
            End If
            If IsPointOnLine(intersectionPoint2) AndAlso compareComponent.IsPointOnLine(intersectionPoint2) Then
              intersectionPoints.Add(intersectionPoint2)
            End If
          End If
        End If
        ' Same snapping as the line case, now against both arcs' start and end angles. The other
        ' arc's angles are compared with the direction measured from this arc's center, and
        ' directions near 2π are folded to 0 first.
        For Index = 0 To intersectionPoints.Count - 1
          vecLine = New VectorComponent
          vecLine.GenerateFromStartPointEndPoint(CenterPoint, intersectionPoints(Index))
          Dim startVec = New VectorComponent
          startVec.GenerateFromMagnitudeAndDirection(Radius, StartAngle)
          Dim endVec = New VectorComponent
          endVec.GenerateFromMagnitudeAndDirection(Radius, EndAngle)
          Dim vecStart2, vecEnd2 As VectorComponent
          vecStart2 = New VectorComponent
          vecStart2.GenerateFromMagnitudeAndDirection(DirectCast(compareComponent, RadiusComponent).Radius, DirectCast(compareComponent, RadiusComponent).StartAngle)
          vecEnd2 = New VectorComponent
          vecEnd2.GenerateFromMagnitudeAndDirection(DirectCast(compareComponent, RadiusComponent).Radius, DirectCast(compareComponent, RadiusComponent).EndAngle)
          If Math.Abs(vecLine.Direction - (2 * Math.PI)) < 0.0001 Then vecLine.Direction = 0
          If Math.Abs(startVec.Direction - (2 * Math.PI)) < 0.0001 Then startVec.Direction = 0
          If Math.Abs(endVec.Direction - (2 * Math.PI)) < 0.0001 Then endVec.Direction = 0
          If Math.Abs(vecStart2.Direction - (2 * Math.PI)) < 0.0001 Then vecStart2.Direction = 0
          If Math.Abs(vecEnd2.Direction - (2 * Math.PI)) < 0.0001 Then vecEnd2.Direction = 0
          If Math.Abs(startVec.AbsoluteDirection - vecLine.AbsoluteDirection) < 0.0001 Then
            'Same start point
            intersectionPoints(Index) = StartPoint
          ElseIf Math.Abs(endVec.AbsoluteDirection - vecLine.AbsoluteDirection) < 0.0001 Then
            'Same end point
            intersectionPoints(Index) = EndPoint
          ElseIf Math.Abs(vecStart2.AbsoluteDirection - vecLine.AbsoluteDirection) < 0.0001 Then
            intersectionPoints(Index) = compareComponent.StartPoint
          ElseIf Math.Abs(vecEnd2.AbsoluteDirection - vecLine.AbsoluteDirection) < 0.0001 Then
            intersectionPoints(Index) = compareComponent.EndPoint
          End If
        Next Index
        For Index = 0 To intersectionPoints.Count - 1
          For indexTwo As Integer = Index + 1 To intersectionPoints.Count - 1
            If MathHelpers.PointsAreEqual(intersectionPoints(Index), intersectionPoints(indexTwo)) = True Then
              intersectionPoints.RemoveAt(indexTwo)
            End If
          Next indexTwo
        Next Index
    End Select

    Return intersectionPoints
  End Function

  Public Function GetIntersectionPoints(compareComponents() As IComponent) As List(Of PointD) Implements IComponent.GetIntersectionPoints
    ' Concatenates the results for each component in turn. A point shared with several components
    ' appears once per component.
    Dim intesectionNodes As New List(Of PointD)(2 * compareComponents.Length)
    For Each component In compareComponents
      intesectionNodes.AddRange(GetIntersectionPoints(component))
    Next
    Return intesectionNodes
  End Function
  ' Returns true if the given point is in the range of this arc component.
  Public Function IsPointOnLine(sourcePoint As PointD) As Boolean Implements IComponent.IsPointOnLine
    Dim vecMid As New VectorComponent
    Dim vecStart As New VectorComponent
    Dim vecEnd As New VectorComponent
    vecMid.GenerateFromStartPointEndPoint(CenterPoint, sourcePoint)
    vecStart.GenerateFromMagnitudeAndDirection(Radius, StartAngle)
    vecEnd.GenerateFromMagnitudeAndDirection(Radius, EndAngle)
    ' A point counts only if its distance from the center is within 0.001 of Radius. Its direction
    ' is then compared with the start and end directions, with 0.0001 of slack.
    If Math.Abs(Radius - vecMid.Magnitude) < 0.001 Then
      Dim isInBetween = False
      ' A point at direction 0 is treated as 2π when either end sits at 2π, and a point at 2π as 0
      ' when either end sits at 0, so the seam value matches the end's own representation.
      If vecMid.Direction < 0.0001 Then
        If Math.Abs(vecStart.Direction - (2 * Math.PI)) < 0.0001 Or
                     Math.Abs(vecEnd.Direction - (2 * Math.PI)) < 0.0001 Then

          vecMid.Direction = (2 * Math.PI)
        End If
      ElseIf Math.Abs(vecMid.Direction - (2 * Math.PI)) < 0.0001 Then
        If vecStart.Direction < 0.0001 Or vecEnd.Direction < 0.0001 Then
          vecMid.Direction = 0
        End If
      End If
      ' For arcs that cross the 0/2π seam, the range is split at the seam. With a positive sweep,
      ' a point below the start's absolute direction must also be no greater than the end's, and a
      ' point at or above the start's is accepted. Negative sweeps mirror this.
      isInBetween = IsHyperExtended
      If isInBetween Then
        isInBetween = IsHyperExtended
        If SweepAngle > 0 Then
          If vecMid.Direction < vecStart.AbsoluteDirection - 0.0001 Then
            If vecMid.Direction < vecEnd.AbsoluteDirection + 0.0001 Then
              Return True
            End If
          ElseIf vecMid.Direction > vecStart.AbsoluteDirection - 0.0001 Then
            Return True
          End If
        Else
          If vecMid.Direction > vecStart.AbsoluteDirection + 0.0001 Then
            If vecMid.Direction > vecEnd.AbsoluteDirection - 0.0001 Then
              Return True
            End If
          ElseIf vecMid.Direction < vecStart.AbsoluteDirection + 0.0001 Then
            Return True
          End If
        End If
      Else
        ' Arcs that stay on one side of the seam use a plain between test with 0.0001 of slack,
        ' reversed for clockwise arcs.
        If SweepAngle > 0 Then
          If vecMid.Direction >= vecStart.Direction - 0.0001 Then
            If vecMid.Direction <= vecEnd.Direction + 0.0001 Then
              Return True
            End If
          End If
        Else
          If vecMid.Direction <= vecStart.Direction + 0.0001 AndAlso
             vecMid.Direction >= vecEnd.Direction - 0.0001 Then
            Return True
          End If
        End If
      End If
    End If
    Return False
  End Function

  ' returns the Rectangle needed to draw just this radius.
  Public Function GetRadiusBox() As RectangleF
    ' Converts GetBounds to a single-precision rectangle with its origin at Left and Top, width
    ' Right - Left and height Bottom - Top.
    Dim bounds As BoundsD = GetBounds()
    Return New RectangleF(CType(bounds.Left, Single), CType(bounds.Top, Single),
                          CType(bounds.Right - bounds.Left, Single),
                          CType(-(bounds.Top - bounds.Bottom), Single))
  End Function

  ' Returns a Bounds object for setting the bounds of
  ' a rectangle that will contain the arc.
  Public Function GetBounds() As BoundsD
    ' Starts from the endpoint extremes and widens each side to the full circle only where the
    ' sweep flags include the axis direction on that side: First for +x, Third for +y, Fifth for
    ' -x and Seventh for -y. The flag 256 is replaced by 85 first. For example, a unit arc at the
    ' origin from 45° to 135° whose flags include Third gets a top of 1, a bottom of 0.707 and x
    ' from -0.707 to 0.707.
    Dim regionArea As Quadrant = Angle.GetSweepQuadrants(StartAngle, EndAngle, 0.0001)
    If regionArea.HasFlag(CType(256, Quadrant)) Then
      regionArea = CType(85, Quadrant)
    End If
    Dim maxX As Double
    If regionArea.HasFlag(Quadrant.First) Then
      maxX = CenterPoint.X + Radius
    Else
      maxX = Math.Max(EndPoint.X, StartPoint.X)
    End If

    Dim minX As Double
    If regionArea.HasFlag(Quadrant.Fifth) Then
      minX = CenterPoint.X - Radius
    Else
      minX = Math.Min(EndPoint.X, StartPoint.X)
    End If

    Dim maxY As Double
    If regionArea.HasFlag(Quadrant.Third) Then
      maxY = CenterPoint.Y + Radius
    Else
      maxY = Math.Max(EndPoint.Y, StartPoint.Y)
    End If

    Dim minY As Double
    If regionArea.HasFlag(Quadrant.Seventh) Then
      minY = CenterPoint.Y - Radius
    Else
      minY = Math.Min(EndPoint.Y, StartPoint.Y)
    End If

    Return New BoundsD(minX, maxX, maxY, minY)
  End Function

  ' Used to test if the angles cross the zero or two pi
  ' boundary of the circle.
  Public ReadOnly Property IsHyperExtended As Boolean
    Get
      ' True when the two angles straddle 0 or 2π in either direction. For example, start 6.0 with
      ' end 6.5 crosses 2π, and start 0.5 with end -0.2 crosses 0. A start of exactly 0 with a
      ' negative end also counts.
      If (StartAngle >= 0 And EndAngle < 0) Or (StartAngle >= 2 * Math.PI And EndAngle < 2 * Math.PI) Then
        Return True
      ElseIf (StartAngle <= 2 * Math.PI And EndAngle > 2 * Math.PI) Or (StartAngle < 0 And EndAngle >= 0) Then
        Return True
      Else
        Return False
      End If
    End Get
  End Property

#End Region

#Region "Transformation Methods"

  Public Function GetTransformedComponent(ByVal conversionMatrix As Matrix) As IComponent Implements IComponent.GetTransformedComponent
    ' Non-mirroring form, which keeps the sweep's sign.
    Return GetTransformedComponent(conversionMatrix, False)
  End Function

  Public Function GetTransformedComponent(ByVal conversionMatrix As Matrix, ByVal flipMatrix As Boolean) As IComponent Implements IComponent.GetTransformedComponent
    ' Maps the center, start, end and mid points through the matrix and rebuilds the arc on a copy
    ' that keeps ID, color and location. The radius becomes the distance from the new center to
    ' the new midpoint, and the start angle is the direction to the new start point. The end is
    ' the new start plus the original sweep, or minus it when flipMatrix says the matrix mirrors.
    Dim compRadius = New RadiusComponent(Me)
    Dim dStartAngle, dEndAngle As Double
    Dim vecStartAngleVector, vecVector As VectorComponent
    vecVector = New VectorComponent
    vecStartAngleVector = New VectorComponent
    dStartAngle = (0 / 0)
    dEndAngle = (0 / 0)
    Dim pCircleLocation(3) As PointF
    pCircleLocation(0) = New PointF(CenterPoint.X, CenterPoint.Y)
    pCircleLocation(1) = New PointF(StartPoint.X, StartPoint.Y)
    pCircleLocation(2) = New PointF(EndPoint.X, EndPoint.Y)
    pCircleLocation(3) = New PointF(MidPoint.X, MidPoint.Y)

    conversionMatrix.TransformPoints(pCircleLocation)

    compRadius.CenterPoint = pCircleLocation(0).ToPointD
    compRadius.Radius = compRadius.CenterPoint.DistanceTo(pCircleLocation(3).ToPointD)
    vecVector.GenerateFromStartPointEndPoint(compRadius.CenterPoint, pCircleLocation(1).ToPointD)
    vecStartAngleVector.GenerateFromStartPointEndPoint(compRadius.CenterPoint, pCircleLocation(2).ToPointD)

    dStartAngle = vecVector.Direction
    dEndAngle = vecStartAngleVector.Direction

    ' When the original arc touches 2π, a transformed start direction near 0 is lifted to 2π so
    ' the rebuilt angles stay on the same side of the seam as the original ones.
    If Math.Abs(StartAngle - (2 * Math.PI)) < 0.0001 Or Math.Abs(EndAngle - (2 * Math.PI)) < 0.0001 Then
      If Math.Abs(dStartAngle) < 0.0001 Then
        dStartAngle = 2 * Math.PI
      ElseIf Math.Abs(dEndAngle) < 0.0001 Then
        dEndAngle = 2 * Math.PI
      End If
    End If
    compRadius.StartAngle = dStartAngle
    If flipMatrix Then
      compRadius.EndAngle = dStartAngle - SweepAngle
    Else
      compRadius.EndAngle = dStartAngle + SweepAngle
    End If

    Return compRadius
  End Function

  Public Function GetTransformedComponentUsingMidpointCalculation(ByVal conversionMatrix As Matrix) As IComponent
    ' Rebuilds the arc by fitting a circle through the transformed start, end and midpoint. The
    ' fit produces a counterclockwise arc, so a clockwise arc is fitted from end to start and then
    ' reversed, which restores its direction and endpoint order.
    Dim cirRadiusCompInput = New RadiusComponent(Me)
    Dim pCircleLocation(3) As PointF
    pCircleLocation(0) = New PointF(CenterPoint.X, CenterPoint.Y)
    pCircleLocation(1) = New PointF(StartPoint.X, StartPoint.Y)
    pCircleLocation(2) = New PointF(EndPoint.X, EndPoint.Y)
    pCircleLocation(3) = New PointF(MidPoint.X, MidPoint.Y)
    conversionMatrix.TransformPoints(pCircleLocation)
    If cirRadiusCompInput.SweepAngle > 0 Then
      cirRadiusCompInput.CalculateFromStartPointEndPointMidPoint(New PointD(pCircleLocation(1)), New PointD(pCircleLocation(2)), New PointD(pCircleLocation(3)))
    Else
      cirRadiusCompInput.CalculateFromStartPointEndPointMidPoint(New PointD(pCircleLocation(2)), New PointD(pCircleLocation(1)), New PointD(pCircleLocation(3)))
      cirRadiusCompInput = cirRadiusCompInput.GenerateReverseLine
    End If
    ' If the direction still differs from the original, inverse followed by reverse keeps both
    ' endpoints but switches to the complementary arc going the other way. Start S with end S +
    ' π/2 becomes start S + 2π, end S + π/2 and sweep -3π/2.
    If (cirRadiusCompInput.SweepAngle > 0) <> (SweepAngle > 0) Then
      cirRadiusCompInput = cirRadiusCompInput.GenerateInverseLine.GenerateReverseLine
    End If
    Return cirRadiusCompInput
  End Function

  Public Function GetTransformedComponentUsingStartEndAngleCalculation(ByVal conversionMatrix As Matrix) As IComponent
    ' Rebuilds from the transformed endpoints and the original angular span. With chord c and span
    ' θ taken from the original angles, the radius is (c/2)/sin(θ/2), and the center lies that far
    ' from the transformed start in the original start direction plus π. For example, chord 2 and
    ' span π/2 give radius ≈ 1.414. The angles are then measured from that center to the
    ' transformed endpoints.
    Dim cirRadiusCompInput = New RadiusComponent(Me)
    Dim pCircleLocation(3) As PointF
    pCircleLocation(0) = New PointF(CenterPoint.X, CenterPoint.Y)
    pCircleLocation(1) = New PointF(StartPoint.X, StartPoint.Y)
    pCircleLocation(2) = New PointF(EndPoint.X, EndPoint.Y)
    pCircleLocation(3) = New PointF(MidPoint.X, MidPoint.Y)
    conversionMatrix.TransformPoints(pCircleLocation)
    Dim lineTempLine As LineComponent
    Dim vecSweepAngleVector, vecTemp, vecStartLineStartPoint As VectorComponent
    Dim dbAngleAcross As Double
    lineTempLine = New LineComponent(New PointD(pCircleLocation(1)), New PointD(pCircleLocation(2)), False)
    vecStartLineStartPoint = New VectorComponent
    vecStartLineStartPoint.GenerateFromMagnitudeAndDirection(Radius, StartAngle)
    vecSweepAngleVector = New VectorComponent
    vecSweepAngleVector.GenerateFromMagnitudeAndDirection(Radius, EndAngle)
    dbAngleAcross = Math.Abs(vecSweepAngleVector.Direction - vecStartLineStartPoint.Direction)
    vecTemp = New VectorComponent ' get radius vector
    vecTemp.GenerateFromMagnitudeAndDirection((lineTempLine.Length / 2) / System.Math.Sin(dbAngleAcross / 2), vecStartLineStartPoint.Direction + System.Math.PI)
    cirRadiusCompInput.CenterPoint = vecTemp.GetDestinationPoint(lineTempLine.StartPoint)
    vecStartLineStartPoint.GenerateFromStartPointEndPoint(cirRadiusCompInput.CenterPoint, lineTempLine.StartPoint)
    vecSweepAngleVector.GenerateFromStartPointEndPoint(cirRadiusCompInput.CenterPoint, lineTempLine.EndPoint)
    cirRadiusCompInput.Radius = vecTemp.Magnitude
    cirRadiusCompInput.StartAngle = vecStartLineStartPoint.Direction
    cirRadiusCompInput.EndAngle = vecSweepAngleVector.Direction
    Return cirRadiusCompInput
  End Function

#End Region

#Region "Other Methods"
  ' Used to get default resize line for sills, heads, and lines that the
  ' resize line should be normal to radiuses.
  Public Function GetPerpendicularNormalComponent(ByVal magnitude As Double, ByVal offset As Double) As LineComponent Implements IComponent.GetPerpendicularNormalComponent
    Dim tempVector As VectorComponent
    ' Builds a line of the given length from the arc's midpoint along the radius, pointing toward
    ' the center for a counterclockwise arc and away from it for a clockwise one. Either way it
    ' points to the left of the direction of travel.
    If SweepAngle > 0 Then
      tempVector = New VectorComponent
      tempVector.GenerateFromMagnitudeAndDirection(magnitude, Me.MidAngle + Math.PI)
      Return New LineComponent(MidPoint, tempVector.GetDestinationPoint(MidPoint), False)
    Else
      Dim tempVector1 = New VectorComponent
      tempVector1.GenerateFromMagnitudeAndDirection(magnitude, Me.MidAngle)
      Return New LineComponent(MidPoint, tempVector1.GetDestinationPoint(MidPoint), False)
    End If
  End Function
#End Region

#Region "XAML Conversion Methods"
  ''' <summary>
  ''' Emits path mini-language for one arc: a move to the start, then an arc with both radii equal,
  ''' rotation 0, a large-arc flag and a sweep flag that is 1 for a positive sweep. Y values are
  ''' negated for the y-down XAML space, which is why flag 1 matches counterclockwise travel in this
  ''' class's coordinates. Numbers use three decimals in the invariant culture.
  ''' </summary>
  Public Function GetXAMLPathString() As String Implements IComponent.GetXAMLPathString
    Dim sTempPathData As String = ""
    ' The large-arc flag is set when the absolute sweep, reduced by full turns, is at least π. For
    ' example, 3π/2 sets it and π/2 does not. A sweep of exactly 2π reduces to 0, and its start
    ' and end points coincide.
    If Math.Abs(SweepAngle) Mod (2 * Math.PI) >= Math.PI Then
      If SweepAngle > 0 Or (SweepAngle < 0 And RadiusDirection = ArcDirections.CounterClockwise) Then
        sTempPathData = "M " & StartPoint.X.ToString("F3", Globalization.CultureInfo.InvariantCulture) & "," & (StartPoint.Y * -1).ToString("F3", Globalization.CultureInfo.InvariantCulture) & " A " & Radius.ToString("F3", Globalization.CultureInfo.InvariantCulture) & " " & Radius.ToString("F3", Globalization.CultureInfo.InvariantCulture) & " 0.0 1 1 " & EndPoint.X.ToString("F3", Globalization.CultureInfo.InvariantCulture) & " " & (EndPoint.Y * -1).ToString("F3", Globalization.CultureInfo.InvariantCulture) & " "
      Else
        sTempPathData = "M " & StartPoint.X.ToString("F3", Globalization.CultureInfo.InvariantCulture) & "," & (StartPoint.Y * -1).ToString("F3", Globalization.CultureInfo.InvariantCulture) & " A " & Radius.ToString("F3", Globalization.CultureInfo.InvariantCulture) & " " & Radius.ToString("F3", Globalization.CultureInfo.InvariantCulture) & " 0.0 1 0 " & EndPoint.X.ToString("F3", Globalization.CultureInfo.InvariantCulture) & " " & (EndPoint.Y * -1).ToString("F3", Globalization.CultureInfo.InvariantCulture) & " "
      End If
    Else
      If SweepAngle > 0 Or (SweepAngle < 0 And RadiusDirection = ArcDirections.CounterClockwise) Then
        sTempPathData = "M " & StartPoint.X.ToString("F3", Globalization.CultureInfo.InvariantCulture) & "," & (StartPoint.Y * -1).ToString("F3", Globalization.CultureInfo.InvariantCulture) & " A " & Radius.ToString("F3", Globalization.CultureInfo.InvariantCulture) & " " & Radius.ToString("F3", Globalization.CultureInfo.InvariantCulture) & " 0.0 0 1 " & EndPoint.X.ToString("F3", Globalization.CultureInfo.InvariantCulture) & " " & (EndPoint.Y * -1).ToString("F3", Globalization.CultureInfo.InvariantCulture) & " "
      Else
        sTempPathData = "M " & StartPoint.X.ToString("F3", Globalization.CultureInfo.InvariantCulture) & "," & (StartPoint.Y * -1).ToString("F3", Globalization.CultureInfo.InvariantCulture) & " A " & Radius.ToString("F3", Globalization.CultureInfo.InvariantCulture) & " " & Radius.ToString("F3", Globalization.CultureInfo.InvariantCulture) & " 0.0 0 0 " & EndPoint.X.ToString("F3", Globalization.CultureInfo.InvariantCulture) & " " & (EndPoint.Y * -1).ToString("F3", Globalization.CultureInfo.InvariantCulture) & " "
      End If
    End If
    Return sTempPathData
  End Function

  Public Function GetDXFPathString(ByVal layerName As String) As String Implements IComponent.GetDXFPathString
    ' Writes one DXF ARC entity as pairs of group-code and value lines: 0 entity type, 8 layer, 62
    ' color number from MyUtility.Color2ACI, 10 and 20 center, 40 radius, and 50 and 51 for start
    ' and end in degrees. Doubles are written in the invariant culture.
    Dim sCol As String = MyUtility.Color2ACI(Color)
    Dim sTempDXF As String
    sTempDXF = " 0" & vbCrLf & "ARC" & vbCrLf & " 8" & vbCrLf & layerName & vbCrLf & " 62" & vbCrLf & sCol & vbCrLf
    sTempDXF = sTempDXF & " 10" & vbCrLf & CenterPoint.X.ToString(Globalization.CultureInfo.InvariantCulture) & vbCrLf & " 20" & vbCrLf & CenterPoint.Y.ToString(Globalization.CultureInfo.InvariantCulture)
    sTempDXF = sTempDXF & vbCrLf & " 40" & vbCrLf & Radius.ToString(Globalization.CultureInfo.InvariantCulture) & vbCrLf & " 50" & vbCrLf
    ' DXF arcs run counterclockwise from code 50 to code 51, so when StartAngle is larger the two
    ' angles are written swapped. For example, a clockwise arc from 90° to 0° is written as 0°
    ' then 90°, which covers the same span.
    If StartAngle > EndAngle Then
      sTempDXF = sTempDXF & PrimeHelper.ConvertRadiansToDegrees(EndAngle).ToString(Globalization.CultureInfo.InvariantCulture)
      sTempDXF = sTempDXF & vbCrLf & " 51" & vbCrLf
      sTempDXF = sTempDXF & PrimeHelper.ConvertRadiansToDegrees(StartAngle).ToString(Globalization.CultureInfo.InvariantCulture)
      sTempDXF = sTempDXF & vbCrLf
    Else
      sTempDXF = sTempDXF & PrimeHelper.ConvertRadiansToDegrees(StartAngle).ToString(Globalization.CultureInfo.InvariantCulture)
      sTempDXF = sTempDXF & vbCrLf & " 51" & vbCrLf
      sTempDXF = sTempDXF & PrimeHelper.ConvertRadiansToDegrees(EndAngle).ToString(Globalization.CultureInfo.InvariantCulture)
      sTempDXF = sTempDXF & vbCrLf
    End If
    Return sTempDXF
  End Function
#End Region

#Region "Manipulative Methods"
  Public Sub SetStartPoint(ByVal sourcePoint As PointD)
    ' Moves the start to sourcePoint while keeping the end point and the direction. A radius
    ' smaller than half the new chord (within 0.001) is raised to half the chord, which keeps the
    ' fit's Acos defined and yields a semicircle; for example, radius 2.5 with a chord of 6
    ' becomes 3.
    Dim dTempRadius As Double = Radius
    Dim dHalfDistance As Double = sourcePoint.DistanceTo(EndPoint) / 2
    If dTempRadius < dHalfDistance + 0.001 Then
      dTempRadius = dHalfDistance
    End If
    ' Clockwise arcs are fitted from end to start, which the fit makes counterclockwise, and then
    ' reversed back through Copy. EndPoint is read as an argument before the fit changes anything.
    If SweepAngle > 0 Then
      CalculateFromStartPointEndPointRadius(sourcePoint, EndPoint, dTempRadius)
    Else
      CalculateFromStartPointEndPointRadius(EndPoint, sourcePoint, dTempRadius)
      Copy(GenerateReverseLine)
    End If
  End Sub

  Public Sub SetEndPoint(ByVal sourcePoint As PointD)
    ' Counterpart of SetStartPoint for the end: the start point stays fixed and the arc is
    ' refitted through the new end point, with the same radius floor and the same reversal for
    ' clockwise arcs.
    Dim dTempRadius As Double = Radius
    Dim dHalfDistance As Double = sourcePoint.DistanceTo(StartPoint) / 2
    If dTempRadius < dHalfDistance + 0.001 Then
      dTempRadius = dHalfDistance
    End If
    If SweepAngle > 0 Then
      CalculateFromStartPointEndPointRadius(StartPoint, sourcePoint, dTempRadius)
    Else
      CalculateFromStartPointEndPointRadius(sourcePoint, StartPoint, dTempRadius)
      Copy(GenerateReverseLine)
    End If
  End Sub
#End Region

#Region "ICloneablePK Implementation"
  Public Function Copy(ByVal sourceComponent As IComponent) As Boolean Implements IComponent.Copy
    ' ID and location are copied from any IComponent. Geometry, color, the selection flag and the
    ' default line settings are copied only when the source reports the Radius type, which is also
    ' the only case that returns True.
    Dim bSuccess As Boolean = False
    ID = sourceComponent.ID
    ComponentLocation = sourceComponent.ComponentLocation
    If sourceComponent.ComponentType = ComponentTypes.Radius Then
      Dim tempRadius As RadiusComponent = DirectCast(sourceComponent, RadiusComponent)
      DefaultPrimeLineWidth = tempRadius.DefaultPrimeLineWidth
      DefaultPrimeLineStyle = tempRadius.DefaultPrimeLineStyle
      CenterPoint = tempRadius.CenterPoint
      Radius = tempRadius.Radius
      StartAngle = tempRadius.StartAngle
      EndAngle = tempRadius.EndAngle
      Color = tempRadius.Color
      KeepColorWhenSelected = tempRadius.KeepColorWhenSelected

      bSuccess = True
    End If
    Return bSuccess
  End Function

  Public Function CloneComponent() As IComponent Implements IComponent.CloneComponent
    ' Goes through the RadiusComponent copy constructor, so the clone keeps ID and color as well
    ' as geometry.
    Return New RadiusComponent(Me)
  End Function

#End Region

#Region "Sill and Head Endpoint Updating Method"
  Public Function UpdateStartPoint(ByVal newPoint As PointD) As Boolean Implements IComponent.UpdateStartPoint
    ' Keeps the center, radius and end point, and moves the start to the direction of newPoint;
    ' the point need not lie on the circle. The full-turn offset is chosen to preserve the sweep's
    ' sign. For example, with a positive sweep, end 1.0 and new direction 5.0, the start becomes
    ' about -1.28 and the sweep about 2.28. A zero sweep keeps EndAngle minus the new start no
    ' greater than π.
    If MathHelpers.PointsAreEqual(newPoint, StartPoint) Then
      'Then no adjustment is necessary.
      Return True
    Else
      Dim dStartAngle As Double
      Dim dStartSweepAngle = SweepAngle
      dStartAngle = VectorComponent.GetAbsoluteDirection(CenterPoint, newPoint)
      ' Normalizing first moves both angles so EndAngle lies in 0 to 2π, the range the wrap
      ' decisions below compare against.
      MakeEndAngleAbsolute()
      If dStartSweepAngle = 0 Then
        If (EndAngle - dStartAngle) > Math.PI Then
          dStartAngle += 2 * Math.PI
        End If
      ElseIf dStartSweepAngle > 0 Then
        If EndAngle < dStartAngle Then
          dStartAngle -= 2 * Math.PI
        End If
      Else
        If EndAngle > dStartAngle Then
          dStartAngle += 2 * Math.PI
        End If
      End If
      StartAngle = dStartAngle
      Return True
    End If
  End Function

  Public Function UpdateEndPoint(ByVal newPoint As PointD) As Boolean Implements IComponent.UpdateEndPoint
    ' Counterpart for the end point. The start angle is normalized and the new end direction is
    ' offset by a full turn to keep the sweep sign. A zero sweep keeps the new end no more than π
    ' above the start.
    If MathHelpers.PointsAreEqual(newPoint, EndPoint) Then
      'Then no adjustment is necessary.
      Return True
    Else
      Dim dEndAngle As Double
      Dim dStartSweepAngle = SweepAngle
      dEndAngle = VectorComponent.GetAbsoluteDirection(CenterPoint, newPoint)
      MakeStartAngleAbsolute()
      If dStartSweepAngle = 0 Then
        If (dEndAngle - StartAngle) > Math.PI Then
          dEndAngle -= 2 * Math.PI
        End If
      ElseIf dStartSweepAngle > 0 Then
        If dEndAngle < StartAngle Then
          dEndAngle += 2 * Math.PI
        End If
      Else
        If dEndAngle > StartAngle Then
          dEndAngle -= 2 * Math.PI
        End If
      End If
      EndAngle = dEndAngle
      Return True
    End If
  End Function

  Private Sub MakeEndAngleAbsolute()
    ' Shifts both angles by whole turns until EndAngle lies in 0 to 2π, which leaves the sweep
    ' unchanged. An invalid end direction is replaced by 0 without touching the start. At the
    ' boundary, for example, start -1 with end 0 becomes start 2π - 1 with end 2π.
    If VectorComponent.IsInvalidDirection(EndAngle) Then
      EndAngle = 0
    Else
      Dim dPi2 = 2 * Math.PI
      While EndAngle < 0
        StartAngle += dPi2
        EndAngle += dPi2
      End While
      While EndAngle > dPi2
        StartAngle -= dPi2
        EndAngle -= dPi2
      End While
      'Fix quadrant appropriateness for boundary values.
      If EndAngle = 0 AndAlso SweepAngle > 0 Then
        'Then the angle measure should be 2Pi when sweep angle is positive.
        StartAngle += dPi2
        EndAngle += dPi2
      ElseIf EndAngle = dPi2 AndAlso SweepAngle <= 0 Then
        'Then the angle measure should be 0 when sweep angle is negative.
        StartAngle -= dPi2
        EndAngle -= dPi2
      End If
    End If
  End Sub

  Private Sub MakeStartAngleAbsolute()
    ' The same normalization applied to StartAngle, with the boundary rule reversed: a start of 0
    ' with a negative sweep becomes 2π, and a start of 2π with a non-negative sweep becomes 0.
    If VectorComponent.IsInvalidDirection(StartAngle) Then
      StartAngle = 0
    Else
      Dim dPi2 = 2 * Math.PI
      While StartAngle < 0
        StartAngle += dPi2
        EndAngle += dPi2
      End While
      While StartAngle > dPi2
        StartAngle -= dPi2
        EndAngle -= dPi2
      End While
      'Fix quadrant appropriateness for boundary values.
      If StartAngle = 0 AndAlso SweepAngle < 0 Then
        'Then the angle measure should be 2Pi when sweep angle is negative.
        StartAngle += dPi2
        EndAngle += dPi2
      ElseIf StartAngle = dPi2 AndAlso SweepAngle >= 0 Then
        'Then the angle measure should be 0 when sweep angle is positive.
        StartAngle -= dPi2
        EndAngle -= dPi2
      End If
    End If
  End Sub
#End Region

#Region "IComponent Implementation Methods"
  ' Checks whether the line touches the arc at a single point.
  Public Function IsLineTangent(ByVal sourceLine As LineComponent) As Boolean
    Dim dA, dB, dC, dD, dRadius As Double
    Dim dPx, dPy, dCx, dCy As Double
    Dim dXIntersect, dYIntersect As Double
    dPx = sourceLine.StartPoint.X
    dPy = sourceLine.StartPoint.Y
    dCx = sourceLine.EndPoint.X
    dCy = sourceLine.EndPoint.Y
    dXIntersect = CenterPoint.X
    dYIntersect = CenterPoint.Y
    dRadius = Radius
    ' Same quadratic as the line case of GetIntersectionPoints. A discriminant within 0.001 of
    ' zero counts as tangent at once.
    dA = ((dCx - dPx) ^ 2) + ((dCy - dPy) ^ 2)
    dB = 2 * (((dCx - dPx) * (dPx - dXIntersect)) + ((dCy - dPy) * (dPy - dYIntersect)))
    dC = (dXIntersect ^ 2) + (dYIntersect ^ 2) + (dPx ^ 2) + (dPy ^ 2) - (2 * ((dXIntersect * dPx) + (dYIntersect * dPy))) - (dRadius ^ 2)
    dD = (dB * dB) - (4 * dA * dC)
    If Math.Abs(dD) < 0.001 Then
      Return True
    Else
      ' Otherwise both roots are tried; a negative discriminant makes Math.Sqrt return NaN, so
      ' both candidate points are NaN. The line also counts as tangent when both roots lie on the
      ' arc and the line and their sweep distances from the start differ by less than 0.001.
      Dim dU As Double
      Dim pointOfIntersection As PointD
      Dim intersectionPoints = New List(Of PointD)
      pointOfIntersection = PointD.Empty
      dU = ((-dB) + Math.Sqrt((dB ^ 2) - (4 * dA * dC))) / (2 * dA)
      pointOfIntersection = New PointD(dPx + (dU * (dCx - dPx)),
                                       dPy + (dU * (dCy - dPy)))
      If IsPointOnLine(pointOfIntersection) AndAlso
         sourceLine.IsPointOnLine(pointOfIntersection) Then intersectionPoints.Add(pointOfIntersection)
      dU = ((-dB) - Math.Sqrt((dB ^ 2) - (4 * dA * dC))) / (2 * dA)
      pointOfIntersection = New PointD(dPx + (dU * (dCx - dPx)),
                                       dPy + (dU * (dCy - dPy)))
      If IsPointOnLine(pointOfIntersection) AndAlso
         sourceLine.IsPointOnLine(pointOfIntersection) Then intersectionPoints.Add(pointOfIntersection)
      If intersectionPoints.Count = 2 Then
        If Math.Abs(DrawingHelpers.GetSweepDistanceFromStart(Me, intersectionPoints(0)) -
                    DrawingHelpers.GetSweepDistanceFromStart(Me, intersectionPoints(1))) < 0.001 Then
          'Then the intersection points are within 0.001 of each other.
          Return True
        End If
      End If
    End If
    Return False
  End Function

  'Returns true if the component matches the calling compare component, else returns false. Does NOT check IDs.
  Public Function ComponentsMatch(ByVal compareComponent As IComponent) As Boolean Implements IComponent.ComponentsMatch
    Dim rReturn As Boolean = False

    Return rReturn
  End Function

#End Region

#Region "IAdp Implementation"
  Public Overrides Function GetSerialization(ByVal forStandard As Boolean, ByVal forHashCode As Boolean) As String

    ' Writes a RadiusComponent element with one child per value, each in a Value attribute: the
    ' center through DrawingHelpers.PointDToString, the radius and both angles in radians, the
    ' location as its integer, and the color as packed ARGB. ID, KeepColorWhenSelected and the
    ' default line settings are not written. The node overload of LoadSerialization reads the same
    ' names back.
    Dim stringBuf As StringBuilder = New StringBuilder
    ' XmlSettingHelper supplies the writer settings. The writer is flushed and closed before the
    ' buffer is read, so the returned text is complete.
    Dim writer As XmlWriter = XmlWriter.Create(stringBuf, XmlSettingHelper.GetSettings)

    'All of the names and numbers here are ->just<- arbitrary.
    writer.WriteStartElement("RadiusComponent")
    'Tag° ----------CenterPoint
    'Data° --------CenterPoint

    writer.WriteStartElement("CenterPoint", Nothing)
    writer.WriteAttributeString("Value", DrawingHelpers.PointDToString(oCenterPoint, Globalization.CultureInfo.InvariantCulture))
    writer.WriteEndElement()
    'Tag° ----------Radius
    'Data° --------Radius

    writer.WriteStartElement("Radius", Nothing)
    writer.WriteAttributeString("Value", dRadius.ToString(Globalization.CultureInfo.InvariantCulture))
    writer.WriteEndElement()
    'Tag° ----------StartAngle
    'Data° --------StartAngle

    writer.WriteStartElement("StartAngle", Nothing)
    writer.WriteAttributeString("Value", dStartAngle.ToString(Globalization.CultureInfo.InvariantCulture))
    writer.WriteEndElement()
    'Tag° ----------EndAngle
    'Data° --------EndAngle

    writer.WriteStartElement("EndAngle", Nothing)
    writer.WriteAttributeString("Value", dEndAngle.ToString(Globalization.CultureInfo.InvariantCulture))
    writer.WriteEndElement()
    'Tag° ----------ComponentLocation
    'Data° --------enumComponentLocation

    writer.WriteStartElement("ComponentLocation", Nothing)
    writer.WriteAttributeString("Value", CInt(oComponentLocation).ToString)
    writer.WriteEndElement()
    'Tag° ----------Color
    'Data° --------Color

    writer.WriteStartElement("Color", Nothing)
    writer.WriteAttributeString("Value", oColor.ToArgb.ToString)
    writer.WriteEndElement()
    '-------------------------------------------------------------------------------
    writer.WriteEndElement()
    writer.Flush()
    writer.Close()
    Return stringBuf.ToString
  End Function

  Public Overrides Function LoadSerialization(ByVal adpSerialization As String, _
                                              ByVal checkPKUpdate As Boolean) As String
    ' Parses the text into an XmlDocument and hands its root element to the node overload.
    ' Malformed XML throws from LoadXml.
    Dim xdXmldocument As New Xml.XmlDocument
    xdXmldocument.LoadXml(adpSerialization)
    Return Me.LoadSerialization(xdXmldocument.DocumentElement, checkPKUpdate)

  End Function

  Public Overrides Function LoadSerialization(ByVal adpNode As System.Xml.XmlNode, _
                                              ByVal checkPKUpdate As Boolean) As String
    Dim sTempErrorMessage As String = ""
    ' Only a root named RadiusComponent is read. Children are matched by name, unknown ones are
    ' ignored, and values go straight into the fields, bypassing the FixAproximationError setters.
    ' Values absent from the XML keep their current ones. The returned message is never filled in
    ' by this method.
    If adpNode.Name = "RadiusComponent" Then

      For Each xChildNode As System.Xml.XmlNode In adpNode.ChildNodes
        Dim sTempValueAttribute As String = ""
        If Not IsNothing(xChildNode.Attributes("Value")) Then
          sTempValueAttribute = xChildNode.Attributes.Item("Value").Value
        End If

        Select Case xChildNode.Name
          'Data
          Case "CenterPoint"
            'Data° --------CenterPoint
            oCenterPoint = DrawingHelpers.ParsePointD(sTempValueAttribute, Globalization.CultureInfo.InvariantCulture)

          Case "Radius"
            'Data° --------Radius
            dRadius = Double.Parse(sTempValueAttribute, Globalization.CultureInfo.InvariantCulture)

          Case "StartAngle"
            'Data° --------StartAngle
            dStartAngle = Double.Parse(sTempValueAttribute, Globalization.CultureInfo.InvariantCulture)

          Case "EndAngle"
            'Data° --------EndAngle
            dEndAngle = Double.Parse(sTempValueAttribute, Globalization.CultureInfo.InvariantCulture)

          Case "ComponentLocation"
            'Data° --------enumComponentLocation
            oComponentLocation = CType(CInt(sTempValueAttribute), ComponentLocations)

          Case "Color"
            'Data° --------Color
            oColor = System.Drawing.Color.FromArgb(CInt(sTempValueAttribute))

        End Select
      Next
    End If
    Return sTempErrorMessage
  End Function
#End Region

End Class
