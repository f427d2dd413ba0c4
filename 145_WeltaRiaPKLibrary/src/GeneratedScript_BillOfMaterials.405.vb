' Builds a window part's option value code for window case 501 by running three rules in a fixed
' order, each of which may append a two-letter color code to the incoming string. Each rule first
' retags the shared rule object with its own rule number through SetMainProperties. It then tests
' the exterior handle color answer and, when that answer is "Color Match", the paint and color
' answers taken from the window properties. A passing rule appends its code and writes a history
' entry carrying the string built so far, and the accumulated string is returned.
Imports System.Data.SqlClient
Imports ZALDETIA.DataClasses
Imports ZALDETIA.BaseClasses
Imports ZALDETIA.ClassLibrary
Imports ZALDETIA.DataAccessInterface
Imports ZALDETIA.DataAccessLayer
Imports ZALDETIA.InterfaceLayer
Imports WeltaRia.PKSettings
Imports ZALDETIA.BillOfMaterials
Imports ZALDETIA.SmartRuleBOMScriptAssist


Partial Public Class GeneratedScript_BillOfMaterials
	Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials

#Region "Generated Script Methods - DO NOT MODIFY CODE IN THIS REGION UNLESS ABSOLUTELY NECESSARY!"
	''' <summary>
	''' Returns rc with any passing rule's code appended; because rc is passed ByVal, the caller's
	''' own variable is untouched and only the return value carries the result. For example, rc "X"
	''' with a "Brown" handle answer comes back as "XBR".
	''' </summary>
	Private Function GetWindowPartIDValue_Case501_R87586( _
		ByVal AssemblyID As Integer, _
		ByVal PartID As Integer, _
		ByVal rc As String, _
		oRule As BOMRule, _
		ByVal winProps As WindowInfo_WNPC501, _
		ByVal oAttributes As BOMLookupRoutineAttributes) _
		As String

		' Holds the code of the rule that just passed; it is only read inside a passing branch, so
		' its empty starting value is never appended.
		Dim ssql As String = String.Empty

		' Each rule's first assignment overwrites bFlag, so no result carries over from one rule
		' into the next.
		Dim bFlag As Boolean

		' The rule number is set on oRule before its conditions are evaluated, because the same
		' object goes into every CSRuleVariableValue call and is retagged for 87562 and 87563
		' below; each SetMainProperties call must stay ahead of its own rule's conditions.
		oRule.SetMainProperties(87561, 0, 0, 501, 0, 0)

		' A direct "White" answer passes at once; otherwise the three "Color Match" groups below
		' are tried, each only while bFlag is still False, so the rule is an OR of AND groups.
		bFlag = (CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Exterior Handle Color")) = "White")
		If bFlag = False Then

			' Exterior-only paint: the exterior color decides. Inside a group, each test runs only
			' if the previous one held, and white applies to any exterior color except the two
			' excluded ones.
			bFlag = (CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Exterior Handle Color")) = "Color Match")
			If bFlag = True Then
				bFlag = (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Exterior")
			End If
			If bFlag = True Then
				bFlag = (CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV21_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown")
			End If
			If bFlag = True Then
				bFlag = (CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV21_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) <> "A-23 gentek black")
			End If

		End If
		' Same paint inside and out, so the Paint Color answer is checked instead of Exterior
		' Color, with the same two exclusions.
		If bFlag = False Then

			bFlag = (CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Exterior Handle Color")) = "Color Match")
			If bFlag = True Then
				bFlag = (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)")
			End If
			If bFlag = True Then
				bFlag = (CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Question, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown")
			End If
			If bFlag = True Then
				bFlag = (CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Question, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) <> "A-23 gentek black")
			End If

		End If
		' Different paint inside and out, so the exterior color is checked again, as in the first
		' group.
		If bFlag = False Then

			bFlag = (CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Exterior Handle Color")) = "Color Match")
			If bFlag = True Then
				bFlag = (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)")
			End If
			If bFlag = True Then
				bFlag = (CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV21_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown")
			End If
			If bFlag = True Then
				bFlag = (CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV21_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) <> "A-23 gentek black")
			End If

		End If
		' For example, with rc empty and a "White" answer, rc becomes "WH" and the history entry
		' is written with rc "WH" and value "WH".
		If bFlag = True Then

			ssql = "WH"
			rc &= ssql
			' The entry receives rc after the append, so it records the accumulated string rather
			' than only the new code.
			AddHistoryLogEntryStandardValueRule(87561, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.WindowPartOptionValue, "WH")

		End If

		' Brown rule: its groups mirror the white rule, with equality tests replacing the
		' exclusions.
		oRule.SetMainProperties(87562, 0, 0, 501, 0, 0)

		' The brown color test is the exact opposite of one of the white rule's exclusions, so for
		' any "Color Match" case the white and brown rules cannot both pass.
		bFlag = (CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Exterior Handle Color")) = "Brown")
		If bFlag = False Then

			bFlag = (CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Exterior Handle Color")) = "Color Match")
			If bFlag = True Then
				bFlag = (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Exterior")
			End If
			If bFlag = True Then
				bFlag = (CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV21_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown")
			End If

		End If
		If bFlag = False Then

			bFlag = (CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Exterior Handle Color")) = "Color Match")
			If bFlag = True Then
				bFlag = (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)")
			End If
			If bFlag = True Then
				bFlag = (CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Question, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown")
			End If

		End If
		If bFlag = False Then

			bFlag = (CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Exterior Handle Color")) = "Color Match")
			If bFlag = True Then
				bFlag = (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)")
			End If
			If bFlag = True Then
				bFlag = (CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV21_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown")
			End If

		End If
		' For example, with "Color Match", paint "Exterior" and exterior color "A-19 gentek
		' commercial brown", the white rule fails on its exclusion and this branch appends "BR".
		If bFlag = True Then

			ssql = "BR"
			rc &= ssql
			AddHistoryLogEntryStandardValueRule(87562, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.WindowPartOptionValue, "BR")

		End If

		' Black rule: same structure, testing the black option in each "Color Match" group.
		oRule.SetMainProperties(87563, 0, 0, 501, 0, 0)

		' A "Black" answer passes directly. Otherwise the matching color answer must equal "A-23
		' gentek black", which the white rule excludes and the brown rule never matches.
		bFlag = (CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Exterior Handle Color")) = "Black")
		If bFlag = False Then

			bFlag = (CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Exterior Handle Color")) = "Color Match")
			If bFlag = True Then
				bFlag = (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Exterior")
			End If
			If bFlag = True Then
				bFlag = (CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV21_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) = "A-23 gentek black")
			End If

		End If
		If bFlag = False Then

			bFlag = (CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Exterior Handle Color")) = "Color Match")
			If bFlag = True Then
				bFlag = (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)")
			End If
			If bFlag = True Then
				bFlag = (CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Question, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) = "A-23 gentek black")
			End If

		End If
		If bFlag = False Then

			bFlag = (CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Exterior Handle Color")) = "Color Match")
			If bFlag = True Then
				bFlag = (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)")
			End If
			If bFlag = True Then
				bFlag = (CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Question, winProps.QV21_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) = "A-23 gentek black")
			End If

		End If
		' For example, with "Color Match", paint "Yes (Exterior and Interior Same)" and paint
		' color "A-23 gentek black", the white and brown rules fail and rc gains "BK".
		If bFlag = True Then

			ssql = "BK"
			rc &= ssql
			AddHistoryLogEntryStandardValueRule(87563, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.WindowPartOptionValue, "BK")

		End If

		' If CSRuleVariableValue returns the same answer for a question on every call, at most one
		' code is appended. A handle answer other than the three colors and "Color Match", or a
		' "Color Match" with any other paint answer, leaves rc unchanged.
		Return rc

	End Function
#End Region

End Class
