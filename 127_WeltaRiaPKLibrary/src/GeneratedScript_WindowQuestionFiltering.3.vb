' Runs one ordered pass of show-and-hide rules over the questions, answers and question groups of
' a single window. Each rule builds a Boolean from the product type, series, shape, earlier
' answers, dimensions or named custom conditions, then hides or shows its target. The rules share
' and change the same question objects, so a later rule can undo an earlier one; reordering them
' changes the outcome. Custom condition results are cached in winProps through paired
' CF_/CFNotSet_ fields, so each named condition is evaluated at most once. Three sub-rule methods
' are called at fixed points in the sequence.
Imports WeltaRia.CommonLibrary
Imports WeltaRia.PKObjects
Imports WeltaRia.PKObjects.IPKQAScript
Imports ZALDETIA.Properties
Imports WeltaRia.Base
Imports WeltaRia.PKInterface
Imports WeltaRia.BaseProxies
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.PKObjects.IVisibility_Base
Imports WeltaRia.PKObjects.IWindow_Base
Imports WeltaRia.PKObjects.IQuestion_Base
Imports WeltaRia.PKObjects.IAnswer_Base
Imports WeltaRia.PKObjects.IWindowSet_Base
Imports WeltaRia.PKObjects.IWindowDefaultValue_Base
Imports WeltaRia.PKObjects.IQuestionGroup_Base
Imports WeltaRia.PKObjects.IQuestionFamily_Base
Imports WeltaRia.PKObjects.IVariable_Base
Imports WeltaRia.PKObjects.IVariableQuestionSetValue_Base
Imports WeltaRia.PKObjects.IVariableAnswerOptionSetValue_Base
Imports WeltaRia.PKObjects.IComponent_Base
Imports WeltaRia.PKObjects.IComponentDetail_Base
Imports WeltaRia.PKObjects.IObject_Base
Imports WeltaRia.PKObjects.IRuleVariable_Base
Imports WeltaRia.PKObjects.IRuleProcedure_Base
Imports WeltaRia.PKObjects.IAnswerOption_Base
Imports WeltaRia.PKObjects.IFilter_Base
Imports WeltaRia.PKObjects.IDefaultValue_Base
Imports WeltaRia.PKObjects.IControlDefinition_Base
Imports WeltaRia.PKObjects.IPartElevationParameter_Base
Imports WeltaRia.PKObjects.IBusinessDelta_Base
Imports WeltaRia.PKObjects.INotification_Base
Imports WeltaRia.PKObjects.ITask_Base
Imports WeltaRia.PKObjects.ILabor_Base
Imports WeltaRia.PKObjects.IQuestionPart_Base

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

    ''' <summary>
    ''' Takes the window's wrapper, window and window-set info objects and applies each rule in
    ''' turn, mutating the question objects held by winProps. Every target is checked for Nothing
    ''' before use, so a rule whose question or group is absent changes nothing and writes no
    ''' history. After each change, a history entry is written only when CanViewQAScriptHistory is
    ''' on. The entry passes a numeric rule ID, the group, question and answer captions (answer
    ''' empty for whole-question actions), the action and the window.
    ''' </summary>
    <JitInPKCaching>
    Private Sub WindowQuestionFiltering_S4(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        ' Starts at True, so the first rule depends only on the question being present.
        Dim ruleApplies As Boolean = True

        ' Hides the "No" answer for every window. The rule at the "= Yes" test below shows it
        ' again when QV3 is "Yes", so that rule must stay after this one or "No" would stay
        ' hidden.
        If ruleApplies AndAlso winProps.Q2_UnitType_Liquidation IsNot Nothing Then
            winProps.Q2_UnitType_Liquidation.Answers.SetVisible(False, "No")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(79766, "Unit Type", "Liquidation", "No", SharedLibrary.QAHistoryActions.Make_Invisible, "", winProps.oWindow)
            End If
        End If

        ' For any QV3 value other than "Yes" (a Nothing answer compares like an empty string in
        ' VB, so it counts here too), both the "Unanswered" answer and the whole Liquidation
        ' question are hidden.
        ruleApplies = winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes"
        If ruleApplies Then
            If winProps.Q2_UnitType_Liquidation IsNot Nothing Then
                winProps.Q2_UnitType_Liquidation.Answers.SetVisible(False, "Unanswered")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(79768, "Unit Type", "Liquidation", "Unanswered", SharedLibrary.QAHistoryActions.Make_Invisible, "", winProps.oWindow)
                End If
            End If
            If winProps.Q2_UnitType_Liquidation IsNot Nothing Then
                winProps.Q2_UnitType_Liquidation.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(79767, "Unit Type", "Liquidation", "", SharedLibrary.QAHistoryActions.Make_Invisible, "", winProps.oWindow)
                End If
            End If
        End If

        ' This is the exact complement of the test above, so exactly one of the two Liquidation
        ' blocks runs for any QV3 value.
        ruleApplies = winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes"
        If ruleApplies AndAlso winProps.Q2_UnitType_Liquidation IsNot Nothing Then
            winProps.Q2_UnitType_Liquidation.Answers.SetVisible(True, "No")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(79769, "Unit Type", "Liquidation", "No", SharedLibrary.QAHistoryActions.Make_Visible, "", winProps.oWindow)
            End If
        End If

        ' Reapplies the same non-"Yes" test as the Liquidation rule; it is recomputed rather than
        ' reused because ruleApplies was overwritten in between.
        ruleApplies = winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes"
        If ruleApplies AndAlso winProps.Q4_UnitType_QCByManager IsNot Nothing Then
            winProps.Q4_UnitType_QCByManager.Visible = False
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(66080, "Unit Type", "QC By Manager", "", SharedLibrary.QAHistoryActions.Make_Invisible, "", winProps.oWindow)
            End If
        End If

        ' An OR chain: any one of TSPA, TDPA, or a unit type answer other than "Complete Unit"
        ' hides Scheduling Priority. For example, a TDPA window hides it even when the answer is
        ' "Complete Unit", and a TC window with "Complete Unit" keeps it.
        ruleApplies = winProps.iPType = ProductTypes.TSPA
        If Not ruleApplies Then
            ruleApplies = winProps.iPType = ProductTypes.TDPA
        End If
        If Not ruleApplies Then
            ruleApplies = winProps.QV5_UnitType_UnitTypeAnswer <> "Complete Unit"
        End If
        If ruleApplies AndAlso winProps.Q6_UnitType_SchedulingPriority IsNot Nothing Then
            winProps.Q6_UnitType_SchedulingPriority.Visible = False
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(79796, "Unit Type", "Scheduling Priority", "", SharedLibrary.QAHistoryActions.Make_Invisible, "", winProps.oWindow)
            End If
        End If

        ruleApplies = winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes"
        If ruleApplies Then
            If winProps.Q7_UnitType_RepairReship IsNot Nothing Then
                winProps.Q7_UnitType_RepairReship.Answers.SetVisible(False, "Yes")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(88364, "Unit Type", "Repair Reship", "Yes", SharedLibrary.QAHistoryActions.Make_Invisible, "", winProps.oWindow)
                End If
            End If
            If winProps.Q7_UnitType_RepairReship IsNot Nothing Then
                winProps.Q7_UnitType_RepairReship.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(88361, "Unit Type", "Repair Reship", "", SharedLibrary.QAHistoryActions.Make_Invisible, "", winProps.oWindow)
                End If
            End If
        End If

        ' Works out to (TC and rectangle) or (not TC). The only case left visible is a TC window
        ' with a shape other than Rectangle.
        ruleApplies = winProps.iPType = ProductTypes.TC AndAlso winProps.iShape = WindowTypes.Rectangle
        If Not ruleApplies Then
            ruleApplies = winProps.iPType <> ProductTypes.TC
        End If
        If ruleApplies AndAlso winProps.Q8_UnitType_TemplateRequired IsNot Nothing Then
            winProps.Q8_UnitType_TemplateRequired.Visible = False
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(75295, "Unit Type", "Template Required", "", SharedLibrary.QAHistoryActions.Make_Invisible, "", winProps.oWindow)
            End If
        End If

        ' If UserObject is Nothing the first test is False, so only a TSPA window hides the
        ' question then. With a non-manufacturer user it is hidden for any product type.
        ruleApplies = UserObject IsNot Nothing AndAlso Not UserObject.Manufacturer
        If Not ruleApplies Then
            ruleApplies = winProps.iPType = ProductTypes.TSPA
        End If
        If ruleApplies AndAlso winProps.Q9_UnitType_DrawingSuppliedbyCustomer IsNot Nothing Then
            winProps.Q9_UnitType_DrawingSuppliedbyCustomer.Visible = False
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(76825, "Unit Type", "Drawing Supplied by Customer", "", SharedLibrary.QAHistoryActions.Make_Invisible, "", winProps.oWindow)
            End If
        End If

        ' Any of the three listed Commodity Door answers hides only the "Yes" answer of Drawing
        ' Supplied by Customer. The question may already be wholly hidden by the rule above.
        ruleApplies = winProps.QV10_UnitType_CommodityDoorAnswer = "Economy"
        If Not ruleApplies Then
            ruleApplies = winProps.QV10_UnitType_CommodityDoorAnswer = "Commodity Stock Program ON"
        End If
        If Not ruleApplies Then
            ruleApplies = winProps.QV10_UnitType_CommodityDoorAnswer = "Commodity Stock Program QC"
        End If
        If ruleApplies AndAlso winProps.Q9_UnitType_DrawingSuppliedbyCustomer IsNot Nothing Then
            winProps.Q9_UnitType_DrawingSuppliedbyCustomer.Answers.SetVisible(False, "Yes")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(79806, "Unit Type", "Drawing Supplied by Customer", "Yes", SharedLibrary.QAHistoryActions.Make_Invisible, "", winProps.oWindow)
            End If
        End If

        ' The custom condition is evaluated only for TC windows. A non-TC window skips it and
        ' leaves its cache flag set.
        ruleApplies = winProps.iPType = ProductTypes.TC
        If ruleApplies Then
            ' The cache step is the same for every custom condition in this method. The result of
            ' CustomCondition, given the condition name and a parameter wrapping SourceWindow, is
            ' stored in the CF_ field, and the CFNotSet_ flag is cleared. Any later request for
            ' the same name on this winProps reuses the stored value instead of calling again.
            If winProps.CFNotSet_IsAssociatedWithCommon Then
                winProps.CF_IsAssociatedWithCommon = CustomCondition("IsAssociatedWithCommon", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsAssociatedWithCommon = False
            End If
            ruleApplies = winProps.CF_IsAssociatedWithCommon
        End If
        If ruleApplies Then
            ' The same TC-and-associated rule hides two separate questions, Ship Early and
            ' UnitTag, each with its own history entry.
            If winProps.Q11_UnitType_ShipEarly IsNot Nothing Then
                winProps.Q11_UnitType_ShipEarly.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(88092, "Unit Type", "Ship Early", "", SharedLibrary.QAHistoryActions.Make_Invisible, "", winProps.oWindow)
                End If
            End If
            If winProps.Q12_UnitType_UnitTag IsNot Nothing Then
                winProps.Q12_UnitType_UnitTag.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(88378, "Unit Type", "UnitTag", "", SharedLibrary.QAHistoryActions.Make_Invisible, "", winProps.oWindow)
                End If
            End If
        End If

        ' Three chained inequalities. "All PVC Sill" stays available only for series 21, 22 and
        ' 23; a series 14 window, for example, has it hidden.
        ruleApplies = winProps.iSeriesID <> 22
        ruleApplies = ruleApplies AndAlso winProps.iSeriesID <> 21
        ruleApplies = ruleApplies AndAlso winProps.iSeriesID <> 23
        If ruleApplies AndAlso winProps.Q14_Frame_SillType IsNot Nothing Then
            winProps.Q14_Frame_SillType.Answers.SetVisible(False, "All PVC Sill")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(89030, "Frame", "Sill Type", "All PVC Sill", SharedLibrary.QAHistoryActions.Make_Invisible, "", winProps.oWindow)
            End If
        End If

        ' This is the first of three rules that can hide the "Fiberglass" slab answer. Each one
        ' logs its own entry, so more than one matching rule writes more than one history row for
        ' the same answer.
        ruleApplies = winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes"
        If ruleApplies AndAlso winProps.Q15_UnitType_SlabMaterial IsNot Nothing Then
            winProps.Q15_UnitType_SlabMaterial.Answers.SetVisible(False, "Fiberglass")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(88100, "Unit Type", "Slab Material", "Fiberglass", SharedLibrary.QAHistoryActions.Make_Invisible, "", winProps.oWindow)
            End If
        End If

        ' A storm door always hides "Lift & Slide Handle". Any other product hides it only when
        ' the frame height is strictly above 81 and the glass type matches that literal exactly. A
        ' height of exactly 81.0 keeps the answer.
        ruleApplies = winProps.iPType = ProductTypes.StormDoor
        If Not ruleApplies Then
            ruleApplies = winProps.DV16_FrameHeightValue > 81.0F
            ruleApplies = ruleApplies AndAlso winProps.QV18_Glass_GlassTypeAnswer = "Internal Blinds (Raise/Lower, TIlt)"
        End If
        If ruleApplies AndAlso winProps.Q20_Hardware_LockType IsNot Nothing Then
            winProps.Q20_Hardware_LockType.Answers.SetVisible(False, "Lift & Slide Handle")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(86310, "Hardware", "Lock Type", "Lift & Slide Handle", SharedLibrary.QAHistoryActions.Make_Invisible, "", winProps.oWindow)
            End If
        End If

        ' Hides every question in the Parts group unless the product is TSPA. The history entry
        ' carries an empty question and answer because the action is on the whole group.
        ruleApplies = winProps.iPType <> ProductTypes.TSPA
        If ruleApplies AndAlso winProps.Group21_Parts IsNot Nothing Then
            winProps.Group21_Parts.Questions.HideAllQuestions()
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(74291, "Parts", "", "", SharedLibrary.QAHistoryActions.Make_Invisible, "", winProps.oWindow)
            End If
        End If

        ' Series 14 or 13 hands off to a separate rule method with the same four arguments. It
        ' runs at this point in the sequence, so every rule below acts after it on the same
        ' question objects.
        ruleApplies = winProps.iSeriesID = 14
        If Not ruleApplies Then
            ruleApplies = winProps.iSeriesID = 13
        End If
        If ruleApplies Then
            WindowQuestionFiltering_R75296(SourceWindow, wrapProps, winProps, wsProps)
        End If

        ' Forced True, so both MasterGrain manufacturer answers are hidden on every window that
        ' has these questions.
        ruleApplies = True
        If ruleApplies Then
            If winProps.Q24_SidelitePanel_FiberglassSideliteManufacturer IsNot Nothing Then
                winProps.Q24_SidelitePanel_FiberglassSideliteManufacturer.Answers.SetVisible(False, "MasterGrain")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76076, "Sidelite Panel", "Fiberglass Sidelite Manufacturer", "MasterGrain", SharedLibrary.QAHistoryActions.Make_Invisible, "", winProps.oWindow)
                End If
            End If
            If winProps.Q26_DoorPanel_FiberglassSlabManufacturer IsNot Nothing Then
                winProps.Q26_DoorPanel_FiberglassSlabManufacturer.Answers.SetVisible(False, "MasterGrain")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76075, "Door Panel", "Fiberglass Slab Manufacturer", "MasterGrain", SharedLibrary.QAHistoryActions.Make_Invisible, "", winProps.oWindow)
                End If
            End If
        End If

        ' All three must hold: TC, rectangle, and a "Welded PVC" transom frame material answer.
        ruleApplies = winProps.iPType = ProductTypes.TC AndAlso winProps.iShape = WindowTypes.Rectangle AndAlso winProps.QV27_Frame_TransomFrameMaterialAnswer = "Welded PVC"
        If ruleApplies AndAlso winProps.Q28_UnitType_MastergrainFrame IsNot Nothing Then
            winProps.Q28_UnitType_MastergrainFrame.Visible = False
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(76860, "Unit Type", "Mastergrain Frame", "", SharedLibrary.QAHistoryActions.Make_Invisible, "", winProps.oWindow)
            End If
        End If

        ' Independent of the rule above. This one hides only the "Mastergrain Frame" answer, when
        ' slab, manufacturer and texture all match, so the question can lose the answer, be
        ' hidden, or both.
        ruleApplies = winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass"
        ruleApplies = ruleApplies AndAlso winProps.QV29_UnitType_FiberglassDoorManufacturerAnswer = "MasterGrain"
        ruleApplies = ruleApplies AndAlso winProps.QV30_UnitType_FiberglassDoorTextureAnswer = "Smooth"
        If ruleApplies AndAlso winProps.Q28_UnitType_MastergrainFrame IsNot Nothing Then
            winProps.Q28_UnitType_MastergrainFrame.Answers.SetVisible(False, "Mastergrain Frame")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(79735, "Unit Type", "Mastergrain Frame", "Mastergrain Frame", SharedLibrary.QAHistoryActions.Make_Invisible, "", winProps.oWindow)
            End If
        End If

        ' Unconditional, like the earlier forced-True rule.
        ruleApplies = True
        If ruleApplies AndAlso winProps.Q31_Frame_ExteriorFrameMaterial IsNot Nothing Then
            winProps.Q31_Frame_ExteriorFrameMaterial.Answers.SetVisible(False, "Mastergrain Fiberglass Skin")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(76081, "Frame", "Exterior Frame Material", "Mastergrain Fiberglass Skin", SharedLibrary.QAHistoryActions.Make_Invisible, "", winProps.oWindow)
            End If
        End If

        ' A Steel slab hides four textured moulding answers on the door panel and the same four on
        ' the sidelite moulding question. Because every call here hides, their order does not
        ' affect the result, though history rows are written in this order.
        ruleApplies = winProps.QV22_UnitType_SlabMaterialAnswer = "Steel"
        If ruleApplies Then
            If winProps.Q32_DoorPanel_GlassMoulding IsNot Nothing Then
                winProps.Q32_DoorPanel_GlassMoulding.Answers.SetVisible(False, "Mastergrain Textured Adler")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76108, "Door Panel", "Glass Moulding", "Mastergrain Textured Adler", SharedLibrary.QAHistoryActions.Make_Invisible, "", winProps.oWindow)
                End If
            End If
            If winProps.Q32_DoorPanel_GlassMoulding IsNot Nothing Then
                winProps.Q32_DoorPanel_GlassMoulding.Answers.SetVisible(False, "Mastergrain Textured C/M")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76109, "Door Panel", "Glass Moulding", "Mastergrain Textured C/M", SharedLibrary.QAHistoryActions.Make_Invisible, "", winProps.oWindow)
                End If
            End If
            If winProps.Q32_DoorPanel_GlassMoulding IsNot Nothing Then
                winProps.Q32_DoorPanel_GlassMoulding.Answers.SetVisible(False, "Mastergrain Textured Fir")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76110, "Door Panel", "Glass Moulding", "Mastergrain Textured Fir", SharedLibrary.QAHistoryActions.Make_Invisible, "", winProps.oWindow)
                End If
            End If
            If winProps.Q32_DoorPanel_GlassMoulding IsNot Nothing Then
                winProps.Q32_DoorPanel_GlassMoulding.Answers.SetVisible(False, "Mastergrain Textured Oak")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76111, "Door Panel", "Glass Moulding", "Mastergrain Textured Oak", SharedLibrary.QAHistoryActions.Make_Invisible, "", winProps.oWindow)
                End If
            End If
            If winProps.Q33_SidelitePanel_SideliteGlassMoulding IsNot Nothing Then
                winProps.Q33_SidelitePanel_SideliteGlassMoulding.Answers.SetVisible(False, "Mastergrain Textured C/M")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76113, "Sidelite Panel", "Sidelite Glass Moulding", "Mastergrain Textured C/M", SharedLibrary.QAHistoryActions.Make_Invisible, "", winProps.oWindow)
                End If
            End If
            If winProps.Q33_SidelitePanel_SideliteGlassMoulding IsNot Nothing Then
                winProps.Q33_SidelitePanel_SideliteGlassMoulding.Answers.SetVisible(False, "Mastergrain Textured Fir")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76114, "Sidelite Panel", "Sidelite Glass Moulding", "Mastergrain Textured Fir", SharedLibrary.QAHistoryActions.Make_Invisible, "", winProps.oWindow)
                End If
            End If
            If winProps.Q33_SidelitePanel_SideliteGlassMoulding IsNot Nothing Then
                winProps.Q33_SidelitePanel_SideliteGlassMoulding.Answers.SetVisible(False, "Mastergrain Textured Adler")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76112, "Sidelite Panel", "Sidelite Glass Moulding", "Mastergrain Textured Adler", SharedLibrary.QAHistoryActions.Make_Invisible, "", winProps.oWindow)
                End If
            End If
            If winProps.Q33_SidelitePanel_SideliteGlassMoulding IsNot Nothing Then
                winProps.Q33_SidelitePanel_SideliteGlassMoulding.Answers.SetVisible(False, "Mastergrain Textured Oak")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76115, "Sidelite Panel", "Sidelite Glass Moulding", "Mastergrain Textured Oak", SharedLibrary.QAHistoryActions.Make_Invisible, "", winProps.oWindow)
                End If
            End If
        End If

        ' Repeats the series 13/14 test to call a second rule method. It sits after the moulding
        ' rules, so it sees their changes.
        ruleApplies = winProps.iSeriesID = 14
        If Not ruleApplies Then
            ruleApplies = winProps.iSeriesID = 13
        End If
        If ruleApplies Then
            WindowQuestionFiltering_R76037(SourceWindow, wrapProps, winProps, wsProps)
        End If

        ' Both conditions are needed: a Steel slab and a QV3 answer other than "Yes".
        ruleApplies = winProps.QV22_UnitType_SlabMaterialAnswer = "Steel"
        ruleApplies = ruleApplies AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes"
        If ruleApplies AndAlso winProps.Q42_DoorPanel_EdgeCapand18lockblock IsNot Nothing Then
            winProps.Q42_DoorPanel_EdgeCapand18lockblock.Answers.SetVisible(False, "No Edge Cap")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                ' The doubled quote inside the caption literal is how VB writes one quote
                ' character, so the logged caption contains a single inch mark.
                SharedLibrary.AddQAScriptHistory(86836, "Door Panel", "Edge Cap and 18"" lock block", "No Edge Cap", SharedLibrary.QAHistoryActions.Make_Invisible, "", winProps.oWindow)
            End If
        End If

        ' All three must hold: not a fiberglass door, a call width value below zero, and a call
        ' width answer different from the literal " -1" (leading space included in the
        ' comparison).
        ruleApplies = winProps.iPType <> ProductTypes.FiberglassDoor AndAlso winProps.DV43_CallWidthValue < 0.0F
        ruleApplies = ruleApplies AndAlso winProps.DV44_CallWidthAnswer <> " -1"
        If ruleApplies AndAlso winProps.Q15_UnitType_SlabMaterial IsNot Nothing Then
            winProps.Q15_UnitType_SlabMaterial.Answers.SetVisible(False, "Fiberglass")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(66426, "Unit Type", "Slab Material", "Fiberglass", SharedLibrary.QAHistoryActions.Make_Invisible, "", winProps.oWindow)
            End If
        End If

        ' Hides the Fiberglass slab answer when the call height value is negative and its answer
        ' differs from " -1". Otherwise it hides it when IsSlabCallWidth30 is true. That custom
        ' condition is fetched only when the first part is False.
        ruleApplies = winProps.DV45_CallHeightValue < 0.0F
        ruleApplies = ruleApplies AndAlso winProps.DV46_CallHeightAnswer <> " -1"
        If Not ruleApplies Then
            If winProps.CFNotSet_IsSlabCallWidth30 Then
                winProps.CF_IsSlabCallWidth30 = CustomCondition("IsSlabCallWidth30", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsSlabCallWidth30 = False
            End If
            ruleApplies = winProps.CF_IsSlabCallWidth30
        End If
        If ruleApplies AndAlso winProps.Q15_UnitType_SlabMaterial IsNot Nothing Then
            winProps.Q15_UnitType_SlabMaterial.Answers.SetVisible(False, "Fiberglass")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(66597, "Unit Type", "Slab Material", "Fiberglass", SharedLibrary.QAHistoryActions.Make_Invisible, "", winProps.oWindow)
            End If
        End If

        ' IsSlabCallWidth34 is fetched before any test, so it is evaluated on every pass through
        ' this rule even when the later conditions decide the result.
        If winProps.CFNotSet_IsSlabCallWidth34 Then
            winProps.CF_IsSlabCallWidth34 = CustomCondition("IsSlabCallWidth34", New CustomWindowQuestionFilterConditionParam(SourceWindow))
            winProps.CFNotSet_IsSlabCallWidth34 = False
        End If
        ' The rule is (not W34 and not W36 and not W12) or (not H79). Tracing the short-circuits,
        ' "Climatec (Woodgrain)" survives only when one of widths 34, 36 or 12 is true and H79 is
        ' true. Example: W34 true makes ruleApplies False, skips W36 and W12, then H79 false flips
        ' it back to True and hides the answer.
        ruleApplies = Not winProps.CF_IsSlabCallWidth34
        If ruleApplies Then
            If winProps.CFNotSet_IsSlabCallWidth36 Then
                winProps.CF_IsSlabCallWidth36 = CustomCondition("IsSlabCallWidth36", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsSlabCallWidth36 = False
            End If
            ruleApplies = Not winProps.CF_IsSlabCallWidth36
        End If
        If ruleApplies Then
            If winProps.CFNotSet_IsSlabCallWidth12 Then
                winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsSlabCallWidth12 = False
            End If
            ruleApplies = Not winProps.CF_IsSlabCallWidth12
        End If
        ' H79 is cached here, so the Builder rule below reuses this value without calling
        ' CustomCondition again.
        If Not ruleApplies Then
            If winProps.CFNotSet_IsSlabCallHeight79 Then
                winProps.CF_IsSlabCallHeight79 = CustomCondition("IsSlabCallHeight79", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsSlabCallHeight79 = False
            End If
            ruleApplies = Not winProps.CF_IsSlabCallHeight79
        End If
        If ruleApplies AndAlso winProps.Q30_UnitType_FiberglassDoorTexture IsNot Nothing Then
            winProps.Q30_UnitType_FiberglassDoorTexture.Answers.SetVisible(False, "Climatec (Woodgrain)")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(67410, "Unit Type", "Fiberglass Door Texture", "Climatec (Woodgrain)", SharedLibrary.QAHistoryActions.Make_Invisible, "", winProps.oWindow)
            End If
        End If

        ' IsDev is always evaluated. IsClientIDD1994 is fetched only when IsDev is false, since a
        ' true IsDev already makes ruleApplies False.
        If winProps.CFNotSet_IsDev Then
            winProps.CF_IsDev = CustomCondition("IsDev", New CustomWindowQuestionFilterConditionParam(SourceWindow))
            winProps.CFNotSet_IsDev = False
        End If
        ruleApplies = Not winProps.CF_IsDev
        If ruleApplies Then
            If winProps.CFNotSet_IsClientIDD1994 Then
                winProps.CF_IsClientIDD1994 = CustomCondition("IsClientIDD1994", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsClientIDD1994 = False
            End If
            ruleApplies = Not winProps.CF_IsClientIDD1994
        End If
        ' From here each step runs only while ruleApplies is still False, forming an OR chain.
        ' "Builder" is hidden unless all of these hold: IsDev or the client condition, a Steel
        ' slab, at least one of widths 30/32/34/36, H79, a single door, and an entry-door base
        ' type. Any one failing ends the chain with True.
        If Not ruleApplies Then
            ruleApplies = winProps.QV22_UnitType_SlabMaterialAnswer <> "Steel"
        End If
        If Not ruleApplies Then
            ' IsSlabCallWidth30 and IsSlabCallWidth34 may already be cached by the earlier slab
            ' rules, in which case these blocks only read the stored result. IsSlabCallWidth32 is
            ' requested only here.
            If winProps.CFNotSet_IsSlabCallWidth30 Then
                winProps.CF_IsSlabCallWidth30 = CustomCondition("IsSlabCallWidth30", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsSlabCallWidth30 = False
            End If
            ruleApplies = Not winProps.CF_IsSlabCallWidth30
            If ruleApplies Then
                If winProps.CFNotSet_IsSlabCallWidth32 Then
                    winProps.CF_IsSlabCallWidth32 = CustomCondition("IsSlabCallWidth32", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsSlabCallWidth32 = False
                End If
                ruleApplies = Not winProps.CF_IsSlabCallWidth32
            End If
            If ruleApplies Then
                If winProps.CFNotSet_IsSlabCallWidth34 Then
                    winProps.CF_IsSlabCallWidth34 = CustomCondition("IsSlabCallWidth34", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsSlabCallWidth34 = False
                End If
                ruleApplies = Not winProps.CF_IsSlabCallWidth34
            End If
            If ruleApplies Then
                If winProps.CFNotSet_IsSlabCallWidth36 Then
                    winProps.CF_IsSlabCallWidth36 = CustomCondition("IsSlabCallWidth36", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsSlabCallWidth36 = False
                End If
                ruleApplies = Not winProps.CF_IsSlabCallWidth36
            End If
        End If
        If Not ruleApplies Then
            If winProps.CFNotSet_IsSlabCallHeight79 Then
                winProps.CF_IsSlabCallHeight79 = CustomCondition("IsSlabCallHeight79", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsSlabCallHeight79 = False
            End If
            ruleApplies = Not winProps.CF_IsSlabCallHeight79
        End If
        ' A Nothing check is not needed for the enum comparisons; only the target question below
        ' is guarded.
        If Not ruleApplies Then
            ruleApplies = winProps.iPConf <> ProductConfigurations.SingleDoor
        End If
        If Not ruleApplies Then
            ruleApplies = winProps.iBasePType <> ProductTypes.EntryDoor
        End If
        If ruleApplies AndAlso winProps.Q10_UnitType_CommodityDoor IsNot Nothing Then
            winProps.Q10_UnitType_CommodityDoor.Answers.SetVisible(False, "Builder")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(71853, "Unit Type", "Commodity Door", "Builder", SharedLibrary.QAHistoryActions.Make_Invisible, "", winProps.oWindow)
            End If
        End If

        ' Shows Mulling Construction Method for complete units. The next rule can hide it again
        ' for a single entry door, and because it runs later, hiding wins when both hold.
        ruleApplies = winProps.QV5_UnitType_UnitTypeAnswer = "Complete Unit"
        If ruleApplies AndAlso winProps.Q47_UnitType_MullingConstructionMethod IsNot Nothing Then
            winProps.Q47_UnitType_MullingConstructionMethod.Visible = True
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(5636, "Unit Type", "Mulling Construction Method", "", SharedLibrary.QAHistoryActions.Make_Visible, "", winProps.oWindow)
            End If
        End If

        ruleApplies = winProps.iBasePType = ProductTypes.EntryDoor AndAlso winProps.iPConf = ProductConfigurations.SingleDoor
        If ruleApplies AndAlso winProps.Q47_UnitType_MullingConstructionMethod IsNot Nothing Then
            winProps.Q47_UnitType_MullingConstructionMethod.Visible = False
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(22340, "Unit Type", "Mulling Construction Method", "", SharedLibrary.QAHistoryActions.Make_Invisible, "", winProps.oWindow)
            End If
        End If

        ' Independently of whether the question is visible, "Box to Box - Modular" is hidden for
        ' any QV3 answer other than "Yes".
        ruleApplies = winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes"
        If ruleApplies AndAlso winProps.Q47_UnitType_MullingConstructionMethod IsNot Nothing Then
            winProps.Q47_UnitType_MullingConstructionMethod.Answers.SetVisible(False, "Box to Box - Modular")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(65852, "Unit Type", "Mulling Construction Method", "Box to Box - Modular", SharedLibrary.QAHistoryActions.Make_Invisible, "", winProps.oWindow)
            End If
        End If

        ' French and fiberglass base types both lose the "Double-Jamb Continuous" answer.
        ruleApplies = winProps.iBasePType = ProductTypes.FrenchDoor
        If Not ruleApplies Then
            ruleApplies = winProps.iBasePType = ProductTypes.FiberglassDoor
        End If
        If ruleApplies AndAlso winProps.Q47_UnitType_MullingConstructionMethod IsNot Nothing Then
            winProps.Q47_UnitType_MullingConstructionMethod.Answers.SetVisible(False, "Double-Jamb Continuous")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(66649, "Unit Type", "Mulling Construction Method", "Double-Jamb Continuous", SharedLibrary.QAHistoryActions.Make_Invisible, "", winProps.oWindow)
            End If
        End If

        ' Both excluded widths, 13.25 and 15.25, are exactly representable as Single values, so
        ' the inequality tests behave predictably for values stored as those numbers. The
        ' window-set product type is read from wsProps, not winProps, and must be FiberglassDoor
        ' along with a Fiberglass slab answer before the third sub-rule method runs.
        ruleApplies = winProps.DV48_SideliteCallWidthValue <> 13.25F
        ruleApplies = ruleApplies AndAlso winProps.DV48_SideliteCallWidthValue <> 15.25F
        ruleApplies = ruleApplies AndAlso wsProps.iWSPType = ProductTypes.FiberglassDoor AndAlso winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass"
        If ruleApplies Then
            WindowQuestionFiltering_R65522(SourceWindow, wrapProps, winProps, wsProps)
        End If

        ' Sidelites without transom: the question is shown and also locked, but the history entry
        ' records only the visibility change.
        ruleApplies = winProps.iBasePType = ProductTypes.EntryDoor AndAlso winProps.iPConf = ProductConfigurations.DoorWithSidelites
        If ruleApplies AndAlso winProps.Q49_UnitType_OperationVenting IsNot Nothing Then
            winProps.Q49_UnitType_OperationVenting.Visible = True
            winProps.Q49_UnitType_OperationVenting.Locked = True
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(6324, "Unit Type", "Operation / Venting", "", SharedLibrary.QAHistoryActions.Make_Visible, "", winProps.oWindow)
            End If
        End If

        ' Same show-and-lock action for the sidelites-and-transom configuration, under a separate
        ' history ID.
        ruleApplies = winProps.iBasePType = ProductTypes.EntryDoor AndAlso winProps.iPConf = ProductConfigurations.DoorWithSidelitesAndTransom
        If ruleApplies AndAlso winProps.Q49_UnitType_OperationVenting IsNot Nothing Then
            winProps.Q49_UnitType_OperationVenting.Visible = True
            winProps.Q49_UnitType_OperationVenting.Locked = True
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(6325, "Unit Type", "Operation / Venting", "", SharedLibrary.QAHistoryActions.Make_Visible, "", winProps.oWindow)
            End If
        End If

        'One answer is added to "Operations/Venting" for sidelite units
        ruleApplies = winProps.iBasePType = ProductTypes.EntryDoor AndAlso winProps.iPConf = ProductConfigurations.DoorWithSidelites
        ' Only the plain sidelite configuration gets this answer. A door with sidelites and
        ' transom has the question shown but not this answer made visible here.
        If ruleApplies AndAlso winProps.Q49_UnitType_OperationVenting IsNot Nothing Then
            winProps.Q49_UnitType_OperationVenting.Answers.SetVisible(True, "Semi Operational Sidelite")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(8495, "Unit Type", "Operation / Venting", "Semi Operational Sidelite", SharedLibrary.QAHistoryActions.Make_Visible, "", winProps.oWindow)
            End If
        End If
    End Sub

End Class
