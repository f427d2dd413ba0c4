' Sets which answers the grille questions on one pane of glass offer, from the daylight-opening
' size, bar thickness, pattern type and checkrail setup held on JoineryI and Grilleapp.
' SetAnswerVisibility caps the "Number Wide" and "Number High" answers so no daylight falls under
' the minimum. It then narrows the answers for rectangle and diamond patterns, the checkrail
' questions and the per-bar applied questions. ValidateCurrentAnswer runs after each pass so the
' selection moves to a visible answer. SetBringThroughVisibility decides whether bars from
' GetPreviousHorizontalGrilleBars and GetPreviousVerticalGrilleBars are carried into this pane,
' and locks the count questions to match them; ValidateDiamondAngle is the angle test the diamond
' branch uses.
Imports System.Math
Imports ZALDETIA.Services
Imports ZALDETIA.Constants
Imports ZALDETIA.Constants.GrillePatterns
Imports ZALDETIA.ProductDrawingControl.Drawings
Imports ZALDETIA.Exceptions
Imports ZALDETIA.Questions.Managers
Imports ZALDETIA.DataLayer

Partial Public Class GP25
    Inherits clsGrillePattern

#Region "Answer visibility subs"
    ''' <summary>
    ''' Runs two passes over the count questions, then the pattern-specific and checkrail passes.
    ''' Worked example for the cap with Equal_Daylights, DOSize 30, BarThickness 1 and
    ''' MinDLODistance 8: one daylight gives 30, two give 14.5, three give 9.33 and four give 6.75.
    ''' The loop stops at i = 4, so counts 1 to 3 stay visible. If no count is too small, the loop
    ''' ends with i at Count + 1 and nothing is capped.
    ''' </summary>
    Private Sub SetAnswerVisibility(ByVal oGlass As Glass)

        Dim oAnsList As AnswerList
        Dim i As Integer, j As Integer
        Dim WideHighCondition As Integer
        Dim oAns As Answer
        Dim oAnsWide As Question = oGlass.Questions("Grille Division Type")
        Dim AnsWidth As Single
        Dim DOSize As Single
        Dim Dim1 As Single
        Dim Dim2 As Single
        Dim p As Integer
        Dim StartLoop As Integer
        ' Pass 0 handles the width and "Number Wide"; pass 1 handles the height and "Number High".
        ' oAnsWide is reassigned in each pass.
        For p = 0 To 1 'A loop for width then height

            ' The three LightSpeed offsets are saved so GetDOWidth and GetDOHeight measure with
            ' the _ForAnswerVis offsets. They are put back straight after the measurement, so any
            ' later reader of JoineryI sees the normal offsets. Skipping the restore would leave
            ' the answer-visibility offsets in place.
            Dim originalLSValues(2) As Single
            originalLSValues(0) = JoineryI.LightSpeedWidthOffset
            originalLSValues(1) = JoineryI.LightSpeed_SillOffset
            originalLSValues(2) = JoineryI.LightSpeed_HeadOffset
            ' Sill and head both take the same height offset for this measurement.
            JoineryI.LightSpeedWidthOffset = JoineryI.LightSpeedWidthOffset_ForAnswerVis
            JoineryI.LightSpeed_SillOffset = JoineryI.LightSpeedHeightOffset_ForAnswerVis
            JoineryI.LightSpeed_HeadOffset = JoineryI.LightSpeedHeightOffset_ForAnswerVis


            If p = 0 Then
                oAnsWide = oGlass.Questions("Number Wide")
                ' DOSize is read below as the span being divided into daylights.
                GetDOWidth(oGlass, window, Dim1, DOSize, JoineryI)
                ' StartLoop is the smallest count that is always shown, even when it is at or past
                ' the cap.
                StartLoop = 1
            Else
                oAnsWide = oGlass.Questions("Number High")
                GetDOHeight(oGlass, window, Dim2, DOSize, JoineryI)
                StartLoop = 1
            End If
            JoineryI.LightSpeedWidthOffset = originalLSValues(0)
            JoineryI.LightSpeed_SillOffset = originalLSValues(1)
            JoineryI.LightSpeed_HeadOffset = originalLSValues(2)

            'Must set minimum for each question showing so can hide answers
            If Not IsNothing(oGlass.Questions("Grille Division Type")) Then
                If oGlass.Questions("Grille Division Type").CurrentStringValue = "None" Then StartLoop = 1
            End If

            oAnsList = oAnsWide.Answers
            ' i is the number of daylights tried. With equal daylights the bar widths come off
            ' first and the rest is shared out. Otherwise one bar width comes off each share: 30 /
            ' 4 - 1 = 6.5. The first i whose daylight is under the minimum becomes the exclusive
            ' upper limit.
            For i = 1 To oAnsList.Count
                If JoineryI.DivisionType = DivisionType.Equal_Daylights Then
                    AnsWidth = (DOSize - (Grilleapp.BarThickness * (i - 1))) / i
                Else
                    AnsWidth = (DOSize / (i)) - (Grilleapp.BarThickness)
                End If
                If AnsWidth < JoineryI.MinDLODistance Then
                    Exit For
                End If
            Next
            ' A cross pattern is capped at i = 2, so only the count 1 (plus StartLoop) stays
            ' visible.
            If JoineryI.XPatternValid Then
                'Force for cross pattern
                i = 2
            End If

            ' Past 10, i is stepped back to the highest index that still has an answer, because
            ' later code selects Answers(i - 1) by that index.
            If i > 10 Then
                'Width or height over 10 so need to know number of last answer so can set current answer
                Do While oAnsWide.Answers(i) Is Nothing
                    i = i - 1
                Loop
            End If

            'If count bars and at or below minimum then only minimum is on
            Select Case JoineryI.WideHighReference
                ' When counts are bars rather than daylights, both the cap and the minimum drop by
                ' one: a limit of 4 daylights becomes 3 bars, and the minimum 1 becomes 0.
                Case WideHighReference.Number_Of_Bars
                    StartLoop = StartLoop - 1
                    i = i - 1
            End Select

            ' Each answer below the cap, or equal to StartLoop, is shown. Any other answer is
            ' hidden, and if it was the current one the selection moves to Answers(i - 1). For
            ' example, with a cap of 4 and a current value of 5, the selection becomes Answers(3).
            For j = 0 To oAnsList.Count
                If Not oAnsList(j) Is Nothing Then
                    If oAnsList(j).FloatValue < (i) Then
                        'Width or height less than max allowed
                        oAnsList(j).Visible = True
                    ElseIf oAnsList(j).FloatValue = StartLoop Then
                        'Width or height at min so show
                        oAnsList(j).Visible = True
                    Else
                        'Width or height too large so hide
                        If oAnsWide.CurrentFloatValue = oAnsList(j).FloatValue AndAlso oAnsList(j).FloatValue >= i Then
                            oAnsWide.CurrentAnswer = oAnsWide.Answers(i - 1)
                        End If
                        oAnsList(j).Visible = False
                    End If
                End If
            Next
        Next p
        ' Under Daylight_Opening, answer index 0 of both counts is hidden.
        If JoineryI.WideHighReference = WideHighReference.Daylight_Opening Then
            If Not oGlass.Questions("Number Wide").Answers(0) Is Nothing Then
                oGlass.Questions("Number Wide").Answers(0).Visible = False
            End If
            If Not oGlass.Questions("Number High").Answers(0) Is Nothing Then
                oGlass.Questions("Number High").Answers(0).Visible = False
            End If
        End If
        ' Hiding may have removed the selected answer, so each count question is re-checked
        ' against its visible answers.
        ValidateCurrentAnswer(oGlass.Questions("Number Wide"))
        ValidateCurrentAnswer(oGlass.Questions("Number High"))

        ' WideHighCondition is the minimum count: 1 daylight, or 0 bars. When the width sits at
        ' that minimum, the matching height answer is hidden, so the two counts cannot both be at
        ' their minimum. If the height was on it, the height moves to its first visible answer.
        If JoineryI.PatternType = PatternTypes.Rectangle Then
            WideHighCondition = 1
            Select Case JoineryI.WideHighReference
                Case WideHighReference.Number_Of_Bars
                    WideHighCondition = 0
            End Select
            'Hide grille answer for no grille and hide wide or high if at min
            If oGlass.Questions("Grille Division Type").CurrentStringValue <> "None" Then
                If oGlass.Questions("Number Wide").CurrentFloatValue = WideHighCondition Then
                    oGlass.Questions("Number High").Answers(WideHighCondition).Visible = False
                    If oGlass.Questions("Number High").CurrentFloatValue = WideHighCondition Then
                        For Each oAns In oGlass.Questions("Number High").Answers
                            If oAns.Visible Then
                                oGlass.Questions("Number High").CurrentAnswer = oAns
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If
        End If

        If JoineryI.PatternType = PatternTypes.Cross Then
            If JoineryI.PatternType = PatternTypes.Cross Then
            End If
        End If
        ' The diamond check builds the x edges of the daylights from the current width count.
        ' Then, for each "Number High" answer, it builds the y edges and the diagonal bar angles,
        ' and hides the answer if any pair of angles fails ValidateDiamondAngle.
        If JoineryI.PatternType = PatternTypes.Diamond Then
            Dim WaistX As Single
            Dim WaistY As Single
            Dim BarX As Single
            Dim BarY As Single
            Dim NewWidth As Integer
            Dim StartXArray() As Single
            NewWidth = oGlass.Questions("Number Wide").CurrentFloatValue
            ' NewWidth is a daylight count: used as is under Daylight_Opening, otherwise bars + 1.
            Select Case JoineryI.WideHighReference
                Case WideHighReference.Daylight_Opening
                    NewWidth = oGlass.Questions("Number Wide").CurrentFloatValue
                Case Else
                    NewWidth = CInt(oGlass.Questions("Number Wide").CurrentFloatValue) + 1
            End Select

            ' Example: with DOWidth 30, BarThickness 1 and NewWidth 3, each daylight is (30 - 2) /
            ' 3 = 9.333.
            AnsWidth = (oGlass.DOWidth - (Grilleapp.BarThickness * (NewWidth - 1))) / NewWidth
            ReDim StartXArray(NewWidth)
            ' When NewWidth is 0, the array has one slot and writing StartXArray(1) throws. The
            ' catch leaves only the left edge filled.
            Try
                ' The array holds the left edge, then bar centres, then the right edge. With
                ' DOStartX 0 the values are 0, 9.833 and 20.167, and slot 3 is overwritten from
                ' 30.5 to 30 by the right-edge assignment.
                StartXArray(0) = oGlass.DOStartX
                StartXArray(1) = oGlass.DOStartX + AnsWidth + (Grilleapp.BarThickness / 2)
                For i = 2 To NewWidth
                    StartXArray(i) = StartXArray(i - 1) + AnsWidth + (Grilleapp.BarThickness)
                Next
                StartXArray(UBound(StartXArray)) = oGlass.DOStartX + oGlass.DOWidth
            Catch
            End Try

            Dim NewHeight As Integer
            Dim StartYArray() As Single


            oAnsWide = oGlass.Questions("Number High")
            ' Every height answer is tested on its own against the current width, so only heights
            ' that make a valid diamond stay offered.
            For Each oAns In oAnsWide.Answers
                NewHeight = CInt(oAns.FloatValue)
                Select Case JoineryI.WideHighReference
                    Case WideHighReference.Daylight_Opening
                        NewHeight = oAns.FloatValue
                    Case Else
                        NewHeight = CInt(oAns.FloatValue) + 1
                End Select
                ' A daylight count under 1 leaves no opening to divide, so the answer is hidden
                ' outright.
                If NewHeight >= 1 Then
                    AnsWidth = (oGlass.DOHeight - (Grilleapp.BarThickness * (NewHeight - 1))) / NewHeight
                    ReDim StartYArray(NewHeight)
                    StartYArray(0) = oGlass.DOStartY
                    StartYArray(1) = oGlass.DOStartY + AnsWidth + (Grilleapp.BarThickness / 2)
                    ' This loop stops one short of NewHeight because the last slot is always set
                    ' to the far edge next.
                    For i = 2 To NewHeight - 1
                        StartYArray(i) = StartYArray(i - 1) + AnsWidth + (Grilleapp.BarThickness)
                    Next
                    StartYArray(UBound(StartYArray)) = oGlass.DOStartY + oGlass.DOHeight
                    Dim BarCount As Integer
                    ' There is one diagonal for each interior edge crossing. For example, 3 width
                    ' slots and 2 height slots give 3 + 2 - 1 = 4 bars.
                    BarCount = UBound(StartXArray)
                    BarCount = BarCount + UBound(StartYArray) - 1
                    Dim BarAngleArray(BarCount) As Single
                    ' The first UBound(StartYArray) bars start on the DOStartX edge, walking
                    ' through the y edges from the top index down; later bars start on the
                    ' DOStartY edge at successive x edges. The other end runs along the far y edge
                    ' while i is within the x slots, then up the far x edge.
                    For i = 1 To BarCount
                        If i <= UBound(StartYArray) Then
                            WaistX = oGlass.DOStartX
                            WaistY = StartYArray(UBound(StartYArray) - i)
                        Else
                            WaistX = StartXArray(i - UBound(StartYArray))
                            WaistY = oGlass.DOStartY
                        End If
                        If i <= UBound(StartXArray) Then
                            BarX = StartXArray(i)
                            BarY = oGlass.DOStartY + oGlass.DOHeight
                        Else
                            BarX = oGlass.DOStartX + oGlass.DOWidth
                            BarY = StartYArray(UBound(StartYArray) - (i - UBound(StartXArray)))
                        End If
                        BarAngleArray(i) = GetAngle(WaistX, WaistY, BarX, BarY)
                    Next
                    Dim IsValid As Boolean
                    IsValid = True
                    ' Every pair is compared, including each angle with itself because j starts at
                    ' i. The first failing pair ends both loops.
                    For i = 1 To UBound(BarAngleArray)
                        For j = i To UBound(BarAngleArray)
                            IsValid = ValidateDiamondAngle(BarAngleArray(i), BarAngleArray(j), JoineryI.DiamondMinAngle)
                            If Not IsValid Then Exit For
                        Next
                        If Not IsValid Then Exit For
                    Next
                    If Not IsValid Then
                        oAns.Visible = False
                    End If
                Else
                    oAns.Visible = False
                End If
            Next
            ValidateCurrentAnswer(oAnsWide)
        End If
        ' Checkrail orientation answers follow CheckrailSetup. With VerticalAndHorizontal, a
        ' direction is only offered when its count is above 1. The "No" answer is always re-shown
        ' afterwards.
        oAnsWide = oGlass.Questions("Checkrail Orientation")
        If Not IsNothing(oAnsWide) Then
            For Each oAns In oAnsWide.Answers
                Select Case JoineryI.CheckrailSetup
                    Case CheckRailSetups.Horizontal
                        If oAns.BackendName = "Horizontal" Then
                            oAns.Visible = True
                        Else
                            oAns.Visible = False
                        End If
                    Case CheckRailSetups.Vertical
                        If oAns.BackendName = "Vertical" Then
                            oAns.Visible = True
                        Else
                            oAns.Visible = False
                        End If

                    Case CheckRailSetups.VerticalAndHorizontal
                        oAns.Visible = False
                        If oAns.BackendName = "Horizontal" Then
                            If oGlass.Questions("Number High").CurrentFloatValue > 1 Then
                                oAns.Visible = True
                            End If
                        ElseIf oAns.BackendName = "Vertical" Then
                            If oGlass.Questions("Number Wide").CurrentFloatValue > 1 Then
                                oAns.Visible = True
                            End If
                        Else
                            oAns.Visible = False
                        End If
                End Select
                If oAns.DisplayName = "No" Then
                    oAns.Visible = True
                End If

            Next
            ValidateCurrentAnswer(oAnsWide)
            Dim CheckrailBarValue As Single
            ' CheckrailBarValue takes the count in the chosen direction, and stays 0 for any other
            ' answer.
            Select Case oAnsWide.CurrentStringValue

                Case "Horizontal"
                    CheckrailBarValue = oGlass.Questions("Number High").CurrentFloatValue
                Case "Vertical"
                    CheckrailBarValue = oGlass.Questions("Number Wide").CurrentFloatValue
            End Select
            ' Daylight counts are turned into bar counts: 4 high gives 3 bars. Bar counts are used
            ' as they are.
            Select Case JoineryI.WideHighReference
                Case WideHighReference.Daylight_Opening
                    CheckrailBarValue = CheckrailBarValue - 1
                Case WideHighReference.Number_Of_Bars
            End Select
            oAnsWide = oGlass.Questions("Checkrail Bar Number")

            If Not IsNothing(oAnsWide) Then
                ' Only the answers keyed "1" up to the bar count are shown, looked up by their
                ' string names.
                oAnsWide.HideAllAnswers()
                For i = 1 To CheckrailBarValue
                    If Not IsNothing(oAnsWide.Answers(i.ToString)) Then
                        oAnsWide.Answers(i.ToString).Visible = True
                    End If
                Next


                ' For Typical division with a checkrail, the selection defaults to the middle bar.
                ' With 3 bars, CInt(2) gives "2". With 4 bars, CInt(2.5) rounds to even, also
                ' giving "2". With 2 bars, CInt(1.5) gives "2".
                If InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Typical") > 0 Then
                    ' The test only passes when CheckrailBarValue is not 0.
                    If CheckrailBarValue + 1 <> 1 Then
                        If JoineryI.CheckrailThickness > 0 AndAlso (JoineryI.CheckrailSetup = CheckRailSetups.Horizontal Or _
                            JoineryI.CheckrailSetup = CheckRailSetups.VerticalAndHorizontal) Then
                            Try
                                oAnsWide.CurrentAnswer = oAnsWide.Answers(CInt((CheckrailBarValue + 1) / 2).ToString)
                            Catch
                            End Try
                        End If
                    End If
                End If
            End If
        End If

        'Horizontal Applied x Answer
        i = 1
        ' Applied questions are numbered from 1, and the loop stops at the first number with no
        ' question. Their answers are only opened up when the checkrail is chosen per bar.
        Dim Location As String = "Horizontal"
        Do Until IsNothing(oGlass.Questions(Location & " Applied " & i))
            oAnsWide = oGlass.Questions(Location & " Applied " & i)
            If Not IsNothing(oAnsWide) Then
                If JoineryI.HasCheckrail AndAlso JoineryI.CheckrailSetup = CheckRailSetups.SelectperBar Then
                    oAnsWide.ShowAllAnswers()
                    ValidateCurrentAnswer(oAnsWide)
                End If
            End If
            i = i + 1
        Loop

        'Vertical Applied x Answer
        i = 1
        ' The vertical applied questions follow the same numbering and stop rule as the horizontal
        ' ones.
        Location = "Vertical"
        Do Until IsNothing(oGlass.Questions(Location & " Applied " & i))
            oAnsWide = oGlass.Questions(Location & " Applied " & i)
            If Not IsNothing(oAnsWide) Then
                If JoineryI.HasCheckrail AndAlso JoineryI.CheckrailSetup = CheckRailSetups.SelectperBar Then
                    oAnsWide.ShowAllAnswers()
                    ValidateCurrentAnswer(oAnsWide)
                End If
            End If
            i = i + 1
        Loop
    End Sub
    ''' <summary>
    ''' Sets the "Bring Horizontal Bars Through" and "Bring Vertical Bars Through" questions, then
    ''' locks the counts that follow from them. When AllDosSame is set and this pane is not at
    ''' glass(0)'s position, LinkHorizontal makes both questions copy glass(0)'s answers and stay
    ''' hidden.
    ''' </summary>
    Private Sub SetBringThroughVisibility(ByVal oGlass As Glass, ByVal AllDosSame As Boolean)
        Dim i As Integer
        'Get previous bar is used to see if parent has the grille bars or if first override then other window has grille bars
        Dim LinkHorizontal As Boolean = False
        If AllDosSame Then
            ' Positions count as equal within 0.0625 on both axes. For example, offsets of 0.05
            ' and 0 still count as the same pane, so there is no link.
            If Not (Math.Abs(oGlass.StartX - glass(0).StartX) <= 0.0625 And Math.Abs(oGlass.StartY - glass(0).StartY) <= 0.0625) Then
                LinkHorizontal = True
            End If
        End If

        Dim TempQ As Question
        ' Only Custom or Typical division types take part. Any other type hides both questions and
        ' sets them to "No".
        If InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Custom") > 0 Or _
          InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Typical") > 0 Then
            Dim PreviousGrilleBars As GrilleBarList
            PreviousGrilleBars = GetPreviousHorizontalGrilleBars(oGlass)
            Dim IsGrillePatternSynchronized As Boolean
            IsGrillePatternSynchronized = ValidatePreviousGrilleBars(oGlass, PreviousGrilleBars)
            Dim PreviousBarCount As Integer
            PreviousBarCount = PreviousGrilleBars.Count
            TempQ = oGlass.Questions("Bring Horizontal Bars Through")

            ' A diamond pattern treats the bar list as empty, so horizontal bring-through is
            ' hidden.
            If JoineryI.PatternType = PatternTypes.Diamond Then
                'Hide through for diamond
                PreviousBarCount = 0
            End If
            If LinkHorizontal = False Then
                If PreviousBarCount >= 1 Then
                    ' Hidden or locked but in sync opens the question at "Yes". Out of sync forces
                    ' "No", hides "Yes" and locks the question. In sync with "Yes" hidden reopens
                    ' it at "Yes". Any other state only unlocks the question.
                    If (TempQ.Visible = False Or TempQ.Locked = True) And IsGrillePatternSynchronized = True Then
                        TempQ.CurrentAnswer = TempQ.Answers("Yes")
                        TempQ.Answers("Yes").Visible = True
                        TempQ.Locked = False
                    ElseIf IsGrillePatternSynchronized = False Then
                        TempQ.CurrentAnswer = TempQ.Answers("No")
                        TempQ.Answers("Yes").Visible = False
                        TempQ.Locked = True
                    ElseIf IsGrillePatternSynchronized = True And TempQ.Answers("Yes").Visible = False Then
                        TempQ.CurrentAnswer = TempQ.Answers("Yes")
                        TempQ.Answers("Yes").Visible = True
                        TempQ.Locked = False
                    Else
                        TempQ.Locked = False
                    End If
                    TempQ.Visible = True
                Else
                    TempQ.Visible = False
                    TempQ.Locked = False
                    TempQ.CurrentAnswer = TempQ.Answers("No") 'This is for bringing through with vertical bars that have horizontal bars on other window
                End If
            Else
                ' The answer is matched by glass(0)'s BackendName, so both panes must share answer
                ' names.
                TempQ.CurrentAnswer = TempQ.Answers(glass(0).Questions("Bring Horizontal Bars Through").CurrentAnswer.BackendName)
                TempQ.Visible = False
                TempQ.Locked = False
            End If

            'Setting number high for custom grille pattern
            TempQ = oGlass.Questions("Number High")

            ' When horizontal bars are brought through, the bar spacing and the count are locked
            ' so the brought bars are not disturbed.
            If oGlass.Questions("Bring Horizontal Bars Through").CurrentStringValue = "Yes" Then
                If JoineryI.PatternType = PatternTypes.Cross Then
                    If Not oGlass.Questions("Grille Bar Spacing") Is Nothing Then
                        'Lock down grille bar spacing so stuff brought through doesn't get disturbed
                        oGlass.Questions("Grille Bar Spacing").Locked = True
                        'Get largest drawstarty for bars on other window and make that the horizontal location not allowed
                        Dim GrilleBar As GrilleBar
                        Dim DrawStartYNotAllowed As Single
                        DrawStartYNotAllowed = -1
                        For Each GrilleBar In PreviousGrilleBars
                            ' The first bar always replaces the -1 start value, and after that the
                            ' largest DrawStartY is kept.
                            If DrawStartYNotAllowed < 0 Or DrawStartYNotAllowed < GrilleBar.DrawStartY Then
                                DrawStartYNotAllowed = GrilleBar.DrawStartY
                            End If
                        Next
                        If DrawStartYNotAllowed > 0 Then
                            ' Example: with DOStartY 0, DOHeight 40, the largest DrawStartY 25 and
                            ' BarThickness 1, the spacing is 40 - 25 - 0.5 = 14.5.
                            oGlass.Questions("Grille Bar Spacing").CurrentFloatValue = oGlass.DOStartY + oGlass.DOHeight - DrawStartYNotAllowed - (Grilleapp.BarThickness / 2)
                        End If
                    End If
                End If
                ' The count is chosen by index: 2 brought bars select Answers(2) under
                ' Number_Of_Bars, or Answers(3) as daylights otherwise.
                If JoineryI.WideHighReference = WideHighReference.Number_Of_Bars Then
                    TempQ.CurrentAnswer = TempQ.Answers(PreviousBarCount)
                Else
                    TempQ.CurrentAnswer = TempQ.Answers(PreviousBarCount + 1)
                End If
                TempQ.Locked = True
                ' Each "Horizontal Specify n" question that exists is locked so brought bar
                ' positions cannot be edited.
                For i = 1 To TempQ.Answers.Count
                    If Not oGlass.Questions("Horizontal Specify " & i) Is Nothing Then
                        oGlass.Questions("Horizontal Specify " & i).Locked = True
                    End If
                Next
            ElseIf InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Custom") > 0 Then
            End If
            'Set first Bring through vertical bars
            TempQ = oGlass.Questions("Bring Vertical Bars Through")
            TempQ.Locked = False
            Dim PreviousVBars As GrilleBarList
            PreviousVBars = GetPreviousVerticalGrilleBars(oGlass)
            IsGrillePatternSynchronized = ValidatePreviousGrilleBars(oGlass, PreviousVBars)
            If JoineryI.PatternType = PatternTypes.Diamond Then PreviousVBars = New GrilleBarList
            If LinkHorizontal = False Then
                If PreviousVBars.Count > 0 Then
                    ' "Yes" is only defaulted when the question goes from hidden to shown, so an
                    ' earlier user choice is kept.
                    If TempQ.Visible = False Then
                        TempQ.CurrentAnswer = TempQ.Answers("Yes")
                    End If
                    TempQ.Visible = True
                Else
                    TempQ.Visible = False
                    TempQ.CurrentAnswer = TempQ.Answers("No")
                End If
            Else
                TempQ.CurrentAnswer = TempQ.Answers(glass(0).Questions("Bring Vertical Bars Through").CurrentAnswer.BackendName)
                TempQ.Visible = False
            End If
            ' "Yes" is only offered when the vertical bars are in sync. If "Yes" was hidden and
            ' "No" is selected, the selection switches to "Yes".
            If IsGrillePatternSynchronized = True Then
                If TempQ.Answers("Yes").Visible = False And TempQ.CurrentStringValue = "No" Then
                    TempQ.CurrentAnswer = TempQ.Answers("Yes")
                End If
                TempQ.Answers("Yes").Visible = True
            Else
                TempQ.Answers("Yes").Visible = False
            End If
            ' "Custom Aligned" is offered only when the bars from GetPreviousPoints pass the same
            ' sync check.
            Dim CustomGrillBars As GrilleBarList = GetPreviousPoints(oGlass)
            IsGrillePatternSynchronized = ValidatePreviousGrilleBars(oGlass, CustomGrillBars)
            If IsGrillePatternSynchronized = True Then
                TempQ.Answers("Custom Aligned").Visible = True
            Else
                TempQ.Answers("Custom Aligned").Visible = False
            End If

            ' The flag is set when the current answer is hidden, and then the first visible answer
            ' is selected instead.
            If TempQ.Visible = True Then
                Dim FoundVisible As Boolean = False
                Dim OAns As Answer
                For Each OAns In TempQ.Answers
                    If OAns.StringValue = TempQ.CurrentStringValue Then
                        If Not OAns.Visible Then
                            FoundVisible = True
                        End If
                    End If
                Next
                If FoundVisible Then
                    For Each OAns In TempQ.Answers
                        If OAns.Visible = True Then
                            TempQ.CurrentAnswer = OAns
                            Exit For
                        End If
                    Next
                End If
            End If
            ' "Custom Aligned" takes its count from the GetPreviousPoints list. The count then
            ' maps onto an answer index the same way as for the horizontal bars.
            If TempQ.CurrentStringValue = "Yes" Or TempQ.CurrentStringValue = "Custom Aligned" Then
                If TempQ.CurrentStringValue = "Custom Aligned" Then
                    PreviousVBars = CustomGrillBars
                End If
                TempQ = oGlass.Questions("Number Wide")
                If JoineryI.WideHighReference = WideHighReference.Number_Of_Bars Then
                    TempQ.CurrentAnswer = TempQ.Answers(PreviousVBars.Count)
                Else
                    TempQ.CurrentAnswer = TempQ.Answers(PreviousVBars.Count + 1)
                End If
                TempQ.Locked = True
                For i = 1 To TempQ.Answers.Count
                    If Not oGlass.Questions("Vertical Specify " & i) Is Nothing Then
                        oGlass.Questions("Vertical Specify " & i).Locked = True
                    End If
                Next
            End If
        Else
            TempQ = oGlass.Questions("Bring Horizontal Bars Through")
            TempQ.Visible = False
            TempQ.CurrentAnswer = TempQ.Answers("No")
            TempQ = oGlass.Questions("Bring Vertical Bars Through")
            TempQ.Visible = False
            TempQ.CurrentAnswer = TempQ.Answers("No")
        End If
    End Sub
    ''' <summary>
    ''' MinAngle is in degrees and is converted to radians: 30 becomes 0.5236. AngleC is the third
    ''' angle of a triangle with angles A and B, and AngleD equals A + B. For example, A = 0.8 and B
    ''' = 0.9 give C = 1.44 and D = 1.7, which passes. A + B = 3.0 gives C = 0.14, which fails
    ''' against 0.5236.
    ''' </summary>
    Private Function ValidateDiamondAngle(ByVal BarXAngle As Single, ByVal BaryAngle As Single, ByVal MinAngle As Single) As Boolean
        Dim MinRadianAngle As Single
        MinRadianAngle = MinAngle / 360 * 2 * PI

        Dim AngleA, AngleB, AngleC, AngleD As Single

        AngleA = BaryAngle
        AngleB = BarXAngle
        AngleC = PI - (AngleA + AngleB)
        AngleD = PI - AngleC

        ValidateDiamondAngle = True
        If AngleC < MinRadianAngle Or AngleD < MinRadianAngle Then
            ValidateDiamondAngle = False
        ElseIf AngleC > PI Or AngleD > PI Then
            ValidateDiamondAngle = False
        Else
            ValidateDiamondAngle = True
        End If

    End Function

#End Region
End Class 'GP25
