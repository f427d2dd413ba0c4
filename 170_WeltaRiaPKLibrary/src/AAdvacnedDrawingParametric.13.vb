' Traces the outer boundary of this drawing's line and arc components and returns it as a new
' GeneralShapeParametric. GetOuterComponentsADP starts at the bottom-left vertex and takes the
' component leaving it with the greatest direction. It then walks along the current component to
' the nearest point where another component joins or crosses it, turns onto the candidate making
' the smallest angle from the reversed current direction, and trims the current piece to that
' point. The outline closes back to the start when no candidate is left. The two
' GetComponentsFromParings overloads form a separate recursive walk over paired points, with one
' used-point list shared across all recursion levels.
Imports WeltaRia.SharedLibrary
Imports WeltaRia.SharedLibrary.MathHelpers
Imports WeltaRia.Intersect

Partial Public MustInherit Class AAdvacnedDrawingParametric
    Inherits ASerializableADP
    Implements IAdvancedDrawingParametric, System.ComponentModel.INotifyPropertyChanged

    ''' <summary>
    ''' The result is a new shape. Every piece added to it is a new LineComponent or RadiusComponent
    ''' built from a current component, never an entry of Me.Components itself. If no component
    ''' touches the bottom-left vertex, nothing is traced.
    ''' </summary>
    Public Function GetOuterComponentsADP() As AAdvacnedDrawingParametric
        Dim returnGSP As New GeneralShapeParametric

        ' This is where the walk starts. Any component that starts or ends exactly here, by
        ' PointsAreEqual, is a candidate for the first edge.
        Dim ExtremeLeftPoint As PointD
        'Find Extreme Left Point
        ExtremeLeftPoint = DrawingHelpers.GetBottomLeftPoint(Me.GetAllVerticies)

        ' NewCompList holds oriented versions of the start candidates, each beginning at
        ' ExtremeLeftPoint. ExtCompToSourceCompDict maps each one back to its source so the source
        ' object can be excluded later.
        Dim NewCompList As New List(Of IComponent)
        Dim ExtCompToSourceCompDict As New Dictionary(Of IComponent, IComponent)
        ' Holds only the source of the chosen first edge. The candidate search skips it, so the
        ' walk cannot turn back onto the first edge and ends when it returns to the start along
        ' another edge.
        Dim ReturnEndPoints As New List(Of IComponent)

        'Make new component list
        For Each Comp As IComponent In Me.Components
            Dim Add As Boolean = False
            Dim Reverse As Boolean = False
            ' A component ending at the start point is reversed, so every entry in NewCompList
            ' starts at ExtremeLeftPoint and its vector points away from it.
            If MathHelpers.PointsAreEqual(Comp.StartPoint, ExtremeLeftPoint) = True Then
                Add = True
            ElseIf MathHelpers.PointsAreEqual(Comp.EndPoint, ExtremeLeftPoint) = True Then
                Add = True
                Reverse = True
            End If

            If Add = True Then
                ' Only Line and Radius are handled here. The dictionary entry below pairs the last
                ' entry of NewCompList with Comp.
                Select Case Comp.ComponentType
                    Case ComponentTypes.Line
                        Dim CurrLineComp As LineComponent = CType(Comp, LineComponent)
                        If Reverse = True Then
                            NewCompList.Add(CurrLineComp.GenerateReverseLine)
                        Else
                            NewCompList.Add(New LineComponent(CurrLineComp))
                        End If
                    Case ComponentTypes.Radius
                        Dim CurrRadiusComp As RadiusComponent = CType(Comp, RadiusComponent)
                        If Reverse = True Then
                            NewCompList.Add(CurrRadiusComp.GenerateReverseLine)
                        Else
                            NewCompList.Add(New RadiusComponent(CurrRadiusComp))
                        End If
                End Select
                ExtCompToSourceCompDict.Add(NewCompList(NewCompList.Count - 1), Comp)
            End If
        Next

        ' Starting at Double.MinValue lets the first entry always win. After that, only a strictly
        ' greater vector direction replaces it, so on a tie the earliest in Me.Components order
        ' stays.
        Dim ClockwiseDirection As Double = System.Double.MinValue
        Dim ClockwiseComp As IComponent = Nothing
        Dim VectorComp As VectorComponent
        'Find outermost clockwise component
        For Each ExtComp As IComponent In NewCompList
            VectorComp = New VectorComponent
            VectorComp.GenerateFromStartPointEndPoint(ExtComp.StartPoint, ExtComp.EndPoint)
            If VectorComp.Direction > ClockwiseDirection Then
                ClockwiseDirection = VectorComp.Direction
                ClockwiseComp = ExtComp
            End If
        Next

        'Follow to next
        If ClockwiseComp IsNot Nothing Then
            ' Done is reset to True at the top of each pass and set back to False only when a next
            ' component is accepted. A pass that finds no continuation therefore closes the
            ' outline and ends the loop.
            Dim Done As Boolean = False
            Dim CurrClocwiseComp As IComponent = ClockwiseComp
            ReturnEndPoints.Add(ExtCompToSourceCompDict(ClockwiseComp))


            Do Until Done = True
                Done = True
                ' VC runs from the current component's start to its end and VCInverted runs back.
                ' Both are compared with candidate directions below; for an arc they are the chord
                ' between its end points.
                Dim VC As New VectorComponent
                VC.GenerateFromStartPointEndPoint(CurrClocwiseComp.StartPoint, CurrClocwiseComp.EndPoint)

                Dim VCInverted As New VectorComponent
                VCInverted.GenerateFromStartPointEndPoint(CurrClocwiseComp.EndPoint, CurrClocwiseComp.StartPoint)

                ' AddDistList and AddPointList grow together, one entry per junction, while
                ' AddList may gain one or two pieces per junction. AddCompListDict groups
                ' candidate pieces by their distance from the current start, and PointAndList
                ' holds the junction point for each distance.
                Dim AddList As New List(Of IComponent)
                Dim AddDistList As New List(Of Double)
                Dim AddPointList As New List(Of PointD)

                Dim AddCompListDict As New Dictionary(Of Double, List(Of IComponent))

                Dim PointAndList As New Dictionary(Of Double, PointD)

                ' Every component except the first edge's source is examined. The branches are
                ' tried in order, so a component sharing an end point with the current one is
                ' never also handled as a crossing.
                For Each Comp As IComponent In Me.Components
                    If ReturnEndPoints.Contains(Comp) = False Then
                        ' IntersectionPoints is computed for every remaining component, but only
                        ' the last branch uses it, and only its first point.
                        Dim IntersectionPoints As List(Of PointD) = Comp.GetIntersectionPoints(CurrClocwiseComp)
                        ' Components touching the current start point lead back to where the walk
                        ' came from, so they are never candidates.
                        If PointsAreEqual(CurrClocwiseComp.StartPoint, Comp.StartPoint) Then
                            Continue For
                        ElseIf PointsAreEqual(CurrClocwiseComp.StartPoint, Comp.EndPoint) Then
                            Continue For

                        ElseIf PointsAreEqual(CurrClocwiseComp.EndPoint, Comp.StartPoint) Then
                            ' A component starting at the current end point joins at the full
                            ' length of the current component.
                            Select Case Comp.ComponentType
                                Case ComponentTypes.Line
                                    AddList.Add(New LineComponent(CType(Comp, LineComponent)))

                                Case ComponentTypes.Radius
                                    AddList.Add(New RadiusComponent(CType(Comp, RadiusComponent)))

                            End Select
                            ' The key is the full start-to-end length of the current component.
                            ' All end-point joins therefore share one key and form one group, and
                            ' the acceptance test below takes them without the side check.
                            Dim VC1 As New VectorComponent
                            VC1.GenerateFromStartPointEndPoint(CurrClocwiseComp.StartPoint, CurrClocwiseComp.EndPoint)
                            AddDistList.Add(VC1.Magnitude)

                            AddPointList.Add(CurrClocwiseComp.EndPoint)

                            If AddCompListDict.ContainsKey(AddDistList(AddDistList.Count - 1)) Then
                                AddCompListDict(AddDistList(AddDistList.Count - 1)).Add(AddList(AddList.Count - 1))
                            Else
                                AddCompListDict.Add(AddDistList(AddDistList.Count - 1), New List(Of IComponent)(New IComponent() {AddList(AddList.Count - 1)}))
                            End If
                            If PointAndList.ContainsKey(AddDistList(AddDistList.Count - 1)) = False Then
                                PointAndList.Add(AddDistList(AddDistList.Count - 1), AddPointList(AddPointList.Count - 1))
                            End If

                        ElseIf PointsAreEqual(CurrClocwiseComp.EndPoint, Comp.EndPoint) Then
                            ' A component ending at the current end point is reversed so that,
                            ' like every candidate, it starts at the junction and points away from
                            ' it.
                            Select Case Comp.ComponentType
                                Case ComponentTypes.Line
                                    AddList.Add(CType(Comp, LineComponent).GenerateReverseLine())

                                Case ComponentTypes.Radius
                                    AddList.Add(CType(Comp, RadiusComponent).GenerateReverseLine())

                            End Select

                            Dim VC1 As New VectorComponent
                            VC1.GenerateFromStartPointEndPoint(CurrClocwiseComp.StartPoint, CurrClocwiseComp.EndPoint)
                            AddDistList.Add(VC1.Magnitude)
                            AddPointList.Add(CurrClocwiseComp.EndPoint)

                            If AddCompListDict.ContainsKey(AddDistList(AddDistList.Count - 1)) Then
                                AddCompListDict(AddDistList(AddDistList.Count - 1)).Add(AddList(AddList.Count - 1))
                            Else
                                AddCompListDict.Add(AddDistList(AddDistList.Count - 1), New List(Of IComponent)(New IComponent() {AddList(AddList.Count - 1)}))
                            End If
                            If PointAndList.ContainsKey(AddDistList(AddDistList.Count - 1)) = False Then
                                PointAndList.Add(AddDistList(AddDistList.Count - 1), AddPointList(AddPointList.Count - 1))
                            End If

                        ElseIf IntersectionPoints.Count > 0 _
                        AndAlso PointsAreEqual(CurrClocwiseComp.StartPoint, IntersectionPoints(0)) = False Then
                            ' For a crossing part-way along, Comp is split at the first
                            ' intersection point into two pieces. Both start at the crossing and
                            ' run to Comp's two ends, so either way can be chosen. A piece of
                            ' length 0.001 or less is dropped and RadiusAdded, used for lines too,
                            ' becomes False. An intersection at the current start point is
                            ' ignored, like a shared start point.
                            Dim RadiusAdded As Boolean = True


                            Select Case Comp.ComponentType
                                Case ComponentTypes.Line
                                    Dim LowerComp As New LineComponent(CType(Comp, LineComponent))
                                    LowerComp.StartPoint = IntersectionPoints(0)
                                    LowerComp.EndPoint = Comp.StartPoint
                                    If LowerComp.Length > 0.001 Then
                                        AddList.Add(LowerComp)
                                    Else
                                        RadiusAdded = False
                                    End If

                                    Dim UpperComp As New LineComponent(CType(Comp, LineComponent))
                                    UpperComp.StartPoint = IntersectionPoints(0)
                                    UpperComp.EndPoint = Comp.EndPoint
                                    If UpperComp.Length > 0.001 Then
                                        AddList.Add(UpperComp)
                                    Else
                                        RadiusAdded = False
                                    End If

                                Case ComponentTypes.Radius
                                    Dim UpperComp As New RadiusComponent(CType(Comp, RadiusComponent))
                                    UpperComp.StartPoint = IntersectionPoints(0)
                                    UpperComp.EndPoint = Comp.StartPoint
                                    If UpperComp.Length > 0.001 Then
                                        AddList.Add(UpperComp)
                                    Else
                                        RadiusAdded = False
                                    End If

                                    Dim LowerComp As New RadiusComponent(CType(Comp, RadiusComponent))
                                    LowerComp.StartPoint = IntersectionPoints(0)
                                    LowerComp.EndPoint = Comp.EndPoint
                                    If LowerComp.Length > 0.001 Then
                                        AddList.Add(LowerComp)
                                    Else
                                        RadiusAdded = False
                                    End If
                            End Select

                            ' The key is the distance from the current start to the crossing. For
                            ' example, a crossing 3 units into a 10-unit current line gets key 3
                            ' and is tried before the end joins at key 10.
                            Dim VC1 As New VectorComponent
                            VC1.GenerateFromStartPointEndPoint(CurrClocwiseComp.StartPoint, IntersectionPoints(0))
                            AddDistList.Add(VC1.Magnitude)
                            AddPointList.Add(IntersectionPoints(0))
                            ' When both pieces survive, the last two AddList entries form the
                            ' pair; when one was dropped, only the last entry is grouped. Equal
                            ' keys from different components share one list.
                            If AddCompListDict.ContainsKey(AddDistList(AddDistList.Count - 1)) = True Then
                                AddCompListDict(AddDistList(AddDistList.Count - 1)).Add(AddList(AddList.Count - 1))
                                If RadiusAdded = True Then
                                    AddCompListDict(AddDistList(AddDistList.Count - 1)).Add(AddList(AddList.Count - 2))
                                End If
                            ElseIf RadiusAdded = True Then
                                AddCompListDict.Add(AddDistList(AddDistList.Count - 1), New List(Of IComponent)(New IComponent() {AddList(AddList.Count - 1), AddList(AddList.Count - 2)}))
                            Else
                                AddCompListDict.Add(AddDistList(AddDistList.Count - 1), New List(Of IComponent)(New IComponent() {AddList(AddList.Count - 1)}))
                            End If
                            ' Only the first junction point recorded for a distance is kept, and
                            ' later entries with the same distance reuse it as the trim point.
                            If PointAndList.ContainsKey(AddDistList(AddDistList.Count - 1)) = False Then
                                PointAndList.Add(AddDistList(AddDistList.Count - 1), AddPointList(AddPointList.Count - 1))
                            End If

                        End If
                    End If
                Next

                'Collect and sord lists
                AddDistList.Sort()

                'Sarch for furthest component
                For Each AddDist As Double In AddDistList
                    ' Distances are tried in ascending order, so the walk turns at the nearest
                    ' junction that has an acceptable candidate. A duplicate in AddDistList just
                    ' repeats the same group and gives the same outcome.
                    Dim AddDone As Boolean = False
                    ' MaxAngleDistance actually tracks the smallest angle found so far. A
                    ' candidate must beat it by more than 0.0001 to replace it, so on a near-tie
                    ' the earlier one stays.
                    Dim MaxAngleDistance As Double = System.Double.MaxValue
                    Dim MaxAngleComp As IComponent = Nothing
                    For Each AddComp As IComponent In AddCompListDict(AddDist)
                        Dim DistanceVect As New VectorComponent
                        DistanceVect.GenerateFromStartPointEndPoint(AddComp.StartPoint, AddComp.EndPoint)

                        Dim IsFurthestComp As Boolean = False
                        ' A junction at the current end, where the distance is within 0.001 of the
                        ' full length, accepts any direction. A crossing part-way along only
                        ' accepts pieces heading to one side of the current component.
                        If Math.Abs(AddDist - VC.Magnitude) < 0.001 Then
                            IsFurthestComp = True
                        Else
                            ' The accepted side is the open range of directions from VC to
                            ' VCInverted, narrowed by 0.0001 at each end. For example, with VC at
                            ' 0.5 and VCInverted at 3.64, a piece at 2.0 passes and one at 4.0
                            ' fails. With VC at 4.0 and VCInverted at 0.86 the range wraps, so 5.0
                            ' and 0.3 pass while 2.0 fails.
                            If VC.Direction < VCInverted.Direction Then
                                If DistanceVect.Direction > VC.Direction + 0.0001 And DistanceVect.Direction < VCInverted.Direction - 0.0001 Then
                                    IsFurthestComp = True
                                End If
                            Else
                                If DistanceVect.Direction > VC.Direction + 0.0001 Or DistanceVect.Direction < VCInverted.Direction - 0.0001 Then
                                    IsFurthestComp = True
                                End If
                            End If
                        End If

                        If IsFurthestComp = True Then
                            ' The turn is measured from the reversed current direction to the
                            ' candidate and wrapped by a full turn when negative. For example,
                            ' VCInverted at 3.64 and a candidate at 1.0 give 2.64. A candidate at
                            ' 5.0 gives -1.36, wrapped to 3.64 - (5.0 - 2π) ≈ 4.92, so the 1.0
                            ' candidate wins.
                            Dim AngleDistance As Double = VCInverted.Direction - DistanceVect.Direction
                            ' A zero angle means the candidate runs straight back along the
                            ' current component, so it is never chosen.
                            If Math.Abs(AngleDistance) > 0.0001 Then
                                If AngleDistance < 0 Then
                                    AngleDistance = VCInverted.Direction - (DistanceVect.Direction - (2 * Math.PI))
                                End If
                                If AngleDistance < MaxAngleDistance - 0.0001 Then
                                    MaxAngleDistance = AngleDistance
                                    MaxAngleComp = AddComp
                                    AddDone = True
                                End If
                            End If
                        End If

                    Next
                    ' The current component is trimmed to end at the accepted junction and added
                    ' to the result. The chosen candidate then becomes the current component for
                    ' the next pass.
                    If AddDone = True Then
                        Select Case CurrClocwiseComp.ComponentType
                            Case ComponentTypes.Line
                                Dim NewLineComp As New LineComponent(CType(CurrClocwiseComp, LineComponent))
                                NewLineComp.EndPoint = PointAndList(AddDist)
                                returnGSP.Components.Add(NewLineComp)

                            Case ComponentTypes.Radius
                                Dim NewRadiusComp As New RadiusComponent(CType(CurrClocwiseComp, RadiusComponent))
                                ' The arc is rebuilt through its start point and the junction with
                                ' its own radius; when its sweep is not positive, the points are
                                ' passed in end-to-start order. If the sign of the rebuilt
                                ' SweepAngle differs from the original's, StartAngle and EndAngle
                                ' are exchanged.
                                If NewRadiusComp.SweepAngle > 0 Then
                                    NewRadiusComp.CalculateFromStartPointEndPointRadius(NewRadiusComp.StartPoint, PointAndList(AddDist), NewRadiusComp.Radius)
                                Else
                                    NewRadiusComp.CalculateFromStartPointEndPointRadius(PointAndList(AddDist), NewRadiusComp.StartPoint, NewRadiusComp.Radius)
                                End If
                                If (CType(CurrClocwiseComp, RadiusComponent).SweepAngle > 0) <> (NewRadiusComp.SweepAngle > 0) Then
                                    Dim EndAngle As Double = NewRadiusComp.EndAngle
                                    NewRadiusComp.EndAngle = NewRadiusComp.StartAngle
                                    NewRadiusComp.StartAngle = EndAngle
                                End If
                                returnGSP.Components.Add(NewRadiusComp)

                        End Select
                        ' MaxAngleComp is a candidate built during this pass, never an entry of
                        ' Me.Components, so the next pass works on a component that starts at the
                        ' junction.
                        CurrClocwiseComp = MaxAngleComp
                        Done = False
                        Exit For
                    End If
                Next

                ' When no junction is accepted, the current component is closed to the first
                ' edge's start point at the bottom-left vertex. Continue Do then reaches the loop
                ' test with Done True, which ends the walk.
                If Done = True Then
                    Select Case CurrClocwiseComp.ComponentType
                        Case ComponentTypes.Line
                            Dim NewLineComp As New LineComponent(CType(CurrClocwiseComp, LineComponent))
                            NewLineComp.EndPoint = ClockwiseComp.StartPoint
                            returnGSP.Components.Add(NewLineComp)
                        Case ComponentTypes.Radius
                            Dim NewRadiusComp As New RadiusComponent(CType(CurrClocwiseComp, RadiusComponent))
                            If NewRadiusComp.SweepAngle > 0 Then
                                NewRadiusComp.CalculateFromStartPointEndPointRadius(NewRadiusComp.StartPoint, ClockwiseComp.StartPoint, NewRadiusComp.Radius)
                            Else
                                NewRadiusComp.CalculateFromStartPointEndPointRadius(ClockwiseComp.StartPoint, NewRadiusComp.StartPoint, NewRadiusComp.Radius)
                            End If
                            If (CType(CurrClocwiseComp, RadiusComponent).SweepAngle > 0) <> (NewRadiusComp.SweepAngle > 0) Then
                                Dim EndAngle As Double = NewRadiusComp.EndAngle
                                NewRadiusComp.EndAngle = NewRadiusComp.StartAngle
                                NewRadiusComp.StartAngle = EndAngle
                            End If
                            returnGSP.Components.Add(NewRadiusComp)
                    End Select
                    Continue Do
                End If

                ' This guards against a walk that never closes. Once the result holds more than
                ' 1000 pieces, it is emptied and the loop stops, so the outline is discarded.
                If returnGSP.Components.Count > 1000 Then
                    returnGSP.Components.Clear()
                    Done = True
                End If

            Loop
        End If


        ' Both calls are applied to the result whether it was traced, discarded or never started.
        returnGSP.SimplifyComponents()
        returnGSP.RecalcuatePropertiesFromComponents()
        Return returnGSP

    End Function

#Region "Eventually Fix"
    ''' <summary>
    ''' Starts the recursive pairing walk at the first source point and follows each of its linked
    ''' pairings clockwise. All branches share UsedPointList, so a point taken by one branch is
    ''' unavailable to later ones. An empty list gives an empty array.
    ''' </summary>
    Private Function GetComponentsFromParings(ByVal SourcePoints As List(Of ExtendedPointDetails)) As IComponent()
        Dim returnCompList As New List(Of IComponent)
        Dim UsedPointList As New List(Of ExtendedPointDetails)
        If SourcePoints.Count > 0 Then
            Dim StartPoint As ExtendedPointDetails = SourcePoints(0)
            For Each Pairing As PolygonComponentParing In StartPoint.LinkedComponents
                returnCompList.AddRange(GetComponentsFromParings(SourcePoints, UsedPointList, SourcePoints(0), Pairing, DrawingDirections.Clockwise))
            Next
        End If
        Return returnCompList.ToArray
    End Function

    ''' <summary>
    ''' From LastPoint along LastComponent, finds the nearest unused point that shares that pairing
    ''' and lies ahead in DrawingDirection. It emits the piece of the component between the two
    ''' points, marks the point used, and recurses on every other pairing at that point. Recursion
    ''' stays bounded because each recursive call follows a newly used point, and used points are
    ''' never candidates again.
    ''' </summary>
    Private Function GetComponentsFromParings(ByVal SourcePoints As List(Of ExtendedPointDetails), ByVal UsedPoints As List(Of ExtendedPointDetails), ByVal LastPoint As ExtendedPointDetails, ByVal LastComponent As PolygonComponentParing, ByVal DrawingDirection As DrawingDirections) As IComponent()
        Dim returnCompList As New List(Of IComponent)
        ' Maps each acceptable point to how far ahead it lies: the straight length for a line, or
        ' the absolute center-angle sweep for an arc.
        Dim UseableComponents As New Dictionary(Of ExtendedPointDetails, Double)
        For Each PairPoint As ExtendedPointDetails In SourcePoints
            ' Points equal to LastPoint and points already used are skipped. Only points linked to
            ' the same pairing count as lying on this component.
            If PairPoint.SourcePoint <> LastPoint.SourcePoint Then
                If UsedPoints.Contains(PairPoint) = False Then


                    If PairPoint.LinkedComponents.Contains(LastComponent) Then
                        Select Case LastComponent.Component.ComponentType
                            Case ComponentTypes.Line
                                Dim LastComponentVector As New VectorComponent
                                LastComponentVector.GenerateFromStartPointEndPoint(LastPoint.SourcePoint, PairPoint.SourcePoint)

                                Select Case DrawingDirection
                                    Case DrawingDirections.Clockwise
                                        ' Clockwise means moving along the line's own vector, so
                                        ' the direction from LastPoint to the candidate must match
                                        ' it within 0.001. Counterclockwise accepts the opposite
                                        ' direction, testing both plus and minus π so either form
                                        ' of the reversed angle matches.
                                        If Math.Abs(LastComponentVector.Direction - CType(LastComponent.Component, LineComponent).GetVector.Direction) < 0.001 Then
                                            UseableComponents.Add(PairPoint, LastComponentVector.Magnitude)
                                        End If
                                    Case DrawingDirections.CounterClockwise
                                        If Math.Abs(LastComponentVector.Direction - (CType(LastComponent.Component, LineComponent).GetVector.Direction + Math.PI)) < 0.001 = True Or Math.Abs(LastComponentVector.Direction - (CType(LastComponent.Component, LineComponent).GetVector.Direction - Math.PI)) < 0.001 = True Then
                                            UseableComponents.Add(PairPoint, LastComponentVector.Magnitude)

                                        End If
                                End Select


                            Case ComponentTypes.Radius
                                Dim CenterPointVector As New VectorComponent
                                Dim PairPointVector As New VectorComponent
                                CenterPointVector.GenerateFromStartPointEndPoint(CType(LastComponent.Component, RadiusComponent).CenterPoint, LastPoint.SourcePoint)
                                PairPointVector.GenerateFromStartPointEndPoint(CType(LastComponent.Component, RadiusComponent).CenterPoint, PairPoint.SourcePoint)
                                ' This is the difference of center angles, wrapped into the
                                ' range -π to π. Its sign must
                                ' agree with the arc's sweep for clockwise and oppose it for
                                ' counterclockwise.
                                Dim SweepAngle As Double = PairPointVector.Direction - CenterPointVector.Direction
                                ' Example: a candidate at center angle 0.2, seen from a last point
                                ' at 6.0, gives -5.8. This wraps to about 0.48, a short positive
                                ' step rather than nearly a full negative turn.
                                If SweepAngle > Math.PI Then
                                    SweepAngle -= 2 * Math.PI
                                ElseIf SweepAngle <= -Math.PI Then
                                    SweepAngle += 2 * Math.PI
                                End If
                                ' Arcs with a negative sweep accept negative steps when clockwise
                                ' and positive steps when counterclockwise. Arcs with a positive
                                ' or zero sweep take the reverse.
                                If CType(LastComponent.Component, RadiusComponent).SweepAngle < 0 Then
                                    Select Case DrawingDirection
                                        Case DrawingDirections.Clockwise
                                            If SweepAngle < 0 Then
                                                UseableComponents.Add(PairPoint, Math.Abs(SweepAngle))
                                            End If
                                        Case DrawingDirections.CounterClockwise
                                            If SweepAngle > 0 Then
                                                UseableComponents.Add(PairPoint, Math.Abs(SweepAngle))
                                            End If
                                    End Select
                                Else
                                    Select Case DrawingDirection
                                        Case DrawingDirections.Clockwise
                                            If SweepAngle > 0 Then
                                                UseableComponents.Add(PairPoint, Math.Abs(SweepAngle))
                                            End If
                                        Case DrawingDirections.CounterClockwise
                                            If SweepAngle < 0 Then
                                                UseableComponents.Add(PairPoint, Math.Abs(SweepAngle))
                                            End If
                                    End Select

                                End If

                        End Select
                    End If
                End If
            End If
        Next
        ' Despite the FurthestComponent name, the smallest stored value wins, which is the nearest
        ' acceptable point. Found guards against using the placeholder entry, which has no key,
        ' when nothing qualified.
        Select Case LastComponent.Component.ComponentType

            Case ComponentTypes.Line
                Dim FurthestComponent As New KeyValuePair(Of ExtendedPointDetails, Double)(Nothing, System.Double.MaxValue)
                Dim Found As Boolean = False
                For Each useable As KeyValuePair(Of ExtendedPointDetails, Double) In UseableComponents
                    If useable.Value < FurthestComponent.Value Then
                        FurthestComponent = useable
                        Found = True
                    End If
                Next
                If Found = True Then

                    ' The emitted line is a new LineComponent built from the pairing's line, with
                    ' its ends moved to LastPoint and the chosen point.
                    Dim FurthestComponentLine As New LineComponent(CType(LastComponent.Component, LineComponent))
                    FurthestComponentLine.StartPoint = LastPoint.SourcePoint
                    FurthestComponentLine.EndPoint = FurthestComponent.Key.SourcePoint
                    returnCompList.Add(FurthestComponentLine)
                    ' Marking the point used before recursing keeps every deeper call and every
                    ' later sibling from choosing it again.
                    UsedPoints.Add(FurthestComponent.Key)

                    For Each Pairing As PolygonComponentParing In FurthestComponent.Key.LinkedComponents
                        If Pairing.Component IsNot LastComponent.Component Then
                            ' For every other pairing at the chosen point, the direction flips
                            ' when that point is an intersection point and is kept at ordinary
                            ' points.
                            If FurthestComponent.Key.IsIntersectionPoint = True Then
                                If DrawingDirection = DrawingDirections.Clockwise Then
                                    returnCompList.AddRange(GetComponentsFromParings(SourcePoints, UsedPoints, FurthestComponent.Key, Pairing, DrawingDirections.CounterClockwise))
                                Else
                                    returnCompList.AddRange(GetComponentsFromParings(SourcePoints, UsedPoints, FurthestComponent.Key, Pairing, DrawingDirections.Clockwise))
                                End If
                            Else
                                returnCompList.AddRange(GetComponentsFromParings(SourcePoints, UsedPoints, FurthestComponent.Key, Pairing, DrawingDirection))
                            End If
                        End If
                    Next

                End If
            Case ComponentTypes.Radius
                Dim FurthestComponent As New KeyValuePair(Of ExtendedPointDetails, Double)(Nothing, System.Double.MaxValue)
                Dim Found As Boolean = False
                For Each useable As KeyValuePair(Of ExtendedPointDetails, Double) In UseableComponents
                    If useable.Value < FurthestComponent.Value Then
                        FurthestComponent = useable
                        Found = True
                    End If
                Next
                If Found = True Then

                    ' The arc piece is built from the source arc and takes as its start and end
                    ' angles the center angles of LastPoint and the chosen point.
                    Dim FurthestComponentLine As New RadiusComponent(CType(LastComponent.Component, RadiusComponent))
                    Dim CenterPointVector As New VectorComponent
                    Dim PairPointVector As New VectorComponent
                    CenterPointVector.GenerateFromStartPointEndPoint(CType(LastComponent.Component, RadiusComponent).CenterPoint, LastPoint.SourcePoint)
                    PairPointVector.GenerateFromStartPointEndPoint(CType(LastComponent.Component, RadiusComponent).CenterPoint, FurthestComponent.Key.SourcePoint)
                    FurthestComponentLine.StartAngle = CenterPointVector.Direction
                    FurthestComponentLine.EndAngle = PairPointVector.Direction
                    returnCompList.Add(FurthestComponentLine)
                    UsedPoints.Add(FurthestComponent.Key)

                    For Each Pairing As PolygonComponentParing In FurthestComponent.Key.LinkedComponents
                        If Pairing.Component IsNot LastComponent.Component Then
                            If FurthestComponent.Key.IsIntersectionPoint = True Then
                                If DrawingDirection = DrawingDirections.Clockwise Then
                                    returnCompList.AddRange(GetComponentsFromParings(SourcePoints, UsedPoints, FurthestComponent.Key, Pairing, DrawingDirections.CounterClockwise))
                                Else
                                    returnCompList.AddRange(GetComponentsFromParings(SourcePoints, UsedPoints, FurthestComponent.Key, Pairing, DrawingDirections.Clockwise))
                                End If
                            Else
                                returnCompList.AddRange(GetComponentsFromParings(SourcePoints, UsedPoints, FurthestComponent.Key, Pairing, DrawingDirection))
                            End If
                        End If
                    Next

                End If

        End Select

        ' Pieces come out depth-first: this step's piece first, then those of each branch in
        ' pairing order.
        Return returnCompList.ToArray
    End Function
#End Region


End Class
