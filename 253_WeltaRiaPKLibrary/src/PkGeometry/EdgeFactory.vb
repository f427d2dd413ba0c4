' Turns drawing geometry into LineEdge and ArcEdge objects on an integer grid, using the scale
' factor of an IClipperScale. The geometry can be point pairs, region items, draw primes,
' parametric components, windows or mulls, and closed shapes can also be rebuilt from integer
' point paths. Point-based overloads convert to IntPoint and end in the two IntPoint overloads,
' while the container builders recurse down through the prime, region and component builders. For
' a path, BuildEdges recovers arcs by matching path points against source arc polylines, and
' MergeContinuousArcs then joins neighbouring compatible arcs. OrientEdges chains a closed shape
' end to start, fixes its winding, can rotate it to start at the lower-left point and sets the
' direction of each edge type, reversing edge objects in place.
Imports WeltaRia.PKLibrary.ClipperLib
Imports WeltaRia.PKLibrary.SharedLibrary
Imports DorroTo.RenderControl
Imports System.Drawing

Namespace PkGeometry
Public Module EdgeFactory

#Region "Single Edge Builders"

    ''' <summary>
    ''' AEdge is itself usable as an IClipperScale, since BuildEdge(edge) passes an edge where
    ''' scaleData is expected.
    ''' </summary>
    Public Function BuildEdge(ByVal startPoint As IntPoint, ByVal endPoint As IntPoint, ByVal scaleData As IClipperScale) As LineEdge
        Return New LineEdge(startPoint, endPoint, scaleData)
    End Function

    ''' <summary>
    ''' Floating points are converted with ScaleFactor through ToPointInt before the IntPoint
    ''' overload runs.
    ''' </summary>
    Public Function BuildEdge(ByVal startPoint As PointF, ByVal endPoint As PointF, ByVal scaleData As IClipperScale) As LineEdge
        Return BuildEdge(startPoint.ToPointInt(scaleData.ScaleFactor), endPoint.ToPointInt(scaleData.ScaleFactor), scaleData)
    End Function

    Public Function BuildEdge(ByVal startPoint As PointD, ByVal endPoint As PointD, ByVal scaleData As IClipperScale) As LineEdge
        Return BuildEdge(startPoint.ToPointInt(scaleData.ScaleFactor), endPoint.ToPointInt(scaleData.ScaleFactor), scaleData)
    End Function

    ''' <summary>
    ''' Clockwise picks which way the arc runs from start to end, so equal start and end points
    ''' describe a full circle, as the pure-arc path case and OrientEdges use it.
    ''' </summary>
    Public Function BuildEdge(ByVal centerPoint As IntPoint, ByVal startPoint As IntPoint, ByVal endPoint As IntPoint, ByVal clockwise As Boolean, ByVal scaleData As IClipperScale) As ArcEdge
        Return New ArcEdge(centerPoint, startPoint, endPoint, clockwise, scaleData)
    End Function

    Public Function BuildEdge(ByVal centerPoint As PointF, ByVal startPoint As PointF, ByVal endPoint As PointF, ByVal clockwise As Boolean, ByVal scaleData As IClipperScale) As ArcEdge
        Return BuildEdge(centerPoint.ToPointInt(scaleData.ScaleFactor), startPoint.ToPointInt(scaleData.ScaleFactor), endPoint.ToPointInt(scaleData.ScaleFactor), clockwise, scaleData)
    End Function

    Public Function BuildEdge(ByVal centerPoint As PointD, ByVal startPoint As PointD, ByVal endPoint As PointD, ByVal clockwise As Boolean, ByVal scaleData As IClipperScale) As ArcEdge
        Return BuildEdge(centerPoint.ToPointInt(scaleData.ScaleFactor), startPoint.ToPointInt(scaleData.ScaleFactor), endPoint.ToPointInt(scaleData.ScaleFactor), clockwise, scaleData)
    End Function

    ''' <summary>
    ''' Returns Nothing for a null item, for a line or arc under the length tolerances, and for any
    ''' other item type, so callers must filter out Nothing.
    ''' </summary>
    Public Function BuildEdge(ByVal regionItem As Primes.DrawRegion.RegionItem, ByVal scaleData As IClipperScale) As AEdge
        If regionItem Is Nothing Then _
            Return Nothing

        Select Case regionItem.Type
            Case Primes.DrawRegion.RegionType.Line
                Dim prime = DirectCast(regionItem.Item, Primes.DrawRegion.RegionLine)

                ' Both axes use a tolerance of 0.001, so (0,0)-(0.0005,0) counts as having no
                ' length and yields Nothing.
                If LineHasLength(prime.X1, prime.Y1, prime.X2, prime.Y2) Then
                    Return BuildEdge(New PointD(prime.X1, prime.Y1), _
                                     New PointD(prime.X2, prime.Y2), _
                                     scaleData)
                End If
            Case Primes.DrawRegion.RegionType.Arc
                Dim prime = DirectCast(regionItem.Item, Primes.DrawRegion.RegionArc)
                ' ArcPrime undoes the vertical flip of the stored angles before any point is
                ' computed from them.
                Dim arc As New ArcPrime(prime)

                If ArcHasLength(arc) Then _
                    Return BuildEdge(arc, scaleData)
        End Select

        Return Nothing
    End Function

    ''' <summary>
    ''' Copies an edge into a new object with the same endpoints, plus the same center and direction
    ''' for arcs, passing the source edge as scaleData.
    ''' </summary>
    Public Function BuildEdge(ByVal edge As AEdge) As AEdge
        Dim arc As ArcEdge = TryCast(edge, ArcEdge)
        If arc IsNot Nothing Then
            Return BuildEdge(arc.CenterPoint, arc.StartPoint, arc.EndPoint, arc.IsClockwise, arc)
        End If

        Return BuildEdge(edge.StartPoint, edge.EndPoint, edge)
    End Function

    ''' <summary>
    ''' Expands one draw prime into zero or more edges; unsupported prime types and degenerate
    ''' shapes give an empty list rather than Nothing.
    ''' </summary>
    Public Function BuildEdge(ByVal prime As Primes.ADrawItems, ByVal scaleData As IClipperScale) As List(Of AEdge)
        Dim arcEdgeList As New List(Of AEdge)
        Dim arcEdge As AEdge = Nothing
        If IsNothing(prime) Then Return arcEdgeList

        Select Case prime.PrimeType
            Case Primes.PrimeTypes.DrawLine
                If LineHasLength(prime.X1, prime.Y1, prime.X2, prime.Y2) Then
                    arcEdge = BuildEdge(New PointF(prime.X1, prime.Y1), _
                                        New PointF(prime.X2, prime.Y2), _
                                        scaleData)
                    If arcEdge IsNot Nothing Then _
                        arcEdgeList.Add(arcEdge)
                End If
            Case Primes.PrimeTypes.DrawArc
                Dim temparc = DirectCast(prime, Primes.DrawArc)
                Dim arc As New ArcPrime(temparc)
                If ArcHasLength(arc) Then
                    arcEdge = BuildEdge(arc, scaleData)
                    If arcEdge IsNot Nothing Then _
                        arcEdgeList.Add(arcEdge)
                End If
            Case Primes.PrimeTypes.DrawRectangle
                Dim square = DirectCast(prime, Primes.DrawRectangle)
                ' Needs both width and height above 0.001, then emits four lines
                ' (X1,Y1)→(X1,Y2)→(X2,Y2)→(X2,Y1)→(X1,Y1), each starting where the previous one
                ' ends, so the result is already a closed, ordered loop.
                If Math.Abs(square.Width) > 0.001 AndAlso Math.Abs(square.Height) > 0.001 Then
                    arcEdgeList.Add(BuildEdge(New PointF(prime.X1, prime.Y1), _
                                              New PointF(prime.X1, prime.Y2), _
                                              scaleData))
                    arcEdgeList.Add(BuildEdge(New PointF(prime.X1, prime.Y2), _
                                              New PointF(prime.X2, prime.Y2), _
                                              scaleData))
                    arcEdgeList.Add(BuildEdge(New PointF(prime.X2, prime.Y2), _
                                              New PointF(prime.X2, prime.Y1), _
                                              scaleData))
                    arcEdgeList.Add(BuildEdge(New PointF(prime.X2, prime.Y1), _
                                              New PointF(prime.X1, prime.Y1), _
                                              scaleData))
                End If

            ' Region items are converted in order, and items that BuildEdge(RegionItem) rejects
            ' are dropped.
            Case Primes.PrimeTypes.DrawRegion
                Dim reg = DirectCast(prime, Primes.DrawRegion)
                For Each item As Primes.DrawRegion.RegionItem In reg.RegionItems
                    arcEdge = BuildEdge(item, scaleData)
                    If arcEdge IsNot Nothing Then arcEdgeList.Add(arcEdge)
                Next
        End Select

        Return arcEdgeList
    End Function

    ''' <summary>
    ''' Throws ArgumentNullException for a Nothing adp, unlike the window and mull overloads, which
    ''' return Nothing.
    ''' </summary>
    Public Function BuildEdges(ByVal adp As AAdvacnedDrawingParametric, ByVal scaleData As IClipperScale) As IEnumerable(Of AEdge)
        Return GenerateFromAdp(adp, scaleData)
    End Function

    ''' <summary>
    ''' Region components are flattened recursively, so nested regions produce one flat list in
    ''' component order.
    ''' </summary>
    Public Function BuildEdge(ByVal component As IComponent, ByVal scaleData As IClipperScale) As List(Of AEdge)
        Dim edgeList As New List(Of AEdge)(1)
        If component Is Nothing Then Return edgeList

        Select Case component.ComponentType
            Case ComponentTypes.Line
                If LineHasLength(component.StartPoint.X, component.StartPoint.Y, component.EndPoint.X, _
                    component.EndPoint.Y) Then edgeList.Add(BuildEdge(component.StartPoint, component.EndPoint, _
                                                                       scaleData))
            Case ComponentTypes.Radius
                Dim rad = DirectCast(component, RadiusComponent)
                ' The arc direction comes from the sign of SweepAngle: a negative sweep means
                ' clockwise.
                If ArcHasLength(rad.CenterPoint, rad.Radius, New Angle(rad.StartAngle, True), _
                                New Angle(rad.EndAngle, True)) Then edgeList.Add(BuildEdge(rad.CenterPoint, rad.StartPoint, _
                                                                                     rad.EndPoint, rad.SweepAngle < 0.0, _
                                                                                     scaleData))
            Case ComponentTypes.Region
                For Each cmp In DirectCast(component, RegionComponent).Components
                    edgeList.AddRange(BuildEdge(cmp, scaleData))
                Next
        End Select

        Return edgeList
    End Function

#End Region

#Region "Multi-Edge Builders"

    ''' <summary>
    ''' Returns Nothing rather than an empty sequence for a missing unit; BuildCollectionsOfEdges
    ''' adds that Nothing as a shape.
    ''' </summary>
    Public Function BuildEdges(ByVal unit As AWindow, ByVal scaleData As IClipperScale) As IEnumerable(Of AEdge)
        Return If(unit IsNot Nothing, GenerateFromUnit(unit, scaleData), Nothing)
    End Function

    ''' <summary>
    ''' Produces one shape per window in input order, followed by one shape per qualifying mull
    ''' gathered from all windows.
    ''' </summary>
    Public Function BuildCollectionsOfEdges(ByVal units As ICollection(Of AWindow), ByVal scaleData As IClipperScale) As IList(Of IEnumerable(Of AEdge))
        Dim shapes As New List(Of IEnumerable(Of AEdge))(units.Count * 2)

        Dim allMulls As New List(Of Mull)
        For Each unit In units
            shapes.Add(BuildEdges(unit, scaleData))
            allMulls.AddRange(MullSearchHelpers.GetAllWindowMulls(unit))
        Next

        ' Distinct drops mulls reached through several windows, using the Mull type's equality.
        ' The filter keeps mulls with a definite type and a positive Value that
        ' IncludeMullInOuterSegment accepts for this set of windows.
        Dim mulls = allMulls.Distinct.Where( _
            Function(m) m.MullType <> MullTypes.Indefinite AndAlso _
                        m.Value > 0.0F AndAlso CalcComLengthHelpers.IncludeMullInOuterSegment(units, m))

        For Each mull In mulls
            shapes.Add(BuildEdges(mull, scaleData))
        Next

        Return shapes
    End Function

    Public Function BuildEdges(ByVal mull As Mull, ByVal scaleData As IClipperScale) As IEnumerable(Of AEdge)
        Return If(mull IsNot Nothing, GenerateFromMull(mull, scaleData), Nothing)
    End Function

    ''' <summary>
    ''' Rebuilds a closed shape from an integer polygon that wraps from the last point back to the
    ''' first. Points lying inside a source arc's polyline become arc edges and the rest become
    ''' lines. Fewer than two points gives Nothing.
    ''' </summary>
    Friend Function BuildEdges(ByVal path As IEnumerable(Of IntPoint), ByVal sourceArcs As IEnumerable(Of ArcEdge), ByVal settings As IClipperScale) As IEnumerable(Of AEdge)
        If path Is Nothing OrElse path.Count < 2 Then Return Nothing

        Dim arcLookup As New Dictionary(Of IntPoint, List(Of ArcEdge))(path.Count)
        Dim qcopy As New LinkedList(Of IntPoint)(path)
        Dim runner = qcopy.First
        If sourceArcs.Count > 0 Then
            Do While runner IsNot Nothing
                For Each sArc In sourceArcs
                    If sArc.PolyPath.Contains(runner.Value) Then
                        ' A point is an arc point only when the run of previous, point and next
                        ' (wrapping) passes PolyPath.Contains with exact comparison. An arc's end
                        ' point usually fails this because one neighbour lies off the arc, so it
                        ' stays linear and can open or close an arc edge.
                        If sArc.PolyPath.Contains({runner.PreviousWrap.Value, runner.Value, runner.NextWrap.Value}, IntPointEqualityComparer.Exact) Then
                            ' A point can match several source arcs; all are kept, and the first
                            ' one drives the later arc building.
                            If Not arcLookup.ContainsKey(runner.Value) Then arcLookup(runner.Value) = New List(Of ArcEdge)
                            arcLookup(runner.Value).Add(sArc)
                        End If
                    End If
                Next

                runner = runner.Next
            Loop
        End If

        Dim edges As New List(Of AEdge)(path.Count)
        ' Linear points are the path points with no matching arc.
        Dim linearPoints = qcopy.Except(arcLookup.Keys).ToList

        ' Every point lies on an arc, so the path is taken as one full circle from the first key
        ' back to itself. This happens only when all matched arcs share the first arc's center
        ' within its PointTolerance; otherwise no edges are produced.
        If linearPoints.Count = 0 Then
            'purely arc
            Dim arc = arcLookup.Values.First.First
            If arcLookup.Values.SelectMany(Function(x) x.Select(Function(a) a.CenterPoint)).All(Function(ap) arc.CenterPoint.CloseTo(ap, arc.PointTolerance)) Then
                edges.Add(BuildEdge(arc.CenterPoint, arcLookup.Keys.First, arcLookup.Keys.First, arc.IsClockwise, settings))
            End If
        Else
            'mix of line and arcs.
            Dim startPointLinear As LinkedListNode(Of IntPoint) = Nothing
            'Find first point in shape with adjacent linear
            runner = qcopy.First
            Do
                ' The walk starts at the first linear point so that the loop's seam does not fall
                ' inside an arc.
                If startPointLinear Is Nothing AndAlso linearPoints.Contains(runner.Value) Then startPointLinear = runner
                If startPointLinear Is Nothing Then runner = runner.NextWrap : Continue Do

                Dim associatedArcs As List(Of ArcEdge) = Nothing
                ' When the next point is an arc point, an arc edge is opened at the current point.
                If arcLookup.TryGetValue(runner.NextWrap.Value, associatedArcs) Then
                    Dim arc = associatedArcs.First

                    Dim arcThroughPoints As New List(Of IntPoint)
                    ' Points are consumed while they are arc points with some arc that CanMerge
                    ' accepts against the opening arc, and the first point that fails becomes the
                    ' arc's end. Example: A linear, B and C on one arc, D linear gives arc A→D;
                    ' then line D→A returns to A and the loop ends.
                    Do
                        arcThroughPoints.Add(runner.Value)
                        runner = runner.NextWrap
                    Loop While arcLookup.TryGetValue(runner.Value, associatedArcs) AndAlso associatedArcs.Any(Function(subArc) CanMerge(arc, subArc))

                    edges.Add(BuildEdge(arc.CenterPoint, arcThroughPoints.First, runner.Value, arc.IsClockwise, settings))
                Else
                    ' A plain step between two points with no arc gives a single line.
                    edges.Add(BuildEdge(runner.Value, runner.NextWrap.Value, settings))
                    runner = runner.NextWrap
                End If

            Loop While startPointLinear Is Nothing OrElse startPointLinear IsNot runner
        End If


        ' Edges is passed ByRef and may come back as a new list.
        MergeContinuousArcs(edges, sourceArcs)

        Return edges
    End Function

    ''' <summary>
    ''' Makes two passes over a linked copy and replaces shape with the result. The first pass
    ''' restores flat source arcs that came out as single lines; the second fuses neighbouring
    ''' compatible arcs, wrapping from the last edge to the first. Nothing runs unless the shape
    ''' already holds at least two arcs, so shapes with one or no arcs keep their lines as they are.
    ''' </summary>
    Private Sub MergeContinuousArcs(ByRef shape As List(Of AEdge), ByVal sourceArcs As IEnumerable(Of ArcEdge))
        If shape.OfType(Of ArcEdge).Count < 2 Then Exit Sub

        Dim qcopy As New LinkedList(Of AEdge)(shape)
        Dim runner = qcopy.First
        Do While runner IsNot Nothing
            Dim curLine = TryCast(runner.Value, LineEdge)

            If curLine IsNot Nothing Then
                ' A line matches a source arc when both endpoints are close under the line's
                ' tolerance and every through point of the arc lies on the line. Such an arc is
                ' too shallow to leave separate path points, so the line becomes an arc with the
                ' source's center and direction but the line's endpoints.
                Dim originArc = sourceArcs.FirstOrDefault(Function(a) a.StartPoint.CloseTo(curLine.StartPoint, curLine) AndAlso
                                                            a.EndPoint.CloseTo(curLine.EndPoint, curLine))

                If originArc IsNot Nothing Then
                    If originArc.ThroughPoints.All(Function(p) curLine.PointOnEdge(p)) Then
                        runner.Value = BuildEdge(originArc.CenterPoint, curLine.StartPoint, curLine.EndPoint, originArc.IsClockwise, curLine)
                    End If
                End If
            End If

            runner = runner.Next
        Loop

        runner = qcopy.First
        Do While runner IsNot Nothing
            Dim merge = True
            Dim curArc = TryCast(runner.Value, ArcEdge)
            ' This guard stops the last remaining arc from merging with itself once everything has
            ' been fused into one node.
            If curArc IsNot Nothing AndAlso runner IsNot runner.NextWrap Then
                Dim nextArc = TryCast(runner.NextWrap.Value, ArcEdge)
                ' The merged arc keeps curArc's center, direction and start and takes nextArc's
                ' end. Arcs P→Q, Q→R and R→S on one circle collapse to P→S over successive
                ' iterations, because the runner does not advance after a merge.
                If CanMerge(curArc, nextArc) Then
                    runner.Value = BuildEdge(curArc.CenterPoint, curArc.StartPoint, _
                                             nextArc.EndPoint, curArc.IsClockwise, _
                                             curArc)
                    ' Removes by value, taking out the first node that holds that edge.
                    qcopy.Remove(nextArc)
                    'If the runner is also removed then just do not increment the value.  
                    'The next call to NextWrap will be correct.  Set merge to false to prevent
                    'it from being incremented twice
                    merge = False
                End If
            End If

            If merge Then runner = runner.Next
        Loop

        shape = qcopy.ToList
    End Sub

    ''' <summary>
    ''' Requires equal radius within curArc.AxisTolerance, a close center under curArc's tolerance
    ''' and the same direction. It does not check that the arcs touch, so callers pass only
    ''' neighbours. A null first arc throws; a null second arc, as when the next edge is a line,
    ''' gives False.
    ''' </summary>
    Private Function CanMerge(ByVal curArc As ArcEdge, ByVal otherArc As ArcEdge) As Boolean
        If curArc Is Nothing Then Throw New ArgumentNullException

        Dim merge = otherArc IsNot Nothing
        merge = merge AndAlso otherArc.Radius.EqualWithinTolerance(curArc.Radius, curArc.AxisTolerance)
        merge = merge AndAlso otherArc.CenterPoint.CloseTo(curArc.CenterPoint, curArc)
        merge = merge AndAlso curArc.IsClockwise = otherArc.IsClockwise

        Return merge
    End Function

    ''' <summary>
    ''' With no source arcs every point is linear, giving one line per consecutive pair plus the
    ''' closing line. Three points give three lines, and two points give a line there and back.
    ''' </summary>
    Friend Function BuildLineEdges(ByVal path As IEnumerable(Of IntPoint), ByVal scaleData As IClipperScale) As IEnumerable(Of AEdge)
        Return BuildEdges(path, New ArcEdge() {}, scaleData)
    End Function


#End Region

#Region "Edge Orientation"


    ''' <summary>
    ''' Returns a list of errors, where an empty list means success. Edge objects are reversed in
    ''' place, and edges may be replaced by a new sequence, which is why it is ByRef.
    ''' </summary>
    Public Function OrientEdges(ByRef edges As IEnumerable(Of AEdge), ByVal orientation As ShapeEdgeOrientation) As IList(Of ParadigmClipperError)
        If edges Is Nothing Then Throw New ArgumentNullException("edges")
        If orientation Is Nothing Then Throw New ArgumentNullException("orientation")

        Dim errors As New List(Of ParadigmClipperError)

        ' A lone arc is accepted only as a closed circle; just its direction is set, and the
        ' method returns without the later checks.
        If edges.Count = 1 AndAlso TypeOf edges(0) Is ArcEdge Then
            Dim singleArc = DirectCast(edges(0), ArcEdge)
            If singleArc.StartPoint.CloseTo(singleArc.EndPoint, singleArc) Then
                If orientation.ClockwiseArc AndAlso Not singleArc.IsClockwise Then
                    'Single arc for shape as circle and it is counterclockwise
                    singleArc.Reverse()
                ElseIf Not orientation.ClockwiseArc AndAlso singleArc.IsClockwise Then
                    'Single arc for shape as circle and it is clockwise
                    singleArc.Reverse()
                End If

                Return New ParadigmClipperError() {}
            Else
                errors.Add(ParadigmClipperError.InvalidEdgeCollection)
            End If
        ElseIf edges.Count < 2 Then
            errors.Add(ParadigmClipperError.InvalidEdgeCollection)
        End If

        If errors.Count > 0 Then Return errors

        'First make sure the edges are connected
        Dim lastIndex = edges.Count - 1
        ' Starting with the last edge as predecessor, each edge is checked against the one before
        ' it around the loop; an edge whose end touches the predecessor's end is reversed in
        ' place.
        Dim previousIndex = lastIndex
        For index = 0 To lastIndex
            If edges(previousIndex).EndPoint.CloseTo(edges(index).StartPoint, edges(index)) Then
                'No need to flip the current edge.
            ElseIf edges(previousIndex).EndPoint.CloseTo(edges(index).EndPoint, edges(index)) Then
                edges(index).Reverse()
                'Closing the aperture
            ElseIf index = 0 AndAlso edges(previousIndex).StartPoint.CloseTo(edges(index).EndPoint, edges(index)) Then
                edges(index).Reverse()
            Else
                ' Checking continues through the remaining edges, so several DisconnectedEdges
                ' errors can be reported.
                errors.Add(ParadigmClipperError.DisconnectedEdges)
                'something is really messed up
            End If

            previousIndex = index
        Next

        If errors.Count > 0 Then Return errors

        ' Validation runs only on a shape whose edges now chain end to start.
        Dim validationErrors = ParadigmClipper.Validate(edges)
        errors.AddRange(validationErrors)
        If errors.Count > 0 Then Return errors

        'Make sure the shape is consistantly oriented
        Dim windingSum As Short = 0
        previousIndex = lastIndex
        Dim previous As LineEdge
        Dim current As LineEdge
        For i = 0 To lastIndex
            previous = TryCast(edges(previousIndex), LineEdge)
            current = TryCast(edges(i), LineEdge)

            ' Arc chords are built with the arc itself as the scale source.
            If previous Is Nothing Then previous = BuildEdge(edges(previousIndex).StartPoint, edges(previousIndex).EndPoint, edges(previousIndex))
            If current Is Nothing Then current = BuildEdge(edges(i).StartPoint, edges(i).EndPoint, edges(i))

            windingSum += IntPoint.SignOfCross(current.Dx, current.Dy, previous.Dx, previous.Dy)
            previousIndex = i
        Next

        'need this for a special case.  We will sum the direction of all the arcs.

        If windingSum = 0 Then windingSum += CShort(DirectCast(edges.OfType(Of ArcEdge)(), IEnumerable(Of ArcEdge)).Sum(Function(e) CInt(IIf(e.IsClockwise, 1, -1))))


        ' A zero sum is settled by counting arcs, +1 per clockwise arc and −1 per counterclockwise
        ' one. An example is a half-disc, where the arc's chord and the diameter are collinear and
        ' opposite. Reversing flips both the order and each edge, so the chain stays connected
        ' while running the other way.
        If (windingSum > 0 AndAlso Not orientation.ClockwiseShape) OrElse (windingSum < 0 AndAlso orientation.ClockwiseShape) Then
            'Just reverse it to make sure it is correct
            edges = edges.Reverse
            For Each edge In edges
                edge.Reverse()
            Next
        End If

        'Adjust start point if necesesary 
        If orientation.FromLowerLeft Then
            'Need to find the lower left most point
            Dim startPoint = ParadigmClipper.GetLeftBottomPoint(edges.Select(Function(e) e.StartPoint()), edges.First())

            'Shift the array to start with the lowest leftmost point
            Dim count = edges.Count
            ' Rotation stops after count steps; if no edge start exactly equals the chosen point,
            ' the order ends where it began.
            Dim index = 0
            Dim q As New Queue(Of AEdge)(edges)
            Do While index < count AndAlso Not q.Peek().StartPoint().Equals(startPoint)
                q.Enqueue(q.Dequeue)
                index += 1
            Loop
            ' Edges becomes a List, so later indexing works on a materialised copy.
            edges = q.ToList()
        End If

        ' After winding, every edge runs in the shape's direction, and each flag gives the wanted
        ' direction for its edge type. Edges whose flag disagrees are reversed without reordering,
        ' so they then run against the chain. The exact GetType test leaves subclasses of LineEdge
        ' and ArcEdge untouched.
        If orientation.ClockwiseShape Then
            'Check for correct arc/line combos
            If Not orientation.ClockwiseArc OrElse Not orientation.ClockwiseLine Then
                For i = 0 To lastIndex
                    If edges(i).GetType() = GetType(LineEdge) AndAlso Not orientation.ClockwiseLine Then
                        edges(i).Reverse()
                    ElseIf edges(i).GetType() = GetType(ArcEdge) AndAlso Not orientation.ClockwiseArc Then
                        edges(i).Reverse()
                    End If
                Next
            End If
        ElseIf Not orientation.ClockwiseShape Then
            If orientation.ClockwiseArc OrElse orientation.ClockwiseLine Then
                For i = 0 To lastIndex
                    If edges(i).GetType() = GetType(LineEdge) AndAlso orientation.ClockwiseLine Then
                        edges(i).Reverse()
                    ElseIf edges(i).GetType() = GetType(ArcEdge) AndAlso orientation.ClockwiseArc Then
                        edges(i).Reverse()
                    End If
                Next
            End If
        End If

        ' Every earlier failure has already returned, so this list is empty here.
        Return errors
    End Function

    ''' <summary>
    ''' Orients each shape on its own and collects every error; a failing shape does not stop the
    ''' rest. Shapes is replaced by a new list holding each resulting sequence, including partly
    ''' adjusted ones.
    ''' </summary>
    Public Function OrientEdgesForEachShape(ByRef shapes As IEnumerable(Of IEnumerable(Of AEdge)), ByVal orientation As ShapeEdgeOrientation) As IList(Of ParadigmClipperError)
        Dim errors As New List(Of ParadigmClipperError)

        Dim altShapes As New List(Of IEnumerable(Of AEdge))
        Dim tempShape As IEnumerable(Of AEdge)
        For Each shape In shapes
            tempShape = shape
            errors.AddRange(OrientEdges(tempShape, orientation))
            altShapes.Add(tempShape)
        Next

        shapes = altShapes
        Return errors
    End Function

#End Region

#Region "Private Methods"

#Region "Single Prime Generators"

    ''' <summary>
    ''' Holds a prime arc as a center, a radius and start and end angles in the orientation the edge
    ''' builders expect.
    ''' </summary>
    Private Class ArcPrime
        Public Sub New(ByVal arc As Primes.DrawRegion.RegionArc)
            Radius = Convert.ToDouble(arc.Radius)
            CenterPoint = New PointD(Convert.ToDouble(arc.CenterX), Convert.ToDouble(arc.CenterY))
            StartAngle = New Angle(Convert.ToDouble(arc.StartAngle), False)
            EndAngle = New Angle(Convert.ToDouble(arc.EndAngle), False)
            UnDoVerticalFlip()
        End Sub

        Public Sub New(ByVal arc As Primes.DrawArc)
            Radius = Convert.ToDouble(arc.Radius)
            CenterPoint = New PointD(Convert.ToDouble(arc.CenterX), Convert.ToDouble(arc.CenterY))
            StartAngle = New Angle(arc.StartAngle, False)
            EndAngle = New Angle(arc.EndAngle, False)
            UnDoVerticalFlip()
        End Sub

        Public Property StartAngle As Angle
        Public Property EndAngle As Angle
        Public ReadOnly Property SweepAngle As Angle
            Get
                Return EndAngle - StartAngle
            End Get
        End Property
        Public Property CenterPoint As PointD
        Public Property Radius As Double

        ''' <summary>
        ''' Mirrors the angles vertically, reading the stored EndAngle as a sweep. Example: start
        ''' 0.5 with sweep 1.0 becomes start 2π−1.5 ≈ 4.783 and end ≈ 5.783, keeping the sweep. A
        ''' sweep within 0.0002 of a full turn becomes exactly ±2π from the new start.
        ''' </summary>
        Private Sub UnDoVerticalFlip()
            ' This line must come before EndAngle is reassigned, because it reads the sweep still
            ' stored there.
            StartAngle = (Math.PI * 2) - StartAngle - EndAngle

            If Math.Abs(EndAngle.Radians) + 0.0002 >= (Math.PI * 2) Then
                'Full circle
                If EndAngle > 0.0 Then
                    EndAngle = StartAngle + (Math.PI * 2)
                Else
                    EndAngle = StartAngle - (Math.PI * 2)
                End If
            Else
                EndAngle = StartAngle + EndAngle
            End If
        End Sub
    End Class

    ''' <summary>
    ''' A line has no length when both coordinate differences are within 0.001.
    ''' </summary>
    Private Function LineHasLength(ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double) As Boolean
        Return Not (x1.EqualWithinTolerance(x2, 0.001) AndAlso y1.EqualWithinTolerance(y2, 0.001))
    End Function

    ''' <summary>
    ''' The radius must exceed 0.001. A sweep above 0.0001 radians is enough on its own; otherwise
    ''' the chord decides, so radius 100 with sweep 0.00005 gives endpoints about 0.005 apart and
    ''' still passes.
    ''' </summary>
    Private Function ArcHasLength(ByVal centerPoint As PointD, ByVal radius As Double, ByVal startAngle As Angle, ByVal endAngle As Angle) As Boolean
        If radius > 0.001 Then
            If Math.Abs((endAngle - startAngle).Radians) > 0.0001 Then Return True

            Dim startPoint As PointD = centerPoint.GetPoint(radius, startAngle.Radians)
            Dim endPoint As PointD = centerPoint.GetPoint(radius, endAngle.Radians)

            Return LineHasLength(startPoint.X, startPoint.Y, endPoint.X, endPoint.Y)
        End If

        Return False
    End Function

    Private Function ArcHasLength(ByVal arcPrime As ArcPrime) As Boolean
        Return ArcHasLength(arcPrime.CenterPoint, arcPrime.Radius, arcPrime.StartAngle, arcPrime.EndAngle)
    End Function

    Private Function BuildEdge(ByVal arc As ArcPrime, ByVal scaleData As IClipperScale) As ArcEdge
        ' Start and end points are computed from the unscaled center, radius and angles and only
        ' then scaled; a negative sweep gives a clockwise arc.
        Dim start = arc.CenterPoint.ToPointInt(scaleData.ScaleFactor)
        Dim clock = arc.SweepAngle.Radians < 0.0
        Return BuildEdge(start, _
                         arc.CenterPoint.GetPoint(arc.Radius, arc.StartAngle.Radians).ToPointInt(scaleData.ScaleFactor), _
                         arc.CenterPoint.GetPoint(arc.Radius, arc.EndAngle.Radians).ToPointInt(scaleData.ScaleFactor), _
                         clock, _
                         scaleData)
    End Function

#End Region

#Region "Path Generation"

    ''' <summary>
    ''' Rotates the queue: with queue [B, C] and current A, the queue becomes [C, A], current B and
    ''' next C. Peek throws if the queue was empty on entry.
    ''' </summary>
    Private Sub MoveNext(ByVal queue As Queue(Of IntPoint), _
                         ByRef current As IntPoint, _
                         ByRef [next] As IntPoint)

        queue.Enqueue(current)
        current = queue.Dequeue()
        [next] = queue.Peek()
    End Sub

#End Region

#Region "Shape Generation"

    ''' <summary>
    ''' Prefers a valid ADP; otherwise uses the frame layer's primes when the limits have a positive
    ''' size; otherwise returns an empty array, so the result is never Nothing.
    ''' </summary>
    Private Function GenerateFromUnit(ByVal unit As AWindow, ByVal scaleData As IClipperScale) As ICollection(Of AEdge)
        Dim adp = DirectCast(unit.ADP, AAdvacnedDrawingParametric)
        If adp IsNot Nothing AndAlso adp.ValidForDrawing() Then
            Return GenerateFromAdp(adp, scaleData)
        ElseIf unit.oPC.Limits.Width > 0.0F AndAlso unit.oPC.Limits.Height > 0.0F Then
            Dim layer = DrawingHelpers.GetFrameLayer(unit)
            If layer IsNot Nothing Then _
                Return GenerateFromPrimes(layer.oPrimes.OfType(Of Primes.ADrawItems), scaleData)
        End If

        Return New AEdge() {}
    End Function

    Private Function GenerateFromMull(ByVal mull As Mull, ByVal scaleData As IClipperScale) As ICollection(Of AEdge)
        Dim adp = DirectCast(mull.ADP, AAdvacnedDrawingParametric)
        If adp IsNot Nothing AndAlso adp.ValidForDrawing() Then
            Return GenerateFromAdp(adp, scaleData)
        ElseIf mull.oPC.Limits.Width > 0.0F AndAlso mull.oPC.Limits.Height > 0.0F Then
            Dim primeCollection = mull.oPC.oPrimes
            ' Falls back to the first layer's primes when the mull holds no primes directly.
            If primeCollection.Count = 0 AndAlso mull.oPC.oLayers.Count <> 0 Then primeCollection = DirectCast(mull.oPC.oLayers(0), Primes.LayerContainer).oPrimes
            If primeCollection.Count <> 0 Then _
                Return GenerateFromPrimes(primeCollection.OfType(Of Primes.ADrawItems), scaleData)
        End If

        Return New AEdge() {}
    End Function

    Private Function GenerateFromPrimes(ByVal primes As IEnumerable(Of Primes.ADrawItems), ByVal scaleData As IClipperScale) As ICollection(Of AEdge)
        ' Each prime adds zero or more edges, kept in prime order.
        Dim edges As New List(Of AEdge)(primes.Count)
        For Each prime In primes
            edges.AddRange(BuildEdge(prime, scaleData))
        Next

        Return edges
    End Function

    Private Function GenerateFromAdp(ByVal adp As AAdvacnedDrawingParametric, ByVal scaleData As IClipperScale) As ICollection(Of AEdge)
        If adp Is Nothing Then Throw New ArgumentNullException("adp")

        ' An ADP that is not valid for drawing yields an empty list instead of an exception.
        Dim arcEdgeList As New List(Of AEdge)(adp.Components.Count)

        If adp.ValidForDrawing Then
            For Each componentPrefab As IComponent In adp.Components
                arcEdgeList.AddRange(BuildEdge(componentPrefab, scaleData))
            Next
        End If

        Return arcEdgeList
    End Function

#End Region

#End Region
End Module
End Namespace
