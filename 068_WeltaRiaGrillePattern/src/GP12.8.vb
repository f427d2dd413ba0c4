' Decides which bring-through answers a glass's grille questions offer, and locks the bar counts
' that follow from them. For one Glass, SetBringThroughVisibility reads the bars of earlier
' glasses through GetPreviousHorizontalGrilleBars, GetPreviousVerticalGrilleBars and
' GetPreviousPoints, and checks them with ValidatePreviousGrilleBars. It then shows, hides,
' answers and locks the "Bring Horizontal Bars Through" and "Bring Vertical Bars Through"
' questions. When an answer brings bars through, the count questions (Number High, Number Wide,
' Number of Radius Bars) are set from the earlier bars and locked, along with the matching
' Horizontal/Vertical Specify spacing questions. The horizontal pass runs first and can stop the
' vertical pass through the local hbarlocked flag.
Imports WeltaRia.CommonLibrary
Imports WeltaRia.Interface

Partial Public Class GP12
    Inherits clsGrillePattern

#Region "   Bring Through Setup"

    ''' <summary>
    ''' Works in two passes that share hbarlocked: the horizontal pass sets and locks the horizontal
    ''' bar counts, and the vertical pass only runs when hbarlocked stays False.
    ''' </summary>
    Private Sub SetBringThroughVisibility(ByVal oGlass As Glass)
        Dim fLocked As Boolean
        Dim fSingleMandatory, fDoubleMandatory As Boolean
        Dim vercount, horcount As Integer
        Dim horValidator, verValidator As Integer
        Dim horValidatorRadius, verValidatorRadius As Integer
        Dim fVerticalReadOnly, fHorizontalReadOnly, fValidForCustom As Boolean
        Dim fSingleOption As Boolean = False
        Dim fNoBarOption As Boolean = False
        Dim oGrilleBarList As GrilleBarList
        Dim oQA As Answer
        Dim GlassShape As WindowTypes
        Dim linearBarThickness As Single
        Dim oQ As Question
        Dim oNumQ As Question
        Dim ctrlBarInd As Integer

        ' A GlassShape of 0 means the glass has no shape of its own, so the window's type is used
        ' for every shape test below.
        If oGlass.GlassShape = 0 Then
            GlassShape = window.WindowType
        Else
            GlassShape = oGlass.GlassShape
        End If
        Dim hbarlocked As Boolean = False
        fNoBarOption = False

        ' Only an exact "Typical" leaves both flags False; any other value containing "Typical"
        ' sets fSingleOption, and "None" sets fNoBarOption, which later hides both bring-through
        ' questions.
        If oGlass.Questions("Grille Division Type").CurrentStringValue = "Typical" Then
            'Do nothing
        ElseIf InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Typical") > 0 Then
            fSingleOption = True
        ElseIf oGlass.Questions("Grille Division Type").CurrentStringValue = "None" Then
            fNoBarOption = True
        End If

        ' fSingleOption only makes a direction read-only where the joinery option requires that
        ' direction to match; a direction that is allowed to vary is never read-only.
        Select Case JoineryI.BringThroughOption

            Case BringThroughOptions.MustMatch
                fHorizontalReadOnly = fSingleOption
                fVerticalReadOnly = fSingleOption

            Case BringThroughOptions.HorizontalVaries
                fVerticalReadOnly = fSingleOption
                fHorizontalReadOnly = False

            Case BringThroughOptions.VerticalVaries
                fVerticalReadOnly = False
                fHorizontalReadOnly = fSingleOption

        End Select

        linearBarThickness = Grilleapp.BarThickness
        Dim oQNum, oQWideVisible, oQHighVisible As Boolean

        ' These visibilities are captured before any count question is changed, so the branches
        ' below follow the question layout as it stood on entry.
        oQNum = oGlass.Questions("Number of Radius Bars").Visible
        oQWideVisible = oGlass.Questions("Number Wide").Visible
        oQHighVisible = oGlass.Questions("Number High").Visible

        'exclude bringthru options if there are no previous bars 
        oGrilleBarList = GetPreviousHorizontalGrilleBars(oGlass)
        ' horcount starts as the number of earlier horizontal bars and is reused below as the base
        ' for the Number High and radius counts.
        horcount = oGrilleBarList.Count

        oQ = oGlass.Questions("Bring Horizontal Bars Through")
        If horcount >= 1 Then
            ' The answer is defaulted to "Yes" only while the question is still hidden, so it
            ' becomes Yes when it first appears and a choice the user made later is kept.
            If Not oQ.Visible Then
                oQ.CurrentAnswer = oQ.Answers.Item("Yes")
            End If
            oQ.Answers.Item("Yes").Visible = True
            oQ.Visible = True
            oQ.Visible = Not fNoBarOption
            oQ.Locked = False
            ' An arch-top window sets hbarlocked even when the horizontal question is shown, which
            ' skips the whole vertical pass and hides its question.
            If window.WindowType = WindowTypes.ArchTop Then
                hbarlocked = True
            End If

            'if the user selects the horizontal bars to align with the previous
            'then the number of bars must match.

            If fHorizontalReadOnly Then
                ' When the horizontal count must match, "Yes" is withdrawn unless Number High
                ' already equals the number of earlier bars; a current "Yes" is forced back to
                ' "No".
                If oGlass.Questions("Number High").CurrentFloatValue <> horcount Then
                    oQ.Answers.Item("Yes").Visible = False
                    If oQ.CurrentStringValue = "Yes" Then
                        oQ.CurrentAnswer = oQ.Answers.Item("No")
                    End If
                End If
            End If

        Else
            ' With no earlier horizontal bars there is nothing to bring through, so the question
            ' is hidden and answered "No", and the Yes branch below is skipped.
            oQ.Visible = False
            oQ.CurrentAnswer = oQ.Answers.Item("No")
        End If

        'if the bring horizontal bars through is true then lock
        'the number high question accordingly
        If oQ.CurrentStringValue = "Yes" Then

            'if setting high by rectangle, then count the number of rectangles 
            'to determine the number of horizontal bars
            If oQHighVisible Then
                Dim oGBar As GrilleBar
                Select Case GlassShape
                    Case WindowTypes.Rectangle
                        oNumQ = oGlass.Questions("Number High")
                        Select Case JoineryI.HorizontalDivisionReference
                            ' Counts only the Rectangle-type earlier bars. On a rectangle the
                            ' answer is that count plus one, because n dividing bars make n+1
                            ' rows.
                            Case HorizontalDivisionReference.NumberHighByRectangle
                                horcount = 0
                                For Each oGBar In oGrilleBarList
                                    If oGBar.GrilleBarType = GrilleBarTypes.Rectangle Then
                                        horcount = horcount + 1
                                    End If
                                Next
                                ' Example: two earlier Rectangle bars give horcount 2, so Number
                                ' High is set to the answer "3".
                                oNumQ.CurrentAnswer = oNumQ.Answers.Item(CStr(horcount + 1))

                            Case HorizontalDivisionReference.NumberHigh_At_Center
                                oNumQ.CurrentAnswer = oNumQ.Answers.Item(CStr(horcount + 1))

                            ' Measured at the side, the count is the bar count itself, with no
                            ' extra row.
                            Case HorizontalDivisionReference.NumberHigh_At_Side
                                oNumQ.CurrentAnswer = oNumQ.Answers.Item(CStr(horcount))
                        End Select
                    Case Else
                        oNumQ = oGlass.Questions("Number High")
                        Select Case JoineryI.HorizontalDivisionReference
                            ' On non-rectangular shapes the Rectangle-bar count is used as is,
                            ' with no +1.
                            Case HorizontalDivisionReference.NumberHighByRectangle
                                horcount = 0
                                For Each oGBar In oGrilleBarList
                                    If oGBar.GrilleBarType = GrilleBarTypes.Rectangle Then
                                        horcount = horcount + 1
                                    End If
                                Next
                                oNumQ.CurrentAnswer = oNumQ.Answers.Item(CStr(horcount))

                            Case HorizontalDivisionReference.NumberHigh_At_Center
                                If JoineryI.WideHighReference = WideHighReference.Daylight_Opening Then
                                    ' Centre counting adds the current radius bars, plus one more
                                    ' for a daylight-opening reference. Example: 2 earlier bars
                                    ' and 1 radius bar give "4" with a daylight opening and "3"
                                    ' without.
                                    oNumQ.CurrentAnswer = oNumQ.Answers.Item(CStr(horcount + oGlass.Questions("Number of Radius Bars").CurrentFloatValue + 1))
                                Else
                                    oNumQ.CurrentAnswer = oNumQ.Answers.Item(CStr(horcount + oGlass.Questions("Number of Radius Bars").CurrentFloatValue))
                                End If
                            Case HorizontalDivisionReference.NumberHigh_At_Side
                                If JoineryI.WideHighReference = WideHighReference.Daylight_Opening Then
                                    oNumQ.CurrentAnswer = oNumQ.Answers.Item(CStr(horcount + 1))
                                Else
                                    oNumQ.CurrentAnswer = oNumQ.Answers.Item(CStr(horcount))
                                End If
                        End Select
                End Select

                ' Number High is locked so the user cannot pull the count away from the bars it
                ' now follows.
                oNumQ.Locked = True

                Select Case oGlass.Questions("Pattern Configuration").CurrentStringValue
                    Case "Closed Hub", "Solid Hub", "Split Hub"
                        ' For hub patterns horcount is recounted from NoneApplicable bars, and it
                        ' drives both Number Wide (count+1) and the radius bars (count).
                        horcount = 0
                        For Each oGBar In oGrilleBarList
                            If oGBar.GrilleBarType = GrilleBarTypes.NoneApplicable Then
                                horcount = horcount + 1
                            End If
                        Next

                        'need to compare the value because number wide may be preset by other glasses
                        oNumQ = oGlass.Questions("Number Wide")
                        If Not IsNothing(oNumQ) Then
                            ' An answer is only applied when that number exists in the list;
                            ' otherwise the preset value stays, but the question is still locked.
                            If Not IsNothing(oNumQ.Answers.Item(CStr(horcount + 1))) Then
                                oNumQ.CurrentAnswer = oNumQ.Answers.Item(CStr(horcount + 1))
                            End If
                            oNumQ.Locked = True
                        End If

                        'need to compare the value because number of radius bars may be preset by other glasses
                        oNumQ = oGlass.Questions("Number of Radius Bars")
                        If Not IsNothing(oNumQ) Then
                            If Not IsNothing(oNumQ.Answers.Item(CStr(horcount))) Then
                                oNumQ.CurrentAnswer = oNumQ.Answers.Item(CStr(horcount))
                            End If
                            oNumQ.Locked = True
                        End If
                        ' Setting the hub counts here means the vertical pass must not change them
                        ' again.
                        hbarlocked = True
                End Select
            Else
                ' Without a visible Number High, the earlier bar count goes straight into Number
                ' of Radius Bars.
                oNumQ = oGlass.Questions("Number of Radius Bars")
                oNumQ.CurrentAnswer = oNumQ.Answers.Item(CStr(horcount))
                oNumQ.Locked = True
            End If

            'lock the spacing questions for the horizontal bars
            For ctrlBarInd = 1 To oNumQ.Answers.Count
                ' oNumQ is whichever count question was assigned last, so its answer count sets
                ' how many Horizontal Specify questions are locked; missing ones are skipped.
                If Not oGlass.Questions("Horizontal Specify " + CStr(ctrlBarInd)) Is Nothing Then
                    oGlass.Questions("Horizontal Specify " + CStr(ctrlBarInd)).Locked = True
                End If
            Next ctrlBarInd
        End If

        If Not hbarlocked Then


            'vertical bar alignment questions
            oQ = oGlass.Questions("Bring Vertical Bars Through")
            ' The question is unlocked on each call; whether "Yes" and "Custom Aligned" are
            ' offered is decided again below.
            oQ.Locked = False
            oGrilleBarList = GetPreviousVerticalGrilleBars(oGlass)
            ' verValidator and verValidatorRadius are then compared with the current Number Wide
            ' or radius count, and are later used to set those counts.
            fValidForCustom = ValidatePreviousGrilleBars(oGlass, oGrilleBarList, verValidator, verValidatorRadius)
            ' When the vertical count must match, a mismatch with the current Number Wide, or with
            ' the radius count if Number Wide is hidden, makes "Yes" invalid.
            If fVerticalReadOnly And fValidForCustom Then
                If oQWideVisible Then
                    If verValidator <> oGlass.Questions("Number Wide").CurrentFloatValue Then
                        fValidForCustom = False
                    End If
                Else
                    If verValidatorRadius <> oGlass.Questions("Number of Radius Bars").CurrentFloatValue Then
                        fValidForCustom = False
                    End If
                End If
            End If

            If oGrilleBarList.Count > 0 Then
                ' As with the horizontal question, "Yes" is only the default when the question
                ' first becomes visible.
                If Not oQ.Visible Then
                    oQ.CurrentAnswer = oQ.Answers.Item("Yes")
                End If
                oQ.Visible = Not fNoBarOption
            Else
                'the location of the horizontal bar does not matter if no vertical
                'bars exists on the glass
                oQ.Visible = False
                ' With no earlier vertical bars, the question is hidden and answered "No", so none
                ' of the lock branches below run.
                oQ.CurrentAnswer = oQ.Answers.Item("No")
            End If



            If fValidForCustom Then
                ' When "Yes" comes back after being hidden and the answer is "No", the answer is
                ' moved back to "Yes".
                If Not oQ.Answers.Item("Yes").Visible And oQ.CurrentStringValue = "No" Then
                    oQ.CurrentAnswer = oQ.Answers.Item("Yes")
                End If
                oQ.Answers.Item("Yes").Visible = True
            Else
                oQ.Answers.Item("Yes").Visible = False
            End If

            'exclude the custom aligned option for the bar through 
            'questions if the previous bars chosen are inconsistent 
            'with laying on specific location
            oGrilleBarList = GetPreviousPoints(oGlass)
            ' Custom alignment is checked against the earlier points, not the vertical bars, and
            ' the count it yields in horValidator sets Number Wide in the Custom Aligned branch.
            fValidForCustom = ValidatePreviousGrilleBars(oGlass, oGrilleBarList, horValidator, horValidatorRadius)
            If fValidForCustom Then
                oQ.Answers.Item("Custom Aligned").Visible = True
            Else
                oQ.Answers.Item("Custom Aligned").Visible = False
            End If

            ' If the current answer was just hidden, the first visible answer in list order
            ' replaces it, so the question never shows a choice the user cannot pick.
            If oQ.Visible Then
                For Each oQA In oQ.Answers
                    If oQA.StringValue = oQ.CurrentStringValue Then
                        If Not oQA.Visible Then
                            fLocked = True
                        End If
                    End If
                Next
                'if the current chosen answer is not visible then take a visible answer
                'Most likely to occur during the change of jobs 
                If fLocked Then
                    For Each oQA In oQ.Answers
                        If oQA.Visible Then
                            oQ.CurrentAnswer = oQA
                            Exit For
                        End If
                    Next
                End If
            End If

            'set the lock conditions for vertical bars
            If oQ.CurrentStringValue = "Yes" Then

                oNumQ = oGlass.Questions("Number Wide")
                If oQWideVisible Then
                    ' A daylight-opening reference uses verValidator as Number Wide; other
                    ' references use one less.
                    If JoineryI.WideHighReference = WideHighReference.Daylight_Opening Then
                        If Not oGlass.Questions("Pattern Configuration").CurrentStringValue = "Closed Hub" And _
                             Not oGlass.Questions("Pattern Configuration").CurrentStringValue = "Solid Hub" And _
                             Not oGlass.Questions("Pattern Configuration").CurrentStringValue = "Split Hub" Then

                            ' DefaultNumSpokes runs only when the count changes and the pattern is
                            ' not a hub pattern, so hub patterns skip the spoke defaults.
                            If oNumQ.CurrentFloatValue <> verValidator Then
                                DefaultNumSpokes(oGlass, verValidator)
                            End If
                        End If
                        oNumQ.CurrentAnswer = oNumQ.Answers.Item(CStr(verValidator))
                    Else
                        If Not oGlass.Questions("Pattern Configuration").CurrentStringValue = "Closed Hub" And _
                             Not oGlass.Questions("Pattern Configuration").CurrentStringValue = "Solid Hub" And _
                             Not oGlass.Questions("Pattern Configuration").CurrentStringValue = "Split Hub" Then

                            If oNumQ.CurrentFloatValue <> verValidator - 1 Then
                                DefaultNumSpokes(oGlass, verValidator - 1)
                            End If
                        End If
                        oNumQ.CurrentAnswer = oNumQ.Answers.Item(CStr(verValidator - 1))
                    End If

                    oNumQ.Locked = True


                    'Locking the image dimension is acceptable only for Solid pattern 
                    ' i.e number of hub = number of radius bar +1
                    Select Case oGlass.Questions("Pattern Configuration").CurrentStringValue
                        ' For hub patterns the radius count is derived from verValidator by shape.
                        ' Other shapes keep the radius value from the validation call.
                        Case "Closed Hub", "Solid Hub", "Split Hub"
                            Select Case GlassShape
                                Case WindowTypes.HalfCircle
                                    ' CInt rounds halves to even. Example: verValidator 6 gives 2;
                                    ' 5 gives 1.5, which becomes 2; 7 gives 2.5, which also
                                    ' becomes 2.
                                    verValidatorRadius = CInt(verValidator / 2 - 1)
                                Case WindowTypes.QuarterCircle
                                    verValidatorRadius = verValidator - 1
                            End Select

                            ' The radius answer is made visible before it is selected, and the
                            ' whole step is skipped if that number has no answer.
                            If Not oGlass.Questions("Number of Radius Bars").Answers.Item(CStr(verValidatorRadius)) Is Nothing Then
                                oGlass.Questions("Number of Radius Bars").Answers.Item(CStr(verValidatorRadius)).Visible = True
                                oGlass.Questions("Number of Radius Bars").CurrentAnswer = oGlass.Questions("Number of Radius Bars").Answers.Item(CStr(verValidatorRadius))
                                oGlass.Questions("Number of Radius Bars").Locked = True
                            End If
                    End Select

                End If

                'lock the spacing question for the vertical bars
                For ctrlBarInd = 1 To oNumQ.Answers.Count
                    ' Locks one Vertical Specify question for each Number Wide answer that exists.
                    If Not oGlass.Questions("Vertical Specify " + CStr(ctrlBarInd)) Is Nothing Then
                        oGlass.Questions("Vertical Specify " + CStr(ctrlBarInd)).Locked = True
                    End If
                Next ctrlBarInd

            ElseIf oQ.CurrentStringValue = "Custom Aligned" Then
                'set the lock answer for the cutom aligned option

                oNumQ = oGlass.Questions("Number Wide")
                If oQWideVisible Then
                    If JoineryI.WideHighReference = WideHighReference.Daylight_Opening Then
                        ' The Custom Aligned count comes from the point validation, with the same
                        ' daylight-opening adjustment as the "Yes" branch.
                        oNumQ.CurrentAnswer = oNumQ.Answers.Item(CStr(horValidator))
                    Else
                        oNumQ.CurrentAnswer = oNumQ.Answers.Item(CStr(horValidator - 1))
                    End If
                    oNumQ.Locked = True

                End If

            End If
        Else
            'hide the vertical bar question
            oQ = oGlass.Questions("Bring Vertical Bars Through")
            ' When the horizontal pass has locked the layout, the vertical question is forced to
            ' "No" and hidden, so no vertical counts are locked.
            oQ.CurrentAnswer = oQ.Answers.Item("No")
            oQ.Visible = False
        End If  'if hbarlocked

    End Sub

#End Region

End Class
