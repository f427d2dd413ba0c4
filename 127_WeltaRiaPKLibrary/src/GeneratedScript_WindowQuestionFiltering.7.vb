' Hides and shows questions and answer choices of a window or door configuration, based on the
' product type, the configuration and answers already given, all read from the window-info
' argument. One step method works on the question objects held by winProps in a fixed
' top-to-bottom order, so a rule further down can undo what an earlier one did. Some cases go to
' named custom actions and to WindowQuestionFiltering_R65857 instead of being handled inline. Each
' visibility change made directly here is paired with a QA history entry, written only when the
' app configuration allows viewing the script history. The class is partial and inherits a base
' class, so members such as CustomAction and ParadigmPlusAppConfig are shared with the rest of the
' class and its base.
Imports System.Diagnostics.CodeAnalysis
Imports ZALDETIA.DataServicesInterface
Imports ZALDETIA.ExtensionsLibrary
Imports WeltaRia
Imports ZALDETIA.CustomQuestion
Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

#Region "Transaction S5"
    ''' <summary>
    ''' Runs the S5 filtering step for one window. Every rule is a separate If with no Else, so
    ''' several rules can fire on one call. Conditions are read only from winProps. SourceWindow is
    ''' wrapped for the custom actions and, with wrapProps and wsProps, passed on to
    ''' WindowQuestionFiltering_R65857. Rules that touch a question first check it against Nothing,
    ''' so a question missing from the current product simply skips its rule.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub WindowQuestionFiltering_S5(
            ByVal SourceWindow As AWindow,
            ByVal wrapProps As WrapInfo_WNF,
            ByVal winProps As WindowInfo_WNF,
            ByVal wsProps As WindowSetInfo_WNF)

        'S5 Operation/Venting optioins   
        If (((winProps.iBasePType = ProductTypes.AD_Window) AndAlso winProps.iPConf = ProductConfigurations.Conservatory)) AndAlso Not winProps.Q49_UnitType_OperationVenting Is Nothing Then
            ' Shows Semi Operational Sidelite only for an AD_Window in Conservatory configuration,
            ' but this is not final. Steps further down hide the same answer when the direct-set
            ' sidelite answer is not "Steel Sidelite" or the mulling method is one of two modular
            ' values. For example, a Conservatory AD_Window with QV35 empty ends with the answer
            ' hidden, because an empty value passes the <> "Steel Sidelite" test below.
            winProps.Q49_UnitType_OperationVenting.Answers.SetVisible(True, "Semi Operational Sidelite")
            ' This guard only controls logging. The visibility change above has already happened,
            ' so CanViewQAScriptHistory never changes what the user sees, only whether a history
            ' entry is written.
            If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                ' Arguments are section, question, answer, action, an omitted optional argument,
                ' and the window the entry belongs to. The leading number is passed through
                ' unchanged and is not used anywhere else in this method.
                SharedLibrary.AddQAScriptHistory(8496, "Unit Type", "Operation / Venting", "Semi Operational Sidelite", SharedLibrary.QAHistoryActions.Made_Hidden, , winProps.oWindow)
            End If
        End If

        ' Makes the whole Configuration Operation / Venting question visible for Conservatory
        ' units of any product type. The next rule does the same for Operational. For any other
        ' configuration this method leaves the question's visibility as it found it.
        If (winProps.iPConf = ProductConfigurations.Conservatory) AndAlso Not winProps.Q50_UnitType_ConfigurationOperationVenting Is Nothing Then
            winProps.Q50_UnitType_ConfigurationOperationVenting.Visible = True
            If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                ' The answer argument is left out because the change is to the question as a
                ' whole, not to one of its answer choices.
                SharedLibrary.AddQAScriptHistory(6279, "Unit Type", "Configuration Operation / Venting", , SharedLibrary.QAHistoryActions.Made_Hidden, , winProps.oWindow)
            End If
        End If

        If (winProps.iPConf = ProductConfigurations.Operational) AndAlso Not winProps.Q50_UnitType_ConfigurationOperationVenting Is Nothing Then
            ' An Operational unit gets the same question shown as a Conservatory one, with a
            ' separate history entry of its own.
            winProps.Q50_UnitType_ConfigurationOperationVenting.Visible = True

            If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(6280, "Unit Type", "Configuration Operation / Venting", , SharedLibrary.QAHistoryActions.Made_Hidden, , winProps.oWindow)
            End If
        End If

        ' Remove Direct Set for Sidelite from Operation/Venting question - begin PK-458 (Sprint 7)
        If (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer = "Steel Sidelite") AndAlso Not winProps.Q49_UnitType_OperationVenting Is Nothing Then
            ' This rule and the next two split on the same QV35 test. With "Steel Sidelite", only
            ' Direct Set Sidelite is removed. With any other value, including Nothing or empty,
            ' Semi Operational Sidelite is removed instead, and for doors Fixed Sidelite as well.
            winProps.Q49_UnitType_OperationVenting.Answers.SetVisible(False, "Direct Set Sidelite")
            If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                ' Logged as Made_Unavailable_for_Configuration, the action every hiding rule from
                ' here to the end uses, while the three rules above use Made_Hidden.
                SharedLibrary.AddQAScriptHistory(21455, "Unit Type", "Operation / Venting", "Direct Set Sidelite", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
            End If

        End If
        ' Remove Direct Set for Sidelite from Operation/Venting question - end PK-458 (Sprint 7)

        ' Remove Fixed Sidelite from Operation/Venting question - begin PK-364 (Sprint 6)
        'fix for PK-1647
        If (winProps.iPType = ProductTypes.Door AndAlso winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer <> "Steel Sidelite") AndAlso Not winProps.Q49_UnitType_OperationVenting Is Nothing Then
            ' Fixed Sidelite is removed only when iPType is Door, which is not the iBasePType
            ' tested in the first rule. A window with a non-steel sidelite keeps this choice.
            winProps.Q49_UnitType_OperationVenting.Answers.SetVisible(False, "Fixed Sidelite")
            If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(21456, "Unit Type", "Operation / Venting", "Fixed Sidelite", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
            End If

        End If
        ' Remove Fixed Sidelite from Operation/Venting question - end PK-364 (Sprint 6)

        If (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer <> "Steel Sidelite") AndAlso Not winProps.Q49_UnitType_OperationVenting Is Nothing Then
            ' Uses the same non-steel test as above but without the door restriction, so doors and
            ' windows alike lose Semi Operational Sidelite here. With QV35 equal to "Steel
            ' Sidelite" this rule is skipped, and a choice shown by the Conservatory rule stays
            ' visible unless the mulling rule next hides it.
            winProps.Q49_UnitType_OperationVenting.Answers.SetVisible(False, "Semi Operational Sidelite")
            If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(21457, "Unit Type", "Operation / Venting", "Semi Operational Sidelite", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
            End If

        End If
        'fix for PK-1647 end


        If (winProps.QV47_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular" OrElse winProps.QV47_UnitType_MullingConstructionMethodAnswer = "Double-Jamb Continuous") AndAlso Not winProps.Q49_UnitType_OperationVenting Is Nothing Then
            ' The same two mulling values also gate the R65857 call and the first Outswing rule
            ' further down. They are written as separate literals each time, so editing one list
            ' leaves the others as they were.
            winProps.Q49_UnitType_OperationVenting.Answers.SetVisible(False, "Semi Operational Sidelite")
            If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(57733, "Unit Type", "Operation / Venting", "Semi Operational Sidelite", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
            End If

        End If
        ' The condition is the constant True, so this custom action runs on every call, whatever
        ' the product type or configuration. It runs after all the Operation / Venting answer
        ' changes above, so it sees the question in the state they left.
        If (True) Then
            'filter out Window on Conservatory Frame Active option
            CustomAction("FilterSemiActiveConfigurationOperation",
                              New CustomWindowQuestionFilterActionParam(SourceWindow))
        End If
        If winProps.iPConf = ProductConfigurations.Operational Then
            ' Each custom action gets a new CustomWindowQuestionFilterActionParam built from
            ' SourceWindow rather than winProps. For an Operational door, this action and
            ' ValidateSideliteConfigurationOperation below both run, in that order.
            CustomAction("ValidateSideliteCombinationOperationBasedOnSLLoc", New CustomWindowQuestionFilterActionParam(SourceWindow))
        End If

        'Remove non-passive config option from Operation/Venting question - begin PK-1278
        If ((winProps.iPType = ProductTypes.Door AndAlso winProps.iPConf = ProductConfigurations.Conservatory)) Then
            ' This rule and the next call the same action. Together they cover doors in
            ' Conservatory or Operational configuration, and a unit reaches at most one of the two
            ' calls, because iPConf is compared with a different value in each.
            CustomAction("ValidateSideliteConfigurationOperation", New CustomWindowQuestionFilterActionParam(SourceWindow))
        End If

        If ((winProps.iPType = ProductTypes.Door AndAlso winProps.iPConf = ProductConfigurations.Operational)) Then
            CustomAction("ValidateSideliteConfigurationOperation", New CustomWindowQuestionFilterActionParam(SourceWindow))
        End If

        'Remove non-passive config option from Operation/Venting question - end PK-1278

        If winProps.QV47_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular" OrElse winProps.QV47_UnitType_MullingConstructionMethodAnswer = "Double-Jamb Continuous" Then
            ' Runs another rule set of this class for the two modular mulling methods, passing all
            ' four arguments unchanged. It runs after the Operation / Venting changes and before
            ' the Swing Orientation rules, so it sees the first but not the second.
            WindowQuestionFiltering_R65857(SourceWindow, wrapProps, winProps, wsProps)
        End If

        'Swing Orientation
        If winProps.QV5_UnitType_UnitTypeAnswer = "Glass Only" AndAlso Not winProps.Q51_UnitType_SwingOrientation Is Nothing Then
            ' A Glass Only unit has the whole Swing Orientation question hidden. The Outswing
            ' rules below still run and can also remove that answer inside the already hidden
            ' question.
            winProps.Q51_UnitType_SwingOrientation.Visible = False
            If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(5639, "Unit Type", "Swing Orientation", , SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
            End If
        End If

        'Swing Orientation
        If (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer = "1/2 Lite" OrElse
        winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer = "3/4 Lite" OrElse
        winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer = "53" OrElse
        winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer = "64" OrElse
        winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer = "PVC Direct Set" OrElse
        winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer = "Other" OrElse
        winProps.QV47_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular" OrElse
        winProps.QV47_UnitType_MullingConstructionMethodAnswer = "Double-Jamb Continuous") AndAlso Not winProps.Q51_UnitType_SwingOrientation Is Nothing Then
            ' Any one of six direct-set sidelite answers, or either modular mulling method,
            ' removes Outswing. For example, QV35 = "3/4 Lite" matches here whatever the mulling
            ' method, and "Double-Jamb Continuous" matches whatever the sidelite answer.
            winProps.Q51_UnitType_SwingOrientation.Answers.SetVisible(False, "Outswing")
            If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(65004, "Unit Type", "Swing Orientation", "Outswing", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
            End If
        End If

        ' Outswing is also removed when the configuration answer contains "Semi-Active", "Semi
        ' Oper" or "Passive", or the operation answer contains "Passive", each only while QV3 is
        ' not "Yes". IndexOf with InvariantCultureIgnoreCase finds "semi-active" in
        ' "Active/semi-active" at index 7, which passes the >= 0 test. IsNullOrEmpty is checked
        ' first in each branch, so IndexOf is never called on Nothing.
        If ((Not String.IsNullOrEmpty(winProps.QV52_UnitType_ConfigurationOperationVentingAnswer) _
                            AndAlso
                            winProps.QV52_UnitType_ConfigurationOperationVentingAnswer.IndexOf("Semi-Active", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes") _
                    OrElse (Not String.IsNullOrEmpty(winProps.QV52_UnitType_ConfigurationOperationVentingAnswer) _
                            AndAlso
                            winProps.QV52_UnitType_ConfigurationOperationVentingAnswer.IndexOf("Semi Oper", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes") _
                    OrElse (Not String.IsNullOrEmpty(winProps.QV52_UnitType_ConfigurationOperationVentingAnswer) _
                            AndAlso
                            winProps.QV52_UnitType_ConfigurationOperationVentingAnswer.IndexOf("Passive", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes") _
                    OrElse (Not String.IsNullOrEmpty(winProps.QV53_UnitType_OperationVentingAnswer) _
                            AndAlso
                            winProps.QV53_UnitType_OperationVentingAnswer.IndexOf("Passive", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes")) _
                    AndAlso Not winProps.Q51_UnitType_SwingOrientation Is Nothing Then

            ' With QV52 "Passive Left" and QV3 "Yes" this rule does nothing, but with QV3 empty
            ' the answer is removed. When both Outswing rules match, the answer ends hidden either
            ' way, and two history entries are written.
            winProps.Q51_UnitType_SwingOrientation.Answers.SetVisible(False, "Outswing")
            If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                SharedLibrary.AddQAScriptHistory(69753, "Unit Type", "Swing Orientation", "Outswing", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
            End If
        End If

        ' For a fire-rated door (an exact "Yes"), this block removes many glass families from both
        ' the sidelite and the door panel. It also hides the Glass Size and Mail Slot questions
        ' and removes three Peep Site choices. Any other value, including empty, leaves all of
        ' these as they were.
        If winProps.QV54_UnitType_FireRatedDoorAnswer = "Yes" Then
            ' Each step checks its own question against Nothing instead of checking once for the
            ' group. Steps on a missing question are skipped one by one, while steps on questions
            ' that are present still run.
            If Not winProps.Q55_SidelitePanel_SideliteGlassFamily Is Nothing Then
                winProps.Q55_SidelitePanel_SideliteGlassFamily.Answers.SetVisible(False, "Bore No Glass")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(7638, "Sidelite Panel", "Sidelite Glass Family", "Bore No Glass", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q55_SidelitePanel_SideliteGlassFamily Is Nothing Then
                winProps.Q55_SidelitePanel_SideliteGlassFamily.Answers.SetVisible(False, "Specialty Complete Line Glass")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(7639, "Sidelite Panel", "Sidelite Glass Family", "Specialty Complete Line Glass", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q55_SidelitePanel_SideliteGlassFamily Is Nothing Then
                winProps.Q55_SidelitePanel_SideliteGlassFamily.Answers.SetVisible(False, "Specialty Quick Ship Glass")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(7640, "Sidelite Panel", "Sidelite Glass Family", "Specialty Quick Ship Glass", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q55_SidelitePanel_SideliteGlassFamily Is Nothing Then
                winProps.Q55_SidelitePanel_SideliteGlassFamily.Answers.SetVisible(False, "Novatech Complete Line Glass")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(7641, "Sidelite Panel", "Sidelite Glass Family", "Novatech Complete Line Glass", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q55_SidelitePanel_SideliteGlassFamily Is Nothing Then
                winProps.Q55_SidelitePanel_SideliteGlassFamily.Answers.SetVisible(False, "Novatech Quick Ship Glass")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(7642, "Sidelite Panel", "Sidelite Glass Family", "Novatech Quick Ship Glass", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q55_SidelitePanel_SideliteGlassFamily Is Nothing Then
                winProps.Q55_SidelitePanel_SideliteGlassFamily.Answers.SetVisible(False, "Specialty Complete Line Glass")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(7643, "Sidelite Panel", "Sidelite Glass Family", "Specialty Complete Line Glass", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q55_SidelitePanel_SideliteGlassFamily Is Nothing Then
                winProps.Q55_SidelitePanel_SideliteGlassFamily.Answers.SetVisible(False, "Standard Complete Line")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(7644, "Sidelite Panel", "Sidelite Glass Family", "Standard Complete Line", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q55_SidelitePanel_SideliteGlassFamily Is Nothing Then
                winProps.Q55_SidelitePanel_SideliteGlassFamily.Answers.SetVisible(False, "Trimlite Complete Line Glass")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(7648, "Sidelite Panel", "Sidelite Glass Family", "Trimlite Complete Line Glass", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q55_SidelitePanel_SideliteGlassFamily Is Nothing Then
                winProps.Q55_SidelitePanel_SideliteGlassFamily.Answers.SetVisible(False, "Trimlite Quick Ship Glass")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(7649, "Sidelite Panel", "Sidelite Glass Family", "Trimlite Quick Ship Glass", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q55_SidelitePanel_SideliteGlassFamily Is Nothing Then
                winProps.Q55_SidelitePanel_SideliteGlassFamily.Answers.SetVisible(False, "Verre Complete Line Select")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(7650, "Sidelite Panel", "Sidelite Glass Family", "Verre Complete Line Select", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q55_SidelitePanel_SideliteGlassFamily Is Nothing Then
                winProps.Q55_SidelitePanel_SideliteGlassFamily.Answers.SetVisible(False, "Verre Quick Ship Select")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(7651, "Sidelite Panel", "Sidelite Glass Family", "Verre Quick Ship Select", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q55_SidelitePanel_SideliteGlassFamily Is Nothing Then
                winProps.Q55_SidelitePanel_SideliteGlassFamily.Answers.SetVisible(False, "Vitre-Art Complete Line Glass")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(7652, "Sidelite Panel", "Sidelite Glass Family", "Vitre-Art Complete Line Glass", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q55_SidelitePanel_SideliteGlassFamily Is Nothing Then
                winProps.Q55_SidelitePanel_SideliteGlassFamily.Answers.SetVisible(False, "Vitre-Art Quick Ship Glass")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(7637, "Sidelite Panel", "Sidelite Glass Family", "Vitre-Art Quick Ship Glass", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q55_SidelitePanel_SideliteGlassFamily Is Nothing Then
                winProps.Q55_SidelitePanel_SideliteGlassFamily.Answers.SetVisible(False, "ODL Complete Line Glass")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76002, "Sidelite Panel", "Sidelite Glass Family", "ODL Complete Line Glass", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
                End If
            End If
            ' The door panel glass family has its own list here. It overlaps the sidelite list
            ' above but is not the same: it also removes Cut Out, Standard Quick Ship and Fusion
            ' choices, which the sidelite list does not touch.
            If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
                winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "ODL Complete Line Glass")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76003, "Door Panel", "Door Glass Family", "ODL Complete Line Glass", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
                winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "Fusion Complete Line Glass")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(88274, "Door Panel", "Door Glass Family", "Fusion Complete Line Glass", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
                End If
            End If
            ' The answer texts must match the question's answer choices exactly as SetVisible
            ' receives them. A renamed answer means the call no longer hides that choice.
            If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
                winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "Bore No Glass")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(21338, "Door Panel", "Door Glass Family", "Bore No Glass", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
                winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "Cut Out - No Glass, With Glass Moulding")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(21340, "Door Panel", "Door Glass Family", "Cut Out - No Glass, With Glass Moulding", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
                winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "Novatech Complete Line Glass")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(21341, "Door Panel", "Door Glass Family", "Novatech Complete Line Glass", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
                winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "Novatech Quick Ship Glass")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(21342, "Door Panel", "Door Glass Family", "Novatech Quick Ship Glass", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
                winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "Specialty Complete Line Glass")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(21343, "Door Panel", "Door Glass Family", "Specialty Complete Line Glass", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
                winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "Specialty Quick Ship Glass")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(21344, "Door Panel", "Door Glass Family", "Specialty Quick Ship Glass", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
                winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "Standard Complete Line")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(21345, "Door Panel", "Door Glass Family", "Standard Complete Line", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
                winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "Standard Quick Ship")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(21346, "Door Panel", "Door Glass Family", "Standard Quick Ship", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
                winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "Trimlite Complete Line Glass")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(21347, "Door Panel", "Door Glass Family", "Trimlite Complete Line Glass", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
                winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "Trimlite Quick Ship Glass")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(21348, "Door Panel", "Door Glass Family", "Trimlite Quick Ship Glass", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
                winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "Verre Complete Line Select")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(21350, "Door Panel", "Door Glass Family", "Verre Complete Line Select", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
                winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "Verre Quick Ship Select")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(21351, "Door Panel", "Door Glass Family", "Verre Quick Ship Select", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
                winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "Vitre-Art Complete Line Glass")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(62817, "Door Panel", "Door Glass Family", "Vitre-Art Complete Line Glass", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
                winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "Vitre-Art Quick Ship Glass")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(21353, "Door Panel", "Door Glass Family", "Vitre-Art Quick Ship Glass", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
                winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "Fusion Complete Line Glass")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(88273, "Door Panel", "Door Glass Family", "Fusion Complete Line Glass", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
                End If
            End If
            ' Glass Size is hidden as a whole question rather than answer by answer, so it gets no
            ' answer argument in its history entry.
            If Not winProps.Q57_DoorPanel_GlassSize Is Nothing Then
                winProps.Q57_DoorPanel_GlassSize.Visible = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(21937, "Door Panel", "Glass Size", , SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
                End If
            End If
            ' Only these three Peep Site answers are removed. The question itself and any other
            ' answers it has keep their current visibility.
            If Not winProps.Q58_Hardware_PeepSite Is Nothing Then
                winProps.Q58_Hardware_PeepSite.Answers.SetVisible(False, "Peep 1")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(21335, "Hardware", "Peep Site", "Peep 1", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q58_Hardware_PeepSite Is Nothing Then
                winProps.Q58_Hardware_PeepSite.Answers.SetVisible(False, "Peep 2")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(21336, "Hardware", "Peep Site", "Peep 2", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q58_Hardware_PeepSite Is Nothing Then
                winProps.Q58_Hardware_PeepSite.Answers.SetVisible(False, "Prep Only")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(21337, "Hardware", "Peep Site", "Prep Only", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
                End If
            End If
            ' The Mail Slot question is hidden first, then the five listed answers are removed
            ' from it one by one. The two kinds of change are separate calls with separate history
            ' entries.
            If Not winProps.Q59_Hardware_MailSlot Is Nothing Then
                winProps.Q59_Hardware_MailSlot.Visible = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(21443, "Hardware", "Mail Slot", , SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q59_Hardware_MailSlot Is Nothing Then
                winProps.Q59_Hardware_MailSlot.Answers.SetVisible(False, "Standard Prep for Dr Hahn Slot")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(21387, "Hardware", "Mail Slot", "Standard Prep for Dr Hahn Slot", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q59_Hardware_MailSlot Is Nothing Then
                winProps.Q59_Hardware_MailSlot.Answers.SetVisible(False, "Standard Prep for Draft Dodger Slot")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(21388, "Hardware", "Mail Slot", "Standard Prep for Draft Dodger Slot", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q59_Hardware_MailSlot Is Nothing Then
                winProps.Q59_Hardware_MailSlot.Answers.SetVisible(False, "Standard Prep for Weiser Slot")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(21389, "Hardware", "Mail Slot", "Standard Prep for Weiser Slot", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q59_Hardware_MailSlot Is Nothing Then
                winProps.Q59_Hardware_MailSlot.Answers.SetVisible(False, "Custom Prep")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(21390, "Hardware", "Mail Slot", "Custom Prep", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
                End If
            End If
            If Not winProps.Q59_Hardware_MailSlot Is Nothing Then
                ' Removing "None" as well means none of the five listed Mail Slot choices stays
                ' offered for a fire-rated door.
                winProps.Q59_Hardware_MailSlot.Answers.SetVisible(False, "None")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(21408, "Hardware", "Mail Slot", "None", SharedLibrary.QAHistoryActions.Made_Unavailable_for_Configuration, , winProps.oWindow)
                End If
            End If


        End If


    End Sub

#End Region
End Class
