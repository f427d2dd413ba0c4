' Builds a door size label of the form "width X height" from a call height and call width, once
' from plain strings and once from a Window's own answers, jamb thickness and mulling method.
' Heights 79 or 80, 84 and 95, plain or custom, map to fixed heights. Any other height keeps its
' own leading number, and height 76 snaps the width into one of four buckets. The class also adds
' sill-type heights read from the Attributes data to a frame height, timing that query with a
' performance counter. It can write every collected counter, with per-name totals, to a CSV file
' through WriteText, and it classifies product types as doors.
Imports ZALDETIA.CommonLibrary
Imports WeltaRia.VSACommon

Partial Public Class BrickmouldDimensionCalculator
    Inherits GeneratedScript_TransformLogic

    ''' <summary>
    ''' Works on strings already extracted by the caller and applies the same height and width
    ''' mapping as the final step of GetDoorSize_OldLogic, so a change to the mapping has to be made
    ''' in both places.
    ''' </summary>
    Private Function GetDoorSize_NewLogic_GetDoorSizeString(strCallHeight As String, strCallWidth As String) As String
        Dim strDoorSize As String = ""

        Try
            ' Heights "79" and "80" both become 80. A Nothing height matches no case here and
            ' falls to Case Else, where Contains throws and the Catch returns "".
            Select Case strCallHeight
                Case "79", "80", "Custom 79", "Custom Frame Height 79"
                    Select Case strCallWidth
                        ' Every listed width gives the same text as the Case Else concatenation,
                        ' so "30" and an unlisted "26" are both handled alike, giving "30 X 80"
                        ' and "26 X 80".
                        Case "12"
                            strDoorSize = "12 X 80"
                        Case "14"
                            strDoorSize = "14 X 80"
                        Case "24"
                            strDoorSize = "24 X 80"
                        Case "28"
                            strDoorSize = "28 X 80"
                        Case "30"
                            strDoorSize = "30 X 80"
                        Case "32"
                            strDoorSize = "32 X 80"
                        Case "34"
                            strDoorSize = "34 X 80"
                        Case "36"
                            strDoorSize = "36 X 80"
                        Case "42"
                            strDoorSize = "42 X 80"
                        Case Else
                            strDoorSize = strCallWidth & " X 80"
                    End Select
                Case "84", "Custom 84", "Custom Frame Height 84"
                    Select Case strCallWidth
                        Case "12"
                            strDoorSize = "12 X 84"
                        Case "14"
                            strDoorSize = "14 X 84"
                        Case "24"
                            strDoorSize = "24 X 84"
                        Case "28"
                            strDoorSize = "28 X 84"
                        Case "30"
                            strDoorSize = "30 X 84"
                        Case "32"
                            strDoorSize = "32 X 84"
                        Case "34"
                            strDoorSize = "34 X 84"
                        Case "36"
                            strDoorSize = "36 X 84"
                        Case "42"
                            strDoorSize = "42 X 84"
                        Case Else
                            strDoorSize = strCallWidth & " X 84"
                    End Select
                Case "95", "Custom 95", "Custom Frame Height 95"
                    Select Case strCallWidth
                        Case "12"
                            strDoorSize = "12 X 95"
                        Case "14"
                            strDoorSize = "14 X 95"
                        Case "24"
                            strDoorSize = "24 X 95"
                        Case "28"
                            strDoorSize = "28 X 95"
                        Case "30"
                            strDoorSize = "30 X 95"
                        Case "32"
                            strDoorSize = "32 X 95"
                        Case "34"
                            strDoorSize = "34 X 95"
                        Case "36"
                            strDoorSize = "36 X 95"
                        Case "42"
                            strDoorSize = "42 X 95"
                        Case Else
                            strDoorSize = strCallWidth & " X 95"
                    End Select
                Case Else
                    ' Keeps only the text before the first space, so "76 Custom" becomes "76"
                    ' before the bucket test below.
                    If strCallHeight.Contains(" ") Then
                        strCallHeight = Mid(strCallHeight, 1, strCallHeight.IndexOf(" "))
                    End If
                    ' For height 76 the width is snapped with Val: 29 to 34 becomes 29, 14 to 28
                    ' becomes 14, below 14 becomes 12, and 35 or more becomes 35. For example,
                    ' width "32" gives "29 X 76", and a non-numeric width gives Val 0 and so "12 X
                    ' 76".
                    If strCallHeight = "76" Then
                        Dim iAdjust As Integer = 0
                        If Val(strCallWidth) < 35 And Val(strCallWidth) >= 29 Then
                            iAdjust = 29
                        ElseIf Val(strCallWidth) < 29 And Val(strCallWidth) >= 14 Then
                            iAdjust = 14
                        ElseIf Val(strCallWidth) < 14 Then
                            iAdjust = 12
                        Else
                            iAdjust = 35
                        End If
                        strCallWidth = iAdjust.ToString
                    End If
                    strDoorSize = strCallWidth & " X " & strCallHeight
            End Select
        Catch ex As Exception
            ' Any exception yields an empty label rather than a partial one.
            Return ""
        End Try

        Return strDoorSize
    End Function

    ''' <summary>
    ''' Reads the answered Call Height and Call Width dimensions from the window and derives a width
    ''' string. For custom widths it picks the best fitting predefined width from the measured frame
    ''' or panel width. It can then force odd widths down to even ones before applying the shared
    ''' height and width mapping.
    ''' </summary>
    Private Function GetDoorSize_OldLogic(oWindow As Window, Optional ForceDownSizeForCustom As Boolean = False) As String
        Dim oDim_CallWidth As Dimension = oWindow.Dimensions("Call Width")
        Dim oDim_CallHeight As Dimension = oWindow.Dimensions("Call Height")
        Dim strDoorSize As String = ""
        ' With either dimension unanswered the result is an empty string.
        If oDim_CallHeight.CurrentAnswer Is Nothing Or oDim_CallWidth.CurrentAnswer Is Nothing Then Return strDoorSize

        Dim strCallHeight As String
        If oWindow.ProductType = ProductTypes.Transom Then
            strCallHeight = oDim_CallHeight.CurrentAnswer.DisplayName
        Else
            ' For non-transom products the last character of the display name is dropped, so a
            ' height shown with a trailing unit mark keeps just its number.
            strCallHeight = oDim_CallHeight.CurrentAnswer.DisplayName.Remove(oDim_CallHeight.CurrentAnswer.DisplayName.Length - 1)
        End If
        ' For custom frame heights the backend name is cut before its first double-quote
        ' character, leaving text such as "Custom Frame Height 79", which the height cases below
        ' match directly.
        If oDim_CallHeight.CurrentAnswer.BackendName.Contains("Custom Frame Height") Then strCallHeight = Mid(oDim_CallHeight.CurrentAnswer.BackendName, 1, InStr(oDim_CallHeight.CurrentAnswer.BackendName, """", CompareMethod.Binary) - 1)

        ' Heights containing "75 7/8", or answers with this float value, are treated as height 76
        ' and so get the width buckets in the Case Else branch.
        If strCallHeight.Contains("75 7/8") Or oDim_CallHeight.CurrentAnswer.FloatValue = -96 Then
            strCallHeight = "76"
        End If

        ' Jamb thickness starts from the frame question's answer. Any exception in the lookups is
        ' swallowed and leaves fJamb as it stood, which skips the 1.25 default.
        Dim fJamb As Single = 0
        Try
            If oWindow.QuestionGroups(qgFRAME) IsNot Nothing Then
                If oWindow.QuestionGroups(qgFRAME).Questions(qFRAME__JAMB_THICKNESS) IsNot Nothing Then
                    If oWindow.QuestionGroups(qgFRAME).Questions(qFRAME__JAMB_THICKNESS).CurrentAnswer IsNot Nothing Then
                        fJamb = oWindow.QuestionGroups(qgFRAME).Questions(qFRAME__JAMB_THICKNESS).CurrentAnswer.FloatValue
                    End If
                End If
            End If

            If oWindow.QuestionGroups(qgUNITTYPE) IsNot Nothing Then
                If oWindow.QuestionGroups(qgUNITTYPE).Questions(qUNITTYPE__MULLING_CONSTRUCTION_METHOD) IsNot Nothing Then
                    If oWindow.QuestionGroups(qgUNITTYPE).Questions(qUNITTYPE__MULLING_CONSTRUCTION_METHOD).CurrentAnswer IsNot Nothing Then
                        Select Case oWindow.QuestionGroups(qgUNITTYPE).Questions(qUNITTYPE__MULLING_CONSTRUCTION_METHOD).CurrentAnswerBackendName
                            Case "Continuous-Structural"
                            ' Box-to-box and double-jamb mulling count two jambs, so the thickness
                            ' doubles. Continuous-Structural and any other method leave it
                            ' unchanged.
                            Case "Box to Box - Modular", "Double-Jamb Continuous"
                                fJamb = fJamb * 2
                        End Select
                    End If
                End If
            End If

            ' A zero thickness, from no answer or a zero answer, falls back to 1.25.
            If fJamb = 0 Then fJamb = 1.25
        Catch
        End Try

        Dim strDWWidth As String
        ' Non-custom widths use the answer's display name as is. Custom widths are matched against
        ' the visible predefined answers.
        If Not oDim_CallWidth.CurrentAnswer.BackendName.Contains("Custom") Then
            strDWWidth = oDim_CallWidth.CurrentAnswer.DisplayName
        Else
            Dim strCallWidth As String = ""
            For Each oAnswer As Answer In oDim_CallWidth.Answers.GetVisibleAnswers
                Dim Rough_Width As Single = 0
                ' The width dimensions are tested as numbers, so a zero value counts as absent.
                ' With a panel width, non-frame products still measure from the frame width and
                ' only frames use the panel width. Without one, the frame width less one jamb
                ' thickness is used.
                If oWindow.Dimensions(qDIMENSION__PANEL_WIDTH).Value Then
                    If oWindow.BaseProductType <> ProductTypes.Frame Then
                        Rough_Width = oWindow.Dimensions(qDIMENSION__FRAME_WIDTH).Value
                    Else
                        Rough_Width = oWindow.Dimensions(qDIMENSION__PANEL_WIDTH).Value
                    End If
                ElseIf oWindow.Dimensions(qDIMENSION__FRAME_WIDTH).Value Then
                    Rough_Width = oWindow.Dimensions(qDIMENSION__FRAME_WIDTH).Value
                    Rough_Width = Rough_Width - fJamb
                End If
                ' Narrow bifold doors, at 18.75 or less, force this fixed answer key regardless of
                ' the other answers.
                If oWindow.ProductType = ProductTypes.BifoldDoor And Rough_Width <= 18.75 Then
                    strCallWidth = "14""15.25"
                ElseIf oAnswer.Visible And oAnswer.FloatValue <= Rough_Width And oAnswer.FloatValue > 0 Then
                    If strCallWidth.Length = 0 Then
                        strCallWidth = oAnswer.BackendName
                    Else
                        ' M scales the rough width for products with more than one panel width: 2
                        ' for doors and patio doors, 3 for two-panel sliders, 4 for three-panel
                        ' sliders, and 1 otherwise.
                        Dim M As Integer = 1
                        Select Case oWindow.BaseProductType
                            Case ProductTypes.Door, ProductTypes.PatioDoor
                                M = 2
                            Case ProductTypes.TwoPanelSlider
                                M = 3
                            Case ProductTypes.ThreePanelSlider
                                M = 4
                        End Select
                        Dim Jamb As Single = 0
                        If Rough_Width = 0 Then
                            Jamb = oWindow.Dimensions(qDIMENSION__FRAME_WIDTH).Value
                        Else

                            ' Example: a door with rough width 30.4 and jamb 1.25 gives CInt(30.4)
                            ' * 2 + 2.5 + 0.125 = 62.625. Any answer that fits 30.4 also passes,
                            ' so the last fitting visible answer wins.
                            Jamb = CInt(Rough_Width) * M + (fJamb * 2) + 0.125
                        End If
                        If oDim_CallWidth.Answers(oAnswer.BackendName).FloatValue <= Jamb Then
                            strCallWidth = oAnswer.BackendName
                        End If
                    End If
                End If
            Next
            ' The chosen key is turned back into its display name, and with no fitting answer the
            ' width stays "Custom", which later steps leave untouched.
            If strCallWidth.Length > 0 Then
                strDWWidth = oDim_CallWidth.Answers(strCallWidth).DisplayName
            Else
                strDWWidth = "Custom"
            End If

            ' Without internal options, a custom width whose text contains "28" is shown as 24
            ' instead.
            If strDWWidth.Contains("28") AndAlso Not IsInternalOptionsEnabled(oWindow) Then
                strDWWidth = strDWWidth.Replace("28", "24")
            End If
        End If

        If oWindow.ProductType <> ProductTypes.Transom AndAlso _
        strDWWidth <> "Custom" Then
            ' Keeps the first two characters, so a display such as 30 followed by a unit mark
            ' becomes "30". A one-character value loses its only character.
            If strDWWidth.Length >= 2 Then
                strDWWidth = strDWWidth.Remove(2)
            Else
                strDWWidth = strDWWidth.Remove(strDWWidth.Length - 1)
            End If
        End If

        'A custom window with the width downsized by 1 inch if it is an odd value.
        If ForceDownSizeForCustom AndAlso (Val(strDWWidth)) Mod 2 = 1 Then
            ' Odd widths drop by one, for example 31 becomes 30. The exceptions are 29 and 35 at
            ' height 76, which are already bucket values there. "Custom" has Val 0 and is never
            ' changed.
            Dim bSkipDownSize As Boolean = False
            If Val(strDWWidth) = 35 Then
                If Val(strCallHeight) = 76 Then bSkipDownSize = True
            End If
            If Val(strDWWidth) = 29 Then
                If Val(strCallHeight) = 76 Then bSkipDownSize = True
            End If
            If Not bSkipDownSize Then strDWWidth = (Val(strDWWidth) - 1).ToString
        End If

        ' Same mapping as GetDoorSize_NewLogic_GetDoorSizeString, including the 76 bucketing, but
        ' without its exception guard.
        Select Case strCallHeight
            Case "79", "80", "Custom 79", "Custom Frame Height 79"
                Select Case strDWWidth
                    Case "12"
                        strDoorSize = "12 X 80"
                    Case "14"
                        strDoorSize = "14 X 80"
                    Case "24"
                        strDoorSize = "24 X 80"
                    Case "28"
                        strDoorSize = "28 X 80"
                    Case "30"
                        strDoorSize = "30 X 80"
                    Case "32"
                        strDoorSize = "32 X 80"
                    Case "34"
                        strDoorSize = "34 X 80"
                    Case "36"
                        strDoorSize = "36 X 80"
                    Case "42"
                        strDoorSize = "42 X 80"
                    Case Else
                        strDoorSize = strDWWidth & " X 80"
                End Select
            Case "84", "Custom 84", "Custom Frame Height 84"
                Select Case strDWWidth
                    Case "12"
                        strDoorSize = "12 X 84"
                    Case "14"
                        strDoorSize = "14 X 84"
                    Case "24"
                        strDoorSize = "24 X 84"
                    Case "28"
                        strDoorSize = "28 X 84"
                    Case "30"
                        strDoorSize = "30 X 84"
                    Case "32"
                        strDoorSize = "32 X 84"
                    Case "34"
                        strDoorSize = "34 X 84"
                    Case "36"
                        strDoorSize = "36 X 84"
                    Case "42"
                        strDoorSize = "42 X 84"
                    Case Else
                        strDoorSize = strDWWidth & " X 84"
                End Select
            Case "95", "Custom 95", "Custom Frame Height 95"
                Select Case strDWWidth
                    Case "12"
                        strDoorSize = "12 X 95"
                    Case "14"
                        strDoorSize = "14 X 95"
                    Case "24"
                        strDoorSize = "24 X 95"
                    Case "28"
                        strDoorSize = "28 X 95"
                    Case "30"
                        strDoorSize = "30 X 95"
                    Case "32"
                        strDoorSize = "32 X 95"
                    Case "34"
                        strDoorSize = "34 X 95"
                    Case "36"
                        strDoorSize = "36 X 95"
                    Case "42"
                        strDoorSize = "42 X 95"
                    Case Else
                        strDoorSize = strDWWidth & " X 95"
                End Select
            Case Else
                If strCallHeight.Contains(" ") Then
                    strCallHeight = Mid(strCallHeight, 1, strCallHeight.IndexOf(" "))
                End If
                If strCallHeight = "76" Then
                    Dim iAdjust As Integer = 0
                    If Val(strDWWidth) < 35 And Val(strDWWidth) >= 29 Then
                        iAdjust = 29
                    ElseIf Val(strDWWidth) < 29 And Val(strDWWidth) >= 14 Then
                        iAdjust = 14
                    ElseIf Val(strDWWidth) < 14 Then
                        iAdjust = 12
                    Else
                        iAdjust = 35
                    End If
                    strDWWidth = iAdjust.ToString
                End If
                strDoorSize = strDWWidth & " X " & strCallHeight
        End Select
        Return strDoorSize
    End Function

    ''' <summary>
    ''' Adds to iHeight every AttrValue stored for the window's sill type under attribute group 10.
    ''' Each value is parsed as Single and then stored back into the Integer, so 80 plus "1.5" gives
    ''' 81.5, which rounds to 82. With no matching rows iHeight is unchanged.
    ''' </summary>
    Public Sub CalculateFrameHeightBasedOnSill(oWindow As Window, ByRef iHeight As Integer)

        Dim SILLTYPE_GQ_ID As Integer = 10
        Dim strSillType As String

        Dim strSQL As New Text.StringBuilder
        Dim oDT As DataTable = Nothing

        strSillType = oWindow.QuestionGroups(qgFRAME).Questions(qFRAME__SILL_TYPE).CurrentAnswerBackendName

        strSQL.Append("SELECT AttrValue FROM Attributes")
        strSQL.Append(" WHERE ")
        ' Single quotes in the sill type are doubled so the value stays inside the SQL string
        ' literal.
        strSQL.Append("Attr1 = '" & Replace(strSillType, "'", "''") & "'")
        strSQL.Append(" AND ")
        strSQL.Append("GroupID = " & SILLTYPE_GQ_ID)

        ' The counter may be Nothing when the window has no performance list, hence the check
        ' before Stop.
        Dim oPP As ParadigmPerformance = CreateStartPerformanceCounter(oWindow, "PK210 - SlabStyleFilterByGlassSize", "ExecuteQuery - CalculateFrameHeightBasedOnSill")
        FillAttributeDataset(strSQL.ToString(), oDT)
        If oPP IsNot Nothing Then
            oPP.Stop()
        End If

        If Not oDT Is Nothing Then
            For Each oDR As DataRow In oDT.Rows
                If Not oDR Is Nothing Then
                    iHeight += Single.Parse(oDR("AttrValue"), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture)
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' Returns an already started counter added to the parent's performance list, or Nothing when
    ''' there is no parent or list. The caller is responsible for stopping it.
    ''' </summary>
    Private Function CreateStartPerformanceCounter(oWindow As Window, strStringA As String, strStringB As String) As ParadigmPerformance

        If Not oWindow.ParentCommon Is Nothing AndAlso Not oWindow.ParentCommon.paradigmPerformanceList Is Nothing Then
            Dim pp As ParadigmPerformance = oWindow.ParentCommon.paradigmPerformanceList.AddCounter(strStringA, strStringB)
            pp.Start()
            Return pp
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Writes the parent's performance counters to a CSV file named after the first window set's
    ''' quote number, or "xxx" when none is found. Each counter is listed with a per Name and
    ''' Description summary beside it.
    ''' </summary>
    Private Sub WritePerformanceText(oW As Window)

        Dim oParadigmFrenchCommon As VSACommon = Nothing
        If Not oW.ParentCommon Is Nothing Then

            oParadigmFrenchCommon = CType(oW.ParentCommon, Global.WeltaRia.VSACommon)

        End If

        ' Nothing is written when the parent is missing, when it is not a VSACommon, or when no
        ' counters were recorded.
        If oParadigmFrenchCommon Is Nothing OrElse oParadigmFrenchCommon.paradigmPerformanceList Is Nothing OrElse oParadigmFrenchCommon.paradigmPerformanceList.Count <= 0 Then Return

        Dim PerfDirectory As String = "C:\Test\Output\"
        Dim PerfFileName As String = "xxx"

        If oParadigmFrenchCommon.WindowSets.Count > 0 Then
            If oParadigmFrenchCommon.WindowSets(0).ParentWindowGroup IsNot Nothing Then
                If oParadigmFrenchCommon.WindowSets(0).ParentWindowGroup.Quote IsNot Nothing Then
                    If Len(oParadigmFrenchCommon.WindowSets(0).ParentWindowGroup.Quote.UserQuoteNumber) > 0 Then
                        PerfFileName = oParadigmFrenchCommon.WindowSets(0).ParentWindowGroup.Quote.UserQuoteNumber
                    End If
                End If
            End If
        End If


        PerfDirectory &= "ParadigmPerformanceList " & PerfFileName & ".csv"


        ' The first write appends a blank line and doubles as a check that the file can be opened.
        ' On failure the method stops before doing any work.
        Dim Passed As Boolean = WriteText(PerfDirectory, "", True)
        If Passed = False Then Return

        ' Commas in the description are replaced by periods so it stays a single CSV field.
        passed = WriteText(PerfDirectory, Replace(oParadigmFrenchCommon.ShortDescription, ",", "."), True)

        Dim PPS() As PerformanceSummary = Nothing
        Dim PS As ParadigmPerformance

        ' Groups counters by the pair of Name and Description in first-seen order, counting them
        ' and summing their Time.
        For Each PS In oParadigmFrenchCommon.paradigmPerformanceList
            If PPS Is Nothing Then
                ReDim PPS(0)
                PPS(0).Description = PS.Description
                PPS(0).Count = 1
                PPS(0).Name = PS.Name
                PPS(0).Value = PS.Time
            Else
                Dim Add As Boolean = True
                Dim I As Integer
                For I = 0 To UBound(PPs)
                    If PPS(I).Description = PS.Description And PPS(I).Name = PS.Name Then
                        Add = False
                        Exit For
                    End If
                Next
                If Add Then
                    ReDim Preserve PPS(UBound(PPS) + 1)
                    PPS(UBound(PPS)).Description = PS.Description
                    PPS(UBound(PPS)).Count = 1
                    PPS(UBound(PPS)).Name = PS.Name
                    PPS(UBound(PPS)).Value = PS.Time
                Else
                    PPS(I).Value += PS.Time
                    PPS(I).Count += 1
                End If
            End If
        Next

        Dim CC As Integer = 0
        Dim strWrite As New Text.StringBuilder

        For Each PS In oParadigmFrenchCommon.paradigmPerformanceList
            Dim Write As String = Nothing
            ' Summaries are paired with rows by position, so row n carries summary n in the extra
            ' columns. Rows beyond the number of distinct pairs get none.
            If Not PPS Is Nothing AndAlso CC <= UBound(PPS) Then
                Write = ",," & PPS(CC).Name & "," & PPS(CC).Description & "," & PPS(CC).Count & "," & PPS(CC).Value
            End If
            strWrite.AppendLine(PS.Name & "," & PS.Description & "," & Math.Round(PS.Time, 5) & "," & PS.Created & Write)
            CC += 1
        Next

        passed = WriteText(PerfDirectory, strWrite.ToString, True)

    End Sub

    ''' <summary>
    ''' Writes text plus a line break, appending when bAppend is True and otherwise replacing the
    ''' file. Returns False instead of throwing when opening or writing fails.
    ''' </summary>
    Private Function WriteText(strFileDirName As String, text As String, Optional bAppend As Boolean = False) As Boolean
        Dim oWrite As IO.StreamWriter
        Dim bRtnValue As Boolean = True

        Try
            oWrite = New IO.StreamWriter(strFileDirName, bAppend)
            oWrite.WriteLine(text)
            oWrite.Close()
            oWrite = Nothing
        Catch
            bRtnValue = False
        End Try
        Return bRtnValue
    End Function

    ''' <summary>
    ''' Returns True only for the product types listed, which include Frame and
    ''' BathroomMedicineCabinet, and False for all others.
    ''' </summary>
    Private Function IsDoor(oProductType As ProductTypes) As Boolean
        Dim isTmpDoor As Boolean = False
        Select Case oProductType
            Case ProductTypes.Door, ProductTypes.FrenchDoor,
                ProductTypes.BathroomMedicineCabinet, ProductTypes.DoubleHungFrenchDoor,
                ProductTypes.Frame, ProductTypes.PatioDoor,
                ProductTypes.TwoPanelSlider, ProductTypes.ThreePanelSlider,
                ProductTypes.EntryDoor,
                ProductTypes.SwingDoor, ProductTypes.ChildProof,
                ProductTypes.FiberglassDoor,
                ProductTypes.BasementDoor, ProductTypes.InswingDoor,
                ProductTypes.OutswingDoor, ProductTypes.AwningDoor,
                ProductTypes.SpecialDoor, ProductTypes.BarnDoor,
                ProductTypes.FrenchPatioDoor, ProductTypes.BifoldFrenchPatioDoor,
                ProductTypes.FrenchInswingDoor, ProductTypes.FrenchOutswingDoor,
                ProductTypes.StormDoor, ProductTypes.ScreenDoor,
                ProductTypes.SlidingFrenchDoor

                isTmpDoor = True
        End Select
        Return isTmpDoor
    End Function

End Class
