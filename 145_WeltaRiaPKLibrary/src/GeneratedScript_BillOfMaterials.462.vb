' These functions build a part-ID string for window case 286 by appending short codes to rc, based
' on the answers for operating panel, lock type and footlock, the series ID and the assembly ID.
' Each step sets the rule properties on oRule, tests its condition, appends its code and logs a
' history entry with the same rule number and the updated rc. Gate functions call nested functions
' only when a condition holds and pass rc through, so codes join in call order. The custom
' condition AcI631Cmo is computed at most once per winProps and cached in CF_AcI631Cmo, with
' CFNotSet_AcI631Cmo acting as the "not yet computed" flag.
Imports WeltaRia.ObjectBuilders

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials


#Region "RULES"

	''' <summary>
	''' Appends up to three codes in a fixed order (PSS, MO, then FX) and, for series 21 or 22, adds
	''' whatever R89835 appends between MO and FX. For example, a Left panel with AcI631Cmo true,
	''' series 21 and "Mortise One Point" turns rc "X" into "XPSSMO-H3". A Right panel with
	''' AcI631Cmo false gives "XPSSFX", because MO and -H3 both need Left.
	''' </summary>
	Private Function GetWindowPartIDValue_Case286_R73593(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		Dim sValue As String = String.Empty

		' The rule number set here is the same number passed to the history log for this step;
		' every later step resets oRule before it evaluates anything.
		oRule.SetMainProperties(62382, 0, 0, 286, 0, 0)

		Dim resultCIW As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unit, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)"

		' The custom condition is evaluated lazily, only when the panel answer already matches.
		' Clearing the flag lets every later step and nested function reuse the cached result
		' instead of calling CustomCondition again.
		If resultCIW Then
			If winProps.CFNotSet_AcI631Cmo Then
				winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_AcI631Cmo = False
			End If

			resultCIW = winProps.CF_AcI631Cmo
		End If

		' A second route to PSS: a Right panel with AcI631Cmo false. The custom condition
		' therefore picks PSS for Left when it is true and for Right when it is false.
		If Not resultCIW Then
			resultCIW = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unit, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)"

			If resultCIW Then
				If winProps.CFNotSet_AcI631Cmo Then
					winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_AcI631Cmo = False
				End If

				resultCIW = Not winProps.CF_AcI631Cmo
			End If
		End If

		' The logged value is rc after the code has been appended, not the code alone; the code
		' itself goes in the last argument.
		If resultCIW Then
			sValue = "PSS"
			rc = rc & sValue
			AddHistoryLogEntryStandardValueRule(62382, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Remove, "PSS")
		End If

		oRule.SetMainProperties(62369, 0, 0, 286, 0, 0)

		resultCIW = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unit, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)"

		If resultCIW Then
			If winProps.CFNotSet_AcI631Cmo Then
				winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_AcI631Cmo = False
			End If

			resultCIW = winProps.CF_AcI631Cmo
		End If

		If resultCIW Then
			sValue = "MO"
			rc = rc & sValue
			AddHistoryLogEntryStandardValueRule(62369, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Remove, "MO")
		End If

		' The series gate does not touch oRule; R89835 sets its own rule properties as soon as it
		' is entered.
		resultCIW = winProps.iSeriesID = 21

		If Not resultCIW Then
			resultCIW = winProps.iSeriesID = 22
		End If

		If resultCIW Then
			rc = GetWindowPartIDValue_Case286_R89835(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
		End If

		' This is the same test as the Right branch for PSS, so on that path both PSS and FX are
		' appended, in that order.
		oRule.SetMainProperties(62383, 0, 0, 286, 0, 0)

		resultCIW = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unit, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)"

		If resultCIW Then
			If winProps.CFNotSet_AcI631Cmo Then
				winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_AcI631Cmo = False
			End If

			resultCIW = Not winProps.CF_AcI631Cmo
		End If

		If resultCIW Then
			sValue = "FX"
			rc = rc & sValue
			AddHistoryLogEntryStandardValueRule(62383, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Remove, "FX")
		End If

		Return rc
	End Function

	''' <summary>
	''' A pure gate that appends nothing itself: R89844 runs only when the lock type answer is
	''' "Mortise One Point" or "Mortise Two Point". Any other answer returns rc unchanged.
	''' </summary>
	Private Function GetWindowPartIDValue_Case286_R89835(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		oRule.SetMainProperties(89844, 0, 0, 0, 0, 0)

		Dim resultCIW As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Unit, "Hardware", "Lock Type")) = "Mortise One Point"

		If Not resultCIW Then
			resultCIW = CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Unit, "Hardware", "Lock Type")) = "Mortise Two Point"
		End If

		If resultCIW Then
			rc = GetWindowPartIDValue_Case286_R89844(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
		End If

		Return rc
	End Function

	''' <summary>
	''' Appends "-H3" only for a Left panel with AcI631Cmo true. In practice it reuses the value
	''' cached by the caller's earlier Left checks. On return oRule still holds this function's
	''' properties, which the caller overwrites at its next step.
	''' </summary>
	Private Function GetWindowPartIDValue_Case286_R89844(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		Dim sValue As String = String.Empty

		oRule.SetMainProperties(89834, 0, 0, 286, 0, 0)

		Dim resultCIW As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unit, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)"

		If resultCIW Then
			If winProps.CFNotSet_AcI631Cmo Then
				winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_AcI631Cmo = False
			End If

			resultCIW = winProps.CF_AcI631Cmo
		End If

		If resultCIW Then
			sValue = "-H3"
			rc = rc & sValue
			AddHistoryLogEntryStandardValueRule(89834, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Remove, "-H3")
		End If

		Return rc
	End Function

	''' <summary>
	''' Follows the pattern of R73593 with three differences: PSS comes only from the
	''' Left-and-condition branch, a PSF step depends on the assembly ID, and there is no FX step.
	''' For example, assembly 130 with a Right panel yields "PSF" only, while a Left panel with
	''' AcI631Cmo true, series 22 and "Mortise Two Point" yields "PSSMO-H3".
	''' </summary>
	Private Function GetWindowPartIDValue_Case286_R73595(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		Dim sValue As String = String.Empty

		oRule.SetMainProperties(73594, 0, 0, 286, 0, 0)

		Dim resultCIW As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unit, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)"

		If resultCIW Then
			If winProps.CFNotSet_AcI631Cmo Then
				winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_AcI631Cmo = False
			End If

			resultCIW = winProps.CF_AcI631Cmo
		End If

		If resultCIW Then
			sValue = "PSS"
			rc = rc & sValue
			AddHistoryLogEntryStandardValueRule(73594, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Remove, "PSS")
		End If

		oRule.SetMainProperties(68095, 0, 0, 286, 0, 0)

		' Because of OrElse, resultCIW is True only when AssemblyID is 130 and the answer is
		' exactly Right. Any other assembly short-circuits before the answer is read, and the
		' custom condition plays no part here.
		If AssemblyID <> 130 OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unit, "Unit Type", "Operating Panel (Exterior View)")) <> "Right Operating Panel (Exterior View)" Then
			resultCIW = False
		Else
			resultCIW = True
		End If

		If resultCIW Then
			sValue = "PSF"
			rc = rc & sValue
			AddHistoryLogEntryStandardValueRule(68095, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Remove, "PSF")
		End If

		oRule.SetMainProperties(73596, 0, 0, 286, 0, 0)

		resultCIW = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unit, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)"

		If resultCIW Then
			If winProps.CFNotSet_AcI631Cmo Then
				winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_AcI631Cmo = False
			End If

			resultCIW = winProps.CF_AcI631Cmo
		End If

		If resultCIW Then
			sValue = "MO"
			rc = rc & sValue
			AddHistoryLogEntryStandardValueRule(73596, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Remove, "MO")
		End If

		' Same series 21 or 22 gate as in R73593, but it leads to the R89837 and R89845 chain,
		' which logs under its own rule numbers.
		resultCIW = winProps.iSeriesID = 21

		If Not resultCIW Then
			resultCIW = winProps.iSeriesID = 22
		End If

		If resultCIW Then
			rc = GetWindowPartIDValue_Case286_R89837(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
		End If

		Return rc
	End Function

	''' <summary>
	''' Mirrors R89835, accepting the same two lock types, but delegates to R89845.
	''' </summary>
	Private Function GetWindowPartIDValue_Case286_R89837(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		oRule.SetMainProperties(89845, 0, 0, 0, 0, 0)

		Dim resultCIW As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Unit, "Hardware", "Lock Type")) = "Mortise One Point"

		If Not resultCIW Then
			resultCIW = CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Unit, "Hardware", "Lock Type")) = "Mortise Two Point"
		End If

		If resultCIW Then
			rc = GetWindowPartIDValue_Case286_R89845(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
		End If

		Return rc
	End Function

	''' <summary>
	''' Mirrors R89844 under a different rule number: "-H3" only for a Left panel with AcI631Cmo
	''' true.
	''' </summary>
	Private Function GetWindowPartIDValue_Case286_R89845(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		Dim sValue As String = String.Empty

		oRule.SetMainProperties(89836, 0, 0, 286, 0, 0)

		Dim resultCIW As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unit, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)"

		If resultCIW Then
			If winProps.CFNotSet_AcI631Cmo Then
				winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_AcI631Cmo = False
			End If

			resultCIW = winProps.CF_AcI631Cmo
		End If

		If resultCIW Then
			sValue = "-H3"
			rc = rc & sValue
			AddHistoryLogEntryStandardValueRule(89836, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Remove, "-H3")
		End If

		Return rc
	End Function

	''' <summary>
	''' The two footlock tests compare one answer against different literals, so at most one code is
	''' appended: "-" for "None", "K" for "Footlock". Any other answer leaves rc unchanged, though
	''' both rule properties are still set.
	''' </summary>
	Private Function GetWindowPartIDValue_Case286_R86666(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		Dim sValue As String = String.Empty

		oRule.SetMainProperties(86665, 0, 0, 286, 0, 0)

		Dim resultCIW As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_FootlockAnswer", RuleVariableTypes.Question, winProps.QV7_Hardware_FootlockAnswer, RuleSections.Unit, "Hardware", "Footlock")) = "None"

		If resultCIW Then
			sValue = "-"
			rc = rc & sValue
			AddHistoryLogEntryStandardValueRule(86665, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Remove, "-")
		End If

		oRule.SetMainProperties(86667, 0, 0, 286, 0, 0)

		resultCIW = CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_FootlockAnswer", RuleVariableTypes.Question, winProps.QV7_Hardware_FootlockAnswer, RuleSections.Unit, "Hardware", "Footlock")) = "Footlock"

		If resultCIW Then
			sValue = "K"
			rc = rc & sValue
			AddHistoryLogEntryStandardValueRule(86667, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Remove, "K")
		End If

		Return rc
	End Function

	''' <summary>
	''' Decides on the assembly ID alone. It never calls SetMainProperties, so oRule keeps whatever
	''' the caller last set, yet the history entry is logged under 86663. Any assembly other than
	''' 130 gets "-".
	''' </summary>
	Private Function GetWindowPartIDValue_Case286_R86664(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		Dim sValue As String = String.Empty

		Dim resultCIW As Boolean = AssemblyID <> 130

		If resultCIW Then
			sValue = "-"
			rc = rc & sValue
			AddHistoryLogEntryStandardValueRule(86663, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.Remove, "-")
		End If

		Return rc
	End Function

	''' <summary>
	''' A dispatcher that appends nothing itself. Its three tests split the panel answer into
	''' disjoint cases: neither center value goes to R73598, "Center Panel Operating Left" to
	''' R73600, and "Center Panel Operating Right" to R73684. As long as the answer stays the same
	''' across the calls, exactly one branch runs.
	''' </summary>
	Private Function GetWindowPartIDValue_Case286_R73556(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		oRule.SetMainProperties(73598, 0, 0, 0, 0, 0)

		' The answer is read twice, and both comparisons must fail for the non-center branch to
		' run. AndAlso skips the second read when the first value is "Center Panel Operating
		' Right".
		If CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unit, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Right" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unit, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Left" Then
			rc = GetWindowPartIDValue_Case286_R73598(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
		End If

		' Each branch sets its own rule properties before testing, so the test does not depend on
		' what the previous branch's delegate left in oRule.
		oRule.SetMainProperties(73600, 0, 0, 0, 0, 0)

		If CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unit, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left" Then
			rc = GetWindowPartIDValue_Case286_R73600(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
		End If

		oRule.SetMainProperties(73684, 0, 0, 0, 0, 0)

		If CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unit, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right" Then
			rc = GetWindowPartIDValue_Case286_R73684(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
		End If

		Return rc
	End Function

#End Region

End Class
