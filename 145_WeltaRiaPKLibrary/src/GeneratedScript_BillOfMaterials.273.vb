' Works out bill-of-materials instruction values for a window, one entry function per instruction
' case. Each entry function ties a BOMRule to the window, its parent wrapping and its grille app,
' and builds a case-specific window-info object. It then applies rules in a fixed order to one
' running string, so a later rule can override or adjust an earlier one. Cases 240, 671 and 260
' branch on whether the product type contains "Sliding" and pass the running string through helper
' functions that return it, replaced or unchanged. Every rule that fires writes a history log
' entry with its rule number and the resulting value.
Imports WeltaRia.DataLibrary

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

#Region " GetWindowInstructionValue_Case526 "

	''' <summary>
	''' Builds a numeric dimension as a string. Frame Height less 4 is always computed first. For
	''' assemblies 13 and 14 it is replaced by Frame Width, unless iPType is 1 or 39. Example:
	''' assembly 13, iPType 37, Frame Width "30": 30 × 0.666666666 ≈ 20. If the offset lookup gave
	''' 0.5, then 20 − 0.5 − 1.25 + 0.125 = 18.375. For any other assembly the result is just Frame
	''' Height less 4.
	''' </summary>
	Private Function GetWindowInstructionValue_Case526( _
	 ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) _
	 As String

		Dim OWindowInfo As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV526
		Dim lookupAttribs As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
		Dim CurrentRule As NonCS_BillOfMaterials.BOMRule

		Dim ReturnString As String = String.Empty
		Dim srcWindow As WeltaRia.AWindow = SourceWindow
		Dim oOwnerWrapping As WeltaRia.MIREVELWrapping = Nothing
		Dim oOwnerGrilleApp As WeltaRia.AGrilleApp = Nothing
		' SourceWindow must not be Nothing, because its members are read here before any rule
		' runs.
		oOwnerWrapping = srcWindow.ParentWrapping
		oOwnerGrilleApp = srcWindow.Grilleapp
		' One rule object carries the window context for every CSRuleVariableValue call in this
		' case. SetMainProperties later retargets it for each individual rule.
		CurrentRule = New NonCS_BillOfMaterials.BOMRule
		CurrentRule.Window = srcWindow
		CurrentRule.Wrapping = oOwnerWrapping
		CurrentRule.GrilleApp = oOwnerGrilleApp

		'Declare the lookup and fill it in such that our intial lookup table matches the FDF...
		Dim changeToValue As String = String.Empty
		' newValue and multValue are scratch operands reused by every add, subtract and multiply
		' step below. No value carries over between steps except through ReturnString.
		Dim newValue As Single = 0.0F
		Dim multValue As Single = 0.0F

		'Declare our lookup values...
		Dim lookupValue1 As String
		lookupValue1 = ""

		Dim result As Boolean 'result of custom condition

		' The window-info object supplies iPType and the question answers the conditions below
		' test.
		OWindowInfo = New GeneratedScript_BillOfMaterials.WindowInfo_WNAIV526(srcWindow)
		' The lookup attributes bind this window and assembly for the dimension routines and the
		' lookup-table calls.
		lookupAttribs = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

		'There is no check box rule for case: 526
		result = True
		'There is no greater than or less than rule for case: 526

		'###############################################################################
		'# Frame Height -= 4
		'###############################################################################
		If result Then
			' result was set True just above, so this rule always fires. Its value stays only if
			' the Frame Width rule below does not overwrite it.
			changeToValue = DecreaseWindowDimensionValue(lookupAttribs, "Frame Height", "4")
			ReturnString = changeToValue
			AddHistoryLogEntryVirtualFunctionRule(44597, ReturnString, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Set_Text, NonCS_BillOfMaterials.BomHistoryTargets.Argument, "Decrease Dimension Value (Window)", "Frame Height", "4")
		End If

		'###############################################################################
		'# Get(Frame Width)
		'###############################################################################
		result = (AssemblyID = 13 AndAlso OWindowInfo.iPType <> 1 AndAlso OWindowInfo.iPType <> 39) OrElse (AssemblyID = 14 AndAlso OWindowInfo.iPType <> 1 AndAlso OWindowInfo.iPType <> 39)
		' The two halves of the condition differ only in assembly number, so it means assembly 13
		' or 14 with iPType other than 1 and 39. When true, Frame Width replaces the Frame Height
		' value entirely.
		If result Then
			changeToValue = GetWindowDimensionValue(lookupAttribs, "Frame Width")
			ReturnString = changeToValue
			AddHistoryLogEntryVirtualFunctionRule(43468, ReturnString, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Set_Text, NonCS_BillOfMaterials.BomHistoryTargets.Argument, "Get Dimension Value (Window)", "Frame Width")
		End If

		'###############################################################################
		'# Frame Width *= 0.666666666
		'###############################################################################
		'apply a multiply to the value of x
		result = (AssemblyID = 13 AndAlso OWindowInfo.iPType = 37) OrElse (AssemblyID = 14 AndAlso OWindowInfo.iPType = 37)
		If result Then
			changeToValue = "0.666666666"
			' This is the shared arithmetic pattern. If both the running value and the factor
			' parse as Single, they are combined. If only the factor fails to parse, the factor
			' text replaces the result. If the running value is empty, the m_sError template is
			' filled with the rule number and verb. A non-empty but unparsable running value is
			' left as it is.
			If FormatAsSingle(ReturnString, newValue) Then
				If FormatAsSingle(changeToValue, multValue) Then
					' iPType 37 and 38 exclude each other, so at most one multiply applies.
					' Neither type is 1 or 39, so both always scale the Frame Width just read.
					newValue = newValue * multValue
					ReturnString = SingleToString(newValue)
				Else
					ReturnString = changeToValue
				End If
			ElseIf ReturnString.Length = 0 Then
				ReturnString = String.Format(m_sError, "44595", "multiply by")
			End If
			' The history entry is written whether or not parsing succeeded, and it records
			' whatever ReturnString now holds.
			AddHistoryLogEntryStandardValueRule(44595, ReturnString, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Multiply_By, NonCS_BillOfMaterials.BomHistoryTargets.Argument, "0.666666666")
		End If

		'###############################################################################
		'# Frame Width *= .5
		'###############################################################################
		'apply a multiply to the value of x
		result = (AssemblyID = 13 AndAlso OWindowInfo.iPType = 38) OrElse (AssemblyID = 14 AndAlso OWindowInfo.iPType = 38)
		' Example: a Frame Width of "30" with iPType 38 becomes 15.
		If result Then
			changeToValue = ".5"
			If FormatAsSingle(ReturnString, newValue) Then
				If FormatAsSingle(changeToValue, multValue) Then
					newValue = newValue * multValue
					ReturnString = SingleToString(newValue)
				Else
					ReturnString = changeToValue
				End If
			ElseIf ReturnString.Length = 0 Then
				ReturnString = String.Format(m_sError, "44596", "multiply by")
			End If
			AddHistoryLogEntryStandardValueRule(44596, ReturnString, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Multiply_By, NonCS_BillOfMaterials.BomHistoryTargets.Argument, ".5")
		End If

		'###############################################################################
		'# Fold Material Width -= Frame Horizontal Width Offset
		'###############################################################################
		CurrentRule.SetMainProperties(54921, 14, 526, 0, 0, 0)
		' SetMainProperties runs before the assembly test, so the rule object is retargeted to
		' 54921 even for assemblies where this block is skipped.
		If AssemblyID = 13 OrElse AssemblyID = 14 Then
			' The lookup position 281 set here is the same value passed as the last argument to
			' LookupAttribute below.
			CurrentRule.SetLookupProperties(247, 281, "Frame Horizontal Width Offset")
			'Lookup the string by position...
			lookupValue1 = CSRuleVariableValue(CurrentRule, _
			 New RuleVariable("QV2_Frame_FrameThicknessAnswer", RuleVariableTypes.UserControl, OWindowInfo.QV2_Frame_FrameThicknessAnswer, RuleSections.UserDefined, "Frame", "Frame Thickness"))

			' The Frame Thickness answer becomes the lookup key, and the looked-up value is the
			' offset to subtract. The DirectCast needs Me to be a WeltaRia.VSAPKLibrary at run
			' time, or it throws InvalidCastException.
			changeToValue = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupAttribute(lookupValue1, String.Empty, String.Empty, "281")
			If FormatAsSingle(ReturnString, newValue) Then
				If FormatAsSingle(changeToValue, multValue) Then
					' If the looked-up text is not numeric, the else branch replaces the running
					' value with that text. The 1.25 step below then leaves that text unchanged.
					newValue = newValue - multValue
					ReturnString = SingleToString(newValue)
				Else
					ReturnString = changeToValue
				End If
			ElseIf ReturnString.Length = 0 Then
				ReturnString = String.Format(m_sError, "54921", "subtract from")
			End If
			AddHistoryLogEntryLookupTableRule(54921, ReturnString, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Subtract_From, NonCS_BillOfMaterials.BomHistoryTargets.Argument, "Frame Horizontal Width Offset")

			'###############################################################################
			'# Fold Material Width -= 1.25
			'###############################################################################
			'This is a simple subtract rangeless condition... so we apply it!
			changeToValue = "1.25"
			' Being nested in the same assembly 13/14 block, the 1.25 subtraction always follows
			' the offset subtraction. Example: 20 − 0.5 = 19.5, then 19.5 − 1.25 = 18.25.
			If FormatAsSingle(ReturnString, newValue) Then
				If FormatAsSingle(changeToValue, multValue) Then
					newValue = newValue - multValue
					ReturnString = SingleToString(newValue)
				Else
					ReturnString = changeToValue
				End If
			ElseIf ReturnString.Length = 0 Then
				ReturnString = String.Format(m_sError, "56277", "subtract from")
			End If
			AddHistoryLogEntryStandardValueRule(56277, ReturnString, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Subtract_From, NonCS_BillOfMaterials.BomHistoryTargets.Argument, "1.25")
		End If

		'###############################################################################
		'# Fold Material Width += .125
		'###############################################################################
		'If the result is true then exectue RULE
		If AssemblyID = 13 Then
			'This is a simple add rangeless condition... so we apply it!
			changeToValue = ".125"
			' Only assembly 13 gets the extra 0.125. Continuing the example, 18.25 becomes 18.375
			' for assembly 13, while assembly 14 keeps 18.25.
			If FormatAsSingle(ReturnString, newValue) Then
				If FormatAsSingle(changeToValue, multValue) Then
					newValue = newValue + multValue
					ReturnString = SingleToString(newValue)
				Else
					ReturnString = changeToValue
				End If
			ElseIf ReturnString.Length = 0 Then
				ReturnString = String.Format(m_sError, "59326", "add to")
			End If
			AddHistoryLogEntryStandardValueRule(59326, ReturnString, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Add_To, NonCS_BillOfMaterials.BomHistoryTargets.Argument, ".125")
		End If

		' For assemblies other than 13 and 14 no later rule touched the value, so this is the
		' adjusted Frame Height.
		Return ReturnString

	End Function
#End Region

#Region " GetWindowInstructionValue_Case240 "

	''' <summary>
	''' Chooses between two rule sets by whether sBasePType contains "Sliding", ignoring case. The
	''' two conditions are exact complements, so exactly one helper runs. A null or empty base type
	''' goes to the non-sliding branch, and "SLIDING door" counts as sliding.
	''' </summary>
	Private Function GetWindowInstructionValue_Case240( _
	 ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) _
	 As String

		Dim OWindowInfo As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV240
		Dim CurrentRule As NonCS_BillOfMaterials.BOMRule

		Dim ReturnString As String = String.Empty
		Dim srcWindow As WeltaRia.AWindow = SourceWindow
		Dim oOwnerWrapping As WeltaRia.MIREVELWrapping = Nothing
		Dim oOwnerGrilleApp As WeltaRia.AGrilleApp = Nothing
		oOwnerWrapping = srcWindow.ParentWrapping
		oOwnerGrilleApp = srcWindow.Grilleapp
		' The single rule object is passed into the helpers and shared by them. Each
		' SetMainProperties call inside them retargets it before its variables are read.
		CurrentRule = New NonCS_BillOfMaterials.BOMRule
		CurrentRule.Window = srcWindow
		CurrentRule.Wrapping = oOwnerWrapping
		CurrentRule.GrilleApp = oOwnerGrilleApp

		Dim result As Boolean 'result of custom condition

		OWindowInfo = New GeneratedScript_BillOfMaterials.WindowInfo_WNAIV240(srcWindow)

		result = (String.IsNullOrEmpty(OWindowInfo.sBasePType) OrElse OWindowInfo.sBasePType.IndexOf("Sliding", System.StringComparison.InvariantCultureIgnoreCase) < 0)
		If result Then
			' The helper receives the still-empty ReturnString and returns either a looked-up
			' value or that empty string.
			ReturnString = GetWindowInstructionValue_Case240_R66788(AssemblyID, InstructionID, ReturnString, CurrentRule, OWindowInfo)
		End If

		result = (Not String.IsNullOrEmpty(OWindowInfo.sBasePType) AndAlso OWindowInfo.sBasePType.IndexOf("Sliding", System.StringComparison.InvariantCultureIgnoreCase) >= 0)
		If result Then
			ReturnString = GetWindowInstructionValue_Case240_R68787(AssemblyID, InstructionID, ReturnString, CurrentRule, OWindowInfo)
		End If

		Return ReturnString

	End Function

	''' <summary>
	''' Non-sliding screen operation. Assembly 24 reads lookup position 411 for Screen 1, and
	''' assembly 39 reads 412 for Screen 2. Any other assembly gets rc back unchanged. The two
	''' assembly tests exclude each other, so at most one lookup happens.
	''' </summary>
	Private Function GetWindowInstructionValue_Case240_R66788( _
	 ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
	 ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV240) As String

		'Declare our lookup values...
		Dim lookupValue As String
		Dim retValue As String = String.Empty

		lookupValue = ""

		'There is no check box rule for case: 240

		'There is no greater than or less than rule for case: 240

		'###############################################################################
		'# Screen 1 Operation = VARIES
		'###############################################################################
		oRule.SetMainProperties(50898, 24, 240, 0, 0, 0)
		' SetMainProperties runs for every assembly, but the lookup and log entry happen only for
		' assembly 24.
		If AssemblyID = 24 Then
			oRule.SetLookupProperties(355, 411, "Screen 1 Operation")
			'Lookup the string by position...
			lookupValue = CSRuleVariableValue(oRule, _
			 New RuleVariable("QV2_UnitType_OperationVentingAnswer", RuleVariableTypes.UserControl, winProps.QV2_UnitType_OperationVentingAnswer, RuleSections.UserDefined, "Unit Type", "Operation / Venting"))

			' The lookup result is taken as text with no numeric parsing. Whatever it returns,
			' empty included, becomes the value.
			retValue = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupAttribute(lookupValue, String.Empty, String.Empty, "411")
			rc = retValue
			AddHistoryLogEntryLookupTableRule( _
				50898, rc, AssemblyID, InstructionID, _
				-1, -1, NonCS_BillOfMaterials.BomHistoryActions.Set_Text, NonCS_BillOfMaterials.BomHistoryTargets.Argument, "Screen 1 Operation")
		End If

		'###############################################################################
		'# Screen 2 Operation = VARIES
		'###############################################################################
		oRule.SetMainProperties(55441, 39, 240, 0, 0, 0)
		' This block is skipped for assembly 24, so the Screen 1 value found above is never
		' overwritten.
		If AssemblyID = 39 Then
			oRule.SetLookupProperties(356, 412, "Screen 2 Operation")
			'Lookup the string by position...
			lookupValue = CSRuleVariableValue(oRule, _
			 New RuleVariable("QV2_UnitType_OperationVentingAnswer", RuleVariableTypes.UserControl, winProps.QV2_UnitType_OperationVentingAnswer, RuleSections.UserDefined, "Unit Type", "Operation / Venting"))

			retValue = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupAttribute(lookupValue, String.Empty, String.Empty, "412")
			rc = retValue
			AddHistoryLogEntryLookupTableRule( _
				55441, rc, AssemblyID, InstructionID, _
				-1, -1, NonCS_BillOfMaterials.BomHistoryActions.Set_Text, NonCS_BillOfMaterials.BomHistoryTargets.Argument, "Screen 2 Operation")
		End If

		Return rc

	End Function

	''' <summary>
	''' Sliding screen side. LEFT, then RIGHT, are tested in order, and each match overwrites rc, so
	''' RIGHT wins if both fire. Base type 25 is then passed to a three-panel helper that can
	''' override again. If nothing fires, the caller's rc is returned.
	''' </summary>
	Private Function GetWindowInstructionValue_Case240_R68787( _
	 ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
	 ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV240) As String

		Dim retValue As String = String.Empty

		'There is no check box rule for case: 68787

		'There is no greater than or less than rule for case: 68787

		'###############################################################################
		'# Screen Side = LEFT
		'###############################################################################
		oRule.SetMainProperties(68785, 0, 240, 0, 0, 0)
		' LEFT fires for base type 24 with a left operating panel answer, for assembly 39 on base
		' type 26, or for a Screen Side answer of "Left". OrElse skips the later
		' CSRuleVariableValue calls once an earlier term is true.
		Dim result As Boolean = ((winProps.iBasePType = 24 AndAlso CSRuleVariableValue(oRule, _
		 New RuleVariable("QV3_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UserControl, winProps.QV3_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Standard, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)") OrElse (AssemblyID = 39 AndAlso winProps.iBasePType = 26) OrElse CSRuleVariableValue(oRule, _
		 New RuleVariable("QV5_Screen_ScreenSideAnswer", RuleVariableTypes.UserControl, winProps.QV5_Screen_ScreenSideAnswer, RuleSections.Standard, "Screen", "Screen Side")) = "Left")
		If result Then

			retValue = "LEFT"
			rc = retValue
			AddHistoryLogEntryStandardValueRule(68785, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Set_Text, NonCS_BillOfMaterials.BomHistoryTargets.Argument, "LEFT")

		End If

		'###############################################################################
		'# Screen Side = RIGHT
		'###############################################################################
		oRule.SetMainProperties(68786, 0, 240, 0, 0, 0)
		' This mirrors LEFT, but assembly 24 on base type 26 gives RIGHT, while assembly 39 on the
		' same type gave LEFT. Example: base type 26 yields LEFT on assembly 39 and RIGHT on
		' assembly 24.
		Dim result1 As Boolean = ((winProps.iBasePType = 24 AndAlso CSRuleVariableValue(oRule, _
		 New RuleVariable("QV3_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UserControl, winProps.QV3_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Standard, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)") OrElse (AssemblyID = 24 AndAlso winProps.iBasePType = 26) OrElse CSRuleVariableValue(oRule, _
		 New RuleVariable("QV5_Screen_ScreenSideAnswer", RuleVariableTypes.UserControl, winProps.QV5_Screen_ScreenSideAnswer, RuleSections.Standard, "Screen", "Screen Side")) = "Right")
		If result1 Then

			retValue = "RIGHT"
			rc = retValue
			AddHistoryLogEntryStandardValueRule(68786, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Set_Text, NonCS_BillOfMaterials.BomHistoryTargets.Argument, "RIGHT")

		End If

		' For base type 25, the panel-answer terms above cannot fire, because they need base type
		' 24. Only a Screen Side answer can have set rc before the three-panel helper
		' re-evaluates.
		Dim result2 As Boolean = (winProps.iBasePType = 25)
		If result2 Then

			' rc is passed in so the helper keeps the earlier answer when none of its own rules
			' match.
			rc = GetWindowInstructionValue_Case240_R68813(AssemblyID, InstructionID, rc, oRule, winProps)

		End If

		Return rc

	End Function

	''' <summary>
	''' Screen side for base type 25, using the three-panel operating answers. LEFT is tested before
	''' RIGHT, so RIGHT wins if both fire. If neither fires, the incoming rc is returned unchanged.
	''' </summary>
	Private Function GetWindowInstructionValue_Case240_R68813( _
	 ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
	 ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV240) As String

		Dim retValue As String = String.Empty

		'There is no check box rule for case: 68813

		'There is no greater than or less than rule for case: 68813

		'###############################################################################
		'# Screen Side = LEFT
		'###############################################################################
		oRule.SetMainProperties(68811, 0, 240, 0, 0, 0)
		' LEFT fires for assembly 24 with a left 3-lite panel or "Left & Right Operating Panels",
		' or for any assembly whose Screen Side is "Left".
		Dim result As Boolean = ((AssemblyID = 24 AndAlso CSRuleVariableValue(oRule, _
		 New RuleVariable("QV3_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UserControl, winProps.QV3_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Standard, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View 3LITE)") OrElse (AssemblyID = 24 AndAlso CSRuleVariableValue(oRule, _
		 New RuleVariable("QV3_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UserControl, winProps.QV3_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Standard, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels") OrElse CSRuleVariableValue(oRule, _
		 New RuleVariable("QV5_Screen_ScreenSideAnswer", RuleVariableTypes.UserControl, winProps.QV5_Screen_ScreenSideAnswer, RuleSections.Standard, "Screen", "Screen Side")) = "Left")
		If result Then

			retValue = "LEFT"
			rc = retValue
			AddHistoryLogEntryStandardValueRule(68811, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Set_Text, NonCS_BillOfMaterials.BomHistoryTargets.Argument, "LEFT")

		End If

		'###############################################################################
		'# Screen Side = RIGHT
		'###############################################################################
		oRule.SetMainProperties(68812, 0, 240, 0, 0, 0)
		' "Left & Right Operating Panels" gives RIGHT only on assembly 39. Assembly 24 with that
		' answer matched LEFT above, so the two assemblies get opposite sides. "Center Panel
		' Operating Right" on assembly 24 also gives RIGHT.
		Dim result1 As Boolean = ((AssemblyID = 24 AndAlso CSRuleVariableValue(oRule, _
		 New RuleVariable("QV3_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UserControl, winProps.QV3_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Standard, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View 3LITE)") OrElse (AssemblyID = 39 AndAlso CSRuleVariableValue(oRule, _
		 New RuleVariable("QV3_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UserControl, winProps.QV3_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Standard, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels") OrElse (AssemblyID = 24 AndAlso CSRuleVariableValue(oRule, _
		 New RuleVariable("QV3_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.UserControl, winProps.QV3_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Standard, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right") OrElse CSRuleVariableValue(oRule, _
		 New RuleVariable("QV5_Screen_ScreenSideAnswer", RuleVariableTypes.UserControl, winProps.QV5_Screen_ScreenSideAnswer, RuleSections.Standard, "Screen", "Screen Side")) = "Right")
		If result1 Then

			retValue = "RIGHT"
			rc = retValue
			AddHistoryLogEntryStandardValueRule(68812, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Set_Text, NonCS_BillOfMaterials.BomHistoryTargets.Argument, "RIGHT")

		End If

		' A Screen Side of "Left" or "Right" fires regardless of assembly or panel answer.
		Return rc

	End Function

#End Region

#Region " GetWindowInstructionValue_Case671 "

	''' <summary>
	''' Like case 240, but it splits on sPType rather than sBasePType. The lookup attributes are
	''' passed on because the non-sliding helper evaluates custom conditions with them.
	''' </summary>
	Private Function GetWindowInstructionValue_Case671( _
	 ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) _
	 As String

		Dim OWindowInfo As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV671
		Dim lookupAttribs As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
		Dim CurrentRule As NonCS_BillOfMaterials.BOMRule

		Dim ReturnString As String = String.Empty
		Dim srcWindow As WeltaRia.AWindow = SourceWindow
		Dim oOwnerWrapping As WeltaRia.MIREVELWrapping = Nothing
		Dim oOwnerGrilleApp As WeltaRia.AGrilleApp = Nothing
		oOwnerWrapping = srcWindow.ParentWrapping
		oOwnerGrilleApp = srcWindow.Grilleapp
		CurrentRule = New NonCS_BillOfMaterials.BOMRule
		CurrentRule.Window = srcWindow
		CurrentRule.Wrapping = oOwnerWrapping
		CurrentRule.GrilleApp = oOwnerGrilleApp

		Dim result As Boolean 'result of custom condition
		Dim result1 As Boolean 'result of custom condition


		OWindowInfo = New GeneratedScript_BillOfMaterials.WindowInfo_WNAIV671(srcWindow)
		lookupAttribs = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

		'There is no check box rule for case: 671

		'There is no greater than or less than rule for case: 671

		result = (String.IsNullOrEmpty(OWindowInfo.sPType) OrElse OWindowInfo.sPType.IndexOf("Sliding", System.StringComparison.InvariantCultureIgnoreCase) < 0)
		If result Then
			' Exactly one of the two helpers runs, since result and result1 are complementary
			' tests on the same string.
			ReturnString = GetWindowInstructionValue_Case671_R83940(AssemblyID, InstructionID, ReturnString, CurrentRule, OWindowInfo, lookupAttribs)
		End If

		result1 = (Not String.IsNullOrEmpty(OWindowInfo.sPType) AndAlso OWindowInfo.sPType.IndexOf("Sliding", System.StringComparison.InvariantCultureIgnoreCase) >= 0)
		If result1 Then
			ReturnString = GetWindowInstructionValue_Case671_R83942(AssemblyID, InstructionID, ReturnString, CurrentRule, OWindowInfo, lookupAttribs)
		End If

		Return ReturnString

	End Function

	''' <summary>
	''' Non-sliding screen side from swing orientation plus two custom conditions. Inswing uses
	''' AcI240Cl for LEFT and AcI240Cr for RIGHT, and Outswing swaps them. RIGHT is tested second,
	''' so it wins if both conditions hold.
	''' </summary>
	Private Function GetWindowInstructionValue_Case671_R83940( _
	 ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
	 ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV671, _
	 ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

		Dim retValue As String = String.Empty

		'There is no check box rule for case: 83940


		'There is no greater than or less than rule for case: 83940

		'###############################################################################
		'# ScreenSide = LEFT
		'###############################################################################
		oRule.SetMainProperties(57363, 0, 671, 0, 0, 0)
		' SetMainProperties just above retargets the rule so that this swing-orientation read
		' belongs to rule 57363.
		Dim result As Boolean = (CSRuleVariableValue(oRule, _
		 New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.UserControl, winProps.QV2_UnitType_SwingOrientationAnswer, RuleSections.Standard, "Unit Type", "Swing Orientation")) = "Inswing")
		If result Then
			' Custom-condition results are cached on winProps. The NotSet flag clears after the
			' first evaluation, so each condition runs at most once per window-info object, even
			' though both the LEFT and RIGHT rules use it.
			If winProps.CFNotSet_AcI240Cl Then
				winProps.CF_AcI240Cl = CustomCondition("AcI240Cl", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_AcI240Cl = False
			End If
			result = winProps.CF_AcI240Cl
		End If
		' This branch is reached when the swing is not Inswing, or when it is Inswing but the
		' condition failed. In the second case the Outswing comparison is false, so result stays
		' False.
		If Not result Then
			result = (CSRuleVariableValue(oRule, _
			 New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.UserControl, winProps.QV2_UnitType_SwingOrientationAnswer, RuleSections.Standard, "Unit Type", "Swing Orientation")) = "Outswing")
			If result Then
				If winProps.CFNotSet_AcI240Cr Then
					winProps.CF_AcI240Cr = CustomCondition("AcI240Cr", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_AcI240Cr = False
				End If
				result = winProps.CF_AcI240Cr
			End If
		End If
		If result Then

			retValue = "LEFT"
			rc = retValue
			AddHistoryLogEntryStandardValueRule(57363, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Set_Text, NonCS_BillOfMaterials.BomHistoryTargets.Argument, "LEFT")

		End If

		'###############################################################################
		'# ScreenSide = RIGHT
		'###############################################################################
		oRule.SetMainProperties(57364, 0, 671, 0, 0, 0)
		' This reads the same swing answer under rule 57364. The Inswing branch now uses the
		' right-side condition, whose cached value may already exist from the LEFT rule.
		Dim result1 As Boolean = (CSRuleVariableValue(oRule, _
		 New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.UserControl, winProps.QV2_UnitType_SwingOrientationAnswer, RuleSections.Standard, "Unit Type", "Swing Orientation")) = "Inswing")
		If result1 Then
			If winProps.CFNotSet_AcI240Cr Then
				winProps.CF_AcI240Cr = CustomCondition("AcI240Cr", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_AcI240Cr = False
			End If
			result1 = winProps.CF_AcI240Cr
		End If
		' As in the LEFT rule, a failed Inswing condition leads to a false Outswing test, so
		' result1 stays False.
		If Not result1 Then
			result1 = (CSRuleVariableValue(oRule, _
			 New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.UserControl, winProps.QV2_UnitType_SwingOrientationAnswer, RuleSections.Standard, "Unit Type", "Swing Orientation")) = "Outswing")
			If result1 Then
				If winProps.CFNotSet_AcI240Cl Then
					winProps.CF_AcI240Cl = CustomCondition("AcI240Cl", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_AcI240Cl = False
				End If
				result1 = winProps.CF_AcI240Cl
			End If
		End If
		If result1 Then

			retValue = "RIGHT"
			rc = retValue
			AddHistoryLogEntryStandardValueRule(57364, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Set_Text, NonCS_BillOfMaterials.BomHistoryTargets.Argument, "RIGHT")

		End If

		Return rc

	End Function

	''' <summary>
	''' Sliding screen side. INTERIOR is always set first, then EXTERIOR overrides it for the
	''' complete-door case, so one of the two is always returned.
	''' </summary>
	Private Function GetWindowInstructionValue_Case671_R83942( _
	 ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
	 ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV671, _
	 ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

		Dim retValue As String = String.Empty

		'###############################################################################
		'# ScreenSide = INTERIOR
		'###############################################################################
		Dim result As Boolean = True
		' result is always True, so INTERIOR and its log entry are recorded on every call.
		If result Then

			retValue = "INTERIOR"
			rc = retValue
			AddHistoryLogEntryStandardValueRule(83938, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Set_Text, NonCS_BillOfMaterials.BomHistoryTargets.Argument, "INTERIOR")

		End If

		'###############################################################################
		'# ScreenSide = EXTERIOR
		'###############################################################################
		oRule.SetMainProperties(83939, 0, 671, 0, 0, 0)
		' EXTERIOR needs series 18 and the two-panel-set complete door answer. Example: series 18
		' with that answer returns EXTERIOR, while any other series returns INTERIOR.
		Dim result1 As Boolean = (winProps.iSeriesID = 18 AndAlso CSRuleVariableValue(oRule, _
		 New RuleVariable("QV4_Frame_CompleteDoorAnswer", RuleVariableTypes.UserControl, winProps.QV4_Frame_CompleteDoorAnswer, RuleSections.Standard, "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)")
		If result1 Then

			retValue = "EXTERIOR"
			rc = retValue
			AddHistoryLogEntryStandardValueRule(83939, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Set_Text, NonCS_BillOfMaterials.BomHistoryTargets.Argument, "EXTERIOR")

		End If

		' Returns the last value set, which is EXTERIOR or INTERIOR.
		Return rc

	End Function

#End Region

#Region " GetWindowInstructionValue_Case260 "

	''' <summary>
	''' Uses the same setup as case 240, splitting on sBasePType containing "Sliding", ignoring
	''' case. Its helpers also receive the lookup attributes.
	''' </summary>
	Private Function GetWindowInstructionValue_Case260( _
	 ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) _
	 As String

		Dim OWindowInfo As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV260
		Dim lookupAttribs As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
		Dim CurrentRule As NonCS_BillOfMaterials.BOMRule

		Dim ReturnString As String = String.Empty
		Dim srcWindow As WeltaRia.AWindow = SourceWindow
		Dim oOwnerWrapping As WeltaRia.MIREVELWrapping = Nothing
		Dim oOwnerGrilleApp As WeltaRia.AGrilleApp = Nothing
		oOwnerWrapping = srcWindow.ParentWrapping
		oOwnerGrilleApp = srcWindow.Grilleapp
		CurrentRule = New NonCS_BillOfMaterials.BOMRule
		CurrentRule.Window = srcWindow
		CurrentRule.Wrapping = oOwnerWrapping
		CurrentRule.GrilleApp = oOwnerGrilleApp

		Dim result As Boolean 'result of custom condition
		Dim result1 As Boolean 'result of custom condition


		OWindowInfo = New GeneratedScript_BillOfMaterials.WindowInfo_WNAIV260(srcWindow)
		lookupAttribs = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

		'There is no check box rule for case: 260

		'There is no greater than or less than rule for case: 260

		result = (String.IsNullOrEmpty(OWindowInfo.sBasePType) OrElse OWindowInfo.sBasePType.IndexOf("Sliding", System.StringComparison.InvariantCultureIgnoreCase) < 0)
		' A null or empty base type counts as non-sliding. The complementary test below ensures
		' only one helper result is returned.
		If result Then
			ReturnString = GetWindowInstructionValue_Case260_R66778(AssemblyID, InstructionID, ReturnString, CurrentRule, OWindowInfo, lookupAttribs)
		End If

		result1 = (Not String.IsNullOrEmpty(OWindowInfo.sBasePType) AndAlso OWindowInfo.sBasePType.IndexOf("Sliding", System.StringComparison.InvariantCultureIgnoreCase) >= 0)
		If result1 Then
			ReturnString = GetWindowInstructionValue_Case260_R66780(AssemblyID, InstructionID, ReturnString, CurrentRule, OWindowInfo, lookupAttribs)
		End If

		Return ReturnString

	End Function


#End Region


End Class
