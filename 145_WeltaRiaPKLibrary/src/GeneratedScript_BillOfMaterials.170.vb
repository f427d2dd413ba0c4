' Works out bill-of-materials instruction values for a window from its question answers and from
' other assembly values, and writes a history log entry for each rule applied. The two Case1135
' dispatchers compare the exterior or interior panel glass type answer with fixed strings, and on
' a match call a leaf function that returns the glass colour or pattern text. Each dispatcher
' passes the running result rc into every leaf call and takes back what that call returns. Cases
' 469, 756 and 575 each build a BOMRule and a BOMLookupRoutineAttributes from the source window
' first. They then fetch answers or assembly values and fold fixed numbers into a running subtotal
' one step at a time. oRule.SetMainProperties is called before each rule condition is tested, so
' the condition is evaluated against the properties of that rule.
Imports WeltaRia.Interface
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.DataAccessInterface.DBAccessManager
Imports System.Runtime.InteropServices

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials


#Region " BillOfMaterials - Automated - Case"
	'WeltaRia.PKLibrary.NonCS_BillOfMaterials
	'****************************************************************************************
	' Begin Automated BOM Instruction Value Code
	'****************************************************************************************
	Private Function GetWindowInstructionValue_Case1135_R90539(ByVal AssemblyID As System.Int32, ByVal InstructionID As System.Int32, ByVal rc As System.String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1135, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		' Maps the exterior panel glass type answer to a glass value by testing four rules in a
		' fixed order. If no rule matches, the incoming rc is returned unchanged. A later match
		' would overwrite an earlier one, because each result is assigned back to rc.
		Dim bDo As Boolean
		' The rule id is set before its condition is evaluated, so any lookup or logging inside
		' CSRuleVariableValue is tied to this rule.
		oRule.SetMainProperties(90557)
		bDo = (CSRuleVariableValue(oRule, New RuleVariable("QV4_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.Answer, winProps.QV4_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.None, "Glass", "Exterior Panel Glass Type")) = "Clear")
		If bDo Then
			rc = GetWindowInstructionValue_Case1135_R90557(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
		End If

		' A plain answer and its "Low-E/Argon" variant lead to the same leaf. For example,
		' "Bronze, Low-E/Argon" fails the first test, passes the second, and returns "Bronze".
		oRule.SetMainProperties(90550)
		bDo = (CSRuleVariableValue(oRule, New RuleVariable("QV4_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.Answer, winProps.QV4_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.None, "Glass", "Exterior Panel Glass Type")) = "Bronze")
		If Not bDo Then
			' The second comparison runs only when the first has failed, so this pair acts as an
			' OR of the two answer strings.
			bDo = (CSRuleVariableValue(oRule, New RuleVariable("QV4_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.Answer, winProps.QV4_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.None, "Glass", "Exterior Panel Glass Type")) = "Bronze, Low-E/Argon")
		End If
		If bDo Then
			rc = GetWindowInstructionValue_Case1135_R90550(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
		End If

		oRule.SetMainProperties(90551)
		bDo = (CSRuleVariableValue(oRule, New RuleVariable("QV4_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.Answer, winProps.QV4_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.None, "Glass", "Exterior Panel Glass Type")) = "Grey")
		If Not bDo Then
			bDo = (CSRuleVariableValue(oRule, New RuleVariable("QV4_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.Answer, winProps.QV4_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.None, "Glass", "Exterior Panel Glass Type")) = "Grey, Low-E/Argon")
		End If
		If bDo Then
			rc = GetWindowInstructionValue_Case1135_R90551(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
		End If

		' Only the "Low-E/Argon" form of V-Groove is tested here. A plain "V-Groove" answer
		' matches no rule and leaves rc as it came in.
		oRule.SetMainProperties(90553)
		bDo = (CSRuleVariableValue(oRule, New RuleVariable("QV4_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.Answer, winProps.QV4_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.None, "Glass", "Exterior Panel Glass Type")) = "V-Groove, Low-E/Argon")
		If bDo Then
			rc = GetWindowInstructionValue_Case1135_R90553(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
		End If

		' The final rc becomes the result, so the caller gets either the value from the last
		' matching leaf or its own value passed through.
		GetWindowInstructionValue_Case1135_R90539 = rc
	End Function
	''' <summary>
	''' Leaf for the "Clear" exterior rule. Its condition is fixed to True, so every call returns
	''' "Clear" and logs it under history id 90537, which differs from the rule number in the method
	''' name.
	''' </summary>
	Private Function GetWindowInstructionValue_Case1135_R90557(ByVal AssemblyID As System.Int32, ByVal InstructionID As System.Int32, ByVal rc As System.String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1135, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sSourceWindowValue As System.String = String.Empty
		Dim bDo As Boolean

		' The dispatcher has already tested the condition, so this leaf applies its value without
		' any further check.
		bDo = True
		If bDo Then
			sSourceWindowValue = "Clear"
			' The result leaves through the function-name assignment. rc is passed ByVal, so
			' changing it only affects the local copy that is handed to the history log.
			GetWindowInstructionValue_Case1135_R90557 = sSourceWindowValue
			rc = sSourceWindowValue
			'Add History Log Value
			AddHistoryLogEntryStandardValueRule(90537, rc, AssemblyID, InstructionID, , , BomHistoryActions.AndAlso, BomHistoryTargets.None, "Clear")
		End If

	End Function
	''' <summary>
	''' Returns "Bronze" for both Bronze answers and logs it under history id 90549.
	''' </summary>
	Private Function GetWindowInstructionValue_Case1135_R90550(ByVal AssemblyID As System.Int32, ByVal InstructionID As System.Int32, ByVal rc As System.String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1135, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sSourceWindowValue As System.String = String.Empty
		Dim bDo As Boolean

		bDo = True
		If bDo Then
			sSourceWindowValue = "Bronze"
			GetWindowInstructionValue_Case1135_R90550 = sSourceWindowValue
			rc = sSourceWindowValue
			'Add History Log Value
			AddHistoryLogEntryStandardValueRule(90549, rc, AssemblyID, InstructionID, , , BomHistoryActions.AndAlso, BomHistoryTargets.None, "Bronze")
		End If

	End Function
	''' <summary>
	''' Returns "Grey" for both Grey answers and logs it under history id 90552.
	''' </summary>
	Private Function GetWindowInstructionValue_Case1135_R90551(ByVal AssemblyID As System.Int32, ByVal InstructionID As System.Int32, ByVal rc As System.String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1135, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sSourceWindowValue As System.String = String.Empty
		Dim bDo As Boolean

		bDo = True
		If bDo Then
			sSourceWindowValue = "Grey"
			GetWindowInstructionValue_Case1135_R90551 = sSourceWindowValue
			rc = sSourceWindowValue
			'Add History Log Value
			AddHistoryLogEntryStandardValueRule(90552, rc, AssemblyID, InstructionID, , , BomHistoryActions.AndAlso, BomHistoryTargets.None, "Grey")
		End If

	End Function
	''' <summary>
	''' Returns "V-Groove" with the "Low-E/Argon" suffix dropped, and logs it under history id
	''' 90554.
	''' </summary>
	Private Function GetWindowInstructionValue_Case1135_R90553(ByVal AssemblyID As System.Int32, ByVal InstructionID As System.Int32, ByVal rc As System.String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1135, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sSourceWindowValue As System.String = String.Empty
		Dim bDo As Boolean

		bDo = True
		If bDo Then
			sSourceWindowValue = "V-Groove"
			GetWindowInstructionValue_Case1135_R90553 = sSourceWindowValue
			rc = sSourceWindowValue
			'Add History Log Value
			AddHistoryLogEntryStandardValueRule(90554, rc, AssemblyID, InstructionID, , , BomHistoryActions.AndAlso, BomHistoryTargets.None, "V-Groove")
		End If

	End Function
	''' <summary>
	''' Works the same way as the exterior dispatcher but reads the interior panel glass type
	''' answer. Grey is tested before Bronze here, which is the reverse of the exterior order. An
	''' unmatched answer returns rc unchanged.
	''' </summary>
	Private Function GetWindowInstructionValue_Case1135_R90540(ByVal AssemblyID As System.Int32, ByVal InstructionID As System.Int32, ByVal rc As System.String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1135, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim bDo As Boolean
		oRule.SetMainProperties(90558)
		bDo = (CSRuleVariableValue(oRule, New RuleVariable("QV5_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.Answer, winProps.QV5_Glass_InteriorPanelGlassTypeAnswer, RuleSections.None, "Glass", "Interior Panel Glass Type")) = "Clear")
		If bDo Then
			rc = GetWindowInstructionValue_Case1135_R90558(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
		End If

		oRule.SetMainProperties(90559)
		bDo = (CSRuleVariableValue(oRule, New RuleVariable("QV5_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.Answer, winProps.QV5_Glass_InteriorPanelGlassTypeAnswer, RuleSections.None, "Glass", "Interior Panel Glass Type")) = "Grey")
		If Not bDo Then
			bDo = (CSRuleVariableValue(oRule, New RuleVariable("QV5_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.Answer, winProps.QV5_Glass_InteriorPanelGlassTypeAnswer, RuleSections.None, "Glass", "Interior Panel Glass Type")) = "Grey, Low-E/Argon")
		End If
		If bDo Then
			rc = GetWindowInstructionValue_Case1135_R90559(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
		End If

		oRule.SetMainProperties(90561)
		bDo = (CSRuleVariableValue(oRule, New RuleVariable("QV5_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.Answer, winProps.QV5_Glass_InteriorPanelGlassTypeAnswer, RuleSections.None, "Glass", "Interior Panel Glass Type")) = "Bronze")
		If Not bDo Then
			bDo = (CSRuleVariableValue(oRule, New RuleVariable("QV5_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.Answer, winProps.QV5_Glass_InteriorPanelGlassTypeAnswer, RuleSections.None, "Glass", "Interior Panel Glass Type")) = "Bronze, Low-E/Argon")
		End If
		If bDo Then
			rc = GetWindowInstructionValue_Case1135_R90561(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
		End If

		oRule.SetMainProperties(90563)
		bDo = (CSRuleVariableValue(oRule, New RuleVariable("QV5_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.Answer, winProps.QV5_Glass_InteriorPanelGlassTypeAnswer, RuleSections.None, "Glass", "Interior Panel Glass Type")) = "V-Groove, Low-E/Argon")
		If bDo Then
			rc = GetWindowInstructionValue_Case1135_R90563(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
		End If

		GetWindowInstructionValue_Case1135_R90540 = rc
	End Function
	''' <summary>
	''' The interior leaves return the same strings as the exterior ones but log under their own
	''' history ids: 90541, 90560, 90562 and 90564.
	''' </summary>
	Private Function GetWindowInstructionValue_Case1135_R90558(ByVal AssemblyID As System.Int32, ByVal InstructionID As System.Int32, ByVal rc As System.String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1135, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sSourceWindowValue As System.String = String.Empty
		Dim bDo As Boolean

		bDo = True
		If bDo Then
			sSourceWindowValue = "Clear"
			GetWindowInstructionValue_Case1135_R90558 = sSourceWindowValue
			rc = sSourceWindowValue
			'Add History Log Value
			AddHistoryLogEntryStandardValueRule(90541, rc, AssemblyID, InstructionID, , , BomHistoryActions.AndAlso, BomHistoryTargets.None, "Clear")
		End If

	End Function
	Private Function GetWindowInstructionValue_Case1135_R90559(ByVal AssemblyID As System.Int32, ByVal InstructionID As System.Int32, ByVal rc As System.String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1135, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sSourceWindowValue As System.String = String.Empty
		Dim bDo As Boolean

		bDo = True
		If bDo Then
			sSourceWindowValue = "Grey"
			GetWindowInstructionValue_Case1135_R90559 = sSourceWindowValue
			rc = sSourceWindowValue
			'Add History Log Value
			AddHistoryLogEntryStandardValueRule(90560, rc, AssemblyID, InstructionID, , , BomHistoryActions.AndAlso, BomHistoryTargets.None, "Grey")
		End If

	End Function
	Private Function GetWindowInstructionValue_Case1135_R90561(ByVal AssemblyID As System.Int32, ByVal InstructionID As System.Int32, ByVal rc As System.String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1135, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sSourceWindowValue As System.String = String.Empty
		Dim bDo As Boolean

		bDo = True
		If bDo Then
			sSourceWindowValue = "Bronze"
			GetWindowInstructionValue_Case1135_R90561 = sSourceWindowValue
			rc = sSourceWindowValue
			'Add History Log Value
			AddHistoryLogEntryStandardValueRule(90562, rc, AssemblyID, InstructionID, , , BomHistoryActions.AndAlso, BomHistoryTargets.None, "Bronze")
		End If

	End Function
	Private Function GetWindowInstructionValue_Case1135_R90563(ByVal AssemblyID As System.Int32, ByVal InstructionID As System.Int32, ByVal rc As System.String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1135, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sSourceWindowValue As System.String = String.Empty
		Dim bDo As Boolean

		bDo = True
		If bDo Then
			sSourceWindowValue = "V-Groove"
			GetWindowInstructionValue_Case1135_R90563 = sSourceWindowValue
			rc = sSourceWindowValue
			'Add History Log Value
			AddHistoryLogEntryStandardValueRule(90564, rc, AssemblyID, InstructionID, , , BomHistoryActions.AndAlso, BomHistoryTargets.None, "V-Groove")
		End If

	End Function
	''' <summary>
	''' Returns the display name of a standard glazing method answer, choosing between the door
	''' panel answer and the sidelite panel answer. When neither condition holds, the result stays
	''' an empty string.
	''' </summary>
	Private Function GetWindowInstructionValue_Case469(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As System.Int32, ByVal InstructionID As System.Int32) As System.String
		Dim sWindowInstructionValue As System.String = String.Empty
		Dim oWindow As AWindow = SourceWindow
		Dim oParentWrapping As MIREVELWrapping = Nothing
		Dim oGrilleApp As AGrilleApp = Nothing
		oParentWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		Dim oRule As New BOMRule
		oRule.Window = oWindow
		oRule.Wrapping = oParentWrapping
		oRule.GrilleApp = oGrilleApp
		Dim sTemp As String = String.Empty
		Dim bIsAWarranty As Boolean
		Dim winProps As New WindowInfo_WNAIV469(oWindow)
		Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

		' Every product type except aluminum storm doors first takes the door panel glazing
		' method.
		If (winProps.iPType <> WeltaRia.ProductTypes.AluminumStormDoor) Then
			sTemp = GetWindowQuestionCurrentAnswerDisplayName(oAttributes, "Door Panel", "Standard Glazing Method")
			sWindowInstructionValue = sTemp
			AddHistoryLogEntryVirtualFunctionRule(28022, sWindowInstructionValue, AssemblyID, InstructionID, , , BomHistoryActions.AndAlso, BomHistoryTargets.None, "Get Question Current Answer Display Name (Window)", "Door Panel", "Standard Glazing Method")
		End If

		' When short description 21 is in the list, the sidelite answer replaces any door panel
		' value set above. A product with both conditions true ends up with the sidelite value.
		If ShortDescriptionIDList.Contains(21) Then
			sTemp = GetWindowQuestionCurrentAnswerDisplayName(oAttributes, "Sidelite Panel", "Sidelite Standard Glazing Method")
			sWindowInstructionValue = sTemp
			AddHistoryLogEntryVirtualFunctionRule(47451, sWindowInstructionValue, AssemblyID, InstructionID, , , BomHistoryActions.AndAlso, BomHistoryTargets.None, "Get Question Current Answer Display Name (Window)", "Sidelite Panel", "Sidelite Standard Glazing Method")
		End If

		'*** THE ABOVE CODE WAS ENCAPSULATED IN WITH_ARGS IF, BECAUSE RESULT VARIABLE OVERRIDES WRAPPED VALUE WITH EMPTY STRING ***

		GetWindowInstructionValue_Case469 = sWindowInstructionValue
	End Function
	''' <summary>
	''' Computes (Slider Glass Width + Slider Glass Height) * 2 / 12 from the current assembly's
	''' instruction values, logging each step as a subtotal action. For example, a width of 30 and a
	''' height of 20 give 50, then 100, then about 8.33. The exact text of that last value depends
	''' on SingleToString.
	''' </summary>
	Private Function GetWindowInstructionValue_Case756(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As System.Int32, ByVal InstructionID As System.Int32) As System.String
		Dim sWindowInstructionValue As System.String = String.Empty
		Dim oWindow As AWindow = SourceWindow
		Dim oParentWrapping As MIREVELWrapping = Nothing
		Dim oGrilleApp As AGrilleApp = Nothing
		oParentWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		Dim oRule As New BOMRule
		oRule.Window = oWindow
		oRule.Wrapping = oParentWrapping
		oRule.GrilleApp = oGrilleApp
		Dim sTemp As String = String.Empty
		Dim fRunTotal As Single = 0
		Dim fNumber As Single = 0
		Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

		' The width seeds the running value as text. Each later step parses the running value back
		' into fRunTotal before it does any arithmetic.
		sTemp = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Glass Width")
		sWindowInstructionValue = sTemp
		AddHistoryLogEntryVirtualFunctionRule(66991, sWindowInstructionValue, AssemblyID, InstructionID, , , BomHistoryActions.AndAlso, BomHistoryTargets.None, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Glass Width")
		sTemp = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Glass Height")
		' If the running value does not parse, it is left unchanged unless it is empty. An empty
		' value is replaced by the m_sError message, which carries this rule's id and the
		' operation. If the operand does not parse, the operand text replaces the running value.
		If FormatAsSingle(sWindowInstructionValue, fRunTotal) Then
			If FormatAsSingle(sTemp, fNumber) Then
				fRunTotal += fNumber
				sWindowInstructionValue = SingleToString(fRunTotal)
			Else
				sWindowInstructionValue = sTemp
			End If
		Else
			' A non-empty but unparseable value, such as an error text from an earlier step,
			' passes through unchanged. Later steps therefore keep the first failure instead of
			' overwriting it.
			If sWindowInstructionValue.Length = 0 Then
				sWindowInstructionValue = String.Format(m_sError, "66992", "add to")
			End If
		End If
		AddHistoryLogEntryVirtualFunctionRule(66992, sWindowInstructionValue, AssemblyID, InstructionID, , , BomHistoryActions.SubtotalAdd, BomHistoryTargets.None, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Glass Height")
		' Because the operands are fixed numeric strings, only the running value can fail to parse
		' in this step and the next.
		sTemp = "2"
		If FormatAsSingle(sWindowInstructionValue, fRunTotal) Then
			If FormatAsSingle(sTemp, fNumber) Then
				fRunTotal *= fNumber
				sWindowInstructionValue = SingleToString(fRunTotal)
			Else
				sWindowInstructionValue = sTemp
			End If
		Else
			If sWindowInstructionValue.Length = 0 Then
				sWindowInstructionValue = String.Format(m_sError, "66993", "multiply by")
			End If
		End If
		AddHistoryLogEntryStandardValueRule(66993, sWindowInstructionValue, AssemblyID, InstructionID, , , BomHistoryActions.SubtotalMultiply, BomHistoryTargets.None, "2")
		' The division uses a constant non-zero divisor, so it cannot divide by zero.
		sTemp = "12"
		If FormatAsSingle(sWindowInstructionValue, fRunTotal) Then
			If FormatAsSingle(sTemp, fNumber) Then
				fRunTotal /= fNumber
				sWindowInstructionValue = SingleToString(fRunTotal)
			Else
				sWindowInstructionValue = sTemp
			End If
		Else
			If sWindowInstructionValue.Length = 0 Then
				sWindowInstructionValue = String.Format(m_sError, "69835", "divide by")
			End If
		End If
		AddHistoryLogEntryStandardValueRule(69835, sWindowInstructionValue, AssemblyID, InstructionID, , , BomHistoryActions.SubtotalDivide, BomHistoryTargets.None, "12")

		' The result is either a number formatted by SingleToString, the first error message
		' produced, or an unparseable value carried through from a lookup.
		GetWindowInstructionValue_Case756 = sWindowInstructionValue
	End Function
	''' <summary>
	''' Works out a glass height for the window. It picks a base value by product type, subtracts a
	''' fixed allowance chosen by transom frame material, and then lets two rule-driven helpers
	''' adjust the result further.
	''' </summary>
	Private Function GetWindowInstructionValue_Case575(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As System.Int32, ByVal InstructionID As System.Int32) As System.String
		Dim sWindowInstructionValue As System.String = String.Empty
		Dim oWindow As AWindow = SourceWindow
		Dim oParentWrapping As MIREVELWrapping = Nothing
		Dim oGrilleApp As AGrilleApp = Nothing
		oParentWrapping = oWindow.ParentWrapping
		oGrilleApp = oWindow.Grilleapp
		Dim oRule As New BOMRule
		oRule.Window = oWindow
		oRule.Wrapping = oParentWrapping
		oRule.GrilleApp = oGrilleApp
		Dim sTemp As String = String.Empty
		Dim fRunTotal As Single = 0
		Dim fNumber As Single = 0
		Dim bIsAWarranty As Boolean
		Dim winProps As New WindowInfo_WNAIV575(oWindow)
		Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

		' Product type Window is also not a storm door, so a window first gets the door panel
		' glass height. That value is then overwritten by Frame Height below.
		If (winProps.iPType <> WeltaRia.ProductTypes.AluminumStormDoor) Then
			sTemp = GetWindowQuestionCurrentFloatValue(oAttributes, "Door Panel", "Custom Door Glass Height")
			sWindowInstructionValue = sTemp
			AddHistoryLogEntryVirtualFunctionRule(50462, sWindowInstructionValue, AssemblyID, InstructionID, , , BomHistoryActions.AndAlso, BomHistoryTargets.None, "Get Question Float Value (Window)", "Door Panel", "Custom Door Glass Height")
		End If

		' Storm doors take the sidelite custom glass height instead. These two conditions are
		' exclusive, so exactly one of them runs.
		If (winProps.iPType = WeltaRia.ProductTypes.AluminumStormDoor) Then
			sTemp = GetWindowQuestionCurrentFloatValue(oAttributes, "Sidelite Panel", "Sidelite Custom Glass Height")
			sWindowInstructionValue = sTemp
			AddHistoryLogEntryVirtualFunctionRule(50463, sWindowInstructionValue, AssemblyID, InstructionID, , , BomHistoryActions.AndAlso, BomHistoryTargets.None, "Get Question Float Value (Window)", "Sidelite Panel", "Sidelite Custom Glass Height")
		End If

		' For a window, Frame Height from the current assembly replaces the value set above. Any
		' other product type that is not a storm door keeps the door panel value.
		If (winProps.iPType = WeltaRia.ProductTypes.Window) Then
			sTemp = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Frame Height")
			sWindowInstructionValue = sTemp
			AddHistoryLogEntryVirtualFunctionRule(48202, sWindowInstructionValue, AssemblyID, InstructionID, , , BomHistoryActions.AndAlso, BomHistoryTargets.None, "Get Other Assembly Instruction Value", "Current Assembly", "Frame Height")
		End If

		' This SetMainProperties call also passes 575 as its third argument, unlike the Case1135
		' calls, which pass only the rule id.
		oRule.SetMainProperties(67374, , 575)
		If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_TransomFrameMaterialAnswer, RuleSections.None, "Frame", "Transom Frame Material")) = "Welded PVC") Then
			sTemp = "3.6875"
			' Welded PVC subtracts 3.6875. For example, a frame height of 60 gives 56.3125. An
			' empty base value is replaced by the error message for rule 67374.
			If FormatAsSingle(sWindowInstructionValue, fRunTotal) Then
				If FormatAsSingle(sTemp, fNumber) Then
					fRunTotal -= fNumber
					sWindowInstructionValue = SingleToString(fRunTotal)
				Else
					sWindowInstructionValue = sTemp
				End If
			Else
				If sWindowInstructionValue.Length = 0 Then
					sWindowInstructionValue = String.Format(m_sError, "67374", "subtract from")
				End If
			End If
			AddHistoryLogEntryStandardValueRule(67374, sWindowInstructionValue, AssemblyID, InstructionID, , , BomHistoryActions.SubtotalSubtract, BomHistoryTargets.None, "3.6875")
		End If

		oRule.SetMainProperties(48201, , 575)
		' Wood subtracts 1.75, so a height of 60 gives 58.25. The two materials are distinct
		' strings, so at most one of these subtractions applies to a given answer.
		If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_TransomFrameMaterialAnswer, RuleSections.None, "Frame", "Transom Frame Material")) = "Wood") Then
			sTemp = "1.75"
			If FormatAsSingle(sWindowInstructionValue, fRunTotal) Then
				If FormatAsSingle(sTemp, fNumber) Then
					fRunTotal -= fNumber
					sWindowInstructionValue = SingleToString(fRunTotal)
				Else
					sWindowInstructionValue = sTemp
				End If
			Else
				If sWindowInstructionValue.Length = 0 Then
					sWindowInstructionValue = String.Format(m_sError, "48201", "subtract from")
				End If
			End If
			AddHistoryLogEntryStandardValueRule(48201, sWindowInstructionValue, AssemblyID, InstructionID, , , BomHistoryActions.SubtotalSubtract, BomHistoryTargets.None, "1.75")
		End If

		oRule.SetMainProperties(64861)
		' For a "Direct Set Sidelite" venting answer, the helper receives the current value and
		' its return value replaces it.
		If (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_OperationVentingAnswer", RuleVariableTypes.Answer, winProps.QV4_UnitType_OperationVentingAnswer, RuleSections.None, "Unit Type", "Operation / Venting")) = "Direct Set Sidelite") Then
			sWindowInstructionValue = GetWindowInstructionValue_Case575_R64861(AssemblyID, InstructionID, sWindowInstructionValue, oRule, winProps, oAttributes)
		End If

		' This last adjustment applies only to series 20.
		If (winProps.iSeriesID = 20) Then
			' The custom condition is evaluated once and cached on winProps, with the flag
			' cleared. Any later read of the same winProps reuses the cached result instead of
			' calling CustomCondition again.
			If winProps.CFNotSet_isQuestVisibleDoorPanelGlassSize Then
				winProps.CF_isQuestVisibleDoorPanelGlassSize = CustomCondition("isQuestVisibleDoorPanel|GlassSize", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_isQuestVisibleDoorPanelGlassSize = False
			End If
			' The R68717 helper runs only when the custom condition is false.
			If Not winProps.CF_isQuestVisibleDoorPanelGlassSize Then
				sWindowInstructionValue = GetWindowInstructionValue_Case575_R68717(AssemblyID, InstructionID, sWindowInstructionValue, oRule, winProps, oAttributes)
			End If
		End If


		' The result is whatever value survives the product-type base, the material subtraction
		' and the two helpers, applied in that order.
		GetWindowInstructionValue_Case575 = sWindowInstructionValue
	End Function
	'****************************************************************************************
	' End Automated BOM Instruction Value Code
	'****************************************************************************************
#End Region
End Class
