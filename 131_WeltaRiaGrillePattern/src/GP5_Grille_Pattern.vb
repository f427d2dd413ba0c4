' Works out which grille questions on one glass lite are shown, locked or given a preset answer,
' from the pattern's joinery settings and the answers the lite already holds. When the lite sits
' at the position of the first entry in glass, it first relabels the description questions of
' every lite in that collection. It then reloads JoineryI for this lite and runs a fixed sequence
' of steps: division-type locking, ladder count, bar directions, corner DLO, spacing and checkrail
' questions, a per-direction check of which bar answers fit, and presets for the Empress, Frank
' and Upper Sash Prairie ladder types. It ends with the bring-through, specify and
' answer-validation helpers. Later steps overwrite the Visible, Locked and CurrentAnswer values
' set by earlier ones, so reordering the steps changes the result.
Imports System.Math
Imports ZALDETIA.CommonLibrary.Utilities
Partial Public Class GP5
    Inherits clsGrillePattern

#Region "Sub routines"
#Region "Client Methods"
#Region "Sub-Client Methods"

    ''' <summary>
    ''' Expects oGlass to carry every question it names. Most lookups are used directly, and only a
    ''' few are guarded by a Nothing check or a Try block. The method reads and writes the shared
    ''' glass collection, window, JoineryI and Grilleapp.
    ''' </summary>
    Private Sub SetVisibility(ByVal oGlass As Glass)
        Dim bFoundLadder As Boolean = False

        Dim bValid As Boolean
        Dim sDescription As String
        Dim bFirst As Boolean
        Dim iGlass1 As Glass
        Dim i As Integer
        Dim oQuestion As Question
        Dim oQuestion1 As Question
        Dim oAnswer As Answer
        Dim oAnswer1 As Answer
        ' The flag is captured from JoineryI as it stands before the reload further down. The
        ' relabel loop and SetBringThroughVisibility use this value, not the value for this lite.
        bValid = JoineryI.AllDOsSame
        'for lites donot add code
        Dim lCounter As Integer = 0
        Dim iDivisionsWide, iDivisionsHigh As Integer

        Dim dFirstIntervals(1), dSecondIntervals(1) As Double
        Dim iCounter As Int32

        ' Fills iDivisionsWide and iDivisionsHigh by reference. The checkrail "Applied" loops
        ' further down use both values.
        GetDivisionWideHigh(oGlass, iDivisionsWide, iDivisionsHigh, lCounter)
        bFoundLadder = False
        ' bFoundLadder is set only for exactly two lites whose daylight-opening ranges do not
        ' overlap vertically. For example, lite 0 at DOStartY 0 with DOHeight 20 and lite 1 at
        ' DOStartY 25 give 25 > 20, so the flag is True.
        If glass.Count = 2 Then
            If glass(0).DOStartY > glass(1).DOStartY + glass(1).DOHeight Or glass(1).DOStartY > glass(0).DOStartY + glass(0).DOHeight Then bFoundLadder = True
        End If

        Dim barcount As Integer
        barcount = glass.Count
        Dim iCount As Integer = 1
        ' The relabel loop runs only when oGlass is the first lite. For the other lites, the
        ' labels set here are left unchanged.
        If oGlass.StartX = glass(0).StartX And oGlass.StartY = glass(0).StartY Then
            bFirst = False
            ' Set True if Bring through is the first location, this way we can then handle
            '   the visibility of Spec/BT when the location changes.
            For Each iGlass1 In glass
                ' When every daylight opening is the same, no description is fetched. sDescription
                ' stays Nothing (length 0), so only the first lite gets bFirst.
                If bValid = False Then
                    sDescription = GetGlassDescription(iGlass1, window.glass, window, JoineryI)
                End If
                ' bFirst is True for the first lite in any case, and for any later lite that has a
                ' non-empty description.
                If Len(sDescription) > 0 Or iCount = 1 Then bFirst = True
                ' Added the following code to add a Upper suffix to the lite descriptions
                '   when the NewEngland Series is used, but only if a laddered fixed sash
                '   isn't being used.
                If JoineryI.LadderType = LadderType.NewEngland And bFoundLadder = False Then
                    ' The New England series adds the suffix only when the two lites do not form a
                    ' laddered pair. Trim handles an empty description, which leaves just "Upper".
                    sDescription = Trim$(sDescription & " Upper")
                End If
                SetGlassQuestionDescriptions(iGlass1, sDescription, bFirst)
                If JoineryI.LadderType = LadderType.NewEngland Then
                    ' Replace removes every "Upper" before the lower labels are built. For
                    ' example, "Left Upper" becomes "Left ", which gives "Left Lower Number Wide",
                    ' and an empty description gives "Lower Number Wide".
                    sDescription = Replace(sDescription, "Upper", "")
                    sDescription = Trim(sDescription)
                    If Len(sDescription) > 0 Then sDescription = sDescription + " "
                    iGlass1.Questions.Item("Lower Number Wide").DisplayName = sDescription & "Lower Number Wide"
                    iGlass1.Questions.Item("Lower Number High").DisplayName = sDescription & "Lower Number High"
                End If
                ' The values are reset so that the next lite in the loop starts with no
                ' description and no first-lite flag.
                bFirst = False
                sDescription = Nothing
                iCount = iCount + 1
            Next
        End If
        ' From here on, JoineryI describes this lite's pattern joinery, not the value read at the
        ' top of the method.
        JoineryI = GetPatternJoineryType(oGlass)

        ' Hide "Custom Specify"
        If JoineryI.CustomSpecifyValid Then
            ' The "Custom Specify" answer is shown exactly when the joinery allows it.
            oGlass.Questions.Item("Grille Division Type").Answers.Item("Custom Specify").Visible = True
        Else
            oGlass.Questions.Item("Grille Division Type").Answers.Item("Custom Specify").Visible = False
        End If

        ' Hide all Muttins if the Muttin Type is "Typical".
        If InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Typical") > 0 Then
            For Each oQuestion In oGlass.Questions
                If oQuestion.BackendName <> "Grille Division Type" And InStr(oQuestion.BackendName, "Bring", CompareMethod.Text) <= 0 Then
                    oQuestion.Locked = True
                Else
                    oQuestion.Locked = False
                End If
            Next

            ' If the "None" muttin is selected, hide all remaining
            ' Muttin questions and set the Number Wide and High to
            ' one.

        ElseIf oGlass.Questions("Grille Division Type").CurrentStringValue = "None" Then

            ' Hide all questions
            For Each oQuestion In oGlass.Questions
                ' Only questions that are currently visible are locked. Hidden questions keep
                ' their lock state.
                If oQuestion.BackendName <> "Grille Division Type" And oQuestion.Visible Then
                    oQuestion.Locked = True
                End If
            Next

            ' Lock the "Number Wide"
            If JoineryI.NumberWideReference = WideHighReference.Daylight_Opening Then
                ' Answers are picked by position here. Daylight-opening counts take entry 1 and
                ' bar counts take entry 0, which is the same one-step offset applied to iCounter
                ' further down.
                oGlass.Questions.Item("Number Wide").CurrentAnswer = oGlass.Questions.Item("Number Wide").Answers.Item(1)
            Else
                oGlass.Questions.Item("Number Wide").CurrentAnswer = oGlass.Questions.Item("Number Wide").Answers.Item(0)
            End If

            ' Lock the "Number High"
            If JoineryI.NumberHighReference = WideHighReference.Daylight_Opening Then
                oGlass.Questions.Item("Number High").CurrentAnswer = oGlass.Questions.Item("Number High").Answers.Item(1)
            Else
                oGlass.Questions.Item("Number High").CurrentAnswer = oGlass.Questions.Item("Number High").Answers.Item(0)
            End If

            ' Set the bars to "none"
            oGlass.Questions.Item("Horizontal Bars").CurrentAnswer = oGlass.Questions.Item("Horizontal Bars").Answers.Item("None")
            ' With no grille, both bar directions are forced to their "None" answers.
            oGlass.Questions.Item("Vertical Bars").CurrentAnswer = oGlass.Questions.Item("Vertical Bars").Answers.Item("None")
        Else
            ' Any other division type unlocks every question on the lite, which undoes locks left
            ' by an earlier "Typical" or "None" pass.
            For Each oQuestion In oGlass.Questions
                oQuestion.Locked = False
            Next
        End If

        ' Show the ladder count question when muttins are
        ' visible.
        If Not IsNothing(oGlass.Questions.Item("ladder Count")) Then
            ' If Muttins are being used (i.e. not None) show the
            ' ladder count
            If oGlass.Questions.Item("Grille Division Type").CurrentStringValue <> "None" Then

                ' If Prairie, New England or "TopOnly with a Prairie" bar, lock the Ladder
                ' Count at one.
                If JoineryI.DivisionType = DivisionType.Prairie Or _
                            JoineryI.LadderType = LadderType.NewEngland Or _
                            JoineryI.LadderType = LadderType.TopOnly_Prairie Then

                    ' Prairie, New England and TopOnly_Prairie always get a single ladder, and the
                    ' question is hidden so that it cannot change.
                    oGlass.Questions.Item("Ladder Count").CurrentAnswer = _
                        oGlass.Questions.Item("Ladder Count").Answers.Item("Single")
                    oGlass.Questions.Item("Ladder Count").Visible = False

                    ' Control visibility for Upper Sash Prairie
                ElseIf JoineryI.LadderType = LadderType.UpperSashPrairie Then
                    oGlass.Questions.Item("Ladder Count").Visible = False

                    ' Always make the ladder count visible.
                Else
                    oGlass.Questions.Item("Ladder Count").Visible = True
                End If
            Else
                oGlass.Questions.Item("Ladder Count").Visible = False
            End If
            ' ShowAllAnswers runs whichever branch was taken, so no answer stays hidden from an
            ' earlier pass.
            oGlass.Questions.Item("Ladder Count").ShowAllAnswers()
        End If


        ' Show the two Bar questions when muttins are
        ' visible.

        If oGlass.Questions.Item("Grille Division Type").CurrentStringValue <> "None" Then

            ' Hide the bars if prairie is selected and bar option is
            ' a top only bar.
            If JoineryI.DivisionType = DivisionType.Prairie And JoineryI.LadderType = LadderType.TopOnly Or _
                    JoineryI.LadderType = LadderType.NewEngland Or _
                    JoineryI.LadderType = LadderType.TopOnly_Prairie Then

                oGlass.Questions.Item("Horizontal Bars").Visible = False
                oGlass.Questions.Item("Vertical Bars").Visible = False
            Else

                oGlass.Questions.Item("Horizontal Bars").Visible = True
                oGlass.Questions.Item("Vertical Bars").Visible = True
            End If
        Else

            ' With no grille, neither bar direction is offered.
            oGlass.Questions.Item("Horizontal Bars").Visible = False
            oGlass.Questions.Item("Vertical Bars").Visible = False
        End If

        ' Set the ladder to "None" and to disable the buttons if the
        ' Horizontal Bar is set to none
        If oGlass.Questions.Item("Grille Division Type").CurrentStringValue <> "None" Then
            If oGlass.Questions.Item("Horizontal Bars").CurrentStringValue = "None" Then
                ' When there are no horizontal bars, "None" is removed from the vertical choices
                ' so that at least one bar direction remains. A vertical answer still set to
                ' "None" moves to the first visible answer.
                oGlass.Questions.Item("Vertical Bars").Answers.Item("None").Visible = False
                If oGlass.Questions.Item("Vertical Bars").CurrentStringValue = "None" Then
                    For Each oAnswer In oGlass.Questions.Item("Vertical Bars").Answers
                        If oAnswer.Visible Then
                            oGlass.Questions.Item("Vertical Bars").CurrentAnswer = oAnswer
                            Exit For
                        End If
                    Next
                End If
            Else
                ' When horizontal bars are present, the vertical "None" answer is offered again.
                oGlass.Questions.Item("Vertical Bars").Answers.Item("None").Visible = True
            End If
        End If


        ' Select joining type (i.e. top to bottom, mitered, etc.)
        If oGlass.Questions.Item("Grille Division Type").CurrentStringValue <> "None" Then
            Select Case JoineryI.LadderType
                Case LadderType.TopOnly, LadderType.NewEngland, LadderType.TopOnly_Prairie
                    ' Top-only ladder types force a top-only horizontal bar with no vertical bars,
                    ' and lock both questions. This overrides the unlock done in the division-type
                    ' step above.
                    oGlass.Questions.Item("Horizontal Bars").CurrentAnswer = _
                        oGlass.Questions.Item("Horizontal Bars").Answers.Item("Top Only")
                    oGlass.Questions.Item("Horizontal Bars").Locked = True

                    oGlass.Questions.Item("Vertical Bars").CurrentAnswer = _
                        oGlass.Questions.Item("Vertical Bars").Answers.Item("None")
                    oGlass.Questions.Item("Vertical Bars").Locked = True
                Case Else
                    'Do nothing
            End Select
        End If

        If JoineryI.LadderType = LadderType.TopOnly And oGlass.Questions.Item("Grille Division Type").CurrentStringValue <> "None" Then
        End If

        ' Show corner DLO if craftsman and not inverted or
        '   upper sash prairie
        oQuestion = oGlass.Questions.Item("Corner DLO")
        If Not IsNothing(oQuestion) Then
            ' Corner DLO starts hidden. It is shown only for Prairie with the Ladder type, and
            ' every other ladder type, listed or not, leaves it hidden.
            oQuestion.Visible = False
            If JoineryI.DivisionType = DivisionType.Prairie Then
                Select Case JoineryI.LadderType
                    Case LadderType.Inverted 'added New England Series but they load the typical value.
                    Case LadderType.UpperSashPrairie 'added upper sash prairie
                    Case LadderType.NewEngland, LadderType.TopOnly_Prairie, LadderType.Empress, LadderType.Frank
                        'added top only prairie and empress
                    Case LadderType.Ladder
                        oQuestion.Visible = JoineryI.ShowCornerDLO
                        ' A negative value counts as unset. It is replaced with the joinery's
                        ' Prairie_Craftsman_Size, and SetCornerDLO then applies that value to the
                        ' lite.
                        If oQuestion.CurrentFloatValue < 0 Then ' Added for New England Series
                            oQuestion.CurrentFloatValue = JoineryI.Prairie_Craftsman_Size
                            SetCornerDLO(oGlass)
                        End If
                End Select
            End If
        End If

        ' Hide "Grille Type Wide/High" when "None" is
        ' selected.
        If oGlass.Questions.Item("Grille Division Type").CurrentStringValue = "None" Then
            ' Errors are swallowed here. If a question is missing, the hiding stops at that point
            ' and the method carries on.
            Try
                oGlass.Questions.Item("Number Wide").Visible = False
                oGlass.Questions.Item("Number High").Visible = False
                oGlass.Questions.Item("Corner DLO").Visible = False
            Catch
            End Try
        Else
            If JoineryI.DivisionType = DivisionType.Prairie Then
                ' Control visibility for Upper Sash Prairie.
                If JoineryI.LadderType = LadderType.UpperSashPrairie Then
                    ' Upper Sash Prairie hides the count questions because it derives the counts
                    ' from the bar answers, in the step near the end of the method.
                    oGlass.Questions.Item("Number Wide").Visible = False
                    oGlass.Questions.Item("Number High").Visible = False
                End If
            End If

        End If

        ' Bar spacing starts hidden. It is shown only for the top-only Prairie variants, New
        ' England without a laddered pair, Upper Sash Prairie or TopOnly_Prairie, and only when a
        ' regular division type is chosen and that question is itself visible.
        oGlass.Questions.Item("Grille Bar Spacing").Visible = False
        If (JoineryI.DivisionType = DivisionType.Prairie And (JoineryI.LadderType = LadderType.TopOnly Or (JoineryI.LadderType = LadderType.NewEngland And bFoundLadder = False))) Or JoineryI.LadderType = LadderType.UpperSashPrairie Or JoineryI.LadderType = LadderType.TopOnly_Prairie Then ' Grille Bar Spacing only displays with top only bar
                If oGlass.Questions.Item("Grille Division Type").CurrentStringValue <> "Custom Specify" And _
                    oGlass.Questions.Item("Grille Division Type").CurrentStringValue <> "None" Then
                    If oGlass.Questions.Item("Grille Division Type").Visible = True Then
                        oGlass.Questions.Item("Grille Bar Spacing").Visible = True 'to hide when none is selected as muttin type
                    End If
                End If
        End If
        Try
            ' The New England lower questions are shown only without a laddered pair. The lower
            ' height is then fixed at the answer keyed "1" and locked.
            If JoineryI.LadderType = LadderType.NewEngland And oGlass.Questions.Item("Grille Division Type").CurrentStringValue <> "None" And bFoundLadder = False Then
                oGlass.Questions.Item("Lower Number Wide").Visible = True
                oGlass.Questions.Item("Lower Number High").Visible = True
                oGlass.Questions.Item("Lower Number High").CurrentAnswer = oGlass.Questions.Item("Lower Number High").Answers.Item("1")
                oGlass.Questions.Item("Lower Number High").Locked = True
            Else
                oGlass.Questions.Item("Lower Number Wide").Visible = False
                oGlass.Questions.Item("Lower Number High").Visible = False
            End If
        Catch
        End Try
        'Checkrail Spacing


        oQuestion = oGlass.Questions.Item("Checkrail Spacing")
        If Not IsNothing(oQuestion) Then
            ' Checkrail spacing is shown only for Upper Sash Prairie when a grille is selected.
            oQuestion.Visible = False
            If JoineryI.LadderType = LadderType.UpperSashPrairie Then
                If oGlass.Questions.Item("Grille Division Type").CurrentStringValue <> "None" Then
                    oQuestion.Visible = True
                End If
            End If
        End If
'check rail dropdowns
        i = 1
        ' Hides "Vertical Applied 1", "Vertical Applied 2" and so on, until a lookup returns
        ' Nothing. The loop relies on Item returning Nothing for a missing key, not throwing.
        Do While Not oGlass.Questions.Item("Vertical Applied " & CStr(i)) Is Nothing
            oGlass.Questions.Item("Vertical Applied " & CStr(i)).Visible = False
            i = i + 1
        Loop

        i = 1
        Do While Not oGlass.Questions.Item("Horizontal Applied " & CStr(i)) Is Nothing
            oGlass.Questions.Item("Horizontal Applied " & CStr(i)).Visible = False
            i = i + 1
        Loop

        If JoineryI.CraftsmanCheckRail Then
            If JoineryI.CheckRailSetup = CheckRailSetups.SelectperBar Then
                i = 1
                ' Shows one applied checkrail question per interior bar. For example,
                ' iDivisionsHigh = 3 shows "Horizontal Applied 1" and "Horizontal Applied 2". A
                ' division count of 1 or less shows none.
                Do While i < iDivisionsHigh
                    oQuestion = oGlass.Questions.Item("Horizontal Applied " & CStr(i))
                    If Not IsNothing(oQuestion) Then oQuestion.Visible = True
                    i = i + 1
                Loop

                i = 1
                Do While i < iDivisionsWide
                    oQuestion = oGlass.Questions.Item("Vertical Applied " & CStr(i))
                    If Not IsNothing(oQuestion) Then oQuestion.Visible = True
                    i = i + 1
                Loop
            End If
        End If
        ' Control visibility for the vertical and horizontal bars.
        Dim bFound As Boolean
        Dim iCount1 As Integer
        Dim bFoundNewEng As Boolean
        Dim dLength, dCornerDLO, dMinDLO As Single
        Dim iVertLadder, iHorzLadder As Integer
        'to compare for the showing of the horizontal or vertical bars
        For iCount1 = 0 To 1
            bFound = False

            If JoineryI.DivisionType = DivisionType.Prairie Or JoineryI.LadderType = LadderType.TopOnly_Prairie Then
                If JoineryI.LadderType = LadderType.Ladder Or JoineryI.LadderType = LadderType.Empress Then
                    ' Get the available length and the minimum center opening for the bar direction.
                    If iCount1 = 0 Then
                        If JoineryI.DivisionStartPoint = DivisionStartPointEnum.Glass Then
                            ' The length is measured across the glass or across the daylight
                            ' opening, depending on where divisions start, minus the offset on
                            ' each side.
                            dLength = oGlass.Width - 2 * JoineryI.LightSpeedWidthOffset
                        Else
                            dLength = oGlass.DOWidth - 2 * JoineryI.LightSpeedWidthOffset
                        End If
                        If Not IsNothing(oGlass.Questions.Item("Corner DLO")) Then
                            ' dCornerDLO stays 0 when the lite has no Corner DLO question.
                            dCornerDLO = oGlass.Questions.Item("Corner DLO").CurrentFloatValue
                        End If
                        dMinDLO = JoineryI.MinCenterVerticalDLO
                        oQuestion = oGlass.Questions.Item("Vertical Bars")
                        oAnswer1 = oQuestion.Answers.Item("Left & Right")
                    ElseIf iCount1 = 1 Then
                        If JoineryI.DivisionStartPoint = DivisionStartPointEnum.Glass Then
                            dLength = oGlass.Height - 2 * JoineryI.LightSpeedHeightOffset
                        Else
                            dLength = oGlass.DOHeight - 2 * JoineryI.LightSpeedHeightOffset
                        End If
                        If Not IsNothing(oGlass.Questions.Item("Corner DLO")) Then
                            dCornerDLO = oGlass.Questions.Item("Corner DLO").CurrentFloatValue
                        End If
                        dMinDLO = JoineryI.MinCenterHorizontalDLO
                        oQuestion = oGlass.Questions.Item("Horizontal Bars")
                        oAnswer1 = oQuestion.Answers.Item("Top & Bottom")
                    End If
                    ' Removes a corner DLO and a bar thickness from each side. For example,
                    ' DOWidth 30, offset 1, corner 3 and bar 0.5 give 30 − 2 − 6 − 1 = 21. Against
                    ' MinCenterVerticalDLO 24, this is the too-short case.
                    dLength = dLength - 2 * dCornerDLO - 2 * Grilleapp.BarThickness

                    oAnswer = oQuestion.Answers.Item("Centered")
                    If Not IsNothing(oAnswer) Then oAnswer.Visible = False
                    ' The "Centered" answer is hidden first, then shown when the joinery always
                    ' allows it.
                    If JoineryI.CenterValid = CenterValidTypes.Always AndAlso Not IsNothing(oAnswer) Then
                        oAnswer.Visible = True
                    End If

                    ' Both sides do not fit, allow only the centered bar.
                    If dLength < dMinDLO Then
                        If JoineryI.CenterValid = CenterValidTypes.Only_When_Both_are_Not AndAlso Not IsNothing(oAnswer) Then
                            oAnswer.Visible = True
                        End If
                        oAnswer1.Visible = False
                        If oQuestion.CurrentAnswer Is oAnswer1 AndAlso Not IsNothing(oAnswer) Then
                            oQuestion.CurrentAnswer = oAnswer
                        End If
                        If InStr(oQuestion.BackendName, "Vertical") > 0 Then
                            With oGlass
                                iVertLadder = 1
                                ' In the too-short vertical case, the head, sill and left ladder
                                ' counts take answer index 1 and the right count takes index 0.
                                ' All four are then hidden.
                                .Questions.Item("Ladder Count Head").CurrentAnswer = .Questions.Item("Ladder Count Head").Answers.Item(iVertLadder)
                                .Questions.Item("Ladder Count Head").Visible = False
                                .Questions.Item("Ladder Count Sill").CurrentAnswer = .Questions.Item("Ladder Count Sill").Answers.Item(iVertLadder)
                                .Questions.Item("Ladder Count Sill").Visible = False
                                .Questions.Item("Ladder Count Left").CurrentAnswer = .Questions.Item("Ladder Count Left").Answers.Item(iVertLadder)
                                .Questions.Item("Ladder Count Left").Visible = False
                                .Questions.Item("Ladder Count Right").CurrentAnswer = .Questions.Item("Ladder Count Right").Answers.Item(0)
                                .Questions.Item("Ladder Count Right").Visible = False
                            End With
                            ' The flag stops the later prairie block from overwriting the ladder
                            ' counts set here.
                            bFoundNewEng = True
                        End If
                        If InStr(oQuestion.BackendName, "Horizontal") > 0 Then
                            With oGlass
                                iHorzLadder = 1
                                ' In the too-short horizontal case, the head count takes index 0
                                ' and the sill, left and right counts take index 1.
                                .Questions.Item("Ladder Count Head").CurrentAnswer = .Questions.Item("Ladder Count Head").Answers.Item(0)
                                .Questions.Item("Ladder Count Head").Visible = False
                                .Questions.Item("Ladder Count Sill").CurrentAnswer = .Questions.Item("Ladder Count Sill").Answers.Item(iHorzLadder)
                                .Questions.Item("Ladder Count Sill").Visible = False
                                .Questions.Item("Ladder Count Left").CurrentAnswer = .Questions.Item("Ladder Count Left").Answers.Item(iHorzLadder)
                                .Questions.Item("Ladder Count Left").Visible = False
                                .Questions.Item("Ladder Count Right").CurrentAnswer = .Questions.Item("Ladder Count Right").Answers.Item(iHorzLadder)
                                .Questions.Item("Ladder Count Right").Visible = False
                            End With
                            bFoundNewEng = True
                        End If
                    Else
                        ' When both sides fit, the Only_When_Both_are_Not setting hides
                        ' "Centered". A current "Centered" choice that is now hidden moves to the
                        ' two-sided answer.
                        If JoineryI.CenterValid = CenterValidTypes.Only_When_Both_are_Not AndAlso Not IsNothing(oAnswer) Then
                            oAnswer.Visible = False
                        End If
                        oAnswer1.Visible = True
                        If Not IsNothing(oAnswer) AndAlso Not oAnswer.Visible AndAlso oQuestion.CurrentAnswer Is oAnswer Then
                            oQuestion.CurrentAnswer = oAnswer1
                        End If
                    End If
                    oQuestion = Nothing
                    oAnswer1 = Nothing
                End If
            Else

                If iCount1 = 0 Then
                    oQuestion = oGlass.Questions.Item("Vertical Bars")
                    oQuestion1 = oGlass.Questions.Item("Number Wide")
                ElseIf iCount1 = 1 Then
                    oQuestion = oGlass.Questions.Item("Horizontal Bars")
                    oQuestion1 = oGlass.Questions.Item("Number High")

                End If

                ' Get the current count, do not count the fixed sash bar
                iCounter = CInt(oGlass.Questions.Item("Ladder Count").CurrentFloatValue * 2 + 1)

                If (iCount1 = 0 And JoineryI.NumberWideReference = WideHighReference.Number_Of_Bars) Or _
                    (iCount1 = 1 And JoineryI.NumberHighReference = WideHighReference.Number_Of_Bars) Then
                    iCounter = iCounter - 1
                End If

                If iCounter < 0 Then iCounter = 0

                ' Turn on the bar that can be applied to the found count.
                For Each oAnswer1 In oQuestion.Answers
                    ' Finds the first answer whose backend name contains "&", which is the
                    ' two-sided bar answer for this direction.
                    If InStr(oAnswer1.BackendName, "&") > 0 Then
                        Exit For
                    End If
                Next
                'If no division the show no boxes
                If oQuestion1.Answers.Item(CStr(iCounter)).Visible Then

                    If Not oAnswer1.Visible Then oQuestion.CurrentAnswer = oAnswer1
                    oAnswer1.Visible = True

                    ' Bar not available for the current size, and Ladder Count orientation selected
                    ' confirmed to display the first valid answer.
                Else
                    ' When the two-sided answer is not allowed and is currently selected, the
                    ' choice moves to the first visible answer of the bar question.
                    If oQuestion.CurrentStringValue = oAnswer1.StringValue Then
                        For Each oAnswer1 In oQuestion.Answers
                            If oAnswer1.Visible Then
                                oQuestion.CurrentAnswer = oAnswer1
                                Exit For
                            End If
                        Next
                    End If
                End If
                oAnswer = oQuestion.Answers.Item("Centered")
                ' In the non-prairie branch, "Centered" is always hidden.
                If Not IsNothing(oAnswer) Then oAnswer.Visible = False
                oQuestion = Nothing
                oAnswer1 = Nothing
            End If
        Next
        'LadderBoth OrCenter



        'Multiple certies options added
        If JoineryI.LadderType = LadderType.Empress Then
            oGlass.Questions.Item("Ladder Count Head").Visible = True
            oGlass.Questions.Item("Ladder Count Sill").Visible = True
            oGlass.Questions.Item("Ladder Count Left").Visible = True
            oGlass.Questions.Item("Ladder Count Right").Visible = True
            oQuestion = oGlass.Questions.Item("Horizontal Bars")
            ' For Empress, each side's ladder count is shown only when the bar answer names that
            ' side. An unnamed side is set to entry 0 and hidden. A named side hides entry 0, so a
            ' nonzero count has to be picked.
            If InStr(oQuestion.CurrentAnswer.StringValue, "Top") = 0 Then
                oGlass.Questions.Item("Ladder Count Head").CurrentAnswer = oGlass.Questions.Item("Ladder Count Head").Answers.Item(0)
                oGlass.Questions.Item("Ladder Count Head").Visible = False
            Else
                oGlass.Questions.Item("Ladder Count Head").Answers.Item(0).Visible = False
            End If
            If InStr(oQuestion.CurrentAnswer.StringValue, "Bottom") = 0 Then
                oGlass.Questions.Item("Ladder Count Sill").CurrentAnswer = oGlass.Questions.Item("Ladder Count Sill").Answers.Item(0)
                oGlass.Questions.Item("Ladder Count Sill").Visible = False
            Else
                oGlass.Questions.Item("Ladder Count Sill").Answers.Item(0).Visible = False
            End If

            oQuestion = oGlass.Questions.Item("Vertical Bars")
            If InStr(oQuestion.CurrentAnswer.StringValue, "Left") = 0 Then
                oGlass.Questions.Item("Ladder Count Left").CurrentAnswer = oGlass.Questions.Item("Ladder Count Left").Answers.Item(0)
                oGlass.Questions.Item("Ladder Count Left").Visible = False
            Else
                oGlass.Questions.Item("Ladder Count Left").Answers.Item(0).Visible = False
            End If
            If InStr(oQuestion.CurrentAnswer.StringValue, "Right") = 0 Then
                oGlass.Questions.Item("Ladder Count Right").CurrentAnswer = oGlass.Questions.Item("Ladder Count Right").Answers.Item(0)
                oGlass.Questions.Item("Ladder Count Right").Visible = False
            Else
                oGlass.Questions.Item("Ladder Count Right").Answers.Item(0).Visible = False
            End If
            If oGlass.Questions.Item("Grille Division Type").CurrentStringValue = "Custom" Then
                oGlass.Questions.Item("First Bar Spacing").Visible = True
                oGlass.Questions.Item("Second Bar Spacing").Visible = True

                ' For the Custom division, the counts follow from the ladder counts. For example,
                ' head 1 plus sill 2 plus 1 selects Number High entry 4. Both count questions are
                ' then locked.
                oGlass.Questions.Item("Number High").CurrentAnswer = oGlass.Questions.Item("Number High").Answers.Item(CInt(oGlass.Questions.Item("Ladder Count Head").CurrentFloatValue + oGlass.Questions.Item("Ladder Count Sill").CurrentFloatValue + 1))
                oGlass.Questions.Item("Number Wide").CurrentAnswer = oGlass.Questions.Item("Number Wide").Answers.Item(CInt(oGlass.Questions.Item("Ladder Count Left").CurrentFloatValue + oGlass.Questions.Item("Ladder Count Right").CurrentFloatValue + 1))
                oGlass.Questions.Item("Number High").Locked = True
                oGlass.Questions.Item("Number Wide").Locked = True
            End If


        Else

            With oGlass
                ' Every ladder type other than Empress hides the bar-spacing and per-side
                ' ladder-count questions. Their answers are still set below.
                .Questions.Item("First Bar Spacing").Visible = False
                .Questions.Item("Second Bar Spacing").Visible = False
                .Questions.Item("Ladder Count Sill").Visible = False
                .Questions.Item("Ladder Count Head").Visible = False
                .Questions.Item("Ladder Count Left").Visible = False
                .Questions.Item("Ladder Count Right").Visible = False
            End With

            ' Hide unavailable answers.
            If JoineryI.DivisionType = DivisionType.Prairie Or JoineryI.LadderType = LadderType.TopOnly_Prairie Then
                'added condition for TopOnly_Prairie

                'to take care of when both leader count has also both is selected
                If Not bFoundNewEng Then
                    Dim iLadder As LadderSegs
                    With oGlass
                        'Read the value from Ladder count Question
                        iLadder.LadderCount = CInt(.Questions.Item("Ladder Count").CurrentFloatValue)

                        oQuestion = oGlass.Questions.Item("Horizontal Bars")
                        If Not IsNothing(oQuestion) Then
                            If InStr(oQuestion.CurrentStringValue, "Bottom") > 0 Then iLadder.Sill = 1
                            If InStr(oQuestion.CurrentStringValue, "Top") > 0 Then iLadder.Head = 1
                        End If


                        oQuestion = oGlass.Questions.Item("Vertical Bars")
                        If Not IsNothing(oQuestion) Then
                            If InStr(oQuestion.CurrentStringValue, "Left") > 0 Then iLadder.LeftSide = 1
                            If InStr(oQuestion.CurrentStringValue, "Right") > 0 Then iLadder.RightSide = 1
                        End If


                        'Setting the Ldder count question based upon the set variables
                        .Questions.Item("Ladder Count Head").CurrentAnswer = .Questions.Item("Ladder Count Head").Answers.Item(iLadder.Head)
                        .Questions.Item("Ladder Count Sill").CurrentAnswer = .Questions.Item("Ladder Count Sill").Answers.Item(iLadder.Sill)
                        .Questions.Item("Ladder Count Left").CurrentAnswer = .Questions.Item("Ladder Count Left").Answers.Item(iLadder.LeftSide)
                        .Questions.Item("Ladder Count Right").CurrentAnswer = .Questions.Item("Ladder Count Right").Answers.Item(iLadder.RightSide)
                    End With
                End If
            Else
                ' Outside the prairie types, all four sides take the overall ladder count as their
                ' answer index.
                Dim iLadderCount As Integer
                With oGlass
                    'Read the value from Ladder count Question
                    iLadderCount = CInt(.Questions.Item("Ladder Count").CurrentFloatValue)


                    'Setting the Ladder count question based upon the set variables
                    .Questions.Item("Ladder Count Head").CurrentAnswer = .Questions.Item("Ladder Count Head").Answers.Item(iLadderCount)
                    .Questions.Item("Ladder Count Sill").CurrentAnswer = .Questions.Item("Ladder Count Sill").Answers.Item(iLadderCount)
                    .Questions.Item("Ladder Count Left").CurrentAnswer = .Questions.Item("Ladder Count Left").Answers.Item(iLadderCount)
                    .Questions.Item("Ladder Count Right").CurrentAnswer = .Questions.Item("Ladder Count Right").Answers.Item(iLadderCount)
                End With
            End If

        End If

        ' Frank ladder type
        If JoineryI.LadderType = LadderType.Frank Then
            ' The Frank type hides the bar and count questions and fixes the counts at the answers
            ' keyed "4" and "6". It shows the full-bar questions instead.
            oGlass.Questions.Item("Horizontal Bars").Visible = False
            oGlass.Questions.Item("Vertical Bars").Visible = False
            oGlass.Questions.Item("Number Wide").Visible = False
            oGlass.Questions.Item("Number Wide").CurrentAnswer = oGlass.Questions.Item("Number Wide").Answers.Item("4")
            oGlass.Questions.Item("Number High").Visible = False
            oGlass.Questions.Item("Number High").CurrentAnswer = oGlass.Questions.Item("Number High").Answers.Item("6")
            oGlass.Questions.Item("Grille Division Type").Visible = True

            oGlass.Questions.Item("Full Vertical Bar").Visible = True
            oGlass.Questions.Item("Full Horizontal Bar").Visible = True
        Else
            Try
                ' The full-bar questions may be absent. Any error from hiding them is swallowed.
                oGlass.Questions.Item("Full Vertical Bar").Visible = False
                oGlass.Questions.Item("Full Horizontal Bar").Visible = False
            Catch

            End Try
        End If
        'Start: Provision for Hiding and showing ' # and Hight orientation based on upper sash prairie type.
        If JoineryI.LadderType = LadderType.UpperSashPrairie Then
            ' Counts start at 1 wide and 2 high. Each side named by the bar answers adds 1. For
            ' example, "Left & Right" with "Top" gives 3 wide and 3 high.
            Dim _IDivision As Integer = 1
            Dim _IHightOrient As Integer = 2
            Dim _HorizontalBarValue, _VertiacalBarValue As String

            oQuestion = oGlass.Questions.Item("Horizontal Bars")
            If Not IsNothing(oQuestion) Then
                _HorizontalBarValue = oQuestion.CurrentStringValue
            End If
            oQuestion = oGlass.Questions.Item("Vertical Bars")
            If Not IsNothing(oQuestion) Then
                _VertiacalBarValue = oQuestion.CurrentStringValue
            End If
            If InStr(_VertiacalBarValue, "Left") > 0 Then
                _IDivision += 1
            End If
            If InStr(_VertiacalBarValue, "Right") > 0 Then
                _IDivision += 1
            End If
            If InStr(_HorizontalBarValue, "Top") > 0 Then
                _IHightOrient += 1
            End If
            If InStr(_HorizontalBarValue, "Bottom") > 0 Then
                _IHightOrient += 1
            End If

            'Checking was added here because of the weird list coming for upper sash prairie during openning the window in project maneger
            Select Case JoineryI.NumberHighReference
                ' Bar-referenced counts are one below opening counts, so one is subtracted in each
                ' direction when the reference is Number_Of_Bars.
                Case WideHighReference.Number_Of_Bars
                    _IHightOrient -= 1
                Case Else
            End Select

            Select Case JoineryI.NumberWideReference
                Case WideHighReference.Number_Of_Bars
                    _IDivision -= 1
                Case Else
            End Select

            oQuestion = oGlass.Questions.Item("Number Wide")
            If Not IsNothing(oQuestion) Then
                ' The count is applied by string key. The answer list must contain that value as a
                ' key.
                oQuestion.CurrentAnswer = oQuestion.Answers.Item(_IDivision.ToString)
            End If
            oQuestion = oGlass.Questions.Item("Number High")
            If Not IsNothing(oQuestion) Then
                oQuestion.CurrentAnswer = oQuestion.Answers.Item(_IHightOrient.ToString)
            End If

            SetDOSizeVisibility(JoineryI.DoSizing) 'This is used for doing the visibility of divison starts

        End If
        'End

        SetBringThroughVisibility(oGlass, bValid)
        ' Reset the visibility of Spec/BT - since other locations can be
        '   copied from this location and found back to this location, you
        '   may have to reset the visibility of Spec/BT after the Bring
        '   through location changes.
        SetSpecifyVisibility(oGlass)
        ' Runs after all the visibility changes above, so that the current answers are checked
        ' against the final visible set.
        ValidateCurrentAnswers(oGlass)


        ' When every daylight opening is the same, only the first lite keeps its questions
        ' visible. Every other lite is hidden entirely.
        If JoineryI.AllDOsSame Then
            If Not (oGlass.StartX = glass(0).StartX And oGlass.StartY = glass(0).StartY) Then
                For Each oQuestion In oGlass.Questions
                    oQuestion.Visible = False
                Next
            End If
        End If
        ' Last of all, every question in the pattern's own Questions collection is hidden,
        ' whatever branch ran before.
        For Each oQuestion In Questions
            oQuestion.Visible = False
        Next

    End Sub
#End Region ' Sub-Client Methods
#End Region ' Client Methods
#End Region ' Sub routines

End Class ' GP5
