' Holds offset helpers and carve operations for a drawing shape made of line and arc components.
' The two GetBestOffsetIntersectionPoints overloads narrow the crossings between an arc and a line
' to a single point. They decide which crossing to keep by looking up the source arc in the
' raw-to-source map and comparing angles around its centre. GetPointFromMagnitude and the two
' validity checks help pick points and reject an offset shape that is empty, open, or whose lines
' turned or arcs flipped direction. GetIntersectionObject builds the overlap of two shapes by
' collecting, deduplicating and ordering boundary points on every component of both, then joining
' them in pairs. GetCarvedObject applies carving against several shapes one after another.
Imports ZALDETIA.DataAccessInterface
Imports System.ComponentModel
Imports ZALDETIA.ClassLibrary
Imports ZALDETIA.Interface
Imports ZALDETIA.CommonLibrary
Imports System.Xml.Serialization
Imports ZALDETIA.SharedLibrary


Partial Public MustInherit Class AAdvacnedDrawingParametric
    Inherits WeltaRia.ASerializableADP

#Region "Offset Helper Functions"
    ''' <summary>
    ''' Reduces the points where nextPrime meets the arc before it to one. previousPrime must be a
    ''' key of rawToSourceComponent, or the lookup throws. When the line runs parallel or opposite
    ''' to the source arc's chord, the point farthest from the line's start wins. Otherwise points
    ''' are ranked by their angle around the source arc's centre, measured from its start angle.
    ''' With no intersections an empty list comes back; once a point is chosen, the list holds only
    ''' that point.
    ''' </summary>
    Private Function GetBestOffsetIntersectionPoints(previousPrime As RadiusComponent, nextPrime As LineComponent, ByRef rawToSourceComponent As Dictionary(Of IComponent, IComponent)) As List(Of PointD)
        Dim ReturnPoints As List(Of PointD) = nextPrime.GetIntersectionPoints(previousPrime)
        Dim selectedPoint As PointD = PointD.Empty
        Dim innerPrev As RadiusComponent = DirectCast(rawToSourceComponent(previousPrime), RadiusComponent)
        Dim primeDirection As Double = 0
        ' Chord direction of the source arc, from its start point to its end point, used only to
        ' detect a line parallel to that chord.
        Dim sourceComponentDirection As Double = VectorComponent.GetDirection(innerPrev.StartPoint, innerPrev.EndPoint)
        primeDirection = nextPrime.Direction
        ' A direction of 2π is the same heading as 0, so both values are folded to 0 before they
        ' are compared within 0.0001 radians.
        If Math.Abs(primeDirection - MathHelpers.TwoPI) < 0.0001 Then primeDirection = 0
        If Math.Abs(sourceComponentDirection - MathHelpers.TwoPI) < 0.0001 Then sourceComponentDirection = 0

        ' Equal or opposite headings (difference 0 or ±π) count as parallel, and angular ordering
        ' is then not used.
        If Math.Abs(primeDirection - sourceComponentDirection) < 0.0001 Or Math.Abs(primeDirection + Math.PI - sourceComponentDirection) < 0.0001 Or Math.Abs(primeDirection - Math.PI - sourceComponentDirection) < 0.0001 Then
            ' Starts below any distance so the first point is taken; a later point replaces it
            ' only when it is strictly farther from the line's start.
            Dim currentMag As Double = Double.MinValue
            For Each tempPoint As PointD In ReturnPoints
                Dim tempMag As Double = VectorComponent.GetMagnitude(nextPrime.StartPoint, tempPoint)
                If tempMag > currentMag Then
                    currentMag = tempMag
                    selectedPoint = tempPoint
                End If
            Next
        Else
            ' Absolute start angle of the source arc, the reference that every candidate angle is
            ' unwrapped against.
            Dim startAngle As Double = VectorComponent.GetAbsoluteDirection(innerPrev.StartAngle)
            ' Each candidate angle is shifted by 2π so it lies at or past the start angle, and the
            ' smallest is kept, which is the first point met moving along the sweep. Example:
            ' start π, points at π/2 and 3π/2; π/2 becomes about 7.85 while 3π/2 stays 4.71, so
            ' 3π/2 is chosen.
            If innerPrev.SweepAngle > 0 Then   'Sweep should be positive
                Dim currentSmallestDirection As Double = Double.MaxValue
                For Each tempPoint As PointD In ReturnPoints
                    Dim tempDirection As Double = VectorComponent.GetAbsoluteDirection(innerPrev.CenterPoint, tempPoint)

                    ' On a hyper-extended arc the shift goes the other way: angles above the start
                    ' lose 2π, so every candidate sits at or below the start before the smallest
                    ' is taken.
                    If innerPrev.IsHyperExtended Then
                        If tempDirection > startAngle - 0.0001 Then
                            tempDirection -= MathHelpers.TwoPI
                        End If
                    Else
                        ' The 0.0001 tolerance keeps a point lying exactly at the start angle from
                        ' being pushed a full turn away.
                        If tempDirection < startAngle - 0.0001 Then
                            tempDirection += MathHelpers.TwoPI
                        End If
                    End If

                    If tempDirection < currentSmallestDirection Then
                        currentSmallestDirection = tempDirection
                        selectedPoint = tempPoint
                    End If
                Next
            Else
                ' A negative sweep mirrors the positive case: angles are unwrapped to lie at or
                ' below the start and the largest is kept. Here the hyper-extended shift applies
                ' only when the start angle is above 2π.
                Dim currentSmallestDirection As Double = Double.MinValue
                For Each tempPoint As PointD In ReturnPoints
                    Dim tempDirection As Double = VectorComponent.GetAbsoluteDirection(innerPrev.CenterPoint, tempPoint)

                    If innerPrev.IsHyperExtended AndAlso innerPrev.StartAngle > MathHelpers.TwoPI Then
                        If tempDirection < startAngle + 0.0001 Then
                            tempDirection += MathHelpers.TwoPI
                        End If
                    Else
                        If tempDirection > startAngle + 0.0001 Then
                            tempDirection -= MathHelpers.TwoPI
                        End If
                    End If

                    If tempDirection > currentSmallestDirection Then
                        currentSmallestDirection = tempDirection
                        selectedPoint = tempPoint
                    End If
                Next
            End If
        End If
        ' Only a chosen point replaces the list; if none was chosen, the list from
        ' GetIntersectionPoints is returned unchanged.
        If Not selectedPoint = PointD.Empty Then
            ReturnPoints.Clear()
            ReturnPoints.Add(selectedPoint)
        End If

        Return ReturnPoints
    End Function
    ''' <summary>
    ''' Mirror of the previous overload for a line followed by an arc. nextPrime must be a key of
    ''' rawToSourceComponent, and candidates are judged against the source arc's end angle rather
    ''' than its start. In the parallel case the point nearest the line's start is kept rather than
    ''' the farthest.
    ''' </summary>
    Private Function GetBestOffsetIntersectionPoints(previousPrime As LineComponent, nextPrime As RadiusComponent, ByRef rawToSourceComponent As Dictionary(Of IComponent, IComponent)) As List(Of PointD)
        Dim ReturnPoints As List(Of PointD) = nextPrime.GetIntersectionPoints(previousPrime)
        Dim selectedPoint As PointD = PointD.Empty
        Dim innerNext As RadiusComponent = DirectCast(rawToSourceComponent(nextPrime), RadiusComponent)
        Dim primeDirection As Double = 0
        Dim sourceComponentDirection As Double = VectorComponent.GetDirection(innerNext.StartPoint, innerNext.EndPoint)


        primeDirection = previousPrime.Direction
        If Math.Abs(primeDirection - MathHelpers.TwoPI) < 0.0001 Then primeDirection = 0
        If Math.Abs(sourceComponentDirection - MathHelpers.TwoPI) < 0.0001 Then sourceComponentDirection = 0

        If Math.Abs(primeDirection - sourceComponentDirection) < 0.0001 Or Math.Abs(primeDirection + Math.PI - sourceComponentDirection) < 0.0001 Or Math.Abs(primeDirection - Math.PI - sourceComponentDirection) < 0.0001 Then
            ' Starts above any distance so the first point is taken; only a strictly nearer point
            ' replaces it.
            Dim currentMag As Double = Double.MaxValue
            For Each tempPoint As PointD In ReturnPoints
                Dim tempMag As Double = VectorComponent.GetMagnitude(previousPrime.StartPoint, tempPoint)
                If tempMag < currentMag Then
                    currentMag = tempMag
                    selectedPoint = tempPoint
                End If
            Next
        Else
            ' Absolute end angle of the source arc; candidates are unwrapped relative to it.
            Dim endAngle As Double = VectorComponent.GetAbsoluteDirection(innerNext.EndAngle)
            If innerNext.SweepAngle > 0 Then   'Sweep should be positive
                ' With a positive sweep, angles above the end lose 2π so all lie at or below the
                ' end, and the largest is kept. Example: end π/2, points at π/4 and 3π/2; 3π/2
                ' becomes about −1.57, so π/4 is chosen.
                Dim currentSmallestDirection As Double = Double.MinValue
                For Each tempPoint As PointD In ReturnPoints
                    Dim tempDirection As Double = VectorComponent.GetAbsoluteDirection(innerNext.CenterPoint, tempPoint)

                    ' Hyper-extended arcs shift the other way, adding 2π to angles below the end.
                    If innerNext.IsHyperExtended Then
                        If tempDirection < endAngle + 0.0001 Then
                            tempDirection += MathHelpers.TwoPI
                        End If
                    Else
                        If tempDirection > endAngle + 0.0001 Then
                            tempDirection -= MathHelpers.TwoPI
                        End If
                    End If

                    If tempDirection > currentSmallestDirection Then
                        currentSmallestDirection = tempDirection
                        selectedPoint = tempPoint
                    End If
                Next
            Else
                ' With a negative sweep, angles are unwrapped to lie at or above the end and the
                ' smallest is kept. The hyper-extended shift applies only when the end angle is
                ' below 0.
                Dim currentSmallestDirection As Double = Double.MaxValue
                For Each tempPoint As PointD In ReturnPoints
                    Dim tempDirection As Double = VectorComponent.GetAbsoluteDirection(innerNext.CenterPoint, tempPoint)

                    If innerNext.IsHyperExtended AndAlso innerNext.EndAngle < 0 Then
                        If tempDirection > endAngle - 0.0001 Then
                            tempDirection -= MathHelpers.TwoPI
                        End If
                    Else
                        If tempDirection < endAngle - 0.0001 Then
                            tempDirection += MathHelpers.TwoPI
                        End If
                    End If

                    If tempDirection < currentSmallestDirection Then
                        currentSmallestDirection = tempDirection
                        selectedPoint = tempPoint
                    End If
                Next
            End If

        End If
        If Not selectedPoint = PointD.Empty Then
            ReturnPoints.Clear()
            ReturnPoints.Add(selectedPoint)
        End If

        Return ReturnPoints
    End Function
    ''' <summary>
    ''' Returns the point closest to currentPrime's midpoint, using the length of a vector from the
    ''' midpoint to each point. On a tie the earlier point is kept; an empty list yields
    ''' PointD.Empty.
    ''' </summary>
    Private Function GetPointFromMagnitude(intersectionPoints As List(Of PointD), currentPrime As IComponent) As PointD
        Dim selectedPoint As PointD = PointD.Empty
        Dim smallestDistance As Double = Double.MaxValue

        For Each tempPoint As PointD In intersectionPoints
            Dim vectToPoint As New VectorComponent
            vectToPoint.GenerateFromStartPointEndPoint(currentPrime.MidPoint, tempPoint)
            If vectToPoint.Magnitude < smallestDistance Then
                selectedPoint = tempPoint
                smallestDistance = vectToPoint.Magnitude
            End If
        Next
        Return selectedPoint
    End Function

    ''' <summary>
    ''' Checks that offsetting kept each component's orientation. For every line found in
    ''' SourceValidationVectors, the line's vector turned by −π/2 must point the same absolute way
    ''' as the stored vector, within 0.0001 radians. For every arc found in SourceValidationSweeps,
    ''' the sweep must keep its sign. Components missing from both dictionaries are not checked, and
    ''' the first mismatch returns False.
    ''' </summary>
    Private Function IsOffsettedADPComponentsValid(SourceADP As AAdvacnedDrawingParametric, SourceValidationVectors As Dictionary(Of LineComponent, VectorComponent), SourceValidationSweeps As Dictionary(Of RadiusComponent, Double)) As Boolean
        For Each comp As IComponent In SourceADP.Components
            Select Case comp.ComponentType
                Case ComponentTypes.Line
                    If SourceValidationVectors.ContainsKey(DirectCast(comp, LineComponent)) Then
                        Dim baseVector As VectorComponent = SourceValidationVectors(DirectCast(comp, LineComponent))
                        Dim newVector As VectorComponent = DirectCast(comp, LineComponent).GetVector
                        ' Example: a line heading π/2 gives 0 after the turn, so it must match a
                        ' stored vector whose absolute direction is 0.
                        newVector.Direction -= MathHelpers.HalfPI
                        ' Results near 2π or 0 are forced to 0 so both forms of the same heading
                        ' compare equal.
                        If Math.Abs(newVector.Direction - MathHelpers.TwoPI) < 0.0001 Or Math.Abs(newVector.Direction) < 0.0001 Then newVector.Direction = 0
                        If Math.Abs(baseVector.AbsoluteDirection - newVector.AbsoluteDirection) > 0.0001 Then Return False
                    End If
                Case ComponentTypes.Radius
                    If SourceValidationSweeps.ContainsKey(DirectCast(comp, RadiusComponent)) Then
                        Dim baseSweepAngle As Double = SourceValidationSweeps(DirectCast(comp, RadiusComponent))
                        Dim newSweepAngle As Double = DirectCast(comp, RadiusComponent).SweepAngle
                        ' Xor is True when exactly one of the two sweeps is positive, meaning the
                        ' arc reversed its turning direction; a zero sweep counts as not positive.
                        If baseSweepAngle > 0 Xor newSweepAngle > 0 Then Return False
                    End If
            End Select
        Next
        Return True
    End Function
    ''' <summary>
    ''' An offset shape is accepted only when it still has components and forms a closed outline.
    ''' </summary>
    Private Function IsOffsettedADPValid(SourceADP As AAdvacnedDrawingParametric) As Boolean
        If SourceADP.Components.Count <= 0 Then Return False
        If Not SourceADP.IsClosedShape Then Return False
        Return True
    End Function

#End Region

#Region "Public Carve Functions"
    ''' <summary>
    ''' Returns a shape that represents the area where the current object and the compare object intersect.
    ''' </summary>
    Public Function GetIntersectionObject(CompareParametric As AAdvacnedDrawingParametric) As AAdvacnedDrawingParametric
        ' Starts from a copy of this shape so its shape-level settings carry over, then empties it
        ' so that only the intersection outline is added.
        Dim ReturnShape As New GeneralShapeParametric(Me)
        ReturnShape.Components.Clear()


        ' Maps each component of either shape to the points on it that bound the overlap; a
        ' component is stored only when it has at least two points.
        Dim allPointsCollection As New Dictionary(Of IComponent, List(Of PointD))


        'Get all of the points inside the other parametric
        For Each Comp As IComponent In Components
            ' Endpoints inside the other shape, endpoints lying on one of its components, and
            ' crossings with each of its components are all gathered. The same point can therefore
            ' appear several times until the duplicate pass below.
            Dim IntersectionPoints As New List(Of PointD)
            If CompareParametric.IsPointInside(Comp.StartPoint) Then IntersectionPoints.Add(Comp.StartPoint)
            If CompareParametric.IsPointInside(Comp.EndPoint) Then IntersectionPoints.Add(Comp.EndPoint)

            For Each CompareComp As IComponent In CompareParametric.Components
                If CompareComp.IsPointOnLine(Comp.StartPoint) Then IntersectionPoints.Add(Comp.StartPoint)
                If CompareComp.IsPointOnLine(Comp.EndPoint) Then IntersectionPoints.Add(Comp.EndPoint)

                'Get intersecting points
                Dim USeIntersects As Boolean = False
                ' A line tangent to an arc is not intersected, so a single touching point does not
                ' split the component; every other pair, including line-line and arc-arc, is
                ' intersected.
                If Comp.ComponentType = ComponentTypes.Radius And CompareComp.ComponentType = ComponentTypes.Line Then
                    USeIntersects = Not DirectCast(Comp, RadiusComponent).IsLineTangent(DirectCast(CompareComp, LineComponent))
                ElseIf CompareComp.ComponentType = ComponentTypes.Radius And Comp.ComponentType = ComponentTypes.Line Then
                    USeIntersects = Not DirectCast(CompareComp, RadiusComponent).IsLineTangent(DirectCast(Comp, LineComponent))
                Else
                    USeIntersects = True
                End If

                If USeIntersects Then
                    For Each IntPoint As PointD In Comp.GetIntersectionPoints(CompareComp)
                        IntersectionPoints.Add(IntPoint)
                    Next
                End If
            Next


            'Add to a list
            If IntersectionPoints.Count > 1 Then
                ' A single point cannot bound a piece of the component, so only components with at
                ' least two points are stored.
                allPointsCollection.Add(Comp, IntersectionPoints)
            End If
        Next

        ' The same collection runs from the other side, using this shape's inside test and
        ' components, so that pieces of the compare shape's boundary lying within this shape are
        ' found too.
        For Each Comp As IComponent In CompareParametric.Components
            Dim IntersectionPoints As New List(Of PointD)
            If Me.IsPointInside(Comp.StartPoint) Then IntersectionPoints.Add(Comp.StartPoint)
            If Me.IsPointInside(Comp.EndPoint) Then IntersectionPoints.Add(Comp.EndPoint)
            For Each CompareComp As IComponent In Components
                If CompareComp.IsPointOnLine(Comp.StartPoint) Then IntersectionPoints.Add(Comp.StartPoint)
                If CompareComp.IsPointOnLine(Comp.EndPoint) Then IntersectionPoints.Add(Comp.EndPoint)
                'Get intersecting points

                Dim USeIntersects As Boolean = False
                If Comp.ComponentType = ComponentTypes.Radius And CompareComp.ComponentType = ComponentTypes.Line Then
                    USeIntersects = Not DirectCast(Comp, RadiusComponent).IsLineTangent(DirectCast(CompareComp, LineComponent))
                ElseIf CompareComp.ComponentType = ComponentTypes.Radius And Comp.ComponentType = ComponentTypes.Line Then
                    USeIntersects = Not DirectCast(CompareComp, RadiusComponent).IsLineTangent(DirectCast(Comp, LineComponent))
                Else
                    USeIntersects = True
                End If


                If USeIntersects Then
                    For Each IntPoint As PointD In Comp.GetIntersectionPoints(CompareComp)
                        IntersectionPoints.Add(IntPoint)
                    Next

                End If
            Next


            'Add to a list
            If IntersectionPoints.Count > 1 Then
                allPointsCollection.Add(Comp, IntersectionPoints)
            End If

        Next

        'remove all duplicate intersections on a component
        Dim componentsToRemove As New List(Of IComponent)
        ' Keeps the first of any points that PointsAreEqual treats as equal, comparing each point
        ' with all earlier ones. The list is rebuilt in place, so allPointsCollection sees the
        ' result.
        For Each Comp As IComponent In allPointsCollection.Keys
            Dim ComponentPointList As List(Of PointD) = allPointsCollection(Comp)
            Dim noDuplicatesList As New List(Of PointD)
            For pointIndex As Integer = 0 To ComponentPointList.Count - 1
                Dim isDuplicate As Boolean = False

                If pointIndex > 0 Then
                    For previousIndex As Integer = pointIndex - 1 To 0 Step -1
                        If MathHelpers.PointsAreEqual(ComponentPointList(pointIndex), ComponentPointList(previousIndex)) Then
                            isDuplicate = True
                            Exit For
                        End If
                    Next
                End If
                If Not isDuplicate Then
                    noDuplicatesList.Add(ComponentPointList(pointIndex))
                End If
            Next
            ComponentPointList.Clear()
            ComponentPointList.AddRange(noDuplicatesList)

            ' Deduplication can leave a single distinct point, for example an endpoint found both
            ' inside the shape and on a line. Such components are only marked here and removed
            ' after the loop, because removing keys while enumerating them would throw.
            If ComponentPointList.Count < 2 Then
                componentsToRemove.Add(Comp)
            End If

        Next


        For Each Comp As IComponent In componentsToRemove
            allPointsCollection.Remove(Comp)

        Next

        'now make sure that ALL points in the intersection list are in order
        For Each Comp As IComponent In allPointsCollection.Keys
            ' Points are ordered along each component so that neighbours in the list are
            ' neighbours on the boundary, which the pairing step depends on.
            Dim CompList As List(Of PointD) = allPointsCollection(Comp)
            Dim tempList As New List(Of PointD)
            Select Case Comp.ComponentType
                Case ComponentTypes.Line
                    ' Lines are sorted by distance from their start point, and the dictionary maps
                    ' each distance back to its point. This relies on each distinct point having a
                    ' distinct distance.
                    Dim DistanceList As New List(Of Double)
                    Dim DistanceHash As New Dictionary(Of Double, PointD)
                    For Each Pn As PointD In CompList
                        Dim vect As New VectorComponent
                        vect.GenerateFromStartPointEndPoint(Comp.StartPoint, Pn)
                        DistanceList.Add(vect.Magnitude)
                        DistanceHash.Add(vect.Magnitude, Pn)
                    Next
                    DistanceList.Sort()
                    For Each Dist As Double In DistanceList
                        tempList.Add(DistanceHash(Dist))
                    Next
                Case ComponentTypes.Radius
                    Dim sweepListing As New List(Of Double)
                    Dim sweepHash As New Dictionary(Of Double, PointD)
                    For Each sweepPt As PointD In CompList
                        ' An arc's own start point gets sweep 0 directly; other points use their
                        ' absolute sweep distance from the arc's start, so ordering follows the
                        ' arc from its start whatever the sweep sign.
                        If MathHelpers.PointsAreEqual(Comp.StartPoint, sweepPt) Then
                            sweepListing.Add(0)
                            sweepHash.Add(0, sweepPt)
                        Else
                            Dim sweepDist As Double = DrawingHelpers.GetSweepDistanceFromStart(DirectCast(Comp, RadiusComponent), sweepPt)
                            sweepListing.Add(Math.Abs(sweepDist))
                            sweepHash.Add(Math.Abs(sweepDist), sweepPt)
                        End If
                    Next
                    sweepListing.Sort()
                    For Each Dist As Double In sweepListing
                        tempList.Add(sweepHash(Dist))
                    Next

            End Select
            ' CompList is the same list object held in the dictionary, so clearing and refilling
            ' it updates the stored order.
            CompList.Clear()
            CompList.AddRange(tempList)
        Next

        'Compilation
        For Each Comp As IComponent In allPointsCollection.Keys
            Dim CompList As List(Of PointD) = allPointsCollection(Comp)
            For pointIndex As Integer = 0 To CompList.Count - 1
                ' Sorted points are taken in pairs, (0,1), (2,3) and so on, and each pair becomes
                ' one piece of the result. The stretch between pairs is left out, and an unpaired
                ' last point is ignored. Example: four points p0 to p3 on a line give the pieces
                ' p0–p1 and p2–p3.
                If pointIndex Mod 2 = 1 Then 'Its an odd number
                    Select Case Comp.ComponentType
                        Case ComponentTypes.Line
                            ReturnShape.Components.Add(New LineComponent(CompList(pointIndex - 1), CompList(pointIndex), False))
                        Case ComponentTypes.Radius
                            Dim endAngleVector As New VectorComponent
                            Dim startangleVector As New VectorComponent
                            ' The new arc keeps the source radius and centre; its angles are the
                            ' directions from the centre to the pair's two points.
                            Dim tempRadius As New RadiusComponent(DirectCast(Comp, RadiusComponent).Radius, DirectCast(Comp, RadiusComponent).CenterPoint)
                            startangleVector.GenerateFromStartPointEndPoint(DirectCast(Comp, RadiusComponent).CenterPoint, CompList(pointIndex - 1))
                            endAngleVector.GenerateFromStartPointEndPoint(DirectCast(Comp, RadiusComponent).CenterPoint, CompList(pointIndex))
                            tempRadius.StartAngle = startangleVector.Direction
                            tempRadius.EndAngle = endAngleVector.Direction
                            ' The pair's angle order is checked against the source sweep sign. A
                            ' positive sweep whose start direction is above its end, or a negative
                            ' sweep whose start is below its end, is replaced by
                            ' GenerateInverseLine.
                            If DirectCast(Comp, RadiusComponent).SweepAngle > 0 Then
                                If startangleVector.Direction > endAngleVector.Direction Then
                                    tempRadius = tempRadius.GenerateInverseLine
                                End If
                            Else
                                If startangleVector.Direction < endAngleVector.Direction Then
                                    tempRadius = tempRadius.GenerateInverseLine
                                End If
                            End If
                            ReturnShape.Components.Add(tempRadius)

                    End Select
                End If
            Next
        Next
        ' If any piece was built, cleanup runs in this order: overlaps removed, components sorted
        ' clockwise, simplified, locations assigned, and shape properties recalculated from the
        ' final components. When no piece was built, Nothing is returned.
        If ReturnShape.Components.Count > 0 Then
            ReturnShape.RemoveOverlappingComponents()
            ReturnShape.SortComponentsClockwise()
            ReturnShape.SimplifyComponents()
            DrawingHelpers.AssignGenericComponentLocations(ReturnShape.Components.ToArray)
            ReturnShape.RecalcuatePropertiesFromComponents()
            Return ReturnShape
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns an object representing the final carved result of the current object and any given objects.
    ''' </summary>
    Public Function GetCarvedObject(ParamArray CompairParametrics() As AAdvacnedDrawingParametric) As AAdvacnedDrawingParametric
        ' The result starts as a copy of this shape; with no shapes given it is emptied, so the
        ' call returns an empty shape rather than a copy.
        Dim ReturnShape As New GeneralShapeParametric(Me)
        If CompairParametrics.Length = 0 Then ReturnShape.Components.Clear()

        ' Each shape carves the running result in turn, and the result's contents are overwritten
        ' with that carve, so later shapes act on what earlier ones left.
        For Each ADP As AAdvacnedDrawingParametric In CompairParametrics
            ReturnShape.SimpleCopyFromExisting(ReturnShape.GetCarvedObject(ADP))
        Next
        Return ReturnShape
    End Function
#End Region

End Class
