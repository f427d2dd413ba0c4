' Computes bill-of-materials instruction values for a window as strings. There is one private
' function per instruction case, and each takes the window, the assembly ID and the instruction
' ID. Every function first puts the window, its parent wrapping and its grille app into a new
' BOMRule, then runs its rule blocks from top to bottom. A matching block either replaces the
' running result, appends to it, or does arithmetic on it, so later blocks see, and can overwrite,
' what earlier ones produced. After a block fires it writes a history entry with its rule id and
' the result as it stands at that moment.
Imports WeltaRia
Imports WeltaRia.VSAPKLibrary
Imports System
Imports ZALDETIA.Interface.ParadigmPlus.DataAccess

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

#Region "Generated Window Info Classes for Instructions"

#End Region
#Region "Generated Module Info Classes for Instructions"

#End Region


	''' <summary>
	''' Returns the window's current float value for the BOM Costing "BOM Additional Parts Value"
	''' question, with no condition, and logs it as a virtual-function rule.
	''' </summary>
	Private Function GetWindowInstructionValue_Case1119(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		Dim WindowWrapping As MIREVELWrapping = Nothing
		Dim WindowGrilleApp As AGrilleApp = Nothing
		Dim BOM_Rules As BOMRule = Nothing
		Dim Window As AWindow = Nothing

		'get the window's values and process
		Window = SourceWindow
		GetWindowInstructionValue_Case1119 = String.Empty
		WindowWrapping = Nothing
		WindowGrilleApp = Nothing
		'get the window's parent wrapping
		WindowWrapping = Window.ParentWrapping
		WindowGrilleApp = Window.Grilleapp

		BOM_Rules = New BOMRule()
		BOM_Rules.Window = Window
		BOM_Rules.Wrapping = WindowWrapping
		BOM_Rules.GrilleApp = WindowGrilleApp
		Dim QuestionFloatValue As String = String.Empty
		' Carries the source window and the assembly ID into the question-value read below.
		Dim Input_BOM_Lookup_Attributes As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

		'Additional Parts Value [Instruction]
		If True Then

			' The float value comes back as text and is returned as-is; nothing here parses or
			' checks it.
			QuestionFloatValue = Me.GetWindowQuestionCurrentFloatValue(Input_BOM_Lookup_Attributes, "BOM Costing", "BOM Additional Parts Value")
			GetWindowInstructionValue_Case1119 = QuestionFloatValue

			' Logged after the assignment, so the entry records the returned value; the last three
			' arguments name the routine and the question for the history trail.
			AddHistoryLogEntryVirtualFunctionRule( _
				86706, _
				GetWindowInstructionValue_Case1119, _
				AssemblyID, _
				InstructionID, _
				-1, _
				-1, _
				BomHistoryActions.Add, _
				BomHistoryTargets.PartNumber, _
				"Get Question Float Value (Window)", _
				"BOM Costing", "BOM Additional Parts Value")

		End If
	End Function

	''' <summary>
	''' Same pattern as the additional-parts case, but reads the "BOM Additional Service Value"
	''' question and logs under its own rule id.
	''' </summary>
	Private Function GetWindowInstructionValue_Case1121(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		Dim WindowWrapping As MIREVELWrapping = Nothing
		Dim WindowGrilleApp As AGrilleApp = Nothing
		Dim BOM_Rules As BOMRule = Nothing
		Dim Window As AWindow = Nothing

		'get the window's values and process
		Window = SourceWindow
		GetWindowInstructionValue_Case1121 = String.Empty
		WindowWrapping = Nothing
		WindowGrilleApp = Nothing
		'get the window's parent wrapping
		WindowWrapping = Window.ParentWrapping
		WindowGrilleApp = Window.Grilleapp

		BOM_Rules = New BOMRule()
		BOM_Rules.Window = Window
		BOM_Rules.Wrapping = WindowWrapping
		BOM_Rules.GrilleApp = WindowGrilleApp
		Dim QuestionFloatValue As String = String.Empty
		Dim Input_BOM_Lookup_Attributes As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

		'Additional Service Value [Instruction]
		If True Then

			QuestionFloatValue = Me.GetWindowQuestionCurrentFloatValue(Input_BOM_Lookup_Attributes, "BOM Costing", "BOM Additional Service Value")
			GetWindowInstructionValue_Case1121 = QuestionFloatValue

			AddHistoryLogEntryVirtualFunctionRule( _
				86707, _
				GetWindowInstructionValue_Case1121, _
				AssemblyID, _
				InstructionID, _
				-1, _
				-1, _
				BomHistoryActions.Add, _
				BomHistoryTargets.PartNumber, _
				"Get Question Float Value (Window)", _
				"BOM Costing", "BOM Additional Service Value")

		End If
	End Function

#Region "GetWindowInstructionValue_Case970_CalculatorPriceOptions"

#End Region

	''' <summary>
	''' Panel glass instruction: always yields the constant "0" and logs it as a standard-value
	''' rule.
	''' </summary>
	Private Function GetWindowInstructionValue_Case970(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		Dim WindowWrapping As MIREVELWrapping = Nothing
		Dim WindowGrilleApp As AGrilleApp = Nothing
		Dim BOM_Rules As BOMRule = Nothing
		Dim Window As AWindow = Nothing

		'get the window's values and process
		Window = SourceWindow
		GetWindowInstructionValue_Case970 = String.Empty
		WindowWrapping = Nothing
		WindowGrilleApp = Nothing
		'get the window's parent wrapping
		WindowWrapping = Window.ParentWrapping
		WindowGrilleApp = Window.Grilleapp

		BOM_Rules = New BOMRule()
		BOM_Rules.Window = Window
		BOM_Rules.Wrapping = WindowWrapping
		BOM_Rules.GrilleApp = WindowGrilleApp
		Dim StandardValue As String = String.Empty

		'Panel Glass [Instruction]
		If True Then

			StandardValue = "0"
			GetWindowInstructionValue_Case970 = StandardValue

			AddHistoryLogEntryStandardValueRule(73700, _
				GetWindowInstructionValue_Case970, _
				AssemblyID, _
				InstructionID, _
				-1, _
				-1, _
				BomHistoryActions.Add, _
				BomHistoryTargets.PartNumber, "0")

		End If
	End Function

#Region "GetWindowInstructionValue_Case223_Case 233 = Bore Backset"
	''' <summary>
	''' Maps the Bore Backset answer to a decimal inch value: an answer of 2 3/4 inches gives "2.75"
	''' and 2 3/8 inches gives "2.375". Any other answer leaves the result as String.Empty and
	''' writes no history entry.
	''' </summary>
	Private Function GetWindowInstructionValue_Case223(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		Dim WindowWrapping As MIREVELWrapping = Nothing
		Dim WindowGrilleApp As AGrilleApp = Nothing
		Dim BOM_Rules As BOMRule = Nothing
		Dim Window As AWindow = Nothing

		'get the window's values and process
		Window = SourceWindow
		GetWindowInstructionValue_Case223 = String.Empty
		WindowWrapping = Nothing
		WindowGrilleApp = Nothing
		'get the window's parent wrapping
		WindowWrapping = Window.ParentWrapping
		WindowGrilleApp = Window.Grilleapp

		BOM_Rules = New BOMRule()
		BOM_Rules.Window = Window
		BOM_Rules.Wrapping = WindowWrapping
		BOM_Rules.GrilleApp = WindowGrilleApp
		' Built from the window; its answer fields feed each RuleVariable below so
		' CSRuleVariableValue can resolve the answer for this window.
		Dim i_WindowInfo_WNAIV223 As WindowInfo_WNAIV223 = New WindowInfo_WNAIV223(Window)

		Dim StandardValue As String = String.Empty

		'2 3/4" [Table]
		BOM_Rules.SetMainProperties(7202, 0, 223, 0, 0, 0)
		' The SetMainProperties call just before this tags BOM_Rules with the rule id later logged
		' and with instruction 223. The doubled quote in the literal is VB escaping, so the
		' compared text is 2 3/4 followed by an inch mark.
		If CSRuleVariableValue(BOM_Rules, New RuleVariable("QV2_Hardware_BoreBacksetAnswer", RuleVariableTypes.Question, i_WindowInfo_WNAIV223.QV2_Hardware_BoreBacksetAnswer, RuleSections.Hardware, "Hardware", "Bore Backset")) = "2 3/4""" Then

			StandardValue = "2.75"
			GetWindowInstructionValue_Case223 = StandardValue

			AddHistoryLogEntryStandardValueRule(7202, _
				GetWindowInstructionValue_Case223, _
				AssemblyID, _
				InstructionID, _
				-1, _
				-1, _
				BomHistoryActions.Add, _
				BomHistoryTargets.PartNumber, "2.75")

		End If

		'2 3/8" [Table]
		BOM_Rules.SetMainProperties(7543, 0, 223, 0, 0, 0)
		' Checked on its own rather than as an ElseIf of the first block; if both tests matched,
		' this later assignment would be the one returned.
		If CSRuleVariableValue(BOM_Rules, New RuleVariable("QV2_Hardware_BoreBacksetAnswer", RuleVariableTypes.Question, i_WindowInfo_WNAIV223.QV2_Hardware_BoreBacksetAnswer, RuleSections.Hardware, "Hardware", "Bore Backset")) = "2 3/8""" Then

			StandardValue = "2.375"
			GetWindowInstructionValue_Case223 = StandardValue

			AddHistoryLogEntryStandardValueRule(7543, _
				GetWindowInstructionValue_Case223, _
				AssemblyID, _
				InstructionID, _
				-1, _
				-1, _
				BomHistoryActions.Add, _
				BomHistoryTargets.PartNumber, "2.375")

		End If
	End Function
#End Region

#Region "Case 222 - Handing Height"
	''' <summary>
	''' Computes the handing height as a decimal string through a chain where order matters. A base
	''' height is chosen from the Bore Height answer, call heights in the 95 or 84 families then add
	''' to it, and the later From Bottom and Pull Bar blocks assign outright, dropping anything
	''' earlier.
	''' </summary>
	Private Function GetWindowInstructionValue_Case222(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		Dim WindowWrapping As MIREVELWrapping = Nothing
		Dim WindowGrilleApp As AGrilleApp = Nothing
		Dim BOM_Rules As BOMRule = Nothing
		Dim Window As AWindow = Nothing

		'get the window's values and process
		Window = SourceWindow
		' Starts empty; if no Bore Height, call-height or Pull Bar block fires, the caller
		' receives String.Empty.
		GetWindowInstructionValue_Case222 = String.Empty
		WindowWrapping = Nothing
		WindowGrilleApp = Nothing
		'get the window's parent wrapping
		WindowWrapping = Window.ParentWrapping
		WindowGrilleApp = Window.Grilleapp

		BOM_Rules = New BOMRule()
		BOM_Rules.Window = Window
		BOM_Rules.Wrapping = WindowWrapping
		BOM_Rules.GrilleApp = WindowGrilleApp
		Dim i_WindowInfo_WNAIV222 As WindowInfo_WNAIV222 = New WindowInfo_WNAIV222(Window)

		Dim StandardValue As String = String.Empty

		' NewVal holds the running result parsed as Single and Val holds the operand; every
		' arithmetic block below reuses both.
		Dim NewVal As Single = 0
		Dim Val As Single = 0
		Dim BOMInput_Select_Answer As String = String.Empty
		Dim Input_BOM_Lookup_Attributes As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


		'Standard Height [Table]
		BOM_Rules.SetMainProperties(7206, 0, 222, 0, 0, 0)
		' Standard Height sets a base of 45.875.
		If CSRuleVariableValue(BOM_Rules, New RuleVariable("QV2_Hardware_BoreHeightAnswer", RuleVariableTypes.Question, i_WindowInfo_WNAIV222.QV2_Hardware_BoreHeightAnswer, RuleSections.Hardware, "Hardware", "Bore Height")) = "Standard Height" Then

			StandardValue = "45.875"
			GetWindowInstructionValue_Case222 = StandardValue

			AddHistoryLogEntryStandardValueRule(7206, _
				GetWindowInstructionValue_Case222, _
				AssemblyID, _
				InstructionID, _
				-1, _
				-1, _
				BomHistoryActions.Add, _
				BomHistoryTargets.PartNumber, "45.875")

		End If

		'Standard Height Narrow 47 1/8 [Table]
		BOM_Rules.SetMainProperties(64849, 0, 222, 0, 0, 0)
		' The narrow variant sets 47.125, the decimal form of the 47 1/8 in its answer text.
		If CSRuleVariableValue(BOM_Rules, New RuleVariable("QV2_Hardware_BoreHeightAnswer", RuleVariableTypes.Question, i_WindowInfo_WNAIV222.QV2_Hardware_BoreHeightAnswer, RuleSections.Hardware, "Hardware", "Bore Height")) = "Standard Height Narrow 47 1/8" Then

			StandardValue = "47.125"
			GetWindowInstructionValue_Case222 = StandardValue

			AddHistoryLogEntryStandardValueRule(64849, _
				GetWindowInstructionValue_Case222, _
				AssemblyID, _
				InstructionID, _
				-1, _
				-1, _
				BomHistoryActions.Add, _
				BomHistoryTargets.PartNumber, "47.125")

		End If

		'Custom Height [Dimension]
		BOM_Rules.SetMainProperties(11026, 0, 222, 0, 0, 0)
		If CSRuleVariableValue(BOM_Rules, New RuleVariable("QV2_Hardware_BoreHeightAnswer", RuleVariableTypes.Question, i_WindowInfo_WNAIV222.QV2_Hardware_BoreHeightAnswer, RuleSections.Hardware, "Hardware", "Bore Height")) = "Custom Height" Then

			' Custom Height uses the window's Custom Bore Height float question as the base,
			' logged as a virtual-function rule.
			BOMInput_Select_Answer = GetWindowQuestionCurrentFloatValue(Input_BOM_Lookup_Attributes, "Hardware", "Custom Bore Height")
			StandardValue = BOMInput_Select_Answer
			GetWindowInstructionValue_Case222 = StandardValue

			AddHistoryLogEntryVirtualFunctionRule( _
				11026, _
				GetWindowInstructionValue_Case222, _
				AssemblyID, _
				InstructionID, _
				-1, _
				-1, _
				BomHistoryActions.Add, _
				BomHistoryTargets.PartNumber, _
				"Get Question Float Value (Window)", _
				"Hardware", "Custom Bore Height")

		End If

		' Call heights in the 95 family add 16 to whatever base is current. For example, Standard
		' Height gives 45.875, and 45.875 + 16 = 61.875. The tests compare DV3_CallHeightAnswer
		' directly rather than through CSRuleVariableValue.
		If i_WindowInfo_WNAIV222.DV3_CallHeightAnswer = "95""95" _
			OrElse i_WindowInfo_WNAIV222.DV3_CallHeightAnswer = "9598.5" _
			OrElse i_WindowInfo_WNAIV222.DV3_CallHeightAnswer = "95""98.5" _
			OrElse i_WindowInfo_WNAIV222.DV3_CallHeightAnswer = "95""98.625" _
			OrElse i_WindowInfo_WNAIV222.DV3_CallHeightAnswer = "95""99" _
			OrElse i_WindowInfo_WNAIV222.DV3_CallHeightAnswer = "Custom Frame Height 95""-97" _
			OrElse i_WindowInfo_WNAIV222.DV3_CallHeightAnswer = "Custom Frame Height 95""-98" _
			Then

			StandardValue = "16"

			' FormatAsSingle parses the current result into NewVal and reports success, so the
			' addition only happens when the result is already numeric.
			If FormatAsSingle(GetWindowInstructionValue_Case222, NewVal) Then

				If FormatAsSingle(StandardValue, Val) Then
					Val = NewVal + Val
					GetWindowInstructionValue_Case222 = SingleToString(Val)
				Else
					' If the operand text itself fails to parse, the result falls back to that
					' bare operand.
					GetWindowInstructionValue_Case222 = StandardValue
				End If
			Else
				' An empty result, meaning no Bore Height block set a base, becomes an error text
				' built from m_sError with this rule id and the verb "add to". A non-empty,
				' non-numeric result is left unchanged.
				If GetWindowInstructionValue_Case222.Length = 0 Then
					GetWindowInstructionValue_Case222 = String.Format(m_sError, 57395, "add to")
				End If
			End If

			' Written whenever the call height matches, including when the result became the error
			' text, with AddTo as the action.
			AddHistoryLogEntryStandardValueRule(57395, _
				GetWindowInstructionValue_Case222, _
				AssemblyID, _
				InstructionID, _
				-1, _
				-1, _
				BomHistoryActions.AddTo, _
				BomHistoryTargets.PartNumber, "16")

		End If

		' The 84 family adds 5 by the same parse-and-add steps, for example 47.125 + 5 = 52.125.
		' The two family lists share no entries, so at most one of the two additions applies.
		If i_WindowInfo_WNAIV222.DV3_CallHeightAnswer = "84""84" _
			OrElse i_WindowInfo_WNAIV222.DV3_CallHeightAnswer = "84""86.625" _
			OrElse i_WindowInfo_WNAIV222.DV3_CallHeightAnswer = "84""86.75" _
			OrElse i_WindowInfo_WNAIV222.DV3_CallHeightAnswer = "84""87.625" _
			OrElse i_WindowInfo_WNAIV222.DV3_CallHeightAnswer = "Custom Frame Height 84""-97" _
			OrElse i_WindowInfo_WNAIV222.DV3_CallHeightAnswer = "Custom Frame Height 84""-98" _
			Then

			StandardValue = "5"

			If FormatAsSingle(GetWindowInstructionValue_Case222, NewVal) Then

				If FormatAsSingle(StandardValue, Val) Then
					Val = NewVal + Val
					GetWindowInstructionValue_Case222 = SingleToString(Val)
				Else
					GetWindowInstructionValue_Case222 = StandardValue
				End If
			Else
				If GetWindowInstructionValue_Case222.Length = 0 Then
					GetWindowInstructionValue_Case222 = String.Format(m_sError, 57396, "add to")
				End If
			End If

			AddHistoryLogEntryStandardValueRule(57396, _
				GetWindowInstructionValue_Case222, _
				AssemblyID, _
				InstructionID, _
				-1, _
				-1, _
				BomHistoryActions.AddTo, _
				BomHistoryTargets.PartNumber, "5")

		End If

		'Standard Height From Bottom [Dimension]
		BOM_Rules.SetMainProperties(56343, 0, 222, 0, 0, 0)
		' Standard Height From Bottom replaces the result with the window's Panel Height dimension
		' and then subtracts 33.125. For example, a panel height of 80 gives 80 - 33.125 = 46.875.
		' This block comes after the call-height blocks and assigns outright, so any addition they
		' made is discarded.
		If CSRuleVariableValue(BOM_Rules, New RuleVariable("QV2_Hardware_BoreHeightAnswer", RuleVariableTypes.Question, i_WindowInfo_WNAIV222.QV2_Hardware_BoreHeightAnswer, RuleSections.Hardware, "Hardware", "Bore Height")) = "Standard Height From Bottom" Then

			'Get Dimension Value
			BOMInput_Select_Answer = GetWindowDimensionValue(Input_BOM_Lookup_Attributes, "Panel Height")
			StandardValue = BOMInput_Select_Answer
			GetWindowInstructionValue_Case222 = StandardValue

			AddHistoryLogEntryVirtualFunctionRule( _
				56343, _
				GetWindowInstructionValue_Case222, _
				AssemblyID, _
				InstructionID, _
				-1, _
				-1, _
				BomHistoryActions.Add, _
				BomHistoryTargets.PartNumber, _
				"Get Dimension Value (Window)", _
				"Panel Height")

			'Standard Height From Bottom [Dimension]
			BOM_Rules.SetMainProperties(56344, 0, 222, 0, 0, 0)
			' A second rule id, 56344, covers the subtraction step, so it is logged separately
			' from the dimension read.
			StandardValue = "33.125"

			If FormatAsSingle(GetWindowInstructionValue_Case222, NewVal) Then

				If FormatAsSingle(StandardValue, Val) Then
					Val = NewVal - Val
					GetWindowInstructionValue_Case222 = SingleToString(Val)
				Else
					GetWindowInstructionValue_Case222 = StandardValue
				End If
			Else
				' An empty dimension value yields the m_sError text with "subtract from" instead
				' of a number.
				If GetWindowInstructionValue_Case222.Length = 0 Then
					GetWindowInstructionValue_Case222 = String.Format(m_sError, 56344, "subtract from")
				End If
			End If

			AddHistoryLogEntryStandardValueRule(56344, _
				GetWindowInstructionValue_Case222, _
				AssemblyID, _
				InstructionID, _
				-1, _
				-1, _
				BomHistoryActions.Subtract, _
				BomHistoryTargets.PartNumber, "33.125")

		End If

		'Pull Bar [Table]
		BOM_Rules.SetMainProperties(85279, 0, 222, 0, 0, 0)
		' Pull Bar depends on Hardware Type, not Bore Height, and runs last. It therefore
		' overrides every earlier base and adjustment with 38.625.
		If CSRuleVariableValue(BOM_Rules, New RuleVariable("QV4_Hardware_HardwareTypeAnswer", RuleVariableTypes.Question, i_WindowInfo_WNAIV222.QV4_Hardware_HardwareTypeAnswer, RuleSections.Hardware, "Hardware", "Hardware Type")) = "Pull Bar" Then

			StandardValue = "38.625"
			GetWindowInstructionValue_Case222 = StandardValue

			AddHistoryLogEntryStandardValueRule(85279, _
				GetWindowInstructionValue_Case222, _
				AssemblyID, _
				InstructionID, _
				-1, _
				-1, _
				BomHistoryActions.Add, _
				BomHistoryTargets.PartNumber, "38.625")

		End If
	End Function
#End Region

#Region "GetWindowInstructionValue_Case432_CalculatorPriceOptions"

#End Region

	''' <summary>
	''' Builds a unit-type part-number suffix by concatenation. It starts at "MO", appends side and
	''' separator pieces by assembly ID, then colour codes from the paint answers, and finally an
	''' optional "+P". For example, assembly 15 with Paint "No" and no outswing Polyflex Strip gives
	''' "MO" &amp; "-LT" &amp; "-" &amp; "WH" = "MO-LT-WH".
	''' </summary>
	Private Function GetWindowInstructionValue_Case432(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		Dim WindowWrapping As MIREVELWrapping = Nothing
		Dim WindowGrilleApp As AGrilleApp = Nothing
		Dim BOM_Rules As BOMRule = Nothing
		Dim Window As AWindow = Nothing

		'get the window's values and process
		Window = SourceWindow
		GetWindowInstructionValue_Case432 = String.Empty
		WindowWrapping = Nothing
		WindowGrilleApp = Nothing
		'get the window's parent wrapping
		WindowWrapping = Window.ParentWrapping
		WindowGrilleApp = Window.Grilleapp

		BOM_Rules = New BOMRule()
		BOM_Rules.Window = Window
		BOM_Rules.Wrapping = WindowWrapping
		BOM_Rules.GrilleApp = WindowGrilleApp
		Dim i_WindowInfo_WNAIV432 As WindowInfo_WNAIV432 = New WindowInfo_WNAIV432(Window)

		Dim StandardValue As String = String.Empty

		Dim BOMInput_Select_Answer As String = ""
		Dim Input_BOM_Lookup_Attributes As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


		'Unit Type Suffix - 1119 (Table)
		If True Then

			' This is the only block here that assigns rather than appends, so it resets the
			' suffix to its fixed prefix; every later block uses &=.
			StandardValue = "MO"
			GetWindowInstructionValue_Case432 = StandardValue

			AddHistoryLogEntryStandardValueRule(44561, _
				GetWindowInstructionValue_Case432, _
				AssemblyID, _
				InstructionID, _
				-1, _
				-1, _
				BomHistoryActions.Add, _
				BomHistoryTargets.PartNumber, "MO")

		End If

		' Assemblies 15 and 16 append opposite side tags; no other assembly ID gets one here.
		If AssemblyID = 15 Then

			StandardValue = "-LT"
			GetWindowInstructionValue_Case432 &= StandardValue

			AddHistoryLogEntryStandardValueRule(25021, _
				GetWindowInstructionValue_Case432, _
				AssemblyID, _
				InstructionID, _
				-1, _
				-1, _
				BomHistoryActions.AddToFront, _
				BomHistoryTargets.PartNumber, "-LT")

		End If

		If AssemblyID = 16 Then

			StandardValue = "-RT"
			GetWindowInstructionValue_Case432 &= StandardValue

			AddHistoryLogEntryStandardValueRule(25022, _
				GetWindowInstructionValue_Case432, _
				AssemblyID, _
				InstructionID, _
				-1, _
				-1, _
				BomHistoryActions.AddToFront, _
				BomHistoryTargets.PartNumber, "-RT")

		End If

		If AssemblyID = 29 OrElse AssemblyID = 48 OrElse AssemblyID = 49 OrElse AssemblyID = 164 OrElse AssemblyID = 165 OrElse AssemblyID = 166 Then
			' For these six assembly IDs the current suffix is passed to the _R66003 helper
			' together with the rule object, window info and lookup attributes. The helper's
			' return value replaces the suffix as a whole.
			GetWindowInstructionValue_Case432 = GetWindowInstructionValue_Case432_R66003(AssemblyID, InstructionID, GetWindowInstructionValue_Case432, BOM_Rules, i_WindowInfo_WNAIV432, Input_BOM_Lookup_Attributes)
		End If

		'Unit Type Suffix - 1119 - Part 1 (Standard Value)
		If True Then

			' The separator is appended for every assembly, after any side tag or helper output.
			StandardValue = "-"
			GetWindowInstructionValue_Case432 &= StandardValue

			AddHistoryLogEntryStandardValueRule(57780, _
				GetWindowInstructionValue_Case432, _
				AssemblyID, _
				InstructionID, _
				-1, _
				-1, _
				BomHistoryActions.AddToFront, _
				BomHistoryTargets.PartNumber, "-")

		End If

		'Unit Type Suffix Paint - White (Table)
		BOM_Rules.SetMainProperties(57784, 0, 432, 0, 0, 0)
		' No paint, or exterior-only paint, appends the fixed code "WH". The answer is fetched
		' once per comparison, and OrElse skips the second fetch when the first one matches.
		If CSRuleVariableValue(BOM_Rules, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, i_WindowInfo_WNAIV432.QV2_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "No" _
			OrElse CSRuleVariableValue(BOM_Rules, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, i_WindowInfo_WNAIV432.QV2_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Exterior" Then

			StandardValue = "WH"
			GetWindowInstructionValue_Case432 &= StandardValue

			AddHistoryLogEntryStandardValueRule(57784, _
				GetWindowInstructionValue_Case432, _
				AssemblyID, _
				InstructionID, _
				-1, _
				-1, _
				BomHistoryActions.AddToFront, _
				BomHistoryTargets.PartNumber, "WH")

		End If

		'Unit Type Suffix Frame BCS Color (Lookup Table)
		BOM_Rules.SetMainProperties(57781, 0, 432, 0, 0, 0)
		If CSRuleVariableValue(BOM_Rules, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Question, i_WindowInfo_WNAIV432.QV2_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" Then
			' Fully painted units append a code from lookup table 375. The Paint Color answer is
			' the key, and column "436", which matches the second argument here, selects the
			' returned text.
			BOM_Rules.SetLookupProperties(375, 436, "Frame BCS Color In and Out Painted")

			'Lookup Table [375]
			BOMInput_Select_Answer = CSRuleVariableValue(BOM_Rules, New RuleVariable("QV3_ColorFinish_PaintColorAnswer", RuleVariableTypes.Question, i_WindowInfo_WNAIV432.QV3_ColorFinish_PaintColorAnswer, RuleSections.Lookup, "Color / Finish", "Paint Color"))
			StandardValue = Me.DataAccess.LookupAttribute(BOMInput_Select_Answer, String.Empty, String.Empty, "436")
			' An empty lookup result appends nothing, yet the history entry below is still
			' written.
			GetWindowInstructionValue_Case432 &= StandardValue

			AddHistoryLogEntryLookupTableRule(57781, _
				GetWindowInstructionValue_Case432, _
				AssemblyID, _
				InstructionID, _
				-1, _
				-1, _
				BomHistoryActions.AddToFront, _
				BomHistoryTargets.PartNumber, _
				"Frame BCS Color In and Out Painted")

		End If

		'Unit Type Suffix Frame BCS Color Int Painted all same (Lookup Table)
		BOM_Rules.SetMainProperties(57782, 0, 432, 0, 0, 0)
		' An interior painted all the same colour appends a code from table 376, keyed by Interior
		' Color and read from column "437". This test is independent of the Paint test above, so
		' both colour codes can be appended in turn.
		If CSRuleVariableValue(BOM_Rules, New RuleVariable("QV4_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.Question, i_WindowInfo_WNAIV432.QV4_ColorFinish_InteriorPaintColorAnswer, RuleSections.Hardware, "Color / Finish", "Interior Paint Color")) = "Interior painted all same color" Then
			BOM_Rules.SetLookupProperties(376, 437, "Frame BCS Color Int Painted all same")

			'Lookup Table [376]
			BOMInput_Select_Answer = CSRuleVariableValue(BOM_Rules, New RuleVariable("QV5_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Question, i_WindowInfo_WNAIV432.QV5_ColorFinish_InteriorColorAnswer, RuleSections.Lookup, "Color / Finish", "Interior Color"))
			StandardValue = Me.DataAccess.LookupAttribute(BOMInput_Select_Answer, String.Empty, String.Empty, "437")
			GetWindowInstructionValue_Case432 &= StandardValue

			AddHistoryLogEntryLookupTableRule(57782, _
				GetWindowInstructionValue_Case432, _
				AssemblyID, _
				InstructionID, _
				-1, _
				-1, _
				BomHistoryActions.AddToFront, _
				BomHistoryTargets.PartNumber, _
				"Frame BCS Color Int Painted all same")

		End If

		'Unit Type Suffix Frame BCS Color Int Frame Painted (Lookup Table)
		BOM_Rules.SetMainProperties(57783, 0, 432, 0, 0, 0)
		' Different interior colours on assemblies 15 or 16 use table 378, keyed by Interior Frame
		' Paint Colors. AndAlso short-circuits, so the answer is only read for those two
		' assemblies.
		If (AssemblyID = 15 AndAlso CSRuleVariableValue(BOM_Rules, New RuleVariable("QV4_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.Question, i_WindowInfo_WNAIV432.QV4_ColorFinish_InteriorPaintColorAnswer, RuleSections.Hardware, "Color / Finish", "Interior Paint Color")) = "Interior painted different colors") _
			OrElse (AssemblyID = 16 AndAlso CSRuleVariableValue(BOM_Rules, New RuleVariable("QV4_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.Question, i_WindowInfo_WNAIV432.QV4_ColorFinish_InteriorPaintColorAnswer, RuleSections.Hardware, "Color / Finish", "Interior Paint Color")) = "Interior painted different colors") Then
			BOM_Rules.SetLookupProperties(378, 439, "Frame BCS Color Int Frame Painted")

			'Lookup Table [378]
			BOMInput_Select_Answer = CSRuleVariableValue(BOM_Rules, New RuleVariable("QV6_ColorFinish_InteriorFramePaintColorsAnswer", RuleVariableTypes.Question, i_WindowInfo_WNAIV432.QV6_ColorFinish_InteriorFramePaintColorsAnswer, RuleSections.Lookup, "Color / Finish", "Interior Frame Paint Colors"))
			StandardValue = Me.DataAccess.LookupAttribute(BOMInput_Select_Answer, String.Empty, String.Empty, "439")
			GetWindowInstructionValue_Case432 &= StandardValue

			AddHistoryLogEntryLookupTableRule(57783, _
				GetWindowInstructionValue_Case432, _
				AssemblyID, _
				InstructionID, _
				-1, _
				-1, _
				BomHistoryActions.AddToFront, _
				BomHistoryTargets.PartNumber, _
				"Frame BCS Color Int Frame Painted")

		End If

		'Unit Type Suffix Frame BCS Color Int Post Painted (Lookup Table)
		BOM_Rules.SetMainProperties(57785, 0, 432, 0, 0, 0)
		' The post-painted lookup (table 377, column "438") covers assemblies 29, 48 and 49
		' instead. In VB, AndAlso binds tighter than OrElse, so each assembly ID pairs with its
		' own answer test even without parentheses.
		If AssemblyID = 29 AndAlso CSRuleVariableValue(BOM_Rules, New RuleVariable("QV4_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.Question, i_WindowInfo_WNAIV432.QV4_ColorFinish_InteriorPaintColorAnswer, RuleSections.Hardware, "Color / Finish", "Interior Paint Color")) = "Interior painted different colors" _
			OrElse AssemblyID = 48 AndAlso CSRuleVariableValue(BOM_Rules, New RuleVariable("QV4_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.Question, i_WindowInfo_WNAIV432.QV4_ColorFinish_InteriorPaintColorAnswer, RuleSections.Hardware, "Color / Finish", "Interior Paint Color")) = "Interior painted different colors" _
			OrElse AssemblyID = 49 AndAlso CSRuleVariableValue(BOM_Rules, New RuleVariable("QV4_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.Question, i_WindowInfo_WNAIV432.QV4_ColorFinish_InteriorPaintColorAnswer, RuleSections.Hardware, "Color / Finish", "Interior Paint Color")) = "Interior painted different colors" Then
			BOM_Rules.SetLookupProperties(377, 438, "Frame BCS Color Int Post Painted")

			'Lookup Table [377]
			BOMInput_Select_Answer = CSRuleVariableValue(BOM_Rules, New RuleVariable("QV7_ColorFinish_InteriorPostColorAnswer", RuleVariableTypes.Question, i_WindowInfo_WNAIV432.QV7_ColorFinish_InteriorPostColorAnswer, RuleSections.Lookup, "Color / Finish", "Interior Post Color"))
			StandardValue = Me.DataAccess.LookupAttribute(BOMInput_Select_Answer, String.Empty, String.Empty, "438")
			GetWindowInstructionValue_Case432 &= StandardValue

			AddHistoryLogEntryLookupTableRule(57785, _
				GetWindowInstructionValue_Case432, _
				AssemblyID, _
				InstructionID, _
				-1, _
				-1, _
				BomHistoryActions.AddToFront, _
				BomHistoryTargets.PartNumber, _
				"Frame BCS Color Int Post Painted")

		End If

		'Paint - +P (Table)
		BOM_Rules.SetMainProperties(74929, 0, 432, 0, 0, 0)
		' Appends "+P" last, only for assemblies 15 or 16 that are Outswing and also have the
		' Polyflex Strip answer. Both answers must match within the same parenthesised assembly
		' branch.
		If (AssemblyID = 15 AndAlso CSRuleVariableValue(BOM_Rules, New RuleVariable("QV9_UnitType_SwingOrientationAnswer", RuleVariableTypes.Question, i_WindowInfo_WNAIV432.QV9_UnitType_SwingOrientationAnswer, RuleSections.Hardware, "Unit Type", "Swing Orientation")) = "Outswing" _
				AndAlso CSRuleVariableValue(BOM_Rules, New RuleVariable("QV11_Frame_PolyflexStripAnswer", RuleVariableTypes.Question, i_WindowInfo_WNAIV432.QV11_Frame_PolyflexStripAnswer, RuleSections.Hardware, "Frame", "Polyflex Strip")) = "Polyflex Strip") _
			OrElse (AssemblyID = 16 AndAlso CSRuleVariableValue(BOM_Rules, New RuleVariable("QV9_UnitType_SwingOrientationAnswer", RuleVariableTypes.Question, i_WindowInfo_WNAIV432.QV9_UnitType_SwingOrientationAnswer, RuleSections.Hardware, "Unit Type", "Swing Orientation")) = "Outswing" _
				AndAlso CSRuleVariableValue(BOM_Rules, New RuleVariable("QV11_Frame_PolyflexStripAnswer", RuleVariableTypes.Question, i_WindowInfo_WNAIV432.QV11_Frame_PolyflexStripAnswer, RuleSections.Hardware, "Frame", "Polyflex Strip")) = "Polyflex Strip") Then

			StandardValue = "+P"
			GetWindowInstructionValue_Case432 &= StandardValue

			AddHistoryLogEntryStandardValueRule(74929, _
				GetWindowInstructionValue_Case432, _
				AssemblyID, _
				InstructionID, _
				-1, _
				-1, _
				BomHistoryActions.AddToFront, _
				BomHistoryTargets.PartNumber, "+P")

		End If
	End Function

End Class
