' Computes string values for window bill-of-materials instructions, either by adjusting a numeric
' running value or by building a part code from the window's properties. Every step that changes
' the value writes a history entry recording the rule number, the action (start, append or
' subtract) and the resulting running value. The Case functions build one BOMRule context from the
' window, its ParentWrapping and its Grilleapp. Before each read of a question answer through
' CSRuleVariableValue, they call SetMainProperties with that step's rule number, so the read is
' tied to the step that uses it. Step order matters: later "start" assignments replace the value,
' and append steps build on whatever came before.
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

#Region "Worksheets"

	'Code for Window Instruction 71702 (WNAI71702) Rule Case 914 (WNAI71702U1914.vb)
	Private Function GetWindowInstructionValue_Case914_R71702(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV914, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		'Rule 71702 inserted
		Dim RuleResult As String = String.Empty
		' LHSSingle receives the parsed running value (rc) and RHSSingle the parsed constant; both
		' are reused by the second block.
		Dim LHSSingle As Single = 0
		Dim RHSSingle As Single = 0
		' Every series except 2, 19, 23 and 24 loses 0.0625. Series 6 is absent from this list but
		' present in the next one, so it gets both subtractions. For rc "10", series 6 gives 10 -
		' 0.0625 = 9.9375, then 9.9375 - 1.0625 = 8.875. Series 2 gives 8.9375, and series 5 gives
		' 9.9375.
		If Not (winProps.iSeriesID = 2 Or winProps.iSeriesID = 19 Or winProps.iSeriesID = 23 Or winProps.iSeriesID = 24) Then
			RuleResult = "0.0625"
			' The subtraction happens only when the incoming rc parses as a number; the result is
			' written back to rc as a string.
			If FormatAsSingle(rc, LHSSingle) Then
				If FormatAsSingle(RuleResult, RHSSingle) Then
					LHSSingle -= RHSSingle
					rc = SingleToString(LHSSingle)
				Else 'Non-number encountered
					' If the constant itself did not parse, the constant replaces the running
					' value instead of being subtracted.
					rc = RuleResult
				End If
			Else 'Non-number encountered (likely null string).
				' A non-numeric rc that is not empty passes through unchanged. Only an empty rc is
				' replaced by the m_sError message, filled in with this rule's number and the
				' verb.
				If rc.Length = 0 Then
					rc = String.Format(m_sError, "71701", "subtract from")
				End If
			End If
			' The log entry is written whether or not the subtraction succeeded, so it records the
			' value rc actually holds afterwards.
			AddHistoryLogEntryStandardValueRule(71701, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtracted, BomHistoryTargets.RunningValue, "0.0625")
		End If
		' This series list overlaps the previous condition only at series 6. Because both blocks
		' operate on the same rc, the second subtraction applies to the result of the first.
		If (winProps.iSeriesID = 2 Or winProps.iSeriesID = 19 Or winProps.iSeriesID = 6 Or winProps.iSeriesID = 23 Or winProps.iSeriesID = 24) Then
			RuleResult = "1.0625"
			If FormatAsSingle(rc, LHSSingle) Then
				If FormatAsSingle(RuleResult, RHSSingle) Then
					LHSSingle -= RHSSingle
					rc = SingleToString(LHSSingle)
				Else 'Non-number encountered
					rc = RuleResult
				End If
			Else 'Non-number encountered (likely null string).
				If rc.Length = 0 Then
					rc = String.Format(m_sError, "71703", "subtract from")
				End If
			End If
			AddHistoryLogEntryStandardValueRule(71703, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtracted, BomHistoryTargets.RunningValue, "1.0625")
		End If

		' Returns the adjusted running value, or the incoming rc untouched when neither condition
		' matched.
		Return rc
	End Function

	'Code for Window Instruction 85244 (WNAI85244) Rule Case 914 (WNAI85244U1914.vb)
	Private Function GetWindowInstructionValue_Case914_R85244(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV914, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		'Rule 85244 inserted
		Dim RuleResult As String = String.Empty
		' These hold the parsed running value and parsed constant for the two subtraction blocks
		' below.
		Dim LHSSingle As Single = 0
		Dim RHSSingle As Single = 0
		' This block always runs and discards the incoming rc. The running value restarts from the
		' "Slider Sash Width" instruction of the current assembly, and the history entry records
		' it as a newly started value under rule 85243.
		If True Then
			RuleResult = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Sash Width")
			rc = RuleResult
			AddHistoryLogEntryVirtualFunctionRule(85243, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NewValueStarted, BomHistoryTargets.RunningValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Slider Sash Width"})
		End If
		' The two series lists in this function do not overlap, so at most one subtraction
		' applies. For a sash width of "30", series 4 gives 25.5 and series 19 gives 23. Series 6
		' is in neither list and keeps 30.
		If (winProps.iSeriesID = 5 Or winProps.iSeriesID = 4 Or winProps.iSeriesID = 21 Or winProps.iSeriesID = 22) Then
			RuleResult = "4.5"
			If FormatAsSingle(rc, LHSSingle) Then
				If FormatAsSingle(RuleResult, RHSSingle) Then
					LHSSingle -= RHSSingle
					rc = SingleToString(LHSSingle)
				Else 'Non-number encountered
					rc = RuleResult
				End If
			Else 'Non-number encountered (likely null string).
				' If the fetched width is empty, it becomes the m_sError message for rule 85245.
				' Any other non-numeric text is kept as is.
				If rc.Length = 0 Then
					rc = String.Format(m_sError, "85245", "subtract from")
				End If
			End If
			AddHistoryLogEntryStandardValueRule(85245, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtracted, BomHistoryTargets.RunningValue, "4.5")
		End If
		If (winProps.iSeriesID = 2 Or winProps.iSeriesID = 19 Or winProps.iSeriesID = 23 Or winProps.iSeriesID = 24) Then
			RuleResult = "7"
			If FormatAsSingle(rc, LHSSingle) Then
				If FormatAsSingle(RuleResult, RHSSingle) Then
					LHSSingle -= RHSSingle
					rc = SingleToString(LHSSingle)
				Else 'Non-number encountered
					rc = RuleResult
				End If
			Else 'Non-number encountered (likely null string).
				' Same empty-value handling as above, but the message carries rule number 85246.
				If rc.Length = 0 Then
					rc = String.Format(m_sError, "85246", "subtract from")
				End If
			End If
			AddHistoryLogEntryStandardValueRule(85246, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtracted, BomHistoryTargets.RunningValue, "7")
		End If

		' The result is the fetched sash width minus the series deduction, or the raw fetched text
		' when it could not be parsed.
		Return rc
	End Function

	'Code for Window Instruction 85631 (WNAI85631) Rule Case 885 (WNAI85631U885.vb)
	'Code for Window Instruction 70491 (WNAI70491) Rule Case 885 (WNAI70491U885.vb)
	'Code for Window Instruction 70492 (WNAI70492) Rule Case 885 (WNAI70492U885.vb)
	'Code for Window Instruction 70493 (WNAI70493) Rule Case 885 (WNAI70493U885.vb)
	'Code for Window Instruction 85240 (WNAI85240) Rule Case 885 (WNAI85240U885.vb)
	'Code for Window Instruction 85242 (WNAI85242) Rule Case 885 (WNAI85242U885.vb)
	'Code for Window Instruction 88247 (WNAI88247) Rule Case 885 (WNAI88247U885.vb)
	Private Function GetWindowInstructionValue_Case885(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		' Builds the rule context from the source window and its related objects. Every
		' CSRuleVariableValue call below reads answers through this one oRule.
		Dim SourceWrapping As MIREVELWrapping = Nothing
		Dim SourceGrilleApp As AGrilleApp = Nothing
		Dim sRuleValue As String = String.Empty
		Dim oRule As BOMRule = Nothing
		Dim oSourceWindow As AWindow = SourceWindow
		SourceWrapping = oSourceWindow.ParentWrapping
		SourceGrilleApp = oSourceWindow.Grilleapp
		'Now that we have actual references to these objects, let's go ahead
		'and create a BOMRule object to use to set the current rule context.
		oRule = New BOMRule
		oRule.Window = oSourceWindow
		oRule.Wrapping = SourceWrapping
		oRule.GrilleApp = SourceGrilleApp

		' sRule holds each step's fragment, and sValue holds the raw base color answer that is
		' passed to the lookup.
		Dim sRule As String = String.Empty
		Dim sValue As String = ""

		Dim winProps As New WindowInfo_WNAIV885(oSourceWindow)
		' The first letter depends on series: R for 4, 5, 21 and 22, or B for 2, 6, 19, 23 and 24.
		' The lists are disjoint. Any other series leaves sRuleValue empty, so the appended pieces
		' then start the code.
		If (winProps.iSeriesID = 5 Or winProps.iSeriesID = 4 Or winProps.iSeriesID = 21 Or winProps.iSeriesID = 22) Then
			sRule = "R"
			sRuleValue = sRule
			AddHistoryLogEntryStandardValueRule(85631, sRuleValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NewValueStarted, BomHistoryTargets.RunningValue, "R")
		End If
		If (winProps.iSeriesID = 2 Or winProps.iSeriesID = 19 Or winProps.iSeriesID = 6 Or winProps.iSeriesID = 23 Or winProps.iSeriesID = 24) Then
			sRule = "B"
			sRuleValue = sRule
			AddHistoryLogEntryStandardValueRule(70491, sRuleValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NewValueStarted, BomHistoryTargets.RunningValue, "B")
		End If
		' This block always runs. It appends "H__" and then the code looked up from the window's
		' base color answer.
		If True Then
			sRule = "H__"
			sRuleValue &= sRule
			AddHistoryLogEntryStandardValueRule(70492, sRuleValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendedStringValue, BomHistoryTargets.RunningValue, "H__")
			' Setting the rule number and lookup properties before reading the answer ties both
			' the read and the lookup to rule 70493.
			oRule.SetMainProperties(70493, 0, 885, 0, 0, 0)
			oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
			sValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Question, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.Sec3_Color, "Base Color", "Base Color"))
			' The attribute argument "450" matches the second value passed to SetLookupProperties.
			' An empty lookup result simply appends nothing.
			sRule = DataAccess.LookupAttribute(sValue, String.Empty, String.Empty, "450")
			sRuleValue &= sRule
			AddHistoryLogEntryLookupTableRule(70493, sRuleValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendedStringValue, BomHistoryTargets.RunningValue, "Slider PVC Base Color Code")
		End If
		oRule.SetMainProperties(85240, 0, 885, 0, 0, 0)
		' Appends P only when the operating-panel answer is one of the two center-panel values.
		' The answer is read twice, once for each comparison.
		If CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Sec2_Constr, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Sec2_Constr, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right" Then
			sRule = "P"
			sRuleValue &= sRule
			AddHistoryLogEntryStandardValueRule(85240, sRuleValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendedStringValue, BomHistoryTargets.RunningValue, "P")
		End If
		oRule.SetMainProperties(85242, 0, 885, 0, 0, 0)
		' This condition is the exact complement of the previous one for the same answer, so
		' exactly one of P or C is appended.
		If CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Sec2_Constr, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Left" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Sec2_Constr, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Right" Then
			sRule = "C"
			sRuleValue &= sRule
			AddHistoryLogEntryStandardValueRule(85242, sRuleValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendedStringValue, BomHistoryTargets.RunningValue, "C")
		End If
		' Always ends the code with "SDC". For example, series 4 with a center-panel answer yields
		' "R" + "H__" + color code + "P" + "SDC".
		If True Then
			sRule = "SDC"
			sRuleValue &= sRule
			AddHistoryLogEntryStandardValueRule(88247, sRuleValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendedStringValue, BomHistoryTargets.RunningValue, "SDC")
		End If

		Return sRuleValue
	End Function

	'Code for Window Instruction 85524 (WNAI85524) Rule Case 883 (WNAI85524U883.vb)
	'Code for Window Instruction 85526 (WNAI85526) Rule Case 883 (WNAI85526U883.vb)
	'Code for Window Instruction 70475 (WNAI70475) Rule Case 883 (WNAI70475U883.vb)
	'Code for Window Instruction 70476 (WNAI70476) Rule Case 883 (WNAI70476U883.vb)
	'Code for Window Instruction 70477 (WNAI70477) Rule Case 883 (WNAI70477U883.vb)
	'Code for Window Instruction 88243 (WNAI88243) Rule Case 883 (WNAI88243U883.vb)
	'Code for Window Instruction 85506 (WNAI85506) Rule Case 883 (WNAI85506U883.vb)
	'Code for Window Instruction 85508 (WNAI85508) Rule Case 883 (WNAI85508U883.vb)
	Private Function GetWindowInstructionValue_Case883(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		' Builds the rule context from the source window and its related objects, shared by every
		' answer read in this function.
		Dim SourceWrapping As MIREVELWrapping = Nothing
		Dim SourceGrilleApp As AGrilleApp = Nothing
		Dim sRuleValue As String = String.Empty
		Dim oRule As BOMRule = Nothing
		Dim oSourceWindow As AWindow = SourceWindow
		SourceWrapping = oSourceWindow.ParentWrapping
		SourceGrilleApp = oSourceWindow.Grilleapp
		'Now that we have actual references to these objects, let's go ahead
		'and create a BOMRule object to use to set the current rule context.
		oRule = New BOMRule
		oRule.Window = oSourceWindow
		oRule.Wrapping = SourceWrapping
		oRule.GrilleApp = SourceGrilleApp

		' sRule holds each step's fragment, and sValue holds the base color answer passed to the
		' lookup.
		Dim sRule As String = String.Empty
		Dim sValue As String = ""

		Dim winProps As New WindowInfo_WNAIV883(oSourceWindow)
		' Patio doors in series 5 or 21 start with S. The next condition sends the same two series
		' to R when the product is not a patio door. Series 4 and 22 always get R, whatever the
		' product type.
		If (winProps.iBasePType = ProductTypes.PatioDoor And winProps.iSeriesID = 5) Or (winProps.iBasePType = ProductTypes.PatioDoor And winProps.iSeriesID = 21) Then
			sRule = "S"
			sRuleValue = sRule
			AddHistoryLogEntryStandardValueRule(85524, sRuleValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NewValueStarted, BomHistoryTargets.RunningValue, "S")
		End If
		If winProps.iSeriesID = 4 Or (winProps.iBasePType <> ProductTypes.PatioDoor And winProps.iSeriesID = 5) Or winProps.iSeriesID = 22 Or (winProps.iBasePType <> ProductTypes.PatioDoor And winProps.iSeriesID = 21) Then
			sRule = "R"
			sRuleValue = sRule
			AddHistoryLogEntryStandardValueRule(85526, sRuleValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NewValueStarted, BomHistoryTargets.RunningValue, "R")
		End If
		' Series 2, 6, 19, 23 and 24 start with B. The S, R and B conditions are mutually
		' exclusive, so at most one first letter is set.
		If (winProps.iSeriesID = 2 Or winProps.iSeriesID = 19 Or winProps.iSeriesID = 6 Or winProps.iSeriesID = 23 Or winProps.iSeriesID = 24) Then
			sRule = "B"
			sRuleValue = sRule
			AddHistoryLogEntryStandardValueRule(70475, sRuleValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NewValueStarted, BomHistoryTargets.RunningValue, "B")
		End If
		' This block always runs. It appends "H__", the base color code and "PSDC" in that order,
		' each logged under its own rule number.
		If True Then
			sRule = "H__"
			sRuleValue &= sRule
			AddHistoryLogEntryStandardValueRule(70476, sRuleValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendedStringValue, BomHistoryTargets.RunningValue, "H__")
			' The rule number and lookup properties are set before reading the color answer, so
			' the lookup is attributed to rule 70477.
			oRule.SetMainProperties(70477, 0, 883, 0, 0, 0)
			oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
			sValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Question, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.Sec3_Color, "Base Color", "Base Color"))
			sRule = DataAccess.LookupAttribute(sValue, String.Empty, String.Empty, "450")
			sRuleValue &= sRule
			AddHistoryLogEntryLookupTableRule(70477, sRuleValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendedStringValue, BomHistoryTargets.RunningValue, "Slider PVC Base Color Code")
			sRule = "PSDC"
			sRuleValue &= sRule
			AddHistoryLogEntryStandardValueRule(88243, sRuleValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendedStringValue, BomHistoryTargets.RunningValue, "PSDC")
		End If
		' Appends "--L" unless the answer is exactly "Center Panel Operating Left". Any other
		' answer, including an empty one, takes this branch.
		oRule.SetMainProperties(85506, 0, 883, 0, 0, 0)
		If CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Sec2_Constr, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Left" Then
			sRule = "--L"
			sRuleValue &= sRule
			AddHistoryLogEntryStandardValueRule(85506, sRuleValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendedStringValue, BomHistoryTargets.RunningValue, "--L")
		End If
		oRule.SetMainProperties(85508, 0, 883, 0, 0, 0)
		' This is the complement of the previous check, so exactly one suffix is added. A patio
		' door in series 21 with that answer yields "S" + "H__" + color code + "PSDC" + "-OXO".
		If CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Sec2_Constr, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left" Then
			sRule = "-OXO"
			sRuleValue &= sRule
			AddHistoryLogEntryStandardValueRule(85508, sRuleValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendedStringValue, BomHistoryTargets.RunningValue, "-OXO")
		End If

		' Returns the assembled code. It begins with "H__" when the series matched none of the
		' first-letter lists.
		Return sRuleValue
	End Function

	'Code for Window Instruction 85528 (WNAI85528) Rule Case 884 (WNAI85528U884.vb)
	'Code for Window Instruction 85529 (WNAI85529) Rule Case 884 (WNAI85529U884.vb)
	'Code for Window Instruction 70483 (WNAI70483) Rule Case 884 (WNAI70483U884.vb)
	'Code for Window Instruction 70484 (WNAI70484) Rule Case 884 (WNAI70484U884.vb)
	'Code for Window Instruction 70485 (WNAI70485) Rule Case 884 (WNAI70485U884.vb)
	'Code for Window Instruction 88245 (WNAI88245) Rule Case 884 (WNAI88245U884.vb)
	'Code for Window Instruction 85509 (WNAI85509) Rule Case 884 (WNAI85509U884.vb)
	'Code for Window Instruction 85511 (WNAI85511) Rule Case 884 (WNAI85511U884.vb)
	Private Function GetWindowInstructionValue_Case884(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		' Builds the rule context from the source window and its related objects, shared by every
		' answer read in this function.
		Dim SourceWrapping As MIREVELWrapping = Nothing
		Dim SourceGrilleApp As AGrilleApp = Nothing
		Dim sRuleValue As String = String.Empty
		Dim oRule As BOMRule = Nothing
		Dim oSourceWindow As AWindow = SourceWindow
		SourceWrapping = oSourceWindow.ParentWrapping
		SourceGrilleApp = oSourceWindow.Grilleapp
		'Now that we have actual references to these objects, let's go ahead
		'and create a BOMRule object to use to set the current rule context.
		oRule = New BOMRule
		oRule.Window = oSourceWindow
		oRule.Wrapping = SourceWrapping
		oRule.GrilleApp = SourceGrilleApp

		' sRule holds each step's fragment, and sValue holds the base color answer passed to the
		' lookup.
		Dim sRule As String = String.Empty
		Dim sValue As String = ""

		' This mirrors the 883 logic, with the same S/R/B series and product-type rules, but the
		' suffix is keyed to the right-hand center panel.
		Dim winProps As New WindowInfo_WNAIV884(oSourceWindow)
		If (winProps.iBasePType = ProductTypes.PatioDoor And winProps.iSeriesID = 5) Or (winProps.iBasePType = ProductTypes.PatioDoor And winProps.iSeriesID = 21) Then
			sRule = "S"
			sRuleValue = sRule
			AddHistoryLogEntryStandardValueRule(85528, sRuleValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NewValueStarted, BomHistoryTargets.RunningValue, "S")
		End If
		If winProps.iSeriesID = 4 Or (winProps.iBasePType <> ProductTypes.PatioDoor And winProps.iSeriesID = 5) Or winProps.iSeriesID = 22 Or (winProps.iBasePType <> ProductTypes.PatioDoor And winProps.iSeriesID = 21) Then
			sRule = "R"
			sRuleValue = sRule
			AddHistoryLogEntryStandardValueRule(85529, sRuleValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NewValueStarted, BomHistoryTargets.RunningValue, "R")
		End If
		If (winProps.iSeriesID = 2 Or winProps.iSeriesID = 19 Or winProps.iSeriesID = 6 Or winProps.iSeriesID = 23 Or winProps.iSeriesID = 24) Then
			sRule = "B"
			sRuleValue = sRule
			AddHistoryLogEntryStandardValueRule(70483, sRuleValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NewValueStarted, BomHistoryTargets.RunningValue, "B")
		End If
		If True Then
			sRule = "H__"
			sRuleValue &= sRule
			AddHistoryLogEntryStandardValueRule(70484, sRuleValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendedStringValue, BomHistoryTargets.RunningValue, "H__")
			' The rule number and lookup properties are set before reading the color answer, so
			' the lookup is attributed to rule 70485.
			oRule.SetMainProperties(70485, 0, 884, 0, 0, 0)
			oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
			sValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Question, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.Sec3_Color, "Base Color", "Base Color"))
			sRule = DataAccess.LookupAttribute(sValue, String.Empty, String.Empty, "450")
			sRuleValue &= sRule
			AddHistoryLogEntryLookupTableRule(70485, sRuleValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendedStringValue, BomHistoryTargets.RunningValue, "Slider PVC Base Color Code")
			sRule = "PSDC"
			sRuleValue &= sRule
			AddHistoryLogEntryStandardValueRule(88245, sRuleValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendedStringValue, BomHistoryTargets.RunningValue, "PSDC")
		End If
		oRule.SetMainProperties(85509, 0, 884, 0, 0, 0)
		' Appends "--R" unless the answer is exactly "Center Panel Operating Right", so a left
		' center panel still gets "--R" here.
		If CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Sec2_Constr, "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Right" Then
			sRule = "--R"
			sRuleValue &= sRule
			AddHistoryLogEntryStandardValueRule(85509, sRuleValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendedStringValue, BomHistoryTargets.RunningValue, "--R")
		End If
		oRule.SetMainProperties(85511, 0, 884, 0, 0, 0)
		' This is the complement of the previous check, so exactly one suffix is added. Series 4
		' with that answer yields "R" + "H__" + color code + "PSDC" + "-OXO".
		If CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Sec2_Constr, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right" Then
			sRule = "-OXO"
			sRuleValue &= sRule
			AddHistoryLogEntryStandardValueRule(85511, sRuleValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendedStringValue, BomHistoryTargets.RunningValue, "-OXO")
		End If

		Return sRuleValue
	End Function

	'Code for Window Instruction 53163 (WNAI53163) Rule Case 642 (WNAI53163U642.vb)
	'Code for Window Instruction 82611 (WNAI82611) Rule Case 642 (WNAI82611U642.vb)
	'Code for Window Instruction 53164 (WNAI53164) Rule Case 642 (WNAI53164U642.vb)
	Private Function GetWindowInstructionValue_Case642(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		' Builds the rule context from the source window and its related objects, used for the
		' three sill type reads below.
		Dim SourceWrapping As MIREVELWrapping = Nothing
		Dim SourceGrilleApp As AGrilleApp = Nothing
		Dim sRuleValue As String = String.Empty
		Dim oRule As BOMRule = Nothing
		Dim oSourceWindow As AWindow = SourceWindow
		SourceWrapping = oSourceWindow.ParentWrapping
		SourceGrilleApp = oSourceWindow.Grilleapp
		'Now that we have actual references to these objects, let's go ahead
		'and create a BOMRule object to use to set the current rule context.
		oRule = New BOMRule
		oRule.Window = oSourceWindow
		oRule.Wrapping = SourceWrapping
		oRule.GrilleApp = SourceGrilleApp

		Dim sRule As String = String.Empty

		' Each check sets its own rule number before reading the sill type answer, so each read is
		' attributed to the rule that tests it.
		Dim winProps As New WindowInfo_WNAIV642(oSourceWindow)
		oRule.SetMainProperties(53163, 0, 642, 0, 0, 0)
		' The three compared answers are different strings, so at most one branch assigns a value.
		If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_SillTypeAnswer, RuleSections.Sec2_Constr, "Frame", "Sill Type")) = "PVC Sill" Then
			sRule = "PVC"
			sRuleValue = sRule
			AddHistoryLogEntryStandardValueRule(53163, sRuleValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NewValueStarted, BomHistoryTargets.RunningValue, "PVC")
		End If
		oRule.SetMainProperties(82611, 0, 642, 0, 0, 0)
		If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_SillTypeAnswer, RuleSections.Sec2_Constr, "Frame", "Sill Type")) = "All PVC Sill" Then
			sRule = "ALL PVC"
			sRuleValue = sRule
			AddHistoryLogEntryStandardValueRule(82611, sRuleValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NewValueStarted, BomHistoryTargets.RunningValue, "ALL PVC")
		End If
		oRule.SetMainProperties(53164, 0, 642, 0, 0, 0)
		If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_SillTypeAnswer, RuleSections.Sec2_Constr, "Frame", "Sill Type")) = "Aluminum Sill" Then
			sRule = "ALUMINUM"
			sRuleValue = sRule
			AddHistoryLogEntryStandardValueRule(53164, sRuleValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NewValueStarted, BomHistoryTargets.RunningValue, "ALUMINUM")
		End If

		' Returns PVC, ALL PVC or ALUMINUM for an exact answer match. Any other answer returns an
		' empty string.
		Return sRuleValue
	End Function

	'Code for Window Instruction 70219 (WNAI70219) Rule Case 866 (WNAI70219U866.vb)
	'Code for Window Instruction 70218 (WNAI70218) Rule Case 866 (WNAI70218U866.vb)
	Private Function GetWindowInstructionValue_Case866(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		' Builds the rule context from the source window and its related objects, used for the two
		' sill extension reads below.
		Dim SourceWrapping As MIREVELWrapping = Nothing
		Dim SourceGrilleApp As AGrilleApp = Nothing
		Dim sRuleValue As String = String.Empty
		Dim oRule As BOMRule = Nothing
		Dim oSourceWindow As AWindow = SourceWindow
		SourceWrapping = oSourceWindow.ParentWrapping
		SourceGrilleApp = oSourceWindow.Grilleapp
		'Now that we have actual references to these objects, let's go ahead
		'and create a BOMRule object to use to set the current rule context.
		oRule = New BOMRule
		oRule.Window = oSourceWindow
		oRule.Wrapping = SourceWrapping
		oRule.GrilleApp = SourceGrilleApp

		Dim sRule As String = String.Empty

		Dim winProps As New WindowInfo_WNAIV866(oSourceWindow)
		oRule.SetMainProperties(70218, 0, 866, 0, 0, 0)
		' The doubled quote inside the literal stands for one quote character in the compared
		' answer text. Only the exact installed wording sets INSTALLED.
		If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_AnodizedSillExtensionAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_AnodizedSillExtensionAnswer, RuleSections.Sec2_Constr, "Frame", "Anodized Sill Extension")) = "1 1/4"" Anodized Sill Extension" Then
			sRule = "INSTALLED"
			sRuleValue = sRule
			AddHistoryLogEntryStandardValueRule(70218, sRuleValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NewValueStarted, BomHistoryTargets.RunningValue, "INSTALLED")
		End If
		oRule.SetMainProperties(70219, 0, 866, 0, 0, 0)
		' The loose variant differs only by its trailing " - Loose", so the two exact comparisons
		' cannot both match.
		If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_AnodizedSillExtensionAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_AnodizedSillExtensionAnswer, RuleSections.Sec2_Constr, "Frame", "Anodized Sill Extension")) = "1 1/4"" Anodized Sill Extension - Loose" Then
			sRule = "LOOSE"
			sRuleValue = sRule
			AddHistoryLogEntryStandardValueRule(70219, sRuleValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NewValueStarted, BomHistoryTargets.RunningValue, "LOOSE")
		End If

		' Returns INSTALLED, LOOSE or an empty string when the answer matches neither wording.
		Return sRuleValue
	End Function

#End Region
#Region "InnerClasses"


#End Region
End Class
