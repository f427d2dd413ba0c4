Imports System.Math
Imports ZALDETIA.Services
Imports ZALDETIA.DataLayer
Partial Public Class GP25
    Inherits clsGrillePattern

#Region "private functions of SpecifyOptions"
    ''' <summary>
    ''' Recomputes the Vertical and Horizontal Specify values of oGlass. For the continuous types,
    ''' flagged positions keep their values and the remaining width or height is shared evenly among
    ''' the others. For the Baseline and Unit types, the bars are laid out evenly when nothing in
    ''' that direction is flagged. oChangedQ is the question just edited and may be Nothing.
    ''' oPrevChangedQ is only read when oChangedQ is the Custom Specify Type or Direction.
    ''' </summary>
    Private Sub ValidateSpecifyOptions(ByVal oGlass As Glass, Optional ByVal oChangedQ As Question = Nothing, Optional ByVal oPrevChangedQ As Question = Nothing)

        Dim gfBarThk As Single
        Dim gfglHt As Single
        Dim gfglWid As Single
        Dim gfRoffset As Single
        Dim gfTopOffset As Single
        Dim bDOVert() As Boolean
        Dim bDOHoriz() As Boolean
        Dim giLoop As Integer
        Dim gfChangedPos() As Single
        Dim gfSpecifyPos() As Single
        Dim gfTmp As Single
        Dim giCnt As Integer
        Dim gfSgl As Single
        Dim giRow As Integer
        Dim bDOVertChg As Boolean
        Dim bDOHorizChg As Boolean
        Dim giTmp As Integer
        Dim giNum As Integer
        Dim giWU As Integer
        Dim giHU As Integer
        Dim bCustCascade As Boolean
        Dim sCustType As String
        Dim sChangeSignVert As String
        Dim bAlike As Boolean
        Dim bOrder As Boolean
        Dim sOrder As String
        Dim bFound As Boolean
        Dim baVertSpcfyChg() As Boolean
        Dim baHorizSpcfyChg() As Boolean
        Dim giCounter As Integer
        Dim bCustDir As Boolean
        Dim bCustType As Boolean
        Dim giCounter2 As Integer
        Dim giCounter3 As Integer
        ' Equal_CenterLines works without bar thickness, so gfBarThk is 0, while Equal_Daylights
        ' uses the real bar width. Any other division type leaves it 0.
        If Me.JoineryI.DivisionType = GP25.DivisionType.Equal_CenterLines Then
            gfBarThk = 0
        ElseIf Me.JoineryI.DivisionType = GP25.DivisionType.Equal_Daylights Then
            gfBarThk = Grilleapp.BarThickness
        End If

        ' No other line in this method assigns gfRoffset, gfglWid, gfTopOffset or gfglHt, so every
        ' offset and size below depends on these two calls.
        GetDOWidth(oGlass, window, gfRoffset, gfglWid, JoineryI)
        GetDOHeight(oGlass, window, gfTopOffset, gfglHt, JoineryI)

        If bDOVert Is Nothing Or bDOHoriz Is Nothing Then
            ReDim bDOVert(0)
            ReDim bDOHoriz(0)
        End If

        ' With Daylight_Opening the counts are taken as openings; otherwise one is added, so
        ' Number Wide 3 gives 4 positions. Assigning the float to an Integer rounds it.
        If Me.JoineryI.WideHighReference = GP25.WideHighReference.Daylight_Opening Then
            giWU = oGlass.Questions("Number Wide").CurrentFloatValue
            giHU = oGlass.Questions("Number High").CurrentFloatValue
        Else
            giWU = oGlass.Questions("Number Wide").CurrentFloatValue + 1
            giHU = oGlass.Questions("Number High").CurrentFloatValue + 1
        End If

        If Not oChangedQ Is Nothing Then
            If (oChangedQ.BackendName = "Custom Specify Type" Or _
            oChangedQ.BackendName = "Custom Specify Direction") AndAlso _
            Not IsNothing(oPrevChangedQ) Then
                ' we need to cascade the Customer-Specified data
                bCustCascade = False
                ' The cascade applies only to a switch between the two Daylight Opening types, or
                ' to a flip between Top to Bottom and Bottom to Top. Any other change of type or
                ' direction leaves the flags as they are.
                If oChangedQ.CurrentStringValue = "Daylight Opening (Left to Right, Top to Bottom)" And _
                oPrevChangedQ.CurrentStringValue = "Daylight Opening" Then
                    bCustCascade = True
                ElseIf oChangedQ.CurrentStringValue = "Daylight Opening" And _
                oPrevChangedQ.CurrentStringValue = "Daylight Opening (Left to Right, Top to Bottom)" Then
                    bCustCascade = True
                ElseIf oChangedQ.BackendName = "Custom Specify Direction" Then
                    If (InStr(oChangedQ.CurrentStringValue, "Top to Bottom") > 0 And _
                    InStr(oPrevChangedQ.CurrentStringValue, "Bottom to Top") > 0) Or _
                    (InStr(oPrevChangedQ.CurrentStringValue, "Top to Bottom") > 0 And _
                    InStr(oChangedQ.CurrentStringValue, "Bottom to Top") > 0) Then
                        bCustCascade = True
                    End If
                End If

                If bCustCascade Then
                    If oGlass.Questions("Custom Specify Type").CurrentStringValue = "CL Coordinates from OS Glass (Baseline)" Or _
                    oGlass.Questions("Custom Specify Type").CurrentStringValue = "CL Coordinates from OS Unit" Then
                        ' Baseline and Unit types get one entry fewer than the other types. Index
                        ' 0 is never read.
                        ReDim baVertSpcfyChg(giHU - 1)
                    Else
                        ReDim baVertSpcfyChg(giHU)
                    End If
                    ' Entries with no matching question stay False.
                    For giCounter = 1 To UBound(baVertSpcfyChg)
                        If Not oGlass.Questions("Horizontal Changed " & giCounter) Is Nothing Then
                            If oGlass.Questions("Horizontal Changed " & giCounter).CurrentStringValue = "True" Then
                                baVertSpcfyChg(giCounter) = True
                            Else
                                baVertSpcfyChg(giCounter) = False
                            End If
                        End If
                    Next giCounter

                    For giCounter = 1 To UBound(baVertSpcfyChg)
                        If Not oGlass.Questions("Horizontal Changed " & giCounter) Is Nothing Then
                            ' Writes the flags back in reverse. With 3 entries, flag 1 takes the
                            ' old flag 3, flag 2 stays, and flag 3 takes the old flag 1. This
                            ' follows the switch between top-to-bottom and bottom-to-top numbering
                            ' of the rows.
                            oGlass.Questions("Horizontal Changed " & giCounter).CurrentStringValue = baVertSpcfyChg(UBound(baVertSpcfyChg) - (giCounter - 1)).ToString
                        End If
                    Next giCounter
                    Call SetSpecifyValues(oGlass)
                End If

            End If
        End If

        ' Flags are reset when the division type is not a Specify type (unless
        ' AlwaysUseCustomSpecify is set), or when Number Wide changed, since the count of
        ' positions may then differ.
        bDOVertChg = False
        ' InStr returns 0 when "Specify" is absent.
        If InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Specify") <= 0 Then
            ' We changed the Grille Division Type to something other than Specify
            If Not Me.JoineryI.AlwaysUseCustomSpecify Then
                bDOVertChg = True
            End If
        Else
            ' We changed the Grille Division Type to Specify, or we changed one of the lefthand row of 
            ' Custom Specified values.
            If Not oChangedQ Is Nothing Then
                If oChangedQ.BackendName = "Number Wide" Then
                    bDOVertChg = True
                End If
            End If
        End If
        ' Index 0 is unused and positions run 1 to giWU. An entry with no matching question stays
        ' False.
        ReDim bDOVert(giWU)
        If bDOVertChg Then
            giLoop = 1
            ' Clears flags until the first missing question, so flags numbered past giWU are
            ' cleared too.
            Do While Not oGlass.Questions("Vertical Changed " & giLoop) Is Nothing
                oGlass.Questions("Vertical Changed " & giLoop).CurrentStringValue = "False"
                giLoop += 1
            Loop
        End If
        For giLoop = 1 To UBound(bDOVert)
            If Not oGlass.Questions("Vertical Changed " & giLoop) Is Nothing Then
                If oGlass.Questions("Vertical Changed " & giLoop).CurrentStringValue = "True" Then
                    bDOVert(giLoop) = True
                Else
                    bDOVert(giLoop) = False
                End If
            End If
        Next giLoop

        bDOHorizChg = False
        If InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Specify") <= 0 Then
            ' We changed the Grille Division Type to something other than Specify
            If Not Me.JoineryI.AlwaysUseCustomSpecify Then
                bDOHorizChg = True
            End If
        Else
            ' We changed the Grille Division Type to Specify, or we changed one of the lefthand row of Custom Specified values.
            If Not oChangedQ Is Nothing Then
                If oChangedQ.BackendName = "Number High" Then
                    bDOHorizChg = True
                End If
            End If
        End If
        ReDim bDOHoriz(giHU)
        If bDOHorizChg Then
            giLoop = 1
            Do While Not oGlass.Questions("Horizontal Changed " & giLoop) Is Nothing
                oGlass.Questions("Horizontal Changed " & giLoop).CurrentStringValue = "False"
                giLoop += 1
            Loop
        End If
        For giLoop = 1 To UBound(bDOHoriz)
            If Not oGlass.Questions("Horizontal Changed " & giLoop) Is Nothing Then
                If oGlass.Questions("Horizontal Changed " & giLoop).CurrentStringValue = "True" Then
                    bDOHoriz(giLoop) = True
                Else
                    bDOHoriz(giLoop) = False
                End If
            End If
        Next giLoop

        ' Marks the position just edited as changed, so it keeps its value and the others absorb
        ' the rest. A name like "Vertical Changed 2" also contains "Vertical", but only an exact
        ' "Vertical Specify n" name sets a flag.
        If Not oChangedQ Is Nothing Then
            ' Now, mark the Specify that we just changed.
            If InStr(oChangedQ.BackendName, "Vertical") > 0 Then
                giLoop = 1
                Do While Not oGlass.Questions("Vertical Specify " & giLoop) Is Nothing
                    If ("Vertical Specify " & giLoop) = oChangedQ.BackendName Then
                        bDOVert(giLoop) = True
                        Exit Do
                    End If
                    giLoop += 1
                Loop
            End If

            If InStr(oChangedQ.BackendName, "Horizontal") > 0 Then
                giLoop = 1
                Do While Not oGlass.Questions("Horizontal Specify " & giLoop) Is Nothing
                    If ("Horizontal Specify " & giLoop) = oChangedQ.BackendName Then
                        bDOHoriz(giLoop) = True
                        Exit Do
                    End If
                    giLoop += 1
                Loop
            End If
        End If

        sCustType = oGlass.Questions("Custom Specify Type").CurrentStringValue
        If Not oGlass.Questions("Custom Specify Direction") Is Nothing Then
            sChangeSignVert = oGlass.Questions("Custom Specify Direction").CurrentStringValue
        Else
            ' Under these circumstances, the Direction-oriented Question does not yet exist.
            ' Therefore, at this point in the processing flow, we are just using a default sign for the Custom Specified Values
            ' that is just a guess based on Daylight Opening Choice.  
            sChangeSignVert = "Left to Right, Bottom to Top"
            If sCustType = "Daylight Opening (Left to Right, Top to Bottom)" Then
                sChangeSignVert = "Left to Right, Top to Bottom"
            End If
        End If

        Select Case sCustType
            Case "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)", _
            "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)"
                'Modify to specified numwide, numhigh, bardivs for each specified range
                giNum = giWU
                ReDim gfSpecifyPos(giNum)
                For giLoop = 1 To UBound(gfSpecifyPos)
                    If giLoop = 1 Then
                        ' Prepoulate the first Daylight Opening Width value from inside the Vertical Specify Values.
                        If InStr(sCustType, "Daylight") > 0 Then
                            gfSpecifyPos(giLoop) = oGlass.Questions("Vertical Specify " & giLoop).CurrentFloatValue
                        ElseIf InStr(sCustType, "Glass") > 0 Then
                            ' Glass and Unit values become daylight widths here. The loop after
                            ' the redistribution applies the exact inverse, so changed positions
                            ' come back unaltered. Example for the first value: value 10, StartX
                            ' 2, gfRoffset 1.5, gfBarThk 1 gives 10 + 2 - 1.5 - 0.5 = 10.
                            gfSpecifyPos(giLoop) = oGlass.Questions("Vertical Specify " & giLoop).CurrentFloatValue + oGlass.StartX _
                                - gfRoffset - gfBarThk / 2
                        Else
                            gfSpecifyPos(giLoop) = oGlass.Questions("Vertical Specify " & giLoop).CurrentFloatValue + window.StartX _
                                - gfRoffset - gfBarThk / 2
                        End If
                    ElseIf giLoop = UBound(gfSpecifyPos) Then
                        ' Prepoulate the last Daylight Opening Width value from inside the Vertical Specify Values.
                        If InStr(sCustType, "Daylight") > 0 Then
                            gfSpecifyPos(giLoop) = oGlass.Questions("Vertical Specify " & giLoop).CurrentFloatValue
                        ElseIf InStr(sCustType, "Glass") > 0 Then
                            gfSpecifyPos(giLoop) = oGlass.Questions("Vertical Specify " & giLoop).CurrentFloatValue + (gfRoffset + gfglWid) _
                                - oGlass.StartX - oGlass.Width - gfBarThk / 2
                        Else
                            gfSpecifyPos(giLoop) = oGlass.Questions("Vertical Specify " & giLoop).CurrentFloatValue + (gfRoffset + gfglWid) _
                                - window.StartX - window.Width - gfBarThk / 2
                        End If
                    Else
                        ' Prepoulate the floating Daylight Opening Width values from inside the Vertical Specify Values.
                        If InStr(sCustType, "Daylight") > 0 Then
                            gfSpecifyPos(giLoop) = oGlass.Questions("Vertical Specify " & giLoop).CurrentFloatValue
                        ElseIf InStr(sCustType, "Glass") > 0 Then
                            gfSpecifyPos(giLoop) = oGlass.Questions("Vertical Specify " & giLoop).CurrentFloatValue - gfBarThk
                        Else
                            gfSpecifyPos(giLoop) = oGlass.Questions("Vertical Specify " & giLoop).CurrentFloatValue - gfBarThk
                        End If
                    End If
                Next giLoop


                gfTmp = 0
                giCnt = 0
                For giLoop = 1 To UBound(bDOVert)
                    If bDOVert(giLoop) Then
                        gfTmp += gfSpecifyPos(giLoop)
                        ' In Equal_CenterLines gfBarThk is 0, so a changed daylight width is
                        ' widened by the bar share it owns. That share is half a bar at each end
                        ' opening and a full bar in between. The result is comparable with the
                        ' centerline share computed below.
                        If Me.JoineryI.DivisionType = GP25.DivisionType.Equal_CenterLines And InStr(sCustType, "Daylight") > 0 Then
                            If giLoop = 1 Or giLoop = UBound(bDOVert) Then
                                gfTmp += Grilleapp.BarThickness / 2
                            Else
                                gfTmp += Grilleapp.BarThickness
                            End If
                        ElseIf Me.JoineryI.DivisionType = GP25.DivisionType.Equal_Daylights Then
                        End If
                        giCnt += 1
                    End If
                Next giLoop

                ' If every row has been changed, clear the changed flags and run the validation again.
                If giCnt > 1 And giCnt = giNum Then
                    ' reset bDOVert to all False
                    ReDim bDOVert(giNum)
                    For giLoop = 0 To UBound(bDOVert) - 1
                        oGlass.Questions("Vertical Changed " & giLoop + 1).CurrentStringValue = "False"
                    Next giLoop
                    ' After every flag is cleared, the nested call can mark at most the one
                    ' position named by oChangedQ, and the test above needs more than one, so this
                    ' direction does not recurse again. The nested call also runs the horizontal
                    ' pass and writes the flags back, which is why this call exits straight after
                    ' it.
                    ValidateSpecifyOptions(oGlass, oChangedQ, oPrevChangedQ)
                    Exit Sub
                End If

                ' Width left for the unchanged openings. Example: gfglWid 30, gfBarThk 1, 3
                ' openings, one changed to 10. That leaves 30 - 2 - 10 = 18, so each of the other
                ' two gets 9.
                gfTmp = gfglWid - gfBarThk * (giNum - 1) - gfTmp
                giCnt = giNum - giCnt
                ' giCnt is 0 only when every position is flagged, which can happen here only with
                ' at most one position. Nothing is redistributed then, and the division never sees
                ' zero.
                If giCnt > 0 Then
                    gfSgl = gfTmp / giCnt
                    For giLoop = 1 To UBound(bDOVert)
                        If Not bDOVert(giLoop) And UBound(gfSpecifyPos) >= giLoop Then
                            gfSpecifyPos(giLoop) = gfSgl
                        End If
                        ' adjust position relative to what Custom Specify type we have
                        If InStr(sCustType, "Daylight") > 0 Then
                            ' Converts the centerline share back to a daylight width, for
                            ' unchanged openings only. Example: width 30, bar 1, 3 openings, none
                            ' changed. The share is 10, the ends become 9.5 and the middle 9, and
                            ' 9.5 + 9 + 9.5 plus two bars is 30.
                            If Me.JoineryI.DivisionType = GP25.DivisionType.Equal_CenterLines _
                            And Not bDOVert(giLoop) Then
                                If giLoop = 1 Or giLoop = UBound(bDOVert) Then
                                    ' adjust for 1/2 bar
                                    gfSpecifyPos(giLoop) -= Grilleapp.BarThickness / 2
                                Else
                                    ' adjust for 1 bar
                                    gfSpecifyPos(giLoop) -= Grilleapp.BarThickness
                                End If
                            End If
                        ElseIf InStr(sCustType, "Glass") > 0 Then
                            If giLoop = 1 Then
                                'start position is given
                                gfSpecifyPos(giLoop) = gfSpecifyPos(giLoop) - oGlass.StartX + gfRoffset + gfBarThk / 2
                            ElseIf giLoop = UBound(bDOVert) Then
                                ' end position known too so base width is known of this
                                ' window range and check if sum of ranges is within rough
                                ' opening.
                                gfSpecifyPos(giLoop) = gfSpecifyPos(giLoop) - (gfRoffset + gfglWid) + oGlass.StartX + oGlass.Width + gfBarThk / 2
                            Else
                                ' get first bar from glass edge
                                ' since this is 1/2 daylight and just over glass
                                ' which is barthk/2 + clearance.  This is measured from
                                ' start of rough opening so adjust to start of this window
                                gfSpecifyPos(giLoop) = gfSpecifyPos(giLoop) + gfBarThk
                            End If
                        Else
                            ' Only Equal_Daylights gives gfBarThk a nonzero value, so only this
                            ' branch restores the half-bar and bar terms.
                            If Me.JoineryI.DivisionType = GP25.DivisionType.Equal_Daylights Then
                                If giLoop = 1 Then
                                    'start position is given
                                    gfSpecifyPos(giLoop) = gfSpecifyPos(giLoop) - window.StartX + gfRoffset + gfBarThk / 2
                                ElseIf giLoop = UBound(bDOVert) Then
                                    ' end position known too so base width is known of this
                                    ' window range and check if sum of ranges is within rough
                                    ' opening.
                                    gfSpecifyPos(giLoop) = gfSpecifyPos(giLoop) - (gfRoffset + gfglWid) + window.StartX + window.Width + gfBarThk / 2
                                Else
                                    ' get first bar from glass edge
                                    ' since this is 1/2 daylight and just over glass
                                    ' which is barthk/2 + clearance.  This is measured from
                                    ' start of rough opening so adjust to start of this window
                                    gfSpecifyPos(giLoop) += gfBarThk
                                End If
                            Else
                                ' gfBarThk is 0 here. No half-bar term appears, and middle values
                                ' need no change back because nothing was subtracted from them.
                                If giLoop = 1 Then
                                    'start position is given
                                    gfSpecifyPos(giLoop) = gfSpecifyPos(giLoop) - window.StartX + gfRoffset
                                ElseIf giLoop = UBound(bDOVert) Then
                                    ' end position known too so base width is known of this
                                    ' window range and check if sum of ranges is within rough
                                    ' opening.
                                    gfSpecifyPos(giLoop) = gfSpecifyPos(giLoop) - (gfRoffset + gfglWid) + window.StartX + window.Width
                                Else
                                    ' use CL to get the next bar pos
                                End If
                            End If
                        End If
                    Next giLoop
                    ' Every position is written back, changed ones included. Changed positions
                    ' only round-trip through the conversion.
                    For giLoop = 1 To UBound(gfSpecifyPos)
                        oGlass.Questions("Vertical Specify " & giLoop).CurrentFloatValue = gfSpecifyPos(giLoop)
                    Next giLoop

                End If


                'Horizontal divisions
                giNum = giHU
                ReDim gfSpecifyPos(giNum)
                For giLoop = 1 To UBound(gfSpecifyPos)
                    ' Since the server acceses the numeric database from top down, we need to compensate with a reverse 
                    ' order index, if our direction of representation is from bottom to top
                    If InStr(sChangeSignVert, "Bottom to Top") > 0 Then
                        giRow = giLoop
                    Else
                        ' giLoop picks the edge formula (1 is the start edge, the last is the far
                        ' edge), while giRow picks which stored row it applies to. With 3 rows and
                        ' Top to Bottom, giLoop 1 works on row 3.
                        giRow = UBound(gfSpecifyPos) + 1 - giLoop
                    End If

                    If giLoop = 1 Then
                        If InStr(sCustType, "Daylight") > 0 Then
                            gfSpecifyPos(giRow) = oGlass.Questions("Horizontal Specify " & giRow).CurrentFloatValue
                        ElseIf InStr(sCustType, "Glass") > 0 Then
                            gfSpecifyPos(giRow) = oGlass.Questions("Horizontal Specify " & giRow).CurrentFloatValue + oGlass.StartY _
                                - gfTopOffset - gfBarThk / 2
                        Else
                            gfSpecifyPos(giRow) = oGlass.Questions("Horizontal Specify " & giRow).CurrentFloatValue + window.StartY _
                                - gfTopOffset - gfBarThk / 2
                        End If
                    ElseIf giLoop = UBound(gfSpecifyPos) Then
                        If InStr(sCustType, "Daylight") > 0 Then
                            gfSpecifyPos(giRow) = oGlass.Questions("Horizontal Specify " & giRow).CurrentFloatValue
                        ElseIf InStr(sCustType, "Glass") > 0 Then
                            gfSpecifyPos(giRow) = oGlass.Questions("Horizontal Specify " & giRow).CurrentFloatValue _
                                + (gfTopOffset + gfglHt) - oGlass.StartY - oGlass.Height - gfBarThk / 2
                        Else
                            gfSpecifyPos(giRow) = oGlass.Questions("Horizontal Specify " & giRow).CurrentFloatValue _
                                + (gfTopOffset + gfglHt) - window.StartY - window.Height - gfBarThk / 2
                        End If
                    Else
                        ' Glass and Unit middle rows both drop one bar, so they share one branch.
                        If InStr(sCustType, "Daylight") > 0 Then
                            gfSpecifyPos(giRow) = oGlass.Questions("Horizontal Specify " & giRow).CurrentFloatValue
                        Else
                            gfSpecifyPos(giRow) = oGlass.Questions("Horizontal Specify " & giRow).CurrentFloatValue - gfBarThk
                        End If
                    End If
                Next giLoop

                gfTmp = 0
                giCnt = 0
                For giLoop = 1 To UBound(bDOHoriz)
                    If bDOHoriz(giLoop) Then
                        gfTmp += gfSpecifyPos(giLoop)
                        ' Same bar share as in the vertical pass, applied to the rows.
                        If Me.JoineryI.DivisionType = GP25.DivisionType.Equal_CenterLines And InStr(sCustType, "Daylight") > 0 Then
                            If giLoop = 1 Or giLoop = UBound(bDOHoriz) Then
                                gfTmp += Grilleapp.BarThickness / 2
                            Else
                                gfTmp += Grilleapp.BarThickness
                            End If
                        ElseIf Me.JoineryI.DivisionType = GP25.DivisionType.Equal_Daylights Then
                        End If
                        giCnt += 1
                    End If
                Next giLoop


                ' If every row has been changed, clear the changed flags and run the validation again.
                If giCnt > 1 And giCnt = giNum Then
                    ' reset bDOHoriz to all False
                    ReDim bDOHoriz(giNum)
                    For giLoop = 0 To UBound(bDOHoriz) - 1
                        oGlass.Questions("Horizontal Changed " & giLoop + 1).CurrentStringValue = "False"
                    Next giLoop
                    ValidateSpecifyOptions(oGlass, oChangedQ, oPrevChangedQ)
                    Exit Sub
                End If

                ' Same split as for the width, using gfglHt and the row count.
                gfTmp = gfglHt - gfBarThk * (giNum - 1) - gfTmp
                giCnt = giNum - giCnt
                If giCnt > 0 Then
                    gfSgl = gfTmp / giCnt
                    ' Row order here must match the fill loop above.
                    For giLoop = 1 To UBound(bDOHoriz)
                        ' Since the server acceses the numeric database from top down, we need to compensate with a reverse 
                        ' order index, if our direction of representation is from bottom to top
                        If InStr(sChangeSignVert, "Bottom to Top") > 0 Then
                            giRow = giLoop
                        Else
                            ' This must reverse exactly as the fill loop does, so that each row
                            ' gets the inverse of the edge conversion it received there.
                            giRow = UBound(bDOHoriz) + 1 - giLoop
                        End If

                        If Not bDOHoriz(giRow) And UBound(gfSpecifyPos) >= giRow Then
                            gfSpecifyPos(giRow) = gfSgl
                        End If

                        If InStr(sCustType, "Daylight") > 0 Then
                            If Me.JoineryI.DivisionType = GP25.DivisionType.Equal_CenterLines And Not bDOHoriz(giRow) Then
                                If giLoop = 1 Or giLoop = UBound(bDOHoriz) Then
                                    ' adjust for 1/2 bar
                                    gfSpecifyPos(giRow) -= Grilleapp.BarThickness / 2
                                Else
                                    ' adjust for 1 bar
                                    gfSpecifyPos(giRow) -= Grilleapp.BarThickness
                                End If
                            End If
                        ElseIf InStr(sCustType, "Glass") > 0 Then
                            If giLoop = 1 Then
                                'start position is given
                                gfSpecifyPos(giRow) = gfSpecifyPos(giRow) - oGlass.StartY + gfTopOffset + gfBarThk / 2
                            ElseIf giLoop = UBound(bDOHoriz) Then
                                ' end position known too so base width is known of this
                                ' window range and check if sum of ranges is within rough
                                ' opening.
                                gfSpecifyPos(giRow) = gfSpecifyPos(giRow) - (gfTopOffset + gfglHt) + oGlass.StartY + oGlass.Height + gfBarThk / 2
                            Else
                                ' get first bar from glass edge
                                ' since this is 1/2 daylight and just over glass
                                ' which is barthk/2 + clearance.  This is measured from
                                ' start of rough opening so adjust to start of this window
                                gfSpecifyPos(giRow) = gfSpecifyPos(giRow) + gfBarThk
                            End If
                        Else
                            If Me.JoineryI.DivisionType = GP25.DivisionType.Equal_Daylights Then
                                If giLoop = 1 Then
                                    'start position is given
                                    gfSpecifyPos(giRow) = gfSpecifyPos(giRow) - window.StartY + gfTopOffset + gfBarThk / 2
                                ElseIf giLoop = UBound(bDOHoriz) Then
                                    ' end position known too so base width is known of this
                                    ' window range and check if sum of ranges is within rough
                                    ' opening.
                                    gfSpecifyPos(giRow) = gfSpecifyPos(giRow) - (gfTopOffset + gfglHt) + window.StartY + window.Height + gfBarThk / 2
                                Else
                                    ' get first bar from glass edge
                                    ' since this is 1/2 daylight and just over glass
                                    ' which is barthk/2 + clearance.  This is measured from
                                    ' start of rough opening so adjust to start of this window
                                    gfSpecifyPos(giRow) += gfBarThk
                                End If
                            Else
                                If giLoop = 1 Then
                                    'start position is given
                                    gfSpecifyPos(giRow) = gfSpecifyPos(giRow) - window.StartY + gfTopOffset
                                ElseIf giLoop = UBound(bDOHoriz) Then
                                    ' end position known too so base width is known of this
                                    ' window range and check if sum of ranges is within rough
                                    ' opening.
                                    gfSpecifyPos(giRow) = gfSpecifyPos(giRow) - (gfTopOffset + gfglHt) + window.StartY + window.Height
                                Else
                                    ' use CL to get the next bar pos
                                End If
                            End If
                        End If
                    Next giLoop
                    For giLoop = 1 To UBound(gfSpecifyPos)
                        oGlass.Questions("Horizontal Specify " & giLoop).CurrentFloatValue = gfSpecifyPos(giLoop)
                    Next giLoop

                End If


            Case "CL Coordinates from OS Glass (Baseline)"
                '1 of the 4 baselines was modified, such as EOOG, EOIG, CLOOG, etc.
                ' and need to layout rest of bars from the centerline of the one 
                ' in oGlass.Questions("Vertical Specify " & giLoop).CurrentFloatValue
                bCustDir = True
                ' The even layout runs only when no vertical position is flagged. Any flagged
                ' position leaves every stored vertical value as it is.
                For giCounter = 1 To UBound(bDOVert)
                    If bDOVert(giCounter) Then
                        bCustDir = False
                        Exit For
                    End If
                Next giCounter

                If bCustDir Then

                    If Me.JoineryI.WideHighReference = GP25.WideHighReference.Daylight_Opening Then
                        ' With Daylight_Opening, N openings share the width less N-1 bars;
                        ' otherwise N bars leave N+1 openings. Example: width 30, bar 1, Number
                        ' Wide 2 gives 14.5 versus 28/3, about 9.33. Number Wide 0 under
                        ' Daylight_Opening makes this Single division yield Infinity rather than
                        ' throw.
                        gfTmp = (gfglWid - gfBarThk * (oGlass.Questions("Number Wide").CurrentFloatValue - 1)) / oGlass.Questions("Number Wide").CurrentFloatValue
                    Else
                        gfTmp = (gfglWid - gfBarThk * oGlass.Questions("Number Wide").CurrentFloatValue) / (oGlass.Questions("Number Wide").CurrentFloatValue + 1)
                    End If
                    ' The first value is gfTmp measured from the daylight start and re-expressed
                    ' from the glass start. Each later value adds gfTmp, and the last one also
                    ' moves its reference from the daylight's far edge to the glass's far edge.
                    oGlass.Questions("Vertical Specify 1").CurrentFloatValue = gfTmp - oGlass.StartX + gfRoffset

                    For giCounter = 2 To UBound(bDOVert)
                        If giCounter = UBound(bDOVert) Then
                            oGlass.Questions("Vertical Specify " & giCounter).CurrentFloatValue = _
                            oGlass.Questions("Vertical Specify " & giCounter - 1).CurrentFloatValue + gfTmp - (gfRoffset + gfglWid) _
                            + oGlass.StartX + oGlass.Width
                        Else
                            oGlass.Questions("Vertical Specify " & giCounter).CurrentFloatValue = _
                            oGlass.Questions("Vertical Specify " & giCounter - 1).CurrentFloatValue + gfTmp
                        End If
                    Next giCounter
                End If

                ' check horizontal to see if they are specifying the baseline
                bCustDir = True
                For giCounter = 1 To UBound(bDOHoriz)
                    If bDOHoriz(giCounter) Then
                        bCustDir = False
                        Exit For
                    End If
                Next giCounter

                If bCustDir Then

                    If Me.JoineryI.WideHighReference = GP25.WideHighReference.Daylight_Opening Then
                        ' Same opening formula as for the width, using gfglHt and Number High.
                        gfTmp = (gfglHt - gfBarThk * (oGlass.Questions("Number High").CurrentFloatValue - 1)) / oGlass.Questions("Number High").CurrentFloatValue
                    Else
                        gfTmp = (gfglHt - gfBarThk * oGlass.Questions("Number High").CurrentFloatValue) / (oGlass.Questions("Number High").CurrentFloatValue + 1)
                    End If
                    oGlass.Questions("Horizontal Specify 1").CurrentFloatValue = gfTmp - oGlass.StartY + gfTopOffset

                    For giCounter = 2 To UBound(bDOHoriz)
                        If giCounter = UBound(bDOHoriz) Then
                            oGlass.Questions("Horizontal Specify " & giCounter).CurrentFloatValue = _
                            oGlass.Questions("Horizontal Specify " & giCounter - 1).CurrentFloatValue + gfTmp - (gfTopOffset + gfglHt) _
                            + oGlass.StartY + oGlass.Height
                        Else
                            oGlass.Questions("Horizontal Specify " & giCounter).CurrentFloatValue = _
                            oGlass.Questions("Horizontal Specify " & giCounter - 1).CurrentFloatValue + gfTmp
                        End If
                    Next giCounter
                End If

            Case "CL Coordinates from OS Unit"
                '1 of the 4 baselines was modified to the CL coordinates, such as BOOU, BOIU, CLOOU, etc.
                ' and need to layout rest of bars starting from the centerline (or Daylight if Glass CL OOG)

                bCustDir = True
                For giCounter = 1 To UBound(bDOVert)
                    If bDOVert(giCounter) Then
                        bCustDir = False
                        Exit For
                    End If
                Next giCounter

                If bCustDir Then
                    If Me.JoineryI.WideHighReference = GP25.WideHighReference.Daylight_Opening Then
                        gfTmp = (gfglWid - gfBarThk * (oGlass.Questions("Number Wide").CurrentFloatValue - 1)) / oGlass.Questions("Number Wide").CurrentFloatValue
                    Else
                        gfTmp = (gfglWid - gfBarThk * oGlass.Questions("Number Wide").CurrentFloatValue) / (oGlass.Questions("Number Wide").CurrentFloatValue + 1)
                    End If
                    ' Unit positions start half a bar past the first daylight and step one
                    ' daylight plus one bar. Example: gfRoffset 2, gfTmp 9, gfBarThk 1 gives 11.5,
                    ' 21.5, 31.5.
                    oGlass.Questions("Vertical Specify 1").CurrentFloatValue = gfRoffset + gfTmp + gfBarThk / 2

                    For giCounter = 2 To UBound(bDOVert)
                        oGlass.Questions("Vertical Specify " & giCounter).CurrentFloatValue = _
                        oGlass.Questions("Vertical Specify " & giCounter - 1).CurrentFloatValue + gfTmp + gfBarThk
                    Next giCounter
                End If

                bCustDir = True
                For giCounter = 1 To UBound(bDOHoriz)
                    If bDOHoriz(giCounter) Then
                        bCustDir = False
                        Exit For
                    End If
                Next giCounter

                If bCustDir Then
                    If Me.JoineryI.WideHighReference = GP25.WideHighReference.Daylight_Opening Then
                        gfTmp = (gfglHt - gfBarThk * (oGlass.Questions("Number High").CurrentFloatValue - 1)) / oGlass.Questions("Number High").CurrentFloatValue
                    Else
                        gfTmp = (gfglHt - gfBarThk * oGlass.Questions("Number High").CurrentFloatValue) / (oGlass.Questions("Number High").CurrentFloatValue + 1)
                    End If
                    ' Same layout as the vertical Unit positions, starting from gfTopOffset.
                    oGlass.Questions("Horizontal Specify 1").CurrentFloatValue = gfTopOffset + gfTmp + gfBarThk / 2

                    For giCounter = 2 To UBound(bDOHoriz)
                        oGlass.Questions("Horizontal Specify " & giCounter).CurrentFloatValue = _
                        oGlass.Questions("Horizontal Specify " & giCounter - 1).CurrentFloatValue + gfTmp + gfBarThk
                    Next giCounter
                End If

        End Select

        ' Writing the flags back keeps the position marked from oChangedQ flagged on later calls,
        ' so later edits redistribute around it. Positions with no question are skipped.
        For giLoop = 1 To UBound(bDOVert)
            If Not oGlass.Questions("Vertical Changed " & giLoop) Is Nothing Then
                oGlass.Questions("Vertical Changed " & giLoop).CurrentStringValue = bDOVert(giLoop).ToString
            End If
        Next giLoop

        For giLoop = 1 To UBound(bDOHoriz)
            If Not oGlass.Questions("Horizontal Changed " & giLoop) Is Nothing Then
                oGlass.Questions("Horizontal Changed " & giLoop).CurrentStringValue = bDOHoriz(giLoop).ToString
            End If
        Next giLoop

    End Sub
#End Region


End Class
