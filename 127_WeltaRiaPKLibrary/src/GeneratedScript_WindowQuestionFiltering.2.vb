' Applies question-filtering rules to one window after the base class's own filtering. For a
' non-null window it wraps the window, its parent wrapping and its parent windowset in three info
' objects. It passes these through the section methods S4 to S34 in a fixed order, then applies
' inline rules that hide, show, lock or unlock questions and single answers. Every rule checks its
' question for Nothing before touching it, and logs a numbered history entry when QA script
' history viewing is on. Custom conditions are cached on WindowInfo through CF/CFNotSet field
' pairs, so a condition that is already set is reused instead of being passed to CustomCondition
' again.
Imports WeltaRia

Partial Public Class GeneratedScript_WindowQuestionFiltering
	Inherits WeltaRia.PKLibrary.NonCS_WindowQuestionFiltering

	''' <summary>
	''' Builds the per-call info objects, runs the section methods, then applies the inline rules.
	''' Where two rules touch the same question, the later assignment wins.
	''' </summary>
	<JitInPKCaching()>
	Public Overrides Sub WindowQuestionFiltering(ByVal SourceWindow As WeltaRia.AWindow)

		' The base filtering runs before the Nothing check, so it also receives a Nothing window.
		' Every rule below runs after it and can change what it set.
		MyBase.WindowQuestionFiltering(SourceWindow)

		' Everything below dereferences WindowChain, so a Nothing window stops here once the base
		' class has run.
		If (SourceWindow Is Nothing) Then
			Exit Sub
		End If

		Dim WindowChain As WeltaRia.AWindow = SourceWindow

		'Chain access to element and set locals. For conditions
		Dim ParentWrapping As WeltaRia.MIREVELWrapping = Nothing
		Dim ParentWindowset As WeltaRia.AWindowset = Nothing
		ParentWrapping = WindowChain.ParentWrapping
		ParentWindowset = WindowChain.ParentWindowset

		' These three objects are built once per call and shared by every section method and rule.
		' Cached values such as the CF fields therefore carry from one step to the next within the
		' call.
		Dim WrapInfo As WrapInfo_WNF = New WrapInfo_WNF(ParentWrapping)
		Dim WindowInfo As WindowInfo_WNF = New WindowInfo_WNF(WindowChain)
		Dim WindowSetInfo As WindowSetInfo_WNF = New WindowSetInfo_WNF(ParentWindowset)


		' The flag is fixed at True, so the section methods always run.
		Dim bProcessQuestions As Boolean = True


		' The sections run in order S4 through S34, all before the inline rules below. A
		' visibility change made here can be overridden by a later rule.
		If bProcessQuestions Then
			WindowQuestionFiltering_S4(SourceWindow, WrapInfo, WindowInfo, WindowSetInfo)
			WindowQuestionFiltering_S5(SourceWindow, WrapInfo, WindowInfo, WindowSetInfo)
			WindowQuestionFiltering_S6(SourceWindow, WrapInfo, WindowInfo, WindowSetInfo)
			WindowQuestionFiltering_S7(SourceWindow, WrapInfo, WindowInfo, WindowSetInfo)
			WindowQuestionFiltering_S8(SourceWindow, WrapInfo, WindowInfo, WindowSetInfo)
			WindowQuestionFiltering_S9(SourceWindow, WrapInfo, WindowInfo, WindowSetInfo)
			WindowQuestionFiltering_S10(SourceWindow, WrapInfo, WindowInfo, WindowSetInfo)
			WindowQuestionFiltering_S11(SourceWindow, WrapInfo, WindowInfo, WindowSetInfo)
			WindowQuestionFiltering_S12(SourceWindow, WrapInfo, WindowInfo, WindowSetInfo)
			WindowQuestionFiltering_S13(SourceWindow, WrapInfo, WindowInfo, WindowSetInfo)
			WindowQuestionFiltering_S14(SourceWindow, WrapInfo, WindowInfo, WindowSetInfo)
			WindowQuestionFiltering_S15(SourceWindow, WrapInfo, WindowInfo, WindowSetInfo)
			WindowQuestionFiltering_S16(SourceWindow, WrapInfo, WindowInfo, WindowSetInfo)
			WindowQuestionFiltering_S17(SourceWindow, WrapInfo, WindowInfo, WindowSetInfo)
			WindowQuestionFiltering_S18(SourceWindow, WrapInfo, WindowInfo, WindowSetInfo)
			WindowQuestionFiltering_S19(SourceWindow, WrapInfo, WindowInfo, WindowSetInfo)
			WindowQuestionFiltering_S20(SourceWindow, WrapInfo, WindowInfo, WindowSetInfo)
			WindowQuestionFiltering_S21(SourceWindow, WrapInfo, WindowInfo, WindowSetInfo)
			WindowQuestionFiltering_S22(SourceWindow, WrapInfo, WindowInfo, WindowSetInfo)
			WindowQuestionFiltering_S23(SourceWindow, WrapInfo, WindowInfo, WindowSetInfo)
			WindowQuestionFiltering_S24(SourceWindow, WrapInfo, WindowInfo, WindowSetInfo)
			WindowQuestionFiltering_S25(SourceWindow, WrapInfo, WindowInfo, WindowSetInfo)
			WindowQuestionFiltering_S26(SourceWindow, WrapInfo, WindowInfo, WindowSetInfo)
			WindowQuestionFiltering_S27(SourceWindow, WrapInfo, WindowInfo, WindowSetInfo)
			WindowQuestionFiltering_S28(SourceWindow, WrapInfo, WindowInfo, WindowSetInfo)
			WindowQuestionFiltering_S29(SourceWindow, WrapInfo, WindowInfo, WindowSetInfo)
			WindowQuestionFiltering_S30(SourceWindow, WrapInfo, WindowInfo, WindowSetInfo)
			WindowQuestionFiltering_S31(SourceWindow, WrapInfo, WindowInfo, WindowSetInfo)
			WindowQuestionFiltering_S32(SourceWindow, WrapInfo, WindowInfo, WindowSetInfo)
			WindowQuestionFiltering_S33(SourceWindow, WrapInfo, WindowInfo, WindowSetInfo)
			WindowQuestionFiltering_S34(SourceWindow, WrapInfo, WindowInfo, WindowSetInfo)
		End If

		' Compares with >= on the windowset width but with > on the brickmould width. For example,
		' an overall frame width of exactly 40.0 hides Chep Pallet, while a brickmould width of
		' exactly 40.0 does not. The parentheses make the Nothing check apply to both width tests.
		If ((WindowSetInfo.DV89_OverallFrameWidthValue >= 40.0) OrElse (WindowInfo.QV431_Frame_BrickmouldWidthtiptotipFloatValue > 40.0)) AndAlso WindowInfo.Q254_UnitType_ShippingMethod IsNot Nothing Then
			WindowInfo.Q254_UnitType_ShippingMethod.Answers.SetVisible(False, "Chep Pallet")
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(59304,"Unit Type", "Shipping Method", "Chep Pallet", SharedLibrary.QAHistoryActions.Hide, "", WindowInfo.oWindow)
		End If

		' bCondition is an OR built step by step: each later case is tested only while every
		' earlier case is False. Every case requires the internal-only additional-options answer
		' to be "No". Series 4, 2, 19, 23, 24 and 22 need nothing more. Series 5 and 21 also need
		' either a frame height above their threshold or membership in one of the client groups.
		Dim bCondition As Boolean
		bCondition = (WindowInfo.iSeriesID = 4) AndAlso (WindowInfo.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No")
		If Not bCondition Then
			bCondition = (WindowInfo.iSeriesID = 2) AndAlso (WindowInfo.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No")
		End If
		If Not bCondition Then
			bCondition = (WindowInfo.iSeriesID = 19) AndAlso (WindowInfo.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No")
		End If
		If Not bCondition Then
			' Series 5 matches on height alone above 81.1875. For example, a height of 81.25 sets
			' bCondition without any CustomCondition call. A height of 81.0 falls through to the
			' client-group checks.
			bCondition = (WindowInfo.iSeriesID = 5) AndAlso (WindowInfo.DV16_FrameHeightValue > 81.1875) AndAlso (WindowInfo.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No")
		End If
		If Not bCondition Then
			bCondition = (WindowInfo.iSeriesID = 5) AndAlso (WindowInfo.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No")
			If bCondition Then
				' The CFNotSet flag means the condition has not been computed yet. The first
				' branch that needs it calls CustomCondition and clears the flag. Any later
				' branch, here or in a section method sharing this WindowInfo, then reads the
				' cached CF value.
				If WindowInfo.CFNotSet_IsClientGroupHOME Then
					WindowInfo.CF_IsClientGroupHOME = CustomCondition("IsClientGroupHOME", New CustomWindowQuestionFilterConditionParam(SourceWindow))
					WindowInfo.CFNotSet_IsClientGroupHOME = False
				End If
				bCondition = WindowInfo.CF_IsClientGroupHOME
			End If
		End If
		If Not bCondition Then
			bCondition = (WindowInfo.iSeriesID = 5) AndAlso (WindowInfo.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No")
			If bCondition Then
				If WindowInfo.CFNotSet_IsClientGroupCASTLE Then
					WindowInfo.CF_IsClientGroupCASTLE = CustomCondition("IsClientGroupCASTLE", New CustomWindowQuestionFilterConditionParam(SourceWindow))
					WindowInfo.CFNotSet_IsClientGroupCASTLE = False
				End If
				bCondition = WindowInfo.CF_IsClientGroupCASTLE
			End If
		End If
		If Not bCondition Then
			bCondition = (WindowInfo.iSeriesID = 5) AndAlso (WindowInfo.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No")
			If bCondition Then
				If WindowInfo.CFNotSet_IsClientGroupTIMBR Then
					WindowInfo.CF_IsClientGroupTIMBR = CustomCondition("IsClientGroupTIMBR", New CustomWindowQuestionFilterConditionParam(SourceWindow))
					WindowInfo.CFNotSet_IsClientGroupTIMBR = False
				End If
				bCondition = WindowInfo.CF_IsClientGroupTIMBR
			End If
		End If
		If Not bCondition Then
			bCondition = (WindowInfo.iSeriesID = 5) AndAlso (WindowInfo.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No")
			If bCondition Then
				If WindowInfo.CFNotSet_IsClientGroupILDCO Then
					' The key passed to CustomCondition is the hyphenated string, while the cache
					' fields use the name without a hyphen.
					WindowInfo.CF_IsClientGroupILDCO = CustomCondition("IsClientGroupILDC-O", New CustomWindowQuestionFilterConditionParam(SourceWindow))
					WindowInfo.CFNotSet_IsClientGroupILDCO = False
				End If
				bCondition = WindowInfo.CF_IsClientGroupILDCO
			End If
		End If
		If Not bCondition Then
			bCondition = (WindowInfo.iSeriesID = 5) AndAlso (WindowInfo.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No")
			If bCondition Then
				If WindowInfo.CFNotSet_IsClientGroupBMR Then
					WindowInfo.CF_IsClientGroupBMR = CustomCondition("IsClientGroupBMR", New CustomWindowQuestionFilterConditionParam(SourceWindow))
					WindowInfo.CFNotSet_IsClientGroupBMR = False
				End If
				bCondition = WindowInfo.CF_IsClientGroupBMR
			End If
		End If
		If Not bCondition Then
			' Series 21 uses a different height threshold from series 5: 81.5 instead of 81.1875.
			' A height of 81.25 matches series 5 by height but not series 21.
			bCondition = (WindowInfo.iSeriesID = 21) AndAlso (WindowInfo.DV16_FrameHeightValue > 81.5) AndAlso (WindowInfo.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No")
		End If
		If Not bCondition Then
			bCondition = (WindowInfo.iSeriesID = 21) AndAlso (WindowInfo.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No")
			If bCondition Then
				' These are the same cache fields as the series 5 branch. A value computed earlier
				' for this WindowInfo is reused rather than evaluated again.
				If WindowInfo.CFNotSet_IsClientGroupHOME Then
					WindowInfo.CF_IsClientGroupHOME = CustomCondition("IsClientGroupHOME", New CustomWindowQuestionFilterConditionParam(SourceWindow))
					WindowInfo.CFNotSet_IsClientGroupHOME = False
				End If
				bCondition = WindowInfo.CF_IsClientGroupHOME
			End If
		End If
		If Not bCondition Then
			bCondition = (WindowInfo.iSeriesID = 21) AndAlso (WindowInfo.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No")
			If bCondition Then
				If WindowInfo.CFNotSet_IsClientGroupCASTLE Then
					WindowInfo.CF_IsClientGroupCASTLE = CustomCondition("IsClientGroupCASTLE", New CustomWindowQuestionFilterConditionParam(SourceWindow))
					WindowInfo.CFNotSet_IsClientGroupCASTLE = False
				End If
				bCondition = WindowInfo.CF_IsClientGroupCASTLE
			End If
		End If
		If Not bCondition Then
			bCondition = (WindowInfo.iSeriesID = 21) AndAlso (WindowInfo.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No")
			If bCondition Then
				If WindowInfo.CFNotSet_IsClientGroupTIMBR Then
					WindowInfo.CF_IsClientGroupTIMBR = CustomCondition("IsClientGroupTIMBR", New CustomWindowQuestionFilterConditionParam(SourceWindow))
					WindowInfo.CFNotSet_IsClientGroupTIMBR = False
				End If
				bCondition = WindowInfo.CF_IsClientGroupTIMBR
			End If
		End If
		If Not bCondition Then
			bCondition = (WindowInfo.iSeriesID = 21) AndAlso (WindowInfo.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No")
			If bCondition Then
				If WindowInfo.CFNotSet_IsClientGroupBMR Then
					WindowInfo.CF_IsClientGroupBMR = CustomCondition("IsClientGroupBMR", New CustomWindowQuestionFilterConditionParam(SourceWindow))
					WindowInfo.CFNotSet_IsClientGroupBMR = False
				End If
				bCondition = WindowInfo.CF_IsClientGroupBMR
			End If
		End If
		' Series 21 checks BMR before ILDC-O, the reverse of series 5. Because the results are
		' OR-ed, the order changes only which conditions get evaluated, not the outcome.
		If Not bCondition Then
			bCondition = (WindowInfo.iSeriesID = 21) AndAlso (WindowInfo.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No")
			If bCondition Then
				If WindowInfo.CFNotSet_IsClientGroupILDCO Then
					WindowInfo.CF_IsClientGroupILDCO = CustomCondition("IsClientGroupILDC-O", New CustomWindowQuestionFilterConditionParam(SourceWindow))
					WindowInfo.CFNotSet_IsClientGroupILDCO = False
				End If
				bCondition = WindowInfo.CF_IsClientGroupILDCO
			End If
		End If
		If Not bCondition Then
			bCondition = (WindowInfo.iSeriesID = 23) AndAlso (WindowInfo.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No")
		End If
		If Not bCondition Then
			bCondition = (WindowInfo.iSeriesID = 24) AndAlso (WindowInfo.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No")
		End If
		If Not bCondition Then
			bCondition = (WindowInfo.iSeriesID = 22) AndAlso (WindowInfo.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No")
		End If
		' Any matching case hides only the "Clear" answer of Glass Type; the question itself stays
		' visible.
		If bCondition AndAlso WindowInfo.Q18_Glass_GlassType IsNot Nothing Then
			WindowInfo.Q18_Glass_GlassType.Answers.SetVisible(False, "Clear")
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(60585,"Glass", "Glass Type", "Clear", SharedLibrary.QAHistoryActions.Hide, "", WindowInfo.oWindow)
		End If

		' AndAlso binds tighter than OrElse, so this reads as (series 5 and Nuance and not "Yes")
		' or (series 21 and Nuance and not "Yes"). Using <> "Yes" here, unlike = "No" above, lets
		' an empty or other answer pass. For example, an empty answer reaches R85655 but does not
		' hide Clear glass.
		If (WindowInfo.iSeriesID = 5) AndAlso (WindowInfo.QV104_UnitType_ProductBrandingAnswer = "Nuance") AndAlso (WindowInfo.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes") OrElse (WindowInfo.iSeriesID = 21) AndAlso (WindowInfo.QV104_UnitType_ProductBrandingAnswer = "Nuance") AndAlso (WindowInfo.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes") Then
			WindowQuestionFiltering_R85655(SourceWindow, WrapInfo, WindowInfo, WindowSetInfo)
		End If

		' The UserObject Nothing check comes first so that Manufacturer is read only on an
		' existing user. The question is both shown and unlocked for manufacturers.
		If (UserObject IsNot Nothing) AndAlso (UserObject.Manufacturer) AndAlso WindowInfo.Q339_UnitType_PriceListOverride IsNot Nothing Then
			WindowInfo.Q339_UnitType_PriceListOverride.Visible = True
			WindowInfo.Q339_UnitType_PriceListOverride.Locked = False
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71815,"Unit Type", "Price List Override", "", SharedLibrary.QAHistoryActions.Enable, "", WindowInfo.oWindow)
		End If

		' A null or empty base product type counts as not sliding. The test for "Sliding" ignores
		' case, so "sliding door" also counts as sliding and does not get Hinge 2015.
		If (UserObject IsNot Nothing) AndAlso (UserObject.Manufacturer) AndAlso (String.IsNullOrEmpty(WindowInfo.sBasePType) OrElse (WindowInfo.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0)) AndAlso WindowInfo.Q339_UnitType_PriceListOverride IsNot Nothing Then
			WindowInfo.Q339_UnitType_PriceListOverride.Answers.SetVisible(True, "Hinge 2015")
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71816,"Unit Type", "Price List Override", "Hinge 2015", SharedLibrary.QAHistoryActions.Enable, "", WindowInfo.oWindow)
		End If

		' The If() form gives False for a null or empty type, which makes this test the exact
		' complement of the one above. For a manufacturer, exactly one of Hinge 2015 and Slider
		' USD 2016 is made visible.
		If (UserObject IsNot Nothing) AndAlso (UserObject.Manufacturer) AndAlso (If(String.IsNullOrEmpty(WindowInfo.sBasePType), False, WindowInfo.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)) AndAlso WindowInfo.Q339_UnitType_PriceListOverride IsNot Nothing Then
			WindowInfo.Q339_UnitType_PriceListOverride.Answers.SetVisible(True, "Slider USD 2016")
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(79382,"Unit Type", "Price List Override", "Slider USD 2016", SharedLibrary.QAHistoryActions.Enable, "", WindowInfo.oWindow)
		End If

		' There is no manufacturer check here. Every non-sliding window hides Slider 2013,
		' whatever the user.
		If (If(String.IsNullOrEmpty(WindowInfo.sBasePType), False, WindowInfo.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) = False) AndAlso WindowInfo.Q339_UnitType_PriceListOverride IsNot Nothing Then
			WindowInfo.Q339_UnitType_PriceListOverride.Answers.SetVisible(False, "Slider 2013")
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(71817,"Unit Type", "Price List Override", "Slider 2013", SharedLibrary.QAHistoryActions.Hide, "", WindowInfo.oWindow)
		End If

		' The leading True makes the only real test the Nothing check. Production Lead Time is
		' made visible and locked for every window where the question exists.
		If True AndAlso WindowInfo.Q432_UnitType_ProductionLeadTime IsNot Nothing Then
			WindowInfo.Q432_UnitType_ProductionLeadTime.Visible = True
			WindowInfo.Q432_UnitType_ProductionLeadTime.Locked = True
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(74613,"Unit Type", "Production Lead Time", "", SharedLibrary.QAHistoryActions.Enable, "", WindowInfo.oWindow)
		End If

		If (UserObject IsNot Nothing) AndAlso (UserObject.Manufacturer) AndAlso WindowInfo.Q433_UnitType_LeadTimeCodes IsNot Nothing Then
			WindowInfo.Q433_UnitType_LeadTimeCodes.Visible = True
			WindowInfo.Q433_UnitType_LeadTimeCodes.Locked = True
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(74614,"Unit Type", "Lead Time Codes", "", SharedLibrary.QAHistoryActions.Enable, "", WindowInfo.oWindow)
		End If

		' Each client-data question is checked for Nothing on its own, so a missing question does
		' not stop the others from being shown and unlocked.
		If (UserObject IsNot Nothing) AndAlso (UserObject.Manufacturer) AndAlso (WindowInfo.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") Then
			If WindowInfo.Q434_UnitType_ClientPricebookSetting IsNot Nothing Then
				WindowInfo.Q434_UnitType_ClientPricebookSetting.Visible = True
				WindowInfo.Q434_UnitType_ClientPricebookSetting.Locked = False
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(79383,"Unit Type", "Client Pricebook Setting", "", SharedLibrary.QAHistoryActions.Enable, "", WindowInfo.oWindow)
			End If

			If WindowInfo.Q436_ClientData_ClientGroup IsNot Nothing Then
				WindowInfo.Q436_ClientData_ClientGroup.Visible = True
				WindowInfo.Q436_ClientData_ClientGroup.Locked = False
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(79583,"Client Data", "ClientGroup", "", SharedLibrary.QAHistoryActions.Enable, "", WindowInfo.oWindow)
			End If

			If WindowInfo.Q437_ClientData_ClientID IsNot Nothing Then
				WindowInfo.Q437_ClientData_ClientID.Visible = True
				WindowInfo.Q437_ClientData_ClientID.Locked = False
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(79584,"Client Data", "ClientID", "", SharedLibrary.QAHistoryActions.Enable, "", WindowInfo.oWindow)
			End If

			If WindowInfo.Q438_ClientData_ClientLastUpdate IsNot Nothing Then
				WindowInfo.Q438_ClientData_ClientLastUpdate.Visible = True
				WindowInfo.Q438_ClientData_ClientLastUpdate.Locked = False
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(79585,"Client Data", "ClientLastUpdate", "", SharedLibrary.QAHistoryActions.Enable, "", WindowInfo.oWindow)
			End If
		End If

		' iPType 39 chooses between this rule and the next. A window shows either the locked Door
		' Glass Code or the locked Sidelite Glass Code, never both.
		If (WindowInfo.iPType <> 39) AndAlso (UserObject IsNot Nothing) AndAlso (UserObject.Manufacturer) AndAlso (WindowInfo.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") AndAlso WindowInfo.Q439_DoorPanel_DoorGlassCode IsNot Nothing Then
			WindowInfo.Q439_DoorPanel_DoorGlassCode.Visible = True
			WindowInfo.Q439_DoorPanel_DoorGlassCode.Locked = True
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(80719,"Door Panel", "Door Glass Code", "", SharedLibrary.QAHistoryActions.Enable, "", WindowInfo.oWindow)
		End If

		If (WindowInfo.iPType = 39) AndAlso (UserObject IsNot Nothing) AndAlso (UserObject.Manufacturer) AndAlso (WindowInfo.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") AndAlso WindowInfo.Q440_SidelitePanel_SideliteGlassCode IsNot Nothing Then
			WindowInfo.Q440_SidelitePanel_SideliteGlassCode.Visible = True
			WindowInfo.Q440_SidelitePanel_SideliteGlassCode.Locked = True
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(80720,"Sidelite Panel", "Sidelite Glass Code", "", SharedLibrary.QAHistoryActions.Enable, "", WindowInfo.oWindow)
		End If

		' Same gate as the client-data block above: a manufacturer user with the internal-only
		' answer set to "Yes".
		If (UserObject IsNot Nothing) AndAlso (UserObject.Manufacturer) AndAlso (WindowInfo.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") Then
			If WindowInfo.Q441_ClientData_ClientTransportBucket IsNot Nothing Then
				WindowInfo.Q441_ClientData_ClientTransportBucket.Visible = True
				WindowInfo.Q441_ClientData_ClientTransportBucket.Locked = False
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(79588,"Client Data", "ClientTransportBucket", "", SharedLibrary.QAHistoryActions.Enable, "", WindowInfo.oWindow)
			End If

			If WindowInfo.Q442_ClientData_ClientShipRegion IsNot Nothing Then
				WindowInfo.Q442_ClientData_ClientShipRegion.Visible = True
				WindowInfo.Q442_ClientData_ClientShipRegion.Locked = False
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(79587,"Client Data", "ClientShipRegion", "", SharedLibrary.QAHistoryActions.Enable, "", WindowInfo.oWindow)
			End If
		End If

		' This parses as not "Yes" OrElse (not Complete Unit AndAlso not Slab Only). For example,
		' "Yes" with "Complete Unit" keeps the group, "Yes" with any other unit type hides it, and
		' "No" hides it regardless of unit type.
		If ((WindowInfo.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes") OrElse (WindowInfo.QV5_UnitType_UnitTypeAnswer <> "Complete Unit") AndAlso (WindowInfo.QV5_UnitType_UnitTypeAnswer <> "Slab Only")) AndAlso WindowInfo.Group443_QualityControlOptions IsNot Nothing Then
			WindowInfo.Group443_QualityControlOptions.Questions.HideAllQuestions()
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(80220,"Quality Control Options", "", "", SharedLibrary.QAHistoryActions.Hide, "", WindowInfo.oWindow)
		End If

		' Any answer other than "Yes", including an empty one, hides Demo Door.
		If (WindowInfo.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes") AndAlso WindowInfo.Q444_UnitType_DemoDoor IsNot Nothing Then
			WindowInfo.Q444_UnitType_DemoDoor.Visible = False
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(80228,"Unit Type", "Demo Door", "", SharedLibrary.QAHistoryActions.Hide, "", WindowInfo.oWindow)
		End If

		' Unlike the client-group checks, this condition is evaluated for every window whose cache
		' flag is still set, because no earlier test gates it.
		If WindowInfo.CFNotSet_DoesDoorContainAnyGlassAndMoulding Then
			WindowInfo.CF_DoesDoorContainAnyGlassAndMoulding = CustomCondition("DoesDoorContainAnyGlassAndMoulding", New CustomWindowQuestionFilterConditionParam(SourceWindow))
			WindowInfo.CFNotSet_DoesDoorContainAnyGlassAndMoulding = False
		End If
		' Caulk Mouldings is hidden whenever the cached condition is False. This applies even when
		' the Quality Control Options group above was not hidden.
		If (WindowInfo.CF_DoesDoorContainAnyGlassAndMoulding = False) AndAlso WindowInfo.Q445_QualityControlOptions_CaulkMouldings IsNot Nothing Then
			WindowInfo.Q445_QualityControlOptions_CaulkMouldings.Visible = False
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(80264,"Quality Control Options", "Caulk Mouldings", "", SharedLibrary.QAHistoryActions.Hide, "", WindowInfo.oWindow)
		End If

		' Same test as Demo Door: any answer other than "Yes" hides Door For Project.
		If (WindowInfo.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes") AndAlso WindowInfo.Q446_UnitType_DoorForProject IsNot Nothing Then
			WindowInfo.Q446_UnitType_DoorForProject.Visible = False
			If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(85641,"Unit Type", "Door For Project", "", SharedLibrary.QAHistoryActions.Hide, "", WindowInfo.oWindow)
		End If

		' R84383 runs last and only for manufacturer users, so anything it sets is not overridden
		' by the rules above.
		If (UserObject IsNot Nothing) AndAlso (UserObject.Manufacturer) Then
			WindowQuestionFiltering_R84383(SourceWindow, WrapInfo, WindowInfo, WindowSetInfo)
		End If
	End Sub
End Class
