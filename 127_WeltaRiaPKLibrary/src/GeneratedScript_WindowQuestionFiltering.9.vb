' Applies one window's question-filtering rules: answers, dimensions and product enums already
' gathered on winProps (plus wrap size from wrapProps) decide which questions and which answer
' choices are shown, hidden or locked. Each rule acts on a question object only when it is not
' Nothing, and logs the change through AddQAScriptHistory only while CanViewQAScriptHistory is
' true. Some rules need a named CustomCondition; its result is cached on winProps in a CF_ field,
' with a matching CFNotSet_ flag cleared once it has been computed. The rules run strictly in
' sequence with no early exit, so a later block can repeat or extend an earlier one, and their
' order is part of the result.
Imports WeltaRia
Imports WeltaRia.PKLibrary.EngineHooks
Imports ZALDETIA.User
Imports WeltaRia.SharedClientLib
Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering
    ''' <summary>
    ''' Runs every rule block from top to bottom; the GoTo labels only jump forward. SourceWindow is
    ''' used only to build custom-condition parameters, and wsProps is only passed on to
    ''' WindowQuestionFiltering_R73552.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub WindowQuestionFiltering_S6(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        ' A fire-rated door loses all of the knocker choices listed here, "None" included, and one
        ' dead-bolt bore choice. Each hide has its own null guard, so a missing Q60 skips only the
        ' knocker hides and the bore rule still runs.
        If (winProps.QV54_UnitType_FireRatedDoorAnswer = "Yes") Then
            If (Not winProps.Q60_Hardware_DoorKnocker Is Nothing) Then
                winProps.Q60_Hardware_DoorKnocker.Answers.SetVisible(False, "Baldwin Colonial - Aged Pewter")
                ' The history call sits inside the null guard, so an entry is written only when
                ' the change was actually applied. Each call in this method passes a different
                ' first number, so entries from different rules can be told apart even when they
                ' name the same answer.
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(21391, "Hardware", "Door Knocker", "Baldwin Colonial - Aged Pewter", QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
            If (Not winProps.Q60_Hardware_DoorKnocker Is Nothing) Then
                winProps.Q60_Hardware_DoorKnocker.Answers.SetVisible(False, "Baldwin Colonial - Brass (Lifetime Finish)")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(21392, "Hardware", "Door Knocker", "Baldwin Colonial - Brass (Lifetime Finish)", QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
            If (Not winProps.Q60_Hardware_DoorKnocker Is Nothing) Then
                winProps.Q60_Hardware_DoorKnocker.Answers.SetVisible(False, "Baldwin Colonial - Satin Nickel")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(21393, "Hardware", "Door Knocker", "Baldwin Colonial - Satin Nickel", QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
            If (Not winProps.Q60_Hardware_DoorKnocker Is Nothing) Then
                winProps.Q60_Hardware_DoorKnocker.Answers.SetVisible(False, "Baldwin French - Brass (Lifetime Finish)")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(21394, "Hardware", "Door Knocker", "Baldwin French - Brass (Lifetime Finish)", QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
            If (Not winProps.Q60_Hardware_DoorKnocker Is Nothing) Then
                winProps.Q60_Hardware_DoorKnocker.Answers.SetVisible(False, "Baldwin French - Satin Nickel")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(21395, "Hardware", "Door Knocker", "Baldwin French - Satin Nickel", QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
            If (Not winProps.Q60_Hardware_DoorKnocker Is Nothing) Then
                winProps.Q60_Hardware_DoorKnocker.Answers.SetVisible(False, "None")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(21415, "Hardware", "Door Knocker", "None", QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
            ' The doubled quotes are Visual Basic escapes for inch marks, so the answer text
            ' compared and logged contains literal " characters.
            If (Not winProps.Q61_Hardware_BoreRequirements Is Nothing) Then
                winProps.Q61_Hardware_BoreRequirements.Answers.SetVisible(False, "Dead Bolt - 1 5/8"" - 3 1/4"" CC")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(69174, "Hardware", "Bore Requirements", "Dead Bolt - 1 5/8"" - 3 1/4"" CC", QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' Any product whose base type is not Door, or any door that already has a configuration,
        ' loses the "No" choice on the fire-rated question.
        If ((winProps.iBasePType <> ProductTypes.Door) OrElse (winProps.iPConf <> ProductConfigurations._Unassigned)) Then
            If (Not winProps.Q54_UnitType_FireRatedDoor Is Nothing) Then
                winProps.Q54_UnitType_FireRatedDoor.Answers.SetVisible(False, "No")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(21979, "Unit Type", "Fire Rated Door", "No", QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If
        If (((winProps.iBasePType <> ProductTypes.Door) OrElse (winProps.iPConf <> ProductConfigurations._Unassigned)) OrElse ((((CDbl(winProps.DV62_PanelHeightValue) < 70) OrElse (CDbl(winProps.DV62_PanelHeightValue) > 79)) OrElse (CDbl(winProps.DV63_PanelWidthValue) > 36)) OrElse ((winProps.QV10_UnitType_CommodityDoorAnswer = "Commodity Door") OrElse (winProps.QV10_UnitType_CommodityDoorAnswer = "Promo Plus")))) Then
            If (Not winProps.Q54_UnitType_FireRatedDoor Is Nothing) Then
                winProps.Q54_UnitType_FireRatedDoor.Answers.SetVisible(False, "Yes")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(21980, "Unit Type", "Fire Rated Door", "Yes", QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' The mull post height question is shown and unlocked only for the "Other" sidelite option
        ' on a direct set sidelite. Nothing in this method hides it again when the test fails.
        If ((winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer = "Other") AndAlso (winProps.QV53_UnitType_OperationVentingAnswer = "Direct Set Sidelite")) Then
            If (Not winProps.Q64_UnitType_HeightofMullPostFloortoCenterofMullPost Is Nothing) Then
                winProps.Q64_UnitType_HeightofMullPostFloortoCenterofMullPost.Visible = True
                winProps.Q64_UnitType_HeightofMullPostFloortoCenterofMullPost.Locked = False
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(8474, "Unit Type", "Height of Mull Post (Floor to Center of Mull Post)", "", QAHistoryActions.SetVisible, "", winProps.oWindow)
                End If
            End If
        End If
        If (winProps.QV53_UnitType_OperationVentingAnswer = "Direct Set Sidelite") Then
            If (Not winProps.Q55_SidelitePanel_SideliteGlassFamily Is Nothing) Then
                winProps.Q55_SidelitePanel_SideliteGlassFamily.Answers.SetVisible(False, "Bore No Glass")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(9184, "Sidelite Panel", "Sidelite Glass Family", "Bore No Glass", QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' The whole sidelite option question is hidden unless the product type or configuration is
        ' a sliding door, or the configuration is Panels. Later rules still filter its answer list
        ' (Steel Sidelite, PVC Direct Set, the call-width set) whether or not it was hidden here.
        If ((Not (winProps.iPType = ProductTypes.SlidingDoor)) AndAlso (Not (winProps.iPConf = ProductConfigurations.SlidingDoor))) Then
            If (Not (winProps.iPConf = ProductConfigurations.Panels)) Then
                If (Not winProps.Q34_UnitType_DirectSetSideliteOptions Is Nothing) Then
                    winProps.Q34_UnitType_DirectSetSideliteOptions.Visible = False
                    If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                        AddQAScriptHistory(22007, "Unit Type", "Direct Set Sidelite Options", "", QAHistoryActions.SetInvisible, "", winProps.oWindow)
                    End If
                End If
            End If
        End If
        If (winProps.QV53_UnitType_OperationVentingAnswer = "Direct Set Sidelite") Then
            If (Not winProps.Q55_SidelitePanel_SideliteGlassFamily Is Nothing) Then
                winProps.Q55_SidelitePanel_SideliteGlassFamily.Answers.SetVisible(False, "Cut Out - No Glass, With Glass Moulding")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(9185, "Sidelite Panel", "Sidelite Glass Family", "Cut Out - No Glass, With Glass Moulding", QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
            If (Not winProps.Q33_SidelitePanel_SideliteGlassMoulding Is Nothing) Then
                winProps.Q33_SidelitePanel_SideliteGlassMoulding.Visible = False
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(26253, "Sidelite Panel", "Sidelite Glass Moulding", "", QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' This hide does not depend on the operation answer; only the glass size answer is tested.
        If (winProps.QV65_SidelitePanel_SideliteGlassSizeAnswer = "Full Width Glass") Then
            If (Not winProps.Q33_SidelitePanel_SideliteGlassMoulding Is Nothing) Then
                winProps.Q33_SidelitePanel_SideliteGlassMoulding.Visible = False
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(26554, "Sidelite Panel", "Sidelite Glass Moulding", "", QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If
        If ((winProps.QV53_UnitType_OperationVentingAnswer = "Direct Set Sidelite") AndAlso (winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer <> "Standard Complete Line")) Then
            If (winProps.CFNotSet_IsSideliteIsNonCustomDecorativeGlass) Then
                ' CustomCondition is called by name with a new parameter object wrapping
                ' SourceWindow. The result is stored on winProps instead of being used directly,
                ' so the cache outlives this call.
                winProps.CF_IsSideliteIsNonCustomDecorativeGlass = CustomCondition("IsSideliteIsNonCustomDecorativeGlass", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsSideliteIsNonCustomDecorativeGlass = False
            End If
        End If
        If (((winProps.QV53_UnitType_OperationVentingAnswer = "Direct Set Sidelite") AndAlso (winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer <> "Standard Complete Line") AndAlso (Not winProps.CF_IsSideliteIsNonCustomDecorativeGlass)) OrElse (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer <> "Steel Sidelite")) Then
            If (Not winProps.Q65_SidelitePanel_SideliteGlassSize Is Nothing) Then
                winProps.Q65_SidelitePanel_SideliteGlassSize.Visible = False
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(34935, "Sidelite Panel", "Sidelite Glass Size", "", QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' The cut-out location is hidden for every direct set sidelite, whatever the glass family
        ' and decorative-glass tests above found.
        If (winProps.QV53_UnitType_OperationVentingAnswer = "Direct Set Sidelite") Then
            If (Not winProps.Q67_SidelitePanel_SideliteCustomGlassCutOutLocation Is Nothing) Then
                winProps.Q67_SidelitePanel_SideliteCustomGlassCutOutLocation.Visible = False
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(34936, "Sidelite Panel", "Sidelite Custom Glass Cut-Out Location", "", QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' The nested Ifs act as one AndAlso chain. Outswing is removed for continuous-structural
        ' mulling only when the sidelite option has a value other than Steel Sidelite or PVC
        ' Direct Set; "Unanswered" counts as having no value.
        If (winProps.QV47_UnitType_MullingConstructionMethodAnswer = "Continuous-Structural") Then
            If (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer <> "Steel Sidelite") Then
                If (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer <> "PVC Direct Set") Then
                    If (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer <> "Unanswered") Then
                        If (Not winProps.Q51_UnitType_SwingOrientation Is Nothing) Then
                            winProps.Q51_UnitType_SwingOrientation.Answers.SetVisible(False, "Outswing")
                            If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                                AddQAScriptHistory(55279, "Unit Type", "Swing Orientation", "Outswing", QAHistoryActions.SetInvisible, "", winProps.oWindow)
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ' Uses the same option test as the block above, limited further to products with an
        ' assigned configuration, and removes the "Handicapped" sill instead.
        If ((winProps.iPConf <> ProductConfigurations._Unassigned) AndAlso (winProps.QV47_UnitType_MullingConstructionMethodAnswer = "Continuous-Structural")) Then
            If (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer <> "Steel Sidelite") Then
                If (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer <> "PVC Direct Set") Then
                    If (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer <> "Unanswered") Then
                        If (Not winProps.Q14_Frame_SillType Is Nothing) Then
                            winProps.Q14_Frame_SillType.Answers.SetVisible(False, "Handicapped")
                            If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                                AddQAScriptHistory(55302, "Frame", "Sill Type", "Handicapped", QAHistoryActions.SetInvisible, "", winProps.oWindow)
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ' Either of two triggers hides both hardware questions. The first needs a sidelite option
        ' other than the three excluded values, the internal-only options answer "No", and a wood
        ' exterior frame. The second needs only the QV69 frame answer to equal its literal,
        ' whatever the other answers are.
        If (((winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer <> "PVC Direct Set") AndAlso (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer <> "Unanswered") AndAlso (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer <> "Steel Sidelite") AndAlso (winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No") AndAlso (winProps.QV68_Frame_ExteriorFrameMaterialAnswer = "Wood")) OrElse (winProps.QV69_UnitType_MastergrainFrameAnswer = "Mastergrain Frame")) Then
            If (Not winProps.Q70_Hardware_Level40SecurityPackage Is Nothing) Then
                winProps.Q70_Hardware_Level40SecurityPackage.Visible = False
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(55400, "Hardware", "Level 40 Security Package", "", QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
            If (Not winProps.Q71_Hardware_StrikeOption Is Nothing) Then
                winProps.Q71_Hardware_StrikeOption.Visible = False
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(55411, "Hardware", "Strike Option", "", QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If
        If ((winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer <> "PVC Direct Set") AndAlso (winProps.QV53_UnitType_OperationVentingAnswer = "Direct Set Sidelite")) Then
            If (Not winProps.Q51_UnitType_SwingOrientation Is Nothing) Then
                winProps.Q51_UnitType_SwingOrientation.Answers.SetVisible(False, "Outswing")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(56274, "Unit Type", "Swing Orientation", "Outswing", QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' Panel availability is computed only for steel slabs and, once cached, is not recomputed
        ' anywhere in this method.
        If (winProps.QV22_UnitType_SlabMaterialAnswer = "Steel") Then
            If (winProps.CFNotSet_HasAnySidelitePanelAvailable) Then
                winProps.CF_HasAnySidelitePanelAvailable = CustomCondition("HasAnySidelitePanelAvailable", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_HasAnySidelitePanelAvailable = False
            End If
            ' When the condition reports no sidelite panel, only the "Steel Sidelite" choice is
            ' removed; the question itself keeps its visibility.
            If (Not winProps.CF_HasAnySidelitePanelAvailable) Then
                If (Not winProps.Q34_UnitType_DirectSetSideliteOptions Is Nothing) Then
                    winProps.Q34_UnitType_DirectSetSideliteOptions.Answers.SetVisible(False, "Steel Sidelite")
                    If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                        AddQAScriptHistory(88241, "Unit Type", "Direct Set Sidelite Options", "Steel Sidelite", QAHistoryActions.SetInvisible, "", winProps.oWindow)
                    End If
                End If
            End If
        End If
        ' This applies only when iPType is SlidingDoor, the option has a value other than Steel
        ' Sidelite or PVC Direct Set, and internal-only options are off. In that case "No Glass"
        ' is removed from the sidelite glass family.
        If ((winProps.iPType = ProductTypes.SlidingDoor) AndAlso (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer <> "Steel Sidelite")) Then
            If (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer <> "Unanswered") Then
                If (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer <> "PVC Direct Set") Then
                    If (winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No") Then
                        If (Not winProps.Q55_SidelitePanel_SideliteGlassFamily Is Nothing) Then
                            winProps.Q55_SidelitePanel_SideliteGlassFamily.Answers.SetVisible(False, "No Glass")
                            If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                                AddQAScriptHistory(57810, "Sidelite Panel", "Sidelite Glass Family", "No Glass", QAHistoryActions.SetInvisible, "", winProps.oWindow)
                            End If
                        End If
                    End If
                End If
            End If
        End If
        ' Both bounds are strict. A width of 8.5 hides "PVC Direct Set", while widths of 0 and 9
        ' keep it, so a zero width never triggers this rule.
        If ((CDbl(winProps.DV63_PanelWidthValue) < 9) AndAlso (CDbl(winProps.DV63_PanelWidthValue) > 0)) Then
            If (Not winProps.Q34_UnitType_DirectSetSideliteOptions Is Nothing) Then
                winProps.Q34_UnitType_DirectSetSideliteOptions.Answers.SetVisible(False, "PVC Direct Set")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(59735, "Unit Type", "Direct Set Sidelite Options", "PVC Direct Set", QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' An exact match on this call width literal removes eight choices from the sidelite option
        ' list, "Unanswered" among them. Only choices not named here remain.
        If (winProps.DV44_CallWidthAnswer = "17""16.75") Then
            If (Not winProps.Q34_UnitType_DirectSetSideliteOptions Is Nothing) Then
                winProps.Q34_UnitType_DirectSetSideliteOptions.Answers.SetVisible(False, "1/2 Lite")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(66655, "Unit Type", "Direct Set Sidelite Options", "1/2 Lite", QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
            If (Not winProps.Q34_UnitType_DirectSetSideliteOptions Is Nothing) Then
                winProps.Q34_UnitType_DirectSetSideliteOptions.Answers.SetVisible(False, "3/4 Lite")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(66665, "Unit Type", "Direct Set Sidelite Options", "3/4 Lite", QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
            If (Not winProps.Q34_UnitType_DirectSetSideliteOptions Is Nothing) Then
                winProps.Q34_UnitType_DirectSetSideliteOptions.Answers.SetVisible(False, "53")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(66666, "Unit Type", "Direct Set Sidelite Options", "53", QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
            If (Not winProps.Q34_UnitType_DirectSetSideliteOptions Is Nothing) Then
                winProps.Q34_UnitType_DirectSetSideliteOptions.Answers.SetVisible(False, "64")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(66667, "Unit Type", "Direct Set Sidelite Options", "64", QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
            If (Not winProps.Q34_UnitType_DirectSetSideliteOptions Is Nothing) Then
                winProps.Q34_UnitType_DirectSetSideliteOptions.Answers.SetVisible(False, "Other")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(66668, "Unit Type", "Direct Set Sidelite Options", "Other", QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
            If (Not winProps.Q34_UnitType_DirectSetSideliteOptions Is Nothing) Then
                winProps.Q34_UnitType_DirectSetSideliteOptions.Answers.SetVisible(False, "Steel Sidelite")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(66669, "Unit Type", "Direct Set Sidelite Options", "Steel Sidelite", QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
            If (Not winProps.Q34_UnitType_DirectSetSideliteOptions Is Nothing) Then
                winProps.Q34_UnitType_DirectSetSideliteOptions.Answers.SetVisible(False, "Full Lite")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(66670, "Unit Type", "Direct Set Sidelite Options", "Full Lite", QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
            If (Not winProps.Q34_UnitType_DirectSetSideliteOptions Is Nothing) Then
                winProps.Q34_UnitType_DirectSetSideliteOptions.Answers.SetVisible(False, "Unanswered")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(66671, "Unit Type", "Direct Set Sidelite Options", "Unanswered", QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' Unlike the other cached conditions, this one has no answer test in front of it, so any
        ' run that finds the flag still set computes it.
        If (winProps.CFNotSet_IsBaseProductSlidingDoor) Then
            winProps.CF_IsBaseProductSlidingDoor = CustomCondition("IsBaseProductSlidingDoor", New CustomWindowQuestionFilterConditionParam(SourceWindow))
            winProps.CFNotSet_IsBaseProductSlidingDoor = False
        End If
        ' Any base product the condition does not report as a sliding door has the toplite
        ' installation question hidden.
        If (Not winProps.CF_IsBaseProductSlidingDoor) Then
            If (Not winProps.Q72_UnitType_TopliteInstallation Is Nothing) Then
                winProps.Q72_UnitType_TopliteInstallation.Visible = False
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(74271, "Unit Type", "Toplite Installation", "", QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If
        If ((wrapProps.fWrapWidth > 108) AndAlso (wrapProps.fWrapHeight > 108)) Then
            If (Not winProps.Q72_UnitType_TopliteInstallation Is Nothing) Then
                winProps.Q72_UnitType_TopliteInstallation.Answers.SetVisible(False, "Installed")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(74272, "Unit Type", "Toplite Installation", "Installed", QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If
        If (winProps.QV51_UnitType_SwingOrientationAnswer = "Outswing") Then
            If (Not winProps.Q73_Frame_Weatherstrip Is Nothing) Then
                winProps.Q73_Frame_Weatherstrip.Answers.SetVisible(False, "Magnetic Weatherstrip")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(60363, "Frame", "Weatherstrip", "Magnetic Weatherstrip", QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
            If (Not winProps.Q74_Frame_CustomExteriorJambExtensionWidth Is Nothing) Then
                winProps.Q74_Frame_CustomExteriorJambExtensionWidth.Answers.SetVisible(False, "Custom")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(34360, "Frame", "Custom Exterior Jamb Extension Width", "Custom", QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
            If (Not winProps.Q74_Frame_CustomExteriorJambExtensionWidth Is Nothing) Then
                winProps.Q74_Frame_CustomExteriorJambExtensionWidth.Answers.SetVisible(False, "None")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(34361, "Frame", "Custom Exterior Jamb Extension Width", "None", QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If
        If ((String.IsNullOrEmpty(winProps.sSeries) OrElse (winProps.sSeries.IndexOf("Entranceways", StringComparison.InvariantCultureIgnoreCase) < 0)) AndAlso (winProps.QV75_Frame_OtherJambExtensionWidthAnswer = "Custom")) Then
            GoTo Post_IfElse_2461
        End If
        ' This is reached only when the first case failed. A series without "Entranceways" can no
        ' longer qualify, so control jumps past the show block.
        If (String.IsNullOrEmpty(winProps.sSeries) OrElse (winProps.sSeries.IndexOf("Entranceways", StringComparison.InvariantCultureIgnoreCase) < 0)) Then
            GoTo Post_If_2462
        End If
        If (winProps.QV76_Frame_JambWidthAnswer <> "Other (Jamb Extension Included)") Then
            GoTo Post_If_2462
        End If
        GoTo Post_IfElse_2461
' This label only forwards to Post_If_2459, so every failing path lands after the show block.
Post_If_2462:
        GoTo Post_If_2459
Post_IfElse_2461:
        If (Not winProps.Q74_Frame_CustomExteriorJambExtensionWidth Is Nothing) Then
            winProps.Q74_Frame_CustomExteriorJambExtensionWidth.Visible = True
            If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                AddQAScriptHistory(34276, "Frame", "Custom Exterior Jamb Extension Width", "", QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If
        End If
Post_If_2459:
        If (winProps.QV27_Frame_TransomFrameMaterialAnswer = "Welded PVC") Then
            If (Not winProps.Q74_Frame_CustomExteriorJambExtensionWidth Is Nothing) Then
                winProps.Q74_Frame_CustomExteriorJambExtensionWidth.Answers.SetVisible(False, "Extend all to the exterior")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(34272, "Frame", "Custom Exterior Jamb Extension Width", "Extend all to the exterior", QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
            If (Not winProps.Q74_Frame_CustomExteriorJambExtensionWidth Is Nothing) Then
                winProps.Q74_Frame_CustomExteriorJambExtensionWidth.Answers.SetVisible(False, "Custom")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(11351, "Frame", "Custom Exterior Jamb Extension Width", "Custom", QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' The custom overall width question is shown only for this pair of answers, and no block
        ' in this method hides it.
        If (winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") Then
            If (winProps.QV75_Frame_OtherJambExtensionWidthAnswer = "Custom") Then
                If (Not winProps.Q77_Frame_CustomJambOverallWidth Is Nothing) Then
                    winProps.Q77_Frame_CustomJambOverallWidth.Visible = True
                    If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                        AddQAScriptHistory(6206, "Frame", "Custom Jamb Overall Width", "", QAHistoryActions.SetVisible, "", winProps.oWindow)
                    End If
                End If
            End If
        End If
        ' An other-extension width that is neither "Custom" nor "Unanswered" removes both "Custom"
        ' and "None" from the exterior extension choices.
        If (winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") Then
            If (winProps.QV75_Frame_OtherJambExtensionWidthAnswer <> "Custom") Then
                If (winProps.QV75_Frame_OtherJambExtensionWidthAnswer <> "Unanswered") Then
                    If (Not winProps.Q74_Frame_CustomExteriorJambExtensionWidth Is Nothing) Then
                        winProps.Q74_Frame_CustomExteriorJambExtensionWidth.Answers.SetVisible(False, "Custom")
                        If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                            AddQAScriptHistory(79624, "Frame", "Custom Exterior Jamb Extension Width", "Custom", QAHistoryActions.SetInvisible, "", winProps.oWindow)
                        End If
                    End If
                    If (Not winProps.Q74_Frame_CustomExteriorJambExtensionWidth Is Nothing) Then
                        winProps.Q74_Frame_CustomExteriorJambExtensionWidth.Answers.SetVisible(False, "None")
                        If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                            AddQAScriptHistory(79625, "Frame", "Custom Exterior Jamb Extension Width", "None", QAHistoryActions.SetInvisible, "", winProps.oWindow)
                        End If
                    End If
                End If
            End If
        End If
        If ((String.IsNullOrEmpty(winProps.sSeries) OrElse (winProps.sSeries.IndexOf("Entranceways", StringComparison.InvariantCultureIgnoreCase) < 0)) AndAlso (winProps.QV75_Frame_OtherJambExtensionWidthAnswer = "Custom")) Then
            GoTo Post_IfElse_2464
        End If
        If (String.IsNullOrEmpty(winProps.sSeries) OrElse (winProps.sSeries.IndexOf("Entranceways", StringComparison.InvariantCultureIgnoreCase) < 0)) Then
            GoTo Post_If_2465
        End If
        If (winProps.QV76_Frame_JambWidthAnswer <> "Other (Jamb Extension Included)") Then
            GoTo Post_If_2465
        End If
        GoTo Post_IfElse_2464
Post_If_2465:
        GoTo Post_If_2463
Post_IfElse_2464:
        ' The interior extension question is shown but locked, while the base jamb depth below is
        ' shown and unlocked. Of the two, only the depth is left editable by this rule.
        If (Not winProps.Q78_Frame_CustomInteriorJambExtensionWidth Is Nothing) Then
            winProps.Q78_Frame_CustomInteriorJambExtensionWidth.Visible = True
            winProps.Q78_Frame_CustomInteriorJambExtensionWidth.Locked = True
            If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                AddQAScriptHistory(34280, "Frame", "Custom Interior Jamb Extension Width", "", QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If
        End If
        If (Not winProps.Q79_Frame_BaseJambDepth Is Nothing) Then
            winProps.Q79_Frame_BaseJambDepth.Visible = True
            winProps.Q79_Frame_BaseJambDepth.Locked = False
            If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                AddQAScriptHistory(34291, "Frame", "Base Jamb Depth", "", QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If
        End If
Post_If_2463:
        ' A matching jamb width also runs WindowQuestionFiltering_R73552 with all four arguments.
        ' It runs after every change above and before the frame-thickness rules below.
        If (winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") Then
            WindowQuestionFiltering_R73552(SourceWindow, wrapProps, winProps, wsProps)
        End If
        ' sPType is checked for "Sliding" anywhere in the text, case-insensitively and with a null
        ' guard. The jump skips the hide, so "Applied 3 Sides" is removed here only for
        ' non-sliding types with a 1 1/4 inch frame. A type containing "sliding", or any other
        ' thickness, keeps it at this point.
        If ((Not String.IsNullOrEmpty(winProps.sPType) AndAlso (winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)) OrElse (winProps.QV82_Frame_FrameThicknessAnswer <> "1 1/4""")) Then
            GoTo Post_If_2466
        End If
        If (Not winProps.Q80_Frame_InteriorJambExtensionApplicationMethod Is Nothing) Then
            winProps.Q80_Frame_InteriorJambExtensionApplicationMethod.Answers.SetVisible(False, "Applied 3 Sides")
            If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                AddQAScriptHistory(15354, "Frame", "Interior Jamb Extension Application Method", "Applied 3 Sides", QAHistoryActions.SetInvisible, "", winProps.oWindow)
            End If
        End If
Post_If_2466:
        ' This test uses the iPType enum, not the sPType text. Windows with any thickness other
        ' than 1 1/4 inch have "Applied 4 Sides" made visible; non-windows and 1 1/4 inch windows
        ' skip the block.
        If ((winProps.iPType <> ProductTypes.Window) OrElse (winProps.QV82_Frame_FrameThicknessAnswer = "1 1/4""")) Then
            GoTo Post_If_2467
        End If
        If (Not winProps.Q80_Frame_InteriorJambExtensionApplicationMethod Is Nothing) Then
            winProps.Q80_Frame_InteriorJambExtensionApplicationMethod.Answers.SetVisible(True, "Applied 4 Sides")
            If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                AddQAScriptHistory(53863, "Frame", "Interior Jamb Extension Application Method", "Applied 4 Sides", QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If
        End If
Post_If_2467:
        ' This block runs last for every window, so it sets the final state of both choices:
        ' "Loose 4 Sides" shown and "Applied 3 Sides" hidden, whatever the thickness. A window
        ' that also passed the line-410 test has "Applied 3 Sides" hidden twice, with two history
        ' entries.
        If (winProps.iPType = ProductTypes.Window) Then
            If (Not winProps.Q80_Frame_InteriorJambExtensionApplicationMethod Is Nothing) Then
                winProps.Q80_Frame_InteriorJambExtensionApplicationMethod.Answers.SetVisible(True, "Loose 4 Sides")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(53864, "Frame", "Interior Jamb Extension Application Method", "Loose 4 Sides", QAHistoryActions.SetVisible, "", winProps.oWindow)
                End If
            End If
            If (Not winProps.Q80_Frame_InteriorJambExtensionApplicationMethod Is Nothing) Then
                winProps.Q80_Frame_InteriorJambExtensionApplicationMethod.Answers.SetVisible(False, "Applied 3 Sides")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(53865, "Frame", "Interior Jamb Extension Application Method", "Applied 3 Sides", QAHistoryActions.SetInvisible, "", winProps.oWindow)
                End If
            End If
        End If
    End Sub
End Class
