' Abstract base for an edge between two integer points that keeps its own copy of a scale factor
' and point tolerances. Subclasses supply drawing conversions, the point path, the point-on-edge
' test and intersections against a LineEdge or an ArcEdge. The public GetIntersections picks one
' of those protected overloads by the other edge's runtime type. GetIntersectionsOnEdge then keeps
' only the points that lie on both edges within tolerance. EqualWithinTolerance compares the two
' point paths with a comparer built lazily from this edge.
Imports WeltaRia.PKLibrary.ClipperLib
Imports DorroTo.RenderControl



Namespace PkGeometry

Public MustInherit Class AEdge
    Implements IToIntPoints, IClipperScale

    ''' <summary>
    ''' Not ReadOnly because Reverse swaps the two points in place, so a subclass that caches values
    ''' derived from them, as LineEdge does, must clear that cache when reversed.
    ''' </summary>
    Protected _startPoint As IntPoint
    Protected _endPoint As IntPoint
    ''' <summary>
    ''' Set once in the constructor; every tolerance property reads from it.
    ''' </summary>
    Private ReadOnly _scaleData As ClipperScaleData
    ''' <summary>
    ''' Created on the first EqualWithinTolerance call and reused after that, so comparisons always
    ''' use this edge's tolerance, not the other edge's.
    ''' </summary>
    Private _toleranceEquality As IntPointEqualityComparer = Nothing
    Public MustOverride Function ToPrime() As primes.ADrawItems
    Public MustOverride Function ToAdpComponent() As IComponent
    Public MustOverride Function PolyPath() As System.Collections.Generic.IEnumerable(Of IntPoint) Implements IToIntPoints.PolyPath

    ''' <summary>
    ''' Tests if a point lies on the edge within the tolerance.
    ''' </summary>
    Public MustOverride Function PointOnEdge(ByVal testPoint As IntPoint) As Boolean

    Protected MustOverride Overloads Function [GetIntersections](ByVal line As LineEdge) _
        As system.Collections.Generic.IEnumerable(Of IntPoint)

    Protected MustOverride Overloads Function [GetIntersections](ByVal arc As ArcEdge) _
        As System.Collections.Generic.IEnumerable(Of IntPoint)

    ''' <summary>An edge and the scale its points are in (the edges' own constructors pass it).</summary>
    Protected Sub New(ByVal startPoint As IntPoint, ByVal endPoint As IntPoint, ByVal scaleData As IClipperScale)
        Me.New(startPoint, endPoint)
        ' Builds a new ClipperScaleData from the passed values instead of keeping the passed
        ' object.
        _scaleData = New ClipperScaleData(scaleData.ScaleFactor, scaleData.PointTolerance)
    End Sub

    ''' <summary>
    ''' Sets only the points and leaves _scaleData unset, so it is reached only by chaining from the
    ''' protected constructor.
    ''' </summary>
    Private Sub New(ByVal startPoint As IntPoint, ByVal endPoint As IntPoint)
        _startPoint = startPoint
        _endPoint = endPoint
    End Sub


#Region "   Properties"

    Public ReadOnly Property StartPoint() As IntPoint Implements IToIntPoints.StartPoint
        Get
            Return _startPoint
        End Get
    End Property

    Public ReadOnly Property EndPoint() As IntPoint Implements IToIntPoints.EndPoint
        Get
            Return _endPoint
        End Get
    End Property

    Public ReadOnly Property ScaleFactor() As UInt32 Implements IClipperScale.ScaleFactor
        Get
            Return _scaleData.ScaleFactor
        End Get
    End Property

    Public ReadOnly Property PointTolerance() As Double Implements IClipperScale.PointTolerance
        Get
            Return _scaleData.PointTolerance
        End Get
    End Property

    Public ReadOnly Property PointToleranceSquared() As Double Implements IClipperScale.PointToleranceSquared
        Get
            Return _scaleData.PointToleranceSquared
        End Get
    End Property

    Public ReadOnly Property AxisTolerance() As Double Implements IClipperScale.AxisTolerance
        Get
            Return _scaleData.AxisTolerance
        End Get
    End Property

    ''' <summary>
    ''' The True flag makes any use a compile error; the getter throws if it is still reached.
    ''' </summary>
    <Obsolete("Replaced by PointTolerance.", True)> _
    Public ReadOnly Property ToleranceDistance() As Double
        Get
            Throw New NotImplementedException()
        End Get
    End Property


#End Region

    ''' <summary>
    ''' Returns all of the intersection points between the two edges.
    ''' </summary>
    Public Overloads Function [GetIntersections](ByVal otherEdge As AEdge) _
        As System.Collections.Generic.IEnumerable(Of IntPoint)

        ' A LineEdge is tried first, then an ArcEdge, and a subclass of either matches its base
        ' type.
        Dim thatLine As LineEdge = TryCast(otherEdge, LineEdge)

        If thatLine IsNot Nothing Then Return GetIntersections(thatLine)

        Dim thatArc As ArcEdge = TryCast(otherEdge, ArcEdge)

        If thatArc IsNot Nothing Then Return GetIntersections(thatArc)

        ' Any other edge type is rejected here.
        Throw ParadigmClipperError.EdgeOperationNotSupported.Exception("GetIntersections", otherEdge.GetType().Name)
    End Function
    ''' <summary>
    ''' Returns all of the intersection points between the two edges, given that
    ''' the points lie on both edges.
    ''' </summary>
    Public Function [GetIntersectionsOnEdge](ByVal otherEdge As AEdge) _
        As System.Collections.Generic.IEnumerable(Of IntPoint)

        ' The raw results may lie off the segments, because LineEdge intersects the infinite
        ' lines. For example, (0,0)-(10,0) against (20,-5)-(20,5) yields (20,0), and
        ' Me.PointOnEdge then drops it. The filter runs only when the result is enumerated.
        Return Me.GetIntersections(otherEdge). _
                              Where(Function(ByVal i As IntPoint) _
                                        otherEdge.PointOnEdge(i) AndAlso _
                                        Me.PointOnEdge(i))
    End Function

    Protected Friend Overridable Sub Reverse()
        [Extensions].SwapWith(_startPoint, _endPoint)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Public Overrides Function ToString() As String
        Return String.Format("{0} -> {1}", StartPoint, EndPoint)
    End Function

    Public Overloads Function EqualWithinTolerance(ByVal other As AEdge) As Boolean
        If other Is Nothing Then Return False
        If ReferenceEquals(Me, other) Then Return True
        ' Coordinates at different scale factors are not comparable, so such edges are never
        ' equal.
        If ScaleFactor <> other.ScaleFactor Then Return False
        If Me.GetType() IsNot other.GetType() Then Return False

        If _toleranceEquality Is Nothing Then
            _toleranceEquality = New IntPointEqualityComparer(Me)
        End If

        ' Compares the PolyPath sequences point by point; for a LineEdge that sequence is only its
        ' end point.
        Return Me.PolyPath.SequenceEqual(other.PolyPath, _toleranceEquality)
    End Function

End Class

End Namespace
