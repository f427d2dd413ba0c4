' Computes a window part's instruction value as a string by passing it through a chain of rule
' methods. Each method takes the current value rc, adjusts it when its conditions on series, part,
' assembly, product type and question answers hold, and returns it for the next step. Numeric
' adjustments parse rc with FormatAsSingle, add or subtract a fixed constant, and write it back
' with SingleToString. Each rule that applies logs a history entry with its rule number and the
' resulting value. Custom conditions are evaluated lazily and cached on the shared winProps object
' through paired CFNotSet_ and CF_ fields, so one evaluation serves every later check on that
' object.
Option Strict Off
Option Explicit On

Imports WeltaRia.ProductTypes

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

#Region "PKScript Version Information (Do Not Alter)"


#End Region

#Region "Rule Implementations"

#Region "Window Set Instruction Value"
	''' <summary>
	''' Applies two independent +0.75 adjustments. The first fires for series 4 or 22 when AcI631Cmo
	''' holds, or for series 5 or 21 when both AcI1038CRen and AcI631Cmo hold. The second fires for
	''' non-Locking products of series 5 or 21 when AcI631Cmo holds. Both can apply: a non-Locking
	''' series 5 unit with both conditions true and rc parsing as 1 ends at the string form of 2.5
	''' (1 + 0.75 + 0.75).
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case15_R85745(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV15, ByVal winProps As WindowInfo_WNPIV15, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sRuleCalculatedValue As String = String.Empty
		Dim sng As Single = 0.0
		Dim sngRuleCalculatedValue As Single = 0.0
		' bCondition is built as an OR of series-specific clauses, each tried only while the
		' earlier ones left it False; a custom condition is evaluated only after its series check
		' passes.
		Dim bCondition As Boolean = winProps.iSeriesID = 4
		If bCondition Then
			' CFNotSet_AcI631Cmo is a once-only flag: the first check to reach this point calls
			' CustomCondition and stores the result in CF_AcI631Cmo, and later checks on the same
			' winProps, here and in the other methods, reuse it. The flag is cleared after the
			' assignment, so if CustomCondition throws, the flag stays set and the next check
			' tries again.
			If winProps.CFNotSet_AcI631Cmo Then
				winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_AcI631Cmo = False
			End If
			bCondition = winProps.CF_AcI631Cmo
		End If
		If Not bCondition Then
			bCondition = winProps.iSeriesID = 5
			If bCondition Then
				If winProps.CFNotSet_AcI1038CRen Then
					winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_AcI1038CRen = False
				End If
				bCondition = winProps.CF_AcI1038CRen
			End If
			' Series 5 needs both custom conditions; AcI1038CRen is tested first, so AcI631Cmo is
			' only evaluated when it held.
			If bCondition Then
				If winProps.CFNotSet_AcI631Cmo Then
					winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_AcI631Cmo = False
				End If
				bCondition = winProps.CF_AcI631Cmo
			End If
		End If
		If Not bCondition Then
			bCondition = winProps.iSeriesID = 22
			If bCondition Then
				If winProps.CFNotSet_AcI631Cmo Then
					winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_AcI631Cmo = False
				End If
				bCondition = winProps.CF_AcI631Cmo
			End If
		End If
		If Not bCondition Then
			bCondition = winProps.iSeriesID = 21
			If bCondition Then
				If winProps.CFNotSet_AcI1038CRen Then
					winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_AcI1038CRen = False
				End If
				bCondition = winProps.CF_AcI1038CRen
			End If
			If bCondition Then
				If winProps.CFNotSet_AcI631Cmo Then
					winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_AcI631Cmo = False
				End If
				bCondition = winProps.CF_AcI631Cmo
			End If
		End If
		' Shared add pattern: if rc parses as a Single, the constant is added and the sum written
		' back, so rc "2.5" becomes the string form of 3.25. An empty rc is replaced by the
		' m_sError message filled with this rule number and "add to". A non-empty rc that does not
		' parse is left as it is.
		If bCondition
			sRuleCalculatedValue = "0.75"
			If FormatAsSingle(rc, sng) Then
				If FormatAsSingle(sRuleCalculatedValue, sngRuleCalculatedValue) Then
					sng += sngRuleCalculatedValue
					rc = SingleToString(sng)
				Else
					rc = sRuleCalculatedValue
				End If
			ElseIf rc.Length = 0
				rc = String.Format(m_sError, "85746", "add to")
			End If
			' The history entry is written whenever the condition held, even when rc could not be
			' adjusted, and records the resulting rc alongside the constant.
			AddHistoryLogEntryStandardValueRule(85746, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "0.75")
		End If
		' bCondition is reassigned for a second rule, so the first rule's outcome has no influence
		' here; the product type test runs before the series test.
		bCondition = winProps.iPType <> ProductTypes.Locking AndAlso winProps.iSeriesID = 5
		If bCondition Then
			If winProps.CFNotSet_AcI631Cmo Then
				winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_AcI631Cmo = False
			End If
			bCondition = winProps.CF_AcI631Cmo
		End If
		If Not bCondition Then
			bCondition = winProps.iPType <> ProductTypes.Locking AndAlso winProps.iSeriesID = 21
			If bCondition Then
				If winProps.CFNotSet_AcI631Cmo Then
					winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_AcI631Cmo = False
				End If
				bCondition = winProps.CF_AcI631Cmo
			End If
		End If
		' This runs after the first rule, so a unit that qualifies for both receives both
		' increments.
		If bCondition
			sRuleCalculatedValue = "0.75"
			If FormatAsSingle(rc, sng) Then
				If FormatAsSingle(sRuleCalculatedValue, sngRuleCalculatedValue) Then
					sng += sngRuleCalculatedValue
					rc = SingleToString(sng)
				Else
					rc = sRuleCalculatedValue
				End If
			ElseIf rc.Length = 0
				rc = String.Format(m_sError, "85747", "add to")
			End If
			AddHistoryLogEntryStandardValueRule(85747, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "0.75")
		End If
		Return rc
	End Function
	''' <summary>
	''' Always adds 0.125 to rc and logs rule 85749; with rc "1" the result is the string form of
	''' 1.125.
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case15_R85750(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV15, ByVal winProps As WindowInfo_WNPIV15, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sRuleCalculatedValue As String = String.Empty
		Dim sng As Single = 0.0
		Dim sngRuleCalculatedValue As Single = 0.0
		If True
			sRuleCalculatedValue = "0.125"
			If FormatAsSingle(rc, sng) Then
				If FormatAsSingle(sRuleCalculatedValue, sngRuleCalculatedValue) Then
					sng += sngRuleCalculatedValue
					rc = SingleToString(sng)
				Else
					rc = sRuleCalculatedValue
				End If
			ElseIf rc.Length = 0
				rc = String.Format(m_sError, "85749", "add to")
			End If
			AddHistoryLogEntryStandardValueRule(85749, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "0.125")
		End If
		Return rc
	End Function
	''' <summary>
	''' Delegates to R69855 only for series 4, 5, 21 and 22; any other series returns rc unchanged.
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case15_R85752(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV15, ByVal winProps As WindowInfo_WNPIV15, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		If (winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 21) Then
			rc = GetWindowPartInstructionValue_Case15_R69855(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
		End If
		Return rc
	End Function
	''' <summary>
	''' Runs four rules in order on rc: +0.75 (69854), -0.75 (87603), +0.5 (80217), then a hand-off
	''' to R79858 that depends on the operating panel answer. Each step sees the previous result.
	''' For a part 403 in assembly 132, series 4, with AcI631Cmo true and a center panel answer, rc
	''' gets +0.75 then -0.75, returning to its input value, before R79858 adds 0.75 more.
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case15_R69855(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV15, ByVal winProps As WindowInfo_WNPIV15, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sRuleCalculatedValue As String = String.Empty
		Dim sng As Single = 0.0
		Dim sngRuleCalculatedValue As Single = 0.0
		' Matches parts 288 and 403 in series 4 or 22, each gated by AcI631Cmo.
		Dim bCondition As Boolean = PartID = 288 AndAlso winProps.iSeriesID = 4
		If bCondition Then
			If winProps.CFNotSet_AcI631Cmo Then
				winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_AcI631Cmo = False
			End If
			bCondition = winProps.CF_AcI631Cmo
		End If
		If Not bCondition Then
			bCondition = PartID = 288 AndAlso winProps.iSeriesID = 22
			If bCondition Then
				If winProps.CFNotSet_AcI631Cmo Then
					winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_AcI631Cmo = False
				End If
				bCondition = winProps.CF_AcI631Cmo
			End If
		End If
		If Not bCondition Then
			bCondition = PartID = 403 AndAlso winProps.iSeriesID = 4
			If bCondition Then
				If winProps.CFNotSet_AcI631Cmo Then
					winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_AcI631Cmo = False
				End If
				bCondition = winProps.CF_AcI631Cmo
			End If
		End If
		If Not bCondition Then
			bCondition = PartID = 403 AndAlso winProps.iSeriesID = 22
			If bCondition Then
				If winProps.CFNotSet_AcI631Cmo Then
					winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_AcI631Cmo = False
				End If
				bCondition = winProps.CF_AcI631Cmo
			End If
		End If
		If bCondition
			sRuleCalculatedValue = "0.75"
			If FormatAsSingle(rc, sng) Then
				If FormatAsSingle(sRuleCalculatedValue, sngRuleCalculatedValue) Then
					sng += sngRuleCalculatedValue
					rc = SingleToString(sng)
				Else
					rc = sRuleCalculatedValue
				End If
			ElseIf rc.Length = 0
				rc = String.Format(m_sError, "69854", "add to")
			End If
			AddHistoryLogEntryStandardValueRule(69854, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "0.75")
		End If
		' oRule is stamped with the next rule number before that rule's checks, because the
		' CSRuleVariableValue calls below receive oRule. The same happens before rules 80217 and
		' 79858.
		oRule.SetMainProperties(87603, 0, 0, 0, 15, 0)
		' Subtracts 0.75 for assembly 132, part 403, series 4 or 22, when the operating panel
		' answer is "Center Panel Operating Left" or "Center Panel Operating Right". AndAlso
		' short-circuiting means the answer lookup runs only when the numeric checks pass.
		If (AssemblyID = 132 AndAlso PartID = 403 AndAlso winProps.iSeriesID = 4 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QV9, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unit_Type, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left") OrElse (AssemblyID = 132 AndAlso PartID = 403 AndAlso winProps.iSeriesID = 22 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QV9, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unit_Type, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left") OrElse (AssemblyID = 132 AndAlso PartID = 403 AndAlso winProps.iSeriesID = 4 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QV9, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unit_Type, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right") OrElse (AssemblyID = 132 AndAlso PartID = 403 AndAlso winProps.iSeriesID = 22 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QV9, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unit_Type, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right")
			sRuleCalculatedValue = "0.75"
			' Same pattern as the adds but with subtraction: rc "3" becomes the string form of
			' 2.25, and the empty-rc message uses "subtract from".
			If FormatAsSingle(rc, sng) Then
				If FormatAsSingle(sRuleCalculatedValue, sngRuleCalculatedValue) Then
					sng -= sngRuleCalculatedValue
					rc = SingleToString(sng)
				Else
					rc = sRuleCalculatedValue
				End If
			ElseIf rc.Length = 0
				rc = String.Format(m_sError, "87603", "subtract from")
			End If
			AddHistoryLogEntryStandardValueRule(87603, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "0.75")
		End If
		oRule.SetMainProperties(80217, 0, 0, 0, 15, 0)
		' Rule 80217 requires part 288 or 403, a Mech_Lock product, series 5 or 21, a negative
		' DV10_CallWidthValue and the "Center Panel Operating Left" answer. AcI631Cmo is checked
		' last, and only if everything else held.
		bCondition = PartID = 288 AndAlso winProps.iPType = ProductTypes.Mech_Lock AndAlso winProps.iSeriesID = 5 AndAlso winProps.DV10_CallWidthValue < 0 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QV9, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unit_Type, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left"
		If bCondition Then
			If winProps.CFNotSet_AcI631Cmo Then
				winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_AcI631Cmo = False
			End If
			bCondition = winProps.CF_AcI631Cmo
		End If
		If Not bCondition Then
			bCondition = PartID = 288 AndAlso winProps.iPType = ProductTypes.Mech_Lock AndAlso winProps.iSeriesID = 21 AndAlso winProps.DV10_CallWidthValue < 0 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QV9, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unit_Type, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left"
			If bCondition Then
				If winProps.CFNotSet_AcI631Cmo Then
					winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_AcI631Cmo = False
				End If
				bCondition = winProps.CF_AcI631Cmo
			End If
		End If
		If Not bCondition Then
			bCondition = PartID = 403 AndAlso winProps.iPType = ProductTypes.Mech_Lock AndAlso winProps.iSeriesID = 5 AndAlso winProps.DV10_CallWidthValue < 0 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QV9, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unit_Type, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left"
			If bCondition Then
				If winProps.CFNotSet_AcI631Cmo Then
					winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_AcI631Cmo = False
				End If
				bCondition = winProps.CF_AcI631Cmo
			End If
		End If
		If Not bCondition Then
			bCondition = PartID = 403 AndAlso winProps.iPType = ProductTypes.Mech_Lock AndAlso winProps.iSeriesID = 21 AndAlso winProps.DV10_CallWidthValue < 0 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QV9, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unit_Type, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left"
			If bCondition Then
				If winProps.CFNotSet_AcI631Cmo Then
					winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_AcI631Cmo = False
				End If
				bCondition = winProps.CF_AcI631Cmo
			End If
		End If
		' This rule adds 0.5 rather than 0.75.
		If bCondition
			sRuleCalculatedValue = "0.5"
			If FormatAsSingle(rc, sng) Then
				If FormatAsSingle(sRuleCalculatedValue, sngRuleCalculatedValue) Then
					sng += sngRuleCalculatedValue
					rc = SingleToString(sng)
				Else
					rc = sRuleCalculatedValue
				End If
			ElseIf rc.Length = 0
				rc = String.Format(m_sError, "80217", "add to")
			End If
			AddHistoryLogEntryStandardValueRule(80217, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "0.5")
		End If
		oRule.SetMainProperties(79858, 0, 0, 0, 0, 0)
		' Any of the five listed operating panel answers hands rc to R79858 and returns its result
		' directly. Any other answer, including an empty one, returns rc as the rules above left
		' it.
		If (CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QV9, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unit_Type, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QV9, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unit_Type, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View 3LITE)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QV9, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unit_Type, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View 3LITE)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QV9, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unit_Type, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV9_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.QV9, winProps.QV9_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unit_Type, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right") Then
			Return GetWindowPartInstructionValue_Case15_R79858(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
		End If
		Return rc
	End Function
	''' <summary>
	''' Two +0.75 rules, both only for parts 288 and 403. Rule 72977 needs assembly 132 and a series
	''' other than 5 and 21. Rule 89325 needs series 5 or 21, in any assembly. The series tests are
	''' complementary, so at most one fires per call and rc grows by 0.75 or not at all.
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case15_R79858(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV15, ByVal winProps As WindowInfo_WNPIV15, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sRuleCalculatedValue As String = String.Empty
		Dim sng As Single = 0.0
		Dim sngRuleCalculatedValue As Single = 0.0
		If (AssemblyID = 132 AndAlso PartID = 288 AndAlso winProps.iSeriesID <> 5 AndAlso winProps.iSeriesID <> 21) OrElse (AssemblyID = 132 AndAlso PartID = 403 AndAlso winProps.iSeriesID <> 5 AndAlso winProps.iSeriesID <> 21)
			sRuleCalculatedValue = "0.75"
			If FormatAsSingle(rc, sng) Then
				If FormatAsSingle(sRuleCalculatedValue, sngRuleCalculatedValue) Then
					sng += sngRuleCalculatedValue
					rc = SingleToString(sng)
				Else
					rc = sRuleCalculatedValue
				End If
			ElseIf rc.Length = 0
				rc = String.Format(m_sError, "72977", "add to")
			End If
			AddHistoryLogEntryStandardValueRule(72977, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "0.75")
		End If
		' Unlike the rule above, there is no assembly check here.
		If (PartID = 288 AndAlso winProps.iSeriesID = 5) OrElse (PartID = 403 AndAlso winProps.iSeriesID = 5) OrElse (PartID = 288 AndAlso winProps.iSeriesID = 21) OrElse (PartID = 403 AndAlso winProps.iSeriesID = 21)
			sRuleCalculatedValue = "0.75"
			If FormatAsSingle(rc, sng) Then
				If FormatAsSingle(sRuleCalculatedValue, sngRuleCalculatedValue) Then
					sng += sngRuleCalculatedValue
					rc = SingleToString(sng)
				Else
					rc = sRuleCalculatedValue
				End If
			ElseIf rc.Length = 0
				rc = String.Format(m_sError, "89325", "add to")
			End If
			AddHistoryLogEntryStandardValueRule(89325, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "0.75")
		End If
		Return rc
	End Function
	''' <summary>
	''' Builds the value in stages. Parts 287 and 421 start from the current assembly's slider sash
	''' width value, and certain series add 0.125. Series 4, 5, 21 and 22 pass through R74074 and
	''' then R69853. Finally, part 422 overwrites rc with the slider sash width value.
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case15_R66899(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV15, ByVal winProps As WindowInfo_WNPIV15, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sRuleCalculatedValue As String = String.Empty
		Dim sng As Single = 0.0
		Dim sngRuleCalculatedValue As Single = 0.0
		If (PartID = 287 OrElse PartID = 421)
			' The fetched value replaces rc outright rather than being added, and is logged as a
			' Modify action under rule 66894; later steps then adjust this value.
			sRuleCalculatedValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Sash Width")
			rc = sRuleCalculatedValue
			AddHistoryLogEntryVirtualFunctionRule(66894, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Modify, BomHistoryTargets.Value, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Sash Width")
		End If
		' Series 2, 6, 19, 23 and 24 add 0.125, so a part 287 whose fetched width parses as 30
		' becomes the string form of 30.125.
		If (winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 6 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24)
			sRuleCalculatedValue = "0.125"
			If FormatAsSingle(rc, sng) Then
				If FormatAsSingle(sRuleCalculatedValue, sngRuleCalculatedValue) Then
					sng += sngRuleCalculatedValue
					rc = SingleToString(sng)
				Else
					rc = sRuleCalculatedValue
				End If
			ElseIf rc.Length = 0
				rc = String.Format(m_sError, "85161", "add to")
			End If
			AddHistoryLogEntryStandardValueRule(85161, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "0.125")
		End If
		' The two delegations run in this order, and the second receives the first's output. Both
		' guards list the same four series, so either both run or neither does.
		If (winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22)
			rc = GetWindowPartInstructionValue_Case15_R74074(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
		End If
		If (winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 21)
			rc = GetWindowPartInstructionValue_Case15_R69853(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
		End If
		' This runs last, so for part 422 every earlier adjustment to rc is discarded, though the
		' earlier steps have still written their history entries.
		If (PartID = 422)
			sRuleCalculatedValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Sash Width")
			rc = sRuleCalculatedValue
			AddHistoryLogEntryVirtualFunctionRule(67561, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Modify, BomHistoryTargets.Value, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Sash Width")
		End If
		Return rc
	End Function
#End Region

#End Region

End Class
