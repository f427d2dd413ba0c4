' Evaluates bill-of-materials rules for case 267 that decide a window part instruction's text
' value; each rule either leaves the incoming rc untouched or replaces it. Dispatcher methods test
' a part ID list, the product type text or a paint answer, then hand rc to a rule method. That
' method compares questionnaire answers read from winProps through CSRuleVariableValue and, on a
' match, sets rc to "No" or to a value read from another instruction of the current assembly.
' Every replacement is paired with a history log entry carrying a rule number. The shared oRule
' gets its main properties set before each condition that reads answers through it, and callers
' must keep the returned rc because the parameter is passed by value.
Imports ZALDETIA.DataLayer
Imports ZALDETIA.BOMRoutines
Imports WeltaRia.Framework.DataInterface
Imports WeltaRia.QuestionFramework
Imports WeltaRia
Imports AC=WeltaRia.ACLibrary
Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials


	''' <summary>
	''' Gate for rule 84814: only part IDs 242, 243, 249, 250 and 251 reach it, so for a part such
	''' as 244 the incoming rc comes back unchanged. The inner rule's result is assigned back to rc
	''' because the new value is only returned, never written through the parameter.
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case267_R84813(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		If (PartID = 243 OrElse PartID = 242 OrElse PartID = 249 OrElse PartID = 250 OrElse PartID = 251) Then
			rc = GetWindowPartInstructionValue_Case267_R84814(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
		End If
		Return rc
	End Function
	''' <summary>
	''' Sets rc to "No" when any of four colour answers is "A-19 gentek commercial brown" or "A-23
	''' gentek black": paint colour, exterior colour, exterior frame stopper colour or exterior
	''' frame paint colours. With no match, rc passes through unchanged.
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case267_R84814(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim rv=String.Empty
		' The main properties are set on the shared oRule before the answers are read, so the
		' evaluation runs under this rule's numbers rather than those left by an earlier rule;
		' 84812 is also the number written to the history log below.
		oRule.SetMainProperties(84812, 0, 0, 243, 267, 0)
		' Each answer is fetched twice, once per colour literal, and OrElse stops at the first
		' match. Example: an exterior colour of "A-23 gentek black" with a different paint colour
		' matches at the fourth test, and the four later tests are not evaluated.
		If CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.Text, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.Text, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) = "A-23 gentek black" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Text, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Text, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) = "A-23 gentek black" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorFrameStopperColorAnswer", RuleVariableTypes.Text, winProps.QV7_ColorFinish_ExteriorFrameStopperColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Frame Stopper Color")) = "A-19 gentek commercial brown" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorFrameStopperColorAnswer", RuleVariableTypes.Text, winProps.QV7_ColorFinish_ExteriorFrameStopperColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Frame Stopper Color")) = "A-23 gentek black" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorFramePaintColorsAnswer", RuleVariableTypes.Text, winProps.QV8_ColorFinish_ExteriorFramePaintColorsAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Frame Paint Colors")) = "A-19 gentek commercial brown" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorFramePaintColorsAnswer", RuleVariableTypes.Text, winProps.QV8_ColorFinish_ExteriorFramePaintColorsAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Frame Paint Colors")) = "A-23 gentek black" Then
			rv="No"
			rc = rv
			' Records the replacement as a standard value rule with the literal "No", so the log
			' shows both the new rc and the fixed value it came from.
			AddHistoryLogEntryStandardValueRule(84812, rc, AssemblyID, InstructionID, PartID, - 1, BomHistoryActions.Replace, BomHistoryTargets.FormulasBuilder, "No")
		End If
		Return rc
	End Function


	''' <summary>
	''' Gate for rule 72177, taken only when the product type does not mention sliding.
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case267_R65997(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		' The test is true when sPType is Nothing, empty, or has no case-insensitive "Sliding" in
		' it. So "Casement" or an empty type passes, while "Horizontal sliding" or "SLIDING" keeps
		' rc as it is. The null check comes first, so IndexOf is never called on Nothing.
		If (Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Sliding",StringComparison.InvariantCultureIgnoreCase) >= 0) = False Then
			rc = GetWindowPartInstructionValue_Case267_R72177(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
		End If
		Return rc
	End Function
	''' <summary>
	''' Replaces rc with the current assembly's Brickmould Color instruction value, unless the
	''' brickmould or nail fin answer names one of six listed wood or PVC capped brickmould options.
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case267_R72177(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim rv=String.Empty
		oRule.SetMainProperties(50352, 0, 0, 269, 267, 0)
		' All six inequalities are joined with AndAlso, so the lookup happens only when the answer
		' differs from every literal. An answer of "Nail Fin" or an empty answer leads to the
		' lookup, while "2"" Wood Brickmould" fails at the fifth test and rc is kept. A doubled
		' quote inside a literal is VB's escape for a single inch mark.
		If CSRuleVariableValue(oRule, New RuleVariable("QV11_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Text, winProps.QV11_Frame_BrickmouldorNailFinAnswer, RuleSections.ColorFinish, "Frame", "Brickmould or Nail Fin")) <> "Wood Brickmould, 1 1/2""" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Text, winProps.QV11_Frame_BrickmouldorNailFinAnswer, RuleSections.ColorFinish, "Frame", "Brickmould or Nail Fin")) <> "PVC Capped Wood Brickmould, 1 1/2""" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Text, winProps.QV11_Frame_BrickmouldorNailFinAnswer, RuleSections.ColorFinish, "Frame", "Brickmould or Nail Fin")) <> "Wood Brickmould, Ext Sill 1 1/4""" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Text, winProps.QV11_Frame_BrickmouldorNailFinAnswer, RuleSections.ColorFinish, "Frame", "Brickmould or Nail Fin")) <> "PVC Capped Wood Brickmould, Ext Sill 1 1/4""" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Text, winProps.QV11_Frame_BrickmouldorNailFinAnswer, RuleSections.ColorFinish, "Frame", "Brickmould or Nail Fin")) <> "2"" Wood Brickmould" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Text, winProps.QV11_Frame_BrickmouldorNailFinAnswer, RuleSections.ColorFinish, "Frame", "Brickmould or Nail Fin")) <> "PVC Capped Wood Brickmould, Ext Sill 2""" Then
			' rv holds whatever text the lookup returns, and it becomes rc as is, with no check
			' for an empty result.
			rv = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Brickmould Color")

			rc = rv
			' Logged as a virtual function rule with the function name and both arguments,
			' matching the lookup call above.
			AddHistoryLogEntryVirtualFunctionRule(50352, rc, AssemblyID, InstructionID, PartID, - 1, BomHistoryActions.Replace, BomHistoryTargets.FormulasBuilder, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Brickmould Color"})
		End If
		Return rc
	End Function


	''' <summary>
	''' Same sliding gate as the one before rule 72177, here leading to rule 72178.
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case267_R65999(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		If (Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Sliding",StringComparison.InvariantCultureIgnoreCase) >= 0) = False Then
			rc = GetWindowPartInstructionValue_Case267_R72178(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
		End If
		Return rc
	End Function
	''' <summary>
	''' Once the sliding gate has passed, rc is always replaced by the current assembly's Brickmould
	''' Color instruction value. No answer is checked and no properties are set on oRule.
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case267_R72178(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim rv=String.Empty
		If True Then
			rv = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Brickmould Color")

			rc = rv
			AddHistoryLogEntryVirtualFunctionRule(65998, rc, AssemblyID, InstructionID, PartID, - 1, BomHistoryActions.Replace, BomHistoryTargets.FormulasBuilder, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Brickmould Color"})
		End If
		Return rc
	End Function


	''' <summary>
	''' Sets rc to the current assembly's Screen Color instruction value first, then lets one of two
	''' paint-dependent rules override it with "No". The final result is therefore either "No" or
	''' the screen colour. When the paint answer is none of the five listed values, for example
	''' empty, the screen colour stands.
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case267_R89500(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim rv=String.Empty
		If True Then
			rv = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Screen Color")

			rc = rv
			AddHistoryLogEntryVirtualFunctionRule(89502, rc, AssemblyID, InstructionID, PartID, - 1, BomHistoryActions.Replace, BomHistoryTargets.FormulasBuilder, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Screen Color"})
		End If
		' oRule's main properties are set to 89507 before the paint answer is read for the first
		' branch, and to 89508 before the second, so each condition is evaluated under its own
		' rule number.
		oRule.SetMainProperties(89507, 0, 0, 0, 0, 0)
		' The first branch covers the paint answers "No" and "Interior"; the second covers the
		' three exterior answers. The two sets of literals do not overlap, so a given answer can
		' match at most one branch.
		If CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "No" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Interior" Then
			rc = GetWindowPartInstructionValue_Case267_R89507(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
		End If
		oRule.SetMainProperties(89508, 0, 0, 0, 0, 0)
		If CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Exterior" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" Then
			rc = GetWindowPartInstructionValue_Case267_R89508(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
		End If
		Return rc
	End Function
	''' <summary>
	''' Sets rc to "No" for white, cream white, brown, black, slate or clear anodized colour
	''' answers. Otherwise rc is kept, which holds the screen colour when called from rule 89500.
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case267_R89507(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim rv=String.Empty
		oRule.SetMainProperties(89505, 0, 0, 47, 267, 0)
		' Operator grouping matters here. The series test (iSeriesID neither 19 nor 24) applies
		' only to the base colour "White #141" check, and the sliding test on sBasePType applies
		' only to the two frame options colour checks. Example: series 19 with base colour "White
		' #141" fails the first group but still yields "No" if the exterior aluminum base colour
		' is "Black (A23)". A sliding base type with frame options colour "White (#141)" does not
		' match on that answer alone.
		If (winProps.iSeriesID <> 19 AndAlso winProps.iSeriesID <> 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV16_BaseColor_BaseColorAnswer", RuleVariableTypes.Text, winProps.QV16_BaseColor_BaseColorAnswer, RuleSections.ColorFinish, "Base Color", "Base Color")) = "White #141") OrElse CSRuleVariableValue(oRule, New RuleVariable("QV17_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Text, winProps.QV17_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.ColorFinish, "Base Color", "Exterior Aluminum Base Color")) = "White #141" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV17_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Text, winProps.QV17_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.ColorFinish, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)" OrElse ((Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding",StringComparison.InvariantCultureIgnoreCase) >= 0) = False AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Text, winProps.QV18_ColorFinish_FrameOptionsColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Frame Options Color")) = "White (#141)") OrElse CSRuleVariableValue(oRule, New RuleVariable("QV16_BaseColor_BaseColorAnswer", RuleVariableTypes.Text, winProps.QV16_BaseColor_BaseColorAnswer, RuleSections.ColorFinish, "Base Color", "Base Color")) = "Cream White #137" OrElse ((Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding",StringComparison.InvariantCultureIgnoreCase) >= 0) = False AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV18_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Text, winProps.QV18_ColorFinish_FrameOptionsColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Frame Options Color")) = "Cream White (#137)") OrElse CSRuleVariableValue(oRule, New RuleVariable("QV17_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Text, winProps.QV17_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.ColorFinish, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (A19)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV17_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Text, winProps.QV17_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.ColorFinish, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV17_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Text, winProps.QV17_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.ColorFinish, "Base Color", "Exterior Aluminum Base Color")) = "Black (A23)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV17_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Text, winProps.QV17_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.ColorFinish, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV17_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Text, winProps.QV17_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.ColorFinish, "Base Color", "Exterior Aluminum Base Color")) = "Slate (A33)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV17_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Text, winProps.QV17_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.ColorFinish, "Base Color", "Exterior Aluminum Base Color")) = "Clear Anodized" Then
			rv="No"
			rc = rv
			AddHistoryLogEntryStandardValueRule(89505, rc, AssemblyID, InstructionID, PartID, - 1, BomHistoryActions.Replace, BomHistoryTargets.FormulasBuilder, "No")
		End If
		Return rc
	End Function

	''' <summary>
	''' Sets rc to "No" when paint colour or exterior colour is brown, black or slate. It does the
	''' same when the exterior paint answer is "Exterior painted different colors" and the screen
	''' colour is one of those three. Unlike rule 84814, slate is included here and the stopper and
	''' frame paint answers are not read.
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case267_R89508(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim rv=String.Empty
		oRule.SetMainProperties(89506, 0, 0, 47, 267, 0)
		' Each parenthesised group needs both answers. "Exterior painted different colors" with
		' screen colour "A-33 gentek slate" matches. The same screen colour with any other
		' exterior paint answer does not match, unless paint or exterior colour matches on its
		' own.
		If CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.Text, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.Text, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) = "A-23 gentek black" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.Text, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) = "A-33 gentek slate" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Text, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Text, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) = "A-23 gentek black" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Text, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) = "A-33 gentek slate" OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV19_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Text, winProps.QV19_ColorFinish_ExteriorPaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Paint Color")) = "Exterior painted different colors" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV20_ColorFinish_ScreenColorAnswer", RuleVariableTypes.Text, winProps.QV20_ColorFinish_ScreenColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Screen Color")) = "A-19 gentek commercial brown") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV19_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Text, winProps.QV19_ColorFinish_ExteriorPaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Paint Color")) = "Exterior painted different colors" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV20_ColorFinish_ScreenColorAnswer", RuleVariableTypes.Text, winProps.QV20_ColorFinish_ScreenColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Screen Color")) = "A-23 gentek black") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV19_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Text, winProps.QV19_ColorFinish_ExteriorPaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Paint Color")) = "Exterior painted different colors" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV20_ColorFinish_ScreenColorAnswer", RuleVariableTypes.Text, winProps.QV20_ColorFinish_ScreenColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Screen Color")) = "A-33 gentek slate") Then
			rv="No"
			rc = rv
			' Logged under 89506, the same number set on oRule before the condition, with the
			' literal "No" as the recorded value.
			AddHistoryLogEntryStandardValueRule(89506, rc, AssemblyID, InstructionID, PartID, - 1, BomHistoryActions.Replace, BomHistoryTargets.FormulasBuilder, "No")
		End If
		Return rc
	End Function


	''' <summary>
	''' Unconditionally replaces rc with the current assembly's Exterior Frame Color instruction
	''' value and logs it under 89503. The incoming rc never affects the result.
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case267_R89504(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim rv=String.Empty
		If True Then
			rv = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Exterior Frame Color")

			rc = rv
			AddHistoryLogEntryVirtualFunctionRule(89503, rc, AssemblyID, InstructionID, PartID, - 1, BomHistoryActions.Replace, BomHistoryTargets.FormulasBuilder, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Exterior Frame Color"})
		End If
		Return rc
	End Function
End Class
