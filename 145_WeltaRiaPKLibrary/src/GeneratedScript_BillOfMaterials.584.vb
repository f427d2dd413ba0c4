' Works out the string value of one window part instruction by running a chain of rule functions.
' Each function takes the current result rc, may overwrite it, and returns it, so a later matching
' rule replaces an earlier one. Before each condition, oRule.SetMainProperties is called so the
' answer checks via CSRuleVariableValue run under that rule. A value comes from a fixed string,
' from DataAccess.LookupAttribute on a chosen answer, or from a custom function, and every
' assignment is followed by an AddHistoryLogEntry call. Custom condition results are cached on
' winProps behind CFNotSet flags, so later rules reuse them.
Imports ZALDETIA.DataObjects
Imports WeltaRia.VSAPKLibrary
Imports ZALDETIA.PKLibrary.CPartsList


Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

	''' <summary>
	''' Runs three rules in a fixed order, each of which may replace rc: a lookup of the interior
	''' colour, a lookup of the paint colour, then a "No" override.
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case267_R72611(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		' If no condition matches, rc is returned exactly as received.
		Dim sValue As String = String.Empty
		Dim sAnswer As String = ""
		' Matches when Paint is "Interior" or "Yes (Exterior and Interior Different)".
		' SetMainProperties is joined to the If with a colon so the rule is configured before its
		' condition is evaluated.
		oRule.SetMainProperties(87205, 0, 0, 138, 267, 0) : If (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Interior") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)") Then
			' The second number, 89, is the same attribute key passed to LookupAttribute below.
			oRule.SetLookupProperties(69, 89, "Paint Interior Color")
			sAnswer = CSRuleVariableValue(oRule, New RuleVariable("QV30_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV30_ColorFinish_InteriorColorAnswer, RuleSections.Value, "Color / Finish", "Interior Color"))
			' Uses the customer's interior colour answer as the key into attribute "89". The
			' result replaces rc without any further check.
			sValue = DataAccess.LookupAttribute(sAnswer, String.Empty, String.Empty, "89")
			rc = sValue
			AddHistoryLogEntryLookupTableRule(87205, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "Paint Interior Color")
		End If
		' Matches only "Yes (Exterior and Interior Same)". This excludes the two answers of the
		' previous rule, so at most one of the two lookups runs.
		oRule.SetMainProperties(87206, 0, 0, 138, 267, 0) : If (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)") Then
			oRule.SetLookupProperties(68, 88, "Paint Color")
			sAnswer = CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.Value, "Color / Finish", "Paint Color"))
			sValue = DataAccess.LookupAttribute(sAnswer, String.Empty, String.Empty, "88")
			rc = sValue
			AddHistoryLogEntryLookupTableRule(87206, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "Paint Color")
		End If
		' Any one branch forces "No". The branches are: paint or interior colour A-19 or A-23,
		' Paint "Exterior", a complete door with a White, Brown or Black interior handle, or a
		' half door with a Luma White, Brown or Black lock. Example: Paint "Interior" with
		' interior colour "A-23 gentek black" first gets the attribute 89 lookup, then this rule
		' overwrites it with "No".
		oRule.SetMainProperties(87207, 0, 0, 0, 267, 0) : If (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.Condition, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.Condition, "Color / Finish", "Paint Color")) = "A-23 gentek black") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV30_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV30_ColorFinish_InteriorColorAnswer, RuleSections.Condition, "Color / Finish", "Interior Color")) = "A-19 gentek commercial brown") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV30_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV30_ColorFinish_InteriorColorAnswer, RuleSections.Condition, "Color / Finish", "Interior Color")) = "A-23 gentek black") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Exterior") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV51_Frame_CompleteDoorAnswer", RuleVariableTypes.Answer, winProps.QV51_Frame_CompleteDoorAnswer, RuleSections.Condition, "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV53_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Answer, winProps.QV53_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Condition, "Hardware", "Luma Interior Handle Color")) = "White") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV51_Frame_CompleteDoorAnswer", RuleVariableTypes.Answer, winProps.QV51_Frame_CompleteDoorAnswer, RuleSections.Condition, "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV53_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Answer, winProps.QV53_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Condition, "Hardware", "Luma Interior Handle Color")) = "Brown") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV51_Frame_CompleteDoorAnswer", RuleVariableTypes.Answer, winProps.QV51_Frame_CompleteDoorAnswer, RuleSections.Condition, "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV53_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Answer, winProps.QV53_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Condition, "Hardware", "Luma Interior Handle Color")) = "Black") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV51_Frame_CompleteDoorAnswer", RuleVariableTypes.Answer, winProps.QV51_Frame_CompleteDoorAnswer, RuleSections.Condition, "Frame", "Complete Door")) = "Half Door (1 Set of Panel)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Condition, "Hardware", "Lock Color")) = "Luma White") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV51_Frame_CompleteDoorAnswer", RuleVariableTypes.Answer, winProps.QV51_Frame_CompleteDoorAnswer, RuleSections.Condition, "Frame", "Complete Door")) = "Half Door (1 Set of Panel)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Condition, "Hardware", "Lock Color")) = "Luma Brown") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV51_Frame_CompleteDoorAnswer", RuleVariableTypes.Answer, winProps.QV51_Frame_CompleteDoorAnswer, RuleSections.Condition, "Frame", "Complete Door")) = "Half Door (1 Set of Panel)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.Answer, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Condition, "Hardware", "Lock Color")) = "Luma Black") Then
			' Runs last, so "No" wins over either lookup result above.
			sValue = "No"
			rc = sValue
			AddHistoryLogEntryStandardValueRule(87207, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "No")
		End If
		Return rc
	End Function

	''' <summary>
	''' Has no condition, so any incoming rc is always discarded and replaced by "No".
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case267_R89171(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sValue As String = String.Empty
		If True Then
			sValue = "No"
			rc = sValue
			' The rule id logged here (89170) is the one the history records, not the number in
			' the function name.
			AddHistoryLogEntryStandardValueRule(89170, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "No")
		End If
		Return rc
	End Function

	''' <summary>
	''' Applies a custom override value only for tall Cream White #137 units that also pass the
	''' HasPaintedOverride custom condition.
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case267_R73955(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sValue As String = String.Empty
		' Example: a frame height of 83 passes and 82 fails. If either test fails, rc is returned
		' unchanged and the custom condition is not evaluated.
		oRule.SetMainProperties(73954, 0, 0, 0, 267, 0) : If (winProps.DV54_FrameHeightValue >= 83) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV16_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, winProps.QV16_BaseColor_BaseColorAnswer, RuleSections.Condition, "Base Color", "Base Color")) = "Cream White #137") Then
			' Lazy cache: the custom condition is evaluated only the first time for this winProps.
			' Clearing the NotSet flag makes every later rule sharing winProps reuse the stored
			' result.
			If winProps.CFNotSet_HasPaintedOverride Then : winProps.CF_HasPaintedOverride = CustomCondition("HasPaintedOverride", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_HasPaintedOverride = False : End If
			If winProps.CF_HasPaintedOverride Then
				' The override value is whatever the "OverloadPaintInstruction" custom function
				' returns, and it is logged under the same rule id 73954.
				sValue = CustomBOMValue("OverloadPaintInstruction", New CustomBOMValueParam(oAttributes))
				rc = sValue
				AddHistoryLogEntryCustomFunctionRule(73954, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "OverloadPaintInstruction")
			End If
		End If
		Return rc
	End Function

	''' <summary>
	''' Dispatcher with no value of its own. It routes to one of two rule groups depending on the
	''' Paint answer.
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case267_R86326(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		' Paint "No" or "Interior" sends control to R86327, which handles the Cream White #137
		' case.
		oRule.SetMainProperties(86327, 0, 0, 0, 0, 0) : If (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "No") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Interior") Then : rc = GetWindowPartInstructionValue_Case267_R86327(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes) : End If
		' The exact complement of the previous test. For any Paint answer, exactly one of R86327
		' or R86329 runs, and rc flows through only that one.
		oRule.SetMainProperties(86329, 0, 0, 0, 0, 0) : If (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) <> "No") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) <> "Interior") Then : rc = GetWindowPartInstructionValue_Case267_R86329(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes) : End If

		Return rc
	End Function

	''' <summary>
	''' Sets "Paint-W137" only when the base colour is "Cream White #137". Otherwise rc passes
	''' through unchanged.
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case267_R86327(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sValue As String = String.Empty
		oRule.SetMainProperties(86325, 0, 0, 0, 267, 0) : If (CSRuleVariableValue(oRule, New RuleVariable("QV16_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, winProps.QV16_BaseColor_BaseColorAnswer, RuleSections.Condition, "Base Color", "Base Color")) = "Cream White #137") Then
			sValue = "Paint-W137"
			rc = sValue
			AddHistoryLogEntryStandardValueRule(86325, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "Paint-W137")
		End If
		Return rc
	End Function

	''' <summary>
	''' Handles painted units (Paint not "No" or "Interior"). It runs up to three rules in order,
	''' and the last one can override the lookups before it.
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case267_R86329(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sValue As String = String.Empty
		Dim sAnswer As String = ""
		' Same-colour painting: the paint colour answer is looked up in attribute "88", matching
		' the 88 passed to SetLookupProperties.
		oRule.SetMainProperties(86328, 0, 0, 0, 267, 0) : If (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)") Then
			oRule.SetLookupProperties(68, 88, "Paint Color")
			sAnswer = CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.Value, "Color / Finish", "Paint Color"))
			sValue = DataAccess.LookupAttribute(sAnswer, String.Empty, String.Empty, "88")
			rc = sValue
			AddHistoryLogEntryLookupTableRule(86328, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "Paint Color")
		End If
		' Exterior-only or different colours: the exterior colour answer is looked up in attribute
		' "166" instead. This condition excludes the previous one, so only one lookup runs.
		oRule.SetMainProperties(86330, 0, 0, 0, 267, 0) : If (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Exterior") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)") Then
			oRule.SetLookupProperties(141, 166, "Paint Exterior Color")
			sAnswer = CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.Value, "Color / Finish", "Exterior Color"))
			sValue = DataAccess.LookupAttribute(sAnswer, String.Empty, String.Empty, "166")
			rc = sValue
			AddHistoryLogEntryLookupTableRule(86330, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "Paint Exterior Color")
		End If
		' If the exterior colour or the paint colour is White #141, A-19, A-23 or A-33, the result
		' becomes "No" even after a lookup. Example: Paint "Yes (Exterior and Interior Same)" with
		' paint colour "White #141" first gets the attribute 88 lookup, then "No".
		oRule.SetMainProperties(86331, 0, 0, 0, 267, 0) : If (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Color")) = "White #141") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Color")) = "A-23 gentek black") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.Condition, "Color / Finish", "Exterior Color")) = "A-33 gentek slate") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.Condition, "Color / Finish", "Paint Color")) = "White #141") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.Condition, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.Condition, "Color / Finish", "Paint Color")) = "A-23 gentek black") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.Condition, "Color / Finish", "Paint Color")) = "A-33 gentek slate") Then
			sValue = "No"
			rc = sValue
			AddHistoryLogEntryStandardValueRule(86331, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "No")
		End If
		Return rc
	End Function

	''' <summary>
	''' Evaluates two conditions in order. The first is "Aluminum Capped Outside" exterior material
	''' combined with series 19 or 24, and it leads to R90087. The second is series 19 or 24
	''' regardless of material, and it leads to R88129. Both act on the same rc.
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case267_R88128(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim bCondition As Boolean
		' Zeroed main properties are set once here and cover all the material checks in this
		' function.
		oRule.SetMainProperties(90087, 0, 0, 0, 0, 0)
		' First half of (material AND series 19). The custom condition below is evaluated only
		' when the material already matches.
		bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_ExteriorFrameMaterialAnswer, RuleSections.Condition, "Frame", "Exterior Frame Material")) = "Aluminum Capped Outside")
		If bCondition Then
			' Same lazy cache pattern as elsewhere: IsMainUnitSeriesID(19) is computed at most
			' once per winProps.
			If winProps.CFNotSet_IsMainUnitSeriesID19 Then : winProps.CF_IsMainUnitSeriesID19 = CustomCondition("IsMainUnitSeriesID(19)", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_IsMainUnitSeriesID19 = False : End If
			bCondition = winProps.CF_IsMainUnitSeriesID19
		End If
		' OR fallback: if the material/series 19 test failed, the material is checked again, this
		' time paired with series 24. Overall this gives material AND (19 OR 24).
		If Not bCondition Then
			bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_ExteriorFrameMaterialAnswer, RuleSections.Condition, "Frame", "Exterior Frame Material")) = "Aluminum Capped Outside")
			If bCondition Then
				If winProps.CFNotSet_IsMainUnitSeriesID24 Then : winProps.CF_IsMainUnitSeriesID24 = CustomCondition("IsMainUnitSeriesID(24)", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_IsMainUnitSeriesID24 = False : End If
				bCondition = winProps.CF_IsMainUnitSeriesID24
			End If
		End If
		' R90087 runs before R88129, so R88129 receives and may overwrite whatever R90087
		' produced.
		If bCondition Then : rc = GetWindowPartInstructionValue_Case267_R90087(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes) : End If
		' Needed here because the series 19 result is still unset when the material check above
		' failed. In that case this is the first evaluation.
		If winProps.CFNotSet_IsMainUnitSeriesID19 Then : winProps.CF_IsMainUnitSeriesID19 = CustomCondition("IsMainUnitSeriesID(19)", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_IsMainUnitSeriesID19 = False : End If
		' This second test ignores the material. Example: series 24 with a different frame
		' material skips R90087 but still reaches R88129.
		bCondition = winProps.CF_IsMainUnitSeriesID19
		' Series 24 is evaluated only when series 19 is false, mirroring OrElse short-circuiting.
		If Not bCondition Then
			If winProps.CFNotSet_IsMainUnitSeriesID24 Then : winProps.CF_IsMainUnitSeriesID24 = CustomCondition("IsMainUnitSeriesID(24)", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_IsMainUnitSeriesID24 = False : End If
			bCondition = winProps.CF_IsMainUnitSeriesID24
		End If
		If bCondition Then : rc = GetWindowPartInstructionValue_Case267_R88129(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes) : End If
		Return rc
	End Function

	''' <summary>
	''' Gate on AssemblyID. Only assemblies 80, 125, 124 and 79 reach R90088, and for any other id
	''' rc passes through.
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case267_R90087(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		If AssemblyID = 80 OrElse AssemblyID = 125 OrElse AssemblyID = 124 OrElse AssemblyID = 79 Then : rc = GetWindowPartInstructionValue_Case267_R90088(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes) : End If
		Return rc
	End Function

	''' <summary>
	''' Sets "No" for part 198 or part 94 when the Paint answer is "No".
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case267_R90088(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sValue As String = String.Empty
		' In VB, AndAlso binds tighter than OrElse, so this reads as (PartID 198 AndAlso Paint
		' "No") OrElse (PartID 94 AndAlso Paint "No"). Example: part 94 with Paint "Exterior"
		' fails both groups and leaves rc unchanged.
		oRule.SetMainProperties(90086, 0, 0, 0, 267, 0) : If (PartID = 198) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "No") OrElse (PartID = 94) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "No") Then
			' Assignment, result and history entry are joined on one line but still run in order,
			' so the logged value is the new rc.
			sValue = "No" : rc = sValue : AddHistoryLogEntryStandardValueRule(90086, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "No")
		End If
		Return rc
	End Function

End Class
