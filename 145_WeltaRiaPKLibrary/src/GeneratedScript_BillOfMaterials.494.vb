' Builds the bill-of-materials product code for a door or sidelite panel under case 215 by running
' a fixed sequence of rules inside GetWindowPartIDValue_Case215. Before reading configuration
' answers through CSRuleVariableValue, most rules point one shared BOMRule at their rule number
' with SetMainProperties. Every rule that matches writes to the working code and logs a history
' entry under its own number. Rules only overwrite, so the last matching rule wins, except the
' final hinge-door rule, which appends a suffix. Custom condition results are cached on the
' WindowInfo_WNPC215 object through paired CF_ and CFNotSet_ fields, so each is computed at most
' once for that object.
Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

#Region "Custom Functions  - - - - - - - - - - - - - - - - - - -  "

	''Case: 215

	Private Function GetWindowPartIDValue_Case215(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

		Dim w_Grilleapp As WeltaRia.AGrilleApp = Nothing
		Dim GAInfo As GrilleAppInfo_WNPC215 = Nothing
		' sLookupRoutine is built once from the source window and assembly, and is passed to every
		' CustomCondition and CustomBOMValue call below.
		Dim sLookupRoutine As NonCS_BillOfMaterials.BOMLookupRoutineAttributes = Nothing
		' ThisRule is a single object reused by every rule; only its main properties change from
		' rule to rule.
		Dim ThisRule As NonCS_BillOfMaterials.BOMRule = Nothing

		' ProdCode is the running result: each matching rule replaces it, the hinge-door rule
		' appends to it, and it alone is returned.
		Dim ProdCode As String = String.Empty
		Dim w_Panel As AWindow = SourceWindow
		Dim w_Wrapping As MIREVELWrapping = Nothing
		w_Grilleapp = Nothing

		' The panel's parent wrapping and grille app are attached to ThisRule so that rule
		' variable lookups made through it can reach them.
		w_Wrapping = w_Panel.ParentWrapping
		w_Grilleapp = w_Panel.Grilleapp

		ThisRule = New NonCS_BillOfMaterials.BOMRule
		ThisRule.Window = w_Panel
		ThisRule.Wrapping = w_Wrapping
		ThisRule.GrilleApp = w_Grilleapp

		Dim ReturnValue As String = String.Empty
		Dim ConditionsRight As Boolean

		' GAInfo and WindowInfo supply the answer values and flags read by the rules: iGAI and
		' grille color come from the grille app, iPType, iGPI and the panel answers come from the
		' window.
		GAInfo = New GrilleAppInfo_WNPC215(w_Grilleapp)
		Dim WindowInfo As WindowInfo_WNPC215 = New WindowInfo_WNPC215(w_Panel)
		sLookupRoutine = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


		' The first rule has no conditions, so it always gives the fallback code Thermo_PTO. It
		' reads no rule variables, so no SetMainProperties call comes before it.
		ConditionsRight = True '''This doesn't involve grilleapp

		If ConditionsRight Then
			ReturnValue = "Thermo_PTO"
			ProdCode = ReturnValue
			' The history entry records the rule number, the code now held, the assembly and part,
			' the action and the literal value assigned.
			Me.AddHistoryLogEntryStandardValueRule(60321, ProdCode, AssemblyID, -1, PartID, -1, BomHistoryActions.Assign, BomHistoryTargets.Code, "Thermo_PTO")
		End If

		' Tags ThisRule with rule 47703 and case 215 before its CSRuleVariableValue calls. Each
		' later rule repeats this with its own number, so the lookups below are evaluated against
		' the rule currently being tested.
		ThisRule.SetMainProperties(47703, 0, 0, 215, 0, 0)
		' Two alternatives: a non-sidelite panel whose glazing method is not Triple Sealed Unit
		' and whose strength is Annealed, or, only if that fails, a sidelite with the matching
		' sidelite answers. For example, a door with Double Sealed Unit and Annealed gives
		' Non_Tempered_Thermo_PTO.
		ConditionsRight = ((WindowInfo.iPType <> ProductTypes.Sidelite) AndAlso (CSRuleVariableValue(ThisRule, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_DoorPanel_StandardGlazingMethodAnswer, RuleSections.None, "Door Panel", "Standard Glazing Method")) <> "Triple Sealed Unit"))
		ConditionsRight = ConditionsRight AndAlso (CSRuleVariableValue(ThisRule, New RuleVariable("QV3_DoorPanel_StandardGlassStrengthAnswer", RuleVariableTypes.Answer, WindowInfo.QV3_DoorPanel_StandardGlassStrengthAnswer, RuleSections.None, "Door Panel", "Standard Glass Strength")) = "Annealed")
		If Not ConditionsRight Then
			' The sidelite branch requires iPType to be Sidelite, which the door branch excludes,
			' so at most one branch can hold. Note the sidelite strength answer is compared to
			' Non-Tempered, not Annealed.
			ConditionsRight = (WindowInfo.iPType = ProductTypes.Sidelite) AndAlso (CSRuleVariableValue(ThisRule, New RuleVariable("QV5_SidelitePanel_SideliteStandardGlazingMethodAnswer", RuleVariableTypes.Answer, WindowInfo.QV5_SidelitePanel_SideliteStandardGlazingMethodAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Standard Glazing Method")) <> "Triple Sealed Unit")
			ConditionsRight = ConditionsRight AndAlso (CSRuleVariableValue(ThisRule, New RuleVariable("QV6_SidelitePanel_SideliteStandardGlassStrengthAnswer", RuleVariableTypes.Answer, WindowInfo.QV6_SidelitePanel_SideliteStandardGlassStrengthAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Standard Glass Strength")) = "Non-Tempered")
		End If
		' A match here replaces the Thermo_PTO fallback.
		If ConditionsRight Then
			ReturnValue = "Non_Tempered_Thermo_PTO"
			ProdCode = ReturnValue
			Me.AddHistoryLogEntryStandardValueRule(47703, ProdCode, AssemblyID, -1, PartID, -1, BomHistoryActions.Assign, BomHistoryTargets.Code, "Non_Tempered_Thermo_PTO")
		End If

		' This rule mirrors rule 47703 but requires Triple Sealed Unit. Given the same answers,
		' the two cannot both match, since one needs the glazing method equal and the other needs
		' it different.
		ThisRule.SetMainProperties(67534, 0, 0, 215, 0, 0)
		ConditionsRight = ((WindowInfo.iPType <> ProductTypes.Sidelite) AndAlso (CSRuleVariableValue(ThisRule, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_DoorPanel_StandardGlazingMethodAnswer, RuleSections.None, "Door Panel", "Standard Glazing Method")) = "Triple Sealed Unit"))
		ConditionsRight = ConditionsRight AndAlso (CSRuleVariableValue(ThisRule, New RuleVariable("QV3_DoorPanel_StandardGlassStrengthAnswer", RuleVariableTypes.Answer, WindowInfo.QV3_DoorPanel_StandardGlassStrengthAnswer, RuleSections.None, "Door Panel", "Standard Glass Strength")) = "Annealed")
		If Not ConditionsRight Then
			ConditionsRight = (WindowInfo.iPType = ProductTypes.Sidelite) AndAlso (CSRuleVariableValue(ThisRule, New RuleVariable("QV5_SidelitePanel_SideliteStandardGlazingMethodAnswer", RuleVariableTypes.Answer, WindowInfo.QV5_SidelitePanel_SideliteStandardGlazingMethodAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Standard Glazing Method")) = "Triple Sealed Unit")
			ConditionsRight = ConditionsRight AndAlso (CSRuleVariableValue(ThisRule, New RuleVariable("QV6_SidelitePanel_SideliteStandardGlassStrengthAnswer", RuleVariableTypes.Answer, WindowInfo.QV6_SidelitePanel_SideliteStandardGlassStrengthAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Standard Glass Strength")) = "Non-Tempered")
		End If
		If ConditionsRight Then
			ReturnValue = "Non_Tempered_Thermo_Triple_PTO"
			ProdCode = ReturnValue
			Me.AddHistoryLogEntryStandardValueRule(67534, ProdCode, AssemblyID, -1, PartID, -1, BomHistoryActions.Assign, BomHistoryTargets.Code, "Non_Tempered_Thermo_Triple_PTO")
		End If

		' The tempered counterpart of rule 47703. Together with 47703, 67534 and 67536, it splits
		' panels by triple-sealed versus not and by tempered versus annealed or non-tempered, so
		' given the same answers at most one of these four assigns a code.
		ThisRule.SetMainProperties(60322, 0, 0, 215, 0, 0)
		ConditionsRight = ((WindowInfo.iPType <> ProductTypes.Sidelite) AndAlso (CSRuleVariableValue(ThisRule, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_DoorPanel_StandardGlazingMethodAnswer, RuleSections.None, "Door Panel", "Standard Glazing Method")) <> "Triple Sealed Unit"))
		ConditionsRight = ConditionsRight AndAlso (CSRuleVariableValue(ThisRule, New RuleVariable("QV3_DoorPanel_StandardGlassStrengthAnswer", RuleVariableTypes.Answer, WindowInfo.QV3_DoorPanel_StandardGlassStrengthAnswer, RuleSections.None, "Door Panel", "Standard Glass Strength")) = "Tempered")
		If Not ConditionsRight Then
			ConditionsRight = (WindowInfo.iPType = ProductTypes.Sidelite) AndAlso (CSRuleVariableValue(ThisRule, New RuleVariable("QV5_SidelitePanel_SideliteStandardGlazingMethodAnswer", RuleVariableTypes.Answer, WindowInfo.QV5_SidelitePanel_SideliteStandardGlazingMethodAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Standard Glazing Method")) <> "Triple Sealed Unit")
			ConditionsRight = ConditionsRight AndAlso (CSRuleVariableValue(ThisRule, New RuleVariable("QV6_SidelitePanel_SideliteStandardGlassStrengthAnswer", RuleVariableTypes.Answer, WindowInfo.QV6_SidelitePanel_SideliteStandardGlassStrengthAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Standard Glass Strength")) = "Tempered")
		End If
		If ConditionsRight Then
			ReturnValue = "Tempered_Thermo_PTO"
			ProdCode = ReturnValue
			Me.AddHistoryLogEntryStandardValueRule(60322, ProdCode, AssemblyID, -1, PartID, -1, BomHistoryActions.Assign, BomHistoryTargets.Code, "Tempered_Thermo_PTO")
		End If

		' Tempered and Triple Sealed Unit give Tempered_Thermo_Triple_PTO, in either the door
		' branch or the sidelite branch.
		ThisRule.SetMainProperties(67536, 0, 0, 215, 0, 0)
		ConditionsRight = ((WindowInfo.iPType <> ProductTypes.Sidelite) AndAlso (CSRuleVariableValue(ThisRule, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_DoorPanel_StandardGlazingMethodAnswer, RuleSections.None, "Door Panel", "Standard Glazing Method")) = "Triple Sealed Unit"))
		ConditionsRight = ConditionsRight AndAlso (CSRuleVariableValue(ThisRule, New RuleVariable("QV3_DoorPanel_StandardGlassStrengthAnswer", RuleVariableTypes.Answer, WindowInfo.QV3_DoorPanel_StandardGlassStrengthAnswer, RuleSections.None, "Door Panel", "Standard Glass Strength")) = "Tempered")
		If Not ConditionsRight Then
			ConditionsRight = (WindowInfo.iPType = ProductTypes.Sidelite) AndAlso (CSRuleVariableValue(ThisRule, New RuleVariable("QV5_SidelitePanel_SideliteStandardGlazingMethodAnswer", RuleVariableTypes.Answer, WindowInfo.QV5_SidelitePanel_SideliteStandardGlazingMethodAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Standard Glazing Method")) = "Triple Sealed Unit")
			ConditionsRight = ConditionsRight AndAlso (CSRuleVariableValue(ThisRule, New RuleVariable("QV6_SidelitePanel_SideliteStandardGlassStrengthAnswer", RuleVariableTypes.Answer, WindowInfo.QV6_SidelitePanel_SideliteStandardGlassStrengthAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Standard Glass Strength")) = "Tempered")
		End If
		If ConditionsRight Then
			ReturnValue = "Tempered_Thermo_Triple_PTO"
			ProdCode = ReturnValue
			Me.AddHistoryLogEntryStandardValueRule(67536, ProdCode, AssemblyID, -1, PartID, -1, BomHistoryActions.Assign, BomHistoryTargets.Code, "Tempered_Thermo_Triple_PTO")
		End If

		' The custom condition is evaluated only while its CFNotSet_ flag is still set. Clearing
		' the flag afterwards stores the result on WindowInfo for any later use in this call.
		If WindowInfo.CFNotSet_IsThermoInTrackPoint Then
			WindowInfo.CF_IsThermoInTrackPoint = CustomCondition("IsThermoInTrackPoint", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(sLookupRoutine))
			WindowInfo.CFNotSet_IsThermoInTrackPoint = False
		End If
		' This rule has no SetMainProperties call because its test is a custom condition rather
		' than a rule variable.
		ConditionsRight = WindowInfo.CF_IsThermoInTrackPoint
		If ConditionsRight Then
			' When the panel is a thermo in track point, the code comes from the GetThermoCode
			' custom value and replaces whichever glass code was chosen above. The history entry
			' is logged as a custom function rule under 48311.
			ReturnValue = CustomBOMValue("GetThermoCode", New NonCS_BillOfMaterials.CustomBOMValueParam(sLookupRoutine))
			ProdCode = ReturnValue
			Me.AddHistoryLogEntryCustomFunctionRule(48311, ProdCode, AssemblyID, -1, PartID, -1, BomHistoryActions.Assign, BomHistoryTargets.Code, "GetThermoCode")
		End If

		' Clear Vent, glass size 22 x 36 and iGPI 0 are enough on their own. With iGPI 1, the
		' AcI590Ctypical custom condition must also hold. Any other iGPI fails, so for example
		' iGPI 2 with Clear Vent 22 x 36 leaves the earlier code in place.
		ThisRule.SetMainProperties(48343, 0, 0, 215, 0, 0)
		ConditionsRight = (CSRuleVariableValue(ThisRule, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_DoorPanel_StandardGlazingMethodAnswer, RuleSections.None, "Door Panel", "Standard Glazing Method")) = "Clear Vent")
		ConditionsRight = ConditionsRight AndAlso (CSRuleVariableValue(ThisRule, New RuleVariable("QV7_DoorPanel_GlassSizeAnswer", RuleVariableTypes.Answer, WindowInfo.QV7_DoorPanel_GlassSizeAnswer, RuleSections.None, "Door Panel", "Glass Size")) = "22 x 36")
		ConditionsRight = ConditionsRight AndAlso (WindowInfo.iGPI = 0)
		' The alternative re-reads both answers, because ConditionsRight may have gone false on
		' any of the three checks.
		If Not ConditionsRight Then
			ConditionsRight = (CSRuleVariableValue(ThisRule, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_DoorPanel_StandardGlazingMethodAnswer, RuleSections.None, "Door Panel", "Standard Glazing Method")) = "Clear Vent")
			ConditionsRight = ConditionsRight AndAlso (CSRuleVariableValue(ThisRule, New RuleVariable("QV7_DoorPanel_GlassSizeAnswer", RuleVariableTypes.Answer, WindowInfo.QV7_DoorPanel_GlassSizeAnswer, RuleSections.None, "Door Panel", "Glass Size")) = "22 x 36")
			ConditionsRight = ConditionsRight AndAlso (WindowInfo.iGPI = 1)
			If ConditionsRight Then
				' The custom condition is reached only after the other three checks pass. Its
				' cached result is shared with rule 48345 below, so whichever rule gets here first
				' computes it.
				If WindowInfo.CFNotSet_AcI590Ctypical Then
					WindowInfo.CF_AcI590Ctypical = CustomCondition("AcI590Ctypical", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(sLookupRoutine))
					WindowInfo.CFNotSet_AcI590Ctypical = False
				End If
				' Here ConditionsRight takes the custom condition's value, which decides whether
				' the iGPI 1 case matches.
				ConditionsRight = WindowInfo.CF_AcI590Ctypical
			End If
		End If
		If ConditionsRight Then
			ReturnValue = "H2236VENTCL"
			ProdCode = ReturnValue
			Me.AddHistoryLogEntryStandardValueRule(48343, ProdCode, AssemblyID, -1, PartID, -1, BomHistoryActions.Assign, BomHistoryTargets.Code, "H2236VENTCL")
		End If

		' Same shape as rule 48343, but for Low E/Argon Vent, producing H2236VENTLE. The glazing
		' method cannot equal both values, so only one of the two can match.
		ThisRule.SetMainProperties(48345, 0, 0, 215, 0, 0)
		ConditionsRight = (CSRuleVariableValue(ThisRule, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_DoorPanel_StandardGlazingMethodAnswer, RuleSections.None, "Door Panel", "Standard Glazing Method")) = "Low E/Argon Vent")
		ConditionsRight = ConditionsRight AndAlso (CSRuleVariableValue(ThisRule, New RuleVariable("QV7_DoorPanel_GlassSizeAnswer", RuleVariableTypes.Answer, WindowInfo.QV7_DoorPanel_GlassSizeAnswer, RuleSections.None, "Door Panel", "Glass Size")) = "22 x 36")
		ConditionsRight = ConditionsRight AndAlso (WindowInfo.iGPI = 0)
		If Not ConditionsRight Then
			ConditionsRight = (CSRuleVariableValue(ThisRule, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_DoorPanel_StandardGlazingMethodAnswer, RuleSections.None, "Door Panel", "Standard Glazing Method")) = "Low E/Argon Vent")
			ConditionsRight = ConditionsRight AndAlso (CSRuleVariableValue(ThisRule, New RuleVariable("QV7_DoorPanel_GlassSizeAnswer", RuleVariableTypes.Answer, WindowInfo.QV7_DoorPanel_GlassSizeAnswer, RuleSections.None, "Door Panel", "Glass Size")) = "22 x 36")
			ConditionsRight = ConditionsRight AndAlso (WindowInfo.iGPI = 1)
			If ConditionsRight Then
				If WindowInfo.CFNotSet_AcI590Ctypical Then
					WindowInfo.CF_AcI590Ctypical = CustomCondition("AcI590Ctypical", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(sLookupRoutine))
					WindowInfo.CFNotSet_AcI590Ctypical = False
				End If
				' The cached value is reused here when rule 48343 already evaluated it.
				ConditionsRight = WindowInfo.CF_AcI590Ctypical
			End If
		End If
		If ConditionsRight Then
			ReturnValue = "H2236VENTLE"
			ProdCode = ReturnValue
			Me.AddHistoryLogEntryStandardValueRule(48345, ProdCode, AssemblyID, -1, PartID, -1, BomHistoryActions.Assign, BomHistoryTargets.Code, "H2236VENTLE")
		End If

		' For Clear Vent at 22 x 48, the grille app indicator iGAI must be 0 or 10. No custom
		' condition is involved. For example, iGAI 10 matches through the alternative branch and
		' gives N-2248-Q550CL-CL.
		ThisRule.SetMainProperties(49041, 0, 0, 215, 0, 0)
		ConditionsRight = (CSRuleVariableValue(ThisRule, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_DoorPanel_StandardGlazingMethodAnswer, RuleSections.None, "Door Panel", "Standard Glazing Method")) = "Clear Vent")
		ConditionsRight = ConditionsRight AndAlso (CSRuleVariableValue(ThisRule, New RuleVariable("QV7_DoorPanel_GlassSizeAnswer", RuleVariableTypes.Answer, WindowInfo.QV7_DoorPanel_GlassSizeAnswer, RuleSections.None, "Door Panel", "Glass Size")) = "22 x 48")
		ConditionsRight = ConditionsRight AndAlso (GAInfo.iGAI = 0)
		If Not ConditionsRight Then
			ConditionsRight = (CSRuleVariableValue(ThisRule, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_DoorPanel_StandardGlazingMethodAnswer, RuleSections.None, "Door Panel", "Standard Glazing Method")) = "Clear Vent")
			ConditionsRight = ConditionsRight AndAlso (CSRuleVariableValue(ThisRule, New RuleVariable("QV7_DoorPanel_GlassSizeAnswer", RuleVariableTypes.Answer, WindowInfo.QV7_DoorPanel_GlassSizeAnswer, RuleSections.None, "Door Panel", "Glass Size")) = "22 x 48")
			' The alternative differs from the first branch only in the iGAI value.
			ConditionsRight = ConditionsRight AndAlso (GAInfo.iGAI = 10)
		End If
		If ConditionsRight Then
			ReturnValue = "N-2248-Q550CL-CL"
			ProdCode = ReturnValue
			Me.AddHistoryLogEntryStandardValueRule(49041, ProdCode, AssemblyID, -1, PartID, -1, BomHistoryActions.Assign, BomHistoryTargets.Code, "N-2248-Q550CL-CL")
		End If

		' The Low E/Argon Vent counterpart of rule 49041, with the same iGAI values 0 or 10.
		ThisRule.SetMainProperties(57197, 0, 0, 215, 0, 0)
		ConditionsRight = (CSRuleVariableValue(ThisRule, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_DoorPanel_StandardGlazingMethodAnswer, RuleSections.None, "Door Panel", "Standard Glazing Method")) = "Low E/Argon Vent")
		ConditionsRight = ConditionsRight AndAlso (CSRuleVariableValue(ThisRule, New RuleVariable("QV7_DoorPanel_GlassSizeAnswer", RuleVariableTypes.Answer, WindowInfo.QV7_DoorPanel_GlassSizeAnswer, RuleSections.None, "Door Panel", "Glass Size")) = "22 x 48")
		ConditionsRight = ConditionsRight AndAlso (GAInfo.iGAI = 0)
		If Not ConditionsRight Then
			ConditionsRight = (CSRuleVariableValue(ThisRule, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_DoorPanel_StandardGlazingMethodAnswer, RuleSections.None, "Door Panel", "Standard Glazing Method")) = "Low E/Argon Vent")
			ConditionsRight = ConditionsRight AndAlso (CSRuleVariableValue(ThisRule, New RuleVariable("QV7_DoorPanel_GlassSizeAnswer", RuleVariableTypes.Answer, WindowInfo.QV7_DoorPanel_GlassSizeAnswer, RuleSections.None, "Door Panel", "Glass Size")) = "22 x 48")
			ConditionsRight = ConditionsRight AndAlso (GAInfo.iGAI = 10)
		End If
		If ConditionsRight Then
			ReturnValue = "N-2248-Q550CL-EN"
			ProdCode = ReturnValue
			Me.AddHistoryLogEntryStandardValueRule(57197, ProdCode, AssemblyID, -1, PartID, -1, BomHistoryActions.Assign, BomHistoryTargets.Code, "N-2248-Q550CL-EN")
		End If

		' All three answers must hold; there is no alternative branch. Because each check is
		' joined with AndAlso, evaluation stops at the first one that fails.
		ThisRule.SetMainProperties(57384, 0, 0, 215, 0, 0)
		ConditionsRight = (CSRuleVariableValue(ThisRule, New RuleVariable("QV7_DoorPanel_GlassSizeAnswer", RuleVariableTypes.Answer, WindowInfo.QV7_DoorPanel_GlassSizeAnswer, RuleSections.None, "Door Panel", "Glass Size")) = "22 x 36")
		ConditionsRight = ConditionsRight AndAlso (CSRuleVariableValue(ThisRule, New RuleVariable("QV8_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Answer, WindowInfo.QV8_DoorPanel_DoorGlassFamilyAnswer, RuleSections.None, "Door Panel", "Door Glass Family")) = "Standard Complete Line")
		ConditionsRight = ConditionsRight AndAlso (CSRuleVariableValue(ThisRule, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_DoorPanel_StandardGlazingMethodAnswer, RuleSections.None, "Door Panel", "Standard Glazing Method")) = "Mini-Blinds, Raise/Lower and Tilt, Low E")
		If ConditionsRight Then
			ReturnValue = "O-2236-INBL-EN"
			ProdCode = ReturnValue
			Me.AddHistoryLogEntryStandardValueRule(57384, ProdCode, AssemblyID, -1, PartID, -1, BomHistoryActions.Assign, BomHistoryTargets.Code, "O-2236-INBL-EN")
		End If

		' Same family and glazing method as rule 57384, but for glass size 20 x 64. The two sizes
		' differ, so at most one of these two assigns.
		ThisRule.SetMainProperties(61290, 0, 0, 215, 0, 0)
		ConditionsRight = (CSRuleVariableValue(ThisRule, New RuleVariable("QV8_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Answer, WindowInfo.QV8_DoorPanel_DoorGlassFamilyAnswer, RuleSections.None, "Door Panel", "Door Glass Family")) = "Standard Complete Line")
		ConditionsRight = ConditionsRight AndAlso (CSRuleVariableValue(ThisRule, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_DoorPanel_StandardGlazingMethodAnswer, RuleSections.None, "Door Panel", "Standard Glazing Method")) = "Mini-Blinds, Raise/Lower and Tilt, Low E")
		ConditionsRight = ConditionsRight AndAlso (CSRuleVariableValue(ThisRule, New RuleVariable("QV7_DoorPanel_GlassSizeAnswer", RuleVariableTypes.Answer, WindowInfo.QV7_DoorPanel_GlassSizeAnswer, RuleSections.None, "Door Panel", "Glass Size")) = "20 x 64")
		If ConditionsRight Then
			ReturnValue = "O-2064-INBL-EN"
			ProdCode = ReturnValue
			Me.AddHistoryLogEntryStandardValueRule(61290, ProdCode, AssemblyID, -1, PartID, -1, BomHistoryActions.Assign, BomHistoryTargets.Code, "O-2064-INBL-EN")
		End If

		' Elevation Vent at 20 x 64 in the Standard Complete Line family gives N-2064-ELECL-EN.
		' The glazing method has to equal Elevation Vent exactly, so Elevation Vent With Georgian
		' Grills goes to the next rule instead.
		ThisRule.SetMainProperties(74616, 0, 0, 215, 0, 0)
		ConditionsRight = (CSRuleVariableValue(ThisRule, New RuleVariable("QV8_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Answer, WindowInfo.QV8_DoorPanel_DoorGlassFamilyAnswer, RuleSections.None, "Door Panel", "Door Glass Family")) = "Standard Complete Line")
		ConditionsRight = ConditionsRight AndAlso (CSRuleVariableValue(ThisRule, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_DoorPanel_StandardGlazingMethodAnswer, RuleSections.None, "Door Panel", "Standard Glazing Method")) = "Elevation Vent")
		ConditionsRight = ConditionsRight AndAlso (CSRuleVariableValue(ThisRule, New RuleVariable("QV7_DoorPanel_GlassSizeAnswer", RuleVariableTypes.Answer, WindowInfo.QV7_DoorPanel_GlassSizeAnswer, RuleSections.None, "Door Panel", "Glass Size")) = "20 x 64")
		If ConditionsRight Then
			ReturnValue = "N-2064-ELECL-EN"
			ProdCode = ReturnValue
			Me.AddHistoryLogEntryStandardValueRule(74616, ProdCode, AssemblyID, -1, PartID, -1, BomHistoryActions.Assign, BomHistoryTargets.Code, "N-2064-ELECL-EN")
		End If

		' The Georgian grills variant of rule 74616, with the same family and glass size.
		ThisRule.SetMainProperties(74617, 0, 0, 215, 0, 0)
		ConditionsRight = (CSRuleVariableValue(ThisRule, New RuleVariable("QV8_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Answer, WindowInfo.QV8_DoorPanel_DoorGlassFamilyAnswer, RuleSections.None, "Door Panel", "Door Glass Family")) = "Standard Complete Line")
		ConditionsRight = ConditionsRight AndAlso (CSRuleVariableValue(ThisRule, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_DoorPanel_StandardGlazingMethodAnswer, RuleSections.None, "Door Panel", "Standard Glazing Method")) = "Elevation Vent With Georgian Grills")
		ConditionsRight = ConditionsRight AndAlso (CSRuleVariableValue(ThisRule, New RuleVariable("QV7_DoorPanel_GlassSizeAnswer", RuleVariableTypes.Answer, WindowInfo.QV7_DoorPanel_GlassSizeAnswer, RuleSections.None, "Door Panel", "Glass Size")) = "20 x 64")
		If ConditionsRight Then
			ReturnValue = "N-2064-ELEWHGS-EN"
			ProdCode = ReturnValue
			Me.AddHistoryLogEntryStandardValueRule(74617, ProdCode, AssemblyID, -1, PartID, -1, BomHistoryActions.Assign, BomHistoryTargets.Code, "N-2064-ELEWHGS-EN")
		End If

		' The most specific rule, with nine checks joined by AndAlso. All must hold, including
		' iGAI 2 on the grille app and iGPI 10 on the window.
		ThisRule.SetMainProperties(61425, 0, 0, 215, 0, 0)
		ConditionsRight = (CSRuleVariableValue(ThisRule, New RuleVariable("QV10_UnitType_CommodityDoorAnswer", RuleVariableTypes.Answer, WindowInfo.QV10_UnitType_CommodityDoorAnswer, RuleSections.None, "Unit Type", "Commodity Door")) = "Commodity Door")
		ConditionsRight = ConditionsRight AndAlso (CSRuleVariableValue(ThisRule, New RuleVariable("QV8_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Answer, WindowInfo.QV8_DoorPanel_DoorGlassFamilyAnswer, RuleSections.None, "Door Panel", "Door Glass Family")) = "Standard Complete Line")
		ConditionsRight = ConditionsRight AndAlso (CSRuleVariableValue(ThisRule, New RuleVariable("QV2_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Answer, WindowInfo.QV2_DoorPanel_StandardGlazingMethodAnswer, RuleSections.None, "Door Panel", "Standard Glazing Method")) = "Double Sealed Unit")
		ConditionsRight = ConditionsRight AndAlso (CSRuleVariableValue(ThisRule, New RuleVariable("QV11_DoorPanel_StandardGlazingTypeAnswer", RuleVariableTypes.Answer, WindowInfo.QV11_DoorPanel_StandardGlazingTypeAnswer, RuleSections.None, "Door Panel", "Standard Glazing Type")) = "Clear")
		ConditionsRight = ConditionsRight AndAlso (CSRuleVariableValue(ThisRule, New RuleVariable("QV7_DoorPanel_GlassSizeAnswer", RuleVariableTypes.Answer, WindowInfo.QV7_DoorPanel_GlassSizeAnswer, RuleSections.None, "Door Panel", "Glass Size")) = "21 5/8 x 9 3/4 Half Moon")
		ConditionsRight = ConditionsRight AndAlso (CSRuleVariableValue(ThisRule, New RuleVariable("QV12_DoorPanel_EnergeticGlassAnswer", RuleVariableTypes.Answer, WindowInfo.QV12_DoorPanel_EnergeticGlassAnswer, RuleSections.None, "Door Panel", "Energetic Glass")) = "Low E/Argon")
		' The grille color answer comes from GAInfo and is passed with an empty section name,
		' unlike the door panel answers.
		ConditionsRight = ConditionsRight AndAlso (CSRuleVariableValue(ThisRule, New RuleVariable("QV13_ga_GrilleColorAnswer", RuleVariableTypes.Answer, GAInfo.QV13_ga_GrilleColorAnswer, RuleSections.None, "", "Grille Color")) = "White")
		ConditionsRight = ConditionsRight AndAlso (GAInfo.iGAI = 2)
		ConditionsRight = ConditionsRight AndAlso (WindowInfo.iGPI = 10)
		If ConditionsRight Then
			ReturnValue = "H22X10HM-DT-CL-1-G1-WW-K"
			ProdCode = ReturnValue
			Me.AddHistoryLogEntryStandardValueRule(61425, ProdCode, AssemblyID, -1, PartID, -1, BomHistoryActions.Assign, BomHistoryTargets.Code, "H22X10HM-DT-CL-1-G1-WW-K")
		End If

		' The hinge-door custom condition is cached the same way as the others and is evaluated
		' once for this WindowInfo.
		If WindowInfo.CFNotSet_IsThisAHingeDoor Then
			WindowInfo.CF_IsThisAHingeDoor = CustomCondition("IsThisAHingeDoor", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(sLookupRoutine))
			WindowInfo.CFNotSet_IsThisAHingeDoor = False
		End If
		' Unlike every rule above, this rule has no SetMainProperties call and adds to the code
		' rather than replacing it.
		ConditionsRight = WindowInfo.CF_IsThisAHingeDoor
		If ConditionsRight Then
			ReturnValue = "_PTOAAA"
			' Appends to whatever code the earlier rules left. For example, a hinge door with no
			' other match ends as Thermo_PTO_PTOAAA, and the history entry uses the AppendToEnd
			' action with the full combined code.
			ProdCode &= ReturnValue
			Me.AddHistoryLogEntryStandardValueRule(76824, ProdCode, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendToEnd, BomHistoryTargets.Code, "_PTOAAA")
		End If

		' ProdCode, not ReturnValue, is returned. After the hinge-door append, ReturnValue holds
		' only the suffix.
		Return ProdCode
	End Function

#End Region

End Class
