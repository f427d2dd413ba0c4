' Computes bill-of-materials rule values for window instructions 1027, 1034, 1006 and 1009,
' passing the result along as a string named rc. Each instruction's entry function sets rc to "0"
' and logs it. It then tests the window's series ID or base product type and, on a match, hands rc
' down a chain of rule functions. Each link in the chain either filters on a questionnaire answer
' or adds and subtracts fixed amounts when frame-width conditions hold. Width conditions are
' computed on first use through CustomCondition and cached on the per-call winProps object by a
' paired CFNotSet flag.
Option Strict Off
Option Explicit On

Imports WeltaRia
Imports WeltaRia.UtilityFunctions

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

#Region "Window Instructions"

	''' <summary>
	''' R76596 Ins# 1027 BREAK=
	''' </summary>
	''' <param name="rc">BREAK=</param>
	Private Function GetWindowInstructionValue_Case1027_R76596(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1027, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		' Takes the running rc from its caller and adds 900, 1125, 1350, 1575 or 1800 for each
		' frame-width condition that holds. It then subtracts 60 or adds 60 depending on the
		' Brickmould or Nail Fin answer. The width tests are independent If blocks rather than an
		' ElseIf chain, so every condition that is true adds its amount to the total.
		Dim ResultValue As Single = 0
		Dim TempValue As Single = 0

		Dim ValueToAdd As String = String.Empty

		' The CFNotSet flag makes the CustomCondition call run only the first time this width
		' range is needed on this winProps. Later checks, including those in other rule functions
		' that share winProps, reuse the cached CF value.
		If winProps.CFNotSet_isCallFrameWidth07 Then
			winProps.CF_isCallFrameWidth07 = CustomCondition("isCallFrameWidth(0-7)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameWidth07 = False
		End If

		If winProps.CF_isCallFrameWidth07 Then
			ValueToAdd = "900"

			' When rc parses as a Single, the literal is parsed and summed, so rc "0" becomes
			' "900". When rc does not parse and is empty, it becomes the m_sError message
			' formatted with the rule number and verb. A non-empty unparseable rc is left
			' unchanged, so an earlier error text passes through later steps.
			If FormatAsSingle(rc, ResultValue) Then
				If FormatAsSingle(ValueToAdd, TempValue) Then
					ResultValue = (ResultValue + TempValue)
					rc = SingleToString(ResultValue)
				Else
					rc = ValueToAdd
				End If
			Else
				If rc.Length = 0 Then rc = String.Format(m_sError, "76595", "add to")
			End If

			' The history entry is written whether or not the arithmetic succeeded, and it records
			' rc as it stands after this step.
			AddHistoryLogEntryStandardValueRule(76595, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.RuleValue, "900")
		End If

		' Same cached-condition pattern for the 7-8 width range. If both this and the 0-7 range
		' hold, rc gets 900 and then 1125 added.
		If winProps.CFNotSet_isCallFrameWidth78 Then
			winProps.CF_isCallFrameWidth78 = CustomCondition("isCallFrameWidth(7-8)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameWidth78 = False
		End If

		If winProps.CF_isCallFrameWidth78 Then
			ValueToAdd = "1125"

			If FormatAsSingle(rc, ResultValue) Then
				If FormatAsSingle(ValueToAdd, TempValue) Then
					ResultValue = (ResultValue + TempValue)
					rc = SingleToString(ResultValue)
				Else
					rc = ValueToAdd
				End If
			Else
				If rc.Length = 0 Then rc = String.Format(m_sError, "76597", "add to")
			End If

			' Logged under 76597 with the resulting rc, mirroring the 0-7 step.
			AddHistoryLogEntryStandardValueRule(76597, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.RuleValue, "1125")
		End If

		If winProps.CFNotSet_isCallFrameWidth89 Then
			winProps.CF_isCallFrameWidth89 = CustomCondition("isCallFrameWidth(8-9)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameWidth89 = False
		End If

		' Applies the 8-9 width range the same way, adding 1350 to the running total.
		If winProps.CF_isCallFrameWidth89 Then
			ValueToAdd = "1350"

			If FormatAsSingle(rc, ResultValue) Then
				If FormatAsSingle(ValueToAdd, TempValue) Then
					ResultValue = (ResultValue + TempValue)
					rc = SingleToString(ResultValue)
				Else
					rc = ValueToAdd
				End If
			Else
				If rc.Length = 0 Then rc = String.Format(m_sError, "76598", "add to")
			End If

			AddHistoryLogEntryStandardValueRule(76598, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.RuleValue, "1350")
		End If

		' The 1575 step applies when the base type is 25 and the 9-10 width holds, or when the
		' base type is 26 and the 0-10 width holds. Each width condition is computed only inside
		' its own base-type branch, so a window of another type never triggers those
		' CustomCondition calls.
		Dim bCalculate As Boolean = winProps.iBasePType = 25
		If bCalculate Then
			If winProps.CFNotSet_isCallFrameWidth910 Then
				winProps.CF_isCallFrameWidth910 = CustomCondition("isCallFrameWidth(9-10)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_isCallFrameWidth910 = False
			End If
			bCalculate = winProps.CF_isCallFrameWidth910
		End If
		' Only reached when the type-25 path failed, either because the type differs or because
		' the 9-10 width is false. A type-25 window then fails the type-26 test, so bCalculate
		' stays False.
		If Not bCalculate Then
			bCalculate = winProps.iBasePType = 26
			If bCalculate Then
				If winProps.CFNotSet_isCallFrameWidth010 Then
					winProps.CF_isCallFrameWidth010 = CustomCondition("isCallFrameWidth(0-10)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_isCallFrameWidth010 = False
				End If
				bCalculate = winProps.CF_isCallFrameWidth010
			End If
		End If

		' Example: rc "0", base type 26, and only the 0-10 width holds, so rc becomes "1575". If
		' the 0-7 width also held, rc was already "900" and becomes "2475".
		If bCalculate Then
			ValueToAdd = "1575"

			If FormatAsSingle(rc, ResultValue) Then
				If FormatAsSingle(ValueToAdd, TempValue) Then
					ResultValue = (ResultValue + TempValue)
					rc = SingleToString(ResultValue)
				Else
					rc = ValueToAdd
				End If
			Else
				If rc.Length = 0 Then rc = String.Format(m_sError, "76599", "add to")
			End If

			AddHistoryLogEntryStandardValueRule(76599, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.RuleValue, "1575")
		End If

		' The 10-12 width range adds 1800 and is tested independently of the base type.
		If winProps.CFNotSet_isCallFrameWidth1012 Then
			winProps.CF_isCallFrameWidth1012 = CustomCondition("isCallFrameWidth(10-12)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameWidth1012 = False
		End If

		If winProps.CF_isCallFrameWidth1012 Then
			ValueToAdd = "1800"

			If FormatAsSingle(rc, ResultValue) Then
				If FormatAsSingle(ValueToAdd, TempValue) Then
					ResultValue = (ResultValue + TempValue)
					rc = SingleToString(ResultValue)
				Else
					rc = ValueToAdd
				End If
			Else
				If rc.Length = 0 Then rc = String.Format(m_sError, "76600", "add to")
			End If

			AddHistoryLogEntryStandardValueRule(76600, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.RuleValue, "1800")
		End If

		oRule.SetMainProperties(76601, 0, 1027, 0, 0, 0)

		' AndAlso binds tighter than OrElse, so the test reads (answer non-empty and starts with
		' "Wood ", ignoring case) or (answer equals "Contour Wood Brickmould 2""" exactly). The
		' answer is looked up again for each part. A match subtracts 60, so "900" becomes "840".
		If Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Listbox, winProps.QV3_Frame_BrickmouldorNailFinAnswer, RuleSections.Window, "Frame", "Brickmould or Nail Fin"))) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Listbox, winProps.QV3_Frame_BrickmouldorNailFinAnswer, RuleSections.Window, "Frame", "Brickmould or Nail Fin")).StartsWith("Wood ", StringComparison.InvariantCultureIgnoreCase)) OrElse CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Listbox, winProps.QV3_Frame_BrickmouldorNailFinAnswer, RuleSections.Window, "Frame", "Brickmould or Nail Fin")) = "Contour Wood Brickmould 2""" Then
			ValueToAdd = "60"

			If FormatAsSingle(rc, ResultValue) Then
				If FormatAsSingle(ValueToAdd, TempValue) Then
					ResultValue = (ResultValue - TempValue)
					rc = SingleToString(ResultValue)
				Else
					rc = ValueToAdd
				End If
			Else
				' The error text for this rule uses the verb "subtract from" so the message
				' matches the operation.
				If rc.Length = 0 Then rc = String.Format(m_sError, "76601", "subtract from")
			End If

			' Logged as Subtracted, unlike the other steps, which log Added.
			AddHistoryLogEntryStandardValueRule(76601, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtracted, BomHistoryTargets.RuleValue, "60")
		End If

		oRule.SetMainProperties(76602, 0, 1027, 0, 0, 0)

		' Exact, case-sensitive match, since Option Compare is not set. The PVC-capped value
		' neither starts with "Wood " nor equals the other string, so for a given answer only one
		' of the two 60 adjustments can apply.
		If CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Listbox, winProps.QV3_Frame_BrickmouldorNailFinAnswer, RuleSections.Window, "Frame", "Brickmould or Nail Fin")) = "Contour PVC Capped Wood Brickmould 2""" Then
			ValueToAdd = "60"

			If FormatAsSingle(rc, ResultValue) Then
				If FormatAsSingle(ValueToAdd, TempValue) Then
					ResultValue = (ResultValue + TempValue)
					rc = SingleToString(ResultValue)
				Else
					rc = ValueToAdd
				End If
			Else
				If rc.Length = 0 Then rc = String.Format(m_sError, "76602", "add to")
			End If

			AddHistoryLogEntryStandardValueRule(76602, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.RuleValue, "60")
		End If

		' Returns the accumulated total, or the error text or unparsed value that passed through.
		Return rc
	End Function

	''' <summary>
	''' Ins# 1034 RC=
	''' </summary>
	Private Function GetWindowInstructionValue_Case1034(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		' Entry for instruction 1034. It builds the rule context from the window and sets rc to
		' "0". The rule chain runs only for series 19 or 24; every other series returns "0".
		Dim rc As String = String.Empty
		Dim oOriginalWindow As AWindow = SourceWindow
		Dim oVSAWrapping As MIREVELWrapping = Nothing
		Dim oGrilleApp As AGrilleApp = Nothing
		Dim oRule As BOMRule

		' Wrapping and grille application are packed into oRule together with the window, so later
		' answer lookups have the full context.
		oVSAWrapping = oOriginalWindow.ParentWrapping
		oGrilleApp = oOriginalWindow.Grilleapp
		oRule = New BOMRule With {.Window = oOriginalWindow, .Wrapping = oVSAWrapping, .GrilleApp = oGrilleApp}

		Dim ValueToAdd As String = String.Empty

		Dim bMissingRule As Boolean
		Dim bCalculate As Boolean
		' A new winProps is created on each call, so cached width conditions last only for this
		' one evaluation.
		Dim winProps As New WindowInfo_WNAIV1034(oOriginalWindow)
		Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

		' bMissingRule is always True here, so the "0" base value is always set and logged as
		' Present under 76777.
		bMissingRule = True

		bCalculate = bMissingRule
		If bCalculate Then
			ValueToAdd = "0"

			rc = ValueToAdd
			AddHistoryLogEntryStandardValueRule(76777, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Present, BomHistoryTargets.RuleValue, "0")
		End If

		' Series gate: 19 or 24 moves on to the assembly check. rc is passed by value and replaced
		' with the returned string.
		bCalculate = winProps.iSeriesID = 19
		If Not bCalculate Then bCalculate = winProps.iSeriesID = 24
		If bCalculate Then rc = GetWindowInstructionValue_Case1034_R76779(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)


		Return rc
	End Function

	''' <summary>
	''' R76779 Ins# 1034
	''' </summary>
	''' <param name="rc">RC=</param>
	Private Function GetWindowInstructionValue_Case1034_R76779(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1034, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		' Sets rule 76780 context for the lookups, then requires an assembly answer equal to one
		' of three listed values by exact match. The lookup is repeated for each comparison until
		' one matches.
		oRule.SetMainProperties(76780, 0, 0, 0, 0, 0)

		Dim bCalculate As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_AssemblyAnswer", RuleVariableTypes.Listbox, winProps.QV2_UnitType_AssemblyAnswer, RuleSections.Window, "Unit Type", "Assembly")) = "Assembled"
		If Not bCalculate Then bCalculate = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_AssemblyAnswer", RuleVariableTypes.Listbox, winProps.QV2_UnitType_AssemblyAnswer, RuleSections.Window, "Unit Type", "Assembly")) = "Knocked Down (Frame Assembled)"
		If Not bCalculate Then bCalculate = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_AssemblyAnswer", RuleVariableTypes.Listbox, winProps.QV2_UnitType_AssemblyAnswer, RuleSections.Window, "Unit Type", "Assembly")) = "Knocked Down (Frame Assembled, Handle Installed)"
		' Only assembled or frame-assembled units reach the width-based additions.
		If bCalculate Then rc = GetWindowInstructionValue_Case1034_R76780(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)

		Return rc
	End Function

	''' <summary>
	''' R76780 Ins# 1034
	''' </summary>
	''' <param name="rc">RC=</param>
	Private Function GetWindowInstructionValue_Case1034_R76780(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1034, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		' Same width-adder structure as rule 76596, with amounts 720, 900, 1080, 1260 and 1440 and
		' no brickmould adjustment. Example: rc "0" with only the 7-8 width true gives "900".
		Dim ResultValue As Single = 0
		Dim TempValue As Single = 0

		Dim ValueToAdd As String = String.Empty

		' Lazy cached evaluation of the 0-7 width range, as in the other rule functions.
		If winProps.CFNotSet_isCallFrameWidth07 Then
			winProps.CF_isCallFrameWidth07 = CustomCondition("isCallFrameWidth(0-7)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameWidth07 = False
		End If

		If winProps.CF_isCallFrameWidth07 Then
			ValueToAdd = "720"

			If FormatAsSingle(rc, ResultValue) Then
				If FormatAsSingle(ValueToAdd, TempValue) Then
					ResultValue = (ResultValue + TempValue)
					rc = SingleToString(ResultValue)
				Else
					rc = ValueToAdd
				End If
			Else
				' Error text for an empty rc, tagged with rule 76778.
				If rc.Length = 0 Then rc = String.Format(m_sError, "76778", "add to")
			End If

			AddHistoryLogEntryStandardValueRule(76778, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.RuleValue, "720")
		End If

		If winProps.CFNotSet_isCallFrameWidth78 Then
			winProps.CF_isCallFrameWidth78 = CustomCondition("isCallFrameWidth(7-8)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameWidth78 = False
		End If

		If winProps.CF_isCallFrameWidth78 Then
			ValueToAdd = "900"

			If FormatAsSingle(rc, ResultValue) Then
				If FormatAsSingle(ValueToAdd, TempValue) Then
					ResultValue = (ResultValue + TempValue)
					rc = SingleToString(ResultValue)
				Else
					rc = ValueToAdd
				End If
			Else
				If rc.Length = 0 Then rc = String.Format(m_sError, "76781", "add to")
			End If

			AddHistoryLogEntryStandardValueRule(76781, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.RuleValue, "900")
		End If

		If winProps.CFNotSet_isCallFrameWidth89 Then
			winProps.CF_isCallFrameWidth89 = CustomCondition("isCallFrameWidth(8-9)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameWidth89 = False
		End If

		' The 8-9 width range adds 1080 here, not the 1350 used by instruction 1027.
		If winProps.CF_isCallFrameWidth89 Then
			ValueToAdd = "1080"

			If FormatAsSingle(rc, ResultValue) Then
				If FormatAsSingle(ValueToAdd, TempValue) Then
					ResultValue = (ResultValue + TempValue)
					rc = SingleToString(ResultValue)
				Else
					rc = ValueToAdd
				End If
			Else
				If rc.Length = 0 Then rc = String.Format(m_sError, "76782", "add to")
			End If

			AddHistoryLogEntryStandardValueRule(76782, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.RuleValue, "1080")
		End If

		' Same type-25/9-10 or type-26/0-10 selection as in rule 76596; a match adds 1260.
		Dim bCalculate As Boolean = winProps.iBasePType = 25
		If bCalculate Then
			If winProps.CFNotSet_isCallFrameWidth910 Then
				winProps.CF_isCallFrameWidth910 = CustomCondition("isCallFrameWidth(9-10)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_isCallFrameWidth910 = False
			End If
			bCalculate = winProps.CF_isCallFrameWidth910
		End If
		If Not bCalculate Then
			bCalculate = winProps.iBasePType = 26
			If bCalculate Then
				If winProps.CFNotSet_isCallFrameWidth010 Then
					winProps.CF_isCallFrameWidth010 = CustomCondition("isCallFrameWidth(0-10)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_isCallFrameWidth010 = False
				End If
				bCalculate = winProps.CF_isCallFrameWidth010
			End If
		End If

		' Example: base type 25 with the 9-10 width true turns rc "0" into "1260".
		If bCalculate Then
			ValueToAdd = "1260"

			If FormatAsSingle(rc, ResultValue) Then
				If FormatAsSingle(ValueToAdd, TempValue) Then
					ResultValue = (ResultValue + TempValue)
					rc = SingleToString(ResultValue)
				Else
					rc = ValueToAdd
				End If
			Else
				If rc.Length = 0 Then rc = String.Format(m_sError, "76783", "add to")
			End If

			AddHistoryLogEntryStandardValueRule(76783, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.RuleValue, "1260")
		End If

		If winProps.CFNotSet_isCallFrameWidth1012 Then
			winProps.CF_isCallFrameWidth1012 = CustomCondition("isCallFrameWidth(10-12)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameWidth1012 = False
		End If

		' The 10-12 range adds 1440; overlapping true ranges add up.
		If winProps.CF_isCallFrameWidth1012 Then
			ValueToAdd = "1440"

			If FormatAsSingle(rc, ResultValue) Then
				If FormatAsSingle(ValueToAdd, TempValue) Then
					ResultValue = (ResultValue + TempValue)
					rc = SingleToString(ResultValue)
				Else
					rc = ValueToAdd
				End If
			Else
				If rc.Length = 0 Then rc = String.Format(m_sError, "76784", "add to")
			End If

			AddHistoryLogEntryStandardValueRule(76784, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.RuleValue, "1440")
		End If

		' Returns the running total to R76779, which returns it to the entry function.
		Return rc
	End Function

	''' <summary>
	''' Ins# 1006 RC=
	''' </summary>
	Private Function GetWindowInstructionValue_Case1006(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		' Entry for instruction 1006. It sets rc to "0" and logs it under 76295, then continues
		' for series 5, 4, 2, 6, 21, 22 or 23. Any other series keeps "0".
		Dim rc As String = String.Empty
		Dim oOriginalWindow As AWindow = SourceWindow
		Dim oVSAWrapping As MIREVELWrapping = Nothing
		Dim oGrilleApp As AGrilleApp = Nothing
		Dim oRule As BOMRule

		oVSAWrapping = oOriginalWindow.ParentWrapping
		oGrilleApp = oOriginalWindow.Grilleapp
		oRule = New BOMRule With {.Window = oOriginalWindow, .Wrapping = oVSAWrapping, .GrilleApp = oGrilleApp}

		Dim ValueToAdd As String = String.Empty

		Dim bMissingRule As Boolean
		Dim bCalculate As Boolean
		' A fresh winProps is created per call, so cached conditions do not carry over between
		' evaluations.
		Dim winProps As New WindowInfo_WNAIV1006(oOriginalWindow)
		Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

		' Always True, so the zero base value is always set before any gating.
		bMissingRule = True

		bCalculate = bMissingRule
		If bCalculate Then
			ValueToAdd = "0"

			rc = ValueToAdd
			AddHistoryLogEntryStandardValueRule(76295, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Present, BomHistoryTargets.RuleValue, "0")
		End If

		' Each test runs only while no earlier series has matched, so the chain acts as a
		' membership check on the seven IDs.
		bCalculate = winProps.iSeriesID = 5
		If Not bCalculate Then bCalculate = winProps.iSeriesID = 4
		If Not bCalculate Then bCalculate = winProps.iSeriesID = 2
		If Not bCalculate Then bCalculate = winProps.iSeriesID = 6
		If Not bCalculate Then bCalculate = winProps.iSeriesID = 21
		If Not bCalculate Then bCalculate = winProps.iSeriesID = 22
		If Not bCalculate Then bCalculate = winProps.iSeriesID = 23
		If bCalculate Then rc = GetWindowInstructionValue_Case1006_R76677(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)


		Return rc
	End Function

	''' <summary>
	''' R76677 Ins# 1006
	''' </summary>
	''' <param name="rc">RC=</param>
	Private Function GetWindowInstructionValue_Case1006_R76677(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1006, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		' Loads rule 76775 context, then accepts the same three assembly answers as instruction
		' 1034.
		oRule.SetMainProperties(76775, 0, 0, 0, 0, 0)

		Dim bCalculate As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_AssemblyAnswer", RuleVariableTypes.Listbox, winProps.QV2_UnitType_AssemblyAnswer, RuleSections.Window, "Unit Type", "Assembly")) = "Assembled"
		If Not bCalculate Then bCalculate = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_AssemblyAnswer", RuleVariableTypes.Listbox, winProps.QV2_UnitType_AssemblyAnswer, RuleSections.Window, "Unit Type", "Assembly")) = "Knocked Down (Frame Assembled)"
		If Not bCalculate Then bCalculate = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_AssemblyAnswer", RuleVariableTypes.Listbox, winProps.QV2_UnitType_AssemblyAnswer, RuleSections.Window, "Unit Type", "Assembly")) = "Knocked Down (Frame Assembled, Handle Installed)"
		If bCalculate Then rc = GetWindowInstructionValue_Case1006_R76775(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)

		Return rc
	End Function

	''' <summary>
	''' R76775 Ins# 1006
	''' </summary>
	''' <param name="rc">RC=</param>
	Private Function GetWindowInstructionValue_Case1006_R76775(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1006, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		' Forwards only base types 25 and 26. This guarantees that one of the two base-type
		' branches in R76341 is the one evaluated.
		Dim bCalculate As Boolean = winProps.iBasePType = 25
		If Not bCalculate Then bCalculate = winProps.iBasePType = 26
		If bCalculate Then rc = GetWindowInstructionValue_Case1006_R76341(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)

		Return rc
	End Function

	''' <summary>
	''' R76341 Ins# 1006
	''' </summary>
	''' <param name="rc">RC=</param>
	Private Function GetWindowInstructionValue_Case1006_R76341(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1006, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		' Adds 900 for the 8-9 width, 1050 for the type-matched 9-10 or 0-10 width, and 1200 for
		' the 10-12 width. There are no 0-7 or 7-8 steps.
		Dim ResultValue As Single = 0
		Dim TempValue As Single = 0

		Dim ValueToAdd As String = String.Empty

		If winProps.CFNotSet_isCallFrameWidth89 Then
			winProps.CF_isCallFrameWidth89 = CustomCondition("isCallFrameWidth(8-9)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameWidth89 = False
		End If

		' Example: rc "0" with the 8-9 width true becomes "900".
		If winProps.CF_isCallFrameWidth89 Then
			ValueToAdd = "900"

			If FormatAsSingle(rc, ResultValue) Then
				If FormatAsSingle(ValueToAdd, TempValue) Then
					ResultValue = (ResultValue + TempValue)
					rc = SingleToString(ResultValue)
				Else
					rc = ValueToAdd
				End If
			Else
				If rc.Length = 0 Then rc = String.Format(m_sError, "76339", "add to")
			End If

			AddHistoryLogEntryStandardValueRule(76339, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.RuleValue, "900")
		End If

		' Since R76775 passes only types 25 and 26, a type-25 window uses the 9-10 width. A
		' type-26 window fails the first test and uses the 0-10 width.
		Dim bCalculate As Boolean = winProps.iBasePType = 25
		If bCalculate Then
			If winProps.CFNotSet_isCallFrameWidth910 Then
				winProps.CF_isCallFrameWidth910 = CustomCondition("isCallFrameWidth(9-10)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_isCallFrameWidth910 = False
			End If
			bCalculate = winProps.CF_isCallFrameWidth910
		End If
		If Not bCalculate Then
			bCalculate = winProps.iBasePType = 26
			If bCalculate Then
				If winProps.CFNotSet_isCallFrameWidth010 Then
					winProps.CF_isCallFrameWidth010 = CustomCondition("isCallFrameWidth(0-10)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_isCallFrameWidth010 = False
				End If
				bCalculate = winProps.CF_isCallFrameWidth010
			End If
		End If

		' Example: type 26 with the 0-10 width and the 8-9 width both true gives 900 + 1050, so rc
		' becomes "1950".
		If bCalculate Then
			ValueToAdd = "1050"

			If FormatAsSingle(rc, ResultValue) Then
				If FormatAsSingle(ValueToAdd, TempValue) Then
					ResultValue = (ResultValue + TempValue)
					rc = SingleToString(ResultValue)
				Else
					rc = ValueToAdd
				End If
			Else
				If rc.Length = 0 Then rc = String.Format(m_sError, "76342", "add to")
			End If

			AddHistoryLogEntryStandardValueRule(76342, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.RuleValue, "1050")
		End If

		If winProps.CFNotSet_isCallFrameWidth1012 Then
			winProps.CF_isCallFrameWidth1012 = CustomCondition("isCallFrameWidth(10-12)", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameWidth1012 = False
		End If

		' The 10-12 range adds 1200, tested regardless of base type.
		If winProps.CF_isCallFrameWidth1012 Then
			ValueToAdd = "1200"

			If FormatAsSingle(rc, ResultValue) Then
				If FormatAsSingle(ValueToAdd, TempValue) Then
					ResultValue = (ResultValue + TempValue)
					rc = SingleToString(ResultValue)
				Else
					rc = ValueToAdd
				End If
			Else
				If rc.Length = 0 Then rc = String.Format(m_sError, "76343", "add to")
			End If

			AddHistoryLogEntryStandardValueRule(76343, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.RuleValue, "1200")
		End If

		Return rc
	End Function

	''' <summary>
	''' Ins# 1009 RC=
	''' </summary>
	Private Function GetWindowInstructionValue_Case1009(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		' Entry for instruction 1009. It sets and logs the zero base value under 76296, then
		' continues only when the base product type is 24.
		Dim rc As String = String.Empty
		Dim oOriginalWindow As AWindow = SourceWindow
		Dim oVSAWrapping As MIREVELWrapping = Nothing
		Dim oGrilleApp As AGrilleApp = Nothing
		Dim oRule As BOMRule

		oVSAWrapping = oOriginalWindow.ParentWrapping
		oGrilleApp = oOriginalWindow.Grilleapp
		oRule = New BOMRule With {.Window = oOriginalWindow, .Wrapping = oVSAWrapping, .GrilleApp = oGrilleApp}

		Dim ValueToAdd As String = String.Empty

		Dim bMissingRule As Boolean
		Dim bCalculate As Boolean
		Dim winProps As New WindowInfo_WNAIV1009(oOriginalWindow)
		Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

		' Always True, so rc is "0" before the base-type gate.
		bMissingRule = True

		bCalculate = bMissingRule
		If bCalculate Then
			ValueToAdd = "0"

			rc = ValueToAdd
			AddHistoryLogEntryStandardValueRule(76296, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Present, BomHistoryTargets.RuleValue, "0")
		End If

		' Any base type other than 24 returns "0" without evaluating rule 76335.
		bCalculate = winProps.iBasePType = 24
		If bCalculate Then rc = GetWindowInstructionValue_Case1009_R76335(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)


		Return rc
	End Function

	''' <summary>
	''' R76335 Ins# 1009
	''' </summary>
	''' <param name="rc">RC=</param>
	Private Function GetWindowInstructionValue_Case1009_R76335(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1009, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		' Loads rule 76336 context, used by the door-model lookup for series 2.
		oRule.SetMainProperties(76336, 0, 0, 0, 0, 0)

		' Accepts series 5, 4, 6, 21, 22 and 23 outright. Series 2 also needs the Garden Door
		' Model answer to equal "Prima" exactly.
		Dim bCalculate As Boolean = winProps.iSeriesID = 5
		If Not bCalculate Then bCalculate = winProps.iSeriesID = 4
		' AndAlso short-circuits, so the door-model lookup runs only when the series is 2.
		If Not bCalculate Then bCalculate = winProps.iSeriesID = 2 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.Listbox, winProps.QV2_Garden_DoorModelAnswer, RuleSections.Window, "Garden", "Door Model")) = "Prima"
		If Not bCalculate Then bCalculate = winProps.iSeriesID = 6
		If Not bCalculate Then bCalculate = winProps.iSeriesID = 21
		If Not bCalculate Then bCalculate = winProps.iSeriesID = 22
		If Not bCalculate Then bCalculate = winProps.iSeriesID = 23
		' On a match the running rc is handed to rule 76336 and its result replaces rc; otherwise
		' rc stays "0".
		If bCalculate Then rc = GetWindowInstructionValue_Case1009_R76336(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)

		Return rc
	End Function

#End Region

End Class
