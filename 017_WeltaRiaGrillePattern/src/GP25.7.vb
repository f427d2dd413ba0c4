' GP25 is a grille pattern built on clsGrillePattern, and this part holds SetVisibility, which
' decides for one pane of glass which of its questions and answers are shown, locked or forced.
' When the edited pane sits at the first pane's start point, it first rebuilds the group and bar
' descriptions for every pane. It then refreshes JoineryI for the pane and finds the pane's index.
' Next it applies the division type, cross pattern, head/sill, checkrail and X pattern rules in
' turn, then hands off to the Bring-through, Specify and answer helpers. All of these steps read
' and write the shared glass, window, JoineryI and Questions members, so later rules see the
' answers that earlier rules forced.
Partial Public Class GP25
    Inherits clsGrillePattern
#Region " Enumerations "

#End Region

#Region "Nested Constants"

#End Region

#Region " Member Variables and API "
#End Region

#Region "Accessors"

#End Region

#Region "Constructors"

#End Region

#Region "Destructor"

#End Region

#Region " Methods "

#End Region


#Region " Methods "
#Region "Private Functions"
    Private Sub SetVisibility(ByVal oGlass As Glass)
        '#########################################################################################################
        '  SetVisibility is called from OnReset and OnPropagate when any change is made to Glass or Questions.  #
        '  All of the visibility rules (all the "If" statements) go in this routine.                            #
        '#########################################################################################################
        Dim a As Answer
        Dim nUseBar() As Integer
        Dim nHSpacer() As Integer
        Dim strGroupDesc As String
        Dim q As Question
        Dim UseBar As Boolean = False
        Dim iBarStd() As Double = New Double(1) {}
        Dim dblBarSize() As Double = New Double(1) {}
        ' Captured before JoineryI is refreshed below, so every matching-standard test in this
        ' routine uses the joinery type in effect on entry.
        Dim bolMtchStd As Boolean = JoineryI.AllDOsSame
        Dim nLastPane As Integer = glass.Count
        Dim nGl As Integer = 1
        Dim g As Glass
        Dim nNumBars As Integer
        Dim nStd As Boolean
        Dim bolShow As Boolean
        Dim ndx As Integer

        ' Exact start point equality marks the first pane, unlike the 1/16 tolerance used when
        ' searching for the pane index further down.
        If CBool(oGlass.StartX = glass(0).StartX And oGlass.StartY = glass(0).StartY) Then
            UseBar = False
            '  We are going to be changing the Pattern Descriptions because of an edit of some sort on
            '    the first pane of glass.  First, reset the UseBar = False
            '    On the first pane of glass, or when a pane has a group description, set UseBar = True
            '    so that the Bar Description will appear.
            '    Then, we are going to reset the various pattern descriptions.
            For Each g In glass
                '++  Get the Pattern Description for the current Glass object.
                If Not bolMtchStd Then
                    ' Descriptions are only fetched when panes do not all share the same setting.
                    ' Otherwise strGroupDesc stays empty and only the first pane gets the bar
                    ' description.
                    strGroupDesc = GetGlassDescription(g, window.glass, window, JoineryI)
                End If
                ' Example: the third pane with description "A" gets UseBar True, while the third
                ' pane with no description gets False. nGl is 1 only on the first pass, so the
                ' first pane always gets it.
                If Len(strGroupDesc) > 0 Or nGl = 1 Then UseBar = True
                '++
                SetGlassQuestionDescriptions(g, strGroupDesc, UseBar)
                ' Reset per pane so that one pane's description or bar flag never carries over to
                ' the next.
                UseBar = False
                strGroupDesc = vbNullString
                nGl += 1
            Next g
        End If
        '++  In the code below we are determining if we should display the standard size for the current
        '     pane of glass.  This is done by checking if any of the bar dimensions match a standard rail
        '     size.
        If glass.Count > 0 Then
            ' Later rules such as PatternType, checkrail and CustomSpecifyValid read JoineryI, so
            ' it is re-read for the edited pane before any of them run.
            JoineryI = GetPatternJoineryType(oGlass)
        End If
        If oGlass.StartX = glass(0).StartX And oGlass.StartY = glass(0).StartY Then
            ValidateGAIandGlass()
        End If
        '++  Here we are determining which pane of glass we are currently looking at.
        For nGl = 0 To glass.Count - 1
            ' The match is within 1/16 (0.0625) on both axes. If no pane matches, the loop
            ' finishes with nGl equal to glass.Count and the standard handling below is skipped.
            If System.Math.Abs(glass(nGl).StartX - oGlass.StartX) < 1 / 16 And _
                System.Math.Abs(glass(nGl).StartY - oGlass.StartY) < 1 / 16 Then
                Exit For
            End If
        Next
        If nGl <= window.glass.Count - 1 Then
            ' The result decides whether the "Typical" answer may be offered for this pane index.
            nStd = GetStandardNum(nGl, nHSpacer, nUseBar)
            If Not nStd Then
                ' Typical is hidden, and a pane already on Typical is moved to Custom so its
                ' current answer is never a hidden choice.
                oGlass.Questions("Grille Division Type").Answers("Typical").Visible = False
                If oGlass.Questions("Grille Division Type").CurrentStringValue = "Typical" Then
                    oGlass.Questions("Grille Division Type").CurrentAnswer = _
                        oGlass.Questions("Grille Division Type").Answers("Custom")
                End If
            Else
                ' Matching on the backend name containing "Typical", rather than the exact string,
                ' also catches variant Typical answers; SetStandardNum then applies the standard
                ' layout to pane nGl.
                If InStr(oGlass.Questions("Grille Division Type").CurrentAnswer.BackendName, "Typical") > 0 Then
                    SetStandardNum(nGl)
                End If
            End If
        End If
        ' "None" is offered only when there is more than one pane and the panes do not match the
        ' standard. On the last pane it is offered only if some earlier pane has a division other
        ' than None. Example: with three panes where panes 0 and 1 are None, the last pane cannot
        ' choose None.
        If glass.Count > 1 Then
            If bolMtchStd Then
                bolShow = False
            Else
                bolShow = True
                If CBool(oGlass.StartX = glass(glass.Count - 1).StartX And _
                   oGlass.StartY = glass(glass.Count - 1).StartY) Then
                    bolShow = False
                    For ndx = 0 To glass.Count - 1
                        If CBool(oGlass.StartX = glass(ndx).StartX And _
                        oGlass.StartY = glass(ndx).StartY) Then
                            Exit For
                        End If
                        If glass(ndx).Questions("Grille Division Type").CurrentStringValue <> "None" Then
                            bolShow = True
                            Exit For
                        End If
                    Next
                End If
            End If
            oGlass.Questions("Grille Division Type").Answers("None").Visible = bolShow
        Else
            oGlass.Questions("Grille Division Type").Answers("None").Visible = False
        End If
        ' If None is now hidden but still selected, the first visible answer in collection order
        ' replaces it. If no answer is visible, None stays.
        If Not oGlass.Questions("Grille Division Type").Answers("None").Visible Then
            If oGlass.Questions("Grille Division Type").CurrentStringValue = "None" Then
                For Each a In oGlass.Questions("Grille Division Type").Answers
                    If CBool(a.Visible) Then
                        oGlass.Questions("Grille Division Type").CurrentAnswer = a
                        Exit For
                    End If
                Next
            End If
        End If
        Select Case (oGlass.Questions("Grille Division Type").CurrentStringValue)
            Case "Typical"
                ' Under Typical, every question except the division type and any whose backend
                ' name contains "Bring" (case-insensitive) is locked, whether visible or not, so
                ' only Bring-through choices stay editable.
                For Each q In oGlass.Questions
                    If CBool(q.Visible) Then
                        If CInt(InStr(q.BackendName, "Bring", CompareMethod.Text)) <= 0 Then
                            If q.BackendName <> "Grille Division Type" Then
                                q.Locked = True
                            Else
                                q.Locked = False
                            End If
                        End If
                    Else
                        If q.BackendName <> "Grille Division Type" Then
                            q.Locked = True
                        Else
                            q.Locked = False
                        End If
                    End If
                Next q
                '+++++++
                'Case: 262
                'Situation: If the Checkrail Setup =
                '"Select per Divided Lite" And the Grille Division Type = "Typical" and the number of bars e.g. 3W by 6H, in a Diamond pattern
                'the result is the number of bars remains the same when applying to equally and to all matching.
                'Solution: Force the number wide and number high to allow for 0 bars.
                '+++++++

            Case "None"
                ' Under None, visible questions other than the division type are locked; hidden
                ' questions keep their lock state.
                For Each q In oGlass.Questions
                    If q.BackendName <> "Grille Division Type" And CBool(q.Visible) Then
                        q.Locked = True
                        If JoineryI.LockMultiDLODivisionType Then
                            q.Locked = True
                        End If
                    End If
                Next
                ' With a bar-count reference or a diamond pattern, 0 means no bars, so answer 0 is
                ' made visible and chosen. Otherwise answer 1 is chosen, which the applied-bar
                ' loops below read as zero bars (1 - 1).
                If JoineryI.WideHighReference = WideHighReference.Number_Of_Bars Or _
                    JoineryI.PatternType = PatternTypes.Diamond Then
                    oGlass.Questions("Number Wide").Answers(CStr(0)).Visible = True
                    oGlass.Questions("Number Wide").CurrentAnswer = oGlass.Questions("Number Wide").Answers(CStr(0))
                    oGlass.Questions("Number High").Answers(CStr(0)).Visible = True
                    oGlass.Questions("Number High").CurrentAnswer = oGlass.Questions("Number High").Answers(CStr(0))
                Else
                    oGlass.Questions("Number Wide").CurrentAnswer = oGlass.Questions("Number Wide").Answers(CStr(1))
                    oGlass.Questions("Number High").CurrentAnswer = oGlass.Questions("Number High").Answers(CStr(1))
                End If
                oGlass.Questions("Number Wide").Visible = False
                oGlass.Questions("Number High").Visible = False

            Case Else
                ' Other answers whose backend name contains "Typical" are locked like Typical,
                ' except that hidden questions are unlocked here rather than locked.
                If (InStr(oGlass.Questions("Grille Division Type").CurrentAnswer.BackendName, "Typical")) > 0 Then
                    For Each q In oGlass.Questions
                        If CBool(q.Visible) Then
                            If CInt(InStr(q.BackendName, "Bring", CompareMethod.Text)) <= 0 Then
                                If q.BackendName <> "Grille Division Type" Then
                                    q.Locked = True
                                Else
                                    q.Locked = False
                                End If
                            End If
                        Else
                            q.Locked = False
                        End If
                    Next

                Else
                    ' Custom and any other non-Typical answer leave every question on the pane
                    ' editable.
                    For Each q In oGlass.Questions
                        q.Locked = False
                    Next q
                End If
        End Select
        If JoineryI.CustomSpecifyValid Then
            oGlass.Questions("Grille Division Type").Answers("Custom Specify").Visible = True
        Else
            oGlass.Questions("Grille Division Type").Answers("Custom Specify").Visible = False
        End If

        ' Bar spacing applies only to a cross pattern. When panes match the standard, it is shown
        ' only on the first pane, and never when the division type is None.
        q = oGlass.Questions("Grille Bar Spacing")
        If Not q Is Nothing Then
            If JoineryI.PatternType = PatternTypes.Cross Then

                If (Not bolMtchStd Or (bolMtchStd And oGlass Is glass(0))) And (oGlass.Questions( _
                  "Grille Division Type").CurrentStringValue <> "None") Then
                    q.Visible = True
                Else
                    q.Visible = False
                End If
                If oGlass.Questions("Grille Division Type").CurrentStringValue = "Typical" Then
                    ' Typical forces the spacing to the joinery's standard cross size and locks it
                    ' so it cannot be edited away.
                    q.CurrentFloatValue = JoineryI.Standard_Cross_Size
                    q.Locked = True
                End If
                If oGlass.Questions("Grille Division Type").CurrentStringValue <> "None" Then
                    ' A cross is fixed at 2 wide by 2 high, i.e. one bar each way, and both counts
                    ' are then hidden and locked.
                    oGlass.Questions("Number Wide").CurrentAnswer = oGlass.Questions("Number Wide").Answers("2")
                    oGlass.Questions("Number High").CurrentAnswer = oGlass.Questions("Number High").Answers("2")
                End If
                oGlass.Questions("Number Wide").Locked = True
                oGlass.Questions("Number Wide").Visible = False
                oGlass.Questions("Number High").Locked = True
                oGlass.Questions("Number High").Visible = False
            Else
                q.Visible = False
            End If
        End If
        q = oGlass.Questions("Horizontal Bar Type")
        If Not IsNothing(q) Then
            q.Visible = False
            ' Fixed head/sill modes keep the question hidden but force its answer. Only
            ' YesOptional lets the user pick, and only when the division type is not None.
            Select Case JoineryI.MatchHeadSillValid
                Case MatchHeadSill.No, MatchHeadSill.YesAlwaysHead, MatchHeadSill.YesAlwaysSill
                    Select Case JoineryI.MatchHeadSillValid
                        Case MatchHeadSill.YesAlwaysHead
                            a = q.Answers("Match Head")
                        Case MatchHeadSill.YesAlwaysSill
                            a = q.Answers("Match Sill")
                        Case MatchHeadSill.No
                            a = q.Answers("Rectangle")
                    End Select
                    ' The forced answer is applied only when an answer with that name exists on
                    ' the question.
                    If Not IsNothing(a) Then
                        q.CurrentAnswer = a
                    End If
                Case MatchHeadSill.YesOptional
                    If oGlass.Questions("Grille Division Type").CurrentStringValue <> "None" Then
                        q.Visible = True
                    End If
            End Select
        End If
        nGl = 1
        ' Every numbered applied question is hidden first by counting up from 1 until the lookup
        ' returns Nothing, so numbering must run without gaps.
        Do While Not oGlass.Questions("Vertical Applied " & nGl) Is Nothing
            oGlass.Questions("Vertical Applied " & nGl).Visible = False
            nGl += 1
        Loop
        nGl = 1
        Do While Not oGlass.Questions("Horizontal Applied " & nGl) Is Nothing
            oGlass.Questions("Horizontal Applied " & nGl).Visible = False
            nGl += 1
        Loop
        ' Number High gives the lite count, so bars = count - 1. Example: 4 high considers
        ' Horizontal Applied 1 to 3, each shown only when a checkrail exists with the per-bar
        ' setup.
        For nNumBars = 1 To CInt(oGlass.Questions("Number High").CurrentFloatValue) - 1
            q = oGlass.Questions("Horizontal Applied " & nNumBars)
            If Not IsNothing(q) Then
                q.Visible = False
                'Visible only when a checkrail exists and the checkrail setup is per bar.
                If JoineryI.HasCheckrail Then
                    If JoineryI.CheckrailSetup = CheckRailSetups.SelectperBar Then
                        q.Visible = True
                    End If
                End If
            End If
        Next

        ' Same rule for vertical bars, driven by Number Wide; a cross pattern's forced 2 yields
        ' only Vertical Applied 1.
        For nNumBars = 1 To CInt(oGlass.Questions("Number Wide").CurrentFloatValue) - 1
            q = oGlass.Questions("Vertical Applied " & nNumBars)
            If Not IsNothing(q) Then
                q.Visible = False
                If JoineryI.HasCheckrail Then
                    If JoineryI.CheckrailSetup = CheckRailSetups.SelectperBar Then
                        q.Visible = True
                    End If
                End If
            End If
        Next
        q = oGlass.Questions("Checkrail Orientation")
        If Not IsNothing(q) Then
            'Group Level begin
            q.Visible = False
            ' Orientation is the pane-level alternative to the per-bar questions above, so it
            ' shows only when the checkrail is not set up per bar and the pane has a division.
            If JoineryI.HasCheckrail Then
                If JoineryI.CheckrailSetup <> CheckRailSetups.SelectperBar Then
                    If oGlass.Questions("Grille Division Type").CurrentStringValue <> "None" Then
                        q.Visible = True
                    End If
                End If
            End If
        End If
        q = oGlass.Questions("Checkrail Bar Number")
        If Not IsNothing(q) Then
            'Group Level begin
            q.Visible = False
            'Not visible for a diamond pattern.
            If JoineryI.HasCheckrail Then
                ' Bar number follows the orientation rule and is also excluded for diamond
                ' patterns.
                If JoineryI.PatternType <> PatternTypes.Diamond Then
                    If JoineryI.CheckrailSetup <> CheckRailSetups.SelectperBar Then
                        If oGlass.Questions("Grille Division Type").CurrentStringValue <> "None" Then
                            q.Visible = True
                        End If
                    End If
                End If
            End If
        End If

        q = oGlass.Questions("X Pattern Division Height")
        If Not IsNothing(q) Then
            q.Visible = False
            ' Shown only when the joinery allows an X pattern and the pane has a division.
            If JoineryI.XPatternValid Then
                If oGlass.Questions("Grille Division Type").CurrentStringValue <> "None" Then
                    q.Visible = True
                End If
            End If
        End If
        ' These helpers run last, once the division type, bar counts and checkrail rules above are
        ' settled, so they act on the final values.
        SetBringThroughVisibility(oGlass, bolMtchStd)
        SetSpecifyVisibility(oGlass)
        SetAnswerVisibility(oGlass)
        ValidateCurrentAnswers(oGlass)
        ' The pattern's own Questions are hidden so that only the per-pane questions appear.
        For Each q In Questions
            q.Visible = False
        Next
        GetPatternJoineryType(oGlass)
    End Sub
#End Region

#End Region

End Class
