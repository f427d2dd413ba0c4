' Applies one batch of show/hide rules to the configuration questions of a single window. It reads
' answers, series ID and product type from winProps and changes the visibility, and sometimes the
' lock, of whole questions or single answers held there. Named custom conditions are evaluated
' lazily through CustomCondition and cached on winProps in paired CF_/CFNotSet_ fields, so later
' blocks reuse the first result. Some rules are delegated to other WindowQuestionFiltering_R
' methods with the same four arguments. Rules run top to bottom, so a later rule can undo an
' earlier one on the same question. Each change is logged to QA script history only when
' ParadigmPlusAppConfig.CanViewQAScriptHistory is set.
Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

    ''' <summary>
    ''' Runs the rules in a fixed order against one window and returns nothing; it works only by
    ''' changing question objects and cached condition fields on winProps. A question object that is
    ''' Nothing is skipped together with its history entry, so a rule for a question absent from
    ''' this window does nothing. wrapProps and wsProps are only passed through to the delegated
    ''' rule methods.
    ''' </summary>
    <JitInPKCaching()> _
Private Sub WindowQuestionFiltering_S22(ByVal SourceWindow As WeltaRia.AWindow, _
                                    ByVal wrapProps As WrapInfo_WNF, _
                                    ByVal winProps As WindowInfo_WNF, _
                                    ByVal wsProps As WindowSetInfo_WNF)


        ' Condition cache: while the CFNotSet_ flag is True, CustomCondition is called once, its
        ' result is stored in the CF_ field and the flag is cleared, so this named condition is
        ' not evaluated again for this winProps. Every CF_/CFNotSet_ pair below follows the same
        ' pattern.
        If (winProps.CFNotSet_isCustomEmbossedGardenPanelAvailable) Then
            winProps.CF_isCustomEmbossedGardenPanelAvailable = CustomCondition("isCustomEmbossedGardenPanelAvailable", New CustomWindowQuestionFilterConditionParam(SourceWindow))
            winProps.CFNotSet_isCustomEmbossedGardenPanelAvailable = False
        End If
        ' Embossed stays visible only when the custom condition holds and the internal-only option
        ' answer is exactly "Yes". Any other answer, including "No" or "Unanswered", hides it. The
        ' condition above is evaluated whatever that answer is.
        If (Not winProps.CF_isCustomEmbossedGardenPanelAvailable OrElse winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes") Then
            If (winProps.Q258_Garden_DoorModel IsNot Nothing) Then
                winProps.Q258_Garden_DoorModel.Answers.SetVisible(False, "Embossed")
                ' A history entry is written after the change and only when the config flag allows
                ' it. It carries a fixed rule number, the group, question and answer text (empty
                ' for whole-question changes) and the action.
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(72256, "Garden", "Door Model", "Embossed", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If

        ' Flat has no custom condition: any internal-only answer other than "Yes" hides it.
        If (winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes") Then
            If (winProps.Q258_Garden_DoorModel IsNot Nothing) Then
                winProps.Q258_Garden_DoorModel.Answers.SetVisible(False, "Flat")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(87632, "Garden", "Door Model", "Flat", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If

        ' Series 21 to 24 also match the wider list before R84381 further down, so for them R88548
        ' runs before R84381.
        If (winProps.iSeriesID = 24 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22) Then
            'Grid X Fabrication Moderate
            WindowQuestionFiltering_R88548(SourceWindow, wrapProps, winProps, wsProps)
        End If
        ' Series 2, 4, 5, 6 and 19 follow the same delegated pattern as the block above, using a
        ' different rule method.
        If (winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 6) Then
            'Grid X Fabrication Moderate
            WindowQuestionFiltering_R88541(SourceWindow, wrapProps, winProps, wsProps)
        End If
        ' For series 1, Half Door is hidden once a slider panel set answer is chosen that is
        ' neither interior-only, exterior-only nor "Unanswered". Those three answers leave Half
        ' Door as it was.
        If (winProps.iSeriesID = 1 AndAlso winProps.QV264_UnitType_SliderPanelSetsAnswer <> "Interior Only" AndAlso winProps.QV264_UnitType_SliderPanelSetsAnswer <> "Exterior Only" AndAlso winProps.QV264_UnitType_SliderPanelSetsAnswer <> "Unanswered") Then
            If (winProps.Q265_Frame_CompleteDoor IsNot Nothing) Then
                winProps.Q265_Frame_CompleteDoor.Answers.SetVisible(False, "Half Door (1 Set of Panel)")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(70945, "Frame", "Complete Door", "Half Door (1 Set of Panel)", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If

        ' Hides the whole question, not one answer. For series 18, any jamb width other than the
        ' jamb-extension option hides it, and that includes "Unanswered".
        If (winProps.iSeriesID = 18 AndAlso winProps.QV76_Frame_JambWidthAnswer <> "Other (Jamb Extension Included)") Then
            If (winProps.Q312_Frame_LumaExtensionMaterial IsNot Nothing) Then
                winProps.Q312_Frame_LumaExtensionMaterial.Visible = False
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(84272, "Frame", "Luma Extension Material", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If

        ' The two branches differ only in series ID. This rule covers series 5 or 6 with an
        ' internal-only answer other than "Yes" and the jamb-extension width. Series 2, 4 and 19
        ' are handled by the Yes/No pair further down.
        If ((winProps.iSeriesID = 5 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" AndAlso winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") OrElse (winProps.iSeriesID = 6 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" AndAlso winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)")) Then
            If (winProps.Q97_Frame_InteriorFrameMaterial IsNot Nothing) Then
                winProps.Q97_Frame_InteriorFrameMaterial.Answers.SetVisible(False, "Wood Inside")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(86661, "Frame", "Interior Frame Material", "Wood Inside", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If

        ' Takes the union of the two series lists above. It runs after the series-specific rule
        ' for each of those series.
        If (winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 6 OrElse winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 24 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22) Then
            WindowQuestionFiltering_R84381(SourceWindow, wrapProps, winProps, wsProps)
        End If
        ' The two series-1 calls split on the complete-door answer. Half Door goes to R70943, any
        ' other real answer goes to R70941, and "Unanswered" goes to neither.
        If (winProps.iSeriesID = 1 AndAlso winProps.QV265_Frame_CompleteDoorAnswer <> "Half Door (1 Set of Panel)" AndAlso winProps.QV265_Frame_CompleteDoorAnswer <> "Unanswered") Then
            'Slider Simulated Divided Lite (SDL)
            WindowQuestionFiltering_R70941(SourceWindow, wrapProps, winProps, wsProps)
        End If
        If (winProps.iSeriesID = 1 AndAlso winProps.QV265_Frame_CompleteDoorAnswer = "Half Door (1 Set of Panel)") Then
            '1 3/4", 2", 2 7/8" Slider GRID
            WindowQuestionFiltering_R70943(SourceWindow, wrapProps, winProps, wsProps)
        End If
        ' Series 18 always gets both sill-extension rules, with the 1 1/4" rule first and the 1
        ' 1/2" rule second.
        If (winProps.iSeriesID = 18) Then
            '1 1/4" Anodized Sill Extension
            WindowQuestionFiltering_R80127(SourceWindow, wrapProps, winProps, wsProps)
            '1 1/2" Anodized Sill Extension
            WindowQuestionFiltering_R80096(SourceWindow, wrapProps, winProps, wsProps)
        End If
        ' For series 2, 19 and 4, "No" hides Wood Inside and "Yes" shows it in the next block. Any
        ' other answer, such as "Unanswered", leaves that answer as earlier code left it.
        If ((winProps.iSeriesID = 2 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No") OrElse (winProps.iSeriesID = 19 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No") OrElse (winProps.iSeriesID = 4 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No")) Then
            If (winProps.Q97_Frame_InteriorFrameMaterial IsNot Nothing) Then
                winProps.Q97_Frame_InteriorFrameMaterial.Answers.SetVisible(False, "Wood Inside")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(61499, "Frame", "Interior Frame Material", "Wood Inside", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If

        If ((winProps.iSeriesID = 2 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") OrElse (winProps.iSeriesID = 19 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") OrElse (winProps.iSeriesID = 4 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes")) Then
            If (winProps.Q97_Frame_InteriorFrameMaterial IsNot Nothing) Then
                winProps.Q97_Frame_InteriorFrameMaterial.Answers.SetVisible(True, "Wood Inside")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(61500, "Frame", "Interior Frame Material", "Wood Inside", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
            End If
        End If

        ' The result is sliding door OR sliding door sidelite. The sidelite condition is evaluated
        ' and cached only when the first one is False, so its CF_ field can stay unset after this
        ' method.
        If (winProps.CFNotSet_IsBaseProductSlidingDoor) Then
            winProps.CF_IsBaseProductSlidingDoor = CustomCondition("IsBaseProductSlidingDoor", New CustomWindowQuestionFilterConditionParam(SourceWindow))
            winProps.CFNotSet_IsBaseProductSlidingDoor = False
        End If
        Dim bCondition As Boolean = winProps.CF_IsBaseProductSlidingDoor
        If (Not bCondition) Then
            If (winProps.CFNotSet_IsBaseProductSlidingDoorSidelite) Then
                winProps.CF_IsBaseProductSlidingDoorSidelite = CustomCondition("IsBaseProductSlidingDoorSidelite", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsBaseProductSlidingDoorSidelite = False
            End If
            bCondition = winProps.CF_IsBaseProductSlidingDoorSidelite
        End If
        If (bCondition) Then
            WindowQuestionFiltering_R65825(SourceWindow, wrapProps, winProps, wsProps)
        End If
        ' Any base product type except Door_Sidelite, combined with the jamb-extension width,
        ' hides the whole J-trim question and also hides its two side-count answers. In the
        ' history text, doubled quotes are VB escapes for literal quote characters in the question
        ' name.
        If (winProps.iBasePType <> ProductTypes.Door_Sidelite AndAlso winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") Then
            If (winProps.Q314_Frame_InteriorPVCJTrim34 IsNot Nothing) Then
                winProps.Q314_Frame_InteriorPVCJTrim34.Visible = False
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(13430, "Frame", "Interior PVC ""J"" Trim 3/4""", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If

            If (winProps.Q314_Frame_InteriorPVCJTrim34 IsNot Nothing) Then
                winProps.Q314_Frame_InteriorPVCJTrim34.Answers.SetVisible(False, "3 sides")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(12911, "Frame", "Interior PVC ""J"" Trim 3/4""", "3 sides", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If

            If (winProps.Q314_Frame_InteriorPVCJTrim34 IsNot Nothing) Then
                winProps.Q314_Frame_InteriorPVCJTrim34.Answers.SetVisible(False, "4 Sides")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(12912, "Frame", "Interior PVC ""J"" Trim 3/4""", "4 Sides", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If
        ' Case-insensitive substring test: any jamb-extension width answer containing "interior"
        ' anywhere shows and unlocks the application-method question. For example, "Interior and
        ' Exterior" matches because IndexOf returns 0. A Nothing or empty answer is caught before
        ' IndexOf is called.
        If (Not String.IsNullOrEmpty(winProps.QV75_Frame_OtherJambExtensionWidthAnswer) AndAlso winProps.QV75_Frame_OtherJambExtensionWidthAnswer.IndexOf("interior", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
            If (winProps.Q80_Frame_InteriorJambExtensionApplicationMethod IsNot Nothing) Then
                winProps.Q80_Frame_InteriorJambExtensionApplicationMethod.Visible = True
                winProps.Q80_Frame_InteriorJambExtensionApplicationMethod.Locked = False
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(59423, "Frame", "Interior Jamb Extension Application Method", "", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
            End If
        End If
        ' Handrail and flush handrail base types show these two answers again on the
        ' application-method question. This is independent of whether the question itself was made
        ' visible in the block above.
        If (winProps.iBasePType = ProductTypes.Door_Handrail OrElse (winProps.iBasePType = ProductTypes.Door_Handrail_Flush)) Then
            If (winProps.Q80_Frame_InteriorJambExtensionApplicationMethod IsNot Nothing) Then
                winProps.Q80_Frame_InteriorJambExtensionApplicationMethod.Answers.SetVisible(True, "Unanswered")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(30230, "Frame", "Interior Jamb Extension Application Method", "Unanswered", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
            End If

            If (winProps.Q80_Frame_InteriorJambExtensionApplicationMethod IsNot Nothing) Then
                winProps.Q80_Frame_InteriorJambExtensionApplicationMethod.Answers.SetVisible(True, "Applied 3 Sides")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(53136, "Frame", "Interior Jamb Extension Application Method", "Applied 3 Sides", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
            End If
        End If
        ' Any brickmould/nail-fin choice other than "Unanswered", "None" or "Nail Fin Only" hides
        ' the No Sill Extension answer.
        If (winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "Unanswered" AndAlso winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "None" AndAlso winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only") Then
            If (winProps.Q315_Frame_AnodizedSillExtension IsNot Nothing) Then
                winProps.Q315_Frame_AnodizedSillExtension.Answers.SetVisible(False, "No Sill Extension")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(53139, "Frame", "Anodized Sill Extension", "No Sill Extension", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If

        ' bCondition ends as (Loose or Unanswered installation) OR (mulled DS sidelites AND welded
        ' PVC units). The welded-PVC condition is evaluated only when the mulled one is True.
        ' Example: "Installed Brickmould" with mulled True and welded False gives False, so only
        ' the series and sill clauses of the If below can still hide the answer.
        bCondition = (winProps.QV316_Frame_BrickmouldInstallationAnswer = "Loose Brickmould" OrElse winProps.QV316_Frame_BrickmouldInstallationAnswer = "Unanswered")
        If (Not bCondition) Then
            If (winProps.CFNotSet_HasAnyMulledDSSidelites) Then
                winProps.CF_HasAnyMulledDSSidelites = CustomCondition("HasAnyMulledDSSidelites", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_HasAnyMulledDSSidelites = False
            End If
            bCondition = winProps.CF_HasAnyMulledDSSidelites
            If (bCondition) Then
                If (winProps.CFNotSet_HasWeldedPVCUnits) Then
                    winProps.CF_HasWeldedPVCUnits = CustomCondition("HasWeldedPVCUnits", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_HasWeldedPVCUnits = False
                End If
                bCondition = winProps.CF_HasWeldedPVCUnits
            End If
        End If
        ' Hides the 1 1/4" answer in three cases: bCondition holds; the series is outside 21 to 24
        ' with an All PVC Sill; or the series is 18 with the 1 3/8 aluminum exterior extension.
        If (bCondition OrElse (winProps.iSeriesID <> 21 AndAlso winProps.iSeriesID <> 22 AndAlso winProps.iSeriesID <> 23 AndAlso winProps.iSeriesID <> 24 AndAlso winProps.QV92_Frame_SillTypeAnswer = "All PVC Sill") OrElse (winProps.iSeriesID = 18 AndAlso winProps.QV317_Frame_LumaExteriorFrameExtensionAnswer = "1 3/8 Aluminum Extension")) Then
            If (winProps.Q315_Frame_AnodizedSillExtension IsNot Nothing) Then
                winProps.Q315_Frame_AnodizedSillExtension.Answers.SetVisible(False, "1 1/4"" Anodized Sill Extension")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(61172, "Frame", "Anodized Sill Extension", "1 1/4"" Anodized Sill Extension", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If

        ' Same shape as above, except the direct case also needs a brickmould/nail-fin answer
        ' other than "None". For example, "None" with "Loose Brickmould" falls through to the
        ' mulled/welded check. Any CF_ value already cached above is reused rather than computed
        ' again.
        bCondition = ((winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "None" AndAlso winProps.QV316_Frame_BrickmouldInstallationAnswer = "Loose Brickmould") OrElse (winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "None" AndAlso winProps.QV316_Frame_BrickmouldInstallationAnswer = "Unanswered"))
        If (Not bCondition) Then
            If (winProps.CFNotSet_HasAnyMulledDSSidelites) Then
                winProps.CF_HasAnyMulledDSSidelites = CustomCondition("HasAnyMulledDSSidelites", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_HasAnyMulledDSSidelites = False
            End If
            bCondition = winProps.CF_HasAnyMulledDSSidelites
            If (bCondition) Then
                If (winProps.CFNotSet_HasWeldedPVCUnits) Then
                    winProps.CF_HasWeldedPVCUnits = CustomCondition("HasWeldedPVCUnits", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_HasWeldedPVCUnits = False
                End If
                bCondition = winProps.CF_HasWeldedPVCUnits
            End If
        End If
        ' Series 18 hides 1 1/2" only when all three hold: no Luma exterior extension, a
        ' brickmould/nail-fin choice other than "None", and an installation other than "Installed
        ' Brickmould". "Unanswered" passes that last test.
        If (bCondition OrElse (winProps.iSeriesID <> 21 AndAlso winProps.iSeriesID <> 22 AndAlso winProps.iSeriesID <> 23 AndAlso winProps.iSeriesID <> 24 AndAlso winProps.QV92_Frame_SillTypeAnswer = "All PVC Sill") OrElse (winProps.iSeriesID = 18 AndAlso winProps.QV317_Frame_LumaExteriorFrameExtensionAnswer = "None" AndAlso winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "None" AndAlso winProps.QV316_Frame_BrickmouldInstallationAnswer <> "Installed Brickmould")) Then
            If (winProps.Q315_Frame_AnodizedSillExtension IsNot Nothing) Then
                winProps.Q315_Frame_AnodizedSillExtension.Answers.SetVisible(False, "1 1/2"" Anodized Sill Extension")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(85237, "Frame", "Anodized Sill Extension", "1 1/2"" Anodized Sill Extension", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If

        ' Here the direct case is the opposite installation, "Installed Brickmould". With mulled
        ' welded units as the alternative, this decides whether both loose answers below are
        ' hidden.
        bCondition = (winProps.QV316_Frame_BrickmouldInstallationAnswer = "Installed Brickmould")
        If (Not bCondition) Then
            If (winProps.CFNotSet_HasAnyMulledDSSidelites) Then
                winProps.CF_HasAnyMulledDSSidelites = CustomCondition("HasAnyMulledDSSidelites", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_HasAnyMulledDSSidelites = False
            End If
            bCondition = winProps.CF_HasAnyMulledDSSidelites
            If (bCondition) Then
                If (winProps.CFNotSet_HasWeldedPVCUnits) Then
                    winProps.CF_HasWeldedPVCUnits = CustomCondition("HasWeldedPVCUnits", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_HasWeldedPVCUnits = False
                End If
                bCondition = winProps.CF_HasWeldedPVCUnits
            End If
        End If
        ' Uses the same sill-type and series-18 clauses as the 1 1/4" rule, and hides both loose
        ' answers together.
        If (bCondition OrElse (winProps.iSeriesID <> 21 AndAlso winProps.iSeriesID <> 22 AndAlso winProps.iSeriesID <> 23 AndAlso winProps.iSeriesID <> 24 AndAlso winProps.QV92_Frame_SillTypeAnswer = "All PVC Sill") OrElse (winProps.iSeriesID = 18 AndAlso winProps.QV317_Frame_LumaExteriorFrameExtensionAnswer = "1 3/8 Aluminum Extension")) Then
            If (winProps.Q315_Frame_AnodizedSillExtension IsNot Nothing) Then
                winProps.Q315_Frame_AnodizedSillExtension.Answers.SetVisible(False, "1 1/4"" Anodized Sill Extension - Loose")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(61173, "Frame", "Anodized Sill Extension", "1 1/4"" Anodized Sill Extension - Loose", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If

            If (winProps.Q315_Frame_AnodizedSillExtension IsNot Nothing) Then
                winProps.Q315_Frame_AnodizedSillExtension.Answers.SetVisible(False, "1 1/2"" Anodized Sill Extension - Loose")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(85238, "Frame", "Anodized Sill Extension", "1 1/2"" Anodized Sill Extension - Loose", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If

        ' The result is "Yes" OR client slider. The custom condition is evaluated only when the
        ' answer is not "Yes".
        bCondition = (winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes")
        If (Not bCondition) Then
            If (winProps.CFNotSet_IsClientSliderUSD2016) Then
                winProps.CF_IsClientSliderUSD2016 = CustomCondition("IsClientSliderUSD2016", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsClientSliderUSD2016 = False
            End If
            bCondition = winProps.CF_IsClientSliderUSD2016
        End If
        ' Shows All PVC Sill for that result or for series 21 to 23. Series 24 is not in this
        ' list, unlike the exclusion lists in the sill rules above.
        If (bCondition OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 21) Then
            If (winProps.Q14_Frame_SillType IsNot Nothing) Then
                winProps.Q14_Frame_SillType.Answers.SetVisible(True, "All PVC Sill")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(82609, "Frame", "Sill Type", "All PVC Sill", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
            End If
        End If

        ' Series 19 loses the plain PVC Sill answer, even when All PVC Sill was shown just above.
        If (winProps.iSeriesID = 19) Then
            If (winProps.Q14_Frame_SillType IsNot Nothing) Then
                winProps.Q14_Frame_SillType.Answers.SetVisible(False, "PVC Sill")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(72260, "Frame", "Sill Type", "PVC Sill", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If

        ' The reverse gate of the one above: (not "Yes") AND client slider. With "Yes" the
        ' condition is never consulted and R84574 is skipped. With "No", R84574 runs only when the
        ' cached condition is True.
        bCondition = (winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes")
        If (bCondition) Then
            If (winProps.CFNotSet_IsClientSliderUSD2016) Then
                winProps.CF_IsClientSliderUSD2016 = CustomCondition("IsClientSliderUSD2016", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsClientSliderUSD2016 = False
            End If
            bCondition = winProps.CF_IsClientSliderUSD2016
        End If
        If (bCondition) Then
            '4" Premium Sill (sfm04) - Champagne Paint Stop
            WindowQuestionFiltering_R84574(SourceWindow, wrapProps, winProps, wsProps)
        End If
        ' Applies the same series and sill test used in the sill-extension hides, and hands the
        ' All PVC Sill case to a separate rule.
        If (winProps.iSeriesID <> 24 AndAlso winProps.iSeriesID <> 23 AndAlso winProps.iSeriesID <> 21 AndAlso winProps.iSeriesID <> 22 AndAlso winProps.QV92_Frame_SillTypeAnswer = "All PVC Sill") Then
            '7-1/4" PVC Sill - Add or Remove Anodized Sill Extension (s32205)
            WindowQuestionFiltering_R82602(SourceWindow, wrapProps, winProps, wsProps)
        End If
        ' Hide-then-show pair. Sill Finish is hidden for PVC, All PVC or unanswered sill types,
        ' then the next block shows and unlocks it again when a 1 1/4" extension is chosen. For
        ' example, "All PVC Sill" with "1 1/4" Anodized Sill Extension - Loose" ends visible
        ' because the later block wins.
        If ((winProps.QV92_Frame_SillTypeAnswer = "PVC Sill" OrElse winProps.QV92_Frame_SillTypeAnswer = "Unanswered" OrElse winProps.QV92_Frame_SillTypeAnswer = "All PVC Sill")) Then
            If (winProps.Q107_Frame_SillFinish IsNot Nothing) Then
                winProps.Q107_Frame_SillFinish.Visible = False
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(53140, "Frame", "Sill Finish", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If

        If (winProps.QV320_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension" OrElse winProps.QV320_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension - Loose") Then
            If (winProps.Q107_Frame_SillFinish IsNot Nothing) Then
                winProps.Q107_Frame_SillFinish.Visible = True
                winProps.Q107_Frame_SillFinish.Locked = False
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(60604, "Frame", "Sill Finish", "", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
            End If
        End If

        ' Champagne Anodized is hidden in the answer list whether or not the question ended up
        ' visible above, unless the internal-only answer is "Yes".
        If (winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes") Then
            If (winProps.Q107_Frame_SillFinish IsNot Nothing) Then
                winProps.Q107_Frame_SillFinish.Answers.SetVisible(False, "Champagne Anodized")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(72672, "Frame", "Sill Finish", "Champagne Anodized", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If

        ' Excludes series 1, 19 and 24, and requires the product type string to contain "Sliding"
        ' in any letter case. A Nothing or empty type never matches.
        If (winProps.iSeriesID <> 1 AndAlso winProps.iSeriesID <> 19 AndAlso winProps.iSeriesID <> 24 AndAlso Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
            If (winProps.Q31_Frame_ExteriorFrameMaterial IsNot Nothing) Then
                winProps.Q31_Frame_ExteriorFrameMaterial.Answers.SetVisible(False, "Aluminum Capped Outside")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(57857, "Frame", "Exterior Frame Material", "Aluminum Capped Outside", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If

        ' Series 1 is an exclusion in the rule above but the target here. Without an internal-only
        ' "Yes" it loses the Wood answer.
        If (winProps.iSeriesID = 1 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes") Then
            If (winProps.Q31_Frame_ExteriorFrameMaterial IsNot Nothing) Then
                winProps.Q31_Frame_ExteriorFrameMaterial.Answers.SetVisible(False, "Wood")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(70146, "Frame", "Exterior Frame Material", "Wood", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If

        ' An AND chain: the answer is not "Yes" and none of the three client conditions holds.
        ' Each condition is evaluated only while the chain is still True, so a True client
        ' condition stops the later ones from being computed. With "Yes", none is computed and
        ' Sill Protector is left unchanged.
        bCondition = (winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes")
        If (bCondition) Then
            If (winProps.CFNotSet_IsClientIDG1494) Then
                winProps.CF_IsClientIDG1494 = CustomCondition("IsClientIDG1494", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsClientIDG1494 = False
            End If
            bCondition = Not winProps.CF_IsClientIDG1494
        End If
        If (bCondition) Then
            If (winProps.CFNotSet_IsClientIDB6045) Then
                winProps.CF_IsClientIDB6045 = CustomCondition("IsClientIDB6045", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsClientIDB6045 = False
            End If
            bCondition = Not winProps.CF_IsClientIDB6045
        End If
        If (bCondition) Then
            If (winProps.CFNotSet_IsClientIDN3390) Then
                winProps.CF_IsClientIDN3390 = CustomCondition("IsClientIDN3390", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsClientIDN3390 = False
            End If
            bCondition = Not winProps.CF_IsClientIDN3390
        End If
        If (bCondition) Then
            If (winProps.Q321_Frame_SillProtector IsNot Nothing) Then
                winProps.Q321_Frame_SillProtector.Answers.SetVisible(False, "Sill Protector")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(72633, "Frame", "Sill Protector", "Sill Protector", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If
    End Sub
End Class
