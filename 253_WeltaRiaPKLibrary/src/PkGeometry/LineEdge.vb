Imports WeltaRia.PKLibrary.ClipperLib
Imports DorroTo.RenderControl

Namespace PkGeometry

''' <summary>
''' Straight edge. Dx, Dy, the unit vectors and the length are cached on first use and cleared on
''' Reverse.
''' </summary>
Public Class LineEdge
    Inherits AEdge

    ''' <summary>
    ''' Difference along the X-Axis between the start and end points.
    ''' </summary>
    Private _dx As Long?

    ''' <summary>
    ''' Difference along the Y-Axis between the start and end points.
    ''' </summary>
    Private _dy As Long?

    Private _unitNorm As PointD?
    Private _unitVector As PointD?
    Private _length As Double?

    Protected Friend Sub New(ByVal startPoint As ClipperLib.IntPoint, ByVal endPoint As ClipperLib.IntPoint, ByVal scaleData As IClipperScale)
        MyBase.New(startPoint, endPoint, scaleData)
    End Sub

    Protected Friend Sub New(ByVal line As LineEdge)
        Me.New(line.StartPoint, line.EndPoint, line)
    End Sub

    Public Overrides Function ToPrime() As primes.ADrawItems
        Dim p1 As Drawing.PointF = StartPoint.ToPointF(ScaleFactor)
        Dim p2 As Drawing.PointF = EndPoint.ToPointF(ScaleFactor)
        Return New primes.DrawLine(p1.X, p1.Y, p2.X, p2.Y, 0, Constants.DefaultLineColor, 0)
    End Function

    Public Overrides Function ToAdpComponent() As IComponent
        Return New LineComponent(StartPoint.ToPointD(ScaleFactor), _
                                 EndPoint.ToPointD(ScaleFactor), False)
    End Function

    ''' <summary>
    ''' Creates the actual edge path: only returns the end point.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Public Overrides Iterator Function PolyPath() As System.Collections.Generic.IEnumerable(Of Global.WeltaRia.PKLibrary.ClipperLib.IntPoint)
        Yield Me.EndPoint
    End Function

    Protected Friend Overrides Sub Reverse()
        MyBase.Reverse()
        ' Reversing negates Dx and Dy and flips the normal, so every cached value would be stale.
        ClearCalculations()
    End Sub

#Region " Intersections and Related Functions "
    Public Overrides Function PointOnEdge(ByVal testPoint As ClipperLib.IntPoint) As Boolean

        'Test for the most common cases: either on the end points.
        If StartPoint.CloseTo(testPoint, PointTolerance) Then Return True
        ' Endpoint hits are accepted by distance alone, before the range test, so a point just
        ' past an end but within PointTolerance counts as on the edge.
        If EndPoint.CloseTo(testPoint, PointTolerance) Then Return True

        'Allowance is required for deviations in a certain direction for X-Axis and
        ' Y-Axis. Must not allow more than the largest vector distance below a given and
        ' maxs is set to that axis.

        'The extra allowance comes from the fact that vector distance works in
        ' all directions along a circle: the point can have a distance do dx AND dy
        ' in the cap of that circle. That is: You can be from 0 Axis Distance to 
        ' Vector Distance in the x or y axis.
        Dim axisTol As Int64 = CLng(Fix(Me.AxisTolerance))
        Dim axisBeyond As Boolean

        ' The range is tested on the dominant axis only. For example, Dx = 100 and Dy = -5 tests
        ' X, so a near-horizontal edge is not judged by its tiny Y span.
        If Math.Abs(Me.Dx) >= Math.Abs(Me.Dy) Then
            If Me.Dx > 0 Then
                ' Accepts X from StartPoint.X - axisTol to EndPoint.X + axisTol. For example,
                ' start 0, end 100 and axisTol 3 accept X from -3 to 103.
                axisBeyond = StartPoint.X <= testPoint.X + axisTol AndAlso _
                             testPoint.X - axisTol <= EndPoint.X
            Else
                ' Dx is negative here, so EndPoint gives the lower bound and StartPoint the upper.
                axisBeyond = EndPoint.X <= testPoint.X + axisTol AndAlso _
                             testPoint.X - axisTol <= StartPoint.X
            End If
        Else
            If Me.Dy > 0 Then
                axisBeyond = StartPoint.Y <= testPoint.Y + axisTol AndAlso _
                             testPoint.Y - axisTol <= EndPoint.Y
            Else
                axisBeyond = EndPoint.Y <= testPoint.Y + axisTol AndAlso _
                             testPoint.Y - axisTol <= StartPoint.Y
            End If
        End If

        If axisBeyond = False Then Return False

        ' The range test only bounds the point along the edge. The collinearity test with the
        ' squared tolerance bounds its offset across the line.
        Return Clipper.SlopesNearCollinear(StartPoint, EndPoint, testPoint, Me.PointToleranceSquared)
    End Function

    Protected Overrides Function [GetIntersections](ByVal line As LineEdge) As System.Collections.Generic.IEnumerable(Of Global.WeltaRia.PKLibrary.ClipperLib.IntPoint)
        Return Me.GetIntersections(Me.StartPoint, Me.EndPoint, line.StartPoint, line.EndPoint)
    End Function
    Protected Overrides Function [GetIntersections](ByVal arc As ArcEdge) As System.Collections.Generic.IEnumerable(Of Global.WeltaRia.PKLibrary.ClipperLib.IntPoint)
        ' Line and arc intersection is computed by the arc's overload.
        Return arc.GetIntersections(Me)
    End Function


#End Region

#Region " Edge Characteristic Data "

    ''' <summary>
    ''' Difference along the X-Axis between the start and end points.
    ''' </summary>
    Public ReadOnly Property Dx() As Long
        Get
            If _dx.HasValue = False Then
                _dx = Me.EndPoint.X - Me.StartPoint.X
            End If
            Return _dx.Value
        End Get
    End Property

    ''' <summary>
    ''' Difference along the Y-Axis between the start and end points.
    ''' </summary>
    Public ReadOnly Property Dy() As Long
        Get
            If _dy.HasValue = False Then
                _dy = Me.EndPoint.Y - Me.StartPoint.Y
            End If
            Return _dy.Value
        End Get
    End Property

    ''' <summary>
    ''' The edge vector normalized to length 1, rotated clockwise 90°.
    ''' (v2,-v1)
    ''' </summary>
    Public ReadOnly Property UnitNormal() As PointD
        Get
            If _unitNorm.HasValue = False Then
                ' A degenerate edge with equal endpoints gets a zero vector instead of dividing by
                ' zero.
                If Me.Dx = 0 AndAlso Me.Dy = 0 Then
                    _unitNorm = New PointD()
                Else
                    Dim invLength As Double = (1 / Math.Sqrt(CDbl(Me.Dx * Me.Dx + Me.Dy * Me.Dy)))
                    ' For example, Dx = 3 and Dy = 4 give length 5 and normal (0.8, -0.6).
                    _unitNorm = New PointD(Me.Dy * invLength, -Me.Dx * invLength)
                End If
            End If
            Return _unitNorm.Value
        End Get
    End Property

    ''' <summary>
    ''' The edge vector normalized to length 1.
    ''' (v1,v2)
    ''' </summary>
    Public ReadOnly Property UnitVector() As PointD
        Get
            If _unitVector.HasValue = False Then
                If Me.Dx = 0 AndAlso Me.Dy = 0 Then
                    _unitVector = New PointD()
                Else
                    Dim invLength As Double = (1 / Math.Sqrt(CDbl(Me.Dx * Me.Dx + Me.Dy * Me.Dy)))
                    ' For example, Dx = 3 and Dy = 4 give (0.6, 0.8).
                    _unitVector = New PointD(Me.Dx * invLength, Me.Dy * invLength)
                End If
            End If
            Return _unitVector.Value
        End Get
    End Property

    Friend ReadOnly Property Vector() As IntPoint
        Get
            Return New IntPoint(Me.Dx, Me.Dy)
        End Get
    End Property

    ''' <summary>
    ''' Returns the CW normal vector: (v2,-v1)
    ''' </summary>
    Friend ReadOnly Property NormalVector() As IntPoint
        Get
            ' Integer normal, not normalized, with the same length as the edge. For example,
            ' vector (3, 4) gives (4, -3).
            Return New IntPoint(Me.Dy, 0 - Me.Dx)
        End Get
    End Property

    Friend ReadOnly Property Length() As Double
        Get
            If _length Is Nothing Then
                _length = Me.StartPoint.DistanceTo(Me.EndPoint)
            End If
            Return _length.Value
        End Get
    End Property

    Private Sub ClearCalculations()
        _dy = Nothing
        _dx = Nothing
        _unitNorm = Nothing
        _unitVector = Nothing
        _length = Nothing
    End Sub

#End Region

    Public Function ParallelTo(ByVal testLine As LineEdge) As Boolean
        ' A zero cross product means parallel, which includes opposite directions and zero-length
        ' edges.
        Return (IntPoint.SignOfCross(Me.Dx, Me.Dy, testLine.Dx, testLine.Dy) = 0)
    End Function

    Public Overloads Function [GetIntersections](ByVal startP As IntPoint, ByVal endP As IntPoint) As System.Collections.Generic.IEnumerable(Of Global.WeltaRia.PKLibrary.ClipperLib.IntPoint)
        Return GetIntersections(Me.StartPoint, Me.EndPoint, startP, endP)
    End Function

    ''' <summary>
    ''' Intersects the two infinite lines through the given points, not the segments, so the point
    ''' may lie outside both. GetIntersectionsOnEdge filters for points on the edges.
    ''' </summary>
    Public Overloads Shared Function [GetIntersections](ByVal line0Start As IntPoint, ByVal line0End As IntPoint, _
                                              ByVal line1Start As IntPoint, ByVal line1End As IntPoint) As System.Collections.Generic.IEnumerable(Of Global.WeltaRia.PKLibrary.ClipperLib.IntPoint)

        ' Each line is held as a*x + b*y + v = 0, with a = dy and b = -dx.
        Dim p0a As Long = line0End.Y - line0Start.Y
        Dim p0b As Long = line0Start.X - line0End.X
        Dim p0v As Long = line0End.X * line0Start.Y - line0Start.X * line0End.Y

        Dim p1a As Long = line1End.Y - line1Start.Y
        Dim p1b As Long = line1Start.X - line1End.X
        Dim p1v As Long = line1End.X * line1Start.Y - line1Start.X * line1End.Y

        ' A zero determinant means parallel or collinear lines. Both return no point, even when
        ' collinear segments overlap.
        Dim d As Long = p0a * p1b - p1a * p0b
        If d = 0 Then Return New IntPoint() {} 'Parallel to each other.

        Dim nX, nY As Double
        ' Cramer's rule. For lines (0,0)-(10,10) and (0,10)-(10,0): d = -200, nX = -1000 and nY =
        ' -1000, giving (5, 5).
        nX = CDbl(p0b) * p1v - CDbl(p1b) * p0v
        nY = CDbl(p1a) * p0v - CDbl(p0a) * p1v

        ' CLng rounds to the nearest integer with ties to even, snapping the crossing to a grid
        ' point.
        Dim result As New IntPoint(CLng(nX / d), CLng(nY / d))

        ' At most one point is ever returned.
        Return {result}
    End Function


End Class


End Namespace
