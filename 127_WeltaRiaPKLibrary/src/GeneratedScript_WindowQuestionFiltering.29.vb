' Applies a fixed series of answer-driven display rules to one window's configuration questions,
' changing only questions logged under the Hardware and Frame groups. The single method reads
' answer strings from the window info object. For each rule whose condition holds, it shows or
' hides a whole question or hides one answer choice of a question. Rules run top to bottom, so a
' later rule on the same question overrides an earlier one, and no rule restores anything when its
' condition is false. Each change is also written to the QA script history when the app
' configuration allows viewing it.
Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

    ''' <summary>
    ''' Every rule follows one pattern. It tests answer values on winProps and skips the step when
    ''' the target question object is Nothing. It then sets Visible or hides one named answer
    ''' through Answers.SetVisible, and logs the change. The logged section, caption and answer text
    ''' mirror the change, with an empty answer string when the whole question is affected. The
    ''' numeric first argument differs from call to call, so each entry can be told apart.
    ''' </summary>
    <WeltaRia.JitInPKCaching>
    Private Sub WindowQuestionFiltering_S15(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        ' Any of the three multipoint lock answers shows Keyed Alike and hides strike option,
        ' security plate prep and slab prep for closer/panic bar. Other hardware type answers,
        ' including Unanswered, skip the whole group and leave those four questions as they were.
        If (((winProps.QV163_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed") OrElse (winProps.QV163_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed (Active Only)")) OrElse (winProps.QV163_Hardware_HardwareTypeAnswer = "MP Active / Dummy Handleset Semi-Active")) Then
            ' The Nothing guard lets the rule run when this question object was not created;
            ' without it, setting Visible would throw a NullReferenceException.
            If (winProps.Q216_Hardware_KeyedAlike IsNot Nothing) Then
                winProps.Q216_Hardware_KeyedAlike.Visible = true
                ' History is recorded only after the change and only when the configuration flag
                ' is set, so turning the flag off changes nothing about visibility.
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(5892, "Hardware", "Keyed Alike", "", WeltaRia.PKLibrary.SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
            If (winProps.Q71_Hardware_StrikeOption IsNot Nothing) Then
                winProps.Q71_Hardware_StrikeOption.Visible = false
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(22104, "Hardware", "Strike Option", "", WeltaRia.PKLibrary.SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            If (winProps.Q217_Hardware_PrepWoodFrameforSecurityPlate IsNot Nothing) Then
                winProps.Q217_Hardware_PrepWoodFrameforSecurityPlate.Visible = false
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(22101, "Hardware", "Prep Wood Frame for Security Plate", "", WeltaRia.PKLibrary.SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            ' Hiding the whole question here does not stop the later answer-level rules on the
            ' same question from running; they still alter its answer list.
            If (winProps.Q41_Hardware_SlabPrepforDoorCloserPanicBar IsNot Nothing) Then
                winProps.Q41_Hardware_SlabPrepforDoorCloserPanicBar.Visible = false
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(22343, "Hardware", "Slab Prep for Door Closer/Panic Bar", "", WeltaRia.PKLibrary.SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' Only a steel slab with this exact style caption hides the closer/panic bar prep answer
        ' here; any other style, or a non-steel slab, leaves it.
        If ((winProps.QV22_UnitType_SlabMaterialAnswer = "Steel") AndAlso (winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "Crafstman Slab")) Then
            If (winProps.Q41_Hardware_SlabPrepforDoorCloserPanicBar IsNot Nothing) Then
                winProps.Q41_Hardware_SlabPrepforDoorCloserPanicBar.Answers.SetVisible(false, "Prep to Recieve Door Closer and Panic Bar")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(87966, "Hardware", "Slab Prep for Door Closer/Panic Bar", "Prep to Recieve Door Closer and Panic Bar", WeltaRia.PKLibrary.SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' Either style on a steel slab hides the same answer. For the first style both this rule
        ' and the previous one fire, so two history entries with different numbers are written
        ' while the answer simply stays hidden.
        If ((winProps.QV22_UnitType_SlabMaterialAnswer = "Steel") AndAlso (winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "Crafstman Slab")) OrElse ((winProps.QV22_UnitType_SlabMaterialAnswer = "Steel") AndAlso (winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "2-Panel 48 DC")) Then
            If (winProps.Q41_Hardware_SlabPrepforDoorCloserPanicBar IsNot Nothing) Then
                winProps.Q41_Hardware_SlabPrepforDoorCloserPanicBar.Answers.SetVisible(false, "Prep to Recieve Door Closer and Panic Bar")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(87967, "Hardware", "Slab Prep for Door Closer/Panic Bar", "Prep to Recieve Door Closer and Panic Bar", WeltaRia.PKLibrary.SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' The width-based custom condition below is evaluated only for steel slabs, never for
        ' other materials.
        If (winProps.QV22_UnitType_SlabMaterialAnswer = "Steel") Then
            ' CFNotSet_IsSlabCallWidth42 works as a cache flag on winProps. The first steel
            ' evaluation stores the result in CF_IsSlabCallWidth42 and clears the flag, so code
            ' reading the pair later on the same winProps reuses the stored value instead of
            ' calling CustomCondition again.
            If winProps.CFNotSet_IsSlabCallWidth42 Then
                ' The condition is resolved by name through the base class, given the source
                ' window wrapped in a parameter object; the stored result is then tested directly
                ' as a Boolean.
                winProps.CF_IsSlabCallWidth42 = CustomCondition("IsSlabCallWidth42", New WeltaRia.PKLibrary.NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
                ' The flag is cleared only after the result is stored, so if CustomCondition
                ' throws, the flag stays set and the condition is evaluated again next time.
                winProps.CFNotSet_IsSlabCallWidth42 = False
            End If
            ' When true, the None choice is removed from the closer/panic bar prep question,
            ' taking away the no-prep option for a steel slab of that width.
            If winProps.CF_IsSlabCallWidth42 Then
                If (winProps.Q41_Hardware_SlabPrepforDoorCloserPanicBar IsNot Nothing) Then
                    winProps.Q41_Hardware_SlabPrepforDoorCloserPanicBar.Answers.SetVisible(false, "None")
                    If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(87048, "Hardware", "Slab Prep for Door Closer/Panic Bar", "None", WeltaRia.PKLibrary.SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                    End If
                End If
            End If
        End If
        ' Negated test: every handle type except Roma, including Unanswered, hides Black, so after
        ' this rule Black can remain visible only for Roma.
        If Not (winProps.QV210_Hardware_MultiPointHandleTypeAnswer = "Roma") Then
            If (winProps.Q211_Hardware_MultiPointHandleFinish IsNot Nothing) Then
                winProps.Q211_Hardware_MultiPointHandleFinish.Answers.SetVisible(false, "Black")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(85320, "Hardware", "Multi-Point Handle Finish", "Black", WeltaRia.PKLibrary.SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' Each finish rule from here lists the handle types that lose one finish. Worked case for
        ' Roma: Black stays, while Antique Brass, Satin Chrome, Oil Rubbed Bronze, Polished Brass
        ' and Polished Chrome are hidden. Dark Bronze and Satin Nickel are untouched because their
        ' rules name only Viking and Romance.
        If (((winProps.QV210_Hardware_MultiPointHandleTypeAnswer = "Viking") OrElse (winProps.QV210_Hardware_MultiPointHandleTypeAnswer = "Romance")) OrElse (winProps.QV210_Hardware_MultiPointHandleTypeAnswer = "Roma")) Then
            If (winProps.Q211_Hardware_MultiPointHandleFinish IsNot Nothing) Then
                winProps.Q211_Hardware_MultiPointHandleFinish.Answers.SetVisible(false, "Antique Brass")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(35245, "Hardware", "Multi-Point Handle Finish", "Antique Brass", WeltaRia.PKLibrary.SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' One condition guards two answer hides; the Nothing check is repeated for each hide so
        ' each stands on its own.
        If ((winProps.QV210_Hardware_MultiPointHandleTypeAnswer = "Romance") OrElse (winProps.QV210_Hardware_MultiPointHandleTypeAnswer = "Viking") OrElse (winProps.QV210_Hardware_MultiPointHandleTypeAnswer = "Roma")) Then
            If (winProps.Q211_Hardware_MultiPointHandleFinish IsNot Nothing) Then
                winProps.Q211_Hardware_MultiPointHandleFinish.Answers.SetVisible(false, "Satin Chrome")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75488, "Hardware", "Multi-Point Handle Finish", "Satin Chrome", WeltaRia.PKLibrary.SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            If (winProps.Q211_Hardware_MultiPointHandleFinish IsNot Nothing) Then
                winProps.Q211_Hardware_MultiPointHandleFinish.Answers.SetVisible(false, "Oil Rubbed Bronze")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75489, "Hardware", "Multi-Point Handle Finish", "Oil Rubbed Bronze", WeltaRia.PKLibrary.SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' Viking or Romance only, so Roma and Torino keep Dark Bronze.
        If ((winProps.QV210_Hardware_MultiPointHandleTypeAnswer = "Viking") OrElse (winProps.QV210_Hardware_MultiPointHandleTypeAnswer = "Romance")) Then
            If (winProps.Q211_Hardware_MultiPointHandleFinish IsNot Nothing) Then
                winProps.Q211_Hardware_MultiPointHandleFinish.Answers.SetVisible(false, "Dark Bronze")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(35247, "Hardware", "Multi-Point Handle Finish", "Dark Bronze", WeltaRia.PKLibrary.SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        If ((winProps.QV210_Hardware_MultiPointHandleTypeAnswer = "Viking") OrElse (winProps.QV210_Hardware_MultiPointHandleTypeAnswer = "Romance") OrElse (winProps.QV210_Hardware_MultiPointHandleTypeAnswer = "Roma")) Then
            If (winProps.Q211_Hardware_MultiPointHandleFinish IsNot Nothing) Then
                winProps.Q211_Hardware_MultiPointHandleFinish.Answers.SetVisible(false, "Polished Brass")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(35249, "Hardware", "Multi-Point Handle Finish", "Polished Brass", WeltaRia.PKLibrary.SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' Torino appears only in this rule. A Torino handle therefore loses Black (because it is
        ' not Roma) and Polished Chrome, and keeps every other finish these rules name.
        If ((winProps.QV210_Hardware_MultiPointHandleTypeAnswer = "Viking") OrElse (winProps.QV210_Hardware_MultiPointHandleTypeAnswer = "Romance") OrElse (winProps.QV210_Hardware_MultiPointHandleTypeAnswer = "Torino") OrElse (winProps.QV210_Hardware_MultiPointHandleTypeAnswer = "Roma")) Then
            If (winProps.Q211_Hardware_MultiPointHandleFinish IsNot Nothing) Then
                winProps.Q211_Hardware_MultiPointHandleFinish.Answers.SetVisible(false, "Polished Chrome")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(35251, "Hardware", "Multi-Point Handle Finish", "Polished Chrome", WeltaRia.PKLibrary.SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' For Viking or Romance, all eight finishes named in these rules end up hidden; finish
        ' choices not named here are not touched.
        If ((winProps.QV210_Hardware_MultiPointHandleTypeAnswer = "Viking") OrElse (winProps.QV210_Hardware_MultiPointHandleTypeAnswer = "Romance")) Then
            If (winProps.Q211_Hardware_MultiPointHandleFinish IsNot Nothing) Then
                winProps.Q211_Hardware_MultiPointHandleFinish.Answers.SetVisible(false, "Satin Nickel")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(35253, "Hardware", "Multi-Point Handle Finish", "Satin Nickel", WeltaRia.PKLibrary.SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' The condition is the constant True, so this custom action runs on every call. It runs
        ' after the handle rules and before the door knocker rules, and it receives the source
        ' window rather than winProps.
        If True Then
            CustomAction("ValidateDoorKnockersBasedOnGlassSize", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterActionParam(SourceWindow))
        End If
        ' Miscellaneous items lose the Door Knocker question as a whole.
        If (winProps.iPType = ProductTypes.MiscellaneousItem) Then
            If (winProps.Q60_Hardware_DoorKnocker IsNot Nothing) Then
                winProps.Q60_Hardware_DoorKnocker.Visible = false
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(70726, "Hardware", "Door Knocker", "", WeltaRia.PKLibrary.SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' Quantity is shown for any knocker answer other than Unanswered and None. This test does
        ' not read product type, so it acts on the stored knocker answer regardless of the hiding
        ' rule above.
        If Not (winProps.QV218_Hardware_DoorKnockerAnswer = "Unanswered") AndAlso Not (winProps.QV218_Hardware_DoorKnockerAnswer = "None") Then
            If (winProps.Q219_Hardware_DoorKnockerQuantity IsNot Nothing) Then
                winProps.Q219_Hardware_DoorKnockerQuantity.Visible = true
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(9343, "Hardware", "Door Knocker Quantity", "", WeltaRia.PKLibrary.SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
        End If
        ' Same product type test as the door knocker rule, applied to the peep question.
        If (winProps.iPType = ProductTypes.MiscellaneousItem) Then
            If (winProps.Q58_Hardware_PeepSite IsNot Nothing) Then
                winProps.Q58_Hardware_PeepSite.Visible = false
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(9333, "Hardware", "Peep Site", "", WeltaRia.PKLibrary.SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' Shown only for non-miscellaneous products with a real peep answer; the None and
        ' Unanswered checks are split across two nested Ifs but must both pass.
        If (winProps.iPType <> ProductTypes.MiscellaneousItem) AndAlso (winProps.QV220_Hardware_PeepSiteAnswer <> "None") Then
            If Not (winProps.QV220_Hardware_PeepSiteAnswer = "Unanswered") Then
                If (winProps.Q221_Hardware_PeepLocation IsNot Nothing) Then
                    winProps.Q221_Hardware_PeepLocation.Visible = true
                    If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                        SharedLibrary.AddQAScriptHistory(7034, "Hardware", "Peep Location", "", WeltaRia.PKLibrary.SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                    End If
                End If
            End If
        End If
        ' Custom Location with a real peep answer shows the top-of-slab distance. A later rule
        ' with the same three conditions shows it again, together with the left-edge distance.
        If Not (winProps.QV220_Hardware_PeepSiteAnswer = "Unanswered") AndAlso (winProps.QV222_Hardware_PeepLocationAnswer = "Custom Location") AndAlso (winProps.QV220_Hardware_PeepSiteAnswer <> "None") Then
            If (winProps.Q223_Hardware_DoorViewerLocationfromTopofSlab IsNot Nothing) Then
                winProps.Q223_Hardware_DoorViewerLocationfromTopofSlab.Visible = true
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(7399, "Hardware", "Door Viewer Location from Top of Slab", "", WeltaRia.PKLibrary.SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
        End If
        ' Prep Only is the one peep answer that shows the diameter question.
        If (winProps.QV220_Hardware_PeepSiteAnswer = "Prep Only") Then
            If (winProps.Q224_Hardware_PeepDiameter IsNot Nothing) Then
                winProps.Q224_Hardware_PeepDiameter.Visible = true
                ' This also unlocks the diameter. It is the only rule here that changes Locked, so
                ' nothing in this method locks it again for other answers.
                winProps.Q224_Hardware_PeepDiameter.Locked = false
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(22337, "Hardware", "Peep Diameter", "", WeltaRia.PKLibrary.SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
        End If
        ' Same three conditions as the earlier top-of-slab rule, in a different order, so both
        ' fire together. The second Show leaves the question visible and adds another history
        ' entry.
        If Not (winProps.QV220_Hardware_PeepSiteAnswer = "Unanswered") AndAlso Not (winProps.QV220_Hardware_PeepSiteAnswer = "None") AndAlso (winProps.QV222_Hardware_PeepLocationAnswer = "Custom Location") Then
            If (winProps.Q223_Hardware_DoorViewerLocationfromTopofSlab IsNot Nothing) Then
                winProps.Q223_Hardware_DoorViewerLocationfromTopofSlab.Visible = true
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(7398, "Hardware", "Door Viewer Location from Top of Slab", "", WeltaRia.PKLibrary.SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
            If (winProps.Q225_Hardware_DoorViewerLocationfromLeftEdgeofSlab IsNot Nothing) Then
                winProps.Q225_Hardware_DoorViewerLocationfromLeftEdgeofSlab.Visible = true
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(22334, "Hardware", "Door Viewer Location from Left Edge of Slab", "", WeltaRia.PKLibrary.SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
        End If
        ' Each of the five peep answers below shows Peep Quantity through its own rule and history
        ' number. The answer holds one value, so at most one of the five fires per call. Any other
        ' answer, such as None, leaves Peep Quantity as it was.
        If (winProps.QV220_Hardware_PeepSiteAnswer = "Prep Only") Then
            If (winProps.Q226_Hardware_PeepQuantity IsNot Nothing) Then
                winProps.Q226_Hardware_PeepQuantity.Visible = true
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(9349, "Hardware", "Peep Quantity", "", WeltaRia.PKLibrary.SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
        End If
        If (winProps.QV220_Hardware_PeepSiteAnswer = "Peep 1") Then
            If (winProps.Q226_Hardware_PeepQuantity IsNot Nothing) Then
                winProps.Q226_Hardware_PeepQuantity.Visible = true
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(9351, "Hardware", "Peep Quantity", "", WeltaRia.PKLibrary.SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
        End If
        If (winProps.QV220_Hardware_PeepSiteAnswer = "Peep 2") Then
            If (winProps.Q226_Hardware_PeepQuantity IsNot Nothing) Then
                winProps.Q226_Hardware_PeepQuantity.Visible = true
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(9352, "Hardware", "Peep Quantity", "", WeltaRia.PKLibrary.SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
        End If
        If (winProps.QV220_Hardware_PeepSiteAnswer = "Brass Door Viewer (160 deg.) - Fire Rated") Then
            If (winProps.Q226_Hardware_PeepQuantity IsNot Nothing) Then
                winProps.Q226_Hardware_PeepQuantity.Visible = true
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(9353, "Hardware", "Peep Quantity", "", WeltaRia.PKLibrary.SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
        End If
        If (winProps.QV220_Hardware_PeepSiteAnswer = "Chrome Door Viewer (160 deg.) - Fire Rated") Then
            If (winProps.Q226_Hardware_PeepQuantity IsNot Nothing) Then
                winProps.Q226_Hardware_PeepQuantity.Visible = true
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(9350, "Hardware", "Peep Quantity", "", WeltaRia.PKLibrary.SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
        End If
        ' This complements the earlier Peep Location show rule: it fires only for Unanswered or
        ' None, which that rule excludes, so the two never both change Peep Location in one call.
        ' Example: None hides it, while Peep 1 on a non-miscellaneous product shows it.
        If ((winProps.QV220_Hardware_PeepSiteAnswer = "Unanswered") OrElse (winProps.QV220_Hardware_PeepSiteAnswer = "None")) Then
            If (winProps.Q221_Hardware_PeepLocation IsNot Nothing) Then
                winProps.Q221_Hardware_PeepLocation.Visible = false
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(22354, "Hardware", "Peep Location", "", WeltaRia.PKLibrary.SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' Each listed glass size caption hides the Mail Slot question. Matching is by the whole
        ' caption, so a size written differently, or one not in this list, leaves the question
        ' alone.
        If ((winProps.QV149_DoorPanel_GlassSizeAnswer = "7 x 64") OrElse (winProps.QV149_DoorPanel_GlassSizeAnswer = "8 x 64") OrElse (winProps.QV149_DoorPanel_GlassSizeAnswer = "8 x 80") OrElse (winProps.QV149_DoorPanel_GlassSizeAnswer = "8 1/2 x 53") OrElse (winProps.QV149_DoorPanel_GlassSizeAnswer = "9 x 64") OrElse (winProps.QV149_DoorPanel_GlassSizeAnswer = "13 7/8 x 79") OrElse (winProps.QV149_DoorPanel_GlassSizeAnswer = "14 x 64") OrElse (winProps.QV149_DoorPanel_GlassSizeAnswer = "14 x 80") OrElse (winProps.QV149_DoorPanel_GlassSizeAnswer = "20 x 64") OrElse (winProps.QV149_DoorPanel_GlassSizeAnswer = "20 x 64 Scroll Top") OrElse (winProps.QV149_DoorPanel_GlassSizeAnswer = "20 x 80") OrElse (winProps.QV149_DoorPanel_GlassSizeAnswer = "22 x 64") OrElse (winProps.QV149_DoorPanel_GlassSizeAnswer = "22 x 64 Round Top") OrElse (winProps.QV149_DoorPanel_GlassSizeAnswer = "22 x 64 Left/Right Arch") OrElse (winProps.QV149_DoorPanel_GlassSizeAnswer = "22 x 64 Left Arch") OrElse (winProps.QV149_DoorPanel_GlassSizeAnswer = "22 x 64 Right Arch") OrElse (winProps.QV149_DoorPanel_GlassSizeAnswer = "22 x 80")) Then
            If (winProps.Q59_Hardware_MailSlot IsNot Nothing) Then
                winProps.Q59_Hardware_MailSlot.Visible = false
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(12142, "Hardware", "Mail Slot", "", WeltaRia.PKLibrary.SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' Other (Jamb Extension Included) shows the extra width question for every product type.
        If (winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") Then
            If (winProps.Q75_Frame_OtherJambExtensionWidth IsNot Nothing) Then
                winProps.Q75_Frame_OtherJambExtensionWidth.Visible = true
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(79622, "Frame", "Other Jamb Extension Width", "", WeltaRia.PKLibrary.SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
        End If
        ' For Frame products with the same jamb answer, two extended-to-exterior widths are then
        ' removed from that question's choices; other product types keep them.
        If (winProps.iPType = ProductTypes.Frame) AndAlso (winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") Then
            If (winProps.Q75_Frame_OtherJambExtensionWidth IsNot Nothing) Then
                ' The doubled quote inside the literal is the Visual Basic escape for one inch
                ' mark in the answer caption.
                winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(false, "9 3/4"" (Extended to Exterior)")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(79763, "Frame", "Other Jamb Extension Width", "9 3/4"" (Extended to Exterior)", WeltaRia.PKLibrary.SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            If (winProps.Q75_Frame_OtherJambExtensionWidth IsNot Nothing) Then
                winProps.Q75_Frame_OtherJambExtensionWidth.Answers.SetVisible(false, "9 1/4"" (Extended to Exterior)")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(79764, "Frame", "Other Jamb Extension Width", "9 1/4"" (Extended to Exterior)", WeltaRia.PKLibrary.SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' Custom Prep shows the centered question; the following rules add the position and size
        ' fields.
        If (winProps.QV227_Hardware_MailSlotAnswer = "Custom Prep") Then
            If (winProps.Q228_Hardware_MailSlotCenteredabouttheWidth IsNot Nothing) Then
                winProps.Q228_Hardware_MailSlotCenteredabouttheWidth.Visible = true
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(7832, "Hardware", "Mail Slot Centered about the Width", "", WeltaRia.PKLibrary.SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
        End If
        ' Any value other than Yes, including Unanswered, hides both standard-prep answers. They
        ' survive this rule only when the internal additional options answer is Yes.
        If (winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes") Then
            If (winProps.Q59_Hardware_MailSlot IsNot Nothing) Then
                winProps.Q59_Hardware_MailSlot.Answers.SetVisible(false, "Standard Prep for Draft Dodger Slot")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(73358, "Hardware", "Mail Slot", "Standard Prep for Draft Dodger Slot", WeltaRia.PKLibrary.SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            If (winProps.Q59_Hardware_MailSlot IsNot Nothing) Then
                winProps.Q59_Hardware_MailSlot.Answers.SetVisible(false, "Standard Prep for Weiser Slot")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(73359, "Hardware", "Mail Slot", "Standard Prep for Weiser Slot", WeltaRia.PKLibrary.SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' The left offset appears only for Custom Prep when the centered answer is No. An
        ' Unanswered centering question does not show it.
        If (winProps.QV229_Hardware_MailSlotCenteredabouttheWidthAnswer = "No") AndAlso (winProps.QV227_Hardware_MailSlotAnswer = "Custom Prep") Then
            If (winProps.Q230_Hardware_LeftofSlabtoLeftEdgeofSlotInches IsNot Nothing) Then
                winProps.Q230_Hardware_LeftofSlabtoLeftEdgeofSlotInches.Visible = true
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(7836, "Hardware", "Left of Slab to Left Edge of Slot (Inches)", "", WeltaRia.PKLibrary.SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
        End If
        ' Custom Prep shows top offset, width, height and panel number together under one
        ' condition.
        If (winProps.QV227_Hardware_MailSlotAnswer = "Custom Prep") Then
            If (winProps.Q231_Hardware_TopofSlabtoTopEdgeofSlotInches IsNot Nothing) Then
                winProps.Q231_Hardware_TopofSlabtoTopEdgeofSlotInches.Visible = true
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(7839, "Hardware", "Top of Slab to Top Edge of Slot (Inches)", "", WeltaRia.PKLibrary.SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
            If (winProps.Q232_Hardware_MailSlotWidth IsNot Nothing) Then
                winProps.Q232_Hardware_MailSlotWidth.Visible = true
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(7840, "Hardware", "Mail Slot Width", "", WeltaRia.PKLibrary.SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
            If (winProps.Q233_Hardware_MailSlotHeight IsNot Nothing) Then
                winProps.Q233_Hardware_MailSlotHeight.Visible = true
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(7841, "Hardware", "Mail Slot Height", "", WeltaRia.PKLibrary.SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
            If (winProps.Q234_Hardware_MailSlotPanelNumber IsNot Nothing) Then
                winProps.Q234_Hardware_MailSlotPanelNumber.Visible = true
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(7845, "Hardware", "Mail Slot Panel Number", "", WeltaRia.PKLibrary.SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
        End If
        ' The Dr Hahn standard prep shows only the panel number; the other custom position and
        ' size fields stay as earlier rules left them.
        If (winProps.QV227_Hardware_MailSlotAnswer = "Standard Prep for Dr Hahn Slot") Then
            If (winProps.Q234_Hardware_MailSlotPanelNumber IsNot Nothing) Then
                winProps.Q234_Hardware_MailSlotPanelNumber.Visible = true
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(9334, "Hardware", "Mail Slot Panel Number", "", WeltaRia.PKLibrary.SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
        End If
    End Sub
End Class
