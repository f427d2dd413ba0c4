' Decides whether a glass pane's grille can carry on the bars of panes handled before it, and sets
' the pane's grille questions to match. SetBringThroughVisibility calls
' GetPreviousHorizontalGrilleBars and the vertical and custom-point collectors to get those
' earlier bars. It uses the bar counts to show, hide, answer and lock the "Bring ... Through"
' questions and the count, ladder and specify questions that depend on them.
' GetPreviousHorizontalGrilleBars walks grilleEngine's steps in order, stopping at oGlass. It
' returns real horizontal bars plus made-up check-rail bars placed in the gaps between stacked
' panes. Both methods read the shared glass list, JoineryI and Grilleapp.
Imports System.Math
Imports ZALDETIA.CommonLibrary

Partial Public Class GP5
    Inherits clsGrillePattern

#Region " Routines "
    ''' <summary>
    ''' Sets up the bring-through questions of oGlass. When AllDosSame is set and this pane does not
    ''' start where glass(0) starts, the pane copies glass(0)'s bring-through answers and hides
    ''' those questions. Any pane whose division type contains neither "Custom" nor "Typical" gets
    ''' both questions hidden and set to "No".
    ''' </summary>
    Private Sub SetBringThroughVisibility(ByVal oGlass As Glass, ByVal AllDosSame As Boolean)
        Dim Index As Integer

        Dim DifferentOverrideLocations As Boolean = False

        If AllDosSame Then
            If oGlass.StartX <> glass(0).StartX Or oGlass.StartY <> glass(0).StartY Then
                DifferentOverrideLocations = True
            End If
        End If

        Dim q As Question

        'Only visible at typical/custom
        If InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Custom") > 0 _
        Or InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Typical") > 0 Then
            Dim PrevGrilleBarsH As GrilleBarList = GetPreviousHorizontalGrilleBars(oGlass)
            Dim ValidConfiguration As Boolean = ValidatePreviousGrilleBars(oGlass, PrevGrilleBarsH)

            ' Number of earlier horizontal bars that reach this pane; it later gives the Number
            ' High answer.
            Dim ChildLoc As Integer = PrevGrilleBarsH.Count
            'Horizontal

            Dim q2 As Question = oGlass.Questions("Bring Horizontal Bars Through")
            ' The question is unlocked at this point, so the Locked test a few lines below is
            ' always false and only Visible decides the reset.
            q2.Locked = False
            If DifferentOverrideLocations = False Then
                ' Horizontal bars default to "No" each time the question first appears. With no
                ' earlier bars there is nothing to bring through, so the question is hidden and
                ' set to "No".
                If PrevGrilleBarsH.Count > 0 Then
                    If Not q2.Visible Or q2.Locked = True Then q2.CurrentAnswer = q2.Answers("No")
                    q2.Visible = True
                Else
                    q2.Visible = False
                    q2.CurrentAnswer = q2.Answers("No")
                End If
            Else
                q2.CurrentAnswer = q2.Answers(glass(0).Questions("Bring Horizontal Bars Through").CurrentAnswer.BackendName)
                q2.Visible = False
            End If

            ' If "Yes" was hidden the last time round and the answer fell back to "No", the answer
            ' is moved back to "Yes" before "Yes" is shown again.
            If q2.Answers("Yes").Visible = False And q2.CurrentStringValue = "No" Then
                q2.CurrentAnswer = q2.Answers("Yes")
            End If
            q2.Answers("Yes").Visible = True

            ' Upper-sash prairie ladders never bring horizontal bars through, whatever the earlier
            ' bar count.
            Select Case JoineryI.LadderType
                Case GP5.LadderType.UpperSashPrairie
                    q2.Visible = False
                    q2.CurrentAnswer = q2.Answers("No")
            End Select

            ' Bringing bars through fixes the bar layout, so spacing, count and specify questions
            ' are locked to stop the user from changing them.
            If q2.CurrentStringValue = "Yes" Then
                'lock values
                q = oGlass.Questions("Grille Bar Spacing")
                If Not IsNothing(q) Then q.Locked = True

                q = oGlass.Questions("Checkrail Spacing")
                If Not IsNothing(q) Then q.Locked = True

                'Number High
                q = oGlass.Questions("Number High")
                ' Frank and upper-sash prairie ladders leave Number High as it is but still lock
                ' it. In the other cases the answer is counted in openings or in bars. Example:
                ' with 2 earlier bars, a daylight-opening reference gives "3", since two bars
                ' split the opening into three, and any other reference gives "2".
                Select Case JoineryI.LadderType
                    Case GP5.LadderType.Frank
                    Case GP5.LadderType.UpperSashPrairie
                    Case Else

                        Select Case JoineryI.NumberHighReference
                            Case WideHighReference.Daylight_Opening
                                q.CurrentAnswer = q.Answers(CStr(ChildLoc + 1))
                            Case Else
                                q.CurrentAnswer = q.Answers(CStr(ChildLoc))
                        End Select

                End Select
                q.Locked = True

                'Typical
                'This makes the bar count count typical or ladder
                Dim cntTopOnly As Integer = 0
                Dim cntBottomOnly As Integer = 0
                Dim y As Single
                ' Half the daylight-opening height is the point that splits bars into the two
                ' ladder counts.
                y = oGlass.DOHeight / 2

                ' Each bar is sorted by which half of the pane it falls in and by the "Horizontal
                ' Bars" answer. With "Top & Bottom", bars in the first half count as bottom and
                ' bars in the second half count as top. With "Top", every bar counts as top. With
                ' "Bottom", every bar counts as bottom.
                For Each gb As GrilleBar In PrevGrilleBarsH
                    If gb.DrawStartY - oGlass.DOStartY < y Then
                        If InStr(oGlass.Questions("Horizontal Bars").CurrentStringValue, "Bottom") > 0 Then
                            cntBottomOnly += 1
                        Else
                            cntTopOnly += 1
                        End If
                    Else
                        If InStr(oGlass.Questions("Horizontal Bars").CurrentStringValue, "Top") > 0 Then
                            cntTopOnly += 1
                        Else
                            cntBottomOnly += 1
                        End If
                    End If
                Next

                ' A prairie ladder has at most one bar per side. With a single earlier bar, only
                ' one side can hold it, so "Top & Bottom" is hidden.
                If JoineryI.LadderType = LadderType.Ladder And JoineryI.DivisionType = DivisionType.Prairie Then
                    If cntBottomOnly > 0 Then cntBottomOnly = 1
                    If cntTopOnly > 0 Then cntTopOnly = 1
                    If ChildLoc = 1 Then
                        q = oGlass.Questions("Horizontal Bars")
                        If Not IsNothing(q) Then
                            Dim answToHide As Answer = q.Answers("Top & Bottom")
                            If Not IsNothing(answToHide) Then answToHide.Visible = False
                        End If
                    End If
                End If

                ' A visible Ladder Count replaces both counted values.
                If oGlass.Questions("Ladder Count").Visible Then
                    cntBottomOnly = oGlass.Questions("Ladder Count").CurrentFloatValue
                    cntTopOnly = oGlass.Questions("Ladder Count").CurrentFloatValue
                End If

                ' The Try blocks ignore any failure when setting these answers, for example when
                ' no answer matches the count, and leave the question unchanged.
                Try
                    q = oGlass.Questions("Ladder Count Head")
                    If Not IsNothing(q) AndAlso q.Visible Then
                        q.CurrentAnswer = q.Answers(CStr(cntTopOnly))
                        q.Locked = True
                    End If
                Catch
                End Try


                Try
                    q = oGlass.Questions("Ladder Count Sill")
                    If Not IsNothing(q) AndAlso q.Visible Then
                        q.CurrentAnswer = q.Answers(CStr(cntBottomOnly))
                        q.Locked = True
                    End If
                Catch
                End Try

                ' Empress switches to "Top & Bottom" only when both sides have bars, then locks
                ' the choice.
                If JoineryI.LadderType = GP5.LadderType.Empress Then
                    If cntTopOnly > 0 And cntBottomOnly > 0 Then
                        oGlass.Questions("Horizontal Bars").CurrentAnswer = oGlass.Questions("Horizontal Bars").Answers("Top & Bottom")
                    End If
                    q = oGlass.Questions("Horizontal Bars")
                    If Not IsNothing(q) Then q.Locked = True
                End If

                'Horizontal Specify Questions
                For Index = 1 To CType(q.Answers, ZALDETIAArrayList3).Count
                    ' The loop's upper bound is the answer count of whichever question q last
                    ' held. That is "Horizontal Bars" for Empress and "Ladder Count Sill"
                    ' otherwise.
                    If Not oGlass.Questions("Horizontal Specify " & CType(Index, String)) Is Nothing Then
                        oGlass.Questions("Horizontal Specify " & CType(Index, String)).Locked = True
                    End If
                Next

                ' For ladder types other than Empress, ladder counts above the number of earlier
                ' bars are hidden. The chosen count is then copied into the hidden sill and head
                ' counts.
                Select Case JoineryI.LadderType
                    Case GP5.LadderType.Empress
                    Case Else
                        q = oGlass.Questions("ladder Count")
                        If Not IsNothing(q) Then
                            'Cannot be larger than the number of horizontal bars
                            For Each ans As Answer In CType(q.Answers, ZALDETIAArrayList3)
                                If ans.FloatValue > PrevGrilleBarsH.Count Then ans.Visible = False
                            Next
                            ' Runs after the answers are hidden so it checks the current Ladder
                            ' Count answer against the reduced set of choices.
                            ValidateCurrentAnswer(oGlass, q)

                            Dim ladderCount As Single = q.CurrentFloatValue

                            q = oGlass.Questions("Ladder Count Sill")
                            If Not IsNothing(q) Then
                                If Not q.Visible Then
                                    q.CurrentAnswer = q.Answers(CStr(ladderCount))
                                End If
                            End If

                            q = oGlass.Questions("Ladder Count Head")
                            If Not IsNothing(q) Then
                                If Not q.Visible Then
                                    q.CurrentAnswer = q.Answers(CStr(ladderCount))
                                End If
                            End If

                        End If
                End Select
            End If

            'Vertical


            q2 = oGlass.Questions("Bring Vertical Bars Through")
            ' Vertical bars go through the same steps. Here the earlier bars come from the sight
            ' line, not the daylight opening.
            q2.Locked = False


            'Use daylight opening for prairie horizontal bars
            'but use sight line for prairie vertical bars
            Dim PrevGrilleBarsV As GrilleBarList = GetPreviousVerticalGrilleBars(oGlass, True)
            ValidConfiguration = ValidatePreviousGrilleBars(oGlass, PrevGrilleBarsV)

            ' If the Number Wide answer matching the earlier vertical bar count is hidden, this
            ' pane cannot take that many bars. In that case "Yes" is withdrawn below.
            If Not oGlass.Questions("Number Wide").Answers(CStr(PrevGrilleBarsV.Count)) Is Nothing Then
                If oGlass.Questions("Number Wide").Answers(CStr(PrevGrilleBarsV.Count)).Visible = False Then
                    ValidConfiguration = False
                End If
            End If

            If DifferentOverrideLocations = False Then


                ' Unlike the horizontal question, vertical bars default to "Yes" each time the
                ' question first appears.
                If PrevGrilleBarsV.Count > 0 Then
                    If Not q2.Visible Then
                        q2.CurrentAnswer = q2.Answers("Yes")
                    End If
                    q2.Visible = True
                Else
                    q2.Visible = False
                    q2.CurrentAnswer = q2.Answers("No")
                End If
            Else
                q2.CurrentAnswer = q2.Answers(glass(0).Questions("Bring Vertical Bars Through").CurrentAnswer.BackendName)
                q2.Visible = False
            End If

            ' An invalid layout hides "Yes". A valid one shows it and restores it if it was lost
            ' while hidden.
            If ValidConfiguration = True Then
                If q2.Answers("Yes").Visible = False And q2.CurrentStringValue = "No" Then
                    q2.CurrentAnswer = q2.Answers("Yes")
                End If
                q2.Answers("Yes").Visible = True

            Else
                q2.Answers("Yes").Visible = False
            End If


            ' "Custom Aligned" is offered only when the bars from GetPreviousPoints pass the same
            ' check.
            Dim CustomAlignedGrilleBarsV As GrilleBarList = GetPreviousPoints(oGlass)
            ValidConfiguration = ValidatePreviousGrilleBars(oGlass, CustomAlignedGrilleBarsV)
            If ValidConfiguration = True Then
                q2.Answers("Custom Aligned").Visible = True
            Else
                q2.Answers("Custom Aligned").Visible = False
            End If


            ' If the current answer has just been hidden, the first answer that is still visible
            ' is chosen instead, so the visible question never shows a hidden choice.
            If q2.Visible Then
                Dim bShowNo As Boolean
                Dim myAnswer As Answer
                For Each myAnswer In q2.Answers
                    If myAnswer.StringValue = q2.CurrentStringValue Then
                        If Not myAnswer.Visible Then
                            bShowNo = True
                        End If
                    End If
                Next
                If bShowNo = True Then
                    For Each myAnswer In q2.Answers
                        If myAnswer.Visible Then
                            q2.CurrentAnswer = myAnswer
                            Exit For
                        End If
                    Next
                End If
            End If


            ' "Custom Aligned" counts and places bars using the custom-point list in place of the
            ' sight-line bars.
            If q2.CurrentStringValue = "Yes" Or q2.CurrentStringValue = "Custom Aligned" Then
                If q2.CurrentStringValue = "Custom Aligned" Then
                    PrevGrilleBarsV = CustomAlignedGrilleBarsV
                End If
                'Lock the number wide to the previous vertical grille bars
                q = oGlass.Questions("Number Wide")
                ' Works like Number High. Example: 3 earlier bars give "4" with a daylight-opening
                ' reference and "3" otherwise.
                Select Case JoineryI.NumberWideReference
                    Case GP5.WideHighReference.Daylight_Opening
                        q.CurrentAnswer = q.Answers(CStr(PrevGrilleBarsV.Count + 1))
                    Case Else
                        q.CurrentAnswer = q.Answers(CStr(PrevGrilleBarsV.Count))
                End Select

                q.Locked = True

                'lower number wide
                If JoineryI.LadderType = GP5.LadderType.NewEngland And Not oGlass.Questions("Lower Number Wide") Is Nothing Then
                    ' Passing False collects vertical bars by the other reference, which gives the
                    ' New England lower section its own count. The lower question is left unlocked
                    ' when there are no such bars.
                    Dim prevVBars As GrilleBarList = GetPreviousVerticalGrilleBars(oGlass, False)
                    If Not IsNothing(prevVBars) Then
                        If prevVBars.Count > 0 Then
                            Select Case JoineryI.NumberWideReference
                                Case WideHighReference.Daylight_Opening
                                    oGlass.Questions("Lower Number Wide").CurrentAnswer = oGlass.Questions("Lower Number Wide").Answers(CStr(prevVBars.Count + 1))
                                Case Else
                                    oGlass.Questions("Lower Number Wide").CurrentAnswer = oGlass.Questions("Lower Number Wide").Answers(CStr(prevVBars.Count))
                            End Select

                            oGlass.Questions("Lower Number Wide").Locked = True
                        End If
                    End If
                End If

                'Unique functionality for Empress
                If JoineryI.LadderType = GP5.LadderType.Empress Then
                    Dim LeftCount, RightCount As Integer
                    Dim x As Single
                    LeftCount = 0 : RightCount = 0
                    ' The answer is set to "Left & Right" before counting, so bars in the first
                    ' half of the width count as left and bars in the second half count as right.
                    oGlass.Questions("Vertical Bars").CurrentAnswer = oGlass.Questions("Vertical Bars").Answers("Left & Right")
                    x = oGlass.DOWidth / 2
                    For Each gb As GrilleBar In PrevGrilleBarsV

                        If gb.DrawStartX - oGlass.DOStartX < x Then
                            If InStr(oGlass.Questions("Vertical Bars").CurrentStringValue, "Left") > 0 Then
                                LeftCount += 1
                            Else
                                RightCount += 1
                            End If
                        Else
                            If InStr(oGlass.Questions("Vertical Bars").CurrentStringValue, "Right") > 0 Then
                                RightCount += 1
                            Else
                                LeftCount += 1
                            End If
                        End If
                    Next

                    ' With a visible Ladder Count, each side is capped at that count, or set to
                    ' zero when it has fewer bars. Example: with a Ladder Count of 2, 3 left bars
                    ' become 2 and 1 right bar becomes 0.
                    If oGlass.Questions("Ladder Count").Visible Then
                        If LeftCount >= oGlass.Questions("Ladder Count").CurrentFloatValue Then LeftCount = oGlass.Questions("Ladder Count").CurrentFloatValue Else LeftCount = 0
                        If RightCount >= oGlass.Questions("Ladder Count").CurrentFloatValue Then RightCount = oGlass.Questions("Ladder Count").CurrentFloatValue Else RightCount = 0
                    End If


                    ' The Try blocks skip panes that lack these questions or an answer for the
                    ' count.
                    Try
                        q = oGlass.Questions("Ladder Count Left")
                        q.Locked = True
                        q.CurrentAnswer = q.Answers(CStr(LeftCount))
                    Catch

                    End Try
                    Try
                        q = oGlass.Questions("Ladder Count Right")
                        q.Locked = True
                        q.CurrentAnswer = q.Answers(CStr(RightCount))

                    Catch
                    End Try

                    q = oGlass.Questions("Vertical Bars")
                    q.Locked = True
                End If

                'Vertical Specify Questions
                For Index = 1 To CType(q.Answers, ZALDETIAArrayList3).Count
                    ' The upper bound comes from q's answers, which belong to "Vertical Bars" for
                    ' Empress and to "Number Wide" otherwise.
                    If Not oGlass.Questions("Vertical Specify " & CType(Index, String)) Is Nothing Then
                        oGlass.Questions("Vertical Specify " & CType(Index, String)).Locked = True
                    End If
                Next

                ' Lower specify questions are locked only when the lower count was locked above,
                ' which happens only for New England.
                If Not oGlass.Questions("Lower Number Wide") Is Nothing AndAlso oGlass.Questions("Lower Number Wide").Locked Then
                    For Index = 1 To CType(q.Answers, ZALDETIAArrayList3).Count
                        If Not oGlass.Questions("Lower Vertical Specify " & CType(Index, String)) Is Nothing Then
                            oGlass.Questions("Lower Vertical Specify " & CType(Index, String)).Locked = True
                        End If
                    Next
                End If

            End If

        Else

            ' Bring-through applies only to typical or custom divisions. Any other division type
            ' hides both questions and sets them to "No".
            q = oGlass.Questions("Bring Horizontal Bars Through")
            q.Visible = False
            q.CurrentAnswer = q.Answers("No")

            q = oGlass.Questions("Bring Vertical Bars Through")
            q.Visible = False
            q.CurrentAnswer = q.Answers("No")

        End If

    End Sub

    ''' <summary>
    ''' Returns one bar for each distinct horizontal line that crosses oGlass's daylight-opening
    ''' height. Lines come from grille bars on panes that come before oGlass, and from check rails
    ''' worked out from gaps between stacked panes. The list is finally passed through
    ''' GetCustomPreviousBars. With no grilleEngine, only that final call adds anything.
    ''' </summary>
    Private Function GetPreviousHorizontalGrilleBars(ByVal oGlass As Glass) As GrilleBarList
        'Iterate through all the grille bars for all windows that have a grille pattern
        'return a list of all grille bars intersecting on the horizontal bar specified by the input param oGlass

        Dim ReturnBarList As New GrilleBarList
        If Not grilleEngine Is Nothing Then
            ' Half the bar thickness is the tolerance both for calling a bar horizontal and for
            ' treating two bars as the same line. Example: with a thickness of 0.75, a bar from Y
            ' 20 to Y 20.2 is horizontal, and bars at 10.0 and 10.3 are the same line because 0.3
            ' < 0.375.
            Dim BarThickness As Single = Grilleapp.BarThickness
            Dim OnThisBar As Boolean
            Dim oStep As [Step]
            Dim oWindow As AWindow
            Dim tglass As Glass
            ' Steps are walked in engine order, so only panes before oGlass add real bars.
            ' Reaching oGlass ends the pane loop, and the test at the end of the step loop then
            ' ends the walk.
            For Each oStep In grilleEngine.Steps
                oWindow = oStep.Window
                If Not oWindow.Grillepattern Is Nothing Then
                    For Each tglass In oWindow.glass
                        If tglass Is oGlass Then Exit For
                        Dim gb As GrilleBar
                        For Each tgb As GrilleBar In CType(oWindow.Grillepattern.GrilleBars, GrilleBarList)
                            'Traditional Horizontal Bar
                            If tgb.DrawStartY + BarThickness / 2 > tgb.DrawEndY And tgb.DrawStartY - BarThickness / 2 < tgb.DrawEndY Then
                                'The Grillebar is horizontal if > barthicknessH away from another horizontal
                                Dim XLoc As Single = tgb.DrawStartX + (tgb.DrawEndX - tgb.DrawStartX) / 2
                                'Must intersect the specific glass
                                If XLoc > tglass.DOStartX And XLoc < tglass.DOStartX + tglass.DOWidth Then
                                    'Must intersect the specific glass
                                    If tgb.DrawStartY > tglass.DOStartY And tgb.DrawStartY < tglass.DOStartY + tglass.DOHeight Then
                                        ' The bar must lie strictly inside both the earlier pane
                                        ' it belongs to and the height of oGlass.
                                        If tgb.DrawStartY > oGlass.DOStartY And tgb.DrawStartY < oGlass.DOStartY + oGlass.DOHeight Then
                                            OnThisBar = False
                                            ' A bar within half a thickness of one already listed
                                            ' is the same line and is not added twice.
                                            For Each gb In ReturnBarList
                                                If gb.DrawStartY + BarThickness / 2 > tgb.DrawStartY And gb.DrawStartY - BarThickness / 2 < tgb.DrawStartY Then
                                                    OnThisBar = True
                                                    Exit For
                                                End If
                                            Next
                                            ' Prairie and invisible bars are never added, even
                                            ' when they are the first on their line.
                                            Select Case tgb.GrilleBarType

                                                Case GrilleBarTypes.BarPrairie, GrilleBarTypes.InvisibleBar
                                                    OnThisBar = True
                                            End Select

                                            ' Only the first bar found at each height is kept, so
                                            ' the list holds one entry for each distinct line.
                                            If OnThisBar = False Then
                                                ReturnBarList.Add(tgb)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    Next
                End If
                'end CP1 
                'Does the same thing with CP2's
                If oWindow.glass.Count > 1 Then
                    'Iterate through the grille engine glass list
                    Dim i, j, k As Integer
                    Dim bOverlap As Boolean
                    Dim HGlass1, HGlass2 As Glass
                    ' Each pair of panes in the window is tested. A pair forms a check rail only
                    ' when one pane lies wholly above the other, and HGlass1 is the one whose
                    ' range ends first.
                    For i = 0 To oWindow.glass.Count - 1
                        For j = i + 1 To oWindow.glass.Count - 1
                            bOverlap = False
                            'glass in i is the lower CP2
                            If oWindow.glass(i).DOStartY + oWindow.glass(i).DOHeight < oWindow.glass(j).DOStartY Then
                                HGlass1 = oWindow.glass(i)
                                HGlass2 = oWindow.glass(j)
                            ElseIf oWindow.glass(j).DOStartY + oWindow.glass(j).DOHeight < oWindow.glass(i).DOStartY Then
                                HGlass1 = oWindow.glass(j)
                                HGlass2 = oWindow.glass(i)
                            Else
                                bOverlap = True
                            End If

                            If bOverlap = False Then
                                'For Hglass2 to be dialated to Hglass1 all other glass must be out of the way
                                For k = 0 To glass.Count - 1
                                    ' If any pane in the pattern's glass list lies wholly inside
                                    ' the gap, the gap is not a single check rail and the pair is
                                    ' skipped.
                                    If HGlass1.DOStartY + HGlass1.DOHeight < glass(k).DOStartY And glass(k).DOStartY + glass(k).DOHeight < HGlass2.DOStartY Then
                                        bOverlap = True
                                    End If
                                Next
                            End If
                            ' The rail goes at the middle of the gap. Example: a pane from Y 0 to
                            ' 30 and a pane starting at 32 give a YLoc of 31.
                            If (bOverlap = False) Then
                                'Middle Of The Gap
                                Dim YLoc As Single = HGlass1.DOStartY + HGlass1.DOHeight + (HGlass2.DOStartY - (HGlass1.DOStartY + HGlass1.DOHeight)) / 2
                                'Must intersect the specific glass
                                If YLoc > oGlass.DOStartY And YLoc < oGlass.DOStartY + oGlass.DOHeight Then
                                    OnThisBar = False
                                    For Each gb As GrilleBar In ReturnBarList
                                        If gb.DrawStartY + BarThickness / 2 > YLoc And gb.DrawStartY - BarThickness / 2 < YLoc Then
                                            OnThisBar = True
                                            Exit For
                                        End If
                                    Next
                                    If OnThisBar = False Then
                                        ' The made-up bar carries only its type and Y position,
                                        ' which is all the callers' counting reads.
                                        Dim tbar As New GrilleBar
                                        tbar.GrilleBarType = GrilleBarTypes.CheckRail
                                        tbar.DrawStartY = YLoc
                                        tbar.DrawEndY = YLoc
                                        ReturnBarList.Add(tbar)
                                    End If
                                End If
                            End If
                        Next j
                    Next i

                End If
                'end CP2
                If tglass Is oGlass Then Exit For
            Next oStep

        End If

        ' The list is returned as GetCustomPreviousBars leaves it.
        ReturnBarList = GetCustomPreviousBars(oGlass, ReturnBarList, JoineryI)

        Return ReturnBarList
    End Function

#End Region

End Class
