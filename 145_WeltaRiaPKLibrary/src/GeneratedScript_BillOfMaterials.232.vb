' Computes window assembly instruction values as numeric strings by walking chains of rule
' methods, each passing the running result rc down and getting back an updated copy. The Case1012
' and Case1033 entry points build a BOMRule from the window, its parent wrapping and its grille
' app, reset rc to "0", and then call the branch methods whose tests match. Branch methods call
' SetMainProperties and then compare answers read through CSRuleVariableValue. Leaf methods add
' fixed amounts to rc and log each Add step. Custom conditions are cached on the shared winProps
' object through paired CFNotSet_/CF_ fields, so each one is evaluated at most once for each props
' instance, however many rules ask for it.
Imports ZALDETIA.PKLibrary.CutList
Imports ZALDETIA.DataLayer
Imports ZALDETIA.DataAccessInterface
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
Inherits NonCS_BillOfMaterials


#Region "Window Assembly instruction value lookup routines"

''' <summary>
''' Gate for the Case1009 chain: rc is changed only when the unit-type assembly answer is one of
''' three assembled or knocked-down variants. Otherwise the rc it was given comes back unchanged.
''' </summary>
Private Function GetWindowInstructionValue_Case1009_R76336(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1009, ByVal oAttributes As BOMLookupRoutineAttributes) As String
	' SetMainProperties runs before CSRuleVariableValue reads any answers, so the comparisons
	' below are evaluated under rule 76337.
	oRule.SetMainProperties(76337)
	If (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_AssemblyAnswer", RuleVariableTypes.Assembly, winProps.QV4_UnitType_AssemblyAnswer, RuleSections.Exhibit, "Unit Type", "Assembly")) = "Assembled") OrElse _
	   (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_AssemblyAnswer", RuleVariableTypes.Assembly, winProps.QV4_UnitType_AssemblyAnswer, RuleSections.Exhibit, "Unit Type", "Assembly")) = "Knocked Down (Frame Assembled)") OrElse _
	   (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_AssemblyAnswer", RuleVariableTypes.Assembly, winProps.QV4_UnitType_AssemblyAnswer, RuleSections.Exhibit, "Unit Type", "Assembly")) = "Knocked Down (Frame Assembled, Handle Installed)") Then
		' The child receives the same oRule, winProps and oAttributes, so custom conditions it
		' caches stay visible to later rules that share winProps.
		rc = GetWindowInstructionValue_Case1009_R76337(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
	End If
	Return rc
End Function

''' <summary>
''' Leaf rule with two independent additive steps. When both conditions hold, both amounts are
''' added: starting from rc "0", a true isCallFrameWidth(0-7) gives "210", and a true
''' isCallFrameWidth(7-8) then raises it to "510".
''' </summary>
Private Function GetWindowInstructionValue_Case1009_R76337(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1009, ByVal oAttributes As BOMLookupRoutineAttributes) As String
	Dim strRuleValue As String = String.Empty
	Dim sngRule As Single = 0.0
	Dim sngValue As Single = 0.0
	' Lazy evaluation: CustomCondition is called only while the NotSet flag is still True.
	' Clearing the flag afterwards stores the result on winProps for any later rule that uses the
	' same props object.
	If winProps.CFNotSet_isCallFrameWidth07 Then
		winProps.CF_isCallFrameWidth07 = CustomCondition("isCallFrameWidth(0-7)", New CustomBOMValueConditionParam(oAttributes))
		winProps.CFNotSet_isCallFrameWidth07 = False
	End If
	If winProps.CF_isCallFrameWidth07 Then
		strRuleValue = "210"
		' Adds only when rc parses as a number. The branch that replaces rc with strRuleValue is
		' reached only if the constant itself fails to parse.
		If FormatAsSingle(rc, sngRule) Then
			If FormatAsSingle(strRuleValue, sngValue) Then
				rc = SingleToString(sngRule + sngValue)
			Else
				rc = strRuleValue
			End If
		ElseIf rc.Length = 0 Then
			rc = String.Format(m_sError, "76334", "add to")
		End If
		' The Add history entry is written whenever the condition holds, even if rc was not
		' numeric, and it records rc as it stands after this step.
		AddHistoryLogEntryStandardValueRule(76334, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Assembly, "210")
	End If
	' The second condition is checked regardless of the first, so its result is cached even when
	' the first one was true.
	If winProps.CFNotSet_isCallFrameWidth78 Then
		winProps.CF_isCallFrameWidth78 = CustomCondition("isCallFrameWidth(7-8)", New CustomBOMValueConditionParam(oAttributes))
		winProps.CFNotSet_isCallFrameWidth78 = False
	End If
	If winProps.CF_isCallFrameWidth78 Then
		strRuleValue = "300"
		If FormatAsSingle(rc, sngRule) Then
			If FormatAsSingle(strRuleValue, sngValue) Then
				rc = SingleToString(sngRule + sngValue)
			Else
				rc = strRuleValue
			End If
		ElseIf rc.Length = 0 Then
			rc = String.Format(m_sError, "76338", "add to")
		End If
		AddHistoryLogEntryStandardValueRule(76338, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Assembly, "300")
	End If
	Return rc
End Function


''' <summary>
''' Entry point for instruction case 1012. It builds the rule context and props, resets rc to "0",
''' and follows the knocked-down branch only. No BOMLookupRoutineAttributes is created here because
''' none of the rules in this chain call CustomCondition.
''' </summary>
Private Function GetWindowInstructionValue_Case1012(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
	Dim rc As String = String.Empty
	Dim oWindow As WeltaRia.AWindow = SourceWindow
	Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
	Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
	' The wrapping and grille app are copied onto oRule so that CSRuleVariableValue and
	' SetMainProperties work on the full window context.
	oWrapping = oWindow.ParentWrapping
	oGrilleApp = oWindow.Grilleapp
	Dim oRule As BOMRule = New BOMRule()
	oRule.Window = oWindow
	oRule.Wrapping = oWrapping
	oRule.GrilleApp = oGrilleApp
	Dim strRuleValue As String = String.Empty
	Dim winProps As WindowInfo_WNAIV1012 = New WindowInfo_WNAIV1012(oWindow)
	Dim blnAddToRC As Boolean = True
	' blnAddToRC is set True just above, so rc always starts from "0" and later Add steps have a
	' number to sum onto. The Replace entry records that reset under rule 76297.
	If blnAddToRC Then
		strRuleValue = "0"
		rc = strRuleValue
		AddHistoryLogEntryStandardValueRule(76297, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Replace, BomHistoryTargets.Assembly, "0")
	End If
	oRule.SetMainProperties(76623)
	' Any other unit-type answer skips the whole chain and returns "0".
	If (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_AssemblyAnswer", RuleVariableTypes.Assembly, winProps.QV2_UnitType_AssemblyAnswer, RuleSections.Exhibit, "Unit Type", "Assembly")) = "Knocked Down") Then
		rc = GetWindowInstructionValue_Case1012_R76623(AssemblyID, InstructionID, rc, oRule, winProps)
	End If
	Return rc
End Function

''' <summary>
''' Filters by series ID: only the nine listed IDs continue to the jamb-width rules. For any other
''' series, rc is returned unchanged.
''' </summary>
Private Function GetWindowInstructionValue_Case1012_R76623(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1012) As String
	If (winProps.iSeriesID = 5) OrElse _
	   (winProps.iSeriesID = 4) OrElse _
	   (winProps.iSeriesID = 2) OrElse _
	   (winProps.iSeriesID = 6) OrElse _
	   (winProps.iSeriesID = 19) OrElse _
	   (winProps.iSeriesID = 21) OrElse _
	   (winProps.iSeriesID = 22) OrElse _
	   (winProps.iSeriesID = 23) OrElse _
	   (winProps.iSeriesID = 24) Then
		rc = GetWindowInstructionValue_Case1012_R76624(AssemblyID, InstructionID, rc, oRule, winProps)
	End If
	Return rc
End Function

''' <summary>
''' Runs two separate jamb-width tests in order, each calling SetMainProperties first. The standard
''' widths lead to R76625 and the "Other (Jamb Extension Included)" answer leads to R76628. Since
''' one answer cannot match both tests, at most one child runs.
''' </summary>
Private Function GetWindowInstructionValue_Case1012_R76624(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1012) As String
	oRule.SetMainProperties(76625)
	If (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Assembly, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Exhibit, "Frame", "Jamb Width")) = "5 3/8""") OrElse _
	   (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Assembly, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Exhibit, "Frame", "Jamb Width")) = "6 5/8""") OrElse _
	   (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Assembly, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Exhibit, "Frame", "Jamb Width")) = "7 1/4"" (Standard Jamb Width - No Extension)") Then
		' Covers the two listed fractional widths plus the standard 7 1/4" answer. Any other
		' answer except "Other..." leaves rc at its incoming value.
		rc = GetWindowInstructionValue_Case1012_R76625(AssemblyID, InstructionID, rc, oRule, winProps)
	End If
	oRule.SetMainProperties(76628)
	If (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Assembly, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Exhibit, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") Then
		rc = GetWindowInstructionValue_Case1012_R76628(AssemblyID, InstructionID, rc, oRule, winProps)
	End If
	Return rc
End Function

''' <summary>
''' Adds a product-type amount for standard jambs: 600 for doors and 1200 for windows. iBasePType
''' holds a single value, so at most one block fires; with rc "0", a window gives "1200".
''' </summary>
Private Function GetWindowInstructionValue_Case1012_R76625(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1012) As String
	Dim strRuleValue As String = String.Empty
	Dim sngRule As Single = 0.0
	Dim sngValue As Single = 0.0
	' Base product types other than Door or Window fall through both blocks, so rc comes back
	' unchanged and no history entry is logged.
	If winProps.iBasePType = ProductTypes.Door Then
		strRuleValue = "600"
		If FormatAsSingle(rc, sngRule) Then
			If FormatAsSingle(strRuleValue, sngValue) Then
				rc = SingleToString(sngRule + sngValue)
			Else
				rc = strRuleValue
			End If
		ElseIf rc.Length = 0 Then
			rc = String.Format(m_sError, "76622", "add to")
		End If
		AddHistoryLogEntryStandardValueRule(76622, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Assembly, "600")
	End If
	If winProps.iBasePType = ProductTypes.Window Then
		strRuleValue = "1200"
		If FormatAsSingle(rc, sngRule) Then
			If FormatAsSingle(strRuleValue, sngValue) Then
				rc = SingleToString(sngRule + sngValue)
			Else
				rc = strRuleValue
			End If
		ElseIf rc.Length = 0 Then
			rc = String.Format(m_sError, "76626", "add to")
		End If
		AddHistoryLogEntryStandardValueRule(76626, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Assembly, "1200")
	End If
	Return rc
End Function

''' <summary>
''' Same structure as R76625 but with the larger amounts for an extended jamb: 900 for doors and
''' 1800 for windows. Starting from "0", a door returns "900".
''' </summary>
Private Function GetWindowInstructionValue_Case1012_R76628(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1012) As String
	Dim strRuleValue As String = String.Empty
	Dim sngRule As Single = 0.0
	Dim sngValue As Single = 0.0
	If winProps.iBasePType = ProductTypes.Door Then
		strRuleValue = "900"
		If FormatAsSingle(rc, sngRule) Then
			If FormatAsSingle(strRuleValue, sngValue) Then
				rc = SingleToString(sngRule + sngValue)
			Else
				rc = strRuleValue
			End If
		ElseIf rc.Length = 0 Then
			rc = String.Format(m_sError, "76627", "add to")
		End If
		AddHistoryLogEntryStandardValueRule(76627, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Assembly, "900")
	End If
	' Checked after the Door block, but both tests read the same iBasePType, so no product gets
	' both amounts.
	If winProps.iBasePType = ProductTypes.Window Then
		strRuleValue = "1800"
		If FormatAsSingle(rc, sngRule) Then
			If FormatAsSingle(strRuleValue, sngValue) Then
				rc = SingleToString(sngRule + sngValue)
			Else
				rc = strRuleValue
			End If
		ElseIf rc.Length = 0 Then
			rc = String.Format(m_sError, "76629", "add to")
		End If
		AddHistoryLogEntryStandardValueRule(76629, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Assembly, "1800")
	End If
	Return rc
End Function


''' <summary>
''' Entry point for instruction case 1033. It also creates BOMLookupRoutineAttributes, because the
''' leaf rules in this chain call CustomCondition. rc is reset to "0", and then AssemblyID selects
''' the branch.
''' </summary>
Private Function GetWindowInstructionValue_Case1033(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
	Dim rc As String = String.Empty
	Dim oWindow As WeltaRia.AWindow = SourceWindow
	Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
	Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
	oWrapping = oWindow.ParentWrapping
	oGrilleApp = oWindow.Grilleapp
	Dim oRule As BOMRule = New BOMRule()
	oRule.Window = oWindow
	oRule.Wrapping = oWrapping
	oRule.GrilleApp = oGrilleApp
	Dim strRuleValue As String = String.Empty
	Dim winProps As WindowInfo_WNAIV1033 = New WindowInfo_WNAIV1033(oWindow)
	' oAttributes is built from the source window and the assembly ID. It is then wrapped in a new
	' CustomBOMValueConditionParam for each condition evaluated further down.
	Dim oAttributes As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
	Dim blnAddToRC As Boolean = True
	If blnAddToRC Then
		strRuleValue = "0"
		rc = strRuleValue
		AddHistoryLogEntryStandardValueRule(76685, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Replace, BomHistoryTargets.Assembly, "0")
	End If
	' Assembly 216 goes to the R76687 chain and assemblies 214 or 215 go to R76714. Any other ID
	' returns the "0" seed. The two tests exclude each other, so only one chain runs.
	If (AssemblyID = 216) Then
		rc = GetWindowInstructionValue_Case1033_R76687(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
	End If
	If (AssemblyID = 214) OrElse _
	   (AssemblyID = 215) Then
		rc = GetWindowInstructionValue_Case1033_R76714(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
	End If
	Return rc
End Function

''' <summary>
''' Same series filter as case 1012 with the IDs listed in a different order. Unlisted series return
''' rc untouched.
''' </summary>
Private Function GetWindowInstructionValue_Case1033_R76687(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1033, ByVal oAttributes As BOMLookupRoutineAttributes) As String
	If (winProps.iSeriesID = 5) OrElse _
	   (winProps.iSeriesID = 4) OrElse _
	   (winProps.iSeriesID = 2) OrElse _
	   (winProps.iSeriesID = 19) OrElse _
	   (winProps.iSeriesID = 6) OrElse _
	   (winProps.iSeriesID = 21) OrElse _
	   (winProps.iSeriesID = 22) OrElse _
	   (winProps.iSeriesID = 23) OrElse _
	   (winProps.iSeriesID = 24) Then
		rc = GetWindowInstructionValue_Case1033_R76688(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
	End If
	Return rc
End Function

''' <summary>
''' Three sibling tests run in order, each calling SetMainProperties before reading answers, and rc
''' flows through every child whose test matches. A custom overall width of 9.75 or 10.0 satisfies
''' both the first and third tests, so rc goes through R76689 and then R76701.
''' </summary>
Private Function GetWindowInstructionValue_Case1033_R76688(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1033, ByVal oAttributes As BOMLookupRoutineAttributes) As String
	oRule.SetMainProperties(76689)
	' AndAlso binds tighter than OrElse, so this is four alternatives, and each needs the jamb
	' width "Other (Jamb Extension Included)". The extension must be 9 3/4" or 10", or "Custom"
	' with an overall width of exactly 9.75 or 10.0.
	If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Assembly, winProps.QV2_Frame_OtherJambExtensionWidthAnswer, RuleSections.Exhibit, "Frame", "Other Jamb Extension Width")) = "9 3/4"" (Extended to Interior)" AndAlso _
	    CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.Assembly, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Exhibit, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") OrElse _
	   (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Assembly, winProps.QV2_Frame_OtherJambExtensionWidthAnswer, RuleSections.Exhibit, "Frame", "Other Jamb Extension Width")) = "10"" (Extended to Interior)" AndAlso _
	    CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.Assembly, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Exhibit, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") OrElse _
	   (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Assembly, winProps.QV2_Frame_OtherJambExtensionWidthAnswer, RuleSections.Exhibit, "Frame", "Other Jamb Extension Width")) = "Custom" AndAlso _
	    CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.Assembly, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Exhibit, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso _
	    CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Assembly, winProps.QV4_Frame_CustomJambOverallWidthFloatValue, RuleSections.Exhibit, "Frame", "Custom Jamb Overall Width")) = 9.75) OrElse _
	    CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Assembly, winProps.QV2_Frame_OtherJambExtensionWidthAnswer, RuleSections.Exhibit, "Frame", "Other Jamb Extension Width")) = "Custom" AndAlso _
	    CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.Assembly, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Exhibit, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso _
	    CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Assembly, winProps.QV4_Frame_CustomJambOverallWidthFloatValue, RuleSections.Exhibit, "Frame", "Custom Jamb Overall Width")) = 10.0 Then
		rc = GetWindowInstructionValue_Case1033_R76689(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
	End If
	oRule.SetMainProperties(76694)
	' Matches custom widths below 9.25 except exactly 8.25. For example, 8.0 passes and 8.25
	' fails. The trailing <> test sits outside the parentheses but is still joined by AndAlso.
	If (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.Assembly, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Exhibit, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso _
	    CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Assembly, winProps.QV2_Frame_OtherJambExtensionWidthAnswer, RuleSections.Exhibit, "Frame", "Other Jamb Extension Width")) = "Custom" AndAlso _
	    CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Assembly, winProps.QV4_Frame_CustomJambOverallWidthFloatValue, RuleSections.Exhibit, "Frame", "Custom Jamb Overall Width")) < 9.25) AndAlso _
	    CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Assembly, winProps.QV4_Frame_CustomJambOverallWidthFloatValue, RuleSections.Exhibit, "Frame", "Custom Jamb Overall Width")) <> 8.25 Then
		rc = GetWindowInstructionValue_Case1033_R76694(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
	End If
	oRule.SetMainProperties(76701)
	' Matches only custom widths strictly above 9.25. Exactly 9.25 passes neither this test nor
	' the one before it, so only the first test can route that width.
	If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Assembly, winProps.QV2_Frame_OtherJambExtensionWidthAnswer, RuleSections.Exhibit, "Frame", "Other Jamb Extension Width")) = "Custom" AndAlso _
	    CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.Assembly, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Exhibit, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso _
	    CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Assembly, winProps.QV4_Frame_CustomJambOverallWidthFloatValue, RuleSections.Exhibit, "Frame", "Custom Jamb Overall Width")) > 9.25) Then
		rc = GetWindowInstructionValue_Case1033_R76701(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
	End If
	Return rc
End Function

''' <summary>
''' Adds a tiered amount based on groups of custom width conditions: 90 if any of (4), (5) or (6)
''' hold, 120 for (7) or (8), 180 for (9) or (10), and 240 for (12). Groups are independent, so
''' several can add. For example, from "0", true for (5) and (12) gives "330".
''' </summary>
Private Function GetWindowInstructionValue_Case1033_R76689(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1033, ByVal oAttributes As BOMLookupRoutineAttributes) As String
	Dim strRuleValue As String = String.Empty
	Dim sngRule As Single = 0.0
	Dim sngValue As Single = 0.0
	Dim blnCondition As Boolean
	If winProps.CFNotSet_isCallFrameWidth4 Then
		winProps.CF_isCallFrameWidth4 = CustomCondition("isCallFrameWidth(4)", New CustomBOMValueConditionParam(oAttributes))
		winProps.CFNotSet_isCallFrameWidth4 = False
	End If
	blnCondition = winProps.CF_isCallFrameWidth4
	' Conditions within a group short-circuit. If isCallFrameWidth(4) is true, (5) and (6) are
	' never evaluated here and their NotSet flags stay True for later rules.
	If Not blnCondition Then
		If winProps.CFNotSet_isCallFrameWidth5 Then
			winProps.CF_isCallFrameWidth5 = CustomCondition("isCallFrameWidth(5)", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameWidth5 = False
		End If
		blnCondition = winProps.CF_isCallFrameWidth5
	End If
	If Not blnCondition Then
		If winProps.CFNotSet_isCallFrameWidth6 Then
			winProps.CF_isCallFrameWidth6 = CustomCondition("isCallFrameWidth(6)", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameWidth6 = False
		End If
		blnCondition = winProps.CF_isCallFrameWidth6
	End If
	' blnCondition now holds the OR of the group. The shared add-or-error logic then runs once per
	' group, not once per condition.
	If blnCondition Then
		strRuleValue = "90"
		If FormatAsSingle(rc, sngRule) Then
			If FormatAsSingle(strRuleValue, sngValue) Then
				rc = SingleToString(sngRule + sngValue)
			Else
				rc = strRuleValue
			End If
		ElseIf rc.Length = 0 Then
			rc = String.Format(m_sError, "76686", "add to")
		End If
		AddHistoryLogEntryStandardValueRule(76686, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Assembly, "90")
	End If
	If winProps.CFNotSet_isCallFrameWidth7 Then
		winProps.CF_isCallFrameWidth7 = CustomCondition("isCallFrameWidth(7)", New CustomBOMValueConditionParam(oAttributes))
		winProps.CFNotSet_isCallFrameWidth7 = False
	End If
	' blnCondition is overwritten here rather than combined, so the result of the previous group
	' has no effect on this one.
	blnCondition = winProps.CF_isCallFrameWidth7
	If Not blnCondition Then
		If winProps.CFNotSet_isCallFrameWidth8 Then
			winProps.CF_isCallFrameWidth8 = CustomCondition("isCallFrameWidth(8)", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameWidth8 = False
		End If
		blnCondition = winProps.CF_isCallFrameWidth8
	End If
	If blnCondition Then
		strRuleValue = "120"
		If FormatAsSingle(rc, sngRule) Then
			If FormatAsSingle(strRuleValue, sngValue) Then
				rc = SingleToString(sngRule + sngValue)
			Else
				rc = strRuleValue
			End If
		ElseIf rc.Length = 0 Then
			rc = String.Format(m_sError, "76690", "add to")
		End If
		AddHistoryLogEntryStandardValueRule(76690, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Assembly, "120")
	End If
	If winProps.CFNotSet_isCallFrameWidth9 Then
		winProps.CF_isCallFrameWidth9 = CustomCondition("isCallFrameWidth(9)", New CustomBOMValueConditionParam(oAttributes))
		winProps.CFNotSet_isCallFrameWidth9 = False
	End If
	blnCondition = winProps.CF_isCallFrameWidth9
	If Not blnCondition Then
		If winProps.CFNotSet_isCallFrameWidth10 Then
			winProps.CF_isCallFrameWidth10 = CustomCondition("isCallFrameWidth(10)", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameWidth10 = False
		End If
		blnCondition = winProps.CF_isCallFrameWidth10
	End If
	If blnCondition Then
		strRuleValue = "180"
		If FormatAsSingle(rc, sngRule) Then
			If FormatAsSingle(strRuleValue, sngValue) Then
				rc = SingleToString(sngRule + sngValue)
			Else
				rc = strRuleValue
			End If
		ElseIf rc.Length = 0 Then
			rc = String.Format(m_sError, "76691", "add to")
		End If
		AddHistoryLogEntryStandardValueRule(76691, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Assembly, "180")
	End If
	' This last step tests a single condition directly without using blnCondition, the same way as
	' the R76337 leaf.
	If winProps.CFNotSet_isCallFrameWidth12 Then
		winProps.CF_isCallFrameWidth12 = CustomCondition("isCallFrameWidth(12)", New CustomBOMValueConditionParam(oAttributes))
		winProps.CFNotSet_isCallFrameWidth12 = False
	End If
	If winProps.CF_isCallFrameWidth12 Then
		strRuleValue = "240"
		If FormatAsSingle(rc, sngRule) Then
			If FormatAsSingle(strRuleValue, sngValue) Then
				rc = SingleToString(sngRule + sngValue)
			Else
				rc = strRuleValue
			End If
		ElseIf rc.Length = 0 Then
			rc = String.Format(m_sError, "76692", "add to")
		End If
		' Like every Add entry, this logs the amount as its constant string "240" alongside the
		' running total held in rc.
		AddHistoryLogEntryStandardValueRule(76692, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Assembly, "240")
	End If
	Return rc
End Function


#End Region

End Class
