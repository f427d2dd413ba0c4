' Works out where the lowest horizontal grille bar sits below a chosen top edge, reorders the
' window's glass list, builds a separate glass and bar list for cut-length surround bars, and sets
' which numbered "Specify" questions a glass shows. The methods share class-level state: `window`,
' `glass`, `JoineryI`, `OrigWindowGlassList` and `Grilleapp`. The parameterless `ReorderGlass`
' writes its result back to both `glass` and `window.glass`, so the two stay on the same list.
' `SetSpecifyVisibility` first hides every numbered specify question, then turns section counts
' into a number of questions to show again.
Partial Public Class GP5
    Inherits clsGrillePattern

#Region "Private Methods"

    ''' <summary>
    ''' Returns 0, the default Single, when no bar is picked: that is, when the through-bar
    ''' conditions are not met, when "Grille Bar Spacing" is missing, or when no horizontal bar
    ''' exists. A bar can only be picked inside the `IgnoreThruBar` branch, so `oSpacingQuestion` is
    ''' always set by the time the question value is written.
    ''' </summary>
    Private Function GetGrilleBarSpacingValue(ByVal oGlass As Glass, ByRef JoineryI As JoineryInfo, ByVal oGBList As GrilleBarList, ByVal SetQuestionValue As Boolean) As Single
        Dim oGrillebar As GrilleBar
        Dim oGB As GrilleBar
        Dim oSpacingQuestion As Question

        Dim IgnoreThruBar As Boolean = False
        Dim LowestDL As Single = 0

        Dim BarThickness As Single = Grilleapp.BarThickness

        Dim DOHeight As Single, DOStartY As Single
        ' `GetDOHeight` supplies the `DOStartY` and `DOHeight` used by the daylight-opening cases;
        ' the "Lower" case instead reads these values directly from `oGlass`.
        GetDOHeight(oGlass, window, DOStartY, DOHeight, JoineryI)

        Dim OffsetDistance As Single

        ' Only prairie-style ladder setups are considered. For them, either a "Yes" on "Bring
        ' Horizontal Bars Through" or a division type containing "Specify" enables the spacing
        ' calculation.
        If (JoineryI.DivisionType = DivisionType.Prairie And (JoineryI.LadderType = LadderType.TopOnly Or JoineryI.LadderType = LadderType.NewEngland)) Or JoineryI.LadderType = LadderType.UpperSashPrairie Or JoineryI.LadderType = LadderType.TopOnly_Prairie Then
            Dim oBarThrough As Question = oGlass.Questions("Bring Horizontal Bars Through")
            If Not IsNothing(oBarThrough) Then
                If oBarThrough.CurrentStringValue = "Yes" Then
                    IgnoreThruBar = True
                End If
            End If

            Dim oDivisionType As Question = oGlass.Questions("Grille Division Type")
            If Not oDivisionType Is Nothing Then
                If InStr(oDivisionType.CurrentStringValue, "Specify", CompareMethod.Text) > 0 Then
                    IgnoreThruBar = True
                End If
            End If
        End If

        If IgnoreThruBar Then
            oSpacingQuestion = oGlass.Questions("Grille Bar Spacing")
            If IsNothing(oSpacingQuestion) Then Exit Function
            For Each oGrillebar In oGBList
                If oGrillebar.GrilleBarType = GrilleBarTypes.Horizontal Then
                    ' `LowestDL = 0` marks "nothing picked yet", and each later horizontal bar
                    ' with a smaller `DrawStartY` replaces the current pick. For example, bars at
                    ' 30 and 12 leave the bar at 12 chosen.
                    If oGrillebar.DrawStartY < LowestDL Or LowestDL = 0 Then
                        oGB = oGrillebar
                        LowestDL = oGB.DrawStartY
                    End If
                End If
            Next
        End If

        Dim GBStartY As Single

        If IsNothing(oGB) Then Exit Function

        ' Each case measures from the top of a reference edge (reference start plus height) down
        ' to the chosen bar's `DrawStartY`. Example for the daylight-opening case: `DOStartY` 2,
        ' `DOHeight` 40, bar at 30 and `BarThickness` 0.75 give 42 − 30 − 0.375 = 11.625.
        ' Reference points not listed here leave the result at 0.
        Select Case JoineryI.Prairie_Craftsman_StartEndPoint

            Case Prairie_Craftsman_StartEndPoints.OutsideUnit_CenterOfBar
                ' For `UpperSashPrairie` this case assigns nothing, so the result is 0.
                If JoineryI.LadderType <> LadderType.UpperSashPrairie Then
                    ' A division type whose display name contains "Lower" measures from this
                    ' glass's daylight-opening top; otherwise the measurement is taken from the
                    ' top of the whole window.
                    If InStr(oGlass.Questions("Grille Division Type").DisplayName, "Lower") > 0 Then
                        GBStartY = oGlass.DOStartY + oGlass.DOHeight - oGB.DrawStartY
                    Else
                        GBStartY = window.StartY + window.Height - oGB.DrawStartY
                    End If
                End If

            Case Prairie_Craftsman_StartEndPoints.DaylightOpening_DaylightOpening
                GBStartY = DOStartY + DOHeight - oGB.DrawStartY - (BarThickness / 2)
                ' The thickness checks run in order and each one overwrites the last. A positive
                ' `EqualDivisionBarThickness` therefore wins over `CraftsmanCheckRailThickness`,
                ' which wins over the app-wide `BarThickness`; half of the winning value is
                ' subtracted.
                If JoineryI.CraftsmanCheckRailThickness > 0 Then
                    GBStartY = DOStartY + DOHeight - oGB.DrawStartY - (JoineryI.CraftsmanCheckRailThickness / 2)
                End If
                If JoineryI.EqualDivisionBarThickness > 0 Then
                    GBStartY = DOStartY + DOHeight - oGB.DrawStartY - (JoineryI.EqualDivisionBarThickness / 2)
                End If

            Case Prairie_Craftsman_StartEndPoints.DaylightOpening_CenterOfBar
                ' This case measures to the bar centre, so no half-thickness is taken off,
                ' whatever the equal-division thickness is.
                GBStartY = DOStartY + DOHeight - oGB.DrawStartY
                If JoineryI.EqualDivisionBarThickness > 0 Then
                    GBStartY = DOStartY + DOHeight - oGB.DrawStartY
                End If

            Case Prairie_Craftsman_StartEndPoints.ActualGlass_CenterOfBar

                GBStartY = oGlass.StartY + oGlass.Height - oGB.DrawStartY
        End Select

        ' The spacing question is updated only when the caller asks for it; otherwise the value is
        ' just returned.
        If SetQuestionValue Then oSpacingQuestion.CurrentFloatValue = GBStartY

        GetGrilleBarSpacingValue = GBStartY

    End Function

    ''' <summary>
    ''' Swaps the class glass list and the window's glass list together. Both are left unchanged
    ''' when the function overload returns Nothing.
    ''' </summary>
    Public Overloads Sub ReorderGlass(Optional ByVal ResetToOriginal As Boolean = False)
        Dim NewGList As New GlassList
        NewGList = ReorderGlass(glass, ResetToOriginal)
        If Not IsNothing(NewGList) Then
            glass = NewGList
            window.glass = NewGList
        End If

    End Sub

    ''' <summary>
    ''' With `ResetToOriginal` set, returns `OrigWindowGlassList` itself; the new list created there
    ''' is discarded. Otherwise `CustomReorderGlass` is tried first. If it returns Nothing, a
    ''' two-pane list is reversed, so [A, B] becomes [B, A], and any other count returns the input
    ''' list object unchanged.
    ''' </summary>
    Public Overloads Function ReorderGlass(ByVal FullGlassList As GlassList, Optional ByVal ResetToOriginal As Boolean = False) As GlassList
        Dim oGList As New GlassList
        Dim RevisedList As GlassList

        If ResetToOriginal Then
            Dim newGList As New GlassList
            newGList = OrigWindowGlassList
            Return newGList
        Else


            ' `oGList` refers to the same list as `FullGlassList`; no copy is made.
            oGList = FullGlassList

            RevisedList = CustomReorderGlass(window, oGList)
            If IsNothing(RevisedList) Then
                Dim numGlass As Integer = FullGlassList.Count
                If numGlass = 2 Then
                    RevisedList = New GlassList

                    RevisedList.Add(FullGlassList(1))
                    RevisedList.Add(FullGlassList(0))
                Else
                    RevisedList = oGList
                End If
            End If
            Return RevisedList
        End If

    End Function


    Public Sub GetCutLengthGlass(ByVal oGlass As Glass, ByRef GBStructure As baseGrilleStructure)
        'this function gets the "Glass" for the cut length grille bars and the cut length grille bar list
        Dim CopingOffsetHead, HeadThickness, CopingOffsetSide, SideThickness, CopingOffsetSill, SillThickness As Single
        Dim OffsetDOSegments As New SegmentList
        Dim StartPoint As DivisionStartPointEnum


        ' Nothing on `GBStructure` is touched unless cut-length drawing is on and a bar thickness
        ' has been set.
        If GBStructure.DrawToCutLength And GBStructure.BarThickness > 0 Then
            OffsetDOSegments = New SegmentList

            ' The bar list is reset first, so it stays empty when the source glass has no
            ' segments.
            GBStructure.GBList = New GrilleBarList

            CopingOffsetSill = GBStructure.CopingOffsetSill
            CopingOffsetSide = GBStructure.CopingOffsetSide
            CopingOffsetHead = GBStructure.CopingOffsetHead

            StartPoint = GBStructure.CopingStartPoint

            Dim oSegmentList As SegmentList
            ' The coping start point chooses whether the surround is offset from the glass outline
            ' or from the daylight-opening outline.
            If StartPoint = DivisionStartPointEnum.Glass Then
                oSegmentList = oGlass.GlassSegments
            Else
                oSegmentList = oGlass.DOSegments
            End If

            ' With a surround, its offsets replace the coping offsets and supply the side widths.
            ' Without one, all three thicknesses stay 0.
            If GBStructure.SurroundSettings.HasSurround Then
                CopingOffsetSill = GBStructure.SurroundSettings.SurroundSillOffsetfromDLO
                CopingOffsetSide = GBStructure.SurroundSettings.SurroundSideOffsetfromDLO
                CopingOffsetHead = GBStructure.SurroundSettings.SurroundHeadOffsetfromDLO

                SillThickness = GBStructure.SurroundSettings.SurroundSillWidth
                SideThickness = GBStructure.SurroundSettings.SurroundSideWidth
                HeadThickness = GBStructure.SurroundSettings.SurroundHeadWidth
            End If

            If Not IsNothing(oSegmentList) AndAlso oSegmentList.Count > 0 Then
                ' `OffsetDOSegments` is passed in so `DrawSurround` can fill it; its count is
                ' checked next to decide whether a cut-length glass is built.
                GBStructure.GBList = DrawSurround(oSegmentList, oGlass.GlassShape, CopingOffsetSill, CopingOffsetSide, CopingOffsetHead, SillThickness, SideThickness, HeadThickness, OffsetDOSegments)
            End If

            ' `GBStructure.Glass` is replaced only when offset segments were produced; otherwise
            ' it keeps its previous value.
            If OffsetDOSegments.Count > 0 Then
                GBStructure.Glass = New Glass
                ' The new glass's daylight-opening position and size come from the offset outline.
                ' The outer glass geometry below is copied from the source glass.
                GetOAValues(OffsetDOSegments, GBStructure.Glass.DOStartX, GBStructure.Glass.DOStartY, GBStructure.Glass.DOWidth, GBStructure.Glass.DOHeight)
                GBStructure.Glass.GlassFacing = oGlass.GlassFacing
                GBStructure.Glass.GlassSegments = oGlass.GlassSegments
                GBStructure.Glass.GlassShape = oGlass.GlassShape
                GBStructure.Glass.Height = oGlass.Height
                GBStructure.Glass.StartX = oGlass.StartX
                GBStructure.Glass.StartY = oGlass.StartY
                GBStructure.Glass.Width = oGlass.Width
                GBStructure.Glass.DOSegments = OffsetDOSegments
            End If
        End If
    End Sub

    Private Sub SetSpecifyVisibility(ByVal oGlass As Glass)

        Dim lngCount As Integer
        Dim BarThickness As Single = Grilleapp.BarThickness
        Dim TempGBList As New GrilleBarList

        ' First, hide ALL specify questions
        lngCount = 1
        ' Numbers are tried from 1 upward until the first missing question, so a gap in the
        ' numbering ends that hiding pass early.
        Do While Not oGlass.Questions("Vertical Specify " & lngCount) Is Nothing
            oGlass.Questions("Vertical Specify " & lngCount).Visible = False
            lngCount = lngCount + 1
        Loop
        lngCount = 1
        Do While Not oGlass.Questions("Lower Vertical Specify " & lngCount) Is Nothing
            oGlass.Questions("Lower Vertical Specify " & lngCount).Visible = False
            lngCount = lngCount + 1
        Loop
        lngCount = 1
        Do While Not oGlass.Questions("Horizontal Specify " & lngCount) Is Nothing
            oGlass.Questions("Horizontal Specify " & lngCount).Visible = False
            lngCount = lngCount + 1
        Loop
        Dim CustomSpecify As String

        ' All the remaining logic runs only when the glass has a "Custom Specify Type" question.
        If Not oGlass.Questions("Custom Specify Type") Is Nothing Then

            If InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Specify") > 0 Then
                oGlass.Questions("Custom Specify Type").Visible = True
            Else
                oGlass.Questions("Custom Specify Type").Visible = False
            End If

            ' `CustomSpecify` stays unset when the division type is not a specify type. The
            ' corner-DLO lock below is then skipped, and the final Select falls to its last
            ' branch, which zeroes every count so no specify question is shown.
            If InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Specify") > 0 Then
                CustomSpecify = oGlass.Questions("Custom Specify Type").CurrentStringValue
            End If

            If Not oGlass.Questions("Custom Specify Direction") Is Nothing Then
                If oGlass.Questions("Custom Specify Type").Visible Then
                    Select Case CustomSpecify
                        Case "Daylight Opening", "CL Coordinates from OS Unit (Continuous)", "CL Coordinates from OS Unit", "CL Coordinates from OS Glass (Baseline)", "CL Coordinates from OS Glass (Continuous)"
                            oGlass.Questions("Custom Specify Direction").Answers.ShowAllAnswers()
                            ' The joinery settings can force one direction; in that case the
                            ' direction question is hidden and that answer is selected for the
                            ' user.
                            Select Case JoineryI.CustomSpecifyDirectionApplicable
                                Case CustomSpecifyDirections.LeftToRight_BottomToTop_Only
                                    oGlass.Questions("Custom Specify Direction").Visible = False
                                    oGlass.Questions("Custom Specify Direction").CurrentAnswer = oGlass.Questions("Custom Specify Direction").Answers("Left to Right, Bottom to Top")
                                Case CustomSpecifyDirections.LeftToRight_TopToBottom_Only
                                    oGlass.Questions("Custom Specify Direction").Visible = False
                                    oGlass.Questions("Custom Specify Direction").CurrentAnswer = oGlass.Questions("Custom Specify Direction").Answers("Left to Right, Top to Bottom")
                                Case Else
                                    oGlass.Questions("Custom Specify Direction").Visible = True
                            End Select

                        Case "Daylight Opening (Left to Right, Top to Bottom)"
                            oGlass.Questions("Custom Specify Direction").Answers("Left to Right, Top to Bottom").Visible = True
                            oGlass.Questions("Custom Specify Direction").CurrentAnswer = oGlass.Questions("Custom Specify Direction").Answers("Left to Right, Top to Bottom")
                            oGlass.Questions("Custom Specify Direction").Visible = False
                        Case Else
                            oGlass.Questions("Custom Specify Direction").CurrentAnswer = oGlass.Questions("Custom Specify Direction").Answers("Left to Right, Bottom to Top")
                            oGlass.Questions("Custom Specify Direction").Visible = False
                    End Select
                Else
                    oGlass.Questions("Custom Specify Direction").Visible = False
                End If
            End If
            ' Once a specify type is chosen, "Corner DLO" is locked if the joinery shows it.
            If Len(CustomSpecify) > 0 Then
                If JoineryI.ShowCornerDLO Then
                    If Not IsNothing(oGlass.Questions("Corner DLO")) Then oGlass.Questions("Corner DLO").Locked = True
                End If
            End If
            ' The float answers are converted to Integer counts. When the joinery counts bars
            ' rather than sections, adding 1 turns bars into sections, so 2 bars become 3
            ' sections.
            Dim NumberWide As Integer = oGlass.Questions("Number Wide").CurrentFloatValue
            Dim LowerNumWide As Integer = oGlass.Questions("Lower Number Wide").CurrentFloatValue
            Dim NumberHigh As Integer = oGlass.Questions("Number High").CurrentFloatValue
            If JoineryI.NumberWideReference = WideHighReference.Number_Of_Bars Then
                NumberWide = NumberWide + 1
                LowerNumWide = LowerNumWide + 1
            End If
            If JoineryI.NumberHighReference = WideHighReference.Number_Of_Bars Then
                NumberHigh = NumberHigh + 1
            End If

            ' For top-only ladders using a specify type, the ladder-count answers are set to one
            ' less than the section count high. For example, `NumberHigh` 4 selects the answer
            ' whose value is 3 in both ladder questions.
            If (JoineryI.LadderType = LadderType.TopOnly Or JoineryI.LadderType = LadderType.TopOnly_Prairie) And InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Specify") > 0 Then
                For Each oAnswer As Answer In oGlass.Questions("Ladder Count").Answers
                    If oAnswer.FloatValue = NumberHigh - 1 Then
                        oGlass.Questions("Ladder Count").CurrentAnswer = oAnswer
                        Exit For
                    End If
                Next
                For Each oAnswer As Answer In oGlass.Questions("Ladder Count Head").Answers
                    If oAnswer.FloatValue = NumberHigh - 1 Then
                        oGlass.Questions("Ladder Count Head").CurrentAnswer = oAnswer

                        Exit For
                    End If
                Next
            Else
                ' When only vertical ladder bars are used, the width count comes from the ladder
                ' count: "Left & Right" with a ladder count of 2 gives 5, and a single side gives
                ' 3.
                If oGlass.Questions("Horizontal Bars").CurrentStringValue = "None" Then
                    Select Case oGlass.Questions("Vertical Bars").CurrentStringValue
                        Case "Left & Right"
                            NumberWide = oGlass.Questions("Ladder Count").CurrentFloatValue * 2 + 1
                        Case "Left Only", "Right Only", "Centered"
                            NumberWide = oGlass.Questions("Ladder Count").CurrentFloatValue + 1
                    End Select
                End If

                If oGlass.Questions("Vertical Bars").CurrentStringValue = "None" Then
                    Select Case oGlass.Questions("Horizontal Bars").CurrentStringValue
                        Case "Top & Bottom"
                            NumberHigh = oGlass.Questions("Ladder Count").CurrentFloatValue * 2 + 1
                        Case "Top Only", "Bottom Only", "Centered"
                            ' New England ladders keep the `NumberHigh` already read from the
                            ' question.
                            If JoineryI.LadderType <> LadderType.NewEngland Then
                                NumberHigh = oGlass.Questions("Ladder Count").CurrentFloatValue + 1
                            End If
                    End Select
                End If
            End If

            ' The lower-width questions are used only by New England ladders. Even then they are
            ' zeroed when the class's two panes do not overlap vertically: for example, pane 0
            ' starting at 50 and pane 1 spanning 0–40 gives 50 > 40.
            If JoineryI.LadderType = LadderType.NewEngland Then
                'find out if Lower number wide should be set to 0
                If glass.Count = 2 Then
                    If glass.Item(0).DOStartY > (glass.Item(1).DOStartY + glass.Item(1).DOHeight) Or glass.Item(1).DOStartY > (glass.Item(0).DOStartY + glass.Item(0).DOHeight) Then
                        LowerNumWide = 0
                    End If
                End If
            Else
                LowerNumWide = 0
            End If

            ' The section counts are turned into question counts here; the loops below show
            ' questions 1 to count − 1. The baseline types show one question per interior
            ' division. The continuous and daylight-opening types add one, so 3 sections show
            ' questions 1–3.
            Select Case CustomSpecify
                Case "CL Coordinates from OS Unit", "CL Coordinates from OS Glass (Baseline)"
                    'do nothing
                Case "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)", "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)"
                    If NumberWide > 1 Then
                        NumberWide = NumberWide + 1
                    End If

                    If LowerNumWide > 1 Then
                        LowerNumWide = LowerNumWide + 1
                    End If

                    If NumberHigh > 1 Then
                        NumberHigh = NumberHigh + 1
                    End If
                Case Else
                    ' The hub and outside-to-outside types only need one half of a symmetric
                    ' layout. For example, 5 sections give (5 − 1) / 2 + 1 = 3, showing 2
                    ' questions, and 4 sections give 4 / 2 − 1 + 1 = 2, showing 1 question.
                    ' `LowerNumWide` is left as it was.
                    If CustomSpecify = "Hub(s) Width" OrElse CustomSpecify = "Outside to Outside" Then
                        If NumberWide Mod 2 = 0 Then
                            NumberWide = NumberWide / 2 - 1
                        Else
                            NumberWide = (NumberWide - 1) / 2
                        End If
                        NumberWide = NumberWide + 1


                        If NumberHigh Mod 2 = 0 Then
                            NumberHigh = NumberHigh / 2 - 1
                        Else
                            NumberHigh = (NumberHigh - 1) / 2
                        End If
                        NumberHigh = NumberHigh + 1
                    Else
                        ' Any other specify type shows no numbered questions.
                        NumberWide = 0
                        LowerNumWide = 0
                        NumberHigh = 0
                    End If
            End Select

            ' A count of 1 or less skips its loop. Question numbers with no matching question are
            ' skipped rather than stopping the loop.
            For lngCount = 1 To NumberWide - 1
                If Not oGlass.Questions("Vertical Specify " & lngCount) Is Nothing Then
                    oGlass.Questions("Vertical Specify " & lngCount).Visible = True
                End If
            Next
            For lngCount = 1 To LowerNumWide - 1
                If Not oGlass.Questions("Lower Vertical Specify " & lngCount) Is Nothing Then
                    oGlass.Questions("Lower Vertical Specify " & lngCount).Visible = True
                End If
            Next
            For lngCount = 1 To NumberHigh - 1
                If Not oGlass.Questions("Horizontal Specify " & lngCount) Is Nothing Then
                    oGlass.Questions("Horizontal Specify " & lngCount).Visible = True
                End If
            Next
        End If

    End Sub

#End Region

End Class   'end class
