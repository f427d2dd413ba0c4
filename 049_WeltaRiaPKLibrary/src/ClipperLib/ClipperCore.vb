' The clipping engine behind ClipperLib.vb's types (used by 253's ParadigmClipper and ParadigmClipperOffset, PolyTree
' here), handing the clipping and offsetting on to the Clipper 6.4.2 package (ParagonClipper, namespace
' Global.ClipperLib) and its results back as these types.
Imports Pkg = ClipperLib

Namespace ClipperLib

    ''' <summary>An edge of the scan line (IntersectNode, LocalMinima name it); the package's engine keeps its own.</summary>
    Public Class TEdge
        Friend Bot As IntPoint
        Friend Curr As IntPoint
        Friend Top As IntPoint
        Friend PolyTyp As PolyType
        Friend [Next] As TEdge
        Friend Prev As TEdge
    End Class

    ''' <summary>A contour of a clipping result and the contours inside it (holes and the islands in those).</summary>
    Public Class PolyNode
        Friend m_Parent As PolyNode
        Friend m_polygon As New List(Of IntPoint)()
        Friend m_Index As Integer
        ''' <summary>
        ''' Childs returns this list itself, not a copy, so changes made through it change the
        ''' node's children without going through AddChild, which is what sets m_Parent and m_Index.
        ''' </summary>
        Friend m_Childs As New List(Of PolyNode)()
        Friend m_IsOpen As Boolean

        Public ReadOnly Property ChildCount As Integer
            Get
                Return m_Childs.Count
            End Get
        End Property

        Public ReadOnly Property Contour As List(Of IntPoint)
            Get
                Return m_polygon
            End Get
        End Property

        Public ReadOnly Property Childs As List(Of PolyNode)
            Get
                Return m_Childs
            End Get
        End Property

        Public ReadOnly Property Parent As PolyNode
            Get
                Return m_Parent
            End Get
        End Property

        ''' <summary>A node is a hole when an odd number of outer contours hold it.</summary>
        Public ReadOnly Property IsHole As Boolean
            Get
                ' The result flips once per ancestor, so a node with k ancestors is a hole when k
                ' is even. A direct child of a root that has no parent (k = 1) comes out False,
                ' and its child (k = 2) comes out True.
                Dim result As Boolean = True
                Dim node As PolyNode = m_Parent
                While node IsNot Nothing
                    result = Not result
                    node = node.m_Parent
                End While
                Return result
            End Get
        End Property

        Public ReadOnly Property IsOpen As Boolean
            Get
                Return m_IsOpen
            End Get
        End Property

        ''' <summary>
        ''' The index is taken before the add, so it is the child's position in m_Childs: the first
        ''' child gets 0, the second 1.
        ''' </summary>
        Friend Sub AddChild(child As PolyNode)
            child.m_Parent = Me
            child.m_Index = m_Childs.Count
            m_Childs.Add(child)
        End Sub
    End Class

    ''' <summary>The paths to clip, held until Execute hands them to the package's engine.</summary>
    Public Class ClipperBase
        ''' <summary>
        ''' Each entry holds a copy of the path, its PolyType and its closed flag. Entries stay
        ''' until Clear, so every later Execute hands them all to a new engine again.
        ''' </summary>
        Protected ReadOnly m_Paths As New List(Of Tuple(Of List(Of IntPoint), PolyType, Boolean))()

        Public Property PreserveCollinear As Boolean

        ''' <summary>
        ''' Rounds half away from zero: 2.5 gives 3, -2.5 gives -3, and 2.4 gives 2.
        ''' </summary>
        Friend Shared Function Round(value As Double) As Long
            Return If(value < 0, CLng(Math.Truncate(value - 0.5)), CLng(Math.Truncate(value + 0.5)))
        End Function

        Public Overridable Function AddPath(pg As List(Of IntPoint), polyType As PolyType, Closed As Boolean) As Boolean
            ' A closed path needs at least 3 points and an open one at least 2. Nothing or a
            ' shorter path is refused with False and is not stored. An accepted path is copied, so
            ' later edits to the caller's list do not reach it.
            If pg Is Nothing OrElse pg.Count < If(Closed, 3, 2) Then Return False
            m_Paths.Add(Tuple.Create(New List(Of IntPoint)(pg), polyType, Closed))
            Return True
        End Function

        ''' <summary>
        ''' Returns True when at least one path was accepted; an empty list gives False.
        ''' </summary>
        Public Function AddPaths(ppg As List(Of List(Of IntPoint)), polyType As PolyType, closed As Boolean) As Boolean
            Dim result As Boolean = False
            For Each pg In ppg
                If AddPath(pg, polyType, closed) Then result = True
            Next
            Return result
        End Function

        Public Overridable Sub Clear()
            m_Paths.Clear()
        End Sub

        ''' <summary>
        ''' The rectangle is built from min X, min Y, max X and max Y, in that order. With no points
        ''' at all, all four are 0.
        ''' </summary>
        Public Shared Function GetBounds(paths As IEnumerable(Of IEnumerable(Of IntPoint))) As IntRect
            Dim all = paths.SelectMany(Function(p) p).ToList()
            If all.Count = 0 Then Return New IntRect(0, 0, 0, 0)
            Return New IntRect(all.Min(Function(p) p.X), all.Min(Function(p) p.Y), all.Max(Function(p) p.X), all.Max(Function(p) p.Y))
        End Function

        Friend Shared Function ToPkg(path As IEnumerable(Of IntPoint)) As List(Of Pkg.IntPoint)
            Return path.Select(Function(p) New Pkg.IntPoint(p.X, p.Y)).ToList()
        End Function

        Friend Shared Function FromPkg(path As IEnumerable(Of Pkg.IntPoint)) As List(Of IntPoint)
            Return path.Select(Function(p) New IntPoint(p.X, p.Y)).ToList()
        End Function

        ''' <summary>
        ''' Walks the package's tree depth first. Each node is attached to its parent and appended
        ''' to m_AllPolys before its own children, so m_AllPolys lists parents ahead of their
        ''' children.
        ''' </summary>
        Friend Shared Sub FillTree(source As Pkg.PolyNode, target As PolyNode, tree As PolyTree)
            For Each child In source.Childs
                Dim node As New PolyNode()
                node.m_polygon = FromPkg(child.Contour)
                node.m_IsOpen = child.IsOpen
                target.AddChild(node)
                tree.m_AllPolys.Add(node)
                FillTree(child, node, tree)
            Next
        End Sub
    End Class

    ''' <summary>Boolean operations (union, intersection, difference, xor) on the paths added.</summary>
    Public Class Clipper
        Inherits ClipperBase

        Public Property ReverseSolution As Boolean
        Public Property StrictlySimple As Boolean

        ''' <summary>InitOptions: 1 reverses the solution, 2 makes it strictly simple, 4 keeps collinear points.</summary>
        Public Sub New(Optional InitOptions As Integer = 0)
            ' Each bit sets one option on its own. For example, 5 (1 + 4) sets ReverseSolution and
            ' PreserveCollinear but leaves StrictlySimple off.
            ReverseSolution = (InitOptions And 1) <> 0
            StrictlySimple = (InitOptions And 2) <> 0
            PreserveCollinear = (InitOptions And 4) <> 0
        End Sub

        ''' <summary>Whether the middle one of three points lies within distSqrd (squared) of the line through the other two.</summary>
        Public Shared Function SlopesNearCollinear(pt1 As IntPoint, pt2 As IntPoint, pt3 As IntPoint, distSqrd As Double) As Boolean
            ' The test works along the axis where pt1 and pt2 differ more. It picks the point
            ' lying strictly between the other two on that axis and measures its distance from the
            ' line through the other two. For (0,0), (10,0) and (5,1), neither pt1 nor pt2 lies
            ' between, so pt3 is measured: the squared distance is 1, and a distSqrd of 2 gives
            ' True.
            If Math.Abs(pt1.X - pt2.X) > Math.Abs(pt1.Y - pt2.Y) Then
                If (pt1.X > pt2.X) = (pt1.X < pt3.X) Then Return DistanceFromLineSqrd(pt1, pt2, pt3) < distSqrd
                If (pt2.X > pt1.X) = (pt2.X < pt3.X) Then Return DistanceFromLineSqrd(pt2, pt1, pt3) < distSqrd
                Return DistanceFromLineSqrd(pt3, pt1, pt2) < distSqrd
            End If
            If (pt1.Y > pt2.Y) = (pt1.Y < pt3.Y) Then Return DistanceFromLineSqrd(pt1, pt2, pt3) < distSqrd
            If (pt2.Y > pt1.Y) = (pt2.Y < pt3.Y) Then Return DistanceFromLineSqrd(pt2, pt1, pt3) < distSqrd
            Return DistanceFromLineSqrd(pt3, pt1, pt2) < distSqrd
        End Function

        Private Shared Function DistanceFromLineSqrd(pt As IntPoint, ln1 As IntPoint, ln2 As IntPoint) As Double
            ' The line through ln1 and ln2 is written as a*x + b*y = constant, and c is pt's
            ' residual against it. The squared distance is c² / (a² + b²); for pt (5,1) on the
            ' line from (0,0) to (10,0), a = 0, b = 10, c = 10, and 100 / 100 gives 1.
            Dim a As Double = ln1.Y - ln2.Y
            Dim b As Double = ln2.X - ln1.X
            Dim c As Double = a * pt.X + b * pt.Y - (a * ln1.X + b * ln1.Y)
            ' When ln1 and ln2 coincide, a and b are both 0, so the division below would be 0/0;
            ' the squared distance to that single point is returned instead.
            If a = 0 AndAlso b = 0 Then Return CDbl(pt.X - ln1.X) ^ 2 + CDbl(pt.Y - ln1.Y) ^ 2
            Return (c * c) / (a * a + b * b)
        End Function

        ''' <summary>
        ''' A new engine is built on every Execute from the current options and every stored path,
        ''' so options changed after AddPath still apply. The casts rely on the local enums having
        ''' the package's numeric values.
        ''' </summary>
        Private Function NewEngine() As Pkg.Clipper
            Dim engine As New Pkg.Clipper()
            engine.ReverseSolution = ReverseSolution
            engine.StrictlySimple = StrictlySimple
            engine.PreserveCollinear = PreserveCollinear
            For Each p In m_Paths
                engine.AddPath(ToPkg(p.Item1), CType(p.Item2, Pkg.PolyType), p.Item3)
            Next
            Return engine
        End Function

        Public Function Execute(clipType As ClipType, solution As List(Of List(Of IntPoint)), Optional fillType As PolyFillType = PolyFillType.pftEvenOdd) As Boolean
            ' The single fill type is used for both the subject and the clip paths.
            Return Execute(clipType, solution, fillType, fillType)
        End Function

        Public Function Execute(clipType As ClipType, solution As List(Of List(Of IntPoint)), subjFillType As PolyFillType, clipFillType As PolyFillType) As Boolean
            Dim result As New List(Of List(Of Pkg.IntPoint))()
            ' If the engine fails, False is returned and solution is left as it was. On success,
            ' its old contents are replaced by the result.
            If Not NewEngine().Execute(CType(clipType, Pkg.ClipType), result, CType(subjFillType, Pkg.PolyFillType), CType(clipFillType, Pkg.PolyFillType)) Then Return False
            solution.Clear()
            solution.AddRange(result.Select(Function(r) FromPkg(r)))
            Return True
        End Function

        Public Function Execute(clipType As ClipType, polytree As PolyTree, Optional fillType As PolyFillType = PolyFillType.pftEvenOdd) As Boolean
            Return Execute(clipType, polytree, fillType, fillType)
        End Function

        Public Function Execute(clipType As ClipType, polytree As PolyTree, subjFillType As PolyFillType, clipFillType As PolyFillType) As Boolean
            Dim result As New Pkg.PolyTree()
            If Not NewEngine().Execute(CType(clipType, Pkg.ClipType), result, CType(subjFillType, Pkg.PolyFillType), CType(clipFillType, Pkg.PolyFillType)) Then Return False
            ' The tree is emptied first, then the result is copied in with polytree as both the
            ' root node and the tree that gathers every node.
            polytree.Clear()
            FillTree(result, polytree, polytree)
            Return True
        End Function

        ''' <summary>True for a positive signed area, which is counter-clockwise with Y up.</summary>
        Public Shared Function Orientation(poly As List(Of IntPoint)) As Boolean
            ' A zero area, as for a degenerate polygon, also counts as True.
            Return Area(poly) >= 0
        End Function

        Public Shared Function Area(poly As List(Of IntPoint)) As Double
            Return Pkg.Clipper.Area(ToPkg(poly))
        End Function

        Public Shared Function CleanPolygon(path As List(Of IntPoint), Optional distance As Double = 1.415) As List(Of IntPoint)
            Return FromPkg(Pkg.Clipper.CleanPolygon(ToPkg(path), distance))
        End Function

        ''' <summary>
        ''' A self-intersecting input can come back as several polygons, one list each.
        ''' </summary>
        Public Shared Function SimplifyPolygon(poly As List(Of IntPoint), Optional fillType As PolyFillType = PolyFillType.pftEvenOdd) As List(Of List(Of IntPoint))
            Return Pkg.Clipper.SimplifyPolygon(ToPkg(poly), CType(fillType, Pkg.PolyFillType)).Select(Function(r) FromPkg(r)).ToList()
        End Function
    End Class

    ''' <summary>Offsets (inflates or deflates) the paths added by a distance.</summary>
    Public Class ClipperOffset
        ''' <summary>
        ''' Unlike Clipper, this class holds no paths of its own: AddPath hands each path straight
        ''' to the package's offset engine, and Clear empties that engine.
        ''' </summary>
        Private ReadOnly m_Engine As Pkg.ClipperOffset

        Public Sub New(Optional miterLimit As Double = 2.0, Optional arcTolerance As Double = 0.25)
            m_Engine = New Pkg.ClipperOffset(miterLimit, arcTolerance)
        End Sub

        Public Sub AddPath(path As List(Of IntPoint), joinType As JoinType, endType As EndType)
            m_Engine.AddPath(ClipperBase.ToPkg(path), CType(joinType, Pkg.JoinType), CType(endType, Pkg.EndType))
        End Sub

        Public Sub AddPaths(paths As List(Of List(Of IntPoint)), joinType As JoinType, endType As EndType)
            For Each p In paths
                AddPath(p, joinType, endType)
            Next
        End Sub

        Public Sub Clear()
            m_Engine.Clear()
        End Sub

        Public Sub Execute(ByRef solution As List(Of List(Of IntPoint)), delta As Double)
            Dim result As New List(Of List(Of Pkg.IntPoint))()
            m_Engine.Execute(result, delta)
            ' solution is given a new list rather than cleared, so a list object the caller held
            ' before keeps its old contents.
            solution = result.Select(Function(r) ClipperBase.FromPkg(r)).ToList()
        End Sub
    End Class

End Namespace
