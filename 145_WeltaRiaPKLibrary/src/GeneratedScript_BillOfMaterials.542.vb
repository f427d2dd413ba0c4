' Computes a window part value for case 390 by folding a chain of conditional adjustments into a
' running string value, rc, where each rule adds or subtracts either a fixed amount or a
' custom-function result. Each method takes rc in, parses it and the adjustment as Single, writes
' the result back as text, logs the step to the BOM history and returns rc for the next rule.
' Conditions come from cached custom conditions on winProps, product type, series and grille IDs,
' assembly IDs, or questionnaire answers read through CSRuleVariableValue after
' oRule.SetMainProperties has set the rule identity. Some methods only gate and delegate: R73922
' reaches R80420, which passes rc to R80421 and, through R80423, to R80424.
Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

#Region "Generated Window Part Value Functions"
	''' <summary>
	''' Adds a labour amount chosen by call frame width bands, then adjusts for the brickmould type.
	''' Each band is an independent If, so if more than one band condition holds, each adds its own
	''' amount. For example, rc "200" with only the 7-8 band true becomes "1325". The Wood
	''' brickmould rule then subtracts 60 and the PVC capped rule adds 60.
	''' </summary>
	Private Function GetWindowPartValue_Case390_R75851(ByVal AssemblyID As Integer, _
		ByVal PartID As Integer, _
		ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As BOMLookupRoutineAttributes) As String

		' s holds the adjustment text for the current rule; v1 and v2 receive the parsed values of
		' rc and s from FormatAsSingle.
		Dim s As String = String.Empty
		Dim v1, v2 As Single
		v1 = 0
		v2 = 0
		' The CFNotSet flag makes the custom condition run only while the flag is set. The result
		' is stored in CF_isCallFrameWidth07 on winProps and the flag is cleared, so a later check
		' of the same flag on this winProps reuses the stored Boolean instead of calling
		' CustomCondition again.
		If winProps.CFNotSet_isCallFrameWidth07 Then
			winProps.CF_isCallFrameWidth07 = CustomCondition("isCallFrameWidth(0-7)", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameWidth07 = False
		End If
		If winProps.CF_isCallFrameWidth07 Then
			s = "900"
			' There are three outcomes. If rc and s both parse, rc becomes their sum as text. If
			' rc parses but s does not, rc is replaced by s. If rc does not parse, an empty rc
			' becomes the m_sError message for this rule id, while a non-empty non-numeric rc
			' passes through unchanged.
			If FormatAsSingle(rc, v1) Then
				If FormatAsSingle(s, v2) Then
					v1 += v2
					rc = SingleToString(v1)
				Else
					rc = s
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "75850", "add to")
			End If
			' Logged after rc is updated, so the entry carries the resulting value, including an
			' error message or an unchanged non-numeric rc; the last argument records the amount
			' applied.
			AddHistoryLogEntryStandardValueRule(75850, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartValue, "900")
		End If
		If winProps.CFNotSet_isCallFrameWidth78 Then
			winProps.CF_isCallFrameWidth78 = CustomCondition("isCallFrameWidth(7-8)", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameWidth78 = False
		End If
		If winProps.CF_isCallFrameWidth78 Then
			s = "1125"
			If FormatAsSingle(rc, v1) Then
				If FormatAsSingle(s, v2) Then
					v1 += v2
					rc = SingleToString(v1)
				Else
					rc = s
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "75852", "add to")
			End If
			AddHistoryLogEntryStandardValueRule(75852, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartValue, "1125")
		End If
		If winProps.CFNotSet_isCallFrameWidth89 Then
			winProps.CF_isCallFrameWidth89 = CustomCondition("isCallFrameWidth(8-9)", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameWidth89 = False
		End If
		If winProps.CF_isCallFrameWidth89 Then
			s = "1350"
			If FormatAsSingle(rc, v1) Then
				If FormatAsSingle(s, v2) Then
					v1 += v2
					rc = SingleToString(v1)
				Else
					rc = s
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "75853", "add to")
			End If
			AddHistoryLogEntryStandardValueRule(75853, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartValue, "1350")
		End If
		' Band 9-10 is checked only for Dblh base types and band 0-10 only for Dblv; both share
		' the 1575 addition under rule 75917. A Dblh whose 9-10 condition is false falls into the
		' Dblv branch, which then tests the base type again.
		Dim bCallFrameWidth As Boolean = (winProps.iBasePType = ProductTypes.Dblh)
		If bCallFrameWidth Then
			If winProps.CFNotSet_isCallFrameWidth910 Then
				winProps.CF_isCallFrameWidth910 = CustomCondition("isCallFrameWidth(9-10)", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_isCallFrameWidth910 = False
			End If
			bCallFrameWidth = winProps.CF_isCallFrameWidth910
		End If
		If Not bCallFrameWidth Then
			bCallFrameWidth = (winProps.iBasePType = ProductTypes.Dblv)
			If bCallFrameWidth Then
				If winProps.CFNotSet_isCallFrameWidth010 Then
					winProps.CF_isCallFrameWidth010 = CustomCondition("isCallFrameWidth(0-10)", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_isCallFrameWidth010 = False
				End If
				bCallFrameWidth = winProps.CF_isCallFrameWidth010
			End If
		End If
		If bCallFrameWidth Then
			s = "1575"
			If FormatAsSingle(rc, v1) Then
				If FormatAsSingle(s, v2) Then
					v1 += v2
					rc = SingleToString(v1)
				Else
					rc = s
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "75917", "add to")
			End If
			AddHistoryLogEntryStandardValueRule(75917, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartValue, "1575")
		End If
		If winProps.CFNotSet_isCallFrameWidth1012 Then
			winProps.CF_isCallFrameWidth1012 = CustomCondition("isCallFrameWidth(10-12)", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameWidth1012 = False
		End If
		If winProps.CF_isCallFrameWidth1012 Then
			s = "1800"
			If FormatAsSingle(rc, v1) Then
				If FormatAsSingle(s, v2) Then
					v1 += v2
					rc = SingleToString(v1)
				Else
					rc = s
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "75921", "add to")
			End If
			AddHistoryLogEntryStandardValueRule(75921, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartValue, "1800")
		End If
		' Sets the rule identity on oRule before the questionnaire lookups below; the first
		' argument matches the rule id used in the error text and history entry of the block it
		' guards.
		oRule.SetMainProperties(75885, 0, 0, 390, 0, 0)
		' True when the Brickmould or Nail Fin answer is non-empty and starts with "Wood " in any
		' letter case, or equals the Contour Wood Brickmould 2" answer exactly. That answer needs
		' its own test because it does not begin with "Wood ". The lookup is repeated rather than
		' held in a local.
		If (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV16_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.List, winProps.QV16_Frame_BrickmouldorNailFinAnswer, RuleSections.None, "Frame", "Brickmould or Nail Fin"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV16_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.List, winProps.QV16_Frame_BrickmouldorNailFinAnswer, RuleSections.None, "Frame", "Brickmould or Nail Fin")).StartsWith("Wood ", StringComparison.InvariantCultureIgnoreCase)) OrElse CSRuleVariableValue(oRule, New RuleVariable("QV16_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.List, winProps.QV16_Frame_BrickmouldorNailFinAnswer, RuleSections.None, "Frame", "Brickmould or Nail Fin")) = "Contour Wood Brickmould 2""" Then
			s = "60"
			If FormatAsSingle(rc, v1) Then
				If FormatAsSingle(s, v2) Then
					' This rule subtracts rather than adds, so rc "1000" becomes "940", and the
					' error text reads "subtract from".
					v1 -= v2
					rc = SingleToString(v1)
				Else
					rc = s
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "75885", "subtract from")
			End If
			AddHistoryLogEntryStandardValueRule(75885, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Subtract, BomHistoryTargets.PartValue, "60")
		End If
		oRule.SetMainProperties(75886, 0, 0, 390, 0, 0)
		' Only an exact, case-sensitive match on the PVC capped answer adds 60. That answer fails
		' both tests of the previous rule, so it gets the +60 without the -60.
		If CSRuleVariableValue(oRule, New RuleVariable("QV16_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.List, winProps.QV16_Frame_BrickmouldorNailFinAnswer, RuleSections.None, "Frame", "Brickmould or Nail Fin")) = "Contour PVC Capped Wood Brickmould 2""" Then
			s = "60"
			If FormatAsSingle(rc, v1) Then
				If FormatAsSingle(s, v2) Then
					v1 += v2
					rc = SingleToString(v1)
				Else
					rc = s
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "75886", "add to")
			End If
			AddHistoryLogEntryStandardValueRule(75886, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartValue, "60")
		End If
		Return rc
	End Function

	''' <summary>
	''' Adds 175 when the GetCanGoOnRobot custom condition holds. Then, for the Lift &amp; Slide
	''' Handle lock type, it passes rc to R80420, whose result replaces rc, so any additions made
	''' down that chain stack on top of the 175.
	''' </summary>
	Private Function GetWindowPartValue_Case390_R73922(ByVal AssemblyID As Integer, _
		ByVal PartID As Integer, _
		ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As BOMLookupRoutineAttributes) As String

		Dim s As String = String.Empty
		Dim v1, v2 As Single
		v1 = 0
		v2 = 0
		If winProps.CFNotSet_GetCanGoOnRobot Then
			winProps.CF_GetCanGoOnRobot = CustomCondition("GetCanGoOnRobot", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_GetCanGoOnRobot = False
		End If
		If winProps.CF_GetCanGoOnRobot Then
			s = "175"
			If FormatAsSingle(rc, v1) Then
				If FormatAsSingle(s, v2) Then
					v1 += v2
					rc = SingleToString(v1)
				Else
					rc = s
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "73935", "add to")
			End If
			AddHistoryLogEntryStandardValueRule(73935, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartValue, "175")
		End If
		' Setting rule 80420 gives the lock type lookup its rule context. R80420 then sets 80421
		' on the same oRule, and R80423 sets 80424, so oRule ends up holding the last rule id set
		' down the chain.
		oRule.SetMainProperties(80420, 0, 0, 0, 0, 0)
		If CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockTypeAnswer", RuleVariableTypes.List, winProps.QV22_Hardware_LockTypeAnswer, RuleSections.None, "Hardware", "Lock Type")) = "Lift & Slide Handle" Then
			rc = GetWindowPartValue_Case390_R80420(AssemblyID, _
				PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
		End If
		Return rc
	End Function

	''' <summary>
	''' Holds no amounts of its own and acts only as a gate. Maxt products on assembly 130 with the
	''' left operating panel answer, or on assembly 131 with the right operating panel answer, get
	''' R80421's 4500. Dblh products are then checked separately by R80423, and both checks run in
	''' sequence on the same rc.
	''' </summary>
	Private Function GetWindowPartValue_Case390_R80420(ByVal AssemblyID As Integer, _
	ByVal PartID As Integer, _
	ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		'CD2992 Restricted usage of this part in Operating Panel (Exterior View) Questions


		oRule.SetMainProperties(80421, 0, 0, 0, 0, 0)
		' Each side pairs an assembly id with its matching panel answer, so assembly 130 with the
		' right-panel answer adds nothing here.
		If (AssemblyID = 130 AndAlso winProps.iPType = ProductTypes.Maxt AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV20_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.List, winProps.QV20_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)") OrElse _
			(AssemblyID = 131 AndAlso winProps.iPType = ProductTypes.Maxt AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV20_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.List, winProps.QV20_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)") Then
			rc = GetWindowPartValue_Case390_R80421(AssemblyID, _
			PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
		End If
		' Tested on iPType, not on iBasePType as R75851 does.
		If winProps.iPType = ProductTypes.Dblh Then
			rc = GetWindowPartValue_Case390_R80423(AssemblyID, _
				PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
		End If
		Return rc
	End Function

	''' <summary>
	''' The If True block always adds 4500 under rule 80419, so rc "500" becomes "5000"; the
	''' condition for reaching it lives in R80420.
	''' </summary>
	Private Function GetWindowPartValue_Case390_R80421(ByVal AssemblyID As Integer, _
	ByVal PartID As Integer, _
	ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As BOMLookupRoutineAttributes) As String

		Dim s As String = String.Empty
		Dim v1, v2 As Single
		v1 = 0
		v2 = 0
		If True Then
			s = "4500"
			If FormatAsSingle(rc, v1) Then
				If FormatAsSingle(s, v2) Then
					v1 += v2
					rc = SingleToString(v1)
				Else
					rc = s
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "80419", "add to")
			End If
			AddHistoryLogEntryStandardValueRule(80419, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartValue, "4500")
		End If
		Return rc
	End Function

	''' <summary>
	''' Routes to R80424 when the assembly id and the operating panel answer agree. Assembly 132
	''' matches either center panel answer, 130 matches the left 3LITE answer, 131 matches the right
	''' 3LITE answer, and either 130 or 131 matches Left &amp; Right Operating Panels.
	''' </summary>
	Private Function GetWindowPartValue_Case390_R80423(ByVal AssemblyID As Integer, _
	ByVal PartID As Integer, _
	ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		'CD2992 Restricted usage of this part in Operating Panel (Exterior View) Questions


		oRule.SetMainProperties(80424, 0, 0, 0, 0, 0)
		' OrElse stops at the first true pair, so the answer is looked up again for each pair only
		' until one matches.
		If (AssemblyID = 132 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV20_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.List, winProps.QV20_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left") OrElse _
			(AssemblyID = 132 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV20_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.List, winProps.QV20_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right") OrElse _
			(AssemblyID = 130 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV20_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.List, winProps.QV20_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View 3LITE)") OrElse _
			(AssemblyID = 131 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV20_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.List, winProps.QV20_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View 3LITE)") OrElse _
			(AssemblyID = 130 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV20_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.List, winProps.QV20_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels") OrElse _
			(AssemblyID = 131 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV20_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.List, winProps.QV20_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.None, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels") Then
			rc = GetWindowPartValue_Case390_R80424(AssemblyID, _
			PartID, rc, oRule, gaProps, winProps, wsProps, oAttributes)
		End If
		Return rc
	End Function

	''' <summary>
	''' Makes the same unconditional 4500 addition as R80421 but logs it under rule 80422, so the
	''' history shows which gating path added it.
	''' </summary>
	Private Function GetWindowPartValue_Case390_R80424(ByVal AssemblyID As Integer, _
		ByVal PartID As Integer, _
		ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As BOMLookupRoutineAttributes) As String

		Dim s As String = String.Empty
		Dim v1, v2 As Single
		v1 = 0
		v2 = 0
		If True Then
			s = "4500"
			If FormatAsSingle(rc, v1) Then
				If FormatAsSingle(s, v2) Then
					v1 += v2
					rc = SingleToString(v1)
				Else
					rc = s
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "80422", "add to")
			End If
			AddHistoryLogEntryStandardValueRule(80422, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartValue, "4500")
		End If
		Return rc
	End Function

	''' <summary>
	''' Adds labour for series 19, for the Embossed or Flat door models, and for grille application
	''' types 6 and 7, each independently of the others.
	''' </summary>
	Private Function GetWindowPartValue_Case390_R76168(ByVal AssemblyID As Integer, _
		ByVal PartID As Integer, _
		ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As BOMLookupRoutineAttributes) As String

		Dim s As String = String.Empty
		Dim v1, v2 As Single
		v1 = 0
		v2 = 0
		If winProps.iSeriesID = 19 Then
			s = "600"
			If FormatAsSingle(rc, v1) Then
				If FormatAsSingle(s, v2) Then
					v1 += v2
					rc = SingleToString(v1)
				Else
					rc = s
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "76167", "add to")
			End If
			AddHistoryLogEntryStandardValueRule(76167, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartValue, "600")
		End If
		oRule.SetMainProperties(76219, 0, 0, 390, 0, 0)
		If CSRuleVariableValue(oRule, New RuleVariable("QV8_Garden_DoorModelAnswer", RuleVariableTypes.List, winProps.QV8_Garden_DoorModelAnswer, RuleSections.None, "Garden", "Door Model")) = "Embossed" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_Garden_DoorModelAnswer", RuleVariableTypes.List, winProps.QV8_Garden_DoorModelAnswer, RuleSections.None, "Garden", "Door Model")) = "Flat" Then
			s = "180"
			If FormatAsSingle(rc, v1) Then
				If FormatAsSingle(s, v2) Then
					v1 += v2
					rc = SingleToString(v1)
				Else
					rc = s
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "76219", "add to")
			End If
			AddHistoryLogEntryStandardValueRule(76219, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartValue, "180")
		End If
		If (gaProps.iGAI = 6) OrElse (gaProps.iGAI = 7) Then
			' The amount comes from the GetLabourForSDLGlueing custom value rather than a
			' constant. If it returns non-numeric text while rc is numeric, rc is replaced by that
			' text.
			s = CustomBOMValue("GetLabourForSDLGlueing", New CustomBOMValueParam(oAttributes))
			If FormatAsSingle(rc, v1) Then
				If FormatAsSingle(s, v2) Then
					v1 += v2
					rc = SingleToString(v1)
				Else
					rc = s
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "76221", "add to")
			End If
			' Uses the custom-function variant of the history call, recording the function name
			' instead of a fixed amount, because s is not a constant here.
			AddHistoryLogEntryCustomFunctionRule(76221, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartValue, "GetLabourForSDLGlueing")
		End If
		Return rc
	End Function

	''' <summary>
	''' Builds a total from a fixed base and several conditional additions. The If True block
	''' applies two separate 120 rules, 73898 and 75496, so a numeric rc always gains at least 240.
	''' For example, rc "0" on series 5 with the Assembled answer gives 0 + 240 + 120 + 225 = 585.
	''' </summary>
	Private Function GetWindowPartValue_Case390_R73938(ByVal AssemblyID As Integer, _
		ByVal PartID As Integer, _
		ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As BOMLookupRoutineAttributes) As String

		Dim s As String = String.Empty
		Dim v1, v2 As Single
		v1 = 0
		v2 = 0
		If True Then
			s = "120"
			If FormatAsSingle(rc, v1) Then
				If FormatAsSingle(s, v2) Then
					v1 += v2
					rc = SingleToString(v1)
				Else
					rc = s
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "73898", "add to")
			End If
			AddHistoryLogEntryStandardValueRule(73898, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartValue, "120")
			s = "120"
			If FormatAsSingle(rc, v1) Then
				If FormatAsSingle(s, v2) Then
					v1 += v2
					rc = SingleToString(v1)
				Else
					rc = s
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "75496", "add to")
			End If
			AddHistoryLogEntryStandardValueRule(75496, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartValue, "120")
		End If
		' Series 5/6 and series 2/4/19 are disjoint sets, so at most one of these two series
		' additions applies.
		If winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 6 Then
			s = "120"
			If FormatAsSingle(rc, v1) Then
				If FormatAsSingle(s, v2) Then
					v1 += v2
					rc = SingleToString(v1)
				Else
					rc = s
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "75750", "add to")
			End If
			AddHistoryLogEntryStandardValueRule(75750, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartValue, "120")
		End If
		If winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 Then
			s = "150"
			If FormatAsSingle(rc, v1) Then
				If FormatAsSingle(s, v2) Then
					v1 += v2
					rc = SingleToString(v1)
				Else
					rc = s
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "75756", "add to")
			End If
			AddHistoryLogEntryStandardValueRule(75756, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartValue, "150")
		End If
		oRule.SetMainProperties(73937, 0, 0, 390, 0, 0)
		If CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_AssemblyAnswer", RuleVariableTypes.List, winProps.QV5_UnitType_AssemblyAnswer, RuleSections.None, "Unit Type", "Assembly")) = "Assembled" Then
			s = "225"
			If FormatAsSingle(rc, v1) Then
				If FormatAsSingle(s, v2) Then
					v1 += v2
					rc = SingleToString(v1)
				Else
					rc = s
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "73937", "add to")
			End If
			AddHistoryLogEntryStandardValueRule(73937, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartValue, "225")
		End If
		' A negative call width or call height each adds its own amount; zero and positive values
		' add nothing.
		If winProps.DV25_CallWidthValue < 0 Then
			s = "235"
			If FormatAsSingle(rc, v1) Then
				If FormatAsSingle(s, v2) Then
					v1 += v2
					rc = SingleToString(v1)
				Else
					rc = s
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "75556", "add to")
			End If
			AddHistoryLogEntryStandardValueRule(75556, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartValue, "235")
		End If
		If winProps.DV26_CallHeightValue < 0 Then
			s = "280"
			If FormatAsSingle(rc, v1) Then
				If FormatAsSingle(s, v2) Then
					v1 += v2
					rc = SingleToString(v1)
				Else
					rc = s
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "75558", "add to")
			End If
			AddHistoryLogEntryStandardValueRule(75558, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartValue, "280")
		End If
		Return rc
	End Function

	''' <summary>
	''' Adds 240 for series 2, 4, 5, 6 and 19. Any other series leaves rc as passed in and writes no
	''' history entry.
	''' </summary>
	Private Function GetWindowPartValue_Case390_R76178(ByVal AssemblyID As Integer, _
		ByVal PartID As Integer, _
		ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As BOMLookupRoutineAttributes) As String

		Dim s As String = String.Empty
		Dim v1, v2 As Single
		v1 = 0
		v2 = 0
		If winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 6 Then
			s = "240"
			If FormatAsSingle(rc, v1) Then
				If FormatAsSingle(s, v2) Then
					v1 += v2
					rc = SingleToString(v1)
				Else
					rc = s
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "76177", "add to")
			End If
			AddHistoryLogEntryStandardValueRule(76177, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartValue, "240")
		End If
		Return rc
	End Function
#End Region

End Class
