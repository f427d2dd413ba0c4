' Reconciles the user-entered vertical and horizontal bar positions of a "Specify" grille with the
' glass's measured size. The positions are stored as "Vertical Specify n" and "Horizontal Specify
' n" questions on a Glass object, with matching "Changed" flag questions. First it reads the
' geometry, and reverses the horizontal flags when the measuring direction flips. Next it reloads
' or clears the per-bar flags and marks the edited bar as locked. For each axis it then either
' shares the remaining space equally among unlocked bars or, when nothing is locked, regenerates
' evenly spaced baseline positions. Finally it writes the flags back.
Imports System.Math
Imports WeltaRia.GrillePattern.clsGrillePattern.PatternConstants
Imports WeltaRia.Interface.DisplayDirection
Imports WeltaRia.Interface
Imports ZALDETIA.Contracts
Imports WeltaRia.Interface.WebJoineryDraw
Imports WeltaRia.CommonLibrary


Partial Public Class GP13
    Inherits clsGrillePattern

#Region "Construction Tasks"


#End Region

#Region "Questions"

#Region "Glass Grille Requirements Questions"


#End Region

#Region "Glass Grille Design Options Questions"

#Region "Specify Options"


    ''' <summary>
    ''' Works only through side effects on oGlass.Questions. oChangedQ is the question just edited.
    ''' oPrevChangedQ's answer is compared with oChangedQ's to detect a swap of measuring direction.
    ''' The method may call itself once all bars on an axis are locked, passing the same questions
    ''' on.
    ''' </summary>
    Private Sub ValidateSpecifyOptions(ByVal oGlass As Glass, Optional ByVal oChangedQ As Question = Nothing, Optional ByVal oPrevChangedQ As Question = Nothing)


        Dim oLowQ As Question
        Dim fBarThickness As Single
        Dim fWinHeight As Single
        Dim fWinWidth As Single
        Dim fGOSHeight As Single
        Dim fHubWidth As Single
        Dim iWinType As WindowTypes
        Dim iGlassType As FacingTypes
        Dim bVertChanged() As Boolean
        ' Unlike the Boolean vertical flags, horizontal flags are strings. They can hold "True",
        ' "False" or "Soft True", and "Soft True" entries can be released when every row would
        ' otherwise be locked.
        Dim bHorizChanged() As String
        Dim i As Integer
        Dim iNumWide As Integer
        Dim iNumHigh As Integer


        Dim n As Integer
        Dim x() As Single
        Dim y() As Single
        Dim bClearValuesVert As Boolean

        ' Reused per axis: first the sum of locked sizes, then the space left over for the
        ' unlocked bars.
        Dim fHdeltaX As Single
        ' Reused for the equal share given to each unlocked bar, or the pitch in the baseline
        ' layouts.
        Dim fHminX As Single
        Dim bNeedResetX As Boolean

        ' Reused per axis as the expected entry count.
        Dim iNumWideCheck As Integer
        ' Reused per axis as the count of locked entries, and afterwards as the count of unlocked
        ' entries.
        Dim iNumHighCheck As Integer

        Dim bClearValuesHoriz As Boolean
        Dim bPhantom As Boolean

        Dim sSpecifyType As String
        Dim sSpecDirection As String

        Dim bIsSpecDirChanged As Boolean
        Dim sArray() As String

        Dim bResetSpecValues As Boolean


        ' iWinType from this call selects the special spacing for window type 14 in the hub-width
        ' layouts.
        Call GetGlassShape(oGlass, iWinType, iGlassType)
        'get bar thickness

        If JoineryI.DivisionType = GP13.DivisionType.Equal_CenterLines Then
            fBarThickness = 0
        ElseIf JoineryI.DivisionType = GP13.DivisionType.Equal_Daylights Then
            fBarThickness = Grilleapp.BarThickness
        End If

        ' The hub and top offsets and the opening width and height used in every conversion below
        ' are obtained through these two calls.
        Call GetDOWidth(oGlass, window, fHubWidth, fWinWidth, JoineryI)
        Call GetDOHeight(oGlass, window, fGOSHeight, fWinHeight, JoineryI)

        If bVertChanged Is Nothing Or bHorizChanged Is Nothing Then
            ReDim bVertChanged(0)
            ReDim bHorizChanged(0)
        End If

        ' The bar counts from this call size the flag arrays and the horizontal reversal below.
        Call GetCSNumDLO(oGlass, iNumWide, iNumHigh, JoineryI)

        'See if Pattern is GP13-with-Phantom
        oLowQ = oGlass.Questions("Lower Rectangle Pattern")
        ' Phantom applies only when the lower pattern question exists, is visible and mentions
        ' "Phantom". It changes the horizontal budget (one fewer bar subtracted) and lowers the
        ' last two entries by half a bar.
        If Not IsNothing(oLowQ) Then
            If oLowQ.Visible AndAlso InStr(oLowQ.CurrentStringValue, "Phantom") > 0 Then
                bPhantom = True
            End If
        End If


        'Check to see if Specify Type or Direction changed
        If Not oChangedQ Is Nothing And Not oPrevChangedQ Is Nothing Then


            ' A direction swap is recognised in three ways: switching between the two Daylight
            ' Opening specify types, or the Specify Direction answer flipping between "Top to
            ' Bottom" and "Bottom to Top". Both questions must be supplied.
            If (oChangedQ.BackendName = "Custom Specify Type" Or oChangedQ.BackendName = "Custom Specify Direction") Then
                bIsSpecDirChanged = False
                If oChangedQ.CurrentStringValue = "Daylight Opening (Left to Right, Top to Bottom)" And oPrevChangedQ.CurrentStringValue = "Daylight Opening" Then
                    bIsSpecDirChanged = True
                ElseIf oChangedQ.CurrentStringValue = "Daylight Opening" And oPrevChangedQ.CurrentStringValue = "Daylight Opening (Left to Right, Top to Bottom)" Then
                    bIsSpecDirChanged = True
                ElseIf (oChangedQ.BackendName = "Custom Specify Direction" AndAlso _
                        ((InStr(oChangedQ.CurrentStringValue, "Top to Bottom") > 0 And InStr(oPrevChangedQ.CurrentStringValue, "Bottom to Top") > 0) Or _
                         (InStr(oPrevChangedQ.CurrentStringValue, "Top to Bottom") > 0 And InStr(oChangedQ.CurrentStringValue, "Bottom to Top") > 0))) Then
                    bIsSpecDirChanged = True
                End If
                If bIsSpecDirChanged Then
                    ' The two non-continuous centre-line types reverse iNumHigh-1 entries, and the
                    ' others reverse iNumHigh. Index 0 is never used because the loops start at 1.
                    If oGlass.Questions("Custom Specify Type").CurrentStringValue = "CL Coordinates from OS Glass (Baseline)" _
                    Or oGlass.Questions("Custom Specify Type").CurrentStringValue = "CL Coordinates from OS Unit" Then
                        ReDim sArray(iNumHigh - 1)
                    Else
                        ReDim sArray(iNumHigh)
                    End If

                    ' The flags are copied out first, so the reversal below reads the old order
                    ' rather than values it has already overwritten.
                    For i = 1 To UBound(sArray)
                        If Not oGlass.Questions("Horizontal Changed " & i) Is Nothing Then
                            sArray(i) = oGlass.Questions("Horizontal Changed " & i).CurrentStringValue
                        End If

                    Next

                    ' Entry i receives the copy at UBound-(i-1). With three entries, 1 and 3 swap
                    ' and 2 stays put. SetSpecifyValues is then called with the reordered flags.
                    For i = 1 To UBound(sArray)
                        If Not oGlass.Questions("Horizontal Changed " & i) Is Nothing Then
                            oGlass.Questions("Horizontal Changed " & i).CurrentStringValue = sArray(UBound(sArray) - (i - 1))
                        End If
                    Next
                    Call SetSpecifyValues(oGlass)
                End If

            End If

        End If

        ' Locks are dropped when the division type is not a Specify type, or when Number Wide was
        ' just edited, because old per-bar locks no longer line up with a new bar count.
        bResetSpecValues = False
        'when spacing type is equal or width to width, all flags are set to false
        If InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Specify") <= 0 Then
            bResetSpecValues = True
        ElseIf Not oChangedQ Is Nothing Then
            If oChangedQ.BackendName = "Number Wide" Then
                bResetSpecValues = True
            End If
        End If

        ' One slot per bar, indexed from 1.
        ReDim bVertChanged(iNumWide)

        If bResetSpecValues Then
            i = 1
            ' Walks the questions until the first missing index, so flags beyond the current bar
            ' count are cleared too.
            While Not oGlass.Questions("Vertical Changed " & i) Is Nothing

                oGlass.Questions("Vertical Changed " & i).CurrentStringValue = "False"
                i += 1
            End While
        End If

        ' A bar with no flag question stays False.
        For i = 1 To UBound(bVertChanged)
            If Not oGlass.Questions("Vertical Changed " & i) Is Nothing Then
                If oGlass.Questions("Vertical Changed " & i).CurrentStringValue = "True" Then
                    bVertChanged(i) = True
                Else
                    bVertChanged(i) = False
                End If
            End If
        Next

        ' Same decision for the horizontal axis, triggered by a Number High edit.
        bResetSpecValues = False
        'when spacing type is equal or width to width, all flags are set to false
        If InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Specify") <= 0 Then
            bResetSpecValues = True
        ElseIf Not oChangedQ Is Nothing Then
            If oChangedQ.BackendName = "Number High" Then
                bResetSpecValues = True
            End If
        End If

        ReDim bHorizChanged(iNumHigh)

        If bResetSpecValues Then
            i = 1
            While Not oGlass.Questions("Horizontal Changed " & i) Is Nothing

                oGlass.Questions("Horizontal Changed " & i).CurrentStringValue = "False"
                i += 1
            End While
            ' Called only when the horizontal flags have just been cleared, and before they are
            ' reloaded below.
            SetSpringlineHorizontalChanged(oGlass)
        End If

        ' The stored text is copied as-is, so "Soft True" survives into the checks that follow.
        For i = 1 To UBound(bHorizChanged)
            If Not oGlass.Questions("Horizontal Changed " & i) Is Nothing Then
                bHorizChanged(i) = oGlass.Questions("Horizontal Changed " & i).CurrentStringValue
            End If
        Next

        ' The edited bar is found by exact name match on "Vertical Specify n" or "Horizontal
        ' Specify n". Other questions whose names merely contain "Vertical" or "Horizontal" pass
        ' the InStr test but match nothing. An edited row is always locked with a hard "True".
        If Not oChangedQ Is Nothing Then
            If InStr(oChangedQ.BackendName, "Vertical") > 0 Then
                i = 1
                While Not oGlass.Questions("Vertical Specify " & i) Is Nothing
                    If "Vertical Specify " & i = oChangedQ.BackendName Then
                        bVertChanged(i) = True

                        Exit While
                    End If
                    i = i + 1
                End While
            End If
            If InStr(oChangedQ.BackendName, "Horizontal") > 0 Then
                i = 1
                While Not oGlass.Questions("Horizontal Specify " & i) Is Nothing
                    If "Horizontal Specify " & i = oChangedQ.BackendName Then
                        bHorizChanged(i) = "True"

                        Exit While
                    End If
                    i = i + 1
                End While
            End If
        End If

        'get spacing type of vertical and horizontal glass
        sSpecifyType = oGlass.Questions("Custom Specify Type").CurrentStringValue
        'get specify direction of vertical and horizontal glass
        If Not oGlass.Questions("Custom Specify Direction") Is Nothing Then
            sSpecDirection = oGlass.Questions("Custom Specify Direction").CurrentStringValue
        Else
            ' Without a direction question the default is bottom-to-top, except for the
            ' top-to-bottom daylight type.
            sSpecDirection = "Left to Right, Bottom to Top"
            If sSpecifyType = "Daylight Opening (Left to Right, Top to Bottom)" Then
                sSpecDirection = "Left to Right, Top to Bottom"
            End If
        End If

        ' For these types the entries should add up to the opening width. Interior entries are
        ' used unchanged. Only the first and last are shifted by the glass or window start and
        ' fHubWidth, so every x value is measured within the opening.
        Select Case sSpecifyType
            Case "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)", "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)"
                iNumWideCheck = iNumWide
                ReDim x(iNumWideCheck)
                For i = 1 To UBound(x)
                    If i = 1 Then
                        If InStr(sSpecifyType, "Daylight") > 0 Then
                            x(i) = oGlass.Questions("Vertical Specify " & i).CurrentFloatValue
                        ElseIf InStr(sSpecifyType, "Glass") > 0 Then
                            x(i) = oGlass.Questions("Vertical Specify " & i).CurrentFloatValue + oGlass.StartX - fHubWidth
                        Else
                            x(i) = oGlass.Questions("Vertical Specify " & i).CurrentFloatValue + window.StartX - fHubWidth
                        End If
                    ElseIf i = UBound(x) Then
                        If InStr(sSpecifyType, "Daylight") > 0 Then
                            x(i) = oGlass.Questions("Vertical Specify " & i).CurrentFloatValue
                        ElseIf InStr(sSpecifyType, "Glass") > 0 Then
                            x(i) = oGlass.Questions("Vertical Specify " & i).CurrentFloatValue + (fHubWidth + fWinWidth) - oGlass.StartX - oGlass.Width
                        Else
                            x(i) = oGlass.Questions("Vertical Specify " & i).CurrentFloatValue + (fHubWidth + fWinWidth) - window.StartX - window.Width
                        End If
                    Else
                        x(i) = oGlass.Questions("Vertical Specify " & i).CurrentFloatValue
                    End If
                Next
                ' Only locked bars are summed here. Under centre-line division, daylight entries
                ' gain a bar thickness (half at the ends) to become centre-line spans. Under
                ' daylight division, centre-line entries lose it. Example: thickness 1, a locked
                ' interior daylight entry of 24 contributes 25.
                fHdeltaX = 0
                iNumHighCheck = 0
                For i = 1 To UBound(bVertChanged)
                    If bVertChanged(i) Then
                        If JoineryI.DivisionType = GP13.DivisionType.Equal_CenterLines And InStr(sSpecifyType, "Daylight") > 0 Then

                            If i = 1 Or i = UBound(bVertChanged) Then
                                fHdeltaX = fHdeltaX + Grilleapp.BarThickness / 2
                            Else
                                fHdeltaX = fHdeltaX + Grilleapp.BarThickness
                            End If
                        ElseIf JoineryI.DivisionType = GP13.DivisionType.Equal_Daylights And InStr(sSpecifyType, "CL Coord") > 0 Then
                            If i = 1 Or i = UBound(bVertChanged) Then
                                x(i) -= Grilleapp.BarThickness / 2
                            Else
                                x(i) -= Grilleapp.BarThickness
                            End If
                        End If
                        fHdeltaX = fHdeltaX + x(i)

                        iNumHighCheck += 1
                    End If
                Next
                ' When more than one bar is locked and every bar is locked, all flags are cleared
                ' and validation restarts. The restarted call re-marks only the bar named by
                ' oChangedQ, so just that edit stays locked. It also handles the horizontal axis,
                ' which is why this call exits at once.
                If iNumHighCheck > 1 And iNumHighCheck = iNumWideCheck Then
                    ReDim bVertChanged(iNumWideCheck)

                    For i = 0 To UBound(bVertChanged) - 1
                        oGlass.Questions("Vertical Changed " & i + 1).CurrentStringValue = "False"
                    Next
                    Call ValidateSpecifyOptions(oGlass, oChangedQ, oPrevChangedQ)
                    Exit Sub
                ElseIf iNumHighCheck > 0 Or JoineryI.TESTINGCustomSpecify Then
                    fHdeltaX = fWinWidth - fBarThickness * (iNumWideCheck - 1) - fHdeltaX
                    iNumHighCheck = iNumWideCheck - iNumHighCheck

                    If iNumHighCheck > 0 Then
                        fHminX = fHdeltaX / iNumHighCheck
                        For i = 1 To UBound(bVertChanged)
                            ' Unlocked bars take the share. Then every entry, locked ones
                            ' included, is turned back into its entry form by reversing the
                            ' earlier adjustments.
                            If Not bVertChanged(i) And UBound(x) >= i Then
                                x(i) = fHminX
                            End If
                            ' Example for centre-line division: width 100, thickness 1, bar 2
                            ' locked at 24 contributes 25 and leaves 75 to share, 25 each. Bars 1
                            ' and 4 become 24.5 and bar 3 becomes 24. Daylights 24.5+24+24+24.5
                            ' plus 3 bars make 100.
                            If InStr(sSpecifyType, "Daylight") > 0 Then

                                If JoineryI.DivisionType = GP13.DivisionType.Equal_CenterLines And bVertChanged(i) = False Then

                                    If i = 1 Or i = UBound(bVertChanged) Then
                                        x(i) -= Grilleapp.BarThickness / 2

                                    Else
                                        x(i) -= Grilleapp.BarThickness

                                    End If

                                End If
                            ElseIf InStr(sSpecifyType, "Glass") > 0 Then
                                ' These undo the glass-relative end shifts made when reading.
                                ' Daylight division also restores the thickness subtracted from
                                ' locked entries, with half a bar at each end.
                                If i = 1 Then
                                    x(i) = x(i) - oGlass.StartX + fHubWidth
                                    If JoineryI.DivisionType = GP13.DivisionType.Equal_Daylights Then
                                        x(i) += Grilleapp.BarThickness / 2
                                    End If
                                ElseIf i = UBound(bVertChanged) Then
                                    x(i) = x(i) - (fHubWidth + fWinWidth) + oGlass.StartX + oGlass.Width
                                    If JoineryI.DivisionType = GP13.DivisionType.Equal_Daylights Then
                                        x(i) += Grilleapp.BarThickness / 2
                                    End If
                                Else
                                    If JoineryI.DivisionType = GP13.DivisionType.Equal_Daylights Then
                                        x(i) += Grilleapp.BarThickness
                                    End If
                                End If
                            Else
                                ' Same inverse for window-relative coordinates, using
                                ' window.StartX and window.Width.
                                If i = 1 Then
                                    x(i) = x(i) - window.StartX + fHubWidth
                                    If JoineryI.DivisionType = GP13.DivisionType.Equal_Daylights Then
                                        x(i) += Grilleapp.BarThickness / 2
                                    End If
                                ElseIf i = UBound(bVertChanged) Then
                                    x(i) = x(i) - (fHubWidth + fWinWidth) + window.StartX + window.Width
                                    If JoineryI.DivisionType = GP13.DivisionType.Equal_Daylights Then
                                        x(i) += Grilleapp.BarThickness / 2
                                    End If
                                Else
                                    If JoineryI.DivisionType = GP13.DivisionType.Equal_Daylights Then
                                        x(i) += Grilleapp.BarThickness
                                    End If
                                End If

                            End If
                        Next
                        ' Every entry is written back, including locked ones, whose value may have
                        ' been through a subtract-then-add round trip.
                        For i = 1 To UBound(x)
                            oGlass.Questions("Vertical Specify " & i).CurrentFloatValue = x(i)
                        Next
                    End If

                End If

            ' Baseline coordinates are regenerated only when no vertical bar is locked. A single
            ' lock leaves all entries as typed. The count comes from the Number Wide question, not
            ' from iNumWide.
            Case "CL Coordinates from OS Glass (Baseline)"
                bClearValuesVert = True
                For i = 1 To UBound(bVertChanged)
                    If bVertChanged(i) Then
                        bClearValuesVert = False
                        Exit For
                    End If
                Next
                ' Pitch with Daylight_Opening reference is (W-t(N-1))/N, otherwise (W-tN)/(N+1).
                ' Example: W 100, t 1, N 3 gives 97/3 ≈ 32.33 or 97/4 = 24.25.
                If bClearValuesVert Then
                    If JoineryI.WideHighReference = WideHighReference.Daylight_Opening Then
                        fHminX = (fWinWidth - fBarThickness * (oGlass.Questions("Number Wide").CurrentFloatValue - 1)) / oGlass.Questions("Number Wide").CurrentFloatValue
                    Else
                        fHminX = (fWinWidth - fBarThickness * oGlass.Questions("Number Wide").CurrentFloatValue) / (oGlass.Questions("Number Wide").CurrentFloatValue + 1)

                    End If
                    ' Positions accumulate from the glass start. The last one also absorbs the gap
                    ' between the glass end and the opening end.
                    oGlass.Questions("Vertical Specify 1").CurrentFloatValue = fHminX - oGlass.StartX + fHubWidth


                    For i = 2 To UBound(bVertChanged)

                        If i = UBound(bVertChanged) Then
                            oGlass.Questions("Vertical Specify " & i).CurrentFloatValue = oGlass.Questions("Vertical Specify " & i - 1).CurrentFloatValue + fHminX - (fHubWidth + fWinWidth) + oGlass.StartX + oGlass.Width
                        Else
                            oGlass.Questions("Vertical Specify " & i).CurrentFloatValue = oGlass.Questions("Vertical Specify " & i - 1).CurrentFloatValue + fHminX
                        End If
                    Next


                End If

            ' Same regeneration rule, measured from the window start.
            Case "CL Coordinates from OS Unit"
                bClearValuesVert = True
                For i = 1 To UBound(bVertChanged)
                    If bVertChanged(i) Then
                        bClearValuesVert = False
                        Exit For
                    End If
                Next
                If bClearValuesVert Then
                    If JoineryI.WideHighReference = WideHighReference.Daylight_Opening Then
                        fHminX = (fWinWidth - fBarThickness * (oGlass.Questions("Number Wide").CurrentFloatValue - 1)) / oGlass.Questions("Number Wide").CurrentFloatValue
                    Else
                        fHminX = (fWinWidth - fBarThickness * oGlass.Questions("Number Wide").CurrentFloatValue) / (oGlass.Questions("Number Wide").CurrentFloatValue + 1)

                    End If
                    ' The first centre line sits one pitch plus half a bar past the opening edge,
                    ' and each following one is a pitch plus a full bar further on.
                    oGlass.Questions("Vertical Specify 1").CurrentFloatValue = fHubWidth - window.StartX + fHminX + fBarThickness / 2


                    For i = 2 To UBound(bVertChanged)


                        oGlass.Questions("Vertical Specify " & i).CurrentFloatValue = oGlass.Questions("Vertical Specify " & i - 1).CurrentFloatValue + fHminX + fBarThickness

                    Next


                End If

            ' Positions are rebuilt only when no vertical bar is locked. The pitch is
            ' (W-t(N-1))/N, and consecutive entries are two pitches plus one bar apart.
            Case "Hub(s) Width", "Outside to Outside"
                bNeedResetX = True
                For i = 1 To UBound(bVertChanged)
                    If bVertChanged(i) Then
                        bNeedResetX = False
                        Exit For
                    End If
                Next
                If bNeedResetX Then
                    fHminX = (fWinWidth - fBarThickness * (iNumWide - 1)) / iNumWide
                    Select Case iWinType
                        ' For window type 14, the start depends on the parity of the bar count.
                        ' Example: W 100, t 1, N 4 gives pitch 24.25, so an even count starts at
                        ' 49.5 and the next entry is 99. An odd count starts at one pitch plus a
                        ' bar.
                        Case 14
                            Select Case iNumWide Mod 2
                                Case 0
                                    oGlass.Questions("Vertical Specify 1").CurrentFloatValue = fHminX * 2 + fBarThickness
                                    For i = 2 To UBound(bVertChanged)
                                        oGlass.Questions("Vertical Specify " & i).CurrentFloatValue = oGlass.Questions("Vertical Specify " & i - 1).CurrentFloatValue + 2 * fHminX + fBarThickness
                                    Next
                                Case 1
                                    oGlass.Questions("Vertical Specify 1").CurrentFloatValue = fHminX + fBarThickness
                                    For i = 2 To UBound(bVertChanged)
                                        oGlass.Questions("Vertical Specify " & i).CurrentFloatValue = oGlass.Questions("Vertical Specify " & i - 1).CurrentFloatValue + 2 * fHminX + fBarThickness
                                    Next

                            End Select
                        Case Else
                            ' An open hub starts one pitch plus a bar in. Otherwise the start is
                            ' two pitches plus two bars, written as half-bar pieces.
                            If oGlass.Questions("Hub Type").CurrentStringValue = "Open Hub" Then
                                oGlass.Questions("Vertical Specify 1").CurrentFloatValue = fHminX + fBarThickness

                            Else
                                oGlass.Questions("Vertical Specify 1").CurrentFloatValue = fBarThickness / 2 + fHminX + fBarThickness + fHminX + fBarThickness / 2

                            End If
                            For i = 2 To UBound(bVertChanged)
                                oGlass.Questions("Vertical Specify " & i).CurrentFloatValue = oGlass.Questions("Vertical Specify " & i - 1).CurrentFloatValue + 2 * fHminX + fBarThickness

                            Next
                    End Select

                End If


        End Select

        ' Only the horizontal pass switches to the lower rectangle's specify type. The vertical
        ' pass above has already used the hub-width or outside type.
        If Not IsNothing(oGlass.Questions("Lower Rectangle Specify Type")) Then
            If oGlass.Questions("Lower Rectangle Specify Type").Visible And (sSpecifyType = "Hub(s) Width" Or sSpecifyType = "Outside to Outside") Then
                sSpecifyType = oGlass.Questions("Lower Rectangle Specify Type").CurrentAnswer.StringValue
            End If
        End If

        ' Mirrors the vertical pass, with string flags, a direction-dependent index order, soft
        ' locks and the phantom adjustments.
        Select Case sSpecifyType
            Case "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)", "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)"
                iNumWideCheck = iNumHigh
                ReDim y(iNumWideCheck)
                For i = 1 To UBound(y)
                    ' n maps loop position to entry index. Bottom-to-top keeps the order.
                    ' Otherwise it is reversed, so with 3 rows, i=1 handles entry 3, and that
                    ' entry gets the start-edge conversion.
                    If InStr(sSpecDirection, "Bottom to Top") > 0 Then
                        n = i
                    Else
                        n = UBound(y) + 1 - i
                    End If


                    If i = 1 Then
                        If InStr(sSpecifyType, "Daylight") > 0 Then
                            y(n) = oGlass.Questions("Horizontal Specify " & n).CurrentFloatValue
                        ElseIf InStr(sSpecifyType, "Glass") > 0 Then
                            y(n) = oGlass.Questions("Horizontal Specify " & n).CurrentFloatValue + oGlass.StartY - fGOSHeight
                        Else
                            y(n) = oGlass.Questions("Horizontal Specify " & n).CurrentFloatValue + window.StartY - fGOSHeight
                        End If
                    ElseIf i = UBound(y) Then

                        If InStr(sSpecifyType, "Daylight") > 0 Then
                            y(n) = oGlass.Questions("Horizontal Specify " & n).CurrentFloatValue
                        ElseIf InStr(sSpecifyType, "Glass") > 0 Then

                            y(n) = oGlass.Questions("Horizontal Specify " & n).CurrentFloatValue + (fGOSHeight + fWinHeight) - oGlass.StartY - oGlass.Height
                        Else
                            y(n) = oGlass.Questions("Horizontal Specify " & n).CurrentFloatValue + (fGOSHeight + fWinHeight) - window.StartY - window.Height
                        End If
                    Else

                        y(n) = oGlass.Questions("Horizontal Specify " & n).CurrentFloatValue

                    End If

                Next
                fHdeltaX = 0
                iNumHighCheck = 0


                For i = 1 To UBound(bHorizChanged)
                    ' InStr counts both "True" and "Soft True" as locked. Under daylight division
                    ' with a phantom, the last centre-line entry keeps its full value.
                    If InStr(bHorizChanged(i), "True") > 0 Then
                        If JoineryI.DivisionType = GP13.DivisionType.Equal_CenterLines And InStr(sSpecifyType, "Daylight") > 0 Then
                            If i = 1 Or i = UBound(bHorizChanged) Then
                                fHdeltaX = fHdeltaX + Grilleapp.BarThickness / 2
                            Else
                                fHdeltaX = fHdeltaX + Grilleapp.BarThickness
                            End If
                        ElseIf JoineryI.DivisionType = GP13.DivisionType.Equal_Daylights And InStr(sSpecifyType, "CL Coord") > 0 Then
                            If i = 1 Then
                                y(i) -= Grilleapp.BarThickness / 2
                            ElseIf i = UBound(bHorizChanged) Then
                                If Not bPhantom Then
                                    y(i) -= Grilleapp.BarThickness / 2
                                End If
                            Else
                                y(i) -= Grilleapp.BarThickness
                            End If
                        End If

                        fHdeltaX = fHdeltaX + y(i)
                        iNumHighCheck += 1
                    End If

                Next
                ' When every row counts as locked, soft locks are released from the highest index
                ' down, and their contributions are taken back out of the sum. A single soft lock
                ' is enough to avoid the restart below.
                If iNumHighCheck > 1 And iNumHighCheck = iNumWideCheck Then
                    For i = UBound(bHorizChanged) To 1 Step -1
                        If bHorizChanged(i) = "Soft True" Then
                            bHorizChanged(i) = "False"

                            If JoineryI.DivisionType = GP13.DivisionType.Equal_CenterLines And InStr(sSpecifyType, "Daylight") > 0 Then
                                If i = 1 Or i = UBound(bHorizChanged) Then
                                    fHdeltaX = fHdeltaX - Grilleapp.BarThickness / 2
                                Else
                                    fHdeltaX = fHdeltaX - Grilleapp.BarThickness
                                End If
                            End If


                            fHdeltaX = fHdeltaX - y(i)
                            iNumHighCheck = iNumHighCheck - 1
                        End If
                    Next


                End If
                ' Still fully hard-locked: flags are cleared and validation restarts as on the
                ' vertical axis. The springline call is skipped when the edit was to the last
                ' Horizontal Specify entry.
                If iNumHighCheck > 1 And iNumHighCheck = iNumWideCheck Then
                    ReDim bHorizChanged(iNumWideCheck)

                    For i = 0 To UBound(bHorizChanged) - 1
                        oGlass.Questions("Horizontal Changed " & i + 1).CurrentStringValue = "False"
                    Next
                    If oChangedQ.BackendName <> "Horizontal Specify " & UBound(bHorizChanged) Then
                        Call SetSpringlineHorizontalChanged(oGlass)
                    End If
                    Call ValidateSpecifyOptions(oGlass, oChangedQ, oPrevChangedQ)
                    Exit Sub
                ElseIf iNumHighCheck > 0 Or JoineryI.TESTINGCustomSpecify Then
                    ' With a phantom, one fewer bar thickness is removed. Example: height 60,
                    ' thickness 1, 4 rows gives 60-2 rather than 60-3 before the locked sum is
                    ' taken off.
                    If bPhantom Then
                        fHdeltaX = fWinHeight - fBarThickness * (iNumWideCheck - 2) - fHdeltaX
                    Else
                        fHdeltaX = fWinHeight - fBarThickness * (iNumWideCheck - 1) - fHdeltaX
                    End If

                    iNumHighCheck = iNumWideCheck - iNumHighCheck

                    If iNumHighCheck > 0 Then
                        fHminX = fHdeltaX / iNumHighCheck
                        For i = 1 To UBound(bHorizChanged)


                            If InStr(sSpecDirection, "Bottom to Top") > 0 Then
                                n = i
                            Else
                                n = UBound(bHorizChanged) + 1 - i
                            End If

                            ' Only entries flagged exactly "False" take the share. The following
                            ' branches reverse the read-time conversions by loop position i, so
                            ' the end rules follow the chosen direction.
                            If bHorizChanged(n) = "False" And UBound(y) >= n Then
                                y(n) = fHminX
                            End If
                            If InStr(sSpecifyType, "Daylight") > 0 Then

                                If JoineryI.DivisionType = GP13.DivisionType.Equal_CenterLines And bHorizChanged(n) = "False" Then
                                    If i = 1 Or i = UBound(bHorizChanged) Then
                                        y(n) -= Grilleapp.BarThickness / 2
                                    Else
                                        y(n) -= Grilleapp.BarThickness

                                    End If

                                End If
                            ElseIf InStr(sSpecifyType, "Glass") > 0 Then
                                If i = 1 Then
                                    y(n) = y(n) - oGlass.StartY + fGOSHeight
                                    If JoineryI.DivisionType = GP13.DivisionType.Equal_Daylights Then
                                        y(n) += Grilleapp.BarThickness / 2
                                    End If

                                ElseIf i = UBound(bHorizChanged) Then
                                    y(n) = y(n) - (fGOSHeight + fWinHeight) + oGlass.StartY + oGlass.Height
                                    If JoineryI.DivisionType = GP13.DivisionType.Equal_Daylights Then
                                        y(n) += Grilleapp.BarThickness / 2
                                    End If

                                Else
                                    If JoineryI.DivisionType = GP13.DivisionType.Equal_Daylights Then
                                        y(n) += Grilleapp.BarThickness
                                    End If
                                End If

                            Else
                                ' For window-relative coordinates, daylight division folds the
                                ' half-bar restoration into the end shifts. Centre-line division
                                ' applies only the end shifts and leaves interior entries
                                ' unchanged.
                                If JoineryI.DivisionType = GP13.DivisionType.Equal_Daylights Then
                                    If i = 1 Then
                                        y(n) = y(n) - window.StartY + fGOSHeight + Grilleapp.BarThickness / 2
                                    ElseIf i = UBound(bHorizChanged) Then
                                        y(n) = y(n) - (fGOSHeight + fWinHeight) + window.StartY + window.Height + Grilleapp.BarThickness / 2
                                    Else
                                        y(n) += Grilleapp.BarThickness
                                    End If
                                Else

                                    If i = 1 Then
                                        y(n) = y(n) - window.StartY + fGOSHeight
                                    ElseIf i = UBound(bHorizChanged) Then
                                        y(n) = y(n) - (fGOSHeight + fWinHeight) + window.StartY + window.Height
                                    End If

                                End If
                            End If
                            ' With a phantom and a non-daylight type, the entries handled at the
                            ' last two loop positions are lowered by half a bar.
                            If bPhantom And InStr(sSpecifyType, "Daylight") = 0 AndAlso (i = UBound(bHorizChanged) Or i = (UBound(bHorizChanged) - 1)) Then
                                y(n) -= fBarThickness / 2
                            End If
                        Next
                        ' All rows are written back, locked ones included.
                        For i = 1 To UBound(y)
                            oGlass.Questions("Horizontal Specify " & i).CurrentFloatValue = y(i)
                        Next
                    End If

                End If
            ' Regenerated only when no row is flagged. "Soft True" also counts as a lock here. The
            ' pitch and accumulation follow the vertical baseline case, using heights and the
            ' Number High question.
            Case "CL Coordinates from OS Glass (Baseline)"
                bClearValuesHoriz = True
                For i = 1 To UBound(bHorizChanged)
                    If InStr(bHorizChanged(i), "True") > 0 Then
                        bClearValuesHoriz = False
                        Exit For
                    End If
                Next

                If bClearValuesHoriz Then
                    If JoineryI.WideHighReference = WideHighReference.Daylight_Opening Then
                        fHminX = (fWinHeight - fBarThickness * (oGlass.Questions("Number High").CurrentFloatValue - 1)) / oGlass.Questions("Number High").CurrentFloatValue
                    Else
                        fHminX = (fWinHeight - fBarThickness * oGlass.Questions("Number High").CurrentFloatValue) / (oGlass.Questions("Number High").CurrentFloatValue + 1)
                    End If

                    oGlass.Questions("Horizontal Specify 1").CurrentFloatValue = fHminX - oGlass.StartY + fGOSHeight


                    For i = 2 To UBound(bHorizChanged)
                        If i = UBound(bHorizChanged) Then
                            oGlass.Questions("Horizontal Specify " & i).CurrentFloatValue = oGlass.Questions("Horizontal Specify " & i - 1).CurrentFloatValue + fHminX - (fGOSHeight + fWinHeight) + oGlass.StartY + oGlass.Height
                        Else
                            oGlass.Questions("Horizontal Specify " & i).CurrentFloatValue = oGlass.Questions("Horizontal Specify " & i - 1).CurrentFloatValue + fHminX
                        End If
                    Next

                End If
            ' Window-relative horizontal baseline: the first centre line is one pitch plus half a
            ' bar above the opening edge, then a pitch plus a bar each.
            Case "CL Coordinates from OS Unit"
                bClearValuesHoriz = True
                For i = 1 To UBound(bHorizChanged)
                    If InStr(bHorizChanged(i), "True") > 0 Then
                        bClearValuesHoriz = False
                        Exit For
                    End If
                Next

                If bClearValuesHoriz Then
                    If JoineryI.WideHighReference = WideHighReference.Daylight_Opening Then
                        fHminX = (fWinHeight - fBarThickness * (oGlass.Questions("Number High").CurrentFloatValue - 1)) / oGlass.Questions("Number High").CurrentFloatValue
                    Else
                        fHminX = (fWinHeight - fBarThickness * oGlass.Questions("Number High").CurrentFloatValue) / (oGlass.Questions("Number High").CurrentFloatValue + 1)
                    End If

                    oGlass.Questions("Horizontal Specify 1").CurrentFloatValue = fGOSHeight - window.StartY + fHminX + fBarThickness / 2


                    For i = 2 To UBound(bHorizChanged)
                        oGlass.Questions("Horizontal Specify " & i).CurrentFloatValue = oGlass.Questions("Horizontal Specify " & i - 1).CurrentFloatValue + fHminX + fBarThickness

                    Next

                End If
        End Select


        ' Vertical flags are stored as the Boolean text "True" or "False". Horizontal strings are
        ' stored as they stand, so a "Soft True" that was not released is kept.
        For i = 1 To UBound(bVertChanged)

            If Not oGlass.Questions("Vertical Changed " & i) Is Nothing Then
                oGlass.Questions("Vertical Changed " & i).CurrentStringValue = bVertChanged(i).ToString
            End If

        Next
        For i = 1 To UBound(bHorizChanged)
            If Not oGlass.Questions("Horizontal Changed " & i) Is Nothing Then

                oGlass.Questions("Horizontal Changed " & i).CurrentStringValue = bHorizChanged(i).ToString
            End If
        Next
    End Sub

#End Region


#End Region

#End Region

#Region "Overrideable methods"


#End Region


End Class
