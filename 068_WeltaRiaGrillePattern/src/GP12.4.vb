' Recomputes the custom "specify" grille divisions of one glass. It reads the specify type and
' direction, derives the daylight extents and the per-bar spacing from the joinery settings, and
' keeps one "changed" flag per division. Divisions the user has set stay fixed, and the rest of
' the width or height is shared evenly among the others. The flags are stored in "Vertical Changed
' n" and "Horizontal Changed n" questions: they are loaded into VBool and HBool, updated from the
' question that just changed, used to rebalance the "Vertical Specify n" and "Horizontal Specify
' n" values, and written back at the end. When every division ends up fixed, the flags are cleared
' and the method runs again; shapes in the bCSTB group get their vertical values mirrored about
' the centre.
Imports System.Math
Imports ZALDETIA.Rendercntrl
Imports ZALDETIA.Rendercntrl.clsMatrix
Imports ZALDETIA.Rendercntrl.clsDrawFunctions
Imports ZALDETIA.Rendercntrl.MonochromeEnum
Imports ZALDETIA.Utilities
Imports System
Imports System.String
Imports System.Text.RegularExpressions
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports WeltaRia
Imports ZALDETIA.Utilities.Colors
Imports ZALDETIA.WindowClassLibrary


Partial Public Class GP12

    Inherits clsGrillePattern

#Region "Grille Begin"
    ''' <summary>
    ''' oChangedQ is the question just edited and may be Nothing, which skips every flag update
    ''' driven by it; oPrevChangedQ is read for its earlier string value and backend name when
    ''' comparing before and after states.
    ''' </summary>
    Private Sub ValidateSpecifyOptions(ByVal oGlass As Glass, Optional ByVal oChangedQ As Question = Nothing, Optional ByVal oPrevChangedQ As Question = Nothing)

        ' W, H, dodW and dodH are passed to GetDOWidth and GetDOHeight and are not assigned
        ' anywhere else here. W and H are the extents divided below, while dodW and dodH are
        ' offsets added and removed only at the first and last divisions.
        Dim x As Single, Y As Single, W As Single, H As Single, dodW As Single, dodH As Single, cs As Single

        ' Both flag arrays are used from index 1 to the division count, with slot 0 left unused;
        ' True marks a division whose value the user fixed and which must not be rebalanced.
        Dim VBool() As Boolean, HBool() As Boolean

        Dim sSpecVSTR As String, sSpecVLTR As String, sSpecHLTR As String

        Dim i As Integer, lSpokes As Integer, lVS As Integer, lHS As Integer

        Dim bSet As Boolean

        Dim bCSTB As Boolean

        ' Vbal is reused for several values: first an expected column count, then the sum of the
        ' fixed divisions, then the width left to share.
        Dim Vb() As Boolean, Vg() As Single, Vbal As Single, Vcs As Single

        Dim Hbal As Single

        Dim Hg() As Single, Hcs As Single, Hb() As Single

        Dim sSPType As String, sCSSPDir As String

        Dim VLG As Single

        Dim iCountTrue As Integer

        Dim VS As Single, lVSmax As Integer, lHSmax As Integer

        ' sSingleV and sSingleH hold one working value per division, indexed from 1 like the
        ' specify questions they are read from and written back to.
        Dim sSingleV() As Single, sSingleH() As Single, lHSi As Integer

        Dim Nbars As Single

        Dim OSGlass As Question

        ' bBorderSet records that SetBorderGrid ran, which stops the non-specify path below from
        ' clearing the changed flags afterwards.
        Dim bReset As Boolean, bBorderSet As Boolean

        Dim sSPVType As String, sSPHType As String

        Dim dvbal As Single

        'S/R 14933
        Dim sPatConfig As String

        'look at custom specify type
        sSPType = oGlass.Questions("Custom Specify Type").CurrentStringValue
        ' Both axes start with the custom specify type, but a visible "Lower Rectangle Specify
        ' Type" overrides the horizontal one only. Outside a Specify division type, sSPVType and
        ' sSPHType stay unset, so none of the type branches further down match.
        If InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Specify") > 0 Then
            sSPType = oGlass.Questions("Custom Specify Type").CurrentStringValue
            sSPVType = sSPType
            sSPHType = sSPType
            OSGlass = oGlass.Questions("Lower Rectangle Specify Type")
            If Not IsNothing(OSGlass) Then
                If OSGlass.Visible Then
                    sSPHType = OSGlass.CurrentAnswer.StringValue
                End If
            End If
        End If

        'back-end S/R 12383
        'save the value that represents the glass shape type being worked with
        Dim gt As WindowTypes
        ' A glass whose shape defers to the window takes the window's type, so the shape tests
        ' below see a concrete shape.
        If oGlass.GlassShape = WindowTypes.WindowType Then
            gt = window.WindowType
        Else
            gt = oGlass.GlassShape
        End If

        ' Equal centre lines treat bars as having no width, so cs is 0; equal daylights reserve
        ' one bar thickness between divisions. Any other division type leaves cs at its default of
        ' 0.
        If JoineryI.DivisionType = DivisionType.Equal_CenterLines Then
            cs = 0
        ElseIf JoineryI.DivisionType = DivisionType.Equal_Daylights Then
            cs = Grilleapp.BarThickness
        End If

        GetDOWidth(oGlass, window, dodW, W, JoineryI)
        GetDOHeight(oGlass, window, dodH, H, JoineryI)

        ' If either lookup fails, Nbars falls back to 1, and lSpokes keeps whatever was read
        ' before the failure, or 0 if it was the first lookup that failed.
        Try
            lSpokes = oGlass.Questions("Number of spokes").CurrentFloatValue
            'S/R 12911 -- get # radius bars from question
            Nbars = oGlass.Questions("Number of Radius Bars").CurrentFloatValue
        Catch
            Nbars = 1
        End Try

        If VBool Is Nothing Or HBool Is Nothing Then
            ReDim VBool(0)
            ReDim HBool(0)
        End If

        'try to get the number of columns this is a window 
        GetCSNumDOs(oGlass, lVS, lHS, JoineryI)
        'S/R 12911 -- shape preserved for two lite window types
        If lVS = 2 Then
            ' With exactly two divisions across, RadiusVertical is handled as Rectangle, which
            ' keeps it out of the mirrored group below; Trapezoid keeps its shape.
            Select Case gt
                Case WindowTypes.RadiusVertical
                    gt = WindowTypes.Rectangle
                Case WindowTypes.Trapezoid
                    'no action
            End Select
        End If
        ' bCSTB marks shapes whose vertical specify values are mirrored about the centre further
        ' down, so that editing one division also sets its partner.
        Select Case gt
            Case WindowTypes.RadiusVertical, WindowTypes.Triangle, WindowTypes.ArchedDoubleCasementVert, WindowTypes.DoubleCasementVertical _
            , WindowTypes.Octagon, WindowTypes.Pentagon, WindowTypes.Hexagon, WindowTypes.Trapezoid_Radius, WindowTypes.Radius, WindowTypes.Radius_Reversed
                bCSTB = True
        End Select
        '******************************************************
        'S/R 13331 -- SET UP HORIZONTAL SPECIFY CHANGED FLAGS *
        '******************************************************
        If Not (oChangedQ Is Nothing) Then
            ' A reset is triggered by a switch between the two daylight opening types, or by a
            ' change of direction that swaps top-to-bottom with bottom-to-top, because either one
            ' reverses the order of the horizontal divisions.
            Select Case oChangedQ.BackendName
                Case "Custom Specify Type", "Custom Specify Direction", "Lower Rectangle Specify Type"
                    bReset = False
                    If oChangedQ.CurrentStringValue = "Daylight Opening (Left to Right, Top to Bottom)" And oPrevChangedQ.CurrentStringValue = "Daylight Opening" _
                            Or oChangedQ.CurrentStringValue = "Daylight Opening" And oPrevChangedQ.CurrentStringValue = "Daylight Opening (Left to Right, Top to Bottom)" Then
                        bReset = True
                    ElseIf oChangedQ.BackendName = "Custom Specify Direction" Then
                        If (InStr(oChangedQ.CurrentStringValue, "Top to Bottom") > 0 And InStr(oPrevChangedQ.CurrentStringValue, "Bottom to Top") > 0) _
                            Or (InStr(oPrevChangedQ.CurrentStringValue, "Top to Bottom") > 0 And InStr(oChangedQ.CurrentStringValue, "Bottom to Top") > 0) Then
                            bReset = True
                        End If
                    End If
                    If bReset Then
                        ' The two non-continuous centre-line types keep one fewer horizontal flag
                        ' than the other types, so the reversal below spans lHS-1 entries for them
                        ' and lHS entries otherwise.
                        If sSPHType = "CL Coordinates from OS Glass (Baseline)" Or sSPType = "CL Coordinates from OS Unit" Then
                            ReDim HBool(lHS - 1)
                            ReDim Hb(lHS - 1)
                        Else
                            ReDim HBool(lHS)
                            ReDim Hb(lHS)
                        End If

                        ' Questions that are missing leave their slot False, so only flags that
                        ' exist are carried over.
                        For i = 1 To UBound(HBool, 1)
                            If Not oGlass.Questions("Horizontal Changed " & CStr(i)) Is Nothing Then
                                If oGlass.Questions("Horizontal Changed " & CStr(i)).CurrentStringValue = "True" Then
                                    HBool(i) = True
                                Else
                                    HBool(i) = False
                                End If
                            End If
                        Next

                        ' Writes the flags back in reverse order so that each one follows its
                        ' division. For example, flags T,F,F in slots 1 to 3 become F,F,T in
                        ' questions 1 to 3.
                        For i = 1 To UBound(HBool, 1)
                            If Not oGlass.Questions("Horizontal Changed " & CStr(i)) Is Nothing Then
                                oGlass.Questions("Horizontal Changed " & CStr(i)).CurrentStringValue = HBool(UBound(HBool, 1) - (i - 1)).ToString
                            End If
                        Next

                        ' SetSpecifyValues runs only after the reversed flags have been stored, so
                        ' it reads the reordered state.
                        Call SetSpecifyValues(oGlass)
                    End If
            End Select
        End If

        '******************************
        'S/R 14933 -- SET BORDER GRID *
        '******************************
        bSet = False
        ' For a Border configuration with a Border pattern type, a border size of zero or less is
        ' replaced by 4 before any grid is built.
        sPatConfig = oGlass.Questions("Pattern Configuration").CurrentStringValue
        If sPatConfig = "Border" Then
            If JoineryI.Patterntype = PatternType.Border Then
                If JoineryI.BorderSize <= 0 Then
                    JoineryI.BorderSize = 4
                End If
            End If
            ' SetBorderGrid is called only when the division type is not Specify; in specify mode
            ' the user's division values are kept.
            If InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Specify") = 0 Then
                Call SetBorderGrid(oGlass, JoineryI)
                bBorderSet = True
            End If
        End If

        '*************************************************************************************
        'S/R 13331 -- CHECK AND SET "NUMBER WIDE", "NUMBER IN BORDER", "NUMBER OF SPOKES", * 
        'OR "NUMBER HIGH" QUESTIONS CHANGED TO ELIMINATE BAD COLUMNS IN SPEC. TABLE. * 
        '*************************************************************************************
        If InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Specify") <= 0 Then
            ' Without Specify, every vertical flag is cleared so the divisions are recomputed,
            ' unless a border grid was just set.
            bSet = Not (bBorderSet)
        Else
            If Not (oChangedQ Is Nothing) Then
                ' A change to "Number Wide" alters the division count, so every existing vertical
                ' flag is discarded.
                If oChangedQ.BackendName = "Number Wide" Then
                    bSet = True
                End If
                If Not IsNothing(oPrevChangedQ) Then
                    If Not IsNothing(oChangedQ) Then
                        If oPrevChangedQ.BackendName = "Pattern Configuration" Then
                            ' When the earlier question was the pattern configuration, dvbal (the
                            ' current Number Wide) is compared with the column count that the
                            ' spokes and radius bars imply. For RadiusVertical, with 5 spokes and
                            ' 1 bar, that count is 4 + 2 = 6; for other shapes it is 5 + 1 = 6.
                            dvbal = oGlass.Questions("Number Wide").CurrentFloatValue
                            gt = oGlass.GlassShape
                            If gt = WindowTypes.RadiusVertical Then
                                Vbal = (lSpokes - 1)
                                Vbal += CInt(Nbars * 2)
                            Else
                                Vbal = lSpokes
                                Vbal += CInt(Nbars * 1)
                            End If
                            ' The flags are reset only when the two strings cross between the
                            ' Ladder/Border group and the other configurations and the counts
                            ' differ; a change within one group keeps the same columns.
                            Select Case oPrevChangedQ.CurrentStringValue
                                Case "Ladder", "Border"
                                    Select Case oChangedQ.CurrentStringValue
                                        Case "Ladder", "Border"
                                            'same columns
                                        Case Else
                                            If dvbal <> Vbal Then 'S/R 14041 -- add in Nbars
                                                bSet = True
                                            End If
                                    End Select
                                Case Else
                                    Select Case oChangedQ.CurrentStringValue
                                        Case "Ladder", "Border"
                                            'the previous value was the old current value ... which won't match new value
                                            If dvbal <> Vbal Then bSet = True 'S/R 14041 -- add in Nbars, also for Radius Vertical shapes (-1)
                                        Case Else
                                            'same columns
                                    End Select
                            End Select
                        End If
                    End If
                End If
                'S/R 14991 -- for center spoke questions
                Select Case oGlass.Questions("Pattern Configuration").CurrentStringValue
                    ' For Border and Ladder, a spoke count change alters the columns; for hub
                    ' configurations on RadiusVertical, the "Number High" question drives them
                    ' instead.
                    Case "Border", "Ladder"
                        If oChangedQ.BackendName = "Number of Spokes" Then 'S/R 14041 -- add in Nbars
                            bSet = True
                        End If
                    Case "Closed Hub", "Solid Hub", "Split Hub"
                        If oGlass.GlassShape = WindowTypes.RadiusVertical Then
                            If oChangedQ.BackendName = "Number High" Then
                                bSet = True
                            End If
                        End If
                End Select
            End If
        End If

        '*************************************************************************************
        'S/R 13331 -- SET UP THE VERTICAL BOOLEANS ARRAY BASED ON Current Question Values * 
        '*************************************************************************************
        ReDim VBool(lVS)
        ' Clears every "Vertical Changed n" question from 1 upward and stops at the first index
        ' that has no such question.
        If bSet Then
            i = 1
            Do While Not oGlass.Questions("Vertical Changed " & CStr(i)) Is Nothing
                oGlass.Questions("Vertical Changed " & CStr(i)).CurrentStringValue = "False"
                i += 1
            Loop
        End If

        ' VBool has just been resized to lVS + 1 empty slots, so each flag is reloaded from its
        ' question here; the text is matched case-insensitively, and a missing question leaves the
        ' flag False.
        For i = 1 To UBound(VBool, 1)
            If Not oGlass.Questions("Vertical Changed " & CStr(i)) Is Nothing Then
                If UCase(oGlass.Questions("Vertical Changed " & CStr(i)).CurrentStringValue) = "TRUE" Then
                    VBool(i) = True
                Else
                    VBool(i) = False
                End If
            End If
        Next

        '*********************************************************************************
        'S/R 13331 - SET UP THE HORIZONTAL BOOLEANS ARRAY BASED ON Current Question Values 
        '*********************************************************************************
        bSet = False
        ' The horizontal flags follow the same rule as the vertical ones, except that only a
        ' "Number High" change forces a reset in specify mode.
        If InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Specify") <= 0 Then
            bSet = Not (bBorderSet)
        Else
            If Not (oChangedQ Is Nothing) Then
                If oChangedQ.BackendName = "Number High" Then
                    bSet = True
                End If
            End If
        End If
        ReDim HBool(lHS)

        If bSet = True Then
            i = 1
            Do While Not oGlass.Questions("Horizontal Changed " & CStr(i)) Is Nothing
                oGlass.Questions("Horizontal Changed " & CStr(i)).CurrentStringValue = "False"
                i += 1
            Loop
        End If

        ' Loaded after any clearing above, so a reset leaves every slot False here.
        For i = 1 To UBound(HBool, 1)
            If Not oGlass.Questions("Horizontal Changed " & CStr(i)) Is Nothing Then
                If UCase(oGlass.Questions("Horizontal Changed " & CStr(i)).CurrentStringValue) = "TRUE" Then
                    HBool(i) = True
                Else
                    HBool(i) = False
                End If
            End If
        Next

        'S/R 14603
        If Not (oChangedQ Is Nothing) Then
            ' The name test also matches "Vertical Changed n", but the loop below flags a division
            ' only on an exact "Vertical Specify i" match, and it stops at the first missing
            ' question.
            If InStr(oChangedQ.BackendName, "Vertical") > 0 Then

                i = 1
                Do While Not oGlass.Questions("Vertical Specify " & CStr(i)) Is Nothing
                    If ("Vertical Specify " & CStr(i)) = oChangedQ.BackendName Then
                        VBool(i) = True
                        If bCSTB Then
                            ' Mirroring uses two index rules. For daylight and continuous types,
                            ' the partner of i is UBound-(i-1) and gets the same value. For the
                            ' two baseline types, the partner is UBound-i and gets the full width
                            ' minus the value. With UBound 4 and i = 1, that partner is 4 in the
                            ' first case and 3 in the second.
                            Select Case sSPVType
                                Case "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)", "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)"
                                    VBool(UBound(VBool, 1) - (i - 1)) = True
                                    oGlass.Questions("Vertical Specify " & CStr(UBound(VBool, 1) - (i - 1))).CurrentFloatValue = oGlass.Questions("Vertical Specify " & CStr(i)).CurrentFloatValue
                                Case "CL Coordinates from OS Unit"
                                    VBool(UBound(VBool, 1) - i) = True
                                    oGlass.Questions("Vertical Specify " & CStr(UBound(VBool, 1) - i)).CurrentFloatValue = window.Width - oGlass.Questions("Vertical Specify " & CStr(i)).CurrentFloatValue
                                Case "CL Coordinates from OS Glass (Baseline)"
                                    VBool(UBound(VBool, 1) - i) = True
                                    oGlass.Questions("Vertical Specify " & CStr(UBound(VBool, 1) - i)).CurrentFloatValue = oGlass.Width - oGlass.Questions("Vertical Specify " & CStr(i)).CurrentFloatValue
                            End Select
                        End If
                        Exit Do
                    End If
                    i += 1
                Loop
            End If
            ' Makes the second half of the flags mirror the first half. With 4 slots the loop sets
            ' 4 from 1 and 3 from 2, then copies 2 and 1 back from values it has just written,
            ' leaving them unchanged.
            If bCSTB Then
                Select Case sSPVType
                    Case "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)", "CL Coordinates from OS Glass (Continuous)"
                        For i = 1 To UBound(VBool, 1)
                            VBool(UBound(VBool, 1) - (i - 1)) = VBool(i)
                        Next
                End Select
            End If

            ' Horizontal edits only mark their own division as fixed; the horizontal values are
            ' never mirrored.
            If InStr(oChangedQ.BackendName, "Horizontal") > 0 Then
                i = 1
                Do While Not oGlass.Questions("Horizontal Specify " & CStr(i)) Is Nothing
                    If ("Horizontal Specify " & CStr(i)) = oChangedQ.BackendName Then
                        HBool(i) = True
                        Exit Do
                    End If
                    i += 1
                Loop
            End If
        End If
        'end of S/R 13331

        '*************************************************************************
        'S/R 12911 -- CHANGE DIRECTION OF FLOW OF GRID FROM L to R to R to L
        'where it makes sense (we're working with custom specify)
        '*************************************************************************
        '**************************************************************************
        'S/R 14933
        sSPType = oGlass.Questions("Custom Specify Type").CurrentStringValue
        ' The specify types are read from the questions again, with the same lower rectangle
        ' override as at the start.
        If InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Specify") > 0 Then
            sSPType = oGlass.Questions("Custom Specify Type").CurrentStringValue
            sSPVType = sSPType
            sSPHType = sSPType
            OSGlass = oGlass.Questions("Lower Rectangle Specify Type")
            If Not IsNothing(OSGlass) Then
                If OSGlass.Visible Then
                    sSPHType = OSGlass.CurrentAnswer.StringValue
                End If
            End If
        End If

        ' With no direction question, the default is bottom to top, except for the top-to-bottom
        ' daylight type.
        If Not oGlass.Questions("Custom Specify Direction") Is Nothing Then
            sCSSPDir = oGlass.Questions("Custom Specify Direction").CurrentStringValue
        Else
            sCSSPDir = "Left to Right, Bottom to Top"
            If sSPType = "Daylight Opening (Left to Right, Top to Bottom)" Then
                sCSSPDir = "Left to Right, Top to Bottom"
            End If
        End If

        Select Case sSPVType
            Case "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)", "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)"
                ' lVSmax keeps the division count, because the loops below reuse lVS as their
                ' counter and leave it changed.
                lVSmax = lVS
                ReDim sSingleV(lVSmax)
                For lVS = 1 To UBound(sSingleV)
                    If lVS = 1 Then
                        ' In this block only the first and last divisions are shifted out of the
                        ' question's measure and into the daylight extent, using the glass or
                        ' window start and the daylight offset; inner divisions are taken as they
                        ' are. The daylight types need no shift.
                        Select Case InStr(sSPVType, "Daylight")
                            Case Is > 0
                                sSingleV(lVS) = oGlass.Questions("Vertical Specify " & CStr(lVS)).CurrentFloatValue
                            Case Else
                                Select Case InStr(sSPVType, "Glass")
                                    Case Is > 0
                                        sSingleV(lVS) = oGlass.Questions("Vertical Specify " & CStr(lVS)).CurrentFloatValue + oGlass.StartX - dodW
                                    Case Else
                                        sSingleV(lVS) = oGlass.Questions("Vertical Specify " & CStr(lVS)).CurrentFloatValue + window.StartX - dodW
                                End Select
                        End Select
                    ElseIf lVS = UBound(sSingleV) Then
                        Select Case InStr(sSPVType, "Daylight")
                            Case Is > 0
                                sSingleV(lVS) = oGlass.Questions("Vertical Specify " & CStr(lVS)).CurrentFloatValue
                            Case Else
                                Select Case InStr(sSPVType, "Glass")
                                    Case Is > 0
                                        ' For the last division, the shift uses the far edge of
                                        ' the daylight (dodW + W) against the far edge of the
                                        ' glass, StartX plus Width.
                                        sSingleV(lVS) = oGlass.Questions("Vertical Specify " & CStr(lVS)).CurrentFloatValue + (dodW + W) - oGlass.StartX - oGlass.Width
                                    Case Else
                                        'this is a window (start).... so since you're told to supply DO , ... you have the DO above.
                                        sSingleV(lVS) = oGlass.Questions("Vertical Specify " & CStr(lVS)).CurrentFloatValue + (dodW + W) - window.StartX - window.Width
                                End Select
                        End Select
                    Else
                        sSingleV(lVS) = oGlass.Questions("Vertical Specify " & CStr(lVS)).CurrentFloatValue
                    End If
                    'if CL Coordinates .... then use DOs to make the spoke thickness correct.
                    If InStr(sSPVType, "CL Coordinates") > 0 Then
                        ' For centre-line types, half a spacing is removed at the two ends and a
                        ' full spacing between, so the values become gaps between bars; this is
                        ' reversed before writing back.
                        If lVS = 1 Or lVS = UBound(sSingleV) Then
                            sSingleV(lVS) -= (cs / 2) 'S/R 14786
                        Else
                            sSingleV(lVS) -= (cs) 'S/R 14786
                        End If
                    End If
                Next
                'Check Daylight Requirement

                'get the existing dodh
                Vbal = 0
                ' Sums only the fixed divisions. Under equal centre lines with a daylight type,
                ' each fixed daylight gets its bar thickness added back (half at each end), so the
                ' sum counts the space the bars take.
                iCountTrue = 0
                For lVS = 1 To UBound(VBool, 1)
                    If VBool(lVS) Then
                        Vbal += sSingleV(lVS)
                        'S/R 14731 -- calculate the Vbal to take into account the DaylightOpening (LtoR) based on CenterLines
                        If JoineryI.DivisionType = DivisionType.Equal_CenterLines And InStr(sSPType, "Daylight") > 0 Then
                            If lVS = 1 Or lVS = UBound(VBool, 1) Then
                                Vbal += (Grilleapp.BarThickness / 2)
                            Else
                                Vbal += (Grilleapp.BarThickness)
                            End If
                        End If
                        iCountTrue += 1
                    End If
                Next

                'do i have all DO ?....If Yes then set all false
                If (iCountTrue > 1) And (iCountTrue = lVSmax) Then
                    ' Resizing the array clears every slot; the loop then writes "False" to
                    ' questions 1 through lVSmax + 1.
                    ReDim VBool(lVSmax)
                    'S/r 13429 : set all cbExact questions to false
                    For lVS = 0 To UBound(VBool, 1)
                        oGlass.Questions("Vertical Changed " & CStr(lVS + 1)).CurrentStringValue = "False"
                    Next
                    ' The changed division stays fixed, except where it and its mirror are all
                    ' the divisions, which would flag them all again.
                    Call ValidateSpecifyOptions(oGlass, If(bCSTB And lVSmax = 2, Nothing, oChangedQ), oPrevChangedQ)
                    Exit Sub
                End If

                'get available dimension to divide ... I call it DAL
                Vbal = W - (cs * (lVSmax - 1)) - Vbal

                'now adjust the count
                iCountTrue = lVSmax - iCountTrue

                ' The remaining width is W less one spacing per inner bar less the fixed sum. For
                ' example, with W = 30, cs = 1, four divisions and one fixed at 8, that is 30 - 3
                ' - 8 = 19, which gives 19/3 ≈ 6.33 to each of the three free divisions.
                If iCountTrue > 0 Then
                    'divide DAL.
                    Vcs = Vbal / iCountTrue

                    'set the Question
                    For lVS = 1 To UBound(VBool, 1)
                        ' Only free divisions take the even share; the bounds test keeps the flag
                        ' index inside sSingleV.
                        If VBool(lVS) = False And UBound(sSingleV, 1) >= lVS Then ' S/R 13713 - do not allow system error
                            sSingleV(lVS) = Vcs
                        End If
                        'below ... if it's a Daylight Opening .... Then Dont subtract bar Thickness.
                        'S/R 14476 ... subtract Grilleapp.BarThickness/2 for first and last divisions
                        'S/R 14731 -- switched these code blocks to work depending on Specify type instead of DivisionType
                        Select Case InStr(sSPVType, "Daylight")
                            Case Is > 0
                                'S/R 14731 -- added restriction block that handles these only for EC ... DL dont modify these values
                                If JoineryI.DivisionType = DivisionType.Equal_CenterLines And VBool(lVS) = False Then
                                    If lVS = 1 Or lVS = UBound(VBool, 1) Then
                                        sSingleV(lVS) -= Grilleapp.BarThickness / 2
                                    Else
                                        sSingleV(lVS) -= Grilleapp.BarThickness
                                    End If
                                End If
                            Case Else
                                ' For the glass and window types, the end divisions are shifted
                                ' back to the question's measure, whether they are fixed or not,
                                ' which undoes the shift made when they were read.
                                Select Case InStr(sSPVType, "Glass")
                                    Case Is > 0
                                        'if i am working with Glass then <sSingleV(lVS)> by glass.StartX and Width ... then by just StartX ... of window.
                                        If lVS = 1 Then
                                            sSingleV(lVS) = sSingleV(lVS) - oGlass.StartX + dodW
                                        ElseIf lVS = UBound(VBool, 1) Then
                                            sSingleV(lVS) = sSingleV(lVS) - (dodW + W) + oGlass.StartX + oGlass.Width
                                        End If
                                    Case Else
                                        'this is a window (start).... so since you're told to supply DO , ... you have the DO above.
                                        If lVS = 1 Then
                                            sSingleV(lVS) = sSingleV(lVS) - window.StartX + dodW
                                        ElseIf lVS = UBound(VBool, 1) Then
                                            sSingleV(lVS) = sSingleV(lVS) - (dodW + W) + window.StartX + window.Width
                                        End If
                                End Select
                        End Select

                        ' Restores the spacing removed on reading, so centre-line values go back
                        ' out as coordinates.
                        If InStr(sSPVType, "CL Coordinates") > 0 Then
                            If lVS = 1 Or lVS = UBound(sSingleV) Then
                                sSingleV(lVS) += (cs / 2) 'S/R 14786
                            Else
                                sSingleV(lVS) += (cs) 'S/R 14786
                            End If
                        End If
                    Next

                    ' Every division is written back, including the fixed ones, which pick up only
                    ' the round-trip shifts.
                    For lVS = 1 To UBound(sSingleV)
                        'now set the Vertical Specify Questions
                        oGlass.Questions("Vertical Specify " & CStr(lVS)).CurrentFloatValue = sSingleV(lVS)
                    Next
                End If

            ' The two baseline centre-line types are recomputed only when no vertical flag is set;
            ' otherwise the user's coordinates are left alone, apart from the mirroring below.
            Case "CL Coordinates from OS Unit", "CL Coordinates from OS Glass (Baseline)"
                bSet = True
                For lVS = 1 To UBound(VBool, 1)
                    If VBool(lVS) Then
                        bSet = False
                        Exit For
                    End If
                Next
                If bSet Then
                    ' With a daylight reference, the Number Wide bars split W into Number Wide + 1
                    ' gaps, one of them swallowed by the extra spacing. For example, with W = 30,
                    ' cs = 1 and 3 wide, the gap is (30-2)/3 ≈ 9.33; otherwise it is (30-3)/4 =
                    ' 6.75.
                    If JoineryI.WideHighReference = WideHighReference.Daylight_Opening Then
                        'S/R 12659 -- subtract an extra spoke thickness
                        Vcs = (W - (cs * (oGlass.Questions("Number Wide").CurrentFloatValue - 1))) / oGlass.Questions("Number Wide").CurrentFloatValue
                    Else
                        'S/R 11766 -- add extra space for center coordinates.
                        Vcs = (W - (cs * oGlass.Questions("Number Wide").CurrentFloatValue)) / (oGlass.Questions("Number Wide").CurrentFloatValue + 1)
                    End If
                    ' The first bar centre is at the daylight offset plus one gap plus half a
                    ' spacing, and each later centre adds one gap plus one spacing.
                    oGlass.Questions("Vertical Specify " & CStr(1)).CurrentFloatValue = dodW + Vcs + (cs / 2)
                    For lVS = 2 To UBound(VBool, 1)
                        oGlass.Questions("Vertical Specify " & CStr(lVS)).CurrentFloatValue = oGlass.Questions("Vertical Specify " & CStr(lVS - 1)).CurrentFloatValue + Vcs + cs
                    Next
                    'start with a blank slately....
                    If sSPVType = "CL Coordinates from OS Glass (Baseline)" Then
                        ' The baseline type measures from the glass rather than the window, so
                        ' every centre is shifted by the distance between their starts.
                        For lVS = 1 To UBound(VBool, 1)
                            oGlass.Questions("Vertical Specify " & CStr(lVS)).CurrentFloatValue -= oGlass.StartX - window.StartX
                        Next
                    End If
                End If

                'S/R 13616 -- if value is boolean flag is exact .... then set the value to false
                'S/R 13713
                'S/R 14613 -- corrected for cbExact disappearing (system error)
                If bCSTB Then
                    ' VLG is the full extent against which the values are mirrored; for any other
                    ' type it stays 0, and the loop is skipped.
                    Select Case sSPVType
                        Case "CL Coordinates from OS Unit"
                            VLG = window.Width
                        Case "CL Coordinates from OS Glass (Baseline)"
                            VLG = oGlass.Width
                    End Select

                    'S/R 13774 : added check for exact if statement 
                    If VLG > 0 Then
                        ' Pairs index lVS with UBound-lVS. With UBound 5, specify 4 becomes VLG
                        ' minus specify 1 and specify 3 becomes VLG minus specify 2, and the loop
                        ' stops at lVS = 3; a pair that meets at one index is set to VLG/2.
                        For lVS = 1 To UBound(VBool, 1) - 1
                            If (UBound(VBool, 1) - lVS) > lVS Then                  ' S/R 13774
                                oGlass.Questions("Vertical Specify " & CStr(UBound(VBool, 1) - lVS)).CurrentFloatValue = VLG - oGlass.Questions("Vertical Specify " & CStr(lVS)).CurrentFloatValue
                            ElseIf (UBound(VBool, 1) - lVS) = lVS Then              ' S/R 13774
                                oGlass.Questions("Vertical Specify " & CStr(lVS)).CurrentFloatValue = VLG / 2
                            Else
                                Exit For
                            End If
                        Next
                    End If
                End If

            ' Hub and outside-to-outside divisions are also recomputed only when no vertical flag
            ' is set; here lVS still holds the count from GetCSNumDOs, because this branch loops
            ' with i.
            Case "Hub(s) Width", "Outside to Outside"
                bSet = True
                For i = 1 To UBound(VBool, 1)
                    If VBool(i) Then
                        bSet = False
                        Exit For
                    End If
                Next
                'S/R 14990 -- corrected math to not consider hub.....error checks
                If bSet Then
                    ' Each of the lVS daylights gets an equal share. For example, with W = 30, cs
                    ' = 1 and lVS = 4, that is (30-3)/4 = 6.75.
                    Vcs = (W - (cs * (lVS - 1))) / lVS
                    Select Case oGlass.GlassShape
                        Case WindowTypes.Octagon, WindowTypes.RadiusVertical
                            'Total number of hubs is odd
                            Select Case lVS Mod 2
                                ' With an even count, the first value is two shares plus a spacing
                                ' (14.5 in the example above), and each later one adds the same
                                ' step, giving 29.
                                Case 0
                                    'S/R 14603 -- correct division of odd hub lites
                                    'S/R 14783 -- correct calculation formula
                                    oGlass.Questions("Vertical Specify " & CStr(1)).CurrentFloatValue = (Vcs * 2) + cs
                                    For i = 2 To UBound(VBool, 1)
                                        oGlass.Questions("Vertical Specify " & CStr(i)).CurrentFloatValue = oGlass.Questions("Vertical Specify " & CStr(i - 1)).CurrentFloatValue + (2 * Vcs) + cs
                                    Next
                                ' With an odd count, the first value is one share plus a spacing,
                                ' and the later ones still step by two shares plus a spacing.
                                Case 1
                                    'this does nothing except divide odd lite divisions(bSet logic) in a range already handled by GP17
                                    oGlass.Questions("Vertical Specify " & CStr(1)).CurrentFloatValue = Vcs + cs
                                    For i = 2 To UBound(VBool, 1)
                                        oGlass.Questions("Vertical Specify " & CStr(i)).CurrentFloatValue = oGlass.Questions("Vertical Specify " & CStr(i - 1)).CurrentFloatValue + (2 * Vcs) + cs
                                    Next
                            End Select
                        ' For a trapezoid, the values start at one share plus half a spacing and
                        ' then step by one share plus a spacing; other shapes are left unchanged.
                        Case WindowTypes.Trapezoid
                            'S/R 14603 -- Handles similar to above
                            oGlass.Questions("Vertical Specify " & CStr(1)).CurrentFloatValue = (Vcs) + cs / 2
                            For i = 2 To UBound(VBool, 1)
                                oGlass.Questions("Vertical Specify " & CStr(i)).CurrentFloatValue = oGlass.Questions("Vertical Specify " & CStr(i - 1)).CurrentFloatValue + Vcs + cs
                            Next
                    End Select
                End If
        End Select

        '*************************
        'The horizontal portion
        '*************************
        Select Case sSPHType
            Case "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)", "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)"
                ' As on the vertical side, lHSmax keeps the count, because lHS is reused as the
                ' loop counter.
                lHSmax = lHS
                ReDim sSingleH(lHSmax)
                For lHS = 1 To UBound(sSingleH)
                    ' lHS is the position in the flow direction and lHSi is the question index.
                    ' Bottom to top uses them one to one; otherwise they are reversed, so with 3
                    ' divisions position 1 reads question 3.
                    If InStr(sCSSPDir, "Bottom to Top") > 0 Then
                        lHSi = lHS
                    Else
                        lHSi = (UBound(sSingleH) + 1) - lHS
                    End If
                    ' The end shifts follow the flow position rather than the question index, so
                    ' with top-to-bottom flow the shift for the first position is applied to the
                    ' highest-numbered question.
                    If lHS = 1 Then
                        Select Case InStr(sSPHType, "Daylight")
                            Case Is > 0
                                sSingleH(lHSi) = oGlass.Questions("Horizontal Specify " & CStr(lHSi)).CurrentFloatValue
                            Case Else
                                Select Case InStr(sSPHType, "Glass")
                                    Case Is > 0
                                        ' The vertical offsets here are StartY and dodH, and the
                                        ' far edge is dodH + H against StartY plus Height.
                                        sSingleH(lHSi) = oGlass.Questions("Horizontal Specify " & CStr(lHSi)).CurrentFloatValue + oGlass.StartY - dodH
                                    Case Else
                                        sSingleH(lHSi) = oGlass.Questions("Horizontal Specify " & CStr(lHSi)).CurrentFloatValue + window.StartY - dodH
                                End Select
                        End Select
                    ElseIf lHS = UBound(sSingleH) Then
                        Select Case InStr(sSPHType, "Daylight")
                            Case Is > 0
                                sSingleH(lHSi) = oGlass.Questions("Horizontal Specify " & CStr(lHSi)).CurrentFloatValue
                            Case Else
                                Select Case InStr(sSPHType, "Glass")
                                    Case Is > 0
                                        sSingleH(lHSi) = oGlass.Questions("Horizontal Specify " & CStr(lHSi)).CurrentFloatValue + (dodH + H) - oGlass.StartY - oGlass.Height
                                    Case Else
                                        sSingleH(lHSi) = oGlass.Questions("Horizontal Specify " & CStr(lHSi)).CurrentFloatValue + (dodH + H) - window.StartY - window.Height
                                End Select
                        End Select
                    Else
                        sSingleH(lHSi) = oGlass.Questions("Horizontal Specify " & CStr(lHSi)).CurrentFloatValue
                    End If
                    'if CL Coordinates .... then use DOs to make the spoke thickness correct. 
                    If InStr(sSPHType, "CL Coordinates") > 0 Then
                        ' The centre-line spacing is removed by flow position here, but it is
                        ' added back by question index further down.
                        If lHS = 1 Or lHS = UBound(sSingleH) Then
                            sSingleH(lHSi) -= (cs / 2) 'S/R 14786
                        Else
                            sSingleH(lHSi) -= (cs) 'S/R 14786
                        End If
                    End If
                Next

                'Check Daylight Requirement

                'get the existing dodh
                Hbal = 0
                ' Flags are indexed by question number, so the fixed sum does not depend on the
                ' flow direction.
                iCountTrue = 0
                For lHS = 1 To UBound(HBool, 1)
                    If HBool(lHS) Then
                        Hbal += sSingleH(lHS)
                        'S/R 14731 -- calculate the Vbal to take into account the DaylightOpening (LtoR) based on CenterLines
                        If JoineryI.DivisionType = DivisionType.Equal_CenterLines And InStr(sSPHType, "Daylight") > 0 Then
                            If lHS = 1 Or lHS = UBound(HBool, 1) Then
                                Hbal += (Grilleapp.BarThickness / 2)
                            Else
                                Hbal += (Grilleapp.BarThickness)
                            End If
                        End If
                        iCountTrue += 1
                    End If
                Next

                'do i have all DO ?....If Yes then set all false
                If (iCountTrue > 1) And (iCountTrue = lHSmax) Then
                    ' Every "Horizontal Changed" question from 1 to lHSmax + 1 is set to "False"
                    ' before the rerun.
                    ReDim HBool(lHSmax)
                    For lHS = 0 To UBound(HBool, 1)
                        oGlass.Questions("Horizontal Changed " & CStr(lHS + 1)).CurrentStringValue = "False"
                    Next
                    ' The changed question is passed on unchanged here, so a horizontal specify
                    ' edit is flagged again on the rerun.
                    Call ValidateSpecifyOptions(oGlass, oChangedQ, oPrevChangedQ)
                    Exit Sub
                End If

                'get available dimension to divide ... I call it DAL
                Hbal = H - (cs * (lHSmax - 1)) - Hbal

                'now adjust the count
                iCountTrue = lHSmax - iCountTrue

                ' The horizontal share is H less one spacing per inner bar less the fixed sum,
                ' split evenly among the unflagged divisions.
                If iCountTrue > 0 Then
                    'divide DAL.
                    Hcs = Hbal / iCountTrue

                    'set the Question
                    For lHS = 1 To UBound(HBool, 1)

                        ' Walks in flow order, so the end shifts below land on the first and last
                        ' positions of that flow.
                        If InStr(sCSSPDir, "Bottom to Top") > 0 Then
                            lHSi = lHS
                        Else
                            lHSi = (UBound(HBool, 1) + 1) - lHS
                        End If

                        ' As on the vertical side, only free divisions take the share, and the
                        ' bounds test guards the index.
                        If HBool(lHSi) = False And UBound(sSingleH, 1) >= lHSi Then ' S/R 13713 - do not allow system error
                            'below ... if it's a Daylight Opening .... Then Dont subtract bar Thickness.
                            sSingleH(lHSi) = Hcs
                        End If
                        Select Case InStr(sSPHType, "Daylight")
                            Case Is > 0
                                'S/R 14731 -- added restriction block that handles these only for EC ... DL dont modify these values
                                If JoineryI.DivisionType = DivisionType.Equal_CenterLines And HBool(lHSi) = False Then
                                    ' The end test here uses the question index, so the
                                    ' half-thickness goes to questions 1 and UBound whatever the
                                    ' flow direction.
                                    If lHSi = 1 Or lHSi = UBound(HBool, 1) Then
                                        sSingleH(lHSi) -= (Grilleapp.BarThickness / 2)
                                    Else
                                        sSingleH(lHSi) -= (Grilleapp.BarThickness)
                                    End If
                                End If
                            Case Else
                                Select Case InStr(sSPHType, "Glass")
                                    Case Is > 0
                                        'if i am working with Glass then <sSingleH(lVS)> by glass.StartY and Height ....
                                        If lHS = 1 Then
                                            ' This undoes the end shift made on reading, by flow
                                            ' position, for fixed and free divisions alike.
                                            sSingleH(lHSi) = sSingleH(lHSi) - oGlass.StartY + dodH
                                        ElseIf lHS = UBound(HBool, 1) Then
                                            sSingleH(lHSi) = sSingleH(lHSi) - (dodH + H) + oGlass.StartY + oGlass.Height
                                        End If
                                    Case Else
                                        'this is a window (start).... so since you're told to supply DO , ... you have the DO above.
                                        If lHS = 1 Then
                                            sSingleH(lHSi) = sSingleH(lHSi) - window.StartY + dodH
                                        ElseIf lHS = UBound(HBool, 1) Then
                                            sSingleH(lHSi) = sSingleH(lHSi) - (dodH + H) + window.StartY + window.Height
                                        End If
                                End Select
                        End Select

                        ' Adds back half a spacing at questions 1 and UBound and a full spacing
                        ' elsewhere.
                        If InStr(sSPHType, "CL Coordinates") > 0 Then
                            If lHSi = 1 Or lHSi = UBound(sSingleH) Then
                                sSingleH(lHSi) += (cs / 2)
                            Else
                                sSingleH(lHSi) += (cs)
                            End If
                        End If
                    Next

                    ' All horizontal values are written back, whether fixed or not.
                    For lHS = 1 To UBound(sSingleH)
                        'now set the Horizontal Specify Questions
                        oGlass.Questions("Horizontal Specify " & CStr(lHS)).CurrentFloatValue = sSingleH(lHS)
                    Next
                End If

            ' The centre-line baseline horizontals are reset only when no horizontal flag is set,
            ' and they are not mirrored.
            Case "CL Coordinates from OS Unit", "CL Coordinates from OS Glass (Baseline)"

                'first we must check if none of the horizontal lites have been tagged for change..
                bSet = True
                For lHS = 1 To UBound(HBool, 1)
                    If HBool(lHS) Then
                        bSet = False
                        Exit For
                    End If
                Next

                ' This mirrors the vertical formula, using Number High and H. For example, with H
                ' = 20, cs = 1 and 3 high under a daylight reference, the gap is (20-2)/3 = 6.
                If bSet Then
                    If JoineryI.WideHighReference = WideHighReference.Daylight_Opening Then
                        'S/R 12659 -- subtract an extra spoke thickness
                        Hcs = (H - (cs * (oGlass.Questions("Number High").CurrentFloatValue - 1))) / (oGlass.Questions("Number High").CurrentFloatValue)
                    Else
                        'S/R 11766 -- add extra space for center coordinates.
                        Hcs = (H - (cs * oGlass.Questions("Number High").CurrentFloatValue)) / (oGlass.Questions("Number High").CurrentFloatValue + 1)
                    End If
                    ' The first bar centre is at dodH plus one gap plus half a spacing, and each
                    ' following centre steps by one gap plus one spacing.
                    oGlass.Questions("Horizontal Specify " & CStr(1)).CurrentFloatValue = dodH + Hcs + (cs / 2)
                    For lHS = 2 To UBound(HBool, 1)
                        oGlass.Questions("Horizontal Specify " & CStr(lHS)).CurrentFloatValue = oGlass.Questions("Horizontal Specify " & CStr(lHS - 1)).CurrentFloatValue + Hcs + cs
                    Next
                    'start with a blank slately....
                    If sSPHType = "CL Coordinates from OS Glass (Baseline)" Then
                        ' For the glass baseline type, every centre is shifted by the glass start
                        ' relative to the window start.
                        For lHS = 1 To UBound(HBool, 1)
                            oGlass.Questions("Horizontal Specify " & CStr(lHS)).CurrentFloatValue -= oGlass.StartY - window.StartY
                        Next
                    End If
                End If
        End Select

        'S/R 13331 -- SET Vertical Changed Questions to ...... VBOOL ARRAY 
        For lVS = 1 To UBound(VBool, 1)
            ' The flags are stored as "True" or "False" text, which the loading loops above read
            ' back case-insensitively; missing questions are skipped.
            If Not oGlass.Questions("Vertical Changed " & CStr(lVS)) Is Nothing Then
                oGlass.Questions("Vertical Changed " & CStr(lVS)).CurrentStringValue = VBool(lVS).ToString
            End If
        Next
        'S/R 13331 -- SET Horizontal Changed Questions to ...... HBOOL ARRAY 
        For lHS = 1 To UBound(HBool, 1)
            ' The horizontal flags are persisted the same way, for indices 1 to UBound(HBool), so
            ' that the next call starts from this state.
            If Not oGlass.Questions("Horizontal Changed " & CStr(lHS)) Is Nothing Then
                oGlass.Questions("Horizontal Changed " & CStr(lHS)).CurrentStringValue = HBool(lHS).ToString
            End If
        Next

        'S/R 14789 ... reset the Flanker lite angle
        If Not oGlass.Questions("Flanker Spoke Angle") Is Nothing Then
            ' The flanker angle is reset whenever the division type is not Specify.
            bSet = False
            If InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Specify") <= 0 Then
                bSet = True
            ElseIf Not (oChangedQ Is Nothing) Then
                ' In specify mode it is reset only when the changed question is a different object
                ' from the previous one and is a count or a specify value question.
                If Not (oChangedQ Is oPrevChangedQ) Then
                    Select Case oChangedQ.BackendName
                        Case "Number Wide", "Number High", "Number of Radius Bars", "Number of Spokes"
                            bSet = True
                        Case Else
                            If InStr(oChangedQ.BackendName, "Horizontal Specify") > 0 Or InStr(oChangedQ.BackendName, "Vertical Specify") > 0 Then
                                bSet = True
                            End If
                    End Select
                End If
            End If
            If bSet Then
                ' Stores -1 in the flanker angle when a reset is due; the angle is left unchanged
                ' otherwise.
                oGlass.Questions("Flanker Spoke Angle").CurrentFloatValue = -1
            End If
        End If
    End Sub


#End Region

End Class
