' Applies one block of question-filtering rules to a window's options: each rule reads answers and
' product settings from winProps, and when it holds, it shows or hides a whole question, a screen
' group, or a single answer choice. The rules run top to bottom in one method and write to the
' same question objects. A later rule can therefore undo an earlier one; for example, a mail slot
' answer hidden by the door-glass rules is shown again when internal-only options are on. Every
' change is skipped when its target question is Nothing. When
' ParadigmPlusAppConfig.CanViewQAScriptHistory is set, every change is also recorded in the QA
' script history.
Imports ZALDETIA.Parser.Validator
Imports WeltaRia.PtypeAccessMap
Imports WeltaRia.PKLibrary.GeneratedScript_WindowQuestionFiltering
Imports ZALDETIA.CommonLibrary
Imports WeltaRia


Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

    ''' <summary>
    ''' Reads only winProps when it evaluates rules; SourceWindow, wrapProps and wsProps are only
    ''' passed on unchanged to WindowQuestionFiltering_R85312 in the pull bar rule. bTestResult is
    ''' reused by every rule. Each rule either assigns it fresh or, where several action blocks
    ''' follow one test, keeps the value so all of those blocks fire together. Nothing is returned;
    ''' the effect is the new visibility and lock state of the question objects held by winProps.
    ''' </summary>
    <JitInPKCachingAttribute()> _
     Private Sub WindowQuestionFiltering_S16(ByVal SourceWindow As AWindow, _
                                                              ByVal wrapProps As WrapInfo_WNF, _
                                                              ByVal winProps As WindowInfo_WNF, _
                                                              ByVal wsProps As WindowSetInfo_WNF)

        ' Starts an OR chain: each later test runs only while bTestResult is still False, so the
        ' first match decides the result. The door branch needs door glass other than "No Glass"
        ' together with one of nine slab styles. For example, a glass family of "No Glass" fails
        ' every door test whatever the slab style is.
        Dim bTestResult As Boolean = (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer <> "No Glass") AndAlso (winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "2-Panel Blank Top")

        If (bTestResult = False) Then
            bTestResult = (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer <> "No Glass") AndAlso (winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "2-Panel Camber Top")
        End If

        If (bTestResult = False) Then
            bTestResult = (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer <> "No Glass") AndAlso (winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "2-Panel Planked Camber Top")
        End If

        If (bTestResult = False) Then
            bTestResult = (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer <> "No Glass") AndAlso (winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "3-Panel Scroll Top")
        End If

        If (bTestResult = False) Then
            bTestResult = (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer <> "No Glass") AndAlso (winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "6-Panel Narrow")
        End If

        If (bTestResult = False) Then
            bTestResult = (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer <> "No Glass") AndAlso (winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "4-Panel New England")
        End If

        If (bTestResult = False) Then
            bTestResult = (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer <> "No Glass") AndAlso (winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "6-Panel")
        End If

        If (bTestResult = False) Then
            bTestResult = (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer <> "No Glass") AndAlso (winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "8-Panel Parliament")
        End If

        If (bTestResult = False) Then
            bTestResult = (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer <> "No Glass") AndAlso (winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "9-Panel")
        End If

        If (bTestResult = False) Then
            bTestResult = (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer <> "No Glass") AndAlso (winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "Executive Panel")
        End If

        If (bTestResult = False) Then
            ' The last four tests in the chain use the sidelite questions instead of the door
            ' questions. A sidelite with glass and one of these four styles hides the answer as
            ' well, even when the door slab has no glass.
            bTestResult = (winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer <> "No Glass") AndAlso (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "1-Panel 36")
        End If

        If (bTestResult = False) Then
            bTestResult = (winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer <> "No Glass") AndAlso (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "1-Panel 48")
        End If

        If (bTestResult = False) Then
            bTestResult = (winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer <> "No Glass") AndAlso (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "3-Panel")
        End If

        If (bTestResult = False) Then
            bTestResult = (winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer <> "No Glass") AndAlso (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "Executive Panel")
        End If

        ' Hides only the "Custom Prep" choice inside the Mail Slot question, not the question
        ' itself. Any matching door or sidelite style is enough.
        If (bTestResult = True) Then
            If Not winProps.Q59_Hardware_MailSlot Is Nothing Then
                winProps.Q59_Hardware_MailSlot.Answers.SetVisible(False, "Custom Prep")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' The same logging pattern repeats after every change below: the numeric id,
                    ' group name, question name, answer text (empty when the whole question or
                    ' group is affected), the Hide or Show action and winProps.oWindow. Logging
                    ' sits inside the Nothing check, so a skipped change leaves no history entry.
                    SharedLibrary.AddQAScriptHistory(22095, "Hardware", "Mail Slot", "Custom Prep", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        ' A fresh test, independent of the result above. The mailbox question is shown only when
        ' the mail slot answer is exactly this text.
        bTestResult = (winProps.QV227_Hardware_MailSlotAnswer = "Installed Dr Hahn Mailbox")
        If (bTestResult = True) Then
            If Not winProps.Q235_Hardware_DrHahnMailbox Is Nothing Then
                winProps.Q235_Hardware_DrHahnMailbox.Visible = True
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(15131, "Hardware", "Dr. Hahn Mailbox", "", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
        End If

        ' Runs after the door-glass rule, so with internal-only options set to "Yes" the "Custom
        ' Prep" choice ends up visible even if it was just hidden. Moving this block above the
        ' earlier one would reverse that outcome.
        bTestResult = (winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes")
        If (bTestResult = True) Then
            If Not winProps.Q59_Hardware_MailSlot Is Nothing Then
                winProps.Q59_Hardware_MailSlot.Answers.SetVisible(True, "Custom Prep")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(66436, "Hardware", "Mail Slot", "Custom Prep", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
        End If

        ' Shows the panel number question for this slot prep. The StackWindow rule right after can
        ' hide it again, and the rule at the other slot prep can show it once more, so the final
        ' state depends on this order.
        bTestResult = (winProps.QV227_Hardware_MailSlotAnswer = "Standard Prep for Weiser Slot")
        If (bTestResult = True) Then
            If Not winProps.Q234_Hardware_MailSlotPanelNumber Is Nothing Then
                winProps.Q234_Hardware_MailSlotPanelNumber.Visible = True
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(9335, "Hardware", "Mail Slot Panel Number", "", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
        End If

        ' Compares the base product type (iBasePType) and hides the whole panel number question.
        ' It overrides the show above when both apply.
        bTestResult = (winProps.iBasePType = ProductTypes.StackWindow)
        If (bTestResult = True) Then
            If Not winProps.Q234_Hardware_MailSlotPanelNumber Is Nothing Then
                winProps.Q234_Hardware_MailSlotPanelNumber.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(22136, "Hardware", "Mail Slot Panel Number", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        ' Hides the "Panel 3" choice. StackWindow is paired with LHLH4, while SideHinged,
        ' VerticalSlider and Inswing are paired with LHRH4. Any other base type leaves the choice
        ' untouched whatever iPConf holds.
        bTestResult = (winProps.iBasePType = ProductTypes.StackWindow) AndAlso (winProps.iPConf <> ProductConfigurations.LHLH4)
        If (bTestResult = False) Then
            bTestResult = (winProps.iBasePType = ProductTypes.SideHinged) AndAlso (winProps.iPConf <> ProductConfigurations.LHRH4)
        End If

        If (bTestResult = False) Then
            bTestResult = (winProps.iBasePType = ProductTypes.VerticalSlider) AndAlso (winProps.iPConf <> ProductConfigurations.LHRH4)
        End If

        If (bTestResult = False) Then
            bTestResult = (winProps.iBasePType = ProductTypes.Inswing) AndAlso (winProps.iPConf <> ProductConfigurations.LHRH4)
        End If

        If (bTestResult = True) Then
            If Not winProps.Q234_Hardware_MailSlotPanelNumber Is Nothing Then
                winProps.Q234_Hardware_MailSlotPanelNumber.Answers.SetVisible(False, "Panel 3")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(22140, "Hardware", "Mail Slot Panel Number", "Panel 3", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        ' Hides the "Panel 4" choice: StackWindow and Hopper match for any configuration, and the
        ' other three types match unless iPConf is LHLH4. For example, SideHinged with LHRH4 fails
        ' the Panel 3 test above but passes here, so only Panel 4 is hidden.
        bTestResult = (winProps.iBasePType = ProductTypes.StackWindow)
        If (bTestResult = False) Then
            bTestResult = (winProps.iBasePType = ProductTypes.SideHinged) AndAlso (winProps.iPConf <> ProductConfigurations.LHLH4)
        End If

        If (bTestResult = False) Then
            bTestResult = (winProps.iBasePType = ProductTypes.VerticalSlider) AndAlso (winProps.iPConf <> ProductConfigurations.LHLH4)
        End If

        If (bTestResult = False) Then
            bTestResult = (winProps.iBasePType = ProductTypes.Inswing) AndAlso (winProps.iPConf <> ProductConfigurations.LHLH4)
        End If

        If (bTestResult = False) Then
            bTestResult = (winProps.iBasePType = ProductTypes.Hopper)
        End If

        If (bTestResult = True) Then
            If Not winProps.Q234_Hardware_MailSlotPanelNumber Is Nothing Then
                winProps.Q234_Hardware_MailSlotPanelNumber.Answers.SetVisible(False, "Panel 4")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(22145, "Hardware", "Mail Slot Panel Number", "Panel 4", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        ' Comes after the StackWindow hide, so for this slot prep the panel number question is
        ' shown again even on a StackWindow.
        bTestResult = (winProps.QV227_Hardware_MailSlotAnswer = "Standard Prep for Draft Dodger Slot")
        If (bTestResult = True) Then
            If Not winProps.Q234_Hardware_MailSlotPanelNumber Is Nothing Then
                winProps.Q234_Hardware_MailSlotPanelNumber.Visible = True
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(9336, "Hardware", "Mail Slot Panel Number", "", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
        End If

        ' Shows and unlocks the latch plate question for any hardware type except "No Lock Bore"
        ' and "Unanswered". Unlocking here lets the user edit it; the fire-rated and Level 40
        ' rules further down can still hide it.
        bTestResult = (winProps.QV163_Hardware_HardwareTypeAnswer <> "No Lock Bore") AndAlso (winProps.QV163_Hardware_HardwareTypeAnswer <> "Unanswered")
        If (bTestResult = True) Then
            If Not winProps.Q236_Hardware_PrepSlabforLatchPlate Is Nothing Then
                winProps.Q236_Hardware_PrepSlabforLatchPlate.Visible = True
                winProps.Q236_Hardware_PrepSlabforLatchPlate.Locked = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(24361, "Hardware", "Prep Slab for Latch Plate", "", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
        End If

        ' OR chain over the three multipoint hardware types. Its result drives the next three
        ' blocks, which do not reassign bTestResult.
        bTestResult = (winProps.QV163_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed")
        If (bTestResult = False) Then
            bTestResult = (winProps.QV163_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed (Active Only)")
        End If

        If (bTestResult = False) Then
            bTestResult = (winProps.QV163_Hardware_HardwareTypeAnswer = "MP Active / Dummy Handleset Semi-Active")
        End If

        If (bTestResult = True) Then
            If Not winProps.Q236_Hardware_PrepSlabforLatchPlate Is Nothing Then
                winProps.Q236_Hardware_PrepSlabforLatchPlate.Answers.SetVisible(False, "No")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(22325, "Hardware", "Prep Slab for Latch Plate", "No", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        ' Uses the same bTestResult as the block above, so for a multipoint type "No" and "Yes"
        ' are both hidden and only "Included" is shown, which leaves one forced choice.
        If (bTestResult = True) Then
            If Not winProps.Q236_Hardware_PrepSlabforLatchPlate Is Nothing Then
                winProps.Q236_Hardware_PrepSlabforLatchPlate.Answers.SetVisible(False, "Yes")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(22328, "Hardware", "Prep Slab for Latch Plate", "Yes", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        If (bTestResult = True) Then
            If Not winProps.Q236_Hardware_PrepSlabforLatchPlate Is Nothing Then
                winProps.Q236_Hardware_PrepSlabforLatchPlate.Answers.SetVisible(True, "Included")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(22322, "Hardware", "Prep Slab for Latch Plate", "Included", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
        End If

        ' A nested AND: the edge cap answer is read only when the door is fire rated. A
        ' non-fire-rated door leaves bTestResult False without checking that answer.
        bTestResult = (winProps.QV54_UnitType_FireRatedDoorAnswer = "Yes")
        If (bTestResult = True) Then
            bTestResult = (winProps.QV166_DoorPanel_EdgeCapand18lockblockAnswer = "Edge Cap and 18"" lock block")
        End If

        ' Hides the latch plate question even though the earlier rule showed it. This later block
        ' wins.
        If (bTestResult = True) Then
            If Not winProps.Q236_Hardware_PrepSlabforLatchPlate Is Nothing Then
                winProps.Q236_Hardware_PrepSlabforLatchPlate.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(73738, "Hardware", "Prep Slab for Latch Plate", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        ' One test drives the next three blocks. With the Level 40 package chosen, the wood frame
        ' prep, latch plate and strike option questions are all hidden.
        bTestResult = (winProps.QV237_Hardware_Level40SecurityPackageAnswer = "Level 40 Security Package")
        If (bTestResult = True) Then
            If Not winProps.Q217_Hardware_PrepWoodFrameforSecurityPlate Is Nothing Then
                winProps.Q217_Hardware_PrepWoodFrameforSecurityPlate.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(43887, "Hardware", "Prep Wood Frame for Security Plate", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        If (bTestResult = True) Then
            If Not winProps.Q236_Hardware_PrepSlabforLatchPlate Is Nothing Then
                winProps.Q236_Hardware_PrepSlabforLatchPlate.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(49181, "Hardware", "Prep Slab for Latch Plate", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        If (bTestResult = True) Then
            If Not winProps.Q71_Hardware_StrikeOption Is Nothing Then
                winProps.Q71_Hardware_StrikeOption.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(43888, "Hardware", "Strike Option", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        ' OR chain that decides whether the Level 40 choice itself is hidden. The test is True for
        ' no lock bore or any multipoint type, for a missing product type, for a single bore
        ' without a deadbolt, or for a custom bore with no deadbolt diameter.
        bTestResult = (winProps.QV163_Hardware_HardwareTypeAnswer = "No Lock Bore")
        If (bTestResult = False) Then
            bTestResult = (winProps.QV163_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed")
        End If

        If (bTestResult = False) Then
            bTestResult = (winProps.QV163_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed (Active Only)")
        End If

        If (bTestResult = False) Then
            bTestResult = (winProps.QV163_Hardware_HardwareTypeAnswer = "MP Active / Dummy Handleset Semi-Active")
        End If

        If (bTestResult = False) Then
            bTestResult = (winProps.QV163_Hardware_HardwareTypeAnswer = "No Lock Bore")
        End If

        If (bTestResult = False) Then
            ' OrElse means that when iPType is NoProduct the bore answer is not compared at all.
            bTestResult = (winProps.iPType = ProductTypes.NoProduct _
              OrElse winProps.QV199_Hardware_BoreRequirementsAnswer = "1 hole 2 1/8"" - No deadbolt")
        End If


        If (bTestResult = False) Then
            ' A custom bore alone is not enough; the deadbolt diameter must also be "None" for the
            ' choice to be hidden.
            bTestResult = (winProps.QV199_Hardware_BoreRequirementsAnswer = "Custom") AndAlso (winProps.QV207_Hardware_DeadboltdiameterAnswer = "None")
        End If

        If (bTestResult = True) Then
            If Not winProps.Q70_Hardware_Level40SecurityPackage Is Nothing Then
                winProps.Q70_Hardware_Level40SecurityPackage.Answers.SetVisible(False, "Level 40 Security Package")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(53928, "Hardware", "Level 40 Security Package", "Level 40 Security Package", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        ' Same chain as above with "Unanswered" added, and it hides the whole Level 40 question
        ' instead of one choice. So an unanswered hardware type removes the question, while the
        ' listed types only remove the choice here.
        bTestResult = (winProps.QV163_Hardware_HardwareTypeAnswer = "No Lock Bore")
        If (bTestResult = False) Then
            bTestResult = (winProps.QV163_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed")
        End If

        If (bTestResult = False) Then
            bTestResult = (winProps.QV163_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed (Active Only)")
        End If

        If (bTestResult = False) Then
            bTestResult = (winProps.QV163_Hardware_HardwareTypeAnswer = "MP Active / Dummy Handleset Semi-Active")
        End If

        If (bTestResult = False) Then
            bTestResult = (winProps.QV163_Hardware_HardwareTypeAnswer = "Unanswered")
        End If

        If (bTestResult = False) Then
            bTestResult = (winProps.iPType = ProductTypes.NoProduct _
              OrElse winProps.QV199_Hardware_BoreRequirementsAnswer = "1 hole 2 1/8"" - No deadbolt")
        End If


        If (bTestResult = False) Then
            bTestResult = (winProps.QV199_Hardware_BoreRequirementsAnswer = "Custom") AndAlso (winProps.QV207_Hardware_DeadboltdiameterAnswer = "None")
        End If

        If (bTestResult = True) Then
            If Not winProps.Q70_Hardware_Level40SecurityPackage Is Nothing Then
                winProps.Q70_Hardware_Level40SecurityPackage.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(53924, "Hardware", "Level 40 Security Package", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        ' Hides the strike option for the same hardware types. Among the bore answers, only the
        ' single-bore no-deadbolt answer is tested, so custom bores and NoProduct do not affect
        ' it.
        bTestResult = (winProps.QV163_Hardware_HardwareTypeAnswer = "No Lock Bore")
        If (bTestResult = False) Then
            bTestResult = (winProps.QV163_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed")
        End If

        If (bTestResult = False) Then
            bTestResult = (winProps.QV163_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed (Active Only)")
        End If

        If (bTestResult = False) Then
            bTestResult = (winProps.QV163_Hardware_HardwareTypeAnswer = "MP Active / Dummy Handleset Semi-Active")
        End If

        If (bTestResult = False) Then
            bTestResult = (winProps.QV199_Hardware_BoreRequirementsAnswer = "1 hole 2 1/8"" - No deadbolt")
        End If


        If (bTestResult = True) Then
            If Not winProps.Q71_Hardware_StrikeOption Is Nothing Then
                winProps.Q71_Hardware_StrikeOption.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(44281, "Hardware", "Strike Option", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        ' Removes the standard peep location choice for this one slab style. The quote after 22 is
        ' written as "" inside the literal, so the stored answer must contain a real double quote
        ' to match.
        bTestResult = (winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "3-Panel XE Slab")
        If (bTestResult = True) Then
            If Not winProps.Q221_Hardware_PeepLocation Is Nothing Then
                winProps.Q221_Hardware_PeepLocation.Answers.SetVisible(False, "Standard (22"" From Top)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(53294, "Hardware", "Peep Location", "Standard (22"" From Top)", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        ' Hides the wood frame security plate prep when there is no lock bore, separate from the
        ' Level 40 hide above.
        bTestResult = (winProps.QV163_Hardware_HardwareTypeAnswer = "No Lock Bore")
        If (bTestResult = True) Then
            If Not winProps.Q217_Hardware_PrepWoodFrameforSecurityPlate Is Nothing Then
                winProps.Q217_Hardware_PrepWoodFrameforSecurityPlate.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(22146, "Hardware", "Prep Wood Frame for Security Plate", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        ' Any hardware type other than "Pull Bar", including "Unanswered", hides all three pull
        ' bar questions below. This one test drives all three blocks.
        bTestResult = (winProps.QV163_Hardware_HardwareTypeAnswer <> "Pull Bar")
        If (bTestResult = True) Then
            If Not winProps.Q238_Hardware_PullBarStyle Is Nothing Then
                winProps.Q238_Hardware_PullBarStyle.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(85264, "Hardware", "Pull Bar Style", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        If (bTestResult = True) Then
            If Not winProps.Q239_Hardware_PullBarColor Is Nothing Then
                winProps.Q239_Hardware_PullBarColor.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(85317, "Hardware", "Pull Bar Color", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        If (bTestResult = True) Then
            If Not winProps.Q240_Hardware_PullBarLength Is Nothing Then
                winProps.Q240_Hardware_PullBarLength.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(85263, "Hardware", "Pull Bar Length", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        ' A flat pull bar hides the 72 length choice. The style answer is read only when the
        ' hardware type is "Pull Bar".
        bTestResult = (winProps.QV163_Hardware_HardwareTypeAnswer = "Pull Bar")
        If (bTestResult = True) Then
            bTestResult = (winProps.QV241_Hardware_PullBarStyleAnswer = "Flat Pull Bar")
        End If

        If (bTestResult = True) Then
            If Not winProps.Q240_Hardware_PullBarLength Is Nothing Then
                winProps.Q240_Hardware_PullBarLength.Answers.SetVisible(False, "PullBarLength72")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(85274, "Hardware", "Pull Bar Length", "PullBarLength72", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        ' The 84 length choice is hidden for a flat pull bar or for a short frame. For example, a
        ' round style with DV16_FrameHeightValue of 90 fails the first test, then 90 < 95 is True,
        ' so the choice is hidden. A height of exactly 95 keeps it.
        bTestResult = (winProps.QV163_Hardware_HardwareTypeAnswer = "Pull Bar")
        If (bTestResult = True) Then
            bTestResult = (winProps.QV241_Hardware_PullBarStyleAnswer = "Flat Pull Bar")
        End If

        If (bTestResult = False) Then
            bTestResult = (winProps.DV16_FrameHeightValue < 95)
        End If

        If (bTestResult = True) Then
            If Not winProps.Q240_Hardware_PullBarLength Is Nothing Then
                winProps.Q240_Hardware_PullBarLength.Answers.SetVisible(False, "PullBarLength84")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(85350, "Hardware", "Pull Bar Length", "PullBarLength84", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        ' With a flat pull bar this is the third length choice hidden, so 60, 72 and 84 are all
        ' removed for that style.
        bTestResult = (winProps.QV163_Hardware_HardwareTypeAnswer = "Pull Bar")
        If (bTestResult = True) Then
            bTestResult = (winProps.QV241_Hardware_PullBarStyleAnswer = "Flat Pull Bar")
        End If

        If (bTestResult = True) Then
            If Not winProps.Q240_Hardware_PullBarLength Is Nothing Then
                winProps.Q240_Hardware_PullBarLength.Answers.SetVisible(False, "PullBarLength60")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(85351, "Hardware", "Pull Bar Length", "PullBarLength60", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        ' Hides the pull bar bore height choice for every other hardware type.
        bTestResult = (winProps.QV163_Hardware_HardwareTypeAnswer <> "Pull Bar")
        If (bTestResult = True) Then
            If Not winProps.Q196_Hardware_BoreHeight Is Nothing Then
                winProps.Q196_Hardware_BoreHeight.Answers.SetVisible(False, "Standard Height for Pull Bar")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(85314, "Hardware", "Bore Height", "Standard Height for Pull Bar", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        ' For a pull bar, the rest of the filtering is handed to WindowQuestionFiltering_R85312
        ' with the same four arguments. It runs here, between the bore height rule and the
        ' deadbolt rule.
        bTestResult = (winProps.QV163_Hardware_HardwareTypeAnswer = "Pull Bar")
        If (bTestResult = True) Then
            WindowQuestionFiltering_R85312(SourceWindow, wrapProps, winProps, wsProps)
        End If

        ' Frame deadbolt prep is hidden unless the wood frame prep answer is "Yes". When it is
        ' "Yes", it can still be hidden by a no-deadbolt bore for the active hardware types below,
        ' or by a deadbolt diameter of "None".
        bTestResult = (winProps.QV242_Hardware_PrepWoodFrameforSecurityPlateAnswer <> "Yes")
        If (bTestResult = False) Then
            bTestResult = (winProps.QV163_Hardware_HardwareTypeAnswer = "Bored / Prep for Handleset") AndAlso (winProps.QV199_Hardware_BoreRequirementsAnswer = "1 hole 2 1/8"" - No deadbolt")
        End If

        If (bTestResult = False) Then
            bTestResult = (winProps.QV163_Hardware_HardwareTypeAnswer = "Bored Active Only") AndAlso (winProps.QV199_Hardware_BoreRequirementsAnswer = "1 hole 2 1/8"" - No deadbolt")
        End If

        If (bTestResult = False) Then
            ' For the active and semi-active type, both the active bore and the semi-active panel
            ' bore must be the no-deadbolt answer. If only one panel omits the deadbolt, the test
            ' stays False.
            bTestResult = (winProps.QV163_Hardware_HardwareTypeAnswer = "Bored Active and Semi-Active") AndAlso (winProps.QV199_Hardware_BoreRequirementsAnswer = "1 hole 2 1/8"" - No deadbolt")
            bTestResult = bTestResult AndAlso (winProps.QV202_Hardware_SemiActivePanelBoreRequirementsAnswer = "1 hole 2 1/8"" - No deadbolt")
        End If

        If (bTestResult = False) Then
            bTestResult = (winProps.QV207_Hardware_DeadboltdiameterAnswer = "None")
        End If

        If (bTestResult = True) Then
            If Not winProps.Q243_Hardware_FrameDeadboltPrep Is Nothing Then
                winProps.Q243_Hardware_FrameDeadboltPrep.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(60328, "Hardware", "Frame Deadbolt Prep", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        ' The next four rules each hide every question in the Screen group through
        ' HideAllQuestions. Each rule logs its own history entry, so two matching conditions
        ' produce two entries.
        bTestResult = (winProps.iPType = ProductTypes.StackWindow)
        If (bTestResult = True) Then
            If Not winProps.Group244_Screen Is Nothing Then
                winProps.Group244_Screen.Questions.HideAllQuestions()
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(21324, "Screen", "", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        bTestResult = (winProps.QV47_UnitType_MullingConstructionMethodAnswer = "Double-Jamb Continuous")
        If (bTestResult = True) Then
            If Not winProps.Group244_Screen Is Nothing Then
                winProps.Group244_Screen.Questions.HideAllQuestions()
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(66002, "Screen", "", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        ' Chr(34) adds the inch mark, the same character the other literals write as "". The
        ' answer text must match the whole string, including the parenthesised note.
        bTestResult = (winProps.QV76_Frame_JambWidthAnswer = "4 5/8" & Chr(34) & " (Standard Jamb Width - No Extension)")
        If (bTestResult = False) Then
            bTestResult = (winProps.QV120_Frame_SillDepthAnswer = "4 9/16" & Chr(34))
        End If

        If (bTestResult = False) Then
            bTestResult = (winProps.QV120_Frame_SillDepthAnswer = "5 13/16" & Chr(34) & " (w/ 1 1/4" & Chr(34) & " Extended Sill)")
        End If

        If (bTestResult = True) Then
            If Not winProps.Group244_Screen Is Nothing Then
                winProps.Group244_Screen.Questions.HideAllQuestions()
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(22002, "Screen", "", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        bTestResult = (winProps.QV92_Frame_SillTypeAnswer = "Handicapped")
        If (bTestResult = True) Then
            If Not winProps.Group244_Screen Is Nothing Then
                winProps.Group244_Screen.Questions.HideAllQuestions()
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(22338, "Screen", "", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        ' Hides the "Two Screens" choice. The first test needs a base type name that does not
        ' contain "sliding" in any letter case and a base jamb depth from 4 up to but not
        ' including 6.5625. An empty or Nothing sBasePType counts as not sliding because IndexOf
        ' is never reached. For example, a depth of 5 on a non-sliding base passes, and 6.5625
        ' fails and falls through.
        bTestResult = Not (String.IsNullOrEmpty(winProps.sBasePType) = False AndAlso winProps.sBasePType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso (winProps.QV106_Frame_BaseJambDepthFloatValue < 6.5625) = True AndAlso (winProps.QV106_Frame_BaseJambDepthFloatValue >= 4) = True
        If (bTestResult = False) Then
            ' This test uses the product type (iPType and sPType) rather than the base type. It
            ' also needs the internal-only answer to be exactly "No", so "Unanswered" does not
            ' match.
            bTestResult = (winProps.iPType <> ProductTypes.SideHinged) AndAlso (winProps.iPType <> ProductTypes.VerticalSlider) AndAlso (winProps.iPType <> ProductTypes.Inswing) AndAlso Not (String.IsNullOrEmpty(winProps.sPType) = False AndAlso winProps.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso (winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No")
        End If

        If (bTestResult = False) Then
            bTestResult = Not (String.IsNullOrEmpty(winProps.sBasePType) = False AndAlso winProps.sBasePType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso (ZALDETIA.CommonLibrary.StringHelper.WildcardMatch(winProps.QV52_UnitType_ConfigurationOperationVentingAnswer, "*/*/*/*"))
        End If

        If (bTestResult = False) Then
            ' Inswing and VerticalSlider base types always lose the "Two Screens" choice, whatever
            ' the earlier tests gave.
            bTestResult = (winProps.iBasePType = ProductTypes.Inswing) OrElse (winProps.iBasePType = ProductTypes.VerticalSlider)
        End If

        If (bTestResult = True) Then
            If Not winProps.Q245_Screen_ScreenOption Is Nothing Then
                winProps.Q245_Screen_ScreenOption.Answers.SetVisible(False, "Two Screens")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(33912, "Screen", "Screen Option", "Two Screens", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        ' Hides the "One Screen" choice for Inswing or VerticalSlider base types with the standard
        ' complete line glass family and an elevation-vent glazing method. The glazing answer is
        ' read only after the type and glass family match.
        bTestResult = (winProps.iBasePType = ProductTypes.Inswing) _
          AndAlso (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line")

        If (bTestResult = True) Then
            ' Not binds looser than the comparisons, so the expression reduces to the glazing
            ' answer equalling "Elevation Vent".
            bTestResult = Not (winProps.QV139_DoorPanel_StandardGlazingMethodAnswer <> "Elevation Vent") = True
        End If


        If (bTestResult = False) Then
            bTestResult = (winProps.iBasePType = ProductTypes.VerticalSlider) _
          AndAlso (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line")

            If (bTestResult = True) Then
                bTestResult = Not (winProps.QV139_DoorPanel_StandardGlazingMethodAnswer <> "Elevation Vent") = True
            End If
        End If

        If (bTestResult = False) Then
            bTestResult = (winProps.iBasePType = ProductTypes.VerticalSlider) _
          AndAlso (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line")

            If (bTestResult = True) Then
                bTestResult = Not (winProps.QV139_DoorPanel_StandardGlazingMethodAnswer <> "Elevation Vent With Georgian Grills") = True
            End If
        End If

        If (bTestResult = False) Then
            bTestResult = (winProps.iBasePType = ProductTypes.Inswing) _
          AndAlso (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line")

            If (bTestResult = True) Then
                bTestResult = Not (winProps.QV139_DoorPanel_StandardGlazingMethodAnswer <> "Elevation Vent With Georgian Grills") = True
            End If
        End If

        ' The rectangular grills variant is tested only for VerticalSlider. An Inswing with that
        ' glazing keeps the "One Screen" choice.
        If (bTestResult = False) Then
            bTestResult = (winProps.iBasePType = ProductTypes.VerticalSlider) _
          AndAlso (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line")

            If (bTestResult = True) Then
                bTestResult = Not (winProps.QV139_DoorPanel_StandardGlazingMethodAnswer <> "Elevation Vent With Rectangular Grills") = True
            End If
        End If

        If (bTestResult = True) Then
            If Not winProps.Q245_Screen_ScreenOption Is Nothing Then
                winProps.Q245_Screen_ScreenOption.Answers.SetVisible(False, "One Screen")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(74628, "Screen", "Screen Option", "One Screen", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        ' Same rule shape as the "Two Screens" rule, except that the jamb depth test reads sPType
        ' instead of sBasePType. A sliding product type on a non-sliding base therefore fails this
        ' first test here even though it passes the earlier one.
        bTestResult = Not (String.IsNullOrEmpty(winProps.sPType) = False AndAlso winProps.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso (winProps.QV106_Frame_BaseJambDepthFloatValue < 6.5625) = True AndAlso (winProps.QV106_Frame_BaseJambDepthFloatValue >= 4) = True
        If (bTestResult = False) Then
            bTestResult = (winProps.iPType <> ProductTypes.SideHinged) AndAlso (winProps.iPType <> ProductTypes.VerticalSlider) AndAlso (winProps.iPType <> ProductTypes.Inswing) AndAlso Not (String.IsNullOrEmpty(winProps.sPType) = False AndAlso winProps.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso (winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No")
        End If

        If (bTestResult = False) Then
            bTestResult = Not (String.IsNullOrEmpty(winProps.sBasePType) = False AndAlso winProps.sBasePType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso (ZALDETIA.CommonLibrary.StringHelper.WildcardMatch(winProps.QV52_UnitType_ConfigurationOperationVentingAnswer, "*/*/*/*"))
        End If

        If (bTestResult = False) Then
            bTestResult = (winProps.iBasePType = ProductTypes.Inswing) OrElse (winProps.iBasePType = ProductTypes.VerticalSlider)
        End If

        ' Hides the "Two Sliding Screens" choice. Like the other Screen Option rules, this is the
        ' last step, so nothing later in this method can show it again.
        If (bTestResult = True) Then
            If Not winProps.Q245_Screen_ScreenOption Is Nothing Then
                winProps.Q245_Screen_ScreenOption.Answers.SetVisible(False, "Two Sliding Screens")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(68901, "Screen", "Screen Option", "Two Sliding Screens", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

    End Sub
End Class
