' Builds the lists of previous grille-bar positions for one glass of this pattern. Most positions
' come from windows earlier in grilleEngine.Steps; others are placed at the centre of gaps between
' panes or between neighbouring windows, so oGlass can be matched to them. The horizontal and
' vertical collectors walk the steps up to the window holding oGlass and keep non-muntin bars that
' fall inside oGlass. Each drops near-duplicates within three quarters of a bar thickness and
' hands its list to GetCustomPreviousBars. GetPreviousPoints builds a vertical list from
' SelectedConnectionPoints instead, and ValidatePreviousGrilleBars checks a list against the
' spacing limit in JoineryI. All of them read the shared grilleEngine, window, glass, Grilleapp
' and JoineryI.
Imports WeltaRia.WindowClasses

Partial Public Class GP25
    Inherits clsGrillePattern

#Region "Constants and Variables"

#End Region


#Region "Properties and Methods"

#Region "Properties and methods  for the previous grille bars"

    ''' <summary>
    ''' Collects Y positions for horizontal bars in oGlass from three sources: horizontal bars of
    ''' glass listed before oGlass in earlier steps, SparClip positions midway between vertically
    ''' separated panes, and, when MatchTopEdgeDLO is set, a bar matched to a lower glass top edge
    ''' followed by an evenly spaced series up to the top of oGlass's DO. With no grilleEngine the
    ''' result is an empty list.
    ''' </summary>
    Private Function GetPreviousHorizontalGrilleBars(ByVal oGlass As Glass) As GrilleBarList
        Dim n As Integer, GI As Integer, GL As Integer
        Dim DOHeight As Single, DOStartY As Single
        Dim vartemp As Boolean, AdjustPositions As Boolean
        Dim temp2 As Single, temp As Single, MinY As Single = 999
        Dim foundBar As Boolean
        Dim PrevGB As GrilleBar
        Dim EqualGapsGBs As New GrilleBarList
        Dim tempwin As AWindow
        Dim tempGlass As Glass
        Dim SGLowGL As Glass, SGHighGL As Glass
        Dim SGGB As New GrilleBar
        Dim fnd As Boolean = True
        Dim gapFound As Boolean
        Dim SGPosY As Single
        Dim TotalGapH As Single
        Dim AdjustedGapH As Single
        Dim NumberOfGaps As Single
        Dim TestGrille As Single
        Dim DOWidth As Single, DOStartX As Single
        Dim GLDOHeight As Single, GLDOStartY As Single
        Dim tmpJoineryI As GP25.JoineryInfo
        Dim barThickness As Single
        Dim NumValue As Single
        Dim PrevY As Single
        Dim GapStep As Single
        Dim RGB As GrilleBar
        Dim HorBars() As Double
        ' MaxY staying 0 is how the later MaxY > 0 tests tell that no bar above zero was found.
        Dim MaxY As Single = 0 'TT001 Defaulted value to zero

        ' SGGB is used only as a running maximum in DrawStartY: the highest qualifying glass top
        ' edge. Zero means none qualified, which the check after the step loop relies on.
        SGGB.DrawStartY = 0

        If Not IsNothing(grilleEngine) Then
            barThickness = Grilleapp.BarThickness
            ' temp is the extra margin kept below the top of oGlass's DO; with CheckNoMinDistance
            ' it keeps its default of 0, otherwise it is MinDLODistance.
            Select Case Me.JoineryI.BringThroughValidation

                Case BringThroughValidationOptions.CheckNoMinDistance

                Case Else
                    temp = Me.JoineryI.MinDLODistance ''PrevGLGB Distance

            End Select

            ' Steps are visited in order, and the Exit For at the end of this loop stops the scan
            ' at the window containing oGlass.
            For Each GS As [Step] In grilleEngine.Steps
                tempwin = GS.window
                If Not IsNothing(tempwin.Grillepattern) Then
                    For Each tempGlass In tempwin.glass
                        ' Only glass listed before oGlass in the same window is searched; reaching
                        ' oGlass ends this loop and leaves tempGlass set to it.
                        If tempGlass Is oGlass Then Exit For

                        ' The DOStartY and DOHeight tested below are those left by this call for
                        ' oGlass, using the class's own window and JoineryI.
                        GetDOHeight(oGlass, window, DOStartY, DOHeight, JoineryI)
                        For Each PrevGB In tempwin.Grillepattern.GrilleBars
                            If PrevGB.GrilleBarType <> GrilleBarTypes.Muntin Then
                                ' A bar counts as horizontal when its start and end Y differ by
                                ' less than three quarters of a bar thickness, and arcs (Radius >
                                ' 0) are excluded. With thickness 1, a bar from Y 10.0 to 10.5
                                ' passes, but one from 10.0 to 10.8 does not.
                                If PrevGB.DrawStartY + barThickness * 3 / 4 > PrevGB.DrawEndY And _
PrevGB.DrawStartY - barThickness * 3 / 4 < PrevGB.DrawEndY And PrevGB.Radius <= 0 Then
                                    ' The X midpoint decides which glass the bar belongs to, and
                                    ' its start Y must then lie strictly inside that glass's DO.
                                    temp2 = PrevGB.DrawStartX + (PrevGB.DrawEndX - PrevGB.DrawStartX) / 2

                                    If temp2 > tempGlass.DOStartX And temp2 < tempGlass.DOStartX + tempGlass.DOWidth Then
                                        If PrevGB.DrawStartY > tempGlass.DOStartY And PrevGB.DrawStartY < tempGlass.DOStartY + tempGlass.DOHeight Then
                                            ' The bar must also sit inside oGlass's DO, at least
                                            ' half a bar plus temp below its far edge: DOStartY 0,
                                            ' DOHeight 30, thickness 1 and temp 2 accept Y only
                                            ' below 27.5.
                                            If PrevGB.DrawStartY > DOStartY And PrevGB.DrawStartY < DOStartY + DOHeight - (barThickness / 2 + temp) Then
                                                vartemp = False
                                                ' Duplicate test: a kept bar whose Y is within three
                                                ' quarters of a thickness counts as the same bar, so
                                                ' the first one found is the one kept.
                                                For Each tGB As GrilleBar In EqualGapsGBs
                                                    If tGB.DrawStartY + barThickness * 3 / 4 > PrevGB.DrawStartY And _
                        tGB.DrawStartY - barThickness * 3 / 4 < PrevGB.DrawStartY Then
                                                        vartemp = True
                                                        Exit For
                                                    End If
                                                Next tGB

                                                If Not vartemp Then
                                                    EqualGapsGBs.Add(PrevGB)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If

                        Next PrevGB
                    Next tempGlass
                End If


                ' Second source: each pair of panes in this window that are separated in Y gets a
                ' SparClip position at the centre of the gap between them.
                If tempwin.glass.Count > 1 Then
                    For n = 0 To tempwin.glass.Count - 1
                        'find the two glass that are next to each other
                        For index = n + 1 To tempwin.glass.Count - 1
                            gapFound = False ''init variable
                            ' SGLowGL is the pane whose far edge lies below the other pane's
                            ' start. Panes whose Y ranges touch or overlap set gapFound, which
                            ' here means the pair is skipped.
                            If tempwin.glass.Item(n).DOStartY + tempwin.glass.Item(n).DOHeight < tempwin.glass.Item(index).DOStartY Then
                                '' this gives you the lowest of the two glasses.
                                SGLowGL = tempwin.glass.Item(n)
                                SGHighGL = tempwin.glass.Item(index)
                            ElseIf tempwin.glass.Item(index).DOStartY + tempwin.glass.Item(index).DOHeight < tempwin.glass.Item(n).DOStartY Then
                                SGLowGL = tempwin.glass.Item(index)
                                SGHighGL = tempwin.glass.Item(n)
                            Else
                                gapFound = True
                            End If
                            If Not gapFound Then
                                ' The pair is also skipped when any of this pattern's own glass
                                ' lies wholly inside the gap between the two panes.
                                For GI = 0 To glass.Count - 1
                                    If SGLowGL.DOStartY + SGLowGL.DOHeight < glass.Item(GI).DOStartY And _
    glass.Item(GI).DOStartY + glass.Item(GI).DOHeight < SGHighGL.DOStartY Then
                                        gapFound = True
                                    End If
                                Next GI
                            End If
                            If Not gapFound Then
                                ' Midpoint of the gap: a low pane ending at 20 and a high pane
                                ' starting at 24 give SGPosY = 20 + 4 / 2 = 22.
                                SGPosY = (SGLowGL.DOStartY + SGLowGL.DOHeight + (SGHighGL.DOStartY - (SGLowGL.DOStartY + SGLowGL.DOHeight)) / 2)

                                ' Only gap centres strictly inside oGlass's Y range are kept, and
                                ' they pass the same three-quarter-thickness duplicate test as
                                ' real bars.
                                If SGPosY > oGlass.DOStartY And SGPosY < oGlass.DOStartY + oGlass.DOHeight Then
                                    vartemp = False
                                    For Each tGB As GrilleBar In EqualGapsGBs
                                        If tGB.DrawStartY + barThickness * 3 / 4 > SGPosY And tGB.DrawStartY - barThickness * 3 / 4 < SGPosY Then
                                            vartemp = True
                                            Exit For
                                        End If
                                    Next tGB

                                    If Not vartemp Then
                                        ' The added bar carries only a Y position, with DrawEndY
                                        ' equal to DrawStartY; its X fields keep their defaults.
                                        PrevGB = New GrilleBar
                                        PrevGB.GrilleBarType = GrilleBarTypes.SparClip
                                        PrevGB.DrawStartY = SGPosY
                                        PrevGB.DrawEndY = SGPosY
                                        EqualGapsGBs.Add(PrevGB)
                                    End If
                                End If
                            End If
                        Next index
                    Next n
                End If

                ' With MatchTopEdgeDLO, this block measures the current bar spacing and then finds
                ' the highest top edge of this window's glass that still lies far enough below the
                ' top of oGlass's DO.
                If Me.JoineryI.MatchTopEdgeDLO Then

                    Call GetDOHeight(oGlass, window, DOStartY, DOHeight, JoineryI)
                    Call GetDOWidth(oGlass, window, DOStartX, DOWidth, JoineryI)


                    GL = 0
                    For Each RGB In EqualGapsGBs
                        ' Only bars below the top of the window are collected. ReDim Preserve
                        ' grows HorBars by one slot per kept bar, and GL restarts at 0 for each
                        ' step.
                        If RGB.DrawStartY < window.StartY + window.Height Then
                            ReDim Preserve HorBars(GL)
                            HorBars(GL) = RGB.DrawStartY
                            GL = GL + 1
                        End If
                    Next RGB
                    If Not IsNothing(HorBars) Then
                        ' Sorting makes PrevY climb, so MaxY ends as the highest bar and GapStep
                        ' as the distance between the last two bars, or from DOStartY when there
                        ' is one bar: DOStartY 0 with bars at 10 and 20 gives GapStep 10 and MaxY
                        ' 20.
                        Array.Sort(HorBars)
                        NumValue = DOStartY
                        PrevY = NumValue
                        For n = 0 To UBound(HorBars)
                            ' The Select Case always takes the SparClip branch because the bar is
                            ' created with that type.
                            RGB = New GrilleBar(GrilleBarTypes.SparClip)
                            RGB.DrawStartY = CSng(HorBars(n))
                            Select Case RGB.GrilleBarType
                                Case GrilleBarTypes.SparClip
                                    If RGB.DrawStartY > MaxY Then
                                        MaxY = RGB.DrawStartY
                                    End If
                                    If RGB.DrawStartY < MinY Then
                                        MinY = RGB.DrawStartY
                                    End If
                                    GapStep = RGB.DrawStartY - PrevY
                                    PrevY = RGB.DrawStartY
                            End Select
                        Next n


                        If MaxY > 0 Then
                            ' TotalGapH is the space above the highest bar less half a bar, and
                            ' rounding TotalGapH / GapStep up counts the spacings that fit. A
                            ' result under 1, for example when the highest bar is already near the
                            ' top, turns fnd off so no top edge is matched.
                            TotalGapH = DOStartY + DOHeight - (MaxY + Grilleapp.BarThickness / 2)
                            NumberOfGaps = ZALDETIA.CommonLibrary.GeneralMath.Round(TotalGapH / GapStep, 0, ZALDETIA.CommonLibrary.GeneralMath.RoundDirection.Up)
                            TestGrille = NumberOfGaps

                            If TestGrille < 1 Then
                                fnd = False
                            End If

                            If fnd Then
                                ' JoineryI is assigned to tmpJoineryI and its light-speed offsets
                                ' are set from tempwin.Grilleapp's head and side values before
                                ' each glass of this window is measured.
                                For Each topGlass As Glass In tempwin.glass
                                    tmpJoineryI = JoineryI
                                    With tmpJoineryI
                                        .LightSpeedHeightOffset = tempwin.Grilleapp.LightSpeedOffsetHead
                                        .LightSpeed_HeadOffset = tempwin.Grilleapp.LightSpeedOffsetHead
                                        .LightSpeed_SillOffset = tempwin.Grilleapp.LightSpeedOffsetHead
                                        .LightSpeedWidthOffset = tempwin.Grilleapp.LightSpeedOffsetSide
                                    End With
                                    GetDOHeight(topGlass, tempwin, GLDOStartY, GLDOHeight, tmpJoineryI)
                                    ' An edge is kept if it is below the top of oGlass's DO by
                                    ' more than one bar plus MinDLODistance and higher than any
                                    ' edge kept so far. With top 100, thickness 1 and
                                    ' MinDLODistance 3, only edges below 96 qualify.
                                    If GLDOStartY + GLDOHeight < DOStartY + DOHeight Then
                                        If GLDOStartY + GLDOHeight > SGGB.DrawStartY AndAlso GLDOStartY + GLDOHeight < DOStartY + DOHeight - (Grilleapp.BarThickness + JoineryI.MinDLODistance) Then
                                            SGGB.DrawStartY = GLDOStartY + GLDOHeight
                                        End If
                                    End If

                                Next
                            End If
                        End If
                    End If
                End If

                ' Leaves the step loop once the glass scan above ended at oGlass, so later steps
                ' are not searched.
                If tempGlass Is oGlass Then Exit For

            Next 'tempWin

        End If


        ' After the scan, MatchTopEdgeDLO places a bar at the matched top edge plus MatchDLOOffset
        ' and, when that bar is new, fills the space above the highest bar with evenly spaced
        ' bars.
        If Me.JoineryI.MatchTopEdgeDLO Then

            If Not IsNothing(SGGB) Then
                ' Zero means no top edge qualified, so nothing is matched and AdjustPositions
                ' stays False.
                If SGGB.DrawStartY > 0 Then
                    PrevGB = New GrilleBar

                    PrevGB.DrawStartY = SGGB.DrawStartY + JoineryI.MatchDLOOffset
                    PrevGB.DrawEndY = SGGB.DrawStartY + JoineryI.MatchDLOOffset

                    foundBar = False
                    For Each tGB As GrilleBar In EqualGapsGBs
                        ' Here duplicates are found by equality after rounding to two decimals
                        ' rather than by the thickness tolerance: 10.001 and 10.004 match, but
                        ' 10.00 and 10.01 do not.
                        If Math.Round(tGB.DrawStartY, 2) = Math.Round(PrevGB.DrawStartY, 2) Then
                            foundBar = True
                            Exit For
                        End If
                    Next tGB

                    If Not foundBar Then
                        ' AdjustPositions is set only when the matched bar is appended, which
                        ' makes that bar the last item in EqualGapsGBs; the series below steps on
                        ' from that item.
                        AdjustPositions = True
                        EqualGapsGBs.Add(PrevGB)
                    End If

                End If
            End If

            ' HorBars is rebuilt from the list that now holds the matched bar, and MaxY and
            ' GapStep are measured again in the same way as inside the step loop.
            GL = 0
            For Each RGB In EqualGapsGBs
                If RGB.DrawStartY < window.StartY + window.Height Then
                    ReDim Preserve HorBars(GL)
                    HorBars(GL) = RGB.DrawStartY
                    GL = GL + 1
                End If
            Next RGB
            If Not IsNothing(HorBars) Then
                Call Array.Sort(HorBars)
                Call GetDOWidth(oGlass, window, DOStartX, DOWidth, JoineryI)
                Call GetDOHeight(oGlass, window, DOStartY, DOHeight, JoineryI)
                NumValue = DOStartY
                PrevY = NumValue
                For n = 0 To UBound(HorBars)
                    RGB = New GrilleBar(GrilleBarTypes.SparClip)
                    RGB.DrawStartY = CSng(HorBars(n))
                    Select Case RGB.GrilleBarType
                        Case GrilleBarTypes.SparClip
                            If RGB.DrawStartY > MaxY Then
                                MaxY = RGB.DrawStartY '' this finds which horizontal is the highest value.
                            End If
                            If RGB.DrawStartY < MinY Then
                                MinY = RGB.DrawStartY
                            End If
                            GapStep = RGB.DrawStartY - PrevY
                            PrevY = RGB.DrawStartY
                    End Select
                Next n

                ' A positive spacing and a bar above zero are both required; otherwise no series
                ' is added and the list goes straight to customization.
                If GapStep > 0 And MaxY > 0 Then
                    ' Equal_CenterLines split: with the DO top at 100, MaxY 70 and GapStep 12,
                    ' TotalGapH is 30, NumberOfGaps is the ceiling of 2.5, which is 3, and
                    ' AdjustedGapH is 10.
                    TotalGapH = DOStartY + DOHeight - MaxY
                    NumberOfGaps = ZALDETIA.CommonLibrary.GeneralMath.Round(TotalGapH / GapStep, 0, ZALDETIA.CommonLibrary.GeneralMath.RoundDirection.Up)
                    AdjustedGapH = (TotalGapH / NumberOfGaps)

                    Select Case Me.JoineryI.DivisionType
                        Case DivisionType.Equal_Daylights
                            ' Equal_Daylights first removes half a bar at the top and the N - 1
                            ' bars between gaps, so with thickness 1 the same case gives (29.5 -
                            ' 2) / 3, about 9.17, of clear space per gap.
                            TotalGapH = TotalGapH - Grilleapp.BarThickness / 2
                            Select Case oGlass.GlassShape
                                Case WindowTypes.LeftTrapezoid, WindowTypes.RightTrapezoid
                            End Select
                            AdjustedGapH = (TotalGapH - (NumberOfGaps - 1) * Grilleapp.BarThickness) / NumberOfGaps                                 'Set Step
                    End Select

                    ' N gaps between the highest bar and the DO top need N - 1 bars between them,
                    ' so that many new positions are tried.
                    GI = CInt(NumberOfGaps - 1)
                    If AdjustPositions Then
                        For n = 1 To GI
                            PrevGB = New GrilleBar
                            Select Case Me.JoineryI.DivisionType
                                Case DivisionType.Equal_CenterLines
                                    ' Each new bar is stepped from the list's last item, which is
                                    ' the bar added just before it. Centre lines add AdjustedGapH,
                                    ' and daylights add AdjustedGapH plus one thickness, so the
                                    ' first example places bars 10 and 20 above the matched bar.
                                    PrevGB.DrawStartY = EqualGapsGBs.Item(EqualGapsGBs.Count - 1).DrawStartY + AdjustedGapH
                                Case DivisionType.Equal_Daylights
                                    PrevGB.DrawStartY = EqualGapsGBs.Item(EqualGapsGBs.Count - 1).DrawStartY + AdjustedGapH + Grilleapp.BarThickness
                            End Select
                            PrevGB.DrawEndY = PrevGB.DrawStartY

                            foundBar = False
                            For Each tGB As GrilleBar In EqualGapsGBs
                                If Math.Round(tGB.DrawStartY, 2) = Math.Round(PrevGB.DrawStartY, 2) Then
                                    foundBar = True
                                    Exit For
                                End If
                            Next tGB

                            If Not foundBar Then
                                EqualGapsGBs.Add(PrevGB)
                            End If

                        Next n
                    End If


                End If
            End If
        End If

        ' The combined list goes through GetCustomPreviousBars, which keeps it unless
        ' customization returns a non-empty list.
        EqualGapsGBs = GetCustomPreviousBars(oGlass, EqualGapsGBs, JoineryI)

        GetPreviousHorizontalGrilleBars = EqualGapsGBs

    End Function
    ''' <summary>
    ''' Vertical counterpart of the horizontal collector. It gathers X positions of vertical bars
    ''' from glass before oGlass in earlier steps, SightBar positions at the centre of gaps between
    ''' side-by-side panes, and SightBar positions midway between neighbouring windows, each
    ''' strictly inside oGlass's DO width. The list may then be shifted by
    ''' GetAdjustedAlignmentPreviousBars before final customization.
    ''' </summary>
    Private Function GetPreviousVerticalGrilleBars(ByVal oGlass As Glass) As GrilleBarList
        Dim pgid0 As Integer
        Dim vartemp As Boolean, gapDistanceFound As Boolean
        Dim PrevGLLower As Glass, PrevGLHigher As Glass, GL As Glass
        Dim barThickness As Single
        Dim wpLeft As Boolean
        Dim PrevGB As GrilleBar
        Dim EqualGapsGBs As New GrilleBarList
        Dim tempwin As AWindow
        Dim SGGB As GrilleBar
        Dim PrevEqGaps As New GrilleBarList
        Dim lookpoint1 As Single
        Dim i As Integer
        If Not IsNothing(grilleEngine) Then
            barThickness = Grilleapp.BarThickness

            If Not IsNothing(grilleEngine.WindowSets) Then
                If grilleEngine.WindowSets(0).CustomMulling Then
                    wpLeft = True
                Else
                    wpLeft = False
                End If
            End If
            Dim lookPoint2 As Single
            For Each GS As [Step] In grilleEngine.Steps
                tempwin = GS.window
                If Not IsNothing(tempwin.Grillepattern) Then

                    Dim pnLeft As Single
                    Dim pnRight As Single
                    ' As in the horizontal case, only glass before oGlass in each window is
                    ' scanned, and reaching oGlass ends this loop with GL set to it.
                    For Each GL In tempwin.glass
                        If GL Is oGlass Then Exit For
                        pnLeft = tempwin.StartX
                        pnRight = pnLeft + tempwin.Width

                        For Each PrevGB In tempwin.Grillepattern.GrilleBars
                            If PrevGB.GrilleBarType <> GrilleBarTypes.Muntin Then
                                Dim rslt As Boolean = True
                                ' A bar is assigned to GL only when both its X midpoint and its Y
                                ' midpoint fall strictly inside GL's DO.
                                lookpoint1 = PrevGB.DrawStartX + (PrevGB.DrawEndX - PrevGB.DrawStartX) / 2
                                If Not (lookpoint1 > GL.DOStartX And lookpoint1 < GL.DOStartX + GL.DOWidth) Then
                                    rslt = False
                                Else
                                    lookpoint1 = PrevGB.DrawStartY + (PrevGB.DrawEndY - PrevGB.DrawStartY) / 2
                                    If Not (lookpoint1 > GL.DOStartY And lookpoint1 < GL.DOStartY + GL.DOHeight) Then
                                        rslt = False
                                    End If
                                End If

                                If rslt Then
                                    ' Vertical test: start and end X within three quarters of a
                                    ' thickness. The bar's X must then lie strictly inside
                                    ' oGlass's DO width, and a bar within the same tolerance of a
                                    ' kept one is treated as a duplicate.
                                    If PrevGB.DrawStartX + barThickness * 3 / 4 > PrevGB.DrawEndX And _
PrevGB.DrawStartX - barThickness * 3 / 4 < PrevGB.DrawEndX Then
                                        If oGlass.DOStartX < PrevGB.DrawStartX And oGlass.DOStartX + oGlass.DOWidth > PrevGB.DrawStartX Then
                                            vartemp = False
                                            For Each tGB As GrilleBar In PrevEqGaps
                                                If tGB.DrawStartX + barThickness * 3 / 4 > PrevGB.DrawStartX And _
                    tGB.DrawStartX - barThickness * 3 / 4 < PrevGB.DrawStartX Then
                                                    vartemp = True
                                                    Exit For
                                                End If
                                            Next tGB
                                            If Not vartemp Then
                                                PrevEqGaps.Add(PrevGB)
                                            End If
                                        End If
                                    End If
                                End If


                            End If
                        Next PrevGB
                    Next GL
                End If
                ' Stops at the window containing oGlass, so the pane-gap pass below does not run
                ' for that window.
                If GL Is oGlass Then Exit For

                ' Pane gaps are considered only once at least one previous vertical bar exists.
                ' PrevEqGaps accumulates across steps, so a bar from any earlier window also
                ' satisfies this test.
                If Not PrevEqGaps.Count <= 0 Then
                    If tempwin.glass.Count > 1 Then
                        For pgid0 = 0 To tempwin.glass.Count - 1
                            For i = pgid0 + 1 To tempwin.glass.Count - 1
                                gapDistanceFound = False
                                ' Orders the pair left to right. Panes whose X ranges touch or
                                ' overlap set gapDistanceFound, which here means the pair is
                                ' skipped.
                                If tempwin.glass.Item(pgid0).DOStartX + tempwin.glass.Item(pgid0).DOWidth < tempwin.glass.Item(i).DOStartX Then

                                    PrevGLLower = tempwin.glass.Item(pgid0)
                                    PrevGLHigher = tempwin.glass.Item(i)
                                ElseIf tempwin.glass.Item(i).DOStartX + tempwin.glass.Item(i).DOWidth < tempwin.glass.Item(pgid0).DOStartX Then
                                    PrevGLLower = tempwin.glass.Item(i)
                                    PrevGLHigher = tempwin.glass.Item(pgid0)
                                Else
                                    gapDistanceFound = True
                                End If
                                If Not gapDistanceFound Then
                                    ' The pair is also skipped when one of this pattern's own
                                    ' glass lies wholly between the two panes in X.
                                    For pos = 0 To glass.Count - 1
                                        If PrevGLLower.DOStartX + PrevGLLower.DOWidth < glass.Item(pos).DOStartX And _
    glass.Item(pos).DOStartX + glass.Item(pos).DOWidth < PrevGLHigher.DOStartX Then
                                            gapDistanceFound = True
                                        End If
                                    Next pos
                                End If
                                If Not gapDistanceFound Then
                                    ' Centre of the horizontal gap: a left pane ending at 30 and a
                                    ' right pane starting at 34 give lookPoint2 = 32.
                                    lookPoint2 = PrevGLLower.DOStartX + PrevGLLower.DOWidth + (PrevGLHigher.DOStartX - (PrevGLLower.DOStartX + PrevGLLower.DOWidth)) / 2

                                    ' A centre that falls inside any pane of the window is
                                    ' dropped; the pane's start counts as inside and its end does
                                    ' not.
                                    For Each tGL As Glass In tempwin.glass
                                        If lookPoint2 >= tGL.DOStartX And lookPoint2 < tGL.DOStartX + tGL.DOWidth Then
                                            gapDistanceFound = True
                                        End If
                                    Next tGL
                                    If Not gapDistanceFound Then
                                        If lookPoint2 > oGlass.DOStartX And lookPoint2 < oGlass.DOStartX + oGlass.DOWidth Then
                                            vartemp = False
                                            For Each tGB As GrilleBar In PrevEqGaps
                                                If tGB.DrawStartX + barThickness * 3 / 4 > lookPoint2 And tGB.DrawStartX - barThickness * 3 / 4 < lookPoint2 Then
                                                    vartemp = True
                                                    Exit For
                                                End If
                                            Next tGB
                                            If Not vartemp Then
                                                PrevGB = New GrilleBar
                                                PrevGB.DrawStartX = lookPoint2
                                                PrevGB.DrawEndX = lookPoint2
                                                PrevGB.GrilleBarType = GrilleBarTypes.SightBar
                                                PrevEqGaps.Add(PrevGB)
                                            End If
                                        End If
                                    End If
                                End If
                            Next i
                        Next pgid0
                    End If
                End If
            Next GS
            'add the new grillebars found in preveqgaps to eqgapsGBs'
            For Each PrevGB In PrevEqGaps
                ' Pane-derived bars are copied into EqualGapsGBs before the window-gap pass, so
                ' that pass's duplicate test sees them.
                EqualGapsGBs.Add(PrevGB)
            Next PrevGB

            'set winset for each window in grilleengine.windows (adjacent one to right)'
            If EqualGapsGBs.Count > 0 Then
                ' i indexes the window after tempWin, so each consecutive pair in
                ' grilleEngine.Windows is checked, and the i <= Count - 1 guard skips the last
                ' window, which has no successor.
                i = 1
                Dim nextWin As AWindow
                Dim lookpoint As Single

                For Each tempWin In grilleEngine.Windows
                    If i <= grilleEngine.Windows.Count - 1 Then
                        nextWin = grilleEngine.Windows(i)
                        ' Windows in adjacent grid columns, judged by the first grid position of
                        ' each, get a SightBar position midway across the gap between them:
                        ' tempWin at 0 with width 36 and nextWin at 38 give 37.
                        If tempWin.GridPositions.Item(0).Column + 1 = nextWin.GridPositions.Item(0).Column Then
                            lookpoint = tempWin.StartX + tempWin.Width + (nextWin.StartX - tempWin.StartX - tempWin.Width) / 2
                            If oGlass.DOStartX < lookpoint And oGlass.DOStartX + oGlass.DOWidth > lookpoint Then
                                vartemp = False
                                For Each tGB As GrilleBar In EqualGapsGBs
                                    If tGB.DrawStartX + barThickness * 3 / 4 > lookpoint And tGB.DrawStartX - barThickness * 3 / 4 < lookpoint Then
                                        vartemp = True
                                        Exit For
                                    End If
                                Next tGB
                                If Not vartemp Then
                                    SGGB = New GrilleBar
                                    SGGB.DrawStartX = lookpoint
                                    SGGB.DrawEndX = lookpoint
                                    SGGB.GrilleBarType = GrilleBarTypes.SightBar
                                    EqualGapsGBs.Add(SGGB)
                                End If
                            End If
                        End If
                        ' The same midpoint is also tried whenever nextWin starts at or past
                        ' tempWin's right edge. If the column test already added it, the tolerance
                        ' check keeps it from being added twice, and touching windows give a point
                        ' exactly on the shared edge.
                        If nextWin.StartX >= tempWin.StartX + tempWin.Width Then
                            lookpoint = tempWin.StartX + tempWin.Width + (nextWin.StartX - tempWin.StartX - tempWin.Width) / 2
                            If oGlass.DOStartX < lookpoint And oGlass.DOStartX + oGlass.DOWidth > lookpoint Then
                                vartemp = False
                                For Each tGB As GrilleBar In EqualGapsGBs
                                    If tGB.DrawStartX + barThickness * 3 / 4 > lookpoint And tGB.DrawStartX - barThickness * 3 / 4 < lookpoint Then
                                        vartemp = True
                                        Exit For
                                    End If
                                Next tGB
                                If Not vartemp Then
                                    SGGB = New GrilleBar
                                    SGGB.DrawStartX = lookpoint
                                    SGGB.DrawEndX = lookpoint
                                    SGGB.GrilleBarType = GrilleBarTypes.SightBar
                                    EqualGapsGBs.Add(SGGB)
                                End If
                            End If
                        End If
                        i = i + 1
                    End If
                Next tempWin
            End If
            'Custom Slider, Increments Previous Grille Bar Positions
            If Me.JoineryI.VerticalAlignment = VerticalAlignmentOptions.Adjusted_Alignment_For_Non_Symmetrical_Alignment Then
                ' The adjusted result replaces the collected list before customization.
                EqualGapsGBs = GetAdjustedAlignmentPreviousBars(oGlass, EqualGapsGBs, JoineryI)
            End If
        End If
        ' This also runs without grilleEngine; the list is then empty and is returned unchanged.
        EqualGapsGBs = GetCustomPreviousBars(oGlass, EqualGapsGBs, JoineryI)

        GetPreviousVerticalGrilleBars = EqualGapsGBs

    End Function
    ''' <summary>
    ''' Returns False for an empty list, because Iscompatible becomes True only when there is a bar
    ''' to check. The list's orientation is taken from its first item alone: SparClip means Y
    ''' positions are compared, and any other type means X positions are compared.
    ''' </summary>
    Private Function ValidatePreviousGrilleBars(ByVal oGlass As Glass, ByVal oGBs As GrilleBarList) As Boolean
        '****************************************************************************************
        'Procedure   : ValidatePreviousGrilleBar
        'DateCreated : 5/28/03
        'Description : Foe DOHeight>DOWidth Range of previous daylight opening are compared to
        '              the DO of all the glass in Grilleapp to make sure the previous DO is greater
        '              than or equal to all the Max DOHeights in Grille app.  For DOWidth>DOHeigt
        '              the Grille app previous DOWidth are compared to all the other Grilleapp
        '              previous DOWidths to validate that they are equal.
        '****************************************************************************************
        'Check for AC within previous DO.
        Dim CurDOStartY, CurDOWidth, CurDOHeight, CurDOStartX As Single
        Dim Iscompatible As Boolean
        Dim PrevGB As GrilleBar
        Dim barThickness As Single
        Dim SPB As GrilleBar
        Dim minAllowedDistance As Single
        Dim temp As Single

        If oGBs.Count > 0 Then
            Select Case Me.JoineryI.BringThroughValidation
                Case BringThroughValidationOptions.CheckNoMinDistance

                Case Else
                    ' With CheckNoMinDistance the limit stays 0, so the pair test can never fail,
                    ' and the edge test fails only for a bar within half a thickness of an edge or
                    ' beyond it.
                    minAllowedDistance = Me.JoineryI.MinDLODistance

            End Select
            barThickness = Grilleapp.BarThickness
            Iscompatible = True
            If oGBs.Item(0).GrilleBarType = GrilleBarTypes.SparClip Then
                Call GetDOHeight(oGlass, window, CurDOStartY, CurDOHeight, JoineryI)
                For Each PrevGB In oGBs
                    temp = PrevGB.DrawStartY
                    ' For fixed windows only, each bar must also leave minAllowedDistance between
                    ' its face and both DO edges: DOStartY 0, height 40, thickness 1 and a limit
                    ' of 3 reject a bar at 3, since 3 - 0 - 0.5 = 2.5.
                    If window.WindowType = WindowTypes.FixedWindow AndAlso _
                      (temp - CurDOStartY - barThickness * 1 / 2 < minAllowedDistance Or _
                      CurDOStartY + CurDOHeight - temp - barThickness * 1 / 2 < minAllowedDistance) Then
                        Iscompatible = False
                    End If
                    ' Every pair is checked from both sides, and the first pair closer than the
                    ' limit ends both loops with False.
                    For Each SPB In oGBs
                        If Not SPB Is PrevGB Then
                            If Math.Abs(temp - SPB.DrawStartY) < minAllowedDistance Then
                                Iscompatible = False
                                Exit For
                            End If
                        End If
                    Next  'SPB
                    If Not Iscompatible Then Exit For
                Next  'PrevGB
            Else

                'Check for AC within previous DO.
                Call GetDOWidth(oGlass, window, CurDOStartX, CurDOWidth, JoineryI)
                ' In this branch X positions are only compared with each other; no distance to the
                ' DO edges is checked.
                For Each PrevGB In oGBs
                    temp = PrevGB.DrawStartX
                    For Each SPB In oGBs
                        If Not SPB Is PrevGB Then
                            If Math.Abs(temp - SPB.DrawStartX) < minAllowedDistance Then
                                Iscompatible = False

                                Exit For
                            End If
                        End If
                    Next  'SPB
                    If Not Iscompatible Then Exit For
                Next  'PrevGB

            End If
        End If
        ValidatePreviousGrilleBars = Iscompatible
    End Function
    ''' <summary>
    ''' Each non-null entry of SelectedConnectionPoints whose X lies strictly inside oGlass's DO
    ''' width becomes a vertical SightBar position. Points on or outside the edges are skipped, and
    ''' the list is empty when none qualify.
    ''' </summary>
    Private Function GetPreviousPoints(ByVal oGlass As Glass) As GrilleBarList
        Dim tempGB As GrilleBar
        Dim EqualGapsGBs As New GrilleBarList


        For Each pt As Point In SelectedConnectionPoints
            If Not pt Is Nothing Then
                If pt.X > oGlass.DOStartX And pt.X < oGlass.DOStartX + oGlass.DOWidth Then
                    tempGB = New GrilleBar
                    tempGB.DrawStartX = pt.X
                    tempGB.DrawEndX = pt.X
                    tempGB.GrilleBarType = GrilleBarTypes.SightBar
                    EqualGapsGBs.Add(tempGB)
                End If
            End If
        Next pt

        GetPreviousPoints = EqualGapsGBs
    End Function
    ''' <summary>
    ''' Gives CustomizePreviousBars a new list holding the same bars, so the caller's list object is
    ''' not the one passed on. The customized list is used only when it is non-empty; otherwise, and
    ''' whenever PrevGBList is empty, PrevGBList itself is returned.
    ''' </summary>
    Private Function GetCustomPreviousBars(ByVal oglass As Glass, ByVal PrevGBList As GrilleBarList, ByRef JoineryI As GP25.JoineryInfo) As GrilleBarList
        Dim ResultGBs As New GrilleBarList
        Dim CustomGBs As GrilleBarList
        Dim PassGBs As GrilleBarList

        CustomGBs = New GrilleBarList
        PassGBs = New GrilleBarList
        If PrevGBList.Count > 0 Then
            PassGBs.AddRange(PrevGBList)
            CustomGBs = CType(CustomizePreviousBars(oglass, CType(window, Window), PassGBs, JoineryI), GrilleBarList)
            If Not IsNothing(CustomGBs) AndAlso CustomGBs.Count > 0 Then
                ResultGBs = CustomGBs
            End If
        End If

        ' ResultGBs starts as an empty list, so this fallback covers both an empty input and a
        ' customization that returned Nothing or an empty list.
        If IsNothing(ResultGBs) Or (Not IsNothing(ResultGBs) AndAlso ResultGBs.Count = 0) Then
            ResultGBs = PrevGBList
        End If

        GetCustomPreviousBars = ResultGBs
    End Function
#End Region
#End Region

End Class
