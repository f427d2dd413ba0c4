' Implements per-rule value steps for window case 725, in which a measurement held as a string
' `rc` is built up or adjusted by adding and subtracting fixed or looked-up amounts. Each step
' runs only when its condition holds. Conditions mix swing-orientation answers with named custom
' conditions that are evaluated once per `winProps` and cached there, so every method sharing the
' same `winProps` reuses earlier results. Each arithmetic step parses `rc` and the operand with
' `FormatAsSingle`, writes the result back through `SingleToString`, and always records a history
' entry tagged with the step's rule number. `R64652` may delegate to `R64653`, and each method
' returns the updated `rc` for the caller to chain.
Option Strict Off
Option Explicit On

Imports System.Math
Imports ZALDETIA.DataDictionary
Imports ZALDETIA.Debug
Imports ZALDETIA.Debug.PK
Imports WeltaRia
Imports ZALDETIA.Language

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials
	
	''' <summary>
	''' Adjusts the incoming `rc` through six independent conditional steps: rules 64626 to 64631,
	''' applied in that order. Each step works on the output of the one before. For example, with
	''' `rc` "30" and only the 64627 and 64631 conditions true, 30 + .125 = 30.125, then 30.125 −
	''' .625 = 29.5.
	''' </summary>
	Private Function GetWindowInstructionValue_Case725_R64645(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
					ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV725, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		
		Dim sResult As String = String.Empty
		Dim sngResult As Single = 0
		Dim sngValue As Single = 0
		' Lazy cache: the `CFNotSet_` flag is cleared after the first `CustomCondition` call, so
		' later reads in this or any other method taking the same `winProps` reuse the stored
		' result instead of re-evaluating.
		If winProps.CFNotSet_A11I519Csa Then
			winProps.CF_A11I519Csa = CustomCondition("A11I519Csa", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_A11I519Csa = False
		End If
		Dim bCondition As Boolean = winProps.CF_A11I519Csa
		If bCondition Then
			If winProps.CFNotSet_A11I520Cac Then
				winProps.CF_A11I520Cac = CustomCondition("A11I520Cac", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I520Cac = False
			End If
			bCondition = winProps.CF_A11I520Cac
		End If
		' The combined test is (`A11I519Csa` and `A11I520Cac`) or (`A11I520Csa` and `A11I519Cac`).
		' Short-circuiting means `A11I520Cac` is only evaluated here when `A11I519Csa` is true, so
		' some caches may still be unset afterwards.
		If Not bCondition Then
			If winProps.CFNotSet_A11I520Csa Then
				winProps.CF_A11I520Csa = CustomCondition("A11I520Csa", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I520Csa = False
			End If
			bCondition = winProps.CF_A11I520Csa
			If bCondition Then
				If winProps.CFNotSet_A11I519Cac Then
					winProps.CF_A11I519Cac = CustomCondition("A11I519Cac", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I519Cac = False
				End If
				bCondition = winProps.CF_A11I519Cac
			End If
		End If
		If bCondition Then
			' The operand here is fetched from another assembly's instruction rather than being a
			' constant, so it may be empty or non-numeric.
			sResult = GetOtherAssemblyInstructionValue(oAttributes, "Unit", "Panel2Width")
			' Shared step pattern: if both strings parse, the sum replaces `rc`. If `rc` parses
			' but the operand does not, the operand replaces `rc` outright. If `rc` is empty, an
			' error text naming the rule and verb is stored. A non-empty, non-numeric `rc` passes
			' through unchanged.
			If FormatAsSingle(rc, sngResult) Then
				If FormatAsSingle(sResult, sngValue) Then
					sngResult += sngValue
					rc = SingleToString(sngResult)
				Else
					rc = sResult
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "64626", "add to")
			End If
			' The history entry is written whether or not the arithmetic succeeded, so it records
			' whatever `rc` ended up holding, including error text.
			AddHistoryLogEntryVirtualFunctionRule(64626, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eAddToRight, BomHistoryTargets.eQuestion, "Get Other Assembly Instruction Value", "Unit", "Panel2Width")
		End If
		' Rule 64627 adds .125 whenever `A11I520Cac` holds, independent of the previous step.
		If winProps.CFNotSet_A11I520Cac Then
			winProps.CF_A11I520Cac = CustomCondition("A11I520Cac", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_A11I520Cac = False
		End If
		bCondition = winProps.CF_A11I520Cac
		If bCondition Then
			sResult = ".125"
			If FormatAsSingle(rc, sngResult) Then
				If FormatAsSingle(sResult, sngValue) Then
					sngResult += sngValue
					rc = SingleToString(sngResult)
				Else
					rc = sResult
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "64627", "add to")
			End If
			AddHistoryLogEntryStandardValueRule(64627, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eAddToRight, BomHistoryTargets.eQuestion, ".125")
		End If
		' Sets rule 64628 as the main properties of `oRule` before the swing-orientation lookups
		' below, which receive `oRule` when reading the question answer.
		oRule.SetMainProperties(64628, 0, 725, 0, 0, 0)
		' First of four alternatives, all required together: Inswing, `A11I519Csa`, `A11I520Csl`,
		' `A11I520Cac` and `IsHingedOnRightSL`. The answer lookup is not cached, so it is repeated
		' for each alternative.
		bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.eQuestionAnswer, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.eQuestions, "Unit Type", "Swing Orientation")) = "Inswing")
		If bCondition Then
			If winProps.CFNotSet_A11I519Csa Then
				winProps.CF_A11I519Csa = CustomCondition("A11I519Csa", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I519Csa = False
			End If
			bCondition = winProps.CF_A11I519Csa
		End If
		If bCondition Then
			If winProps.CFNotSet_A11I520Csl Then
				winProps.CF_A11I520Csl = CustomCondition("A11I520Csl", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I520Csl = False
			End If
			bCondition = winProps.CF_A11I520Csl
		End If
		If bCondition Then
			If winProps.CFNotSet_A11I520Cac Then
				winProps.CF_A11I520Cac = CustomCondition("A11I520Cac", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I520Cac = False
			End If
			bCondition = winProps.CF_A11I520Cac
		End If
		If bCondition Then
			If winProps.CFNotSet_IsHingedOnRightSL Then
				winProps.CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_IsHingedOnRightSL = False
			End If
			bCondition = winProps.CF_IsHingedOnRightSL
		End If
		' Second alternative: Inswing with `A11I520Csa`, `A11I520Csl`, `A11I519Cac` and
		' `IsHingedOnRightSL`. This mirrors the first alternative with the 519 and 520 roles for
		' Csa and Cac swapped.
		If Not bCondition Then
			bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.eQuestionAnswer, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.eQuestions, "Unit Type", "Swing Orientation")) = "Inswing")
			If bCondition Then
				If winProps.CFNotSet_A11I520Csa Then
					winProps.CF_A11I520Csa = CustomCondition("A11I520Csa", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I520Csa = False
				End If
				bCondition = winProps.CF_A11I520Csa
			End If
			If bCondition Then
				If winProps.CFNotSet_A11I520Csl Then
					winProps.CF_A11I520Csl = CustomCondition("A11I520Csl", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I520Csl = False
				End If
				bCondition = winProps.CF_A11I520Csl
			End If
			If bCondition Then
				If winProps.CFNotSet_A11I519Cac Then
					winProps.CF_A11I519Cac = CustomCondition("A11I519Cac", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I519Cac = False
				End If
				bCondition = winProps.CF_A11I519Cac
			End If
			If bCondition Then
				If winProps.CFNotSet_IsHingedOnRightSL Then
					winProps.CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_IsHingedOnRightSL = False
				End If
				bCondition = winProps.CF_IsHingedOnRightSL
			End If
		End If
		' Third alternative: Outswing with `A11I519Csa`, `A11I520Csl`, `A11I520Cac` and
		' `IsHingedOnLeftSL`.
		If Not bCondition Then
			bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.eQuestionAnswer, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.eQuestions, "Unit Type", "Swing Orientation")) = "Outswing")
			If bCondition Then
				If winProps.CFNotSet_A11I519Csa Then
					winProps.CF_A11I519Csa = CustomCondition("A11I519Csa", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I519Csa = False
				End If
				bCondition = winProps.CF_A11I519Csa
			End If
			If bCondition Then
				If winProps.CFNotSet_A11I520Csl Then
					winProps.CF_A11I520Csl = CustomCondition("A11I520Csl", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I520Csl = False
				End If
				bCondition = winProps.CF_A11I520Csl
			End If
			If bCondition Then
				If winProps.CFNotSet_A11I520Cac Then
					winProps.CF_A11I520Cac = CustomCondition("A11I520Cac", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I520Cac = False
				End If
				bCondition = winProps.CF_A11I520Cac
			End If
			If bCondition Then
				If winProps.CFNotSet_IsHingedOnLeftSL Then
					winProps.CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_IsHingedOnLeftSL = False
				End If
				bCondition = winProps.CF_IsHingedOnLeftSL
			End If
		End If
		' Fourth alternative: Outswing with `A11I520Csa`, `A11I520Csl`, `A11I519Cac` and
		' `IsHingedOnLeftSL`. If any of the four alternatives matched, rule 64628 adds .125 once.
		If Not bCondition Then
			bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.eQuestionAnswer, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.eQuestions, "Unit Type", "Swing Orientation")) = "Outswing")
			If bCondition Then
				If winProps.CFNotSet_A11I520Csa Then
					winProps.CF_A11I520Csa = CustomCondition("A11I520Csa", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I520Csa = False
				End If
				bCondition = winProps.CF_A11I520Csa
			End If
			If bCondition Then
				If winProps.CFNotSet_A11I520Csl Then
					winProps.CF_A11I520Csl = CustomCondition("A11I520Csl", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I520Csl = False
				End If
				bCondition = winProps.CF_A11I520Csl
			End If
			If bCondition Then
				If winProps.CFNotSet_A11I519Cac Then
					winProps.CF_A11I519Cac = CustomCondition("A11I519Cac", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I519Cac = False
				End If
				bCondition = winProps.CF_A11I519Cac
			End If
			If bCondition Then
				If winProps.CFNotSet_IsHingedOnLeftSL Then
					winProps.CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_IsHingedOnLeftSL = False
				End If
				bCondition = winProps.CF_IsHingedOnLeftSL
			End If
		End If
		If bCondition Then
			sResult = ".125"
			If FormatAsSingle(rc, sngResult) Then
				If FormatAsSingle(sResult, sngValue) Then
					sngResult += sngValue
					rc = SingleToString(sngResult)
				Else
					rc = sResult
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "64628", "add to")
			End If
			AddHistoryLogEntryStandardValueRule(64628, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eAddToRight, BomHistoryTargets.eQuestion, ".125")
		End If
		' Rule 64629's test is (`A11I520Csa` and not `A11I520Csl`) or (not `A11I520Csl` and
		' `A11I520Cac`) or `A11I520Cdr`. Each later clause is tried only if the earlier ones
		' failed.
		If winProps.CFNotSet_A11I520Csa Then
			winProps.CF_A11I520Csa = CustomCondition("A11I520Csa", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_A11I520Csa = False
		End If
		bCondition = winProps.CF_A11I520Csa
		If bCondition Then
			If winProps.CFNotSet_A11I520Csl Then
				winProps.CF_A11I520Csl = CustomCondition("A11I520Csl", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I520Csl = False
			End If
			bCondition = Not winProps.CF_A11I520Csl
		End If
		If Not bCondition Then
			If winProps.CFNotSet_A11I520Csl Then
				winProps.CF_A11I520Csl = CustomCondition("A11I520Csl", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I520Csl = False
			End If
			bCondition = Not winProps.CF_A11I520Csl
			If bCondition Then
				If winProps.CFNotSet_A11I520Cac Then
					winProps.CF_A11I520Cac = CustomCondition("A11I520Cac", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I520Cac = False
				End If
				bCondition = winProps.CF_A11I520Cac
			End If
		End If
		If Not bCondition Then
			If winProps.CFNotSet_A11I520Cdr Then
				winProps.CF_A11I520Cdr = CustomCondition("A11I520Cdr", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I520Cdr = False
			End If
			bCondition = winProps.CF_A11I520Cdr
		End If
		If bCondition Then
			sResult = ".125"
			If FormatAsSingle(rc, sngResult) Then
				If FormatAsSingle(sResult, sngValue) Then
					sngResult += sngValue
					rc = SingleToString(sngResult)
				Else
					rc = sResult
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "64629", "add to")
			End If
			AddHistoryLogEntryStandardValueRule(64629, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eAddToRight, BomHistoryTargets.eQuestion, ".125")
		End If
		' Rule 64630 subtracts 0.6875 when `A11I482Cas` is false and `ICAP482` is true.
		If winProps.CFNotSet_A11I482Cas Then
			winProps.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_A11I482Cas = False
		End If
		bCondition = Not winProps.CF_A11I482Cas
		If bCondition Then
			If winProps.CFNotSet_ICAP482 Then
				winProps.CF_ICAP482 = CustomCondition("ICAP482", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_ICAP482 = False
			End If
			bCondition = winProps.CF_ICAP482
		End If
		If bCondition Then
			sResult = "0.6875"
			If FormatAsSingle(rc, sngResult) Then
				If FormatAsSingle(sResult, sngValue) Then
					sngResult -= sngValue
					rc = SingleToString(sngResult)
				Else
					rc = sResult
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "64630", "subtract from")
			End If
			AddHistoryLogEntryStandardValueRule(64630, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eSubtractToRight, BomHistoryTargets.eQuestion, "0.6875")
		End If
		' Rule 64631 subtracts 0.625 whenever `A11I517C2` holds. It is the last step, so it always
		' acts on the accumulated result of rules 64626 to 64630.
		If winProps.CFNotSet_A11I517C2 Then
			winProps.CF_A11I517C2 = CustomCondition("A11I517C2", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_A11I517C2 = False
		End If
		bCondition = winProps.CF_A11I517C2
		If bCondition Then
			sResult = "0.625"
			If FormatAsSingle(rc, sngResult) Then
				If FormatAsSingle(sResult, sngValue) Then
					sngResult -= sngValue
					rc = SingleToString(sngResult)
				Else
					rc = sResult
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "64631", "subtract from")
			End If
			AddHistoryLogEntryStandardValueRule(64631, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eSubtractToRight, BomHistoryTargets.eQuestion, "0.625")
		End If
		Return rc
	End Function
	
	''' <summary>
	''' Applies one of two mutually exclusive branches. When both `A11I481Cfx` and `ICAP481` hold,
	''' it delegates to `R64653`. Otherwise it subtracts .0625 under rule 64633.
	''' </summary>
	Private Function GetWindowInstructionValue_Case725_R64652(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
					ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV725, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		
		Dim sResult As String = String.Empty
		Dim sngResult As Single = 0
		Dim sngValue As Single = 0
		If winProps.CFNotSet_A11I481Cfx Then
			winProps.CF_A11I481Cfx = CustomCondition("A11I481Cfx", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_A11I481Cfx = False
		End If
		Dim bCondition As Boolean = winProps.CF_A11I481Cfx
		If bCondition Then
			If winProps.CFNotSet_ICAP481 Then
				winProps.CF_ICAP481 = CustomCondition("ICAP481", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_ICAP481 = False
			End If
			bCondition = winProps.CF_ICAP481
		End If
		If bCondition Then
			' `rc` is replaced by the delegate's return value, so the later step works on that
			' result.
			rc = GetWindowInstructionValue_Case725_R64653(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
		End If
		If winProps.CFNotSet_ICAP481 Then
			winProps.CF_ICAP481 = CustomCondition("ICAP481", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_ICAP481 = False
		End If
		' The test computes not `ICAP481` or not `A11I481Cfx`, which is the exact negation of the
		' earlier condition. This is why exactly one of the two branches runs on any call.
		bCondition = Not winProps.CF_ICAP481
		If Not bCondition Then
			If winProps.CFNotSet_A11I481Cfx Then
				winProps.CF_A11I481Cfx = CustomCondition("A11I481Cfx", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I481Cfx = False
			End If
			bCondition = Not winProps.CF_A11I481Cfx
		End If
		If bCondition Then
			' Example: `rc` "12" becomes 12 − .0625 = 11.9375, logged under rule 64633.
			sResult = ".0625"
			If FormatAsSingle(rc, sngResult) Then
				If FormatAsSingle(sResult, sngValue) Then
					sngResult -= sngValue
					rc = SingleToString(sngResult)
				Else
					rc = sResult
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "64633", "subtract from")
			End If
			AddHistoryLogEntryStandardValueRule(64633, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eSubtractToRight, BomHistoryTargets.eQuestion, ".0625")
		End If
		Return rc
	End Function
	
	''' <summary>
	''' Unconditionally subtracts "0" under rule 64632. A numeric `rc` keeps its value but is
	''' rewritten through `SingleToString`, an empty `rc` becomes the error text, and the step is
	''' always logged.
	''' </summary>
	Private Function GetWindowInstructionValue_Case725_R64653(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
					ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV725, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		
		Dim sResult As String = String.Empty
		Dim sngResult As Single = 0
		Dim sngValue As Single = 0
		Dim bCondition As Boolean = True
		If bCondition Then
			sResult = "0"
			If FormatAsSingle(rc, sngResult) Then
				If FormatAsSingle(sResult, sngValue) Then
					sngResult -= sngValue
					rc = SingleToString(sngResult)
				Else
					rc = sResult
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "64632", "subtract from")
			End If
			AddHistoryLogEntryStandardValueRule(64632, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eSubtractToRight, BomHistoryTargets.eQuestion, "0")
		End If
		Return rc
	End Function
	
	''' <summary>
	''' Ignores the incoming `rc`, starting instead from the window's Panel Width. It applies rules
	''' 64654 to 64661 in sequence: two deductions, up to three conditional .125 additions, then the
	''' same two deductions again.
	''' </summary>
	Private Function GetWindowInstructionValue_Case725_R64663(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
					ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV725, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		
		Dim sResult As String = String.Empty
		Dim sngResult As Single = 0
		Dim sngValue As Single = 0
		Dim bCondition As Boolean = True
		If bCondition Then
			sResult = GetWindowDimensionValue(oAttributes, "Panel Width")
			' `rc` is overwritten here, so any value passed in is discarded; the set is logged as
			' its own rule, 64654.
			rc = sResult
			AddHistoryLogEntryVirtualFunctionRule(64654, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eSetValue, BomHistoryTargets.eQuestion, "Get Dimension Value (Window)", "Panel Width")
			' Example: a Panel Width of "36" gives 36 − .0625 = 35.9375, then 35.9375 − .522 ≈
			' 35.4155. Single precision may not hold .522 exactly.
			sResult = ".0625"
			If FormatAsSingle(rc, sngResult) Then
				If FormatAsSingle(sResult, sngValue) Then
					sngResult -= sngValue
					rc = SingleToString(sngResult)
				Else
					rc = sResult
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "64655", "subtract from")
			End If
			AddHistoryLogEntryStandardValueRule(64655, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eSubtractToRight, BomHistoryTargets.eQuestion, ".0625")
			sResult = ".522"
			If FormatAsSingle(rc, sngResult) Then
				If FormatAsSingle(sResult, sngValue) Then
					sngResult -= sngValue
					rc = SingleToString(sngResult)
				Else
					rc = sResult
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "64656", "subtract from")
			End If
			AddHistoryLogEntryStandardValueRule(64656, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eSubtractToRight, BomHistoryTargets.eQuestion, ".522")
		End If
		' Sets rule 64657 as the main properties of `oRule` before its swing-orientation lookups.
		oRule.SetMainProperties(64657, 0, 725, 0, 0, 0)
		' Rule 64657's test is (Inswing and `A11I519Csl` and `IsHingedOnLeftSL`) or (Outswing and
		' `A11I519Csl` and `IsHingedOnRightSL`). The hinge sides are opposite to those used in
		' `R64645`.
		bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.eQuestionAnswer, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.eQuestions, "Unit Type", "Swing Orientation")) = "Inswing")
		If bCondition Then
			If winProps.CFNotSet_A11I519Csl Then
				winProps.CF_A11I519Csl = CustomCondition("A11I519Csl", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I519Csl = False
			End If
			bCondition = winProps.CF_A11I519Csl
		End If
		If bCondition Then
			If winProps.CFNotSet_IsHingedOnLeftSL Then
				winProps.CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_IsHingedOnLeftSL = False
			End If
			bCondition = winProps.CF_IsHingedOnLeftSL
		End If
		If Not bCondition Then
			bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.eQuestionAnswer, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.eQuestions, "Unit Type", "Swing Orientation")) = "Outswing")
			If bCondition Then
				If winProps.CFNotSet_A11I519Csl Then
					winProps.CF_A11I519Csl = CustomCondition("A11I519Csl", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I519Csl = False
				End If
				bCondition = winProps.CF_A11I519Csl
			End If
			If bCondition Then
				If winProps.CFNotSet_IsHingedOnRightSL Then
					winProps.CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_IsHingedOnRightSL = False
				End If
				bCondition = winProps.CF_IsHingedOnRightSL
			End If
		End If
		If bCondition Then
			sResult = ".125"
			If FormatAsSingle(rc, sngResult) Then
				If FormatAsSingle(sResult, sngValue) Then
					sngResult += sngValue
					rc = SingleToString(sngResult)
				Else
					rc = sResult
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "64657", "add to")
			End If
			AddHistoryLogEntryStandardValueRule(64657, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eAddToRight, BomHistoryTargets.eQuestion, ".125")
		End If
		' Rule 64658's test is (`A11I519Csa` and not `A11I519Csl`) or (not `A11I519Csl` and
		' `A11I519Cac`), using the 519 counterparts of rule 64629's first two clauses.
		If winProps.CFNotSet_A11I519Csa Then
			winProps.CF_A11I519Csa = CustomCondition("A11I519Csa", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_A11I519Csa = False
		End If
		bCondition = winProps.CF_A11I519Csa
		If bCondition Then
			If winProps.CFNotSet_A11I519Csl Then
				winProps.CF_A11I519Csl = CustomCondition("A11I519Csl", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I519Csl = False
			End If
			bCondition = Not winProps.CF_A11I519Csl
		End If
		If Not bCondition Then
			If winProps.CFNotSet_A11I519Csl Then
				winProps.CF_A11I519Csl = CustomCondition("A11I519Csl", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I519Csl = False
			End If
			bCondition = Not winProps.CF_A11I519Csl
			If bCondition Then
				If winProps.CFNotSet_A11I519Cac Then
					winProps.CF_A11I519Cac = CustomCondition("A11I519Cac", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I519Cac = False
				End If
				bCondition = winProps.CF_A11I519Cac
			End If
		End If
		If bCondition Then
			sResult = ".125"
			If FormatAsSingle(rc, sngResult) Then
				If FormatAsSingle(sResult, sngValue) Then
					sngResult += sngValue
					rc = SingleToString(sngResult)
				Else
					rc = sResult
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "64658", "add to")
			End If
			AddHistoryLogEntryStandardValueRule(64658, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eAddToRight, BomHistoryTargets.eQuestion, ".125")
		End If
		' Rule 64659 adds another .125 whenever `A11I519Cac` holds. This can stack with rule
		' 64658's addition when that rule matched through its second clause.
		If winProps.CFNotSet_A11I519Cac Then
			winProps.CF_A11I519Cac = CustomCondition("A11I519Cac", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_A11I519Cac = False
		End If
		bCondition = winProps.CF_A11I519Cac
		If bCondition Then
			sResult = ".125"
			If FormatAsSingle(rc, sngResult) Then
				If FormatAsSingle(sResult, sngValue) Then
					sngResult += sngValue
					rc = SingleToString(sngResult)
				Else
					rc = sResult
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "64659", "add to")
			End If
			AddHistoryLogEntryStandardValueRule(64659, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eAddToRight, BomHistoryTargets.eQuestion, ".125")
		End If
		' Rules 64660 and 64661 always apply. For example, 35.4155 plus one .125 addition gives
		' 35.5405, minus .0625 gives 35.478, minus .522 gives about 34.956.
		bCondition = True
		If bCondition Then
			sResult = ".0625"
			If FormatAsSingle(rc, sngResult) Then
				If FormatAsSingle(sResult, sngValue) Then
					sngResult -= sngValue
					rc = SingleToString(sngResult)
				Else
					rc = sResult
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "64660", "subtract from")
			End If
			AddHistoryLogEntryStandardValueRule(64660, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eSubtractToRight, BomHistoryTargets.eQuestion, ".0625")
			sResult = ".522"
			If FormatAsSingle(rc, sngResult) Then
				If FormatAsSingle(sResult, sngValue) Then
					sngResult -= sngValue
					rc = SingleToString(sngResult)
				Else
					rc = sResult
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "64661", "subtract from")
			End If
			AddHistoryLogEntryStandardValueRule(64661, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.eSubtractToRight, BomHistoryTargets.eQuestion, ".522")
		End If
		' The returned string may be a formatted number, the Panel Width text if it was
		' non-numeric, or a rule-specific error text.
		Return rc
	End Function
	
End Class
