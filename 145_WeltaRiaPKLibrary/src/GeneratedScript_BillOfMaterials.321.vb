' Works out bill-of-materials instruction values for a window by running a chain of rules against
' the window's recorded answers. Each rule routine re-tags one shared BOMRule with
' SetMainProperties and then tests answers through CSRuleVariableValue. When a test passes, the
' routine overwrites its running result and writes a history entry, so the last rule that matches
' sets the value. The case 855 entry point builds that BOMRule from the source window, its parent
' wrapping and its grille app, wraps the window in a typed property object, and picks one of two
' rule routines by series ID. Every routine takes the current result as rc and returns it
' unchanged when no rule matches.
Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

#Region "INSTRUCTION RULE IMPLEMENTATIONS"

'	Item #258 - 'QC - Hardware - Luma Latch Exterior Image and Color Code'
	Private Function GetWindowInstructionValue_Case858_R87438(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV858, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' retval only holds the literal from a matching rule; the function returns rc, so if no
        ' rule matches, the value passed in by the caller comes back untouched.
        Dim retval As String = String.Empty

		' The shared oRule is re-tagged before each condition is tested, and its first argument is
		' the same number that the matching history entry logs.
		oRule.SetMainProperties(87436, 0, 858, 0, 0, 0)
		' Rule 87436 covers only a direct "Luma White" lock colour answer and has no colour-match
		' path, unlike the two rules after it.
		If (CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.VariableWndAttribute, winProps.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Luma White") Then
			retval = "BLANC"
			rc = retval
			' The history entry records the rule number, the resulting value, the assembly and the
			' instruction, with the action and target marked as setting an instruction value.
			AddHistoryLogEntryStandardValueRule(87436, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Instruction, "BLANC")
		End If
		oRule.SetMainProperties(87439, 0, 858, 0, 0, 0)
		' Matches "Luma Brown" directly, or "Color Match" combined with brown paint. The brown is
		' read from Exterior Color when Paint is "Exterior" or "Yes (Exterior and Interior
		' Different)", and from Paint Color when Paint is "Yes (Exterior and Interior Same)".
		' Example: Lock Color "Color Match", Paint "Yes (Exterior and Interior Same)", Paint Color
		' "A-19 gentek commercial brown" gives BRUN. OrElse and AndAlso short-circuit, so later
		' lookups run only when earlier ones leave the result open.
		If (CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.VariableWndAttribute, winProps.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Luma Brown") OrElse ((CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.VariableWndAttribute, winProps.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Color Match") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintAnswer", RuleVariableTypes.VariableWndAttribute, winProps.QV6_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Exterior") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.VariableWndAttribute, winProps.QV10_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown")) OrElse ((CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.VariableWndAttribute, winProps.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Color Match") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintAnswer", RuleVariableTypes.VariableWndAttribute, winProps.QV6_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.VariableWndAttribute, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown")) OrElse ((CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.VariableWndAttribute, winProps.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Color Match") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintAnswer", RuleVariableTypes.VariableWndAttribute, winProps.QV6_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.VariableWndAttribute, winProps.QV10_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown")) Then
			retval = "BRUN"
			rc = retval
			AddHistoryLogEntryStandardValueRule(87439, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Instruction, "BRUN")
		End If
		oRule.SetMainProperties(87440, 0, 858, 0, 0, 0)
		' Built the same way as the brown rule, but with "Luma Black" and "A-23 gentek black". A
		' match here overwrites any earlier BLANC or BRUN, because this rule is evaluated last.
		If (CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.VariableWndAttribute, winProps.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Luma Black") OrElse ((CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.VariableWndAttribute, winProps.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Color Match") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintAnswer", RuleVariableTypes.VariableWndAttribute, winProps.QV6_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Exterior") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.VariableWndAttribute, winProps.QV10_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) = "A-23 gentek black")) OrElse ((CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.VariableWndAttribute, winProps.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Color Match") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintAnswer", RuleVariableTypes.VariableWndAttribute, winProps.QV6_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.VariableWndAttribute, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) = "A-23 gentek black")) OrElse ((CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockColorAnswer", RuleVariableTypes.VariableWndAttribute, winProps.QV4_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Color Match") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintAnswer", RuleVariableTypes.VariableWndAttribute, winProps.QV6_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.VariableWndAttribute, winProps.QV10_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) = "A-23 gentek black")) Then
			retval = "NOIR"
			rc = retval
			AddHistoryLogEntryStandardValueRule(87440, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Instruction, "NOIR")
		End If

		' Returns rc, which is the last matching rule's literal, or the caller's incoming value if
		' none matched.
		Return rc
	End Function


	''' <summary>
	''' Takes the window to evaluate, plus the assembly and instruction IDs that go into every
	''' history entry written below.
	''' </summary>
	Private Function GetWindowInstructionValue_Case855(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		Dim retval As String = String.Empty
		Dim oParentWindow As WeltaRia.AWindow
		Dim oParentWrapping As WeltaRia.MIREVELWrapping
		Dim oGrilleApp As WeltaRia.AGrilleApp
		Dim oRule As BOMRule
		Dim oAttributes As BOMLookupRoutineAttributes
		oParentWindow = SourceWindow
		oParentWrapping = Nothing
		oGrilleApp = Nothing
		' The wrapping and grille app are read from the window, so SourceWindow must not be
		' Nothing; otherwise these member accesses throw.
		oParentWrapping = oParentWindow.ParentWrapping
		oGrilleApp = oParentWindow.Grilleapp
		' One BOMRule carries the window context and is shared by every rule that the chosen
		' routine evaluates.
		oRule = New BOMRule
		oRule.Window = oParentWindow
		oRule.Wrapping = oParentWrapping
		oRule.GrilleApp = oGrilleApp
		' winProps gives typed access to this window's answers for the rule routines.
		Dim winProps As New WindowInfo_WNAIV855(oParentWindow)
		oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
		' Series 1 and 18 use the R70975 chain. The next test is the exact complement, so exactly
		' one routine runs. Example: series 18 takes this branch, and series 5 takes the next one.
		If (winProps.iSeriesID = 1) OrElse (winProps.iSeriesID = 18) Then
			' retval is still empty here, so the routine starts with an empty rc.
			retval = GetWindowInstructionValue_Case855_R70975(AssemblyID, InstructionID, retval, oRule, winProps, oAttributes)
		End If
		If (winProps.iSeriesID <> 1) AndAlso (winProps.iSeriesID <> 18) Then
			retval = GetWindowInstructionValue_Case855_R70981(AssemblyID, InstructionID, retval, oRule, winProps, oAttributes)
		End If

		' Returns an empty string if the chosen routine matched no rule.
		Return retval
	End Function


	''' <summary>
	''' The order of rules sets priority. The frame colour from the Unit assembly comes first, the
	''' door-type sub-routines may replace it, and the hardware finish literals replace both when
	''' they match.
	''' </summary>
	Private Function GetWindowInstructionValue_Case855_R70975(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV855, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' As in the other routine, retval only holds a matched value, and rc is what is returned.
        Dim retval As String = String.Empty

		oRule.SetMainProperties(87416, 0, 855, 0, 0, 0)
		' Passes if either answer is "Color Match", if the lock colour is one of the two "Door
		' Exterior Color" variants, or if the lock type is neither mortise option. Any non-mortise
		' lock type therefore takes the frame colour, whatever the colour answers are.
		If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.VariableWndAttribute, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Color Match") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.VariableWndAttribute, winProps.QV3_Hardware_LumaExteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Exterior Handle Color")) = "Color Match") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.VariableWndAttribute, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Door Exterior Color / Brass Plated Interior") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.VariableWndAttribute, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Door Exterior Color / Brushed Chrome Interior") OrElse ((CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockTypeAnswer", RuleVariableTypes.VariableWndAttribute, winProps.QV4_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) <> "Mortise Two Point") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_Hardware_LockTypeAnswer", RuleVariableTypes.VariableWndAttribute, winProps.QV4_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) <> "Mortise One Point")) Then
			' Copies the value of the "Exterior Frame Color" instruction from the "Unit" assembly
			' rather than using a fixed literal.
			retval = GetOtherAssemblyInstructionValue(oAttributes, "Unit", "Exterior Frame Color")
			rc = retval
			' This history variant also records the name of the lookup function and both of its
			' arguments, so the log shows where the copied value came from.
			AddHistoryLogEntryVirtualFunctionRule(87416, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Unit", "Exterior Frame Color")
		End If
		' Unlike the value rules, this rule and the next pass 0 as the third tag argument, and
		' they do not log here. The sub-routine receives the current rc, and whatever it returns
		' replaces rc.
		oRule.SetMainProperties(87442, 0, 0, 0, 0, 0)
		If (CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_CompleteDoorAnswer", RuleVariableTypes.VariableWndAttribute, winProps.QV6_Frame_CompleteDoorAnswer, RuleSections.None, "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)") Then
			rc = GetWindowInstructionValue_Case855_R87442(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
		End If
		oRule.SetMainProperties(87443, 0, 0, 0, 0, 0)
		' Same pattern for half doors. The two door answers are different literals, so at most one
		' of these two sub-routines runs.
		If (CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_CompleteDoorAnswer", RuleVariableTypes.VariableWndAttribute, winProps.QV6_Frame_CompleteDoorAnswer, RuleSections.None, "Frame", "Complete Door")) = "Half Door (1 Set of Panel)") Then
			rc = GetWindowInstructionValue_Case855_R87443(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
		End If
		oRule.SetMainProperties(70050, 0, 855, 0, 0, 0)
		' Rule 70050 maps both brass lock colour answers to LAITON, replacing any frame or
		' door-derived value set above.
		If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.VariableWndAttribute, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Brass") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.VariableWndAttribute, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Euro Brass Plated") Then
			retval = "LAITON"
			rc = retval
			AddHistoryLogEntryStandardValueRule(70050, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Instruction, "LAITON")
		End If
		oRule.SetMainProperties(70051, 0, 855, 0, 0, 0)
		' Rule 70051 maps the two brushed chrome answers to CHROME.
		If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.VariableWndAttribute, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Brushed Chrome") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.VariableWndAttribute, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Euro Brushed Chrome") Then
			retval = "CHROME"
			rc = retval
			AddHistoryLogEntryStandardValueRule(70051, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Instruction, "CHROME")
		End If
		oRule.SetMainProperties(70052, 0, 855, 0, 0, 0)
		' Rule 70052 accepts three bronze variants, the plain, "Euro" and "Contemporary" answer
		' texts.
		If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.VariableWndAttribute, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Oil Rubbed Bronze") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.VariableWndAttribute, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Euro Oil Rubbed Bronze") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.VariableWndAttribute, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Contemporary Oil Rubbed Bronze") Then
			retval = "BRONZE"
			rc = retval
			AddHistoryLogEntryStandardValueRule(70052, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Instruction, "BRONZE")
		End If
		oRule.SetMainProperties(70053, 0, 855, 0, 0, 0)
		' Rule 70053 compares against these literals exactly as they are spelled, so changing a
		' literal's spelling changes which stored answers map to NICKEL.
		If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.VariableWndAttribute, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Satin Nickel") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.VariableWndAttribute, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Euro Satin Nickle") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.VariableWndAttribute, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Contemporary Satin Nickle") Then
			retval = "NICKEL"
			rc = retval
			AddHistoryLogEntryStandardValueRule(70053, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Instruction, "NICKEL")
		End If

		' Returns the value from the last matching rule, or the incoming rc from the dispatcher if
		' nothing matched.
		Return rc
	End Function

#End Region

End Class
