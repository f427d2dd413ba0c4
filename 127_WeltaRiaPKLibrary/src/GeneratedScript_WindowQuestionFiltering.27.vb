' Applies an ordered chain of dependent rules to one window's configuration questions, reading
' answer strings from winProps and turning whole questions or individual answers visible or
' invisible. Custom conditions are evaluated on demand through CustomCondition and cached on
' winProps as pairs: a CF_ value plus a CFNotSet_ flag that is cleared once the value is stored.
' Later rules in the same call can reverse what earlier ones set on the same question. Each change
' that happens is also written to the QA script history when the application config allows it.
' Some rules hand off to other WindowQuestionFiltering_R methods or to named CustomAction
' handlers.
Imports WeltaRia.VSAPKLibrary
Imports System.Data.OleDb
Imports ZALDETIA.DataServices
Imports WeltaRia

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

    ''' <summary>
    ''' Runs the hardware, finish and hinge rules in a fixed order, so moving a block can change the
    ''' final state. For example, when Hardware Type is "No Lock Bore", the block that shows Bore
    ''' Height runs first and the block that hides it runs later, so the question ends up hidden.
    ''' wrapProps and wsProps are not read here; they are only passed on to the delegated R methods.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub WindowQuestionFiltering_S14(SourceWindow As AWindow, wrapProps As WrapInfo_WNF, winProps As WindowInfo_WNF, wsProps As WindowSetInfo_WNF)

        ' The fiberglass reinforcement condition is evaluated only for a fiberglass slab. It is
        ' computed at most once per winProps, because the CFNotSet_ flag is cleared after the
        ' first evaluation and later checks read the cached CF_ value.
        If winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass" Then
            If winProps.CFNotSet_IsFiberglassSlabReinforcementReady Then
                winProps.CF_IsFiberglassSlabReinforcementReady = CustomCondition("IsFiberglassSlabReinforcementReady", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsFiberglassSlabReinforcementReady = False
            End If
            ' When the reinforcement check fails, only the "Yes" answer of the reinforcement bar
            ' question is hidden; the question itself stays as it was.
            If Not winProps.CF_IsFiberglassSlabReinforcementReady Then
                ' Every rule checks that its question object exists before changing it. A missing
                ' question skips both the change and its history entry, so no rule throws for a
                ' window that lacks that question.
                If winProps.Q189_DoorPanel_ReinforcementBar IsNot Nothing Then
                    winProps.Q189_DoorPanel_ReinforcementBar.Answers.SetVisible(False, "Yes")
                    ' History is recorded only when the config allows it. Each call passes its own
                    ' numeric identifier, the section and question labels, the affected answer
                    ' (empty when the whole question changes) and the kind of change.
                    If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        Call SharedLibrary.AddQAScriptHistory(61513, "Door Panel", "ReinforcementBar", "Yes", SharedLibrary.QAHistoryActions.AnswerInvisible, "", winProps.oWindow)
                    End If
                End If
            End If
        End If

        ' The stain kit choice both shows and unlocks Stain Color. Nothing in this method hides or
        ' locks it again.
        If winProps.QV190_ColorFinish_StainingmodeAnswer = "Staining Kit" Then
            If winProps.Q191_ColorFinish_StainColor IsNot Nothing Then
                winProps.Q191_ColorFinish_StainColor.Visible = True
                winProps.Q191_ColorFinish_StainColor.Locked = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(60613, "Color / Finish", "Stain Color", "", SharedLibrary.QAHistoryActions.QuestionVisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' Outswing removes one ball-bearing hinge finish here. The spring-loaded hinge answers are
        ' removed by the blocks that follow.
        If winProps.QV51_UnitType_SwingOrientationAnswer = "Outswing" Then
            If winProps.Q192_Hardware_HingeType IsNot Nothing Then
                winProps.Q192_Hardware_HingeType.Answers.SetVisible(False, "Antique Brass ball-bearing (US5)")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(35881, "Hardware", "Hinge Type", "Antique Brass ball-bearing (US5)", SharedLibrary.QAHistoryActions.AnswerInvisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' "Brass Spring Loaded" is hidden when the door has real glass (anything other than "No
        ' Glass" or "Unanswered") or when the unit is outswing. For example, if the door glass is
        ' "No Glass", the swing is not "Outswing" and the next block's sidelite test also fails,
        ' then the answer stays visible.
        If (Not (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") OrElse winProps.QV51_UnitType_SwingOrientationAnswer = "Outswing") Then
            If winProps.Q192_Hardware_HingeType IsNot Nothing Then
                winProps.Q192_Hardware_HingeType.Answers.SetVisible(False, "Brass Spring Loaded")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(61946, "Hardware", "Hinge Type", "Brass Spring Loaded", SharedLibrary.QAHistoryActions.AnswerInvisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' A second trigger for the same answer: sidelite glass is present and hinges are placed on
        ' the sidelite. Because this is an OrElse, outswing alone still hides the answer even when
        ' no sidelite glass exists.
        If ((Not (winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered" OrElse winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass") AndAlso winProps.QV193_Hardware_HingesonSideliteAnswer = "Hinges on Sidelite") OrElse winProps.QV51_UnitType_SwingOrientationAnswer = "Outswing") Then
            If winProps.Q192_Hardware_HingeType IsNot Nothing Then
                winProps.Q192_Hardware_HingeType.Answers.SetVisible(False, "Brass Spring Loaded")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(61948, "Hardware", "Hinge Type", "Brass Spring Loaded", SharedLibrary.QAHistoryActions.AnswerInvisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' Uses the same door-glass-or-outswing test as the brass rule, applied here to the silver
        ' spring-loaded answer.
        If (Not (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") OrElse winProps.QV51_UnitType_SwingOrientationAnswer = "Outswing") Then
            If winProps.Q192_Hardware_HingeType IsNot Nothing Then
                winProps.Q192_Hardware_HingeType.Answers.SetVisible(False, "Silver Spring Loaded")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(61947, "Hardware", "Hinge Type", "Silver Spring Loaded", SharedLibrary.QAHistoryActions.AnswerInvisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' Uses the same sidelite-glass-with-sidelite-hinges-or-outswing test as the brass rule,
        ' applied here to the silver answer.
        If ((Not (winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered" OrElse winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass") AndAlso winProps.QV193_Hardware_HingesonSideliteAnswer = "Hinges on Sidelite") OrElse winProps.QV51_UnitType_SwingOrientationAnswer = "Outswing") Then
            If winProps.Q192_Hardware_HingeType IsNot Nothing Then
                winProps.Q192_Hardware_HingeType.Answers.SetVisible(False, "Silver Spring Loaded")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(61949, "Hardware", "Hinge Type", "Silver Spring Loaded", SharedLibrary.QAHistoryActions.AnswerInvisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' Outswing units also run the rules in WindowQuestionFiltering_R88369. This call comes
        ' after the hinge-type rules above and before the sidelite hinge rules below.
        If winProps.QV51_UnitType_SwingOrientationAnswer = "Outswing" Then
            Call WindowQuestionFiltering_R88369(SourceWindow, wrapProps, winProps, wsProps)
        End If
        ' Because of the OrElse, a PK3 product type always hides the question. For any other type,
        ' the question is hidden unless the config is MOWDBeven or SuperBeven, or the base type is
        ' PK3negativeCM. For example, iPConf = SuperBeven with iPType other than PK3 keeps the
        ' question visible.
        If ((winProps.iPConf <> ProductConfigurations.MOWDBeven AndAlso winProps.iBasePType <> ProductTypes.PK3negativeCM AndAlso winProps.iPConf <> ProductConfigurations.SuperBeven) OrElse winProps.iPType = ProductTypes.PK3) Then
            If winProps.Q193_Hardware_HingesonSidelite IsNot Nothing Then
                winProps.Q193_Hardware_HingesonSidelite.Visible = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(56248, "Hardware", "Hinges on Sidelite", "", SharedLibrary.QAHistoryActions.AnswerInvisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' On a semi operational sidelite, the "No Hinges" choice is removed.
        If winProps.QV53_UnitType_OperationVentingAnswer = "Semi Operational Sidelite" Then
            If winProps.Q193_Hardware_HingesonSidelite IsNot Nothing Then
                winProps.Q193_Hardware_HingesonSidelite.Answers.SetVisible(False, "No Hinges")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(56244, "Hardware", "Hinges on Sidelite", "No Hinges", SharedLibrary.QAHistoryActions.AnswerInvisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' A direct set sidelite or an outswing unit removes the "Hinges on Sidelite" choice. If
        ' the unit is also semi operational, both choices can end up hidden by the two blocks
        ' together.
        If (winProps.QV53_UnitType_OperationVentingAnswer = "Direct Set Sidelite" OrElse winProps.QV51_UnitType_SwingOrientationAnswer = "Outswing") Then
            If winProps.Q193_Hardware_HingesonSidelite IsNot Nothing Then
                winProps.Q193_Hardware_HingesonSidelite.Answers.SetVisible(False, "Hinges on Sidelite")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(72426, "Hardware", "Hinges on Sidelite", "Hinges on Sidelite", SharedLibrary.QAHistoryActions.AnswerInvisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' The finial question stays visible only for the six ball-bearing hinge finishes listed.
        ' Any other hinge answer, including an unanswered one, hides the whole question.
        If (Not (winProps.QV194_Hardware_HingeTypeAnswer = "Brass ball-bearing (US3-4)" OrElse winProps.QV194_Hardware_HingeTypeAnswer = "Polished Black Chrome ball-bearing (US-17)" OrElse winProps.QV194_Hardware_HingeTypeAnswer = "Satin ball-bearing (US26D)" OrElse winProps.QV194_Hardware_HingeTypeAnswer = "Oil Rubbed Bronze ball-bearing (US10B)" OrElse winProps.QV194_Hardware_HingeTypeAnswer = "Antique Nickel ball-bearing" OrElse winProps.QV194_Hardware_HingeTypeAnswer = "Antique Brass ball-bearing (US5)")) Then
            If winProps.Q195_Hardware_FinialTypeBallBearingHingesOnly IsNot Nothing Then
                winProps.Q195_Hardware_FinialTypeBallBearingHingesOnly.Visible = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(5896, "Hardware", "Finial Type (Ball-Bearing Hinges Only)", "", SharedLibrary.QAHistoryActions.AnswerInvisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' For two of those six finishes, one finial style is removed while the question itself
        ' stays visible.
        If winProps.QV194_Hardware_HingeTypeAnswer = "Antique Brass ball-bearing (US5)" Then
            If winProps.Q195_Hardware_FinialTypeBallBearingHingesOnly IsNot Nothing Then
                winProps.Q195_Hardware_FinialTypeBallBearingHingesOnly.Answers.SetVisible(False, "Ball Finials")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(74892, "Hardware", "Finial Type (Ball-Bearing Hinges Only)", "Ball Finials", SharedLibrary.QAHistoryActions.AnswerInvisible, "", winProps.oWindow)
                End If
            End If
        End If
        If winProps.QV194_Hardware_HingeTypeAnswer = "Antique Nickel ball-bearing" Then
            If winProps.Q195_Hardware_FinialTypeBallBearingHingesOnly IsNot Nothing Then
                winProps.Q195_Hardware_FinialTypeBallBearingHingesOnly.Answers.SetVisible(False, "Short Pagoda Finials")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(84834, "Hardware", "Finial Type (Ball-Bearing Hinges Only)", "Short Pagoda Finials", SharedLibrary.QAHistoryActions.AnswerInvisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' Any answered hardware type first makes Bore Height visible. The next block can hide it
        ' again for hardware types that do not use a bore.
        If winProps.QV163_Hardware_HardwareTypeAnswer <> "Unanswered" Then
            If winProps.Q196_Hardware_BoreHeight IsNot Nothing Then
                winProps.Q196_Hardware_BoreHeight.Visible = True
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(64843, "Hardware", "Bore Height", "", SharedLibrary.QAHistoryActions.QuestionVisible, "", winProps.oWindow)
                End If
            End If
        End If

        ' Runs after the show rule above, so for these four hardware types Bore Height ends up
        ' hidden even though the previous block just made it visible.
        If (winProps.QV163_Hardware_HardwareTypeAnswer = "No Lock Bore" OrElse winProps.QV163_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed" OrElse winProps.QV163_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed (Active Only)" OrElse winProps.QV163_Hardware_HardwareTypeAnswer = "MP Active / Dummy Handleset Semi-Active") Then
            If winProps.Q196_Hardware_BoreHeight IsNot Nothing Then
                winProps.Q196_Hardware_BoreHeight.Visible = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(66089, "Hardware", "Bore Height", "", SharedLibrary.QAHistoryActions.AnswerInvisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' Unless the internal-only options are switched on, "Standard Height" is removed here
        ' without any other condition.
        If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then
            If winProps.Q196_Hardware_BoreHeight IsNot Nothing Then
                winProps.Q196_Hardware_BoreHeight.Answers.SetVisible(False, "Standard Height")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(73162, "Hardware", "Bore Height", "Standard Height", SharedLibrary.QAHistoryActions.AnswerInvisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' This evaluates the narrow-slab condition unconditionally. As a result,
        ' CFNotSet_IsNarrowSlab is False for the rest of the method, and the later narrow-slab
        ' guards reuse this cached result instead of calling CustomCondition again.
        If winProps.CFNotSet_IsNarrowSlab Then
            winProps.CF_IsNarrowSlab = CustomCondition("IsNarrowSlab", New CustomWindowQuestionFilterConditionParam(SourceWindow))
            winProps.CFNotSet_IsNarrowSlab = False
        End If
        ' The common-association condition is evaluated lazily only on the paths that need it: a
        ' narrow slab here, or a non-narrow slab in the internal-only branch below. On any other
        ' path its flag stays set.
        If winProps.CF_IsNarrowSlab Then
            If winProps.CFNotSet_IsAssociatedWithCommon Then
                winProps.CF_IsAssociatedWithCommon = CustomCondition("IsAssociatedWithCommon", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsAssociatedWithCommon = False
            End If
            ' A narrow slab tied to a common removes "Standard Height" whatever the internal-only
            ' answer is. This overlaps with the rule above when internal options are off.
            If winProps.CF_IsAssociatedWithCommon Then
                If winProps.Q196_Hardware_BoreHeight IsNot Nothing Then
                    winProps.Q196_Hardware_BoreHeight.Answers.SetVisible(False, "Standard Height")
                    If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        Call SharedLibrary.AddQAScriptHistory(64845, "Hardware", "Bore Height", "Standard Height", SharedLibrary.QAHistoryActions.AnswerInvisible, "", winProps.oWindow)
                    End If
                End If
            End If
        End If
        ' The counterpart rule: for a non-narrow slab tied to a common, with internal options off,
        ' the narrow 47 1/8 height is removed instead.
        If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then
            If winProps.CFNotSet_IsNarrowSlab Then
                winProps.CF_IsNarrowSlab = CustomCondition("IsNarrowSlab", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsNarrowSlab = False
            End If
            If Not winProps.CF_IsNarrowSlab Then
                If winProps.CFNotSet_IsAssociatedWithCommon Then
                    winProps.CF_IsAssociatedWithCommon = CustomCondition("IsAssociatedWithCommon", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsAssociatedWithCommon = False
                End If
                If winProps.CF_IsAssociatedWithCommon Then
                    If winProps.Q196_Hardware_BoreHeight IsNot Nothing Then
                        winProps.Q196_Hardware_BoreHeight.Answers.SetVisible(False, "Standard Height Narrow 47 1/8")
                        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                            Call SharedLibrary.AddQAScriptHistory(64846, "Hardware", "Bore Height", "Standard Height Narrow 47 1/8", SharedLibrary.QAHistoryActions.AnswerInvisible, "", winProps.oWindow)
                        End If
                    End If
                End If
            End If
        End If
        ' Custom Bore Height is shown only when Bore Height is answered "Custom Height". It is not
        ' checked whether Bore Height itself is still visible.
        If winProps.QV197_Hardware_BoreHeightAnswer = "Custom Height" Then
            If winProps.Q198_Hardware_CustomBoreHeight IsNot Nothing Then
                winProps.Q198_Hardware_CustomBoreHeight.Visible = True
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(5881, "Hardware", "Custom Bore Height", "", SharedLibrary.QAHistoryActions.QuestionVisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' Bore Backset appears for the three bored hardware types, or whenever Bore Requirements
        ' is "Custom", even for another hardware type.
        If (winProps.QV163_Hardware_HardwareTypeAnswer = "Bored / Prep for Handleset" OrElse winProps.QV163_Hardware_HardwareTypeAnswer = "Bored Active Only" OrElse winProps.QV163_Hardware_HardwareTypeAnswer = "Bored Active and Semi-Active" OrElse winProps.QV199_Hardware_BoreRequirementsAnswer = "Custom") Then
            If winProps.Q200_Hardware_BoreBackset IsNot Nothing Then
                winProps.Q200_Hardware_BoreBackset.Visible = True
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(5883, "Hardware", "Bore Backset", "", SharedLibrary.QAHistoryActions.QuestionVisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' For either Craftsman slab style, the slab-width condition is evaluated lazily and
        ' cached. When it holds, the 2 3/4" backset answer is removed.
        If (winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "Crafstman Slab" OrElse winProps.QV36_DoorPanel_FiberglassSlabStyleAnswer = "Craftsman") Then
            If winProps.CFNotSet_IsSlabCallWidth32 Then
                winProps.CF_IsSlabCallWidth32 = CustomCondition("IsSlabCallWidth32", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsSlabCallWidth32 = False
            End If
            If winProps.CF_IsSlabCallWidth32 Then
                If winProps.Q200_Hardware_BoreBackset IsNot Nothing Then
                    winProps.Q200_Hardware_BoreBackset.Answers.SetVisible(False, "2 3/4""")
                    If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        Call SharedLibrary.AddQAScriptHistory(74012, "Hardware", "Bore Backset", "2 3/4""", SharedLibrary.QAHistoryActions.AnswerInvisible, "", winProps.oWindow)
                    End If
                End If
            End If
        End If
        ' Bore Requirements is shown for the bored hardware types and also for "Pull Bar", unlike
        ' the backset rule above.
        If (winProps.QV163_Hardware_HardwareTypeAnswer = "Bored / Prep for Handleset" OrElse winProps.QV163_Hardware_HardwareTypeAnswer = "Bored Active Only" OrElse winProps.QV163_Hardware_HardwareTypeAnswer = "Bored Active and Semi-Active" OrElse winProps.QV163_Hardware_HardwareTypeAnswer = "Pull Bar") Then
            If winProps.Q61_Hardware_BoreRequirements IsNot Nothing Then
                winProps.Q61_Hardware_BoreRequirements.Visible = True
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(5869, "Hardware", "Bore Requirements", "", SharedLibrary.QAHistoryActions.QuestionVisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' The semi-active requirements question appears only when both panels are bored.
        If winProps.QV163_Hardware_HardwareTypeAnswer = "Bored Active and Semi-Active" Then
            If winProps.Q201_Hardware_SemiActivePanelBoreRequirements IsNot Nothing Then
                winProps.Q201_Hardware_SemiActivePanelBoreRequirements.Visible = True
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(22366, "Hardware", "Semi Active Panel Bore Requirements", "", SharedLibrary.QAHistoryActions.QuestionVisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' This block and the next one have the same prerequisites (a bored hardware type, an
        ' answered height other than "None", and an answered backset), and they split on the
        ' cached narrow-slab value. So when the prerequisites hold, exactly one of
        ' BoringRestriction and BoringRestrictionNarrow runs.
        If ((winProps.QV163_Hardware_HardwareTypeAnswer <> "No Lock Bore" AndAlso winProps.QV163_Hardware_HardwareTypeAnswer <> "Unanswered") AndAlso (winProps.QV197_Hardware_BoreHeightAnswer <> "Unanswered" AndAlso winProps.QV197_Hardware_BoreHeightAnswer <> "None") AndAlso winProps.QV200_Hardware_BoreBacksetAnswer <> "Unanswered") Then
            If winProps.CFNotSet_IsNarrowSlab Then
                winProps.CF_IsNarrowSlab = CustomCondition("IsNarrowSlab", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsNarrowSlab = False
            End If
            If Not winProps.CF_IsNarrowSlab Then
                Call CustomAction("BoringRestriction", New CustomWindowQuestionFilterActionParam(SourceWindow))
            End If
        End If
        ' Same test as the block above with the operands reordered. It runs the narrow variant
        ' only for a narrow slab.
        If ((winProps.QV163_Hardware_HardwareTypeAnswer <> "Unanswered" AndAlso winProps.QV163_Hardware_HardwareTypeAnswer <> "No Lock Bore") AndAlso (winProps.QV197_Hardware_BoreHeightAnswer <> "Unanswered" AndAlso winProps.QV197_Hardware_BoreHeightAnswer <> "None") AndAlso winProps.QV200_Hardware_BoreBacksetAnswer <> "Unanswered") Then
            If winProps.CFNotSet_IsNarrowSlab Then
                winProps.CF_IsNarrowSlab = CustomCondition("IsNarrowSlab", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsNarrowSlab = False
            End If
            If winProps.CF_IsNarrowSlab Then
                Call CustomAction("BoringRestrictionNarrow", New CustomWindowQuestionFilterActionParam(SourceWindow))
            End If
        End If
        ' With internal options off, the rules in WindowQuestionFiltering_R69757 are applied. This
        ' happens after the boring restriction actions have run.
        If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then
            Call WindowQuestionFiltering_R69757(SourceWindow, wrapProps, winProps, wsProps)
        End If
        ' Handle diameter appears when a custom bore is requested: either the main bore
        ' requirements are Custom for one of the three bored types, or the semi-active
        ' requirements are Custom with "Bored Active and Semi-Active".
        If ((winProps.QV163_Hardware_HardwareTypeAnswer = "Bored / Prep for Handleset" AndAlso winProps.QV199_Hardware_BoreRequirementsAnswer = "Custom") OrElse (winProps.QV163_Hardware_HardwareTypeAnswer = "Bored Active Only" AndAlso winProps.QV199_Hardware_BoreRequirementsAnswer = "Custom") OrElse (winProps.QV163_Hardware_HardwareTypeAnswer = "Bored Active and Semi-Active" AndAlso winProps.QV199_Hardware_BoreRequirementsAnswer = "Custom") OrElse (winProps.QV163_Hardware_HardwareTypeAnswer = "Bored Active and Semi-Active" AndAlso winProps.QV202_Hardware_SemiActivePanelBoreRequirementsAnswer = "Custom")) Then
            If winProps.Q203_Hardware_Handlediameter IsNot Nothing Then
                winProps.Q203_Hardware_Handlediameter.Visible = True
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(9145, "Hardware", "Handle diameter", "", SharedLibrary.QAHistoryActions.QuestionVisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' The free-entry diameter is shown only for the "Other (inches)" answer.
        If winProps.QV204_Hardware_HandlediameterAnswer = "Other (inches)" Then
            If winProps.Q205_Hardware_OtherHandleDiameter IsNot Nothing Then
                winProps.Q205_Hardware_OtherHandleDiameter.Visible = True
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(22350, "Hardware", "Other Handle Diameter", "", SharedLibrary.QAHistoryActions.QuestionVisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' Either requirement being Custom re-enables the "Unanswered" choice of Handle diameter,
        ' whatever the hardware type. The question itself is shown only by the rule above. This
        ' block also shows Deadbolt diameter.
        If (winProps.QV199_Hardware_BoreRequirementsAnswer = "Custom" OrElse winProps.QV202_Hardware_SemiActivePanelBoreRequirementsAnswer = "Custom") Then
            If winProps.Q203_Hardware_Handlediameter IsNot Nothing Then
                winProps.Q203_Hardware_Handlediameter.Answers.SetVisible(True, "Unanswered")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(22344, "Hardware", "Handle diameter", "Unanswered", SharedLibrary.QAHistoryActions.QuestionVisible, "", winProps.oWindow)
                End If
            End If
            If winProps.Q206_Hardware_Deadboltdiameter IsNot Nothing Then
                winProps.Q206_Hardware_Deadboltdiameter.Visible = True
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(22347, "Hardware", "Deadbolt diameter", "", SharedLibrary.QAHistoryActions.QuestionVisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' The free-entry deadbolt diameter is shown only for the "Other (inches)" answer.
        If winProps.QV207_Hardware_DeadboltdiameterAnswer = "Other (inches)" Then
            If winProps.Q208_Hardware_OtherDeadboltDiameter IsNot Nothing Then
                winProps.Q208_Hardware_OtherDeadboltDiameter.Visible = True
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(22351, "Hardware", "Other Deadbolt Diameter", "", SharedLibrary.QAHistoryActions.QuestionVisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' The "Unanswered" deadbolt answer is also re-enabled while either requirement is still
        ' unanswered. This does not make the question visible; only the Custom block above does
        ' that.
        If (winProps.QV199_Hardware_BoreRequirementsAnswer = "Custom" OrElse winProps.QV199_Hardware_BoreRequirementsAnswer = "Unanswered" OrElse winProps.QV202_Hardware_SemiActivePanelBoreRequirementsAnswer = "Unanswered" OrElse winProps.QV202_Hardware_SemiActivePanelBoreRequirementsAnswer = "Custom") Then
            If winProps.Q206_Hardware_Deadboltdiameter IsNot Nothing Then
                winProps.Q206_Hardware_Deadboltdiameter.Answers.SetVisible(True, "Unanswered")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(22345, "Hardware", "Deadbolt diameter", "Unanswered", SharedLibrary.QAHistoryActions.QuestionVisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' Uses the same four custom-bore combinations as Handle diameter, with one extra
        ' condition: the deadbolt diameter must not be "None". An unanswered deadbolt diameter
        ' still passes, so the distance question can appear before a deadbolt size is chosen.
        If ((winProps.QV163_Hardware_HardwareTypeAnswer = "Bored / Prep for Handleset" AndAlso winProps.QV199_Hardware_BoreRequirementsAnswer = "Custom" AndAlso winProps.QV207_Hardware_DeadboltdiameterAnswer <> "None") OrElse (winProps.QV163_Hardware_HardwareTypeAnswer = "Bored Active Only" AndAlso winProps.QV199_Hardware_BoreRequirementsAnswer = "Custom" AndAlso winProps.QV207_Hardware_DeadboltdiameterAnswer <> "None") OrElse (winProps.QV163_Hardware_HardwareTypeAnswer = "Bored Active and Semi-Active" AndAlso winProps.QV199_Hardware_BoreRequirementsAnswer = "Custom" AndAlso winProps.QV207_Hardware_DeadboltdiameterAnswer <> "None") OrElse (winProps.QV163_Hardware_HardwareTypeAnswer = "Bored Active and Semi-Active" AndAlso winProps.QV202_Hardware_SemiActivePanelBoreRequirementsAnswer = "Custom" AndAlso winProps.QV207_Hardware_DeadboltdiameterAnswer <> "None")) Then
            If winProps.Q209_Hardware_CentertoCenterdistanceinches IsNot Nothing Then
                winProps.Q209_Hardware_CentertoCenterdistanceinches.Visible = True
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(9214, "Hardware", "Center to Center distance (inches)", "", SharedLibrary.QAHistoryActions.QuestionVisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' The same three multipoint hardware types that hide Bore Height above show the three
        ' multipoint handle questions here.
        If (winProps.QV163_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed" OrElse winProps.QV163_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed (Active Only)" OrElse winProps.QV163_Hardware_HardwareTypeAnswer = "MP Active / Dummy Handleset Semi-Active") Then
            If winProps.Q210_Hardware_MultiPointHandleType IsNot Nothing Then
                winProps.Q210_Hardware_MultiPointHandleType.Visible = True
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(5886, "Hardware", "Multi-Point Handle Type", "", SharedLibrary.QAHistoryActions.QuestionVisible, "", winProps.oWindow)
                End If
            End If
            If winProps.Q211_Hardware_MultiPointHandleFinish IsNot Nothing Then
                winProps.Q211_Hardware_MultiPointHandleFinish.Visible = True
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(5889, "Hardware", "Multi-Point Handle Finish", "", SharedLibrary.QAHistoryActions.QuestionVisible, "", winProps.oWindow)
                End If
            End If
            If winProps.Q212_Hardware_MultiPointHandleModel IsNot Nothing Then
                winProps.Q212_Hardware_MultiPointHandleModel.Visible = True
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(61280, "Hardware", "Multi-Point Handle Model", "", SharedLibrary.QAHistoryActions.QuestionVisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' "Rhino" is offered only when internal-only options are on. This does not depend on the
        ' handle model question being visible.
        If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" Then
            If winProps.Q212_Hardware_MultiPointHandleModel IsNot Nothing Then
                winProps.Q212_Hardware_MultiPointHandleModel.Answers.SetVisible(True, "Rhino")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(61281, "Hardware", "Multi-Point Handle Model", "Rhino", SharedLibrary.QAHistoryActions.QuestionVisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' The custom dummy handle question is shown only for the multipoint-active,
        ' dummy-semi-active hardware type.
        If winProps.QV163_Hardware_HardwareTypeAnswer = "MP Active / Dummy Handleset Semi-Active" Then
            If winProps.Q213_Hardware_CustomDummyHandle IsNot Nothing Then
                winProps.Q213_Hardware_CustomDummyHandle.Visible = True
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(19626, "Hardware", "Custom Dummy Handle", "", SharedLibrary.QAHistoryActions.QuestionVisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' Custom Dummy Handle Size depends only on the stored answer, so a leftover "Custom Dummy
        ' Handle" answer shows it even when the parent question was not made visible in this pass.
        If winProps.QV214_Hardware_CustomDummyHandleAnswer = "Custom Dummy Handle" Then
            If winProps.Q215_Hardware_CustomDummyHandleSize IsNot Nothing Then
                winProps.Q215_Hardware_CustomDummyHandleSize.Visible = True
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(19627, "Hardware", "Custom Dummy Handle Size", "", SharedLibrary.QAHistoryActions.QuestionVisible, "", winProps.oWindow)
                End If
            End If
        End If
    End Sub


End Class
