Imports System.Drawing
Imports System.Math

Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.CommonLibrary.GeneralMath
Imports ZALDETIA.CommonLibrary.VectorMath
Imports ZALDETIA.CommonLibrary.VectorMath.Quadrant
Imports WeltaRia.PKLibrary.ClipperLib

Namespace PkGeometry
  ''' <summary>
  ''' Implements an Arc Edge in the Polygon
  ''' </summary>
  Public Class ArcEdge
    Inherits AEdge


    ''' <summary>
    ''' The Arc's center point.
    ''' </summary>    
    Private _centerPoint As IntPoint

    ''' <summary>
    ''' An ordered collection of through points.
    ''' </summary>
    ''' <remarks>
    ''' Inserted in fastest to slowest order, so enumerating reveals the logical path of travel.
    ''' </remarks>
    Private _throughPoints As List(Of IntPoint)

    ''' <summary>
    ''' Indicates whether this Arc moves in a Clockwise direction along this path.
    ''' </summary>
    Private _isClockwise As Boolean

    ''' <summary>
    ''' The Arc's cached Radius.
    ''' </summary>
    Private _radius As Double?

    ''' <summary>
    ''' The Arc's cached start angle.
    ''' </summary>
    Private _startAngle As Angle?

    ''' <summary>
    ''' The Arc's cached end angle.
    ''' </summary>
    Private _endAngle As Angle?

    Private _sweep As Angle?

    ''' <summary>
    ''' Gets the Arc's center.
    ''' </summary>
    Public ReadOnly Property CenterPoint As IntPoint
      Get
        Return _centerPoint
      End Get
    End Property

    Public ReadOnly Property ThroughPoints As IReadOnlyList(Of IntPoint)
      Get
        Return _throughPoints
      End Get
    End Property

    Public ReadOnly Property IsClockwise As Boolean
      Get
        Return _isClockwise
      End Get
    End Property

    ''' <summary>
    ''' Gets the Radius of this Arc.
    ''' </summary>
    Public ReadOnly Property Radius As Double
      Get
        If _radius Is Nothing Then
          ' Measured to StartPoint only; EndPoint is taken to be at the same distance.
          _radius = CenterPoint.DistanceTo(StartPoint)
        End If
        Return _radius.Value
      End Get
    End Property

    ''' <summary>
    ''' Gets the Arc's actual start Angle.
    ''' </summary>
    Public ReadOnly Property StartAngle As Angle
      Get
        If _startAngle Is Nothing Then
          _startAngle = CenterPoint.DirectionTo(StartPoint)
        End If
        Return _startAngle.Value
      End Get
    End Property

    ''' <summary>
    ''' Gets the Arc's actual end Angle.
    ''' </summary>
    Public ReadOnly Property EndAngle As Angle
      Get
        If _endAngle Is Nothing Then
          _endAngle = CenterPoint.DirectionTo(EndPoint)
        End If
        Return _endAngle.Value
      End Get
    End Property

    ''' <summary>
    ''' Gets a value indicating whether the Arc represents a full circle.
    ''' </summary>
    Public ReadOnly Property IsFullCircle As Boolean
      Get
        Return StartPoint.CloseTo(EndPoint, PointTolerance)
      End Get
    End Property

    Public ReadOnly Property Sweep As Angle
      Get
        If _sweep Is Nothing Then
          If IsFullCircle Then
            ' Start and end coincide on a full circle, so the angle difference would be zero.
            _sweep = New Angle(2 * PI)
          ElseIf IsClockwise Then
            _sweep = New Angle((StartAngle - EndAngle).AbsoluteRadians)
          Else
            _sweep = New Angle((EndAngle - StartAngle).AbsoluteRadians)
          End If
        End If
        Return _sweep.Value
      End Get
    End Property
    ''' <summary>
    ''' Creates a new <see cref="ArcEdge"/> instance.
    ''' </summary>
    ''' <param name="centerPoint">The Arc's Center Point.</param>
    ''' <param name="startPoint">The Arc's Start Point.</param>
    ''' <param name="endPoint">The Arc's end point.</param>
    ''' <param name="clockwise">Indicates whether the Arc moves in a Clockwise direction from <see cref="StartPoint"/> to <see cref="EndPoint"/>.</param>
    ''' <summary>A copy of an arc for a clipping run (ParadigmClipper keeps the copies of its input arcs).</summary>
    Protected Friend Sub New(source As ArcEdge, surroundingEdges As IEnumerable(Of AEdge))
      Me.New(source.CenterPoint, source.StartPoint, source.EndPoint, source.IsClockwise, source)
    End Sub

    Protected Friend Sub New(centerPoint As IntPoint, startPoint As IntPoint, endPoint As IntPoint, clockwise As Boolean, scaleData As IClipperScale)
      MyBase.New(startPoint, endPoint, scaleData)
      _centerPoint = centerPoint
      _isClockwise = clockwise
      ' Must run after _centerPoint and _isClockwise are set, because it reads Radius, the angles
      ' and IsClockwise.
      _throughPoints = CalculateThroughPoints()
    End Sub

    ''' <summary>
    ''' Collects the compass-axis points the arc passes, in travel order, so an arc can be bounded
    ''' or drawn by more than its end points. Axes that fall in an end point's quadrant are skipped.
    ''' </summary>
    Private Function CalculateThroughPoints() As List(Of IntPoint)
      Dim _points As New List(Of IntPoint)(4)
      Dim _startAngle As Angle = Me.StartAngle
      Dim _endAngle As Angle = Me.EndAngle
      ' Converts the linear tolerance into an angle at this radius. For example, an AxisTolerance
      ' of 1 at radius 100 gives about 0.01 rad.
      Dim _tol As Double = Atan2(AxisTolerance, Radius)
      Dim _diff As Angle = _endAngle - _startAngle
      Dim _negDiff As Boolean = _diff.Radians < 0
      'Determine "good" endAngle
      If IsFullCircle Then
        If Extensions.EqualWithinTolerance(_diff.Radians, 0, _tol) Then
          If IsClockwise Then
            _endAngle = _startAngle - 2 * PI
          Else
            _endAngle = _startAngle + 2 * PI
          End If
        End If
      Else
        ' Shifts the end by one turn so that the sign of _diff matches the travel direction.
        If Not IsClockwise And _negDiff Then
          _endAngle += 2 * PI
        ElseIf IsClockwise And Not _negDiff Then
          _endAngle -= 2 * PI
        End If
      End If
      _diff = _endAngle - _startAngle
      Dim _startAngleQuad = _startAngle.GetQuadrant(_tol)
      Dim _endAngleQuad = _endAngle.GetQuadrant(_tol)
      Dim _arcEndPtQuads = _startAngleQuad Or _endAngleQuad
      Dim _sweepQuads As Quadrant = _startAngle.GetSweepQuadrants(_endAngle, _tol)
      Dim _axisQuad As Quadrant
      If _sweepQuads <> Quadrant.None Then
        If _sweepQuads.HasFlag(Quadrant.FullCircle) Then
          _sweepQuads = Quadrant.AllQudrants
        End If
        For Each _axisQuad In Angle.GetQuadrantsWithAxes(_startAngleQuad, IsClockwise)
          If _axisQuad = Quadrant.North AndAlso _sweepQuads.HasFlag(_axisQuad) AndAlso Not _arcEndPtQuads.HasFlag(Quadrant.North) Then
            _points.Add(CenterPoint.GetPoint(Radius, PI / 2))
          ElseIf _axisQuad = Quadrant.West AndAlso _sweepQuads.HasFlag(_axisQuad) AndAlso Not _arcEndPtQuads.HasFlag(Quadrant.West) Then
            _points.Add(CenterPoint.GetPoint(Radius, PI))
          ElseIf _axisQuad = Quadrant.South AndAlso _sweepQuads.HasFlag(_axisQuad) AndAlso Not _arcEndPtQuads.HasFlag(Quadrant.South) Then
            _points.Add(CenterPoint.GetPoint(Radius, 3 * PI / 2))
          ElseIf _axisQuad = Quadrant.East AndAlso _sweepQuads.HasFlag(_axisQuad) AndAlso Not _arcEndPtQuads.HasFlag(Quadrant.East) Then
            _points.Add(CenterPoint.GetPoint(Radius, 0))
          End If
        Next
      End If
      ' If no axis is crossed, the midpoint is used. For example, 0 to PI/3 gives PI/6. This means
      ' the list always holds at least one point.
      If _points.Count < 1 Then
        _diff /= 2
        _points.Add(CenterPoint.GetPoint(Radius, _startAngle.Radians + _diff.Radians))
      End If
      Return _points
    End Function

    ''' <summary>
    ''' Uses the numerically stable form: q takes the sign of b, so the roots q/a and c/q avoid
    ''' subtracting two nearly equal numbers. a must not be zero. When it returns True, x1 &lt;= x2.
    ''' </summary>
    Private Function SolveQuadratic(a As Double, b As Double, c As Double, ByRef x1 As Double, ByRef x2 As Double) As Boolean
      Dim _discriminant As Double = b * b - 4 * a * c
      If _discriminant < 0 Then Return False ' no real solutions
      If _discriminant = 0 Then ' one real solution
        x1 = -0.5 * b / a
        x2 = x1
      Else ' two real solutions
        Dim _q As Double
        If b > 0 Then
          _q = -0.5 * (b + Sqrt(_discriminant))
        Else
          _q = -0.5 * (b - Sqrt(_discriminant))
        End If
        x1 = _q / a
        x2 = c / _q
      End If
      If x1 > x2 Then
        x1.SwapWith(x2)
      End If
      Return True
    End Function

    ''' <summary>
    ''' Orders the pair so the span runs in the travel direction: sa &gt;= ea when clockwise, ea
    ''' &gt;= sa otherwise. A full circle spans exactly 2π. For example, counterclockwise from 350°
    ''' to 10° becomes 350° to 370°.
    ''' </summary>
    Private Sub GetPrimeAngles(ByRef sa As Angle, ByRef ea As Angle)
      If IsClockwise Then
        If IsFullCircle Then
          sa = ea + 2 * PI
        Else
          If sa < ea Then
            sa += (2 * PI)
          End If
        End If
      Else
        If IsFullCircle Then
          ea = sa + 2 * PI
        Else
          If ea < sa Then
            ea += (2 * PI)
          End If
        End If
      End If
    End Sub

    Public Overrides Function ToPrime() As DorroTo.RenderControl.Primes.ADrawItems
      'Esttablish the center of the arc
      Dim _c As PointF = CenterPoint.ToPointF(ScaleFactor)
      'Establish the arc's radius
      Dim _r = CSng(Radius / ScaleFactor)
      'Establish the prepared start and end angles.
      Dim _sa As Angle = StartAngle
      Dim _ea As Angle = EndAngle
      GetPrimeAngles(_sa, _ea)
      Return New DorroTo.RenderControl.Primes.DrawArc(CSng(_c.X), CSng(_c.Y), CSng(_r),
                                                          _sa.DegreesF, _ea.DegreesF, 0, Constants.DefaultLineColor, CShort(0))
    End Function

    Public Overrides Function ToAdpComponent() As IComponent
      Dim _sa As Angle = StartAngle
      Dim _ea As Angle = EndAngle
      GetPrimeAngles(_sa, _ea)
      Return New RadiusComponent(Radius / ScaleFactor, CenterPoint.ToPointD(ScaleFactor), _sa.Radians, _ea.Radians)
    End Function

    Public Overrides Iterator Function PolyPath() As IEnumerable(Of IntPoint)
      Return
    End Function

    Protected Friend Overrides Sub Reverse()
      MyBase.Reverse()
      _throughPoints.Reverse()
      ' The cached sweep stays valid, because the same arc is covered with both ends and the
      ' direction swapped.
      _startAngle.SwapWith(_endAngle)
      _isClockwise = Not _isClockwise
    End Sub

    Public Overrides Function ToString() As String
      Return String.Join(" ", MyBase.ToString, "Center:", CenterPoint, IIf(IsClockwise, "CW", "CCW"),
                          "Through:", String.Join(" -> ", ThroughPoints.Select(Function(x) x.ToString())))
    End Function

    Public Overrides Function PointOnEdge(testPoint As IntPoint) As Boolean
      'Return true in the event that the point being tested is equal to either StartPoint or EndPoint.
      If testPoint.CloseTo(StartPoint, Me) OrElse testPoint.CloseTo(EndPoint, Me) Then Return True
      'Next, make sure that the difference of <paramref name="testPoint"/> from <see cref="CenterPoint"/>
      'is equal to <see cref="Radius"/>. This means that the point lies on the circle.
      If Radius.EqualWithinTolerance(testPoint.DistanceTo(CenterPoint), AxisTolerance) Then
        'Need to take an extra step here to specifically test for a full circle (start point should equal end point)
        If StartPoint.CloseTo(EndPoint, Me) Then Return True
        ' The comparisons are strict, so end points are matched only by the earlier CloseTo test.
        Dim _vector As Angle = CenterPoint.DirectionTo(testPoint)
        If IsClockwise Then
          If StartAngle > EndAngle Then
            Return StartAngle > _vector AndAlso _vector > EndAngle
          Else
            ' Start < end while moving clockwise means the arc crosses the angle wrap, so either
            ' side qualifies.
            Return StartAngle > _vector OrElse _vector > EndAngle
          End If
        Else
          If StartAngle < EndAngle Then
            Return StartAngle < _vector AndAlso _vector < EndAngle
          Else
            Return StartAngle < _vector OrElse _vector < EndAngle
          End If
        End If
      Else
        Return False
      End If
    End Function

    ''' <summary>
    ''' Solves |S + t*u - C|^2 = r^2 for t along the line's unit vector u. Because u has unit
    ''' length, a = 1 and b = 2*(u·oc). The roots may fall before the start, past the end, or
    ''' outside the sweep.
    ''' </summary>
    Protected Overrides Function GetIntersections(line As LineEdge) As IEnumerable(Of IntPoint)
      If line Is Nothing Then
        Throw New ArgumentNullException("line")
      ElseIf line.Vector = New IntPoint Then
        Throw New InvalidOperationException("Line has zero length.")
      End If
      'Test for coplanarity

      Dim _oc = (line.StartPoint.ToPointD(1) - CenterPoint.ToPointD(1))
      Dim _ocdp = _oc.VectorDotProduct(_oc)
      Dim _halfDb = line.UnitVector.VectorDotProduct(_oc)
      'Test for a one-point intersection in the event that the line starts on a coplanar point of the arc.
      If _halfDb.EqualWithinTolerance(0.0, AxisTolerance) Then
        If PointOnEdge(line.StartPoint) Then Return {line.StartPoint}
      ElseIf _halfDb < 0.0 AndAlso _halfDb.EqualWithinTolerance(-line.Length, AxisTolerance) AndAlso PointOnEdge(line.EndPoint) Then
        Return {line.EndPoint}
      End If
      Dim _r2 = Radius ^ 2
      Dim a As Double = 1.0
      Dim b As Double = 2.0 * _halfDb
      Dim c As Double = _ocdp - _r2
      Dim t1 As Double
      Dim t2 As Double
      Dim pt As IntPoint
      Dim _points As New List(Of IntPoint)
      If SolveQuadratic(a, b, c, t1, t2) Then
        pt = New IntPoint(line.StartPoint.X + line.UnitVector.X * t1, line.StartPoint.Y + line.UnitVector.Y * t1)
        _points.Add(pt)
        ' Roots within 0.001 of each other are treated as one tangent point.
        If Not GeneralMath.EqualWithinTolerance(t1, t2, 0.001) Then
          pt = New IntPoint(line.StartPoint.X + line.UnitVector.X * t2, line.StartPoint.Y + line.UnitVector.Y * t2)
          _points.Add(pt)
        End If
      End If
      Return _points
    End Function

    ''' <summary>
    ''' Standard circle-circle intersection on the full circles. The resulting points are not
    ''' checked against either arc's sweep. Concentric centers, including identical circles, give no
    ''' points.
    ''' </summary>
    Protected Overrides Function GetIntersections(other As ArcEdge) As IEnumerable(Of IntPoint)
      If CenterPoint.CloseTo(other.CenterPoint, Me) Then
        Return {}
      End If
      Dim a, h As Double

      Dim d = (other.CenterPoint - CenterPoint).ToPointD(1)

      Dim c As Double = Sqrt(d.VectorDotProduct(d))

      Dim dif As Double = Abs(Radius - other.Radius)
      If (c.EqualWithinTolerance(Radius + other.Radius, PointToleranceSquared) OrElse
                c.EqualWithinTolerance(dif, PointToleranceSquared)) OrElse (Not (c > Radius + other.Radius Or c < dif)) Then

        ' a is the distance from this center, along the line of centers, to the common chord. For
        ' example, radii 5 and 5 with centers 6 apart give a = 3 and h = 4.
        a = ((Radius ^ 2) - (other.Radius ^ 2) + c ^ 2) / (2 * c)

        Dim p2 = d * a / c
        p2 += CenterPoint.ToPointD(1)

        ' Circles that touch externally or internally give one point.
        If c.EqualWithinTolerance(Radius + other.Radius, PointToleranceSquared) OrElse c.EqualWithinTolerance(dif, PointToleranceSquared) Then
          Return {p2.ToPointInt(1)}
        Else
          ' Abs keeps rounding from producing a tiny negative value under the root when the
          ' circles nearly touch.
          h = Sqrt(Abs(Radius ^ 2 - a ^ 2))
          d = d * h / c
          ' (d.Y, -d.X) is d turned a quarter turn, so the two points lie h either side of the
          ' line of centers.
          Return {New IntPoint(p2.X + d.Y, p2.Y - d.X),
                          New IntPoint(p2.X - d.Y, p2.Y + d.X)}
        End If
      End If
      Return {}
    End Function

  End Class
End Namespace
