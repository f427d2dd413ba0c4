' Clips closed shapes made of line and arc edges by turning them into scaled integer point paths,
' running the inherited ClipperLib operation and rebuilding edge shapes from the solution. Callers
' add shapes through AddPath or AddPaths, which validate each shape and store it by poly type;
' failures gather in Errors and block any later Execute. Execute converts the stored shapes to
' points only when input changed, recording each arc so EdgeFactory.BuildEdges can restore arcs in
' the output. It then walks the solution tree and rebuilds each contour, oriented clockwise and
' starting at its left-bottom point. CarveShape, PerimeterShape and PerimeterOperation wrap this
' sequence for difference and union, and demand exactly one resulting shape.
Imports ZALDETIA.CommonLibrary
Imports WeltaRia.PKLibrary.ClipperLib.Clipper
Imports WeltaRia.PKLibrary.PkGeometry.EdgeFactory
Imports DorroTo.RenderControl.Primes

Namespace PkGeometry

    Partial Public Class ParadigmClipper
        Inherits ClipperLib.Clipper
        Implements IClipperScale

#Region " IClipperScale implementation "

        ''' <summary>
        ''' Obsolete as an error, so any use fails to compile; it only forwards PointTolerance.
        ''' </summary>
        <Obsolete("Replaced by PointTolerance.", True)>
        Public ReadOnly Property ToleranceDistance As Double
            Get
                Return PointTolerance
            End Get
        End Property

        ''' <summary>
        ''' Each IClipperScale member reads from _scaleData, which is fixed at construction.
        ''' </summary>
        Public ReadOnly Property ScaleFactor As UInteger Implements IClipperScale.ScaleFactor
            Get
                Return _scaleData.ScaleFactor
            End Get
        End Property

        Public ReadOnly Property PointTolerance As Double Implements IClipperScale.PointTolerance
            Get
                Return _scaleData.PointTolerance
            End Get
        End Property

        Public ReadOnly Property PointToleranceSquared As Double Implements IClipperScale.PointToleranceSquared
            Get
                Return _scaleData.PointToleranceSquared
            End Get
        End Property

        Public ReadOnly Property AxisTolerance As Double Implements IClipperScale.AxisTolerance
            Get
                Return _scaleData.AxisTolerance
            End Get
        End Property

#End Region

        ''' <summary>
        ''' Set only by the IClipperScale constructor, which every public constructor reaches.
        ''' </summary>
        Private ReadOnly _scaleData As ClipperScaleData

        ''' <summary>
        ''' Arcs re-created from input shapes while building point paths; BuildNodeShape hands them
        ''' to EdgeFactory.BuildEdges and skips their ThroughPoints when picking a start point.
        ''' </summary>
        Private _sourceArcs As New List(Of ArcEdge)

        Private _errors As New List(Of ParadigmClipperError)

        ''' <summary>
        ''' Input shapes are kept as edges per poly type until Execute turns them into point paths.
        ''' </summary>
        Private _inputShapes As New Dictionary(Of ClipperLib.PolyType, List(Of IEnumerable(Of AEdge)))

        Public ReadOnly Property Errors As IReadOnlyList(Of ParadigmClipperError)
            Get
                Return _errors
            End Get
        End Property

        ''' <summary>
        ''' Set by AddPath; Execute rebuilds the base paths only while this is True, then resets it.
        ''' </summary>
        Private _inputChanged As Boolean = False

        Private _defaultComparer As IEqualityComparer(Of ClipperLib.IntPoint)

        Public ReadOnly Property DefaultComparer As IEqualityComparer(Of ClipperLib.IntPoint)
            Get
                ' Built on first access and reused; the comparer is given this clipper as its
                ' IClipperScale.
                If _defaultComparer Is Nothing Then
                    _defaultComparer = New IntPointEqualityComparer(Me)
                End If
                Return _defaultComparer
            End Get
        End Property

        Private Sub New()
            ' Only reachable through the IClipperScale constructor, which then sets _scaleData.
            MyBase.New(0)
        End Sub

        ''' <summary>A clipper in the scale of that measurement system (GetScaleFactor) and the default tolerance.</summary>
        Public Sub New(measurementType As ManufacturerMeasurementTypes)
            ' For example, Imperial gives a scale factor of 64; the tolerance comes from
            ' ClipperScaleData's one-argument constructor.
            Me.New(New ClipperScaleData(GetScaleFactor(measurementType)))
        End Sub

        ''' <summary>A clipper working in the scale and tolerance of clipperInfo (the offsetter and the shape builders make theirs so).</summary>
        Public Sub New(clipperInfo As IClipperScale)
            Me.New()
            ' Copies only the scale factor and point tolerance, so a ParadigmClipper passed here
            ' yields a separate scale object with the same values.
            _scaleData = New ClipperScaleData(clipperInfo.ScaleFactor, clipperInfo.PointTolerance)
        End Sub

        ''' <summary>Accepts raw shapes and performs a union operation</summary>
        Public Function PerimeterShape(shapes As IEnumerable(Of IEnumerable(Of AEdge))) As IEnumerable(Of AEdge)
            ' Passing Me makes PerimeterOperation reuse this clipper, so its current inputs and
            ' errors are cleared first; Result is Nothing unless the union yields exactly one
            ' shape.
            Return PerimeterOperation.Execute(Me, shapes).Result
        End Function

        ''' <summary>Accepts raw shapes and performs a difference operation (clipShape is removed from subjectShape)</summary>
        Public Function CarveShape(subjectShape As IEnumerable(Of AEdge), clipShape As IEnumerable(Of AEdge)) As IEnumerable(Of AEdge)
            ' Clear empties earlier inputs and errors so only these two shapes take part.
            Clear()
            AddPath(subjectShape, ClipperLib.PolyType.ptSubject)
            AddPath(clipShape, ClipperLib.PolyType.ptClip)
            ' Errors also holds validation failures from both AddPath calls; any of them skips the
            ' operation and returns Nothing.
            If Errors.Count = 0 Then
                Dim expectOneResult = Execute(ClipperLib.ClipType.ctDifference, ClipperLib.PolyFillType.pftNonZero)
                If expectOneResult IsNot Nothing AndAlso expectOneResult.Count = 1 Then Return expectOneResult.Single
                ' Recorded when Execute returns Nothing or a count other than one, for example
                ' when the clip shape cuts the subject in two.
                _errors.Add(ParadigmClipperError.OperationExpectsSingleResult)
            End If
            Return Nothing
        End Function

        Public Shared Function IsClockwise(path As IEnumerable(Of ClipperLib.IntPoint)) As Boolean
            ' ClipperLib's Orientation is True for a positive signed area, so clockwise here means
            ' a negative area.
            Return Not Orientation(path)
        End Function

        ''' <summary>
        ''' Returns true if path has no self-intersections.
        ''' </summary>
        ''' <param name="shape"></param>
        ''' <returns>Boolean</returns>
        Public Function ShapeIsSimple(shape As IEnumerable(Of AEdge), Optional fillType As ClipperLib.PolyFillType = ClipperLib.PolyFillType.pftEvenOdd) As Boolean
            Dim sol As New List(Of List(Of ClipperLib.IntPoint))
            ' StrictlySimple is restored in the Finally so this check leaves the clipper's mode as
            ' it was, even if Execute throws.
            Dim prevStrictly = StrictlySimple

            ' Clear drops every stored input and error of this clipper, so shapes added earlier
            ' must be added again after this check.
            Clear()
            Try
                StrictlySimple = True
                ' The edges go straight to the base clipper as one closed subject path, bypassing
                ' Validate and arc tracking.
                AddPath(shape.ToPolyPath, ClipperLib.PolyType.ptSubject, True)
                Execute(ClipperLib.ClipType.ctUnion, sol, fillType, fillType)
            Finally
                StrictlySimple = prevStrictly
            End Try

            ' A strictly simple union splits a self-intersecting path into several polygons, so
            ' exactly one output means no crossing; an empty result also counts as not simple.
            Return sol.Count = 1
        End Function

        Public Overloads Function AddPaths(shapes As IEnumerable(Of IEnumerable(Of AEdge)), polyType As ClipperLib.PolyType) As IList(Of ParadigmClipperError)
            ' Every shape is tried; valid ones are stored even when others fail, and all errors
            ' are returned together.
            Dim result As New List(Of ParadigmClipperError)
            ' Each shape may be any sequence of edges.
            For Each Shape As IEnumerable(Of AEdge) In shapes
                result.AddRange(AddPath(Shape, polyType))
            Next
            Return result
        End Function

        Public Overloads Function AddPath(shape As IEnumerable(Of AEdge), polyType As ClipperLib.PolyType) As IList(Of ParadigmClipperError)
            ' Errors go both to the caller and to Errors; an invalid shape is not stored, but its
            ' entry in Errors makes Execute return Nothing until Clear.
            Dim result As New List(Of ParadigmClipperError)(Validate(shape))
            _errors.AddRange(result)

            If result.Count > 0 Then Return result

            If Not _inputShapes.ContainsKey(polyType) Then _inputShapes(polyType) = New List(Of IEnumerable(Of AEdge))

            _inputShapes(polyType).Add(shape)

            ' Paths are only converted at Execute, so several adds lead to a single rebuild.
            _inputChanged = True

            Return {}
        End Function

        Private Sub CreateAndAddPaths()
            ' Flattens the shapes of every poly type into one sequence of shapes.
            Dim allShapes = _inputShapes.SelectMany(Function(x) (x.Value))

            Dim eShapes As IEnumerable(Of AEdge) = {}
            ' Only when some arc exists is the full edge set built; each arc is then re-created
            ' against every edge of every shape, subject and clip alike.
            If allShapes.Any(Function(shape) (shape.Any(Function(edge) (TypeOf edge Is ArcEdge)))) Then
                eShapes = allShapes.SelectMany(Function(edge) (edge))
            End If

            For Each polyShape In _inputShapes
                For Each shape In polyShape.Value
                    ' Every path is added as closed; a False from the base AddPath is logged as
                    ' PathNotAdded, which then blocks the operation.
                    If Not MyBase.AddPath(CreatePath(shape, polyShape.Key, eShapes), polyShape.Key, True) Then
                        _errors.Add(ParadigmClipperError.PathNotAdded)
                    End If
                Next
            Next
        End Sub

        Friend Overloads Function Execute(clipType As ClipperLib.ClipType, fill As ClipperLib.PolyFillType) As IEnumerable(Of IEnumerable(Of AEdge))
            ' The base clipper is cleared and refilled only when input changed, so executing twice
            ' on the same input reuses the paths already added.
            If _inputChanged Then
                MyBase.Clear()
                CreateAndAddPaths()
                _inputChanged = False
            End If

            ' Errors from validation or from CreateAndAddPaths stop the operation.
            If Me.Errors.Count > 0 Then Return Nothing

            If _inputShapes.Count = 0 Then Return Nothing

            ' A PolyTree keeps outer contours and holes; BuildNodeShape flattens them into one
            ' list, so holes come back as separate shapes.
            Dim sol As New ClipperLib.PolyTree
            If MyBase.Execute(clipType, sol, fill) Then

                Dim result As New List(Of IEnumerable(Of AEdge))

                BuildNodeShape(sol, result)

                Return result
            End If

            Return Nothing
        End Function

        ''' <summary>
        ''' Shadows the base Clear so the edge inputs, recorded arcs and errors are dropped together
        ''' with the base paths; _inputChanged is left as is.
        ''' </summary>
        Public Shadows Sub Clear()
            MyBase.Clear()
            _sourceArcs.Clear()
            _inputShapes.Clear()
            _errors.Clear()
        End Sub

        ''' <summary>
        ''' The three CleanPolygon(s) members are obsolete as errors, so calls fail to compile;
        ''' their bodies return Nothing.
        ''' </summary>
        <Obsolete("Removed because ParadigmClipper.Execute handles cleaning the solution paths and building the solution EdgeCollections", True)>
        Public Shared Function CleanPolygon(path As IEnumerable(Of AEdge), Optional ByVal delta As Double = 1.415) As IEnumerable(Of AEdge)
            Return Nothing
        End Function

        <Obsolete("Removed because ParadigmClipper.Execute handles cleaning the solution paths and building the solution EdgeCollections", True)>
        Public Shared Function CleanPolygon(path As List(Of ClipperLib.IntPoint), ignorePoints As IEnumerable(Of ClipperLib.IntPoint), Optional ByVal delta As Double = 1.415) As List(Of ClipperLib.IntPoint)
            Return Nothing
        End Function

        <Obsolete("Removed because ParadigmClipper.Execute handles cleaning the solution paths and building the solution EdgeCollections", True)>
        Public Shared Function CleanPolygons(paths As IEnumerable(Of IEnumerable(Of AEdge)), Optional ByVal delta As Double = 1.415) As List(Of List(Of AEdge))
            Return Nothing
        End Function

        Public Shared Function GetScaleFactor(backendMeasurementType As ManufacturerMeasurementTypes) As UInteger
            ' Integer units per unit of measurement: with 64, a coordinate of 1.5 becomes 96; any
            ' other system, including an unlisted value, uses 2048.
            Select Case backendMeasurementType
                Case ManufacturerMeasurementTypes.Imperial
                    Return 64
                Case Else
                    Return 2048
            End Select
        End Function

#Region " Create ClipperLib.IntPoint "

        Public Shared Function CreatePoint(x As Double, y As Double, scale As UInteger) As ClipperLib.IntPoint

            ' The scale is checked before use; converting the scaled Double to integers is left to
            ' the IntPoint constructor.
            ParadigmClipperError.ValidateScale(scale)

            Dim result = New ClipperLib.IntPoint(x * scale, y * scale)

            Return result
        End Function

        Public Shared Function CreatePoint(x As Single, y As Single, scale As UInteger) As ClipperLib.IntPoint

            ParadigmClipperError.ValidateScale(scale)

            ' Convert.ToInt64 rounds to the nearest integer with ties to even, e.g. x = 0.999 at
            ' scale 64 gives 63.936, stored as 64.
            Dim result = New ClipperLib.IntPoint(Convert.ToInt64(Convert.ToDouble(x) * scale), Convert.ToInt64(Convert.ToDouble(y) * scale))

            Return result
        End Function

#End Region

        ''' <summary>
        ''' Rearranges the path's points so the leftBottom point is first and band is clockwise.
        ''' </summary>
        ''' <param name="path">List(Of ClipperLib.IntPoint)</param>
        ''' <remarks>Call OrientEdges prior to this method</remarks>
        Public Shared Sub OrientClockwiseLeftBottom(ByRef path As List(Of ClipperLib.IntPoint), scaleData As IClipperScale)

            ' Null or empty paths are left untouched; the called overload repeats this check.
            If path Is Nothing OrElse path.Count <= 0 Then Return

            OrientClockwiseLeftBottom(path, {}, scaleData)
        End Sub
        ''' <summary>
        ''' Rearranges the path's points so the leftBottom point is first and band is clockwise.
        ''' </summary>
        ''' <param name="path">List(Of ClipperLib.IntPoint)</param>
        ''' <remarks>Call OrientEdges prior to this method</remarks>
        Public Shared Sub OrientClockwiseLeftBottom(ByRef path As List(Of ClipperLib.IntPoint), ignorePoints As IEnumerable(Of ClipperLib.IntPoint), scaleData As IClipperScale)

            If path Is Nothing OrElse path.Count <= 0 Then Return

            ' Reversing first means the left-bottom point is then rotated to the front of an order
            ' that is already clockwise.
            If Not IsClockwise(path) Then path.Reverse()

            ' RotateStartToPoint may replace path with a new list, which is why path is ByRef here
            ' and in callers.
            RotateStartToPoint(path, GetLeftBottomPoint(path, ignorePoints, scaleData))
        End Sub

        ''' <summary>
        ''' Rearranges the path's points so the leftBottom point is first and band is counter clockwise.
        ''' </summary>
        ''' <param name="path">List(Of ClipperLib.IntPoint)</param>
        ''' <remarks>Call OrientEdges prior to this method</remarks>
        Public Shared Sub OrientCounterClockwiseLeftBottom(ByRef path As List(Of ClipperLib.IntPoint), scaleData As IClipperScale)

            If path Is Nothing OrElse path.Count <= 0 Then Return

            OrientCounterClockwiseLeftBottom(path, {}, scaleData)
        End Sub

        ''' <summary>
        ''' Rearranges the path's points so the leftBottom point is first and band is counter clockwise.
        ''' </summary>
        ''' <param name="path">List(Of ClipperLib.IntPoint)</param>
        ''' <remarks>Call OrientEdges prior to this method</remarks>
        <Obsolete("Use new overload with IClipperScale", True)>
        Public Shared Sub OrientCounterClockwiseLeftBottom(ByRef path As List(Of ClipperLib.IntPoint), ignorePoints As IEnumerable(Of ClipperLib.IntPoint), Optional ByVal delta As Double = 1.415)
            'Do nothing
        End Sub

        ''' <summary>
        ''' Rearranges the path's points so the leftBottom point is first and band is counter clockwise.
        ''' </summary>
        ''' <param name="path">List(Of ClipperLib.IntPoint)</param>
        ''' <param name="scaleData">IClipperScale</param>
        ''' <remarks>Call OrientEdges prior to this method</remarks>
        Public Shared Sub OrientCounterClockwiseLeftBottom(ByRef path As List(Of ClipperLib.IntPoint), ignorePoints As IEnumerable(Of ClipperLib.IntPoint), scaleData As IClipperScale)

            If path Is Nothing OrElse path.Count <= 0 Then Return

            ' Mirror of the clockwise overload: a clockwise path is reversed before the start
            ' point is rotated to the front.
            If IsClockwise(path) Then path.Reverse()

            RotateStartToPoint(path, GetLeftBottomPoint(path, ignorePoints, scaleData))
        End Sub

        Public Shared Sub RotateStartToPoint(ByRef path As List(Of ClipperLib.IntPoint), firstPoint As ClipperLib.IntPoint)

            ' Rotates a queue copy one point at a time until the target is at the front, e.g.
            ' [A,B,C,D] with C becomes [C,D,A,B] after two steps.
            Dim orig As New Queue(Of ClipperLib.IntPoint)(path)

            Dim index = 0
            Dim count = path.Count
            ' At most Count steps: an absent point or an empty path leaves path unchanged; with
            ' duplicates the first match in order wins.
            While index < count AndAlso Not orig.First.Equals(firstPoint)
                orig.Enqueue(orig.Dequeue)
                index += 1
            End While
            If index < count Then
                ' Assigns a new list to the ByRef argument rather than reordering the caller's
                ' list in place.
                path = orig.ToList
            End If
        End Sub

        ''' <summary>
        ''' Finds the left bottom IntPoint in the path
        ''' </summary>
        ''' <param name="path">IEnumerable(Of ClipperLib.IntPoint)</param>
        ''' <returns>ClipperLib.IntPoint</returns>
        <Obsolete("Use new overload with IClipperScale", True)>
        Public Shared Function GetLeftBottomPoint(path As IEnumerable(Of ClipperLib.IntPoint), ignorePoints As IEnumerable(Of ClipperLib.IntPoint), Optional ByVal delta As Double = 1.415) As ClipperLib.IntPoint
            Return Nothing
        End Function

        ''' <summary>
        ''' Finds the left bottom IntPoint in the path
        ''' </summary>
        ''' <param name="path">IEnumerable(Of ClipperLib.IntPoint)</param>
        ''' <returns>ClipperLib.IntPoint</returns>
        Public Shared Function GetLeftBottomPoint(path As IEnumerable(Of ClipperLib.IntPoint), ignorePoints As IEnumerable(Of ClipperLib.IntPoint), scaleData As IClipperScale) As ClipperLib.IntPoint

            ' ignorePoints are removed by IntPoint equality; if every point is ignored, Min throws
            ' on the empty sequence.
            Dim pathWithoutPoints = From x In path
                                    Where Not ignorePoints.Contains(x)

            Dim minX As Long = pathWithoutPoints.Min(Function(p) p.X)

            ' Points within AxisTolerance of the smallest X count as leftmost, e.g. with (0,10),
            ' (2,0), (5,-3) and tolerance 3, both (0,10) and (2,0) qualify.
            Dim pathWithMinX = From x In pathWithoutPoints
                                    Where x.X <= minX + scaleData.AxisTolerance

            ' The smallest Y among those wins, (2,0) in the example; ties keep path order because
            ' Order By is stable.
            Dim leftBottomPoint = (From x In pathWithMinX
                                    Order By x.Y).First

            Return leftBottomPoint
        End Function

        Public Shared Function GetLeftBottomPoint(path As IEnumerable(Of ClipperLib.IntPoint), scaleData As IClipperScale) As ClipperLib.IntPoint
            Return GetLeftBottomPoint(path, {}, scaleData)
        End Function

        Public Shared Function ToPrimes(edges As IEnumerable(Of AEdge)) As List(Of ADrawItems)
            Return edges.Select(Function(edge) (edge.ToPrime)).ToList
        End Function

        Public Shared Function ToAdpComponents(edges As IEnumerable(Of AEdge)) As List(Of WeltaRia.PKLibrary.IComponent)
            Return edges.Select(Function(edge) (edge.ToAdpComponent)).ToList
        End Function

        Public Shared Function Validate(edges As IEnumerable(Of AEdge)) As IList(Of ParadigmClipperError)
            Dim result As New List(Of ParadigmClipperError)

            ' Fewer than three points cannot enclose an area.
            If edges.ToPolyPath.Count < 3 Then result.Add(ParadigmClipperError.NotEnoughPoints)

            ' A linked list lets each edge be compared with its successor and with the first edge.
            Dim myEdges As New LinkedList(Of AEdge)(edges)
            Dim firstNode = myEdges.First
            Dim currNode = firstNode
            If currNode Is Nothing Then
                ' An empty list has no edges to compare, so it is reported as too few points.
                result.Add(ParadigmClipperError.NotEnoughPoints)
            Else

                Do Until currNode.Next Is Nothing

                    ' Consecutive edges must meet within the tolerance CloseTo takes from the
                    ' current edge; each gap adds one DisconnectedEdges.
                    If Not currNode.Value.EndPoint.CloseTo(currNode.Next.Value.StartPoint, currNode.Value) Then
                        result.Add(ParadigmClipperError.DisconnectedEdges)
                    End If

                    ' Inside the loop the current edge is never the last, so an early return to
                    ' the first start means more edges follow a closed loop.
                    If currNode.Value.EndPoint.CloseTo(firstNode.Value.StartPoint, currNode.Value) Then
                        result.Add(ParadigmClipperError.ClosedWithExtraEdge)
                    End If

                    currNode = currNode.Next

                    ' After stepping, the last edge must end at the first edge's start; a one-edge
                    ' shape never enters this loop, so it gets none of these checks.
                    If currNode.Next Is Nothing Then

                        If Not currNode.Value.EndPoint.CloseTo(firstNode.Value.StartPoint, currNode.Value) Then
                            result.Add(ParadigmClipperError.OpenPath)
                        End If
                    End If

                Loop

            End If

            ' A ClipperScaleData built from each edge is compared by its equality, so edges of
            ' mixed scales give ScaleInfoDiffers.
            Dim scaleDiffers = (From x In edges
                               Select New ClipperScaleData(x)
                               Distinct).Count > 1

            If scaleDiffers Then
                result.Add(ParadigmClipperError.ScaleInfoDiffers)
            End If

            Return result
        End Function

        <Obsolete("This has been removed. Use edges.OfType(Of ArcEdge)", True)>
        Public Shared Function GetArcEdges(edges As IEnumerable(Of AEdge)) As IEnumerable(Of ArcEdge)
            Return edges.OfType(Of ArcEdge)
        End Function

        <Obsolete("Use ToPolyPath extension method.", True)>
        Public Shared Function PolyPath(edges As List(Of AEdge)) As IEnumerable(Of ClipperLib.IntPoint)
            Return Nothing
        End Function

        Private Sub BuildNodeShape(node As ClipperLib.PolyNode, result As List(Of IEnumerable(Of AEdge)))
            ' The PolyTree root has no contour, so only real outlines and holes are rebuilt.
            If node.Contour.Count <> 0 Then

                Dim path As New List(Of ClipperLib.IntPoint)(node.Contour)

                ' Every contour, hole or not, is made clockwise and started at its left-bottom
                ' point, skipping arc through points so the start is not chosen among them.
                OrientClockwiseLeftBottom(path, _sourceArcs.SelectMany(Function(arc) (arc.ThroughPoints)), Me)

                ' BuildEdges gets the recorded source arcs to turn point runs back into arcs; a
                ' Nothing result drops that contour.
                Dim n = EdgeFactory.BuildEdges(path, _sourceArcs, Me)
                If n IsNot Nothing Then
                    result.Add(n)
                End If

            End If

            ' Depth-first, so each outer contour precedes its holes and nested islands in result.
            For Each pn In node.Childs
                BuildNodeShape(pn, result)
            Next
        End Sub

        Private Function CreatePath(shape As IEnumerable(Of AEdge), polyType As ClipperLib.PolyType, allEdges As IEnumerable(Of AEdge)) As IEnumerable(Of ClipperLib.IntPoint)
            Dim path As New List(Of ClipperLib.IntPoint)

            For Each edge In shape
                Dim arc = TryCast(edge, ArcEdge)
                If arc IsNot Nothing Then
                    ' Each arc is re-created against the full edge set, and the recorded copy is
                    ' the one BuildNodeShape and BuildEdges use later.
                    arc = New ArcEdge(arc, allEdges)
                    _sourceArcs.Add(arc)
                    path.AddRange(arc.PolyPath)
                Else
                    path.AddRange(edge.PolyPath)
                End If
            Next

            ' Consecutive duplicates, such as an edge's end repeating the next edge's start, are
            ' collapsed; the node stays put after a removal, so [A,A,A,B] becomes [A,B].
            Dim points As New LinkedList(Of ClipperLib.IntPoint)(path)
            Dim node = points.First
            While node IsNot Nothing AndAlso node.Next IsNot Nothing
                Dim nextNode = node.Next
                If node.Value = nextNode.Value Then
                    points.Remove(nextNode)
                Else
                    node = nextNode
                End If
            End While

            ' A closing point equal to the first is dropped since the base clipper gets the path
            ' as closed, e.g. [A,B,C,A] becomes [A,B,C].
            If points.First.Value = points.Last.Value Then
                points.Remove(points.Last)
            End If

            Return points.ToList
        End Function

        ''' <summary>
        ''' Runs a union of several shapes into one perimeter, keeping its own error list apart from
        ''' the clipper's.
        ''' </summary>
        Public Class PerimeterOperation

            Public Property Input As IEnumerable(Of IEnumerable(Of AEdge))
            ''' <summary>
            ''' Collects OrientEdges errors, errors returned by AddPath and
            ''' ClipperActionInvalidResult.
            ''' </summary>
            Private ReadOnly _errors As List(Of ParadigmClipperError)
            Public ReadOnly Property Errors As IReadOnlyList(Of ParadigmClipperError)
                Get
                    Return _errors
                End Get
            End Property

            Private _result As IEnumerable(Of AEdge)
            Public ReadOnly Property Result As IEnumerable(Of AEdge)
                Get
                    Return _result
                End Get
            End Property

            Private ReadOnly _clipper As ParadigmClipper

            Public Sub New(clipperInfo As IClipperScale)
                ' A ParadigmClipper is reused as is, so Execute clears its existing inputs; any
                ' other IClipperScale gets a new clipper with its scale.
                Dim c = TryCast(clipperInfo, ParadigmClipper)
                If c IsNot Nothing Then
                    _clipper = c
                Else
                    _clipper = New ParadigmClipper(clipperInfo)
                End If
                _errors = New List(Of ParadigmClipperError)
            End Sub

            Public Sub New(clipperInfo As IClipperScale, input As IEnumerable(Of IEnumerable(Of AEdge)))
                Me.New(clipperInfo)
                Me.Input = input
            End Sub

            Public Shared Function Execute(clipper As IClipperScale, input As IEnumerable(Of IEnumerable(Of AEdge))) As PerimeterOperation
                Dim op As New PerimeterOperation(clipper, input)
                op.Execute()
                Return op
            End Function

            Public Function Execute() As Boolean
                ClearResults()

                For Each shape In Input
                    ' Each shape is made clockwise before it is added; the loop stops as soon as
                    ' any errors exist, leaving later shapes unadded.
                    _errors.AddRange(EdgeFactory.OrientEdges(shape, ShapeEdgeOrientation.Clockwise))
                    _errors.AddRange(_clipper.AddPath(shape, ClipperLib.PolyType.ptSubject))
                    If _errors.Count > 0 Then Return False
                Next

                ' Nonzero fill merges overlapping clockwise shapes; a union giving several pieces
                ' or holes fails with ClipperActionInvalidResult.
                Dim solution = _clipper.Execute(ClipperLib.ClipType.ctUnion, ClipperLib.PolyFillType.pftNonZero)
                If solution IsNot Nothing AndAlso solution.Count = 1 Then
                    _result = solution.First
                Else
                    _errors.Add(ParadigmClipperError.ClipperActionInvalidResult)
                End If

                ' True only when no stage gathered an error.
                Return Errors.Count = 0
            End Function

            Public Sub ClearResults()
                _result = Nothing
                _errors.Clear()
                ' Clearing the clipper also drops its stored inputs and errors, so each Execute
                ' starts from empty.
                _clipper.Clear()
            End Sub

            Public Sub Clear()
                ClearResults()
                ' Input is Nothing afterward, so it must be set again before Execute.
                Me.Input = Nothing
            End Sub

        End Class

    End Class

End Namespace
