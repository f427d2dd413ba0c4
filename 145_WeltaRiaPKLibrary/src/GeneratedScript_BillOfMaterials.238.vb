' Computes the string value of setup-window instructions for a bill of materials, one case routine
' per instruction. Each case routine wraps the source window, its parent wrapping and its grille
' app in a BOMRule, sets a base value of "0", and for some series IDs hands that value to a rule
' routine that adds fixed amounts to it. Rule routines parse the running value with
' FormatAsSingle, add a constant, turn the sum back into text with SingleToString, and log every
' rule that fires through AddHistoryLogEntryStandardValueRule. Custom conditions are cached in
' paired CF_ and CFNotSet_ fields on the window-info object, so each condition is evaluated only
' once for that object.
Option Strict Off
Option Explicit On

Imports WeltaRia
Imports WeltaRia.DataAccessInterface


Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

#Region "Generated History Code Block"

#Region "Generated Setup Window Instruction Value Routines"

	''' <summary>
	''' Adds an amount to rc according to the Hardware "Lock Type" answer: 30 for the two standard
	''' backplate answers, 60 for the Level 40 handle and one-point mortise answers, and 80 for the
	''' two-point mortise. The three blocks run in sequence, and each adds to whatever rc holds
	''' after the blocks before it. For example, rc "0" with "Mortise Two Point" skips the first two
	''' blocks and becomes 0 + 80, returned as the text from SingleToString(80).
	''' </summary>
	Private Function GetWindowInstructionValue_Case1007_R76565(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, _
	ByVal rc As String, ByVal oRule As BOMRule, _
	 ByVal winProps As WindowInfo_WNAIV1007, _
	 ByVal oAttributes As BOMLookupRoutineAttributes) As String

		Dim cValuePre As String = String.Empty
		Dim fValuePre As Single = 0.0
		Dim fValuePost As Single = 0.0

		' The rule number set here, 76564, is the same number used in this block's error text and
		' history entry. Each later block sets its own number in the same way.
		oRule.SetMainProperties(76564, 0, 1007, 0, 0, 0)

		' RULE 4 - Call Frames Diagonal - Rule #76564
		If CSRuleVariableValue(oRule, _
		 New RuleVariable("QV10_Hardware_LockTypeAnswer", RuleVariableTypes.rvtQV10Answer, winProps.QV10_Hardware_LockTypeAnswer, RuleSections.rsHardware, "Hardware", "Lock Type")) = "Standard w/ Regular Backplate" _
		OrElse CSRuleVariableValue(oRule, _
		 New RuleVariable("QV10_Hardware_LockTypeAnswer", RuleVariableTypes.rvtQV10Answer, winProps.QV10_Hardware_LockTypeAnswer, RuleSections.rsHardware, "Hardware", "Lock Type")) = "Standard w/ ""D"" Backplate" Then
			cValuePre = "30"
			' If rc and the constant both parse, they are added; "15" becomes 45. If rc parses but
			' the constant does not, rc is replaced by the constant. If rc does not parse, an
			' empty rc becomes the m_sError text built from the rule number and "add to", and any
			' other non-numeric rc is left as it is.
			If FormatAsSingle(rc, fValuePre) Then
				If FormatAsSingle(cValuePre, fValuePost) Then
					fValuePre = fValuePre + fValuePost
					rc = SingleToString(fValuePre)
				Else
					rc = cValuePre
				End If
			Else
				If rc.Length = 0 Then rc = String.Format(m_sError, "76564", "add to")
			End If
			' The history entry is written whether or not the addition succeeded. It records the
			' resulting rc and the amount the rule tried to add.
			AddHistoryLogEntryStandardValueRule(76564, rc, AssemblyID, InstructionID, -1, -1, _
			 BomHistoryActions.bhaStandard, BomHistoryTargets.bhtValue, "30")
		End If

		oRule.SetMainProperties(76566, 0, 1007, 0, 0, 0)

		' Matches three lock-type answers with OrElse, so the call for each later answer is made
		' only when the earlier comparisons fail.
		If CSRuleVariableValue(oRule, _
		 New RuleVariable("QV10_Hardware_LockTypeAnswer", RuleVariableTypes.rvtQV10Answer, winProps.QV10_Hardware_LockTypeAnswer, RuleSections.rsHardware, "Hardware", "Lock Type")) = "Level 40 Handle w/ Regular Backplate" _
		OrElse CSRuleVariableValue(oRule, _
		 New RuleVariable("QV10_Hardware_LockTypeAnswer", RuleVariableTypes.rvtQV10Answer, winProps.QV10_Hardware_LockTypeAnswer, RuleSections.rsHardware, "Hardware", "Lock Type")) = "Level 40 Handle w/ ""D"" Backplate" _
		OrElse CSRuleVariableValue(oRule, _
		 New RuleVariable("QV10_Hardware_LockTypeAnswer", RuleVariableTypes.rvtQV10Answer, winProps.QV10_Hardware_LockTypeAnswer, RuleSections.rsHardware, "Hardware", "Lock Type")) = "Mortise One Point" Then
			cValuePre = "60"
			If FormatAsSingle(rc, fValuePre) Then
				If FormatAsSingle(cValuePre, fValuePost) Then
					fValuePre = fValuePre + fValuePost
					rc = SingleToString(fValuePre)
				Else
					rc = cValuePre
				End If
			Else
				If rc.Length = 0 Then rc = String.Format(m_sError, "76566", "add to")
			End If
			AddHistoryLogEntryStandardValueRule(76566, rc, AssemblyID, InstructionID, -1, -1, _
			 BomHistoryActions.bhaStandard, BomHistoryTargets.bhtValue, "60")
		End If

		oRule.SetMainProperties(76567, 0, 1007, 0, 0, 0)

		' This block matches only the two-point mortise answer.
		If CSRuleVariableValue(oRule, _
		 New RuleVariable("QV10_Hardware_LockTypeAnswer", RuleVariableTypes.rvtQV10Answer, winProps.QV10_Hardware_LockTypeAnswer, RuleSections.rsHardware, "Hardware", "Lock Type")) = "Mortise Two Point" Then
			cValuePre = "80"
			If FormatAsSingle(rc, fValuePre) Then
				If FormatAsSingle(cValuePre, fValuePost) Then
					fValuePre = fValuePre + fValuePost
					rc = SingleToString(fValuePre)
				Else
					rc = cValuePre
				End If
			Else
				If rc.Length = 0 Then rc = String.Format(m_sError, "76567", "add to")
			End If
			AddHistoryLogEntryStandardValueRule(76567, rc, AssemblyID, InstructionID, -1, -1, _
			 BomHistoryActions.bhaStandard, BomHistoryTargets.bhtValue, "80")
		End If

		Return rc
	End Function

	''' <summary>
	''' Adds 45 when the call frame height is 6, 6.8 or 6.10, and separately adds 60 when it is 8.
	''' Each condition is cached on winProps. If both checks hold, the additions stack, so "0"
	''' becomes 105.
	''' </summary>
	Private Function GetWindowInstructionValue_Case1007_R76580(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, _
	ByVal rc As String, ByVal oRule As BOMRule, _
	 ByVal winProps As WindowInfo_WNAIV1007, _
	 ByVal oAttributes As BOMLookupRoutineAttributes) As String

		Dim cValuePre As String = String.Empty
		Dim fValuePre As Single = 0.0
		Dim fValuePost As Single = 0.0

		' RULE 5 - Call Frame Top - Rule #76580
		If winProps.CFNotSet_isCallFrameHeight6 Then
			winProps.CF_isCallFrameHeight6 = CustomCondition("isCallFrameHeight(6)", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameHeight6 = False
		End If
		Dim lRule76579 As Boolean = winProps.CF_isCallFrameHeight6
		' The heights are tried in the order 6, 6.8, 6.10, and checking stops at the first true
		' result. For a 6.8 frame, the 6 condition is evaluated and is false, the 6.8 condition is
		' true, and the 6.10 condition is never evaluated or cached here.
		If Not lRule76579 Then
			If winProps.CFNotSet_isCallFrameHeight68 Then
				winProps.CF_isCallFrameHeight68 = CustomCondition("isCallFrameHeight(6.8)", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_isCallFrameHeight68 = False
			End If
			lRule76579 = winProps.CF_isCallFrameHeight68
		End If
		If Not lRule76579 Then
			If winProps.CFNotSet_isCallFrameHeight610 Then
				winProps.CF_isCallFrameHeight610 = CustomCondition("isCallFrameHeight(6.10)", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_isCallFrameHeight610 = False
			End If
			lRule76579 = winProps.CF_isCallFrameHeight610
		End If
		' Whichever of the three heights matched, the same 45 is added and the history entry is
		' logged under rule 76579.
		If lRule76579 Then
			cValuePre = "45"
			If FormatAsSingle(rc, fValuePre) Then
				If FormatAsSingle(cValuePre, fValuePost) Then
					fValuePre = fValuePre + fValuePost
					rc = SingleToString(fValuePre)
				Else
					rc = cValuePre
				End If
			Else
				If rc.Length = 0 Then rc = String.Format(m_sError, "76579", "add to")
			End If
			AddHistoryLogEntryStandardValueRule(76579, rc, AssemblyID, InstructionID, -1, -1, _
			 BomHistoryActions.bhaStandard, BomHistoryTargets.bhtValue, "45")

		End If
		' This check runs whatever the result of the 6 / 6.8 / 6.10 group was, so its 60 is added
		' on top of any amount that group already added.
		If winProps.CFNotSet_isCallFrameHeight8 Then
			winProps.CF_isCallFrameHeight8 = CustomCondition("isCallFrameHeight(8)", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameHeight8 = False
		End If
		If winProps.CF_isCallFrameHeight8 Then
			cValuePre = "60"
			If FormatAsSingle(rc, fValuePre) Then
				If FormatAsSingle(cValuePre, fValuePost) Then
					fValuePre = fValuePre + fValuePost
					rc = SingleToString(fValuePre)
				Else
					rc = cValuePre
				End If
			Else
				If rc.Length = 0 Then rc = String.Format(m_sError, "76581", "add to")
			End If
			AddHistoryLogEntryStandardValueRule(76581, rc, AssemblyID, InstructionID, -1, -1, _
			 BomHistoryActions.bhaStandard, BomHistoryTargets.bhtValue, "60")
		End If

		Return rc
	End Function

	''' <summary>
	''' Always returns "0". The setup block always fires because its flag is the constant True, and
	''' it is logged as a set-value action rather than an addition.
	''' </summary>
	Private Function GetWindowInstructionValue_Case1032(ByVal SourceWindow As AWindow, _
	ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		Dim cRetValue As String = String.Empty
		Dim pwin As AWindow = SourceWindow
		Dim pwrap As MIREVELWrapping = Nothing
		Dim pga As AGrilleApp = Nothing
		pwrap = pwin.ParentWrapping
		pga = pwin.Grilleapp
		Dim oGroupRule As New BOMRule()
		oGroupRule.Window = pwin
		oGroupRule.Wrapping = pwrap
		oGroupRule.GrilleApp = pga
		Dim cValuePre As String = String.Empty
		' RULE 6 - Prehung - Rule #76684
		Dim lPrehung As Boolean = True
		' lPrehung is assigned True just above, so this branch always runs and cRetValue becomes
		' "0".
		If lPrehung Then
			cValuePre = "0"
			cRetValue = cValuePre
			AddHistoryLogEntryStandardValueRule(76684, cRetValue, AssemblyID, InstructionID, -1, -1, _
			 BomHistoryActions.bhaSetValue, BomHistoryTargets.bhtValue, "0")
		End If

		Return cRetValue
	End Function

	''' <summary>
	''' Follows the same pattern as the routine above. The result is always "0", logged under rule
	''' 76306 as a set-value action.
	''' </summary>
	Private Function GetWindowInstructionValue_Case1019(ByVal SourceWindow As AWindow, _
	ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		Dim cRetValue As String = String.Empty
		Dim pwin As AWindow = SourceWindow
		Dim pwrap As MIREVELWrapping = Nothing
		Dim pga As AGrilleApp = Nothing
		pwrap = pwin.ParentWrapping
		pga = pwin.Grilleapp
		Dim oGroupRule As New BOMRule()
		oGroupRule.Window = pwin
		oGroupRule.Wrapping = pwrap
		oGroupRule.GrilleApp = pga
		Dim cValuePre As String = String.Empty
		' RULE 6 - T-Bar, Double Fin - T-Bar - Rule #76306
		Dim lTBar As Boolean = True
		If lTBar Then
			cValuePre = "0"
			cRetValue = cValuePre
			AddHistoryLogEntryStandardValueRule(76306, cRetValue, AssemblyID, InstructionID, -1, -1, _
			 BomHistoryActions.bhaSetValue, BomHistoryTargets.bhtValue, "0")
		End If

		Return cRetValue
	End Function

	''' <summary>
	''' Sets the base value "0" under rule 76307. For series 5, 4, 21 and 22 it then passes that
	''' value to the robot rule, which may add 175; series 4 on a window that can go on the robot
	''' returns the text for 175. wp1 and oAttributes are built from the same window so that the
	''' rule routine can evaluate and cache its custom condition.
	''' </summary>
	Private Function GetWindowInstructionValue_Case1017(ByVal SourceWindow As AWindow, _
	ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		Dim cRetValue As String = String.Empty
		Dim pwin As AWindow = SourceWindow
		Dim pwrap As MIREVELWrapping = Nothing
		Dim pga As AGrilleApp = Nothing
		pwrap = pwin.ParentWrapping
		pga = pwin.Grilleapp
		Dim oGroupRule As New BOMRule()
		oGroupRule.Window = pwin
		oGroupRule.Wrapping = pwrap
		oGroupRule.GrilleApp = pga
		Dim cValuePre As String = String.Empty
		Dim oAttributes As BOMLookupRoutineAttributes
		Dim wp1 As WindowInfo_WNAIV1017 = New WindowInfo_WNAIV1017(pwin)
		oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
		' RULE 7 - Divider FinT-Bar - Rule #76307
		Dim lRule76307 As Boolean = True
		If lRule76307 Then
			cValuePre = "0"
			cRetValue = cValuePre
			AddHistoryLogEntryStandardValueRule(76307, cRetValue, AssemblyID, InstructionID, -1, -1, _
			 BomHistoryActions.bhaSetValue, BomHistoryTargets.bhtValue, "0")
		End If
		' Only these series IDs reach the addition rule. Every other series returns the base "0"
		' unchanged.
		If wp1.iSeriesID = 5 _
		OrElse wp1.iSeriesID = 4 _
		OrElse wp1.iSeriesID = 21 _
		OrElse wp1.iSeriesID = 22 Then
			cRetValue = GetWindowInstructionValue_Case1017_R76740(AssemblyID, InstructionID, cRetValue, oGroupRule, wp1, oAttributes)
		End If
		Return cRetValue
	End Function

	''' <summary>
	''' Adds 175 when the GetCanGoOnRobot condition is true, logging the addition under rule 76603.
	''' The condition is evaluated through the cache on winProps.
	''' </summary>
	Private Function GetWindowInstructionValue_Case1017_R76740(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, _
	ByVal rc As String, ByVal oRule As BOMRule, _
	 ByVal winProps As WindowInfo_WNAIV1017, _
	 ByVal oAttributes As BOMLookupRoutineAttributes) As String

		Dim cValuePre As String = String.Empty
		Dim fValuePre As Single = 0.0
		Dim fValuePost As Single = 0.0

		' RULE 8 - T-Bar, Single Fin - T-Bar - Rule #76740
		'		RULE 9 - Build B.O.M. T-Bar (Can Go on Robot) - Rule #76603
		If winProps.CFNotSet_GetCanGoOnRobot Then
			winProps.CF_GetCanGoOnRobot = CustomCondition("GetCanGoOnRobot", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_GetCanGoOnRobot = False
		End If
		If winProps.CF_GetCanGoOnRobot Then
			cValuePre = "175"
			If FormatAsSingle(rc, fValuePre) Then
				If FormatAsSingle(cValuePre, fValuePost) Then
					fValuePre = fValuePre + fValuePost
					rc = SingleToString(fValuePre)
				Else
					rc = cValuePre
				End If
			Else
				If rc.Length = 0 Then rc = String.Format(m_sError, "76603", "add to")
			End If
			AddHistoryLogEntryStandardValueRule(76603, rc, AssemblyID, InstructionID, -1, -1, _
			 BomHistoryActions.bhaStandard, BomHistoryTargets.bhtValue, "175")
		End If

		Return rc
	End Function

	''' <summary>
	''' Sets the base value "0" under rule 76308. For nine series IDs it then applies the rule that
	''' adds 240 when the window cannot go on the robot.
	''' </summary>
	Private Function GetWindowInstructionValue_Case1018(ByVal SourceWindow As AWindow, _
	ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		Dim cRetValue As String = String.Empty
		Dim pwin As AWindow = SourceWindow
		Dim pwrap As MIREVELWrapping = Nothing
		Dim pga As AGrilleApp = Nothing
		pwrap = pwin.ParentWrapping
		pga = pwin.Grilleapp
		Dim oGroupRule As New BOMRule()
		oGroupRule.Window = pwin
		oGroupRule.Wrapping = pwrap
		oGroupRule.GrilleApp = pga
		Dim cValuePre As String = String.Empty
		Dim oAttributes As BOMLookupRoutineAttributes
		Dim wp1 As WindowInfo_WNAIV1018 = New WindowInfo_WNAIV1018(pwin)
		oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
		' RULE 10 - Divider DoubleFin-Single Divider - Rule #76308
		Dim lRule76308 As Boolean = True
		If lRule76308 Then
			cValuePre = "0"
			cRetValue = cValuePre
			AddHistoryLogEntryStandardValueRule(76308, cRetValue, AssemblyID, InstructionID, -1, -1, _
			 BomHistoryActions.bhaSetValue, BomHistoryTargets.bhtValue, "0")
		End If
		' This list of series IDs is the same one Case1015 uses below. Case1017 accepts only four
		' of them.
		If wp1.iSeriesID = 5 _
		OrElse wp1.iSeriesID = 4 _
		OrElse wp1.iSeriesID = 2 _
		OrElse wp1.iSeriesID = 19 _
		OrElse wp1.iSeriesID = 6 _
		OrElse wp1.iSeriesID = 21 _
		OrElse wp1.iSeriesID = 22 _
		OrElse wp1.iSeriesID = 23 _
		OrElse wp1.iSeriesID = 24 Then
			cRetValue = GetWindowInstructionValue_Case1018_R76741(AssemblyID, InstructionID, cRetValue, oGroupRule, wp1, oAttributes)
		End If
		Return cRetValue
	End Function

	''' <summary>
	''' Adds 240 only when GetCanGoOnRobot is false, which is the opposite test to the 1017 and 1015
	''' rule routines. So for a given window either this routine or the 1015 one adds its 240, never
	''' both.
	''' </summary>
	Private Function GetWindowInstructionValue_Case1018_R76741(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, _
	ByVal rc As String, ByVal oRule As BOMRule, _
	 ByVal winProps As WindowInfo_WNAIV1018, _
	 ByVal oAttributes As BOMLookupRoutineAttributes) As String

		Dim cValuePre As String = String.Empty
		Dim fValuePre As Single = 0.0
		Dim fValuePost As Single = 0.0

		' RULE 11 - No T-Bar, No Single Fin - no T-Bar - Rule #76741
		'		RULE 12 - Build B.O.M. No T-Bar (Can Go on Robot) - Rule #76620
		If winProps.CFNotSet_GetCanGoOnRobot Then
			winProps.CF_GetCanGoOnRobot = CustomCondition("GetCanGoOnRobot", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_GetCanGoOnRobot = False
		End If
		' The Not reverses the cached condition. A window that can go on the robot keeps the "0"
		' base here.
		If Not winProps.CF_GetCanGoOnRobot Then
			cValuePre = "240"
			If FormatAsSingle(rc, fValuePre) Then
				If FormatAsSingle(cValuePre, fValuePost) Then
					fValuePre = fValuePre + fValuePost
					rc = SingleToString(fValuePre)
				Else
					rc = cValuePre
				End If
			Else
				If rc.Length = 0 Then rc = String.Format(m_sError, "76620", "add to")
			End If
			AddHistoryLogEntryStandardValueRule(76620, rc, AssemblyID, InstructionID, -1, -1, _
			 BomHistoryActions.bhaStandard, BomHistoryTargets.bhtValue, "240")
		End If

		Return rc
	End Function

	''' <summary>
	''' Sets the base value "0" under rule 76309. For the same nine series IDs as Case1018, it then
	''' passes the value to the rule that adds 240 when the window can go on the robot.
	''' </summary>
	Private Function GetWindowInstructionValue_Case1015(ByVal SourceWindow As AWindow, _
	ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		Dim cRetValue As String = String.Empty
		Dim pwin As AWindow = SourceWindow
		Dim pwrap As MIREVELWrapping = Nothing
		Dim pga As AGrilleApp = Nothing
		pwrap = pwin.ParentWrapping
		pga = pwin.Grilleapp
		Dim oGroupRule As New BOMRule()
		oGroupRule.Window = pwin
		oGroupRule.Wrapping = pwrap
		oGroupRule.GrilleApp = pga
		Dim cValuePre As String = String.Empty
		Dim oAttributes As BOMLookupRoutineAttributes
		Dim wp1 As WindowInfo_WNAIV1015 = New WindowInfo_WNAIV1015(pwin)
		oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
		' RULE 13 - Divider FinT-Bar - Rule #76309
		Dim lRule76309 As Boolean = True
		If lRule76309 Then
			cValuePre = "0"
			cRetValue = cValuePre
			AddHistoryLogEntryStandardValueRule(76309, cRetValue, AssemblyID, InstructionID, -1, -1, _
			 BomHistoryActions.bhaSetValue, BomHistoryTargets.bhtValue, "0")
		End If
		If wp1.iSeriesID = 5 _
		OrElse wp1.iSeriesID = 4 _
		OrElse wp1.iSeriesID = 2 _
		OrElse wp1.iSeriesID = 19 _
		OrElse wp1.iSeriesID = 6 _
		OrElse wp1.iSeriesID = 21 _
		OrElse wp1.iSeriesID = 22 _
		OrElse wp1.iSeriesID = 23 _
		OrElse wp1.iSeriesID = 24 Then
			cRetValue = GetWindowInstructionValue_Case1015_R76742(AssemblyID, InstructionID, cRetValue, oGroupRule, wp1, oAttributes)
		End If
		Return cRetValue
	End Function

	''' <summary>
	''' Adds 240 when GetCanGoOnRobot is true, logging the addition under rule 76621. The condition
	''' result comes from the per-object cache, as in the other robot rules.
	''' </summary>
	Private Function GetWindowInstructionValue_Case1015_R76742(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, _
	ByVal rc As String, ByVal oRule As BOMRule, _
	 ByVal winProps As WindowInfo_WNAIV1015, _
	 ByVal oAttributes As BOMLookupRoutineAttributes) As String

		Dim cValuePre As String = String.Empty
		Dim fValuePre As Single = 0.0
		Dim fValuePost As Single = 0.0

		' RULE 14 - T-Bar, Double Fin - T-Bar - Rule #76742
		'		RULE 15 - Build B.O.M. T-Bar (Can Go on Robot) - Rule #76621
		If winProps.CFNotSet_GetCanGoOnRobot Then
			winProps.CF_GetCanGoOnRobot = CustomCondition("GetCanGoOnRobot", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_GetCanGoOnRobot = False
		End If
		If winProps.CF_GetCanGoOnRobot Then
			cValuePre = "240"
			If FormatAsSingle(rc, fValuePre) Then
				If FormatAsSingle(cValuePre, fValuePost) Then
					fValuePre = fValuePre + fValuePost
					rc = SingleToString(fValuePre)
				Else
					rc = cValuePre
				End If
			Else
				If rc.Length = 0 Then rc = String.Format(m_sError, "76621", "add to")
			End If
			AddHistoryLogEntryStandardValueRule(76621, rc, AssemblyID, InstructionID, -1, -1, _
			 BomHistoryActions.bhaStandard, BomHistoryTargets.bhtValue, "240")
		End If

		Return rc
	End Function

	''' <summary>
	''' Sets the base value "0" under rule 76310. Only series 19 and 24 pass it on to
	''' GetWindowInstructionValue_Case1026_R76484 for further rules.
	''' </summary>
	Private Function GetWindowInstructionValue_Case1026(ByVal SourceWindow As AWindow, _
	ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		Dim cRetValue As String = String.Empty
		Dim pwin As AWindow = SourceWindow
		Dim pwrap As MIREVELWrapping = Nothing
		Dim pga As AGrilleApp = Nothing
		pwrap = pwin.ParentWrapping
		pga = pwin.Grilleapp
		Dim oGroupRule As New BOMRule()
		oGroupRule.Window = pwin
		oGroupRule.Wrapping = pwrap
		oGroupRule.GrilleApp = pga
		Dim cValuePre As String = String.Empty
		Dim oAttributes As BOMLookupRoutineAttributes
		Dim wp1 As WindowInfo_WNAIV1026 = New WindowInfo_WNAIV1026(pwin)
		oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
		' RULE 16 - Prehung - Rule #76310
		Dim lRule76310 As Boolean = True
		If lRule76310 Then
			cValuePre = "0"
			cRetValue = cValuePre
			AddHistoryLogEntryStandardValueRule(76310, cRetValue, AssemblyID, InstructionID, -1, -1, _
			 BomHistoryActions.bhaSetValue, BomHistoryTargets.bhtValue, "0")
		End If
		' Every other series ID returns the base "0" without further rules.
		If wp1.iSeriesID = 19 _
		OrElse wp1.iSeriesID = 24 Then
			cRetValue = GetWindowInstructionValue_Case1026_R76484(AssemblyID, InstructionID, cRetValue, oGroupRule, wp1, oAttributes)
		End If
		Return cRetValue
	End Function

#End Region

#End Region

End Class
