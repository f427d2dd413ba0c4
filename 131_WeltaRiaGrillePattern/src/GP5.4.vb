' Recomputes a glass pane's grille "Specify" answers from the bars already laid out on it, so the
' answers match the drawn positions. SetSpecifyValues first snapshots the current positive
' Horizontal and Vertical Specify answers. When a Custom Specify Type question exists, it keeps
' one bar per position from GrilleBars, sorts their Y and X positions, and writes distances back
' against the chosen reference: unit, glass, daylight opening or mirrored bar pairs. A rounding
' pass then adjusts the written values per the JoineryI settings, and for continuous types spreads
' any leftover so the spacings add up to the full width or height. For ladder joinery the new
' values are compared with the snapshot to set the matching Changed questions to "True".
Option Strict Off
Option Explicit On

Imports WeltaRia.CommonI

Partial Public Class GP5
    Inherits clsGrillePattern
#Region "Pattern Specific Procedures"

    ''' <summary>
    ''' Reads and writes questions on oGlass and reads GrilleBars, window, glass and JoineryI from
    ''' the class. Every answer is found by building a question name with a 1-based number suffix,
    ''' and the open-ended loops stop at the first number that has no question.
    ''' </summary>
    Private Sub SetSpecifyValues(ByVal oGlass As Glass)

        Dim oQuestion As Question

        Dim DivisionWide As Integer
        Dim DivisionHigh As Integer
        Dim DivisionCount As Integer
        Dim bHasHorizontal As Boolean
        Dim bHasVertical As Boolean
        Dim i As Integer
        Dim bFlag As Boolean
        Dim dBarThickness As Single
        Dim sType As GrilleBarTypes
        Dim Bars() As Single
        Dim Barsh() As Single
        Dim lvBars() As Single
        Dim iCount As Integer
        Dim IsEvenCount As Integer
        Dim LowerIsEvenCount As Integer
        Dim HalfCount As Integer
        Dim CLV As Integer

        Dim Tol As Single
        Dim VBarLeftDOLocationFromDO As Single

        Dim HBarTopDOLocationFromDO As Single

        Dim OSu As Single

        Dim DOStartY As Single
        Dim DOWidth As Single
        Dim DOStartX As Single
        Dim DOHeight As Single

        Dim hBarThickness() As Single
        Dim vBarThickness() As Single

        Dim CLU As Single
        Dim CLJ As Single

        Dim tmpGrilleBars As New GrilleBarList
        Dim bPartial As Boolean
        Dim IsEven As Boolean
        Dim Bar As GrilleBar
        Dim OtherBar As GrilleBar

        Dim CLISpecifyType As String
        Dim CLIHDOStart As Single
        Dim CLIVDOStart As Single
        Dim CLIRDOStart As Single
        Dim CLIGHeight As Single
        Dim CLISpecifyDirection As String

        Dim Newstr As String
        Dim NewHstr As String
        Dim DivNum As Integer
        Dim UserCount As Integer

        DivisionCount = 0
        ' DivisionCount is zeroed before the call, and DivisionHigh and DivisionWide come back
        ' from it; they size the bar thickness arrays fetched for the daylight case.
        GetDivisionWideHigh(oGlass, DivisionHigh, DivisionWide, DivisionCount)

        dBarThickness = Grilleapp.BarThickness

        ' The default rounding tolerance is 1/32, and a positive RoundBarLocationsTolerance
        ' replaces it. Later code treats CInt(Tol) > 0 as a count of decimal places, so 1/32 (CInt
        ' gives 0) selects the RoundNearest paths instead.
        Tol = 1 / 32

        If JoineryI.RoundBarLocationsTolerance > 0 Then
            Tol = JoineryI.RoundBarLocationsTolerance
        End If

        '///////////////////////////////////
        ' Get Horizontal Spacings
        '///////////////////////////////////

        Dim dHorizontalSpecifyArray As New List(Of Single)
        ' These lists snapshot the Specify answers before any are rewritten; the ladder step at
        ' the end compares the rewritten answers against them to decide which Changed flags to
        ' set.
        Dim dVerticalSpecifyArray As New List(Of Single)

        '////////////////
        'JUST CHECK THE BRING VERTICAL BARS THROUGH QUESTION IN LADDER
        '////////////////

        bHasVertical = False
        oQuestion = oGlass.Questions("Bring Vertical Bars Through")
        If Not oQuestion Is Nothing Then
            ' A direction counts only if the answer is "Yes" or "Custom Aligned" and either the
            ' question is visible, or AllDOsSame is set and this is not the first glass. And binds
            ' tighter than Or, so the visibility test stands on its own.
            If (oQuestion.CurrentStringValue = "Yes" Or oQuestion.CurrentStringValue = "Custom Aligned") AndAlso (oQuestion.Visible Or JoineryI.AllDOsSame And oGlass IsNot glass(0)) Then
                bHasVertical = True
            End If
        End If

        ' The same test for horizontal bars decides whether the horizontal snapshot is taken and
        ' later compared.
        bHasHorizontal = False
        oQuestion = oGlass.Questions("Bring Horizontal Bars Through")
        If Not oQuestion Is Nothing Then
            If (oQuestion.CurrentStringValue = "Yes" Or oQuestion.CurrentStringValue = "Custom Aligned") AndAlso (oQuestion.Visible Or JoineryI.AllDOsSame And oGlass IsNot glass(0)) Then
                bHasHorizontal = True
            End If
        End If

        If bHasHorizontal Then
            i = 1

            ' Walks Horizontal Specify 1, 2, ... until a number has no question. Only answers
            ' above zero enter the list, so after a zero answer the list index no longer equals
            ' the question number minus one.
            Do While Not (oGlass.Questions("Horizontal Specify " & i) Is Nothing)

                If oGlass.Questions("Horizontal Specify " & i).CurrentFloatValue > 0 Then
                    dHorizontalSpecifyArray.Add(oGlass.Questions("Horizontal Specify " & i).CurrentFloatValue)
                End If

                i = i + 1

            Loop
        End If

        If bHasVertical Then
            i = 1
            ' Same walk for the Vertical Specify answers; Lower Vertical Specify answers are not
            ' snapshotted.
            Do While Not (oGlass.Questions("Vertical Specify " & i) Is Nothing)
                If oGlass.Questions("Vertical Specify " & i).CurrentFloatValue > 0 Then
                    dVerticalSpecifyArray.Add(oGlass.Questions("Vertical Specify " & i).CurrentFloatValue)
                End If
                i = i + 1
            Loop
        End If

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'GET DATA FROM CUSTOM SPECIFY QUESTION
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If Not (oGlass.Questions("Custom Specify Type") Is Nothing) Then
            ' Everything from here to the rounding passes runs only when the pane has a Custom
            ' Specify Type question. Without it the answers are not rewritten, so the ladder
            ' comparison at the end finds nothing to flag.
            CLISpecifyType = oGlass.Questions("Custom Specify Type").CurrentStringValue
            If Not (oGlass.Questions("Custom Specify Direction") Is Nothing) Then
                CLISpecifyDirection = oGlass.Questions("Custom Specify Direction").CurrentStringValue
            Else
                ' With no direction question, numbering defaults to bottom-to-top, except for the
                ' top-to-bottom daylight type. Later code only tests whether this string contains
                ' "Bottom to Top".
                CLISpecifyDirection = "Left to Right, Bottom to Top"
                If CLISpecifyType = "Daylight Opening (Left to Right, Top to Bottom)" Then
                    CLISpecifyDirection = "Left to Right, Top to Bottom"
                End If
            End If

            bPartial = False
            IsEven = False

            ' Any type containing "Daylight", in any letter case, sets bPartial, which is passed
            ' only to the call that fills vBarThickness.
            If InStr(CLISpecifyType, "Daylight", vbTextCompare) > 0 Then
                bPartial = True
            End If

            '/////////////////////////
            'START NEW COORDINATE TRANSLATION PROCEDURE
            '/////////////////////////
            hBarThickness = getBarthickness(oGlass, "Vertical", DivisionHigh, False)
            ' These per-bar thicknesses are used only by the daylight case. hBarThickness (fetched
            ' with "Vertical") is read for vertical bars and vBarThickness (fetched with
            ' "Horizontal") for horizontal bars, with entry i-1 read as the thickness of the i-th
            ' sorted bar.
            vBarThickness = getBarthickness(oGlass, "Horizontal", DivisionWide, bPartial)

            For Each Bar In GrilleBars
                sType = Bar.GrilleBarType
                If sType <> GrilleBarTypes.Outline Then
                    '// create the two Do locations
                    VBarLeftDOLocationFromDO = Bar.DrawStartX + ((Bar.DrawEndX - Bar.DrawStartX) / 2)
                    HBarTopDOLocationFromDO = Bar.DrawStartY + ((Bar.DrawEndY - Bar.DrawStartY) / 2)

                    If VBarLeftDOLocationFromDO > oGlass.DOStartX And VBarLeftDOLocationFromDO < oGlass.DOStartX + oGlass.DOWidth And HBarTopDOLocationFromDO > oGlass.DOStartY And HBarTopDOLocationFromDO < oGlass.DOStartY + oGlass.DOHeight Then
                        ' A bar is dropped when a kept bar of the same type starts within one bar
                        ' thickness of it, strict on both sides. Example: with dBarThickness 0.75
                        ' and a kept HBar at StartY 10, an HBar at 10.5 is dropped but one at
                        ' 10.75 is kept. New England verticals use a fixed 1/32 window instead of
                        ' the bar thickness.
                        bFlag = False
                        For Each OtherBar In tmpGrilleBars
                            If OtherBar.GrilleBarType = Bar.GrilleBarType Then
                                If Bar.GrilleBarType = GrilleBarTypes.HBar Then
                                    If (Bar.DrawStartY + dBarThickness > OtherBar.DrawStartY And Bar.DrawStartY - dBarThickness < OtherBar.DrawStartY) Then
                                        bFlag = True
                                        Exit For
                                    End If
                                ElseIf Bar.GrilleBarType = GrilleBarTypes.VBar Then
                                    If JoineryI.LadderType = LadderType.NewEngland Then
                                        If (Bar.DrawStartX + 1 / 32 > OtherBar.DrawStartX And Bar.DrawStartX - 1 / 32 < OtherBar.DrawStartX) Then
                                            bFlag = True
                                            Exit For
                                        End If
                                    Else
                                        If (Bar.DrawStartX + dBarThickness > OtherBar.DrawStartX And Bar.DrawStartX - dBarThickness < OtherBar.DrawStartX) Then
                                            bFlag = True
                                            Exit For
                                        End If
                                    End If

                                End If
                            End If
                        Next OtherBar

                        If Not bFlag Then
                            ' The first bar seen at a position wins, so the order of GrilleBars
                            ' decides which duplicate supplies the coordinates.
                            tmpGrilleBars.Add(Bar)
                        End If
                    End If
                End If
            Next Bar


            '// redim the bars array to only contain actual Horizontal Bar locations 
            iCount = 1
            IsEvenCount = 1
            LowerIsEvenCount = 1
            ' Slot 0 of each array holds the Single default 0 and data starts at index 1, so
            ' UBound equals the number of bars collected. An empty list leaves UBound at 0, and
            ' the per-bar loops below then run no times.
            ReDim Bars(0)
            ReDim Barsh(0)
            ReDim lvBars(0)
            For Each Bar In tmpGrilleBars
                If Bar.GrilleBarType = GrilleBarTypes.HBar Then
                    ReDim Preserve Bars(iCount)
                    Bars(iCount) = Bar.DrawStartY
                    iCount = iCount + 1

                ElseIf Bar.GrilleBarType = GrilleBarTypes.VBar Then

                    ' And binds tighter than Or, so every vertical goes to Barsh unless the ladder
                    ' is New England. There, a bar touching only at its end goes to Barsh, one
                    ' touching at both ends goes to both Barsh and lvBars, and any other goes only
                    ' to lvBars.
                    If JoineryI.LadderType = LadderType.NewEngland And Bar.StartTouch = False And Bar.EndTouch = True Or JoineryI.LadderType <> LadderType.NewEngland Then
                        ReDim Preserve Barsh(IsEvenCount)
                        Barsh(IsEvenCount) = Bar.DrawStartX
                        IsEvenCount = IsEvenCount + 1
                    ElseIf JoineryI.LadderType = LadderType.NewEngland And Bar.StartTouch = True And Bar.EndTouch = True Then
                        ReDim Preserve Barsh(IsEvenCount)
                        Barsh(IsEvenCount) = Bar.DrawStartX
                        IsEvenCount = IsEvenCount + 1
                        ReDim Preserve lvBars(LowerIsEvenCount)
                        lvBars(LowerIsEvenCount) = Bar.DrawStartX
                        LowerIsEvenCount = LowerIsEvenCount + 1
                    Else
                        ReDim Preserve lvBars(LowerIsEvenCount)
                        lvBars(LowerIsEvenCount) = Bar.DrawStartX
                        LowerIsEvenCount = LowerIsEvenCount + 1
                    End If

                End If
            Next Bar

            '// rank the horizontal array for future reference
            Array.Sort(Bars)
            ' Sorting is ascending, so index 1 is the lowest Y or leftmost X. Slot 0 stays in
            ' front as long as every collected position is above zero.
            Array.Sort(Barsh)
            Array.Sort(lvBars)

            '//////////////////
            'GET DO HEIGHT AND WIDTH AND DO START X AND DO HEIGHT CALCULATIONS
            '/////////////////
            GetDOWidth(oGlass, window, DOStartX, DOWidth, JoineryI)
            ' DOStartX, DOWidth, DOStartY and DOHeight come back through these calls and are read
            ' only by the daylight case.
            GetDOHeight(oGlass, window, DOStartY, DOHeight, JoineryI)

            Select Case CLISpecifyType
                ' Writes absolute centreline positions measured from the unit's outside edges.
                ' Bottom to top numbers the bars upward from window.StartY; otherwise the
                ' distances are taken from the top edge and numbered from the top. Example: StartY
                ' 0, Height 40 and bars at 10 and 25 give H1=10, H2=25 bottom-up, or H1=15, H2=30
                ' top-down. Vertical values are always measured from window.StartX.
                Case "CL Coordinates from OS Unit"
                    For i = 1 To UBound(Bars)
                        If InStr(CLISpecifyDirection, "Bottom to Top") > 0 Then
                            CLV = i
                            oGlass.Questions("Horizontal Specify " & CLV).CurrentFloatValue = Bars(i) - window.StartY
                        Else
                            CLV = UBound(Bars) + 1 - i
                            oGlass.Questions("Horizontal Specify " & CLV).CurrentFloatValue = (window.StartY + window.Height) - Bars(i)
                        End If
                    Next
                    For i = 1 To UBound(Barsh)
                        oGlass.Questions("Vertical Specify " & i).CurrentFloatValue = Barsh(i) - window.StartX
                    Next
                    For i = 1 To UBound(lvBars)
                        oGlass.Questions("Lower Vertical Specify " & i).CurrentFloatValue = lvBars(i) - window.StartX
                    Next
                ' Same as the unit case, but measured from the glass's StartX, StartY and Height.
                Case "CL Coordinates from OS Glass (Baseline)"
                    For i = 1 To UBound(Bars)
                        If InStr(CLISpecifyDirection, "Bottom to Top") > 0 Then
                            CLV = i
                            oGlass.Questions("Horizontal Specify " & CLV).CurrentFloatValue = Bars(i) - oGlass.StartY
                        Else
                            CLV = UBound(Bars) + 1 - i
                            oGlass.Questions("Horizontal Specify " & CLV).CurrentFloatValue = (oGlass.StartY + oGlass.Height) - Bars(i)
                        End If
                    Next
                    For i = 1 To UBound(Barsh)
                        oGlass.Questions("Vertical Specify " & i).CurrentFloatValue = Barsh(i) - oGlass.StartX
                    Next
                    For i = 1 To UBound(lvBars)
                        oGlass.Questions("Lower Vertical Specify " & i).CurrentFloatValue = lvBars(i) - oGlass.StartX
                    Next
                ' Writes the gap from the edge to the first bar, then bar-to-bar gaps, then one
                ' extra value from the last bar to the far edge, so one more question is written
                ' than there are bars. Example: StartY 0, Height 40 and bars at 10 and 25 give
                ' H1=10, H2=15, H3=15 bottom-up, or H3=10, H2=15, H1=15 top-down.
                Case "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)"
                    Select Case CLISpecifyType
                        Case "CL Coordinates from OS Glass (Continuous)"
                            CLIVDOStart = oGlass.StartX
                            CLIHDOStart = oGlass.StartY
                            ' CLIRDOStart holds a width, not a start; added to CLIVDOStart it
                            ' gives the right edge used for the closing gap.
                            CLIRDOStart = oGlass.Width
                            CLIGHeight = oGlass.Height
                        Case "CL Coordinates from OS Unit (Continuous)"
                            CLIVDOStart = window.StartX
                            CLIHDOStart = window.StartY
                            CLIRDOStart = window.Width
                            CLIGHeight = window.Height
                    End Select

                    For i = 1 To UBound(Bars)
                        If InStr(CLISpecifyDirection, "Bottom to Top") > 0 Then
                            CLV = i
                        Else
                            ' Top-down numbering runs from UBound(Bars)+1 down to 2, leaving
                            ' question 1 for the closing gap from the last bar to the top edge.
                            CLV = UBound(Bars) + 2 - i
                        End If
                        If i = 1 Then
                            oGlass.Questions("Horizontal Specify " & CLV).CurrentFloatValue = Bars(i) - CLIHDOStart
                        Else
                            ' OSu holds the previous bar's Y from the prior pass of this loop; it
                            ' is only read once i > 1, after it has been set.
                            oGlass.Questions("Horizontal Specify " & CLV).CurrentFloatValue = Bars(i) - OSu
                        End If
                        If i = UBound(Bars) Then
                            If InStr(CLISpecifyDirection, "Bottom to Top") > 0 Then
                                ' After the last bar, the closing gap to the far edge goes to the
                                ' next number when numbering bottom-up, or to question 1 when
                                ' numbering top-down.
                                oGlass.Questions("Horizontal Specify " & (CLV + 1)).CurrentFloatValue = CLIHDOStart + CLIGHeight - Bars(i)
                            Else
                                oGlass.Questions("Horizontal Specify " & (CLV - 1)).CurrentFloatValue = CLIHDOStart + CLIGHeight - Bars(i)
                            End If
                        End If
                        OSu = Bars(i)
                    Next


                    ' Vertical gaps are always numbered left to right, whatever the direction. CLU
                    ' carries the previous X. The lower loop below uses CLIVDOStart at i = 1, so
                    ' the value this loop leaves in CLU is never read there.
                    For i = 1 To UBound(Barsh)
                        CLV = i
                        If i = 1 Then
                            oGlass.Questions("Vertical Specify " & CLV).CurrentFloatValue = Barsh(i) - CLIVDOStart
                        Else
                            oGlass.Questions("Vertical Specify " & CLV).CurrentFloatValue = Barsh(i) - CLU
                        End If
                        If i = UBound(Barsh) Then
                            oGlass.Questions("Vertical Specify " & (CLV + 1)).CurrentFloatValue = CLIVDOStart + CLIRDOStart - Barsh(i)
                        End If
                        CLU = Barsh(i)
                    Next
                    For i = 1 To UBound(lvBars)
                        CLV = i
                        If i = 1 Then
                            oGlass.Questions("Lower Vertical Specify " & CLV).CurrentFloatValue = lvBars(i) - CLIVDOStart
                        Else
                            oGlass.Questions("Lower Vertical Specify " & CLV).CurrentFloatValue = lvBars(i) - CLU
                        End If
                        If i = UBound(lvBars) Then
                            oGlass.Questions("Lower Vertical Specify " & (CLV + 1)).CurrentFloatValue = CLIVDOStart + CLIRDOStart - lvBars(i)
                        End If
                        CLU = lvBars(i)
                    Next

                ' Daylight gaps are clear glass between bars: each inner gap loses half the
                ' thickness of the bar on each side, and each edge gap loses half of its one
                ' adjoining bar. Example: DOStartX 0, DOWidth 30, and Barsh at 10 and 20, each 1
                ' thick, give V1=9.5, V2=9, V3=9.5. Horizontal numbering follows the direction as
                ' in the continuous case.
                Case "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)"

                    For i = 1 To UBound(Bars)
                        If InStr(CLISpecifyDirection, "Bottom to Top") > 0 Then
                            CLV = i
                        Else
                            CLV = UBound(Bars) + 2 - i
                        End If

                        If i = 1 Then
                            ' vBarThickness(i - 1) is read for the current bar and vBarThickness(i
                            ' - 2) for the previous one, so the array must have at least
                            ' UBound(Bars) entries.
                            oGlass.Questions("Horizontal Specify " & CLV).CurrentFloatValue = Bars(i) - DOStartY - (vBarThickness(i - 1) / 2)
                        Else
                            If i = UBound(Bars) Then
                                oGlass.Questions("Horizontal Specify " & CLV).CurrentFloatValue = Bars(i) - OSu - (vBarThickness(i - 1) / 2) - (vBarThickness(i - 2) / 2)
                            Else
                                oGlass.Questions("Horizontal Specify " & CLV).CurrentFloatValue = Bars(i) - OSu - (vBarThickness(i - 1) / 2) - (vBarThickness(i - 2) / 2)
                            End If
                        End If


                        If i = UBound(Bars) Then
                            If InStr(CLISpecifyDirection, "Bottom to Top") > 0 Then
                                ' The closing daylight gap subtracts only the last bar's half
                                ' thickness, since the opening edge has no bar.
                                oGlass.Questions("Horizontal Specify " & (CLV + 1)).CurrentFloatValue = DOStartY + DOHeight - Bars(i) - (vBarThickness(i - 1) / 2)
                            Else
                                oGlass.Questions("Horizontal Specify " & (CLV - 1)).CurrentFloatValue = DOStartY + DOHeight - Bars(i) - (vBarThickness(i - 1) / 2)
                            End If
                        End If
                        OSu = Bars(i)
                    Next


                    For i = 1 To UBound(Barsh)
                        CLV = i
                        If i = 1 Then
                            ' hBarThickness follows the same indexing for vertical bars: entry i-1
                            ' for the current bar and i-2 for the previous one.
                            oGlass.Questions("Vertical Specify " & CLV).CurrentFloatValue = Barsh(i) - DOStartX - (hBarThickness(i - 1) / 2)
                        Else
                            oGlass.Questions("Vertical Specify " & CLV).CurrentFloatValue = (Barsh(i) - CLU - (hBarThickness(i - 1) / 2)) - (hBarThickness(i - 2) / 2)
                        End If
                        If i = UBound(Barsh) Then
                            oGlass.Questions("Vertical Specify " & (CLV + 1)).CurrentFloatValue = (DOStartX + DOWidth) - Barsh(i) - (hBarThickness(i - 1) / 2)
                        End If
                        CLU = Barsh(i)
                    Next

                    For i = 1 To UBound(lvBars)
                        CLV = i
                        If i = 1 Then
                            ' Lower verticals use the single dBarThickness for every bar instead
                            ' of a per-bar array, so an inner gap subtracts one full thickness
                            ' (half from each side).
                            oGlass.Questions("Lower Vertical Specify " & CLV).CurrentFloatValue = lvBars(i) - DOStartX - (dBarThickness / 2)
                        Else
                            oGlass.Questions("Lower Vertical Specify " & CLV).CurrentFloatValue = lvBars(i) - CLU - dBarThickness
                        End If
                        If i = UBound(lvBars) Then
                            oGlass.Questions("Lower Vertical Specify " & (CLV + 1)).CurrentFloatValue = (DOStartX + DOWidth) - lvBars(i) - (dBarThickness / 2)
                        End If
                        CLU = lvBars(i)

                    Next
                ' Pairs each bar with its mirror from the far end and writes the span between
                ' them, with the innermost pair in question 1. Example: Barsh at 5, 10, 20 and 25
                ' give HalfCount 2, Vertical Specify 2 = 25 − 5 = 20 and Vertical Specify 1 = 20 −
                ' 10 = 10. "Outside to Outside" adds one dBarThickness to each span; hub widths
                ' add nothing.
                Case "Hub(s) Width", "Outside to Outside"
                    CLJ = 0
                    If CLISpecifyType = "Outside to Outside" Then
                        CLJ = dBarThickness
                    End If

                    If UBound(Barsh) >= 1 Then
                        ' Tests whether the bar count is even. With an odd count the middle bar
                        ' has no partner and is left out; for example, 3 bars give HalfCount 1.
                        If UBound(Barsh) / 2 = CInt(UBound(Barsh) / 2) Then
                            HalfCount = UBound(Barsh) / 2
                        Else
                            HalfCount = (UBound(Barsh) - 1) / 2
                        End If
                        For i = 1 To HalfCount
                            oGlass.Questions("Vertical Specify " & (HalfCount - (i - 1))).CurrentFloatValue = Barsh(UBound(Barsh) - (i - 1)) - Barsh(i) + CLJ
                        Next i
                    End If

                    ' Horizontal pairs are mirrored the same way. Direction is not considered, and
                    ' lower verticals are not written for these two types.
                    If UBound(Bars) >= 1 Then
                        If UBound(Bars) / 2 = CInt(UBound(Bars) / 2) Then
                            HalfCount = UBound(Bars) / 2
                        Else
                            HalfCount = (UBound(Bars) - 1) / 2
                        End If
                        For i = 1 To HalfCount
                            oGlass.Questions("Horizontal Specify " & (HalfCount - (i - 1))).CurrentFloatValue = Bars(UBound(Bars) - (i - 1)) - Bars(i) + CLJ
                        Next
                    End If

            End Select

            Dim QuestionPrefix As String
            Dim iLower As Integer
            Dim rCount As Single = 0

            ' If any Vertical or Lower Vertical Changed answer reads "True",
            ' RoundBarXLocationsfromGlass is set to 0, which lets the rounding pass below run.
            If JoineryI.RoundBarXLocationsfromGlass Then
                i = 1
                Do While Not (oGlass.Questions("Vertical Changed " & i) Is Nothing)
                    If oGlass.Questions("Vertical Changed " & i).CurrentStringValue = "True" Then
                        JoineryI.RoundBarXLocationsfromGlass = 0
                        Exit Do
                    End If
                    i = i + 1
                Loop
                If JoineryI.RoundBarXLocationsfromGlass Then
                    i = 1
                    Do While Not (oGlass.Questions("Lower Vertical Changed " & i) Is Nothing)
                        If oGlass.Questions("Lower Vertical Changed " & i).CurrentStringValue = "True" Then
                            JoineryI.RoundBarXLocationsfromGlass = 0
                            Exit Do
                        End If
                        i = i + 1
                    Loop
                End If
            End If
            ' Pass 0 handles the "Vertical" questions and pass 1 the "Lower Vertical" ones. rCount
            ' restarts at 0 for each pass and sums only visible answers.
            For iLower = 0 To 1
                If iLower = 0 Then
                    QuestionPrefix = ""
                Else
                    QuestionPrefix = "Lower "
                End If

                rCount = 0

                If JoineryI.RoundBarXLocationsfromGlass = False Then
                    i = 1
                    Do While Not (oGlass.Questions(QuestionPrefix & "Vertical Specify " & i) Is Nothing)
                        If Not (oGlass.Questions(QuestionPrefix & "Vertical Specify " & i) Is Nothing) Then
                            If oGlass.Questions(QuestionPrefix & "Vertical Specify " & i).Visible Then
                                ' When CInt(Tol) > 0, Tol is a count of decimal places. The value
                                ' is rounded to Tol + 1 places, and its text is cut Tol characters
                                ' past the point. Example: 3.14159 with Tol 2 rounds to 3.142, and
                                ' "3.142" cut to four characters gives 3.14. A value whose text
                                ' has no "." is left as it is but still summed.
                                If CInt(Tol) > 0 Then
                                    If InStr(oGlass.Questions(QuestionPrefix & "Vertical Specify " & i).CurrentFloatValue, ".") > 0 Then
                                        Newstr = CDbl(oGlass.Questions(QuestionPrefix & "Vertical Specify " & i).CurrentFloatValue)
                                        Newstr = Math.Round(CSng(Newstr), CInt(Tol) + 1)
                                        oGlass.Questions(QuestionPrefix & "Vertical Specify " & i).CurrentFloatValue = CSng(Mid(Newstr, 1, If(InStr(Newstr, ".") > 0, InStr(Newstr, ".") + CInt(Tol), Len(Newstr))))
                                    End If
                                    rCount = rCount + oGlass.Questions(QuestionPrefix & "Vertical Specify " & i).CurrentFloatValue
                                ElseIf JoineryI.CustomSpecifyRounding = RoundEnum.RoundAllValues Then
                                    oGlass.Questions(QuestionPrefix & "Vertical Specify " & i).CurrentFloatValue = RoundNearest(oGlass.Questions(QuestionPrefix & "Vertical Specify " & i).CurrentFloatValue, Tol)
                                    rCount = rCount + oGlass.Questions(QuestionPrefix & "Vertical Specify " & i).CurrentFloatValue
                                ElseIf JoineryI.CustomSpecifyRounding = RoundEnum.OnlyRoundUnchangedValues Then
                                    '// look to see if the changed is false if so then round
                                    If UCase(oGlass.Questions(QuestionPrefix & "Vertical Changed " & i).CurrentStringValue) = UCase("False") Then
                                        oGlass.Questions(QuestionPrefix & "Vertical Specify " & i).CurrentFloatValue = RoundNearest(oGlass.Questions(QuestionPrefix & "Vertical Specify " & i).CurrentFloatValue, Tol)
                                    End If
                                    rCount = rCount + oGlass.Questions(QuestionPrefix & "Vertical Specify " & i).CurrentFloatValue
                                End If
                            End If
                        End If
                        i = i + 1
                    Loop
                End If

                ' For continuous types only, the leftover is the full glass or unit width minus
                ' the summed answers, so the spacings can again add up to the width. This step is
                ' skipped when nothing positive was summed.
                If CInt(Tol) = 0 Then
                    Select Case CLISpecifyType
                        Case "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)"
                            If rCount > 0 Then
                                Select Case CLISpecifyType
                                    Case "CL Coordinates from OS Glass (Continuous)"
                                        rCount = oGlass.Width - rCount
                                    Case "CL Coordinates from OS Unit (Continuous)"
                                        rCount = window.Width - rCount
                                End Select
                                ' DivNum is the last question number touched: Number Wide, plus
                                ' one when NumberWideReference is Number_Of_Bars.
                                If JoineryI.NumberWideReference = WideHighReference.Number_Of_Bars Then
                                    DivNum = CSng(oGlass.Questions("Number Wide").CurrentFloatValue + 1)
                                Else
                                    DivNum = oGlass.Questions("Number Wide").CurrentFloatValue
                                End If
                                ' If questions 1 and DivNum are both marked Changed, the leftover
                                ' is shared equally among the unmarked questions. If only one end
                                ' is marked, it all goes to the other end. Otherwise, or under
                                ' RoundAllValues, half goes to each end. Example: width 36,
                                ' rounded values summing 35.9 and no marks add 0.05 to questions 1
                                ' and DivNum.
                                If oGlass.Questions(QuestionPrefix & "Vertical Changed 1").CurrentStringValue = "True" And oGlass.Questions(QuestionPrefix & "Vertical Changed " & DivNum).CurrentStringValue = "True" And Not JoineryI.CustomSpecifyRounding = RoundEnum.RoundAllValues Then
                                    UserCount = 0
                                    '// count the amount of unchanged and remove the amount of change from each of the unchanged to cause a recalc
                                    For i = 1 To DivNum
                                        If oGlass.Questions(QuestionPrefix & "Vertical Changed " & i).CurrentStringValue <> "True" Then
                                            UserCount = UserCount + 1
                                        End If
                                    Next
                                    If UserCount > 0 Then
                                        ' If every question from 1 to DivNum is marked Changed,
                                        ' UserCount stays 0 and the leftover is not applied.
                                        rCount = rCount / UserCount
                                        For i = 1 To DivNum
                                            If oGlass.Questions(QuestionPrefix & "Vertical Changed " & i).CurrentStringValue <> "True" Then
                                                oGlass.Questions(QuestionPrefix & "Vertical Specify " & i).CurrentFloatValue += rCount
                                            End If
                                        Next
                                    End If
                                ElseIf (oGlass.Questions(QuestionPrefix & "Vertical Changed 1").CurrentStringValue = "True" Or oGlass.Questions(QuestionPrefix & "Vertical Changed " & DivNum).CurrentStringValue = "True") And Not JoineryI.CustomSpecifyRounding = RoundEnum.RoundAllValues Then
                                    If oGlass.Questions(QuestionPrefix & "Vertical Changed 1").CurrentStringValue = "True" Then
                                        oGlass.Questions(QuestionPrefix & "Vertical Specify " & DivNum).CurrentFloatValue += rCount
                                    Else
                                        oGlass.Questions(QuestionPrefix & "Vertical Specify 1").CurrentFloatValue += rCount
                                    End If
                                Else
                                    oGlass.Questions(QuestionPrefix & "Vertical Specify 1").CurrentFloatValue += (rCount / 2)
                                    oGlass.Questions(QuestionPrefix & "Vertical Specify " & DivNum).CurrentFloatValue += (rCount / 2)
                                End If
                            End If
                    End Select
                End If
            Next

            ' rCount is reset here because the vertical passes left their own sum in it.
            rCount = 0
            ' RoundBarYLocationsfromGlass is cleared the same way as the X setting, but only
            ' Horizontal Changed answers are checked, as there is no lower horizontal set.
            If JoineryI.RoundBarYLocationsfromGlass Then
                i = 1
                Do While Not (oGlass.Questions("Horizontal Changed " & i) Is Nothing)
                    If oGlass.Questions("Horizontal Changed " & i).CurrentStringValue = "True" Then
                        JoineryI.RoundBarYLocationsfromGlass = 0
                        Exit Do
                    End If
                    i = i + 1
                Loop
            End If
            ' Horizontal rounding repeats the vertical rules on the Horizontal Specify and
            ' Horizontal Changed questions.
            If JoineryI.RoundBarYLocationsfromGlass = False Then
                i = 1
                Do While Not (oGlass.Questions("Horizontal Specify " & i) Is Nothing)
                    If Not (oGlass.Questions("Horizontal Specify " & i) Is Nothing) Then
                        If oGlass.Questions("Horizontal Specify " & i).Visible Then
                            If CInt(Tol) > 0 Then
                                If InStr(oGlass.Questions("Horizontal Specify " & i).CurrentFloatValue, ".") > 0 Then
                                    NewHstr = CDbl(oGlass.Questions("Horizontal Specify " & i).CurrentFloatValue)
                                    NewHstr = Math.Round(CSng(NewHstr), CInt(Tol) + 1)
                                    oGlass.Questions("Horizontal Specify " & i).CurrentFloatValue = CSng(Mid(NewHstr, 1, If(InStr(NewHstr, ".") > 0, InStr(NewHstr, ".") + CInt(Tol), Len(NewHstr))))
                                End If
                                rCount = rCount + oGlass.Questions("Horizontal Specify " & i).CurrentFloatValue
                            ElseIf JoineryI.CustomSpecifyRounding = RoundEnum.RoundAllValues Then
                                oGlass.Questions("Horizontal Specify " & i).CurrentFloatValue = RoundNearest(oGlass.Questions("Horizontal Specify " & i).CurrentFloatValue, Tol)
                                rCount = rCount + oGlass.Questions("Horizontal Specify " & i).CurrentFloatValue
                            ElseIf JoineryI.CustomSpecifyRounding = RoundEnum.OnlyRoundUnchangedValues Then
                                '// look to see if the changed is false if so then round
                                If UCase(oGlass.Questions("Horizontal Changed " & i).CurrentStringValue) = UCase("False") Then
                                    oGlass.Questions("Horizontal Specify " & i).CurrentFloatValue = RoundNearest(oGlass.Questions("Horizontal Specify " & i).CurrentFloatValue, Tol)
                                End If
                                rCount = rCount + oGlass.Questions("Horizontal Specify " & i).CurrentFloatValue
                            End If
                        End If
                    End If
                    i = i + 1
                Loop
            End If

            ' The horizontal leftover uses the glass or unit height and Number High, with the same
            ' placement rules as the vertical one.
            If CInt(Tol) = 0 Then
                Select Case CLISpecifyType
                    Case "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)"
                        If rCount > 0 Then
                            Select Case CLISpecifyType
                                Case "CL Coordinates from OS Glass (Continuous)"
                                    rCount = oGlass.Height - rCount
                                Case "CL Coordinates from OS Unit (Continuous)"
                                    rCount = window.Height - rCount
                            End Select

                            If JoineryI.NumberHighReference = WideHighReference.Number_Of_Bars Then
                                DivNum = CSng(oGlass.Questions("Number High").CurrentFloatValue + 1)
                            Else
                                DivNum = oGlass.Questions("Number High").CurrentFloatValue
                            End If
                            If oGlass.Questions("Horizontal Changed 1").CurrentStringValue = "True" And oGlass.Questions("Horizontal Changed " & DivNum).CurrentStringValue = "True" And Not JoineryI.CustomSpecifyRounding = RoundEnum.RoundAllValues Then
                                UserCount = 0
                                '// count the amount of unchanged and remove the amount of change from each of the unchanged to cause a recalc
                                For i = 1 To DivNum
                                    If oGlass.Questions("Horizontal Changed " & i).CurrentStringValue <> "True" Then
                                        UserCount = UserCount + 1
                                    End If
                                Next
                                If UserCount > 0 Then
                                    rCount = rCount / UserCount
                                    For i = 1 To DivNum
                                        If oGlass.Questions("Horizontal Changed " & i).CurrentStringValue <> "True" Then
                                            oGlass.Questions("Horizontal Specify " & i).CurrentFloatValue += rCount
                                        End If
                                    Next
                                End If
                            ElseIf (oGlass.Questions("Horizontal Changed 1").CurrentStringValue = "True" Or oGlass.Questions("Horizontal Changed " & DivNum).CurrentStringValue = "True") And Not JoineryI.CustomSpecifyRounding = RoundEnum.RoundAllValues Then
                                If oGlass.Questions("Horizontal Changed 1").CurrentStringValue = "True" Then
                                    oGlass.Questions("Horizontal Specify " & DivNum).CurrentFloatValue += rCount
                                Else
                                    oGlass.Questions("Horizontal Specify 1").CurrentFloatValue += rCount
                                End If

                            Else
                                oGlass.Questions("Horizontal Specify 1").CurrentFloatValue += (rCount / 2)
                                oGlass.Questions("Horizontal Specify " & DivNum).CurrentFloatValue += (rCount / 2)
                            End If
                        End If
                End Select
            End If
        End If

        ' Only the Ladder type marks changes; for other ladder types the snapshot lists are not
        ' read.
        Select Case JoineryI.LadderType
            Case LadderType.Ladder
                If bHasHorizontal Then
                    i = 1
                    For i = 0 To dHorizontalSpecifyArray.Count - 1
                        oQuestion = oGlass.Questions("Horizontal Specify " & i + 1)
                        If Not oQuestion Is Nothing Then
                            ' A question is flagged when its new value differs from the snapshot
                            ' by 1/128 or more, so smaller shifts leave the flag alone. Flags are
                            ' only set to "True" here, never cleared.
                            If Math.Abs(oQuestion.CurrentFloatValue - dHorizontalSpecifyArray.Item(i)) >= (1 / 128) Then
                                oQuestion = oGlass.Questions("Horizontal Changed " & (i + 1))
                                If Not oQuestion Is Nothing Then
                                    oQuestion.CurrentStringValue = "True"
                                End If
                            End If
                        End If


                    Next i
                End If

                If bHasVertical Then
                    i = 1
                    ' Verticals are compared the same way. Lower Vertical answers have no snapshot
                    ' and are never flagged here.
                    For i = 0 To dVerticalSpecifyArray.Count - 1
                        oQuestion = oGlass.Questions("Vertical Specify " & i + 1)
                        If Not oQuestion Is Nothing Then
                            If Math.Abs(oQuestion.CurrentFloatValue - dVerticalSpecifyArray.Item(i)) >= (1 / 128) Then
                                oQuestion = oGlass.Questions("Vertical Changed " & (i + 1))
                                If Not oQuestion Is Nothing Then
                                    oQuestion.CurrentStringValue = "True"
                                End If
                            End If
                        End If

                    Next i
                End If

        End Select

    End Sub

#End Region

End Class
