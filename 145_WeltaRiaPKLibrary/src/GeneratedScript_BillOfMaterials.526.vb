' Computes bill-of-materials part quantities for single windows, with one private function per
' case number, each returning the quantity as a string. Each case builds a BOMRule bound to the
' window, its parent wrapping and its grille app. It starts from a base quantity and then applies
' conditional rules that overwrite, multiply, subtract or divide the running value. Every step is
' logged through the inherited history methods with the rule's number, the action and the operand
' text. Larger cases hand off to helper functions named with a rule number; each helper takes the
' running value, the rule, the case's window-info object and the lookup attributes, and returns
' the new running value. Arithmetic parses both strings to Single and formats the result back to
' text, so the order of the steps fixes the result.
Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

	''' <summary>
	''' Starts the quantity at 1 and doubles it for double-hung-plus-transom base products, so such
	''' a unit yields 2 and every other base product type yields 1.
	''' </summary>
	Private Function GetWindowPartValue_Case544(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		' Stays empty until the base rule below seeds it, and the multiply step works on that
		' seeded value.
		Dim sReturnValue As String = String.Empty
		Dim oWin As AWindow = SourceWindow
		Dim oWrap As MIREVELWrapping = Nothing
		Dim oGrilleApp As AGrilleApp = Nothing
		oWrap = oWin.ParentWrapping
		oGrilleApp = oWin.Grilleapp
		Dim oRule As New BOMRule
		oRule.Window = oWin
		oRule.Wrapping = oWrap
		oRule.GrilleApp = oGrilleApp
		Dim rc As String = String.Empty
		Dim fl1 As Single = 0.0
		Dim fl2 As Single = 0.0
		' The window-info wrapper supplies the base product type that the doubling rule tests.
		Dim winProps As New WindowInfo_WNPV544(oWin)
		' Unconditional base rule: seeds the running value with 1 and logs it as a no-operation
		' step under rule 71732, so the multiply step always has a number to work on.
		If (True) Then
			rc = "1"
			sReturnValue = rc
			AddHistoryLogEntryStandardValueRule(71732, sReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUE_NO_OPERATION, BomHistoryTargets.PART_QUANTITY, "1")
		End If
		If (winProps.iBasePType = ProductTypes.SPG_PRODUCT_DoubleHungPlusTransom) Then
			rc = "2"
			' Multiply step. If both the running value and the operand "2" parse, their product
			' replaces the running value. If only the operand fails to parse, the operand text
			' replaces it. If the running value fails to parse and is empty, error text built from
			' m_sError with the rule number and "multiply by" replaces it. A non-empty running
			' value that does not parse is left as it is.
			If (FormatAsSingle(sReturnValue, fl1)) Then
				If (FormatAsSingle(rc, fl2)) Then
					fl1 *= fl2
					sReturnValue = SingleToString(fl1)
				Else
					sReturnValue = rc
				End If
			ElseIf (sReturnValue.Length = 0) Then
				sReturnValue = String.Format(m_sError, "71733", "multiply by")
			End If
			' Logged whether or not the multiply succeeded, so the history records the value this
			' step actually left behind.
			AddHistoryLogEntryStandardValueRule(71733, sReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUE_MULTIPLY_BY, BomHistoryTargets.PART_QUANTITY, "2")
		End If
		Return sReturnValue
		
	End Function

	''' <summary>
	''' Same shape as case 544, except the doubling also fires when the exterior-view
	''' operating-panel answer is "Left &amp; Right Operating Panels". Either condition alone gives
	''' 2, and both together still give 2 because the multiply runs once.
	''' </summary>
	Private Function GetWindowPartValue_Case545(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		Dim sReturnValue As String = String.Empty
		Dim oWin As AWindow = SourceWindow
		Dim oWrap As MIREVELWrapping = Nothing
		Dim oGrilleApp As AGrilleApp = Nothing
		oWrap = oWin.ParentWrapping
		oGrilleApp = oWin.Grilleapp
		Dim oRule As New BOMRule
		oRule.Window = oWin
		oRule.Wrapping = oWrap
		oRule.GrilleApp = oGrilleApp
		Dim rc As String = String.Empty
		Dim fl1 As Single = 0.0
		Dim fl2 As Single = 0.0
		Dim winProps As New WindowInfo_WNPV545(oWin)
		If (True) Then
			rc = "1"
			sReturnValue = rc
			AddHistoryLogEntryStandardValueRule(71736, sReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUE_NO_OPERATION, BomHistoryTargets.PART_QUANTITY, "1")
		End If
		' Stamps the rule object with this rule's number and the case number before the rule
		' variable is read; the number matches the ID logged by this step's history entry.
		oRule.SetMainProperties(71849, 0, 0, 545, 0, 0)
		' OrElse short-circuits, so the answer lookup through CSRuleVariableValue always runs and
		' the product-type test matters only when the answer differs. The answer comparison is an
		' exact string match.
		If (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.RULE_VARIABLE_ANSWER, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.SECTION_NONE, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels" OrElse winProps.iBasePType = ProductTypes.SPG_PRODUCT_DoubleHungPlusTransom) Then
			rc = "2"
			If (FormatAsSingle(sReturnValue, fl1)) Then
				If (FormatAsSingle(rc, fl2)) Then
					fl1 *= fl2
					sReturnValue = SingleToString(fl1)
				Else
					sReturnValue = rc
				End If
			ElseIf (sReturnValue.Length = 0) Then
				' The error text carries this step's rule number, 71849.
				sReturnValue = String.Format(m_sError, "71849", "multiply by")
			End If
			AddHistoryLogEntryStandardValueRule(71849, sReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUE_MULTIPLY_BY, BomHistoryTargets.PART_QUANTITY, "2")
		End If
		Return sReturnValue
		
	End Function

	''' <summary>
	''' Identical logic to case 545, differing only in the rule numbers: 71737 for the base value
	''' and 71850 for the doubling.
	''' </summary>
	Private Function GetWindowPartValue_Case546(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		Dim sReturnValue As String = String.Empty
		Dim oWin As AWindow = SourceWindow
		Dim oWrap As MIREVELWrapping = Nothing
		Dim oGrilleApp As AGrilleApp = Nothing
		oWrap = oWin.ParentWrapping
		oGrilleApp = oWin.Grilleapp
		Dim oRule As New BOMRule
		oRule.Window = oWin
		oRule.Wrapping = oWrap
		oRule.GrilleApp = oGrilleApp
		Dim rc As String = String.Empty
		Dim fl1 As Single = 0.0
		Dim fl2 As Single = 0.0
		Dim winProps As New WindowInfo_WNPV546(oWin)
		If (True) Then
			rc = "1"
			sReturnValue = rc
			AddHistoryLogEntryStandardValueRule(71737, sReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUE_NO_OPERATION, BomHistoryTargets.PART_QUANTITY, "1")
		End If
		oRule.SetMainProperties(71850, 0, 0, 546, 0, 0)
		If (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.RULE_VARIABLE_ANSWER, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.SECTION_NONE, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels" OrElse winProps.iBasePType = ProductTypes.SPG_PRODUCT_DoubleHungPlusTransom) Then
			rc = "2"
			If (FormatAsSingle(sReturnValue, fl1)) Then
				If (FormatAsSingle(rc, fl2)) Then
					fl1 *= fl2
					sReturnValue = SingleToString(fl1)
				Else
					sReturnValue = rc
				End If
			ElseIf (sReturnValue.Length = 0) Then
				sReturnValue = String.Format(m_sError, "71850", "multiply by")
			End If
			AddHistoryLogEntryStandardValueRule(71850, sReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUE_MULTIPLY_BY, BomHistoryTargets.PART_QUANTITY, "2")
		End If
		Return sReturnValue
		
	End Function

	''' <summary>
	''' Starts at 4 instead of 1. A unit with left and right operating panels, or with a
	''' double-hung-plus-transom base type, gets 4 × 2 = 8; any other unit gets 4.
	''' </summary>
	Private Function GetWindowPartValue_Case547(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		Dim sReturnValue As String = String.Empty
		Dim oWin As AWindow = SourceWindow
		Dim oWrap As MIREVELWrapping = Nothing
		Dim oGrilleApp As AGrilleApp = Nothing
		oWrap = oWin.ParentWrapping
		oGrilleApp = oWin.Grilleapp
		Dim oRule As New BOMRule
		oRule.Window = oWin
		oRule.Wrapping = oWrap
		oRule.GrilleApp = oGrilleApp
		Dim rc As String = String.Empty
		Dim fl1 As Single = 0.0
		Dim fl2 As Single = 0.0
		Dim winProps As New WindowInfo_WNPV547(oWin)
		If (True) Then
			rc = "4"
			sReturnValue = rc
			AddHistoryLogEntryStandardValueRule(71738, sReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUE_NO_OPERATION, BomHistoryTargets.PART_QUANTITY, "4")
		End If
		oRule.SetMainProperties(71851, 0, 0, 547, 0, 0)
		If (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.RULE_VARIABLE_ANSWER, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.SECTION_NONE, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels" OrElse winProps.iBasePType = ProductTypes.SPG_PRODUCT_DoubleHungPlusTransom) Then
			rc = "2"
			If (FormatAsSingle(sReturnValue, fl1)) Then
				If (FormatAsSingle(rc, fl2)) Then
					fl1 *= fl2
					sReturnValue = SingleToString(fl1)
				Else
					sReturnValue = rc
				End If
			ElseIf (sReturnValue.Length = 0) Then
				sReturnValue = String.Format(m_sError, "71851", "multiply by")
			End If
			AddHistoryLogEntryStandardValueRule(71851, sReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUE_MULTIPLY_BY, BomHistoryTargets.PART_QUANTITY, "2")
		End If
		Return sReturnValue
		
	End Function

	''' <summary>
	''' Splits on frame width at 71.0625. At or below it the quantity is 1; above it the quantity is
	''' a width ratio computed by the R86959 helper. The two tests are complementary, so one helper
	''' runs for any ordinary width.
	''' </summary>
	Private Function GetWindowPartValue_Case548(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		Dim sReturnValue As String = String.Empty
		Dim oWin As AWindow = SourceWindow
		Dim oWrap As MIREVELWrapping = Nothing
		Dim oGrilleApp As AGrilleApp = Nothing
		Dim oAttributes As BOMLookupRoutineAttributes
		oWrap = oWin.ParentWrapping
		oGrilleApp = oWin.Grilleapp
		Dim oRule As New BOMRule
		oRule.Window = oWin
		oRule.Wrapping = oWrap
		oRule.GrilleApp = oGrilleApp
		Dim rc As String = String.Empty
		Dim winProps As New WindowInfo_WNPV548(oWin)
		' Lookup attributes built from the window and the assembly feed the frame-width lookup in
		' the wide-frame helper.
		oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
		' The seed value 1 is passed into whichever helper runs. Both helpers overwrite it before
		' returning, so it survives only if neither branch runs.
		If (True) Then
			rc = "1"
			sReturnValue = rc
			AddHistoryLogEntryStandardValueRule(72037, sReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUE_NO_OPERATION, BomHistoryTargets.PART_QUANTITY, "1")
		End If
		If (winProps.DV1_FrameWidthValue <= 71.0625) Then
			sReturnValue = GetWindowPartValue_Case548_R86958(AssemblyID, PartID, sReturnValue, oRule, winProps, oAttributes)
		End If
		If (winProps.DV1_FrameWidthValue > 71.0625) Then
			sReturnValue = GetWindowPartValue_Case548_R86959(AssemblyID, PartID, sReturnValue, oRule, winProps, oAttributes)
		End If
		Return sReturnValue
		
	End Function

	''' <summary>
	''' Narrow-frame branch: ignores the incoming running value and returns 1, logged under rule
	''' 86957.
	''' </summary>
	Private Function GetWindowPartValue_Case548_R86958(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV548, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sReturnValue As String = String.Empty
		If (True) Then
			sReturnValue = "1"
			rc = sReturnValue
			AddHistoryLogEntryStandardValueRule(86957, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUE_NO_OPERATION, BomHistoryTargets.PART_QUANTITY, "1")
		End If
		
		Return rc
	End Function

	''' <summary>
	''' Wide-frame branch: quantity = (frame width − 2.5625) / 68.5. For a frame width of 80 this
	''' gives 77.4375 / 68.5 ≈ 1.1305, returned as the formatted Single, so the quantity is
	''' fractional rather than a whole count.
	''' </summary>
	Private Function GetWindowPartValue_Case548_R86959(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV548, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sReturnValue As String = String.Empty
		Dim fl1 As Single = 0.0
		Dim fl2 As Single = 0.0
		If (True) Then
			' Reads the window's frame width as text through the lookup attributes. This replaces
			' the incoming running value entirely, and the history records it as a
			' virtual-function step.
			sReturnValue = GetWindowDimensionValue(oAttributes, "Frame Width")
			rc = sReturnValue
			AddHistoryLogEntryVirtualFunctionRule(86955, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUE_NO_OPERATION, BomHistoryTargets.PART_QUANTITY, "Get Dimension Value (Window)", "Frame Width")
			' From here on, sReturnValue holds each operand and rc holds the running value, the
			' reverse of their roles in the top-level cases.
			sReturnValue = "2.5625"
			' Subtract step. If both values parse, rc becomes the width minus 2.5625. If the
			' operand fails to parse, rc becomes the operand text. If the width text fails to
			' parse and is empty, rc becomes the m_sError text for rule 86956.
			If (FormatAsSingle(rc, fl1)) Then
				If (FormatAsSingle(sReturnValue, fl2)) Then
					fl1 -= fl2
					rc = SingleToString(fl1)
				Else
					rc = sReturnValue
				End If
			ElseIf (rc.Length = 0) Then
				rc = String.Format(m_sError, "86956", "subtract from")
			End If
			AddHistoryLogEntryStandardValueRule(86956, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUE_REMOVE_FROM, BomHistoryTargets.PART_QUANTITY, "2.5625")
			' The divide step works on whatever the subtraction left. Non-empty text that does not
			' parse passes through unchanged to the result.
			sReturnValue = "68.5"
			If (FormatAsSingle(rc, fl1)) Then
				If (FormatAsSingle(sReturnValue, fl2)) Then
					fl1 /= fl2
					rc = SingleToString(fl1)
				Else
					rc = sReturnValue
				End If
			ElseIf (rc.Length = 0) Then
				rc = String.Format(m_sError, "86961", "divide by")
			End If
			' This history entry records the final quantity this helper returns.
			AddHistoryLogEntryStandardValueRule(86961, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUE_DIVIDE_BY, BomHistoryTargets.PART_QUANTITY, "68.5")
		End If
		
		Return rc
	End Function

	''' <summary>
	''' Fixed quantity of 1 with no conditions; apart from the return value, the only effect is the
	''' history entry under rule 72134.
	''' </summary>
	Private Function GetWindowPartValue_Case549(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		Dim sReturnValue As String = String.Empty
		Dim oWin As AWindow = SourceWindow
		Dim oWrap As MIREVELWrapping = Nothing
		Dim oGrilleApp As AGrilleApp = Nothing
		oWrap = oWin.ParentWrapping
		oGrilleApp = oWin.Grilleapp
		Dim oRule As New BOMRule
		oRule.Window = oWin
		oRule.Wrapping = oWrap
		oRule.GrilleApp = oGrilleApp
		Dim rc As String = String.Empty
		If (True) Then
			rc = "1"
			sReturnValue = rc
			AddHistoryLogEntryStandardValueRule(72134, sReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUE_NO_OPERATION, BomHistoryTargets.PART_QUANTITY, "1")
		End If
		Return sReturnValue
		
	End Function

	''' <summary>
	''' Constant quantity of 1, logged under rule 70541.
	''' </summary>
	Private Function GetWindowPartValue_Case539(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		Dim sReturnValue As String = String.Empty
		Dim oWin As AWindow = SourceWindow
		Dim oWrap As MIREVELWrapping = Nothing
		Dim oGrilleApp As AGrilleApp = Nothing
		oWrap = oWin.ParentWrapping
		oGrilleApp = oWin.Grilleapp
		Dim oRule As New BOMRule
		oRule.Window = oWin
		oRule.Wrapping = oWrap
		oRule.GrilleApp = oGrilleApp
		Dim rc As String = String.Empty
		If (True) Then
			rc = "1"
			sReturnValue = rc
			AddHistoryLogEntryStandardValueRule(70541, sReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUE_NO_OPERATION, BomHistoryTargets.PART_QUANTITY, "1")
		End If
		Return sReturnValue
		
	End Function

	''' <summary>
	''' Constant quantity of 1, logged under rule 70542.
	''' </summary>
	Private Function GetWindowPartValue_Case540(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		Dim sReturnValue As String = String.Empty
		Dim oWin As AWindow = SourceWindow
		Dim oWrap As MIREVELWrapping = Nothing
		Dim oGrilleApp As AGrilleApp = Nothing
		oWrap = oWin.ParentWrapping
		oGrilleApp = oWin.Grilleapp
		Dim oRule As New BOMRule
		oRule.Window = oWin
		oRule.Wrapping = oWrap
		oRule.GrilleApp = oGrilleApp
		Dim rc As String = String.Empty
		If (True) Then
			rc = "1"
			sReturnValue = rc
			AddHistoryLogEntryStandardValueRule(70542, sReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUE_NO_OPERATION, BomHistoryTargets.PART_QUANTITY, "1")
		End If
		Return sReturnValue
		
	End Function

	''' <summary>
	''' Sets the quantity to the glass-count answer, from 1 to 5. Sidelite enclosures read the
	''' sidelite-panel glass quantity; every other base type reads the door-panel glass quantity.
	''' The rules run in order and each match overwrites the value, so the last matching rule wins;
	''' since one answer holds a single value, at most one of them matches.
	''' </summary>
	Private Function GetWindowPartValue_Case538(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		Dim sReturnValue As String = String.Empty
		Dim oWin As AWindow = SourceWindow
		Dim oWrap As MIREVELWrapping = Nothing
		Dim oGrilleApp As AGrilleApp = Nothing
		oWrap = oWin.ParentWrapping
		oGrilleApp = oWin.Grilleapp
		Dim oRule As New BOMRule
		oRule.Window = oWin
		oRule.Wrapping = oWrap
		oRule.GrilleApp = oGrilleApp
		Dim rc As String = String.Empty
		Dim winProps As New WindowInfo_WNPV538(oWin)
		' Default of 1, kept when the glass-quantity answer is none of the listed values.
		If (True) Then
			rc = "1"
			sReturnValue = rc
			AddHistoryLogEntryStandardValueRule(70547, sReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUE_NO_OPERATION, BomHistoryTargets.PART_QUANTITY, "1")
		End If
		oRule.SetMainProperties(70546, 0, 0, 538, 0, 0)
		' AndAlso binds tighter than OrElse, so this reads as (sidelite AndAlso sidelite answer =
		' "1") OrElse (not sidelite AndAlso door answer = "1"). Because of short-circuiting, the
		' product-type test decides which answer is fetched, and only that answer is looked up.
		If ((winProps.iBasePType = ProductTypes.SPG_PRODUCT_EnclosureSidelite) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_SidelitePanel_SideliteGlassQuantityAnswer", RuleVariableTypes.RULE_VARIABLE_ANSWER, winProps.QV2_SidelitePanel_SideliteGlassQuantityAnswer, RuleSections.SECTION_NONE, "Sidelite Panel", "Sidelite Glass Quantity")) = "1" OrElse (Not winProps.iBasePType = ProductTypes.SPG_PRODUCT_EnclosureSidelite) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_DoorPanel_GlassQuantityAnswer", RuleVariableTypes.RULE_VARIABLE_ANSWER, winProps.QV4_DoorPanel_GlassQuantityAnswer, RuleSections.SECTION_NONE, "Door Panel", "Glass Quantity")) = "1") Then
			rc = "1"
			sReturnValue = rc
			AddHistoryLogEntryStandardValueRule(70546, sReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUE_NO_OPERATION, BomHistoryTargets.PART_QUANTITY, "1")
		End If
		oRule.SetMainProperties(70548, 0, 0, 538, 0, 0)
		' Same test against "2"; if it matches, this overwrites the 1 set by the default.
		If ((winProps.iBasePType = ProductTypes.SPG_PRODUCT_EnclosureSidelite) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_SidelitePanel_SideliteGlassQuantityAnswer", RuleVariableTypes.RULE_VARIABLE_ANSWER, winProps.QV2_SidelitePanel_SideliteGlassQuantityAnswer, RuleSections.SECTION_NONE, "Sidelite Panel", "Sidelite Glass Quantity")) = "2" OrElse (Not winProps.iBasePType = ProductTypes.SPG_PRODUCT_EnclosureSidelite) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_DoorPanel_GlassQuantityAnswer", RuleVariableTypes.RULE_VARIABLE_ANSWER, winProps.QV4_DoorPanel_GlassQuantityAnswer, RuleSections.SECTION_NONE, "Door Panel", "Glass Quantity")) = "2") Then
			rc = "2"
			sReturnValue = rc
			AddHistoryLogEntryStandardValueRule(70548, sReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUE_NO_OPERATION, BomHistoryTargets.PART_QUANTITY, "2")
		End If
		oRule.SetMainProperties(70549, 0, 0, 538, 0, 0)
		If ((winProps.iBasePType = ProductTypes.SPG_PRODUCT_EnclosureSidelite) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_SidelitePanel_SideliteGlassQuantityAnswer", RuleVariableTypes.RULE_VARIABLE_ANSWER, winProps.QV2_SidelitePanel_SideliteGlassQuantityAnswer, RuleSections.SECTION_NONE, "Sidelite Panel", "Sidelite Glass Quantity")) = "3" OrElse (Not winProps.iBasePType = ProductTypes.SPG_PRODUCT_EnclosureSidelite) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_DoorPanel_GlassQuantityAnswer", RuleVariableTypes.RULE_VARIABLE_ANSWER, winProps.QV4_DoorPanel_GlassQuantityAnswer, RuleSections.SECTION_NONE, "Door Panel", "Glass Quantity")) = "3") Then
			rc = "3"
			sReturnValue = rc
			AddHistoryLogEntryStandardValueRule(70549, sReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUE_NO_OPERATION, BomHistoryTargets.PART_QUANTITY, "3")
		End If
		oRule.SetMainProperties(70550, 0, 0, 538, 0, 0)
		If ((winProps.iBasePType = ProductTypes.SPG_PRODUCT_EnclosureSidelite) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_SidelitePanel_SideliteGlassQuantityAnswer", RuleVariableTypes.RULE_VARIABLE_ANSWER, winProps.QV2_SidelitePanel_SideliteGlassQuantityAnswer, RuleSections.SECTION_NONE, "Sidelite Panel", "Sidelite Glass Quantity")) = "4" OrElse (Not winProps.iBasePType = ProductTypes.SPG_PRODUCT_EnclosureSidelite) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_DoorPanel_GlassQuantityAnswer", RuleVariableTypes.RULE_VARIABLE_ANSWER, winProps.QV4_DoorPanel_GlassQuantityAnswer, RuleSections.SECTION_NONE, "Door Panel", "Glass Quantity")) = "4") Then
			rc = "4"
			sReturnValue = rc
			AddHistoryLogEntryStandardValueRule(70550, sReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUE_NO_OPERATION, BomHistoryTargets.PART_QUANTITY, "4")
		End If
		oRule.SetMainProperties(70551, 0, 0, 538, 0, 0)
		' No sidelite branch exists for 5, so a sidelite answer of "5" matches no rule and the
		' default 1 remains.
		If ((Not winProps.iBasePType = ProductTypes.SPG_PRODUCT_EnclosureSidelite) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_DoorPanel_GlassQuantityAnswer", RuleVariableTypes.RULE_VARIABLE_ANSWER, winProps.QV4_DoorPanel_GlassQuantityAnswer, RuleSections.SECTION_NONE, "Door Panel", "Glass Quantity")) = "5") Then
			rc = "5"
			sReturnValue = rc
			AddHistoryLogEntryStandardValueRule(70551, sReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUE_NO_OPERATION, BomHistoryTargets.PART_QUANTITY, "5")
		End If
		Return sReturnValue
		
	End Function

	''' <summary>
	''' Dispatches on the assembly. Assemblies 214 and 215 get a fixed 1, and assembly 216 gets a
	''' width-based quantity. Any other assembly ID returns an empty string, because the value
	''' starts empty and no rule runs.
	''' </summary>
	Private Function GetWindowPartValue_Case513(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		Dim sReturnValue As String = String.Empty
		Dim oWin As AWindow = SourceWindow
		Dim oWrap As MIREVELWrapping = Nothing
		Dim oGrilleApp As AGrilleApp = Nothing
		Dim oAttributes As BOMLookupRoutineAttributes
		oWrap = oWin.ParentWrapping
		oGrilleApp = oWin.Grilleapp
		Dim oRule As New BOMRule
		oRule.Window = oWin
		oRule.Wrapping = oWrap
		oRule.GrilleApp = oGrilleApp
		Dim winProps As New WindowInfo_WNPV513(oWin)
		oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
		If (AssemblyID = 214) OrElse (AssemblyID = 215) Then
			sReturnValue = GetWindowPartValue_Case513_R88052(AssemblyID, PartID, sReturnValue, oRule, winProps, oAttributes)
		End If
		If (AssemblyID = 216) Then
			sReturnValue = GetWindowPartValue_Case513_R86944(AssemblyID, PartID, sReturnValue, oRule, winProps, oAttributes)
		End If
		Return sReturnValue
		
	End Function

	''' <summary>
	''' Returns 1 regardless of the incoming value, logged under rule 88051.
	''' </summary>
	Private Function GetWindowPartValue_Case513_R88052(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV513, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sReturnValue As String = String.Empty
		If (True) Then
			sReturnValue = "1"
			rc = sReturnValue
			AddHistoryLogEntryStandardValueRule(88051, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUE_NO_OPERATION, BomHistoryTargets.PART_QUANTITY, "1")
		End If
		
		Return rc
	End Function

	''' <summary>
	''' Splits assembly 216 on frame width at 94.5. At or below it the quantity is 1; above it the
	''' quantity is scaled from the width. The incoming running value is passed through, and the
	''' chosen helper sets the result.
	''' </summary>
	Private Function GetWindowPartValue_Case513_R86944(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV513, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		If (winProps.DV1_FrameWidthValue <= 94.5) Then
			rc = GetWindowPartValue_Case513_R86945(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
		End If
		If (winProps.DV1_FrameWidthValue > 94.5) Then
			rc = GetWindowPartValue_Case513_R86947(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
		End If
		
		Return rc
	End Function

	''' <summary>
	''' Narrow-frame result for assembly 216: a constant 1 logged under rule 86946.
	''' </summary>
	Private Function GetWindowPartValue_Case513_R86945(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV513, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sReturnValue As String = String.Empty
		If (True) Then
			sReturnValue = "1"
			rc = sReturnValue
			AddHistoryLogEntryStandardValueRule(86946, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUE_NO_OPERATION, BomHistoryTargets.PART_QUANTITY, "1")
		End If
		
		Return rc
	End Function

	''' <summary>
	''' Wide-frame result: ((frame width − 1.5) / 95.5) × 1.15. For a width of 100 this gives 98.5 /
	''' 95.5 ≈ 1.0314, and times 1.15 ≈ 1.1861. Each step logs its rule number (86949, 88022, 88025)
	''' together with the value it produced.
	''' </summary>
	Private Function GetWindowPartValue_Case513_R86947(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV513, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sReturnValue As String = String.Empty
		Dim fl1 As Single = 0.0
		Dim fl2 As Single = 0.0
		If (True) Then
			' The frame width replaces the incoming value, and every step after this works on this
			' text.
			sReturnValue = GetWindowDimensionValue(oAttributes, "Frame Width")
			rc = sReturnValue
			AddHistoryLogEntryVirtualFunctionRule(86948, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUE_NO_OPERATION, BomHistoryTargets.PART_QUANTITY, "Get Dimension Value (Window)", "Frame Width")
			sReturnValue = "1.5"
			' Subtract step. If the width text is empty and fails to parse, the error text for
			' rule 86949 becomes the value. The divide and multiply steps then pass it through
			' unchanged unless it parses.
			If (FormatAsSingle(rc, fl1)) Then
				If (FormatAsSingle(sReturnValue, fl2)) Then
					fl1 -= fl2
					rc = SingleToString(fl1)
				Else
					rc = sReturnValue
				End If
			ElseIf (rc.Length = 0) Then
				rc = String.Format(m_sError, "86949", "subtract from")
			End If
			AddHistoryLogEntryStandardValueRule(86949, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUE_REMOVE_FROM, BomHistoryTargets.PART_QUANTITY, "1.5")
			sReturnValue = "95.5"
			' Divide by 95.5 in single precision, so the result carries Single rounding before it
			' is formatted.
			If (FormatAsSingle(rc, fl1)) Then
				If (FormatAsSingle(sReturnValue, fl2)) Then
					fl1 /= fl2
					rc = SingleToString(fl1)
				Else
					rc = sReturnValue
				End If
			ElseIf (rc.Length = 0) Then
				rc = String.Format(m_sError, "88022", "divide by")
			End If
			AddHistoryLogEntryStandardValueRule(88022, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUE_DIVIDE_BY, BomHistoryTargets.PART_QUANTITY, "95.5")
			sReturnValue = "1.15"
			' Final multiply by 1.15. The subtraction must stay first, because the divide and the
			' multiply only scale the difference it leaves.
			If (FormatAsSingle(rc, fl1)) Then
				If (FormatAsSingle(sReturnValue, fl2)) Then
					fl1 *= fl2
					rc = SingleToString(fl1)
				Else
					rc = sReturnValue
				End If
			ElseIf (rc.Length = 0) Then
				rc = String.Format(m_sError, "88025", "multiply by")
			End If
			AddHistoryLogEntryStandardValueRule(88025, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.VALUE_MULTIPLY_BY, BomHistoryTargets.PART_QUANTITY, "1.15")
		End If
		
		Return rc
	End Function


End Class
