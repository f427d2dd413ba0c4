' Collects the horizontal grille bar heights that the current pane must line up with, taken from
' the bays that come before it in the grille engine's steps and from the gaps between stacked
' panes in those bays. The step walk gathers bars from each earlier bay's pattern and midpoints of
' pane gaps, and removes duplicates by rounded height. When top-edge matching is on, it also
' records the highest earlier pane top and repeats the last bar spacing up to the top of the
' current opening. A final pass drops plain horizontals that sit on the peak of a radius bar, and
' GetCustomPreviousBars gets the last say on the list.
Partial Public Class GP15
    Inherits clsGrillePattern

#Region "Get Previous Bars"

    ''' <summary>
    ''' Builds a new list on every call; Joineryi is only read here, and its copy Joineryi2 gets the
    ''' light-speed offsets of each earlier bay.
    ''' </summary>
    Private Function GetPreviousHorizontalGrilleBars(ByVal oGlass As Glass, ByRef Joineryi As GP15.JoineryInfo) As GrilleBarList
        Dim PrevGrilleBIs As New GrilleBarList
        Dim PrevEndY As Single = 999  'Earliest end of horizontal bars in upper lites in current window
        Dim PrevEndYBars As Single = 0  'Latest existing grille bar
        Dim BoolAddBar As Boolean
        Dim PreviousGB As GrilleBar
        Dim ABar As GrilleBar
        Dim j As Integer, k As Integer
        Dim i As Integer
        Dim dlotesti As Integer
        Dim GBI As GrilleBar
        Dim GrilleSegi As ISegment
        Dim CustomPreviousBars() As Double

        Dim BarCount20200 As Boolean
        Dim Step1 As [Step]
        Dim ABay As AWindow
        Dim upLowerGlass As Glass
        Dim UpperGlass As Glass
        Dim SpacingBetweenGlassAreas As Single

        Dim PrevRectBar As GrilleBar
        Dim PrevGB As GrilleBar
        Dim PrevYGuide As Single

        Dim CustomFirstStart As Single
        Dim PreviousStart As Single
        Dim CustomFirstEnd As Single
        Dim StartY As Single
        Dim EndY As Single
        Dim BarThickness As Single

        Dim CurrentDivs As Single               ' Hor divs based on upper lites available between this bar and the start of the upper bar (spr line or dlo)
        Dim SpringlineLOffset As Single

        Dim CurrentHorDiv As Single
        Dim PreviousHorDiv As Single

        Dim CustomX As Single
        Dim CustomY As Single
        Dim PrevCurveCenter As Single
        Dim GB As GrilleBar

        Dim DLOPosition As Single

        ' Tolerance of 1/32 used to decide whether a radius segment shares its bar's centre.
        Const BUFFER As Single = 0.03125
        Dim ProjStartY1 As Single
        Dim LowerGlass As Glass
        Dim ProjStartY2 As Single
        Dim Joineryi2 As GP15.JoineryInfo
        Dim BarListG1 As GrilleBarList

        Dim StarterBar As GrilleBar
        Dim AddedBars As Boolean
        Dim SkipPair As Boolean
        Dim DifferenceInOpening As Single
        Dim SprBarYLoc As Single
        Dim ProjendYArray As Single

        ' Cleared when a bay yields fewer than one division; it is never set back to True, so once
        ' cleared, pane tops from later steps are no longer recorded.
        BarCount20200 = True
        ' Holds only a height: the highest pane top found in earlier bays that is still below the
        ' top of the current opening, with 0 meaning none was found.
        PreviousGB = New GrilleBar
        PreviousGB.DrawStartY = 0

        If Not grilleEngine Is Nothing Then
            ' Bar thickness is used both as a flatness tolerance and as a spacing term, so every
            ' step below depends on grilleEngine being present.
            BarThickness = Grilleapp.BarThickness

            StartY = oGlass.DOStartY

            ' Bars are kept only when their height lies strictly between StartY and EndY; for the
            ' Z-frame transom and arch shapes, EndY is measured from the frame short side or the
            ' springline rather than from the full opening.
            Select Case oGlass.GlassShape
                Case WindowTypes.SingleShield, WindowTypes.EllipseArchSpringline
                    EndY = StartY + oGlass.DOHeight
                Case WindowTypes.ZFrameSingleShield, WindowTypes.BalloonTransomFullExtension
                    EndY = window.StartY + window.Dimensions.Item("Frame Short Side").Value
                    EndY += Joineryi.SpringlineBarOffset

                Case WindowTypes.ZFrameSteppedHalfCircle
                    EndY = StartY + oGlass.DOHeight

                Case WindowTypes.ZFrameArchAndOX
                    ' Example: StartY 10, height 60, width 40 and thickness 1 give 10 + 60 - 20 -
                    ' 0.5 = 49.5, before the springline offset is added.
                    EndY = StartY + oGlass.DOHeight - oGlass.DOWidth / 2 - BarThickness / 2
                    EndY += Joineryi.SpringlineBarOffset

                Case WindowTypes.ZFrameCircleTransom
                    EndY = window.StartY + window.Dimensions.Item("Frame Short Side").Value 'One could argue that the DL end point might be used. (Or arch to popped circle)
                    EndY += Joineryi.SpringlineBarOffset

                Case Else
                    EndY = StartY + oGlass.DOHeight
            End Select


            For Each Step1 In grilleEngine.Steps
                ABay = Step1.window

                ' A bay without this dimension gets an offset of 0 instead of failing on the
                ' lookup.
                If ABay.Dimensions.Item("Frame Radius Point Offset") Is Nothing Then
                    SpringlineLOffset = 0
                Else
                    SpringlineLOffset = ABay.Dimensions.Item("Frame Radius Point Offset").Value
                End If

                If Not ABay.Grillepattern Is Nothing Then
                    ' Panes are walked in collection order, and the walk stops on reaching oGlass,
                    ' so only panes that come before it in the bay are searched for bars.
                    For Each upLowerGlass In ABay.glass
                        If upLowerGlass Is oGlass Then
                            Exit For
                        End If
                        For Each GBI In ABay.Grillepattern.GrilleBars
                            ' Reset for each bar; a value of 0 means the bar gives no height and
                            ' is skipped below.
                            ProjendYArray = 0
                            ' A bar whose start and end heights differ by less than half a bar
                            ' thickness counts as horizontal, and its start height is used.
                            If (GBI.DrawStartY + BarThickness / 2 > GBI.DrawEndY) And (GBI.DrawStartY - BarThickness / 2 < GBI.DrawEndY) Then
                                ProjendYArray = GBI.DrawStartY
                            ElseIf GBI.GrilleBarType = GrilleBarTypes.GrilleBarRadiusP Then
                                ' Radius bars count only when the current pane is one of these
                                ' circular Z-frame shapes.
                                If oGlass.GlassShape = WindowTypes.ZFrameHalfCircleTransom OrElse oGlass.GlassShape = WindowTypes.ZFrameCircleTransom OrElse oGlass.GlassShape = WindowTypes.ZFrameSteppedHalfCircle OrElse oGlass.GlassShape = WindowTypes.ZFrameCircleSpringline Then
                                    Dim bParallelRadius As Boolean = False
                                    ' A radius segment whose centre is 1/32 or more away from the
                                    ' bar's own centre marks the bar as parallel to the curve, and
                                    ' such bars give no height.
                                    For Each GrilleSegi In GBI.GrilleBarSegments
                                        If GrilleSegi.SegmentType = SegmentTypes.Radius Then
                                            bParallelRadius = True
                                            If Math.Abs(GBI.CenterX - CType(GrilleSegi, RadiusSegment).CenterX) < BUFFER AndAlso Math.Abs(GBI.CenterY - CType(GrilleSegi, RadiusSegment).CenterY) < BUFFER Then
                                                bParallelRadius = False
                                            End If
                                            If bParallelRadius = True Then
                                                Exit For
                                            End If
                                        End If
                                    Next
                                    ' For the remaining radius bars, the higher end is taken as
                                    ' the height to project.
                                    If bParallelRadius = False Then 'Only hor radii or hor cross bars
                                        If GBI.DrawStartY > GBI.DrawEndY Then
                                            ProjendYArray = GBI.DrawStartY
                                        Else
                                            ProjendYArray = GBI.DrawEndY
                                        End If
                                    End If
                                End If
                            End If
                            ' The bar's midpoint must fall inside the daylight opening of the pane
                            ' being scanned, and its height inside the current range, before it is
                            ' used.
                            If ProjendYArray > 0 And GBI.GrilleBarType <> GrilleBarTypes.hidden Then
                                CustomX = GBI.DrawStartX + (GBI.DrawEndX - GBI.DrawStartX) / 2
                                CustomY = GBI.DrawStartY + (GBI.DrawEndY - GBI.DrawStartY) / 2
                                If CustomX > upLowerGlass.DOStartX And CustomX < upLowerGlass.DOStartX + upLowerGlass.DOWidth And CustomY > upLowerGlass.DOStartY And CustomY < upLowerGlass.DOStartY + upLowerGlass.DOHeight AndAlso ProjendYArray > StartY And ProjendYArray < EndY Then
                                    BoolAddBar = False
                                    For Each ABar In PrevGrilleBIs
                                        ' Despite its name, BoolAddBar is True when a bar of the
                                        ' same type already sits at this height after rounding to
                                        ' two decimals, and in that case nothing is added.
                                        If Math.Round(ABar.DrawStartY, 2) = Math.Round(ProjendYArray, 2) AndAlso ABar.GrilleBarType = GBI.GrilleBarType Then
                                            BoolAddBar = True
                                            Exit For
                                        End If
                                    Next
                                    If Not BoolAddBar Then
                                        ' Plain horizontals are added as they are; any other type
                                        ' is added only if its ends differ in height.
                                        If GBI.GrilleBarType <> GrilleBarTypes.GrilleBarSingleHor Then
                                            If GBI.DrawEndY <> GBI.DrawStartY Then
                                                Dim BoolEqual As Boolean
                                                BoolEqual = False
                                                ' Decides whether a radius bar may be carried over
                                                ' as a curve: for half-circle transoms and circle
                                                ' springlines the shapes must match, and for stepped
                                                ' half circles the "Lower Rectangle Pattern" answers
                                                ' must match.
                                                Select Case oGlass.GlassShape
                                                    Case WindowTypes.ZFrameHalfCircleTransom, WindowTypes.ZFrameCircleSpringline
                                                        If upLowerGlass.GlassShape = oGlass.GlassShape Then
                                                            BoolEqual = True
                                                        End If
                                                    Case WindowTypes.ZFrameSteppedHalfCircle
                                                        ' If either pane lacks the question, the lookup
                                                        ' throws and the check falls back to comparing glass
                                                        ' shapes.
                                                        Try
                                                            If oGlass.Questions("Lower Rectangle Pattern").CurrentStringValue = upLowerGlass.Questions("Lower Rectangle Pattern").CurrentStringValue Then
                                                                BoolEqual = True
                                                            End If
                                                        Catch
                                                            If upLowerGlass.GlassShape = oGlass.GlassShape Then
                                                                BoolEqual = True
                                                            End If
                                                        End Try
                                                End Select

                                                PrevRectBar = New GrilleBar
                                                ' When the panes do not match, the curve is reduced
                                                ' to a single horizontal bar at its projected
                                                ' height.
                                                If Not BoolEqual Then
                                                    PrevRectBar.DrawStartY = ProjendYArray
                                                    PrevRectBar.DrawEndY = ProjendYArray
                                                    PrevRectBar.GrilleBarType = GrilleBarTypes.GrilleBarSingleHor
                                                Else
                                                    ' The curve is mirrored about the point halfway
                                                    ' between the earlier bay's right edge and the
                                                    ' current window's start; with a midpoint of 50 and
                                                    ' bar ends at x 30 and 45, the copy runs from 55 to
                                                    ' 70.
                                                    CustomX = (ABay.StartX + ABay.Width + window.StartX) / 2

                                                    PrevRectBar.CenterX = CustomX + (CustomX - GBI.CenterX)
                                                    PrevRectBar.CenterX = 2 * CustomX - GBI.CenterX
                                                    PrevRectBar.CenterY = GBI.CenterY

                                                    PrevRectBar.DrawStartX = 2 * CustomX - GBI.DrawEndX
                                                    ' Start and end are swapped so the mirrored bar
                                                    ' still runs in the same direction; its touch flags
                                                    ' are swapped for the same reason.
                                                    PrevRectBar.DrawStartY = GBI.DrawEndY
                                                    PrevRectBar.DrawEndX = 2 * CustomX - GBI.DrawStartX
                                                    PrevRectBar.DrawEndY = GBI.DrawStartY

                                                    PrevRectBar.StartTouch = GBI.EndTouch
                                                    PrevRectBar.EndTouch = GBI.StartTouch

                                                    PrevRectBar.Radius = GBI.Radius
                                                    PrevRectBar.GrilleBarType = GrilleBarTypes.GrilleBarRadiusP
                                                End If
                                                PrevGrilleBIs.Add(PrevRectBar)
                                            End If
                                        Else
                                            ' The original bar object from the earlier bay's
                                            ' pattern is added, not a copy.
                                            PrevGrilleBIs.Add(GBI)
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    Next
                End If
                ' This runs whether or not the bay has a grille pattern: each pair of panes that
                ' do not overlap in height puts a bar in the middle of the gap between them.
                If ABay.glass.Count > 1 Then
                    For k = 0 To ABay.glass.Count - 1
                        For j = k + 1 To ABay.glass.Count - 1
                            SkipPair = False
                            ' The pane whose opening ends before the other starts becomes
                            ' LowerGlass, and pairs that overlap in height are skipped.
                            If ABay.glass.Item(k).DOStartY + ABay.glass.Item(k).DOHeight < ABay.glass.Item(j).DOStartY Then
                                LowerGlass = ABay.glass.Item(k)
                                UpperGlass = ABay.glass.Item(j)
                            ElseIf ABay.glass.Item(j).DOStartY + ABay.glass.Item(j).DOHeight < ABay.glass.Item(k).DOStartY Then
                                LowerGlass = ABay.glass.Item(j)
                                UpperGlass = ABay.glass.Item(k)
                            Else
                                SkipPair = True
                            End If
                            If SkipPair = False Then
                                ' If any pane of the current window's glass sits entirely inside
                                ' that gap, the pair gives no bar.
                                For dlotesti = 0 To glass.Count - 1
                                    If LowerGlass.DOStartY + LowerGlass.DOHeight < glass.Item(dlotesti).DOStartY And glass.Item(dlotesti).DOStartY + glass.Item(dlotesti).DOHeight < UpperGlass.DOStartY Then
                                        SkipPair = True
                                    End If
                                Next
                            End If
                            If SkipPair = False Then
                                ' Example: a lower pane ending at 30 and an upper pane starting at
                                ' 31 give a bar at 30.5.
                                ProjendYArray = LowerGlass.DOStartY + LowerGlass.DOHeight + (UpperGlass.DOStartY - (LowerGlass.DOStartY + LowerGlass.DOHeight)) / 2
                                If ProjendYArray > StartY And ProjendYArray < EndY Then
                                    BoolAddBar = False
                                    For Each ABar In PrevGrilleBIs
                                        ' Unlike the pattern bars above, this duplicate check
                                        ' ignores bar type and compares height alone.
                                        If Math.Round(ABar.DrawStartY, 2) = Math.Round(ProjendYArray, 2) Then
                                            BoolAddBar = True
                                            Exit For
                                        End If
                                    Next
                                    If BoolAddBar = False Then
                                        PrevRectBar = New GrilleBar
                                        PrevRectBar.DrawStartY = ProjendYArray
                                        PrevRectBar.DrawEndY = ProjendYArray
                                        PrevGrilleBIs.Add(PrevRectBar)
                                    End If
                                End If
                            End If
                        Next
                    Next


                End If
                ' ****** Start 20200
                '********************************MATCH TOP EDGE DLO
                If (Joineryi.MatchTopEdgeDLO = True) And (Joineryi.VertToSpringline = False) Then

                    ' From here on, PreviousStart + DLOPosition is used as the top of the current
                    ' daylight opening, and CustomFirstEnd as its width.
                    GetDOHeight(oGlass, window, PreviousStart, DLOPosition, Joineryi)
                    GetDOWidth(oGlass, window, CustomFirstStart, CustomFirstEnd, Joineryi)

                    ' For an arch over OX, half the width is taken off so the top stops at the
                    ' springline; for a circle transom, the top is set to the frame short side.
                    Select Case oGlass.GlassShape
                        Case WindowTypes.ZFrameArchAndOX
                            DLOPosition = DLOPosition - CustomFirstEnd / 2 + Joineryi.SpringlineBarOffset
                        Case WindowTypes.ZFrameCircleTransom
                            DLOPosition = window.Dimensions.Item("Frame Short Side").Value - PreviousStart + Joineryi.SpringlineBarOffset
                    End Select

                    Dim cnt As Integer

                    cnt = 0


                    ' Only bars below the top of the window are collected into a plain array of
                    ' heights.
                    For Each GB In PrevGrilleBIs

                        If GB.DrawStartY < window.StartY + window.Height Then


                            ResetArray(CustomPreviousBars, cnt)
                            CustomPreviousBars(cnt) = GB.DrawStartY


                            cnt = cnt + 1
                        End If

                    Next
                    If Not IsNothing(CustomPreviousBars) Then
                        ' Sorting lets the walk below find the highest bar and the spacing between
                        ' the last two bars.
                        Array.Sort(CustomPreviousBars)
                        PreviousHorDiv = PreviousStart
                        PrevYGuide = PreviousHorDiv

                        ' Example: PreviousStart 10 and bars at 20 and 30 leave PrevEndYBars 30,
                        ' PrevEndY 20 and CurrentHorDiv 10; with only one bar, the spacing is
                        ' measured from PreviousStart.
                        For i = 0 To UBound(CustomPreviousBars)
                            StarterBar = New GrilleBar(GrilleBarTypes.GrilleBarSingleHor)

                            StarterBar.DrawStartY = CustomPreviousBars(i)
                            Select Case StarterBar.GrilleBarType
                                Case GrilleBarTypes.GrilleBarSingleHor
                                    If StarterBar.DrawStartY > PrevEndYBars Then
                                        PrevEndYBars = StarterBar.DrawStartY
                                    End If
                                    If StarterBar.DrawStartY < PrevEndY Then
                                        PrevEndY = StarterBar.DrawStartY
                                    End If
                                    CurrentHorDiv = StarterBar.DrawStartY - PrevYGuide
                                    PrevYGuide = StarterBar.DrawStartY
                            End Select
                        Next i

                        'PrevEndYBars is latest existing grillebar.

                        If PrevEndYBars > 0 Then

                            ' Example: an opening top of 60, a highest bar at 30 and a thickness
                            ' of 0.75 give 29.625; with a spacing of 10 this rounds to 3
                            ' divisions.
                            DifferenceInOpening = PreviousStart + DLOPosition - (PrevEndYBars + Grilleapp.BarThickness / 2)
                            CurrentDivs = ZALDETIA.CommonLibrary.GeneralMath.Round(DifferenceInOpening / CurrentHorDiv, 0, ZALDETIA.CommonLibrary.GeneralMath.RoundDirection.Nearest)
                            Select Case oGlass.GlassShape
                                Case WindowTypes.ZFrameSingleShield
                                    ' For a single shield, the space is measured up to the
                                    ' springline bar instead, and that bar takes one of the
                                    ' divisions.
                                    SprBarYLoc = GetSprBarYLoc(oGlass, window, Joineryi, CurrentDivs + PrevGrilleBIs.Count - 1)
                                    SprBarYLoc += window.StartY
                                    DifferenceInOpening = SprBarYLoc - PrevEndYBars
                                    CurrentDivs = CurrentDivs - 1
                            End Select
                            If CurrentDivs < 1 Then
                                BarCount20200 = False
                            End If
                            If BarCount20200 Then
                                ' Each pane of the earlier bay is measured with that bay's
                                ' light-speed offsets, and the highest pane top below the current
                                ' opening's top is kept in PreviousGB.
                                For Each BayGlass As Glass In ABay.glass
                                    Joineryi2 = Joineryi
                                    Joineryi2.LightSpeedHeightOffset = ABay.Grilleapp.LightSpeedOffsetHead
                                    Joineryi2.LightSpeedWidthOffset = ABay.Grilleapp.LightSpeedOffsetSide
                                    GetDOHeight(BayGlass, ABay, ProjStartY1, ProjStartY2, Joineryi2)

                                    If ProjStartY1 + ProjStartY2 < PreviousStart + DLOPosition Then
                                        If ProjStartY1 + ProjStartY2 > PreviousGB.DrawStartY Then
                                            PreviousGB.DrawStartY = ProjStartY1 + ProjStartY2
                                        End If
                                    End If
                                Next
                            End If
                        End If

                    End If
                End If
                ' If the pane walk above stopped on oGlass, the bay holding the current pane has
                ' been reached, and later steps are not scanned.
                If oGlass Is upLowerGlass Then
                    Exit For
                End If
            Next
        End If

        '******************  MATCH TOP EDGE DLO with problem one and two
        If (Joineryi.MatchTopEdgeDLO = True) AndAlso (Joineryi.VertToSpringline = False) Then

            ' Adds a bar at the recorded pane top plus MatchDLOOffset; AddedBars is set only when
            ' this bar really joins the list, and the extra bars further down depend on it.
            If Not IsNothing(PreviousGB) AndAlso PreviousGB.DrawStartY > 0 Then
                PrevGB = New GrilleBar

                PrevGB.DrawStartY = PreviousGB.DrawStartY + Joineryi.MatchDLOOffset
                PrevGB.DrawEndY = PreviousGB.DrawStartY + Joineryi.MatchDLOOffset
                BoolAddBar = False
                For Each ABar In PrevGrilleBIs
                    If Math.Round(ABar.DrawStartY, 2) = Math.Round(PrevGB.DrawStartY, 2) Then
                        BoolAddBar = True
                        Exit For
                    End If
                Next
                If Not BoolAddBar Then
                    AddedBars = True
                    PrevGrilleBIs.Add(PrevGB)
                End If
            End If
            ' The heights are gathered and sorted again so that the new offset bar is part of the
            ' spacing and highest-bar values.
            Dim cnt As Integer

            cnt = 0
            For Each GB In PrevGrilleBIs
                If GB.DrawStartY < window.StartY + window.Height Then
                    ResetArray(CustomPreviousBars, cnt)
                    CustomPreviousBars(cnt) = GB.DrawStartY
                    cnt = cnt + 1
                End If
            Next
            If Not IsNothing(CustomPreviousBars) Then
                Array.Sort(CustomPreviousBars)

                ' The opening top is worked out the same way as inside the step loop.
                GetDOWidth(oGlass, window, CustomFirstStart, CustomFirstEnd, Joineryi)

                GetDOHeight(oGlass, window, PreviousStart, DLOPosition, Joineryi)
                Select Case oGlass.GlassShape
                    Case WindowTypes.ZFrameArchAndOX
                        DLOPosition = DLOPosition - CustomFirstEnd / 2 + Joineryi.SpringlineBarOffset
                    Case WindowTypes.ZFrameCircleTransom
                        DLOPosition = window.Dimensions.Item("Frame Short Side").Value - PreviousStart + Joineryi.SpringlineBarOffset
                End Select

                PreviousHorDiv = PreviousStart
                PrevYGuide = PreviousHorDiv

                ' PrevEndYBars and PrevEndY keep their values from the step loop, so they can only
                ' grow or shrink further here.
                For i = 0 To UBound(CustomPreviousBars)
                    StarterBar = New GrilleBar(GrilleBarTypes.GrilleBarSingleHor)

                    StarterBar.DrawStartY = CustomPreviousBars(i)
                    Select Case StarterBar.GrilleBarType
                        Case GrilleBarTypes.GrilleBarSingleHor
                            If StarterBar.DrawStartY > PrevEndYBars Then
                                PrevEndYBars = StarterBar.DrawStartY
                            End If
                            If StarterBar.DrawStartY < PrevEndY Then
                                PrevEndY = StarterBar.DrawStartY
                            End If
                            CurrentHorDiv = StarterBar.DrawStartY - PrevYGuide
                            PrevYGuide = StarterBar.DrawStartY
                    End Select

                Next i

                ' Both checks are needed: a spacing of zero would make the division count
                ' undefined, and with no bar there is nothing to continue from.
                If CurrentHorDiv > 0 And PrevEndYBars > 0 Then

                    ' Unlike the step loop, no half bar thickness is taken off here.
                    DifferenceInOpening = PreviousStart + DLOPosition - PrevEndYBars
                    ' With the RoundDown_at_75 option, Round_CutOff with 0.75 is used instead of
                    ' rounding to the nearest whole count.
                    If (Joineryi.MatchTopEdgeDLO_ApplyUpperLitesRounding = MatchTopEdgeDLO_ApplyUpperLitesRoundingEnum.RoundDown_at_75) Then
                        CurrentDivs = DifferenceInOpening / CurrentHorDiv
                        CurrentDivs = Round_CutOff(CurrentDivs, 0.75)
                    Else
                        CurrentDivs = ZALDETIA.CommonLibrary.GeneralMath.Round(DifferenceInOpening / CurrentHorDiv, 0, ZALDETIA.CommonLibrary.GeneralMath.RoundDirection.Nearest)
                    End If
                    Select Case oGlass.GlassShape
                        Case WindowTypes.ZFrameSingleShield
                            SprBarYLoc = GetSprBarYLoc(oGlass, window, Joineryi, CurrentDivs + PrevGrilleBIs.Count - 1)
                            SprBarYLoc += window.StartY
                            DifferenceInOpening = SprBarYLoc - PrevEndYBars
                            CurrentDivs = CurrentDivs - 1
                    End Select
                    ' For equal centre lines, the spacing is the remaining height split evenly by
                    ' the number of divisions.
                    SpacingBetweenGlassAreas = DifferenceInOpening / CurrentDivs

                    Select Case Joineryi.DivisionType
                        Case GP15.DivisionType.Equal_Daylights
                            ' Example for equal daylights: a height of 30, thickness 1 and 3
                            ' divisions give 29.5 and then (29.5 - 2) / 3, about 9.17 of glass
                            ' between bars, so bars step 10.17 apart.
                            DifferenceInOpening = DifferenceInOpening - Grilleapp.BarThickness / 2
                            Select Case oGlass.GlassShape
                                Case WindowTypes.ZFrameArchAndOX, WindowTypes.ZFrameCircleTransom
                                    DifferenceInOpening = DifferenceInOpening - Grilleapp.BarThickness / 2
                            End Select
                            SpacingBetweenGlassAreas = (DifferenceInOpening - (CurrentDivs - 1) * Grilleapp.BarThickness) / CurrentDivs
                    End Select


                    Dim DivAdjust As Integer
                    ' Usually one bar fewer than the number of divisions is added; single shield
                    ' and stepped half-circle windows add one per division, checked by window type
                    ' rather than glass shape.
                    DivAdjust = (CurrentDivs - 1)

                    Select Case window.WindowType
                        Case WindowTypes.ZFrameSingleShield, WindowTypes.ZFrameSteppedHalfCircle
                            DivAdjust = CurrentDivs
                    End Select
                    If AddedBars = True Then
                        For i = 1 To DivAdjust
                            PrevGB = New GrilleBar
                            Select Case Joineryi.DivisionType
                                Case GP15.DivisionType.Equal_CenterLines
                                    ' Each bar steps from the last item in the list; the first
                                    ' step starts from the offset bar, because AddedBars is set
                                    ' only when that bar was the last one added.
                                    PrevGB.DrawStartY = PrevGrilleBIs.Item(PrevGrilleBIs.Count - 1).DrawStartY + SpacingBetweenGlassAreas
                                Case GP15.DivisionType.Equal_Daylights
                                    PrevGB.DrawStartY = PrevGrilleBIs.Item(PrevGrilleBIs.Count - 1).DrawStartY + SpacingBetweenGlassAreas + Grilleapp.BarThickness
                            End Select

                            PrevGB.DrawEndY = PrevGB.DrawStartY
                            BoolAddBar = False
                            ' A bar that would land on an existing height is skipped, and the next
                            ' step then starts from the same last item.
                            For Each ABar In PrevGrilleBIs
                                If Math.Round(ABar.DrawStartY, 2) = Math.Round(PrevGB.DrawStartY, 2) Then
                                    BoolAddBar = True
                                    Exit For
                                End If
                            Next
                            If Not BoolAddBar Then
                                PrevGrilleBIs.Add(PrevGB)
                            End If
                        Next
                    End If

                End If
            End If

        End If


        ' Filters the list only when it has at least two bars: a plain horizontal is dropped when
        ' it lies within 1/64 of the peak of any radius bar.
        BarListG1 = New GrilleBarList

        If Not IsNothing(PrevGrilleBIs) AndAlso PrevGrilleBIs.Count > 1 Then
            For Each GB In PrevGrilleBIs
                BoolAddBar = True
                For Each PreviousGB In PrevGrilleBIs
                    If Not GB Is PreviousGB Then
                        ProjendYArray = GB.DrawStartY
                        ' Bars of any other type skip the comparison, so they always stay in the
                        ' list.
                        Select Case GB.GrilleBarType
                            Case GrilleBarTypes.GrilleBarSingleHor

                            Case GrilleBarTypes.GrilleBarRadiusP
                                Continue For
                            Case Else
                                Continue For
                        End Select
                        Select Case PreviousGB.GrilleBarType
                            Case GrilleBarTypes.GrilleBarRadiusP
                                PrevCurveCenter = PreviousGB.DrawEndY
                                If PreviousGB.DrawStartY > PrevCurveCenter Then PrevCurveCenter = PreviousGB.DrawStartY
                                ' Heights are rounded to four and then three decimals before
                                ' comparing; a horizontal at 40.000 next to a radius peak at
                                ' 40.010 differs by 0.01, below 1/64, and is dropped.
                                If Math.Abs(Math.Round(Math.Round(ProjendYArray, 4), 3) - Math.Round(Math.Round(PrevCurveCenter, 4), 3)) < 1 / 64 Then
                                    BoolAddBar = False
                                End If
                        End Select
                    End If
                Next
                If BoolAddBar Then
                    BarListG1.Add(GB)
                End If
            Next
            ' The filtered list replaces the original, keeping the order in which bars were found.
            PrevGrilleBIs = BarListG1
        End If

        ' GetCustomPreviousBars receives the combined list and its result is what the caller gets.
        PrevGrilleBIs = GetCustomPreviousBars(oGlass, PrevGrilleBIs, Joineryi)


        Return PrevGrilleBIs
    End Function

#End Region

End Class
