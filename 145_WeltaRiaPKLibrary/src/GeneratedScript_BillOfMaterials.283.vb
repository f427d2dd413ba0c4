' Works out the text value of window instruction 584 for one window and assembly. It runs four
' rules in a fixed order, and each rule that holds overwrites the result, so the last one to hold
' wins: REGULAR, then PREP, then EDGE CAP, then MULTIPOINT, or an empty string when none holds.
' Each rule reads question answers through CSRuleVariableValue, using a BOMRule helper that
' SetMainProperties points at that rule's numbers before its lookups. The two custom conditions
' AcI621Cf and AcI621Csa are fetched through CustomCondition only when a rule first needs them.
' They are then kept on the window-variables object behind their CFNotSet flags, so later rules
' reuse them. Each rule that fires also writes a history entry with its rule number and the value
' it set.
Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

#Region "WINDOW INSTRUCTION #584"

	''' <summary>
	''' Only AssemblyID values 17, 30, 31 and 32, the ones in the header, let the assembly-gated
	''' branches below pass. PREP and the base part of REGULAR ignore the assembly.
	''' </summary>
	Private Function GetWindowInstructionValue_Case584(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		'Component usage
		'=======================================================
		'VSA : 17, 30, 31, 32
		'=======================================================
		Dim ResultValue As String = String.Empty

		Dim CurrentWindow As AWindow = SourceWindow
		Dim CurrentWrapping As MIREVELWrapping = Nothing
		Dim GrilleAppInUse As AGrilleApp = Nothing

		' The wrapping and grille app are read once from the window and handed to the helper, so
		' every lookup below sees the same window context.
		CurrentWrapping = CurrentWindow.ParentWrapping
		GrilleAppInUse = CurrentWindow.Grilleapp
		' The helper is passed into every CSRuleVariableValue call. It gets its window, wrapping
		' and grille app here, before any rule uses it.
		Dim RulesHelper As BOMRule
		RulesHelper = New BOMRule()
		RulesHelper.Window = CurrentWindow
		RulesHelper.Wrapping = CurrentWrapping
		RulesHelper.GrilleApp = GrilleAppInUse

		Dim ResultValueText As String = String.Empty
		Dim RuleValueBoolean As Boolean
		' Built from the window on each call. It supplies the product type and the answers placed
		' in each RuleVariable, and it holds the CF_/CFNotSet_ pairs that store the custom
		' conditions for the rest of this call.
		Dim WindowVariables As WindowInfo_WNAIV584 = New WindowInfo_WNAIV584(CurrentWindow)
		' Built once. A new CustomBOMValueConditionParam wraps it each time a custom condition is
		' actually evaluated.
		Dim BomAddInConditionParameter As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

		' Context for rule 47200 (REGULAR). It is the same number logged when this rule fires.
		RulesHelper.SetMainProperties(47200, 32, 584, 0, 0, 0)

		' Base test, first part: a non-Vision window whose edge cap answer is "No Edge Cap".
		' AndAlso skips the lookup entirely for Vision windows.
		RuleValueBoolean = (WindowVariables.iPType <> ProductTypes.Vision AndAlso CSRuleVariableValue(RulesHelper, New RuleVariable("QV2_DoorPanel_EdgeCapand18lockblockAnswer", RuleVariableTypes.Question, WindowVariables.QV2_DoorPanel_EdgeCapand18lockblockAnswer, RuleSections.NotSet, "Door Panel", "Edge Cap and 18"" lock block")) = "No Edge Cap")
		' Each of the three hardware checks builds its own RuleVariable and looks the answer up
		' again. Together they keep the three multipoint hardware types out of the base test.
		RuleValueBoolean = RuleValueBoolean AndAlso CSRuleVariableValue(RulesHelper, New RuleVariable("QV4_Hardware_HardwareTypeAnswer", RuleVariableTypes.Question, WindowVariables.QV4_Hardware_HardwareTypeAnswer, RuleSections.NotSet, "Hardware", "Hardware Type")) <> "Multipoint Lock Installed"
		RuleValueBoolean = RuleValueBoolean AndAlso CSRuleVariableValue(RulesHelper, New RuleVariable("QV4_Hardware_HardwareTypeAnswer", RuleVariableTypes.Question, WindowVariables.QV4_Hardware_HardwareTypeAnswer, RuleSections.NotSet, "Hardware", "Hardware Type")) <> "Multipoint Lock Installed (Active Only)"
		RuleValueBoolean = RuleValueBoolean AndAlso CSRuleVariableValue(RulesHelper, New RuleVariable("QV4_Hardware_HardwareTypeAnswer", RuleVariableTypes.Question, WindowVariables.QV4_Hardware_HardwareTypeAnswer, RuleSections.NotSet, "Hardware", "Hardware Type")) <> "MP Active / Dummy Handleset Semi-Active"

		' A Vision product passes the base test whatever its answers, because the non-Vision
		' branch above was false for it.
		RuleValueBoolean = RuleValueBoolean OrElse (WindowVariables.iPType = ProductTypes.Vision)
		' Fallback when the base test fails: for AssemblyID 17, 30, 31 or 32 the rule holds if
		' either custom condition is true. Each assembly has a Cf block and then a Csa block. Once
		' a block sets the flag, the remaining blocks are skipped, and for any other AssemblyID
		' every block leaves it false.
		If Not RuleValueBoolean Then
			RuleValueBoolean = (AssemblyID = 17)
			If RuleValueBoolean Then
				' The condition is evaluated only while its not-set flag is still true, and then
				' the flag is cleared. Every later check in this call reuses the stored value
				' instead of calling CustomCondition again.
				If WindowVariables.CFNotSet_AcI621Cf Then
					WindowVariables.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(BomAddInConditionParameter))
					WindowVariables.CFNotSet_AcI621Cf = False
				End If
				RuleValueBoolean = WindowVariables.CF_AcI621Cf
			End If
		End If
		' Reached for assembly 17 only when AcI621Cf was false, and tries AcI621Csa instead. For
		' other assemblies it just recomputes false.
		If Not RuleValueBoolean Then
			RuleValueBoolean = (AssemblyID = 17)
			If RuleValueBoolean Then
				If WindowVariables.CFNotSet_AcI621Csa Then
					WindowVariables.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(BomAddInConditionParameter))
					WindowVariables.CFNotSet_AcI621Csa = False
				End If
				RuleValueBoolean = WindowVariables.CF_AcI621Csa
			End If
		End If

		' The same Cf-then-Csa pair for assembly 30. AssemblyID can equal only one of the tested
		' values, so at most one pair can set the flag.
		If Not RuleValueBoolean Then
			RuleValueBoolean = (AssemblyID = 30)
			If RuleValueBoolean Then
				If WindowVariables.CFNotSet_AcI621Cf Then
					WindowVariables.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(BomAddInConditionParameter))
					WindowVariables.CFNotSet_AcI621Cf = False
				End If
				RuleValueBoolean = WindowVariables.CF_AcI621Cf
			End If
		End If
		If Not RuleValueBoolean Then
			RuleValueBoolean = (AssemblyID = 30)
			If RuleValueBoolean Then
				If WindowVariables.CFNotSet_AcI621Csa Then
					WindowVariables.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(BomAddInConditionParameter))
					WindowVariables.CFNotSet_AcI621Csa = False
				End If
				RuleValueBoolean = WindowVariables.CF_AcI621Csa
			End If
		End If
		If Not RuleValueBoolean Then
			RuleValueBoolean = (AssemblyID = 31)
			If RuleValueBoolean Then
				If WindowVariables.CFNotSet_AcI621Cf Then
					WindowVariables.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(BomAddInConditionParameter))
					WindowVariables.CFNotSet_AcI621Cf = False
				End If
				RuleValueBoolean = WindowVariables.CF_AcI621Cf
			End If
		End If
		If Not RuleValueBoolean Then
			RuleValueBoolean = (AssemblyID = 31)
			If RuleValueBoolean Then
				If WindowVariables.CFNotSet_AcI621Csa Then
					WindowVariables.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(BomAddInConditionParameter))
					WindowVariables.CFNotSet_AcI621Csa = False
				End If
				RuleValueBoolean = WindowVariables.CF_AcI621Csa
			End If
		End If
		If Not RuleValueBoolean Then
			RuleValueBoolean = (AssemblyID = 32)
			If RuleValueBoolean Then
				If WindowVariables.CFNotSet_AcI621Cf Then
					WindowVariables.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(BomAddInConditionParameter))
					WindowVariables.CFNotSet_AcI621Cf = False
				End If
				RuleValueBoolean = WindowVariables.CF_AcI621Cf
			End If
		End If
		If Not RuleValueBoolean Then
			RuleValueBoolean = (AssemblyID = 32)
			If RuleValueBoolean Then
				If WindowVariables.CFNotSet_AcI621Csa Then
					WindowVariables.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(BomAddInConditionParameter))
					WindowVariables.CFNotSet_AcI621Csa = False
				End If
				RuleValueBoolean = WindowVariables.CF_AcI621Csa
			End If
		End If
		' Example: AssemblyID 17, non-Vision, edge cap answer "Edge Cap and 18" lock block" and
		' AcI621Cf true. The base test is false and the 17/Cf block sets the flag, so REGULAR is
		' set here, though a later rule may still replace it.
		If RuleValueBoolean Then
			ResultValueText = "REGULAR"
			ResultValue = ResultValueText
			' Logs rule 47200 with the value just set. The two -1 arguments are passed the same
			' way by every rule in this method.
			AddHistoryLogEntryStandardValueRule(47200, ResultValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Material, BomHistoryTargets.Component, "REGULAR")
		End If

		' Context for rule 72675 (PREP). Its lookups run with this rule's numbers on the helper,
		' not those of REGULAR.
		RulesHelper.SetMainProperties(72675, 0, 584, 0, 0, 0)

		'Rule Code Formula: PRODUCT TYPE = Vision AND (QV6_UnitType_MullingConstructionMethodAnswer = "Double-Jamb Continuous") AND (QV8_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside")
		RuleValueBoolean = (WindowVariables.iPType = ProductTypes.Vision AndAlso CSRuleVariableValue(RulesHelper, New RuleVariable("QV6_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.Question, WindowVariables.QV6_UnitType_MullingConstructionMethodAnswer, RuleSections.NotSet, "Unit Type", "Mulling Construction Method")) = "Double-Jamb Continuous")
		' The frame material is looked up only when the product type and mulling method checks
		' have already held.
		RuleValueBoolean = RuleValueBoolean AndAlso CSRuleVariableValue(RulesHelper, New RuleVariable("QV8_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Question, WindowVariables.QV8_Frame_InteriorFrameMaterialAnswer, RuleSections.NotSet, "Frame", "Interior Frame Material")) = "PVC Capped Inside"
		' No assembly or custom condition is checked, so PREP replaces REGULAR for any AssemblyID
		' on a matching Vision window.
		If RuleValueBoolean Then
			ResultValueText = "PREP"
			ResultValue = ResultValueText
			AddHistoryLogEntryStandardValueRule(72675, ResultValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Material, BomHistoryTargets.Component, "PREP")
		End If

		' Context for rule 47208 (EDGE CAP). It holds for AssemblyID 17, 30, 31 or 32 when the
		' edge cap answer is "Edge Cap and 18" lock block" and both custom conditions are false.
		RulesHelper.SetMainProperties(47208, 0, 584, 0, 0, 0)

		' Because of AndAlso, the answer is looked up only for assembly 17. The custom conditions
		' are consulted only after both parts hold, and AcI621Csa only after AcI621Cf came back
		' false.
		RuleValueBoolean = (AssemblyID = 17 AndAlso CSRuleVariableValue(RulesHelper, New RuleVariable("QV2_DoorPanel_EdgeCapand18lockblockAnswer", RuleVariableTypes.Question, WindowVariables.QV2_DoorPanel_EdgeCapand18lockblockAnswer, RuleSections.NotSet, "Door Panel", "Edge Cap and 18"" lock block")) = "Edge Cap and 18"" lock block")
		If RuleValueBoolean Then
			If WindowVariables.CFNotSet_AcI621Cf Then
				WindowVariables.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(BomAddInConditionParameter))
				WindowVariables.CFNotSet_AcI621Cf = False
			End If
			' The rule needs the condition to be false, so a true AcI621Cf ends this branch and
			' AcI621Csa is not read for it.
			RuleValueBoolean = Not WindowVariables.CF_AcI621Cf
		End If
		If RuleValueBoolean Then
			If WindowVariables.CFNotSet_AcI621Csa Then
				WindowVariables.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(BomAddInConditionParameter))
				WindowVariables.CFNotSet_AcI621Csa = False
			End If
			RuleValueBoolean = Not WindowVariables.CF_AcI621Csa
		End If

		' The blocks for 30, 31 and 32 repeat the same test. A block that fails on a custom
		' condition falls through to blocks whose AssemblyID test is false, so the outcome depends
		' only on the assembly, the answer and the two conditions.
		If Not RuleValueBoolean Then
			RuleValueBoolean = (AssemblyID = 30 AndAlso CSRuleVariableValue(RulesHelper, New RuleVariable("QV2_DoorPanel_EdgeCapand18lockblockAnswer", RuleVariableTypes.Question, WindowVariables.QV2_DoorPanel_EdgeCapand18lockblockAnswer, RuleSections.NotSet, "Door Panel", "Edge Cap and 18"" lock block")) = "Edge Cap and 18"" lock block")
			If RuleValueBoolean Then
				If WindowVariables.CFNotSet_AcI621Cf Then
					WindowVariables.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(BomAddInConditionParameter))
					WindowVariables.CFNotSet_AcI621Cf = False
				End If
				RuleValueBoolean = Not WindowVariables.CF_AcI621Cf
			End If
			If RuleValueBoolean Then
				If WindowVariables.CFNotSet_AcI621Csa Then
					WindowVariables.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(BomAddInConditionParameter))
					WindowVariables.CFNotSet_AcI621Csa = False
				End If
				RuleValueBoolean = Not WindowVariables.CF_AcI621Csa
			End If
		End If

		If Not RuleValueBoolean Then
			RuleValueBoolean = (AssemblyID = 31 AndAlso CSRuleVariableValue(RulesHelper, New RuleVariable("QV2_DoorPanel_EdgeCapand18lockblockAnswer", RuleVariableTypes.Question, WindowVariables.QV2_DoorPanel_EdgeCapand18lockblockAnswer, RuleSections.NotSet, "Door Panel", "Edge Cap and 18"" lock block")) = "Edge Cap and 18"" lock block")
			If RuleValueBoolean Then
				If WindowVariables.CFNotSet_AcI621Cf Then
					WindowVariables.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(BomAddInConditionParameter))
					WindowVariables.CFNotSet_AcI621Cf = False
				End If
				RuleValueBoolean = Not WindowVariables.CF_AcI621Cf
			End If
			If RuleValueBoolean Then
				If WindowVariables.CFNotSet_AcI621Csa Then
					WindowVariables.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(BomAddInConditionParameter))
					WindowVariables.CFNotSet_AcI621Csa = False
				End If
				RuleValueBoolean = Not WindowVariables.CF_AcI621Csa
			End If
		End If

		If Not RuleValueBoolean Then
			RuleValueBoolean = (AssemblyID = 32 AndAlso CSRuleVariableValue(RulesHelper, New RuleVariable("QV2_DoorPanel_EdgeCapand18lockblockAnswer", RuleVariableTypes.Question, WindowVariables.QV2_DoorPanel_EdgeCapand18lockblockAnswer, RuleSections.NotSet, "Door Panel", "Edge Cap and 18"" lock block")) = "Edge Cap and 18"" lock block")
			If RuleValueBoolean Then
				If WindowVariables.CFNotSet_AcI621Cf Then
					WindowVariables.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(BomAddInConditionParameter))
					WindowVariables.CFNotSet_AcI621Cf = False
				End If
				RuleValueBoolean = Not WindowVariables.CF_AcI621Cf
			End If
			If RuleValueBoolean Then
				If WindowVariables.CFNotSet_AcI621Csa Then
					WindowVariables.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(BomAddInConditionParameter))
					WindowVariables.CFNotSet_AcI621Csa = False
				End If
				RuleValueBoolean = Not WindowVariables.CF_AcI621Csa
			End If
		End If
		' EDGE CAP overwrites PREP or REGULAR. For example, a Vision window on assembly 17 with
		' the edge cap answer and both conditions false is REGULAR by the base test, but ends up
		' EDGE CAP here.
		If RuleValueBoolean Then
			ResultValueText = "EDGE CAP"
			ResultValue = ResultValueText
			AddHistoryLogEntryStandardValueRule(47208, ResultValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Material, BomHistoryTargets.Component, "EDGE CAP")
		End If

		' Context for rule 47232 (MULTIPOINT). It has twelve blocks, one for each of three
		' hardware types on each of assemblies 17, 30, 31 and 32, and every block requires both
		' custom conditions to be false.
		RulesHelper.SetMainProperties(47232, 0, 584, 0, 0, 0)

		' These are the three hardware values the REGULAR base test excludes. For a non-Vision
		' window REGULAR could then hold only through a true custom condition, which this rule
		' forbids, so the two rules never both hold for it.
		RuleValueBoolean = (AssemblyID = 17 AndAlso CSRuleVariableValue(RulesHelper, New RuleVariable("QV4_Hardware_HardwareTypeAnswer", RuleVariableTypes.Question, WindowVariables.QV4_Hardware_HardwareTypeAnswer, RuleSections.NotSet, "Hardware", "Hardware Type")) = "Multipoint Lock Installed")
		If RuleValueBoolean Then
			If WindowVariables.CFNotSet_AcI621Cf Then
				WindowVariables.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(BomAddInConditionParameter))
				WindowVariables.CFNotSet_AcI621Cf = False
			End If
			' Values already stored while REGULAR ran are reused here. If AcI621Cf was true there,
			' this block fails without another CustomCondition call.
			RuleValueBoolean = Not WindowVariables.CF_AcI621Cf
		End If
		If RuleValueBoolean Then
			If WindowVariables.CFNotSet_AcI621Csa Then
				WindowVariables.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(BomAddInConditionParameter))
				WindowVariables.CFNotSet_AcI621Csa = False
			End If
			RuleValueBoolean = Not WindowVariables.CF_AcI621Csa
		End If

		' Each following block runs only while the flag is still false. Blocks differ only in the
		' hardware value and assembly they compare.
		If Not RuleValueBoolean Then
			RuleValueBoolean = (AssemblyID = 17 AndAlso CSRuleVariableValue(RulesHelper, New RuleVariable("QV4_Hardware_HardwareTypeAnswer", RuleVariableTypes.Question, WindowVariables.QV4_Hardware_HardwareTypeAnswer, RuleSections.NotSet, "Hardware", "Hardware Type")) = "Multipoint Lock Installed (Active Only)")
			If RuleValueBoolean Then
				If WindowVariables.CFNotSet_AcI621Cf Then
					WindowVariables.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(BomAddInConditionParameter))
					WindowVariables.CFNotSet_AcI621Cf = False
				End If
				RuleValueBoolean = Not WindowVariables.CF_AcI621Cf
			End If
			If RuleValueBoolean Then
				If WindowVariables.CFNotSet_AcI621Csa Then
					WindowVariables.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(BomAddInConditionParameter))
					WindowVariables.CFNotSet_AcI621Csa = False
				End If
				RuleValueBoolean = Not WindowVariables.CF_AcI621Csa
			End If
		End If

		If Not RuleValueBoolean Then
			RuleValueBoolean = (AssemblyID = 17 AndAlso CSRuleVariableValue(RulesHelper, New RuleVariable("QV4_Hardware_HardwareTypeAnswer", RuleVariableTypes.Question, WindowVariables.QV4_Hardware_HardwareTypeAnswer, RuleSections.NotSet, "Hardware", "Hardware Type")) = "MP Active / Dummy Handleset Semi-Active")
			If RuleValueBoolean Then
				If WindowVariables.CFNotSet_AcI621Cf Then
					WindowVariables.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(BomAddInConditionParameter))
					WindowVariables.CFNotSet_AcI621Cf = False
				End If
				RuleValueBoolean = Not WindowVariables.CF_AcI621Cf
			End If
			If RuleValueBoolean Then
				If WindowVariables.CFNotSet_AcI621Csa Then
					WindowVariables.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(BomAddInConditionParameter))
					WindowVariables.CFNotSet_AcI621Csa = False
				End If
				RuleValueBoolean = Not WindowVariables.CF_AcI621Csa
			End If
		End If

		' Assembly 30 lists its hardware values in a different order from assembly 17. The order
		' decides only which block sets the flag, not whether the rule holds.
		If Not RuleValueBoolean Then
			RuleValueBoolean = (AssemblyID = 30 AndAlso CSRuleVariableValue(RulesHelper, New RuleVariable("QV4_Hardware_HardwareTypeAnswer", RuleVariableTypes.Question, WindowVariables.QV4_Hardware_HardwareTypeAnswer, RuleSections.NotSet, "Hardware", "Hardware Type")) = "MP Active / Dummy Handleset Semi-Active")
			If RuleValueBoolean Then
				If WindowVariables.CFNotSet_AcI621Cf Then
					WindowVariables.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(BomAddInConditionParameter))
					WindowVariables.CFNotSet_AcI621Cf = False
				End If
				RuleValueBoolean = Not WindowVariables.CF_AcI621Cf
			End If
			If RuleValueBoolean Then
				If WindowVariables.CFNotSet_AcI621Csa Then
					WindowVariables.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(BomAddInConditionParameter))
					WindowVariables.CFNotSet_AcI621Csa = False
				End If
				RuleValueBoolean = Not WindowVariables.CF_AcI621Csa
			End If
		End If

		If Not RuleValueBoolean Then
			RuleValueBoolean = (AssemblyID = 30 AndAlso CSRuleVariableValue(RulesHelper, New RuleVariable("QV4_Hardware_HardwareTypeAnswer", RuleVariableTypes.Question, WindowVariables.QV4_Hardware_HardwareTypeAnswer, RuleSections.NotSet, "Hardware", "Hardware Type")) = "Multipoint Lock Installed")
			If RuleValueBoolean Then
				If WindowVariables.CFNotSet_AcI621Cf Then
					WindowVariables.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(BomAddInConditionParameter))
					WindowVariables.CFNotSet_AcI621Cf = False
				End If
				RuleValueBoolean = Not WindowVariables.CF_AcI621Cf
			End If
			If RuleValueBoolean Then
				If WindowVariables.CFNotSet_AcI621Csa Then
					WindowVariables.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(BomAddInConditionParameter))
					WindowVariables.CFNotSet_AcI621Csa = False
				End If
				RuleValueBoolean = Not WindowVariables.CF_AcI621Csa
			End If
		End If

		If Not RuleValueBoolean Then
			RuleValueBoolean = (AssemblyID = 30 AndAlso CSRuleVariableValue(RulesHelper, New RuleVariable("QV4_Hardware_HardwareTypeAnswer", RuleVariableTypes.Question, WindowVariables.QV4_Hardware_HardwareTypeAnswer, RuleSections.NotSet, "Hardware", "Hardware Type")) = "Multipoint Lock Installed (Active Only)")
			If RuleValueBoolean Then
				If WindowVariables.CFNotSet_AcI621Cf Then
					WindowVariables.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(BomAddInConditionParameter))
					WindowVariables.CFNotSet_AcI621Cf = False
				End If
				RuleValueBoolean = Not WindowVariables.CF_AcI621Cf
			End If
			If RuleValueBoolean Then
				If WindowVariables.CFNotSet_AcI621Csa Then
					WindowVariables.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(BomAddInConditionParameter))
					WindowVariables.CFNotSet_AcI621Csa = False
				End If
				RuleValueBoolean = Not WindowVariables.CF_AcI621Csa
			End If
		End If

		If Not RuleValueBoolean Then
			RuleValueBoolean = (AssemblyID = 31 AndAlso CSRuleVariableValue(RulesHelper, New RuleVariable("QV4_Hardware_HardwareTypeAnswer", RuleVariableTypes.Question, WindowVariables.QV4_Hardware_HardwareTypeAnswer, RuleSections.NotSet, "Hardware", "Hardware Type")) = "Multipoint Lock Installed (Active Only)")
			If RuleValueBoolean Then
				If WindowVariables.CFNotSet_AcI621Cf Then
					WindowVariables.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(BomAddInConditionParameter))
					WindowVariables.CFNotSet_AcI621Cf = False
				End If
				RuleValueBoolean = Not WindowVariables.CF_AcI621Cf
			End If
			If RuleValueBoolean Then
				If WindowVariables.CFNotSet_AcI621Csa Then
					WindowVariables.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(BomAddInConditionParameter))
					WindowVariables.CFNotSet_AcI621Csa = False
				End If
				RuleValueBoolean = Not WindowVariables.CF_AcI621Csa
			End If
		End If

		If Not RuleValueBoolean Then
			RuleValueBoolean = (AssemblyID = 31 AndAlso CSRuleVariableValue(RulesHelper, New RuleVariable("QV4_Hardware_HardwareTypeAnswer", RuleVariableTypes.Question, WindowVariables.QV4_Hardware_HardwareTypeAnswer, RuleSections.NotSet, "Hardware", "Hardware Type")) = "Multipoint Lock Installed")
			If RuleValueBoolean Then
				If WindowVariables.CFNotSet_AcI621Cf Then
					WindowVariables.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(BomAddInConditionParameter))
					WindowVariables.CFNotSet_AcI621Cf = False
				End If
				RuleValueBoolean = Not WindowVariables.CF_AcI621Cf
			End If
			If RuleValueBoolean Then
				If WindowVariables.CFNotSet_AcI621Csa Then
					WindowVariables.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(BomAddInConditionParameter))
					WindowVariables.CFNotSet_AcI621Csa = False
				End If
				RuleValueBoolean = Not WindowVariables.CF_AcI621Csa
			End If
		End If

		If Not RuleValueBoolean Then
			RuleValueBoolean = (AssemblyID = 31 AndAlso CSRuleVariableValue(RulesHelper, New RuleVariable("QV4_Hardware_HardwareTypeAnswer", RuleVariableTypes.Question, WindowVariables.QV4_Hardware_HardwareTypeAnswer, RuleSections.NotSet, "Hardware", "Hardware Type")) = "MP Active / Dummy Handleset Semi-Active")
			If RuleValueBoolean Then
				If WindowVariables.CFNotSet_AcI621Cf Then
					WindowVariables.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(BomAddInConditionParameter))
					WindowVariables.CFNotSet_AcI621Cf = False
				End If
				RuleValueBoolean = Not WindowVariables.CF_AcI621Cf
			End If
			If RuleValueBoolean Then
				If WindowVariables.CFNotSet_AcI621Csa Then
					WindowVariables.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(BomAddInConditionParameter))
					WindowVariables.CFNotSet_AcI621Csa = False
				End If
				RuleValueBoolean = Not WindowVariables.CF_AcI621Csa
			End If
		End If

		' The last three blocks handle assembly 32. With them, all four assemblies of the REGULAR
		' fallback are covered here as well.
		If Not RuleValueBoolean Then
			RuleValueBoolean = (AssemblyID = 32 AndAlso CSRuleVariableValue(RulesHelper, New RuleVariable("QV4_Hardware_HardwareTypeAnswer", RuleVariableTypes.Question, WindowVariables.QV4_Hardware_HardwareTypeAnswer, RuleSections.NotSet, "Hardware", "Hardware Type")) = "MP Active / Dummy Handleset Semi-Active")
			If RuleValueBoolean Then
				If WindowVariables.CFNotSet_AcI621Cf Then
					WindowVariables.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(BomAddInConditionParameter))
					WindowVariables.CFNotSet_AcI621Cf = False
				End If
				RuleValueBoolean = Not WindowVariables.CF_AcI621Cf
			End If
			If RuleValueBoolean Then
				If WindowVariables.CFNotSet_AcI621Csa Then
					WindowVariables.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(BomAddInConditionParameter))
					WindowVariables.CFNotSet_AcI621Csa = False
				End If
				RuleValueBoolean = Not WindowVariables.CF_AcI621Csa
			End If
		End If

		If Not RuleValueBoolean Then
			RuleValueBoolean = (AssemblyID = 32 AndAlso CSRuleVariableValue(RulesHelper, New RuleVariable("QV4_Hardware_HardwareTypeAnswer", RuleVariableTypes.Question, WindowVariables.QV4_Hardware_HardwareTypeAnswer, RuleSections.NotSet, "Hardware", "Hardware Type")) = "Multipoint Lock Installed")
			If RuleValueBoolean Then
				If WindowVariables.CFNotSet_AcI621Cf Then
					WindowVariables.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(BomAddInConditionParameter))
					WindowVariables.CFNotSet_AcI621Cf = False
				End If
				RuleValueBoolean = Not WindowVariables.CF_AcI621Cf
			End If
			If RuleValueBoolean Then
				If WindowVariables.CFNotSet_AcI621Csa Then
					WindowVariables.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(BomAddInConditionParameter))
					WindowVariables.CFNotSet_AcI621Csa = False
				End If
				RuleValueBoolean = Not WindowVariables.CF_AcI621Csa
			End If
		End If

		If Not RuleValueBoolean Then
			RuleValueBoolean = (AssemblyID = 32 AndAlso CSRuleVariableValue(RulesHelper, New RuleVariable("QV4_Hardware_HardwareTypeAnswer", RuleVariableTypes.Question, WindowVariables.QV4_Hardware_HardwareTypeAnswer, RuleSections.NotSet, "Hardware", "Hardware Type")) = "Multipoint Lock Installed (Active Only)")
			If RuleValueBoolean Then
				If WindowVariables.CFNotSet_AcI621Cf Then
					WindowVariables.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(BomAddInConditionParameter))
					WindowVariables.CFNotSet_AcI621Cf = False
				End If
				RuleValueBoolean = Not WindowVariables.CF_AcI621Cf
			End If
			If RuleValueBoolean Then
				If WindowVariables.CFNotSet_AcI621Csa Then
					WindowVariables.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(BomAddInConditionParameter))
					WindowVariables.CFNotSet_AcI621Csa = False
				End If
				RuleValueBoolean = Not WindowVariables.CF_AcI621Csa
			End If
		End If
		' Example: AssemblyID 30, non-Vision, "No Edge Cap", hardware "Multipoint Lock Installed",
		' both conditions false. REGULAR fails on the hardware, PREP needs Vision, and EDGE CAP
		' needs the other edge cap answer. The 30 block for this hardware passes both negated
		' conditions, so MULTIPOINT is set.
		If RuleValueBoolean Then
			ResultValueText = "MULTIPOINT"
			ResultValue = ResultValueText
			AddHistoryLogEntryStandardValueRule(47232, ResultValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Material, BomHistoryTargets.Component, "MULTIPOINT")
		End If

		' Empty when no rule held. Otherwise this is the value of the last rule that fired, since
		' each fired rule overwrote ResultValue.
		Return ResultValue
	End Function

#End Region

End Class
