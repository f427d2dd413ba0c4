' Recomputes a glass's grille spacing answers (the Vertical, Lower Vertical and Horizontal Specify
' questions) after an answer changes, keeping the spaces marked as fixed and sharing what is left
' of the opening equally among the rest. ValidateSpecifyOptions reads each space's fixed state
' from the matching Changed question into a Boolean array and clears those flags when the division
' type or bar counts change. It then marks the just-edited space as fixed and applies presets for
' the ladder type. Next it turns every answer into a daylight width according to Custom Specify
' Type, fills the free spaces, turns the widths back into that form, and writes both values and
' flags to the questions. When every space of a ladder ends up fixed, it clears that ladder's
' flags and calls itself again, so the recount keeps only what the reset rules, the edited
' question and the presets fix.
Imports ZALDETIA.Interface.Grille
Imports WeltaRia.CADView
Imports System.Math

Partial Public Class GP5
    Inherits clsGrillePattern

#Region " Specify Validation "
    ''' <summary>
    ''' oChangedQ is the question whose answer just changed; oPrevChangedQ is compared as that
    ''' question's earlier answer. With both left as Nothing, no flag reset is triggered by an edit
    ''' and no space is fixed by an edit, so only the division-type rule and the ladder presets
    ''' decide which spaces are fixed.
    ''' </summary>
    Private Sub ValidateSpecifyOptions( _
        ByVal oGlass As Glass, _
        Optional ByVal oChangedQ As Question = Nothing, _
        Optional ByVal oPrevChangedQ As Question = Nothing)

        ' Half of iRegularBarWidth is taken off prairie sizes further down, so a size measured to
        ' a bar's edge becomes one measured to its centreline. It stays 0 for Equal_CenterLines
        ' and for any division type not listed below.
        Dim iRegularBarWidth!
        Dim iTotalBarWidth!, iTotalBarHeight!, i%, iIndex%, iIndex2%, iIndex3%, iTotal!, iMathArray!
        Dim iTotalBarWidthRT!, iTotalBarHeightRT!, iMissingBarWidth!, iMissingBarHeight!
        Dim iMissingWidth!, iMissingHeight!
        Dim bDaylightNumberWide!, bDaylightNumberHigh!
        Dim bSpecifyCL() As Boolean, bSpecifyCL_Horizontal() As Boolean, bSpecifyCL_Vertical() As Boolean
        Dim bSpecifyCL_Lower_Vertical() As Boolean
        Dim fSpecifyDist() As Single, iRegForStartSpace As Integer, iMathArray3() As Single
        Dim iMathArray4() As Single, strLadderBackendName$ = ""
        Dim fMissingWidth() As Single, lcFirstBarSpacing_RT!
        Dim iForNumOfSpaces As Integer, bRevalHorizontal As Boolean, bRevalVertical As Boolean
        Dim bRevalLowerVertical As Boolean, g As Glass
        Dim iMathGroup() As Single, iTrueCount%, fSpaceSize!, iLadderOrControl%
        Dim fVertBarTotal!, fHorzBarTotal!, fVertMathTotal!, fHorzMathTotal!
        Dim bCSOG As Boolean, bCSOE As Boolean
        Dim currentMissingVal As Single

        If JoineryI.DivisionType = DivisionType.Equal_CenterLines Then
            iRegularBarWidth = 0
        ElseIf JoineryI.DivisionType = DivisionType.Equal_Daylights Then
            iRegularBarWidth = Grilleapp.BarThickness
        ElseIf JoineryI.DivisionType = DivisionType.Prairie Then
            iRegularBarWidth = Grilleapp.BarThickness
        End If

        ' In the math below, the first output of GetDOWidth/GetDOHeight is used as the start
        ' coordinate of the glass's daylight opening and the second as its span. For example, a
        ' left start of 2 and a width of 36 put the opening's right edge at 38.
        GetDOWidth(oGlass, window, iMissingWidth, iTotalBarWidth, JoineryI)
        GetDOHeight(oGlass, window, iMissingHeight, iTotalBarHeight, JoineryI)

        ' Arrays declared without bounds start as Nothing, so this gives each flag array a single
        ' element. Each one is re-dimensioned to its real space count further down.
        If bSpecifyCL_Vertical Is Nothing Or bSpecifyCL_Horizontal Is Nothing Or bSpecifyCL_Lower_Vertical Is Nothing Then
            ReDim bSpecifyCL_Vertical(0)
            ReDim bSpecifyCL_Horizontal(0)
            ReDim bSpecifyCL_Lower_Vertical(0)
        End If

        ' By the way they are used, iIndex, iIndex2 and iIndex3 are the number of upper vertical,
        ' horizontal and lower vertical spaces. The flag and value arrays are sized to these
        ' counts and used from index 1, so slot 0 is never read as a space.
        GetDivisionWideHigh(oGlass, iIndex, iIndex2, iIndex3)

        ' Space i lies between bar i-2 and bar i-1 of these zero-based thickness arrays. The first
        ' space only touches bar 0, and the last space only touches bar i-2.
        fSpecifyDist = getBarthickness(oGlass, "Vertical", iIndex, False)
        fMissingWidth = getBarthickness(oGlass, "Horizontal", iIndex2, False)
        ' Assigning an array copies the reference, so iMathArray3 and fSpecifyDist are the same
        ' array, as are iMathArray4 and fMissingWidth. Zeroing them for Equal_CenterLines
        ' therefore zeroes both names, and every half-bar term below becomes 0 in that mode.
        iMathArray3 = fSpecifyDist
        iMathArray4 = fMissingWidth

        If JoineryI.DivisionType = DivisionType.Equal_CenterLines Then
            For i = 0 To UBound(iMathArray3)
                iMathArray3(i) = 0
            Next
            For i = 0 To UBound(iMathArray4)
                iMathArray4(i) = 0
            Next
        End If

        ' fVertMathTotal and fHorzMathTotal are the bar thickness subtracted from the opening
        ' before the free space is shared out. Because the arrays are shared, each pair of totals
        ' is equal.
        fVertBarTotal = TotalBarWidths(fSpecifyDist)
        fHorzBarTotal = TotalBarWidths(fMissingWidth)
        fVertMathTotal = TotalBarWidths(iMathArray3)
        fHorzMathTotal = TotalBarWidths(iMathArray4)

        ' g is the last glass of the window; its opening gives the right-hand margin used for
        ' bDaylightNumberWide.
        g = window.Glass(window.Glass.Count - 1)

        ' The argument order is swapped compared with the calls above: iTotalBarWidthRT receives
        ' the last glass's opening start and iMissingBarWidth its span.
        GetDOWidth(g, window, iTotalBarWidthRT, iMissingBarWidth, JoineryI)
        GetDOHeight(g, window, iTotalBarHeightRT, iMissingBarHeight, JoineryI)

        ' The prairie size is measured from the unit's edge, so half a bar and the frame margin
        ' between the opening's far edge and the window's far edge are taken off. Example: window
        ' height 40, StartY 0, opening start 2, span 36 gives a margin of 40 - 38 = 2. With size 4
        ' and bar 1, the result is 4 - 0.5 - 2 = 1.5.
        bDaylightNumberHigh = JoineryI.Prairie_Craftsman_Size - iRegularBarWidth / 2 - (window.Height - (iMissingHeight - window.StartY + iTotalBarHeight))
        bDaylightNumberWide = JoineryI.Prairie_Craftsman_Size - iRegularBarWidth / 2 - (window.Width - (iTotalBarWidthRT - window.StartX + iMissingBarWidth))

        ' If the right-hand margin makes the width value negative, the left offset iMissingWidth
        ' is tried instead. If that is also negative, the height-based value is used.
        If bDaylightNumberWide < 0 Then
            bDaylightNumberWide = JoineryI.Prairie_Craftsman_Size - iRegularBarWidth / 2 - iMissingWidth
            If bDaylightNumberWide < 0 Then
                bDaylightNumberWide = bDaylightNumberHigh
            End If
        End If

        ' Kept under a second name because the UpperSashPrairie preset uses it for horizontal
        ' space 2.
        lcFirstBarSpacing_RT = bDaylightNumberWide

        ' Flipping Custom Specify Type between the two daylight forms, or flipping Custom Specify
        ' Direction between top-to-bottom and bottom-to-top, reverses how horizontal spaces are
        ' numbered. The fixed flags are therefore mirrored so they stay on the same physical
        ' spaces.
        If Not oChangedQ Is Nothing AndAlso (oChangedQ.BackendName = "Custom Specify Type" Or oChangedQ.BackendName = "Custom Specify Direction") Then
            If Not IsNothing(oPrevChangedQ) Then
                Dim bCoordinateSwitch As Boolean = False
                If oChangedQ.CurrentStringValue = "Daylight Opening (Left to Right, Top to Bottom)" _
                And oPrevChangedQ.CurrentStringValue = "Daylight Opening" Then
                    bCoordinateSwitch = True
                ElseIf oChangedQ.CurrentStringValue = "Daylight Opening" _
                And oPrevChangedQ.CurrentStringValue = "Daylight Opening (Left to Right, Top to Bottom)" Then
                    bCoordinateSwitch = True
                ElseIf oChangedQ.BackendName = "Custom Specify Direction" Then
                    If (InStr(oChangedQ.CurrentStringValue, "Top to Bottom") > 0 And InStr(oPrevChangedQ.CurrentStringValue, "Bottom to Top") > 0) _
                    Or (InStr(oPrevChangedQ.CurrentStringValue, "Top to Bottom") > 0 And InStr(oChangedQ.CurrentStringValue, "Bottom to Top") > 0) Then
                        bCoordinateSwitch = True
                    End If
                End If
                If bCoordinateSwitch Then
                    Dim bCoordSwitch_H() As Boolean
                    ' The two CL Coordinates types (Baseline and Unit) carry one fewer horizontal
                    ' entry than the other types, so the temporary array is one slot shorter for
                    ' them.
                    If oGlass.Questions("Custom Specify Type").CurrentStringValue = "CL Coordinates from OS Glass (Baseline)" _
                    Or oGlass.Questions("Custom Specify Type").CurrentStringValue = "CL Coordinates from OS Unit" Then
                        ReDim bCoordSwitch_H(iIndex2 - 1)
                    Else
                        ReDim bCoordSwitch_H(iIndex2)
                    End If
                    ' Flags whose question is missing stay False in the copy and are mirrored as
                    ' False.
                    For i = 1 To UBound(bCoordSwitch_H)
                        If Not oGlass.Questions.Item("Horizontal Changed " & i) Is Nothing Then
                            If oGlass.Questions.Item("Horizontal Changed " & i).CurrentStringValue = "True" Then
                                bCoordSwitch_H(i) = True
                            Else
                                bCoordSwitch_H(i) = False
                            End If
                        End If
                    Next
                    ' Each flag is written from the opposite end of the copy. With UBound 3:
                    ' question 1 gets slot 3, question 2 gets slot 2, and question 3 gets slot 1.
                    ' Reading everything first is required, because mirroring in place would
                    ' overwrite flags before they are read.
                    For i = 1 To UBound(bCoordSwitch_H)
                        If Not oGlass.Questions.Item("Horizontal Changed " & i) Is Nothing Then
                            oGlass.Questions.Item("Horizontal Changed " & i).CurrentStringValue = bCoordSwitch_H(UBound(bCoordSwitch_H) - (i - 1)).ToString
                        End If
                    Next
                    ' Called only after the mirrored flags are in the questions, so
                    ' SetSpecifyValues sees the new numbering.
                    SetSpecifyValues(oGlass)
                End If
            End If
        End If

        '   VERTICAL VAR
        bRevalVertical = False
        ' InStr returns 0 when the text is absent, so this branch covers any division type without
        ' "Specify". In that case every vertical space is freed, unless the joinery forces custom
        ' specify. Under a Specify type, the flags are cleared only when Number Wide changes or
        ' Horizontal Bars switches to or from "None".
        If InStr(oGlass.Questions.Item("Grille Division Type").CurrentStringValue, "Specify") <= 0 Then
            If JoineryI.AlwaysUseCustomSpecify = False Then
                bRevalVertical = True
            End If
        Else
            If Not oChangedQ Is Nothing Then
                If oChangedQ.BackendName = "Number Wide" Then
                    bRevalVertical = True
                ElseIf oChangedQ.BackendName = "Horizontal Bars" _
                AndAlso (oChangedQ.CurrentStringValue = "None" OrElse (Not oPrevChangedQ Is Nothing AndAlso oPrevChangedQ.CurrentStringValue = "None")) Then
                    bRevalVertical = True
                End If
            End If
        End If

        ' ReDim discards the array loaded above and starts all vertical flags as False, sized
        ' 0..iIndex.
        ReDim bSpecifyCL_Vertical(iIndex)
        If bRevalVertical = True Then
            i = 1
            ' Walks the numbered Changed questions until the first missing number. It may clear
            ' more questions than iIndex if more exist.
            Do While Not oGlass.Questions.Item("Vertical Changed " & i) Is Nothing
                oGlass.Questions.Item("Vertical Changed " & i).CurrentStringValue = "False"
                i += 1
            Loop
        End If

        ' Questions absent for a space leave that flag False.
        For i = 1 To UBound(bSpecifyCL_Vertical)
            If Not oGlass.Questions.Item("Vertical Changed " & i) Is Nothing Then
                If oGlass.Questions("Vertical Changed " & i).CurrentStringValue = "True" Then
                    bSpecifyCL_Vertical(i) = True
                Else
                    bSpecifyCL_Vertical(i) = False
                End If
            End If
        Next

        ' LOWER VERTICAL
        bRevalLowerVertical = False
        ' Same rule for the lower ladder, keyed on Lower Number Wide instead of Number Wide.
        If InStr(oGlass.Questions.Item("Grille Division Type").CurrentStringValue, "Specify") <= 0 Then
            If JoineryI.AlwaysUseCustomSpecify = False Then
                bRevalLowerVertical = True
            End If
        Else
            If Not oChangedQ Is Nothing Then
                If oChangedQ.BackendName = "Lower Number Wide" Then
                    bRevalLowerVertical = True
                ElseIf oChangedQ.BackendName = "Horizontal Bars" _
                AndAlso (oChangedQ.CurrentStringValue = "None" OrElse (Not oPrevChangedQ Is Nothing AndAlso oPrevChangedQ.CurrentStringValue = "None")) Then
                    bRevalLowerVertical = True
                End If

            End If
        End If

        ReDim bSpecifyCL_Lower_Vertical(iIndex3)
        If bRevalLowerVertical = True Then
            i = 1
            Do While Not oGlass.Questions.Item("Lower Vertical Changed " & i) Is Nothing
                oGlass.Questions.Item("Lower Vertical Changed " & i).CurrentStringValue = "False"
                i += 1
            Loop
        End If

        For i = 1 To UBound(bSpecifyCL_Lower_Vertical)
            If Not (oGlass.Questions.Item("Lower Vertical Changed " & i) Is Nothing) Then
                If oGlass.Questions("Lower Vertical Changed " & i).CurrentStringValue = "True" Then
                    bSpecifyCL_Lower_Vertical(i) = True
                Else
                    bSpecifyCL_Lower_Vertical(i) = False
                End If
            End If
        Next

        ' HORIZONTAL
        bRevalHorizontal = False
        ' Horizontal flags reset on a Number High change or when Vertical Bars switches to or from
        ' "None", mirroring the vertical rule.
        If InStr(oGlass.Questions.Item("Grille Division Type").CurrentStringValue, "Specify") <= 0 Then
            If JoineryI.AlwaysUseCustomSpecify = False Then
                bRevalHorizontal = True
            End If
        Else
            If Not oChangedQ Is Nothing Then
                If oChangedQ.BackendName = "Number High" Then
                    bRevalHorizontal = True
                ElseIf oChangedQ.BackendName = "Vertical Bars" _
                AndAlso (oChangedQ.CurrentStringValue = "None" OrElse (Not oPrevChangedQ Is Nothing AndAlso oPrevChangedQ.CurrentStringValue = "None")) Then
                    bRevalHorizontal = True
                End If

            End If
        End If

        ReDim bSpecifyCL_Horizontal(iIndex2)
        If bRevalHorizontal = True Then
            i = 1
            Do While Not oGlass.Questions.Item("Horizontal Changed " & i) Is Nothing
                oGlass.Questions.Item("Horizontal Changed " & i).CurrentStringValue = "False"
                i += 1
            Loop
        End If

        For i = 1 To UBound(bSpecifyCL_Horizontal)
            If Not oGlass.Questions.Item("Horizontal Changed " & i) Is Nothing Then
                If oGlass.Questions("Horizontal Changed " & i).CurrentStringValue = "True" Then
                    bSpecifyCL_Horizontal(i) = True
                Else
                    bSpecifyCL_Horizontal(i) = False
                End If
            End If
        Next

        ' The space whose Specify answer was just edited is always fixed, so the remaining space
        ' is shared around it rather than overwriting the user's entry.
        If Not oChangedQ Is Nothing Then
            ' "Lower Vertical" is tested first because those names also contain "Vertical".
            ' Without this order, a lower edit would be searched among the upper questions.
            If InStr(oChangedQ.BackendName, "Lower Vertical") > 0 Then
                i = 1
                Do While Not oGlass.Questions.Item("Lower Vertical Specify " & i) Is Nothing
                    If "Lower Vertical Specify " & i = oChangedQ.BackendName Then
                        bSpecifyCL_Lower_Vertical(i) = True
                        Exit Do
                    End If
                    i += 1
                Loop
            ElseIf InStr(oChangedQ.BackendName, "Vertical") > 0 Then
                i = 1
                Do While Not oGlass.Questions.Item("Vertical Specify " & i) Is Nothing
                    If "Vertical Specify " & i = oChangedQ.BackendName Then
                        bSpecifyCL_Vertical(i) = True
                        Exit Do
                    End If
                    i += 1
                Loop
            End If

            ' A separate If, not ElseIf, because horizontal names never contain "Vertical", so at
            ' most one branch matches. The walk stops at the first missing question if no number
            ' matches.
            If InStr(oChangedQ.BackendName, "Horizontal") > 0 Then
                i = 1
                Do While Not oGlass.Questions.Item("Horizontal Specify " & i) Is Nothing
                    If "Horizontal Specify " & i = oChangedQ.BackendName Then
                        bSpecifyCL_Horizontal(i) = True
                        Exit Do
                    End If
                    i += 1
                Loop
            End If
        End If


        ' Ladder presets apply only when custom specify is not forced and the division type is not
        ' exactly "Custom Specify". They overwrite answers and flags decided above.
        If JoineryI.AlwaysUseCustomSpecify = False Then
            ' Empress fixes the outer spaces on the left and right. For example, with iIndex 7,
            ' Ladder Count Left 2 and bars on both sides: space 1 gets First Bar Spacing, 2 gets
            ' Second, 3 is freed, 4 to 6 get Second, and 7 gets First. The right side also counts
            ' from Ladder Count Left.
            If JoineryI.LadderType = LadderType.Empress And oGlass.Questions("Grille Division Type").CurrentStringValue <> "Custom Specify" Then
                oGlass.Questions("Custom Specify Type").CurrentAnswer = oGlass.Questions("Custom Specify Type").Answers("Daylight Opening")
                For i = 1 To iIndex
                    If InStr(oGlass.Questions.Item("Vertical Bars").CurrentStringValue, "Left") > 0 And i = 1 Then
                        oGlass.Questions.Item("Vertical Specify " & i).CurrentFloatValue = oGlass.Questions("First Bar Spacing").CurrentFloatValue
                        bSpecifyCL_Vertical(i) = True
                    ElseIf InStr(oGlass.Questions.Item("Vertical Bars").CurrentStringValue, "Left") > 0 And i <= oGlass.Questions("Ladder Count Left").CurrentFloatValue Then
                        oGlass.Questions.Item("Vertical Specify " & i).CurrentFloatValue = oGlass.Questions("Second Bar Spacing").CurrentFloatValue
                        bSpecifyCL_Vertical(i) = True
                    ElseIf i = oGlass.Questions("Ladder Count Left").CurrentFloatValue + 1 Then
                        If oGlass.Questions("Grille Division Type").CurrentStringValue <> "Custom Specify" Then
                            bSpecifyCL_Vertical(i) = False
                        End If
                    ElseIf InStr(oGlass.Questions.Item("Vertical Bars").CurrentStringValue, "Right") > 0 And i = iIndex Then
                        oGlass.Questions.Item("Vertical Specify " & i).CurrentFloatValue = oGlass.Questions("First Bar Spacing").CurrentFloatValue
                        bSpecifyCL_Vertical(i) = True
                    ElseIf InStr(oGlass.Questions.Item("Vertical Bars").CurrentStringValue, "Right") > 0 And i > oGlass.Questions("Ladder Count Left").CurrentFloatValue + 1 And i <= iIndex Then
                        oGlass.Questions.Item("Vertical Specify " & i).CurrentFloatValue = oGlass.Questions("Second Bar Spacing").CurrentFloatValue
                        bSpecifyCL_Vertical(i) = True
                    ElseIf oGlass.Questions("Grille Division Type").CurrentStringValue <> "Custom Specify" Then
                        bSpecifyCL_Vertical(i) = False
                    End If
                Next
            ElseIf JoineryI.LadderType = LadderType.Frank And oGlass.Questions("Grille Division Type").CurrentStringValue <> "Custom Specify" Then
                ' Frank fixes only the end spaces at the prairie size and also writes their
                ' Changed questions. Other spaces keep the flags loaded above.
                For i = 1 To iIndex
                    If InStr(oGlass.Questions.Item("Vertical Bars").CurrentStringValue, "Left") > 0 And i = 1 Then
                        oGlass.Questions.Item("Vertical Specify " & i).CurrentFloatValue = JoineryI.Prairie_Craftsman_Size
                        oGlass.Questions.Item("Vertical Changed " & i).CurrentStringValue = "TRUE"
                        bSpecifyCL_Vertical(i) = True
                    ElseIf InStr(oGlass.Questions.Item("Vertical Bars").CurrentStringValue, "Right") > 0 And i = iIndex Then
                        oGlass.Questions.Item("Vertical Specify " & i).CurrentFloatValue = JoineryI.Prairie_Craftsman_Size
                        oGlass.Questions.Item("Vertical Changed " & i).CurrentStringValue = "TRUE"
                        bSpecifyCL_Vertical(i) = True
                    ElseIf oGlass.Questions("Grille Division Type").CurrentStringValue <> "Custom Specify" Then

                    End If
                Next
            ElseIf (JoineryI.DivisionType = DivisionType.Prairie _
            And (JoineryI.LadderType <> LadderType.TopOnly And JoineryI.LadderType <> LadderType.NewEngland)) _
            And oGlass.Questions("Grille Division Type").CurrentStringValue <> "Custom Specify" Then
                ' Plain prairie ladders other than TopOnly and NewEngland fix the first and last
                ' vertical space at the prairie size and free the rest.
                For i = 1 To iIndex
                    If InStr(oGlass.Questions.Item("Vertical Bars").CurrentStringValue, "Left") > 0 And i = 1 Then
                        oGlass.Questions.Item("Vertical Specify " & i).CurrentFloatValue = JoineryI.Prairie_Craftsman_Size
                        ' UpperSashPrairie replaces the prairie size with the daylight-adjusted
                        ' width computed near the top, right after the plain size is written.
                        Select Case JoineryI.LadderType
                            Case LadderType.UpperSashPrairie
                                oGlass.Questions.Item("Vertical Specify " & i).CurrentFloatValue = bDaylightNumberWide
                        End Select
                        bSpecifyCL_Vertical(i) = True
                    ElseIf InStr(oGlass.Questions.Item("Vertical Bars").CurrentStringValue, "Right") > 0 And i = iIndex Then
                        oGlass.Questions.Item("Vertical Specify " & i).CurrentFloatValue = JoineryI.Prairie_Craftsman_Size
                        Select Case JoineryI.LadderType
                            Case LadderType.UpperSashPrairie
                                oGlass.Questions.Item("Vertical Specify " & i).CurrentFloatValue = bDaylightNumberWide
                        End Select
                        bSpecifyCL_Vertical(i) = True
                    ElseIf oGlass.Questions("Grille Division Type").CurrentStringValue <> "Custom Specify" Then
                        bSpecifyCL_Vertical(i) = False
                    End If
                Next

            End If
        End If

        If JoineryI.AlwaysUseCustomSpecify = False Then
            ' Horizontal Empress preset: the same pattern as the vertical one, using Bottom/Top
            ' and Ladder Count Sill.
            If JoineryI.LadderType = LadderType.Empress And oGlass.Questions("Grille Division Type").CurrentStringValue <> "Custom Specify" Then
                oGlass.Questions("Custom Specify Type").CurrentAnswer = oGlass.Questions("Custom Specify Type").Answers("Daylight Opening")
                For i = 1 To iIndex2
                    If InStr(oGlass.Questions.Item("Horizontal Bars").CurrentStringValue, "Bottom") > 0 And i = 1 Then
                        oGlass.Questions.Item("Horizontal Specify " & i).CurrentFloatValue = oGlass.Questions("First Bar Spacing").CurrentFloatValue
                        bSpecifyCL_Horizontal(i) = True
                    ElseIf InStr(oGlass.Questions.Item("Horizontal Bars").CurrentStringValue, "Bottom") > 0 And i <= oGlass.Questions("Ladder Count Sill").CurrentFloatValue Then
                        oGlass.Questions.Item("Horizontal Specify " & i).CurrentFloatValue = oGlass.Questions("Second Bar Spacing").CurrentFloatValue
                        bSpecifyCL_Horizontal(i) = True
                    ElseIf i = oGlass.Questions("Ladder Count Sill").CurrentFloatValue + 1 Then
                        If oGlass.Questions("Grille Division Type").CurrentStringValue <> "Custom Specify" Then
                            bSpecifyCL_Horizontal(i) = False
                        End If
                    ElseIf InStr(oGlass.Questions.Item("Horizontal Bars").CurrentStringValue, "Top") > 0 And i = iIndex2 Then
                        oGlass.Questions.Item("Horizontal Specify " & i).CurrentFloatValue = oGlass.Questions("First Bar Spacing").CurrentFloatValue
                        bSpecifyCL_Horizontal(i) = True
                    ElseIf InStr(oGlass.Questions.Item("Horizontal Bars").CurrentStringValue, "Top") > 0 And i > oGlass.Questions("Ladder Count Sill").CurrentFloatValue + 1 And i <= iIndex2 Then
                        oGlass.Questions.Item("Horizontal Specify " & i).CurrentFloatValue = oGlass.Questions("Second Bar Spacing").CurrentFloatValue
                        bSpecifyCL_Horizontal(i) = True
                    ElseIf oGlass.Questions("Grille Division Type").CurrentStringValue <> "Custom Specify" Then
                        bSpecifyCL_Horizontal(i) = False
                    End If
                Next
            ElseIf JoineryI.DivisionType = DivisionType.Prairie _
            And (JoineryI.LadderType = LadderType.TopOnly Or JoineryI.LadderType = LadderType.NewEngland) _
            And oGlass.Questions("Grille Division Type").CurrentStringValue <> "Custom Specify" Then
                ' TopOnly and NewEngland fix only horizontal space 1 and free every other space.
                ' Its value depends on where the prairie size is measured from and to.
                oGlass.Questions("Custom Specify Type").CurrentAnswer = oGlass.Questions("Custom Specify Type").Answers("Daylight Opening")
                For i = 1 To iIndex2
                    If i = 1 Then
                        Select Case JoineryI.Prairie_Craftsman_StartEndPoint
                            Case Prairie_Craftsman_StartEndPoints.DaylightOpening_DaylightOpening
                                ' Example: opening height 30, Grille Bar Spacing 5, bar 1 gives 30
                                ' - 5 - 1 = 24. DaylightOpening_CenterOfBar below takes only half
                                ' the bar, giving 24.5.
                                oGlass.Questions.Item("Horizontal Specify " & i).CurrentFloatValue = iTotalBarHeight - oGlass.Questions("Grille Bar Spacing").CurrentFloatValue - fMissingWidth(i - 1)
                            Case Prairie_Craftsman_StartEndPoints.OutsideUnit_CenterOfBar
                                Dim preGlass!
                                ' preGlass is the bar centre measured down from the window's far
                                ' edge. When it falls inside this glass's opening, it is made
                                ' relative to the opening start. Otherwise the glass's own opening
                                ' height is used.
                                preGlass = window.StartY + window.Height - oGlass.Questions("Grille Bar Spacing").CurrentFloatValue - fMissingWidth(i - 1) / 2
                                If preGlass > oGlass.DOStartY And preGlass < oGlass.DOStartY + oGlass.DOHeight Then
                                    oGlass.Questions.Item("Horizontal Specify " & i).CurrentFloatValue = window.StartY + window.Height - oGlass.Questions("Grille Bar Spacing").CurrentFloatValue - iMissingHeight - fMissingWidth(i - 1) / 2
                                Else
                                    oGlass.Questions.Item("Horizontal Specify " & i).CurrentFloatValue = oGlass.DOHeight - oGlass.Questions("Grille Bar Spacing").CurrentFloatValue - fMissingWidth(i - 1) / 2
                                End If
                            Case Prairie_Craftsman_StartEndPoints.DaylightOpening_CenterOfBar
                                oGlass.Questions.Item("Horizontal Specify " & i).CurrentFloatValue = iTotalBarHeight - oGlass.Questions("Grille Bar Spacing").CurrentFloatValue - fMissingWidth(i - 1) / 2
                            Case Prairie_Craftsman_StartEndPoints.ActualGlass_CenterOfBar
                                ' Measured from the glass's far edge, then shifted by the gap
                                ' between the opening start and the glass start.
                                oGlass.Questions.Item("Horizontal Specify " & i).CurrentFloatValue = oGlass.Height - oGlass.Questions("Grille Bar Spacing").CurrentFloatValue - fMissingWidth(i - 1) / 2 - (iMissingHeight - oGlass.StartY)
                        End Select
                        bSpecifyCL_Horizontal(i) = True
                    Else
                        bSpecifyCL_Horizontal(i) = False
                    End If
                Next
            ElseIf JoineryI.LadderType = LadderType.Frank And oGlass.Questions("Grille Division Type").CurrentStringValue <> "Custom Specify" Then
                ' Horizontal Frank preset: bottom and top end spaces at the prairie size, flagged
                ' "TRUE". Other spaces keep their flags.
                oGlass.Questions("Custom Specify Type").CurrentAnswer = oGlass.Questions("Custom Specify Type").Answers("Daylight Opening")
                For i = 1 To iIndex2
                    If InStr(oGlass.Questions.Item("Horizontal Bars").CurrentStringValue, "Bottom") > 0 And i = 1 Then
                        oGlass.Questions.Item("Horizontal Specify " & i).CurrentFloatValue = JoineryI.Prairie_Craftsman_Size
                        oGlass.Questions.Item("Horizontal Changed " & i).CurrentStringValue = "TRUE"
                        bSpecifyCL_Horizontal(i) = True
                    ElseIf InStr(oGlass.Questions.Item("Horizontal Bars").CurrentStringValue, "Top") > 0 And i = iIndex2 Then
                        oGlass.Questions.Item("Horizontal Specify " & i).CurrentFloatValue = JoineryI.Prairie_Craftsman_Size
                        oGlass.Questions.Item("Horizontal Changed " & i).CurrentStringValue = "TRUE"
                        bSpecifyCL_Horizontal(i) = True
                    ElseIf oGlass.Questions("Grille Division Type").CurrentStringValue <> "Custom Specify" Then

                    End If
                Next
            ElseIf JoineryI.DivisionType = DivisionType.Prairie And oGlass.Questions("Grille Division Type").CurrentStringValue <> "Custom Specify" _
            Or JoineryI.LadderType = LadderType.UpperSashPrairie Or JoineryI.LadderType = LadderType.TopOnly_Prairie Then
                ' And binds tighter than Or, so UpperSashPrairie and TopOnly_Prairie enter this
                ' branch whatever the division type text is. The Prairie division type enters only
                ' when the type is not "Custom Specify".
                oGlass.Questions("Custom Specify Type").CurrentAnswer = oGlass.Questions("Custom Specify Type").Answers("Daylight Opening")
                If JoineryI.LadderType = LadderType.UpperSashPrairie Then
                    For i = 1 To iIndex2
                        Dim grillebarspacing As Question = oGlass.Questions.Item("Grille Bar Spacing")
                        Dim grillebarspacingvalue As Single

                        If (IsNothing(grillebarspacing) = False) Then
                            grillebarspacingvalue = grillebarspacing.CurrentFloatValue
                        End If

                        If i = 1 Then
                            ' Space 1 sits at the checkrail: window height minus Checkrail
                            ' Spacing, minus half a bar, minus the opening start.
                            oGlass.Questions.Item("Horizontal Specify " & i).CurrentFloatValue = window.Height - oGlass.Questions("Checkrail Spacing").CurrentFloatValue - iRegularBarWidth / 2 - iMissingHeight
                            bSpecifyCL_Horizontal(i) = True
                        ElseIf i = 2 And InStr(oGlass.Questions.Item("Horizontal Bars").CurrentStringValue, "Bottom") > 0 Then
                            ' When iIndex2 is 2, this test wins over the Top test below, so space
                            ' 2 takes the width-based value.
                            oGlass.Questions.Item("Horizontal Specify " & i).CurrentFloatValue = lcFirstBarSpacing_RT
                            bSpecifyCL_Horizontal(i) = True
                        ElseIf i = iIndex2 And InStr(oGlass.Questions.Item("Horizontal Bars").CurrentStringValue, "Top") > 0 Then
                            oGlass.Questions.Item("Horizontal Specify " & i).CurrentFloatValue = bDaylightNumberHigh
                            bSpecifyCL_Horizontal(i) = True
                        ElseIf oGlass.Questions("Grille Division Type").CurrentStringValue <> "Custom Specify" Then
                            bSpecifyCL_Horizontal(i) = False
                        End If
                    Next
                Else
                    ' The other prairie ladders fix the bottom and top spaces at the prairie size.
                    For i = 1 To iIndex2
                        If InStr(oGlass.Questions.Item("Horizontal Bars").CurrentStringValue, "Bottom") > 0 And i = 1 Then
                            oGlass.Questions.Item("Horizontal Specify " & i).CurrentFloatValue = JoineryI.Prairie_Craftsman_Size
                            bSpecifyCL_Horizontal(i) = True
                        ElseIf InStr(oGlass.Questions.Item("Horizontal Bars").CurrentStringValue, "Top") > 0 And i = iIndex2 Then
                            oGlass.Questions.Item("Horizontal Specify " & i).CurrentFloatValue = JoineryI.Prairie_Craftsman_Size
                            bSpecifyCL_Horizontal(i) = True
                        ElseIf oGlass.Questions("Grille Division Type").CurrentStringValue <> "Custom Specify" Then
                            bSpecifyCL_Horizontal(i) = False
                        End If
                    Next
                End If
            End If
        End If

        ' Custom Specify Type chooses how each answer is measured: as a daylight width, or as
        ' centreline coordinates from the glass or unit edge.
        Dim strCoordType$ = oGlass.Questions.Item("Custom Specify Type").CurrentStringValue
        Dim strCoordDirection$
        If Not oGlass.Questions.Item("Custom Specify Direction") Is Nothing Then

            strCoordDirection = oGlass.Questions.Item("Custom Specify Direction").CurrentStringValue
        Else

            ' Without a direction question, the direction is implied by the type. Only the
            ' top-to-bottom daylight type counts downward.
            strCoordDirection = "Left to Right, Bottom to Top"
            If strCoordType = "Daylight Opening (Left to Right, Top to Bottom)" Then
                strCoordDirection = "Left to Right, Top to Bottom"
            End If
        End If

        Select Case strCoordType
            Case "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)", "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)"
                ' Pass 0 handles the upper vertical ladder and pass 1 the lower one. Both passes
                ' use the upper opening width and bar total.
                For iLadderOrControl = 0 To 1

                    If iLadderOrControl = 0 Then
                        strLadderBackendName = ""
                        bSpecifyCL = bSpecifyCL_Vertical
                    Else
                        strLadderBackendName = "Lower "
                        bSpecifyCL = bSpecifyCL_Lower_Vertical
                    End If

                    If iLadderOrControl = 0 Then
                        iForNumOfSpaces = iIndex
                    Else
                        iForNumOfSpaces = iIndex3
                    End If


                    ' iMathGroup holds one daylight width per space, indexed from 1 like the
                    ' questions.
                    ReDim iMathGroup(iForNumOfSpaces)

                    For i = 1 To UBound(iMathGroup)
                        'gets all the current spacing distance values
                        ' that you have set on screen
                        If i = 1 Then
                            ' Daylight types already store widths. The CL types are turned into
                            ' widths by shifting the end spaces by the edge offsets and taking
                            ' half of each bordering bar off.
                            If InStr(strCoordType, "Daylight") > 0 Then
                                iMathGroup(i) = oGlass.Questions(strLadderBackendName & "Vertical Specify " & i).CurrentFloatValue
                            ElseIf InStr(strCoordType, "Glass") > 0 Then
                                ' Example: value 10, glass StartX 1, opening start 2, bar 0.5
                                ' gives 10 + 1 - 2 - 0.25 = 8.75.
                                iMathGroup(i) = oGlass.Questions(strLadderBackendName & "Vertical Specify " & i).CurrentFloatValue + oGlass.StartX - iMissingWidth - iMathArray3(i - 1) / 2
                            Else
                                iMathGroup(i) = oGlass.Questions(strLadderBackendName & "Vertical Specify " & i).CurrentFloatValue + window.StartX - iMissingWidth - iMathArray3(i - 1) / 2
                            End If
                        ElseIf i = UBound(iMathGroup) Then
                            If InStr(strCoordType, "Daylight") > 0 Then
                                iMathGroup(i) = oGlass.Questions(strLadderBackendName & "Vertical Specify " & i).CurrentFloatValue
                            ElseIf InStr(strCoordType, "Glass") > 0 Then
                                ' The last space is measured from the far edge. The gap between
                                ' the opening's far edge and the glass's far edge is added, and
                                ' half the last bar is subtracted.
                                iMathGroup(i) = oGlass.Questions(strLadderBackendName & "Vertical Specify " & i).CurrentFloatValue + (iMissingWidth + iTotalBarWidth) - oGlass.StartX - oGlass.Width - iMathArray3(i - 2) / 2
                            Else
                                iMathGroup(i) = oGlass.Questions(strLadderBackendName & "Vertical Specify " & i).CurrentFloatValue + (iMissingWidth + iTotalBarWidth) - window.StartX - window.Width - iMathArray3(i - 2) / 2
                            End If
                        Else
                            If InStr(strCoordType, "Daylight") > 0 Then
                                iMathGroup(i) = oGlass.Questions(strLadderBackendName & "Vertical Specify " & i).CurrentFloatValue
                            ElseIf InStr(strCoordType, "Glass") > 0 Then
                                ' A centreline-to-centreline value loses half of each neighbouring
                                ' bar to become a daylight width.
                                iMathGroup(i) = oGlass.Questions(strLadderBackendName & "Vertical Specify " & i).CurrentFloatValue - iMathArray3(i - 2) / 2 - iMathArray3(i - 1) / 2
                            Else
                                iMathGroup(i) = oGlass.Questions(strLadderBackendName & "Vertical Specify " & i).CurrentFloatValue - iMathArray3(i - 2) / 2 - iMathArray3(i - 1) / 2

                            End If
                        End If
                    Next
                    iTotal = 0 'total used
                    iTrueCount = 0 'number that are set to true

                    ' Adds up the widths of fixed spaces. In Equal_CenterLines the half bars are
                    ' added back, but the shared arrays are zero in that mode.
                    For i = 1 To UBound(bSpecifyCL)
                        If bSpecifyCL(i) = True Then
                            iTotal += iMathGroup(i) 'total of entire inside opening
                            If JoineryI.DivisionType = DivisionType.Equal_CenterLines Then
                                If InStr(strCoordType, "Daylight") > 0 Then
                                    If i = 1 Then
                                        iTotal += fSpecifyDist(i - 1) / 2
                                    ElseIf i = UBound(bSpecifyCL) Then
                                        iTotal += fSpecifyDist(i - 2) / 2
                                    Else
                                        iTotal += fSpecifyDist(i - 1) / 2 + fSpecifyDist(i - 1) / 2
                                    End If
                                End If
                            End If
                            iTrueCount = iTrueCount + 1
                        End If
                    Next

                    ' With every space fixed, nothing is left to share. All Changed flags are
                    ' cleared and the method restarts, so only the reset rules, the edit and the
                    ' presets fix spaces on the next pass. A single space alone does not trigger
                    ' this.
                    If iTrueCount > 1 And iTrueCount = iForNumOfSpaces Then
                        ReDim bSpecifyCL(iForNumOfSpaces)
                        For i = 0 To UBound(bSpecifyCL) - 1
                            oGlass.Questions.Item(strLadderBackendName & "Vertical Changed " & i + 1).CurrentStringValue = "False"
                        Next
                        ' Exit Sub leaves the horizontal pass and the final flag write-back to the
                        ' nested call.
                        ValidateSpecifyOptions(oGlass, oChangedQ, oPrevChangedQ)
                        Exit Sub
                    End If

                    ' Free width is the opening minus bars minus fixed widths, shared equally.
                    ' Example: width 36, bar total 3, one fixed space of 9 among 4 gives (36 - 3 -
                    ' 9) / 3 = 8.
                    iTotal = iTotalBarWidth - fVertMathTotal - iTotal
                    iTrueCount = iForNumOfSpaces - iTrueCount
                    If iTrueCount > 0 Then
                        fSpaceSize = iTotal / iTrueCount

                        For i = 1 To UBound(bSpecifyCL)
                            ' Only free spaces take the shared width. Every space then goes
                            ' through the reverse of the conversion above, so fixed answers come
                            ' back in their original form.
                            If bSpecifyCL(i) = False And UBound(iMathGroup) >= i Then
                                iMathGroup(i) = fSpaceSize 'distrubitng amount left over to each "false" space
                            End If

                            ' For daylight types, only free spaces in Equal_CenterLines are
                            ' adjusted, by half of each neighbouring bar.
                            If InStr(strCoordType, "Daylight") > 0 Then
                                If JoineryI.DivisionType = DivisionType.Equal_CenterLines And bSpecifyCL(i) = False Then
                                    If i = 1 Then
                                        iMathGroup(i) -= fSpecifyDist(i - 1) / 2
                                    ElseIf i = UBound(bSpecifyCL) Then
                                        iMathGroup(i) -= fSpecifyDist(i - 2) / 2
                                    Else
                                        iMathGroup(i) -= fSpecifyDist(i - 2) / 2 + fSpecifyDist(i - 1) / 2
                                    End If
                                End If
                            ElseIf InStr(strCoordType, "Glass") > 0 Then
                                If i = 1 Then
                                    iMathGroup(i) = iMathGroup(i) - oGlass.StartX + iMissingWidth + iMathArray3(i - 1) / 2
                                ElseIf i = UBound(bSpecifyCL) Then
                                    iMathGroup(i) = iMathGroup(i) - (iMissingWidth + iTotalBarWidth) + oGlass.StartX + oGlass.Width + iMathArray3(i - 2) / 2
                                Else
                                    iMathGroup(i) = iMathGroup(i) + iMathArray3(i - 2) / 2 + iMathArray3(i - 1) / 2
                                End If
                            Else
                                If JoineryI.DivisionType = DivisionType.Equal_Daylights Or JoineryI.DivisionType = DivisionType.Prairie Then
                                    If i = 1 Then
                                        iMathGroup(i) = iMathGroup(i) - window.StartX + iMissingWidth + iMathArray3(i - 1) / 2
                                    ElseIf i = UBound(bSpecifyCL) Then
                                        iMathGroup(i) = iMathGroup(i) - (iMissingWidth + iTotalBarWidth) + window.StartX + window.Width + iMathArray3(i - 2) / 2
                                    Else
                                        iMathGroup(i) += iMathArray3(i - 2) / 2 + iMathArray3(i - 1) / 2
                                    End If
                                Else
                                    ' For Equal_CenterLines, only the end spaces are shifted to
                                    ' the window edges. No bar halves are needed because the bar
                                    ' arrays are zero in this mode.
                                    If i = 1 Then
                                        'vertical window
                                        iMathGroup(i) = iMathGroup(i) - window.StartX + iMissingWidth
                                    ElseIf i = UBound(bSpecifyCL) Then
                                        iMathGroup(i) = iMathGroup(i) - (iMissingWidth + iTotalBarWidth) + window.StartX + window.Width
                                    End If
                                End If
                            End If
                        Next

                        iMathArray = Grilleapp.MinDistance

                        ' Prairie layouts keep the first and last values no smaller than
                        ' MinPrairieCraftsmanSize, which is compared against the converted values.
                        ' Example: minimum 2 and an end value of 1.5 gives 2. A minimum of 0 falls
                        ' back to the prairie size.
                        If JoineryI.DivisionType = DivisionType.Prairie Or JoineryI.LadderType = LadderType.TopOnly_Prairie Then
                            iMathArray = JoineryI.MinPrairieCraftsmanSize
                            For i = 1 To UBound(iMathGroup)
                                If i = 1 Or i = UBound(iMathGroup) Then
                                    If iMathGroup(i) < iMathArray Then
                                        iMathGroup(i) = JoineryI.Prairie_Craftsman_Size
                                        If JoineryI.MinPrairieCraftsmanSize > 0 Then
                                            iMathGroup(i) = JoineryI.MinPrairieCraftsmanSize
                                        End If
                                    End If
                                End If
                            Next
                        End If

                        ' Writes the rebuilt values for the current ladder. The lower ladder uses
                        ' the "Lower " prefix.
                        For i = 1 To UBound(iMathGroup)
                            oGlass.Questions.Item(strLadderBackendName & "Vertical Specify " & i).CurrentFloatValue = iMathGroup(i)
                        Next
                    End If
                Next

                ' For a tall Frank glass, the first free vertical width is copied to the upper
                ' horizontal spaces.
                If JoineryI.LadderType = LadderType.Frank Then
                    If oGlass.Width < oGlass.Height Then
                        i = 1
                        ' This reads the Changed questions, which still hold what the reset loops
                        ' and Frank preset wrote. The array flags are written back only at the
                        ' end.
                        Do While Not oGlass.Questions.Item("Vertical Specify " & i) Is Nothing
                            If UCase(oGlass.Questions.Item("Vertical Changed " & i).CurrentStringValue) = "FALSE" Then
                                currentMissingVal = oGlass.Questions.Item("Vertical Specify " & i).CurrentFloatValue
                                Exit Do
                            End If
                            i += 1
                        Loop

                        ' currentMissingVal stays 0 if no free space was found. Example: glass
                        ' height 60, size 4 and a value of 12 give 28 < 30, so the horizontal
                        ' spaces are fixed.
                        If JoineryI.LadderType = LadderType.Frank And currentMissingVal * 2 + JoineryI.Prairie_Craftsman_Size < oGlass.Height / 2 Then
                            oGlass.Questions("Custom Specify Type").CurrentAnswer = oGlass.Questions("Custom Specify Type").Answers("Daylight Opening")
                            ' Only spaces above iIndex2 - 3, the top three, are set. Bottom and
                            ' top end spaces already fixed by the Frank preset are skipped by the
                            ' empty branches.
                            For i = 1 To iIndex2
                                If InStr(oGlass.Questions.Item("Horizontal Bars").CurrentStringValue, "Bottom") > 0 And i = 1 Then
                                ElseIf InStr(oGlass.Questions.Item("Horizontal Bars").CurrentStringValue, "Top") > 0 And i = iIndex2 Then
                                ElseIf i > iIndex2 - 3 Then
                                    If oGlass.Questions("Grille Division Type").CurrentStringValue <> "Custom Specify" Then
                                        oGlass.Questions.Item("Horizontal Specify " & i).CurrentFloatValue = currentMissingVal
                                        oGlass.Questions.Item("Horizontal Changed " & i).CurrentStringValue = "TRUE"
                                        bSpecifyCL_Horizontal(i) = True
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If

                ' The horizontal pass works like the vertical one but follows Custom Specify
                ' Direction.
                iForNumOfSpaces = iIndex2
                ReDim iMathGroup(iForNumOfSpaces)
                For i = 1 To UBound(iMathGroup)

                    ' For top-to-bottom, question numbers run opposite to the walk. With 4 spaces,
                    ' steps 1 to 4 use questions 4, 3, 2 and 1. The edge formulas follow the step
                    ' i, not the question number.
                    If InStr(strCoordDirection, "Bottom to Top") > 0 Then
                        iRegForStartSpace = i
                    Else
                        iRegForStartSpace = UBound(iMathGroup) + 1 - i
                    End If

                    ' Step 1 is the space at the StartY edge, and the last step is the space at
                    ' the far edge.
                    If i = 1 Then
                        If InStr(strCoordType, "Daylight") > 0 Then
                            iMathGroup(iRegForStartSpace) = oGlass.Questions("Horizontal Specify " & iRegForStartSpace).CurrentFloatValue
                        ElseIf InStr(strCoordType, "Glass") > 0 Then
                            iMathGroup(iRegForStartSpace) = oGlass.Questions("Horizontal Specify " & iRegForStartSpace).CurrentFloatValue + oGlass.StartY - iMissingHeight - iMathArray4(i - 1) / 2
                        Else
                            iMathGroup(iRegForStartSpace) = oGlass.Questions("Horizontal Specify " & iRegForStartSpace).CurrentFloatValue + window.StartY - iMissingHeight - iMathArray4(i - 1) / 2
                        End If
                    ElseIf i = UBound(iMathGroup) Then
                        If InStr(strCoordType, "Daylight") > 0 Then
                            iMathGroup(iRegForStartSpace) = oGlass.Questions("Horizontal Specify " & iRegForStartSpace).CurrentFloatValue
                        ElseIf InStr(strCoordType, "Glass") > 0 Then
                            iMathGroup(iRegForStartSpace) = oGlass.Questions("Horizontal Specify " & iRegForStartSpace).CurrentFloatValue + (iMissingHeight + iTotalBarHeight) - oGlass.StartY - oGlass.Height - iMathArray4(i - 2) / 2
                        Else
                            iMathGroup(iRegForStartSpace) = oGlass.Questions("Horizontal Specify " & iRegForStartSpace).CurrentFloatValue + (iMissingHeight + iTotalBarHeight) - window.StartY - window.Height - iMathArray4(i - 2) / 2
                        End If
                    Else
                        If InStr(strCoordType, "Daylight") > 0 Then
                            iMathGroup(iRegForStartSpace) = oGlass.Questions("Horizontal Specify " & iRegForStartSpace).CurrentFloatValue
                        Else
                            iMathGroup(iRegForStartSpace) = oGlass.Questions("Horizontal Specify " & iRegForStartSpace).CurrentFloatValue - iMathArray4(i - 2) / 2 - iMathArray4(i - 1) / 2
                        End If
                    End If
                Next
                iTotal = 0 'total used
                iTrueCount = 0 'number that are set to true
                ' Fixed widths are summed by question number, matching how iMathGroup was filled.
                For i = 1 To UBound(bSpecifyCL_Horizontal)
                    If bSpecifyCL_Horizontal(i) = True Then
                        iTotal += iMathGroup(i) 'total of entire inside opening
                        If JoineryI.DivisionType = DivisionType.Equal_CenterLines Then
                            If InStr(strCoordType, "Daylight") > 0 Then
                                If i = 1 Then
                                    iTotal += fMissingWidth(i - 1) / 2
                                ElseIf i = UBound(bSpecifyCL_Horizontal) Then
                                    iTotal += fMissingWidth(i - 2) / 2
                                Else
                                    iTotal += fMissingWidth(i - 2) / 2 + fMissingWidth(i - 1) / 2
                                End If
                            End If
                        End If
                        iTrueCount = iTrueCount + 1
                    End If
                Next

                ' Same restart as the vertical pass when every horizontal space is fixed.
                If iTrueCount > 1 And iTrueCount = iForNumOfSpaces Then
                    ReDim bSpecifyCL_Horizontal(iForNumOfSpaces)
                    For i = 0 To UBound(bSpecifyCL_Horizontal) - 1
                        oGlass.Questions.Item("Horizontal Changed " & i + 1).CurrentStringValue = "False"
                    Next
                    ValidateSpecifyOptions(oGlass, oChangedQ, oPrevChangedQ)
                    Exit Sub
                End If

                ' Example: height 30, bar total 2, fixed 8 among 4 spaces gives (30 - 2 - 8) / 3 ≈
                ' 6.67 for each free space.
                iTotal = iTotalBarHeight - fHorzMathTotal - iTotal
                iTrueCount = iForNumOfSpaces - iTrueCount
                If iTrueCount > 0 Then
                    fSpaceSize = iTotal / iTrueCount

                    For i = 1 To UBound(bSpecifyCL_Horizontal)
                        ' The mapping is rebuilt so that the reverse conversion uses the same
                        ' step-to-question order as the forward one.
                        If InStr(strCoordDirection, "Bottom to Top") > 0 Then
                            iRegForStartSpace = i
                        Else
                            iRegForStartSpace = UBound(bSpecifyCL_Horizontal) + 1 - i
                        End If

                        If bSpecifyCL_Horizontal(iRegForStartSpace) = False And UBound(iMathGroup) >= iRegForStartSpace Then
                            iMathGroup(iRegForStartSpace) = fSpaceSize
                        End If
                        ' Each branch undoes its forward conversion for the same step position.
                        If InStr(strCoordType, "Daylight") > 0 Then
                            If JoineryI.DivisionType = DivisionType.Equal_CenterLines And bSpecifyCL_Horizontal(iRegForStartSpace) = False Then
                                If i = 1 Then
                                    iMathGroup(iRegForStartSpace) -= fMissingWidth(i - 1) / 2
                                ElseIf i = UBound(bSpecifyCL_Horizontal) Then
                                    iMathGroup(iRegForStartSpace) -= fMissingWidth(i - 2) / 2
                                Else
                                    iMathGroup(iRegForStartSpace) -= fMissingWidth(i - 2) / 2 + fMissingWidth(i - 1) / 2
                                End If
                            End If
                        ElseIf InStr(strCoordType, "Glass") > 0 Then
                            If i = 1 Then
                                iMathGroup(iRegForStartSpace) = iMathGroup(iRegForStartSpace) - oGlass.StartY + iMissingHeight + fMissingWidth(i - 1) / 2
                            ElseIf i = UBound(bSpecifyCL_Horizontal) Then
                                iMathGroup(iRegForStartSpace) = iMathGroup(iRegForStartSpace) - (iMissingHeight + iTotalBarHeight) + oGlass.StartY + oGlass.Height + fMissingWidth(i - 2) / 2
                            Else
                                iMathGroup(iRegForStartSpace) = iMathGroup(iRegForStartSpace) + fMissingWidth(i - 2) / 2 + fMissingWidth(i - 1) / 2
                            End If
                        Else
                            If JoineryI.DivisionType = DivisionType.Equal_Daylights Or JoineryI.DivisionType = DivisionType.Prairie Then
                                If i = 1 Then
                                    iMathGroup(iRegForStartSpace) = iMathGroup(iRegForStartSpace) - window.StartY + iMissingHeight + fMissingWidth(i - 1) / 2
                                ElseIf i = UBound(bSpecifyCL_Horizontal) Then
                                    iMathGroup(iRegForStartSpace) = iMathGroup(iRegForStartSpace) - (iMissingHeight + iTotalBarHeight) + window.StartY + window.Height + fMissingWidth(i - 2) / 2
                                Else
                                    iMathGroup(iRegForStartSpace) += fMissingWidth(i - 2) / 2 + fMissingWidth(i - 1) / 2
                                End If
                            Else
                                If i = 1 Then
                                    iMathGroup(iRegForStartSpace) = iMathGroup(iRegForStartSpace) - window.StartY + iMissingHeight
                                ElseIf i = UBound(bSpecifyCL_Horizontal) Then
                                    iMathGroup(iRegForStartSpace) = iMathGroup(iRegForStartSpace) - (iMissingHeight + iTotalBarHeight) + window.StartY + window.Height
                                End If
                            End If
                        End If

                    Next

                    iMathArray = Grilleapp.MinDistance

                    ' Prairie end clamp for horizontal values, applied to questions 1 and iIndex2
                    ' whatever the direction.
                    If JoineryI.DivisionType = DivisionType.Prairie Or JoineryI.LadderType = LadderType.TopOnly_Prairie Then
                        iMathArray = JoineryI.MinPrairieCraftsmanSize
                        For i = 1 To UBound(iMathGroup)
                            If i = 1 Or i = UBound(iMathGroup) Then
                                If iMathGroup(i) < iMathArray Then
                                    iMathGroup(i) = JoineryI.Prairie_Craftsman_Size
                                    If JoineryI.MinPrairieCraftsmanSize > 0 Then
                                        iMathGroup(i) = JoineryI.MinPrairieCraftsmanSize
                                    End If
                                End If
                            End If
                        Next
                    End If

                    ' Writes the horizontal values. The flags follow at the end of the method.
                    For i = 1 To UBound(iMathGroup)
                        oGlass.Questions("Horizontal Specify " & i).CurrentFloatValue = iMathGroup(i)
                    Next
                End If
            ' Baseline coordinates are rebuilt only when no space of a ladder is fixed. Otherwise
            ' the stored answers are left as they are.
            Case "CL Coordinates from OS Glass (Baseline)"

                For iLadderOrControl = 0 To 1
                    If iLadderOrControl = 0 Then
                        strLadderBackendName = ""
                        bSpecifyCL = bSpecifyCL_Vertical
                    Else
                        strLadderBackendName = "Lower "
                        bSpecifyCL = bSpecifyCL_Lower_Vertical
                    End If

                    bCSOG = True
                    For i = 1 To UBound(bSpecifyCL)
                        If bSpecifyCL(i) = True Then
                            bCSOG = False
                            Exit For
                        End If
                    Next
                    If bCSOG = True Then
                        ' Number Wide is divided as given for a Daylight_Opening reference,
                        ' otherwise plus one. Example: width 36, bar total 3 and Number Wide 3
                        ' gives 11, or 8.25.
                        If JoineryI.NumberWideReference = WideHighReference.Daylight_Opening Then
                            fSpaceSize = (iTotalBarWidth - fVertMathTotal) / oGlass.Questions(strLadderBackendName & "Number Wide").CurrentFloatValue
                        Else
                            fSpaceSize = (iTotalBarWidth - fVertMathTotal) / (oGlass.Questions(strLadderBackendName & "Number Wide").CurrentFloatValue + 1)
                        End If

                        ' The first coordinate is measured from the glass start to the first bar
                        ' centre.
                        oGlass.Questions(strLadderBackendName & "Vertical Specify 1").CurrentFloatValue = fSpaceSize - oGlass.StartX + iMissingWidth + iMathArray3(0) / 2
                        ' Each coordinate adds one space to the previous one. The last also shifts
                        ' by the gap between the opening's far edge and the glass's far edge.
                        For i = 2 To UBound(bSpecifyCL)
                            If i = UBound(bSpecifyCL) Then
                                oGlass.Questions(strLadderBackendName & "Vertical Specify " & i).CurrentFloatValue = oGlass.Questions(strLadderBackendName & "Vertical Specify " & i - 1).CurrentFloatValue + fSpaceSize - (iMissingWidth + iTotalBarWidth) + oGlass.StartX + oGlass.Width
                            Else
                                oGlass.Questions(strLadderBackendName & "Vertical Specify " & i).CurrentFloatValue = oGlass.Questions(strLadderBackendName & "Vertical Specify " & i - 1).CurrentFloatValue + fSpaceSize
                            End If
                        Next
                    End If
                Next
                ' The same even fill for horizontal when no horizontal space is fixed.
                bCSOG = True
                For i = 1 To UBound(bSpecifyCL_Horizontal)
                    If bSpecifyCL_Horizontal(i) = True Then
                        bCSOG = False
                        Exit For
                    End If
                Next
                If bCSOG = True Then
                    If JoineryI.NumberHighReference = WideHighReference.Daylight_Opening Then
                        fSpaceSize = (iTotalBarHeight - fHorzMathTotal) / oGlass.Questions("Number High").CurrentFloatValue
                    Else
                        fSpaceSize = (iTotalBarHeight - fHorzMathTotal) / (oGlass.Questions("Number High").CurrentFloatValue + 1)
                    End If
                    oGlass.Questions("Horizontal Specify 1").CurrentFloatValue = fSpaceSize - oGlass.StartY + iMissingHeight
                    For i = 2 To UBound(bSpecifyCL_Horizontal)
                        If i = UBound(bSpecifyCL_Horizontal) Then
                            oGlass.Questions("Horizontal Specify " & i).CurrentFloatValue = oGlass.Questions("Horizontal Specify " & i - 1).CurrentFloatValue + fSpaceSize - (iMissingHeight + iTotalBarHeight) + oGlass.StartY + oGlass.Height
                        Else
                            oGlass.Questions("Horizontal Specify " & i).CurrentFloatValue = oGlass.Questions("Horizontal Specify " & i - 1).CurrentFloatValue + fSpaceSize
                        End If
                    Next
                End If

            ' Unit coordinates are likewise filled evenly only when nothing is fixed, measured
            ' from the window start.
            Case "CL Coordinates from OS Unit"

                For iLadderOrControl = 0 To 1
                    If iLadderOrControl = 0 Then
                        strLadderBackendName = ""
                        bSpecifyCL = bSpecifyCL_Vertical
                    Else
                        strLadderBackendName = "Lower "
                        bSpecifyCL = bSpecifyCL_Lower_Vertical
                    End If
                    bCSOE = True
                    For i = 1 To UBound(bSpecifyCL)
                        If bSpecifyCL(i) = True Then
                            bCSOE = False
                            Exit For
                        End If
                    Next
                    If bCSOE = True Then
                        ' Same divisor rule as the baseline case, using the vertical bar total.
                        If JoineryI.NumberWideReference = WideHighReference.Daylight_Opening Then
                            fSpaceSize = (iTotalBarWidth - fVertBarTotal) / oGlass.Questions(strLadderBackendName & "Number Wide").CurrentFloatValue
                        Else
                            fSpaceSize = (iTotalBarWidth - fVertBarTotal) / (oGlass.Questions(strLadderBackendName & "Number Wide").CurrentFloatValue + 1)
                        End If

                        ' The start is the opening start plus one space plus half the first bar,
                        ' relative to window.StartX.
                        oGlass.Questions(strLadderBackendName & "Vertical Specify 1").CurrentFloatValue = iMissingWidth + fSpaceSize + iMathArray3(0) / 2 - window.StartX
                        ' Each next bar centre adds one space and half of each neighbouring bar.
                        ' This loop writes questions 1 through UBound - 1.
                        For i = 2 To UBound(bSpecifyCL) - 1
                            oGlass.Questions(strLadderBackendName & "Vertical Specify " & i).CurrentFloatValue = oGlass.Questions(strLadderBackendName & "Vertical Specify " & i - 1).CurrentFloatValue + fSpaceSize + iMathArray3(i - 2) / 2 + iMathArray3(i - 1) / 2
                        Next
                    End If
                Next

                ' The horizontal fill for unit coordinates follows the same pattern up to UBound.
                bCSOE = True
                For i = 1 To UBound(bSpecifyCL_Horizontal)
                    If bSpecifyCL_Horizontal(i) = True Then
                        bCSOE = False
                        Exit For
                    End If
                Next
                If bCSOE = True Then
                    If JoineryI.NumberHighReference = WideHighReference.Daylight_Opening Then
                        fSpaceSize = (iTotalBarHeight - fHorzMathTotal) / oGlass.Questions("Number High").CurrentFloatValue
                    Else
                        fSpaceSize = (iTotalBarHeight - fHorzMathTotal) / (oGlass.Questions("Number High").CurrentFloatValue + 1)
                    End If
                    ' The first horizontal coordinate is the opening start plus one space plus
                    ' half the first bar, relative to window.StartY.
                    oGlass.Questions("Horizontal Specify 1").CurrentFloatValue = iMissingHeight + fSpaceSize + iMathArray4(0) / 2 - window.StartY
                    For i = 2 To UBound(bSpecifyCL_Horizontal)
                        oGlass.Questions("Horizontal Specify " & i).CurrentFloatValue = oGlass.Questions("Horizontal Specify " & i - 1).CurrentFloatValue + fSpaceSize + iMathArray4(i - 2) / 2 + iMathArray4(i - 1) / 2
                    Next
                End If
        End Select

        ' The flags are written back as "True" or "False" through Boolean.ToString, which also
        ' normalises any "TRUE" written by the Frank presets. Missing questions are skipped.
        For i = 1 To UBound(bSpecifyCL_Vertical)
            If Not oGlass.Questions.Item("Vertical Changed " & i) Is Nothing Then
                oGlass.Questions.Item("Vertical Changed " & i).CurrentStringValue = bSpecifyCL_Vertical(i).ToString
            End If
        Next
        For i = 1 To UBound(bSpecifyCL_Lower_Vertical)
            If Not oGlass.Questions.Item("Lower Vertical Changed " & i) Is Nothing Then
                oGlass.Questions.Item("Lower Vertical Changed " & i).CurrentStringValue = bSpecifyCL_Lower_Vertical(i).ToString
            End If
        Next
        For i = 1 To UBound(bSpecifyCL_Horizontal)
            If Not oGlass.Questions.Item("Horizontal Changed " & i) Is Nothing Then
                oGlass.Questions.Item("Horizontal Changed " & i).CurrentStringValue = bSpecifyCL_Horizontal(i).ToString
            End If
        Next
    End Sub
#End Region

End Class
