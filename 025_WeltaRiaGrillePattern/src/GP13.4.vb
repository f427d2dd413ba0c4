' Turns a glass's custom-specify answers into absolute centerline coordinates for grille bars:
' horizontal bars as Y values and vertical bars as X values, both returned through ByRef arrays.
' GetSpecifyCoordinates first reads the glass shape, the daylight offsets and the bar counts
' through inherited helpers. For each axis it then checks the Changed flags and either drops the
' array or fills it according to the Custom Specify Type. Y values may be mirrored for
' top-to-bottom directions, and X values may be placed in pairs about the unit's center. Both
' arrays are sorted ascending before the method returns.
Imports WeltaRia.clsGrillePattern

Partial Public Class GP13
    Inherits clsGrillePattern

    ''' <summary>
    ''' Both arrays are replaced, not filled in place: each one is ReDim'd from the bar counts, so
    ''' entries that no case sets stay 0.
    ''' </summary>
    Private Sub GetSpecifyCoordinates(ByVal oGlass As Glass, ByRef BarXCoords As Double(), ByRef BarYCoords As Double())
        Dim i As Integer
        Dim j As Integer
        Dim ODWidth As Single
        Dim DOWidth As Single
        Dim ODHeight As Single
        Dim DOHeight As Single
        Dim WT As WindowTypes
        Dim FT As FacingTypes
        Dim BarThickness As Single
        Dim remainder As Integer
        Dim tempval As Single
        Dim j2 As Integer
        Dim twoOuterBars As Boolean
        Dim quest As Question

        ' ODWidth and ODHeight are used below as the start of the daylight opening on each axis,
        ' and DOHeight as its height.
        Call GetGlassShape(oGlass, WT, FT)
        Call GetDOWidth(oGlass, window, ODWidth, DOWidth, JoineryI)
        Call GetDOHeight(oGlass, window, ODHeight, DOHeight, JoineryI)

        ' The lookup is checked for Nothing before use; a visible pattern containing Phantom only
        ' affects the two Daylight Opening cases for Y.
        quest = oGlass.Questions.Item("Lower Rectangle Pattern")

        If Not IsNothing(quest) Then
            If quest.Visible Then
                If InStr(quest.CurrentStringValue, "Phantom") > 0 Then
                    twoOuterBars = True
                End If
            End If
        End If

        ' Each count is one more than the number of coordinate slots on its axis, so i = 4 gives
        ' BarYCoords indices 0 to 2. After the ReDims, i is reused as a loop counter, while j
        ' keeps its value for the hub cases.
        Call GetCSNumDLO(oGlass, j, i, JoineryI)  'get the number of Horizontal & Vertical bars, save them in i & j
        ReDim BarXCoords(0 To j - 2)
        ReDim BarYCoords(0 To i - 2)
        BarThickness = Grilleapp.BarThickness
        If Not BarYCoords Is Nothing AndAlso UBound(BarYCoords) >= 0 Then
            Dim changed As Boolean = False
            ' Checks n+1 flags for n horizontal slots, e.g. Horizontal Changed 1 to 4 for three
            ' slots; any flag equal to TRUE, in any case, keeps the custom path.
            For i = 0 To UBound(BarYCoords) + 1
                If UCase(oGlass.Questions("Horizontal Changed " & i + 1).CurrentStringValue) = "TRUE" Then
                    changed = True
                End If
            Next
            ' With no flag set and the testing switch off, no horizontal coordinates are returned.
            If Not changed And Not JoineryI.TESTINGCustomSpecify Then
                BarYCoords = Nothing
            Else
                Dim csType As String
                Dim direction As String
                csType = oGlass.Questions("Custom Specify Type").CurrentStringValue
                ' Hub(s) Width and Outside to Outside are only handled on the X axis below, so for
                ' Y the lower rectangle's specify type is used instead.
                If csType = "Hub(s) Width" Or csType = "Outside to Outside" Then csType = oGlass.Questions("Lower Rectangle Specify Type").CurrentStringValue
                If Not oGlass.Questions.Item("Custom Specify Direction") Is Nothing Then
                    direction = oGlass.Questions.Item("Custom Specify Direction").CurrentStringValue
                Else
                    direction = "Left to Right, Bottom to Top"
                    If csType = "Daylight Opening (Left to Right, Top to Bottom)" Then direction = "Left to Right, Top to Bottom"
                End If
                Select Case csType
                    ' Each answer is an absolute distance from the unit's StartY.
                    Case "CL Coordinates from OS Unit"
                        For i = 0 To UBound(BarYCoords)
                            BarYCoords(i) = oGlass.Questions("Horizontal Specify " & i + 1).CurrentFloatValue + window.StartY
                        Next
                    Case "CL Coordinates from OS Glass (Baseline)"
                        For i = 0 To UBound(BarYCoords)
                            BarYCoords(i) = oGlass.Questions("Horizontal Specify " & i + 1).CurrentFloatValue + oGlass.StartY
                        Next
                    Case "CL Coordinates from OS Glass (Continuous)"
                        ' Continuous: the first answer is measured from the glass edge and each
                        ' later answer from the previous bar's centerline, so StartY 0 with
                        ' answers 10 and 15 gives 10 and 25.
                        BarYCoords(0) = oGlass.StartY + oGlass.Questions("Horizontal Specify 1").CurrentFloatValue
                        For i = 1 To UBound(BarYCoords)
                            BarYCoords(i) = BarYCoords(i - 1) + oGlass.Questions("Horizontal Specify " & i + 1).CurrentFloatValue
                        Next
                    Case "CL Coordinates from OS Unit (Continuous)"
                        BarYCoords(0) = window.StartY + oGlass.Questions("Horizontal Specify 1").CurrentFloatValue
                        For i = 1 To UBound(BarYCoords)
                            BarYCoords(i) = BarYCoords(i - 1) + oGlass.Questions("Horizontal Specify " & i + 1).CurrentFloatValue
                        Next
                    Case "Daylight Opening"
                        ' Answers are clear gaps between faces, so half a bar thickness is added
                        ' on each side of a gap to step between centerlines. With ODHeight 2,
                        ' thickness 1 and gaps 10, 10: 2+10+0.5 = 12.5, then 12.5+0.5+10+0.5 =
                        ' 23.5.
                        BarYCoords(0) = ODHeight + oGlass.Questions("Horizontal Specify 1").CurrentFloatValue + BarThickness / 2
                        For i = 1 To UBound(BarYCoords)
                            BarYCoords(i) = BarYCoords(i - 1) + BarThickness / 2 + oGlass.Questions("Horizontal Specify " & i + 1).CurrentFloatValue + BarThickness / 2
                        Next
                        'DTS434 - modify offset coords for phantom bars
                        'j9 changes
                        If twoOuterBars Then
                            ' With phantom outer bars, only the last coordinate moves down by half
                            ' a bar thickness.
                            For i = 0 To UBound(BarYCoords)
                                If i = UBound(BarYCoords) Then
                                    BarYCoords(i) -= BarThickness / 2
                                End If
                            Next
                        End If
                    Case "Daylight Opening (Left to Right, Top to Bottom)"
                        ' Measures down from the top of the daylight opening (ODHeight +
                        ' DOHeight), so these values come out descending.
                        BarYCoords(0) = ODHeight + DOHeight - oGlass.Questions("Horizontal Specify 1").CurrentFloatValue - BarThickness / 2
                        'DTS434 - modify offset coords for phantom bars
                        If twoOuterBars Then
                            ' With phantom bars, the first coordinate, and the second one inside
                            ' the loop, move up by half a bar thickness.
                            BarYCoords(0) += BarThickness / 2
                        End If
                        For i = 1 To UBound(BarYCoords)
                            BarYCoords(i) = BarYCoords(i - 1) - BarThickness / 2 - oGlass.Questions("Horizontal Specify " & i + 1).CurrentFloatValue - BarThickness / 2
                            'DTS434 - modify offset coords for phantom bars
                            If twoOuterBars AndAlso i = 1 Then
                                BarYCoords(i) += BarThickness / 2
                            End If
                        Next
                End Select
                ' Only positive values are mirrored within the unit or glass height: y becomes
                ' Start + Height - (y - Start), so StartY 0 and Height 60 turn 12 into 48.
                ' Daylight Opening types contain neither OS Unit nor Glass and stay as computed.
                If InStr(direction, "Top to Bottom") > 0 Then
                    For i = 0 To UBound(BarYCoords)
                        If BarYCoords(i) > 0 Then
                            If InStr(csType, "OS Unit") > 0 Then
                                BarYCoords(i) = window.StartY + window.Height - (BarYCoords(i) - window.StartY)
                            ElseIf InStr(csType, "Glass") > 0 Then
                                BarYCoords(i) = oGlass.StartY + oGlass.Height - (BarYCoords(i) - oGlass.StartY)
                            End If
                        End If
                    Next
                End If
            End If
        End If
        If Not BarXCoords Is Nothing AndAlso UBound(BarXCoords) >= 0 Then
            Dim changed As Boolean = False
            For i = 0 To UBound(BarXCoords) + 1
                If UCase(oGlass.Questions("Vertical Changed " & i + 1).CurrentStringValue) = "TRUE" Then
                    changed = True
                End If
            Next
            ' With no vertical flag set and the testing switch off, no vertical coordinates are
            ' returned.
            If Not changed And Not JoineryI.TESTINGCustomSpecify Then
                BarXCoords = Nothing
            Else
                Dim csType As String
                ' Unlike Y, the type is used unchanged here and no direction is applied.
                csType = oGlass.Questions("Custom Specify Type").CurrentStringValue
                Select Case csType
                    Case "CL Coordinates from OS Unit"
                        For i = 0 To UBound(BarXCoords)
                            BarXCoords(i) = oGlass.Questions("Vertical Specify " & i + 1).CurrentFloatValue + window.StartX
                        Next
                    Case "CL Coordinates from OS Glass (Baseline)"
                        For i = 0 To UBound(BarXCoords)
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
                    ' Both daylight variants run left to right from ODWidth on this axis, using
                    ' the same half-thickness stepping as the Y case.
                    Case "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)"
                        BarXCoords(0) = ODWidth + oGlass.Questions("Vertical Specify 1").CurrentFloatValue + BarThickness / 2
                        For i = 1 To UBound(BarXCoords)
                            BarXCoords(i) = BarXCoords(i - 1) + BarThickness / 2 + oGlass.Questions("Vertical Specify " & i + 1).CurrentFloatValue + BarThickness / 2
                        Next
                    Case "Hub(s) Width", "Outside to Outside"
                        ' Symmetric placement needs at least two slots; with fewer, the array
                        ' keeps its zeros.
                        If UBound(BarXCoords) >= 1 Then
                            tempval = 0
                            ' j2 is the number of mirrored pairs: the j - 1 slots hold j2 pairs,
                            ' plus one center bar when j is even. So j = 4 gives 3 slots and j2 =
                            ' 1, and j = 5 gives 4 slots and j2 = 2.
                            If j Mod 2 = 0 Then
                                j2 = (j / 2) - 1
                            Else
                                j2 = (j - 1) / 2
                            End If
                            ' An outside-to-outside span is one bar thickness wider than the
                            ' centerline span, so the thickness is subtracted before halving.
                            If (csType = "Outside to Outside") Then tempval = BarThickness
                            Select Case WT
                                Case Is = WindowTypes.Arch, WindowTypes.RightCircleArch, WindowTypes.LeftCircleArch
                                    For i = 1 To j2
                                        ' Each answer is the span of one pair, split evenly about
                                        ' the unit's center. StartX 0, Width 40, answer 20 and
                                        ' thickness 1 under Outside to Outside give 20 - 9.5 =
                                        ' 10.5 and 29.5; left values fill from the front and right
                                        ' values from the back.
                                        BarXCoords(i - 1) = window.StartX + window.Width / 2 - (oGlass.Questions("Vertical Specify " & i).CurrentFloatValue - tempval) / 2
                                        BarXCoords(UBound(BarXCoords) - (i - 1)) = window.StartX + window.Width / 2 + (oGlass.Questions("Vertical Specify " & i).CurrentFloatValue - tempval) / 2
                                    Next
                                    ' With an odd number of slots, the middle one is still 0 after
                                    ' pairing, so the first slot from index 1 that is at or below
                                    ' 0 gets the center.
                                    If j Mod 2 = 0 Then
                                        For i = 1 To UBound(BarXCoords)
                                            If BarXCoords(i) <= 0 Then
                                                BarXCoords(i) = window.StartX + window.Width / 2
                                                Exit For
                                            End If
                                        Next
                                    End If
                                Case Is = WindowTypes.Radius
                                    ' The pair count here follows the whole window's type, not the
                                    ' glass shape. The listed types use the same count as j2, and
                                    ' any type not listed leaves remainder at 0, so no pairs are
                                    ' placed.
                                    Select Case window.WindowType
                                        Case WindowTypes.Arch, WindowTypes.Radius, WindowTypes.Trapezoid4, WindowTypes.Trapezoid6, WindowTypes.RightCircleArch, WindowTypes.CircleTop8, WindowTypes.Romanesque, WindowTypes.Pointed
                                            If (j - 1) Mod 2 = 1 Then remainder = (j - 2) / 2 Else remainder = (j - 1) / 2
                                        Case WindowTypes.Hexagon
                                            remainder = j - 1
                                    End Select
                                    For i = 1 To remainder
                                        BarXCoords(i - 1) = window.StartX + window.Width / 2 - (oGlass.Questions("Vertical Specify " & i).CurrentFloatValue - tempval) / 2
                                        BarXCoords(UBound(BarXCoords) - (i - 1)) = window.StartX + window.Width / 2 + (oGlass.Questions("Vertical Specify " & i).CurrentFloatValue - tempval) / 2
                                    Next
                                    ' Unlike the arch case, every slot at or below 0 is set, and
                                    ' the value is the unit's center.
                                    For i = 1 To UBound(BarXCoords)
                                        If BarXCoords(i) <= 0 Then
                                            BarXCoords(i) = window.StartX + window.Width / 2
                                        End If
                                    Next
                            End Select
                        End If
                End Select
            End If
        End If
        If Not BarXCoords Is Nothing Then
            ' Sorting makes both axes ascending, which reorders the descending top-to-bottom and
            ' mirrored values and moves any zero slots to the front.
            Array.Sort(BarXCoords)
        End If
        If Not BarYCoords Is Nothing Then
            Array.Sort(BarYCoords)
        End If
    End Sub

End Class
