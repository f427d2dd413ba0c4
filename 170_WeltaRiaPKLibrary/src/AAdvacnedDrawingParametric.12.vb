Option Strict Off
Option Explicit On
Imports WeltaRia.SharedLibrary
Imports Microsoft.VisualBasic.Information
Partial Public MustInherit Class AAdvacnedDrawingParametric
    Inherits ASerializableADP
    Implements IAdvancedDrawingParametric

#Region "Public Functions"

    ''' <summary>
    ''' Default Functin The fill source is outside of the shape it will extend the outer componetns from the fill point to the nearest component
    ''' then fill in the shape from there.
    ''' </summary>
    ''' <param name="CompairComponents"></param>
    ''' <param name="FillSource"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetFilledObject(ByVal CompairComponents() As IComponent, ByVal FillSource As PointD, ByVal NonOrderedComponents As Boolean) As AAdvacnedDrawingParametric

        ' Builds a new shape from the boundary around FillSource. Only AutoCalculateShape is
        ' carried over from this object. An empty shape is returned when the ray below hits
        ' nothing except at FillSource itself.
        Dim CurrentObj As AAdvacnedDrawingParametric = New GeneralShapeParametric
        CurrentObj.AutoCalculateShape = Me.AutoCalculateShape
        Dim CalculationVector As New VectorComponent
        'Generate a line starting from the fill point and extending to the left (180 degrees)
        'The first component it intersects with will get at least one point extended.
        Dim OuterLineComp As New LineComponent
        Dim FoundDistance As Double
        'Set the value to found distance to a large number so we know wich one is the smallest
        'distance in the loop
        FoundDistance = Double.MaxValue
        Dim NewIntersectionPoint As New PointD
        'The component that is affected by our extend fill
        Dim IntersectedComponent As IComponent
        IntersectedComponent = Nothing

        Dim IntersectedComponents As New List(Of IComponent)
        Dim ExceedsIntersectionX As Boolean = False

        ' The ray is 9999 units long at direction 0, so a boundary farther than that from
        ' FillSource is never found.
        CalculationVector.GenerateFromMagnitudeAndDirection(9999, 0)
        OuterLineComp.StartPoint = FillSource
        OuterLineComp.EndPoint = CalculationVector.GetDestinationPoint(OuterLineComp.StartPoint)

        For Each CompToCompair As IComponent In CompairComponents
            'Check to see if this component lies on the line we are checking against
            If (OuterLineComp.IsPointOnLine(CompToCompair.StartPoint) And OuterLineComp.IsPointOnLine(CompToCompair.EndPoint)) And Not (Math.Abs(CompToCompair.StartPoint.X - CompToCompair.EndPoint.X) < 0.001 And Math.Abs(CompToCompair.StartPoint.Y - CompToCompair.EndPoint.Y) < 0.001) Then
                ' A component with both ends on the ray runs along it rather than crossing it,
                ' so it is skipped. A component whose two ends coincide within 0.001 is still
                ' tested.
                Continue For
            End If
            For Each IntersectionPoint As PointD In OuterLineComp.GetIntersectionPoints(CompToCompair)
                Dim NewVector As New VectorComponent
                NewVector.GenerateFromStartPointEndPoint(FillSource, IntersectionPoint)
                ' A hit at FillSource itself (distance under 0.001) is ignored, so a fill
                ' point lying on a boundary looks past that boundary.
                If Math.Abs(NewVector.Magnitude - 0) >= 0.001 Then
                    ' The tie test runs before the less-than test. A hit within 0.001 of the
                    ' best distance joins the tie list but does not move NewIntersectionPoint.
                    ' Example: hits at 5.0 then 4.9995 keep the point at 5.0 and list both
                    ' components.
                    If Math.Abs(NewVector.Magnitude - FoundDistance) < 0.001 Then
                        IntersectedComponents.Add(CompToCompair)
                    ElseIf NewVector.Magnitude < FoundDistance Then
                        FoundDistance = NewVector.Magnitude
                        NewIntersectionPoint = IntersectionPoint
                        IntersectedComponent = CompToCompair
                        IntersectedComponents.Clear()
                        IntersectedComponents.Add(CompToCompair)
                    End If
                End If
            Next
        Next


        ' Several components share the nearest hit, as at a common vertex. The one whose
        ' start-to-end direction is largest wins, and NewIntersectionPoint stays as found.
        If IntersectedComponents.Count > 1 Then
            Dim LargestAngle As Double = Double.MinValue
            For Each InterComp As IComponent In IntersectedComponents
                Dim tmpVect As New VectorComponent
                tmpVect.GenerateFromStartPointEndPoint(InterComp.StartPoint, InterComp.EndPoint)
                If tmpVect.Direction > LargestAngle Then
                    LargestAngle = tmpVect.Direction
                    IntersectedComponent = InterComp
                End If
            Next
        End If

        'Check to see if there really is a applicable Grown component and Intersection Point
        Dim FillSourceVector As VectorComponent
        ' IntersectedComponent stays Nothing when no hit was kept, and the shape is then
        ' returned empty.
        If Not IsNothing(NewIntersectionPoint) And Not IsNothing(IntersectedComponent) Then

            'Get the basic fill vector that we will use to remove the other side and to determine which side needs
            'to be filled
            FillSourceVector = New VectorComponent
            FillSourceVector.GenerateFromStartPointEndPoint(IntersectedComponent.StartPoint, IntersectedComponent.EndPoint)

            'Temp for removing the problem of the orientation
            ExceedsIntersectionX = True

            'this ADP will be carved from the Bouding BRegion and merged with the other
            'BRegions.
            'Thsi is a cross pass through from components to the carved ADP
            CurrentObj.Components.AddRange(GetComponentsFromOuterCalculationV2(CompairComponents, NewIntersectionPoint, NewIntersectionPoint, IntersectedComponent, ExceedsIntersectionX, False, 0))
        End If

        ' Sorting comes first so that simplification and location assignment work on the
        ' sorted list. Properties are recalculated last from the final list.
        If CurrentObj.Components.Count > 0 Then
            CurrentObj.SortComponentsClockwise()
            CurrentObj.SimplifyComponents()
            Call SharedLibrary.DrawingHelpers.AssignGenericComponentLocations(CurrentObj.Components.ToArray)
            'Recalculate
            CurrentObj.RecalcuatePropertiesFromComponents()
        End If
        Return CurrentObj
    End Function


    ''' <summary>
    ''' Assume that the fill source is starting from the top left corenr of the poly line.  Next assume that
    ''' the inside of the ploy is the same on both sides
    ''' </summary>
    ''' <param name="CompairComponents"></param>
    ''' <param name="FillSource"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetFilledObjectFromBottomLeftVertex(ByVal CompairComponents() As IComponent, ByVal FillSource As PointD) As AAdvacnedDrawingParametric

        ' Unlike GetFilledObject, FillSource is used directly as a vertex. It must match an
        ' endpoint of some component within 0.001 in X and Y, or an empty shape is returned.
        ' The result is not simplified, and AutoCalculateShape is not carried over.
        Dim CurrentObj As New GeneralShapeParametric
        Dim BeginExtendeFillPairing As New PointComponentsParing(Nothing, Nothing)
        Dim SourcePointSet As Boolean = False
        Dim CurrentComponent As IComponent
        For Each CurrentComponent In CompairComponents
            If (Math.Abs(CurrentComponent.StartPoint.X - FillSource.X) < 0.001 And Math.Abs(CurrentComponent.StartPoint.Y - FillSource.Y) < 0.001) Or (Math.Abs(CurrentComponent.EndPoint.X - FillSource.X) < 0.001 And Math.Abs(CurrentComponent.EndPoint.Y - FillSource.Y) < 0.001) Then

                ' The first matching component creates the pairing and later ones are
                ' appended, so every component touching the vertex is collected.
                If Not SourcePointSet Then
                    SourcePointSet = True
                    'Find the points in which we will extend from to determine the proper start point and component to filter the components
                    BeginExtendeFillPairing = New PointComponentsParing(FillSource, New List(Of IComponent))
                    BeginExtendeFillPairing.Components.Add(CurrentComponent)
                ElseIf Not IsNothing(BeginExtendeFillPairing.Components) Then
                    BeginExtendeFillPairing.Components.Add(CurrentComponent)
                End If

            End If
        Next

        'Extending the outer component from all found points
        If SourcePointSet Then
            Dim TopComponent As IComponent = Nothing
            Dim LeastSmallestDirection As Double = Double.MaxValue
            'Find all acute angle compoents and see which will have the least acute angle
            Dim ComponentVectors As New Dictionary(Of IComponent, IComponent)
            For Each tmpCurrentComp As IComponent In BeginExtendeFillPairing.Components
                Dim tmpCalc As VectorComponent = Nothing
                Dim VectorDerection As Double
                'Only want to check point in which are from the start points since we are starting at the left side going clockwise.
                If Math.Abs(tmpCurrentComp.StartPoint.X - BeginExtendeFillPairing.SourcePoint.X) < 0.001 And Math.Abs(tmpCurrentComp.StartPoint.Y - BeginExtendeFillPairing.SourcePoint.Y) < 0.001 Then
                    tmpCalc = New VectorComponent
                    tmpCalc.GenerateFromStartPointEndPoint(BeginExtendeFillPairing.SourcePoint, tmpCurrentComp.EndPoint)
                ElseIf Math.Abs(tmpCurrentComp.EndPoint.X - BeginExtendeFillPairing.SourcePoint.X) < 0.001 And Math.Abs(tmpCurrentComp.EndPoint.Y - BeginExtendeFillPairing.SourcePoint.Y) < 0.001 Then
                    tmpCalc = New VectorComponent
                    tmpCalc.GenerateFromStartPointEndPoint(BeginExtendeFillPairing.SourcePoint, tmpCurrentComp.StartPoint)
                End If

                ' Each vector runs from the vertex to the far end of its component, whatever
                ' the component's own orientation. The smallest AbsoluteDirection picks
                ' TopComponent, and a tie keeps the first one found.
                If Not IsNothing(tmpCalc) Then
                    VectorDerection = tmpCalc.AbsoluteDirection
                    If VectorDerection < LeastSmallestDirection Then
                        LeastSmallestDirection = VectorDerection
                        TopComponent = tmpCurrentComp
                    End If
                End If

            Next

            'Temp for removing the problem of the orientation
            If Not IsNothing(FillSource) And Not IsNothing(TopComponent) Then
                'Determine if the rotation needs to be switched on return from the angle found
                'but for how?
                Dim tmpCalcVect As New VectorComponent
                Dim ExceedsIntersectionX As Boolean = False
                tmpCalcVect.GenerateFromStartPointEndPoint(TopComponent.StartPoint, TopComponent.EndPoint)
                ' Orientation comes from TopComponent's own start-to-end direction, not from
                ' the vertex. It is True above 3π/2 or at most π/2. Example: π/4 or exactly
                ' π/2 gives True, and π or exactly 3π/2 gives False.
                If tmpCalcVect.Direction > (3 * Math.PI / 2) Or tmpCalcVect.Direction <= (Math.PI / 2) Then
                    ExceedsIntersectionX = True
                Else
                    ExceedsIntersectionX = False
                End If


                'this is a cross pass through from components to the ADP
                CurrentObj.Components.AddRange(GetComponentsFromOuterCalculationV2(CompairComponents, FillSource, FillSource, TopComponent, ExceedsIntersectionX, True, 0))
            End If

            If CurrentObj.Components.Count > 0 Then
                CurrentObj.SortComponentsClockwise()
                Call SharedLibrary.DrawingHelpers.AssignGenericComponentLocations(CurrentObj.Components.ToArray)

                'Recalculate
                CurrentObj.RecalcuatePropertiesFromComponents()
            End If
        End If

        Return CurrentObj
    End Function

    ''' <summary>
    ''' Returns one region for each place where this shape's components enter TargetParametric.
    ''' The result is an empty array when no test point falls inside the target.
    ''' TargetParametric must have at least one component, since the last one is read by index
    ''' before the loops.
    ''' </summary>
    Public Function AdvancedCarve(ByVal TargetParametric As AAdvacnedDrawingParametric) As AAdvacnedDrawingParametric()
        Dim ReturnAdvanced As New List(Of AAdvacnedDrawingParametric)

        'With this list we have a simpler way of looking to
        'see if the intersection points have already been found
        Dim tmpListOfFoundIntersecitons As New List(Of PointD)

        'Find the last component to base the fill source
        Dim tmpLastComp As IComponent = TargetParametric.Components.Item(TargetParametric.Components.Count - 1)
        ' Each crossing is tested only once: points already in tmpListOfFoundIntersecitons,
        ' within 0.001, are skipped. The list grows with rejected crossings and with every
        ' vertex of each region built, so a crossing that is a corner of an earlier region
        ' does not build that region again.
        For Each tmpTargetParam As IComponent In TargetParametric.Components
            For Each tmpComponent As IComponent In Components
                For Each tmpIntersectPoint As PointD In tmpTargetParam.GetIntersectionPoints(tmpComponent)
                    'First check if the poniti s in the list of found intersections
                    Dim FoundEqualPointinIntersectList As Boolean = False
                    For Each tmpFoundPoint As PointD In tmpListOfFoundIntersecitons
                        If Math.Abs(tmpFoundPoint.X - tmpIntersectPoint.X) < 0.001 And Math.Abs(tmpFoundPoint.Y - tmpIntersectPoint.Y) < 0.001 Then
                            FoundEqualPointinIntersectList = True
                            Exit For
                        End If
                    Next
                    If Not FoundEqualPointinIntersectList Then
                        Dim ClosestFillStartPoint As Boolean
                        Dim NewPoint As PointD
                        Dim tmpCalcVector As VectorComponent
                        'test points for the source component
                        Dim tmpTestPoint1 As PointD
                        Dim tmpTestPoint2 As PointD
                        Dim tmpTestPointVector As VectorComponent

                        ' The test point lies 0.1 along this component from the crossing. This
                        ' assumes no target edge lies closer than 0.1 to the crossing along
                        ' that path; otherwise the point can land on the wrong side.
                        Dim tmpMagnitude As Double = 0.1
                        Dim foundIntersection As Boolean = False

                        'Find the closest end points in which to start the advanced fill process
                        If Math.Abs(tmpIntersectPoint.X - tmpComponent.StartPoint.X) < 0.001 And Math.Abs(tmpIntersectPoint.Y - tmpComponent.StartPoint.Y) < 0.001 Then
                            tmpCalcVector = New VectorComponent
                            tmpCalcVector.GenerateFromStartPointEndPoint(tmpComponent.StartPoint, tmpComponent.EndPoint)
                            tmpCalcVector.Magnitude = tmpMagnitude
                            tmpTestPoint1 = tmpCalcVector.GetDestinationPoint(tmpComponent.StartPoint)
                            If TargetParametric.IsPointInside(tmpTestPoint1) Then
                                foundIntersection = True
                            End If
                            NewPoint = tmpTestPoint1
                            ClosestFillStartPoint = True
                        ElseIf Math.Abs(tmpIntersectPoint.X - tmpComponent.EndPoint.X) < 0.001 And Math.Abs(tmpIntersectPoint.Y - tmpComponent.EndPoint.Y) < 0.001 Then
                            tmpCalcVector = New VectorComponent
                            tmpCalcVector.GenerateFromStartPointEndPoint(tmpComponent.EndPoint, tmpComponent.StartPoint)
                            tmpCalcVector.Magnitude = tmpMagnitude
                            tmpTestPoint2 = tmpCalcVector.GetDestinationPoint(tmpComponent.EndPoint)
                            If TargetParametric.IsPointInside(tmpTestPoint2) Then
                                foundIntersection = True
                            End If
                            NewPoint = tmpTestPoint2
                            ClosestFillStartPoint = False
                        Else
                            'The intersection point lies in the middle of the components therefore, check wich is closer
                            tmpTestPointVector = New VectorComponent
                            tmpTestPointVector.GenerateFromStartPointEndPoint(tmpIntersectPoint, tmpComponent.StartPoint)
                            tmpTestPointVector.Magnitude = tmpMagnitude
                            tmpTestPoint1 = tmpTestPointVector.GetDestinationPoint(tmpIntersectPoint)
                            If TargetParametric.IsPointInside(tmpTestPoint1) Then
                                foundIntersection = True
                                ClosestFillStartPoint = False
                            Else
                                tmpTestPointVector.GenerateFromStartPointEndPoint(tmpIntersectPoint, tmpComponent.EndPoint)
                                tmpTestPointVector.Magnitude = tmpMagnitude
                                tmpTestPoint1 = tmpTestPointVector.GetDestinationPoint(tmpIntersectPoint)
                                If TargetParametric.IsPointInside(tmpTestPoint1) Then
                                    foundIntersection = True
                                    ClosestFillStartPoint = True
                                End If
                            End If
                            NewPoint = tmpTestPoint1

                        End If
                        If foundIntersection Then
                            Dim tmpComponentList As List(Of IComponent)
                            Dim tmpIntersectedADP As AAdvacnedDrawingParametric = Me.Clone

                            tmpComponentList = New List(Of IComponent)
                            'Add the components and the target components to the list
                            tmpComponentList.AddRange(Components)
                            ' The region is traced over this shape's components plus the
                            ' target's reversed components. It starts and ends at the test
                            ' point and is seeded with the crossed component.
                            tmpComponentList.AddRange(TargetParametric.GetReversedComponents)

                            'Next Clear the components in the intersected Advanced ADP
                            tmpIntersectedADP.Components.Clear()
                            'Next Run the code that will get the new filled component to add the new components to the ADP
                            tmpIntersectedADP.Components.AddRange(GetComponentsFromOuterCalculationV2(tmpComponentList.ToArray, NewPoint, NewPoint, tmpComponent, True, True, 0))
                            ' An empty trace still adds the empty clone to the result below.
                            If tmpIntersectedADP.Components.Count > 0 Then
                                tmpIntersectedADP.SortComponentsClockwise()
                                tmpIntersectedADP.SimplifyComponents()
                                Call SharedLibrary.DrawingHelpers.AssignGenericComponentLocations(tmpIntersectedADP.Components.ToArray)
                                'Recalculate
                                tmpIntersectedADP.RecalcuatePropertiesFromComponents()
                            End If

                            'Find all intersection points and add them to the found list to check
                            ReturnAdvanced.Add(tmpIntersectedADP)
                            For Each tmpPoint As PointD In tmpIntersectedADP.GetAllVerticies
                                tmpListOfFoundIntersecitons.Add(tmpPoint)
                            Next


                        Else
                            'Add Point to the list as a found
                            tmpListOfFoundIntersecitons.Add(tmpIntersectPoint)
                        End If
                    End If
                Next
            Next
            tmpLastComp = tmpTargetParam
        Next
        Return ReturnAdvanced.ToArray
    End Function


    ''' <summary>
    ''' Splits this shape along BisectingADP's components. Crossing points, and every search
    ''' point that starts a fill, are appended to FoundPoints; the caller must supply that list,
    ''' and it is not cleared. An empty array is returned when this shape has no components or
    ''' every bisecting component overlaps an existing line.
    ''' </summary>
    Public Function GetSubdividedADP(ByVal BisectingADP As AAdvacnedDrawingParametric, ByVal TestingResolution As Double, ByRef FoundPoints As List(Of PointD)) As AAdvacnedDrawingParametric()

        Dim ReturnAdvanced As New List(Of AAdvacnedDrawingParametric)
        Dim ExistingOuterComponents As New List(Of IComponent)
        Dim BisectingComponentsOutsideOfADP As New List(Of IComponent)
        Dim ADPComponentsAndNewlyAddedComponents As New List(Of IComponent)
        Dim NewPoints As New List(Of PointD)

        ' This shape's reversed components serve as the crossing set and also open the
        ' combined list that fills are traced over.
        ExistingOuterComponents.AddRange(GetReversedComponents)

        For Each tmpBisectComponent As IComponent In BisectingADP.Components
            Dim IncludeBisectComponent As Boolean = True
            For Each tmpObjectComponent As IComponent In Components
                'If Both line compoents lie inside each other dont include the bisecting component
                If tmpBisectComponent.ComponentType = ComponentTypes.Line And tmpObjectComponent.ComponentType = ComponentTypes.Line Then
                    ' A bisecting line with both ends on an existing line lies along that edge
                    ' and would add no split.
                    If tmpObjectComponent.IsPointOnLine(tmpBisectComponent.StartPoint) And tmpObjectComponent.IsPointOnLine(tmpBisectComponent.EndPoint) Then
                        IncludeBisectComponent = False
                        Exit For
                    End If
                End If
            Next
            If IncludeBisectComponent = True Then
                BisectingComponentsOutsideOfADP.Add(tmpBisectComponent)
            End If
        Next

        ADPComponentsAndNewlyAddedComponents.AddRange(ExistingOuterComponents)
        ADPComponentsAndNewlyAddedComponents.AddRange(BisectingComponentsOutsideOfADP)


        If ExistingOuterComponents.Count > 0 And BisectingComponentsOutsideOfADP.Count > 0 Then

            For Each tmpBisectComponent As IComponent In BisectingComponentsOutsideOfADP
                Select Case tmpBisectComponent.ComponentType
                    Case ComponentTypes.Line

                        Dim tmpBisectVector As VectorComponent = DirectCast(tmpBisectComponent, LineComponent).GetVector
                        'Create the list to sort the bisecting line's intersect points into 
                        Dim FoundIntersectDistances As New List(Of Double)

                        'Get all other intersecting distances and store them here
                        For Each tmpOuterComponent As IComponent In ExistingOuterComponents.ToArray()
                            Dim AddOuterComponent As Boolean = True
                            If tmpOuterComponent.ComponentType = ComponentTypes.Arc Or tmpOuterComponent.ComponentType = ComponentTypes.Line Then

                                If tmpOuterComponent.ComponentType = ComponentTypes.Line Then
                                    Dim tmpOuterVector As VectorComponent = DirectCast(tmpOuterComponent, LineComponent).GetVector
                                    ' Only outer lines with the same direction, within 0.0001
                                    ' rad, are skipped; a line running the opposite way is
                                    ' still intersected. Components other than Arc and Line
                                    ' are ignored here.
                                    If Math.Abs(tmpBisectVector.Direction - tmpOuterVector.Direction) < 0.0001 Then
                                        AddOuterComponent = False
                                    End If
                                End If

                                If AddOuterComponent Then
                                    For Each tmpPoint As PointD In tmpBisectComponent.GetIntersectionPoints(tmpOuterComponent)
                                        Dim tmpSortingVector As New VectorComponent
                                        tmpSortingVector.GenerateFromStartPointEndPoint(tmpBisectComponent.StartPoint, tmpPoint)
                                        'Add this sorting vector to the list to sort here
                                        FoundIntersectDistances.Add(tmpSortingVector.Magnitude)
                                    Next
                                End If
                            End If
                        Next
                        'sort the vectors and remove any duplicates that may be because
                        'of line with tangents to other lines
                        'First clear all duplicates
                        Dim DuplicateDistances As New List(Of Double)
                        ' Near-equal pairs are collapsed. For each value not already marked,
                        ' the first other value within 0.001 is marked, and each mark removes
                        ' one exact match. Example: [2.0, 2.0005, 5.0] marks 2.0005 and leaves
                        ' [2.0, 5.0]. Contains and Remove compare exactly.
                        For i As Integer = 0 To FoundIntersectDistances.Count - 1
                            'If the duplicate cannot be found and the component has not been added already
                            If Not DuplicateDistances.Contains(FoundIntersectDistances(i)) Then
                                'Iterate through and see if there are any duplicates. If it has been found
                                'add and make sure to remove later
                                For j As Integer = 0 To FoundIntersectDistances.Count - 1
                                    'For now we can only delete eqaully found values if they are 0.01 (inches) away from another
                                    If i <> j AndAlso Math.Abs(FoundIntersectDistances(i) - FoundIntersectDistances(j)) < 0.001 Then
                                        DuplicateDistances.Add(FoundIntersectDistances(j))
                                        'Exit nested loop and go to the next component
                                        Exit For
                                    End If
                                Next
                            End If
                        Next
                        'Go through and remove all duplicates
                        For Each RemoveDist As Double In DuplicateDistances
                            FoundIntersectDistances.Remove(RemoveDist)
                        Next


                        'Sort what is left
                        FoundIntersectDistances.Sort()

                        ' Distances are measured from the bisecting line's start, so each one
                        ' maps back to a point along start-to-end.
                        For Each tmpDistance As Double In FoundIntersectDistances
                            'add this point to the list of new intersect points
                            Dim tmpPointVector As New VectorComponent
                            tmpPointVector.GenerateFromStartPointEndPoint(tmpBisectComponent.StartPoint, tmpBisectComponent.EndPoint)
                            tmpPointVector.Magnitude = tmpDistance
                            FoundPoints.Add(tmpPointVector.GetDestinationPoint(tmpBisectComponent.StartPoint))
                        Next


                        'Calculate if the found ponts provide any viable fill area
                        'Assume that the searching vector is inside the boundary
                        If FoundIntersectDistances.Count > 1 Then
                            Dim SearchingDirection As Integer = 0
                            If (FoundIntersectDistances.Count Mod 2) Then SearchingDirection = 1
                            ' One search point is made between each pair of neighbouring
                            ' crossings: the midpoint, then a step of TestingResolution
                            ' sideways at direction plus π/2. Example: crossings at 2 and 6
                            ' give a midpoint 4 from the start, then the sideways step. At
                            ' least two crossings are needed.
                            For i As Integer = 1 To FoundIntersectDistances.Count - 1

                                Dim tmpSearchingVector As New VectorComponent
                                tmpSearchingVector.GenerateFromMagnitudeAndDirection(FoundIntersectDistances(i - 1) + ((FoundIntersectDistances(i) - FoundIntersectDistances(i - 1)) / 2), tmpBisectVector.Direction)
                                Dim tmpSearchingPoint As PointD = tmpSearchingVector.GetDestinationPoint(tmpBisectComponent.StartPoint)
                                tmpSearchingVector.GenerateFromMagnitudeAndDirection(TestingResolution, tmpBisectVector.Direction + (Math.PI / 2))
                                NewPoints.Add(tmpSearchingVector.GetDestinationPoint(tmpSearchingPoint))


                            Next

                        End If

                    Case ComponentTypes.Radius
                        'Create the list to sort the bisecting line's intersect points into 
                        Dim FoundDistances As New List(Of Double)
                        Dim FoundArcStartAngles As New List(Of Double)

                        For Each tmpOuterComponent As IComponent In ExistingOuterComponents.ToArray()
                            Dim AddOuterComponent As Boolean = True
                            ' The arc case only tests against Radius components; lines and
                            ' arcs of this shape are ignored here. An outer radius is skipped
                            ' when it overlaps this one, meaning the same center, a radius
                            ' within 0.001 and both ends on the bisecting one.
                            If tmpOuterComponent.ComponentType = ComponentTypes.Radius Then
                                If MathHelpers.PointsAreEqual(DirectCast(tmpBisectComponent, RadiusComponent).CenterPoint, DirectCast(tmpOuterComponent, RadiusComponent).CenterPoint) Then
                                    If Math.Abs(DirectCast(tmpBisectComponent, RadiusComponent).Radius - DirectCast(tmpOuterComponent, RadiusComponent).Radius) < 0.001 Then
                                        If tmpBisectComponent.IsPointOnLine(tmpOuterComponent.StartPoint) And tmpBisectComponent.IsPointOnLine(tmpOuterComponent.EndPoint) Then
                                            AddOuterComponent = False
                                        End If
                                    End If
                                End If

                                If AddOuterComponent Then
                                    For Each tmpPoint As PointD In tmpBisectComponent.GetIntersectionPoints(tmpOuterComponent)
                                        Dim tmpSortingVector As New VectorComponent
                                        Dim tmpNewRadius As New RadiusComponent

                                        tmpSortingVector.GenerateFromStartPointEndPoint(DirectCast(tmpBisectComponent, RadiusComponent).CenterPoint, tmpPoint)

                                        tmpNewRadius.CenterPoint = DirectCast(tmpBisectComponent, RadiusComponent).CenterPoint
                                        tmpNewRadius.Radius = DirectCast(tmpBisectComponent, RadiusComponent).Radius
                                        tmpNewRadius.StartAngle = DirectCast(tmpBisectComponent, RadiusComponent).StartAngle

                                        ' Keeps the trimmed end angle on the same turn as the
                                        ' start, so Length measures along the sweep. Example:
                                        ' start −π/2 (−1.571), positive sweep, crossing
                                        ' direction 5.0. That is above −1.571 + 2π − 0.0001 =
                                        ' 4.712, so the end angle becomes 5.0 − 2π = −1.283.
                                        ' The negative-sweep branch mirrors this for a start
                                        ' above 2π.
                                        If DirectCast(tmpBisectComponent, RadiusComponent).SweepAngle > 0 And tmpNewRadius.StartAngle < 0 And tmpSortingVector.Direction > (tmpNewRadius.StartAngle + (2 * Math.PI) - 0.0001) Then
                                            tmpNewRadius.EndAngle = tmpSortingVector.Direction - (2 * Math.PI)
                                        ElseIf DirectCast(tmpBisectComponent, RadiusComponent).SweepAngle < 0 And tmpNewRadius.StartAngle > (2 * Math.PI) And tmpSortingVector.Direction < (tmpNewRadius.StartAngle - (2 * Math.PI) + 0.0001) Then
                                            tmpNewRadius.EndAngle = tmpSortingVector.Direction + (2 * Math.PI)
                                        Else
                                            tmpNewRadius.EndAngle = tmpSortingVector.Direction
                                        End If
                                        'Add this sorting vector to the list to sort here
                                        FoundDistances.Add(tmpNewRadius.Length)
                                        ' The arc length from the start orders crossings for
                                        ' duplicate removal. The end angles go into a separate
                                        ' list that is sorted on its own and not deduplicated.
                                        ' Both the found points and the search points read
                                        ' from that list.
                                        FoundArcStartAngles.Add(tmpNewRadius.EndAngle)


                                    Next
                                End If
                            End If
                        Next

                        'Go and sort the distances now
                        Dim DuplicateDistances As New List(Of Double)
                        For i As Integer = 0 To FoundDistances.Count - 1
                            'If the duplicate cannot be found and the component has not been added already
                            If Not DuplicateDistances.Contains(FoundDistances(i)) Then
                                'Iterate through and see if there are any duplicates. If it has been found
                                'add and make sure to remove later
                                For j As Integer = 0 To FoundDistances.Count - 1
                                    'For now we can only delete eqaully found values if they are 0.01 (inches) away from another
                                    If i <> j AndAlso Math.Abs(FoundDistances(i) - FoundDistances(j)) < 0.001 Then
                                        DuplicateDistances.Add(FoundDistances(j))
                                        'Exit nested loop and go to the next component
                                        Exit For
                                    End If
                                Next
                            End If
                        Next
                        'Go through and remove all duplicates
                        For Each RemoveDist As Double In DuplicateDistances
                            FoundDistances.Remove(RemoveDist)
                        Next


                        'Sort what is left
                        FoundDistances.Sort()
                        FoundArcStartAngles.Sort()


                        For Each tmpDirection As Double In FoundArcStartAngles
                            'add this point to the list of new intersect points
                            Dim tmpPointVector As New VectorComponent
                            tmpPointVector.GenerateFromMagnitudeAndDirection(DirectCast(tmpBisectComponent, RadiusComponent).Radius, tmpDirection)
                            FoundPoints.Add(tmpPointVector.GetDestinationPoint(DirectCast(tmpBisectComponent, RadiusComponent).CenterPoint))
                        Next

                        If FoundDistances.Count > 1 Then
                            Dim SearchingDirection As Integer = 0
                            If (FoundDistances.Count Mod 2) Then SearchingDirection = 1
                            For i As Integer = 1 To FoundDistances.Count - 1
                                Dim tmpSearchingVector As New VectorComponent

                                If DirectCast(tmpBisectComponent, RadiusComponent).SweepAngle > 0 Then
                                    tmpSearchingVector.GenerateFromMagnitudeAndDirection(DirectCast(tmpBisectComponent, RadiusComponent).Radius, (FoundArcStartAngles(i - 1) + ((FoundArcStartAngles(i) - FoundArcStartAngles(i - 1)) / 2)))
                                Else
                                    tmpSearchingVector.GenerateFromMagnitudeAndDirection(DirectCast(tmpBisectComponent, RadiusComponent).Radius, (FoundArcStartAngles(i - 1) + ((FoundArcStartAngles(i) - FoundArcStartAngles(i - 1)) / 2)))
                                End If

                                Dim tmpSearchingPoint As PointD = tmpSearchingVector.GetDestinationPoint(DirectCast(tmpBisectComponent, RadiusComponent).CenterPoint)
                                ' The midpoint vector points outward from the center, so a
                                ' positive sweep steps TestingResolution toward the center and
                                ' a negative sweep steps away from it. Example: radius 10 and
                                ' TestingResolution 0.5 give a point 9.5 from the center for a
                                ' positive sweep, and 10.5 for a negative one.
                                If DirectCast(tmpBisectComponent, RadiusComponent).SweepAngle > 0 Then
                                    tmpSearchingVector.GenerateFromMagnitudeAndDirection(TestingResolution, tmpSearchingVector.Direction + Math.PI)
                                Else
                                    tmpSearchingVector.Magnitude = TestingResolution
                                End If

                                NewPoints.Add(tmpSearchingVector.GetDestinationPoint(tmpSearchingPoint))
                            Next
                        End If
                End Select
            Next

            ' No search points means no bisecting component had two crossings. This shape
            ' itself is then returned, not a copy.
            If NewPoints.Count > 0 Then
                For Each NewPoint As PointD In NewPoints
                    ' A search point fills only if it lies inside this shape and inside no
                    ' region already returned. Each region is traced once, even when several
                    ' search points fall in it.
                    Dim FillNewADP As Boolean = True

                    'First check if the point lies inside the ADP
                    'if not inside then dont look for a fill
                    If Not IsPointInside(NewPoint) Then
                        FillNewADP = False
                    Else
                        'Check to see if our new ponit lies in a hole if so
                        'don't look for a fill
                        For Each OtherADP As AAdvacnedDrawingParametric In ReturnAdvanced
                            If OtherADP.IsPointInside(NewPoint) Then
                                FillNewADP = False
                            End If

                        Next

                    End If

                    If FillNewADP Then
                        Dim NewGeneralADP As New GeneralShapeParametric
                        ' GetFilledObject is called on a fresh shape, which only supplies
                        ' AutoCalculateShape. The traced result is then passed to
                        ' CopyFromExisting on that same shape.
                        NewGeneralADP.CopyFromExisting(NewGeneralADP.GetFilledObject(ADPComponentsAndNewlyAddedComponents.ToArray, NewPoint))
                        If NewGeneralADP.Components.Count > 0 Then
                            ReturnAdvanced.Add(NewGeneralADP)
                        End If
                        ' The search point is reported even when the traced region is empty
                        ' and not kept.
                        FoundPoints.Add(NewPoint)
                    End If
                Next
            Else
                'Just return itself because it is a "shape"
                ReturnAdvanced.Add(Me)
            End If

        End If
        Return ReturnAdvanced.ToArray
    End Function


#End Region

End Class
