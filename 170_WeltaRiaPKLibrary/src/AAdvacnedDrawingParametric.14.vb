' Traces closed outlines through a set of line and arc components, and turns the parametric shape
' into drawable layers. The two private tracing routines start from a current point and component,
' find the next crossing ahead, then pick the adjoining component to continue on and recurse until
' they reach an origin point or a stop condition. The newer routine caps the recursion depth at
' 50, and the older one shares a list of visited points across all its calls so that loops end.
' DrawMeLayers first calls ValidForDrawing, then emits one main layer followed by
' dimension-report, adorner and drawing-detail layers. The breakout overloads all forward to one
' that combines DrawMeLayers output with optional dimension reports.
Imports System.ComponentModel
Imports ZALDETIA.CommonLibrary
Imports System.Drawing
Imports DorroTo.RenderControl.Primes
Imports ZALDETIA.Interface.Drawing

Partial Public MustInherit Class AAdvacnedDrawingParametric
    Inherits ASerializableADP
    Implements IAdvancedDrawingParametric, INotifyPropertyChanged

#Region " Shared Methods "

    ''' <summary>
    ''' Walks one step of the outline from LastPoint along LastComponent, emits the trimmed piece it
    ''' covered, then recurses on the next adjoining component, so the array comes back in travel
    ''' order. ReverseCompare is read only in the Line case: True follows the line's own vector
    ''' direction and False the opposite one. CurrentIteration is passed by value, so it counts
    ''' depth along this one chain; once it reaches 50 an empty array comes back and the chain
    ''' simply ends there.
    ''' </summary>
    Private Function GetComponentsFromOuterCalculationV2(ByVal SourceComponents() As IComponent, ByVal OriginPoint As PointD, ByVal LastPoint As PointD, ByVal LastComponent As IComponent, ByVal ReverseCompare As Boolean, ByVal AutoCorrectComponentDirections As Boolean, ByVal CurrentIteration As Integer) As IComponent()

        Dim oFinalComponentList As New List(Of IComponent)
        ' Starts equal to LastPoint, so when no crossing qualifies the segment built below has
        ' zero length and nothing is added.
        Dim oNextPoint As PointD = LastPoint
        Dim oMatchingComponents As New List(Of IComponent)
        Dim oNextComponent As IComponent = Nothing
        Dim oReverseComponentMode As Boolean = False
        ' Set when the origin lies ahead on the current component. It suppresses the recursive
        ' call, so the walk ends with the piece that reaches the origin.
        Dim stop_AtOrigin As Boolean = False

        ' The increment comes before the check, so a first call passed 0 works at depth 1, and the
        ' call that would reach depth 50 returns an empty array.
        CurrentIteration += 1
        If CurrentIteration >= 50 Then
            Return oFinalComponentList.ToArray
        End If

        Select Case LastComponent.ComponentType
            Case ComponentTypes.Line

                Dim oLastVector As VectorComponent = CType(LastComponent, LineComponent).GetVector
                Dim nChosenAngle As Double = 0.0#
                Dim nInitialDistance As Double = Double.MaxValue

                ' This is the heading the next point must have as seen from LastPoint. For
                ' example, a line with absolute direction π/2 gives π/2 when ReverseCompare is
                ' True and 3π/2 when it is False, while a direction of 3π/2 with False gives π/2.
                If ReverseCompare Then
                    nChosenAngle = oLastVector.AbsoluteDirection
                Else
                    If oLastVector.AbsoluteDirection >= Math.PI Then
                        nChosenAngle = oLastVector.AbsoluteDirection - Math.PI
                    Else
                        nChosenAngle = oLastVector.AbsoluteDirection + Math.PI
                    End If
                End If

                'Fixes rounding issue with VB
                If Math.Abs(nChosenAngle - (2 * Math.PI)) < 0.001 Then
                    ' A heading within 0.001 of 2π is treated as 0, so it compares equal to test
                    ' vectors that are snapped the same way below.
                    nChosenAngle = 0
                End If

                ' Of every crossing LastComponent has with any source component, including itself,
                ' this keeps the nearest one lying along the chosen heading. On a tie the first
                ' one found is kept, because the distance test is strict.
                For Each oComponent As IComponent In SourceComponents
                    For Each oIntersection As PointD In LastComponent.GetIntersectionPoints(oComponent)
                        Dim oTestVector As New VectorComponent
                        oTestVector.GenerateFromStartPointEndPoint(LastPoint, oIntersection)
                        'Fixes rounding issue with VB
                        If Math.Abs(oTestVector.AbsoluteDirection - (2 * Math.PI)) < 0.001 Then
                            oTestVector.Direction = 0
                        End If
                        'In order for the two algorithms below not to catch the start point as the closest intersection
                        'first rule that checks to make sure the next vector has a magnitude != 0.
                        If Math.Abs(0.0# - oTestVector.Magnitude) < 0.001 Then Continue For

                        ' The heading must match within 0.0001 rad, which is tighter than the
                        ' 0.001 snapping tolerance. For example, going from (0,0) with heading 0,
                        ' crossings at (5,0) and then (2,0) give distances 5 and 2, so (2,0) wins.
                        If Math.Abs(oTestVector.AbsoluteDirection - nChosenAngle) < 0.0001 _
                        AndAlso oTestVector.Magnitude < nInitialDistance Then
                            nInitialDistance = oTestVector.Magnitude
                            oNextPoint = oIntersection
                        End If
                    Next
                Next

                Dim oFinalVector As New LineComponent
                oFinalVector.StartPoint = LastPoint
                oFinalVector.EndPoint = oNextPoint
                ' A segment is emitted only when the two end points differ by 0.001 or more on at
                ' least one axis. A failed search leaves oNextPoint on LastPoint, and this test
                ' skips it.
                If Not (Math.Abs(oFinalVector.StartPoint.X - oFinalVector.EndPoint.X) < 0.001 _
                And Math.Abs(oFinalVector.StartPoint.Y - oFinalVector.EndPoint.Y) < 0.001) Then
                    ' If the origin lies anywhere on this line, the emitted piece runs to the
                    ' origin instead of to the found crossing, and the walk stops after it. The
                    ' case where LastPoint equals the origin is excluded, so a step that begins at
                    ' the origin is not cut down to nothing.
                    If LastComponent.IsPointOnLine(OriginPoint) And Not LastPoint = OriginPoint Then
                        stop_AtOrigin = True
                        Dim oFinalTarget As New LineComponent
                        oFinalTarget.StartPoint = LastPoint
                        oFinalTarget.EndPoint = OriginPoint
                        If Not (Math.Abs(oFinalTarget.StartPoint.X - oFinalTarget.EndPoint.X) < 0.001 _
                        And Math.Abs(oFinalTarget.StartPoint.Y - oFinalTarget.EndPoint.Y) < 0.001) Then
                            oFinalComponentList.Add(oFinalTarget)
                        End If
                    Else
                        oFinalComponentList.Add(oFinalVector)
                    End If

                End If

            Case ComponentTypes.Radius

                Dim oLastRadiusComponent As RadiusComponent = CType(LastComponent, RadiusComponent)
                Dim nInitialSweep As Double = Double.MaxValue
                Dim nFinalSweep As Double = 0
                Dim nSweepDistance As Double = 0
                ' nFinalSweep becomes how far LastPoint sits along the arc from its start. A
                ' negative result is ignored and leaves it at 0.
                nSweepDistance = SharedLibrary.DrawingHelpers.GetSweepDistanceFromStart(oLastRadiusComponent, LastPoint)
                If nSweepDistance >= 0 And nSweepDistance > nFinalSweep Then
                    nFinalSweep = nSweepDistance
                End If
                ' Picks the crossing with the smallest sweep distance strictly beyond LastPoint's.
                ' For example, with LastPoint at sweep 0.5 and crossings at 0.3, 1.2 and 2.0, the
                ' crossing at 1.2 is selected.
                For Each Intersection In oLastRadiusComponent.GetIntersectionPoints(SourceComponents)
                    'First of all ignore all intersections with the start point
                    If Math.Abs(Intersection.X - LastPoint.X) < 0.001 And Math.Abs(Intersection.Y - LastPoint.Y) < 0.001 Then Continue For

                    nSweepDistance = SharedLibrary.DrawingHelpers.GetSweepDistanceFromStart(oLastRadiusComponent, Intersection)

                    If nSweepDistance >= 0 And nSweepDistance < nInitialSweep And nSweepDistance > nFinalSweep Then
                        nInitialSweep = nSweepDistance
                        oNextPoint = Intersection
                    End If
                Next
                ' An origin lying more than 0.0001 beyond LastPoint on the arc sets the end sweep
                ' to the origin's sweep and ends the walk after this piece.
                nSweepDistance = SharedLibrary.DrawingHelpers.GetSweepDistanceFromStart(oLastRadiusComponent, OriginPoint)
                If nSweepDistance >= 0 And nSweepDistance > nFinalSweep + 0.0001 Then
                    nInitialSweep = nSweepDistance
                    stop_AtOrigin = True
                End If
                ' Builds the covered sub-arc on the same circle, from nFinalSweep to nInitialSweep
                ' measured from StartAngle with the sign of SweepAngle. For example, StartAngle 0
                ' with a positive sweep, LastPoint at 0.5 and the end at 1.2 gives angles 0.5 to
                ' 1.2. StartAngle 3 with a negative sweep gives 2.5 to 1.8. Nothing is added when
                ' no end was found.
                If nInitialSweep < Double.MaxValue AndAlso nInitialSweep > 0 Then
                    Dim FinalComponent As New RadiusComponent
                    FinalComponent.CenterPoint = oLastRadiusComponent.CenterPoint
                    FinalComponent.Radius = oLastRadiusComponent.Radius
                    If oLastRadiusComponent.SweepAngle > 0 Then
                        FinalComponent.StartAngle = oLastRadiusComponent.StartAngle + nFinalSweep
                    Else
                        FinalComponent.StartAngle = oLastRadiusComponent.StartAngle - nFinalSweep
                    End If
                    If oLastRadiusComponent.SweepAngle > 0 Then
                        FinalComponent.EndAngle = oLastRadiusComponent.StartAngle + nInitialSweep
                    Else
                        FinalComponent.EndAngle = oLastRadiusComponent.StartAngle - nInitialSweep
                    End If
                    oFinalComponentList.Add(FinalComponent)
                End If

        End Select

        ' The candidates to continue on are the other source components that pass through the new
        ' point. LastComponent is skipped by reference, so the walk cannot turn back onto it.
        For Each oComponent As IComponent In SourceComponents
            If oComponent Is LastComponent Then Continue For
            If oComponent.IsPointOnLine(oNextPoint) Then
                oMatchingComponents.Add(oComponent)
            End If
        Next

        ' Each candidate is tried in both directions, toward its StartPoint and toward its
        ' EndPoint. The direction with the largest relative angle over all candidates wins, along
        ' with the flag that tells the next call which way to travel.
        If oMatchingComponents.Count > 0 Then
            Dim oReferenceVector As New VectorComponent
            Dim oReverseReferenceVector As New VectorComponent
            Dim nLastRelativeAngle As Double = Double.MinValue
            ' oReferenceVector points from the new point back to where the walk came from, and
            ' relative angles are compared against its direction.
            oReferenceVector.GenerateFromStartPointEndPoint(oNextPoint, LastPoint)
            oReverseReferenceVector.GenerateFromStartPointEndPoint(LastPoint, oNextPoint)
            For Each oMatchingComponent As IComponent In oMatchingComponents
                Dim nRelativeAngle As Double
                Dim nStartVector As New VectorComponent
                Dim nEndVector As New VectorComponent
                Dim nComponentVector As New VectorComponent
                ' nStartVector is the candidate's own start-to-end heading. nEndVector leaves the
                ' new point toward the candidate's StartPoint, and nComponentVector leaves it
                ' toward the candidate's EndPoint.
                nStartVector.GenerateFromStartPointEndPoint(oMatchingComponent.StartPoint, oMatchingComponent.EndPoint)
                nEndVector.GenerateFromStartPointEndPoint(oNextPoint, oMatchingComponent.StartPoint)
                nComponentVector.GenerateFromStartPointEndPoint(oNextPoint, oMatchingComponent.EndPoint)
                ' This side is skipped when the new point already is the candidate's StartPoint,
                ' since there is no direction to travel toward.
                If Math.Abs(nEndVector.Magnitude - 0) < 0.001 = False Then

                    nRelativeAngle = nEndVector.Direction
                    Select Case oMatchingComponent.ComponentType
                        Case ComponentTypes.Radius
                            Dim oRadComponent As RadiusComponent = CType(oMatchingComponent, RadiusComponent)
                            Dim oTestVector As New VectorComponent
                            Dim oSpecificRelativeVector As New VectorComponent
                            ' For an arc, the angle from the center to the new point is taken, and
                            ' a test point is placed 1/16 of the way round from there toward
                            ' StartAngle. The heading to that test point stands in for the
                            ' direction in which the arc leaves the new point.
                            oSpecificRelativeVector.GenerateFromStartPointEndPoint(oRadComponent.CenterPoint, oNextPoint)
                            ' Snap the center-to-point angle to whichever of 0 or 2π matches an
                            ' end of the arc, as in the EndPoint branch below.
                            If Math.Abs(oSpecificRelativeVector.AbsoluteDirection) < 0.0001 Or Math.Abs(oSpecificRelativeVector.AbsoluteDirection - (2 * Math.PI)) < 0.0001 Then
                                If Math.Abs(oRadComponent.StartAngle) < 0.0001 Or Math.Abs(oRadComponent.EndAngle) < 0.0001 Then
                                    oSpecificRelativeVector.Direction = 0.0#
                                ElseIf Math.Abs(oRadComponent.StartAngle - (2 * Math.PI)) < 0.0001 Or Math.Abs(oRadComponent.EndAngle - (2 * Math.PI)) < 0.0001 Then
                                    oSpecificRelativeVector.Direction = 2 * Math.PI
                                End If
                            End If
                            ' For example, a center-to-point angle of 1.0 and a StartAngle of 0.2
                            ' give a total of -0.8 and a step of -0.05, so the test point sits at
                            ' angle 0.95 on the circle.
                            Dim nTotalAngle As Double = oRadComponent.StartAngle - oSpecificRelativeVector.Direction
                            Dim nAngleIncr As Double = nTotalAngle / 16
                            oTestVector.GenerateFromStartPointEndPoint(oNextPoint, _
                                New PointD(oRadComponent.CenterPoint.X + (Math.Cos(oSpecificRelativeVector.Direction + nAngleIncr) * oRadComponent.Radius), oRadComponent.CenterPoint.Y + (Math.Sin(oSpecificRelativeVector.Direction + nAngleIncr) * oRadComponent.Radius)))
                            nRelativeAngle = oTestVector.Direction
                    End Select
                    ' Angles below the reference are raised by 2π, so every candidate falls
                    ' between the reference and the reference plus 2π and one consistent side is
                    ' favoured. For example, with the reference at π, a candidate at π/2 becomes
                    ' 5π/2 and beats a candidate at 3π/2.
                    If nRelativeAngle < oReferenceVector.Direction Then
                        nRelativeAngle += (2 * Math.PI)
                    End If
                    ' On a tie the earlier test keeps the win, because the comparison is strict.
                    ' For each candidate the start-side test runs before the end-side one.
                    If nRelativeAngle > nLastRelativeAngle Then
                        nLastRelativeAngle = nRelativeAngle
                        oNextComponent = oMatchingComponent
                        Select Case oMatchingComponent.ComponentType
                            Case ComponentTypes.Line
                                'Check if the vectors are pointing in the same direction
                                If AutoCorrectComponentDirections Then
                                    ' With auto-correction, reverse mode, which means following
                                    ' the line's own vector, is chosen only when the heading
                                    ' toward StartPoint equals the start-to-end heading within
                                    ' 0.001. Otherwise the next call travels opposite to that
                                    ' vector.
                                    If Math.Abs(nEndVector.AbsoluteDirection - nStartVector.AbsoluteDirection) < 0.001 Then
                                        oReverseComponentMode = True
                                    Else
                                        oReverseComponentMode = False
                                    End If
                                Else
                                    ' Without auto-correction, the next call always follows the
                                    ' line's own direction.
                                    oReverseComponentMode = True
                                End If
                            Case ComponentTypes.Radius
                                Dim oFinalVector As New VectorComponent
                                oFinalVector.GenerateFromStartPointEndPoint(CType(oMatchingComponent, RadiusComponent).CenterPoint, oNextPoint)
                                If AutoCorrectComponentDirections Then
                                    ' For an arc, reverse mode is set when the new point's center
                                    ' angle lies past StartAngle on the side that SweepAngle
                                    ' points to. The Radius branch of the next call does not read
                                    ' this flag.
                                    If (CType(oMatchingComponent, RadiusComponent).SweepAngle > 0 And (oFinalVector.AbsoluteDirection - CType(oMatchingComponent, RadiusComponent).StartAngle > 0)) _
                                    Or (CType(oMatchingComponent, RadiusComponent).SweepAngle < 0 And (oFinalVector.AbsoluteDirection - CType(oMatchingComponent, RadiusComponent).StartAngle < 0)) Then
                                        oReverseComponentMode = True
                                    Else
                                        oReverseComponentMode = False
                                    End If
                                Else
                                    oReverseComponentMode = True
                                End If
                        End Select
                        'Same loop with reverspoint this part will give you the opposite direction available.
                    End If
                End If

                ' The end-side test mirrors the start-side one. It uses the candidate's EndPoint
                ' and, for arcs, a test point 1/16 of the way toward EndAngle.
                If Math.Abs(nComponentVector.Magnitude - 0) < 0.001 = False Then
                    nRelativeAngle = nComponentVector.Direction
                    Select Case oMatchingComponent.ComponentType
                        Case ComponentTypes.Radius
                            Dim oRadComponent As RadiusComponent = CType(oMatchingComponent, RadiusComponent)
                            Dim oTestVector As New VectorComponent
                            Dim oSpecificRelativeVector As New VectorComponent
                            oSpecificRelativeVector.GenerateFromStartPointEndPoint(oRadComponent.CenterPoint, oNextPoint)
                            If Math.Abs(oSpecificRelativeVector.AbsoluteDirection) < 0.0001 Or Math.Abs(oSpecificRelativeVector.AbsoluteDirection - (2 * Math.PI)) < 0.0001 Then
                                If Math.Abs(oRadComponent.StartAngle) < 0.0001 Or Math.Abs(oRadComponent.EndAngle) < 0.0001 Then
                                    oSpecificRelativeVector.Direction = 0.0#
                                ElseIf Math.Abs(oRadComponent.StartAngle - (2 * Math.PI)) < 0.0001 Or Math.Abs(oRadComponent.EndAngle - (2 * Math.PI)) < 0.0001 Then
                                    oSpecificRelativeVector.Direction = 2 * Math.PI
                                End If
                            End If
                            ' For example, a center-to-point angle of 0.2 and an EndAngle of 1.0
                            ' give a step of 0.05, so the test point sits at angle 0.25.
                            Dim nTotalAngle As Double = oRadComponent.EndAngle - oSpecificRelativeVector.Direction
                            Dim nAngleIncr As Double = nTotalAngle / 16
                            oTestVector.GenerateFromStartPointEndPoint(oNextPoint, _
                                New PointD(oRadComponent.CenterPoint.X + (Math.Cos(oSpecificRelativeVector.Direction + nAngleIncr) * oRadComponent.Radius), oRadComponent.CenterPoint.Y + (Math.Sin(oSpecificRelativeVector.Direction + nAngleIncr) * oRadComponent.Radius)))
                            nRelativeAngle = oTestVector.Direction
                    End Select
                    If nRelativeAngle < oReferenceVector.Direction Then
                        nRelativeAngle += (2 * Math.PI)
                    End If
                    If nRelativeAngle > nLastRelativeAngle Then
                        nLastRelativeAngle = nRelativeAngle
                        oNextComponent = oMatchingComponent
                        Select Case oMatchingComponent.ComponentType
                            Case ComponentTypes.Line
                                'Check if the vectors are pointing in the same direction
                                If AutoCorrectComponentDirections Then
                                    ' Both headings are snapped from 2π to 0 before they are
                                    ' compared, so a heading of 2π - 0.00005 matches one of 0.
                                    Dim nAngle1 As Double = nComponentVector.AbsoluteDirection
                                    Dim nAngle2 As Double = nStartVector.AbsoluteDirection
                                    If Math.Abs(nAngle1 - (2 * Math.PI)) < 0.0001 Then
                                        nAngle1 = 0
                                    End If
                                    If Math.Abs(nAngle2 - (2 * Math.PI)) < 0.0001 Then
                                        nAngle2 = 0
                                    End If
                                    'Fixes rounding issue with VB
                                    If Math.Abs(nAngle1 - nAngle2) < 0.001 Then
                                        oReverseComponentMode = True
                                    Else
                                        oReverseComponentMode = False
                                    End If
                                Else
                                    oReverseComponentMode = True
                                End If
                            Case ComponentTypes.Radius
                                Dim oFinalVector As New VectorComponent
                                oFinalVector.GenerateFromStartPointEndPoint(CType(oMatchingComponent, RadiusComponent).CenterPoint, oNextPoint)
                                If AutoCorrectComponentDirections Then
                                    ' This is the mirror of the start-side arc rule, measured
                                    ' against EndAngle instead of StartAngle.
                                    If (CType(oMatchingComponent, RadiusComponent).SweepAngle > 0 And (CType(oMatchingComponent, RadiusComponent).EndAngle - oFinalVector.AbsoluteDirection > 0)) _
                                    Or (CType(oMatchingComponent, RadiusComponent).SweepAngle < 0 And (CType(oMatchingComponent, RadiusComponent).EndAngle - oFinalVector.AbsoluteDirection < 0)) Then
                                        oReverseComponentMode = True
                                    Else
                                        oReverseComponentMode = False
                                    End If
                                Else
                                    oReverseComponentMode = True
                                End If
                        End Select

                    End If
                End If
            Next
        End If
        ' Recursion happens only when a continuation was found and the origin was not reached. The
        ' child's pieces are appended after this call's own piece, which keeps travel order.
        If Not IsNothing(oNextPoint) And Not IsNothing(oNextComponent) AndAlso Not stop_AtOrigin Then
            oFinalComponentList.AddRange(GetComponentsFromOuterCalculationV2(SourceComponents, OriginPoint, oNextPoint, oNextComponent, oReverseComponentMode, AutoCorrectComponentDirections, CurrentIteration))
        End If
        Return oFinalComponentList.ToArray()
    End Function

    ''' <summary>
    ''' Handles lines only. From LastPoint it always heads opposite to the line's vector, finds the
    ''' nearest crossing, and recurses into every component that meets there. UsedPoints is one list
    ''' shared and appended to by all calls, so reaching a point twice ends that branch. A branch
    ''' adds anything only if some deeper call reaches the origin, so dead ends and loops drop out,
    ''' and the result holds the matching components followed by a closing segment.
    ''' </summary>
    Private Function GetComponentsFromOuterCalculation(ByVal SourceComponents() As IComponent, ByVal UsedPoints As List(Of PointD), ByVal OriginPoint As PointD, ByVal LastPoint As PointD, ByVal LastComponent As IComponent) As IComponent()

        Dim oFinalComponentList As New List(Of IComponent)
        Dim oNextPoint As New PointD
        Dim oMatchingComponents As New List(Of IComponent)
        Dim oNextComponent As IComponent = Nothing

        ' The point is recorded before searching, so later calls in any branch treat it as
        ' visited.
        UsedPoints.Add(LastPoint)

        Select Case LastComponent.ComponentType
            Case ComponentTypes.Line
                Dim oVector As VectorComponent = CType(LastComponent, LineComponent).GetVector
                Dim nChosenAngle As Double = 0.0#
                Dim nInitialDistance As Double = Double.MaxValue
                ' The heading is always the reverse of the line's vector: for example, direction 0
                ' gives π and direction 4 gives 4 - π.
                If oVector.Direction >= Math.PI Then
                    nChosenAngle = oVector.Direction - Math.PI
                Else
                    nChosenAngle = oVector.Direction + Math.PI
                End If
                For Each oComponent As IComponent In SourceComponents
                    For Each oIntersection As PointD In LastComponent.GetIntersectionPoints(oComponent)
                        Dim oTestVector As New VectorComponent
                        oTestVector.GenerateFromStartPointEndPoint(LastPoint, oIntersection)
                        'In order for the two algorithms below not to catch the start point as the closest intersection
                        'first rule that checks to make sure the next vector has a magnitude != 0.
                        If Math.Abs(0.0# - oTestVector.Magnitude) < 0.001 Then Continue For
                        ' Crossings at the same nearest distance, within 0.001, collect every
                        ' component involved. A strictly nearer crossing clears the list and
                        ' starts it again.
                        If Math.Abs(oTestVector.Direction - nChosenAngle) < 0.001 Then
                            If Math.Abs(oTestVector.Magnitude - nInitialDistance) < 0.001 Then
                                oMatchingComponents.Add(oComponent)
                            ElseIf oTestVector.Magnitude < nInitialDistance Then
                                nInitialDistance = oTestVector.Magnitude
                                oNextPoint = oIntersection
                                oMatchingComponents.Clear()
                                oMatchingComponents.Add(oComponent)
                            End If
                        End If
                    Next

                Next
            ' Arcs produce no crossing here, which leaves no matching components to recurse into.
            Case ComponentTypes.Radius
        End Select
        If Not IsNothing(oNextPoint) And Not IsNothing(oMatchingComponents) Then
            Dim oExcludeLine As Boolean = False
            ' When the origin lies on this line and is no farther away than the nearest crossing,
            ' a closing segment from LastPoint to the origin is emitted and this branch ends. Here
            ' oDistLast measures LastPoint to the origin and oDistOrigin measures LastPoint to the
            ' crossing. For example, an origin 3 units away with a crossing 5 units away gives a
            ' 3-unit closing segment.
            If LastComponent.IsPointOnLine(OriginPoint) And Not OriginPoint = LastPoint Then
                Dim oDistLast As New VectorComponent
                Dim oDistOrigin As New VectorComponent
                oDistLast.GenerateFromStartPointEndPoint(LastPoint, OriginPoint)
                oDistOrigin.GenerateFromStartPointEndPoint(LastPoint, oNextPoint)
                If oDistOrigin.Magnitude >= oDistLast.Magnitude Then
                    oExcludeLine = True
                    oFinalComponentList.Add(New LineComponent(LastPoint, oDistLast.GetDestinationPoint(LastPoint)))
                End If
            End If
            If Not oExcludeLine Then

                'Check if it hits a point that is alread part of an existing component
                Dim bCutoff As Boolean = False
                ' Coordinates within 0.001 of any visited point count as a hit and stop this
                ' branch.
                For Each oPoint As PointD In UsedPoints
                    If Math.Abs(oNextPoint.X - oPoint.X) < 0.001 And Math.Abs(oNextPoint.Y - oPoint.Y) < 0.001 Then
                        bCutoff = True
                        Exit For
                    End If
                Next
                If Not bCutoff Then
                    'Since oNextPoint is valid now add the next set of Components
                    For Each oMatchingComponent As IComponent In oMatchingComponents
                        ' The shared UsedPoints list grows during each sibling's recursion, so
                        ' points visited under an earlier matching component also cut off later
                        ' ones.
                        Dim oComponents() As IComponent
                        oComponents = GetComponentsFromOuterCalculation(SourceComponents, UsedPoints, OriginPoint, oNextPoint, oMatchingComponent)
                        If oComponents.Length > 0 Then
                            oFinalComponentList.Add(oMatchingComponent)
                            oFinalComponentList.AddRange(oComponents)
                        End If
                    Next
                End If
            End If
        End If
        Return oFinalComponentList.ToArray()
    End Function

#End Region

#Region " Methods "

    ''' <summary>
    ''' Returns an empty list when ValidForDrawing fails. Otherwise the list holds the main shape
    ''' layer first, then dimension reports when AddReportingLayers is set, then adorner layers,
    ''' then the layers of each drawing detail.
    ''' </summary>
    Public Overridable Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList Implements IAdvancedDrawingParametric.DrawMeLayers

        Dim oNewLayers As New System.Collections.ArrayList

        If ValidForDrawing() Then

            Dim oLayer As New LayerContainer(DrawingSettings.LayerName)
            ' And and AndAlso share precedence and evaluate left to right, so SubUnitName is read
            ' only after AssignedWindow is known not to be Nothing. An empty SubUnitName keeps the
            ' name from the settings.
            If DrawingSettings.UseAssignedWindowNameForLayerName And Not IsNothing(AssignedWindow) _
            AndAlso AssignedWindow.SubUnitName.Length > 0 Then
                oLayer.sLayerName = AssignedWindow.SubUnitName
            End If

            oLayer.DrawOrder = DrawingSettings.LayerDrawOrder

            'Flag for showing denote plane (Case 5284)
            Dim DenotePlane As Boolean = False
            Dim PlaneColor As Color = Color.Green

            'Ability to close and fill plane with color.
            If CloseShape Then
                Dim DrawFillRegion As New DrawRegion(FillStyle)
                If DenotePlane Then DrawFillRegion.Fill = PlaneColor

                For Each oComponent As IComponent In Me.Components

                    For Each oPrime In oComponent.GenerateGeneralPrimeList()

                        If oPrime.GetType Is GetType(DrawLine) Then

                            Dim oDrawLine As DrawLine = CType(oPrime, DrawLine)
                            ' LineStyle is set on the region as a whole, so a dashed setting
                            ' applies to all of its edges.
                            If oDrawingSettings.DrawingType = ADPDrawingTypes.Dashed Then
                                DrawFillRegion.LineStyle = oDrawingSettings.GetLineStyleIndex
                            End If
                            DrawFillRegion.AddLine(oDrawLine.X1, oDrawLine.Y1, oDrawLine.X2, oDrawLine.Y2)

                        ElseIf oPrime.GetType Is GetType(DrawArc) Then

                            Dim oDrawArc As DrawArc = CType(oPrime, DrawArc)
                            If oDrawingSettings.DrawingType = ADPDrawingTypes.Dashed Then
                                DrawFillRegion.LineStyle = oDrawingSettings.GetLineStyleIndex
                            End If
                            Select Case oComponent.ComponentLocation
                                Case ComponentLocations.Head, ComponentLocations.LeftHead, ComponentLocations.RightHead
                                    DrawFillRegion.AddArc(oDrawArc.CenterX, oDrawArc.CenterY, oDrawArc.Radius, CSng(oDrawArc.StartAngleR + oDrawArc.EndAngleR), -CSng(oDrawArc.EndAngleR))
                                Case Else
                                    DrawFillRegion.AddArc(oDrawArc.CenterX, oDrawArc.CenterY, oDrawArc.Radius, CSng(oDrawArc.StartAngleR + oDrawArc.EndAngleR), -CSng(oDrawArc.EndAngleR))
                            End Select

                        End If

                    Next

                Next

                ' When requested, the image path is attached to the fill region before the region
                ' is added to the layer.
                If DrawingSettings.DrawImage Then
                    DrawFillRegion.SetImage(DrawingSettings.ImagePath)
                End If
                oLayer.AddPrime(DrawFillRegion)
            Else
                ' Open mode adds each line as its own prime, coloured with PrimesColor. Arcs are
                ' first converted into line components by ConvertToPolyLine(50), so only DrawLine
                ' primes reach the layer.
                For Each oComponent As IComponent In Components
                    If oComponent.ComponentType = ComponentTypes.Radius Then
                        Dim oRadiusComp As RadiusComponent = CType(oComponent, RadiusComponent)
                        Dim InternalDetailedLines() As LineComponent = oRadiusComp.ConvertToPolyLine(50)
                        For Each oLineComp As LineComponent In InternalDetailedLines
                            For Each oPrime In oLineComp.GenerateGeneralPrimeList()
                                If oPrime.GetType Is GetType(DrawLine) Then

                                    Dim oDrawLine As DrawLine = CType(oPrime, DrawLine)
                                    If oDrawingSettings.DrawingType = ADPDrawingTypes.Dashed Then
                                        oDrawLine.LineStyle = oDrawingSettings.GetLineStyleIndex
                                    End If
                                    oDrawLine.LineColor = oDrawingSettings.PrimesColor
                                    If DenotePlane Then oDrawLine.LineColor = Color.Green
                                    oLayer.AddPrime(oDrawLine)
                                End If
                            Next
                        Next
                    Else
                        For Each oPrime In oComponent.GenerateGeneralPrimeList()

                            If oPrime.GetType Is GetType(DrawLine) Then

                                Dim oDrawLine As DrawLine = CType(oPrime, DrawLine)
                                If oDrawingSettings.DrawingType = ADPDrawingTypes.Dashed Then
                                    oDrawLine.LineStyle = oDrawingSettings.GetLineStyleIndex
                                End If
                                oDrawLine.LineColor = oDrawingSettings.PrimesColor
                                If DenotePlane Then oDrawLine.LineColor = Color.Green
                                oLayer.AddPrime(oDrawLine)

                            End If

                        Next
                    End If

                Next
            End If

            oNewLayers.Add(oLayer)

            If Me.AddReportingLayers Then
                oNewLayers.AddRange(DrawDimensionReports(DimensionReportingSettings))
            End If

            oNewLayers.AddRange(DrawAdorners())

            ' Each detail's DrawMe is handed this instance, and its layers are appended in
            ' dictionary enumeration order.
            For Each oDetail As KeyValuePair(Of String, AADPDrawingDetail) In DrawingDetails
                oNewLayers.AddRange(oDetail.Value.DrawMe(Me))
            Next

        End If

        Return oNewLayers

    End Function

    ''' <summary>
    ''' Any single failed check returns False at once. True means DrawParametric is set, there is at
    ''' least one component, the shape-specific sizes fit, and every component's end points are
    ''' finite numbers.
    ''' </summary>
    Public Overridable Function ValidForDrawing() As Boolean Implements IAdvancedDrawingParametric.ValidForDrawing

        'Don't draw if the flag is false
        If DrawParametric = False Then Return False

        'Don't draw if there are no components
        If Me.Components.Count <= 0 Then Return False

        ' The size checks apply only to a named shape. For example, a ClippedCorner with Width 10
        ' and HeadLength 12 fails, and an Eyebrow of Width 40 needs a Radius of at least 20.
        If Not Me.Shape = ExtendedShapes.NotSpecified Then

            If Width <= 0 Then Return False
            If Height <= 0 Then Return False
            Select Case Me.Shape
                Case ExtendedShapes.ClippedCorner, ExtendedShapes.DoubleClippedCorner
                    If HeadLength < 0 Or HeadLength > Width Then Return False
            End Select

            Select Case Me.Shape
                Case ExtendedShapes.ExtendedRightTriangle, ExtendedShapes.ExtendedIsoscelesTriangle, ExtendedShapes.ClippedCorner, ExtendedShapes.DoubleClippedCorner
                    ' ShortSide must lie between 0 and Height inclusive for the extended triangles
                    ' and the clipped corners.
                    If ShortSide < 0 Or ShortSide > Height Then Return False
            End Select

            Select Case Me.Shape
                Case ExtendedShapes.Eyebrow
                    If Radius < (Width / 2) Then Return False
            End Select
        End If


        ' A NaN or infinite coordinate on any component's start or end point rejects the drawing.
        For Each oComponent As IComponent In Me.Components

            If Double.IsNaN(oComponent.StartPoint.X) Or Double.IsInfinity(oComponent.StartPoint.X) Or Double.IsNaN(oComponent.StartPoint.Y) Or Double.IsInfinity(oComponent.StartPoint.Y) Then Return False
            If Double.IsNaN(oComponent.EndPoint.X) Or Double.IsInfinity(oComponent.EndPoint.X) Or Double.IsNaN(oComponent.EndPoint.Y) Or Double.IsInfinity(oComponent.EndPoint.Y) Then Return False

        Next

        Return True

    End Function

    Public Overridable Function DrawComponentBreakout() As System.Collections.ArrayList

        ' The default placement offsets StartX by Width + 5 and StartY by -(Height + 5). Every
        ' overload forwards to the four-argument version.
        Return DrawComponentBreakout(Me.StartX + Me.Width + 5, Me.StartY - Me.Height - 5, False, Nothing)

    End Function

    Public Overridable Function DrawComponentBreakout(ByRef XLocation As Double, ByRef YLocation As Double) As System.Collections.ArrayList

        Return DrawComponentBreakout(XLocation, YLocation, False, Nothing)

    End Function

    Public Overridable Function DrawComponentBreakout(ByVal DrawReporting As Boolean, ByVal ReportingSettings As StandardDimensionReportingLocations) As System.Collections.ArrayList

        Return DrawComponentBreakout(Me.StartX + Me.Width + 5, Me.StartY - Me.Height - 5, DrawReporting, ReportingSettings)

    End Function

    ''' <summary>
    ''' The result is the DrawMeLayers output, followed by a dimension layer built from
    ''' ReportingSettings when DrawReporting is set.
    ''' </summary>
    Public Overridable Function DrawComponentBreakout(ByRef XLocation As Double, ByRef YLocation As Double, ByVal DrawReporting As Boolean, ByVal ReportingSettings As StandardDimensionReportingLocations) As System.Collections.ArrayList

        Dim oArray As New System.Collections.ArrayList
        oArray.AddRange(Me.DrawMeLayers(Nothing))
        If DrawReporting Then
            oArray.AddRange(DrawDimensionReports(ReportingSettings))
        End If
        Return oArray

    End Function

    ''' <summary>
    ''' Iterates over the Adorners collection and adds the arraylist from AADPAdorner.DrawMeLayers.
    ''' </summary>
    ''' <returns>ArrayList of LayerContainers.</returns>
    Public Overridable Function DrawAdorners() As System.Collections.ArrayList

        Dim arAdorners As New System.Collections.ArrayList

        For Each kvpAdorner As KeyValuePair(Of String, AADPAdorner) In Me.Adorners
            arAdorners.AddRange(kvpAdorner.Value.DrawMeLayers(Nothing))
        Next

        Return arAdorners

    End Function

    ''' <summary>
    ''' Runs the same loop DrawMeLayers uses for drawing details, without the main layer and without
    ''' the validity check.
    ''' </summary>
    Public Function DrawDrawingDetails() As System.Collections.ArrayList

        Dim arDetails As New System.Collections.ArrayList

        For Each kvpDetail As KeyValuePair(Of String, AADPDrawingDetail) In Me.DrawingDetails
            arDetails.AddRange(kvpDetail.Value.DrawMe(Me))
        Next

        Return arDetails

    End Function

    ''' <summary>
    ''' Always returns exactly one layer, even when no flag is set. Width is drawn at StartY - 2,
    ''' Height at StartX - 2, the radius as a 20-unit leader from the corner at StartX + Width and
    ''' StartY + Height, and the shape name at StartX + 50. All labels are white 10-point Arial.
    ''' </summary>
    Public Overridable Function DrawDimensionReports(ByVal ReportLocations As StandardDimensionReportingLocations) As System.Collections.ArrayList

        Dim oALLayers As New System.Collections.ArrayList
        Dim oLayer As New LayerContainer("Dimension Reporting")

        If ReportLocations.Width Then
            oLayer.AddPrime(New DrawDimensionLine(CSng(Me.StartX), CSng(Me.StartY - 2), CSng(Me.StartX + Me.Width), CSng(Me.StartY - 2), CSng(0), "Width: " & Math.Round(Me.Width, ReportLocations.DecimalTolerance).ToString, 10, Color.White, "Arial", 0, DimensionOrientation.Horizontal, True))
        End If

        If ReportLocations.Height Then
            oLayer.AddPrime(New DrawDimensionLine(CSng(Me.StartX - 2), CSng(Me.StartY), CSng(Me.StartX - 2), CSng(Me.StartY + Me.Height), CSng(0), "Height: " & Math.Round(Me.Height, ReportLocations.DecimalTolerance).ToString, 10, Color.White, "Arial", 0, DimensionOrientation.Vertical, True))
        End If

        If ReportLocations.Radius Then
            oLayer.AddPrime(New DrawDimensionLine(CSng(Me.StartX + Me.Width), CSng(Me.StartY + Me.Height), CSng(Me.StartX + Me.Width + 20), CSng(Me.StartY + Me.Height), CSng(0), "Radius: " & SharedLibrary.MathHelpers.Round(Me.Radius, ReportLocations.DecimalTolerance, GeneralMath.RoundDirection.Nearest), 10, Color.White, "Arial", 0, DimensionOrientation.Perpendicular, True))
        End If

        If ReportLocations.Shape Then
            oLayer.AddPrime(New DrawDimensionLine(CSng(Me.StartX + 50), CSng(Me.StartY), CSng(Me.StartX + 50), CSng(Me.StartY + Me.Height), CSng(0), Me.Shape.ToString, 10, Color.White, "Arial", 0, DimensionOrientation.Vertical, True))
        End If

        ' Only line components get a length label. The line's vector is reset to unit length at
        ' its heading plus π/2, and both end points are shifted along it, so the label sits one
        ' unit off the line. For example, a line from (0,0) to (10,0) is labelled along (0,1) to
        ' (10,1) with the text 10.
        If ReportLocations.ShowComponentDimensions Then
            For Each oComponent As IComponent In Me.Components
                Select Case oComponent.ComponentType
                    Case ComponentTypes.Line
                        Dim oVector As VectorComponent = CType(oComponent, LineComponent).GetVector
                        oVector.GenerateFromMagnitudeAndDirection(1, oVector.Direction + Math.PI / 2)
                        Dim oStart As PointD = oVector.GetDestinationPoint(oComponent.StartPoint)
                        Dim oEnd As PointD = oVector.GetDestinationPoint(oComponent.EndPoint)
                        oLayer.AddPrime(New DrawDimensionLine(CSng(oStart.X), CSng(oStart.Y), CSng(oEnd.X), CSng(oEnd.Y), CSng(0), CStr(Math.Round(oComponent.Length, ReportLocations.DecimalTolerance)), 10, Color.White, "Arial", 0, DimensionOrientation.Perpendicular, True))
                End Select
            Next
        End If
        oALLayers.Add(oLayer)
        Return oALLayers

    End Function

    ''' <summary>
    ''' Shorthand for the full Recalculate, using this instance and the FromCurrent direction.
    ''' </summary>
    Public Overridable Sub Recalculate()

        Me.Recalculate(Me, Nothing, RecalculationDirections.FromCurrent)

    End Sub

#End Region

End Class
