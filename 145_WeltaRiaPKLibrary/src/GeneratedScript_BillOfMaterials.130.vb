' Computes window bill-of-materials instruction values as text. Each starts from a value read from
' another assembly's instruction and then applies a fixed chain of add, subtract and multiply
' steps, gated by unit-type answers or named custom conditions. Every step works the same way:
' read the running string rc as a Single, apply a constant, write it back with SingleToString, and
' log a history entry whatever the outcome. Custom conditions are fetched lazily through
' CF_/CFNotSet_ pairs held on a WindowInfo object created per call. The glass-size case passes rc,
' the rule, that object and the lookup attributes to helper functions and takes back the new rc,
' so the order of those calls fixes the order of the adjustments.
Option Strict Off
Option Explicit On

Imports Infragistics.Win.UltraWinGrid
Imports VB = Microsoft.VisualBasic
Imports ZALDETIA.Language
Imports WeltaRia.uCommandControls
Imports ZALDETIA.Services
Imports ZALDETIA.Services.MSDTC
Imports System.Data.OleDb


Imports ZALDETIA.DataObjects
Imports ZALDETIA.DataObjects.uParadigmDOHelpers
Imports ZALDETIA.DataObjects.uParadigmDO
Imports WeltaRia
Imports WeltaRia.uParadigmAuxFunctions

Partial Public Class GeneratedScript_BillOfMaterials : Inherits NonCS_BillOfMaterials

#Region "Generated Script: Get Window Instruction Value"
#Region "Case A2-RO-K-IO-MAGN [490]"

	''' <summary>
	''' A2-RO-K-IO-MAGN - Get Window Instruction Value
	''' </summary>
	''' <param name="SourceWindow">Source Window</param>
	''' <param name="AssemblyID">ID of the BOMAssembly to be processed</param>
	''' <param name="InstructionID">ID of the BOMInstruction to be processed</param>
	''' <returns>Returns the Window Instruction Value</returns>
	''' <remarks>
	''' BOMInstruction: Cutback fr. OH(Dim), behind Magnet
	''' BOMCategory: Magnet
	''' </remarks>
	Private Function GetWindowInstructionValue_Case490(ByVal SourceWindow As WeltaRia.AWindow, _
														ByVal AssemblyID As Integer, _
														ByVal InstructionID As Integer _
														) As String
		' Instruction value
		Dim rc As String = String.Empty

		' Variable declarations
		Dim SidelightWidth, FeaturesWidth As Single
		' oAttributes carries the window and assembly ID, and is what every other-assembly lookup
		' and custom condition below receives.
		Dim oAttributes As BOMLookupRoutineAttributes
		Dim oRule As BOMRule

		' Standard Assignments
		Dim oWindow As AWindow = SourceWindow
		Dim oWrapping As MIREVELWrapping = Nothing
		Dim oGrilleApp As AGrilleApp = Nothing
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp

		' Initialize BOMRule
		oRule = New BOMRule
		' The rule object is given the window, its parent wrapping and its grille app before any
		' rule variable is read through it.
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp

		' Variable Declarations
		Dim sDesignOption As String = String.Empty
		' Whatever their names, SidelightWidth holds the running value and FeaturesWidth holds the
		' constant operand in each arithmetic step below.
		SidelightWidth = 0
		FeaturesWidth = 0

		' Assignments
		Dim WindowProps As New WindowInfo_WNAIV490(SourceWindow)
		' WindowProps holds the unit-type answers and the cached custom-condition results used in
		' this call.
		oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

		' The Do block runs exactly once because it ends in Exit Do, so every step inside executes
		' in the written order.
		Do
			' Virtual Function call
			If True Then

				' Call to Other Assembly Instruction Value
				sDesignOption = GetOtherAssemblyInstructionValue(oAttributes, "Unit", "Panel Height") : rc = sDesignOption

				' Add a history log entry for the virtual function
				AddHistoryLogEntryVirtualFunctionRule(28700, rc, AssemblyID, InstructionID, _
					-1, -1, _
					BomHistoryActions.GetValue, _
					BomHistoryTargets.Value, _
					"Get Other Assembly Instruction Value", _
					"Unit", "Panel Height")

			End If

			' Standard Value
			If WindowProps.CFNotSet_AcI674Cas Then
				' The custom condition is evaluated only while its NotSet flag is still True. The
				' flag is then cleared, so the later check of the same condition reuses the stored
				' result.
				WindowProps.CF_AcI674Cas = CustomCondition("AcI674Cas", New CustomBOMValueConditionParam(oAttributes))
				WindowProps.CFNotSet_AcI674Cas = False
			End If
			' This block and the next test the same cached result in opposite senses, so exactly
			' one of 1.125 or 0.375 is added. Example: a Panel Height of 80 becomes 81.125 when
			' AcI674Cas is false, or 80.375 when it is true.
			If Not WindowProps.CF_AcI674Cas Then
				sDesignOption = "1.125" ' 59948
				' The constant is added only when both rc and the constant read as numbers. If the
				' constant does not read, it replaces rc. If rc is empty, error text takes its
				' place. A non-empty rc that does not read, such as earlier error text, is left as
				' it is.
				If FormatAsSingle(rc, SidelightWidth) Then
					If FormatAsSingle(sDesignOption, FeaturesWidth) Then
						SidelightWidth += FeaturesWidth
						rc = SingleToString(SidelightWidth)
					Else : rc = sDesignOption ' wasn't numeric
					End If
				ElseIf rc.Length = 0 Then
					' m_sError is filled with the rule number and the verb, so the returned value
					' names the step that had nothing to work on.
					rc = String.Format(m_sError, "59948", "add to") ' no previous value
				End If

				' The history entry is written in every outcome and records the resulting rc,
				' including any error text.
				AddHistoryLogEntryStandardValueRule(59948, rc, AssemblyID, InstructionID, _
					-1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "1.125")

			End If

			' Standard Value
			If WindowProps.CFNotSet_AcI674Cas Then
				' The flag was cleared by the block above, so CustomCondition is not called a
				' second time here.
				WindowProps.CF_AcI674Cas = CustomCondition("AcI674Cas", New CustomBOMValueConditionParam(oAttributes))
				WindowProps.CFNotSet_AcI674Cas = False
			End If
			If WindowProps.CF_AcI674Cas Then
				sDesignOption = "0.375" ' 73980
				If FormatAsSingle(rc, SidelightWidth) Then
					If FormatAsSingle(sDesignOption, FeaturesWidth) Then
						SidelightWidth += FeaturesWidth
						rc = SingleToString(SidelightWidth)
					Else : rc = sDesignOption ' wasn't numeric
					End If
				ElseIf rc.Length = 0 Then
					rc = String.Format(m_sError, "73980", "add to") ' no previous value
				End If

				AddHistoryLogEntryStandardValueRule(73980, rc, AssemblyID, InstructionID, _
					-1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "0.375")

			End If

			' Set the Main Properties for the Rule Object
			oRule.SetMainProperties(61327, 0, 490, 0, 0, 0)

			' Case
			If CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.Answer, WindowProps.QV2_UnitType_SwingOrientationAnswer, RuleSections.Unit, "Unit Type", "Swing Orientation")) = "Outswing" Then

				' Standard Value
				sDesignOption = "0.25" ' 61327
				' Outswing subtracts 0.25 after the earlier addition; for example, 81.125 becomes
				' 80.875.
				If FormatAsSingle(rc, SidelightWidth) Then
					If FormatAsSingle(sDesignOption, FeaturesWidth) Then
						SidelightWidth -= FeaturesWidth
						rc = SingleToString(SidelightWidth)
					Else : rc = sDesignOption ' wasn't numeric
					End If
				ElseIf rc.Length = 0 Then
					rc = String.Format(m_sError, "61327", "subtract from") ' no previous value
				End If

				AddHistoryLogEntryStandardValueRule(61327, rc, AssemblyID, InstructionID, _
					-1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "0.25")

			End If

			Exit Do
		Loop

		' rc is a number string, error text from m_sError, or the looked-up value unchanged if it
		' could not be read as a number.
		Return rc

	End Function

#End Region

#Region "Case Configuration-Case [725]"

	''' <summary>
	''' Configuration-Case - Get Window Instruction Value
	''' </summary>
	''' <param name="SourceWindow">Source Window</param>
	''' <param name="AssemblyID">ID of the BOMAssembly to be processed</param>
	''' <param name="InstructionID">ID of the BOMInstruction to be processed</param>
	''' <returns>Returns the Window Instruction Value</returns>
	''' <remarks>
	''' BOMInstruction: Glass Size
	''' BOMCategory: Glass
	''' </remarks>
	Private Function GetWindowInstructionValue_Case725(ByVal SourceWindow As WeltaRia.AWindow, _
														ByVal AssemblyID As Integer, _
														ByVal InstructionID As Integer _
														) As String
		' Instruction value
		Dim rc As String = String.Empty

		' Variable declarations
		Dim oAttributes As BOMLookupRoutineAttributes
		Dim oRule As BOMRule

		' Standard Assignments
		Dim oWindow As AWindow = SourceWindow
		Dim oWrapping As MIREVELWrapping = Nothing
		Dim oGrilleApp As AGrilleApp = Nothing
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp

		' Initialize BOMRule
		oRule = New BOMRule
		' As in case 490, the rule gets the window, wrapping and grille app before any answer is
		' read through it.
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp

		' Assignments
		Dim WindowProps As New WindowInfo_WNAIV725(SourceWindow)
		' The same WindowProps and oAttributes objects are handed to the helper functions, so
		' their cached condition results are shared with them.
		oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

		' A single pass: Exit Do at the end makes the block run once.
		Do
			' Conditional Expression: R64635
			oRule.SetMainProperties(64635, 0, 0, 0, 0, 0)

			' The mulling-construction answer is read once under each rule, and the two tests are
			' complements. For a given answer, only one of the two helpers replaces rc.
			If CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.Answer, WindowProps.QV2_UnitType_MullingConstructionMethodAnswer, RuleSections.Unit, "Unit Type", "Mulling Construction Method")) <> "Box to Box - Modular" Then
				' rc is still empty here. R64635 overwrites it first thing with the Panel1Width
				' lookup.
				rc = GetWindowInstructionValue_Case725_R64635(AssemblyID, InstructionID, rc, oRule, _
					WindowProps, oAttributes)
			End If

			' Conditional Expression: R64663
			oRule.SetMainProperties(64663, 0, 0, 0, 0, 0)

			' SetMainProperties switches the rule to 64663 first, so the second read of the answer
			' is made under that rule.
			If CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.Answer, WindowProps.QV2_UnitType_MullingConstructionMethodAnswer, RuleSections.Unit, "Unit Type", "Mulling Construction Method")) = "Box to Box - Modular" Then
				rc = GetWindowInstructionValue_Case725_R64663(AssemblyID, InstructionID, rc, oRule, _
					WindowProps, oAttributes)
			End If

			' Formula
			If True Then

				' Formula
				If True Then

					' Standard Value
					Dim Result As Single
					Dim Operand As Single

					' Multiplying by 1 leaves the value unchanged; the step's effect is rounding
					' to the nearest 0.0625. Example: 23.41 is 374.56 sixteenths, which rounds to
					' 375, giving 23.4375.
					If FormatAsSingle(rc, Result) Then
						If FormatAsSingle("1", Operand) Then
							Result *= Operand
							Result = Round(Result, 0.0625, RoundingDirections.Closest)
							rc = SingleToString(Result)
						Else : rc = "1" ' wasn't numeric
						End If

					ElseIf rc.Length = 0 Then
						' If neither helper produced a value, rc is still empty here and becomes
						' the error text for rule 64662.
						rc = String.Format(m_sError, "64662", "multiply by") ' no previous value
					End If

					' The multiply entry is logged even when rc was error text and nothing was
					' rounded.
					AddHistoryLogEntryStandardValueRule(64662, rc, AssemblyID, InstructionID, -1, -1, _
						BomHistoryActions.Multiply, BomHistoryTargets.Value, "1")

				End If

			End If

			Exit Do
		Loop

		' The result is either the rounded number string or whatever text the helper chain left in
		' rc.
		Return rc

	End Function

#Region "Multiline Expression [64635]"

	''' <summary>
	''' Handles the path where the unit is not Box to Box - Modular. It starts from the unit's
	''' Panel1Width and applies fixed adjustments chosen by swing orientation and custom conditions.
	''' The incoming rc is replaced at once, and only this chain's result is returned.
	''' </summary>
	Private Function GetWindowInstructionValue_Case725_R64635(ByVal AssemblyID As Integer, _
								   ByVal InstructionID As Integer, _
								   ByVal rc As String, _
								   ByVal oRule As BOMRule, _
								   ByVal winProps As WindowInfo_WNAIV725, _
								   ByVal oAttributes As BOMLookupRoutineAttributes _
								   ) As String
		Dim sDesignOption As String = String.Empty
		Dim PanelLite1AnswerTextValueAsSingle, PanelLite2AnswerTextValueAsSingle As Single
		' bCondition builds each compound case test step by step, so a later condition is fetched
		' only when the earlier ones leave the outcome open.
		Dim bCondition As Boolean

		' Standard Value
		PanelLite1AnswerTextValueAsSingle = 0
		PanelLite2AnswerTextValueAsSingle = 0
		' Runs once; Exit Do at the end leaves the block after all steps.
		Do
			' Virtual Function call
			If True Then

				' Call to Other Assembly Instruction Value
				sDesignOption = GetOtherAssemblyInstructionValue(oAttributes, "Unit", "Panel1Width") : rc = sDesignOption

				' Add a history log entry for the virtual function
				AddHistoryLogEntryVirtualFunctionRule(64617, rc, AssemblyID, InstructionID, _
					-1, -1, _
					BomHistoryActions.GetValue, _
					BomHistoryTargets.Value, _
					"Get Other Assembly Instruction Value", _
					"Unit", "Panel1Width")


				' Two fixed deductions follow the lookup. For example, a Panel1Width of 30 gives
				' 29.9375, then 29.4155 after .522.
				sDesignOption = ".0625" ' 64618
				If FormatAsSingle(rc, PanelLite1AnswerTextValueAsSingle) Then
					If FormatAsSingle(sDesignOption, PanelLite2AnswerTextValueAsSingle) Then
						PanelLite1AnswerTextValueAsSingle -= PanelLite2AnswerTextValueAsSingle
						rc = SingleToString(PanelLite1AnswerTextValueAsSingle)
					Else : rc = sDesignOption ' wasn't numeric
					End If
				ElseIf rc.Length = 0 Then
					rc = String.Format(m_sError, "64618", "subtract from") ' no previous value
				End If

				AddHistoryLogEntryStandardValueRule(64618, rc, AssemblyID, InstructionID, _
					-1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, ".0625")

				sDesignOption = ".522" ' 64619
				If FormatAsSingle(rc, PanelLite1AnswerTextValueAsSingle) Then
					If FormatAsSingle(sDesignOption, PanelLite2AnswerTextValueAsSingle) Then
						PanelLite1AnswerTextValueAsSingle -= PanelLite2AnswerTextValueAsSingle
						rc = SingleToString(PanelLite1AnswerTextValueAsSingle)
					Else : rc = sDesignOption ' wasn't numeric
					End If
				ElseIf rc.Length = 0 Then
					rc = String.Format(m_sError, "64619", "subtract from") ' no previous value
				End If

				AddHistoryLogEntryStandardValueRule(64619, rc, AssemblyID, InstructionID, _
					-1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, ".522")

			End If

			' Set the Main Properties for the Rule Object
			oRule.SetMainProperties(64620, 0, 725, 0, 0, 0)

			' Case
			bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.Answer, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.Unit, "Unit Type", "Swing Orientation")) = "Inswing"
			' The test reads as (Inswing and A11I519Csl and IsHingedOnLeftSL) or (Outswing and
			' A11I519Csl and IsHingedOnRightSL). Each later flag is fetched only while the earlier
			' part is still true.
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
			' The outswing branch is tried only when the inswing branch failed, and it reuses the
			' cached A11I519Csl result.
			If Not bCondition Then
				bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.Answer, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.Unit, "Unit Type", "Swing Orientation")) = "Outswing"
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
			' Either side of the test adds .125; for example, 29.4155 becomes 29.5405.
			If bCondition Then

				' Standard Value
				sDesignOption = ".125" ' 64620
				If FormatAsSingle(rc, PanelLite1AnswerTextValueAsSingle) Then
					If FormatAsSingle(sDesignOption, PanelLite2AnswerTextValueAsSingle) Then
						PanelLite1AnswerTextValueAsSingle += PanelLite2AnswerTextValueAsSingle
						rc = SingleToString(PanelLite1AnswerTextValueAsSingle)
					Else : rc = sDesignOption ' wasn't numeric
					End If
				ElseIf rc.Length = 0 Then
					rc = String.Format(m_sError, "64620", "add to") ' no previous value
				End If

				AddHistoryLogEntryStandardValueRule(64620, rc, AssemblyID, InstructionID, _
					-1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, ".125")

			End If

			' Case
			If winProps.CFNotSet_A11I519Csa Then
				winProps.CF_A11I519Csa = CustomCondition("A11I519Csa", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I519Csa = False
			End If
			' This chain evaluates to (A11I519Csa and not A11I519Csl) or (not A11I519Csl and
			' A11I519Cac) or A11I519Cdr.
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
				' The second term is reached only when the first failed. Because Not A11I519Csl is
				' recomputed here, A11I519Cac decides it whenever A11I519Csl is clear.
				If bCondition Then
					If winProps.CFNotSet_A11I519Cac Then
						winProps.CF_A11I519Cac = CustomCondition("A11I519Cac", New CustomBOMValueConditionParam(oAttributes))
						winProps.CFNotSet_A11I519Cac = False
					End If
					bCondition = winProps.CF_A11I519Cac
				End If
			End If
			If Not bCondition Then
				If winProps.CFNotSet_A11I519Cdr Then
					winProps.CF_A11I519Cdr = CustomCondition("A11I519Cdr", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I519Cdr = False
				End If
				bCondition = winProps.CF_A11I519Cdr
			End If
			' Any of the three terms adds a single .125 under rule 64621.
			If bCondition Then

				' Standard Value
				sDesignOption = ".125" ' 64621
				If FormatAsSingle(rc, PanelLite1AnswerTextValueAsSingle) Then
					If FormatAsSingle(sDesignOption, PanelLite2AnswerTextValueAsSingle) Then
						PanelLite1AnswerTextValueAsSingle += PanelLite2AnswerTextValueAsSingle
						rc = SingleToString(PanelLite1AnswerTextValueAsSingle)
					Else : rc = sDesignOption ' wasn't numeric
					End If
				ElseIf rc.Length = 0 Then
					rc = String.Format(m_sError, "64621", "add to") ' no previous value
				End If

				AddHistoryLogEntryStandardValueRule(64621, rc, AssemblyID, InstructionID, _
					-1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, ".125")

			End If

			' Standard Value
			If winProps.CFNotSet_A11I519Cac Then
				winProps.CF_A11I519Cac = CustomCondition("A11I519Cac", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I519Cac = False
			End If
			' This addition is separate from rule 64621. When A11I519Cac is set and A11I519Csl is
			' clear, .125 is added twice, for .25 in all.
			If winProps.CF_A11I519Cac Then
				sDesignOption = ".125" ' 64622
				If FormatAsSingle(rc, PanelLite1AnswerTextValueAsSingle) Then
					If FormatAsSingle(sDesignOption, PanelLite2AnswerTextValueAsSingle) Then
						PanelLite1AnswerTextValueAsSingle += PanelLite2AnswerTextValueAsSingle
						rc = SingleToString(PanelLite1AnswerTextValueAsSingle)
					Else : rc = sDesignOption ' wasn't numeric
					End If
				ElseIf rc.Length = 0 Then
					rc = String.Format(m_sError, "64622", "add to") ' no previous value
				End If

				AddHistoryLogEntryStandardValueRule(64622, rc, AssemblyID, InstructionID, _
					-1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, ".125")

			End If

			' Case
			If winProps.CFNotSet_A11I481Cas Then
				winProps.CF_A11I481Cas = CustomCondition("A11I481Cas", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I481Cas = False
			End If
			' .616 is subtracted only when A11I481Cas is false and ICAP481 is true. When
			' A11I481Cas is true, the 1.375 step further down runs instead.
			bCondition = Not winProps.CF_A11I481Cas
			If bCondition Then
				If winProps.CFNotSet_ICAP481 Then
					winProps.CF_ICAP481 = CustomCondition("ICAP481", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_ICAP481 = False
				End If
				bCondition = winProps.CF_ICAP481
			End If
			If bCondition Then

				' Standard Value
				sDesignOption = ".616" ' 64623
				If FormatAsSingle(rc, PanelLite1AnswerTextValueAsSingle) Then
					If FormatAsSingle(sDesignOption, PanelLite2AnswerTextValueAsSingle) Then
						PanelLite1AnswerTextValueAsSingle -= PanelLite2AnswerTextValueAsSingle
						rc = SingleToString(PanelLite1AnswerTextValueAsSingle)
					Else : rc = sDesignOption ' wasn't numeric
					End If
				ElseIf rc.Length = 0 Then
					rc = String.Format(m_sError, "64623", "subtract from") ' no previous value
				End If

				AddHistoryLogEntryStandardValueRule(64623, rc, AssemblyID, InstructionID, _
					-1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, ".616")

			End If

			' Case
			If winProps.CFNotSet_A11I517C1 Then
				winProps.CF_A11I517C1 = CustomCondition("A11I517C1", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I517C1 = False
			End If
			' A11I517C1 is tested on its own, so its .522 deduction can combine with any of the
			' adjustments above.
			If winProps.CF_A11I517C1 Then

				' Standard Value
				sDesignOption = ".522" ' 64624
				If FormatAsSingle(rc, PanelLite1AnswerTextValueAsSingle) Then
					If FormatAsSingle(sDesignOption, PanelLite2AnswerTextValueAsSingle) Then
						PanelLite1AnswerTextValueAsSingle -= PanelLite2AnswerTextValueAsSingle
						rc = SingleToString(PanelLite1AnswerTextValueAsSingle)
					Else : rc = sDesignOption ' wasn't numeric
					End If
				ElseIf rc.Length = 0 Then
					rc = String.Format(m_sError, "64624", "subtract from") ' no previous value
				End If

				AddHistoryLogEntryStandardValueRule(64624, rc, AssemblyID, InstructionID, _
					-1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, ".522")

			End If

			' Case
			If winProps.CFNotSet_A11I481Cas Then
				winProps.CF_A11I481Cas = CustomCondition("A11I481Cas", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I481Cas = False
			End If
			' With A11I481Cas set, 1.375 is added and R64645 then continues from that value and
			' returns the next rc.
			If winProps.CF_A11I481Cas Then

				' Standard Value
				sDesignOption = "1.375" ' 64625
				If FormatAsSingle(rc, PanelLite1AnswerTextValueAsSingle) Then
					If FormatAsSingle(sDesignOption, PanelLite2AnswerTextValueAsSingle) Then
						PanelLite1AnswerTextValueAsSingle += PanelLite2AnswerTextValueAsSingle
						rc = SingleToString(PanelLite1AnswerTextValueAsSingle)
					Else : rc = sDesignOption ' wasn't numeric
					End If
				ElseIf rc.Length = 0 Then
					rc = String.Format(m_sError, "64625", "add to") ' no previous value
				End If

				AddHistoryLogEntryStandardValueRule(64625, rc, AssemblyID, InstructionID, _
					-1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "1.375")

				' Multiline Expression
				rc = GetWindowInstructionValue_Case725_R64645(AssemblyID, InstructionID, rc, oRule, _
					winProps, oAttributes)

			End If

			' Case
			If winProps.CFNotSet_A11I519Cdr Then
				winProps.CF_A11I519Cdr = CustomCondition("A11I519Cdr", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I519Cdr = False
			End If
			' A11I519Cdr hands rc to R64652. When it is false, the next step subtracts .0625
			' instead, so exactly one of the two applies.
			If winProps.CF_A11I519Cdr Then

				' Multiline Expression
				rc = GetWindowInstructionValue_Case725_R64652(AssemblyID, InstructionID, rc, oRule, _
					winProps, oAttributes)

			End If

			' Standard Value
			If winProps.CFNotSet_A11I519Cdr Then
				winProps.CF_A11I519Cdr = CustomCondition("A11I519Cdr", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I519Cdr = False
			End If
			' This reuses the A11I519Cdr result cached above, so the test cannot disagree with the
			' R64652 branch.
			If Not winProps.CF_A11I519Cdr Then
				sDesignOption = ".0625" ' 64634
				If FormatAsSingle(rc, PanelLite1AnswerTextValueAsSingle) Then
					If FormatAsSingle(sDesignOption, PanelLite2AnswerTextValueAsSingle) Then
						PanelLite1AnswerTextValueAsSingle -= PanelLite2AnswerTextValueAsSingle
						rc = SingleToString(PanelLite1AnswerTextValueAsSingle)
					Else : rc = sDesignOption ' wasn't numeric
					End If
				ElseIf rc.Length = 0 Then
					rc = String.Format(m_sError, "64634", "subtract from") ' no previous value
				End If

				AddHistoryLogEntryStandardValueRule(64634, rc, AssemblyID, InstructionID, _
					-1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, ".0625")

			End If

			Exit Do
		Loop

		' The value returned to case 725 is then multiplied by 1 and rounded to the nearest 0.0625
		' there.
		Return rc
	End Function

#End Region

#End Region
#End Region


End Class
