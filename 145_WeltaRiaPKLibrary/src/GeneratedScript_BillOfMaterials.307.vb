' Builds a text code for a window assembly by running BOM rules for instruction case 754 in a
' fixed order. Each rule appends a fragment to the running string rc, replaces it, or leaves it
' alone, and logs every change to the BOM history with its rule ID. The entry method adds a
' call-height code when both call dimensions are positive, then passes rc to a series-specific
' routine. For series 1 and 18 that routine writes a project prefix, separators, a Low-E marker
' and a glass segment, and calls a row routine that appends the exterior glass code from a lookup
' table. Each routine takes rc by value and returns the extended string, so callers must reassign
' it. Custom conditions are cached on winProps behind CFNotSet_ flags, and question answers are
' read through oRule after SetMainProperties has set it to the current rule.
Partial Public Class GeneratedScript_BillOfMaterials
Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Entry point for this part of the case. The series ID picks at most one follow-on routine,
    ''' because the two series lists share no value. Any other series gets back rc with only the
    ''' optional call-height code added.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case754_R70308(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNAIV754, ByVal winProps As WindowInfo_WNAIV754, ByVal oAttributes As BOMLookupRoutineAttributes) As String

		' v holds the current rule's fragment before it is joined to rc.
		Dim v As String = String.Empty

		' ==========================================================================================================
		' Rule ID: 66960
		' ==========================================================================================================
		If winProps.DV5_CallWidthValue > 0 AndAlso winProps.DV6_CallHeightValue > 0 Then

			' Runs only when both the call width and the call height are above zero; a zero or
			' negative value on either side skips the custom code.
			v = CustomBOMValue("SliderGetCallHeightCode", New CustomBOMValueParam(oAttributes))
			rc &= v
			' Each history entry records the rule ID, rc after the change, the action (concatenate
			' here, set for assignments) and where the fragment came from.
			AddHistoryLogEntryCustomFunctionRule(66960, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.bhaConcatenate, BOMHistoryTargets.bhtValue, "SliderGetCallHeightCode")
		End If

		' Series 1 and 18 go to the routine below. Its project-prefix rules assign rc outright, so
		' anything appended above, including the call-height code, is dropped when one of them
		' fires.
		If winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 18 Then
			rc = GetWindowInstructionValue_Case754_R66964(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
		End If

		' These nine series use routine R67859 instead, which likewise receives rc and returns the
		' string the caller keeps.
		If winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 6 OrElse winProps.iSeriesID = 24 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 Then
			rc = GetWindowInstructionValue_Case754_R67859(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
		End If

		Return rc
	End Function

	''' <summary>
	''' Writes the series 1/18 part of the code in this order: an optional project prefix that
	''' replaces rc, a fixed dash, a Low-E marker or a dash, then GL with the slider glass type
	''' code, then the exterior and interior row segments, and last an -i89 suffix for LowE-PLUS
	''' glass. The block order is the fragment order in the returned string.
	''' </summary>
	Private Function GetWindowInstructionValue_Case754_R66964(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNAIV754, ByVal winProps As WindowInfo_WNAIV754, ByVal oAttributes As BOMLookupRoutineAttributes) As String

		Dim v As String = String.Empty

		' ==========================================================================================================
		' Rule ID: 84882
		' ==========================================================================================================
		oRule.SetMainProperties(84882, 0, 754, 0, 0, 0)

		' Rule 84882 starts with series 18 and an exterior glass purchasing answer of exactly
		' PTOGlass. The exterior row and question-visibility conditions below must then also hold.
		' If any part fails, the interior answer is tried with the interior conditions. oRule was
		' set to this rule just above, so the answer is read under it.
		Dim bApplies As Boolean = winProps.iSeriesID = 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Glass_ExteriorPanelGlassPurchasingAnswer", RuleVariableTypes.bvtQuestion, winProps.QV8_Glass_ExteriorPanelGlassPurchasingAnswer, RuleSections.bsSameInstruction, "Glass", "Exterior Panel Glass Purchasing")) = "PTOGlass"

		If bApplies Then
			' Custom conditions are evaluated lazily. The CFNotSet_ flag stays True until the
			' first evaluation, then the stored CF_ value is reused by every later check in this
			' method, so each condition is computed at most once here.
			If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
				winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
			End If
			bApplies = winProps.CF_DoesAssemblyNameContainExteriorRow
		End If

		If bApplies Then
			If winProps.CFNotSet_isQuestVisibleGlassExteriorPanelGlassPurchasing Then
				winProps.CF_isQuestVisibleGlassExteriorPanelGlassPurchasing = CustomCondition("isQuestVisibleGlass|ExteriorPanelGlassPurchasing", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_isQuestVisibleGlassExteriorPanelGlassPurchasing = False
			End If
			bApplies = winProps.CF_isQuestVisibleGlassExteriorPanelGlassPurchasing
		End If

		' The interior path is tried only when the exterior path failed, so one qualifying side is
		' enough for the rule.
		If Not bApplies Then
			bApplies = winProps.iSeriesID = 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_Glass_InteriorPanelGlassPurchasingAnswer", RuleVariableTypes.bvtQuestion, winProps.QV9_Glass_InteriorPanelGlassPurchasingAnswer, RuleSections.bsSameInstruction, "Glass", "Interior Panel Glass Purchasing")) = "PTOGlass"

			If bApplies Then
				If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
					winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
				End If
				bApplies = winProps.CF_DoesAssemblyNameContainInteriorRow
			End If

			If bApplies Then
				If winProps.CFNotSet_isQuestVisibleGlassInteriorPanelGlassPurchasing Then
					winProps.CF_isQuestVisibleGlassInteriorPanelGlassPurchasing = CustomCondition("isQuestVisibleGlass|InteriorPanelGlassPurchasing", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_isQuestVisibleGlassInteriorPanelGlassPurchasing = False
				End If
				bApplies = winProps.CF_isQuestVisibleGlassInteriorPanelGlassPurchasing
			End If
		End If

		If bApplies Then
			' Assigns rather than concatenates, and logs bhaSet. rc becomes exactly LPROJECT
			' whatever it held before.
			v = "LPROJECT"
			rc = v
			AddHistoryLogEntryStandardValueRule(84882, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.bhaSet, BOMHistoryTargets.bhtValue, "LPROJECT")
		End If
		' ==========================================================================================================
		' Rule ID: 84883
		' ==========================================================================================================
		oRule.SetMainProperties(84883, 0, 754, 0, 0, 0)

		' Rule 84883 repeats the same exterior-then-interior test for series 1. Because 84882
		' requires series 18 and this rule series 1, at most one of the two prefixes is written.
		bApplies = winProps.iSeriesID = 1 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_Glass_ExteriorPanelGlassPurchasingAnswer", RuleVariableTypes.bvtQuestion, winProps.QV8_Glass_ExteriorPanelGlassPurchasingAnswer, RuleSections.bsSameInstruction, "Glass", "Exterior Panel Glass Purchasing")) = "PTOGlass"

		If bApplies Then
			If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
				winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
			End If
			bApplies = winProps.CF_DoesAssemblyNameContainExteriorRow
		End If

		If bApplies Then
			If winProps.CFNotSet_isQuestVisibleGlassExteriorPanelGlassPurchasing Then
				winProps.CF_isQuestVisibleGlassExteriorPanelGlassPurchasing = CustomCondition("isQuestVisibleGlass|ExteriorPanelGlassPurchasing", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_isQuestVisibleGlassExteriorPanelGlassPurchasing = False
			End If
			bApplies = winProps.CF_isQuestVisibleGlassExteriorPanelGlassPurchasing
		End If

		If Not bApplies Then
			bApplies = winProps.iSeriesID = 1 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_Glass_InteriorPanelGlassPurchasingAnswer", RuleVariableTypes.bvtQuestion, winProps.QV9_Glass_InteriorPanelGlassPurchasingAnswer, RuleSections.bsSameInstruction, "Glass", "Interior Panel Glass Purchasing")) = "PTOGlass"

			If bApplies Then
				If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
					winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
				End If
				bApplies = winProps.CF_DoesAssemblyNameContainInteriorRow
			End If

			If bApplies Then
				If winProps.CFNotSet_isQuestVisibleGlassInteriorPanelGlassPurchasing Then
					winProps.CF_isQuestVisibleGlassInteriorPanelGlassPurchasing = CustomCondition("isQuestVisibleGlass|InteriorPanelGlassPurchasing", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_isQuestVisibleGlassInteriorPanelGlassPurchasing = False
				End If
				bApplies = winProps.CF_isQuestVisibleGlassInteriorPanelGlassPurchasing
			End If
		End If

		If bApplies Then
			' Also an assignment. If neither prefix rule fires, rc keeps the value it arrived
			' with.
			v = "TPROJECT"
			rc = v
			AddHistoryLogEntryStandardValueRule(84883, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.bhaSet, BOMHistoryTargets.bhtValue, "TPROJECT")
		End If
		' ==========================================================================================================
		' Rule ID: 67865
		' ==========================================================================================================
		If True Then
			' Rule 67865 has no condition, so a dash always follows the prefix or the incoming
			' value.
			v = "-"
			rc &= v
			AddHistoryLogEntryStandardValueRule(67865, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.bhaConcatenate, BOMHistoryTargets.bhtValue, "-")
		End If
		' ==========================================================================================================
		' Rule ID: 86233
		' ==========================================================================================================
		oRule.SetMainProperties(86233, 0, 754, 0, 0, 0)

		' Rule 86233 appends 6 for Low-E glass on a side whose row is present. The null-or-empty
		' test guards the IndexOf call, and the search ignores case, so low-e argon also matches.
		' LowE-PLUS has no hyphen between Low and E, so it fails this search and is matched by the
		' separate exact test below.
		bApplies = Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV10_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.bvtQuestion, winProps.QV10_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.bsSameInstruction, "Glass", "Exterior Panel Glass Type"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.bvtQuestion, winProps.QV10_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.bsSameInstruction, "Glass", "Exterior Panel Glass Type")).IndexOf("Low-E", StringComparison.InvariantCultureIgnoreCase) >= 0

		If bApplies Then
			If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
				winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
			End If
			bApplies = winProps.CF_DoesAssemblyNameContainExteriorRow
		End If

		' Fallback order: exterior Low-E, exterior LowE-PLUS, interior Low-E, interior LowE-PLUS.
		' The first that holds together with its row condition makes the rule apply.
		If Not bApplies Then
			bApplies = CSRuleVariableValue(oRule, New RuleVariable("QV10_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.bvtQuestion, winProps.QV10_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.bsSameInstruction, "Glass", "Exterior Panel Glass Type")) = "LowE-PLUS"

			If bApplies Then
				If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
					winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
				End If
				bApplies = winProps.CF_DoesAssemblyNameContainExteriorRow
			End If
		End If

		If Not bApplies Then
			bApplies = Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV11_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.bvtQuestion, winProps.QV11_Glass_InteriorPanelGlassTypeAnswer, RuleSections.bsSameInstruction, "Glass", "Interior Panel Glass Type"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.bvtQuestion, winProps.QV11_Glass_InteriorPanelGlassTypeAnswer, RuleSections.bsSameInstruction, "Glass", "Interior Panel Glass Type")).IndexOf("Low-E", StringComparison.InvariantCultureIgnoreCase) >= 0

			If bApplies Then
				If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
					winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
				End If
				bApplies = winProps.CF_DoesAssemblyNameContainInteriorRow
			End If
		End If

		If Not bApplies Then
			bApplies = CSRuleVariableValue(oRule, New RuleVariable("QV11_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.bvtQuestion, winProps.QV11_Glass_InteriorPanelGlassTypeAnswer, RuleSections.bsSameInstruction, "Glass", "Interior Panel Glass Type")) = "LowE-PLUS"

			If bApplies Then
				If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
					winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
				End If
				bApplies = winProps.CF_DoesAssemblyNameContainInteriorRow
			End If
		End If

		If bApplies Then
			' Appended once even when several tests qualify, because the tests only set bApplies.
			v = "6"
			rc &= v
			AddHistoryLogEntryStandardValueRule(86233, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.bhaConcatenate, BOMHistoryTargets.bhtValue, "6")
		End If
		' ==========================================================================================================
		' Rule ID: 86235
		' ==========================================================================================================
		oRule.SetMainProperties(86235, 0, 754, 0, 0, 0)

		' Rule 86235 is the per-side complement. It appends a dash when the exterior answer
		' neither contains Low-E nor equals LowE-PLUS and an exterior row is present. An empty
		' answer makes the inner test False and its negation True, so an empty glass type counts
		' as non-Low-E here.
		bApplies = Not (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV10_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.bvtQuestion, winProps.QV10_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.bsSameInstruction, "Glass", "Exterior Panel Glass Type"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.bvtQuestion, winProps.QV10_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.bsSameInstruction, "Glass", "Exterior Panel Glass Type")).IndexOf("Low-E", StringComparison.InvariantCultureIgnoreCase) >= 0)
		bApplies = bApplies AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.bvtQuestion, winProps.QV10_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.bsSameInstruction, "Glass", "Exterior Panel Glass Type")) <> "LowE-PLUS"

		If bApplies Then
			If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
				winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
			End If
			bApplies = winProps.CF_DoesAssemblyNameContainExteriorRow
		End If

		' Interior side of the same test. Because the fallbacks mix sides, a unit can receive both
		' 6 and the dash. For example, clear exterior glass with an exterior row and Low-E
		' interior glass with an interior row gets 6 from 86233's interior branch and the dash
		' from 86235's exterior branch.
		If Not bApplies Then
			bApplies = Not (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV11_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.bvtQuestion, winProps.QV11_Glass_InteriorPanelGlassTypeAnswer, RuleSections.bsSameInstruction, "Glass", "Interior Panel Glass Type"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.bvtQuestion, winProps.QV11_Glass_InteriorPanelGlassTypeAnswer, RuleSections.bsSameInstruction, "Glass", "Interior Panel Glass Type")).IndexOf("Low-E", StringComparison.InvariantCultureIgnoreCase) >= 0)
			bApplies = bApplies AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.bvtQuestion, winProps.QV11_Glass_InteriorPanelGlassTypeAnswer, RuleSections.bsSameInstruction, "Glass", "Interior Panel Glass Type")) <> "LowE-PLUS"

			If bApplies Then
				If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
					winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
				End If
				bApplies = winProps.CF_DoesAssemblyNameContainInteriorRow
			End If
		End If

		If bApplies Then
			v = "-"
			rc &= v
			AddHistoryLogEntryStandardValueRule(86235, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.bhaConcatenate, BOMHistoryTargets.bhtValue, "-")
		End If
		' ==========================================================================================================
		' Rule ID: 67162
		' ==========================================================================================================
		If True Then
			' Rule 67162 always runs: it adds GL, then the instruction value named Slider Glass
			' Type Code from the current assembly.
			v = "GL"
			rc &= v
			AddHistoryLogEntryStandardValueRule(67162, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.bhaConcatenate, BOMHistoryTargets.bhtValue, "GL")
			v = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Glass Type Code")
			rc &= v
			' This fragment is logged as its own virtual-function entry under ID 67376, with the
			' two lookup arguments, separate from the GL entry.
			AddHistoryLogEntryVirtualFunctionRule(67376, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.bhaConcatenate, BOMHistoryTargets.bhtValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Slider Glass Type Code"})
		End If

		' The row guard is repeated before each use so the cached value is valid whichever earlier
		' rules evaluated it.
		If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
			winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
		End If

		' Both row segments can be added, exterior first and then interior, when the assembly
		' satisfies both row conditions.
		If winProps.CF_DoesAssemblyNameContainExteriorRow Then
			rc = GetWindowInstructionValue_Case754_R72218(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
		End If

		If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
			winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
		End If

		If winProps.CF_DoesAssemblyNameContainInteriorRow Then
			rc = GetWindowInstructionValue_Case754_R72219(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
		End If
		' ==========================================================================================================
		' Rule ID: 86236
		' ==========================================================================================================
		oRule.SetMainProperties(86236, 0, 754, 0, 0, 0)

		' Rule 86236 adds -i89 only for an exact LowE-PLUS answer on a side whose row is present.
		' It sits after the row segments, so the suffix ends the string this method returns.
		bApplies = CSRuleVariableValue(oRule, New RuleVariable("QV10_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.bvtQuestion, winProps.QV10_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.bsSameInstruction, "Glass", "Exterior Panel Glass Type")) = "LowE-PLUS"

		If bApplies Then
			If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
				winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
			End If
			bApplies = winProps.CF_DoesAssemblyNameContainExteriorRow
		End If

		If Not bApplies Then
			bApplies = CSRuleVariableValue(oRule, New RuleVariable("QV11_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.bvtQuestion, winProps.QV11_Glass_InteriorPanelGlassTypeAnswer, RuleSections.bsSameInstruction, "Glass", "Interior Panel Glass Type")) = "LowE-PLUS"

			If bApplies Then
				If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
					winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
				End If
				bApplies = winProps.CF_DoesAssemblyNameContainInteriorRow
			End If
		End If

		If bApplies Then
			v = "-i89"
			rc &= v
			AddHistoryLogEntryStandardValueRule(86236, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.bhaConcatenate, BOMHistoryTargets.bhtValue, "-i89")
		End If

		' Example: series 18 with exterior PTOGlass, a visible question, an exterior row, exterior
		' type Low-E/Argon and no interior row. rc becomes LPROJECT, then LPROJECT-, then
		' LPROJECT-6, then LPROJECT-6GL plus the slider glass type code, then the exterior segment
		' from the routine below; no -i89 is added.
		Return rc
	End Function

	''' <summary>
	''' Appends the exterior glass segment. Exactly one of its first two rules fires, depending on
	''' whether the exterior glass type equals V-Groove, Low-E/Argon. If it does not, a table lookup
	''' and a grille smart code are appended; if it does, the fixed code 2L.
	''' </summary>
	Private Function GetWindowInstructionValue_Case754_R72218(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNAIV754, ByVal winProps As WindowInfo_WNAIV754, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		' the_lookup_result carries every rule's fragment in this method, not only the lookup
		' result.
		Dim the_lookup_result As String = String.Empty

		Dim the_lookup_parameter_value As String = ""

		' ==========================================================================================================
		' Rule ID: 67165
		' ==========================================================================================================
		oRule.SetMainProperties(67165, 0, 754, 0, 0, 0)

		If CSRuleVariableValue(oRule, New RuleVariable("QV10_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.bvtQuestion, winProps.QV10_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.bsSameInstruction, "Glass", "Exterior Panel Glass Type")) <> "V-Groove, Low-E/Argon" Then
			' Any other type, including an empty answer, takes this branch. oRule gets the lookup
			' table identifiers before the key is read.
			oRule.SetLookupProperties(435, 532, "Smart Code Glass 2PLUS2 Ext")
			' The key is read with the bsSameAssembly section, while the test above used
			' bsSameInstruction, for the same exterior glass type question.
			the_lookup_parameter_value = CSRuleVariableValue(oRule, New RuleVariable("QV10_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.bvtQuestion, winProps.QV10_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.bsSameAssembly, "Glass", "Exterior Panel Glass Type"))
			' The answer is the only key, with the other two keys empty. The result is appended as
			' returned.
			the_lookup_result = DataAccess.LookupAttribute(the_lookup_parameter_value, String.Empty, String.Empty, "532")
			rc &= the_lookup_result
			AddHistoryLogEntryLookupTableRule(67165, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.bhaConcatenate, BOMHistoryTargets.bhtValue, "Smart Code Glass 2PLUS2 Ext")
			' ==========================================================================================================
			' Rule ID: 72220
			' ==========================================================================================================
			oRule.SetMainProperties(72220, 0, 754, 0, 0, 0)

			' Rule 72220 is nested in this branch, so the grille smart code always follows the
			' looked-up glass code and is never added for V-Groove glass.
			the_lookup_result = CustomBOMValue("GenerateSliderGrillSmartCode", New CustomBOMValueParam(oAttributes))
			rc &= the_lookup_result
			AddHistoryLogEntryCustomFunctionRule(72220, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.bhaConcatenate, BOMHistoryTargets.bhtValue, "GenerateSliderGrillSmartCode")
		End If
		' ==========================================================================================================
		' Rule ID: 72264
		' ==========================================================================================================
		oRule.SetMainProperties(72264, 0, 754, 0, 0, 0)

		' Exact comparison with the string tested above, so precisely one of the two branches runs
		' for any answer.
		If CSRuleVariableValue(oRule, New RuleVariable("QV10_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.bvtQuestion, winProps.QV10_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.bsSameInstruction, "Glass", "Exterior Panel Glass Type")) = "V-Groove, Low-E/Argon" Then
			the_lookup_result = "2L"
			rc &= the_lookup_result
			AddHistoryLogEntryStandardValueRule(72264, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.bhaConcatenate, BOMHistoryTargets.bhtValue, "2L")
		End If
		' ==========================================================================================================
		' Rule ID: 72272
		' ==========================================================================================================
		oRule.SetMainProperties(72272, 0, 754, 0, 0, 0)

		' A dash follows the glass code only for the Single Exterior & Interior glazing method.
		If CSRuleVariableValue(oRule, New RuleVariable("QV12_Glass_GlazingMethodAnswer", RuleVariableTypes.bvtQuestion, winProps.QV12_Glass_GlazingMethodAnswer, RuleSections.bsSameInstruction, "Glass", "Glazing Method")) = "Single Exterior & Interior" Then
			the_lookup_result = "-"
			rc &= the_lookup_result
			AddHistoryLogEntryStandardValueRule(72272, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.bhaConcatenate, BOMHistoryTargets.bhtValue, "-")
		End If
		' ==========================================================================================================
		' Rule ID: 84254
		' ==========================================================================================================
		oRule.SetMainProperties(84254, 0, 754, 0, 0, 0)

		' Rule 84254 applies to series 18 when the internal-only additional options answer is Yes.
		' The custom thickness check below must then also return False.
		Dim bApplies As Boolean = winProps.iSeriesID = 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_UnitType_ShowAdditionalOptionsInternalOnlyAnswer", RuleVariableTypes.bvtQuestion, winProps.QV14_UnitType_ShowAdditionalOptionsInternalOnlyAnswer, RuleSections.bsSameInstruction, "Unit Type", "Show Additional Options  (Internal Only)")) = "Yes"

		If bApplies Then
			If winProps.CFNotSet_ValidateExtGlassThicknessIsAtMinimum Then
				winProps.CF_ValidateExtGlassThicknessIsAtMinimum = CustomCondition("ValidateExtGlassThicknessIsAtMinimum", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_ValidateExtGlassThicknessIsAtMinimum = False
			End If
			' Negated: 4MM is added when the minimum-thickness check does not hold, not when it
			' does.
			bApplies = Not winProps.CF_ValidateExtGlassThicknessIsAtMinimum
		End If

		If bApplies Then
			the_lookup_result = "4MM"
			rc &= the_lookup_result
			AddHistoryLogEntryStandardValueRule(84254, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.bhaConcatenate, BOMHistoryTargets.bhtValue, "4MM")
		End If

		' rc is returned with fragments appended in rule order. This method never replaces the
		' incoming value.
		Return rc
	End Function

End Class
