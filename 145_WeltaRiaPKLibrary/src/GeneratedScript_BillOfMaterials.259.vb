' Computes bill-of-materials instruction values for a single window, one private function per
' instruction case, each returning the value as a string. Every function reads the window's parent
' wrapping and grille app, then tests its rules in a fixed order: custom conditions, question
' answers, product type or assembly ID. Each matching rule sets or adjusts the running
' ReturnValue, so a later match overwrites an earlier one unless it is an increase/decrease step.
' Every match is recorded through an AddHistoryLogEntry call carrying the rule ID, result,
' assembly and instruction. When no rule matches, the function returns an empty string.
Imports System.Data.OleDb

Partial Public Class GeneratedScript_BillOfMaterials
Inherits NonCS_BillOfMaterials

#Region "Window Pricing Functions"

	''' <summary>
	''' Picks a door panel width or a sidelite panel width, depending on two named custom conditions
	''' evaluated against this window and assembly.
	''' </summary>
	Private Function GetWindowInstructionValue_Case457(ByVal SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, InstructionID As Integer) As String
		Dim ReturnValue As String = String.Empty
		Dim currentWindow As WeltaRia.AWindow = SourceWindow
		Dim parentWrapping As WeltaRia.MIREVELWrapping = Nothing
		Dim parentGrilleApp As WeltaRia.AGrilleApp = Nothing
		parentWrapping = currentWindow.ParentWrapping
		parentGrilleApp = currentWindow.Grilleapp

		Dim currentBOMRule As New NonCS_BillOfMaterials.BOMRule()
		currentBOMRule.Window = currentWindow
		currentBOMRule.Wrapping = parentWrapping
		currentBOMRule.GrilleApp = parentGrilleApp

		Dim ConvertedValue As String = String.Empty
		Dim bDone As Boolean
		' wInfo holds values derived from the window, including the cached results of custom
		' conditions and the flags saying whether each one has been evaluated yet.
		Dim wInfo As WindowInfo_WNAIV457 = New WindowInfo_WNAIV457(currentWindow)


		Dim lkup As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
		' The NotSet flag makes CustomCondition run at most once per wInfo instance; once the
		' result is stored, the flag is cleared so later reads use the cached Boolean.
		If wInfo.CFNotSet_A11I520Cdr Then
			wInfo.CF_A11I520Cdr = Me.CustomCondition("A11I520Cdr", New CustomBOMValueConditionParam(lkup))
			wInfo.CFNotSet_A11I520Cdr = False
		End If
		' bDone is reused for each rule in turn, so it only reflects the condition just evaluated,
		' not whether any earlier rule fired.
		bDone = wInfo.CF_A11I520Cdr
		If bDone Then
			ConvertedValue = Me.CustomBOMValue("GetDoorPanelWidth", New CustomBOMValueParam(lkup))
			ReturnValue = ConvertedValue
			Me.AddHistoryLogEntryCustomFunctionRule(27056, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.GetValue, NonCS_BillOfMaterials.BomHistoryTargets.ResultValue, "GetDoorPanelWidth")
		End If
		' This condition is checked even when the door rule already matched; if both are true, the
		' sidelite width replaces the door width in ReturnValue, so the last true condition wins.
		If wInfo.CFNotSet_A11I520Csl Then
			wInfo.CF_A11I520Csl = Me.CustomCondition("A11I520Csl", New CustomBOMValueConditionParam(lkup))
			wInfo.CFNotSet_A11I520Csl = False
		End If
		bDone = wInfo.CF_A11I520Csl
		If bDone Then
			ConvertedValue = Me.CustomBOMValue("GetSidelitePanelWidth", New CustomBOMValueParam(lkup))
			ReturnValue = ConvertedValue
			Me.AddHistoryLogEntryCustomFunctionRule(27057, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.GetValue, NonCS_BillOfMaterials.BomHistoryTargets.ResultValue, "GetSidelitePanelWidth")
		End If
		Return ReturnValue
	End Function
	''' <summary>
	''' Same two-step door/sidelite selection as case 457, but it uses the A11I521 condition keys
	''' and logs history IDs 27061 and 27063.
	''' </summary>
	Private Function GetWindowInstructionValue_Case458(ByVal SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, InstructionID As Integer) As String
		Dim ReturnValue As String = String.Empty
		Dim currentWindow As WeltaRia.AWindow = SourceWindow
		Dim parentWrapping As WeltaRia.MIREVELWrapping = Nothing
		Dim parentGrilleApp As WeltaRia.AGrilleApp = Nothing
		parentWrapping = currentWindow.ParentWrapping
		parentGrilleApp = currentWindow.Grilleapp

		Dim currentBOMRule As New NonCS_BillOfMaterials.BOMRule()
		currentBOMRule.Window = currentWindow
		currentBOMRule.Wrapping = parentWrapping
		currentBOMRule.GrilleApp = parentGrilleApp

		Dim ConvertedValue As String = String.Empty
		Dim bDone As Boolean
		Dim wInfo As WindowInfo_WNAIV458 = New WindowInfo_WNAIV458(currentWindow)


		Dim lkup As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
		If wInfo.CFNotSet_A11I521Cdr Then
			wInfo.CF_A11I521Cdr = Me.CustomCondition("A11I521Cdr", New CustomBOMValueConditionParam(lkup))
			wInfo.CFNotSet_A11I521Cdr = False
		End If
		bDone = wInfo.CF_A11I521Cdr
		If bDone Then
			ConvertedValue = Me.CustomBOMValue("GetDoorPanelWidth", New CustomBOMValueParam(lkup))
			ReturnValue = ConvertedValue
			Me.AddHistoryLogEntryCustomFunctionRule(27061, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.GetValue, NonCS_BillOfMaterials.BomHistoryTargets.ResultValue, "GetDoorPanelWidth")
		End If
		If wInfo.CFNotSet_A11I521Csl Then
			wInfo.CF_A11I521Csl = Me.CustomCondition("A11I521Csl", New CustomBOMValueConditionParam(lkup))
			wInfo.CFNotSet_A11I521Csl = False
		End If
		' If neither condition holds, ReturnValue keeps its initial empty string and nothing is
		' logged.
		bDone = wInfo.CF_A11I521Csl
		If bDone Then
			ConvertedValue = Me.CustomBOMValue("GetSidelitePanelWidth", New CustomBOMValueParam(lkup))
			ReturnValue = ConvertedValue
			Me.AddHistoryLogEntryCustomFunctionRule(27063, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.GetValue, NonCS_BillOfMaterials.BomHistoryTargets.ResultValue, "GetSidelitePanelWidth")
		End If
		Return ReturnValue
	End Function
	''' <summary>
	''' Same door/sidelite selection again, keyed on the A11I522 conditions and logged as 27067 and
	''' 27068.
	''' </summary>
	Private Function GetWindowInstructionValue_Case459(ByVal SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, InstructionID As Integer) As String
		Dim ReturnValue As String = String.Empty
		Dim currentWindow As WeltaRia.AWindow = SourceWindow
		Dim parentWrapping As WeltaRia.MIREVELWrapping = Nothing
		Dim parentGrilleApp As WeltaRia.AGrilleApp = Nothing
		parentWrapping = currentWindow.ParentWrapping
		parentGrilleApp = currentWindow.Grilleapp

		Dim currentBOMRule As New NonCS_BillOfMaterials.BOMRule()
		currentBOMRule.Window = currentWindow
		currentBOMRule.Wrapping = parentWrapping
		currentBOMRule.GrilleApp = parentGrilleApp

		Dim ConvertedValue As String = String.Empty
		Dim bDone As Boolean
		Dim wInfo As WindowInfo_WNAIV459 = New WindowInfo_WNAIV459(currentWindow)


		Dim lkup As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
		If wInfo.CFNotSet_A11I522Cdr Then
			wInfo.CF_A11I522Cdr = Me.CustomCondition("A11I522Cdr", New CustomBOMValueConditionParam(lkup))
			wInfo.CFNotSet_A11I522Cdr = False
		End If
		bDone = wInfo.CF_A11I522Cdr
		If bDone Then
			ConvertedValue = Me.CustomBOMValue("GetDoorPanelWidth", New CustomBOMValueParam(lkup))
			ReturnValue = ConvertedValue
			Me.AddHistoryLogEntryCustomFunctionRule(27067, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.GetValue, NonCS_BillOfMaterials.BomHistoryTargets.ResultValue, "GetDoorPanelWidth")
		End If
		If wInfo.CFNotSet_A11I522Csl Then
			wInfo.CF_A11I522Csl = Me.CustomCondition("A11I522Csl", New CustomBOMValueConditionParam(lkup))
			wInfo.CFNotSet_A11I522Csl = False
		End If
		' The sidelite check runs after the door check, so a window meeting both conditions gets
		' the sidelite width.
		bDone = wInfo.CF_A11I522Csl
		If bDone Then
			ConvertedValue = Me.CustomBOMValue("GetSidelitePanelWidth", New CustomBOMValueParam(lkup))
			ReturnValue = ConvertedValue
			Me.AddHistoryLogEntryCustomFunctionRule(27068, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.GetValue, NonCS_BillOfMaterials.BomHistoryTargets.ResultValue, "GetSidelitePanelWidth")
		End If
		Return ReturnValue
	End Function
	''' <summary>
	''' Unconditionally returns the result of the GETPARTGROUP990 custom BOM value for this window
	''' and assembly.
	''' </summary>
	Private Function GetWindowInstructionValue_Case989(ByVal SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, InstructionID As Integer) As String
		Dim ReturnValue As String = String.Empty
		Dim currentWindow As WeltaRia.AWindow = SourceWindow
		Dim parentWrapping As WeltaRia.MIREVELWrapping = Nothing
		Dim parentGrilleApp As WeltaRia.AGrilleApp = Nothing
		parentWrapping = currentWindow.ParentWrapping
		parentGrilleApp = currentWindow.Grilleapp

		Dim currentBOMRule As New NonCS_BillOfMaterials.BOMRule()
		currentBOMRule.Window = currentWindow
		currentBOMRule.Wrapping = parentWrapping
		currentBOMRule.GrilleApp = parentGrilleApp

		Dim ConvertedValue As String = String.Empty
		Dim bDone As Boolean
		Dim lkup As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
		' The rule has no condition, so bDone is forced true; the branch always runs and the
		' result is always logged under rule 74421.
		bDone = True
		If bDone Then
			ConvertedValue = Me.CustomBOMValue("GETPARTGROUP990", New CustomBOMValueParam(lkup))
			ReturnValue = ConvertedValue
			Me.AddHistoryLogEntryCustomFunctionRule(74421, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.GetValue, NonCS_BillOfMaterials.BomHistoryTargets.ResultValue, "GETPARTGROUP990")
		End If
		Return ReturnValue
	End Function
	''' <summary>
	''' Always returns the current string answer to the "Parts" / "Part Number" window question.
	''' </summary>
	Private Function GetWindowInstructionValue_Case990(ByVal SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, InstructionID As Integer) As String
		Dim ReturnValue As String = String.Empty
		Dim currentWindow As WeltaRia.AWindow = SourceWindow
		Dim parentWrapping As WeltaRia.MIREVELWrapping = Nothing
		Dim parentGrilleApp As WeltaRia.AGrilleApp = Nothing
		parentWrapping = currentWindow.ParentWrapping
		parentGrilleApp = currentWindow.Grilleapp

		Dim currentBOMRule As New NonCS_BillOfMaterials.BOMRule()
		currentBOMRule.Window = currentWindow
		currentBOMRule.Wrapping = parentWrapping
		currentBOMRule.GrilleApp = parentGrilleApp

		Dim ConvertedValue As String = String.Empty
		Dim bDone As Boolean
		Dim lkup As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
		bDone = True
		If bDone Then
			ConvertedValue = Me.GetWindowQuestionCurrentStringValue(lkup, "Parts", "Part Number")
			ReturnValue = ConvertedValue
			' The virtual-function history entry records the function label and the
			' section/question pair, so the log shows where the value came from.
			Me.AddHistoryLogEntryVirtualFunctionRule(74420, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.GetValue, NonCS_BillOfMaterials.BomHistoryTargets.ResultValue, "Get Question String Value (Window)", "Parts", "Part Number")
		End If
		Return ReturnValue
	End Function
	''' <summary>
	''' Returns the backend name of the "Part Reason" answer, but only for windows whose product
	''' type is RePart; any other product type yields an empty string.
	''' </summary>
	Private Function GetWindowInstructionValue_Case997(ByVal SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, InstructionID As Integer) As String
		Dim ReturnValue As String = String.Empty
		Dim currentWindow As WeltaRia.AWindow = SourceWindow
		Dim parentWrapping As WeltaRia.MIREVELWrapping = Nothing
		Dim parentGrilleApp As WeltaRia.AGrilleApp = Nothing
		parentWrapping = currentWindow.ParentWrapping
		parentGrilleApp = currentWindow.Grilleapp

		Dim currentBOMRule As New NonCS_BillOfMaterials.BOMRule()
		currentBOMRule.Window = currentWindow
		currentBOMRule.Wrapping = parentWrapping
		currentBOMRule.GrilleApp = parentGrilleApp

		Dim ConvertedValue As String = String.Empty
		Dim bDone As Boolean
		Dim wInfo As WindowInfo_WNAIV997 = New WindowInfo_WNAIV997(currentWindow)

		Dim lkup As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
		' iPType comes from wInfo, which is built from the current window, so the check follows
		' that window's product type.
		bDone = (wInfo.iPType = WeltaRia.ProductTypes.RePart)
		If bDone Then
			ConvertedValue = Me.GetWindowQuestionCurrentAnswerBackendName(lkup, "Parts", "Part Reason")
			ReturnValue = ConvertedValue
			Me.AddHistoryLogEntryVirtualFunctionRule(75472, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.GetValue, NonCS_BillOfMaterials.BomHistoryTargets.ResultValue, "Get Question Current Answer Backend Name (Window)", "Parts", "Part Reason")
		End If
		Return ReturnValue
	End Function
	''' <summary>
	''' Always returns the "Parts" / "Part Quantity" question read as a float value, handed back in
	''' string form like every other instruction result.
	''' </summary>
	Private Function GetWindowInstructionValue_Case1131(ByVal SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, InstructionID As Integer) As String
		Dim ReturnValue As String = String.Empty
		Dim currentWindow As WeltaRia.AWindow = SourceWindow
		Dim parentWrapping As WeltaRia.MIREVELWrapping = Nothing
		Dim parentGrilleApp As WeltaRia.AGrilleApp = Nothing
		parentWrapping = currentWindow.ParentWrapping
		parentGrilleApp = currentWindow.Grilleapp

		Dim currentBOMRule As New NonCS_BillOfMaterials.BOMRule()
		currentBOMRule.Window = currentWindow
		currentBOMRule.Wrapping = parentWrapping
		currentBOMRule.GrilleApp = parentGrilleApp

		Dim ConvertedValue As String = String.Empty
		Dim bDone As Boolean
		Dim lkup As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
		bDone = True
		If bDone Then
			ConvertedValue = Me.GetWindowQuestionCurrentFloatValue(lkup, "Parts", "Part Quantity")
			ReturnValue = ConvertedValue
			Me.AddHistoryLogEntryVirtualFunctionRule(90198, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.GetValue, NonCS_BillOfMaterials.BomHistoryTargets.ResultValue, "Get Question Float Value (Window)", "Parts", "Part Quantity")
		End If
		Return ReturnValue
	End Function
	''' <summary>
	''' Returns the door viewer (peep) location: a fixed 22" for the standard answer, or the numeric
	''' custom location when the custom answer is chosen.
	''' </summary>
	Private Function GetWindowInstructionValue_Case213(ByVal SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, InstructionID As Integer) As String
		Dim ReturnValue As String = String.Empty
		Dim currentWindow As WeltaRia.AWindow = SourceWindow
		Dim parentWrapping As WeltaRia.MIREVELWrapping = Nothing
		Dim parentGrilleApp As WeltaRia.AGrilleApp = Nothing
		parentWrapping = currentWindow.ParentWrapping
		parentGrilleApp = currentWindow.Grilleapp

		Dim currentBOMRule As New NonCS_BillOfMaterials.BOMRule()
		currentBOMRule.Window = currentWindow
		currentBOMRule.Wrapping = parentWrapping
		currentBOMRule.GrilleApp = parentGrilleApp

		Dim ConvertedValue As String = String.Empty
		Dim bDone As Boolean
		Dim wInfo As WindowInfo_WNAIV213 = New WindowInfo_WNAIV213(currentWindow)

		Dim lkup As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
		' SetMainProperties is called before each CSRuleVariableValue so the rule being evaluated
		' carries its own ID; the first argument matches the ID logged in the history entry for
		' that rule.
		currentBOMRule.SetMainProperties(7132, 0, 213, 0, 0, 0)
		' VB's doubled quote makes the compared text Standard (22" From Top), including a literal
		' inch mark, so the answer must match that exact string.
		bDone = (Me.CSRuleVariableValue(currentBOMRule, New RuleVariable("QV2_Hardware_PeepLocationAnswer", RuleVariableTypes.Answer, wInfo.QV2_Hardware_PeepLocationAnswer, RuleSections.Window, "Hardware", "Peep Location")) = "Standard (22"" From Top)")
		If bDone Then
			' The result is the literal text 22" with the inch mark, not a bare number, so any
			' caller parsing it as a number must allow for that.
			ConvertedValue = "22"""
			ReturnValue = ConvertedValue
			Me.AddHistoryLogEntryStandardValueRule(7132, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.GetValue, NonCS_BillOfMaterials.BomHistoryTargets.ResultValue, "22""")
		End If
		currentBOMRule.SetMainProperties(7531, 0, 213, 0, 0, 0)
		' Both rules compare the same single answer, so at most one can match; any other answer
		' leaves the result empty.
		bDone = (Me.CSRuleVariableValue(currentBOMRule, New RuleVariable("QV2_Hardware_PeepLocationAnswer", RuleVariableTypes.Answer, wInfo.QV2_Hardware_PeepLocationAnswer, RuleSections.Window, "Hardware", "Peep Location")) = "Custom Location")
		If bDone Then
			ConvertedValue = Me.GetWindowQuestionCurrentFloatValue(lkup, "Hardware", "Door Viewer Location from Top of Slab")
			ReturnValue = ConvertedValue
			Me.AddHistoryLogEntryVirtualFunctionRule(7531, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.GetValue, NonCS_BillOfMaterials.BomHistoryTargets.ResultValue, "Get Question Float Value (Window)", "Hardware", "Door Viewer Location from Top of Slab")
		End If
		Return ReturnValue
	End Function
	''' <summary>
	''' Always returns the display name of the current "Hardware" / "Peep Site" answer, with no
	''' condition.
	''' </summary>
	Private Function GetWindowInstructionValue_Case212(ByVal SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, InstructionID As Integer) As String
		Dim ReturnValue As String = String.Empty
		Dim currentWindow As WeltaRia.AWindow = SourceWindow
		Dim parentWrapping As WeltaRia.MIREVELWrapping = Nothing
		Dim parentGrilleApp As WeltaRia.AGrilleApp = Nothing
		parentWrapping = currentWindow.ParentWrapping
		parentGrilleApp = currentWindow.Grilleapp

		Dim currentBOMRule As New NonCS_BillOfMaterials.BOMRule()
		currentBOMRule.Window = currentWindow
		currentBOMRule.Wrapping = parentWrapping
		currentBOMRule.GrilleApp = parentGrilleApp

		Dim ConvertedValue As String = String.Empty
		Dim bDone As Boolean
		Dim lkup As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
		bDone = True
		If bDone Then
			ConvertedValue = Me.GetWindowQuestionCurrentAnswerDisplayName(lkup, "Hardware", "Peep Site")
			ReturnValue = ConvertedValue
			Me.AddHistoryLogEntryVirtualFunctionRule(47148, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.GetValue, NonCS_BillOfMaterials.BomHistoryTargets.ResultValue, "Get Question Current Answer Display Name (Window)", "Hardware", "Peep Site")
		End If
		Return ReturnValue
	End Function
	''' <summary>
	''' Returns a frame dimension for welded-PVC grille transoms: frame height for assemblies 80 and
	''' 125, or frame width less 1.5 for assemblies 79 and 124.
	''' </summary>
	Private Function GetWindowInstructionValue_Case645(ByVal SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, InstructionID As Integer) As String
		Dim ReturnValue As String = String.Empty
		Dim currentWindow As WeltaRia.AWindow = SourceWindow
		Dim parentWrapping As WeltaRia.MIREVELWrapping = Nothing
		Dim parentGrilleApp As WeltaRia.AGrilleApp = Nothing
		parentWrapping = currentWindow.ParentWrapping
		parentGrilleApp = currentWindow.Grilleapp

		Dim currentBOMRule As New NonCS_BillOfMaterials.BOMRule()
		currentBOMRule.Window = currentWindow
		currentBOMRule.Wrapping = parentWrapping
		currentBOMRule.GrilleApp = parentGrilleApp

		Dim ConvertedValue As String = String.Empty
		' These Singles receive the parsed running result and the parsed adjustment constant for
		' the subtraction step below.
		Dim convertedToValue As Single = 0
		Dim convertedResult As Single = 0
		Dim bDone As Boolean
		Dim wInfo As WindowInfo_WNAIV645 = New WindowInfo_WNAIV645(currentWindow)

		Dim lkup As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
		currentBOMRule.SetMainProperties(53844, 125, 645, 0, 0, 0)
		' True only when product type is Grille, the transom frame material answer is "Welded
		' PVC", and AssemblyID is 80 or 125; the two OR branches differ only in the assembly ID.
		bDone = (((AssemblyID = 80) AndAlso (wInfo.iPType = WeltaRia.ProductTypes.Grille) AndAlso (Me.CSRuleVariableValue(currentBOMRule, New RuleVariable("QV2_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.Answer, wInfo.QV2_Frame_TransomFrameMaterialAnswer, RuleSections.Window, "Frame", "Transom Frame Material")) = "Welded PVC")) OrElse ((AssemblyID = 125) AndAlso (wInfo.iPType = WeltaRia.ProductTypes.Grille) AndAlso (Me.CSRuleVariableValue(currentBOMRule, New RuleVariable("QV2_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.Answer, wInfo.QV2_Frame_TransomFrameMaterialAnswer, RuleSections.Window, "Frame", "Transom Frame Material")) = "Welded PVC")))
		If bDone Then
			ConvertedValue = Me.GetWindowDimensionValue(lkup, "Frame Height")
			ReturnValue = ConvertedValue
			Me.AddHistoryLogEntryVirtualFunctionRule(53844, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.GetValue, NonCS_BillOfMaterials.BomHistoryTargets.ResultValue, "Get Dimension Value (Window)", "Frame Height")
		End If
		currentBOMRule.SetMainProperties(53846, 124, 645, 0, 0, 0)
		' The assembly IDs here (79, 124) never overlap those of the height rule (80, 125), so at
		' most one of the two rules fires in a call.
		bDone = (((AssemblyID = 79) AndAlso (wInfo.iPType = WeltaRia.ProductTypes.Grille) AndAlso (Me.CSRuleVariableValue(currentBOMRule, New RuleVariable("QV2_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.Answer, wInfo.QV2_Frame_TransomFrameMaterialAnswer, RuleSections.Window, "Frame", "Transom Frame Material")) = "Welded PVC")) OrElse ((AssemblyID = 124) AndAlso (wInfo.iPType = WeltaRia.ProductTypes.Grille) AndAlso (Me.CSRuleVariableValue(currentBOMRule, New RuleVariable("QV2_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.Answer, wInfo.QV2_Frame_TransomFrameMaterialAnswer, RuleSections.Window, "Frame", "Transom Frame Material")) = "Welded PVC")))
		If bDone Then
			ConvertedValue = Me.GetWindowDimensionValue(lkup, "Frame Width")
			ReturnValue = ConvertedValue
			Me.AddHistoryLogEntryVirtualFunctionRule(53846, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.GetValue, NonCS_BillOfMaterials.BomHistoryTargets.ResultValue, "Get Dimension Value (Window)", "Frame Width")
			' The rule ID switches to 53848 so the subtraction step is tracked as its own rule,
			' separate from the width lookup.
			currentBOMRule.SetMainProperties(53848, 124, 645, 0, 0, 0)
			ConvertedValue = "1.5"
			' Both strings must parse as Single before subtracting; for example a frame width of
			' "36" becomes 36 - 1.5 = 34.5, then is turned back into a string through
			' SingleToString.
			If (Me.FormatAsSingle(ReturnValue, convertedToValue)) Then
				If (Me.FormatAsSingle(ConvertedValue, convertedResult)) Then
					convertedToValue -= convertedResult
					ReturnValue = Me.SingleToString(convertedToValue)
				Else
					' If the constant "1.5" fails to parse, the result becomes that constant text
					' and the width is dropped.
					ReturnValue = ConvertedValue
				End If
			ElseIf (ReturnValue.Length = 0) Then
				ReturnValue = String.Format(m_sError, "53848", "subtract from")
			End If
			' The history entry is logged as a Decrease action whichever branch ran, so it records
			' the attempt even when the value was left unchanged or replaced by the error text.
			Me.AddHistoryLogEntryStandardValueRule(53848, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Decrease, NonCS_BillOfMaterials.BomHistoryTargets.ResultValue, "1.5")
		End If
		Return ReturnValue
	End Function
	''' <summary>
	''' Returns "INSTALLED" when the frame's Polyflex Strip answer is "Polyflex Strip"; any other
	''' answer gives an empty string.
	''' </summary>
	Private Function GetWindowInstructionValue_Case696(ByVal SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, InstructionID As Integer) As String
		Dim ReturnValue As String = String.Empty
		Dim currentWindow As WeltaRia.AWindow = SourceWindow
		Dim parentWrapping As WeltaRia.MIREVELWrapping = Nothing
		Dim parentGrilleApp As WeltaRia.AGrilleApp = Nothing
		parentWrapping = currentWindow.ParentWrapping
		parentGrilleApp = currentWindow.Grilleapp

		Dim currentBOMRule As New NonCS_BillOfMaterials.BOMRule()
		currentBOMRule.Window = currentWindow
		currentBOMRule.Wrapping = parentWrapping
		currentBOMRule.GrilleApp = parentGrilleApp

		Dim ConvertedValue As String = String.Empty
		Dim bDone As Boolean
		Dim wInfo As WindowInfo_WNAIV696 = New WindowInfo_WNAIV696(currentWindow)

		' No lookup attributes are created here because the result is a literal and needs no
		' window lookup.
		currentBOMRule.SetMainProperties(60927, 0, 696, 0, 0, 0)
		bDone = (Me.CSRuleVariableValue(currentBOMRule, New RuleVariable("QV2_Frame_PolyflexStripAnswer", RuleVariableTypes.Answer, wInfo.QV2_Frame_PolyflexStripAnswer, RuleSections.Window, "Frame", "Polyflex Strip")) = "Polyflex Strip")
		If bDone Then
			ConvertedValue = "INSTALLED"
			ReturnValue = ConvertedValue
			Me.AddHistoryLogEntryStandardValueRule(60927, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.GetValue, NonCS_BillOfMaterials.BomHistoryTargets.ResultValue, "INSTALLED")
		End If
		Return ReturnValue
	End Function
	''' <summary>
	''' Builds a frame height in three ordered steps: a base height for certain assemblies, then a
	''' sill adjustment, then a weatherstrip adjustment applied to the running result.
	''' </summary>
	Private Function GetWindowInstructionValue_Case697(ByVal SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, InstructionID As Integer) As String
		Dim ReturnValue As String = String.Empty
		Dim currentWindow As WeltaRia.AWindow = SourceWindow
		Dim parentWrapping As WeltaRia.MIREVELWrapping = Nothing
		Dim parentGrilleApp As WeltaRia.AGrilleApp = Nothing
		parentWrapping = currentWindow.ParentWrapping
		parentGrilleApp = currentWindow.Grilleapp

		Dim currentBOMRule As New NonCS_BillOfMaterials.BOMRule()
		currentBOMRule.Window = currentWindow
		currentBOMRule.Wrapping = parentWrapping
		currentBOMRule.GrilleApp = parentGrilleApp

		Dim ConvertedValue As String = String.Empty
		Dim convertedToValue As Single = 0
		Dim convertedResult As Single = 0
		Dim bDone As Boolean
		Dim wInfo As WindowInfo_WNAIV697 = New WindowInfo_WNAIV697(currentWindow)

		Dim lkup As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
		' The chained checks set bDone for any of assemblies 15, 16, 48, 29, 49, 164, 165 or 166;
		' once one matches, the remaining comparisons are skipped.
		bDone = (AssemblyID = 15)
		If Not bDone Then bDone = AssemblyID = 16
		If Not bDone Then bDone = AssemblyID = 48
		If Not bDone Then bDone = AssemblyID = 29
		If Not bDone Then bDone = AssemblyID = 49
		If Not bDone Then bDone = AssemblyID = 164
		If Not bDone Then bDone = AssemblyID = 165
		If Not bDone Then bDone = AssemblyID = 166
		If bDone Then
			' The base value is the frame height reduced by 2.0625; for example a height of 80
			' gives 77.9375.
			ConvertedValue = Me.DecreaseWindowDimensionValue(lkup, "Frame Height", "2.0625")
			ReturnValue = ConvertedValue
			Me.AddHistoryLogEntryVirtualFunctionRule(60929, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.GetValue, NonCS_BillOfMaterials.BomHistoryTargets.ResultValue, "Decrease Dimension Value (Window)", "Frame Height", "2.0625")
		End If
		currentBOMRule.SetMainProperties(60930, 0, 697, 0, 0, 0)
		' The sill rule builds on the base value, so it must come after the base step; continuing
		' the example, a "Low Profile Sill" answer gives 77.9375 + 0.75 = 78.6875.
		bDone = (Me.CSRuleVariableValue(currentBOMRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Answer, wInfo.QV2_Frame_SillTypeAnswer, RuleSections.Window, "Frame", "Sill Type")) = "Low Profile Sill")
		If bDone Then
			ConvertedValue = "0.75"
			If (Me.FormatAsSingle(ReturnValue, convertedToValue)) Then
				If (Me.FormatAsSingle(ConvertedValue, convertedResult)) Then
					convertedToValue += convertedResult
					ReturnValue = Me.SingleToString(convertedToValue)
				Else
					ReturnValue = ConvertedValue
				End If
			ElseIf (ReturnValue.Length = 0) Then
				ReturnValue = String.Format(m_sError, "60930", "add to")
			End If
			Me.AddHistoryLogEntryStandardValueRule(60930, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Increase, NonCS_BillOfMaterials.BomHistoryTargets.ResultValue, "0.75")
		End If
		currentBOMRule.SetMainProperties(60931, 0, 697, 0, 0, 0)
		' Applied last, a "Magnetic Weatherstrip" answer subtracts 0.4375 from the running value;
		' in the example 78.6875 becomes 78.25.
		bDone = (Me.CSRuleVariableValue(currentBOMRule, New RuleVariable("QV3_Frame_WeatherstripAnswer", RuleVariableTypes.Answer, wInfo.QV3_Frame_WeatherstripAnswer, RuleSections.Window, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip")
		If bDone Then
			ConvertedValue = "0.4375"
			If (Me.FormatAsSingle(ReturnValue, convertedToValue)) Then
				If (Me.FormatAsSingle(ConvertedValue, convertedResult)) Then
					convertedToValue -= convertedResult
					ReturnValue = Me.SingleToString(convertedToValue)
				Else
					ReturnValue = ConvertedValue
				End If
			ElseIf (ReturnValue.Length = 0) Then
				ReturnValue = String.Format(m_sError, "60931", "subtract from")
			End If
			Me.AddHistoryLogEntryStandardValueRule(60931, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Decrease, NonCS_BillOfMaterials.BomHistoryTargets.ResultValue, "0.4375")
		End If
		' The caller receives the height after every adjustment that matched, a plain base value,
		' error text, or an empty string when no rule fired.
		Return ReturnValue
	End Function
#End Region


End Class
