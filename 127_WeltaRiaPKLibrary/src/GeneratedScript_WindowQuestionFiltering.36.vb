' Applies a fixed set of answer-visibility rules to one window's questionnaire. It hides specific
' answers, runs named custom actions and then shows chosen answers, and picks glass-family and
' slab-style answers from one cached custom condition. The single rule method reads and writes the
' question objects and the cached condition stored on the window-info object. When the
' glass-family answer matches, it passes all four context objects to a dependent rule method. Each
' visibility change can also be written to a QA script history log as a numeric ID, group name,
' question name, answer text and a Hide or Show action, and the steps run strictly top to bottom.
Imports WeltaRia.CommonLibrary
Imports SharedLibrary = WeltaRia.PKLibrary.SharedLibrary

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

#Region "For Generated Script"

    ''' <summary>
    ''' Returns nothing; its whole effect is the visibility state left on the questions held by
    ''' winProps, plus any history entries. SourceWindow is used only to build the parameter objects
    ''' for custom actions and conditions, and wrapProps and wsProps are only passed on to the
    ''' dependent rule.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_S1(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As GeneratedScript_WindowQuestionFiltering.WrapInfo_WNF, ByVal winProps As GeneratedScript_WindowQuestionFiltering.WindowInfo_WNF, ByVal wsProps As GeneratedScript_WindowQuestionFiltering.WindowSetInfo_WNF)
        ' The condition is constantly true, so this block runs on every call; it only groups the
        ' unconditional part of the rule.
        If 1 = 1 Then
            ' A question reference can be Nothing when that question is absent on this window, so
            ' each change has its own guard; a missing question skips both the visibility change
            ' and its history entry without raising an error.
            If winProps.Q51_UnitType_SwingOrientation IsNot Nothing Then
                winProps.Q51_UnitType_SwingOrientation.Answers.SetVisible(False, "Outswing")
                ' History is recorded only when the app configuration allows viewing QA script
                ' history, while the SetVisible call above runs either way; the Hide action
                ' recorded here matches the False passed to SetVisible.
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71942, "Unit Type", "Swing Orientation", "Outswing", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            If winProps.Q54_UnitType_FireRatedDoor IsNot Nothing Then
                winProps.Q54_UnitType_FireRatedDoor.Answers.SetVisible(False, "Yes")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71924, "Unit Type", "Fire Rated Door", "Yes", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            ' Only the named answer is hidden; the question's other answers keep whatever
            ' visibility they had before this rule ran.
            If winProps.Q73_Frame_Weatherstrip IsNot Nothing Then
                winProps.Q73_Frame_Weatherstrip.Answers.SetVisible(False, "Magnetic Weatherstrip")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71854, "Frame", "Weatherstrip", "Magnetic Weatherstrip", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            ' Three weatherstrip colors are hidden one at a time, each with its own guard and its
            ' own history entry under a distinct ID.
            If winProps.Q253_Frame_WeatherstripColor IsNot Nothing Then
                winProps.Q253_Frame_WeatherstripColor.Answers.SetVisible(False, "Beige")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71856, "Frame", "Weatherstrip Color", "Beige", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            ' Re-checking the same reference is harmless, because nothing between these blocks
            ' changes it.
            If winProps.Q253_Frame_WeatherstripColor IsNot Nothing Then
                winProps.Q253_Frame_WeatherstripColor.Answers.SetVisible(False, "Black")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71857, "Frame", "Weatherstrip Color", "Black", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            If winProps.Q253_Frame_WeatherstripColor IsNot Nothing Then
                winProps.Q253_Frame_WeatherstripColor.Answers.SetVisible(False, "Commercial Brown")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71858, "Frame", "Weatherstrip Color", "Commercial Brown", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            ' The doubled quote inside the literal is the VB escape for one quote character, so
            ' the answer text matched ends with an inch mark.
            If winProps.Q82_Frame_FrameThickness IsNot Nothing Then
                winProps.Q82_Frame_FrameThickness.Answers.SetVisible(False, "1 1/2""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71876, "Frame", "Frame Thickness", "1 1/2""", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            If winProps.Q82_Frame_FrameThickness IsNot Nothing Then
                winProps.Q82_Frame_FrameThickness.Answers.SetVisible(False, "1 5/8""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71877, "Frame", "Frame Thickness", "1 5/8""", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            ' The show call that follows must stay after this custom action: calls run in order,
            ' so anything the action does to the jamb-width answers is applied first, and the
            ' single show then takes effect last for that answer. Each custom action gets a new
            ' parameter object wrapping SourceWindow.
            CustomAction("HideAllAnswersJambWidth", New CustomWindowQuestionFilterActionParam(SourceWindow))
            If winProps.Q76_Frame_JambWidth IsNot Nothing Then
                ' The full descriptive label, parenthetical included, is passed as the answer
                ' text, so it has to match the answer's text exactly.
                winProps.Q76_Frame_JambWidth.Answers.SetVisible(True, "4 5/8"" (Standard Jamb Width - No Extension)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71897, "Frame", "Jamb Width", "4 5/8"" (Standard Jamb Width - No Extension)", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
            End If
            ' Two exterior-material answers are hidden here, each in a separately guarded block.
            If winProps.Q31_Frame_ExteriorFrameMaterial IsNot Nothing Then
                winProps.Q31_Frame_ExteriorFrameMaterial.Answers.SetVisible(False, "PVC")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71859, "Frame", "Exterior Frame Material", "PVC", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            If winProps.Q31_Frame_ExteriorFrameMaterial IsNot Nothing Then
                winProps.Q31_Frame_ExteriorFrameMaterial.Answers.SetVisible(False, "Aluminum Capped Outside")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71879, "Frame", "Exterior Frame Material", "Aluminum Capped Outside", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            ' One interior-material answer is hidden; the other interior answers are left as they
            ' were.
            If winProps.Q97_Frame_InteriorFrameMaterial IsNot Nothing Then
                winProps.Q97_Frame_InteriorFrameMaterial.Answers.SetVisible(False, "PVC Capped Inside")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71860, "Frame", "Interior Frame Material", "PVC Capped Inside", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            ' All four moulding answers named in this run are hidden, including the "No
            ' Multipurpose Moulding" choice.
            If winProps.Q85_Frame_PVCMultipurposemoulding IsNot Nothing Then
                winProps.Q85_Frame_PVCMultipurposemoulding.Answers.SetVisible(False, "No Multipurpose Moulding")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71882, "Frame", "PVC Multipurpose moulding", "No Multipurpose Moulding", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            If winProps.Q85_Frame_PVCMultipurposemoulding IsNot Nothing Then
                winProps.Q85_Frame_PVCMultipurposemoulding.Answers.SetVisible(False, "PVC Multipurpose moulding")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71884, "Frame", "PVC Multipurpose moulding", "PVC Multipurpose moulding", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            If winProps.Q85_Frame_PVCMultipurposemoulding IsNot Nothing Then
                winProps.Q85_Frame_PVCMultipurposemoulding.Answers.SetVisible(False, "Aluminum Capping Clip")
                ' The history ID is just passed through with the entry; entries follow the order
                ' of execution, not the order of the IDs.
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(86217, "Frame", "PVC Multipurpose moulding", "Aluminum Capping Clip", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            If winProps.Q85_Frame_PVCMultipurposemoulding IsNot Nothing Then
                winProps.Q85_Frame_PVCMultipurposemoulding.Answers.SetVisible(False, "Two Steps PVC Installation moulding with WS guard")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71885, "Frame", "PVC Multipurpose moulding", "Two Steps PVC Installation moulding with WS guard", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            ' Three sill types are hidden, each with its own guard.
            If winProps.Q14_Frame_SillType IsNot Nothing Then
                winProps.Q14_Frame_SillType.Answers.SetVisible(False, "Handicapped")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71861, "Frame", "Sill Type", "Handicapped", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            If winProps.Q14_Frame_SillType IsNot Nothing Then
                winProps.Q14_Frame_SillType.Answers.SetVisible(False, "Plywood Sill")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71862, "Frame", "Sill Type", "Plywood Sill", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            If winProps.Q14_Frame_SillType IsNot Nothing Then
                winProps.Q14_Frame_SillType.Answers.SetVisible(False, "Standard")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71863, "Frame", "Sill Type", "Standard", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            ' Only the black thermal break answer is hidden.
            If winProps.Q93_Frame_ThermalBreakColor IsNot Nothing Then
                winProps.Q93_Frame_ThermalBreakColor.Answers.SetVisible(False, "Black Thermal Break")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71864, "Frame", "Thermal Break Color", "Black Thermal Break", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            ' Four brickmould or nail fin answers are hidden in sequence; quote escapes appear
            ' both in the SetVisible text and in the history text, so the two stay identical.
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "Wood Brickmould, 1 1/2""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71886, "Frame", "Brickmould or Nail Fin", "Wood Brickmould, 1 1/2""", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "2"" Wood Brickmould")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71888, "Frame", "Brickmould or Nail Fin", "2"" Wood Brickmould", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "Contour Wood Brickmould 2""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(75492, "Frame", "Brickmould or Nail Fin", "Contour Wood Brickmould 2""", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "Nail Fin Only")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71889, "Frame", "Brickmould or Nail Fin", "Nail Fin Only", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            ' Only the custom sill horn length is hidden, which leaves the preset lengths as they
            ' were.
            If winProps.Q108_Frame_SillHornLength IsNot Nothing Then
                winProps.Q108_Frame_SillHornLength.Answers.SetVisible(False, "Custom")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71890, "Frame", "Sill Horn Length", "Custom", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            ' Same ordering as the jamb width: the custom action comes first, then the one sill
            ' depth answer is shown after it.
            CustomAction("HideAllAnswersSillDepth", New CustomWindowQuestionFilterActionParam(SourceWindow))
            If winProps.Q110_Frame_SillDepth IsNot Nothing Then
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(True, "4 9/16""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71874, "Frame", "Sill Depth", "4 9/16""", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
            End If
            ' After the action, "No Glass" is shown on every call; "Bore No Glass" is added
            ' further down only when the cached condition is false.
            CustomAction("HideAllAnswersDoorGlassFamily", New CustomWindowQuestionFilterActionParam(SourceWindow))
            If winProps.Q56_DoorPanel_DoorGlassFamily IsNot Nothing Then
                winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(True, "No Glass")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71893, "Door Panel", "Door Glass Family", "No Glass", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
            End If
        End If
        ' Lazy cache: while the CFNotSet flag is True, the condition has not been computed for
        ' this window-info object. The first check reached calls CustomCondition once, stores the
        ' Boolean, and clears the flag. This copy sits outside any condition, so it runs on every
        ' call, and the later guarded copies find the flag already cleared unless the dependent
        ' rule sets it again.
        If winProps.CFNotSet_IsSlabCallWidth30 Then
            winProps.CF_IsSlabCallWidth30 = CustomCondition("IsSlabCallWidth30", New CustomWindowQuestionFilterConditionParam(SourceWindow))
            ' Clearing the flag only after the result is stored is what makes later checks reuse
            ' the cached value instead of calling the custom condition again.
            winProps.CFNotSet_IsSlabCallWidth30 = False
        End If
        ' With the condition False, both "No Glass" and "Bore No Glass" end up shown; with it
        ' True, only "No Glass" is shown by this method.
        If Not winProps.CF_IsSlabCallWidth30 Then
            If winProps.Q56_DoorPanel_DoorGlassFamily IsNot Nothing Then
                winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(True, "Bore No Glass")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71894, "Door Panel", "Door Glass Family", "Bore No Glass", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
            End If
        End If
        ' Compares the question's current answer value, not its visibility. If the value is
        ' Nothing, VB string equality treats it as an empty string, so the test fails and the
        ' dependent rule is skipped. The dependent rule gets the same context objects, so any
        ' change it makes to winProps is seen by the steps below.
        If winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" Then
            WindowQuestionFiltering_R71900(SourceWindow, wrapProps, winProps, wsProps)
        End If
        If 1 = 1 Then
            ' Runs on every call and before both slab-style branches, so when no style is shown
            ' below, only this action's effect remains.
            CustomAction("HideAllAnswersSteelSlabStyle", New CustomWindowQuestionFilterActionParam(SourceWindow))
        End If
        ' Together with the next block, this shows exactly one style whenever the call width value
        ' is positive. Example: value 36 with the condition False shows "6-Panel"; value 36 with
        ' the condition True shows "6-Panel Narrow"; value 0 shows neither.
        If winProps.DV43_CallWidthValue > 0 Then
            ' Same lazy guard repeated so the block stands on its own; it calls the condition only
            ' if the flag is True again by this point.
            If winProps.CFNotSet_IsSlabCallWidth30 Then
                winProps.CF_IsSlabCallWidth30 = CustomCondition("IsSlabCallWidth30", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsSlabCallWidth30 = False
            End If
            If Not winProps.CF_IsSlabCallWidth30 Then
                If winProps.Q160_DoorPanel_SteelSlabStyle IsNot Nothing Then
                    winProps.Q160_DoorPanel_SteelSlabStyle.Answers.SetVisible(True, "6-Panel")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71902, "Door Panel", "Steel Slab Style", "6-Panel", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
        End If
        ' Mirrors the previous block with the condition not negated, so the two branches cannot
        ' both show an answer on the same call.
        If winProps.DV43_CallWidthValue > 0 Then
            If winProps.CFNotSet_IsSlabCallWidth30 Then
                winProps.CF_IsSlabCallWidth30 = CustomCondition("IsSlabCallWidth30", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsSlabCallWidth30 = False
            End If
            If winProps.CF_IsSlabCallWidth30 Then
                If winProps.Q160_DoorPanel_SteelSlabStyle IsNot Nothing Then
                    winProps.Q160_DoorPanel_SteelSlabStyle.Answers.SetVisible(True, "6-Panel Narrow")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(72027, "Door Panel", "Steel Slab Style", "6-Panel Narrow", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
        End If
        ' A second always-true grouping for the remaining door panel and hardware questions; every
        ' step in it runs on every call.
        If 1 = 1 Then
            ' The answer text matches the question's own title, so this hides the one affirmative
            ' answer.
            If winProps.Q42_DoorPanel_EdgeCapand18lockblock IsNot Nothing Then
                winProps.Q42_DoorPanel_EdgeCapand18lockblock.Answers.SetVisible(False, "Edge Cap and 18"" lock block")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71903, "Door Panel", "Edge Cap and 18"" lock block", "Edge Cap and 18"" lock block", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            ' The custom cut-out location answer is hidden in the same way, under its own guard.
            If winProps.Q181_DoorPanel_CustomGlassCutOutLocation IsNot Nothing Then
                winProps.Q181_DoorPanel_CustomGlassCutOutLocation.Answers.SetVisible(False, "Custom Glass Cut-Out Location")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71928, "Door Panel", "Custom Glass Cut-Out Location", "Custom Glass Cut-Out Location", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            ' From here on, several hardware questions follow the same pattern: a named custom
            ' action, then a single answer shown after it.
            CustomAction("HideAllAnswersHingeType", New CustomWindowQuestionFilterActionParam(SourceWindow))
            If winProps.Q192_Hardware_HingeType IsNot Nothing Then
                winProps.Q192_Hardware_HingeType.Answers.SetVisible(True, "Satin ball-bearing (US26D)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71907, "Hardware", "Hinge Type", "Satin ball-bearing (US26D)", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
            End If
            ' The action name is passed as a literal string, parentheses and hyphen included,
            ' while the property name drops those characters.
            CustomAction("HideAllAnswersFinialType(Ball-BearingHingesOnly)", New CustomWindowQuestionFilterActionParam(SourceWindow))
            If winProps.Q195_Hardware_FinialTypeBallBearingHingesOnly IsNot Nothing Then
                winProps.Q195_Hardware_FinialTypeBallBearingHingesOnly.Answers.SetVisible(True, "None")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71926, "Hardware", "Finial Type (Ball-Bearing Hinges Only)", "None", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
            End If
            ' After the action, only the bored or handleset-prep answer is shown by this method
            ' for hardware type.
            CustomAction("HideAllAnswersHardwareType", New CustomWindowQuestionFilterActionParam(SourceWindow))
            If winProps.Q163_Hardware_HardwareType IsNot Nothing Then
                winProps.Q163_Hardware_HardwareType.Answers.SetVisible(True, "Bored / Prep for Handleset")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71910, "Hardware", "Hardware Type", "Bored / Prep for Handleset", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
            End If
            ' Both bore height answers named here are hidden, custom and standard alike, each in
            ' its own guarded block.
            If winProps.Q196_Hardware_BoreHeight IsNot Nothing Then
                winProps.Q196_Hardware_BoreHeight.Answers.SetVisible(False, "Custom Height")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71911, "Hardware", "Bore Height", "Custom Height", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            If winProps.Q196_Hardware_BoreHeight IsNot Nothing Then
                winProps.Q196_Hardware_BoreHeight.Answers.SetVisible(False, "Standard Height")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71912, "Hardware", "Bore Height", "Standard Height", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            ' The bore requirement shown is the single-hole, no-deadbolt answer, after the action
            ' runs.
            CustomAction("HideAllAnswersBoreRequirements", New CustomWindowQuestionFilterActionParam(SourceWindow))
            If winProps.Q61_Hardware_BoreRequirements IsNot Nothing Then
                winProps.Q61_Hardware_BoreRequirements.Answers.SetVisible(True, "1 hole 2 1/8"" - No deadbolt")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71916, "Hardware", "Bore Requirements", "1 hole 2 1/8"" - No deadbolt", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
            End If
            ' The slash stays in the action name string, although the property name omits it.
            CustomAction("HideAllAnswersSlabPrepforDoorCloser/PanicBar", New CustomWindowQuestionFilterActionParam(SourceWindow))
            If winProps.Q41_Hardware_SlabPrepforDoorCloserPanicBar IsNot Nothing Then
                winProps.Q41_Hardware_SlabPrepforDoorCloserPanicBar.Answers.SetVisible(True, "None")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71930, "Hardware", "Slab Prep for Door Closer/Panic Bar", "None", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
            End If
            ' Door knocker, peep site and mail slot each get their action and then show "None".
            CustomAction("HideAllAnswersDoorKnocker", New CustomWindowQuestionFilterActionParam(SourceWindow))
            If winProps.Q60_Hardware_DoorKnocker IsNot Nothing Then
                winProps.Q60_Hardware_DoorKnocker.Answers.SetVisible(True, "None")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71932, "Hardware", "Door Knocker", "None", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
            End If
            CustomAction("HideAllAnswersPeepSite", New CustomWindowQuestionFilterActionParam(SourceWindow))
            If winProps.Q58_Hardware_PeepSite IsNot Nothing Then
                winProps.Q58_Hardware_PeepSite.Answers.SetVisible(True, "None")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71934, "Hardware", "Peep Site", "None", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
            End If
            CustomAction("HideAllAnswersMailSlot", New CustomWindowQuestionFilterActionParam(SourceWindow))
            If winProps.Q59_Hardware_MailSlot IsNot Nothing Then
                winProps.Q59_Hardware_MailSlot.Answers.SetVisible(True, "None")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71937, "Hardware", "Mail Slot", "None", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
            End If
            ' The security package answer is hidden; it is not shown again anywhere in this
            ' method.
            If winProps.Q70_Hardware_Level40SecurityPackage IsNot Nothing Then
                winProps.Q70_Hardware_Level40SecurityPackage.Answers.SetVisible(False, "Level 40 Security Package")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71918, "Hardware", "Level 40 Security Package", "Level 40 Security Package", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            ' Both "Yes" answers, for the frame security plate and the slab latch plate, are
            ' hidden, each under its own guard.
            If winProps.Q217_Hardware_PrepWoodFrameforSecurityPlate IsNot Nothing Then
                winProps.Q217_Hardware_PrepWoodFrameforSecurityPlate.Answers.SetVisible(False, "Yes")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71919, "Hardware", "Prep Wood Frame for Security Plate", "Yes", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            If winProps.Q236_Hardware_PrepSlabforLatchPlate IsNot Nothing Then
                winProps.Q236_Hardware_PrepSlabforLatchPlate.Answers.SetVisible(False, "Yes")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71920, "Hardware", "Prep Slab for Latch Plate", "Yes", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If
    End Sub

#End Region

End Class
