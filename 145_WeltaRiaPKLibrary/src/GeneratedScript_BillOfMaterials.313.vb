' Computes bill-of-materials values for windows, one private function per rule region, each
' returning text. Most of the 634 functions replace the incoming rc with the window's frame width
' from GetWindowDimensionValue. They then apply fixed add, subtract or divide steps chosen by
' product type, series ID, assembly ID or question answers read through CSRuleVariableValue. Each
' step parses the running string and the constant with FormatAsSingle, writes the result back with
' SingleToString and records it with AddHistoryLogEntryStandardValueRule, so the history log
' follows every adjustment in order. SetMainProperties is called on oRule before the question
' lookups that come after it, and Case637 instead builds its own rule and attributes from a window
' and returns a question's display name.
Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

#Region "R67849 - Window"
	''' <summary>
	''' Returns an adjusted frame width: each matching block shifts the value in the order written.
	''' Example: width 40, series 21, base type Insert, iSeriesID not 18, panel answer "Center Panel
	''' Operating Left", iPType Insert. That gives 40 + 0.125 = 40.125, then - 8.5625 = 31.5625,
	''' then - 1.4375 = 30.125, then + 0.0625 = 30.1875.
	''' </summary>
	Private Function GetWindowInstructionValue_Case634_R67849(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV634, ByVal wsProps As WindowSetInfo_WNAIV634, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sLocalAnswer As String = String.Empty
		Dim fNum1, fNum2 As Single

		fNum1 = 0.0 : fNum2 = 0.0

		'Get the window's width:
		If (True) Then
			' The If (True) wrapper always runs, so the incoming rc is discarded here. Because rc
			' is ByVal, this does not change the caller's string, and the result leaves only
			' through Return.
			sLocalAnswer = Me.GetWindowDimensionValue(oAttributes, "Frame Width")
			rc = sLocalAnswer
			' Logged as a Set under its own rule ID, separate from the IDs used by the adjustments
			' that follow.
			AddHistoryLogEntryVirtualFunctionRule(67850, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "Get Dimension Value (Window)", New String() {"Frame Width"})
		End If

		'Add .125" to the window's width for all sectional (picture, slider)
		'windows (JIRA: WI#59):
		If ((winProps.iSeriesID = 21) OrElse (winProps.iSeriesID = 22)) Then 'Slider series
			' Each adjustment follows one pattern: parse the running rc and the constant, combine
			' them, and write back with SingleToString. Multiples of 1/16 are exact in Single for
			' ordinary widths, so chained steps add no rounding drift.
			sLocalAnswer = "0.125"
			' If rc does not parse, it is kept unless it is empty; an empty rc is replaced by
			' m_sError formatted with this rule ID and the verb. Later steps only replace an empty
			' rc, so that non-empty text is carried on as long as their parses also fail.
			If (FormatAsSingle(rc, fNum1)) Then
				If (FormatAsSingle(sLocalAnswer, fNum2)) Then
					fNum1 = (fNum1 + fNum2)
					rc = SingleToString(fNum1)
				Else
					' Reached only if the constant itself fails to parse; rc then becomes the
					' constant text and the running width is lost.
					rc = sLocalAnswer
				End If
			Else
				If (rc.Length = 0) Then
					rc = String.Format(Me.m_sError, "88481", "add to")
				End If
			End If
			' Logged whether or not the arithmetic succeeded, so the history records the error
			' text when parsing failed.
			AddHistoryLogEntryStandardValueRule(88481, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "0.125")
		End If

		'Subtract 6-3/16" from FW of any Picture_MP window (JIRA: WI#575)
		If (((winProps.iBasePType = ProductTypes.ProductType_Fixed) AndAlso Not (wsProps.iWSSeries = 18)) <> False) Then 'Picture_MP series
			sLocalAnswer = "6.1875"
			If (FormatAsSingle(rc, fNum1)) Then
				If (FormatAsSingle(sLocalAnswer, fNum2)) Then
					fNum1 = (fNum1 - fNum2)
					rc = SingleToString(fNum1)
				Else
					rc = sLocalAnswer
				End If
			Else
				If (rc.Length = 0) Then
					rc = String.Format(Me.m_sError, "72432", "subtract from")
				End If
			End If
			AddHistoryLogEntryStandardValueRule(72432, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "6.1875")
		End If

		'Subtract 6-5/8" from FW of any Picture_ND window (JIRA: WI#575)
		If (((winProps.iBasePType = ProductTypes.ProductType_NailingFin) AndAlso Not (wsProps.iWSSeries = 18)) <> False) Then 'Picture_ND series
			sLocalAnswer = "6.625"
			If (FormatAsSingle(rc, fNum1)) Then
				If (FormatAsSingle(sLocalAnswer, fNum2)) Then
					fNum1 = (fNum1 - fNum2)
					rc = SingleToString(fNum1)
				Else
					rc = sLocalAnswer
				End If
			Else
				If (rc.Length = 0) Then
					rc = String.Format(Me.m_sError, "67848", "subtract from")
				End If
			End If
			AddHistoryLogEntryStandardValueRule(67848, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "6.625")
		End If

		'Subtract 6-1/4" from FW of any Picture_NDHS/Picture_NDVS window
		'(JIRA: WI#575)
		If ((winProps.iBasePType = ProductTypes.ProductType_NailingFin) AndAlso (wsProps.iWSSeries = 18) <> False) Then 'Picture_NDHS/Picture_NDVS series
			sLocalAnswer = "6.25"
			If (FormatAsSingle(rc, fNum1)) Then
				If (FormatAsSingle(sLocalAnswer, fNum2)) Then
					fNum1 = (fNum1 - fNum2)
					rc = SingleToString(fNum1)
				Else
					rc = sLocalAnswer
				End If
			Else
				If (rc.Length = 0) Then
					rc = String.Format(Me.m_sError, "68265", "subtract from")
				End If
			End If
			AddHistoryLogEntryStandardValueRule(68265, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "6.25")
		End If

		'Subtract 8-9/16" from FW of any Slider_NB window (WI#80)
		If (((winProps.iBasePType = ProductTypes.ProductType_Insert) AndAlso Not (winProps.iSeriesID = 18)) <> False) Then 'Slider_NB series
			sLocalAnswer = "8.5625"
			If (FormatAsSingle(rc, fNum1)) Then
				If (FormatAsSingle(sLocalAnswer, fNum2)) Then
					fNum1 = (fNum1 - fNum2)
					rc = SingleToString(fNum1)
				Else
					rc = sLocalAnswer
				End If
			Else
				If (rc.Length = 0) Then
					rc = String.Format(Me.m_sError, "67879", "subtract from")
				End If
			End If
			AddHistoryLogEntryStandardValueRule(67879, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "8.5625")
		End If

		'Subtract 6-15/16" from the FW of any Slider_NBHS/Slider_NBVS
		'window
		If (((winProps.iBasePType = ProductTypes.ProductType_Insert) AndAlso (winProps.iSeriesID = 18)) <> False) Then 'Slider_NBHS/Slider_NBVS series
			sLocalAnswer = "6.9375"
			If (FormatAsSingle(rc, fNum1)) Then
				If (FormatAsSingle(sLocalAnswer, fNum2)) Then
					fNum1 = (fNum1 - fNum2)
					rc = SingleToString(fNum1)
				Else
					rc = sLocalAnswer
				End If
			Else
				If (rc.Length = 0) Then
					rc = String.Format(Me.m_sError, "68266", "subtract from")
				End If
			End If
			AddHistoryLogEntryStandardValueRule(68266, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "6.9375")
		End If

		' Set before the panel question is read, so oRule carries this block's ID when
		' CSRuleVariableValue evaluates it; the ID stays on oRule until it is set again.
		oRule.SetMainProperties(67881, 0, 634, 0, 0, 0)

		'Subtract 1-7/16" from the FW of any Slider_NB or Slider_NBHS or
		'Slider_NBVS window with an operating panel in the center (JIRA:
		'WI#80)
		If ((((winProps.iBasePType = ProductTypes.ProductType_Insert) AndAlso ((CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Bill_Of_Materials, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left") <> False)) OrElse ((winProps.iBasePType = ProductTypes.ProductType_Insert) AndAlso ((CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Bill_Of_Materials, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right") <> False))) <> False) Then
			' Reached when the base type is Insert and the panel answer is either center option.
			' It stacks on the 8.5625 or 6.9375 insert deduction already applied, e.g. 40 - 8.5625
			' - 1.4375 = 30.
			sLocalAnswer = "1.4375"
			If (FormatAsSingle(rc, fNum1)) Then
				If (FormatAsSingle(sLocalAnswer, fNum2)) Then
					fNum1 = (fNum1 - fNum2)
					rc = SingleToString(fNum1)
				Else
					rc = sLocalAnswer
				End If
			Else
				If (rc.Length = 0) Then
					rc = String.Format(Me.m_sError, "67881", "subtract from")
				End If
			End If
			AddHistoryLogEntryStandardValueRule(67881, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "1.4375")
		End If

		' Retargets oRule to this block's ID before its question lookups, replacing the ID set for
		' the previous block.
		oRule.SetMainProperties(89332, 0, 634, 0, 0, 0)

		'Add 1/16" to the FW of any Slider_McCP or Slider_MCHS or
		'Slider_MCVS window with an operating panel in the center (JIRA:
		'WI#1150)
		If ((((winProps.iPType = ProductTypes.ProductType_Insert) AndAlso (winProps.iSeriesID = 21) AndAlso ((CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Bill_Of_Materials, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left") <> False)) OrElse ((winProps.iPType = ProductTypes.ProductType_Insert) AndAlso (winProps.iSeriesID = 22) AndAlso ((CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Bill_Of_Materials, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left") <> False)) OrElse ((winProps.iPType = ProductTypes.ProductType_Insert) AndAlso (winProps.iSeriesID = 21) AndAlso ((CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Bill_Of_Materials, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right") <> False)) OrElse ((winProps.iPType = ProductTypes.ProductType_Insert) AndAlso (winProps.iSeriesID = 22) AndAlso ((CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Bill_Of_Materials, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right") <> False))) <> False) Then
			' Tests iPType rather than iBasePType, together with series 21 or 22 and a
			' center-panel answer. Because series 21 or 22 already got 0.125 at the top, such a
			' window gains 0.1875 in additions overall.
			sLocalAnswer = "0.0625"
			If (FormatAsSingle(rc, fNum1)) Then
				If (FormatAsSingle(sLocalAnswer, fNum2)) Then
					fNum1 = (fNum1 + fNum2)
					rc = SingleToString(fNum1)
				Else
					rc = sLocalAnswer
				End If
			Else
				If (rc.Length = 0) Then
					rc = String.Format(Me.m_sError, "89332", "add to")
				End If
			End If
			AddHistoryLogEntryStandardValueRule(89332, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "0.0625")
		End If

		'Subtract 10-11/16" from FW of any Slider_MC window (JIRA:
		'WI#575)
		If (((winProps.iBasePType = ProductTypes.ProductType_Casing) AndAlso Not (winProps.iSeriesID = 18)) <> False) Then 'Slider_MC series
			' Casing windows outside series 18 take this deduction; series 18 takes the 11 below
			' instead.
			sLocalAnswer = "10.6875"
			If (FormatAsSingle(rc, fNum1)) Then
				If (FormatAsSingle(sLocalAnswer, fNum2)) Then
					fNum1 = (fNum1 - fNum2)
					rc = SingleToString(fNum1)
				Else
					rc = sLocalAnswer
				End If
			Else
				If (rc.Length = 0) Then
					rc = String.Format(Me.m_sError, "67880", "subtract from")
				End If
			End If
			AddHistoryLogEntryStandardValueRule(67880, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "10.6875")
		End If

		'Subtract 11" from FW of any Slider_MCHS/Slider_MCVS window (JIRA:
		'WI#575)
		If ((winProps.iBasePType = ProductTypes.ProductType_Casing) AndAlso (winProps.iSeriesID = 18) <> False) Then 'Slider_MCHS/Slider_MCVS series
			sLocalAnswer = "11"
			If (FormatAsSingle(rc, fNum1)) Then
				If (FormatAsSingle(sLocalAnswer, fNum2)) Then
					fNum1 = (fNum1 - fNum2)
					rc = SingleToString(fNum1)
				Else
					rc = sLocalAnswer
				End If
			Else
				If (rc.Length = 0) Then
					rc = String.Format(Me.m_sError, "68323", "subtract from")
				End If
			End If
			AddHistoryLogEntryStandardValueRule(68323, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "11")
		End If

		' May be numeric text, an m_sError message, or the unparsed text GetWindowDimensionValue
		' returned.
		Return rc
	End Function
#End Region

#Region "R67869 - Window"
	''' <summary>
	''' Same frame-width pipeline with different constants, picking the deduction by base type alone
	''' with no series check. Example: width 60, series 23, base type Insert, center-panel answer.
	''' That gives 60 + 0.125 = 60.125, then - 13.5625 = 46.5625, then - 4 = 42.5625.
	''' </summary>
	Private Function GetWindowInstructionValue_Case634_R67869(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV634, ByVal wsProps As WindowSetInfo_WNAIV634, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sLocalAnswer As String = String.Empty
		Dim fNum1, fNum2 As Single

		fNum1 = 0.0 : fNum2 = 0.0

		'Get the window's width:
		If (True) Then
			sLocalAnswer = Me.GetWindowDimensionValue(oAttributes, "Frame Width")
			rc = sLocalAnswer
			AddHistoryLogEntryVirtualFunctionRule(67868, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "Get Dimension Value (Window)", New String() {"Frame Width"})
		End If

		'Add .125" to the window's width for all PicDBL sectional
		'(picture, slider) windows (JIRA: WI#5149)
		If ((winProps.iSeriesID = 24) OrElse (winProps.iSeriesID = 23)) Then 'SS2/SS3 series
			' Tests series 23 or 24, unlike 21 or 22 in the function above; the 0.125 is added
			' before any base-type deduction.
			sLocalAnswer = "0.125"
			If (FormatAsSingle(rc, fNum1)) Then
				If (FormatAsSingle(sLocalAnswer, fNum2)) Then
					fNum1 = (fNum1 + fNum2)
					rc = SingleToString(fNum1)
				Else
					rc = sLocalAnswer
				End If
			Else
				If (rc.Length = 0) Then
					rc = String.Format(Me.m_sError, "88482", "add to")
				End If
			End If
			AddHistoryLogEntryStandardValueRule(88482, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "0.125")
		End If

		'Subtract 8-5/8" from FW of any Picture_ND window (JIRA: WI#575)
		If (winProps.iBasePType = ProductTypes.ProductType_Fixed) Then 'Picture_ND series
			sLocalAnswer = "8.625"
			If (FormatAsSingle(rc, fNum1)) Then
				If (FormatAsSingle(sLocalAnswer, fNum2)) Then
					fNum1 = (fNum1 - fNum2)
					rc = SingleToString(fNum1)
				Else
					rc = sLocalAnswer
				End If
			Else
				If (rc.Length = 0) Then
					rc = String.Format(Me.m_sError, "72434", "subtract from")
				End If
			End If
			AddHistoryLogEntryStandardValueRule(72434, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "8.625")
		End If

		'Subtract 11" from FW of any Slider window (JIRA: WI#575)
		If (winProps.iBasePType = ProductTypes.ProductType_NailingFin) Then 'Slider series
			sLocalAnswer = "11"
			If (FormatAsSingle(rc, fNum1)) Then
				If (FormatAsSingle(sLocalAnswer, fNum2)) Then
					fNum1 = (fNum1 - fNum2)
					rc = SingleToString(fNum1)
				Else
					rc = sLocalAnswer
				End If
			Else
				If (rc.Length = 0) Then
					rc = String.Format(Me.m_sError, "67870", "subtract from")
				End If
			End If
			AddHistoryLogEntryStandardValueRule(67870, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "11")
		End If

		'Subtract 13-9/16" from FW of any Casing window (JIRA: WI#575)
		If (winProps.iBasePType = ProductTypes.ProductType_Insert) Then 'Casing series
			sLocalAnswer = "13.5625"
			If (FormatAsSingle(rc, fNum1)) Then
				If (FormatAsSingle(sLocalAnswer, fNum2)) Then
					fNum1 = (fNum1 - fNum2)
					rc = SingleToString(fNum1)
				Else
					rc = sLocalAnswer
				End If
			Else
				If (rc.Length = 0) Then
					rc = String.Format(Me.m_sError, "67877", "subtract from")
				End If
			End If
			AddHistoryLogEntryStandardValueRule(67877, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "13.5625")
		End If

		' The center-panel deduction also requires base type Insert, so it always follows the
		' 13.5625 insert deduction; together they remove 17.5625.
		oRule.SetMainProperties(67884, 0, 634, 0, 0, 0)

		'Subtract 4" from the FW of any Slider_NB or Slider_NBHS or
		'Slider_NBVS window with an operating panel in the center (JIRA:
		'WI#80)
		If ((((winProps.iBasePType = ProductTypes.ProductType_Insert) AndAlso ((CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Bill_Of_Materials, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left") <> False)) OrElse ((winProps.iBasePType = ProductTypes.ProductType_Insert) AndAlso ((CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Bill_Of_Materials, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right") <> False))) <> False) Then
			sLocalAnswer = "4"
			If (FormatAsSingle(rc, fNum1)) Then
				If (FormatAsSingle(sLocalAnswer, fNum2)) Then
					fNum1 = (fNum1 - fNum2)
					rc = SingleToString(fNum1)
				Else
					rc = sLocalAnswer
				End If
			Else
				If (rc.Length = 0) Then
					rc = String.Format(Me.m_sError, "67884", "subtract from")
				End If
			End If
			AddHistoryLogEntryStandardValueRule(67884, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "4")
		End If

		'Subtract 19-7/16" from FW of any C_MC series window (JIRA:
		'WI#575)
		If (winProps.iBasePType = ProductTypes.ProductType_Casing) Then 'C_MC series
			sLocalAnswer = "19.4375"
			If (FormatAsSingle(rc, fNum1)) Then
				If (FormatAsSingle(sLocalAnswer, fNum2)) Then
					fNum1 = (fNum1 - fNum2)
					rc = SingleToString(fNum1)
				Else
					rc = sLocalAnswer
				End If
			Else
				If (rc.Length = 0) Then
					rc = String.Format(Me.m_sError, "67878", "subtract from")
				End If
			End If
			AddHistoryLogEntryStandardValueRule(67878, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "19.4375")
		End If

		Return rc
	End Function
#End Region

#Region "R66862 - Window"
	''' <summary>
	''' Takes the frame width and applies one deduction by base type: NailingFin 7.375, Insert
	''' 8.125, Casing 12.4375. Any other base type returns the width unchanged; e.g. 48 with Casing
	''' gives 35.5625.
	''' </summary>
	Private Function GetWindowInstructionValue_Case634_R66862(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV634, ByVal wsProps As WindowSetInfo_WNAIV634, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sLocalAnswer As String = String.Empty
		Dim fNum1, fNum2 As Single

		fNum1 = 0.0 : fNum2 = 0.0

		'Get the window's width:
		If (True) Then
			sLocalAnswer = Me.GetWindowDimensionValue(oAttributes, "Frame Width")
			rc = sLocalAnswer
			AddHistoryLogEntryVirtualFunctionRule(53222, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "Get Dimension Value (Window)", New String() {"Frame Width"})
		End If

		'Subtract 7-3/8" from the FW of any Slider_MI* window (JIRA:
		'WI#416)
		If (winProps.iBasePType = ProductTypes.ProductType_NailingFin) Then 'Slider_MI* series
			sLocalAnswer = "7.375"
			If (FormatAsSingle(rc, fNum1)) Then
				If (FormatAsSingle(sLocalAnswer, fNum2)) Then
					fNum1 = (fNum1 - fNum2)
					rc = SingleToString(fNum1)
				Else
					rc = sLocalAnswer
				End If
			Else
				If (rc.Length = 0) Then
					rc = String.Format(Me.m_sError, "53223", "subtract from")
				End If
			End If
			AddHistoryLogEntryStandardValueRule(53223, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "7.375")
		End If

		'Subtract 8-1/8" from FW of any Picture_MC window (JIRA: WI#575)
		If (winProps.iBasePType = ProductTypes.ProductType_Insert) Then 'Picture_MC series
			sLocalAnswer = "8.125"
			If (FormatAsSingle(rc, fNum1)) Then
				If (FormatAsSingle(sLocalAnswer, fNum2)) Then
					fNum1 = (fNum1 - fNum2)
					rc = SingleToString(fNum1)
				Else
					rc = sLocalAnswer
				End If
			Else
				If (rc.Length = 0) Then
					rc = String.Format(Me.m_sError, "67874", "subtract from")
				End If
			End If
			AddHistoryLogEntryStandardValueRule(67874, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "8.125")
		End If

		'Subtract 12-7/16" from FW of any Picture_Mi window (JIRA:
		'WI#575)
		If (winProps.iBasePType = ProductTypes.ProductType_Casing) Then 'Picture_Mi series
			sLocalAnswer = "12.4375"
			If (FormatAsSingle(rc, fNum1)) Then
				If (FormatAsSingle(sLocalAnswer, fNum2)) Then
					fNum1 = (fNum1 - fNum2)
					rc = SingleToString(fNum1)
				Else
					rc = sLocalAnswer
				End If
			Else
				If (rc.Length = 0) Then
					rc = String.Format(Me.m_sError, "67875", "subtract from")
				End If
			End If
			AddHistoryLogEntryStandardValueRule(67875, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "12.4375")
		End If

		Return rc
	End Function
#End Region

#Region "R67275 - Window"
	''' <summary>
	''' The two blocks here test AssemblyID with opposite conditions, so exactly one runs and the
	''' incoming rc never survives. Assemblies 135 and 178 get the fixed 31.5, and every other
	''' assembly gets a computed half-width.
	''' </summary>
	Private Function GetWindowInstructionValue_Case634_R67275(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV634, ByVal wsProps As WindowSetInfo_WNAIV634, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sLocalAnswer As String = String.Empty
		Dim fNum1, fNum2 As Single

		fNum1 = 0.0 : fNum2 = 0.0

		'Current Value = 31.5
		'Set the width of any PICD window to 31.5. (JIRA: WI#1150/WI#926)
		If ((AssemblyID = 135) OrElse (AssemblyID = 178)) Then
			' A literal set with no parsing, so this path cannot produce the error message.
			sLocalAnswer = "31.5"
			rc = sLocalAnswer
			AddHistoryLogEntryStandardValueRule(67274, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "31.5")
		End If

		'Subtract 31.5 from the width of any PICM window. (JIRA: WI#1150)
		If ((Not (AssemblyID = 135) AndAlso Not (AssemblyID = 178)) <> False) Then
			' The decrease call's text result becomes rc and then feeds the subtract and divide
			' steps. E.g. if it returns 40.5, the steps give 40.5 - 8.125 = 32.375, then 32.375 /
			' 2 = 16.1875.
			sLocalAnswer = Me.DecreaseWindowDimensionValue(oAttributes, "Frame Width", "31.5")
			rc = sLocalAnswer
			AddHistoryLogEntryVirtualFunctionRule(67276, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "Decrease Dimension Value (Window)", New String() {"Frame Width", "31.5"})
			sLocalAnswer = "8.125"
			If (FormatAsSingle(rc, fNum1)) Then
				If (FormatAsSingle(sLocalAnswer, fNum2)) Then
					fNum1 = (fNum1 - fNum2)
					rc = SingleToString(fNum1)
				Else
					rc = sLocalAnswer
				End If
			Else
				If (rc.Length = 0) Then
					rc = String.Format(Me.m_sError, "67277", "subtract from")
				End If
			End If
			AddHistoryLogEntryStandardValueRule(67277, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "8.125")
			' Dividing by the constant 2 cannot hit zero. If the subtract step wrote the 67277
			' error text, this step keeps that text when it fails to parse, since rc is then
			' non-empty.
			sLocalAnswer = "2"
			If (FormatAsSingle(rc, fNum1)) Then
				If (FormatAsSingle(sLocalAnswer, fNum2)) Then
					fNum1 = (fNum1 / fNum2)
					rc = SingleToString(fNum1)
				Else
					rc = sLocalAnswer
				End If
			Else
				If (rc.Length = 0) Then
					rc = String.Format(Me.m_sError, "67278", "divide by")
				End If
			End If
			AddHistoryLogEntryStandardValueRule(67278, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Divide, BomHistoryTargets.Value, "2")
		End If

		Return rc
	End Function
#End Region

#Region "R69212 - Window"
	''' <summary>
	''' Adjusts the value the caller passes in rather than fetching a width. rc loses 0.375 only
	''' when the DMA Glass Vintage answer is "Pre 2005", e.g. 30.5 becomes 30.125; any other answer
	''' returns rc untouched.
	''' </summary>
	Private Function GetWindowInstructionValue_Case634_R69212(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV634, ByVal wsProps As WindowSetInfo_WNAIV634, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sLocalAnswer As String = String.Empty
		Dim fNum1, fNum2 As Single

		fNum1 = 0.0 : fNum2 = 0.0

		'Subtract 3/8" from FW of any Picture_MC and Picture_ND windows when
		'Glass DMA Glass Vintage = "Pre 2005" (JIRA: WI#8965)
		oRule.SetMainProperties(69211, 0, 634, 0, 0, 0)
		' oRule is set to 69211 before the lookup, so the question is read under the same ID that
		' the history entry below uses.
		If ((CSRuleVariableValue(oRule, New RuleVariable("QV4_Glass_DMAGlassVintageAnswer", RuleVariableTypes.Question, winProps.QV4_Glass_DMAGlassVintageAnswer, RuleSections.Bill_Of_Materials, "Glass", "DMA Glass Vintage")) = "Pre 2005") <> False) Then
			sLocalAnswer = "0.375"
			If (FormatAsSingle(rc, fNum1)) Then
				If (FormatAsSingle(sLocalAnswer, fNum2)) Then
					fNum1 = (fNum1 - fNum2)
					rc = SingleToString(fNum1)
				Else
					rc = sLocalAnswer
				End If
			Else
				If (rc.Length = 0) Then
					rc = String.Format(Me.m_sError, "69211", "subtract from")
				End If
			End If
			AddHistoryLogEntryStandardValueRule(69211, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "0.375")
		End If

		Return rc
	End Function
#End Region

#Region "R89377 - Window"
	''' <summary>
	''' Takes a window directly instead of precomputed props and builds its own BOMRule and
	''' attributes. It returns the display name of the current Glass / Glazing Method answer as
	''' text, not a number.
	''' </summary>
	Private Function GetWindowInstructionValue_Case637(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		Dim sRC As String = String.Empty
		Dim oRule As BOMRule

		'Form Local Variables:
		Dim oWindow As WeltaRia.AWindow = SourceWindow
		Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
		Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
		Dim oAttributes As BOMLookupRoutineAttributes
		Dim sLocalAnswer As String = String.Empty

		' The wrapping and grille app are read from the window and attached to the new rule
		' alongside it.
		oWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		oRule = New BOMRule
		oRule.Window = oWindow
		oRule.Wrapping = oWrapping
		oRule.GrilleApp = oGrilleApp

		' Pairs the window with the assembly so the question lookup below is made against this
		' window.
		oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

		If (True) Then
			' No arithmetic follows, so whatever display name comes back, including an empty one,
			' goes straight to the caller.
			sLocalAnswer = Me.GetWindowQuestionCurrentAnswerDisplayName(oAttributes, "Glass", "Glazing Method")
			sRC = sLocalAnswer
			Me.AddHistoryLogEntryVirtualFunctionRule(53150, sRC, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "Get Question Current Answer Display Name (Window)", New String() {"Glass", "Glazing Method"})
		End If

		Return sRC
	End Function
#End Region

End Class
