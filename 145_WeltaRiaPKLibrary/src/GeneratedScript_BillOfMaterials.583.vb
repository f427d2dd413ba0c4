' Works out a string value for a window part instruction under case 267 by running a chain of
' bill-of-materials rules, each in its own method. Each method receives the current result rc,
' tests PartID or questionnaire answers read through CSRuleVariableValue from winProps, and then
' either hands rc to a deeper rule method or sets rc and writes a history entry. Because rc is
' passed ByVal, every caller must assign the returned value back, and a method whose rule does not
' match returns rc unchanged. Rules at the same level run in sequence, so a later match overwrites
' an earlier one. oRule is shared by the whole chain and is re-targeted with SetMainProperties
' before a rule's conditions are tested, while winProps also caches custom-condition results
' between calls.
Partial Public Class GeneratedScript_BillOfMaterials
	Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials
#Region "Generated Script"

	''' <summary>
	''' Gate for rule 82936. It passes only when the Paint Mortise Handle answer is "Yes" and the
	''' Paint answer is "Interior" or one of the two "Yes (...)" choices. A Paint answer of
	''' "Exterior" never passes this gate.
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case267_R82935(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal gaProps As WeltaRia.PKLibrary.GeneratedScript_BillOfMaterials.GrilleAppInfo_WNPIV267, ByVal winProps As WeltaRia.PKLibrary.GeneratedScript_BillOfMaterials.WindowInfo_WNPIV267, ByVal oAttributes As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		' Points oRule at rule 82936 before its condition variables are evaluated, so the
		' condition checks below run under that rule ID.
		oRule.SetMainProperties(82936, 0, 0, 0, 0, 0)

		If (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.AssemblyAttribute, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Interior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV49_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.AssemblyAttribute, winProps.QV49_ColorFinish_PaintMortiseHandleAnswer, RuleSections.Condition, "Color / Finish", "Paint Mortise Handle")) = "Yes") OrElse
			(CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.AssemblyAttribute, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV49_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.AssemblyAttribute, winProps.QV49_ColorFinish_PaintMortiseHandleAnswer, RuleSections.Condition, "Color / Finish", "Paint Mortise Handle")) = "Yes") OrElse
			(CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.AssemblyAttribute, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV49_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.AssemblyAttribute, winProps.QV49_ColorFinish_PaintMortiseHandleAnswer, RuleSections.Condition, "Color / Finish", "Paint Mortise Handle")) = "Yes") Then
			' Only reached when the mortise handle is painted. Otherwise rc goes back to the
			' caller exactly as it came in.
			rc = GetWindowPartInstructionValue_Case267_R82936(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
		End If
		Return rc
	End Function
	''' <summary>
	''' Second gate in the mortise-handle chain. The lock type must be one of the two "Standard w/
	''' ..." backplates and commercial brown must be chosen as either the interior color or the
	''' paint color. Each of the four clauses is one such pairing.
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case267_R82936(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal gaProps As WeltaRia.PKLibrary.GeneratedScript_BillOfMaterials.GrilleAppInfo_WNPIV267, ByVal winProps As WeltaRia.PKLibrary.GeneratedScript_BillOfMaterials.WindowInfo_WNPIV267, ByVal oAttributes As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		oRule.SetMainProperties(82937, 0, 0, 0, 0, 0)

		' For example, Lock Type "Standard w/ ""D"" Backplate" with Paint Color "A-19 gentek
		' commercial brown" matches the third clause. The same lock type with only the exterior
		' color set to brown matches none of the clauses.
		If (CSRuleVariableValue(oRule, New RuleVariable("QV48_Hardware_LockTypeAnswer", RuleVariableTypes.AssemblyAttribute, winProps.QV48_Hardware_LockTypeAnswer, RuleSections.Condition, "Hardware", "Lock Type")) = "Standard w/ Regular Backplate" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV30_ColorFinish_InteriorColorAnswer", RuleVariableTypes.AssemblyAttribute, winProps.QV30_ColorFinish_InteriorColorAnswer, RuleSections.Condition, "Color / Finish", "Interior Color")) = "A-19 gentek commercial brown") OrElse
			(CSRuleVariableValue(oRule, New RuleVariable("QV48_Hardware_LockTypeAnswer", RuleVariableTypes.AssemblyAttribute, winProps.QV48_Hardware_LockTypeAnswer, RuleSections.Condition, "Hardware", "Lock Type")) = "Standard w/ Regular Backplate" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.AssemblyAttribute, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.Condition, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown") OrElse
			(CSRuleVariableValue(oRule, New RuleVariable("QV48_Hardware_LockTypeAnswer", RuleVariableTypes.AssemblyAttribute, winProps.QV48_Hardware_LockTypeAnswer, RuleSections.Condition, "Hardware", "Lock Type")) = "Standard w/ ""D"" Backplate" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.AssemblyAttribute, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.Condition, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown") OrElse
			(CSRuleVariableValue(oRule, New RuleVariable("QV48_Hardware_LockTypeAnswer", RuleVariableTypes.AssemblyAttribute, winProps.QV48_Hardware_LockTypeAnswer, RuleSections.Condition, "Hardware", "Lock Type")) = "Standard w/ ""D"" Backplate" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV30_ColorFinish_InteriorColorAnswer", RuleVariableTypes.AssemblyAttribute, winProps.QV30_ColorFinish_InteriorColorAnswer, RuleSections.Condition, "Color / Finish", "Interior Color")) = "A-19 gentek commercial brown") Then
			' Passes rc on to the terminal rule, which forces the value to "No".
			rc = GetWindowPartInstructionValue_Case267_R82937(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
		End If
		Return rc
	End Function
	''' <summary>
	''' Terminal rule of the mortise-handle chain. It does not call SetMainProperties, so oRule
	''' still carries rule 82937 from the previous step.
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case267_R82937(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal gaProps As WeltaRia.PKLibrary.GeneratedScript_BillOfMaterials.GrilleAppInfo_WNPIV267, ByVal winProps As WeltaRia.PKLibrary.GeneratedScript_BillOfMaterials.WindowInfo_WNPIV267, ByVal oAttributes As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		' This condition is always true, so reaching this method always sets rc.
		If 1 = 1 Then
			rc = "No"
			' The history entry is written under rule ID 82934 and records the standard value "No"
			' as an upsert of the instruction's value.
			AddHistoryLogEntryStandardValueRule(82934, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Upsert, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Value, "No")
		End If
		Return rc
	End Function
	''' <summary>
	''' Entry gate for the part-specific branch. Only parts 499, 495, 501 and 508 continue. For
	''' PartID 500 the method returns rc untouched.
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case267_R72606(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal gaProps As WeltaRia.PKLibrary.GeneratedScript_BillOfMaterials.GrilleAppInfo_WNPIV267, ByVal winProps As WeltaRia.PKLibrary.GeneratedScript_BillOfMaterials.WindowInfo_WNPIV267, ByVal oAttributes As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		If PartID = 499 OrElse
			PartID = 495 OrElse
			PartID = 501 OrElse
			PartID = 508 Then
			rc = GetWindowPartInstructionValue_Case267_R72608(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
		End If
		Return rc
	End Function
	''' <summary>
	''' Runs up to three independent rule groups in a fixed order: exterior row, interior row, then
	''' a series-specific rule. Any of them may replace rc, and the last one that fires decides the
	''' result.
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case267_R72608(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal gaProps As WeltaRia.PKLibrary.GeneratedScript_BillOfMaterials.GrilleAppInfo_WNPIV267, ByVal winProps As WeltaRia.PKLibrary.GeneratedScript_BillOfMaterials.WindowInfo_WNPIV267, ByVal oAttributes As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		' A CFNotSet flag that is still True means the custom condition has not yet been evaluated
		' for this winProps instance. The condition is then evaluated once, and the cached CF
		' value is reused on later calls.
		If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
			winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
			' Clearing the flag after storing the result is what stops CustomCondition from
			' running again for the same winProps. If the flag is not cleared, the condition is
			' re-evaluated on every call.
			winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
		End If
		If winProps.CF_DoesAssemblyNameContainExteriorRow Then
			' The exterior-row rules run first, so their result can still be overwritten by the
			' interior-row and series rules below.
			rc = GetWindowPartInstructionValue_Case267_R72610(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
		End If
		' Cached in the same way as the exterior-row condition, using its own pair of flag and
		' value fields.
		If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
			winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
		End If
		If winProps.CF_DoesAssemblyNameContainInteriorRow Then
			' The interior-row and exterior-row conditions are not exclusive. When both hold, the
			' value from R72611 replaces the one from R72610.
			rc = GetWindowPartInstructionValue_Case267_R72611(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
		End If
		' AndAlso binds tighter than OrElse, so this reads as (495 and series 1) or (501 and
		' series 1). For example, PartID 501 with iSeriesID 1 passes, while PartID 499 with
		' iSeriesID 1 does not.
		If PartID = 495 AndAlso winProps.iSeriesID = 1 OrElse
			PartID = 501 AndAlso winProps.iSeriesID = 1 Then
			rc = GetWindowPartInstructionValue_Case267_R89171(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
		End If
		Return rc
	End Function
	''' <summary>
	''' Exterior-row rules. Two lookup rules may set rc from a color table, and a final
	''' standard-value rule may then override it with "No". The three blocks are evaluated in order.
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case267_R72610(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal gaProps As WeltaRia.PKLibrary.GeneratedScript_BillOfMaterials.GrilleAppInfo_WNPIV267, ByVal winProps As WeltaRia.PKLibrary.GeneratedScript_BillOfMaterials.WindowInfo_WNPIV267, ByVal oAttributes As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		Dim rawValue As String = String.Empty
		' Despite its name, this holds the String answer that is passed as the lookup key.
		Dim integerValue As String = ""
		' Each block re-targets the shared oRule before testing its condition, so the lookup
		' properties and condition checks that follow belong to that rule ID.
		oRule.SetMainProperties(87202, 0, 0, 138, 267, 0)

		' This block covers exterior-only painting and painting with different exterior and
		' interior colors. In both cases the exterior color answer is used.
		If CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.AssemblyAttribute, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Exterior" OrElse
			CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.AssemblyAttribute, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" Then
			oRule.SetLookupProperties(141, 166, "Paint Exterior Color")
			integerValue = CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.AssemblyAttribute, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.Action, "Color / Finish", "Exterior Color"))
			' The table argument "166" matches the second value given to SetLookupProperties just
			' above. The result of the lookup replaces rc directly.
			rawValue = DataAccess.LookupAttribute(integerValue, String.Empty, String.Empty, "166")
			rc = rawValue
			' Logged as a lookup-table rule under 87202 with the lookup label, rather than as a
			' standard value.
			AddHistoryLogEntryLookupTableRule(87202, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Upsert, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Value, "Paint Exterior Color")
		End If
		oRule.SetMainProperties(87203, 0, 0, 138, 267, 0)

		' This block tests a different Paint literal from the first block, so for any single Paint
		' answer at most one of the two lookups runs.
		If CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.AssemblyAttribute, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" Then
			oRule.SetLookupProperties(68, 88, "Paint Color")
			integerValue = CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.AssemblyAttribute, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.Action, "Color / Finish", "Paint Color"))
			' Here the shared paint color is looked up in table "88", which again matches the
			' SetLookupProperties call above.
			rawValue = DataAccess.LookupAttribute(integerValue, String.Empty, String.Empty, "88")
			rc = rawValue
			AddHistoryLogEntryLookupTableRule(87203, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Upsert, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Value, "Paint Color")
		End If
		' This rule runs after both lookups regardless of their outcome, so when it matches it
		' replaces any looked-up color.
		oRule.SetMainProperties(87201, 0, 0, 0, 267, 0)

		' The operator precedence pairs each Complete Door or Half Door clause with its own handle
		' or lock color. For example, Paint "Yes (Exterior and Interior Different)" with Exterior
		' Color "A-23 gentek black" first sets rc through the 166 lookup and then matches the
		' fourth clause here, so rc ends up as "No".
		If CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.AssemblyAttribute, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.Condition, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown" OrElse
			CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.AssemblyAttribute, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.Condition, "Color / Finish", "Paint Color")) = "A-23 gentek black" OrElse
			CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.AssemblyAttribute, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown" OrElse
			CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.AssemblyAttribute, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Color")) = "A-23 gentek black" OrElse
			CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.AssemblyAttribute, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Interior" OrElse
			CSRuleVariableValue(oRule, New RuleVariable("QV51_Frame_CompleteDoorAnswer", RuleVariableTypes.AssemblyAttribute, winProps.QV51_Frame_CompleteDoorAnswer, RuleSections.Condition, "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV52_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.AssemblyAttribute, winProps.QV52_Hardware_LumaExteriorHandleColorAnswer, RuleSections.Condition, "Hardware", "Luma Exterior Handle Color")) = "White" OrElse
			CSRuleVariableValue(oRule, New RuleVariable("QV51_Frame_CompleteDoorAnswer", RuleVariableTypes.AssemblyAttribute, winProps.QV51_Frame_CompleteDoorAnswer, RuleSections.Condition, "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV52_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.AssemblyAttribute, winProps.QV52_Hardware_LumaExteriorHandleColorAnswer, RuleSections.Condition, "Hardware", "Luma Exterior Handle Color")) = "Brown" OrElse
			CSRuleVariableValue(oRule, New RuleVariable("QV51_Frame_CompleteDoorAnswer", RuleVariableTypes.AssemblyAttribute, winProps.QV51_Frame_CompleteDoorAnswer, RuleSections.Condition, "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV52_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.AssemblyAttribute, winProps.QV52_Hardware_LumaExteriorHandleColorAnswer, RuleSections.Condition, "Hardware", "Luma Exterior Handle Color")) = "Black" OrElse
			CSRuleVariableValue(oRule, New RuleVariable("QV51_Frame_CompleteDoorAnswer", RuleVariableTypes.AssemblyAttribute, winProps.QV51_Frame_CompleteDoorAnswer, RuleSections.Condition, "Frame", "Complete Door")) = "Half Door (1 Set of Panel)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.AssemblyAttribute, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Condition, "Hardware", "Lock Color")) = "Luma White" OrElse
			CSRuleVariableValue(oRule, New RuleVariable("QV51_Frame_CompleteDoorAnswer", RuleVariableTypes.AssemblyAttribute, winProps.QV51_Frame_CompleteDoorAnswer, RuleSections.Condition, "Frame", "Complete Door")) = "Half Door (1 Set of Panel)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.AssemblyAttribute, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Condition, "Hardware", "Lock Color")) = "Luma Brown" OrElse
			CSRuleVariableValue(oRule, New RuleVariable("QV51_Frame_CompleteDoorAnswer", RuleVariableTypes.AssemblyAttribute, winProps.QV51_Frame_CompleteDoorAnswer, RuleSections.Condition, "Frame", "Complete Door")) = "Half Door (1 Set of Panel)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.AssemblyAttribute, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Condition, "Hardware", "Lock Color")) = "Luma Black" Then
			rc = "No"
			' Recorded as a standard-value rule under 87201, matching the rule ID set on oRule for
			' this block.
			AddHistoryLogEntryStandardValueRule(87201, rc, AssemblyID, InstructionID, PartID, -1, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions.Upsert, WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets.Value, "No")
		End If
		' Returns either the last value assigned by one of the three blocks or, if none matched,
		' the rc that was passed in.
		Return rc
	End Function
#End Region
End Class
