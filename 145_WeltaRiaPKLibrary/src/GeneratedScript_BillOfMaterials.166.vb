' Computes bill-of-materials instruction values for a window as strings, with one lookup routine
' per case number. The case 467 routine runs a fixed sequence of rules, most of which stamp a rule
' id on a shared BOMRule and test questionnaire answers read through a WindowInfo wrapper. On a
' match, a rule overwrites the running value and writes a history entry, so the last matching rule
' wins. The case 801 routine instead threads one string through helper methods and arithmetic
' steps; each helper takes the current value and returns the new one, so call order decides the
' final number. Each arithmetic step converts both operands with FormatAsSingle before combining
' them and logs the step to history.
Imports WeltaRia


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Lookup Routines"

	''' <summary>
	''' Returns String.Empty when no rule matches. Every rule is evaluated in order, and a later
	''' match replaces an earlier one. For example, a "Fir Texture" frame colour on a non-Wood
	''' exterior first gets "A23" from rule 76907, then ends with the Exterior Frame Color lookup
	''' from rule 43788.
	''' </summary>
	Private Function GetWindowInstructionValue_Case467(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		Dim rc As String = String.Empty
		Dim w As AWindow = SourceWindow
		Dim pw As MIREVELWrapping = Nothing
		Dim pga As AGrilleApp = Nothing
		pw = w.ParentWrapping
		pga = w.Grilleapp
		Dim oRule As New BOMRule
		oRule.Window = w
		oRule.Wrapping = pw
		oRule.GrilleApp = pga
		Dim result As String = String.Empty
		' winProps supplies the answer value placed in each RuleVariable, and oAttributes, built
		' from the window and AssemblyID, is handed to every GetOtherAssemblyInstructionValue
		' call.
		Dim winProps As New WindowInfo_WNAIV467(w)
		Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

		' The same oRule is reused by every rule, so each SetMainProperties call must come before
		' that rule's CSRuleVariableValue tests.
		oRule.SetMainProperties(43789, 0, 467, 0, 0, 0)
		' Comparisons are exact string matches, so "White (#141)" here and "White #141" tested
		' further down count as different answers.
		If (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Property, winProps.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.None, "Color / Finish", "Frame Options Color")) = "White (#141)") Then
			result = "W141"
			rc = result
			AddHistoryLogEntryStandardValueRule(43789, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.None, "W141")
		End If

		oRule.SetMainProperties(43790, 0, 467, 0, 0, 0)
		If (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Property, winProps.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.None, "Color / Finish", "Frame Options Color")) = "Cream White (#137)") Then
			result = "W137"
			rc = result
			AddHistoryLogEntryStandardValueRule(43790, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.None, "W137")
		End If

		oRule.SetMainProperties(76907, 0, 467, 0, 0, 0)
		'Slab, Wood 1_2, Wood 1_2 No Vent
		If (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Property, winProps.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.None, "Color / Finish", "Frame Options Color")) = "Cherry Mahogany Texture") OrElse _
			(CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Property, winProps.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.None, "Color / Finish", "Frame Options Color")) = "Oak Adler Texture") OrElse _
			(CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Property, winProps.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.None, "Color / Finish", "Frame Options Color")) = "Fir Texture") Then
			result = "A23"
			rc = result
			AddHistoryLogEntryStandardValueRule(76907, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.None, "A23")
		End If

		' All three branches give the same result. Each needs a Wood exterior and "No Door
		' Stopper", plus one of: paint the same inside and out, exterior painted all one colour,
		' or an answered standard slab colour other than "White #141" or "Primed". Because they
		' are ElseIf branches, only the first true one assigns and logs.
		oRule.SetMainProperties(43812, 0, 467, 0, 0, 0)
		'Exterior Door Color
		If (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.Property, winProps.QV4_Frame_ExteriorFrameMaterialAnswer, RuleSections.None, "Frame", "Exterior Frame Material")) = "Wood") AndAlso _
	(CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Property, winProps.QV5_Frame_PVCMultipurposemouldingAnswer, RuleSections.None, "Frame", "PVC Multipurpose moulding")) = "No Door Stopper") AndAlso _
	(CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintAnswer", RuleVariableTypes.Property, winProps.QV6_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)") Then
			result = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Exterior Door Color")
			rc = result
			AddHistoryLogEntryVirtualFunctionRule(43812, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.None, "Get Other Assembly Instruction Value", "Current Assembly", "Exterior Door Color")
		ElseIf (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.Property, winProps.QV4_Frame_ExteriorFrameMaterialAnswer, RuleSections.None, "Frame", "Exterior Frame Material")) = "Wood") AndAlso _
	(CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Property, winProps.QV5_Frame_PVCMultipurposemouldingAnswer, RuleSections.None, "Frame", "PVC Multipurpose moulding")) = "No Door Stopper") AndAlso _
	(CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Property, winProps.QV7_ColorFinish_ExteriorPaintColorAnswer, RuleSections.None, "Color / Finish", "Exterior Paint Color")) = "Exterior painted all same color") Then
			result = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Exterior Door Color")
			rc = result
			AddHistoryLogEntryVirtualFunctionRule(43812, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.None, "Get Other Assembly Instruction Value", "Current Assembly", "Exterior Door Color")
		ElseIf (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.Property, winProps.QV4_Frame_ExteriorFrameMaterialAnswer, RuleSections.None, "Frame", "Exterior Frame Material")) = "Wood") AndAlso _
	(CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Property, winProps.QV5_Frame_PVCMultipurposemouldingAnswer, RuleSections.None, "Frame", "PVC Multipurpose moulding")) = "No Door Stopper") AndAlso _
	((CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorSlabStandardColorAnswer", RuleVariableTypes.Property, winProps.QV8_ColorFinish_ExteriorSlabStandardColorAnswer, RuleSections.None, "Color / Finish", "Exterior Slab Standard Color")) <> "Unanswered") AndAlso _
		(CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorSlabStandardColorAnswer", RuleVariableTypes.Property, winProps.QV8_ColorFinish_ExteriorSlabStandardColorAnswer, RuleSections.None, "Color / Finish", "Exterior Slab Standard Color")) <> "White #141") AndAlso _
		(CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorSlabStandardColorAnswer", RuleVariableTypes.Property, winProps.QV8_ColorFinish_ExteriorSlabStandardColorAnswer, RuleSections.None, "Color / Finish", "Exterior Slab Standard Color")) <> "Primed")) Then
			result = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Exterior Door Color")
			rc = result
			AddHistoryLogEntryVirtualFunctionRule(43812, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.None, "Get Other Assembly Instruction Value", "Current Assembly", "Exterior Door Color")
		End If


		' Runs only when the moulding question holds an actual stopper choice; "Unanswered" and
		' "No Door Stopper" both skip it.
		oRule.SetMainProperties(27784, 0, 467, 0, 0, 0)
		'Frame - Replacement - Jamb Door Stopper
		If (CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Property, winProps.QV5_Frame_PVCMultipurposemouldingAnswer, RuleSections.None, "Frame", "PVC Multipurpose moulding")) <> "Unanswered") AndAlso _
		(CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.Property, winProps.QV5_Frame_PVCMultipurposemouldingAnswer, RuleSections.None, "Frame", "PVC Multipurpose moulding")) <> "No Door Stopper") Then
			result = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Exterior Frame Stopper Color")
			rc = result
		AddHistoryLogEntryVirtualFunctionRule(27784, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.None, "Get Other Assembly Instruction Value", "Current Assembly", "Exterior Frame Stopper Color")
		End If

		' Any material other than Wood, "Unanswered" included, takes the current assembly's frame
		' colour and replaces whatever the colour rules above assigned.
		oRule.SetMainProperties(43788, 0, 467, 0, 0, 0)
		'Exterior Frame Color
		If (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.Property, winProps.QV4_Frame_ExteriorFrameMaterialAnswer, RuleSections.None, "Frame", "Exterior Frame Material")) <> "Wood") Then
			result = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Exterior Frame Color")
			rc = result
		AddHistoryLogEntryVirtualFunctionRule(43788, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.None, "Get Other Assembly Instruction Value", "Current Assembly", "Exterior Frame Color")
		End If

		' This rule is decided on AssemblyID alone and makes no SetMainProperties call, so oRule
		' still carries rule 43788 while the history entry is logged under 43886.
		If AssemblyID = 29 OrElse _
	   AssemblyID = 48 OrElse _
	   AssemblyID = 49 OrElse _
	   AssemblyID = 164 OrElse _
	   AssemblyID = 165 OrElse AssemblyID = 166 OrElse _
	   AssemblyID = 138 Then 'Exterior Post Color
			result = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Exterior Post Color")
			rc = result
			AddHistoryLogEntryVirtualFunctionRule(43886, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.None, "Get Other Assembly Instruction Value", "Current Assembly", "Exterior Post Color")
		End If


		'MULLS, EXTERIOR FRAME COLOR (Mull Accessory Color)
		'Only display if Mulling Construction Method is not Continous-Structural.

		oRule.SetMainProperties(60374, 49, 467, 0, 0, 0)
		' The 49 in the call above is the only non-zero second argument in this routine. For
		' assembly 138 this rule runs after the post-colour rule, so any mulling method other than
		' "Continuous-Structural", "Unanswered" included, replaces the post colour with the frame
		' colour.
		If (AssemblyID = 138) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV10_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.Property, winProps.QV10_UnitType_MullingConstructionMethodAnswer, RuleSections.None, "Unit Type", "Mulling Construction Method")) <> "Continuous-Structural") Then
			result = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Exterior Frame Color")
			rc = result
		AddHistoryLogEntryVirtualFunctionRule(60374, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.None, "Get Other Assembly Instruction Value", "Current Assembly", "Exterior Frame Color")
		End If

		' rc holds the value from the last matching rule, or String.Empty if none matched.
		Return rc

	End Function


	''' <summary>
	''' Builds a number on rc in order: a base figure from the helpers, then times the spacer
	''' height, times 4, times 2 for triple sealed units, then divided by 61023.7. Sliding trace
	''' with slider glass 30 by 40 and spacer 0.5: the helpers give 1130, then 565, then 2260, then
	''' 4520 for triple glazing, and finally about 0.07407.
	''' </summary>
	Private Function GetWindowInstructionValue_Case801(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		Dim rc As String = String.Empty
		Dim w As AWindow = SourceWindow
		Dim pw As MIREVELWrapping = Nothing
		Dim pga As AGrilleApp = Nothing
		pw = w.ParentWrapping
		pga = w.Grilleapp
		Dim oRule As New BOMRule
		oRule.Window = w
		oRule.Wrapping = pw
		oRule.GrilleApp = pga
		Dim result As String = String.Empty
		' firstValue and lastValue are scratch operands overwritten by every arithmetic step.
		Dim firstValue As Single = 0, lastValue As Single = 0
		Dim winProps As New WindowInfo_WNAIV801(w)
		Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

		' The sliding test is a case-insensitive substring search on sBasePType, and an empty or
		' Nothing value counts as not sliding. The four tests pair up, so sliding windows run
		' R70599 then R70604 and others run R70600 then R70605. Each helper continues from the rc
		' returned by the one before it.
		If (Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
			rc = GetWindowInstructionValue_Case801_R70599(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
		End If
		If Not (Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
			rc = GetWindowInstructionValue_Case801_R70600(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
		End If
		If (Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
			rc = GetWindowInstructionValue_Case801_R70604(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
		End If
		If Not (Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
			rc = GetWindowInstructionValue_Case801_R70605(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
		End If

		If True Then
			'Glass Spacer Height
			result = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Spacer Height")
			' If both rc and result convert to Single, rc becomes their product. If only rc
			' converts, rc is replaced by the lookup text in result. If rc does not convert and is
			' empty, it becomes the m_sError message for rule 68053. A non-empty, non-numeric rc
			' is left as is and carried through every later step.
			If FormatAsSingle(rc, firstValue) Then
				If FormatAsSingle(result, lastValue) Then
					firstValue *= lastValue
					rc = SingleToString(firstValue)
				Else
					rc = result
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "68053", "multiply by")
			End If
	AddHistoryLogEntryVirtualFunctionRule(68053, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Multiply, BomHistoryTargets.None, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Spacer Height")
			' The constant factor 4 is applied to every window, using the same
			' convert-or-pass-through pattern as the spacer step.
			result = "4"
			If FormatAsSingle(rc, firstValue) Then
				If FormatAsSingle(result, lastValue) Then
					firstValue *= lastValue
					rc = SingleToString(firstValue)
				Else
					rc = result
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "68055", "multiply by")
			End If
	AddHistoryLogEntryStandardValueRule(68055, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Multiply, BomHistoryTargets.None, "4")
		End If

		' Doubling applies only to "Triple - Sealed Unit" glazing. Any other answer leaves rc
		' unchanged and writes no history entry.
		oRule.SetMainProperties(68054, 0, 801, 0, 0, 0)
		If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Property, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Triple - Sealed Unit") Then
			result = "2"
			If FormatAsSingle(rc, firstValue) Then
				If FormatAsSingle(result, lastValue) Then
					firstValue *= lastValue
					rc = SingleToString(firstValue)
				Else
					rc = result
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "68054", "multiply by")
			End If
	AddHistoryLogEntryStandardValueRule(68054, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Multiply, BomHistoryTargets.None, "2")
		End If

		If True Then
			' This final divisor is applied to every window. In the trace above, 4520 divided by
			' 61023.7 gives about 0.07407.
			result = "61023.7"
			If FormatAsSingle(rc, firstValue) Then
				If FormatAsSingle(result, lastValue) Then
					firstValue /= lastValue
					rc = SingleToString(firstValue)
				Else
					rc = result
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "68056", "divide by")
			End If
	AddHistoryLogEntryStandardValueRule(68056, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Divide, BomHistoryTargets.None, "61023.7")
		End If

		' rc is SingleToString output, the text of a lookup that failed to convert, or an m_sError
		' message.
		Return rc
	End Function


	''' <summary>
	''' Base figure for sliding windows. The incoming rc is discarded: width is assigned, then
	''' multiplied by height, so 30 and 40 give "1200". The two steps are logged as rules 68051 and
	''' 68052.
	''' </summary>
	Private Function GetWindowInstructionValue_Case801_R70599(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV801, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		Dim result As String = String.Empty
		Dim firstValue As Single = 0, lastValue As Single = 0

		If True Then
			'Glass Width
			result = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Glass Width")
			rc = result
		AddHistoryLogEntryVirtualFunctionRule(68051, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.None, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Glass Width")
			'Glass Height
			result = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Glass Height")
			' If the width lookup came back empty, this step writes the 68052 error message
			' instead of a product.
			If FormatAsSingle(rc, firstValue) Then
				If FormatAsSingle(result, lastValue) Then
					firstValue *= lastValue
					rc = SingleToString(firstValue)
				Else
					rc = result
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "68052", "multiply by")
			End If
	AddHistoryLogEntryVirtualFunctionRule(68052, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Multiply, BomHistoryTargets.None, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Glass Height")
		End If

		Return rc
	End Function


	''' <summary>
	''' Base figure for non-sliding windows, with the same steps as R70599 but reading Glass Width
	''' and Glass Height and logging rules 70597 and 70598. The incoming rc is also overwritten.
	''' </summary>
	Private Function GetWindowInstructionValue_Case801_R70600(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV801, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		Dim result As String = String.Empty
		Dim firstValue As Single = 0, lastValue As Single = 0

		If True Then
			'Glass Width
			result = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Width")
			rc = result
		AddHistoryLogEntryVirtualFunctionRule(70597, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.None, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Width")
			'Glass Height
			result = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Height")
			If FormatAsSingle(rc, firstValue) Then
				If FormatAsSingle(result, lastValue) Then
					firstValue *= lastValue
					rc = SingleToString(firstValue)
				Else
					rc = result
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "70598", "multiply by")
			End If
	AddHistoryLogEntryVirtualFunctionRule(70598, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Multiply, BomHistoryTargets.None, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Height")
		End If

		Return rc
	End Function


	''' <summary>
	''' Unlike the product helpers, this continues from the incoming rc, subtracting slider glass
	''' width and then height. After R70599 with 30 and 40, it takes "1200" to 1170 and then 1130.
	''' </summary>
	Private Function GetWindowInstructionValue_Case801_R70604(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV801, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		Dim result As String = String.Empty
		Dim firstValue As Single = 0, lastValue As Single = 0

		If True Then
			'Glass Width
			result = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Glass Width")
			' An empty incoming rc produces the 68154 error, while a non-numeric one passes
			' through unchanged.
			If FormatAsSingle(rc, firstValue) Then
				If FormatAsSingle(result, lastValue) Then
					firstValue -= lastValue
					rc = SingleToString(firstValue)
				Else
					rc = result
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "68154", "subtract from")
			End If
	AddHistoryLogEntryVirtualFunctionRule(68154, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.None, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Glass Width")
			'Glass Height
			result = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Glass Height")
			' If the width step left lookup text or an error in rc, this step cannot convert it
			' and passes it on unchanged.
			If FormatAsSingle(rc, firstValue) Then
				If FormatAsSingle(result, lastValue) Then
					firstValue -= lastValue
					rc = SingleToString(firstValue)
				Else
					rc = result
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "68153", "subtract from")
			End If
	AddHistoryLogEntryVirtualFunctionRule(68153, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.None, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Glass Height")
		End If

		Return rc
	End Function


#End Region

End Class
