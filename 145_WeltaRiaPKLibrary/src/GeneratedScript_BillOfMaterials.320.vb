' Computes bill-of-materials color codes for window case 858 from the invoice answers held on a
' WindowInfo_WNAIV858. Each function receives the current result rc and tests one or more rules in
' order. Before each test, oRule is stamped with that rule's id. On a match, rc becomes either a
' fixed code or the "Exterior Frame Color" instruction of the "Unit" assembly, and a history entry
' is logged. A rule that does not match leaves rc untouched, so the incoming rc is the fallback.
' R87422 chains these functions: it sets the frame color first, then hands the current rc to
' R87437 or R87438 depending on the Complete Door answer.
Option Strict Off
Option Explicit On

Imports System.Math
Imports WeltaRia.Interface
Imports WeltaRia.DataAccess

#If MAIN_BUILD OrElse LOGIC_BUILD Then
Imports PK3.ParadigmPlus.BusinessLogic
Imports PK3.ParadigmPlus.BusinessLogic.DataAccess
#End If

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits PKLibrary.NonCS_BillOfMaterials

#Region "Rules for Window (Case: '858')"

	''' <summary>
	''' Returns the Unit's Exterior Frame Color when the lock color is in the listed set or the lock
	''' type is neither mortise type. Otherwise it returns rc exactly as received. For example,
	''' "Mortise Two Point" with "Color Match" matches, while "Mortise Two Point" with a color
	''' outside the list returns the incoming rc.
	''' </summary>
	Private Function GetWindowInstructionValue_Case858_R83487(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV858, ByVal oAttributes As PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		' value is only copied into rc inside a matching branch, so this empty initial string
		' never becomes the result by itself.
		Dim value As String = String.Empty 'Initialize value
		' The id 70059 stamped here is the same id passed to the history entry below. Keep both in
		' step when renumbering the rule.
		oRule.SetMainProperties(70059, 0, 858, 0, 0, 0)

		' Because of the Not(...) term, any lock type other than Mortise One Point or Mortise Two
		' Point satisfies the whole condition whatever the color. OrElse stops at the first true
		' term, so later answers are not read once one matches.
		If CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV4_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Color Match" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV4_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Door Exterior Color / Brass Plated Interior" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV4_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Door Exterior Color / Brushed Chrome Interior" OrElse Not (CSRuleVariableValue(oRule, New RuleVariable("QV5_Hardware_LockTypeAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV5_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise One Point" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV5_Hardware_LockTypeAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV5_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise Two Point") OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV4_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "White ext White Int" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV4_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Black Ext White Int" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV4_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Brown Ext White Int" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV4_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Cream Ext Cream Int" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV4_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Contemporary White Ext White Int" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV4_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Contemporary Brown Ext White Int" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV4_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Contemporary Black Ext White Int" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV4_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Contemporary Cream Ext Cream Int" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV4_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Euro White Ext White Int" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV4_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Euro Brown Ext White Int" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV4_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Euro Black Ext White Int" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV4_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Euro Cream Ext Cream Int" Then
			' The color is read from the Unit assembly's "Exterior Frame Color" instruction, not
			' from this window's own answers.
			value = GetOtherAssemblyInstructionValue(oAttributes, "Unit", "Exterior Frame Color")

		' Despite the indentation, this assignment and the history entry below sit inside the If,
		' so they run only on a match.
		rc = value
		' The virtual-function log records the lookup name and its two arguments rather than the
		' color that came back.
		AddHistoryLogEntryVirtualFunctionRule(70059, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Std_Value, BomHistoryTargets.Finish, "Get Other Assembly Instruction Value", New String() {"Unit","Exterior Frame Color"})
		End If
		' When the condition failed, this is the rc the caller passed in.
		Return rc
	End Function

	''' <summary>
	''' Maps the lock color answer to BLANC, NOIR, BRUN or CREME using four separate Ifs rather than
	''' ElseIf. The four answer lists share no entry, so at most one fires, and with no match the
	''' incoming rc is returned. For example, "Euro Black Ext Black Int" appears only in the NOIR
	''' list and yields "NOIR".
	''' </summary>
	Private Function GetWindowInstructionValue_Case858_R83489(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV858, ByVal oAttributes As PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		Dim value As String = String.Empty 'Initialize value
		' Rule 86350 governs the white variants. Its id must match the history call inside the
		' branch.
		oRule.SetMainProperties(86350, 0, 858, 0, 0, 0)

		' The answers are compared against these literal spellings, including the lowercase "ext"
		' in "White ext White Int".
		If CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV4_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "White ext White Int" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV4_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Euro White Ext White Int" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV4_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Contemporary White Ext White Int" Then
			value = "BLANC"
			'BLANC

		rc = value
		' The standard-value log records the fixed code that was assigned.
		AddHistoryLogEntryStandardValueRule(86350, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Std_Value, BomHistoryTargets.Finish, "BLANC")
			End If
			' oRule is re-stamped before the next test whether or not the previous rule fired, so
			' each condition is evaluated under its own id.
			oRule.SetMainProperties(86352, 0, 858, 0, 0, 0)

			' "Euro Black Ext Black Int" is the only black-interior answer in this set. It is
			' absent from R83487's list, so there it matches only through the lock-type clause.
			If CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV4_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Black Ext White Int" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV4_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Euro Black Ext White Int" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV4_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Euro Black Ext Black Int" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV4_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Contemporary Black Ext White Int" Then
			value = "NOIR"
			'NOIR

		rc = value
		AddHistoryLogEntryStandardValueRule(86352, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Std_Value, BomHistoryTargets.Finish, "NOIR")
			End If
			' Rule 86353 handles the three brown-exterior answers.
			oRule.SetMainProperties(86353, 0, 858, 0, 0, 0)

			If CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV4_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Brown Ext White Int" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV4_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Euro Brown Ext White Int" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV4_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Contemporary Brown Ext White Int" Then
			value = "BRUN"
			'BRUN

		rc = value
		AddHistoryLogEntryStandardValueRule(86353, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Std_Value, BomHistoryTargets.Finish, "BRUN")
			End If
			' The cream rule uses id 83490 rather than continuing the 8635x run, and the history
			' call below must use the same number.
			oRule.SetMainProperties(83490, 0, 858, 0, 0, 0)

			If CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV4_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Cream Ext Cream Int" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV4_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Euro Cream Ext Cream Int" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV4_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Contemporary Cream Ext Cream Int" Then
			value = "CREME"
			'CREME

		rc = value
		AddHistoryLogEntryStandardValueRule(83490, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Std_Value, BomHistoryTargets.Finish, "CREME")
			End If
		' If none of the four lists matched, rc still holds the caller's value.
		Return rc
	End Function

	''' <summary>
	''' First sets rc to the Unit's Exterior Frame Color when paint is "No" or "Unanswered", or when
	''' either hardware color answer is "Color Match". It then delegates on the Complete Door
	''' answer, passing the current rc along. Example: paint "No", "Complete Door (2 Sets of
	''' Panel)", handle "White" gives the frame color first, which R87437 then replaces with
	''' "BLANC".
	''' </summary>
	Private Function GetWindowInstructionValue_Case858_R87422(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV858, ByVal oAttributes As PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		Dim value As String = String.Empty 'Initialize value
		oRule.SetMainProperties(87421, 0, 858, 0, 0, 0)

		' Four alternatives joined by OrElse. The lock color and the Luma handle color are
		' separate answers, and "Color Match" on either one is enough.
		If CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV6_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "No" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV6_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Unanswered" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV4_Hardware_LockColorAnswer, RuleSections.Hardware, "Hardware", "Lock Color")) = "Color Match" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV7_Hardware_LumaExteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Exterior Handle Color")) = "Color Match" Then
			value = GetOtherAssemblyInstructionValue(oAttributes, "Unit", "Exterior Frame Color")

		rc = value
		' Logged only when the frame color was taken.
		AddHistoryLogEntryVirtualFunctionRule(87421, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Std_Value, BomHistoryTargets.Finish, "Get Other Assembly Instruction Value", New String() {"Unit","Exterior Frame Color"})
			End If
			' The delegating rules are stamped with case 0 instead of 858 and log no history of
			' their own. Only the rules inside the called function add entries.
			oRule.SetMainProperties(87437, 0, 0, 0, 0, 0)

			If CSRuleVariableValue(oRule, New RuleVariable("QV9_Frame_CompleteDoorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV9_Frame_CompleteDoorAnswer, RuleSections.Hardware, "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)" Then
			' The current rc goes in as the fallback, so if no handle rule matches inside, the
			' frame color from rule 87421 survives.
			value = GetWindowInstructionValue_Case858_R87437(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)

		' value is the called function's return, which equals the passed rc on a no-match, so this
		' assignment does not blank the result.
		rc = value
		End If
			oRule.SetMainProperties(87438, 0, 0, 0, 0, 0)

			' The two door answers are different strings, so at most one delegation runs. Any
			' other answer skips both and keeps rc.
			If CSRuleVariableValue(oRule, New RuleVariable("QV9_Frame_CompleteDoorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV9_Frame_CompleteDoorAnswer, RuleSections.Hardware, "Frame", "Complete Door")) = "Half Door (1 Set of Panel)" Then
			' Receives the same arguments, and its return replaces rc just as in the complete-door
			' branch.
			value = GetWindowInstructionValue_Case858_R87438(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)

		rc = value
		End If
		' The result is the last rule that fired, or the caller's rc if none did.
		Return rc
	End Function

	''' <summary>
	''' Maps the Luma exterior handle color to BLANC, BRUN or NOIR. It is called from R87422 only
	''' for a complete door, with rc already possibly holding the frame color. Each branch either
	''' assigns a fixed code or leaves rc alone.
	''' </summary>
	Private Function GetWindowInstructionValue_Case858_R87437(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV858, ByVal oAttributes As PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		Dim value As String = String.Empty 'Initialize value
		' Rule 87423 covers the plain "White" handle only. A "Color Match" handle never yields
		' BLANC here.
		oRule.SetMainProperties(87423, 0, 858, 0, 0, 0)

		If CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV7_Hardware_LumaExteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Exterior Handle Color")) = "White" Then
			value = "BLANC"
			'BLANC

		rc = value
		AddHistoryLogEntryStandardValueRule(87423, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Std_Value, BomHistoryTargets.Finish, "BLANC")
			End If
			oRule.SetMainProperties(87424, 0, 858, 0, 0, 0)

			' AndAlso binds tighter than OrElse, so this reads as a "Brown" handle or one of three
			' grouped "Color Match" cases. Those cases are paint "Exterior" with exterior color
			' A-19, paint "Same" with paint color A-19, and paint "Different" with exterior color
			' A-19. For example, "Same" with only the exterior color set to A-19 does not match,
			' because that alternative reads the Paint Color answer.
			If CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV7_Hardware_LumaExteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Exterior Handle Color")) = "Brown" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV7_Hardware_LumaExteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Exterior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV6_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Exterior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV10_ColorFinish_ExteriorColorAnswer, RuleSections.Hardware, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV7_Hardware_LumaExteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Exterior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV6_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.Hardware, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV7_Hardware_LumaExteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Exterior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV6_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV10_ColorFinish_ExteriorColorAnswer, RuleSections.Hardware, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown" Then
			value = "BRUN"
			'BRUN

		rc = value
		' Logged with rule id 87424, which must match the stamp above.
		AddHistoryLogEntryStandardValueRule(87424, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Std_Value, BomHistoryTargets.Finish, "BRUN")
			End If
			' Rule 87425 mirrors the brown rule for black.
			oRule.SetMainProperties(87425, 0, 858, 0, 0, 0)

			' Same grouping as the brown rule, with "A-23 gentek black" in place of A-19. A handle
			' of "Color Match" with any other color matches none of the three rules.
			If CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV7_Hardware_LumaExteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Exterior Handle Color")) = "Black" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV7_Hardware_LumaExteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Exterior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV6_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Exterior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV10_ColorFinish_ExteriorColorAnswer, RuleSections.Hardware, "Color / Finish", "Exterior Color")) = "A-23 gentek black" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV7_Hardware_LumaExteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Exterior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV6_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.Hardware, "Color / Finish", "Paint Color")) = "A-23 gentek black" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV7_Hardware_LumaExteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Exterior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV6_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.InvoiceQuestion, winProps.QV10_ColorFinish_ExteriorColorAnswer, RuleSections.Hardware, "Color / Finish", "Exterior Color")) = "A-23 gentek black" Then
			value = "NOIR"
			'NOIR

		rc = value
		AddHistoryLogEntryStandardValueRule(87425, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Std_Value, BomHistoryTargets.Finish, "NOIR")
			End If
		' Without a match, rc is returned as given, which for a Color Match handle with an
		' unlisted color is the frame color set by the caller.
		Return rc
	End Function

#End Region

End Class	'GeneratedScript_BillOfMaterials
