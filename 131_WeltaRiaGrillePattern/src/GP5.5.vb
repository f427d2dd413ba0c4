' Computes custom-specified grille bar centerline coordinates for one glass section and returns
' them through the three ByRef arrays. It reads the section's daylight opening, division counts
' and bar thicknesses, and then the section's "Custom Specify Type" and "Custom Specify Direction"
' answers. It checks the "Changed" flags to decide whether each axis is customised at all, and
' sets an axis to Nothing when it is not. Horizontal bars are placed first and may be mirrored for
' top-to-bottom input. Upper and lower vertical bars follow, each converted by the same family of
' input types.
Imports System.Math

Partial Public Class GP5
    Inherits clsGrillePattern

#Region " Member Variables "

#End Region

#Region " GetSpecifyCoordinates "

    ''' <summary>
    ''' An output array left as Nothing tells the caller that the axis has no custom divisions.
    ''' BarLowerXCoords stays Nothing when the pattern defines fewer than two lower divisions. Every
    ''' non-Nothing array holds one entry per bar, so DivisionX divisions give DivisionX - 1 bars,
    ''' stored at indices 0 to DivisionX - 2.
    ''' </summary>
    Private Overloads Sub GetSpecifyCoordinates(ByVal oGlass As Glass, _
                                                ByRef BarXCoords() As Single, _
                                                ByRef BarYCoords() As Single, _
                                                Optional ByRef BarLowerXCoords() As Single = Nothing)
        Dim DOYPos As Single, DOHeight As Single
        Dim DOXPos As Single, DOWidth As Single
        Dim DivisionX As Integer, DivisionY As Integer, DivisionLowerX As Integer

        ' The daylight opening origin and extent on each axis are used only by the "Daylight
        ' Opening" style inputs and by the top-to-bottom mirroring of daylight opening values.
        Call GetDOWidth(oGlass, window, DOXPos, DOWidth, JoineryI)
        Call GetDOHeight(oGlass, window, DOYPos, DOHeight, JoineryI)
        Call GetDivisionWideHigh(oGlass, DivisionX, DivisionY, DivisionLowerX)

        ' ReDim without Preserve leaves every entry at 0. The Hub/Outside centering code later
        ' relies on this, treating a value of 0 or less as a bar it has not placed. With DivisionX
        ' = 1 the bound is -1, which gives an empty array.
        ReDim BarXCoords(DivisionX - 2)
        If DivisionLowerX - 2 >= 0 Then
            ' The lower divisions aren't defined for some Patterns.
            ReDim BarLowerXCoords(DivisionLowerX - 2)
        End If

        ' As with the vertical array, a section of 3 divisions gives 2 horizontal bars at indices
        ' 0 and 1.
        ReDim BarYCoords(DivisionY - 2)

        ' ---------------------------------------------------------------------------
        ' We need to first figure out whether or not this Glass Section has custom
        ' specified Grille Divisions.
        Dim lngBarThickness As Single
        Dim lngV, lngH As Integer
        Dim arrVertBarThicknesses() As Single, arrHorzBarThicknesses() As Single

        ' The single pattern-wide bar thickness is used by the "Outside to Outside" translation
        ' and by the lower vertical daylight opening spacing.
        lngBarThickness = Grilleapp.BarThickness

        ' We need the Bar thicknesses so that we can calculate the correct
        ' CL location.
        arrVertBarThicknesses = getBarthickness(oGlass, "Vertical", DivisionX, False)
        ' Per-bar thickness arrays indexed by bar. The daylight opening cases below add half of
        ' each neighbouring bar's thickness, so a specified value is the clear gap between bars
        ' rather than a centerline pitch.
        arrHorzBarThicknesses = getBarthickness(oGlass, "Horizontal", DivisionY, False)

        Dim blnCustomHorizontal As Boolean
        Dim strInputDirection, strInputType As String

        blnCustomHorizontal = False
        ' strInputType selects every conversion below. An unrecognised value matches no Case, so
        ' the flags stay False and both axes come back as Nothing.
        strInputType = oGlass.Questions.Item("Custom Specify Type").CurrentStringValue

        ' With no direction question the default is bottom-to-top. The one exception is the input
        ' type whose name states top-to-bottom, which selects the inverted direction.
        If Not oGlass.Questions.Item("Custom Specify Direction") Is Nothing Then
            strInputDirection = oGlass.Questions.Item("Custom Specify Direction").CurrentStringValue
        Else
            ' Assume the default
            strInputDirection = "Left to Right, Bottom to Top"

            If strInputType = "Daylight Opening (Left to Right, Top to Bottom)" Then
                strInputDirection = "Left to Right, Top to Bottom"
            End If
        End If

        ' Absolute-coordinate types give one value per bar, so they check bar indices 1 to
        ' DivisionY - 1. The continuous, daylight opening and hub/outside types check one further
        ' question, numbered DivisionY. The scan stops at the first "True".
        Select Case strInputType
            Case "CL Coordinates from OS Unit", "CL Coordinates from OS Glass (Baseline)"
                ' Check to see if any Horizontal Grille Division has been custom
                ' specified.
                For lngH = 0 To UBound(BarYCoords)
                    If oGlass.Questions.Item("Horizontal Changed " & CStr(lngH + 1)).CurrentStringValue = "True" Then
                        blnCustomHorizontal = True
                        Exit For
                    End If
                Next
            Case "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)", _
                "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)", "Hub(s) Width", _
                "Outside to Outside", "CL Coordinates from Daylight Opening"
                ' Check to see if any Horizontal Grille Division has been custom
                ' specified.
                For lngH = 0 To UBound(BarYCoords) + 1
                    If oGlass.Questions.Item("Horizontal Changed " & CStr(lngH + 1)).CurrentStringValue = "True" Then
                        blnCustomHorizontal = True
                        Exit For
                    End If
                Next
        End Select

        ' Discarding the array here makes the caller see Nothing, and it also skips the whole
        ' horizontal placement block below.
        If blnCustomHorizontal = False Then
            ' This section has no custom specified Horizontal Grille Divisions.
            BarYCoords = Nothing
        End If

        Dim intNumHorizBars As Integer
        Dim sglOutToOutTrans As Single
        ' Starting with the lowermost Horizontal Grille Division.
        If Not BarYCoords Is Nothing AndAlso UBound(BarYCoords) >= 0 Then
            ' Each case turns the answers into absolute Y centerlines. Baseline types add a fixed
            ' origin to each value, while continuous and daylight opening types accumulate from
            ' the previous bar.
            Select Case strInputType
                Case "CL Coordinates from OS Unit"
                    For lngH = 0 To UBound(BarYCoords)
                        ' An absolute offset from the unit's bottom edge. For example, with
                        ' window.StartY = 10, a specified 30 gives 40.
                        BarYCoords(lngH) = oGlass.Questions.Item("Horizontal Specify " & CStr(lngH + 1)).CurrentFloatValue + window.StartY
                    Next
                Case "CL Coordinates from OS Glass (Baseline)"
                    For lngH = 0 To UBound(BarYCoords)
                        BarYCoords(lngH) = oGlass.Questions.Item("Horizontal Specify " & CStr(lngH + 1)).CurrentFloatValue + oGlass.StartY
                    Next
                Case "CL Coordinates from OS Glass (Continuous)"
                    ' Continuous input gives spacings, so each bar is the previous bar plus its
                    ' own value. With oGlass.StartY = 0 and values 10 and 15, the bars land at 10
                    ' and 25.
                    BarYCoords(0) = oGlass.StartY + oGlass.Questions.Item("Horizontal Specify 1").CurrentFloatValue
                    For lngH = 1 To UBound(BarYCoords)
                        BarYCoords(lngH) = BarYCoords(lngH - 1) + oGlass.Questions.Item("Horizontal Specify " & CStr(lngH + 1)).CurrentFloatValue
                    Next
                Case "CL Coordinates from OS Unit (Continuous)"
                    BarYCoords(0) = window.StartY + oGlass.Questions.Item("Horizontal Specify 1").CurrentFloatValue
                    For lngH = 1 To UBound(BarYCoords)
                        BarYCoords(lngH) = BarYCoords(lngH - 1) + oGlass.Questions.Item("Horizontal Specify " & CStr(lngH + 1)).CurrentFloatValue
                    Next
                Case "Daylight Opening", "CL Coordinates from Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)"
                    ' Daylight opening input measures clear gaps. With DOYPos = 5, a first gap of
                    ' 20 and bar thickness 1, the first centerline is 5 + 20 + 0.5 = 25.5. A
                    ' second gap of 20 then gives 25.5 + 0.5 + 20 + 0.5 = 46.5.
                    BarYCoords(0) = DOYPos + oGlass.Questions.Item("Horizontal Specify 1").CurrentFloatValue + arrHorzBarThicknesses(0) / 2
                    For lngH = 1 To UBound(BarYCoords)
                        BarYCoords(lngH) = BarYCoords(lngH - 1) + arrHorzBarThicknesses(lngH - 1) / 2 + _
                                                oGlass.Questions.Item("Horizontal Specify " & CStr(lngH + 1)).CurrentFloatValue + _
                                                arrHorzBarThicknesses(lngH) / 2
                    Next
                ' Here each answer is the distance between a symmetric pair of bars, and the pair
                ' is centred on the window's horizontal center line. Answer 1 places the outermost
                ' pair, answer 2 the next pair inward, and so on.
                Case "Hub(s) Width", "Outside to Outside"
                    ' These patterns work from the Center Line outward.
                    If UBound(BarYCoords) >= 1 Then
                        ' Otherwise, there is nothing to center.
                        sglOutToOutTrans = 0

                        ' An Outside to Outside measurement is translated by the
                        ' Bar thickness.
                        If strInputType = "Outside to Outside" Then
                            ' For "Outside to Outside" the measured distance includes one full bar
                            ' thickness (half at each end), so it is removed before halving. The
                            ' result is a centerline-to-centerline spread.
                            sglOutToOutTrans = lngBarThickness
                        End If

                        ' Works out how many mirrored pairs exist. With DivisionY = 4 there are 3
                        ' bars, and CInt(2 / 2) = 1 pair fills indices 0 and 2, leaving index 1
                        ' for the center. With DivisionY = 5 there are 4 bars, and 2 pairs fill
                        ' indices (0, 3) and (1, 2).
                        If (DivisionY - 1) Mod 2 = 1 Then
                            ' When the total number of Horizontal Grille Divisions in
                            ' the Glass Section is odd, there is one directly in the
                            ' center.
                            intNumHorizBars = CInt((DivisionY - 2) / 2)
                        Else
                            intNumHorizBars = CInt((DivisionY - 1) / 2)
                        End If

                        ' Adjust all the Horizontal Coordinates accordingly.
                        For lngH = 1 To intNumHorizBars
                            ' Worked example for Outside to Outside: StartY 10, Height 100, answer
                            ' 20 and thickness 1. The lower bar is 10 + 50 - 19 / 2 = 50.5, stored
                            ' as 40.5 once StartY is subtracted. The upper bar becomes 59.5. Both
                            ' return to 50.5 and 69.5 when StartY is added back below.
                            BarYCoords(lngH - 1) = window.StartY + window.Height / 2 - (oGlass.Questions.Item("Horizontal Specify " & CStr(lngH)).CurrentFloatValue - sglOutToOutTrans) / 2
                            ' Values are held relative to the window's bottom edge while the
                            ' unplaced check runs. This keeps the test "<= 0" independent of where
                            ' the window sits.
                            BarYCoords(lngH - 1) -= window.StartY
                            BarYCoords(UBound(BarYCoords) - (lngH - 1)) = window.StartY + window.Height / 2 + (oGlass.Questions.Item("Horizontal Specify " & CStr(lngH)).CurrentFloatValue - sglOutToOutTrans) / 2
                            BarYCoords(UBound(BarYCoords) - (lngH - 1)) -= window.StartY
                        Next

                        ' This shouldn't be necessary and ideally, this processing
                        ' should be done before placing values into the array
                        For lngH = 1 To UBound(BarYCoords)
                            ' A Grille Bar that has not been placed is put on the
                            ' Horizontal Center Line.
                            If BarYCoords(lngH) <= 0 Then BarYCoords(lngH) = window.Height / 2
                        Next

                        ' Restores absolute coordinates for every bar, including any that were
                        ' centred. A center bar at Height / 2 becomes StartY + Height / 2.
                        For lngH = 0 To UBound(BarYCoords)
                            ' Just compensating for the earlier adjustment.  This
                            ' could really be removed and calculated properly.
                            BarYCoords(lngH) += window.StartY
                        Next
                    End If
            End Select

            ' Mirrors each bar within the span its input type is measured from. For example, OS
            ' Unit input with StartY 10, Height 100 and a value of 30 becomes 10 + 100 - 20 = 90.
            ' Values of 0 or less are left as they are. Hub and Outside types match none of the
            ' three names, so they are never mirrored.
            If InStr(strInputDirection, "Top to Bottom") > 0 Then
                ' Out input has been inverted.  Meaning, that we were
                ' instructed to count the Horizontal Grille Divisions from Top to
                ' Bottom instead of from Bottom to Top, as is our default.
                For lngH = 0 To UBound(BarYCoords)
                    If BarYCoords(lngH) > 0 Then
                        ' The order of these tests matters because it decides the reference span.
                        ' Both OS Unit types contain "OS Unit", both OS Glass types contain
                        ' "Glass", and "CL Coordinates from Daylight Opening" falls through to the
                        ' last test.
                        If InStr(strInputType, "OS Unit") > 0 Then
                            BarYCoords(lngH) = window.StartY + window.Height - (BarYCoords(lngH) - window.StartY)
                        ElseIf InStr(strInputType, "Glass") > 0 Then
                            BarYCoords(lngH) = oGlass.StartY + oGlass.Height - (BarYCoords(lngH) - oGlass.StartY)
                        ElseIf InStr(strInputType, "Daylight Opening") > 0 Then
                            BarYCoords(lngH) = DOYPos + DOHeight - (BarYCoords(lngH) - DOYPos)
                        End If
                    End If
                Next
            End If
        End If

        ' Whether or not this Glass Section has custom specified Grille Divisions.
        Dim blnCustomVertical As Boolean
        ' Unlike the horizontal scan, the vertical scans do not exit early. A "True" on either the
        ' upper or the lower vertical flags marks both arrays as custom.
        blnCustomVertical = False

        ' Check for a user request to translate the Grille Bar... that is, check
        ' to see if any Vertical Grille Divisions are being custom specified.
        Select Case strInputType
            ' Absolute-coordinate types check one flag per bar.
            Case "CL Coordinates from OS Unit", "CL Coordinates from OS Glass (Baseline)"
                For lngV = 0 To UBound(BarXCoords)
                    If oGlass.Questions.Item("Vertical Changed " & CStr(lngV + 1)).CurrentStringValue = "True" Then
                        blnCustomVertical = True
                    End If
                Next
                If Not BarLowerXCoords Is Nothing Then
                    For lngV = 0 To UBound(BarLowerXCoords)
                        If oGlass.Questions.Item("Lower Vertical Changed " & CStr(lngV + 1)).CurrentStringValue = "True" Then
                            blnCustomVertical = True
                        End If
                    Next
                End If
            ' Spacing-based types check one question more than the bar count, matching one answer
            ' per division.
            Case "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)", _
                "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)", "CL Coordinates from Daylight Opening"
                For lngV = 0 To UBound(BarXCoords) + 1
                    If oGlass.Questions.Item("Vertical Changed " & CStr(lngV + 1)).CurrentStringValue = "True" Then
                        blnCustomVertical = True
                    End If
                Next
                If Not BarLowerXCoords Is Nothing Then
                    For lngV = 0 To UBound(BarLowerXCoords) + 1
                        If oGlass.Questions.Item("Lower Vertical Changed " & CStr(lngV + 1)).CurrentStringValue = "True" Then
                            blnCustomVertical = True
                        End If
                    Next
                End If
            ' On the vertical axis the hub and outside types check one flag per bar, which differs
            ' from their horizontal check.
            Case "Hub(s) Width", "Outside to Outside"
                For lngV = 0 To UBound(BarXCoords)
                    If oGlass.Questions.Item("Vertical Changed " & CStr(lngV + 1)).CurrentStringValue = "True" Then
                        blnCustomVertical = True
                    End If
                Next
                If Not BarLowerXCoords Is Nothing Then
                    For lngV = 0 To UBound(BarLowerXCoords)
                        If oGlass.Questions.Item("Lower Vertical Changed " & CStr(lngV + 1)).CurrentStringValue = "True" Then
                            blnCustomVertical = True
                        End If
                    Next
                End If
        End Select

        ' Both vertical arrays are cleared together because they share one flag. The caller then
        ' receives Nothing for both, even when the lower array was sized.
        If blnCustomVertical = False Then
            ' This section has no custom specified Vertical Grille Divisions.
            BarXCoords = Nothing
            BarLowerXCoords = Nothing
        End If

        Dim intNumVertBars As Integer
        ' Next, let's handle the custom specified Vertical Grille Divisions.
        If Not BarXCoords Is Nothing AndAlso UBound(BarXCoords) >= 0 Then
            ' The conversions mirror the horizontal cases on the X axis, using StartX, Width and
            ' the vertical bar thicknesses. No direction flip is applied to vertical bars.
            Select Case strInputType
                Case "CL Coordinates from OS Unit"
                    ' Loops to DivisionX - 2, which equals UBound(BarXCoords) because the array
                    ' was sized from DivisionX.
                    For lngV = 0 To DivisionX - 2
                        BarXCoords(lngV) = oGlass.Questions.Item("Vertical Specify " & CStr(lngV + 1)).CurrentFloatValue + window.StartX
                    Next
                Case "CL Coordinates from OS Glass (Baseline)"
                    For lngV = 0 To DivisionX - 2
                        BarXCoords(lngV) = oGlass.Questions.Item("Vertical Specify " & CStr(lngV + 1)).CurrentFloatValue + oGlass.StartX
                    Next
                Case "CL Coordinates from OS Glass (Continuous)"
                    BarXCoords(0) = oGlass.StartX + oGlass.Questions.Item("Vertical Specify 1").CurrentFloatValue
                    For lngV = 1 To UBound(BarXCoords)
                        BarXCoords(lngV) = BarXCoords(lngV - 1) + oGlass.Questions.Item("Vertical Specify " & CStr(lngV + 1)).CurrentFloatValue
                    Next
                Case "CL Coordinates from OS Unit (Continuous)"
                    BarXCoords(0) = window.StartX + oGlass.Questions.Item("Vertical Specify 1").CurrentFloatValue
                    For lngV = 1 To UBound(BarXCoords)
                        BarXCoords(lngV) = BarXCoords(lngV - 1) + oGlass.Questions.Item("Vertical Specify " & CStr(lngV + 1)).CurrentFloatValue
                    Next
                Case "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)", "CL Coordinates from Daylight Opening"
                    ' Clear-gap input again: each centerline steps by half the previous bar, the
                    ' gap, and half the current bar, taken from the per-bar vertical thicknesses.
                    BarXCoords(0) = DOXPos + oGlass.Questions.Item("Vertical Specify 1").CurrentFloatValue + arrVertBarThicknesses(0) / 2
                    For lngV = 1 To UBound(BarXCoords)
                        BarXCoords(lngV) = BarXCoords(lngV - 1) + arrVertBarThicknesses(lngV - 1) / 2 + _
                                                oGlass.Questions.Item("Vertical Specify " & CStr(lngV + 1)).CurrentFloatValue + _
                                                arrVertBarThicknesses(lngV) / 2
                    Next
                ' Symmetric pairs are centred on the window's vertical center line. Answer n sets
                ' the nth pair counted from the outside inward.
                Case "Hub(s) Width", "Outside to Outside"
                    ' These patterns work from the Center Line outward.
                    If UBound(BarXCoords) >= 1 Then
                        ' Otherwise, there is nothing to center.
                        sglOutToOutTrans = 0

                        If strInputType = "Outside to Outside" Then
                            sglOutToOutTrans = lngBarThickness
                        End If

                        ' With DivisionX = 4 there are 3 bars, so 1 pair fills indices 0 and 2 and
                        ' index 1 is later centred. With DivisionX = 5 there are 4 bars, so 2
                        ' pairs fill (0, 3) and (1, 2).
                        If (DivisionX - 1) Mod 2 = 1 Then
                            ' When the total number of Vertical Grille Divisions in
                            ' the Glass Section is odd, there is one directly in the
                            ' center.
                            intNumVertBars = CInt((DivisionX - 2) / 2)
                        Else
                            intNumVertBars = CInt((DivisionX - 1) / 2)
                        End If

                        ' Adjust all the Vertical Coordinates accordingly.
                        For lngV = 1 To intNumVertBars
                            ' The pair is offset by half the corrected spread on each side of
                            ' StartX + Width / 2. The result is then made relative to StartX so
                            ' that the unplaced check can test against 0.
                            BarXCoords(lngV - 1) = window.StartX + window.Width / 2 - (oGlass.Questions.Item("Vertical Specify " & CStr(lngV)).CurrentFloatValue - sglOutToOutTrans) / 2
                            BarXCoords(lngV - 1) -= window.StartX
                            BarXCoords(UBound(BarXCoords) - (lngV - 1)) = window.StartX + window.Width / 2 + (oGlass.Questions.Item("Vertical Specify " & CStr(lngV)).CurrentFloatValue - sglOutToOutTrans) / 2
                            BarXCoords(UBound(BarXCoords) - (lngV - 1)) -= window.StartX
                        Next

                        ' Index 0 is skipped, because it is always filled by the first pair when
                        ' UBound >= 1. Any untouched middle entry still holds the 0 left by ReDim
                        ' and is moved to the center line.
                        For lngV = 1 To UBound(BarXCoords)
                            ' A Grille Bar that has not been placed is put on the
                            ' Vertical Center Line.
                            If BarXCoords(lngV) <= 0 Then BarXCoords(lngV) = window.Width / 2
                        Next

                        ' Every bar is shifted back into absolute X coordinates.
                        For lngV = 0 To UBound(BarXCoords)
                            ' Just compensating for the earlier adjustment.  This
                            ' could really be removed and calculated properly.
                            BarXCoords(lngV) += window.StartX
                        Next
                    End If
            End Select
        End If

        ' The lower vertical bars follow the same input conversions, reading the "Lower Vertical
        ' Specify" answers and sized by DivisionLowerX.
        If Not BarLowerXCoords Is Nothing AndAlso UBound(BarLowerXCoords) >= 0 Then
            Select Case strInputType
                Case "CL Coordinates from OS Unit"
                    ' DivisionLowerX - 2 equals UBound(BarLowerXCoords) whenever this array was
                    ' sized by the ReDim at the top.
                    For lngV = 0 To DivisionLowerX - 2
                        BarLowerXCoords(lngV) = oGlass.Questions.Item("Lower Vertical Specify " & CStr(lngV + 1)).CurrentFloatValue + window.StartX
                    Next
                Case "CL Coordinates from OS Glass (Baseline)"
                    For lngV = 0 To DivisionLowerX - 2
                        BarLowerXCoords(lngV) = oGlass.Questions.Item("Lower Vertical Specify " & CStr(lngV + 1)).CurrentFloatValue + oGlass.StartX
                    Next
                Case "CL Coordinates from OS Glass (Continuous)"
                    BarLowerXCoords(0) = oGlass.StartX + oGlass.Questions.Item("Lower Vertical Specify 1").CurrentFloatValue
                    For lngV = 1 To UBound(BarLowerXCoords)
                        BarLowerXCoords(lngV) = BarLowerXCoords(lngV - 1) + oGlass.Questions.Item("Lower Vertical Specify " & CStr(lngV + 1)).CurrentFloatValue
                    Next
                Case "CL Coordinates from OS Unit (Continuous)"
                    BarLowerXCoords(0) = window.StartX + oGlass.Questions.Item("Lower Vertical Specify 1").CurrentFloatValue
                    For lngV = 1 To UBound(BarLowerXCoords)
                        BarLowerXCoords(lngV) = BarLowerXCoords(lngV - 1) + oGlass.Questions.Item("Lower Vertical Specify " & CStr(lngV + 1)).CurrentFloatValue
                    Next
                Case "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)", "CL Coordinates from Daylight Opening"
                    ' The lower daylight opening spacing adds half of the single pattern-wide
                    ' thickness on each side of every gap, rather than using per-bar thicknesses.
                    ' With DOXPos 5, gaps of 20 and thickness 1, the centerlines are 25.5 and
                    ' 46.5.
                    BarLowerXCoords(0) = DOXPos + oGlass.Questions.Item("Lower Vertical Specify 1").CurrentFloatValue + lngBarThickness / 2
                    For lngV = 1 To UBound(BarLowerXCoords)
                        BarLowerXCoords(lngV) = BarLowerXCoords(lngV - 1) + lngBarThickness / 2 + _
                                                  oGlass.Questions.Item("Lower Vertical Specify " & CStr(lngV + 1)).CurrentFloatValue + _
                                                  lngBarThickness / 2
                    Next
                Case "Hub(s) Width", "Outside to Outside"
                    ' These patterns work from the Center Line outward.
                    If UBound(BarLowerXCoords) >= 1 Then
                        ' Same centering scheme as the upper vertical bars. The Outside to Outside
                        ' translation again removes one bar thickness from each answer.
                        sglOutToOutTrans = 0

                        If strInputType = "Outside to Outside" Then
                            sglOutToOutTrans = lngBarThickness
                        End If

                        ' The pair count is derived from the lower division count. For example,
                        ' DivisionLowerX = 4 gives 1 pair at indices 0 and 2, with index 1
                        ' centred.
                        If (DivisionLowerX - 1) Mod 2 = 1 Then
                            intNumVertBars = CInt((DivisionLowerX - 2) / 2)
                        Else
                            intNumVertBars = CInt((DivisionLowerX - 1) / 2)
                        End If

                        For lngV = 1 To intNumVertBars
                            ' These values are computed relative to the window from the start,
                            ' without adding and then subtracting StartX, so they can go straight
                            ' to the unplaced check.
                            BarLowerXCoords(lngV - 1) = window.Width / 2 - (oGlass.Questions.Item("Lower Vertical Specify " & CStr(lngV)).CurrentFloatValue - sglOutToOutTrans) / 2
                            BarLowerXCoords(UBound(BarLowerXCoords) - (lngV - 1)) = window.Width / 2 + (oGlass.Questions.Item("Lower Vertical Specify " & CStr(lngV)).CurrentFloatValue - sglOutToOutTrans) / 2
                        Next

                        For lngV = 1 To UBound(BarLowerXCoords)
                            ' An entry left at 0 by ReDim is placed on the vertical center line,
                            ' Width / 2, before the final shift.
                            If BarLowerXCoords(lngV) <= 0 Then BarLowerXCoords(lngV) = window.Width / 2
                        Next

                        ' Converts the lower bars to absolute X by adding the window's left edge.
                        ' For example, Width 100 and StartX 10 put a centred bar at 60.
                        For lngV = 0 To UBound(BarLowerXCoords)
                            BarLowerXCoords(lngV) += window.StartX
                        Next
                    End If
            End Select
        End If

    End Sub

#End Region

End Class
