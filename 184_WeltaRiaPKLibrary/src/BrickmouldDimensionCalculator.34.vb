' Decides which boring (hole) options a door can offer. It hides bore-requirement answers whose
' deadbolt would run into the glass cut-out, and limits the choices on narrow slabs. It also
' checks whether textured glass, outswing and primed finish are available. Slab width, glass
' position and size, handle position and deadbolt offset are each worked out by a helper from the
' window's answers and dimensions. The two Public Subs compare or limit those values and then
' change answer visibility or add limitation errors on the window's ParentCommon. Each helper
' catches its own exceptions and returns zero or False.
Imports WeltaRia
Imports System.Drawing
Imports ZALDETIA.CommonLibrary
Partial Public Class BrickmouldDimensionCalculator
    Inherits GeneratedScript_TransformLogic
#Region " Constants "
#End Region

    ''' <summary>
    ''' Only hides bore-requirement answers and never shows them again, so answers hidden by an
    ''' earlier call stay hidden unless other code resets them. Each exception is swallowed, so a
    ''' failure part-way leaves some answers filtered and others not. For product types not listed
    ''' in the Select Case, nothing changes.
    ''' </summary>
    Public Sub BoringRestriction(ByVal oWindow As WeltaRia.Window)
        Try

            If Not oWindow Is Nothing Then
                Select Case oWindow.ProductType
                    Case ProductTypes.AmSteel
                    Case ProductTypes.FiberglassA40
                    Case ProductTypes.MtlUtilitySteel
                    Case ProductTypes.MtlUtilityFiberglass
                    Case ProductTypes.SatinGlideSteel
                    Case ProductTypes.SatinGlideFiberglass
                    Case Else
                        Exit Sub
                End Select
                ' Both the hardware group and the bore-requirements question must exist. Otherwise
                ' nothing is filtered, and the semi-active question is left alone too.
                If Not oWindow.QuestionGroups(qgHARDWARE) Is Nothing Then
                    If Not oWindow.QuestionGroups(qgHARDWARE).Questions(qHARDWARE__BORE_REQUIREMENTS) Is Nothing Then

                        Dim SlabWidth As Double = GetSlabWidth(oWindow)
                        Dim oDoorPanelQG As QuestionGroup = oWindow.QuestionGroups(qgDOORPANEL)

                        ' X is the glass cut-out's left offset and Y its top offset. Both are in
                        ' the same units as the slab width.
                        Dim oGlassLocation As PointF = BoringRestriction_2_CalculateGlassLocation(oWindow, SlabWidth)


                        ' Gives the glass bottom edge measured on the same axis as the handle
                        ' height: the glass top offset plus the glass height plus 2. If parsing
                        ' fails it returns 0, and then no answer can pass the height tests below.
                        Dim GlassHeight As Double = BoringRestriction_3_GetGlassHeight(oWindow, oGlassLocation.Y)


                        ' X is the handle backset from the slab edge and Y is the handle height.
                        ' Both of the tests below use these.
                        Dim oHandleLocation As PointF = BoringRestriction_4_GetHandleLocation(oWindow)

                        Dim HandleCenterLeftLocation As Double = oHandleLocation.X
                        Dim HandleCenterTopLocation As Double = oHandleLocation.Y

                        ' Spacing assumed for the handle on its own. The second test uses it so
                        ' that even an answer with a small or no deadbolt is hidden when the
                        ' handle bore itself reaches the glass.
                        Dim CustomDeadBoltRequirement As Double = 2.125

                        Dim oHardwareQG As QuestionGroup = oWindow.QuestionGroups(qgHARDWARE)

                        Dim qBoreRequirement As Question = oHardwareQG.Questions(qHARDWARE__BORE_REQUIREMENTS)
                        Dim oSemiActivePanelBoreRequirement As Question = oHardwareQG.Questions("Semi Active Panel Bore Requirements")

                        For Each oA As Answer In qBoreRequirement.Answers
                            ' X is the deadbolt centre spacing (0 for no-deadbolt and custom
                            ' answers) and Y is the deadbolt top, derived from the handle height.
                            ' The value names below call them width and height.
                            Dim DeadboltLocation As PointF = BoringRestriction_5_GetDeadBoltLocation(oA, HandleCenterTopLocation)


                            Dim DeadboltWidth As Double = DeadboltLocation.X
                            Dim DeadboltHeight As Double = DeadboltLocation.Y
                            ' Hides the answer when the deadbolt top is above the glass bottom and
                            ' half the spacing plus the backset passes the glass left edge.
                            ' Example: spacing 2.125 with backset 2.75 gives 3.8125, so it
                            ' overlaps a cut-out starting at 3.5.
                            If DeadboltHeight < GlassHeight AndAlso _
                               DeadboltWidth / 2 + HandleCenterLeftLocation > oGlassLocation.X Then
                                qBoreRequirement.Answers.Item(oA.BackendName).Visible = False
                            ElseIf HandleCenterTopLocation < GlassHeight AndAlso _
                                   CustomDeadBoltRequirement / 2 + HandleCenterLeftLocation > oGlassLocation.X Then
                                qBoreRequirement.Answers.Item(oA.BackendName).Visible = False
                            End If
                        Next

                        'Filter the Semi Active Panels
                        If Not oSemiActivePanelBoreRequirement Is Nothing AndAlso _
                           oSemiActivePanelBoreRequirement.Visible AndAlso _
                           Not qBoreRequirement.CurrentAnswer Is Nothing Then
                            ' The semi-active panel is narrowed to unanswered, the single-hole
                            ' no-deadbolt option, custom, and whatever the active panel currently
                            ' uses. This keeps both panels' borings consistent.
                            oSemiActivePanelBoreRequirement.HideAllAnswers()
                            oSemiActivePanelBoreRequirement.Answers.SetVisible(True, "Unanswered")
                            oSemiActivePanelBoreRequirement.Answers.SetVisible(True, "1 hole 2 1/8"" - No deadbolt")
                            oSemiActivePanelBoreRequirement.Answers.SetVisible(True, qBoreRequirement.CurrentAnswerBackendName)
                            oSemiActivePanelBoreRequirement.Answers.SetVisible(True, "Custom")
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Works out the glass cut-out's top-left corner from the glass size, slab width and slab
    ''' style. Any visible cut-out location questions replace the computed values. On any exception
    ''' it returns (0, 0).
    ''' </summary>
    Private Function BoringRestriction_2_CalculateGlassLocation(ByVal oWindow As WeltaRia.Window, ByVal SlabWidth As Double)
        Try
            Dim nLeftLocation As Double = 0
            Dim nTopLocation As Single = 0.0


            Dim oDoorPanelQG As QuestionGroup = oWindow.QuestionGroups(qgDOORPANEL)
            Dim qGlassSize As Question = oDoorPanelQG.Questions(qDOORPANELGLASSSIZE)

            ' cleanGlassSizeAnswer normalises the current glass-size answer before the width is
            ' parsed from it.
            Dim DoorGlassSizeAnswer As String = cleanGlassSizeAnswer(qGlassSize.CurrentAnswer.ToString)

            Dim nGlassWidth As Double = BoringRestriction_2_CalculateLeftGlassLocation_GetGlassWidth(DoorGlassSizeAnswer, oDoorPanelQG)

            nLeftLocation = 0.0
            'Check if Glass is Fullsize
            If nGlassWidth > 9 Or _
                DoorGlassSizeAnswer = "7 x 18" Or DoorGlassSizeAnswer = "7 1/2 x 18 1/2" Or DoorGlassSizeAnswer = "8 x 42" Then
                ' Wide glass, or one of the three listed sizes, is centred on the slab with a 1
                ' inch shift. Example: slab 35.75 and glass 22 gives 17.875 - 11 - 1 = 5.875.
                nLeftLocation = SlabWidth / 2 - nGlassWidth / 2 - 1
            Else
                ' Narrower glass is set off centre. Example for a NARROW steel slab of 35.75 with
                ' glass 7.5: 35.75 - (17.875 - 1.5 - 7.5 - 1) = 27.875. Any other slab style uses
                ' 2.5 in place of 1.5, which gives 28.875.
                If CSSharedFunctions.GetAnswerBackendName(oWindow, qgDOORPANEL, qDOORPANELSTEELSLAB).Contains("NARROW") Then
                    nLeftLocation = SlabWidth - (SlabWidth / 2 - 1.5 - nGlassWidth - 1)
                Else
                    nLeftLocation = SlabWidth - (SlabWidth / 2 - 2.5 - nGlassWidth - 1)
                End If
            End If
            ' On slabs under 29.75 wide, glass of 17 or more is pinned at 3.5 from the edge,
            ' whatever the branch above computed.
            If SlabWidth < 29.75 Then
                If nGlassWidth >= 17 Then
                    nLeftLocation = 3.5
                End If
            End If

            'This will always overwrite any of the above, so if the user
            'wants something different so be it.
            Dim qGlassLeftLocation As Question = oDoorPanelQG.Questions("Cut-Out Location from left edge of slab")
            If Not qGlassLeftLocation Is Nothing AndAlso _
               qGlassLeftLocation.Visible Then
                ' The user's left-edge value is reduced by 2, which puts it in the same offset
                ' frame as the computed values above.
                nLeftLocation = qGlassLeftLocation.CurrentFloatValue - 2
            End If

            ' Default top offset when the top-edge cut-out question is missing or hidden.
            nTopLocation = 5

            Dim Q_BackSet As Question = oDoorPanelQG.Questions("Cut-Out Location from Top edge of slab")
            If Not Q_BackSet Is Nothing Then
                If Q_BackSet.Visible = True Then
                    nTopLocation = Q_BackSet.CurrentFloatValue
                End If
            End If

            Return New PointF(nLeftLocation, nTopLocation)

        Catch ex As Exception
            Return New PointF(0, 0)
        End Try
    End Function
    ''' <summary>
    ''' Parses the width (the part before " x ") from a glass size such as "7 1/2 x 18 1/2". It
    ''' splits off the whole number, adds any fraction, and gives 7 + 1/2 = 7.5. A visible
    ''' custom-width question replaces the parsed value. Text without " x " leaves the width at 0
    ''' unless the custom question applies.
    ''' </summary>
    Private Function BoringRestriction_2_CalculateLeftGlassLocation_GetGlassWidth(ByVal oGlassSize As String, ByVal oDoorPanelQG As QuestionGroup)
        Try
            Dim nGlassWidth As Double
            'SCR #93012 - Using Split to separate string into an array
            If oGlassSize.Contains(" x ") Then
                'Set Array[0] to Width
                'Set Array[1] to the rest of string
                Dim GlassDimensions As String() = Split(oGlassSize, " x ")

                Dim GlassWidth As String = GlassDimensions(0).Trim()

                Dim arrGlassWidth As String() = Split(GlassWidth, " ")
                If UBound(arrGlassWidth) = 0 Then
                    nGlassWidth = Val(arrGlassWidth(0))
                End If
                ' A fraction must be written as numerator/denominator after a single space. A
                ' second word without "/" throws on arrHeight(1), and the Catch then returns 0.
                If UBound(arrGlassWidth) > 0 Then
                    Dim arrHeight As String() = Split(arrGlassWidth(1).Trim, "/")
                    Dim iFirst As String = arrHeight(0)
                    Dim iSecond As String = arrHeight(1)
                    nGlassWidth = (Val(arrGlassWidth(0)) + (Val(iFirst) / Val(iSecond)))
                End If
            End If

            ' Checked after parsing, so a visible custom width always wins over the size text.
            Dim qGlassCustomWidth As Question = oDoorPanelQG.Questions(qDOORPANEL__CUSTOM_DOOR_GLASS_WIDTH)
            If Not qGlassCustomWidth Is Nothing AndAlso qGlassCustomWidth.Visible Then
                nGlassWidth = qGlassCustomWidth.CurrentFloatValue
            End If

            Return nGlassWidth
        Catch ex As Exception
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Parses the height (the part after " X ", which is matched in capitals here) with the same
    ''' whole-plus-fraction rule as the width parser. A visible custom height replaces it. The
    ''' result is the glass bottom position: height + top offset + 2. Example: 36 + 5 + 2 = 43.
    ''' </summary>
    Private Function BoringRestriction_3_GetGlassHeight(ByVal oWindow As WeltaRia.Window, ByVal oGlassTopLocation As Single)
        Try
            Dim dHeight As Double = 0.0
            Dim qDoorGlassHeight As String = cleanGlassSizeAnswer(CSSharedFunctions.GetAnswerBackendName(oWindow, qgDOORPANEL, qDOORPANELGLASSSIZE))

            If qDoorGlassHeight.Contains(" X ") Then

                Dim DoorGlassSizeDimensions As String() = Split(qDoorGlassHeight, " X ")

                Dim DoorGlassHeight As String = DoorGlassSizeDimensions(1).Trim()

                Dim arrDoorGlassSize As String() = Split(DoorGlassHeight, " ")

                If UBound(arrDoorGlassSize) = 0 Then
                    dHeight = Val(arrDoorGlassSize(0))
                End If
                If UBound(arrDoorGlassSize) > 0 Then
                    Dim arrHeight As String() = Split(arrDoorGlassSize(1).Trim, "/")
                    Dim iFirst As String = arrHeight(0)
                    Dim iSecond As String = arrHeight(1)
                    dHeight = (Val(arrDoorGlassSize(0)) + (Val(iFirst) / Val(iSecond)))
                End If
            End If

            Dim oDoorPanelQG As QuestionGroup = oWindow.QuestionGroups(qgDOORPANEL)
            Dim qGlassCustomHeight As Question = oDoorPanelQG.Questions(qDOORPANEL__CUSTOM_DOOR_GLASS_HEIGHT)
            If Not qGlassCustomHeight Is Nothing AndAlso qGlassCustomHeight.Visible Then
                dHeight = qGlassCustomHeight.CurrentFloatValue
            End If

            ' Adds the top offset and a 2 inch margin. This turns the glass height into a position
            ' that can be compared with the deadbolt top in BoringRestriction.
            dHeight = dHeight + oGlassTopLocation + 2

            Return dHeight
        Catch ex As Exception
            Return 0
        End Try
    End Function
    ''' <summary>
    ''' Returns (backset, height) for the handle bore. The height comes from the bore-height answer:
    ''' bottom-referenced standard, plain standard, unanswered, or a custom value. The backset comes
    ''' from the backset answer's text.
    ''' </summary>
    Private Function BoringRestriction_4_GetHandleLocation(ByVal oWindow As WeltaRia.Window)
        Try
            'Get the Handle Location value
            Dim InnerHandle_Top_Location As Double = 0.0
            Dim InnerHandle_L1_Location As Double = 0.0
            Dim qBoreHeight As Question = oWindow.QuestionGroups(qgHARDWARE).Questions(qHARDWARE__BORE_HEIGHT)
            Dim qBoreHeightBackendName As String = CSSharedFunctions.GetAnswerBackendName(oWindow, qgHARDWARE, qHARDWARE__BORE_HEIGHT)

            If qBoreHeightBackendName <> "" Then
                ' The literal is upper-cased before the search, so this branch only matches a
                ' backend name already in capitals. Example: slab height 80 gives 80 - 33.125 =
                ' 46.875.
                If qBoreHeightBackendName.Contains("Standard Height From Bottom".ToUpper) Then
                    InnerHandle_Top_Location = GetRealSlabHeight(oWindow) - 33.125
                ElseIf qBoreHeightBackendName.Contains("STANDARD") Or _
                       qBoreHeightBackendName.Contains("UNANSWERED") Then
                    InnerHandle_Top_Location = 45.875
                Else
                    ' Any other answered option is treated as custom and reads the custom bore
                    ' height value.
                    InnerHandle_Top_Location = CSSharedFunctions.GetAnswerFloatValue(oWindow, qgHARDWARE, qHARDWARE__CUSTOM_BORE_HEIGHT)
                End If
            Else
                InnerHandle_Top_Location = 45.875
            End If

            Dim qBackSet As Question = oWindow.QuestionGroups(qgHARDWARE).Questions(qHARDWARE__BORE_BACKSET)
            Dim qBackSetBackendName As String = CSSharedFunctions.GetAnswerBackendName(oWindow, qgHARDWARE, qHARDWARE__BORE_BACKSET)

            If qBackSetBackendName <> "" Then
                ' Only the two listed backsets are recognised. Any other non-empty answer leaves
                ' the backset at 0.0, and an empty name defaults to 2.75.
                If qBackSetBackendName.Contains("2 3/8") Then
                    InnerHandle_L1_Location = 2.375
                ElseIf qBackSetBackendName.Contains("2 3/4") Then
                    InnerHandle_L1_Location = 2.75
                End If
            Else
                InnerHandle_L1_Location = 2.75
            End If

            Return New PointF(InnerHandle_L1_Location, InnerHandle_Top_Location)
        Catch ex As Exception
            Return New PointF(0, 0)
        End Try
    End Function
    ''' <summary>
    ''' Finds the deadbolt spacing and top position for one bore-requirement answer. The top is the
    ''' handle height minus the answer's FloatValue minus half the spacing. Example: handle 45.875,
    ''' spacing 2.125 and FloatValue 5.5 give 45.875 - 5.5 - 1.0625 = 39.3125.
    ''' </summary>
    Private Function BoringRestriction_5_GetDeadBoltLocation(ByVal oA As Answer, ByVal oHandleCenterLocation As Double)
        Try
            Dim DeadBoltDiameter As Double = 0.0
            Dim DeadBoltCenter As Double = 0.0
            Dim DeadBoltTopLocation As Double = 0.0

            ' Checked first because answer text such as "1 hole 2 1/8" - No deadbolt" also
            ' contains "2 1/8". This order keeps such answers at zero offset, which puts the
            ' deadbolt top at the handle height.
            If oA.ToString.ToUpper.Contains("NO DEADBOLT") Then
                'OK

            ElseIf oA.ToString.ToUpper.Contains("1 1/2") Then
                DeadBoltCenter = 1.5
                DeadBoltDiameter = oA.FloatValue
            ElseIf oA.ToString.ToUpper.Contains("2 1/8") Then
                DeadBoltCenter = 2.125
                DeadBoltDiameter = oA.FloatValue
            ElseIf oA.ToString.ToUpper.Contains("CUSTOM") Then
                ' Custom answers take the same zero values as no-deadbolt answers, so only the
                ' handle position decides whether they are hidden.
                DeadBoltCenter = 0.0
                DeadBoltDiameter = 0.0
            End If

            DeadBoltTopLocation = oHandleCenterLocation - DeadBoltDiameter - DeadBoltCenter / 2
            Return New PointF(DeadBoltCenter, DeadBoltTopLocation)
        Catch ex As Exception
            Return New PointF(0, 0)
        End Try
    End Function

    ''' <summary>
    ''' Rules for narrow slabs. It works out the handle height and adds one "Boring" hard-stop
    ''' limitation if the height is out of range. It also shows only the no-deadbolt and 1 5/8" - 3
    ''' 1/4" CC bore answers unless internal options are enabled, and aligns the semi-active panel
    ''' the same way BoringRestriction does.
    ''' </summary>
    Public Sub BoringRestrictionsNarrow(ByVal oWindow As WeltaRia.Window)
        Try


            If Not oWindow Is Nothing Then
                Select Case oWindow.ProductType
                    Case ProductTypes.AmSteel
                    Case ProductTypes.FiberglassA40
                    Case ProductTypes.MtlUtilitySteel
                    Case ProductTypes.MtlUtilityFiberglass
                    Case ProductTypes.SatinGlideSteel
                    Case ProductTypes.SatinGlideFiberglass
                    Case Else
                        Exit Sub
                End Select
                ' Never set to True in this sub. Because And binds tighter than Or, the range test
                ' below flags only heights above 47.125.
                Dim bIsPreventive As Boolean = False
                If Not oWindow.QuestionGroups(qgHARDWARE) Is Nothing Then
                    If Not oWindow.QuestionGroups(qgHARDWARE).Questions(qHARDWARE__BORE_REQUIREMENTS) Is Nothing Then

                        Dim oHardwareQG As QuestionGroup = oWindow.QuestionGroups(qgHARDWARE)

                        Dim qInnerHandleHeight As Question = oHardwareQG.Questions(qHARDWARE__CUSTOM_BORE_HEIGHT)
                        Dim qInnerHandlebackSet As Question = oHardwareQG.Questions(qHARDWARE__BORE_BACKSET)
                        Dim qBoreRequirement As Question = oHardwareQG.Questions(qHARDWARE__BORE_REQUIREMENTS)
                        Dim qBoreHeight As Question = oHardwareQG.Questions(qHARDWARE__BORE_HEIGHT)
                        Dim dHandleHeight As Double = 0.0

                        ' Unlike the handle-location helper, this branch adds a NARROW bore-height
                        ' option fixed at 47.125. It also matches the bottom-referenced text with
                        ' its original casing, not in capitals.
                        If qBoreHeight.CurrentAnswerBackendName Is Nothing Then
                            dHandleHeight = 45.875
                        Else
                            If qBoreHeight.CurrentAnswerBackendName.Contains("Standard Height From Bottom") Then
                                dHandleHeight = GetRealSlabHeight(oWindow) - 33.125
                            ElseIf qBoreHeight.CurrentAnswerBackendName.ToUpper.Contains("NARROW") Then 'SCR 79381
                                dHandleHeight = 47.125
                            ElseIf qBoreHeight.CurrentAnswerBackendName.ToUpper.Contains("STANDARD") Or _
                                   qBoreHeight.CurrentAnswerBackendName.ToUpper.Contains("UNANSWERED") Then
                                dHandleHeight = 45.875
                            Else
                                dHandleHeight = qInnerHandleHeight.CurrentFloatValue
                            End If
                        End If

                        Dim Message As String = ""
                        If dHandleHeight < 44.125 And bIsPreventive Or _
                            dHandleHeight > 47.125 Then
                            Dim LimitationError = New Limitations
                            LimitationError.Location = "Boring"
                            LimitationError.LimitationLevel = LimitationLevels.HardStop
                            LimitationError.LimitationType = LimitationTypes.Other
                            LimitationError.ReferenceToSource = qInnerHandleHeight
                            Dim LimitErrorExists As Boolean = False
                            ' At most one "Boring" limitation is added per ParentCommon. An
                            ' existing entry with that Location, whatever it came from, stops
                            ' another being added.
                            For Each LErrors As Limitations In oWindow.ParentCommon.LimitationErrors
                                If LErrors.Location = "Boring" Then
                                    LimitErrorExists = True
                                End If
                            Next
                            If LimitErrorExists = False Then
                                ' In debug mode, two entries are added, one French and one
                                ' English, and each is a separate Limitations object. Otherwise
                                ' one entry is added, with its message picked by the language
                                ' checks.
                                If oWindow.ParentCommon.DebugMode Then
                                    LimitationError.Message = ("Un panneau étroit peut accepter un perçage d'une hauteur entre 44.125 et 47.125 seulement.")
                                    oWindow.ParentCommon.LimitationErrors.Add(LimitationError)
                                    LimitationError = New Limitations
                                    LimitationError.Location = "Boring"
                                    LimitationError.LimitationLevel = LimitationLevels.HardStop
                                    LimitationError.LimitationType = LimitationTypes.Other
                                    LimitationError.ReferenceToSource = qInnerHandleHeight

                                    LimitationError.Message = ("A Narrow slab can only accept a boring height in between 44.125 and 47.125.")
                                    oWindow.ParentCommon.LimitationErrors.Add(LimitationError)
                                Else
                                    If CommonConstants.TranslateToFrench(oWindow.ParentCommon) Then
                                        LimitationError.Message = "Un panneau étroit peut accepter un perçage d'une hauteur entre 44.125 et 47.125 seulement."
                                    End If

                                    If CommonConstants.TranslateToEnglish(oWindow.ParentCommon) Then
                                        LimitationError.Message = "A Narrow slab can only accept a boring height in between 44.125 and 47.125."
                                    End If
                                    oWindow.ParentCommon.LimitationErrors.Add(LimitationError)
                                End If
                            End If
                        End If
                        ' Unlike BoringRestriction, this loop also sets answers back to visible,
                        ' so it fully decides each answer's visibility on every call.
                        For Each oAnswer As Answer In qBoreRequirement.Answers
                            If oAnswer.BackendName.ToUpper.Contains("No deadbolt".ToUpper) Then
                                oAnswer.Visible = True
                            ElseIf oAnswer.BackendName.ToUpper.Contains("1 5/8"" - 3 1/4"" CC".ToUpper) Then 'SCR 79381
                                oAnswer.Visible = True
                            Else
                                If Not IsInternalOptionsEnabled(oWindow) Then
                                    oAnswer.Visible = False
                                Else
                                    oAnswer.Visible = True
                                End If

                            End If
                        Next
                        Dim oSemiActivePanelBoreRequirement As Question = oHardwareQG.Questions("Semi Active Panel Bore Requirements")
                        If oSemiActivePanelBoreRequirement.Visible AndAlso _
                           Not qBoreRequirement.CurrentAnswer Is Nothing Then
                            oSemiActivePanelBoreRequirement.HideAllAnswers()
                            oSemiActivePanelBoreRequirement.Answers.SetVisible(True, "Unanswered")
                            oSemiActivePanelBoreRequirement.Answers.SetVisible(True, "1 hole 2 1/8"" - No deadbolt")
                            oSemiActivePanelBoreRequirement.Answers.SetVisible(True, qBoreRequirement.CurrentAnswerBackendName)
                            oSemiActivePanelBoreRequirement.Answers.SetVisible(True, "Custom")
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' A slab counts as narrow only when its width is positive and at most 29.75. With glass, it is
    ''' narrow unless the glass is full size. Without glass, it is narrow when the answered steel or
    ''' fiberglass slab style is not FLUSH. At exactly 29.75 the style must also not be NARROW.
    ''' </summary>
    Public Function IsNarrowSlab(ByVal oWindow As Window) As Boolean
        Try
            Dim dSlabWidth As Double = GetSlabWidth(oWindow)
            Dim qSteelSlabStyle As String = CSSharedFunctions.GetAnswerBackendName(oWindow, qgDOORPANEL, qDOORPANELSTEELSLAB)
            Dim qFiberglass As String = CSSharedFunctions.GetAnswerBackendName(oWindow, qgDOORPANEL, qDOORPANELFIBERGLASSSLAB)
            If dSlabWidth > 0 Then
                If dSlabWidth <= 29.75 Then
                    Dim qDoorGlassFamily As String = CSSharedFunctions.GetAnswerBackendName(oWindow, qgDOORPANEL, qDOORPANELGLASSFAMILY)
                    ' Glass family is checked first, so the width-only branches below run only for
                    ' unanswered or no-glass doors.
                    If (Not qDoorGlassFamily = "UNANSWERED") AndAlso _
                            (Not qDoorGlassFamily = "NO GLASS") Then

                        Return Not IsFullSizeGlass(oWindow)
                    ElseIf dSlabWidth < 29.75 Then
                        ' AndAlso binds tighter than OrElse, so either material alone can make
                        ' this True. Example: steel style unanswered with a non-FLUSH fiberglass
                        ' style gives True.
                        If (Not qSteelSlabStyle = "UNANSWERED") AndAlso _
                            (Not qSteelSlabStyle.Contains("FLUSH")) OrElse _
                            (Not qFiberglass = "UNANSWERED") AndAlso _
                            (Not qFiberglass.Contains("FLUSH")) Then
                            Return True
                        End If
                    ElseIf dSlabWidth = 29.75 Then
                        If (Not qSteelSlabStyle = "UNANSWERED") AndAlso _
                            (Not qSteelSlabStyle.Contains("FLUSH")) AndAlso _
                            (Not qSteelSlabStyle.Contains("NARROW")) OrElse _
                            (Not qFiberglass = "UNANSWERED") AndAlso _
                            (Not qFiberglass.Contains("FLUSH")) AndAlso _
                            (Not qFiberglass.Contains("NARROW")) Then 'SCR 50941
                            Return True
                        End If
                    End If
                End If
            End If
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Glass counts as full size only when the door has glass and its custom glass height value is
    ''' over 36.
    ''' </summary>
    Private Function IsFullSizeGlass(ByVal oWindow As Window) As Boolean
        Try
            Dim qDoorGlassFamily As String = CSSharedFunctions.GetAnswerBackendName(oWindow, qgDOORPANEL, qDOORPANELGLASSFAMILY)
            If qDoorGlassFamily = "UNANSWERED" Or _
                qDoorGlassFamily = "NO GLASS" Then
                Return False
            End If
            Dim dGlassHeight As Single = CSSharedFunctions.GetAnswerFloatValue(oWindow, qgDOORPANEL, qDOORPANEL__CUSTOM_DOOR_GLASS_HEIGHT)
            If dGlassHeight > 36 Then
                Return True
            End If
            Return False
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Reads the nominal width from the first two characters of the "Call Width" backend name and
    ''' subtracts 0.25. Example: "36..." gives 35.75. UtilityFiberglass uses the whole name's
    ''' numeric value with no deduction. A custom answer with a non-zero panel-width dimension uses
    ''' that value instead.
    ''' </summary>
    Private Function GetSlabWidth(ByVal oWindow As WeltaRia.Window) As Double
        Try
            Dim qwidth As String = CSSharedFunctions.GetDimensionAnswerBackendName(oWindow, "Call Width")
            Dim dSlabWidth As Double = Val(Left(qwidth, 2)) - 0.25
            If oWindow.ProductType = ProductTypes.UtilityFiberglass Then
                dSlabWidth = Val(qwidth)
            End If
            If qwidth.ToUpper.Contains("CUSTOM") AndAlso Not oWindow.Dimensions(qDIMENSION__PANEL_WIDTH) Is Nothing AndAlso oWindow.Dimensions(qDIMENSION__PANEL_WIDTH).Value <> 0 Then
                qwidth = oWindow.Dimensions(qDIMENSION__PANEL_WIDTH).Value.ToString
                dSlabWidth = Val(qwidth)
            End If
            Return dSlabWidth
        Catch ex As Exception
            Return 0.0
        End Try
    End Function

    ''' <summary>
    ''' Textured glass is allowed only up to 90.75 wide and 38 high. Either limit alone makes it
    ''' unavailable. TextureName does not affect the result.
    ''' </summary>
    Public Function IsTexturedGlassAvailableBySize(ByVal Width As Single, ByVal Height As Single, Optional ByVal TextureName As String = "") As Boolean
        Dim returnValue As Boolean = True
        If Width > 90.75 Then
            returnValue = False
        End If
        If Height > 38 Then
            returnValue = False
        End If
        Return returnValue
    End Function
    ''' <summary>
    ''' Only Fiberglass products read the frame size. Every other product type passes 0 by 0, which
    ''' is always within the limits and returns True.
    ''' </summary>
    Public Function IsTexturedGlassAvailableBySize(ByVal ow As Window) As Boolean
        Dim returnValue As Boolean = True

        Dim fHeight As Single = 0.0
        Dim fWidth As Single = 0.0
        Try

        Catch ex As Exception
        End Try

        Try
            'Temporary Fix for SCR 50001
            If ow.ProductType = ProductTypes.Fiberglass Then
                fHeight = ow.Dimensions(qDIMENSION__FRAME_HEIGHT).Value
                fWidth = ow.Dimensions(qDIMENSION__FRAME_WIDTH).Value
                Dim fTemp As Single = 0.0
                ' Swaps the values so the smaller frame dimension is tested against the 38 height
                ' limit and the larger against the 90.75 width limit.
                If fHeight > fWidth Then
                    fTemp = fHeight
                    fHeight = fWidth
                    fWidth = fTemp
                End If
            End If
        Catch ex As Exception

        End Try
        Return IsTexturedGlassAvailableBySize(fWidth, fHeight)
    End Function

    ''' <summary>
    ''' Slab height is the frame height minus a sill allowance that depends on sill type:
    ''' handicapped 1.8125, low profile 2.875, anything else 3.625. Outswing units add 0.25.
    ''' Example: 82 with a standard sill and outswing gives 82 - 3.625 + 0.25 = 78.625. A missing or
    ''' non-positive frame height, or no sill answer, returns 0.
    ''' </summary>
    Public Function GetRealSlabHeight(ByVal oWindow As WeltaRia.Window) As Single
        Dim dHeight As Single = 0.0
        Dim dSill As Single = 0.0
        If Not oWindow Is Nothing Then
            Dim oDimension As WeltaRia.Dimension
            'Get Unit Height
            oDimension = oWindow.Dimensions(qDIMENSION__FRAME_HEIGHT)
            If Not oDimension Is Nothing AndAlso Not oDimension.Value <= 0.0 Then
                Dim dUnitHeight As Single = oDimension.Value
                'Get Sill Type
                Dim oQuestionGroup As WeltaRia.QuestionGroup = oWindow.QuestionGroups(qgFRAME)
                Dim oQuestion As WeltaRia.Question
                If Not oQuestionGroup Is Nothing Then
                    oQuestion = oQuestionGroup.Questions(qFRAME__SILL_TYPE)
                    If Not oQuestion Is Nothing AndAlso Not oQuestion.CurrentAnswerBackendName Is Nothing Then
                        If oQuestion.CurrentAnswerBackendName.ToUpper.Contains("HANDICAPPED") Then
                            dSill = 1.8125
                        ElseIf oQuestion.CurrentAnswerBackendName.ToUpper.Contains("LOW PROFILE") Then
                            dSill = 2.875
                        Else
                            dSill = 3.625
                        End If
                        dHeight = dUnitHeight - dSill

                        oQuestionGroup = oWindow.QuestionGroups(qgUNITTYPE)
                        If Not oQuestionGroup Is Nothing Then
                            'Get Swing Orientation
                            oQuestion = oQuestionGroup.Questions(qSWINGORIENTATION)
                            If Not oQuestion Is Nothing AndAlso Not oQuestion.CurrentAnswerBackendName Is Nothing AndAlso oQuestion.CurrentAnswerBackendName.Contains("Outswing") Then
                                dHeight += 0.25
                            End If
                        End If
                    End If
                End If
            End If
        End If
        Return dHeight
    End Function

    ''' <summary>
    ''' Outswing is refused only when the current venting answer names a semi-operational sidelite,
    ''' a semi-active panel or a passive panel. Missing groups, questions or answers all leave it
    ''' available.
    ''' </summary>
    Public Function IsOutswingAvailable(ByVal oWindow As Window) As Boolean
        If Not oWindow Is Nothing Then
            If Not oWindow.QuestionGroups(qgUNITTYPE) Is Nothing AndAlso _
                Not oWindow.QuestionGroups(qgUNITTYPE).Questions(qSWINGORIENTATION) Is Nothing AndAlso _
                Not oWindow.QuestionGroups(qgUNITTYPE).Questions(qSWINGORIENTATION).CurrentAnswerBackendName Is Nothing Then
                If Not oWindow.QuestionGroups(qgUNITTYPE).Questions("Configuration Operation / Venting") Is Nothing Then
                    Dim sSwingOrientation As String = oWindow.QuestionGroups(qgUNITTYPE).Questions(qSWINGORIENTATION).CurrentAnswerBackendName
                    Dim qventing As Question = oWindow.QuestionGroups(qgUNITTYPE).Questions("Configuration Operation / Venting")
                    Dim oAnswer As Answer = qventing.CurrentAnswer
                    If Not oAnswer Is Nothing Then
                        If oAnswer.BackendName.Contains("Semi Operational Sidelite") Or _
                            oAnswer.BackendName.Contains("Semi Oper SL") Or _
                            oAnswer.BackendName.Contains("Semi-Active") Or _
                            oAnswer.BackendName.Contains("Passive") Then
                            'SCR 72221
                            Return False
                        End If
                    End If
                End If
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Makes two passes. The first checks whether Primed is visible on every eligible window in the
    ''' set, skipping PlatinumFiberglass products and the "Platinum Entranceways" series. The second
    ''' applies that one result to every window outside that series, so Primed is hidden everywhere
    ''' if any window hides it.
    ''' </summary>
    Private Sub IsPrimedAvailableForAll(ByVal oWindowset As Windowset)
        Dim isAllSeries As Boolean = True 'Item 53934

        For Each oSetWindow As Window In oWindowset.Windows
            If Not oSetWindow.ProductType = ProductTypes.PlatinumFiberglass Then
                If Not oSetWindow Is Nothing AndAlso _
               Not oSetWindow.QuestionGroups(qgCOLORFINISH) Is Nothing AndAlso _
               Not oSetWindow.QuestionGroups(qgCOLORFINISH).Questions("Color") Is Nothing AndAlso _
               oSetWindow.SeriesName <> "Platinum Entranceways" Then 'SCR 87861
                    Dim q As Question = oSetWindow.QuestionGroups(qgCOLORFINISH).Questions("Color")
                    If Not q Is Nothing Then
                        If q.Answers("Primed").Visible = False Then
                            isAllSeries = False
                        End If
                    End If
                End If
            End If

        Next
        ' This pass skips only the series name, not the PlatinumFiberglass product type. Such
        ' windows still get the shared result even though the first pass ignored them.
        For Each oSetWindow As Window In oWindowset.Windows
            If Not oSetWindow.SeriesName = "Platinum Entranceways" AndAlso _
               Not oSetWindow.QuestionGroups(qgCOLORFINISH) Is Nothing AndAlso _
               Not oSetWindow.QuestionGroups(qgCOLORFINISH).Questions("Color") Is Nothing Then
                oSetWindow.QuestionGroups(qgCOLORFINISH).Questions("Color").Answers("Primed").Visible = isAllSeries
            End If
        Next
    End Sub

End Class
