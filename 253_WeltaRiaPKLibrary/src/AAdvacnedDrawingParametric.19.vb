Imports System.Math
Imports WeltaRia.PKLibrary.SharedLibrary.DrawingHelpers
Imports WeltaRia.PKLibrary.SharedLibrary.MathHelpers

Partial Public MustInherit Class AAdvacnedDrawingParametric
    Inherits ASerializableADP

#Region " Bisecting Shape Functions "

    ''' <summary>
    ''' Splits this outline by BisectingADP and returns the closed regions that remain. FoundPoints
    ''' must already be a list, because split points and test points are appended to it. An array is
    ''' always returned. It is empty when this shape has no reversed components or every bisecting
    ''' component lies on this shape.
    ''' </summary>
    Public Function GetSubdividedADP(ByVal BisectingADP As AAdvacnedDrawingParametric, _
                                     ByVal TestingResolution As Double, _
                                     ByRef FoundPoints As List(Of PointD)) As AAdvacnedDrawingParametric()
        '         This function will compare the BisectingADP ComponentsToCut,
        ' cutting remvoing them, and returning the remaing shapes.  If the ComponentsToCut
        ' intersect but are not a complete slice then it returns Nothing.

        ' Set the value to return
        Dim FoundADPs As New List(Of AAdvacnedDrawingParametric)

        ' So first we need to getthe reversed componenets since those are always
        ' going to be apart of the output.  Do this by getting the reversed components.
        ' Then step through each component of the rest of the bisecting shape and add
        ' those components that are not apart of this shape (partial overlap and no overlap)
        Dim ReversedComponents As New List(Of IComponent)
        ReversedComponents.AddRange(Me.GetReversedComponents)
        Dim ComponentsToAdd As New List(Of IComponent)
        ' A bisecting component is shared only when it lies wholly on a source component. For a
        ' line, both endpoints must be on a source line; for an arc, the start, mid and end points
        ' must be on a source arc. Partial overlaps stay in ComponentsToAdd.
        For Each BisectComponent As IComponent In BisectingADP.Components
            Dim IsOutsideShape As Boolean = True
            ' After that loop through each component and see if it is overlapping.
            ' Overlapping means the components are inline, one component is found in another
            For Each SourceComponent As IComponent In Me.Components
                If BisectComponent.ComponentType = ComponentTypes.Line And SourceComponent.ComponentType = ComponentTypes.Line Then
                    If SourceComponent.IsPointOnLine(BisectComponent.StartPoint) And _
                       SourceComponent.IsPointOnLine(BisectComponent.EndPoint) Then
                        IsOutsideShape = False
                        Exit For
                    End If
                ElseIf BisectComponent.ComponentType = ComponentTypes.Radius And SourceComponent.ComponentType = ComponentTypes.Radius Then
                    If SourceComponent.IsPointOnLine(BisectComponent.StartPoint) And _
                       SourceComponent.IsPointOnLine(BisectComponent.MidPoint) And _
                       SourceComponent.IsPointOnLine(BisectComponent.EndPoint) Then
                        IsOutsideShape = False
                        Exit For
                    Else
                        ' This radius may be on the same radiuspoint, but partially different
                        ' with a greater sweep angle
                    End If
                End If
            Next
            If IsOutsideShape Then
                ComponentsToAdd.Add(BisectComponent)
            End If
        Next
        ' Set the final output to contain the ReversedComponents and the ComponentsToAdd
        Dim OutputComponents As New List(Of IComponent)
        ' Reversed source components come first, then the non-shared bisecting ones. This combined
        ' pool is what each fill traces through.
        OutputComponents.AddRange(ReversedComponents)
        OutputComponents.AddRange(ComponentsToAdd)

        ' If there are any new components then find the enclosed shapes..
        If ReversedComponents.Count > 0 And ComponentsToAdd.Count > 0 Then
            ' Now cycle through each component of the bisect ADP that is not a reversed component
            Dim TestingStartPoints As New List(Of PointD)
            For Each TestingComponent As IComponent In ComponentsToAdd

                ' Check for the component type
                If TestingComponent.ComponentType = ComponentTypes.Line Then
                    ' A line is straightforward.  Simply pull the line and then remove..
                    ' all of the reversed components from it.  Reversed components make the
                    ' target shape, none of the bisect components.  Therefore, I only need
                    ' to eliminate the reversed components from the potential cutting line value
                    Dim TestingLine As LineComponent = CType(TestingComponent, LineComponent)
                    Dim VectorOfTestingLine As VectorComponent = TestingLine.GetVector

                    ' Distances along the testing line from its start. Including 0 and Length
                    ' brackets every piece between cut points.
                    Dim ValueList As New List(Of Double)
                    ValueList.Add(0.0)
                    ValueList.Add(TestingComponent.Length)
                    For Each ReversedComponent As IComponent In ReversedComponents.ToArray
                        ' IsParallel starts True and is cleared only when the directions are equal
                        ' within 0.0001. A reversed line heading the opposite way differs by PI
                        ' and is still intersected.
                        Dim IsParallel As Boolean = True
                        If ReversedComponent.ComponentType = ComponentTypes.Line Then
                            ' Add the start and end point if the two lines are not parallel
                            Dim VectorOfReversedComponent As VectorComponent = CType(ReversedComponent, LineComponent).GetVector
                            If Abs(VectorOfTestingLine.Direction - VectorOfReversedComponent.Direction) < 0.0001 Then
                                IsParallel = False
                            End If
                        End If
                        If IsParallel Then
                            For Each IntersectionPoint As PointD In TestingComponent.GetIntersectionPoints(ReversedComponent)
                                Dim DistVect As New VectorComponent
                                DistVect.GenerateFromStartPointEndPoint(TestingComponent.StartPoint, IntersectionPoint)
                                ValueList.Add(DistVect.Magnitude)
                            Next
                        End If
                    Next

                    ' Check for duplicates and sort the values along the line
                    Dim DuplicatesValueList As New List(Of Double)
                    ' A value within 0.001 of an earlier kept value is listed once and later
                    ' removed, leaving one survivor per cluster. Example: [0, 10, 4, 4.0005]
                    ' becomes [0, 4, 10] after removal and sorting.
                    For RowCtr As Integer = 0 To ValueList.Count - 1
                        If Not DuplicatesValueList.Contains(ValueList(RowCtr)) Then
                            For ColumnCtr As Integer = 0 To ValueList.Count - 1
                                If RowCtr <> ColumnCtr Then
                                    If Abs(ValueList(RowCtr) - ValueList(ColumnCtr)) < 0.001 Then
                                        ' We found a duplicate
                                        DuplicatesValueList.Add(ValueList(ColumnCtr))
                                    Else
                                        ' Not a duplicate
                                    End If
                                Else
                                    ' Same element
                                End If
                            Next
                        End If
                    Next
                    ' Remove the duplicates
                    For Each DuplicateValue As Double In DuplicatesValueList
                        ' Remove drops one exact match per listed value.
                        ValueList.Remove(DuplicateValue)
                    Next
                    ValueList.Sort()

                    ' Add each of the found points to the list
                    For Each DistanceToPoint As Double In ValueList
                        ' Each kept distance becomes a point along start-to-end, appended to
                        ' FoundPoints in ascending order.
                        Dim FoundPointVector As New VectorComponent
                        FoundPointVector.GenerateFromStartPointEndPoint(TestingComponent.StartPoint, TestingComponent.EndPoint)
                        FoundPointVector.Magnitude = DistanceToPoint
                        FoundPoints.Add(FoundPointVector.GetDestinationPoint(TestingComponent.StartPoint))
                    Next

                    ' Now that we have the found points we can find a point between the two points
                    ' and calculate a perpendicular distance for the Testing Resolution.  Then
                    ' seew if that point is inside or outside of the SourceADP.  If exterior add it.
                    If ValueList.Count > 1 Then
                        Dim ExitProcess As Integer = 0
                        If ValueList.Count Mod 2 <> 0 Then
                            ' Increase the exit processa because we cannot get an odd number if
                            ' we have to get MidPoints
                            ExitProcess = 1
                        End If
                        ' One test point is made per adjacent pair of cut distances: the midpoint
                        ' of the pair, moved TestingResolution toward Direction + PI/2. Example:
                        ' with [0, 4, 10] the midpoints are at 2 and 7 along the line, each
                        ' shifted by the resolution to the same side.
                        For ComponentCounter As Integer = 1 To ValueList.Count - 1
                            Dim MidPointVector As New VectorComponent
                            MidPointVector.GenerateFromMagnitudeAndDirection(ValueList(ComponentCounter - 1) + (ValueList(ComponentCounter) - ValueList(ComponentCounter - 1)) / 2, VectorOfTestingLine.Direction)
                            Dim MidPoint As PointD = MidPointVector.GetDestinationPoint(TestingComponent.StartPoint)
                            Dim PerpVector As New VectorComponent
                            ' The offset keeps the test point off the boundary. Only the Direction
                            ' + PI/2 side of the line is probed.
                            PerpVector.GenerateFromMagnitudeAndDirection(TestingResolution, VectorOfTestingLine.Direction + PI / 2)
                            TestingStartPoints.Add(PerpVector.GetDestinationPoint(MidPoint))
                        Next
                    Else
                        ' Only one value
                    End If

                ElseIf TestingComponent.ComponentType = ComponentTypes.Radius Then


                    ' A radius is a little bit more complicated.  So we must get
                    ' not only the points but the sweep angles as well
                    ' Recurve is a little more difficult.

                    ' Set up lists for the sweeps and the sweep distances
                    Dim DistValueList As New List(Of Double)
                    ' DistValueList holds the arc length from the start and SweepValueList holds
                    ' the angle. Entries are added in pairs, so one index describes one point.
                    Dim SweepValueList As New List(Of Double)
                    DistValueList.Add(0.0)
                    DistValueList.Add(TestingComponent.Length)
                    SweepValueList.Add(CType(TestingComponent, RadiusComponent).StartAngle)
                    SweepValueList.Add(CType(TestingComponent, RadiusComponent).EndAngle)

                    ' Components not used as cutting borders are .. radius components that
                    ' (1) have the same centerpoint, (2) same Radius, and (3) found to be equal.

                    For Each ReversedComponent As IComponent In ReversedComponents.ToArray
                        ' A reversed arc with the same centre, radius within 0.001, and both
                        ' endpoints on the testing arc lies along it. It adds no cut points.
                        Dim IsOutsideShape As Boolean = True
                        If ReversedComponent.ComponentType = ComponentTypes.Radius Then
                            If PointsAreEqual(CType(TestingComponent, RadiusComponent).CenterPoint, CType(ReversedComponent, RadiusComponent).CenterPoint) AndAlso _
                               Abs(CType(TestingComponent, RadiusComponent).Radius - CType(ReversedComponent, RadiusComponent).Radius) < 0.001 Then
                                If TestingComponent.IsPointOnLine(ReversedComponent.StartPoint) And _
                                   TestingComponent.IsPointOnLine(ReversedComponent.EndPoint) Then
                                    ' If the start and end point are both on the radius, then this is not
                                    ' a valid point.
                                    IsOutsideShape = False
                                End If
                            End If
                        End If
                        If IsOutsideShape Then
                            ' Calcaute the intersection and the difference
                            For Each IntersectionPoint As PointD In TestingComponent.GetIntersectionPoints(ReversedComponent)
                                ' A trial arc from StartAngle to the hit's direction measures arc
                                ' length. The end angle is shifted by 2 PI when needed to land in
                                ' the same turn as StartAngle. Example: with StartAngle -0.5 and a
                                ' positive sweep, a direction of 5.9 is at least 5.783, so
                                ' EndAngle becomes about -0.383.
                                Dim NewVector As New VectorComponent
                                Dim NewRadius As New RadiusComponent
                                NewVector.GenerateFromStartPointEndPoint(CType(TestingComponent, RadiusComponent).CenterPoint, IntersectionPoint)
                                NewRadius.CenterPoint = CType(TestingComponent, RadiusComponent).CenterPoint
                                NewRadius.Radius = CType(TestingComponent, RadiusComponent).Radius
                                NewRadius.StartAngle = CType(TestingComponent, RadiusComponent).StartAngle
                                If CType(TestingComponent, RadiusComponent).SweepAngle > 0 And _
                                   NewRadius.StartAngle < 0 And _
                                   NewVector.Direction > NewRadius.StartAngle + 2 * PI - 0.0001 Then
                                    NewRadius.EndAngle = NewVector.Direction - 2 * PI
                                ElseIf CType(TestingComponent, RadiusComponent).SweepAngle < 0 And _
                                       NewRadius.StartAngle > 2 * PI And _
                                       NewVector.Direction < NewRadius.StartAngle - 2 * PI + 0.0001 Then
                                    NewRadius.EndAngle = NewVector.Direction + 2 * PI
                                Else
                                    NewRadius.EndAngle = NewVector.Direction
                                End If

                                ' Add the discovered point
                                DistValueList.Add(NewRadius.Length)
                                SweepValueList.Add(NewRadius.EndAngle)
                            Next
                        End If
                    Next

                    ' So loop through the components and determine and remove
                    ' all instances of duplicates.
                    Dim DuplicateSweepValues As New List(Of Double)
                    ' Duplicates are decided by distance, and the sweep value at the same index is
                    ' collected too, so both lists lose one entry per duplicate.
                    Dim DuplicateDistValues As New List(Of Double)
                    For RowCtr As Integer = 0 To DistValueList.Count - 1
                        If Not DuplicateDistValues.Contains(DistValueList(RowCtr)) Then
                            For ColumnCtr As Integer = 0 To DistValueList.Count - 1
                                If RowCtr <> ColumnCtr Then
                                    If Abs(DistValueList(RowCtr) - DistValueList(ColumnCtr)) < 0.001 Then
                                        ' We found a duplicate
                                        DuplicateDistValues.Add(DistValueList(ColumnCtr))
                                        DuplicateSweepValues.Add(SweepValueList(ColumnCtr))
                                    Else
                                        ' Not a duplicate
                                    End If
                                Else
                                    ' Same element
                                End If
                            Next
                        End If
                    Next
                    For Each DuplicateValue As Double In DuplicateDistValues
                        DistValueList.Remove(DuplicateValue)
                    Next
                    For Each DuplicateValue As Double In DuplicateSweepValues
                        SweepValueList.Remove(DuplicateValue)
                    Next
                    ' The two lists are sorted independently. Below, positions come from
                    ' SweepValueList, and DistValueList supplies only its count.
                    DistValueList.Sort()
                    SweepValueList.Sort()

                    ' Add all of the found points
                    For Each SweepAngle As Double In SweepValueList
                        Dim FoundPointVector As New VectorComponent
                        FoundPointVector.GenerateFromMagnitudeAndDirection(CType(TestingComponent, RadiusComponent).Radius, SweepAngle)
                        FoundPoints.Add(FoundPointVector.GetDestinationPoint(CType(TestingComponent, RadiusComponent).CenterPoint))
                    Next

                    ' Now that everything has been added find the midpoint and calculate
                    ' a perpendicular test point
                    If DistValueList.Count > 1 Then
                        Dim ExitProcess As Integer = 0
                        If DistValueList.Count Mod 2 <> 0 Then
                            ' Increase the exit processa because we cannot get an odd number if
                            ' we have to get MidPoints
                            ExitProcess = 1
                        End If
                        For ComponentCounter As Integer = 1 To DistValueList.Count - 1
                            ' Adjacent angles 0.0001 or less apart give no test point, so
                            ' zero-width pieces are skipped.
                            If SweepValueList(ComponentCounter) - SweepValueList(ComponentCounter - 1) > 0.0001 Then
                                Dim MidPointVector As New VectorComponent
                                If CType(TestingComponent, RadiusComponent).SweepAngle > 0 Then
                                    MidPointVector.GenerateFromMagnitudeAndDirection(CType(TestingComponent, RadiusComponent).Radius, SweepValueList(ComponentCounter - 1) + (SweepValueList(ComponentCounter) - SweepValueList(ComponentCounter - 1)) / 2)
                                Else
                                    MidPointVector.GenerateFromMagnitudeAndDirection(CType(TestingComponent, RadiusComponent).Radius, SweepValueList(ComponentCounter - 1) + (SweepValueList(ComponentCounter) - SweepValueList(ComponentCounter - 1)) / 2)
                                End If
                                Dim MidPoint As PointD = MidPointVector.GetDestinationPoint(CType(TestingComponent, RadiusComponent).CenterPoint)
                                ' For a positive sweep the test point moves TestingResolution
                                ' toward the centre; otherwise it moves outward. Example: with
                                ' radius 5 and resolution 0.1, the test point is 4.9 from the
                                ' centre in the first case and 5.1 in the second.
                                If CType(TestingComponent, RadiusComponent).SweepAngle > 0 Then
                                    MidPointVector.GenerateFromMagnitudeAndDirection(TestingResolution, MidPointVector.Direction + PI)
                                Else
                                    MidPointVector.Magnitude = TestingResolution
                                End If
                                TestingStartPoints.Add(MidPointVector.GetDestinationPoint(MidPoint))
                            End If
                        Next
                    Else
                        ' Only one value
                    End If
                Else
                End If
            Next

            ' OK, now cycle through each testing starting point.  Verify that the current
            ' shape contains the points but that the target shape does not.  Then create
            ' a new ADP and fill the point.  If any componetns exist then check if it is
            ' closed.  If it is closed add the object to the found ADP list.
            If TestingStartPoints.Count > 0 Then
                ' A test point is used only when it is inside this shape, outside BisectingADP,
                ' and not inside a region already found. Since FoundADPs grows during the loop,
                ' the first test point in a region wins and the rest are skipped.
                For Each TestingStartPoint As PointD In TestingStartPoints
                    Dim IsValidShapeComponentToFill As Boolean = True
                    ' Error Checking
                    If Me.IsPointInside(TestingStartPoint) AndAlso Not BisectingADP.IsPointInside(TestingStartPoint) Then
                        ' Continue processsing
                        ' Check to see if the point is inside of a found shape
                        ' This can happen with complicated shapes.  This is a short
                        ' circuit of code kind of.  Initially I want to ensure the points
                        ' are correct and then the shape components.  Get 'er done now.
                        For Each FoundADP As AAdvacnedDrawingParametric In FoundADPs
                            If FoundADP.IsPointInside(TestingStartPoint) Then
                                IsValidShapeComponentToFill = False
                            End If
                        Next
                    Else
                        IsValidShapeComponentToFill = False
                    End If

                    ' Continue the process by filling the shape at the TestingStartPoint
                    If IsValidShapeComponentToFill Then
                        Dim ShapeComponent As New GeneralShapeParametric
                        ShapeComponent.SimpleCopyFromExisting(ShapeComponent.GetFilledObject(OutputComponents.ToArray, TestingStartPoint))
                        If ShapeComponent.Components.Count > 0 Then
                            ' Only closed results are kept. The test point is still recorded in
                            ' FoundPoints when the fill is open or empty.
                            If ShapeComponent.IsClosedShape Then
                                FoundADPs.Add(ShapeComponent)
                            Else

                            End If
                        Else
                        End If
                        ' Add the testing start  point to the found points
                        FoundPoints.Add(TestingStartPoint)
                    End If
                Next
            Else
                ' With no test points at all, this shape itself is the single region returned.
                FoundADPs.Add(Me)
            End If
        End If
        ' Return the found ADPs
        Return FoundADPs.ToArray
    End Function

#End Region

#Region " Filling ADPs "

    ''' <summary>
    ''' Traces the closed boundary around FillPoint from SourceComponents and loads it into
    ''' TargetADP. Returns False when no starting hit is found, the walk stalls, or it exceeds 50
    ''' steps. TargetADP is replaced whenever any components were created, which is decided
    ''' separately from the returned value.
    ''' </summary>
    Public Shared Function GetFilledADP(ByVal SourceComponents As IEnumerable(Of IComponent), _
                                        ByVal FillPoint As PointD, _
                                        ByVal TargetADP As AAdvacnedDrawingParametric) As Boolean
        ' Trivial case.  Create a new points collection and a new list
        ' collection of points.
        Dim IsADPCreated As Boolean = True
        Dim CreatedComponents As New List(Of IComponent)
        Dim StartPoint As PointD = PointD.Empty
        Dim StartComponent As IComponent = Nothing
        ' Determine if the point is on the line of the sourcecomponents
        ' and if so then simply use that point
        Dim IsPointOnComponent As Boolean = False
        For Each TestComponent As IComponent In SourceComponents
            If TestComponent.IsPointOnLine(FillPoint) Then
                IsPointOnComponent = True
                StartComponent = TestComponent
                Exit For
            End If
        Next

        ' If the fill point is IsPointOnComponent then set the start point to be the fill
        ' point.  Otherwise create a line begining at the fill point and test to see when
        ' that it intersects.
        If IsPointOnComponent Then
            StartPoint = FillPoint
        Else
            ' Set up a testing point.   Use the minimum X and Y coordinate of the
            ' componets and set that point to the X and Y coordinate.
            ' Set up a testing line component.
            Dim TestingVect As New VectorComponent : TestingVect.GenerateFromMagnitudeAndDirection(5000, 0)
            Dim TestingLine As New LineComponent
            TestingLine.StartPoint = FillPoint
            TestingLine.EndPoint = TestingVect.GetDestinationPoint(FillPoint)
            ' Compare this line with each of the objects. If they intersect.
            ' Then add the intersections to the list.
            Dim IntersectionPts As New List(Of PointD)
            Dim IntersectionDist As New List(Of Double)
            Dim IntersectionBinding As New Dictionary(Of Double, PointD)
            ' Components meeting at one point share a single entry, matched by PointsAreEqual, so
            ' a corner hit by two components is not recorded twice.
            Dim CompntBinding As New Dictionary(Of PointD, IList(Of IComponent))
            For Each TestComponent As IComponent In SourceComponents
                For Each IntersectionPoint As PointD In TestingLine.GetIntersectionPoints(TestComponent)
                    ' Found the point.  If the point has already been added
                    ' then simply assign the test component
                    Dim TestedPoint As PointD = PointD.Empty
                    For Each InternalTestPoint As PointD In IntersectionPts
                        If PointsAreEqual(IntersectionPoint, InternalTestPoint) Then
                            TestedPoint = InternalTestPoint
                            Exit For
                        End If
                    Next
                    If TestedPoint <> PointD.Empty Then
                        ' Add the test component to the list collection
                        CompntBinding(TestedPoint).Add(TestComponent)
                    Else
                        ' Add the component and the point
                        Dim IntersectionDistance As Double = FillPoint.DistanceTo(IntersectionPoint)
                        ' Hits within 0.001 of FillPoint are dropped, so the trace starts on a
                        ' boundary ahead of the point.
                        If IntersectionDistance > 0.001 Then
                            IntersectionPts.Add(IntersectionPoint)
                            IntersectionDist.Add(IntersectionDistance)
                            IntersectionBinding.Add(IntersectionDistance, IntersectionPoint)
                            CompntBinding.Add(IntersectionPoint, New List(Of IComponent))
                            CompntBinding(IntersectionPoint).Add(TestComponent)
                        Else
                            ' Do not add 
                        End If
                    End If
                Next
            Next

            ' Now we have a good selection of two points.  Determine the points
            ' and then take the nearest one.  First sort them
            ' Everything must be sorted before we add them...
            If IntersectionPts.Count > 0 Then
                ' The nearest hit along the ray becomes StartPoint. The first component bound to
                ' that point becomes StartComponent.
                IntersectionDist.Sort()

                ' Set the start point.  Set the start path. 
                StartPoint = IntersectionBinding.Item(IntersectionDist(0))
                If CompntBinding(StartPoint).Count > 0 Then
                    StartComponent = CompntBinding(StartPoint)(0)
                Else
                    IsADPCreated = False
                End If
            Else
                IsADPCreated = False
            End If
        End If

        ' Now loop through the objects collection until we have gotten
        ' back to the start point
        If StartPoint <> PointD.Empty And StartComponent IsNot Nothing Then

            ' Otherwise we have found a starting point.  Now lets cycle through
            ' every object to the next until we have attained the length
            Dim InstanceCounter As Integer = 0
            Dim CurrentPoint As PointD = StartPoint
            Dim CurrentComponent As IComponent = StartComponent
            Dim IsLoopComplete As Boolean = False
            While Not IsLoopComplete
                ' Okay, if we have attained another point then update the IsLoopComplete method
                ' Define a new point collection and a new list to determine the path of the linking
                ' that was founc.
                Dim IntersectionPoint As PointD = PointD.Empty
                Dim EndProcessComponent As IComponent = Nothing
                Dim NextAssignedComponent As IComponent = Nothing
                Dim NewComponent As IComponent = Nothing
                Dim IntersectionPointCollection As New List(Of PointD)
                Dim IntersectionDistanceCollection As New List(Of Double)
                Dim IntersectionDistanceList As New Dictionary(Of Double, PointD)
                Dim NewIntersectionComponentBinding As New Dictionary(Of PointD, IList(Of IComponent))
                ' Ensure that the component is not some funky start radius component that has
                ' a sweep angle of 2 PI but an equivalent start and end point.
                If CurrentComponent.ComponentType = ComponentTypes.Radius AndAlso _
                   PointsAreEqual(CurrentComponent.StartPoint, CurrentComponent.EndPoint) Then
                    ' Then the end component must be generated by setting
                    ' the start point to the current point and then setting
                    ' the end point to the start point
                    NewComponent = GetUpdatedStartPointComponent(CurrentComponent, CurrentPoint)
                    NewComponent.UpdateEndPoint(NewComponent.StartPoint)

                Else
                    ' First we must loop through every other component (that has no
                    ' been selected) from the current component.  Get the
                    ' current Component and the current point and create
                    ' a testing component.
                    NewComponent = GetUpdatedStartPointComponent(CurrentComponent, CurrentPoint)

                End If


                ' The current component, trimmed to start at CurrentPoint, is intersected with
                ' every source component. Every component through a hit point is collected so
                ' junctions can be resolved below.
                For Each TestComponent As IComponent In SourceComponents
                    For Each TestingPoint As PointD In NewComponent.GetIntersectionPoints(TestComponent)
                        Dim OldInterstionPoint As PointD = PointD.Empty
                        For Each FoundPoint As PointD In IntersectionPointCollection
                            If PointsAreEqual(TestingPoint, FoundPoint) Then
                                OldInterstionPoint = FoundPoint
                                Exit For
                            End If
                        Next
                        If OldInterstionPoint <> PointD.Empty Then
                            ' Then the old intersection point was already found
                            ' Add the test component to the list collection that it is equal to
                            NewIntersectionComponentBinding(OldInterstionPoint).Add(TestComponent)
                        Else ' OldInterstionPoint
                            ' The intersection point wasn't previously discoverd.
                            ' Check and see if the dist is greater than 0.001.  That means
                            ' It is not the previous cavity
                            Dim NewDistance As Double = 0
                            ' Distance is measured along the path: straight distance for a line,
                            ' and for an arc the length of a trial arc from StartAngle to the
                            ' hit's sweep. This orders hits along the direction of travel, not by
                            ' chord length.
                            If NewComponent.ComponentType = ComponentTypes.Line Then
                                NewDistance = NewComponent.StartPoint.DistanceTo(TestingPoint)
                            ElseIf NewComponent.ComponentType = ComponentTypes.Radius Then
                                Dim Sweep As Double = GetSweepDistanceFromStart(CType(NewComponent, RadiusComponent), TestingPoint)
                                Dim TestRadius As New RadiusComponent(CType(NewComponent, RadiusComponent))
                                If TestRadius.SweepAngle > 0 Then
                                    TestRadius.EndAngle = TestRadius.StartAngle + Sweep
                                Else
                                    TestRadius.EndAngle = TestRadius.StartAngle + Sweep
                                End If
                                NewDistance = TestRadius.Length
                            Else
                            End If

                            ' Check and see if the NewDistance is different...
                            Dim DistanceValue As Double = Double.MinValue
                            ' Hits whose distance along the path is within 0.001 of an earlier one
                            ' are merged. The component joins the point already recorded at that
                            ' distance.
                            For Each NewDist As Double In IntersectionDistanceCollection
                                If Abs(NewDist - NewDistance) < 0.001 Then
                                    DistanceValue = NewDist : Exit For
                                End If
                            Next

                            ' Now, if the distance value is set and less than one than we want
                            ' to add it to the other one.  
                            If DistanceValue > Double.MinValue Then
                                NewIntersectionComponentBinding(IntersectionDistanceList(DistanceValue)).Add(TestComponent)
                            ElseIf NewDistance > 0.001 Then
                                ' Cut-Off at 0.001.. 
                                ' Add the new distance value.. 
                                IntersectionPointCollection.Add(TestingPoint)
                                IntersectionDistanceCollection.Add(NewDistance)
                                IntersectionDistanceList.Add(NewDistance, TestingPoint)
                                NewIntersectionComponentBinding.Add(TestingPoint, New List(Of IComponent))
                                NewIntersectionComponentBinding(TestingPoint).Add(TestComponent)
                            Else
                                ' LAst link
                                ' Do nothing on that one
                            End If
                        End If  'Old point end point found
                    Next
                Next

                If IntersectionPointCollection.Count > 0 Then
                    ' Find the point highest or lowest value...
                    IntersectionDistanceCollection.Sort()
                    IntersectionPoint = IntersectionDistanceList(IntersectionDistanceCollection(0))
                    ' At a junction shared by more than one component, the next component is
                    ' chosen by angle. The reference is the reverse of the incoming direction at
                    ' the junction. Each candidate offers the direction toward its start (reversed
                    ' vector) unless the junction is its start, and the direction toward its end
                    ' unless the junction is its end. Angles below the reference get 2 PI added,
                    ' so all lie in the turn that begins at the reference, and the largest one
                    ' wins. Example: arriving with heading 0 gives a reference of PI. Candidates
                    ' at PI/2 and 3PI/2 become 5PI/2 and 3PI/2, so the PI/2 branch is taken.
                    If NewIntersectionComponentBinding(IntersectionPoint).Count > 1 Then
                        ' Determine the path by the offset angle.
                        ' Determine the angle 
                        Dim InterceptLineStartAngle As Double = 0
                        Dim MaxSweepDist As Double = Double.MinValue
                        Dim MaxSweepComponent As IComponent = Nothing

                        Select Case NewComponent.ComponentType
                            Case ComponentTypes.Line
                                Dim CompVector As VectorComponent = CType(NewComponent, LineComponent).GetVector
                                ' The look angle or the offset angle is based on perpendicular
                                ' direction from the intersection point
                                CompVector.Direction += PI
                                InterceptLineStartAngle = CompVector.AbsoluteDirection
                            Case ComponentTypes.Radius
                                ' For the Radius, I must (1) determine the intersection point
                                ' (2) calculate the perpendicular angle of that intersection
                                ' point on that Radius.  Add Pi  to the start value.  That is
                                Dim TangentVector As New VectorComponent : TangentVector.GenerateFromMagnitudeAndDirection(CType(NewComponent, RadiusComponent).Radius, GetRadiusComponentTangentDirection(CType(NewComponent, RadiusComponent), IntersectionPoint))
                                TangentVector.Direction += PI
                                ' The look angle or the offset angle is based on perpendicular
                                ' direction from the intersection point
                                InterceptLineStartAngle = TangentVector.AbsoluteDirection
                        End Select

                        ' A value within 0.0001 of 2 PI is treated as 0, so a full turn is not
                        ' taken as larger than every other angle.
                        If Abs(InterceptLineStartAngle - 2 * PI) < 0.0001 Then
                            InterceptLineStartAngle = 0
                        End If

                        ' Compare the startangle that was created with the startangle of the
                        ' intersected components.  The largest absolute difference in which
                        ' is the clockwise angle 
                        For Each InterceptComponent As IComponent In NewIntersectionComponentBinding(IntersectionPoint)
                            If Not PointsAreEqual(IntersectionPoint, InterceptComponent.StartPoint) Then
                                Dim CritLine As VectorComponent = Nothing
                                Dim CritLineStartAngle As Double = 0

                                Select Case InterceptComponent.ComponentType
                                    Case ComponentTypes.Line
                                        CritLine = CType(InterceptComponent, LineComponent).GetVector
                                        CritLine.Direction += PI
                                    Case ComponentTypes.Radius
                                        CritLine = New VectorComponent : CritLine.GenerateFromMagnitudeAndDirection(CType(InterceptComponent, RadiusComponent).Radius, GetRadiusComponentTangentDirection(CType(InterceptComponent, RadiusComponent), IntersectionPoint))
                                        CritLine.Direction += PI

                                End Select
                                If CritLine IsNot Nothing Then
                                    CritLineStartAngle = CritLine.AbsoluteDirection
                                End If
                                If Abs(CritLineStartAngle - 2 * PI) < 0.0001 Then
                                    CritLineStartAngle = 0
                                End If

                                If CritLineStartAngle < InterceptLineStartAngle - 0.0001 Then
                                    CritLineStartAngle += 2 * PI
                                End If
                                ' A later candidate must beat the current maximum by more than
                                ' 0.0001 to replace it, so near-ties keep the first component in
                                ' binding order.
                                If CritLineStartAngle > MaxSweepDist + 0.0001 Then
                                    MaxSweepDist = CritLineStartAngle
                                    MaxSweepComponent = InterceptComponent
                                End If
                            End If

                            If Not PointsAreEqual(IntersectionPoint, InterceptComponent.EndPoint) Then
                                Dim CritLine As VectorComponent = Nothing
                                Dim CritLineEndAngle As Double = 0

                                Select Case InterceptComponent.ComponentType
                                    Case ComponentTypes.Line
                                        CritLine = CType(InterceptComponent, LineComponent).GetVector
                                    Case ComponentTypes.Radius
                                        CritLine = New VectorComponent
                                        CritLine.GenerateFromMagnitudeAndDirection(CType(InterceptComponent, RadiusComponent).Radius, GetRadiusComponentTangentDirection(CType(InterceptComponent, RadiusComponent), IntersectionPoint))
                                End Select
                                If CritLine IsNot Nothing Then
                                    CritLineEndAngle = CritLine.AbsoluteDirection
                                End If
                                If Abs(CritLineEndAngle - 2 * PI) < 0.0001 Then
                                    CritLineEndAngle = 0
                                End If


                                If CritLineEndAngle < InterceptLineStartAngle - 0.0001 Then
                                    CritLineEndAngle += 2 * PI
                                End If
                                If CritLineEndAngle > MaxSweepDist + 0.0001 Then
                                    MaxSweepDist = CritLineEndAngle
                                    MaxSweepComponent = InterceptComponent
                                End If
                            End If
                        Next
                        If MaxSweepComponent IsNot Nothing Then
                            NextAssignedComponent = MaxSweepComponent
                        End If

                    Else
                        If NewIntersectionComponentBinding(IntersectionPoint).Count > 0 Then
                            NextAssignedComponent = NewIntersectionComponentBinding(IntersectionPoint)(0)
                        Else

                        End If
                    End If

                    ' Now, lets add this component to the complete components collection
                    ' and if it is not plated then we must add the component to the
                    ' created components collection.
                    If IntersectionDistanceCollection(0) > 0.001 Then
                        EndProcessComponent = GetUpdatedEndPointComponent(NewComponent, IntersectionPoint)
                    End If

                    ' Now, if the intersection point is equal to the fill point then
                    ' update the endprocesscomponent by changing the previous component's
                    ' endpoint if the start point is the fill point.
                End If


                ' If the loop closure method is set then exit the loop.
                ' Otherwise, update the NewCurrentComponent and the NewCurrentPoint
                ''''''''''''''''''''''''''''''''''''''''''''''
                ' Call this a failure one
                ' ''''''''''''''''''''''''''''''''''''''''''''

                ' Update the EndProcessComponent based
                If EndProcessComponent IsNot Nothing Then
                    ' Check to see if we have completed the loop by setting this component
                    ' If so, exit the searching
                    If CreatedComponents.Count > 0 Then
                        ' Closure is tested only from the second piece onward, because the first
                        ' piece begins at StartPoint and would otherwise end the walk at once. A
                        ' piece that passes through StartPoint is cut there, so the outline ends
                        ' exactly where it began.
                        If EndProcessComponent.IsPointOnLine(StartPoint) Then
                            ' Set IsLoopComplete to true and..
                            IsLoopComplete = True
                            ' Now there is one problem 
                            EndProcessComponent = GetUpdatedEndPointComponent(EndProcessComponent, StartPoint)
                        End If
                    End If

                    If EndProcessComponent IsNot Nothing Then
                        CreatedComponents.Add(EndProcessComponent)
                    End If
                End If


                ' ''''''''''''''''''''''''''''''''''''''''''''''
                ' Call this a success
                ' ''''''''''''''''''''''''''''''''''''''''''''''
                If IntersectionPoint <> PointD.Empty AndAlso NextAssignedComponent IsNot Nothing Then
                    CurrentPoint = IntersectionPoint
                    CurrentComponent = NextAssignedComponent
                Else
                    IsADPCreated = False
                    Exit While
                End If

                InstanceCounter += 1
                ' A hard cap of 50 steps stops a walk that never returns to StartPoint. Reaching
                ' the cap reports failure.
                If InstanceCounter >= 50 Then
                    IsADPCreated = False
                    Exit While
                Else ' InstanceCounter
                    ' Keep going
                End If
            End While
        Else
            IsADPCreated = False
        End If

        ' Final condition is too see if the CreatedComponents has a at least two components
        ' in which the first components type is the same at the last and the component can
        ' be simplified.
        If CreatedComponents.Count > 1 AndAlso CreatedComponents(0).ComponentType = CreatedComponents(CreatedComponents.Count - 1).ComponentType AndAlso
           CanComponentsBeSimplified(CreatedComponents(0), CreatedComponents(CreatedComponents.Count - 1)) Then
            ' Simplify them
            ' Create a new first component based on the last componet's start point and the
            ' current first component's end point
            Dim NewFirstComponent As IComponent = GetUpdatedStartPointComponent(StartComponent, CreatedComponents(CreatedComponents.Count - 1).StartPoint)
            NewFirstComponent.UpdateEndPoint(CreatedComponents(0).EndPoint)
            ' Remove the last two components and then add the new component
            CreatedComponents.RemoveAt(0)
            CreatedComponents.RemoveAt(CreatedComponents.Count - 1)
            CreatedComponents.Add(NewFirstComponent)
        End If

        ' Now set the ADP to the new components.
        ' Now set the new component to have all of the new components.  To do
        ' this I either edit the old one if there was one or I set the new
        ' component to reflect the new one
        If CreatedComponents.Count > 0 Then
            ' If the ValueList is not declared then create a new value list.
            ' Assign the component list to be the created one.
            TargetADP.Components.Clear()
            TargetADP.Components.AddRange(CreatedComponents)

            ' Make sure that the bottom component list is cleared
            ' Then re-render the drawing parametric
            TargetADP.RemoveOverlappingComponents()
            TargetADP.SortComponentsClockwise()
            TargetADP.SimplifyComponents()
            ' Now assign the generic drawing location inputs
            SharedLibrary.DrawingHelpers.AssignGenericComponentLocations(TargetADP.Components.ToArray)
            ' Recalculate the values
            TargetADP.RecalcuatePropertiesFromComponents()
        Else
            ' No values found.  
            IsADPCreated = False
        End If

        Return IsADPCreated
    End Function

    ''' <summary>
    ''' Works on a copy, so SourceComponents are never moved. Only lines and radii are handled; any
    ''' other type gives Nothing.
    ''' </summary>
    Private Shared Function GetUpdatedStartPointComponent(ByVal SourceComponent As IComponent, _
                                                          ByVal NewStartPoint As PointD) As IComponent
        Dim NewComponent As IComponent = Nothing
        Select Case SourceComponent.ComponentType
            Case ComponentTypes.Line
                NewComponent = New LineComponent(CType(SourceComponent, LineComponent))
                NewComponent.UpdateStartPoint(NewStartPoint)
            Case ComponentTypes.Radius
                NewComponent = New RadiusComponent(CType(SourceComponent, RadiusComponent))
                NewComponent.UpdateStartPoint(NewStartPoint)
        End Select
        Return NewComponent
    End Function

    ''' <summary>
    ''' Same copying rule as the start-point version, applied to the end point.
    ''' </summary>
    Private Shared Function GetUpdatedEndPointComponent(ByVal SourceComponent As IComponent, _
                                                          ByVal NewEndPoint As PointD) As IComponent
        Dim NewComponent As IComponent = Nothing
        Select Case SourceComponent.ComponentType
            Case ComponentTypes.Line
                NewComponent = New LineComponent(CType(SourceComponent, LineComponent))
                NewComponent.UpdateEndPoint(NewEndPoint)
            Case ComponentTypes.Radius
                NewComponent = New RadiusComponent(CType(SourceComponent, RadiusComponent))
                NewComponent.UpdateEndPoint(NewEndPoint)
        End Select
        Return NewComponent
    End Function

    ''' <summary>
    ''' Converts the point to its angle from the centre, then defers to the angle overload.
    ''' </summary>
    Private Shared Function GetRadiusComponentTangentDirection(ByVal SourceRadiusComponent As RadiusComponent, _
                                                               ByVal TangentPoint As PointD) As Double
        Dim LookVector As New VectorComponent : LookVector.GenerateFromStartPointEndPoint(SourceRadiusComponent.CenterPoint, TangentPoint)
        Return GetRadiusComponentTangentDirection(SourceRadiusComponent, LookVector.Direction)

    End Function

    ''' <summary>
    ''' Tangent of travel at a point on the arc: the radial direction turned +PI/2 for a positive
    ''' sweep and -PI/2 otherwise. So the direction follows the sweep sense.
    ''' </summary>
    Private Shared Function GetRadiusComponentTangentDirection(ByVal SourceRadiusComponent As RadiusComponent, _
                                                               ByVal TangentAngle As Double) As Double
        Dim TangentVector As New VectorComponent : TangentVector.GenerateFromMagnitudeAndDirection(SourceRadiusComponent.Radius, TangentAngle)
        If SourceRadiusComponent.SweepAngle > 0 Then
            TangentVector.Direction += PI / 2
        Else
            TangentVector.Direction -= PI / 2
        End If
        Return TangentVector.AbsoluteDirection
    End Function


#End Region


End Class
