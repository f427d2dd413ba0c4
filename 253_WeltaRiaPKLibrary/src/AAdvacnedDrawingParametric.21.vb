' Rebuilds a parametric shape's outline from its drawing components, and turns the shape into
' render layers. Three recursive walkers trace a path one component at a time. One follows paired
' points along lines and arcs, choosing the nearest unused point in the drawing direction. The
' other two follow intersections from a last point until they reach an origin point. Each walker
' returns the pieces it found, followed by whatever its recursive call returns, so results come
' out in path order. The drawing half builds one general layer holding a filled region made from
' every component's line and arc primes, then appends reporting, adorner and detail layers.
Option Explicit On
Option Infer On

#Region " Imports "

Imports System.Drawing
Imports DorroTo.RenderControl
Imports WeltaRia.PKLibrary.SHARED

#End Region

Partial MustInherit Class AAdvacnedDrawingParametric
    Inherits ASerializableADP
    Implements IAdvancedDrawingParametric
    Implements System.ComponentModel.INotifyPropertyChanged

#Region " Private Methods "

    ''' <summary>
    ''' Walks on from LastPoint along LastComponent, picks the next point and recurses from it,
    ''' returning the traced lines and arcs in path order. A candidate must be a different location,
    ''' must not be in UsedPoints yet, and must be linked to LastComponent. UsedPoints is the
    ''' caller's dictionary and grows on every step, so all recursion branches share it and none can
    ''' reuse a point; only its keys matter. A branch stops when no candidate qualifies. A chosen
    ''' point linked to several other components starts one recursive branch per component.
    ''' </summary>
    Private Function GetComponentsFromParings(ByVal SourcePoints As Dictionary(Of ExtendedPointDetails, Integer),
                                              ByVal UsedPoints As Dictionary(Of ExtendedPointDetails, Integer), ByVal LastPoint As ExtendedPointDetails,
                                              ByVal LastComponent As PolygonComponentParing, ByVal DrawingDirection As DrawingDirections) As IComponent()
        Dim oComps As New List(Of IComponent)
        ' Maps each candidate point to its score: distance from the last point for line
        ' components, absolute angle step for arc components. The lowest score wins below. Keys
        ' come from SourcePoints' keys, so Add never meets a duplicate.
        Dim oPointTable As New Dictionary(Of ExtendedPointDetails, Double)
        For Each op In SourcePoints.Keys
            If Not op.SourcePoint = LastPoint.SourcePoint AndAlso
                Not UsedPoints.ContainsKey(op) AndAlso op.LinkedComponents.Contains(LastComponent) Then
                'Determine new vector and prune.
                Select Case LastComponent.Component.ComponentType
                    ' Clockwise accepts only points ahead along the line's own vector, within
                    ' 0.001 of its direction; counterclockwise accepts only points behind it.
                    ' Example: a line from (0,0) to (10,0) with the last point at (2,0). Clockwise
                    ' scores (5,0) as 3 and (8,0) as 6; counterclockwise accepts only points such
                    ' as (1,0), scored 1.
                    Case ComponentTypes.Line
                        Dim oVector As New VectorComponent
                        oVector.GenerateFromStartPointEndPoint(LastPoint.SourcePoint, op.SourcePoint)
                        Select Case DrawingDirection
                            Case DirectCast(PKLibrary.DrawingDirections.Clockwise, PKLibrary.DrawingDirections)
                                If Math.Abs(oVector.Direction - DirectCast(LastComponent.Component, LineComponent).GetVector.Direction) < 0.001 Then
                                    oPointTable.Add(op, oVector.Magnitude)
                                End If
                            ' Both adding and subtracting π are tried, so the reversed direction
                            ' matches whichever side of the angle range the vector's direction
                            ' falls on.
                            Case DirectCast(PKLibrary.DrawingDirections.CounterClockwise, PKLibrary.DrawingDirections)
                                If (Math.Abs(oVector.Direction - (DirectCast(LastComponent.Component, LineComponent).GetVector.Direction + Math.PI)) < 0.001) Or
                                    (Math.Abs(oVector.Direction - (DirectCast(LastComponent.Component, LineComponent).GetVector.Direction - Math.PI)) < 0.001) Then
                                    oPointTable.Add(op, oVector.Magnitude)
                                End If
                        End Select

                    Case ComponentTypes.Radius
                        'Get the bi-sweep of the two vectors.
                        'Radius line to last point.
                        'Radius line to associated point from component.
                        'If the point has bi-sweep difference, then connect to the point.
                        Dim oConnectingVector As New VectorComponent
                        Dim oAssociatedVector As New VectorComponent
                        ' Both vectors start at the arc centre, so their direction difference is
                        ' the angle swept from the last point to the candidate.
                        oConnectingVector.GenerateFromStartPointEndPoint(DirectCast(LastComponent.Component, RadiusComponent).CenterPoint, LastPoint.SourcePoint)
                        oAssociatedVector.GenerateFromStartPointEndPoint(DirectCast(LastComponent.Component, RadiusComponent).CenterPoint, op.SourcePoint)
                        Dim oVectorDifference As Double = oAssociatedVector.Direction - oConnectingVector.Direction
                        ' The accepted sign of the difference depends on both the arc's sweep sign
                        ' and the drawing direction. A negative sweep with clockwise, or a
                        ' positive sweep with counterclockwise, wants a negative difference; the
                        ' other two pairs want a positive one. Example: last point at 1.0 rad from
                        ' the centre, candidate at 0.5, negative sweep, clockwise: the difference
                        ' −0.5 is accepted with score 0.5.
                        If (DirectCast(LastComponent.Component, RadiusComponent).SweepAngle < 0.0#) Then
                            Select Case DrawingDirection
                                Case DirectCast(PKLibrary.DrawingDirections.Clockwise, PKLibrary.DrawingDirections)
                                    'The vector difference for a radius component will be negative.
                                    If oVectorDifference < 0.0# Then
                                        oPointTable.Add(op, Math.Abs(oVectorDifference))
                                    End If
                                Case DirectCast(PKLibrary.DrawingDirections.CounterClockwise, PKLibrary.DrawingDirections)
                                    If oVectorDifference > 0.0# Then
                                        oPointTable.Add(op, Math.Abs(oVectorDifference))
                                    End If
                            End Select

                        Else
                            Select Case DrawingDirection
                                Case DirectCast(PKLibrary.DrawingDirections.Clockwise, PKLibrary.DrawingDirections)
                                    If oVectorDifference > 0.0# Then
                                        oPointTable.Add(op, Math.Abs(oVectorDifference))
                                    End If
                                Case DirectCast(PKLibrary.DrawingDirections.CounterClockwise, PKLibrary.DrawingDirections)
                                    'The vector difference for a radius component will be negative.
                                    If oVectorDifference < 0.0# Then
                                        oPointTable.Add(op, Math.Abs(oVectorDifference))
                                    End If
                            End Select

                        End If

                End Select
            End If
        Next
        ' The lowest score wins: the nearest point for a line, the smallest angular step for an
        ' arc.
        Select Case LastComponent.Component.ComponentType
            Case ComponentTypes.Line
                'Determine the smallest vector.
                Dim oNextPoint As ExtendedPointDetails
                ' oNextPoint is only a placeholder key beside Double.MaxValue; bPointFound tells
                ' whether a real entry replaced it. Because the test is a strict less-than, equal
                ' scores keep whichever entry the dictionary enumerates first.
                Dim oShortestVector As New KeyValuePair(Of ExtendedPointDetails, Double)(oNextPoint, Double.MaxValue)
                Dim bPointFound As Boolean = False
                For Each op As KeyValuePair(Of ExtendedPointDetails, Double) In oPointTable
                    If op.Value < oShortestVector.Value Then
                        oShortestVector = op
                        bPointFound = True
                    End If
                Next
                'Get components from smallest vector.
                If bPointFound Then
                    ' The new line copies the last line component, then takes the stretch from the
                    ' last point to the chosen point as its endpoints. The chosen point is
                    ' recorded in UsedPoints before any recursion, so deeper calls cannot pick it
                    ' again.
                    Dim oNewLine As New LineComponent(DirectCast(LastComponent.Component, LineComponent))
                    oNewLine.StartPoint = LastPoint.SourcePoint
                    oNewLine.EndPoint = oShortestVector.Key.SourcePoint
                    oComps.Add(oNewLine)
                    'Update used points.
                    UsedPoints.Add(oShortestVector.Key, Nothing)
                    'Recurse through to the next set of pariings.
                    For Each sp As PolygonComponentParing In oShortestVector.Key.LinkedComponents
                        ' The component just walked is skipped, so the recursion carries on along
                        ' the other components that meet at the chosen point.
                        If Not sp.Component Is LastComponent.Component Then
                            ' At an intersection point the walk switches onto a different
                            ' component and inverts the drawing direction for that branch. At an
                            ' ordinary point the direction carries over unchanged.
                            If oShortestVector.Key.IsIntersectionPoint Then
                                'Flip vector direction for continuation activity.
                                If DrawingDirection = DrawingDirections.Clockwise Then
                                    oComps.AddRange(GetComponentsFromParings(SourcePoints, UsedPoints, oShortestVector.Key, sp, DrawingDirections.CounterClockwise))
                                Else
                                    oComps.AddRange(GetComponentsFromParings(SourcePoints, UsedPoints, oShortestVector.Key, sp, DrawingDirections.Clockwise))
                                End If
                            Else
                                oComps.AddRange(GetComponentsFromParings(SourcePoints, UsedPoints, oShortestVector.Key, sp, DrawingDirection))
                            End If
                        End If
                    Next
                End If
            Case ComponentTypes.Radius
                'Determine the smallest extended arc angle.
                'I'm using *double.MaxValue* here to hold the smallest difference.
                Dim oNextPoint As ExtendedPointDetails
                Dim oShortestArc As New KeyValuePair(Of ExtendedPointDetails, Double)(oNextPoint, Double.MaxValue)
                Dim bPointFound As Boolean = False
                For Each op As KeyValuePair(Of ExtendedPointDetails, Double) In oPointTable
                    If op.Value < oShortestArc.Value Then
                        oShortestArc = op
                        bPointFound = True
                    End If
                Next
                'Get components from smallest angle difference.
                If bPointFound Then
                    ' The new arc copies the last arc component, then takes new start and end
                    ' angles from the centre's directions to the last point and to the chosen
                    ' point.
                    Dim oNewArc As New RadiusComponent(DirectCast(LastComponent.Component, RadiusComponent))
                    Dim oStartPointVector As New VectorComponent
                    Dim oEndPointVector As New VectorComponent
                    oStartPointVector.GenerateFromStartPointEndPoint(DirectCast(LastComponent.Component, RadiusComponent).CenterPoint, LastPoint.SourcePoint)
                    oEndPointVector.GenerateFromStartPointEndPoint(DirectCast(LastComponent.Component, RadiusComponent).CenterPoint, oShortestArc.Key.SourcePoint)
                    oNewArc.StartAngle = oStartPointVector.Direction
                    oNewArc.EndAngle = oEndPointVector.Direction
                    oComps.Add(oNewArc)
                    'Update used points.
                    UsedPoints.Add(oShortestArc.Key, Nothing)
                    'Recurse through to the next set of components.
                    For Each sp As PolygonComponentParing In oShortestArc.Key.LinkedComponents
                        If Not sp.Component Is LastComponent.Component Then
                            If oShortestArc.Key.IsIntersectionPoint Then
                                'Flip vector direction for continuation activity.
                                If DrawingDirection = DrawingDirections.Clockwise Then
                                    oComps.AddRange(GetComponentsFromParings(SourcePoints, UsedPoints, oShortestArc.Key, sp, DrawingDirections.CounterClockwise))
                                Else
                                    oComps.AddRange(GetComponentsFromParings(SourcePoints, UsedPoints, oShortestArc.Key, sp, DrawingDirections.Clockwise))
                                End If
                            Else
                                oComps.AddRange(GetComponentsFromParings(SourcePoints, UsedPoints, oShortestArc.Key, sp, DrawingDirection))
                            End If
                        End If
                    Next
                End If
        End Select

        ' Results are depth-first: each component is followed by everything found beyond it.
        Return oComps.ToArray
    End Function

    ''' <summary>
    ''' Traces an outer boundary step by step. From LastPoint it runs along LastComponent to the
    ''' nearest qualifying intersection with any source component, emits that piece, picks the
    ''' component leaving the reached point and recurses. It stops when the origin point is reached,
    ''' when no next component is found, or at the iteration cap. ReverseCompare sets which way a
    ''' line component is travelled. AutoCorrectComponentDirections decides whether the next call's
    ''' ReverseCompare is worked out from the geometry or simply set to True.
    ''' </summary>
    Private Function GetComponentsFromOuterCalculationV2(ByVal SourceComponents() As IComponent, ByVal OriginPoint As PointD, ByVal LastPoint As PointD,
                                                       ByVal LastComponent As IComponent, ByVal ReverseCompare As Boolean,
                                                       ByVal AutoCorrectComponentDirections As Boolean, ByVal CurrentIteration As Integer) As IComponent()
        Dim oComps As New List(Of IComponent)
        Dim oPointB As PointD = LastPoint
        Dim oIntersectionComponents As New List(Of IComponent)
        Dim oNextComponent As IComponent = Nothing
        Dim oReverseComparison As Boolean = False
        Dim bOriginReached As Boolean = False
        ' CurrentIteration is passed by value, so each level counts its own depth. A first call
        ' with 0 lets levels 1 through 49 add pieces; the level that reaches 50 returns an empty
        ' array, which ends a walk that keeps going round a shape.
        CurrentIteration += 1
        If CurrentIteration >= 50 Then

            Return oComps.ToArray

        End If
        Select Case LastComponent.ComponentType
            Case ComponentTypes.Line
                Dim oThisVector As VectorComponent = DirectCast(LastComponent, LineComponent).GetVector
                Dim dRefComponentDirection As Double = 0.0#
                Dim dShortestVector As Double = Double.MaxValue
                ' With ReverseCompare the line is walked along its own direction; otherwise along
                ' the opposite one, made by subtracting π from directions of π or more and adding
                ' π to the rest. Example: a line direction of 3π/2 gives a reference of π/2 when
                ' not reversed.
                If ReverseCompare Then
                    dRefComponentDirection = oThisVector.AbsoluteDirection
                Else
                    If oThisVector.AbsoluteDirection >= Math.PI Then
                        dRefComponentDirection = oThisVector.AbsoluteDirection - Math.PI
                    Else
                        dRefComponentDirection = oThisVector.AbsoluteDirection + Math.PI
                    End If
                End If
                If Math.Abs(dRefComponentDirection - System.Math.PI * 2) < 0.001 Then
                    dRefComponentDirection = 0.0#
                End If
                For Each oThatComponent As IComponent In SourceComponents
                    ' An intersection of LastComponent qualifies only if it lies more than 0.001
                    ' from LastPoint and in the reference direction (within 0.0001); the nearest
                    ' one becomes oPointB. If none qualifies, oPointB stays at LastPoint, the
                    ' connecting line below has no length, and nothing is emitted.
                    For Each oIntersectionPoint As PointD In LastComponent.GetIntersectionPoints(oThatComponent)
                        Dim oIntersectionVector As New VectorComponent
                        oIntersectionVector.GenerateFromStartPointEndPoint(LastPoint, oIntersectionPoint)
                        If Math.Abs(oIntersectionVector.AbsoluteDirection - (System.Math.PI * 2)) < 0.001 Then
                            oIntersectionVector.Direction = 0.0#
                        End If
                        'Fixed to rounding errors, 0.00001 was too tight, I am going to make it 0.0001 for now
                        'As a note, we do not seem to have a MinError value available to check against in the dimension settings, 
                        'so 0.0001 must suffice.
                        If Math.Abs(0.0# - oIntersectionVector.Magnitude) >= 0.001 AndAlso Math.Abs(oIntersectionVector.AbsoluteDirection - dRefComponentDirection) < 0.0001 AndAlso
                            oIntersectionVector.Magnitude < dShortestVector Then
                            'POINT IS ON VECTOR- set so we know which point to use if the same point is on LINE.
                            dShortestVector = oIntersectionVector.Magnitude
                            oPointB = oIntersectionPoint
                        End If
                    Next
                Next
                'Connect last point with closest intersection point.
                Dim oConnectingLine As New LineComponent
                oConnectingLine.StartPoint = LastPoint
                oConnectingLine.EndPoint = oPointB
                ' A connecting piece shorter than 0.001 in both X and Y is dropped, together with
                ' the origin check that goes with it.
                If Not (Math.Abs(oConnectingLine.StartPoint.X - oConnectingLine.EndPoint.X) < 0.001 And Math.Abs(oConnectingLine.StartPoint.Y - oConnectingLine.EndPoint.Y) < 0.001) Then

                    ' If the origin lies on the component being walked, the walk finishes here:
                    ' the piece ends at the origin instead of at oPointB, and bOriginReached stops
                    ' recursion after the next-component search. LastPoint must differ from the
                    ' origin, so a walk that begins at the origin does not end on its first step.
                    If LastComponent.IsPointOnLine(OriginPoint) And (Not LastPoint = OriginPoint) Then
                        'Reversed this test of series because it can lead to recusive stack overflow.
                        'If previous components are colinear and no second test is done conslting the IsPointOnLine() that is too tight due to
                        'rounding the possible errors, it skips that point because a repeat point happens because the previous component DO drop a segment back to the origin point.
                        bOriginReached = True
                        Dim oConnectingLinetoOriginExtension As New LineComponent
                        oConnectingLinetoOriginExtension.StartPoint = LastPoint
                        oConnectingLinetoOriginExtension.EndPoint = OriginPoint
                        If Not (Math.Abs(oConnectingLinetoOriginExtension.StartPoint.X - oConnectingLinetoOriginExtension.EndPoint.X) < 0.001 And Math.Abs(oConnectingLinetoOriginExtension.StartPoint.Y - oConnectingLinetoOriginExtension.EndPoint.Y) < 0.001) Then
                            oComps.Add(oConnectingLinetoOriginExtension)
                        End If
                    Else
                        oComps.Add(oConnectingLine)
                    End If
                End If

            Case ComponentTypes.Radius

                ' For an arc, positions are measured as sweep distances from the arc's start by a
                ' shared helper, and negative results are ignored. dMaxSweepDistance holds the
                ' last point's position and dMinSweepDistance the nearest intersection beyond it.
                Dim oThisRadius As RadiusComponent = DirectCast(LastComponent, RadiusComponent)
                'Need to calculate sweep angle relative to the current point.
                'This takes care of any dimension calculations where intersections occur on the boundaries of the arcs.
                Dim iDist As Double
                Dim dMinSweepDistance As Double = Double.MaxValue
                Dim dMaxSweepDistance As Double = 0.0#

                ' The last point's sweep distance is where the emitted arc begins; if the helper
                ' returns a negative value, the start stays at distance 0, the arc's own start
                ' angle.
                iDist = SharedLibrary.DrawingHelpers.GetSweepDistanceFromStart(oThisRadius, LastPoint)
                If iDist >= 0.0# Then
                    If iDist > dMaxSweepDistance Then
                        dMaxSweepDistance = iDist
                    End If
                End If
                For Each op As PointD In oThisRadius.GetIntersectionPoints(SourceComponents)
                    If Not (Math.Abs(op.X - LastPoint.X) < 0.001 And Math.Abs(op.Y - LastPoint.Y) < 0.001) Then
                        iDist = SharedLibrary.DrawingHelpers.GetSweepDistanceFromStart(oThisRadius, op)
                        If iDist >= 0.0# Then
                            If iDist < dMinSweepDistance Then
                                ' Intersections at LastPoint are skipped. A point qualifies only
                                ' if it lies past the last point and nearer than the best so far;
                                ' it then becomes oPointB. Example: last point at 0.5 and
                                ' intersections at 0.3, 1.2 and 2.0 give a piece ending at 1.2.
                                If iDist > dMaxSweepDistance Then
                                    dMinSweepDistance = iDist
                                    oPointB = op
                                End If
                            End If
                        End If
                    End If
                Next
                ' If the origin sits on this arc more than 0.0001 past the last point, its sweep
                ' distance becomes the end of the emitted piece and the walk is marked finished.
                iDist = SharedLibrary.DrawingHelpers.GetSweepDistanceFromStart(oThisRadius, OriginPoint)
                If iDist >= 0.0# Then
                    If iDist > dMaxSweepDistance + 0.0001 Then
                        dMinSweepDistance = iDist
                        bOriginReached = True
                    End If
                End If
                ' An arc is emitted only when an end distance was found and is positive. The new
                ' arc keeps the centre and radius and spans from the last point's distance to the
                ' end distance. Both distances are added to the start angle for a positive sweep
                ' and subtracted for a negative one. Example: start angle 3, negative sweep,
                ' distances 0.5 and 1.2 give angles 2.5 to 1.8.
                If dMinSweepDistance < Double.MaxValue AndAlso dMinSweepDistance > 0.0# Then
                    Dim oNewRadius As New RadiusComponent
                    oNewRadius.CenterPoint = oThisRadius.CenterPoint
                    oNewRadius.Radius = oThisRadius.Radius
                    If oThisRadius.SweepAngle > 0.0# Then
                        oNewRadius.StartAngle = oThisRadius.StartAngle + dMaxSweepDistance
                    Else
                        oNewRadius.StartAngle = oThisRadius.StartAngle - dMaxSweepDistance
                    End If
                    If oThisRadius.SweepAngle > 0.0# Then
                        oNewRadius.EndAngle = oThisRadius.StartAngle + dMinSweepDistance
                    Else
                        oNewRadius.EndAngle = oThisRadius.StartAngle - dMinSweepDistance
                    End If
                    oComps.Add(oNewRadius)
                End If
        End Select

        'Find all intersection components that share this vector.
        For Each oScavengedComponent As IComponent In SourceComponents
            ' Every other source component that passes through oPointB is a candidate for the next
            ' leg.
            If oScavengedComponent Is LastComponent Then
                Continue For
            End If
            If oScavengedComponent.IsPointOnLine(oPointB) Then
                'This point uses the component for it's vector start.
                oIntersectionComponents.Add(oScavengedComponent)
            End If
        Next
        'Calculate offset of the closest vector for each component and reverse base vector.
        'Add greatest offest to the outerReduced list.
        If oIntersectionComponents.Count > 0 Then
            ' oReverseVector points from oPointB back along the piece just walked and is the
            ' baseline for ranking exits. dNextShortestVectorB starts at Double.MinValue, so the
            ' first valid exit is always taken.
            Dim oReverseVector As New VectorComponent
            Dim oReverseVectorB As New VectorComponent
            Dim dNextShortestVectorB As Double = Double.MinValue
            oReverseVector.GenerateFromStartPointEndPoint(oPointB, LastPoint)
            oReverseVectorB.GenerateFromStartPointEndPoint(LastPoint, oPointB)
            For Each oTestComponent As IComponent In oIntersectionComponents
                Dim oTestVector As New VectorComponent
                Dim oTestVectorB As New VectorComponent
                Dim oTestVectorC As New VectorComponent
                ' Each candidate offers two exits from oPointB: toward its start point
                ' (oTestVectorB) and toward its end point (oTestVectorC). An exit whose endpoint
                ' lies within 0.001 of oPointB is skipped, since it has no direction. oTestVector
                ' is the candidate's own start-to-end direction, used below to tell which way the
                ' exit runs along it.
                oTestVector.GenerateFromStartPointEndPoint(oTestComponent.StartPoint, oTestComponent.EndPoint)
                oTestVectorB.GenerateFromStartPointEndPoint(oPointB, oTestComponent.StartPoint)
                oTestVectorC.GenerateFromStartPointEndPoint(oPointB, oTestComponent.EndPoint)
                'Start point must be different than the last point for the calc to work properly.
                If Math.Abs(oTestVectorB.Magnitude - 0.0#) >= 0.001 Then
                    Dim dTestDirection As Double = oTestVectorB.Direction
                    'Use the next point to test any radius component vector using the starting vector. 
                    'In this way we determine the next required component.
                    Select Case oTestComponent.ComponentType
                        Case ComponentTypes.Radius
                            Dim oTestArc As RadiusComponent = DirectCast(oTestComponent, RadiusComponent)
                            Dim oTangalSweepLine As New VectorComponent
                            Dim oTestArcPoint As New VectorComponent
                            oTestArcPoint.GenerateFromStartPointEndPoint(oTestArc.CenterPoint, oPointB)
                            Dim dArcDesiredExtension As Double = oTestArc.StartAngle - oTestArcPoint.Direction
                            Dim dArcExtensionPer As Double = dArcDesiredExtension / 16
                            ' For an arc, the straight chord to its start is not the leaving
                            ' direction. Instead a chord is aimed at a point on the circle one
                            ' sixteenth of the angle from oPointB toward the start angle, and its
                            ' direction stands in for the arc's heading. Example: oPointB at 1.6
                            ' rad and a start angle of 0 give a sample point at 1.5 rad.
                            oTangalSweepLine.GenerateFromStartPointEndPoint(oPointB, New PointD(CDbl(oTestArc.CenterPoint.X + (Math.Cos(oTestArcPoint.Direction + dArcExtensionPer) * oTestArc.Radius)), CDbl(oTestArc.CenterPoint.Y + (Math.Sin(oTestArcPoint.Direction + dArcExtensionPer) * oTestArc.Radius))))
                            dTestDirection = oTangalSweepLine.Direction
                    End Select
                    'Compensate for 0 degree offset.
                    If dTestDirection < oReverseVector.Direction Then
                        ' Exit directions below the reverse direction are moved up a full turn, so
                        ' exits are compared as angles turned from the back direction in
                        ' increasing angle, and the largest wins. Example: with a reverse
                        ' direction of π, exits at π/2 and 3π/2 become 5π/2 and 3π/2, so the exit
                        ' at π/2 is chosen.
                        dTestDirection += (Math.PI * 2)
                    End If
                    'PROTECTION AGAINST CYCLING ENDLESSLY AROUND THE OUTSIDE OF THE ENTIRE OBSTRUCTION.
                    If dTestDirection > dNextShortestVectorB Then
                        ' The winner becomes the next component, and oReverseComparison records
                        ' how the next call should walk it.
                        dNextShortestVectorB = dTestDirection
                        oNextComponent = oTestComponent
                        Select Case oTestComponent.ComponentType
                            Case ComponentTypes.Line
                                If AutoCorrectComponentDirections Then
                                    ' With autocorrection, True means the exit toward the start
                                    ' runs the same way as the line's start-to-end direction, so
                                    ' the next call walks the line's own direction; False makes it
                                    ' use the reversed direction. Without autocorrection, line
                                    ' exits always set True.
                                    If Math.Abs(oTestVectorB.AbsoluteDirection - oTestVector.AbsoluteDirection) < 0.001 Then
                                        oReverseComparison = True
                                    Else
                                        oReverseComparison = False
                                    End If
                                Else
                                    oReverseComparison = True
                                End If

                            Case ComponentTypes.Radius
                                Dim oTestArc As RadiusComponent = DirectCast(oTestComponent, RadiusComponent)
                                Dim oNextComponentVector As New VectorComponent
                                oNextComponentVector.GenerateFromStartPointEndPoint(oTestArc.CenterPoint, oPointB)
                                If AutoCorrectComponentDirections Then
                                    ' For an arc exit, the flag depends on whether oPointB's angle
                                    ' lies past the start angle in the sweep's sense. The next
                                    ' call reads ReverseCompare only for line components, so this
                                    ' value is not used when the arc is walked.
                                    If (oTestArc.SweepAngle > 0.0# And (oNextComponentVector.AbsoluteDirection - oTestArc.StartAngle) > 0.0#) _
                                        Or (oTestArc.SweepAngle < 0.0# And (oNextComponentVector.AbsoluteDirection - oTestArc.StartAngle) < 0.0#) Then
                                        oReverseComparison = True
                                    Else
                                        oReverseComparison = False
                                    End If
                                Else
                                    oReverseComparison = True
                                End If
                        End Select
                    End If
                End If
                ' The same ranking is repeated for the exit toward the candidate's end point; if
                ' that exit scores higher, it replaces the earlier choice.
                If Math.Abs(oTestVectorC.Magnitude - 0.0#) >= 0.001 Then
                    Dim dTestDirection As Double = oTestVectorC.Direction
                    'Use the next point to test any radius component vector using the starting vector. 
                    'In this way we determine the next required component.
                    Select Case oTestComponent.ComponentType
                        Case ComponentTypes.Radius
                            Dim oTestArc As RadiusComponent = DirectCast(oTestComponent, RadiusComponent)
                            Dim oTangalSweepLine As New VectorComponent
                            Dim oTestArcPoint As New VectorComponent
                            oTestArcPoint.GenerateFromStartPointEndPoint(oTestArc.CenterPoint, oPointB)

                            ' When oPointB sits at angle 0 or a full turn from the centre, its
                            ' direction is snapped to whichever of those the arc's start or end
                            ' uses, so the step toward the end angle is measured from the same
                            ' side of the wrap.
                            If Math.Abs(oTestArcPoint.AbsoluteDirection) < 0.0001 Or Math.Abs(oTestArcPoint.AbsoluteDirection - (Math.PI * 2.0#)) < 0.0001 Then
                                If Math.Abs(oTestArc.StartAngle) < 0.0001 Or Math.Abs(oTestArc.EndAngle) < 0.0001 Then
                                    oTestArcPoint.Direction = 0.0#
                                ElseIf Math.Abs(oTestArc.StartAngle - (Math.PI * 2.0#)) < 0.0001 Or Math.Abs(oTestArc.EndAngle - (Math.PI * 2.0#)) < 0.0001 Then
                                    oTestArcPoint.Direction = (Math.PI * 2)
                                End If
                            End If

                            ' As for the start exit, a point one sixteenth of the way toward the
                            ' end angle gives the arc's leaving direction.
                            Dim dArcDesiredExtension As Double = oTestArc.EndAngle - oTestArcPoint.Direction
                            Dim dArcExtensionPer As Double = dArcDesiredExtension / 16
                            oTangalSweepLine.GenerateFromStartPointEndPoint(oPointB, New PointD(CDbl(oTestArc.CenterPoint.X + (Math.Cos(oTestArcPoint.Direction + dArcExtensionPer) * oTestArc.Radius)), CDbl(oTestArc.CenterPoint.Y + (Math.Sin(oTestArcPoint.Direction + dArcExtensionPer) * oTestArc.Radius))))
                            dTestDirection = oTangalSweepLine.Direction
                    End Select
                    'Compensate for 0 degree offset.
                    If dTestDirection < oReverseVector.Direction Then
                        dTestDirection += (Math.PI * 2)
                    End If
                    'PROTECTION AGAINST CYCLING ENDLESSLY AROUND THE OUTSIDE OF THE ENTIRE OBSTRUCTION.
                    If dTestDirection > dNextShortestVectorB Then
                        dNextShortestVectorB = dTestDirection
                        oNextComponent = oTestComponent
                        Select Case oTestComponent.ComponentType
                            Case ComponentTypes.Line
                                If AutoCorrectComponentDirections Then
                                    'THIS OVER PURIFIES THE DIRECTIONS, SO NOW ROUND OFF ERRORS BACK IN?
                                    Dim dTemp As Double = oTestVectorC.AbsoluteDirection
                                    Dim dTempB As Double = oTestVector.AbsoluteDirection
                                    ' Assigning Nothing to a Double sets it to 0, so directions
                                    ' within 0.0001 of a full turn compare as 0.
                                    If Math.Abs(dTemp - (Math.PI * 2)) < 0.0001 Then
                                        dTemp = Nothing
                                    End If
                                    If Math.Abs(dTempB - (Math.PI * 2)) < 0.0001 Then
                                        dTempB = Nothing
                                    End If
                                    ' True when the exit toward the end runs along the line's
                                    ' start-to-end direction.
                                    If Math.Abs(dTemp - dTempB) < 0.001 Then
                                        oReverseComparison = True
                                    Else
                                        oReverseComparison = False
                                    End If
                                Else
                                    oReverseComparison = True
                                End If

                            Case ComponentTypes.Radius
                                Dim oTestArc As RadiusComponent = DirectCast(oTestComponent, RadiusComponent)
                                Dim oNextComponentVector As New VectorComponent
                                oNextComponentVector.GenerateFromStartPointEndPoint(oTestArc.CenterPoint, oPointB)
                                If AutoCorrectComponentDirections Then
                                    ' The same test as for the start exit, using the end angle
                                    ' minus oPointB's angle.
                                    If (oTestArc.SweepAngle > 0.0# And (oTestArc.EndAngle - oNextComponentVector.AbsoluteDirection) > 0.0#) _
                                        Or (oTestArc.SweepAngle < 0.0# And (oTestArc.EndAngle - oNextComponentVector.AbsoluteDirection) < 0.0#) Then
                                        oReverseComparison = True
                                    Else
                                        oReverseComparison = False
                                    End If
                                Else
                                    oReverseComparison = True
                                End If
                        End Select
                    End If
                End If
            Next
        End If
        ' Recursion continues from oPointB on the chosen component unless the origin was reached
        ' on this step. Pieces from deeper levels are appended after this level's piece.
        If Not IsNothing(oPointB) And Not IsNothing(oNextComponent) Then
            If Not bOriginReached Then
                oComps.AddRange(GetComponentsFromOuterCalculationV2(SourceComponents, OriginPoint,
                                                                    oPointB, oNextComponent,
                                                                    oReverseComparison, AutoCorrectComponentDirections, CurrentIteration))
            Else
                Return oComps.ToArray
            End If

        End If
        Return oComps.ToArray
    End Function

    ''' <summary>
    ''' A variant of the boundary trace for line components. From LastPoint it looks backward along
    ''' LastComponent, opposite its direction, for the nearest intersection, then tries every
    ''' component that meets there. A branch contributes only if its recursion returns something; it
    ''' then adds the whole intersecting component, untrimmed, followed by the recursion's pieces.
    ''' UsedPoints is the caller's list and grows with each visited point; reaching a point already
    ''' in it ends that branch.
    ''' </summary>
    Private Function GetComponentsFromOuterCalculation(ByVal SourceComponents() As IComponent, ByVal UsedPoints As List(Of PointD),
                                          ByVal OriginPoint As PointD, ByVal LastPoint As PointD, ByVal LastComponent As IComponent) As IComponent()
        Dim oComps As New List(Of IComponent)
        Dim oPointB As New PointD
        ' LastPoint goes into UsedPoints before the search, so later levels treat it as visited.
        Dim oIntersectionComponents As New List(Of IComponent)
        'Add the last point to the list of used points.
        UsedPoints.Add(LastPoint)
        'Calculate all intersection components for the last component.
        Select Case LastComponent.ComponentType
            'Need to calculate for all three possible intersection components.
            Case ComponentTypes.Line
                Dim oThisVector As VectorComponent = DirectCast(LastComponent, LineComponent).GetVector
                Dim dRefComponentDirection As Double = 0.0#
                Dim dShortestVector As Double = Double.MaxValue
                ' The reference is the line's direction turned half a turn: π is subtracted from
                ' directions of π or more and added to the rest.
                If oThisVector.Direction >= Math.PI Then
                    dRefComponentDirection = oThisVector.Direction - Math.PI
                Else
                    dRefComponentDirection = oThisVector.Direction + Math.PI
                End If
                For Each oThatComponent As IComponent In SourceComponents
                    For Each oIntersectionPoint As PointD In LastComponent.GetIntersectionPoints(oThatComponent)

                        Dim oIntersectionVector As New VectorComponent
                        oIntersectionVector.GenerateFromStartPointEndPoint(LastPoint, oIntersectionPoint)
                        'Fixed to rounding errors, 0.00001 was too tight, I am going to make it 0.0001 for now
                        'As a note, we do not seem to have a MinError value available to check against in the dimension settings, 
                        'so 0.0001 must suffice.
                        If Math.Abs(0.0# - oIntersectionVector.Magnitude) >= 0.001 AndAlso Math.Abs(oIntersectionVector.Direction - dRefComponentDirection) < 0.001 Then
                            ' Intersections in the reference direction within 0.001 of the current
                            ' nearest distance share it, and all their components are kept. A
                            ' strictly nearer one clears the list and starts it again. Example:
                            ' hits at distances 4, 4.0005 and 3 leave only the component at 3.
                            If Math.Abs(oIntersectionVector.Magnitude - dShortestVector) < 0.001 Then
                                'Add this component to the list of components sharing the vector.
                                oIntersectionComponents.Add(oThatComponent)
                            ElseIf oIntersectionVector.Magnitude < dShortestVector Then
                                'Clear all existing components that share the higher vector and reset vectors.
                                'Add a new set of components that share this new vector. 
                                dShortestVector = oIntersectionVector.Magnitude
                                oPointB = oIntersectionPoint
                                oIntersectionComponents.Clear()
                                oIntersectionComponents.Add(oThatComponent)
                            End If
                        End If
                    Next
                Next
            Case ComponentTypes.Radius
        End Select
        'Calculated intersection point is in oPointB.
        'Determine if we can connect to the origin point.
        'Initiate current recurse.
        Dim bOriginReached As Boolean = False
        If Not IsNothing(oPointB) And Not IsNothing(oIntersectionComponents) Then
            'Extend the recurse if the point is within the bounds of the last component.
            If LastComponent.IsPointOnLine(OriginPoint) And Not OriginPoint = LastPoint Then
                ' The path closes with a line to the origin only when the origin lies on
                ' LastComponent away from LastPoint and is no farther than oPointB. Example: an
                ' origin 5 away and a nearest intersection 7 away close the path; an intersection
                ' 3 away continues the search there instead.
                Dim oEndLine As New VectorComponent
                Dim oVectorCheck As New VectorComponent
                oEndLine.GenerateFromStartPointEndPoint(LastPoint, OriginPoint)
                oVectorCheck.GenerateFromStartPointEndPoint(LastPoint, oPointB)
                If oVectorCheck.Magnitude >= oEndLine.Magnitude Then
                    bOriginReached = True
                    oComps.Add(New LineComponent(LastPoint, oEndLine.GetDestinationPoint(LastPoint), False))
                End If
            End If
            'Continue recursive search.
            If Not bOriginReached Then
                'If point is in the list of used points, don't add to the list..we are starting a loop.
                Dim bHasBeenUsed As Boolean = False
                ' Points within 0.001 in both X and Y count as the same; a match means the walk
                ' has looped.
                For Each op As PointD In UsedPoints
                    'Fixed to rounding errors, 0.00001 was too tight, I am going to make it 0.0001 for now
                    'As a note, we do not seem to have a MinError value available to check against in the dimension settings, 
                    'so 0.0001 must suffice.
                    If Math.Abs(oPointB.X - op.X) < 0.001 And Math.Abs(oPointB.Y - op.Y) < 0.001 Then
                        bHasBeenUsed = True
                        Exit For
                    End If
                Next
                If Not bHasBeenUsed Then
                    For Each oInterComp As IComponent In oIntersectionComponents
                        ' Each component meeting at oPointB is tried in turn with the same
                        ' UsedPoints, so points visited by an earlier branch are blocked for later
                        ' ones.
                        Dim oStuff As IComponent() = GetComponentsFromOuterCalculation(SourceComponents, UsedPoints, OriginPoint, oPointB, oInterComp)
                        If oStuff.Length > 0 Then
                            oComps.Add(oInterComp)
                            oComps.AddRange(oStuff)
                        End If
                    Next
                End If
            End If
        End If
        Return oComps.ToArray
    End Function

#End Region

#Region " AAdvacnedDrawingParametric Members "

    ''' <summary>
    ''' Produces the layers for this shape; when ValidForDrawing is False nothing is drawn and an
    ''' empty list is returned. The result lists the general layer first, then the optional
    ''' dimension reports, the adorners, and each drawing detail's layers in DrawingDetails
    ''' enumeration order.
    ''' </summary>
    Public Overridable Overloads Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList Implements IAdvancedDrawingParametric.DrawMeLayers
        Dim oArrList As New System.Collections.ArrayList
        If ValidForDrawing() Then
            Dim oGeneralLayer As New Primes.LayerContainer(DrawingSettings.LayerName)
            ' The layer name from the settings is replaced by the assigned window's sub-unit name
            ' only when that option is on, a window is assigned, and the name is not empty.
            If DrawingSettings.UseAssignedWindowNameForLayerName And Not IsNothing(AssignedWindow) Then
                If AssignedWindow.SubUnitName.Length > 0 Then
                    oGeneralLayer.sLayerName = AssignedWindow.SubUnitName
                End If
            End If
            oGeneralLayer.DrawOrder = DrawingSettings.LayerDrawOrder
            Dim oColor As Color = System.Drawing.Color.Empty
            ' A closed shape becomes a filled region and an open shape goes through the open-shape
            ' path; oColor is passed as Color.Empty, which the closed-region code treats as no
            ' override.
            If CloseShape Then
                DrawRegionClosedShape(oGeneralLayer, oColor)
            Else
                If Not oColor.IsEmpty Then oColor = System.Drawing.Color.Green
                DrawRegionOpenShape(oGeneralLayer, oColor)
            End If
            oArrList.Add(oGeneralLayer)
            If AddReportingLayers Then
                oArrList.AddRange(DrawDimensionReports(DimensionReportingSettings))
            End If
            oArrList.AddRange(DrawAdorners())

            For Each dd In DrawingDetails
                oArrList.AddRange(dd.Value.DrawMe(Me))
            Next
        End If
        Return oArrList
    End Function

    'Method creates a general layer and adds primes to it based on the components of the parametric.
    Private Sub DrawRegionClosedShape(ByVal oGeneralLayer As Primes.LayerContainer, ByVal overrideColor As Color)
        ' Fill colour precedence: the region starts from FillStyle. The settings' fill replaces it
        ' when OverrideRegionFillColor is set. A non-empty overrideColor is applied last and wins.
        Dim oRegion As New Primes.DrawRegion(FillStyle)
        oRegion.LineColor = oDrawingSettings.PrimesColor
        If oDrawingSettings.OverrideRegionFillColor Then
            'This features allows options for drawing general or specific assembly parametrics that can reside within a previously drawn section view
            'and assumes the background fill color of the section view. The ability to override supports the various assembly color schemes.
            oRegion.Fill = oDrawingSettings.RegionFillColor
        End If
        If Not overrideColor.IsEmpty Then
            oRegion.Fill = overrideColor
        End If
        If oDrawingSettings.DrawingType = ADPDrawingTypes.Dashed Then
            ' The line style index is converted with Convert.ToInt16, which throws
            ' OverflowException for values outside the Int16 range.
            oRegion.LineStyle = Convert.ToInt16(oDrawingSettings.GetLineStyleIndex)
        End If
        For Each oComponent As IComponent In Components
            For Each oPrime As Primes.ADrawItems In oComponent.GenerateGeneralPrimeList
                ' Select Case on the type matches the exact runtime type, so only plain DrawLine
                ' and DrawArc primes are copied; other primes, derived types included, are left
                ' out.
                Select Case oPrime.GetType
                    Case GetType(Primes.DrawLine)
                        Dim oLine As Primes.DrawLine = DirectCast(oPrime, Primes.DrawLine)
                        oRegion.AddLine(oLine.X1, oLine.Y1, oLine.X2, oLine.Y2)
                    Case GetType(Primes.DrawArc)
                        Dim oArc As Primes.DrawArc = DirectCast(oPrime, Primes.DrawArc)
                        ' The arc is passed with its raw end angle as the start and start minus
                        ' end as the sweep. Example: StartAngleRaw 90 and EndAngleRaw 30 give a
                        ' start of 30 and a sweep of 60.
                        oRegion.AddArc(oArc.CenterX, oArc.CenterY, oArc.Radius, CDbl(oArc.EndAngleRaw), CDbl(oArc.StartAngleRaw) - CDbl(oArc.EndAngleRaw))
                End Select
            Next
        Next
        ' The image is configured on the region before the region is placed on the layer.
        DrawRegionImage(oRegion)
        oGeneralLayer.AddPrime(oRegion)
    End Sub

    Private Sub DrawRegionImage(ByVal oRegion As Primes.DrawRegion)
        ' Fills the region with an image when DrawImage is set. A non-blank path gets a leading
        ' directory separator if it lacks one; a blank path is passed on unchanged.
        If DrawingSettings.DrawImage Then
            Dim sRegionImage As String = DrawingSettings.ImagePath
            If String.IsNullOrWhiteSpace(DrawingSettings.ImagePath) = False Then
                If Not sRegionImage.StartsWith(System.IO.Path.DirectorySeparatorChar) Then
                    sRegionImage = System.IO.Path.DirectorySeparatorChar & sRegionImage
                End If
            End If

            oRegion.SetImage(sRegionImage)
            ' The image item is the last RegionImage in RegionItems after SetImage;
            ' Enumerable.Last throws InvalidOperationException if there is none. The Select with
            ' an identity lambda leaves the items unchanged.
            Dim oImage As Primes.DrawRegion.RegionImage = _
            Linq.Enumerable.Last(Linq.Enumerable.Select(Linq.Enumerable.OfType(Of Primes.DrawRegion.RegionImage)(oRegion.RegionItems), Function(ri) ri))
            If DrawingSettings.TileImage Then
                oImage.TileImage = True
                oImage.WrapMode = DrawingSettings.WrapMode
                oImage.TileWidth = DrawingSettings.TileWidth
                oImage.TileHeight = DrawingSettings.TileHeight
            End If

            Dim oMatrix As Single(,) = Nothing

            ' Spaces are stripped from the matrix text before conversion. A parsed matrix takes
            ' precedence; colour shading and opacity apply only when no matrix was produced.
            If Not String.IsNullOrEmpty(DrawingSettings.ColorMatrix) Then
                oMatrix = Primes.PrimeHelper.ConvertStringToMatrix(DrawingSettings.ColorMatrix.Replace(" ", String.Empty))
            End If

            If Not oMatrix Is Nothing Then
                oImage.ColorMatrix = oMatrix
            Else
                If DrawingSettings.UseColorShading Then
                    oImage.UseColorShading = True
                    oImage.ColorShading = DrawingSettings.ColorShading
                    oImage.Opacity = DrawingSettings.Opacity
                End If
            End If
            ' RotateFlip is applied in every case, with or without tiling, matrix or shading.
            oImage.RotateFlip = DrawingSettings.RotateFlip
        End If
    End Sub


#End Region

End Class
