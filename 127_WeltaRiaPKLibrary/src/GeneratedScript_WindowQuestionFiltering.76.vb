' Sets which questions and answers a door configuration for this option set shows, by changing
' visibility on the question objects held in winProps, based on answers already recorded there,
' mainly the internal-only additional-options answer, unit type, slab material and product type.
' Each change first checks that its question object exists, and when
' ParadigmPlusAppConfig.CanViewQAScriptHistory is on it records the change through
' SharedLibrary.AddQAScriptHistory with a numeric id, group, question, answer and action. The
' blocks run top to bottom, and a later block can undo an earlier one, so their order matters. The
' IsClientIDA8000 custom condition is computed at most once per winProps and cached there.
Imports WeltaRia

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits WeltaRia.PKLibrary.NonCS_WindowQuestionFiltering

    '''Window Question Filtering for Window Option Set: Door/Inswing - 41, S31
    <JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_S31(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        'Display Custom:A on Door 3/4 Light Glass Moulding
        If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" Then
            ' Every visibility change is guarded this way because the question object can be
            ' Nothing, and calling Answers on it would throw; when it is Nothing the block,
            ' including its history entry, is skipped.
            If Not winProps.Q32_DoorPanel_GlassMoulding Is Nothing Then
                ' Only the named answer's visibility changes; the question's other answers and its
                ' own Visible flag are left as they were.
                winProps.Q32_DoorPanel_GlassMoulding.Answers.SetVisible(True, "PVC Interior / PVC Exterior")
                ' The history entry is written only when the app config allows viewing it, so the
                ' filtering works the same whether or not logging is on; the arguments mirror the
                ' group, question and answer text just changed, tagged as SetVisible.
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(52902, "Door Panel", "Glass Moulding", "PVC Interior / PVC Exterior", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If
        End If

        ' Both conditions must hold, so a steel slab alone does not show the resin moulding when
        ' the additional-options answer is "No" or anything other than the exact text "Yes".
        If winProps.QV22_UnitType_SlabMaterialAnswer = "Steel" AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" Then
            If Not winProps.Q32_DoorPanel_GlassMoulding Is Nothing Then
                winProps.Q32_DoorPanel_GlassMoulding.Answers.SetVisible(True, "Woodgrain Finish Resin Glass Moulding")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(52903, "Door Panel", "Glass Moulding", "Woodgrain Finish Resin Glass Moulding", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If
        End If

        ' The glass size is searched for "OVAL" ignoring case, and a null or empty size counts as
        ' not oval. For example, a size of "22 x 36 Oval" gives an index of at least 0, so the
        ' aluminum-exterior moulding stays as it was; "22 x 64" gives -1, so it is shown.
        If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso (String.IsNullOrEmpty(winProps.QV149_DoorPanel_GlassSizeAnswer) OrElse winProps.QV149_DoorPanel_GlassSizeAnswer.IndexOf("OVAL", StringComparison.InvariantCultureIgnoreCase) < 0) Then
            If Not winProps.Q32_DoorPanel_GlassMoulding Is Nothing Then
                winProps.Q32_DoorPanel_GlassMoulding.Answers.SetVisible(True, "PVC Interior / Aluminum Ext")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(52904, "Door Panel", "Glass Moulding", "PVC Interior / Aluminum Ext", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If
        End If

        'Hide (if possible) Unit Type:A for Frame Only on Door 41, Garage Only 43
        If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No" Then
            'Hide Custom:A:Q signiture as follow, Instructions==No: "Frame Only; Glass Moulding Only; Glass Only; Head; Jambs; Left Jamb; Panel Only; Right Jamb; Screen Only; Sill"
            If Not winProps.Q5_UnitType_UnitType Is Nothing Then
                ' Under "No", ten Unit Type answers are hidden one at a time, each with its own
                ' null check and its own HideAnswer history entry, so each can be removed or
                ' reordered on its own.
                winProps.Q5_UnitType_UnitType.Answers.SetVisible(False, "Frame Only")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(22370, "Unit Type", "Unit Type", "Frame Only", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If

            If Not winProps.Q5_UnitType_UnitType Is Nothing Then
                winProps.Q5_UnitType_UnitType.Answers.SetVisible(False, "Glass Moulding Only")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(22371, "Unit Type", "Unit Type", "Glass Moulding Only", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If

            If Not winProps.Q5_UnitType_UnitType Is Nothing Then
                winProps.Q5_UnitType_UnitType.Answers.SetVisible(False, "Glass Only")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(22372, "Unit Type", "Unit Type", "Glass Only", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If

            If Not winProps.Q5_UnitType_UnitType Is Nothing Then
                winProps.Q5_UnitType_UnitType.Answers.SetVisible(False, "Head")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(22373, "Unit Type", "Unit Type", "Head", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If

            If Not winProps.Q5_UnitType_UnitType Is Nothing Then
                winProps.Q5_UnitType_UnitType.Answers.SetVisible(False, "Jambs")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(22374, "Unit Type", "Unit Type", "Jambs", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If

            If Not winProps.Q5_UnitType_UnitType Is Nothing Then
                winProps.Q5_UnitType_UnitType.Answers.SetVisible(False, "Left Jamb")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(22375, "Unit Type", "Unit Type", "Left Jamb", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If

            If Not winProps.Q5_UnitType_UnitType Is Nothing Then
                winProps.Q5_UnitType_UnitType.Answers.SetVisible(False, "Panel Only")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(22376, "Unit Type", "Unit Type", "Panel Only", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If

            If Not winProps.Q5_UnitType_UnitType Is Nothing Then
                winProps.Q5_UnitType_UnitType.Answers.SetVisible(False, "Right Jamb")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(22377, "Unit Type", "Unit Type", "Right Jamb", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If

            If Not winProps.Q5_UnitType_UnitType Is Nothing Then
                winProps.Q5_UnitType_UnitType.Answers.SetVisible(False, "Screen Only")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(22378, "Unit Type", "Unit Type", "Screen Only", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If

            If Not winProps.Q5_UnitType_UnitType Is Nothing Then
                winProps.Q5_UnitType_UnitType.Answers.SetVisible(False, "Sill")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(22379, "Unit Type", "Unit Type", "Sill", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If
        End If

        'Hide Custom:A:Q for following on Door 41; Garage 43, S31, JV34, JV60:
        'Do not Show options: "Slab Only".
        If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No" Then
            ' Runs the IsClientIDA8000 custom condition only the first time it is needed, stores
            ' the result in CF_IsClientIDA8000 and clears the not-set flag, so the Slab Only
            ' checks further down reuse the same value instead of calling CustomCondition again.
            If winProps.CFNotSet_IsClientIDA8000 Then
                winProps.CF_IsClientIDA8000 = CustomCondition("IsClientIDA8000", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                ' Must be cleared after the value is stored; if it stayed True, every later check
                ' would call CustomCondition again.
                winProps.CFNotSet_IsClientIDA8000 = False
            End If

            ' Slab Only is hidden only when the condition is False; when it is True the answer is
            ' left alone here, and the showSlabOnly logic below can make it visible.
            If Not winProps.CF_IsClientIDA8000 Then
                If Not winProps.Q5_UnitType_UnitType Is Nothing Then
                    winProps.Q5_UnitType_UnitType.Answers.SetVisible(False, "Slab Only")
                    If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(22381, "Unit Type", "Unit Type", "Slab Only", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
                End If
            End If
        End If

        'Display at least Custom: Custom:A based on matching signitures as follow (CQ).
        If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso winProps.QV123_DoorPanel_DoorGlassFamilyAnswer <> "Unanswered" AndAlso winProps.QV123_DoorPanel_DoorGlassFamilyAnswer <> "No Glass" Then
            ' Runs only for "Yes" with a door glass family that is neither the literal text
            ' "Unanswered" nor "No Glass"; quantities "1" to "5" are then made visible one by one.
            If Not winProps.Q158_DoorPanel_GlassQuantity Is Nothing Then
                winProps.Q158_DoorPanel_GlassQuantity.Answers.SetVisible(True, "1")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(57072, "Door Panel", "Glass Quantity", "1", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If

            If Not winProps.Q158_DoorPanel_GlassQuantity Is Nothing Then
                winProps.Q158_DoorPanel_GlassQuantity.Answers.SetVisible(True, "2")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(57073, "Door Panel", "Glass Quantity", "2", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If

            If Not winProps.Q158_DoorPanel_GlassQuantity Is Nothing Then
                winProps.Q158_DoorPanel_GlassQuantity.Answers.SetVisible(True, "3")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(57074, "Door Panel", "Glass Quantity", "3", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If

            If Not winProps.Q158_DoorPanel_GlassQuantity Is Nothing Then
                winProps.Q158_DoorPanel_GlassQuantity.Answers.SetVisible(True, "4")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(57075, "Door Panel", "Glass Quantity", "4", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If

            If Not winProps.Q158_DoorPanel_GlassQuantity Is Nothing Then
                winProps.Q158_DoorPanel_GlassQuantity.Answers.SetVisible(True, "5")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(66676, "Door Panel", "Glass Quantity", "5", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If
        End If

        ' Same rule as the door glass quantities, but applied to the sidelite glass family and
        ' only for quantities "1" to "4".
        If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer <> "Unanswered" AndAlso winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer <> "No Glass" Then
            If Not winProps.Q159_SidelitePanel_SideliteGlassQuantity Is Nothing Then
                winProps.Q159_SidelitePanel_SideliteGlassQuantity.Answers.SetVisible(True, "1")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(57076, "Sidelite Panel", "Sidelite Glass Quantity", "1", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If

            If Not winProps.Q159_SidelitePanel_SideliteGlassQuantity Is Nothing Then
                winProps.Q159_SidelitePanel_SideliteGlassQuantity.Answers.SetVisible(True, "2")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(57077, "Sidelite Panel", "Sidelite Glass Quantity", "2", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If

            If Not winProps.Q159_SidelitePanel_SideliteGlassQuantity Is Nothing Then
                winProps.Q159_SidelitePanel_SideliteGlassQuantity.Answers.SetVisible(True, "3")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(57078, "Sidelite Panel", "Sidelite Glass Quantity", "3", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If

            If Not winProps.Q159_SidelitePanel_SideliteGlassQuantity Is Nothing Then
                winProps.Q159_SidelitePanel_SideliteGlassQuantity.Answers.SetVisible(True, "4")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(57079, "Sidelite Panel", "Sidelite Glass Quantity", "4", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If
        End If

        'Display  Custom:A with value Primed when Custom:Q Instructions set to Yes.
        If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" Then
            ' With "Yes", the "Primed" colour answer is made visible; under any other answer this
            ' block leaves the Color question unchanged.
            If Not winProps.Q162_ColorFinish_Color Is Nothing Then
                winProps.Q162_ColorFinish_Color.Answers.SetVisible(True, "Primed")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(41798, "Color / Finish", "Color", "Primed", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If
        End If

        'Display Custom:A:Q with value Mill Finish if following signitures matched:

        'Outswing Butt Sill
        If ((winProps.QV51_UnitType_SwingOrientationAnswer <> "Outswing") _
            AndAlso (winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes")) _
            OrElse ((winProps.QV51_UnitType_SwingOrientationAnswer = "Outswing") _
            AndAlso (winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") _
            AndAlso (winProps.QV92_Frame_SillTypeAnswer <> "Outswing Butt Sill")) _
                        OrElse ((winProps.QV51_UnitType_SwingOrientationAnswer = "Outswing") _
            AndAlso (winProps.QV92_Frame_SillTypeAnswer = "Outswing Butt Sill")) Then
            ' The three-part condition above reduces to: additional options are "Yes", or the unit
            ' is Outswing with an Outswing Butt Sill. For example, an Outswing unit with an
            ' Outswing Butt Sill and "No" still shows Mill Finish, while an Inswing unit with "No"
            ' does not.
            If Not winProps.Q107_Frame_SillFinish Is Nothing Then
                winProps.Q107_Frame_SillFinish.Answers.SetVisible(True, "Mill Finish")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(41799, "Frame", "Sill Finish", "Mill Finish", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If
        End If

        'If Custom:Q Instructions is set to "Yes", set the Custom:Q Construction Slab Install (Q414) to visible.
        If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" Then
            If Not winProps.Q414_DoorPanel_ConstructionSlabInstalled Is Nothing Then
                ' Here the whole question's Visible flag is set, not a single answer as in most
                ' blocks above.
                winProps.Q414_DoorPanel_ConstructionSlabInstalled.Visible = True
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(25269, "Door Panel", "Construction Slab Installed", "", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If
        End If

        'If Custom:Q Instructions is set to "Yes", set the Custom:Q Sidelite Construction Slab Install (Q415) to visible.
        If winProps.iPConf <> ProductConfigurations.GlassMouldingOnly AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" Then
            ' Same as the door slab question, but skipped when the product configuration is
            ' GlassMouldingOnly, even under "Yes".
            If Not winProps.Q415_SidelitePanel_SideliteConstructionSlabInstalled Is Nothing Then
                winProps.Q415_SidelitePanel_SideliteConstructionSlabInstalled.Visible = True
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(25270, "Sidelite Panel", "Sidelite Construction Slab Installed", "", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If
        End If

        'Set Custom:A:Q Custom Glass Size (Q57) if following match found (CQ):
        If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" Then
            ' Under "Yes", three answers on three different questions are made visible, each
            ' guarded separately, so a missing sidelite question does not stop the door ones.
            If Not winProps.Q57_DoorPanel_GlassSize Is Nothing Then
                winProps.Q57_DoorPanel_GlassSize.Answers.SetVisible(True, "Custom")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(49902, "Door Panel", "Glass Size", "Custom", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If

            If Not winProps.Q65_SidelitePanel_SideliteGlassSize Is Nothing Then
                winProps.Q65_SidelitePanel_SideliteGlassSize.Answers.SetVisible(True, "Custom")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(49904, "Sidelite Panel", "Sidelite Glass Size", "Custom", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If

            If Not winProps.Q140_DoorPanel_StandardGlazingType Is Nothing Then
                winProps.Q140_DoorPanel_StandardGlazingType.Answers.SetVisible(True, "Esquire Glass")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(57392, "Door Panel", "Standard Glazing Type", "Esquire Glass", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If
        End If

        'Display Delta in Custom:A:Q Standard Glazing Type (Q140) if following match found (CQ)
        If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso winProps.QV139_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit" Then
            ' "Delta" also requires the door's standard glazing method to be exactly "Double
            ' Sealed Unit"; "Esquire Glass" on the same question needs only "Yes".
            If Not winProps.Q140_DoorPanel_StandardGlazingType Is Nothing Then
                winProps.Q140_DoorPanel_StandardGlazingType.Answers.SetVisible(True, "Delta")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(62464, "Door Panel", "Standard Glazing Type", "Delta", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If
        End If

        If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" Then
            ' The door question gets "Annealed" while the sidelite question gets "Non-Tempered".
            If Not winProps.Q147_DoorPanel_StandardGlassStrength Is Nothing Then
                winProps.Q147_DoorPanel_StandardGlassStrength.Answers.SetVisible(True, "Annealed")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(57819, "Door Panel", "Standard Glass Strength", "Annealed", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If

            If Not winProps.Q148_SidelitePanel_SideliteStandardGlassStrength Is Nothing Then
                winProps.Q148_SidelitePanel_SideliteStandardGlassStrength.Answers.SetVisible(True, "Non-Tempered")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(57820, "Sidelite Panel", "Sidelite Standard Glass Strength", "Non-Tempered", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If
        End If

        'If Custom:Q Instructions is set to "No", hide all Custom:A:Q answers except Complete Unit.
        If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No" Then
            ' This custom action runs before "Complete Unit" is made visible, so whatever it
            ' changes on the Unit Type answers, "Complete Unit" ends up visible; swapping the two
            ' steps could leave it hidden.
            CustomAction("HideAllAnswersUnitType", New CustomWindowQuestionFilterActionParam(SourceWindow))

            If Not winProps.Q5_UnitType_UnitType Is Nothing Then
                winProps.Q5_UnitType_UnitType.Answers.SetVisible(True, "Complete Unit")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(53992, "Unit Type", "Unit Type", "Complete Unit", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If
        End If

        'Display Custom:A:Q Unit Type for Slab Only, for single door clients (Instruction set to no)
        '*AND* for steel sidelites (Instruction set to no)
        Dim showSlabOnly As Boolean = False
        ' showSlabOnly starts False and only the cached IsClientIDA8000 value can set it. This
        ' branch covers every base product type except FixedFrameAccessory and VeranderProduct,
        ' when the additional-options answer is "No".
        If winProps.iBasePType <> ProductTypes.FixedFrameAccessory AndAlso winProps.iBasePType <> ProductTypes.VeranderProduct AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No" Then
            If winProps.CFNotSet_IsClientIDA8000 Then
                winProps.CF_IsClientIDA8000 = CustomCondition("IsClientIDA8000", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsClientIDA8000 = False
            End If
            ' The cached condition is reused here, so a value computed in the earlier Slab Only
            ' block is not recomputed.
            showSlabOnly = winProps.CF_IsClientIDA8000
        End If

        ' The base-type tests make this branch and the previous one exclusive: VeranderProduct is
        ' excluded above and required here, and it also needs a "Steel Sidelite" direct-set
        ' option. For example, a VeranderProduct with "Steel Sidelite", "No" and a True condition
        ' gets showSlabOnly = True; with "Wood" it stays False.
        If Not showSlabOnly AndAlso winProps.iBasePType = ProductTypes.VeranderProduct AndAlso winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer = "Steel Sidelite" AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No" Then
            If winProps.CFNotSet_IsClientIDA8000 Then
                winProps.CF_IsClientIDA8000 = CustomCondition("IsClientIDA8000", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsClientIDA8000 = False
            End If
            showSlabOnly = winProps.CF_IsClientIDA8000
        End If

        ' Runs after the HideAllAnswersUnitType action and the earlier "Slab Only" hide, so when
        ' showSlabOnly is True, Slab Only ends up visible.
        If showSlabOnly Then
            If Not winProps.Q5_UnitType_UnitType Is Nothing Then
                winProps.Q5_UnitType_UnitType.Answers.SetVisible(True, "Slab Only")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(66312, "Unit Type", "Unit Type", "Slab Only", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If
        End If

        'Hide answer None of Custom:A:Q Panel Needed (Q416) if following match found(CQ)
        If winProps.iPType = ProductTypes.WindowSimpleSash AndAlso winProps.iPConf = ProductConfigurations.GlassMouldingOnly Then
            ' This test uses iPType, not the iBasePType used above, and requires both the
            ' WindowSimpleSash type and the GlassMouldingOnly configuration.
            If Not winProps.Q416_DoorPanel_PanelNeeded Is Nothing Then
                winProps.Q416_DoorPanel_PanelNeeded.Answers.SetVisible(False, "None")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(58483, "Door Panel", "Panel Needed", "None", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If
        End If

        'Set sections Operation/Venting (Q49), Configuration Operation/Venting (Q50) to not visible, for unit Glass Only.
        If winProps.QV5_UnitType_UnitTypeAnswer = "Glass Only" Then
            ' Both operation/venting questions are hidden as whole questions; the history entries
            ' still use the HideAnswer action with an empty answer.
            If Not winProps.Q49_UnitType_OperationVenting Is Nothing Then
                winProps.Q49_UnitType_OperationVenting.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(58484, "Unit Type", "Operation / Venting", "", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If

            If Not winProps.Q50_UnitType_ConfigurationOperationVenting Is Nothing Then
                winProps.Q50_UnitType_ConfigurationOperationVenting.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(58485, "Unit Type", "Configuration Operation / Venting", "", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If
        End If

        'Set sections  Fire Rated Door (Q54) to not visible, for unit Glass Moulding Only and Glass Only.
        If winProps.QV5_UnitType_UnitTypeAnswer = "Glass Only" OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Glass Moulding Only" Then
            ' The Fire Rated Door question is hidden for either of the two glass-only unit types,
            ' compared as exact text.
            If Not winProps.Q54_UnitType_FireRatedDoor Is Nothing Then
                winProps.Q54_UnitType_FireRatedDoor.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(53428, "Unit Type", "Fire Rated Door", "", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If
        End If

        'Set Group path Group: Frame to not Visible, except for following signiture values(JV34 ==)
        If winProps.QV5_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Left Post" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Posts" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Interior Capping" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Right Post" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Center Post" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Brickmould" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Exterior Capping" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Sill Extension" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Frame Only" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Panel Only" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Frame Extensions" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Slab Only" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Head" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Sill" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Right Jamb" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Left Jamb" Then
            ' The whole Frame group is hidden unless the unit type is one of the seventeen listed
            ' answers; the comparisons are exact and case-sensitive, so any other text, including
            ' an unanswered value, hides the group.
            If Not winProps.Group13_Frame Is Nothing Then
                winProps.Group13_Frame.Questions.HideAllQuestions()
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(5615, "Frame", "", "", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If
        End If

        ' "Slab Only" is in the list above, so its frame stays visible there; this block and the
        ' next still hide the frame for a fiberglass slab, or for a steel slab with both call
        ' sizes given.
        If winProps.QV5_UnitType_UnitTypeAnswer = "Slab Only" AndAlso winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass" Then
            If Not winProps.Group13_Frame Is Nothing Then
                winProps.Group13_Frame.Questions.HideAllQuestions()
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(73144, "Frame", "", "", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If
        End If

        ' Both call sizes must be above 0.0. For example, a width of 32 with a height of 0 leaves
        ' the frame visible for a steel slab, while 32 by 80 hides it.
        If winProps.DV43_CallWidthValue > 0.0 AndAlso winProps.DV45_CallHeightValue > 0.0 AndAlso winProps.QV5_UnitType_UnitTypeAnswer = "Slab Only" AndAlso winProps.QV22_UnitType_SlabMaterialAnswer = "Steel" Then
            If Not winProps.Group13_Frame Is Nothing Then
                winProps.Group13_Frame.Questions.HideAllQuestions()
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(73145, "Frame", "", "", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If
        End If

        ' "Panel Only" is also excluded from the general rule above; here its whole Frame group is
        ' hidden unless the series id is 18.
        If winProps.iSeriesID <> 18 AndAlso winProps.QV5_UnitType_UnitTypeAnswer = "Panel Only" Then
            If Not winProps.Group13_Frame Is Nothing Then
                winProps.Group13_Frame.Questions.HideAllQuestions()
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(69334, "Frame", "", "", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If
        End If

        'hide some questions from group Group\geo 13 Frame based upon certain values
        If winProps.iSeriesID = 18 AndAlso winProps.QV5_UnitType_UnitTypeAnswer = "Panel Only" Then
            ' For series 18 "Panel Only" units, only these four frame questions are hidden,
            ' instead of the whole group as for other series.
            If Not winProps.Q76_Frame_JambWidth Is Nothing Then
                winProps.Q76_Frame_JambWidth.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(69335, "Frame", "Jamb Width", "", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If

            If Not winProps.Q97_Frame_InteriorFrameMaterial Is Nothing Then
                winProps.Q97_Frame_InteriorFrameMaterial.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(69337, "Frame", "Interior Frame Material", "", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If

            If Not winProps.Q31_Frame_ExteriorFrameMaterial Is Nothing Then
                winProps.Q31_Frame_ExteriorFrameMaterial.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(69338, "Frame", "Exterior Frame Material", "", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If

            If Not winProps.Q314_Frame_InteriorPVCJTrim34 Is Nothing Then
                winProps.Q314_Frame_InteriorPVCJTrim34.Visible = False
                ' The doubled quotes are VB escapes, so the logged question text contains literal
                ' quote marks around J and after 3/4.
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(69339, "Frame", "Interior PVC ""J"" Trim 3/4""", "", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If
        End If

        If winProps.QV5_UnitType_UnitTypeAnswer <> "Interior Capping" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Exterior Capping" Then
            ' These two component questions stay visible only for the two capping unit types;
            ' every other unit type hides both.
            If Not winProps.Q417_Frame_VerticalComponentNeeded Is Nothing Then
                winProps.Q417_Frame_VerticalComponentNeeded.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(54170, "Frame", "Vertical Component Needed", "", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If

            If Not winProps.Q418_Frame_HorizontalComponentNeeded Is Nothing Then
                winProps.Q418_Frame_HorizontalComponentNeeded.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(54166, "Frame", "Horizontal Component Needed", "", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If
        End If

        If winProps.QV5_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Frame Only" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Left Post" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Right Post" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Center Post" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Posts" Then
            ' Weatherstrip stays visible only for the six listed unit types, all of which keep the
            ' Frame group by the rule above; for other types it is hidden even if the group is
            ' still shown.
            If Not winProps.Q73_Frame_Weatherstrip Is Nothing Then
                winProps.Q73_Frame_Weatherstrip.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(54409, "Frame", "Weatherstrip", "", SharedLibrary.QAHistoryActions.HideAnswer, "", winProps.oWindow)
            End If
        End If
    End Sub

End Class
