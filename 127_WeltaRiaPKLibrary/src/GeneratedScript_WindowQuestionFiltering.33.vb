' Applies rule set S18 of window question filtering to one window. It narrows the choices offered
' on that window's questions by hiding single answers or whole questions, and it hands further
' checks to numbered rule methods. Each rule block sets a Boolean from answer strings, dimension
' values, product type, series or configuration, and some blocks also use named custom conditions.
' Custom condition results are computed at most once and cached on winProps through paired
' CFNotSet_/CF_ fields, so any later block that needs the same condition reads the stored value.
' When the config setting allows, every hide is also written to the QA script history with its own
' record number.
Imports WeltaRia.CommonLibrary
Imports WeltaRia.Interface

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

#Region "WindowQuestionFiltering"

#Region "Methods for Rule Set S18"


    ''' <summary>
    ''' Runs every S18 block in a fixed order on each call. winProps holds the window's answers,
    ''' values and cached conditions, and wsProps holds the window-set configuration. wrapProps is
    ''' never read here; it is only passed on, together with the other arguments, to the R rule
    ''' methods. SourceWindow is used only to build the parameter objects for custom conditions and
    ''' actions.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_S18(ByVal SourceWindow As AWindow, _
        ByVal wrapProps As WrapInfo_WNF, _
        ByVal winProps As WindowInfo_WNF, _
        ByVal wsProps As WindowSetInfo_WNF)

        ' One flag shared by the chained blocks below. Each block assigns it fresh at its start,
        ' so a result never leaks from one block into the next.
        Dim bCondition As Boolean

        ' Lazy cache: while the CFNotSet_ flag is True, the named custom condition is evaluated
        ' once, its result is stored in the CF_ field and the flag is cleared. Because these
        ' fields live on winProps, the result stays cached after this method returns. This block
        ' ORs together several slab-call-width conditions and stops at the first one that is True.
        If winProps.CFNotSet_IsSlabCallWidth28 Then winProps.CF_IsSlabCallWidth28 = CustomCondition("IsSlabCallWidth28", New CustomWindowQuestionFilterConditionParam(SourceWindow)) : winProps.CFNotSet_IsSlabCallWidth28 = False
        bCondition = winProps.CF_IsSlabCallWidth28
        If Not bCondition Then
            ' Evaluated only when width 28 was False; this OrElse-style chaining means later
            ' conditions may never be computed on a given pass.
            If winProps.CFNotSet_IsSlabCallWidth24 Then winProps.CF_IsSlabCallWidth24 = CustomCondition("IsSlabCallWidth24", New CustomWindowQuestionFilterConditionParam(SourceWindow)) : winProps.CFNotSet_IsSlabCallWidth24 = False
            bCondition = winProps.CF_IsSlabCallWidth24
        End If
        If Not bCondition Then
            If winProps.CFNotSet_IsSlabCallWidth42 Then winProps.CF_IsSlabCallWidth42 = CustomCondition("IsSlabCallWidth42", New CustomWindowQuestionFilterConditionParam(SourceWindow)) : winProps.CFNotSet_IsSlabCallWidth42 = False
            bCondition = winProps.CF_IsSlabCallWidth42
        End If
        If Not bCondition Then
            If winProps.CFNotSet_IsSlabCallWidth29 Then winProps.CF_IsSlabCallWidth29 = CustomCondition("IsSlabCallWidth29", New CustomWindowQuestionFilterConditionParam(SourceWindow)) : winProps.CFNotSet_IsSlabCallWidth29 = False
            bCondition = winProps.CF_IsSlabCallWidth29
        End If
        If Not bCondition Then
            If winProps.CFNotSet_IsSlabCallWidth35 Then winProps.CF_IsSlabCallWidth35 = CustomCondition("IsSlabCallWidth35", New CustomWindowQuestionFilterConditionParam(SourceWindow)) : winProps.CFNotSet_IsSlabCallWidth35 = False
            bCondition = winProps.CF_IsSlabCallWidth35
        End If
        If Not bCondition Then
            ' By the time this runs, the width 24 result has already been cached earlier in this
            ' chain, so only the stored value is read here.
            If winProps.CFNotSet_IsSlabCallWidth24 Then winProps.CF_IsSlabCallWidth24 = CustomCondition("IsSlabCallWidth24", New CustomWindowQuestionFilterConditionParam(SourceWindow)) : winProps.CFNotSet_IsSlabCallWidth24 = False
            bCondition = winProps.CF_IsSlabCallWidth24
        End If
        If Not bCondition Then
            If winProps.CFNotSet_IsSlabCallWidth33 Then winProps.CF_IsSlabCallWidth33 = CustomCondition("IsSlabCallWidth33", New CustomWindowQuestionFilterConditionParam(SourceWindow)) : winProps.CFNotSet_IsSlabCallWidth33 = False
            bCondition = winProps.CF_IsSlabCallWidth33
        End If
        ' Last alternative in the chain: the width 30 condition counts only when the base product
        ' type is not Screen. For a Screen, the flag stays False and the width 30 condition is
        ' never evaluated.
        If Not bCondition Then
            bCondition = winProps.iBasePType <> ProductTypes.Screen
            If bCondition Then
                If winProps.CFNotSet_IsSlabCallWidth30 Then winProps.CF_IsSlabCallWidth30 = CustomCondition("IsSlabCallWidth30", New CustomWindowQuestionFilterConditionParam(SourceWindow)) : winProps.CFNotSet_IsSlabCallWidth30 = False
                bCondition = winProps.CF_IsSlabCallWidth30
            End If
        End If
        ' True when any width condition matched. In that case only the "Commodity Door" answer of
        ' the Unit Type question is hidden, and the question itself stays visible.
        If bCondition Then
            ' Each question field may be Nothing when the window does not carry that question, so
            ' every hide in this method is guarded this way.
            If winProps.Q10_UnitType_CommodityDoor IsNot Nothing Then
                winProps.Q10_UnitType_CommodityDoor.Answers.SetVisible(False, "Commodity Door")
                ' History is written only when the CanViewQAScriptHistory setting converts to
                ' True. The number passed first is different for each hide, so separate rules that
                ' hide the same answer still leave separate entries.
                If cBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(33979, "Unit Type", "Commodity Door", "Commodity Door", SharedLibrary.QAHistoryActions.QuestionAnswerHiddenByMasterFilterScript, "", winProps.oWindow)
            End If
        End If

        ' Second block. A double-door configuration (with or without sidelites) satisfies it at
        ' once. Otherwise a transom satisfies it. Otherwise it needs the internal-options answer
        ' not to be "No" plus the common-association condition.
        bCondition = wsProps.iWSPConf = ProductConfigurations.DoubleDoor OrElse wsProps.iWSPConf = ProductConfigurations.DoubleDoorWithSidelites
        If Not bCondition Then
            If winProps.CFNotSet_ConfigHasTransom Then winProps.CF_ConfigHasTransom = CustomCondition("ConfigHasTransom", New CustomWindowQuestionFilterConditionParam(SourceWindow)) : winProps.CFNotSet_ConfigHasTransom = False
            bCondition = winProps.CF_ConfigHasTransom
        End If
        If Not bCondition Then
            ' The test is "not No", not "is Yes". An empty or unanswered value therefore passes,
            ' and the block falls through to the association check.
            bCondition = winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "No"
            If bCondition Then
                If winProps.CFNotSet_IsAssociatedWithCommon Then winProps.CF_IsAssociatedWithCommon = CustomCondition("IsAssociatedWithCommon", New CustomWindowQuestionFilterConditionParam(SourceWindow)) : winProps.CFNotSet_IsAssociatedWithCommon = False
                bCondition = winProps.CF_IsAssociatedWithCommon
            End If
        End If
        If bCondition Then
            If winProps.Q10_UnitType_CommodityDoor IsNot Nothing Then
                winProps.Q10_UnitType_CommodityDoor.Answers.SetVisible(False, "Commodity Door")
                If cBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(66600, "Unit Type", "Commodity Door", "Commodity Door", SharedLibrary.QAHistoryActions.QuestionAnswerHiddenByMasterFilterScript, "", winProps.oWindow)
            End If
        End If

        ' Third block. It requires a nonzero call height value and a height answer other than the
        ' exact literal " -1". The condition is then narrowed in two further steps.
        bCondition = winProps.DV45_CallHeightValue <> 0 AndAlso winProps.DV46_CallHeightAnswer <> " -1"
        If bCondition Then
            If winProps.CFNotSet_IsSlabCallHeight79 Then winProps.CF_IsSlabCallHeight79 = CustomCondition("IsSlabCallHeight79", New CustomWindowQuestionFilterConditionParam(SourceWindow)) : winProps.CFNotSet_IsSlabCallHeight79 = False
            ' The test is inverted here: the block continues only when the slab-call-height 79
            ' condition is False.
            bCondition = Not winProps.CF_IsSlabCallHeight79
        End If
        ' Reuses any cached common-association result, for example one computed by the second
        ' block, rather than evaluating the condition again.
        If bCondition Then
            If winProps.CFNotSet_IsAssociatedWithCommon Then winProps.CF_IsAssociatedWithCommon = CustomCondition("IsAssociatedWithCommon", New CustomWindowQuestionFilterConditionParam(SourceWindow)) : winProps.CFNotSet_IsAssociatedWithCommon = False
            bCondition = winProps.CF_IsAssociatedWithCommon
        End If
        If bCondition Then
            If winProps.Q10_UnitType_CommodityDoor IsNot Nothing Then
                winProps.Q10_UnitType_CommodityDoor.Answers.SetVisible(False, "Commodity Door")
                If cBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(66599, "Unit Type", "Commodity Door", "Commodity Door", SharedLibrary.QAHistoryActions.QuestionAnswerHiddenByMasterFilterScript, "", winProps.oWindow)
            End If
        End If

        ' Both "Commodity Door" and "Promo Plus" lose the modular box-to-box mulling answer. Only
        ' "Commodity Door" also loses the next one.
        If winProps.QV10_UnitType_CommodityDoorAnswer = "Commodity Door" OrElse winProps.QV10_UnitType_CommodityDoorAnswer = "Promo Plus" Then
            If winProps.Q47_UnitType_MullingConstructionMethod IsNot Nothing Then
                winProps.Q47_UnitType_MullingConstructionMethod.Answers.SetVisible(False, "Box to Box - Modular")
                If cBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(34263, "Unit Type", "Mulling Construction Method", "Box to Box - Modular", SharedLibrary.QAHistoryActions.QuestionAnswerHiddenByMasterFilterScript, "", winProps.oWindow)
            End If
        End If

        If winProps.QV10_UnitType_CommodityDoorAnswer = "Commodity Door" Then
            If winProps.Q47_UnitType_MullingConstructionMethod IsNot Nothing Then
                winProps.Q47_UnitType_MullingConstructionMethod.Answers.SetVisible(False, "Double-Jamb Continuous")
                If cBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(65858, "Unit Type", "Mulling Construction Method", "Double-Jamb Continuous", SharedLibrary.QAHistoryActions.QuestionAnswerHiddenByMasterFilterScript, "", winProps.oWindow)
            End If
        End If

        ' For the same two answers, three rule methods run in this order on one line. Any answers
        ' they hide are in place before the Craftsman slab check below.
        If winProps.QV10_UnitType_CommodityDoorAnswer = "Commodity Door" OrElse winProps.QV10_UnitType_CommodityDoorAnswer = "Promo Plus" Then WindowQuestionFiltering_R56912(SourceWindow, wrapProps, winProps, wsProps) : WindowQuestionFiltering_R56913(SourceWindow, wrapProps, winProps, wsProps) : WindowQuestionFiltering_R56908(SourceWindow, wrapProps, winProps, wsProps)

        ' AndAlso binds tighter than OrElse, so this reads as (Commodity Door and Craftsman) or
        ' (Promo Plus and Craftsman). The slab style must equal the literal exactly.
        If winProps.QV10_UnitType_CommodityDoorAnswer = "Commodity Door" AndAlso winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "Crafstman Slab" OrElse winProps.QV10_UnitType_CommodityDoorAnswer = "Promo Plus" AndAlso winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "Crafstman Slab" Then
            If winProps.Q42_DoorPanel_EdgeCapand18lockblock IsNot Nothing Then
                winProps.Q42_DoorPanel_EdgeCapand18lockblock.Answers.SetVisible(False, "Edge Cap and 18"" lock block")
                If cBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(57087, "Door Panel", "Edge Cap and 18"" lock block", "Edge Cap and 18"" lock block", SharedLibrary.QAHistoryActions.QuestionAnswerHiddenByMasterFilterScript, "", winProps.oWindow)
            End If
        End If

        ' This block is independent of the previous one. A steel slab on a fire-rated door hides
        ' the same edge-cap answer, but it logs under its own history number.
        If winProps.QV22_UnitType_SlabMaterialAnswer = "Steel" AndAlso winProps.QV54_UnitType_FireRatedDoorAnswer = "Yes" Then
            If winProps.Q42_DoorPanel_EdgeCapand18lockblock IsNot Nothing Then
                winProps.Q42_DoorPanel_EdgeCapand18lockblock.Answers.SetVisible(False, "Edge Cap and 18"" lock block")
                If cBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(86472, "Door Panel", "Edge Cap and 18"" lock block", "Edge Cap and 18"" lock block", SharedLibrary.QAHistoryActions.QuestionAnswerHiddenByMasterFilterScript, "", winProps.oWindow)
            End If
        End If

        ' Runs one more rule method for commodity or promo doors. It comes after the edge-cap
        ' hides above.
        If winProps.QV10_UnitType_CommodityDoorAnswer = "Commodity Door" OrElse winProps.QV10_UnitType_CommodityDoorAnswer = "Promo Plus" Then WindowQuestionFiltering_R56914(SourceWindow, wrapProps, winProps, wsProps)

        ' For a commodity door whose internal-options answer is anything but "Yes", all four
        ' listed Paint answers are hidden. Each hide repeats the Nothing guard.
        If winProps.QV10_UnitType_CommodityDoorAnswer = "Commodity Door" AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then
            If winProps.Q252_ColorFinish_Paint IsNot Nothing Then
                winProps.Q252_ColorFinish_Paint.Answers.SetVisible(False, "Exterior")
                If cBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(65581, "Color / Finish", "Paint", "Exterior", SharedLibrary.QAHistoryActions.QuestionAnswerHiddenByMasterFilterScript, "", winProps.oWindow)
            End If
            If winProps.Q252_ColorFinish_Paint IsNot Nothing Then
                winProps.Q252_ColorFinish_Paint.Answers.SetVisible(False, "Yes (Exterior and Interior Different)")
                If cBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(65589, "Color / Finish", "Paint", "Yes (Exterior and Interior Different)", SharedLibrary.QAHistoryActions.QuestionAnswerHiddenByMasterFilterScript, "", winProps.oWindow)
            End If
            If winProps.Q252_ColorFinish_Paint IsNot Nothing Then
                winProps.Q252_ColorFinish_Paint.Answers.SetVisible(False, "Yes (Exterior and Interior Same)")
                If cBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(65590, "Color / Finish", "Paint", "Yes (Exterior and Interior Same)", SharedLibrary.QAHistoryActions.QuestionAnswerHiddenByMasterFilterScript, "", winProps.oWindow)
            End If
            If winProps.Q252_ColorFinish_Paint IsNot Nothing Then
                winProps.Q252_ColorFinish_Paint.Answers.SetVisible(False, "Interior")
                If cBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(65591, "Color / Finish", "Paint", "Interior", SharedLibrary.QAHistoryActions.QuestionAnswerHiddenByMasterFilterScript, "", winProps.oWindow)
            End If
        End If

        ' Each of these dispatches depends on a single answer or value, and the rule method it
        ' calls decides the detail.
        If winProps.QV10_UnitType_CommodityDoorAnswer = "Builder" Then WindowQuestionFiltering_R71855(SourceWindow, wrapProps, winProps, wsProps)

        If winProps.QV10_UnitType_CommodityDoorAnswer = "Economy" OrElse winProps.QV10_UnitType_CommodityDoorAnswer = "Commodity Stock Program ON" OrElse winProps.QV10_UnitType_CommodityDoorAnswer = "Commodity Stock Program QC" Then WindowQuestionFiltering_R75298(SourceWindow, wrapProps, winProps, wsProps)

        ' Strict comparison: a frame width of exactly 94.25 does not trigger R68310, while 94.3
        ' does.
        If winProps.DV95_FrameWidthValue > 94.25 Then WindowQuestionFiltering_R68310(SourceWindow, wrapProps, winProps, wsProps)

        ' Parsed as series 1 OR (not series 1, Frame type, not series 18, width over 83.375 and
        ' "Complete Unit"). A series 1 window therefore loses "Assembled" whatever its width.
        ' Another series needs a frame wider than 83.375 on a complete unit.
        If winProps.iSeriesID = 1 OrElse winProps.iSeriesID <> 1 AndAlso winProps.iPType = ProductTypes.Frame AndAlso winProps.iSeriesID <> 18 AndAlso winProps.DV95_FrameWidthValue > 83.375 AndAlso winProps.QV5_UnitType_UnitTypeAnswer = "Complete Unit" Then
            If winProps.Q259_UnitType_Assembly IsNot Nothing Then
                winProps.Q259_UnitType_Assembly.Answers.SetVisible(False, "Assembled")
                If cBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(72351, "Unit Type", "Assembly", "Assembled", SharedLibrary.QAHistoryActions.QuestionAnswerHiddenByMasterFilterScript, "", winProps.oWindow)
            End If
        End If

        ' Door and access-door base types lose "Assembled" too. A window may meet both this block
        ' and the one above, and then it gets two history entries for the same answer.
        If winProps.iBasePType = ProductTypes.Door OrElse winProps.iBasePType = ProductTypes.AccessDoor Then
            If winProps.Q259_UnitType_Assembly IsNot Nothing Then
                winProps.Q259_UnitType_Assembly.Answers.SetVisible(False, "Assembled")
                If cBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(72350, "Unit Type", "Assembly", "Assembled", SharedLibrary.QAHistoryActions.QuestionAnswerHiddenByMasterFilterScript, "", winProps.oWindow)
            End If
        End If

        ' For series 1 and 18, both mobile-panel loose-handle answers are hidden.
        If winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 18 Then
            If winProps.Q259_UnitType_Assembly IsNot Nothing Then
                winProps.Q259_UnitType_Assembly.Answers.SetVisible(False, "FA Mobile panel Loose Handle Installed")
                If cBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(87054, "Unit Type", "Assembly", "FA Mobile panel Loose Handle Installed", SharedLibrary.QAHistoryActions.QuestionAnswerHiddenByMasterFilterScript, "", winProps.oWindow)
            End If
            If winProps.Q259_UnitType_Assembly IsNot Nothing Then
                winProps.Q259_UnitType_Assembly.Answers.SetVisible(False, "FA Mobile panel Loose Handle Kit")
                If cBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(80284, "Unit Type", "Assembly", "FA Mobile panel Loose Handle Kit", SharedLibrary.QAHistoryActions.QuestionAnswerHiddenByMasterFilterScript, "", winProps.oWindow)
            End If
        End If

        ' This is the complement of the series test above. Every other series loses the two
        ' knocked-down-with-frame-assembled answers, but only when the internal-options answer is
        ' not "Yes".
        If winProps.iSeriesID <> 1 AndAlso winProps.iSeriesID <> 18 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then
            If winProps.Q259_UnitType_Assembly IsNot Nothing Then
                winProps.Q259_UnitType_Assembly.Answers.SetVisible(False, "Knocked Down (Frame Assembled)")
                If cBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(82384, "Unit Type", "Assembly", "Knocked Down (Frame Assembled)", SharedLibrary.QAHistoryActions.QuestionAnswerHiddenByMasterFilterScript, "", winProps.oWindow)
            End If
            If winProps.Q259_UnitType_Assembly IsNot Nothing Then
                winProps.Q259_UnitType_Assembly.Answers.SetVisible(False, "Knocked Down (Frame Assembled, Handle Installed)")
                If cBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(82385, "Unit Type", "Assembly", "Knocked Down (Frame Assembled, Handle Installed)", SharedLibrary.QAHistoryActions.QuestionAnswerHiddenByMasterFilterScript, "", winProps.oWindow)
            End If
        End If

        ' Access doors lose plain "Knocked Down" unless internal options are shown.
        If winProps.iBasePType = ProductTypes.AccessDoor AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then
            If winProps.Q259_UnitType_Assembly IsNot Nothing Then
                winProps.Q259_UnitType_Assembly.Answers.SetVisible(False, "Knocked Down")
                If cBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(73243, "Unit Type", "Assembly", "Knocked Down", SharedLibrary.QAHistoryActions.QuestionAnswerHiddenByMasterFilterScript, "", winProps.oWindow)
            End If
        End If

        ' Frames up to and including 83.375 wide lose the loose-handle-installed answer, but
        ' series 18 is excluded. Example: width 83.375, series 5, internal answer "No" hides it;
        ' width 83.4 does not.
        If winProps.iBasePType = ProductTypes.Frame AndAlso winProps.iSeriesID <> 18 AndAlso winProps.DV95_FrameWidthValue <= 83.375 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then
            If winProps.Q259_UnitType_Assembly IsNot Nothing Then
                winProps.Q259_UnitType_Assembly.Answers.SetVisible(False, "FA Mobile panel Loose Handle Installed")
                If cBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(80282, "Unit Type", "Assembly", "FA Mobile panel Loose Handle Installed", SharedLibrary.QAHistoryActions.QuestionAnswerHiddenByMasterFilterScript, "", winProps.oWindow)
            End If
        End If

        ' This is the companion to the previous block for the kit answer. It has no series 18
        ' exclusion, so a narrow series 18 frame keeps "Installed" hidden only through the series
        ' block above.
        If winProps.iBasePType = ProductTypes.Frame AndAlso winProps.DV95_FrameWidthValue <= 83.375 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then
            If winProps.Q259_UnitType_Assembly IsNot Nothing Then
                winProps.Q259_UnitType_Assembly.Answers.SetVisible(False, "FA Mobile panel Loose Handle Kit")
                If cBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(80285, "Unit Type", "Assembly", "FA Mobile panel Loose Handle Kit", SharedLibrary.QAHistoryActions.QuestionAnswerHiddenByMasterFilterScript, "", winProps.oWindow)
            End If
        End If

        ' Precedence groups this as (series 1 and not "Yes") or (series 18 and not "Yes"). In
        ' effect, series 1 or 18 without internal options.
        If winProps.iSeriesID = 1 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" OrElse winProps.iSeriesID = 18 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then
            If winProps.Q259_UnitType_Assembly IsNot Nothing Then
                winProps.Q259_UnitType_Assembly.Answers.SetVisible(False, "Knocked Down (Frame Assembled, Handle Installed)")
                If cBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(75971, "Unit Type", "Assembly", "Knocked Down (Frame Assembled, Handle Installed)", SharedLibrary.QAHistoryActions.QuestionAnswerHiddenByMasterFilterScript, "", winProps.oWindow)
            End If
        End If

        ' The aluminum-capped exterior frame material is hidden for series 1 unless internal
        ' options are shown.
        If winProps.iSeriesID = 1 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then
            If winProps.Q31_Frame_ExteriorFrameMaterial IsNot Nothing Then
                winProps.Q31_Frame_ExteriorFrameMaterial.Answers.SetVisible(False, "Aluminum Capped Outside")
                If cBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(87364, "Frame", "Exterior Frame Material", "Aluminum Capped Outside", SharedLibrary.QAHistoryActions.QuestionAnswerHiddenByMasterFilterScript, "", winProps.oWindow)
            End If
        End If

        ' Six series (2, 19, 4, 22, 24, 23) are each paired with the access-door type and the
        ' not-"Yes" test. Any one of them hides the knocked-down-frame-assembled answer.
        If winProps.iBasePType = ProductTypes.AccessDoor AndAlso winProps.iSeriesID = 2 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" OrElse winProps.iBasePType = ProductTypes.AccessDoor AndAlso winProps.iSeriesID = 19 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" OrElse winProps.iBasePType = ProductTypes.AccessDoor AndAlso winProps.iSeriesID = 4 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" OrElse winProps.iBasePType = ProductTypes.AccessDoor AndAlso winProps.iSeriesID = 22 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" OrElse winProps.iBasePType = ProductTypes.AccessDoor AndAlso winProps.iSeriesID = 24 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" OrElse winProps.iBasePType = ProductTypes.AccessDoor AndAlso winProps.iSeriesID = 23 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then
            If winProps.Q259_UnitType_Assembly IsNot Nothing Then
                winProps.Q259_UnitType_Assembly.Answers.SetVisible(False, "Knocked Down (Frame Assembled)")
                If cBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(73385, "Unit Type", "Assembly", "Knocked Down (Frame Assembled)", SharedLibrary.QAHistoryActions.QuestionAnswerHiddenByMasterFilterScript, "", winProps.oWindow)
            End If
        End If

        ' The client-ID condition uses the same lazy cache as the slab conditions. The cached
        ' value then decides whether R73386 runs.
        If winProps.CFNotSet_IsClientIDR1101 Then winProps.CF_IsClientIDR1101 = CustomCondition("IsClientIDR1101", New CustomWindowQuestionFilterConditionParam(SourceWindow)) : winProps.CFNotSet_IsClientIDR1101 = False
        If winProps.CF_IsClientIDR1101 Then WindowQuestionFiltering_R73386(SourceWindow, wrapProps, winProps, wsProps)

        ' The If True guard means this custom action runs on every call. It always runs at this
        ' point, after all the Assembly hides and before the screen and inventory question hides.
        If True Then CustomAction("ManagePackagingType", New CustomWindowQuestionFilterActionParam(SourceWindow))

        ' By De Morgan, the question stays visible only when internal options are "Yes" and the
        ' unit is "Complete Unit". Example: "Yes" with "Panel Only" hides it, and "No" with
        ' "Complete Unit" hides it.
        If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" OrElse winProps.QV5_UnitType_UnitTypeAnswer <> "Complete Unit" Then
            If winProps.Q260_Screen_ScreenShippedSeparately IsNot Nothing Then
                ' Here the whole question is hidden, not one answer, so the history entry passes
                ' an empty answer text.
                winProps.Q260_Screen_ScreenShippedSeparately.Visible = False
                If cBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(83998, "Screen", "Screen Shipped Separately", "", SharedLibrary.QAHistoryActions.QuestionAnswerHiddenByMasterFilterScript, "", winProps.oWindow)
            End If
        End If

        ' Without internal options, both the inventory-mode and QC-by-manager questions are hidden
        ' as whole questions.
        If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then
            If winProps.Q261_UnitType_DisableInventoryMode IsNot Nothing Then
                winProps.Q261_UnitType_DisableInventoryMode.Visible = False
                If cBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(69791, "Unit Type", "Disable Inventory Mode", "", SharedLibrary.QAHistoryActions.QuestionAnswerHiddenByMasterFilterScript, "", winProps.oWindow)
            End If
            If winProps.Q4_UnitType_QCByManager IsNot Nothing Then
                winProps.Q4_UnitType_QCByManager.Visible = False
                If cBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(66081, "Unit Type", "QC By Manager", "", SharedLibrary.QAHistoryActions.QuestionAnswerHiddenByMasterFilterScript, "", winProps.oWindow)
            End If
        End If

        ' The handle-required question is kept only for "Screen Only" units.
        If winProps.QV5_UnitType_UnitTypeAnswer <> "Screen Only" Then
            If winProps.Q262_Screen_ScreenHandleRequired IsNot Nothing Then
                winProps.Q262_Screen_ScreenHandleRequired.Visible = False
                If cBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(73431, "Screen", "Screen Handle Required", "", SharedLibrary.QAHistoryActions.QuestionAnswerHiddenByMasterFilterScript, "", winProps.oWindow)
            End If
        End If

        ' The handle-height question uses a different gate from handle-required: internal options,
        ' not unit type.
        If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then
            If winProps.Q263_Screen_ScreenHandleHeight IsNot Nothing Then
                winProps.Q263_Screen_ScreenHandleHeight.Visible = False
                If cBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(69039, "Screen", "Screen Handle Height", "", SharedLibrary.QAHistoryActions.QuestionAnswerHiddenByMasterFilterScript, "", winProps.oWindow)
            End If
        End If

        ' This runs only for non-complete units when internal options are shown, the reverse of
        ' the screen-shipped hiding case.
        If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Complete Unit" Then WindowQuestionFiltering_R70172(SourceWindow, wrapProps, winProps, wsProps)

        ' Grouped as (Panel Only and Yes) or (Glass Only and Yes). Either unit type with internal
        ' options shown runs R69310.
        If winProps.QV5_UnitType_UnitTypeAnswer = "Panel Only" AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Glass Only" AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" Then WindowQuestionFiltering_R69310(SourceWindow, wrapProps, winProps, wsProps)

        ' Three frame cases hide triple sealed glazing: width over 83.375, or width over 70.375
        ' with the height limit set by sill type (81.1875 for non-PVC sills, 81.5 for all PVC).
        ' Example: width 75 and height 81.3 hides it with a non-PVC sill but not with an all PVC
        ' sill.
        If winProps.iPType = ProductTypes.Frame AndAlso winProps.DV95_FrameWidthValue > 83.375 OrElse winProps.iPType = ProductTypes.Frame AndAlso winProps.DV95_FrameWidthValue > 70.375 AndAlso winProps.DV16_FrameHeightValue > 81.1875 AndAlso winProps.QV92_Frame_SillTypeAnswer <> "All PVC Sill" OrElse winProps.iPType = ProductTypes.Frame AndAlso winProps.DV95_FrameWidthValue > 70.375 AndAlso winProps.DV16_FrameHeightValue > 81.5 AndAlso winProps.QV92_Frame_SillTypeAnswer = "All PVC Sill" Then
            If winProps.Q277_Glass_GlazingMethod IsNot Nothing Then
                winProps.Q277_Glass_GlazingMethod.Answers.SetVisible(False, "Triple - Sealed Unit")
                If cBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(11357, "Glass", "Glazing Method", "Triple - Sealed Unit", SharedLibrary.QAHistoryActions.QuestionAnswerHiddenByMasterFilterScript, "", winProps.oWindow)
            End If
        End If

        ' The last four dispatches are picked by door series pairs or triples. They test iPType,
        ' where the blocks above mostly test iBasePType.
        If winProps.iPType = ProductTypes.Door AndAlso winProps.iSeriesID = 21 OrElse winProps.iPType = ProductTypes.Door AndAlso winProps.iSeriesID = 22 Then WindowQuestionFiltering_R88418(SourceWindow, wrapProps, winProps, wsProps)

        ' Door series 4 or 5 runs R70066.
        If winProps.iPType = ProductTypes.Door AndAlso winProps.iSeriesID = 4 OrElse winProps.iPType = ProductTypes.Door AndAlso winProps.iSeriesID = 5 Then WindowQuestionFiltering_R70066(SourceWindow, wrapProps, winProps, wsProps)

        ' Door series 24 or 23 runs R70068.
        If winProps.iPType = ProductTypes.Door AndAlso winProps.iSeriesID = 24 OrElse winProps.iPType = ProductTypes.Door AndAlso winProps.iSeriesID = 23 Then WindowQuestionFiltering_R70068(SourceWindow, wrapProps, winProps, wsProps)

        ' Door series 6, 2 or 19 runs R88489, which is the final step of the rule set.
        If winProps.iPType = ProductTypes.Door AndAlso winProps.iSeriesID = 6 OrElse winProps.iPType = ProductTypes.Door AndAlso winProps.iSeriesID = 2 OrElse winProps.iPType = ProductTypes.Door AndAlso winProps.iSeriesID = 19 Then WindowQuestionFiltering_R88489(SourceWindow, wrapProps, winProps, wsProps)

    End Sub


#End Region

#End Region

End Class
