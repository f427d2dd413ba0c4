' Turns the grille bars on a glass into the numeric answers of its "Vertical Specify n" and
' "Horizontal Specify n" questions, in the measuring style chosen by "Custom Specify Type". Bars
' whose midpoints lie inside the daylight opening are deduplicated first. The X of vertical and
' line bars and the Y of horizontal bars are then collected and sorted. Each style turns those
' coordinates into offsets, gaps or pair widths. A rounding pass follows, and for continuous
' styles the leftover against the full width or height is spread back over the answers; JoineryI's
' tolerance and round-from-glass flags may be changed on the way.
Imports System.Resources
Imports System.Math
Imports ZALDETIA.Pattern
Imports ZALDETIA.Templates
Imports ZALDETIA.Debug
Imports WeltaRia.Core
Imports WeltaRia.Source
Imports ZALDETIA.Services
Imports ZALDETIA.Tools
Imports ZALDETIA.Data.SqlLibrary


Partial Public Class GP13
    Inherits clsGrillePattern

#Region "Private Methods"

    ''' <summary>
    ''' Does nothing unless the glass has a "Custom Specify Type" question. Every answer below is
    ''' looked up by name with a 1-based index built from the bar counts.
    ''' </summary>
    Private Sub SetSpecifyValues(ByVal oGlass As Glass)
        Dim oGrillebar As GrilleBar, ExteriorShape As WindowTypes, Facing As FacingTypes
        Dim BarThickness As Single, Phantom As Boolean, oQuestion As Question
        Dim sg_TopY As Single, sg_EndX As Single, sg_width As Single, sg_height As Single
        Dim uc_X1 As Single, uc_Y1 As Single, distance As Single, pp1 As Single
        Dim pp4 As Single, startX As Single, totalWidth As Single
        Dim NewGrilleBarList As New GrilleBarList, DuplicatesFound As Boolean
        Dim OtherGrillebar As GrilleBar, aLineGrillebar As GrilleBar
        Dim counter As Integer, counter2 As Integer
        Dim startY As Single, midGlass As Single, midY As Single
        Dim Widthl As Single
        Dim porFraccion As String
        Dim oo_y As Single
        Dim s1 As Single

        GetGlassShape(oGlass, ExteriorShape, Facing)
        Dim pp5 As Single
        BarThickness = Grilleapp.BarThickness

        'Get whether lower rectangle is phantom
        oQuestion = oGlass.Questions.Item("Lower Rectangle Pattern")
        ' Phantom is set only when the lower rectangle question exists, is visible and its text
        ' contains "Phantom". It later adds one line bar and widens the daylight gaps around the
        ' last horizontal bar.
        If Not IsNothing(oQuestion) Then
            If oQuestion.Visible Then
                If InStr(oQuestion.CurrentStringValue, "Phantom") > 0 Then Phantom = True
            End If
        End If


        If oGlass.Questions.Item("Custom Specify Type") Is Nothing = False Then

            Dim MyCustomSpecifyType As String = oGlass.Questions("Custom Specify Type").CurrentStringValue
            Dim MyCustomSpecifyDirection As String
            ' With no direction question, the direction defaults to bottom to top, except for the
            ' top-to-bottom daylight style, which carries its direction in its own name.
            If oGlass.Questions("Custom Specify Direction") Is Nothing = False Then
                MyCustomSpecifyDirection = oGlass.Questions("Custom Specify Direction").CurrentStringValue
            Else
                MyCustomSpecifyDirection = "Left to Right, Bottom to Top"
                If MyCustomSpecifyType = "Daylight Opening (Left to Right, Top to Bottom)" Then MyCustomSpecifyDirection = "Left to Right, Top to Bottom"
            End If


            ' A bar is kept only when its midpoint lies strictly inside the DO rectangle, so a bar
            ' whose midpoint sits on an edge is dropped. Example: DOStartX 2 and DOWidth 26 keep
            ' midpoints with X between 2 and 28, both exclusive.
            For Each oGrillebar In GrilleBars
                'Only add bars that are inside the DO
                uc_X1 = oGrillebar.DrawStartX + (oGrillebar.DrawEndX - oGrillebar.DrawStartX) / 2
                uc_Y1 = oGrillebar.DrawStartY + (oGrillebar.DrawEndY - oGrillebar.DrawStartY) / 2

                If uc_X1 > oGlass.DOStartX And uc_X1 < oGlass.DOStartX + oGlass.DOWidth And uc_Y1 > oGlass.DOStartY And uc_Y1 < oGlass.DOStartY + oGlass.DOHeight Then
                    DuplicatesFound = False
                    ' A bar is a duplicate of one already kept when both have the same type and
                    ' their positions differ by less than one bar thickness. That is StartY for
                    ' horizontal bars, StartX for vertical bars, and for any other type this bar's
                    ' StartX against the kept bar's EndX. The first bar kept wins, so the order of
                    ' GrilleBars decides which copy survives.
                    For Each OtherGrillebar In NewGrilleBarList
                        If OtherGrillebar.GrilleBarType = oGrillebar.GrilleBarType Then
                            If oGrillebar.GrilleBarType = GrilleBarTypes.HorizontalBar Then
                                If oGrillebar.DrawStartY + BarThickness > OtherGrillebar.DrawStartY And oGrillebar.DrawStartY - BarThickness < OtherGrillebar.DrawStartY Then
                                    DuplicatesFound = True
                                    Exit For
                                End If
                            ElseIf oGrillebar.GrilleBarType = GrilleBarTypes.VerticalBar Then
                                If oGrillebar.DrawStartX + BarThickness > OtherGrillebar.DrawStartX And oGrillebar.DrawStartX - BarThickness < OtherGrillebar.DrawStartX Then
                                    DuplicatesFound = True
                                    Exit For
                                End If
                            Else
                                If oGrillebar.DrawStartX + BarThickness > OtherGrillebar.DrawEndX And oGrillebar.DrawStartX - BarThickness < OtherGrillebar.DrawEndX Then
                                    DuplicatesFound = True
                                    Exit For
                                End If
                            End If
                        End If
                    Next
                    If Not DuplicatesFound Then NewGrilleBarList.Add(oGrillebar)
                End If
            Next


            ' Only the first vertical bar that yields a line bar with segments adds it, and the
            ' loop ends at once, so the list is not walked after it grows. The Y passed is the
            ' bar's free end: its end Y if the end doesn't touch, else its start Y; when both ends
            ' touch, distance keeps its previous value.
            If Phantom Then
                For Each oGrillebar In NewGrilleBarList
                    Select Case oGrillebar.GrilleBarType
                        Case GrilleBarTypes.VerticalBar
                            If Not oGrillebar.EndTouch Then
                                distance = oGrillebar.DrawEndY
                            ElseIf Not oGrillebar.StartTouch Then
                                distance = oGrillebar.DrawStartY
                            End If
                            aLineGrillebar = GetLineGrilleBar(oGrillebar.DrawStartX, distance, 0, Grilleapp.BarThickness, oGlass, Nothing, Nothing, JoineryI)
                            If Not IsNothing(aLineGrillebar) Then
                                If aLineGrillebar.GrilleBarSegments.Count > 0 Then
                                    NewGrilleBarList.Add(aLineGrillebar)
                                    Exit For
                                End If
                            End If
                    End Select
                Next
            End If


            ' Specify_Left gathers the Y of horizontal bars and SpecifyTop gathers the X of
            ' vertical and line bars. Each array starts with one zero element at index 0, and
            ' every loop below reads from index 1.
            Dim Specify_Left() As Single
            Dim SpecifyTop() As Single
            Dim icon As Integer, icon2 As Integer
            Dim icont As Integer, icontador As Integer
            Dim hubOffset As Single

            Dim icont_a_top_to_bottom As Integer = 0
            Dim darkoulean2 As Boolean


            ' Each counter is the next free index of its array; starting at 1 keeps index 0 as the
            ' zero placeholder.
            icont_a_top_to_bottom = 1
            ReDim Preserve Specify_Left(0)
            icon2 = 1
            ReDim Preserve SpecifyTop(0)


            ' Horizontal and vertical bars go straight into their arrays; every other bar type is
            ' handled as a line bar placed by an X value.
            For Each oGrillebar In NewGrilleBarList

                If oGrillebar.GrilleBarType = GrilleBarTypes.HorizontalBar Then
                    ReDim Preserve Specify_Left(icont_a_top_to_bottom)
                    Specify_Left(icont_a_top_to_bottom) = oGrillebar.DrawStartY
                    icont_a_top_to_bottom = icont_a_top_to_bottom + 1
                ElseIf oGrillebar.GrilleBarType = GrilleBarTypes.VerticalBar Then
                    ReDim Preserve SpecifyTop(icon2)
                    SpecifyTop(icon2) = oGrillebar.DrawStartX
                    icon2 = icon2 + 1
                Else
                    ' A line bar is placed by the X at its lower-Y end, so a bar drawn in either
                    ' direction gives the same value.
                    If oGrillebar.DrawEndY > oGrillebar.DrawStartY Then
                        oo_y = oGrillebar.DrawStartX
                    Else
                        oo_y = oGrillebar.DrawEndX
                    End If

                    ' Another line bar whose lower-end X lies within half a bar thickness is
                    ' merged by taking the midpoint, and only the first such match is used.
                    ' Example: 10 and 10.1 with thickness 0.75 differ by 0.1 < 0.375, so oo_y
                    ' becomes 10.05.
                    For Each aLineGrillebar In NewGrilleBarList

                        ' just take one line

                        If aLineGrillebar.GrilleBarType = GrilleBarTypes.lineGrillebar And oGrillebar IsNot aLineGrillebar Then

                            If aLineGrillebar.DrawEndY > aLineGrillebar.DrawStartY Then
                                uc_Y1 = aLineGrillebar.DrawStartX
                            Else
                                uc_Y1 = aLineGrillebar.DrawEndX
                            End If

                            If Math.Abs(uc_Y1 - oo_y) < Grilleapp.BarThickness / 2 Then
                                oo_y = oo_y - (oo_y - uc_Y1) / 2
                                Exit For

                            End If
                        End If
                    Next

                    darkoulean2 = False

                    ' The X is added only if no stored value lies within half a bar thickness of
                    ' it, the zero placeholder included.
                    For icont = 0 To UBound(SpecifyTop)
                        If Math.Abs(SpecifyTop(icont) - oo_y) <= Grilleapp.BarThickness / 2 Then darkoulean2 = True
                    Next

                    If darkoulean2 = False Then
                        ReDim Preserve SpecifyTop(icon2)
                        SpecifyTop(icon2) = oo_y
                        icon2 = icon2 + 1

                    End If

                End If
            Next

            ' Every style below relies on ascending order. With positive coordinates, the zero
            ' placeholder stays at index 0 after sorting.
            Array.Sort(Specify_Left)
            Array.Sort(SpecifyTop)

            ' The daylight formulas below treat sg_width and sg_height as the near edge, and add
            ' sg_EndX or sg_TopY to them to reach the far edge.
            GetDOWidth(oGlass, Window, sg_width, sg_EndX, JoineryI)
            GetDOHeight(oGlass, Window, sg_height, sg_TopY, JoineryI)


            'specify Vertical top
            Select Case MyCustomSpecifyType


                ' The unit and glass baseline styles write each vertical centreline as its
                ' distance from the unit's or the glass's StartX, one answer per bar.
                Case "CL Coordinates from OS Unit"

                    '--- from unit
                    For icon = 1 To UBound(SpecifyTop)
                        oGlass.Questions("Vertical Specify " & icon).CurrentFloatValue = SpecifyTop(icon) - Window.StartX
                    Next

                Case "CL Coordinates from OS Glass (Baseline)"

                    '---- glass

                    For icon = 1 To UBound(SpecifyTop)
                        oGlass.Questions("Vertical Specify " & icon).CurrentFloatValue = SpecifyTop(icon) - oGlass.StartX

                    Next

                ' Continuous styles write a chain: the first bar measured from the origin, each
                ' later bar from the one before, and one extra answer from the last bar to the far
                ' edge, so n bars fill n+1 answers. Example: glass StartX 0, width 30 and bars at
                ' 10 and 20 give 10, 10 and 10.
                Case "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)"

                    Select Case MyCustomSpecifyType
                        Case "CL Coordinates from OS Glass (Continuous)"
                            pp4 = oGlass.StartX
                            pp5 = oGlass.StartY
                            totalWidth = oGlass.Width
                            startX = oGlass.Height

                        Case "CL Coordinates from OS Unit (Continuous)"
                            pp4 = Window.StartX
                            pp5 = Window.StartY
                            totalWidth = Window.Width
                            startX = Window.Height
                    End Select

                    For icon = 1 To UBound(SpecifyTop)

                        icon2 = icon

                        If icon = 1 Then
                            oGlass.Questions("Vertical Specify " & icon2).CurrentFloatValue = SpecifyTop(icon) - pp4
                        Else
                            ' pp1 holds the previous bar's X, stored at the end of the prior pass.
                            oGlass.Questions("Vertical Specify " & icon2).CurrentFloatValue = SpecifyTop(icon) - pp1
                        End If

                        If icon = UBound(SpecifyTop) Then
                            oGlass.Questions("Vertical Specify " & icon2 + 1).CurrentFloatValue = pp4 + totalWidth - SpecifyTop(icon)
                        End If

                        pp1 = SpecifyTop(icon)

                    Next

                ' Daylight styles measure clear glass between bars: the end gaps lose half a bar
                ' thickness and the inner gaps lose a whole one. Example: sg_width 2, sg_EndX 26,
                ' thickness 1 and bars at 10 and 20 give 7.5, 9 and 7.5.
                Case "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)"

                    For icon = 1 To UBound(SpecifyTop)
                        icon2 = icon



                        If icon = 1 Then

                            oGlass.Questions("Vertical Specify " & icon2).CurrentFloatValue = SpecifyTop(icon) - sg_width - BarThickness / 2

                        Else

                            oGlass.Questions("Vertical Specify " & icon2).CurrentFloatValue = SpecifyTop(icon) - pp1 - BarThickness

                        End If

                        If icon = UBound(SpecifyTop) Then

                            oGlass.Questions("Vertical Specify " & icon2 + 1).CurrentFloatValue = sg_width + sg_EndX - SpecifyTop(icon) - BarThickness / 2

                        End If

                        pp1 = SpecifyTop(icon)
                    Next

                ' Bars are paired from the outside in, and each pair's centre-to-centre width is
                ' written, plus one bar thickness for Outside to Outside. With no vertical bars
                ' the whole vertical step is skipped.
                Case "Hub(s) Width", "Outside to Outside"
                    hubOffset = 0
                    If MyCustomSpecifyType = "Outside to Outside" Then hubOffset = BarThickness

                    If UBound(SpecifyTop) < 1 Then GoTo Skipvertical

                    ' The pair count is half the bar count rounded down, so the middle bar of an
                    ' odd count is left unpaired. Example: bars at 5, 10, 20 and 25 give 2 pairs:
                    ' 25-5 = 20 goes into answer 2 and 20-10 = 10 into answer 1, so answer 1 is
                    ' the innermost pair.
                    If UBound(SpecifyTop) / 2 = CInt(UBound(SpecifyTop) / 2) Then
                        icont_a_top_to_bottom = UBound(SpecifyTop) / 2
                    Else
                        icont_a_top_to_bottom = (UBound(SpecifyTop) - 1) / 2
                    End If

                    For icon = 1 To icont_a_top_to_bottom
                        oGlass.Questions("Vertical Specify " & icont_a_top_to_bottom - (icon - 1)).CurrentFloatValue = SpecifyTop(UBound(SpecifyTop) - (icon - 1)) - SpecifyTop(icon) + hubOffset
                    Next


            End Select


            'guarda el tipo
Skipvertical:

            ' The type is read again because the horizontal step uses the lower rectangle's type
            ' whenever the custom type is a hub or outside style.
            MyCustomSpecifyType = oGlass.Questions("Custom Specify Type").CurrentStringValue

            If MyCustomSpecifyType = "Hub(s) Width" Or MyCustomSpecifyType = "Outside to Outside" Then MyCustomSpecifyType = oGlass.Questions("Lower Rectangle Specify Type").CurrentStringValue

            'specify horizontal left
            Select Case MyCustomSpecifyType

                Case "CL Coordinates from OS Unit"
                    '--- from unit
                    For icon = 1 To UBound(Specify_Left)
                        ' Bottom to top writes distances from StartY in ascending order. Otherwise
                        ' each value is measured down from StartY plus Height and the numbering is
                        ' reversed, so with 3 bars the first sorted bar goes into answer 3.
                        If InStr(MyCustomSpecifyDirection, "Bottom to Top") > 0 Then

                            oGlass.Questions("Horizontal Specify " & icon).CurrentFloatValue = Specify_Left(icon) - Window.StartY

                        Else
                            icon2 = UBound(Specify_Left) + 1 - icon
                            oGlass.Questions("Horizontal Specify " & icon2).CurrentFloatValue = Window.StartY + Window.Height - Specify_Left(icon)
                        End If
                    Next


                Case "CL Coordinates from OS Glass (Baseline)"
                    '---- glass
                    For icon = 1 To UBound(Specify_Left)
                        If InStr(MyCustomSpecifyDirection, "Bottom to Top") > 0 Then

                            oGlass.Questions("Horizontal Specify " & icon).CurrentFloatValue = Specify_Left(icon) - oGlass.StartY

                        Else
                            icon2 = UBound(Specify_Left) + 1 - icon
                            oGlass.Questions("Horizontal Specify " & icon2).CurrentFloatValue = oGlass.StartY + oGlass.Height - Specify_Left(icon)
                        End If

                    Next

                Case "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)"

                    Select Case MyCustomSpecifyType
                        Case "CL Coordinates from OS Glass (Continuous)"
                            midGlass = oGlass.StartX
                            midY = oGlass.StartY
                            Widthl = oGlass.Width
                            startY = oGlass.Height
                        Case "CL Coordinates from OS Unit (Continuous)"
                            midGlass = Window.StartX
                            midY = Window.StartY
                            Widthl = Window.Width
                            startY = Window.Height
                    End Select

                    ' The continuous chain has n+1 answers, so the reversed index is n+2-icon. The
                    ' final remainder lands after the last written answer in bottom-to-top order
                    ' and before it otherwise. Example: 2 bars in reverse write answers 3, 2 and
                    ' then 1.
                    For icon = 1 To UBound(Specify_Left)
                        If InStr(MyCustomSpecifyDirection, "Bottom to Top") > 0 Then
                            icon2 = icon
                        Else
                            icon2 = UBound(Specify_Left) + 2 - icon
                        End If

                        If icon = 1 Then
                            oGlass.Questions("Horizontal Specify " & icon2).CurrentFloatValue = Specify_Left(icon) - midY
                        Else
                            oGlass.Questions("Horizontal Specify " & icon2).CurrentFloatValue = Specify_Left(icon) - s1
                        End If

                        If icon = UBound(Specify_Left) Then
                            If InStr(MyCustomSpecifyDirection, "Bottom to Top") > 0 Then
                                oGlass.Questions("Horizontal Specify " & icon2 + 1).CurrentFloatValue = midY + startY - Specify_Left(icon)
                            Else
                                oGlass.Questions("Horizontal Specify " & icon2 - 1).CurrentFloatValue = midY + startY - Specify_Left(icon)
                            End If
                        End If

                        ' s1 holds the previous bar's Y for the next gap.
                        s1 = Specify_Left(icon)
                    Next

                ' Horizontal daylight gaps follow the vertical daylight rule, with sg_height and
                ' sg_TopY in place of the width values and the same index order as the continuous
                ' case.
                Case "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)"
                    For icon = 1 To UBound(Specify_Left)
                        If InStr(MyCustomSpecifyDirection, "Bottom to Top") > 0 Then
                            icon2 = icon
                        Else
                            icon2 = UBound(Specify_Left) + 2 - icon
                        End If

                        If icon = 1 Then
                            oGlass.Questions("Horizontal Specify " & icon2).CurrentFloatValue = Specify_Left(icon) - sg_height - BarThickness / 2
                        Else
                            oGlass.Questions("Horizontal Specify " & icon2).CurrentFloatValue = Specify_Left(icon) - s1 - BarThickness
                        End If

                        If icon = UBound(Specify_Left) Then
                            If InStr(MyCustomSpecifyDirection, "Bottom to Top") > 0 Then
                                oGlass.Questions("Horizontal Specify " & icon2 + 1).CurrentFloatValue = sg_height + sg_TopY - Specify_Left(icon) - BarThickness / 2
                            Else
                                oGlass.Questions("Horizontal Specify " & icon2 - 1).CurrentFloatValue = sg_height + sg_TopY - Specify_Left(icon) - BarThickness / 2
                            End If
                        End If

                        ' The two gaps on either side of the bar with the largest Y each get half
                        ' a bar thickness back. The test matches that last bar in both orders, as
                        ' answer n bottom to top or answer 2 reversed; the second answer raised is
                        ' the remainder written just above.
                        If Phantom Then
                            If (icon2 = UBound(Specify_Left) And icon2 = icon) Or (icon2 <> icon And icon2 - 1 = 1) Then
                                oQuestion = oGlass.Questions("Horizontal Specify " & icon2)
                                oQuestion.CurrentFloatValue = oQuestion.CurrentFloatValue + BarThickness / 2
                                If InStr(MyCustomSpecifyDirection, "Bottom to Top") > 0 Then
                                    oQuestion = oGlass.Questions("Horizontal Specify " & icon2 + 1)
                                Else
                                    oQuestion = oGlass.Questions("Horizontal Specify " & icon2 - 1)
                                End If
                                oQuestion.CurrentFloatValue = oQuestion.CurrentFloatValue + BarThickness / 2
                            End If

                        End If
                        s1 = Specify_Left(icon)
                    Next

                ' Hub and outside types used as the lower rectangle type write no horizontal
                ' answers, and neither does any other unlisted type.
                Case "Hub(s) Width", "Outside to Outside"
                Case Else



            End Select


            ' redondease

            If JoineryI.RoundBarLocationsTolerance <= 0 Then
                ' A zero or negative tolerance becomes 1/32, and that default is stored on
                ' JoineryI.
                JoineryI.RoundBarLocationsTolerance = 1 / 32
            End If

            Dim suma_vertical As Single = 0

            ' Rounding X locations from glass is switched off on JoineryI as soon as any "Vertical
            ' Changed n" answer reads "True". The scan runs from 1 up to the first missing
            ' question.
            If JoineryI.RoundBarXLocationsfromGlass Then

                icontador = 1
                Do Until oGlass.Questions("Vertical Changed " & icontador) Is Nothing

                    If oGlass.Questions("Vertical Changed " & icontador).CurrentStringValue = "True" Then
                        JoineryI.RoundBarXLocationsfromGlass = False
                        Exit Do
                    End If

                    icontador = icontador + 1
                Loop

            End If

            ' Every visible "Vertical Specify n" is rounded and added to the sum. A tolerance that
            ' CInt turns into 1 or more counts decimal places; a smaller one, such as 1/32, is
            ' passed to RoundNearest as its step.
            If JoineryI.RoundBarXLocationsfromGlass = False Then

                icontador = 1
                Do Until oGlass.Questions("Vertical Specify " & icontador) Is Nothing

                    If oGlass.Questions("Vertical Specify " & icontador) IsNot Nothing Then
                        If oGlass.Questions("Vertical Specify " & icontador).Visible = True Then

                            If CInt(JoineryI.RoundBarLocationsTolerance) > 0 Then

                                ' Decimal mode rounds to one place more than the tolerance, then
                                ' cuts the text to the tolerance's places. Example: tolerance 2
                                ' rounds 3.14159 to 3.142, and keeping the text up to the point
                                ' plus two characters gives 3.14.
                                If InStr(oGlass.Questions("Vertical Specify " & icontador).CurrentFloatValue, ".") > 0 Then


                                    porFraccion = CDbl(oGlass.Questions("Vertical Specify " & icontador).CurrentFloatValue)
                                    porFraccion = Math.Round(CSng(porFraccion), CInt(JoineryI.RoundBarLocationsTolerance) + 1)

                                    oGlass.Questions("Vertical Specify " & icontador).CurrentFloatValue = Mid(porFraccion, 1, InStr(porFraccion, ".") + CInt(JoineryI.RoundBarLocationsTolerance))

                                End If

                                suma_vertical = suma_vertical + oGlass.Questions("Vertical Specify " & icontador).CurrentFloatValue

                            Else


                                ' RoundAllValues rounds every answer. OnlyRoundUnchangedValues
                                ' rounds only answers whose "Vertical Changed n" reads "False",
                                ' ignoring case. Both add the answer to the sum.
                                If JoineryI.CustomSpecifyRounding = RoundEnum.RoundAllValues Then

                                    oGlass.Questions("Vertical Specify " & icontador).CurrentFloatValue = RoundNearest(oGlass.Questions("Vertical Specify " & icontador).CurrentFloatValue, JoineryI.RoundBarLocationsTolerance)
                                    suma_vertical = suma_vertical + oGlass.Questions("Vertical Specify " & icontador).CurrentFloatValue


                                ElseIf JoineryI.CustomSpecifyRounding = RoundEnum.OnlyRoundUnchangedValues Then

                                    If UCase(oGlass.Questions("Vertical Changed " & icontador).CurrentStringValue) = UCase("False") Then

                                        oGlass.Questions("Vertical Specify " & icontador).CurrentFloatValue = RoundNearest(oGlass.Questions("Vertical Specify " & icontador).CurrentFloatValue, JoineryI.RoundBarLocationsTolerance)

                                    End If

                                    suma_vertical = suma_vertical + oGlass.Questions("Vertical Specify " & icontador).CurrentFloatValue

                                End If

                            End If

                        End If
                    End If

                    icontador = icontador + 1
                Loop

            End If


            ' The original custom type is read back, so vertical balancing below applies only when
            ' the custom type itself is continuous.
            MyCustomSpecifyType = oGlass.Questions("Custom Specify Type").CurrentStringValue

            ' Balancing runs only in step mode. The difference between the full glass or unit
            ' width and the sum of the rounded gaps is given back, so the chain still adds up to
            ' the width.
            If CInt(JoineryI.RoundBarLocationsTolerance) = 0 Then


                Select Case MyCustomSpecifyType

                    Case "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)"
                        If suma_vertical > 0 Then

                            Select Case MyCustomSpecifyType


                                Case "CL Coordinates from OS Glass (Continuous)"

                                    suma_vertical = oGlass.Width - suma_vertical

                                Case "CL Coordinates from OS Unit (Continuous)"
                                    suma_vertical = Window.Width - suma_vertical
                            End Select


                            ' counter is the index of the last vertical answer: "Number Wide" plus
                            ' one when that question counts bars, since n bars give n+1 gaps.
                            If JoineryI.WideHighReference = WideHighReference.Number_Of_Bars Then
                                counter = oGlass.Questions("Number Wide").CurrentFloatValue + 1
                            Else
                                counter = oGlass.Questions("Number Wide").CurrentFloatValue
                            End If


                            ' If the first or last answer was changed by hand and rounding isn't
                            ' RoundAllValues, the leftover is shared equally among the unchanged
                            ' answers 1 to counter. Otherwise half goes to each end. Example:
                            ' width 30 and a rounded sum of 29.9375 leave 0.0625, so answers 1 and
                            ' counter each gain 0.03125.
                            If (oGlass.Questions("Vertical Changed 1").CurrentStringValue = "True" Or oGlass.Questions("Vertical Changed " & counter).CurrentStringValue = "True") And JoineryI.CustomSpecifyRounding <> RoundEnum.RoundAllValues Then

                                counter2 = 0

                                For icontador = 1 To counter

                                    If oGlass.Questions("Vertical Changed " & icontador).CurrentStringValue <> "True" Then
                                        counter2 = counter2 + 1
                                    End If

                                Next

                                ' When every answer up to counter was changed by hand, counter2
                                ' stays 0 and nothing is spread.
                                If counter2 > 0 Then
                                    suma_vertical = suma_vertical / counter2

                                    For icontador = 1 To counter
                                        If oGlass.Questions("Vertical Changed " & icontador).CurrentStringValue <> "True" Then
                                            oGlass.Questions("Vertical Specify " & icontador).CurrentFloatValue = oGlass.Questions("Vertical Specify " & icontador).CurrentFloatValue + suma_vertical
                                        End If
                                    Next
                                End If


                            Else

                                oGlass.Questions("Vertical Specify 1").CurrentFloatValue = oGlass.Questions("Vertical Specify 1").CurrentFloatValue + suma_vertical / 2
                                oGlass.Questions("Vertical Specify " & counter).CurrentFloatValue = oGlass.Questions("Vertical Specify " & counter).CurrentFloatValue + suma_vertical / 2

                            End If


                        End If

                End Select

            End If

            ' The sum is reset and reused for the horizontal answers. These go through the same
            ' flag check, rounding and balancing, using "Horizontal Changed n", height and "Number
            ' High".
            suma_vertical = 0


            ' Any "Horizontal Changed n" that reads "True" turns off rounding of Y locations from
            ' glass on JoineryI.
            If JoineryI.RoundBarYLocationsfromGlass Then
                icontador = 1
                Do Until oGlass.Questions("Horizontal Changed " & icontador) Is Nothing
                    If oGlass.Questions("Horizontal Changed " & icontador).CurrentStringValue = "True" Then
                        JoineryI.RoundBarYLocationsfromGlass = False
                        Exit Do
                    End If
                    icontador = icontador + 1
                Loop
            End If


            If JoineryI.RoundBarYLocationsfromGlass = False Then

                icontador = 1
                Do Until oGlass.Questions("Horizontal Specify " & icontador) Is Nothing
                    If oGlass.Questions("Horizontal Specify " & icontador) IsNot Nothing Then

                        If oGlass.Questions("Horizontal Specify " & icontador).Visible = True Then

                            If CInt(JoineryI.RoundBarLocationsTolerance) > 0 Then

                                ' Same decimal-place rounding and cutting as for the vertical
                                ' answers.
                                If InStr(oGlass.Questions("Horizontal Specify " & icontador).CurrentFloatValue, ".") > 0 Then
                                    porFraccion = CDbl(oGlass.Questions("Horizontal Specify " & icontador).CurrentFloatValue)
                                    porFraccion = Math.Round(CSng(porFraccion), CInt(JoineryI.RoundBarLocationsTolerance) + 1)
                                    oGlass.Questions("Horizontal Specify " & icontador).CurrentFloatValue = Mid(porFraccion, 1, InStr(porFraccion, ".") + CInt(JoineryI.RoundBarLocationsTolerance))
                                End If

                                suma_vertical = suma_vertical + oGlass.Questions("Horizontal Specify " & icontador).CurrentFloatValue

                            Else

                                If JoineryI.CustomSpecifyRounding = RoundEnum.RoundAllValues Then
                                    oGlass.Questions("Horizontal Specify " & icontador).CurrentFloatValue = RoundNearest(oGlass.Questions("Horizontal Specify " & icontador).CurrentFloatValue, JoineryI.RoundBarLocationsTolerance)
                                    suma_vertical = suma_vertical + oGlass.Questions("Horizontal Specify " & icontador).CurrentFloatValue

                                ElseIf JoineryI.CustomSpecifyRounding = RoundEnum.OnlyRoundUnchangedValues Then

                                    ' Only answers still marked "False" are rounded, but every
                                    ' visible answer is added to the sum.
                                    If UCase(oGlass.Questions("Horizontal Changed " & icontador).CurrentStringValue) = UCase("False") Then
                                        oGlass.Questions("Horizontal Specify " & icontador).CurrentFloatValue = RoundNearest(oGlass.Questions("Horizontal Specify " & icontador).CurrentFloatValue, JoineryI.RoundBarLocationsTolerance)
                                    End If

                                    suma_vertical = suma_vertical + oGlass.Questions("Horizontal Specify " & icontador).CurrentFloatValue

                                End If

                            End If
                        End If
                    End If
                    icontador = icontador + 1
                Loop

            End If

            ' For hub and outside types, horizontal balancing follows the lower rectangle's type,
            ' matching how the horizontal answers were written.
            If MyCustomSpecifyType = "Hub(s) Width" Or MyCustomSpecifyType = "Outside to Outside" Then MyCustomSpecifyType = oGlass.Questions("Lower Rectangle Specify Type").CurrentStringValue




            If CInt(JoineryI.RoundBarLocationsTolerance) = 0 Then

                Select Case MyCustomSpecifyType

                    Case "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)"

                        ' The leftover comes from the glass or unit height. A sum of zero, as when
                        ' no answer was visible or summed, skips balancing.
                        If suma_vertical > 0 Then

                            Select Case MyCustomSpecifyType

                                Case "CL Coordinates from OS Glass (Continuous)"
                                    suma_vertical = oGlass.Height - suma_vertical
                                Case "CL Coordinates from OS Unit (Continuous)"
                                    suma_vertical = Window.Height - suma_vertical
                            End Select

                            ' The last horizontal answer is taken as "Number High" plus one when
                            ' the count is bars; otherwise "Number High" already counts the answers.
                            If JoineryI.WideHighReference = WideHighReference.Number_Of_Bars Then
                                counter = oGlass.Questions("Number High").CurrentFloatValue + 1
                            Else
                                counter = oGlass.Questions("Number High").CurrentFloatValue
                            End If

                            ' Hand-changed end answers make the leftover spread evenly over the
                            ' unchanged answers; otherwise the first and last answers each take
                            ' half.
                            If (oGlass.Questions("Horizontal Changed 1").CurrentStringValue = "True" Or oGlass.Questions("Horizontal Changed " & counter).CurrentStringValue = "True") And JoineryI.CustomSpecifyRounding <> RoundEnum.RoundAllValues Then

                                counter2 = 0

                                For icontador = 1 To counter
                                    If oGlass.Questions("Horizontal Changed " & icontador).CurrentStringValue <> "True" Then
                                        counter2 = counter2 + 1
                                    End If
                                Next

                                ' When every horizontal answer was changed by hand, no leftover is
                                ' applied.
                                If counter2 > 0 Then
                                    suma_vertical = suma_vertical / counter2

                                    For icontador = 1 To counter

                                        If oGlass.Questions("Horizontal Changed " & icontador).CurrentStringValue <> "True" Then
                                            oGlass.Questions("Horizontal Specify " & icontador).CurrentFloatValue = oGlass.Questions("Horizontal Specify " & icontador).CurrentFloatValue + suma_vertical
                                        End If

                                    Next

                                End If

                            Else

                                oGlass.Questions("Horizontal Specify 1").CurrentFloatValue = oGlass.Questions("Horizontal Specify 1").CurrentFloatValue + suma_vertical / 2
                                oGlass.Questions("Horizontal Specify " & counter).CurrentFloatValue = oGlass.Questions("Horizontal Specify " & counter).CurrentFloatValue + suma_vertical / 2

                            End If

                        End If

                End Select

            End If

        End If

    End Sub


#End Region

End Class
