' Computes brickmould sizes for door configurations and writes them into each window's Frame
' questions. SetBrickmouldDimensionCut is the entry point: it takes the overall size from the
' largest set end coordinates, notes sliders, outswing units and whether any window has a
' brickmould, then hands off to a sliding-door or entrance-door routine. The tip-to-tip helpers
' match the window's brickmould answer against a built catalog and add that entry's addons to the
' overall size. For custom sizes they annotate, unlock and clamp the questions and carry any user
' change into the cut sizes. Each method catches its own exceptions, so a failure silently ends
' that method's remaining work.
Imports System.Math
Imports System.Drawing
Imports WeltaRia
Imports WeltaRia.UtilityFunctions

Partial Public Class BrickmouldDimensionCalculator
    Inherits GeneratedScript_TransformLogic
#Region "tag strings for variables and funcitons referenced by 569, 590, and 593"
#End Region
#Region "Methods from script 590"

    ''' <summary>
    ''' Sets the tip-to-tip width and height questions for one entrance-door window from the overall
    ''' configuration size plus the selected catalog entry's addons. A STANDARD size is computed and
    ''' locked. Any other size gets a min/max range, is unlocked for editing and clamped, and any
    ''' difference from the nominal size is passed on to the cut questions.
    ''' </summary>
    Private Sub SetBrickmouldDimensionTTT_entranceDoor_performQAAdjustments(ByVal ow As Window, ByVal SelectedBM As BrickMouldEnum, ByVal ConfigurationDimensions As PointF)
        Try
            ' An empty backend name means no brickmould size is answered, so neither question is
            ' touched.
            Dim sBM As String = CSSharedFunctions.GetAnswerBackendNameBaseProduct(ow, "Frame", "Brickmould Size")

            If sBM = "" Then
                Return
            End If

            Dim QuestionBMWidth As Question = CSSharedFunctions.GetQuestion(ow, "Frame", "Brickmould Width (tip to tip)")
            Dim QuestionBMHeight As Question = CSSharedFunctions.GetQuestion(ow, "Frame", "Brickmould Height (tip to tip)")

            ' Contains is case-sensitive, so only an upper-case STANDARD in the backend name takes
            ' the fixed-size path.
            If sBM.Contains("STANDARD") Then
                If QuestionBMWidth.DisplayName.Contains("(Min") Then
                    ' Cuts the name at one character before "(Min", which drops the space that
                    ' alterQuestionDisplayNames put before the range suffix.
                    QuestionBMWidth.DisplayName = QuestionBMWidth.DisplayName.Substring(0, QuestionBMWidth.DisplayName.IndexOf("(Min") - 1)
                End If
                If QuestionBMHeight.DisplayName.Contains("(Min") Then
                    QuestionBMHeight.DisplayName = QuestionBMHeight.DisplayName.Substring(0, QuestionBMHeight.DisplayName.IndexOf("(Min") - 1)
                End If
                ' Locking keeps the user from overriding the computed standard size; the custom
                ' branch below unlocks them again.
                QuestionBMWidth.Locked = True
                QuestionBMHeight.Locked = True
                ' Matches only the upper-case substrings of the entry name; other entries get no
                ' jamb-thickness correction.
                If (SelectedBM.Name.Contains("PVC CAPPED") OrElse SelectedBM.Name.Contains("WOOD BRICKMOULD")) Then
                    Dim jambthick As Single = CSSharedFunctions.GetAnswerFloatValue(ow, "Frame", "Frame Thickness")
                    ' A negative thickness is taken as a failed lookup; the throw lands in the
                    ' outer Catch and leaves both tip-to-tip values unchanged but locked.
                    If jambthick < 0 Then
                        Throw New Exception("ERROR: Could not get the frame thickness to calculate the brickmould tip-to-tip width.")
                    End If
                    ' Each side loses the jamb thickness beyond 1.25. Example: X 36, addon 1.625,
                    ' thickness 1.5 gives 36 + 1.625 - 0.25 * 2 = 37.125.
                    QuestionBMWidth.CurrentFloatValue = ConfigurationDimensions.X + SelectedBM.WidthAddon - ((jambthick) - 1.25) * 2
                Else
                    QuestionBMWidth.CurrentFloatValue = ConfigurationDimensions.X + SelectedBM.WidthAddon
                End If
                QuestionBMHeight.CurrentFloatValue = ConfigurationDimensions.Y + SelectedBM.HeightAddon
            Else
                ' Nominal tip-to-tip size, later compared against the user's answer to find how
                ' far the cut sizes must shift.
                Dim orignfivalues As PointF = New PointF(ConfigurationDimensions.X + SelectedBM.WidthAddon, ConfigurationDimensions.Y + SelectedBM.HeightAddon)
                ' The allowed range spans from nominal minus the Min addons to nominal plus the
                ' Max addons. Example: nominal width 38.625 with MinWidthAddon 0.5 and
                ' MaxWidthAddon 0.25 gives 38.125 to 38.875.
                Dim minvalues As PointF = New PointF(ConfigurationDimensions.X + SelectedBM.WidthAddon - SelectedBM.MinWidthAddon, ConfigurationDimensions.Y + SelectedBM.HeightAddon - SelectedBM.MinHeightAddon)
                Dim maxvalues As PointF = New PointF(ConfigurationDimensions.X + SelectedBM.WidthAddon + SelectedBM.MaxWidthAddon, ConfigurationDimensions.Y + SelectedBM.HeightAddon + SelectedBM.MaxHeightAddon)
                ' Labels are refreshed before the clamp so the displayed range matches the bounds
                ' used below.
                SetBrickmouldDimensionTTT_entranceDoor_alterQuestionDisplayNames(QuestionBMWidth, QuestionBMHeight, minvalues, maxvalues)
                QuestionBMWidth.Locked = False
                QuestionBMHeight.Locked = False
                ' Clamping comes before the read-back so the cut shift is based on the limited
                ' values.
                SetBrickmouldDimensionTTT_entranceDoor_limitDimensions(QuestionBMWidth, QuestionBMHeight, minvalues, maxvalues)

                '<# Cut Dimensions
                Dim bmhwidth As Single = CSSharedFunctions.GetAnswerFloatValue(ow, "Frame", "Brickmould Width (tip to tip)")
                ' Values are read back through the answer lookup rather than the question objects
                ' held above.
                Dim bmhheight As Single = CSSharedFunctions.GetAnswerFloatValue(ow, "Frame", "Brickmould Height (tip to tip)")

                ' The difference is added to whatever the cut question already holds, so it acts
                ' as an offset, not a recomputed size. Example: nominal 38.625, answer 38.875 adds
                ' 0.25 to the cut width.
                If bmhwidth <> orignfivalues.X Then
                    Dim QuestionBMCutWidth As Question = CSSharedFunctions.GetQuestion(ow, "Frame", "Brickmould Width (Cut)")
                    ' The cut question may be absent for this window; in that case the difference
                    ' is dropped.
                    If (Not QuestionBMCutWidth Is Nothing) Then
                        QuestionBMCutWidth.CurrentFloatValue = QuestionBMCutWidth.CurrentFloatValue + (bmhwidth - orignfivalues.X)
                    End If
                End If
                If bmhheight <> orignfivalues.Y Then
                    Dim QuestionBMcutheight As Question = CSSharedFunctions.GetQuestion(ow, "Frame", "Brickmould Height (Cut)")
                    If (Not QuestionBMcutheight Is Nothing) Then
                        QuestionBMcutheight.CurrentFloatValue = QuestionBMcutheight.CurrentFloatValue + (bmhheight - orignfivalues.Y)
                    End If
                End If
                '#>
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Appends " (Min: x Max: y)" to each label that has no range yet. Once the height label
    ''' carries one, both labels are instead rebuilt with the current bounds, so repeated calls
    ''' replace the range rather than stacking it.
    ''' </summary>
    Private Sub SetBrickmouldDimensionTTT_entranceDoor_alterQuestionDisplayNames(ByVal brickmouldwidth As Question, ByVal brickmouldheight As Question, ByVal BrickmouldMinDim As PointF, ByVal BrickmouldMaxDim As PointF)
        Try
            If (Not brickmouldwidth.DisplayName.Contains("Min")) Then
                brickmouldwidth.DisplayName = brickmouldwidth.DisplayName & " " & "(Min: " & BrickmouldMinDim.X.ToString & " " & "Max: " & BrickmouldMaxDim.X.ToString & ")"
            End If
            ' The height label decides whether this is a first annotation or a refresh; a width
            ' label that already has a range is only refreshed in the Else branch.
            If (Not brickmouldheight.DisplayName.Contains("Min")) Then
                brickmouldheight.DisplayName = brickmouldheight.DisplayName & " " & "(Min: " & BrickmouldMinDim.Y.ToString & " " & "Max: " & BrickmouldMaxDim.Y.ToString & ")"
            Else
                If (brickmouldwidth.DisplayName.Contains("(")) Then
                    ' IndexOf("Min") - 2 removes the preceding " (" so the suffix can be appended
                    ' again, for example "... (Min: 38.125 Max: 38.875)".
                    brickmouldwidth.DisplayName = brickmouldwidth.DisplayName.Substring(0, brickmouldwidth.DisplayName.IndexOf("Min") - 2) & " " & "(Min: " & BrickmouldMinDim.X.ToString & " " & "Max: " & BrickmouldMaxDim.X.ToString & ")"
                End If
                If (brickmouldheight.DisplayName.Contains("(")) Then
                    brickmouldheight.DisplayName = brickmouldheight.DisplayName.Substring(0, brickmouldheight.DisplayName.IndexOf("Min") - 2) & " " & "(Min: " & BrickmouldMinDim.Y.ToString & " " & "Max: " & BrickmouldMaxDim.Y.ToString & ")"
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Clamps the tip-to-tip answers into the range. Height is forced to either bound, but width is
    ''' raised to the minimum only when it is positive.
    ''' </summary>
    Private Sub SetBrickmouldDimensionTTT_entranceDoor_limitDimensions(ByVal brickmouldwidth As Question, ByVal brickmouldheight As Question, ByVal BrickmouldMinDim As PointF, ByVal BrickmouldMaxDim As PointF)
        Try
            ' The empty first branch leaves an in-range height as it is.
            If (brickmouldheight.CurrentFloatValue >= BrickmouldMinDim.Y AndAlso brickmouldheight.CurrentFloatValue <= BrickmouldMaxDim.Y) Then
            ElseIf (brickmouldheight.CurrentFloatValue < BrickmouldMinDim.Y) Then
                brickmouldheight.CurrentFloatValue = BrickmouldMinDim.Y
            ElseIf (brickmouldheight.CurrentFloatValue >= BrickmouldMaxDim.Y) Then
                brickmouldheight.CurrentFloatValue = BrickmouldMaxDim.Y
            End If
            ' A zero or negative width is left alone, so an unentered width is not raised to the
            ' minimum; with min 38.125, 0 stays 0 while 37 becomes 38.125.
            If (brickmouldwidth.CurrentFloatValue < BrickmouldMinDim.X And brickmouldwidth.CurrentFloatValue > 0) Then
                brickmouldwidth.CurrentFloatValue = BrickmouldMinDim.X
            End If
            ' Any width above the maximum is lowered to it, whatever its sign check above did.
            If (brickmouldwidth.CurrentFloatValue > BrickmouldMaxDim.X) Then
                brickmouldwidth.CurrentFloatValue = BrickmouldMaxDim.X
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' For every window, picks the brickmould catalog (the 2023 slider list or the regular sliding
    ''' list) and applies the matching entry to the tip-to-tip questions.
    ''' </summary>
    Private Sub SetBrickmouldDimensionTTT_slidingDoor(ByRef oc As VSACommon, ByVal ConfigurationDimensions As PointF)
        Try
            ' Checked once for the whole configuration, so every window uses the same catalog.
            Dim slient As Boolean = CSSharedFunctions.DoorContainsSlider2023(oc)
            For Each s As Windowset In oc.WindowSets
                For Each owindow As Window In s.Windows
                    Dim brickmould As String = CSSharedFunctions.GetAnswerBackendName(owindow, "Frame", "Brickmould Or Nail Fin")
                    Dim bmq As Question = CSSharedFunctions.GetQuestion(owindow, "Frame", "Brickmould Size")
                    Dim ListBrickMould As List(Of BrickMouldEnum)
                    If (slient) Then
                        ListBrickMould = SetBrickmouldDimensionTTT_Slider2023_buildBMList_Inswing()
                    Else
                        ListBrickMould = SetBrickmouldDimensionTTT_slidingDoor_buildBMList()
                    End If
                    Dim selectedbrickmould As New BrickMouldEnum
                    ' With no catalog, an empty-named zero-addon entry stands in; its name is not
                    ' Nothing, so the window is still processed with the bare configuration size.
                    If (ListBrickMould Is Nothing) Then
                        selectedbrickmould = New BrickMouldEnum("", 0, 0, 0, 0)
                    Else
                        ' An exact name match ends the search. Otherwise the last entry whose name
                        ' appears inside the answer is kept, so later entries win among partial
                        ' matches.
                        For Each bmenum As BrickMouldEnum In ListBrickMould
                            If brickmould = bmenum.Name Then
                                selectedbrickmould = CType(bmenum.Clone, BrickMouldEnum)
                                Exit For
                            End If
                            If (brickmould.Contains(bmenum.Name)) Then
                                selectedbrickmould = CType(bmenum.Clone, BrickMouldEnum)
                            End If
                        Next
                    End If
                    ' Only windows for which an entry was assigned go on to the adjustments.
                    If (Not selectedbrickmould.Name Is Nothing) Then
                        SetBrickmouldDimensionTTT_slidingDoor_performQAAdjustments(owindow, selectedbrickmould, ConfigurationDimensions)
                    End If
                Next
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Writes tip-to-tip sizes for one sliding-door window. The questions are not locked or clamped
    ''' here.
    ''' </summary>
    Private Sub SetBrickmouldDimensionTTT_slidingDoor_performQAAdjustments(ByVal ow As Window, ByVal SelectedBM As BrickMouldEnum, ByVal ConfigurationDimensions As PointF)
        Try
            Dim QuestionBMWidth As Question = CSSharedFunctions.GetQuestion(ow, "Frame", "Brickmould Width (tip to tip)")
            Dim QuestionBMHeight As Question = CSSharedFunctions.GetQuestion(ow, "Frame", "Brickmould Height (tip to tip)")
            ' StartsWith is case-sensitive, so only names beginning with the upper-case text get
            ' the jamb correction.
            If (SelectedBM.Name.StartsWith("PVC BRICKMOULD")) Then
                Dim jambthick As Single = CSSharedFunctions.GetAnswerFloatValue(ow, "Frame", "Frame Thickness")
                ' Series 18 is given a thickness of 1.25, which makes the correction term zero: X
                ' 72 with addon 1.75 stays 73.75.
                If ow.SeriesID = 18 Then
                    jambthick = 1.25
                End If
                If jambthick < 0 Then
                    Throw New Exception("ERROR: Could not get the frame thickness to calculate the brickmould tip-to-tip width.")
                End If
                ' Example with thickness 1.5: 72 + 1.75 - 0.5 = 73.25.
                QuestionBMWidth.CurrentFloatValue = ConfigurationDimensions.X + SelectedBM.WidthAddon - ((jambthick) - 1.25) * 2
            Else
                QuestionBMWidth.CurrentFloatValue = ConfigurationDimensions.X + SelectedBM.WidthAddon
            End If
            QuestionBMHeight.CurrentFloatValue = ConfigurationDimensions.Y + SelectedBM.HeightAddon
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Scans all sets and windows once to gather the overall size and flags. It then dispatches
    ''' only when at least one window has a brickmould; a null configuration does nothing.
    ''' </summary>
    Public Sub SetBrickmouldDimensionCut(ByRef oc As VSACommon)
        Try
            ' The overall size is the largest EndX and EndY over all sets, starting from zero.
            ' Example: sets ending at (36, 80) and (72, 82) give (72, 82).
            Dim dims As New PointF(0, 0)
            Dim isslider As Boolean = False
            Dim isweldedpvc As Boolean = hasweldedpvcunits(oc)
            Dim hasnonrectangleshapepvc As Boolean = CSSharedFunctions.HasNonRectangleShapes(oc)
            Dim hasoutswing As Boolean = False
            Dim hasbrickmould As Boolean = False
            If oc IsNot Nothing Then
                For Each s As Windowset In oc.WindowSets
                    If s.EndX > dims.X Then
                        dims.X = s.EndX
                    End If
                    If s.EndY > dims.Y Then
                        dims.Y = s.EndY
                    End If
                    For Each owindow As Window In s.Windows
                        ' Upper-casing makes the SLIDING test case-insensitive; one sliding window
                        ' sends the whole configuration down the slider path.
                        If owindow.ProductType.ToString.ToUpper.Contains("SLIDING") Then
                            isslider = True
                        End If
                        ' One outswing window marks the whole configuration as outswing for the
                        ' entrance-door routine.
                        If (CSSharedFunctions.GetAnswerBackendName(owindow, "Unit Type", "Swing Orientation") = "OUTSWING") Then
                            hasoutswing = True
                        End If
                        Dim hasbrickmou As String = CSSharedFunctions.GetAnswerBackendName(owindow, "Frame", "Brickmould Or Nail Fin")
                        ' Empty, UNANSWERED and NONE all count as no brickmould for this window.
                        If (hasbrickmou <> "" AndAlso hasbrickmou <> "UNANSWERED" AndAlso hasbrickmou <> "NONE") Then
                            hasbrickmould = True
                        End If
                    Next
                Next
                If hasbrickmould Then
                    If isslider Then
                        SetBrickmouldDimension_slidingDoor(oc, dims)
                    Else
                        SetBrickmouldDimension_entranceDoorV2(oc, dims, hasoutswing)
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Picks a brickmould catalog from the sill answers and swing, matches the window's brickmould
    ''' answer in it, adjusts the entry for special cases and applies it to the tip-to-tip
    ''' questions.
    ''' </summary>
    Private Sub SetBrickmouldDimension_entranceDoor(ByVal oc As VSACommon, ByVal ConfigurationDimensions As PointF, ByVal IsOutswing As Boolean)
        Try
            For Each s As Windowset In oc.WindowSets
                For Each owindow As Window In s.Windows
                    Dim brickmould As String = CSSharedFunctions.GetAnswerBackendName(owindow, "Frame", "Brickmould Or Nail Fin")
                    Dim bmq As Question = CSSharedFunctions.GetQuestion(owindow, "Frame", "Brickmould Size")
                    Dim bmextwithsill As String = CSSharedFunctions.GetAnswerBackendNameBaseProduct(owindow, "Frame", "Sill Extended to sit brickmould")

                    ' Outswing units cannot choose a custom brickmould size, so that answer is
                    ' hidden.
                    If IsOutswing = True Then
                        bmq.Answers.Item("Custom Brickmould Size").Visible = False
                    End If

                    Dim ListBrickMould As List(Of BrickMouldEnum)
                    Dim sillType As String = CSSharedFunctions.GetAnswerBackendNameBaseProduct(owindow, "Frame", "Sill Type")

                    ListBrickMould = Nothing
                    ' Catalog choice depends on the sill placement answer, the sill type and the
                    ' swing. Any combination not listed leaves ListBrickMould as Nothing.
                    If bmextwithsill = "Sill extended to sit brickmould".ToUpper Then
                        If sillType = "STANDARD" Then
                            If IsOutswing Then
                                ListBrickMould = SetBrickmouldDimension_entranceDoor_buildBMList_2()
                            Else
                                If (CSSharedFunctions.GetAnswerBackendName(owindow, "Frame", "Jamb Width") = "OTHER (JAMB EXTENSION INCLUDED)") Then
                                    Dim cjow As Single = CSSharedFunctions.GetAnswerFloatValue(owindow, "Frame", "Custom Jamb Overall Width")
                                    Dim basesilldepth As String = CSSharedFunctions.GetAnswerFloatValue(owindow, "Frame", "Base Sill Depth")
                                    ' With a jamb extension, a brickmould sitting on the horn of
                                    ' the extension uses list 3 instead of list 1.
                                    If IsBMOnHornSittingOnExtension(owindow, IsOutswing) Then
                                        ListBrickMould = SetBrickmouldDimension_entranceDoor_buildBMList_3()
                                    Else
                                        ListBrickMould = SetBrickmouldDimension_entranceDoor_buildBMList_1()
                                    End If
                                Else
                                    ListBrickMould = SetBrickmouldDimension_entranceDoor_buildBMList_1()
                                End If
                            End If

                        ElseIf sillType = "LOW PROFILE SILL" Then
                            ListBrickMould = SetBrickmouldDimension_entranceDoor_buildBMList_3()

                        ElseIf sillType = "HANDICAPPED" Then
                            If IsOutswing Then
                                ListBrickMould = SetBrickmouldDimension_entranceDoor_buildBMList_7()
                            Else
                                ListBrickMould = SetBrickmouldDimension_entranceDoor_buildBMList_4()
                            End If

                        ElseIf sillType = "OUTSWING BUTT SILL" Then
                            ListBrickMould = SetBrickmouldDimension_entranceDoor_buildBMList_2()
                        End If
                    ElseIf bmextwithsill = "Brickmould flush with the ground".ToUpper Then

                        If IsOutswing Then
                            ListBrickMould = SetBrickmouldDimension_entranceDoor_buildBMList_6()
                        Else
                            ListBrickMould = SetBrickmouldDimension_entranceDoor_buildBMList_5()
                        End If
                    End If
                    Dim selectedbrickmould As New BrickMouldEnum
                    ' An unanswered sill placement with no catalog leaves the default-constructed
                    ' entry, so the Name check below decides whether anything is applied.
                    If ListBrickMould Is Nothing AndAlso bmextwithsill = "UNANSWERED" Then
                    ElseIf ListBrickMould Is Nothing Then
                        selectedbrickmould = New BrickMouldEnum("", 0, 0, 0, 0)
                    Else
                        ' An exact match stops the loop; a partial match is overwritten by any
                        ' later partial match.
                        For Each bmenum As BrickMouldEnum In ListBrickMould
                            If brickmould = bmenum.Name Then
                                selectedbrickmould = CType(bmenum.Clone, BrickMouldEnum)
                                Exit For
                            ElseIf brickmould.Contains(bmenum.Name) Then
                                selectedbrickmould = CType(bmenum.Clone, BrickMouldEnum)
                            End If
                        Next
                    End If
                    ' Special-case adjustment runs before the QA step so the questions receive the
                    ' adjusted addons.
                    If (Not selectedbrickmould.Name Is Nothing) Then
                        selectedbrickmould = SetBrickmouldDimension_entranceDoor_adjustForSpecialCases(selectedbrickmould, owindow, IsOutswing)
                        SetBrickmouldDimension_entranceDoor_performQAAdjustments(owindow, selectedbrickmould, ConfigurationDimensions)
                    End If
                Next
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Derives the cut sizes of each entrance-door window from its tip-to-tip answers. The cut
    ''' width copies the tip-to-tip width, and the cut height subtracts the sill height at the jamb
    ''' end.
    ''' </summary>
    Private Sub SetBrickmouldDimension_entranceDoorV2(ByVal oc As VSACommon, ByVal ConfigurationDimensions As PointF, ByVal IsOutswing As Boolean)
        Try
            For Each s As Windowset In oc.WindowSets
                For Each owindow As Window In s.Windows
                  ' The per-window Try lets one failing window be skipped while the rest are still
                  ' processed.
                  Try
                    Dim brickmouldOrnailfin As String = CSSharedFunctions.GetAnswerBackendName(owindow, "Frame", "Brickmould Or Nail Fin")
                    Dim bmq As Question = CSSharedFunctions.GetQuestion(owindow, "Frame", "Brickmould Size")
                    Dim bmextwithsill As String = CSSharedFunctions.GetAnswerBackendNameBaseProduct(owindow, "Frame", "Sill Extended to sit brickmould")

                    ' Outswing units cannot choose a custom brickmould size, so that answer is
                    ' hidden.
                    If IsOutswing = True Then
                        bmq.Answers.Item("Custom Brickmould Size").Visible = False
                    End If
                    Dim sillType As String = CSSharedFunctions.GetAnswerBackendNameBaseProduct(owindow, "Frame", "Sill Type")
                    Dim ListBrickMould As List(Of BrickMouldEnum) = Nothing
                    Dim BrickMould_SillHeight_AtJambEnd As Single = 0

                    ' Only an extended sill sets a sill height; every other answer keeps it at 0,
                    ' so the cut height equals the tip-to-tip height.
                    If bmextwithsill = "Sill extended to sit brickmould".ToUpper Then
                        BrickMould_SillHeight_AtJambEnd = SetBrickmouldDimension_entranceDoor_Calculate_SillHeight_At_JambEnd(owindow, IsOutswing)

                    ElseIf bmextwithsill = "Brickmould flush with the ground".ToUpper Then
                        If IsOutswing Then
                        End If
                    End If
                    Dim BrickmouldCut_Width_Question As Question = CSSharedFunctions.GetQuestion(owindow, "Frame", "Brickmould Width (Cut)")
                    Dim BrickmouldCut_Height_Q As Question = CSSharedFunctions.GetQuestion(owindow, "Frame", "Brickmould Height (Cut)")
                    ' Cut sizes are locked because they are derived here, not entered by the user.
                    BrickmouldCut_Width_Question.Locked = True
                    BrickmouldCut_Height_Q.Locked = True
                    Dim BrickmouldTTT_Height_Q As Question = CSSharedFunctions.GetQuestion(owindow, "Frame", "Brickmould Height (tip to tip)")
                    Dim BrickmouldTTT_Width_Q As Question = CSSharedFunctions.GetQuestion(owindow, "Frame", "Brickmould Width (tip to tip)")
                    ' Example: tip-to-tip height 82.5 with a sill height of 1.25 gives a cut
                    ' height of 81.25.
                    BrickmouldCut_Height_Q.CurrentFloatValue = BrickmouldTTT_Height_Q.CurrentFloatValue - BrickMould_SillHeight_AtJambEnd
                    BrickmouldCut_Width_Question.CurrentFloatValue = BrickmouldTTT_Width_Q.CurrentFloatValue
                  Catch ex As Exception
                  End Try
                Next
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds the entrance-door catalog used for the standard sill and some jamb-extension cases.
    ''' Each entry holds a display name followed by four numbers. The result is returned As Object
    ''' and converted to List(Of BrickMouldEnum) by the caller.
    ''' </summary>
    Private Function SetBrickmouldDimension_entranceDoor_buildBMList_1() As Object
        Try
            Dim ListBrickMould As New List(Of BrickMouldEnum)
            ' Kept at 0, so the added tttvalue does not change any entry's numbers.
            Dim tttvalue As Single = 0
            ListBrickMould.Add(New BrickMouldEnum("PVC Brickmould, Ext Sill 1 1/4""", 1.75, 0 + tttvalue, 0, 0))
            ListBrickMould.Add(New BrickMouldEnum("PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""", 1.75, 0 + tttvalue, 0, 0))
            ListBrickMould.Add(New BrickMouldEnum("PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""", 1.75, 0 + tttvalue, 0, 0))
            ListBrickMould.Add(New BrickMouldEnum("Wood Brickmould, 1 1/2""", 1.625, -0.125 + tttvalue, 0.5, 0.25))
            ListBrickMould.Add(New BrickMouldEnum("PVC Capped Wood Brickmould, 1 1/2""", 1.625, -0.125 + tttvalue, 0.5, 0.25))
            ListBrickMould.Add(New BrickMouldEnum("Wood Brickmould, Ext Sill 1 1/4""", 2.125, 0.3125 + tttvalue, 0.5, 0.25))
            ListBrickMould.Add(New BrickMouldEnum("PVC Capped Wood Brickmould, Ext Sill 1 1/4""", 2.125, 0.3125 + tttvalue, 0.5, 0.25))
            ListBrickMould.Add(New BrickMouldEnum("2"" Wood Brickmould", 2.625, 0.375 + tttvalue, 0.5, 0.25))
            ListBrickMould.Add(New BrickMouldEnum("PVC Capped Wood Brickmould, Ext Sill 2""", 2.625, 0.375 + tttvalue, 0.5, 0.25))
            ListBrickMould.Add(New BrickMouldEnum("Special BM for Shapes", 2.5, 1.25, 0, 0))
            ListBrickMould.Add(New BrickMouldEnum("Contour PVC Capped Wood Brickmould 2""", 2.625, 0.375 + tttvalue, 0.5, 0.25))
            ListBrickMould.Add(New BrickMouldEnum("Contour Wood Brickmould 2""", 2.625, 0.375 + tttvalue, 0.5, 0.25))
            ' Entry order matters: the matching loop keeps the last partial name match, so later
            ' entries take precedence.
            ListBrickMould.Add(New BrickMouldEnum("Mastergrain Textured Brickmould", 2.625, 0.375 + tttvalue, 0.5, 0.25))

            Return ListBrickMould
        Catch ex As Exception
            ' On failure an empty list is returned instead of Nothing, so callers take the
            ' matching path, find no entry and skip the window.
            Return New List(Of BrickMouldEnum)
        End Try
    End Function


#End Region

End Class
