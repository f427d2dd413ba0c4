Imports WeltaRia.PKLibrary.PkGeometry

#Region "IntPointEqualityComparer"
Namespace PkGeometry

    ''' <summary>
    ''' Points are equal when their distance is within the tolerance, which is not transitive. With
    ''' tolerance 1.415, (0,0) equals (1,1) and (1,1) equals (2,2), each at squared distance 2
    ''' against 2.002225, yet (0,0) and (2,2) differ at squared distance 8.
    ''' </summary>
    Public Class IntPointEqualityComparer
        ' A bit of a hack, incase we need to improve
        ' accuracy after the output polygons are returned.
        Inherits Collections.Generic.EqualityComparer(Of ClipperLib.IntPoint)

        'The Clipper scale (used to round all scaled input doubles
        Dim _toleranceSquared As Double

        Public Sub New(ByVal tolerance As Double)
            ParadigmClipperError.ValidateToleranceDelta(tolerance)
            ' Stored squared so Equals can compare squared distances without taking a square root.
            Me._toleranceSquared = tolerance ^ 2
        End Sub

        Public Sub New(ByVal clipperScalable As IClipperScale)
            ' Takes the already squared tolerance from the scale. No validation runs on this path.
            Me._toleranceSquared = clipperScalable.PointToleranceSquared
        End Sub

        Public Sub New()
            ' Call tolerance constructor with a default tolerance of 1.415.
            ' This value may change.
            Me.New(1.415)
        End Sub

        ''' <summary>
        ''' Returns a default exact IntPointEqualityComparer.
        ''' </summary>
        Public Shared ReadOnly Property Exact As IntPointEqualityComparer
            Get
                ' With tolerance 0, only identical coordinates compare equal.
                Return New IntPointEqualityComparer(0)
            End Get
        End Property
        ''' <summary>
        ''' The ^ operator works in Double, so squaring large coordinate differences does not
        ''' overflow integer arithmetic.
        ''' </summary>
        Public Overrides Function Equals(p1 As ClipperLib.IntPoint, p2 As ClipperLib.IntPoint) As Boolean
            ' Must be inside the scaled tolerance of the input double
            Return ((p2.X - p1.X) ^ 2) + ((p2.Y - p1.Y) ^ 2) <= Me._toleranceSquared
        End Function

        ''' <summary>
        ''' Always throws, so this comparer cannot back a Dictionary, a HashSet or LINQ set
        ''' operations such as Distinct.
        ''' </summary>
        Public Overrides Function GetHashCode(obj As ClipperLib.IntPoint) As Integer
            ' I have no idea where the point belongs in context of its fractional tolerance.
            ' If the points were nearby but outside of plus or minus one, 
            ' then we can be sure that they are not equal
            Throw New NotSupportedException("IntPoint hashing is not supported with the IntPointEqualityComparer.")
        End Function
    End Class

End Namespace
#End Region

#Region "ArcPointSortComparer"
Namespace PkGeometry

    ''' <summary>
    ''' Orders points on an arc by their sweep from the arc's start angle in the arc's drawing
    ''' direction. Sweeps are cached per point, so one instance serves a single arc.
    ''' </summary>
    Public Class ArcPointSortComparer
        Inherits Comparer(Of ClipperLib.IntPoint)
        Dim _arc As ArcEdge
        ''' <summary>
        ''' Keyed by IntPoint with default equality, not the tolerance comparer. It keeps every
        ''' distinct point compared for the lifetime of the comparer.
        ''' </summary>
        Dim _sweep As New Dictionary(Of ClipperLib.IntPoint, Double)

        ''' <summary>
        ''' Private, so every instance holds a non-null arc.
        ''' </summary>
        Private Sub New()
            ' No access to the empty constructor.
        End Sub

        Public Sub New(ByVal arc As ArcEdge)
            Me.New()
            If arc Is Nothing Then Throw New ArgumentNullException("arc")
            Me._arc = arc
        End Sub

        Public Overrides Function Compare(x As ClipperLib.IntPoint, y As ClipperLib.IntPoint) As Integer
            Dim result = Me.GetSweep(x).CompareTo(Me.GetSweep(y))
            ' Different points with the same sweep are ordered with the arc's start point first;
            ' otherwise they are ordered by X, then by Y.
            If result = 0 AndAlso x <> y Then
                If x = Me._arc.StartPoint Then
                    result = -1
                ElseIf y = Me._arc.StartPoint Then
                    result = 1
                Else
                    result = x.X.CompareTo(y.X)
                    If result = 0 Then result = x.Y.CompareTo(y.Y)
                End If
            End If
            Return result
        End Function

        Friend Function GetSweep(ByVal pt As ClipperLib.IntPoint) As Double
            Dim result As Double
            ' Atan2 gives -π to π, and adding 2π to negatives maps the angle into 0 to 2π before
            ' the start angle is applied.
            If Me._sweep.TryGetValue(pt, result) = False Then
                'Get the angle
                result = Math.Atan2(pt.Y - Me._arc.CenterPoint.Y, pt.X - Me._arc.CenterPoint.X)

                'Normalize the angle up to be 0 to 2Pi
                If result < 0 Then result += 2 * Math.PI

                'Convert the angle to sweep
                If Me._arc.IsClockwise Then
                    ' Clockwise sweep is measured backwards from the start: a start of π/2 and a
                    ' point at 0 give π/2.
                    result = Me._arc.StartAngle.Radians - result
                Else
                    ' Counterclockwise example: a start of π/2 and a point at 0 give -π/2, which
                    ' is normalized below to 3π/2.
                    result -= Me._arc.StartAngle.Radians
                End If
                'Normalize the angle to 0 - 2PI
                If result < 0 Then result += 2 * Math.PI
                'Store sweep
                Me._sweep(pt) = result
            End If
            Return result
        End Function
    End Class

End Namespace
#End Region

#Region "ParadigmClipperExtensions"
Namespace PkGeometry
    Public Module ParadigmClipperExtensions

#Region "PolyPath Extension"

        ''' <summary>
        ''' Edges are enumerated up to three times (Count, SelectMany, First), so a lazy sequence is
        ''' evaluated again each time. The first edge's PointTolerance is applied to the whole path.
        ''' </summary>
        <Runtime.CompilerServices.Extension()>
        Public Function ToPolyPath(ByVal edges As IEnumerable(Of AEdge)) As IEnumerable(Of ClipperLib.IntPoint)
            ' Clearly if no items are in the list, 
            ' then no special processing or exceptions are necessary.
            If edges.Count = 0 Then
                Return New List(Of ClipperLib.IntPoint)()
            End If

            ' Flatten the edge lists.
            Dim poly = edges.SelectMany(Function(edge) edge.PolyPath()).ToList()
            ' All polygons are closed by default, remove the extra vertex
            Return ClipperLib.Clipper.CleanPolygon(poly, edges.First.PointTolerance)
        End Function

#End Region

#Region "Edge Add Line/Arc Extensions"

        <Runtime.CompilerServices.Extension()>
        Public Function AppendLine(ByVal edges As List(Of AEdge), ByVal nextPoint As ClipperLib.IntPoint) As List(Of AEdge)
            ' Validate and get an existing edge,
            ' otherwise there is no options to configure the next line.
            Dim last = GetLastValidate(edges)

            ' The new line starts exactly at the previous edge's end point, and the last edge is
            ' handed to the factory along with the points.
            Call edges.Add(EdgeFactory.BuildEdge(last.EndPoint, nextPoint, last))

            Return edges
        End Function
        <Runtime.CompilerServices.Extension()>
        Public Function AppendLine(ByVal edges As List(Of AEdge), ByVal nextPoint As PointD) As List(Of AEdge)
            ' Validate and get an existing edge,
            ' otherwise there is no options to configure the next line.
            Dim last = GetLastValidate(edges)

            ' Double coordinates are scaled with the last edge's ScaleFactor, then routed through
            ' the integer overload.
            Return edges.AppendLine(nextPoint.ToPointInt(last.ScaleFactor))
        End Function

        <Runtime.CompilerServices.Extension()>
        Public Function AppendArc(ByVal edges As List(Of AEdge), ByVal centerPoint As ClipperLib.IntPoint, ByVal endPoint As ClipperLib.IntPoint, ByVal clockwise As Boolean) As List(Of AEdge)
            ' Validate and get an existing edge,
            ' otherwise there is no options to configure the next arc.
            Dim last = GetLastValidate(edges)

            ' The arc runs from the previous end point to endPoint about centerPoint. The factory
            ' takes its points in the order center, start, end.
            Call edges.Add(EdgeFactory.BuildEdge(centerPoint, last.EndPoint, endPoint, clockwise, last))

            Return edges
        End Function
        <Runtime.CompilerServices.Extension()>
        Public Function AppendArc(ByVal edges As List(Of AEdge), ByVal centerPoint As PointD, ByVal endPoint As PointD, ByVal clockwise As Boolean) As List(Of AEdge)
            ' Validate and get an existing edge,
            ' otherwise there is no scale factor to translate the doubles.
            Dim last = GetLastValidate(edges)

            Return edges.AppendArc(centerPoint.ToPointInt(last.ScaleFactor), endPoint.ToPointInt(last.ScaleFactor), clockwise)
        End Function

        Private Function GetLastValidate(ByVal edges As List(Of AEdge)) As AEdge
            ' A Nothing list throws ArgumentNullException from LastOrDefault. An empty list throws
            ' InvalidOperationException below.
            Dim last = edges.LastOrDefault()

            If last Is Nothing Then
                Throw New InvalidOperationException("Cannot append an empty collection.")
            End If

            Return last
        End Function

#End Region

#Region "Edge Close Extensions"

        <Runtime.CompilerServices.Extension()>
        Public Function IsClosed(ByVal edges As List(Of AEdge)) As Boolean
            If edges.Count < 1 Then Return False

            If edges.Count < 2 Then
                ' An Arc edge by itself can be closed.
                Dim arc = TryCast(edges.First, ArcEdge)
                If arc IsNot Nothing Then
                    ' A single arc counts as closed only when its start and end are exactly equal;
                    ' no tolerance applies.
                    If arc.StartPoint = arc.EndPoint Then
                        Return True
                    Else
                        Return False
                    End If
                Else
                    ' No other edge, may line, can,
                    ' be closed by itself..
                    Return False
                End If
            End If

            ' Uses exact IntPoint equality, not the tolerance comparer. Ends one unit apart count
            ' as open, and Close then appends a very short line.
            Return edges.First.StartPoint = edges.Last.EndPoint
        End Function

        <Runtime.CompilerServices.Extension()>
        Public Function Close(ByVal edges As List(Of AEdge)) As List(Of AEdge)
            ' Validate that the poly is not already closed.
            If edges.IsClosed Then Return edges

            ' The first edge will not be null as 
            ' the collection is not empty in non closed cases.
            Dim start = edges.FirstOrDefault()
            ' Reached only for an empty list, since IsClosed returns False for it.
            If start Is Nothing Then
                Throw New InvalidOperationException("Cannot close an empty collection.")
            End If

            ' Mutates and returns the same list, appending a line from the last end point back to
            ' the first start point.
            Return edges.AppendLine(start.StartPoint)
        End Function

#End Region

    End Module
End Namespace
#End Region
