' Computes dataservice instruction values for window assembly case 439: each method may replace
' the running string with "COMP" and, when the frame weatherstrip answer is "Magnetic
' Weatherstrip", append "-MAG". Every method takes the running value rc, tests combinations of
' named custom conditions and a rule variable, and records each change with
' AddHistoryLogEntryStandardValueRule. A replacement is logged as a Put and an append as an
' Insert, and the method returns the possibly updated string. Custom condition results are cached
' on the shared winProps object: a CFNotSet flag guards a single CustomCondition call, after which
' the stored CF value is reused by every later check in any method given the same winProps. R62080
' routes rc through up to four per-variant methods depending on conditions C1 to C4, while R62089
' decides "COMP" from the assembly ID and R62091 sets it unconditionally.
Imports ZALDETIA.ProductDefinition
Imports ZALDETIA.ProductDefinition.CustomFunctions
Imports ZALDETIA.Framework.CustomFunctionInfrastructure


Public Partial Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

#Region "Section31 Generated BOM Code"
#Region "Window Instructions"


       ' Normally there will be just one dataservice record returned by method. 
       ' Example:  Action is "PUT".  Target is "DPK C1" 
	Private Function GetWindowInstructionValue_Case439_R62079(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
		ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV439, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		' Target holds the literal written by whichever stage fires and only feeds rc and the
		' history entry; it stays empty if neither stage fires.
		Dim Target As String = String.Empty

		' Lazy cache: CustomCondition runs only while the CFNotSet flag is True, and the flag is
		' then cleared, so every later read of CF_A11I519Clt on this winProps, here or in another
		' method, reuses the stored result instead of evaluating again.
		If winProps.CFNotSet_A11I519Clt Then
			winProps.CF_A11I519Clt = CustomCondition("A11I519Clt", _
				New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_A11I519Clt = False
		End If

		' The first stage computes (Clt And Cac) Or (Csa And Clt). The nested Ifs short-circuit,
		' so Cac is evaluated only when Clt is True and may still be unevaluated when this method
		' returns.
		Dim conditionTrue As Boolean = winProps.CF_A11I519Clt
		If conditionTrue Then
			If winProps.CFNotSet_A11I519Cac Then
				winProps.CF_A11I519Cac = CustomCondition("A11I519Cac", _
					New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I519Cac = False
			End If
			conditionTrue = winProps.CF_A11I519Cac
		End If

		' The second alternative of the first stage is tried only when Clt And Cac failed.
		If Not conditionTrue Then
			If winProps.CFNotSet_A11I519Csa Then
				winProps.CF_A11I519Csa = CustomCondition("A11I519Csa", _
					New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I519Csa = False
			End If
			conditionTrue = winProps.CF_A11I519Csa
			If conditionTrue Then
				' Clt was already evaluated and cached above, so this guard finds the flag cleared
				' and reads only the stored value.
				If winProps.CFNotSet_A11I519Clt Then
					winProps.CF_A11I519Clt = CustomCondition("A11I519Clt", _
						New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I519Clt = False
				End If
				conditionTrue = winProps.CF_A11I519Clt
			End If
		End If

		' When the first stage holds, the incoming rc is discarded and replaced, not appended to;
		' when it fails, rc passes on unchanged. Example: Clt True, Cac False and Csa True make
		' the first alternative False and the second True, so rc becomes "COMP".
		If conditionTrue Then
			Target = "COMP"

			rc = Target
			' The Put is logged under 44661, which differs from the 55761 that is set on oRule for
			' the append stage below.
			AddHistoryLogEntryStandardValueRule(44661, rc, AssemblyID, InstructionID, -1, -1, _
				BomHistoryActions.Put, BomHistoryTargets.Dataservice, Target)
		End If

		' Sets oRule to rule 55761 before the rule variable is read, so CSRuleVariableValue is
		' evaluated under the same ID that the -MAG history entry later uses; the first stage
		' makes no call on oRule.
		oRule.SetMainProperties(55761, 0, 439, 0, 0, 0)
		' The second stage repeats the first stage's condition with the weatherstrip test W placed
		' in front of each alternative: (W And Clt And Cac) Or (W And Csa And Clt). Because the
		' cached values do not change between the stages, it can be True only when the first stage
		' was True, so "-MAG" is appended only to a value that was just set to "COMP".
		conditionTrue = (CSRuleVariableValue(oRule, _
			New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.Dataservice, _
				winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Frame, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip")
		' Clt is consulted only after W is True, and it comes from the cache filled in the first
		' stage.
		If conditionTrue Then
			If winProps.CFNotSet_A11I519Clt Then
				winProps.CF_A11I519Clt = CustomCondition("A11I519Clt", _
					New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I519Clt = False
			End If
			conditionTrue = winProps.CF_A11I519Clt
		End If

		' Cac reuses the value cached in the first stage, because reaching this point means Clt
		' was True and the first stage then evaluated Cac.
		If conditionTrue Then
			If winProps.CFNotSet_A11I519Cac Then
				winProps.CF_A11I519Cac = CustomCondition("A11I519Cac", _
					New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I519Cac = False
			End If
			conditionTrue = winProps.CF_A11I519Cac
		End If

		' For this alternative the weatherstrip variable is read a second time rather than reused,
		' so CSRuleVariableValue is called again with a newly built RuleVariable.
		If Not conditionTrue Then
			conditionTrue = (CSRuleVariableValue(oRule, _
				New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.Dataservice, _
					winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Frame, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip")
			If conditionTrue Then
				If winProps.CFNotSet_A11I519Csa Then
					winProps.CF_A11I519Csa = CustomCondition("A11I519Csa", _
						New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I519Csa = False
				End If
				conditionTrue = winProps.CF_A11I519Csa
			End If

			If conditionTrue Then
				If winProps.CFNotSet_A11I519Clt Then
					winProps.CF_A11I519Clt = CustomCondition("A11I519Clt", _
						New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I519Clt = False
				End If
				conditionTrue = winProps.CF_A11I519Clt
			End If
		End If

		' This stage appends rather than replaces. Example: the first stage gives "COMP", the
		' answer is "Magnetic Weatherstrip", and Clt and Cac are True, so the method returns
		' "COMP-MAG"; with any other weatherstrip answer it returns "COMP".
		If conditionTrue Then
			Target = "-MAG"

			rc = rc & Target
			' The Insert entry records only the appended suffix as Target, while rc carries the
			' full combined value.
			AddHistoryLogEntryStandardValueRule(55761, rc, AssemblyID, InstructionID, -1, -1, _
				BomHistoryActions.Insert, BomHistoryTargets.Dataservice, Target)
		End If

		' rc is passed ByVal, so the caller sees the result only through this return value; the
		' possible outcomes are the caller's rc unchanged, "COMP" or "COMP-MAG".
		Return (rc)
	End Function


	' Normally there will be just one dataservice record returned by method. 
	' Example:  Action is "PUT".  Target is "DPK C1" 
	Private Function GetWindowInstructionValue_Case439_R62080(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
		ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV439, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		' Dispatches to the per-variant methods. Each of C1 to C4 is evaluated lazily through the
		' winProps cache and, when True, routes rc through the matching method. All four checks
		' run in order, whether or not an earlier one matched.
		If winProps.CFNotSet_A11I517C1 Then
			winProps.CF_A11I517C1 = CustomCondition("A11I517C1", _
				New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_A11I517C1 = False
		End If
		If winProps.CF_A11I517C1 Then
			' rc is threaded through, so each called method receives the value the previous one
			' produced.
			rc = GetWindowInstructionValue_Case439_R62082(AssemblyID, InstructionID, rc, _
				oRule, winProps, oAttributes)
		End If

		If winProps.CFNotSet_A11I517C2 Then
			winProps.CF_A11I517C2 = CustomCondition("A11I517C2", _
				New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_A11I517C2 = False
		End If
		If winProps.CF_A11I517C2 Then
			rc = GetWindowInstructionValue_Case439_R62084(AssemblyID, InstructionID, rc, _
				oRule, winProps, oAttributes)
		End If

		If winProps.CFNotSet_A11I517C3 Then
			winProps.CF_A11I517C3 = CustomCondition("A11I517C3", _
				New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_A11I517C3 = False
		End If
		If winProps.CF_A11I517C3 Then
			rc = GetWindowInstructionValue_Case439_R62086(AssemblyID, InstructionID, rc, _
				oRule, winProps, oAttributes)
		End If

		If winProps.CFNotSet_A11I517C4 Then
			winProps.CF_A11I517C4 = CustomCondition("A11I517C4", _
				New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_A11I517C4 = False
		End If
		If winProps.CF_A11I517C4 Then
			rc = GetWindowInstructionValue_Case439_R62087(AssemblyID, InstructionID, rc, _
				oRule, winProps, oAttributes)
		End If

		' When several of C1 to C4 are True, a later variant whose own first stage holds resets rc
		' to "COMP" and so overrides an earlier result, while one whose conditions fail leaves the
		' earlier result in place. If none is True, the caller's rc is returned unchanged.
		Return (rc)
	End Function


	' Normally there will be just one dataservice record returned by method. 
	' Example:  Action is "PUT".  Target is "DPK C1" 
	Private Function GetWindowInstructionValue_Case439_R62082(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
		ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV439, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		' Uses the same two-stage logic as R62079, but with the Crt condition in place of Clt and
		' history IDs 62078 for the Put and 62088 for the Insert; R62080 calls it when C1 holds.
		Dim Target As String = String.Empty

		' Crt is cached on winProps, so a value computed here is reused by later calls that
		' receive the same winProps.
		If winProps.CFNotSet_A11I519Crt Then
			winProps.CF_A11I519Crt = CustomCondition("A11I519Crt", _
				New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_A11I519Crt = False
		End If

		Dim conditionTrue As Boolean = winProps.CF_A11I519Crt
		If conditionTrue Then
			If winProps.CFNotSet_A11I519Cac Then
				winProps.CF_A11I519Cac = CustomCondition("A11I519Cac", _
					New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I519Cac = False
			End If
			conditionTrue = winProps.CF_A11I519Cac
		End If

		If Not conditionTrue Then
			If winProps.CFNotSet_A11I519Csa Then
				winProps.CF_A11I519Csa = CustomCondition("A11I519Csa", _
					New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I519Csa = False
			End If
			conditionTrue = winProps.CF_A11I519Csa
			If conditionTrue Then
				If winProps.CFNotSet_A11I519Crt Then
					winProps.CF_A11I519Crt = CustomCondition("A11I519Crt", _
						New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I519Crt = False
				End If
				conditionTrue = winProps.CF_A11I519Crt
			End If
		End If

		' Replacing rc means a "COMP" result here overrides whatever rc held on entry.
		If conditionTrue Then
			Target = "COMP"

			rc = Target
			AddHistoryLogEntryStandardValueRule(62078, rc, AssemblyID, InstructionID, -1, -1, _
				BomHistoryActions.Put, BomHistoryTargets.Dataservice, Target)
		End If

		' The rule ID set here matches the Insert entry below, as in the other conditional
		' variants.
		oRule.SetMainProperties(62088, 0, 439, 0, 0, 0)
		' As in R62079, this stage is (W And Crt And Cac) Or (W And Csa And Crt), so it can only
		' add "-MAG" after the first stage has put "COMP".
		conditionTrue = (CSRuleVariableValue(oRule, _
			New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.Dataservice, _
				winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Frame, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip")
		If conditionTrue Then
			If winProps.CFNotSet_A11I519Crt Then
				winProps.CF_A11I519Crt = CustomCondition("A11I519Crt", _
					New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I519Crt = False
			End If
			conditionTrue = winProps.CF_A11I519Crt
		End If

		If conditionTrue Then
			If winProps.CFNotSet_A11I519Cac Then
				winProps.CF_A11I519Cac = CustomCondition("A11I519Cac", _
					New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I519Cac = False
			End If
			conditionTrue = winProps.CF_A11I519Cac
		End If

		If Not conditionTrue Then
			conditionTrue = (CSRuleVariableValue(oRule, _
				New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.Dataservice, _
					winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Frame, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip")
			If conditionTrue Then
				If winProps.CFNotSet_A11I519Csa Then
					winProps.CF_A11I519Csa = CustomCondition("A11I519Csa", _
						New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I519Csa = False
				End If
				conditionTrue = winProps.CF_A11I519Csa
			End If

			If conditionTrue Then
				If winProps.CFNotSet_A11I519Crt Then
					winProps.CF_A11I519Crt = CustomCondition("A11I519Crt", _
						New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I519Crt = False
				End If
				conditionTrue = winProps.CF_A11I519Crt
			End If
		End If

		' Example: with Crt False, both alternatives of each stage need Crt True, so both stages
		' fail and rc is returned exactly as received.
		If conditionTrue Then
			Target = "-MAG"

			rc = rc & Target
			AddHistoryLogEntryStandardValueRule(62088, rc, AssemblyID, InstructionID, -1, -1, _
				BomHistoryActions.Insert, BomHistoryTargets.Dataservice, Target)
		End If

		Return (rc)
	End Function


	' Normally there will be just one dataservice record returned by method. 
	' Example:  Action is "PUT".  Target is "DPK C1" 
	Private Function GetWindowInstructionValue_Case439_R62084(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
		ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV439, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		' R62080 calls this variant when C2 holds. It uses the A11I520 family of conditions, with
		' history IDs 62081 for the Put and 62092 for the Insert.
		Dim Target As String = String.Empty

		' The A11I520 flags are separate from the A11I519 ones, so these conditions are evaluated
		' independently of those used by R62079 and R62082.
		If winProps.CFNotSet_A11I520Crt Then
			winProps.CF_A11I520Crt = CustomCondition("A11I520Crt", _
				New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_A11I520Crt = False
		End If

		Dim conditionTrue As Boolean = winProps.CF_A11I520Crt
		If conditionTrue Then
			If winProps.CFNotSet_A11I520Cac Then
				winProps.CF_A11I520Cac = CustomCondition("A11I520Cac", _
					New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I520Cac = False
			End If
			conditionTrue = winProps.CF_A11I520Cac
		End If

		If Not conditionTrue Then
			If winProps.CFNotSet_A11I520Csa Then
				winProps.CF_A11I520Csa = CustomCondition("A11I520Csa", _
					New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I520Csa = False
			End If
			conditionTrue = winProps.CF_A11I520Csa
			If conditionTrue Then
				If winProps.CFNotSet_A11I520Crt Then
					winProps.CF_A11I520Crt = CustomCondition("A11I520Crt", _
						New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I520Crt = False
				End If
				conditionTrue = winProps.CF_A11I520Crt
			End If
		End If

		' Logs the Put under 62081; a True result here discards any value an earlier variant
		' produced.
		If conditionTrue Then
			Target = "COMP"

			rc = Target
			AddHistoryLogEntryStandardValueRule(62081, rc, AssemblyID, InstructionID, -1, -1, _
				BomHistoryActions.Put, BomHistoryTargets.Dataservice, Target)
		End If

		' The weatherstrip lookup runs under rule 62092.
		oRule.SetMainProperties(62092, 0, 439, 0, 0, 0)
		conditionTrue = (CSRuleVariableValue(oRule, _
			New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.Dataservice, _
				winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Frame, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip")
		If conditionTrue Then
			If winProps.CFNotSet_A11I520Crt Then
				winProps.CF_A11I520Crt = CustomCondition("A11I520Crt", _
					New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I520Crt = False
			End If
			conditionTrue = winProps.CF_A11I520Crt
		End If

		If conditionTrue Then
			If winProps.CFNotSet_A11I520Cac Then
				winProps.CF_A11I520Cac = CustomCondition("A11I520Cac", _
					New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I520Cac = False
			End If
			conditionTrue = winProps.CF_A11I520Cac
		End If

		If Not conditionTrue Then
			conditionTrue = (CSRuleVariableValue(oRule, _
				New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.Dataservice, _
					winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Frame, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip")
			If conditionTrue Then
				If winProps.CFNotSet_A11I520Csa Then
					winProps.CF_A11I520Csa = CustomCondition("A11I520Csa", _
						New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I520Csa = False
				End If
				conditionTrue = winProps.CF_A11I520Csa
			End If

			If conditionTrue Then
				If winProps.CFNotSet_A11I520Crt Then
					winProps.CF_A11I520Crt = CustomCondition("A11I520Crt", _
						New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I520Crt = False
				End If
				conditionTrue = winProps.CF_A11I520Crt
			End If
		End If

		' The suffix is appended under ID 62092, giving at most "COMP-MAG".
		If conditionTrue Then
			Target = "-MAG"

			rc = rc & Target
			AddHistoryLogEntryStandardValueRule(62092, rc, AssemblyID, InstructionID, -1, -1, _
				BomHistoryActions.Insert, BomHistoryTargets.Dataservice, Target)
		End If

		Return (rc)
	End Function


	' Normally there will be just one dataservice record returned by method. 
	' Example:  Action is "PUT".  Target is "DPK C1" 
	Private Function GetWindowInstructionValue_Case439_R62086(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
		ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV439, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		' R62080 calls this variant when C3 holds. It is built on the A11I521 conditions, with IDs
		' 62083 for the Put and 62093 for the Insert, and otherwise has the same flow as R62084.
		Dim Target As String = String.Empty

		If winProps.CFNotSet_A11I521Crt Then
			winProps.CF_A11I521Crt = CustomCondition("A11I521Crt", _
				New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_A11I521Crt = False
		End If

		Dim conditionTrue As Boolean = winProps.CF_A11I521Crt
		If conditionTrue Then
			If winProps.CFNotSet_A11I521Cac Then
				winProps.CF_A11I521Cac = CustomCondition("A11I521Cac", _
					New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I521Cac = False
			End If
			conditionTrue = winProps.CF_A11I521Cac
		End If

		If Not conditionTrue Then
			If winProps.CFNotSet_A11I521Csa Then
				winProps.CF_A11I521Csa = CustomCondition("A11I521Csa", _
					New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I521Csa = False
			End If
			conditionTrue = winProps.CF_A11I521Csa
			If conditionTrue Then
				If winProps.CFNotSet_A11I521Crt Then
					winProps.CF_A11I521Crt = CustomCondition("A11I521Crt", _
						New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I521Crt = False
				End If
				conditionTrue = winProps.CF_A11I521Crt
			End If
		End If

		' A True result overwrites rc with "COMP" even if C1 or C2 already produced a value.
		If conditionTrue Then
			Target = "COMP"

			rc = Target
			AddHistoryLogEntryStandardValueRule(62083, rc, AssemblyID, InstructionID, -1, -1, _
				BomHistoryActions.Put, BomHistoryTargets.Dataservice, Target)
		End If

		' Each weatherstrip test builds a new RuleVariable over
		' winProps.QV2_Frame_WeatherstripAnswer; only the rule ID set on oRule distinguishes this
		' lookup from those of the other variants.
		oRule.SetMainProperties(62093, 0, 439, 0, 0, 0)
		conditionTrue = (CSRuleVariableValue(oRule, _
			New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.Dataservice, _
				winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Frame, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip")
		If conditionTrue Then
			If winProps.CFNotSet_A11I521Crt Then
				winProps.CF_A11I521Crt = CustomCondition("A11I521Crt", _
					New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I521Crt = False
			End If
			conditionTrue = winProps.CF_A11I521Crt
		End If

		If conditionTrue Then
			If winProps.CFNotSet_A11I521Cac Then
				winProps.CF_A11I521Cac = CustomCondition("A11I521Cac", _
					New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I521Cac = False
			End If
			conditionTrue = winProps.CF_A11I521Cac
		End If

		If Not conditionTrue Then
			conditionTrue = (CSRuleVariableValue(oRule, _
				New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.Dataservice, _
					winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Frame, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip")
			If conditionTrue Then
				If winProps.CFNotSet_A11I521Csa Then
					winProps.CF_A11I521Csa = CustomCondition("A11I521Csa", _
						New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I521Csa = False
				End If
				conditionTrue = winProps.CF_A11I521Csa
			End If

			If conditionTrue Then
				If winProps.CFNotSet_A11I521Crt Then
					winProps.CF_A11I521Crt = CustomCondition("A11I521Crt", _
						New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I521Crt = False
				End If
				conditionTrue = winProps.CF_A11I521Crt
			End If
		End If

		' Appends under 62093 only when the first stage also held, so rc here is always "COMP"
		' before the suffix.
		If conditionTrue Then
			Target = "-MAG"

			rc = rc & Target
			AddHistoryLogEntryStandardValueRule(62093, rc, AssemblyID, InstructionID, -1, -1, _
				BomHistoryActions.Insert, BomHistoryTargets.Dataservice, Target)
		End If

		Return (rc)
	End Function


	' Normally there will be just one dataservice record returned by method. 
	' Example:  Action is "PUT".  Target is "DPK C1" 
	Private Function GetWindowInstructionValue_Case439_R62087(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
		ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV439, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		' R62080 calls this variant last, when C4 holds, so when its first stage holds its result
		' wins over every other variant. It uses the A11I522 conditions, with IDs 62085 for the
		' Put and 62094 for the Insert.
		Dim Target As String = String.Empty

		If winProps.CFNotSet_A11I522Crt Then
			winProps.CF_A11I522Crt = CustomCondition("A11I522Crt", _
				New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_A11I522Crt = False
		End If

		Dim conditionTrue As Boolean = winProps.CF_A11I522Crt
		If conditionTrue Then
			If winProps.CFNotSet_A11I522Cac Then
				winProps.CF_A11I522Cac = CustomCondition("A11I522Cac", _
					New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I522Cac = False
			End If
			conditionTrue = winProps.CF_A11I522Cac
		End If

		If Not conditionTrue Then
			If winProps.CFNotSet_A11I522Csa Then
				winProps.CF_A11I522Csa = CustomCondition("A11I522Csa", _
					New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I522Csa = False
			End If
			conditionTrue = winProps.CF_A11I522Csa
			If conditionTrue Then
				If winProps.CFNotSet_A11I522Crt Then
					winProps.CF_A11I522Crt = CustomCondition("A11I522Crt", _
						New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I522Crt = False
				End If
				conditionTrue = winProps.CF_A11I522Crt
			End If
		End If

		' The Put is logged under 62085.
		If conditionTrue Then
			Target = "COMP"

			rc = Target
			AddHistoryLogEntryStandardValueRule(62085, rc, AssemblyID, InstructionID, -1, -1, _
				BomHistoryActions.Put, BomHistoryTargets.Dataservice, Target)
		End If

		' The weatherstrip lookup runs under rule 62094, the same ID as the Insert entry below.
		oRule.SetMainProperties(62094, 0, 439, 0, 0, 0)
		conditionTrue = (CSRuleVariableValue(oRule, _
			New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.Dataservice, _
				winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Frame, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip")
		If conditionTrue Then
			If winProps.CFNotSet_A11I522Crt Then
				winProps.CF_A11I522Crt = CustomCondition("A11I522Crt", _
					New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I522Crt = False
			End If
			conditionTrue = winProps.CF_A11I522Crt
		End If

		If conditionTrue Then
			If winProps.CFNotSet_A11I522Cac Then
				winProps.CF_A11I522Cac = CustomCondition("A11I522Cac", _
					New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I522Cac = False
			End If
			conditionTrue = winProps.CF_A11I522Cac
		End If

		If Not conditionTrue Then
			conditionTrue = (CSRuleVariableValue(oRule, _
				New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.Dataservice, _
					winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Frame, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip")
			If conditionTrue Then
				If winProps.CFNotSet_A11I522Csa Then
					winProps.CF_A11I522Csa = CustomCondition("A11I522Csa", _
						New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I522Csa = False
				End If
				conditionTrue = winProps.CF_A11I522Csa
			End If

			If conditionTrue Then
				If winProps.CFNotSet_A11I522Crt Then
					winProps.CF_A11I522Crt = CustomCondition("A11I522Crt", _
						New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I522Crt = False
				End If
				conditionTrue = winProps.CF_A11I522Crt
			End If
		End If

		' Example: Crt True, Cac True and the weatherstrip answer "Magnetic Weatherstrip" give
		' "COMP" from the first stage and "COMP-MAG" here.
		If conditionTrue Then
			Target = "-MAG"

			rc = rc & Target
			AddHistoryLogEntryStandardValueRule(62094, rc, AssemblyID, InstructionID, -1, -1, _
				BomHistoryActions.Insert, BomHistoryTargets.Dataservice, Target)
		End If

		Return (rc)
	End Function


	' Normally there will be just one dataservice record returned by method. 
	' Example:  Action is "PUT".  Target is "DPK C1" 
	Private Function GetWindowInstructionValue_Case439_R62091(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
		ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV439, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		' This variant always overwrites the incoming rc with "COMP" and then adds "-MAG" based
		' only on the weatherstrip answer, so it returns "COMP" or "COMP-MAG" and never the
		' caller's value.
		Dim Target As String = String.Empty

		' A fixed True keeps the same shape as the conditional variants; no custom condition is
		' consulted, and winProps is read only for the weatherstrip answer.
		Dim conditionTrue As Boolean = True
		If conditionTrue Then
			Target = "COMP"

			rc = Target
			AddHistoryLogEntryStandardValueRule(61292, rc, AssemblyID, InstructionID, -1, -1, _
				BomHistoryActions.Put, BomHistoryTargets.Dataservice, Target)
		End If

		' Rule 62090 is set before the lookup and is also the ID of the Insert entry, while the
		' Put above is logged under 61292.
		oRule.SetMainProperties(62090, 0, 439, 0, 0, 0)
		conditionTrue = (CSRuleVariableValue(oRule, _
			New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.Dataservice, _
				winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Frame, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip")
		' Unlike in the other variants, the suffix here depends on the weatherstrip answer alone.
		If conditionTrue Then
			Target = "-MAG"

			rc = rc & Target
			AddHistoryLogEntryStandardValueRule(62090, rc, AssemblyID, InstructionID, -1, -1, _
				BomHistoryActions.Insert, BomHistoryTargets.Dataservice, Target)
		End If

		Return (rc)
	End Function


	' Normally there will be just one dataservice record returned by method. 
	' Example:  Action is "PUT".  Target is "DPK C1" 
	Private Function GetWindowInstructionValue_Case439_R62089(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
		ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV439, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		' Decides "COMP" from the assembly ID and custom conditions alone, with no weatherstrip
		' test, no -MAG stage and no use of oRule.
		Dim Target As String = String.Empty

		' The condition is (ID 15 And Csl519) Or (ID 16 And C1 And Csl519) Or (ID 16 And C2 And
		' Csl520) Or (ID 16 And C3 And Csl521) Or (ID 16 And C4 And Csl522). Testing the ID first
		' means no custom condition is evaluated for any assembly other than 15 or 16.
		Dim conditionTrue As Boolean = (AssemblyID = 15)
		If conditionTrue Then
			If winProps.CFNotSet_A11I519Csl Then
				winProps.CF_A11I519Csl = CustomCondition("A11I519Csl", _
					New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I519Csl = False
			End If
			conditionTrue = winProps.CF_A11I519Csl
		End If

		' For assembly 16, each variant condition C1 to C4 is paired with the Csl condition of the
		' matching family, the same pairing R62080 uses to choose a variant method.
		If Not conditionTrue Then
			conditionTrue = (AssemblyID = 16)
			If conditionTrue Then
				If winProps.CFNotSet_A11I517C1 Then
					winProps.CF_A11I517C1 = CustomCondition("A11I517C1", _
						New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I517C1 = False
				End If
				conditionTrue = winProps.CF_A11I517C1
			End If

			If conditionTrue Then
				If winProps.CFNotSet_A11I519Csl Then
					winProps.CF_A11I519Csl = CustomCondition("A11I519Csl", _
						New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I519Csl = False
				End If
				conditionTrue = winProps.CF_A11I519Csl
			End If
		End If

		' Each remaining alternative runs only if all earlier ones failed, so evaluation stops at
		' the first that holds. Example: ID 16, C1 False, C2 True and Csl520 True make this block
		' True and skip the C3 and C4 checks.
		If Not conditionTrue Then
			conditionTrue = (AssemblyID = 16)
			If conditionTrue Then
				If winProps.CFNotSet_A11I517C2 Then
					winProps.CF_A11I517C2 = CustomCondition("A11I517C2", _
						New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I517C2 = False
				End If
				conditionTrue = winProps.CF_A11I517C2
			End If

			If conditionTrue Then
				If winProps.CFNotSet_A11I520Csl Then
					winProps.CF_A11I520Csl = CustomCondition("A11I520Csl", _
						New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I520Csl = False
				End If
				conditionTrue = winProps.CF_A11I520Csl
			End If
		End If

		If Not conditionTrue Then
			conditionTrue = (AssemblyID = 16)
			If conditionTrue Then
				If winProps.CFNotSet_A11I517C3 Then
					winProps.CF_A11I517C3 = CustomCondition("A11I517C3", _
						New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I517C3 = False
				End If
				conditionTrue = winProps.CF_A11I517C3
			End If

			If conditionTrue Then
				If winProps.CFNotSet_A11I521Csl Then
					winProps.CF_A11I521Csl = CustomCondition("A11I521Csl", _
						New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I521Csl = False
				End If
				conditionTrue = winProps.CF_A11I521Csl
			End If
		End If

		' For ID 15 only the first alternative can hold, because each ID-16 block fails at once on
		' the ID test.
		If Not conditionTrue Then
			conditionTrue = (AssemblyID = 16)
			If conditionTrue Then
				If winProps.CFNotSet_A11I517C4 Then
					winProps.CF_A11I517C4 = CustomCondition("A11I517C4", _
						New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I517C4 = False
				End If
				conditionTrue = winProps.CF_A11I517C4
			End If

			If conditionTrue Then
				If winProps.CFNotSet_A11I522Csl Then
					winProps.CF_A11I522Csl = CustomCondition("A11I522Csl", _
						New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I522Csl = False
				End If
				conditionTrue = winProps.CF_A11I522Csl
			End If
		End If

		' A True result replaces rc with "COMP", logged as a Put under 57734; otherwise rc is
		' returned unchanged, since nothing here appends.
		If conditionTrue Then
			Target = "COMP"

			rc = Target
			AddHistoryLogEntryStandardValueRule(57734, rc, AssemblyID, InstructionID, -1, -1, _
				BomHistoryActions.Put, BomHistoryTargets.Dataservice, Target)
		End If

		' The caller receives the result only through this return, because rc is passed ByVal.
		Return (rc)
	End Function

#End Region
#End Region


End Class
