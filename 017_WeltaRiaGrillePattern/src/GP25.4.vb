' Turns a glass's custom grille answers into absolute bar centreline coordinates: Y values for
' horizontal bars and X values for vertical bars. GetSpecifyCoordinates sizes both arrays from the
' lite counts and reads the chosen measuring method. For each axis it then checks the per-bar
' "Changed" answers; if none is "True", that axis is returned as Nothing. Otherwise each entry is
' built from the "Specify" answers, measured from the unit, the glass or the daylight opening,
' either cumulatively or as symmetric pairs about the unit centre. Y values can then be mirrored
' for top-to-bottom measuring.
Imports ClassLibrary1
Imports ClassLibrary1.clsGPUtilities
Imports ClassLibrary1.GridPattern
Imports ClassLibrary1.VirtualMullionDivision
Imports ClassLibrary1.ZVariable
Imports CommonLibrary1

Imports Microsoft.VisualBasic.FileIO.FileSystem


Partial Public Class GP25
    Inherits clsGrillePattern

#Region "Grille Stuff"

    ''' <summary>
    ''' Both arrays are ByRef outputs. An axis with fewer than two lites is never ReDimmed, so it
    ''' keeps whatever the caller passed in.
    ''' </summary>
    Private Sub GetSpecifyCoordinates(oGlass As Glass, ByRef BarXCoords() As Double, ByRef BarYCoords() As Double)
        Dim DOHeight As Single
        Dim DOVStart As Single
        Dim DOHStart As Single
        Dim DOWidth As Single
        Dim i As Integer
        Dim BarThickness As Single
        Dim HStart As Boolean
        Dim vStart As Boolean
        Dim offset As Single
        Dim NumberV As Integer
        Dim NumberH As Integer
        Dim HalfH As Integer
        Dim HalfV As Integer
        Dim CustomSpecify As String
        Dim CustomDirection As String

        ' These two calls are the only place the DO start and size locals get values. The
        ' daylight-opening cases and the top-to-bottom mirroring read them.
        GetDOWidth(oGlass, window, DOHStart, DOWidth, JoineryI)
        GetDOHeight(oGlass, window, DOVStart, DOHeight, JoineryI)

        ' The float answers are converted to Integer on assignment, so fractional answers are
        ' rounded.
        NumberV = oGlass.Questions("Number Wide").CurrentFloatValue
        NumberH = oGlass.Questions("Number High").CurrentFloatValue
        ' When the answers count bars rather than lites, adding one turns them into lite counts.
        ' The rest of the method then assumes n lites hold n-1 bars.
        If JoineryI.WideHighReference = WideHighReference.Number_Of_Bars Then
            NumberV += 1
            NumberH += 1
        End If

        ' With n lites there are n-1 bars, so the upper bound is n-2. For example, 4 lites give
        ' indices 0 to 2.
        If NumberV >= 2 Then ReDim BarXCoords(NumberV - 2)
        If NumberH >= 2 Then ReDim BarYCoords(NumberH - 2)

        CustomSpecify = oGlass.Questions("Custom Specify Type").CurrentStringValue
        If Not oGlass.Questions("Custom Specify Direction") Is Nothing Then
            CustomDirection = oGlass.Questions("Custom Specify Direction").CurrentStringValue
        Else    'For compatibility with projects where this question has not yet been added
            CustomDirection = "Left to Right, Bottom to Top"
            If CustomSpecify = "Daylight Opening (Left to Right, Top to Bottom)" Then
                CustomDirection = "Left to Right, Top to Bottom"
            End If
        End If
        BarThickness = Grilleapp.BarThickness
        HStart = False
        ' Selects the Y axis only if at least one "Horizontal Changed" answer is "True". The
        ' baseline types check one answer per bar. The continuous, daylight and hub types check
        ' one extra index, the answer after the last bar.
        If Not IsNothing(BarYCoords) Then
            Select Case CustomSpecify
                Case "CL Coordinates from OS Unit", "CL Coordinates from OS Glass (Baseline)"
                    For i = 0 To UBound(BarYCoords)
                        If oGlass.Questions("Horizontal Changed " & i + 1).CurrentStringValue = "True" Then
                            HStart = True
                        End If
                    Next
                Case "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)", "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)", "Hub(s) Width", "Outside to Outside"
                    For i = 0 To UBound(BarYCoords) + 1
                        If oGlass.Questions("Horizontal Changed " & i + 1).CurrentStringValue = "True" Then
                            HStart = True
                        End If
                    Next
            End Select
        End If
        ' Nothing marks this axis as having no custom horizontal positions.
        If HStart = False Then BarYCoords = Nothing
        If Not BarYCoords Is Nothing Then
            If UBound(BarYCoords) >= 0 Then
                Select Case CustomSpecify
                    Case "CL Coordinates from OS Unit"
                        For i = 0 To UBound(BarYCoords)
                            BarYCoords(i) = oGlass.Questions("Horizontal Specify " & i + 1).CurrentFloatValue + window.StartY
                        Next
                    Case "CL Coordinates from OS Glass (Baseline)"
                        For i = 0 To UBound(BarYCoords)
                            BarYCoords(i) = oGlass.Questions("Horizontal Specify " & i + 1).CurrentFloatValue + oGlass.StartY
                        Next
                    Case "CL Coordinates from OS Glass (Continuous)"
                        ' Continuous types add each answer to the previous bar. For example, glass
                        ' StartY 10 with answers 20 and 15 gives 30 and 45.
                        BarYCoords(0) = oGlass.StartY + oGlass.Questions("Horizontal Specify 1").CurrentFloatValue
                        For i = 1 To UBound(BarYCoords)
                            BarYCoords(i) = BarYCoords(i - 1) + oGlass.Questions("Horizontal Specify " & i + 1).CurrentFloatValue
                        Next
                    Case "CL Coordinates from OS Unit (Continuous)"
                        BarYCoords(0) = window.StartY + oGlass.Questions("Horizontal Specify 1").CurrentFloatValue
                        For i = 1 To UBound(BarYCoords)
                            BarYCoords(i) = BarYCoords(i - 1) + oGlass.Questions("Horizontal Specify " & i + 1).CurrentFloatValue
                        Next
                    Case "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)"
                        ' Daylight answers are clear gaps between bar edges, so half a bar
                        ' thickness is added on each side of every gap. With DOVStart 10,
                        ' thickness 1 and answers 20 and 30, the bars land at 30.5 and 61.5.
                        BarYCoords(0) = DOVStart + oGlass.Questions("Horizontal Specify 1").CurrentFloatValue + BarThickness / 2
                        For i = 1 To UBound(BarYCoords)
                            BarYCoords(i) = BarYCoords(i - 1) + BarThickness / 2 + oGlass.Questions("Horizontal Specify " & i + 1).CurrentFloatValue + BarThickness / 2
                        Next
                    Case "Hub(s) Width", "Outside to Outside"
                        ' Pairs need at least two bars. With one bar, its entry keeps the value
                        ' set by the ReDim.
                        If UBound(BarYCoords) >= 1 Then
                            offset = 0
                            ' For outside-to-outside sizes, subtracting one bar thickness gives
                            ' the centre-to-centre distance.
                            If CustomSpecify = "Outside to Outside" Then
                                offset = BarThickness
                            End If
                            ' An odd bar count leaves one middle bar unpaired, so one fewer is
                            ' removed before halving. For example, 4 lites give 3 bars and 1 pair,
                            ' while 5 lites give 4 bars and 2 pairs.
                            If (NumberH - 1) Mod 2 = 1 Then
                                HalfH = (NumberH - 2) / 2
                            Else
                                HalfH = (NumberH - 1) / 2
                            End If
                            ' Answer i places pair i symmetrically about the unit's vertical
                            ' centre, filling from both ends of the array inwards. Values are held
                            ' relative to StartY until the last loop.
                            For i = 1 To HalfH
                                BarYCoords(i - 1) = window.StartY + window.Height / 2 - (oGlass.Questions("Horizontal Specify " & i).CurrentFloatValue - offset) / 2
                                BarYCoords(i - 1) -= window.StartY
                                BarYCoords(UBound(BarYCoords) - (i - 1)) = window.StartY + window.Height / 2 + (oGlass.Questions("Horizontal Specify " & i).CurrentFloatValue - offset) / 2
                                BarYCoords(UBound(BarYCoords) - (i - 1)) -= window.StartY
                            Next
                            ' Unset entries, such as the middle bar of an odd count, are still 0
                            ' and go to the unit centre. So are any that fell at or below the unit
                            ' start. Index 0 is not checked. For example, height 100, 3 bars and
                            ' an outside-to-outside answer of 41 give 30, 50 and 70.
                            For i = 1 To UBound(BarYCoords)
                                If BarYCoords(i) <= 0 Then BarYCoords(i) = window.Height / 2
                            Next
                            ' Converts the relative values back to absolute Y.
                            For i = 0 To UBound(BarYCoords)
                                BarYCoords(i) += window.StartY
                            Next
                        End If
                End Select
                ' Mirrors each positive Y within the reference the type names: unit, glass or
                ' daylight opening. For example, a unit from 0 to 100 turns 30 into 70. Hub and
                ' outside-to-outside types match no branch and stay unchanged.
                If InStr(CustomDirection, "Top to Bottom") > 0 Then
                    For i = 0 To UBound(BarYCoords)
                        If BarYCoords(i) > 0 Then
                            If InStr(CustomSpecify, "OS Unit") > 0 Then
                                BarYCoords(i) = window.StartY + window.Height - (BarYCoords(i) - window.StartY)
                            ElseIf InStr(CustomSpecify, "Glass") > 0 Then
                                BarYCoords(i) = oGlass.StartY + oGlass.Height - (BarYCoords(i) - oGlass.StartY)
                            ElseIf InStr(CustomSpecify, "Daylight Opening") > 0 Then
                                BarYCoords(i) = DOVStart + DOHeight - (BarYCoords(i) - DOVStart)
                            End If
                        End If
                    Next
                End If
            End If
        End If

        HStart = False
        ' The same selection is repeated for vertical bars, reusing HStart as the flag. Here the
        ' hub types check one answer per bar rather than the extra index.
        If Not IsNothing(BarXCoords) Then
            Select Case oGlass.Questions("Custom Specify Type").CurrentStringValue
                Case "CL Coordinates from OS Unit", "CL Coordinates from OS Glass (Baseline)"
                    For i = 0 To UBound(BarXCoords)
                        If oGlass.Questions("Vertical Changed " & i + 1).CurrentStringValue = "True" Then
                            HStart = True
                        End If
                    Next
                Case "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)", "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)"
                    For i = 0 To UBound(BarXCoords) + 1
                        If oGlass.Questions("Vertical Changed " & i + 1).CurrentStringValue = "True" Then
                            HStart = True
                        End If
                    Next
                Case "Hub(s) Width", "Outside to Outside"
                    For i = 0 To UBound(BarXCoords)
                        If oGlass.Questions("Vertical Changed " & i + 1).CurrentStringValue = "True" Then
                            HStart = True
                        End If
                    Next
            End Select
        End If
        ' With no changed vertical answer, X is returned as Nothing. Unlike Y, X is never
        ' mirrored, because both direction values run left to right.
        If HStart = False Then
            BarXCoords = Nothing
        ElseIf Not BarXCoords Is Nothing Then
            If UBound(BarXCoords) >= 0 Then
                Select Case oGlass.Questions("Custom Specify Type").CurrentStringValue
                    Case "CL Coordinates from OS Unit"
                        ' NumberV-2 equals the array's upper bound, so every vertical bar gets a
                        ' value.
                        For i = 0 To NumberV - 2
                            BarXCoords(i) = oGlass.Questions("Vertical Specify " & i + 1).CurrentFloatValue + window.StartX
                        Next
                    Case "CL Coordinates from OS Glass (Baseline)"
                        For i = 0 To NumberV - 2
                            BarXCoords(i) = oGlass.Questions("Vertical Specify " & i + 1).CurrentFloatValue + oGlass.StartX
                        Next
                    Case "CL Coordinates from OS Glass (Continuous)"
                        BarXCoords(0) = oGlass.StartX + oGlass.Questions("Vertical Specify 1").CurrentFloatValue
                        For i = 1 To UBound(BarXCoords)
                            BarXCoords(i) = BarXCoords(i - 1) + oGlass.Questions("Vertical Specify " & i + 1).CurrentFloatValue
                        Next
                    Case "CL Coordinates from OS Unit (Continuous)"
                        BarXCoords(0) = window.StartX + oGlass.Questions("Vertical Specify 1").CurrentFloatValue
                        For i = 1 To UBound(BarXCoords)
                            BarXCoords(i) = BarXCoords(i - 1) + oGlass.Questions("Vertical Specify " & i + 1).CurrentFloatValue
                        Next
                    Case "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)"
                        ' This works like the horizontal daylight case, starting from the daylight
                        ' opening's horizontal start and using answers measured as clear gaps.
                        BarXCoords(0) = DOHStart + oGlass.Questions("Vertical Specify 1").CurrentFloatValue + BarThickness / 2
                        For i = 1 To UBound(BarXCoords)
                            BarXCoords(i) = BarXCoords(i - 1) + BarThickness / 2 + oGlass.Questions("Vertical Specify " & i + 1).CurrentFloatValue + BarThickness / 2
                        Next
                    Case "Hub(s) Width", "Outside to Outside"
                        ' This mirrors the horizontal pair logic about the unit's horizontal
                        ' centre. The offset test reads CustomSpecify, which holds the same answer
                        ' as this Select.
                        If UBound(BarXCoords) >= 1 Then
                            offset = 0
                            If CustomSpecify = "Outside to Outside" Then
                                offset = BarThickness
                            End If
                            If (NumberV - 1) Mod 2 = 1 Then
                                HalfV = (NumberV - 2) / 2
                            Else
                                HalfV = (NumberV - 1) / 2
                            End If
                            For i = 1 To HalfV
                                BarXCoords(i - 1) = window.StartX + window.Width / 2 - (oGlass.Questions("Vertical Specify " & i).CurrentFloatValue - offset) / 2
                                BarXCoords(i - 1) -= window.StartX
                                BarXCoords(UBound(BarXCoords) - (i - 1)) = window.StartX + window.Width / 2 + (oGlass.Questions("Vertical Specify " & i).CurrentFloatValue - offset) / 2
                                BarXCoords(UBound(BarXCoords) - (i - 1)) -= window.StartX
                            Next
                            ' Unset middle and non-positive entries go to the unit's horizontal
                            ' centre. The final loop then restores absolute X.
                            For i = 1 To UBound(BarXCoords)
                                If BarXCoords(i) <= 0 Then BarXCoords(i) = window.Width / 2
                            Next
                            For i = 0 To UBound(BarXCoords)
                                BarXCoords(i) += window.StartX
                            Next
                        End If
                End Select
            End If
        End If
    End Sub

#End Region

End Class
