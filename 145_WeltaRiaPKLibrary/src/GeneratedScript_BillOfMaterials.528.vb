Imports WeltaRia.PartWS.Client
Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

	''' <summary>
	''' Part quantity for case 525: 3 for a Mortise Two Point lock, otherwise 2. The default
	''' step means it never returns an empty string.
	''' </summary>
	Private Function GetWindowPartValue_Case525(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		Dim sResult As String = String.Empty
		Dim oWindow As AWindow = SourceWindow
		Dim oWrapping As MIREVELWrapping = Nothing, oGrille As AGrilleApp = Nothing
		' Set wrapping and grille variables
		oWrapping = oWindow.ParentWrapping
		oGrille = oWindow.Grilleapp
		Dim oRule As New BOMRule
		oRule.Window = oWindow : oRule.Wrapping = oWrapping : oRule.GrilleApp = oGrille
		Dim sValue As String = String.Empty ' holds conversion values. 
		Dim bResult As Boolean
		Dim oProps As New WindowInfo_WNPV525(oWindow) ' for faster execution of rules with large number of properties being referenced
		' Always true. This is the default step, and it must stay first so the conditional
		' steps after it can override it.
		bResult = True
		If (bResult) Then ' then branch 0 
			sValue = "2"
			sResult = sValue
			AddHistoryLogEntryStandardValueRule(69904, sResult, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Part, "2")
		End If
		' The first argument is the same rule id logged to history in the branch below, and
		' 525 is the case number of this method. Keep them together when renumbering.
		oRule.SetMainProperties(69906, 0, 0, 525, 0, 0)
		' Later steps override earlier ones: the default "2" becomes "3" for a Mortise Two
		' Point lock. If this block moved above the default, the default would always win.
		bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.ProposalEZ, oProps.QV2_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise Two Point")
		If (bResult) Then ' then branch 0 
			sValue = "3"
			sResult = sValue
			AddHistoryLogEntryStandardValueRule(69906, sResult, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Part, "3")
		End If
		Return sResult
	End Function

	''' <summary>
	''' Part quantity for case 526: 2 when either two-panel answer is chosen or the base product
	''' type is Glass, otherwise 1.
	''' </summary>
	Private Function GetWindowPartValue_Case526(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		Dim sResult As String = String.Empty
		Dim oWindow As AWindow = SourceWindow
		Dim oWrapping As MIREVELWrapping = Nothing, oGrille As AGrilleApp = Nothing
		' Set wrapping and grille variables
		oWrapping = oWindow.ParentWrapping
		oGrille = oWindow.Grilleapp
		Dim oRule As New BOMRule
		oRule.Window = oWindow : oRule.Wrapping = oWrapping : oRule.GrilleApp = oGrille
		Dim sValue As String = String.Empty ' holds conversion values. 
		Dim bResult As Boolean
		Dim oProps As New WindowInfo_WNPV526(oWindow) ' for faster execution of rules with large number of properties being referenced
		bResult = True
		If (bResult) Then ' then branch 0 
			sValue = "1"
			sResult = sValue
			AddHistoryLogEntryStandardValueRule(69912, sResult, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Part, "1")
		End If
		oRule.SetMainProperties(69915, 0, 0, 526, 0, 0)
		' The three tests form an OR chain. Each later test runs only while bResult is still
		' False, so the answer is fetched at most twice and the product type is read only when
		' neither panel answer matched. The two compared strings differ only by the "(2LITE)"
		' suffix, and each is a separate equality test.
		bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ProposalEZ, oProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Hardware, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels (2LITE)")
		If (Not bResult) Then bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ProposalEZ, oProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Hardware, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels")
		If (Not bResult) Then bResult = (oProps.iBasePType = ProductTypes.Glass)
		If (bResult) Then ' then branch 0 
			sValue = "2"
			sResult = sValue
			AddHistoryLogEntryStandardValueRule(69915, sResult, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Part, "2")
		End If
		Return sResult
	End Function

	''' <summary>
	''' Part quantity for case 527. It starts at 2 and doubles to 4 under the same conditions
	''' case 526 uses for its 2; otherwise it stays 2.
	''' </summary>
	Private Function GetWindowPartValue_Case527(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		Dim sResult As String = String.Empty
		Dim oWindow As AWindow = SourceWindow
		Dim oWrapping As MIREVELWrapping = Nothing, oGrille As AGrilleApp = Nothing
		' Set wrapping and grille variables
		oWrapping = oWindow.ParentWrapping
		oGrille = oWindow.Grilleapp
		Dim oRule As New BOMRule
		oRule.Window = oWindow : oRule.Wrapping = oWrapping : oRule.GrilleApp = oGrille
		Dim sValue As String = String.Empty ' holds conversion values. 
		Dim iValue As Single = 0 ' holds conversion values. 
		Dim iValueB As Single = 0 ' holds conversion values. 
		Dim bResult As Boolean
		Dim oProps As New WindowInfo_WNPV527(oWindow) ' for faster execution of rules with large number of properties being referenced
		bResult = True
		If (bResult) Then ' then branch 0 
			sValue = "2"
			sResult = sValue
			AddHistoryLogEntryStandardValueRule(69917, sResult, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Part, "2")
		End If
		oRule.SetMainProperties(69918, 0, 0, 527, 0, 0)
		bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ProposalEZ, oProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Hardware, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels (2LITE)")
		If (Not bResult) Then bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.ProposalEZ, oProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Hardware, "Unit Type", "Operating Panel (Exterior View)")) = "Left & Right Operating Panels")
		If (Not bResult) Then bResult = (oProps.iBasePType = ProductTypes.Glass)
		' This is a Multiply step, not a Set, so when it applies the result is the default 2
		' times 2 = 4. It relies on the default step above having put a number in sResult.
		If (bResult) Then ' then branch 0 
			sValue = "2"
			' If sResult does not parse and is empty, it becomes the error text for rule
			' 69918. If it does not parse and is not empty, it is left unchanged. If sValue
			' does not parse, sValue replaces the result.
			If (FormatAsSingle(sResult, iValue)) Then
				If (FormatAsSingle(sValue, iValueB)) Then
					iValue = iValue * iValueB
					sResult = SingleToString(iValue)
				Else
					sResult = sValue
				End If
			ElseIf (sResult.Length = 0) Then
				sResult = String.Format(m_sError, "69918", "multiply by")
			End If
			AddHistoryLogEntryStandardValueRule(69918, sResult, AssemblyID, -1, PartID, -1, BomHistoryActions.Multiply, BomHistoryTargets.Part, "2")
		End If
		Return sResult
	End Function

	''' <summary>
	''' Dispatches by assembly id to the sub-rules below. oAttributes is built once here and
	''' passed down so the width-based rule can look up the frame width dimension.
	''' </summary>
	Private Function GetWindowPartValue_Case512(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		Dim sResult As String = String.Empty
		Dim oWindow As AWindow = SourceWindow
		Dim oWrapping As MIREVELWrapping = Nothing, oGrille As AGrilleApp = Nothing
		' Set wrapping and grille variables
		oWrapping = oWindow.ParentWrapping
		oGrille = oWindow.Grilleapp
		Dim oAttributes As BOMLookupRoutineAttributes
		Dim oRule As New BOMRule
		oRule.Window = oWindow : oRule.Wrapping = oWrapping : oRule.GrilleApp = oGrille
		Dim bResult As Boolean
		Dim oProps As New WindowInfo_WNPV512(oWindow) ' for faster execution of rules with large number of properties being referenced
		oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
		' Assemblies 214 and 215 get the fixed 1, and 216 gets the width-based rule. The tests
		' cannot both be true, so at most one sub-rule runs. Any other assembly gets an empty
		' string.
		bResult = (AssemblyID = 214)
		If (Not bResult) Then bResult = (AssemblyID = 215)
		If (bResult) Then ' then branch 0 
			' sResult is passed in so a sub-rule can build on the value so far; at this point
			' it is still empty.
			sResult = GetWindowPartValue_Case512_R88042(AssemblyID, PartID, sResult, oRule, oProps, oAttributes)
		End If
		bResult = (AssemblyID = 216)
		If (bResult) Then ' then branch 0 
			sResult = GetWindowPartValue_Case512_R86933(AssemblyID, PartID, sResult, oRule, oProps, oAttributes)
		End If
		Return sResult
	End Function

	''' <summary>
	''' Always returns "1". The filter in the header is not evaluated in this method.
	''' </summary>
	Private Function GetWindowPartValue_Case512_R88042(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV512, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sValue As String = String.Empty
		Dim bResult As Boolean
		' Type: Standard Value 
		' Section: Part Attributes 
		' Part: Carriage Assembly (3474), UseDefaultParts () 
		' Part Value: 1
		' Filter: <    ((A=BOMM V,75204{=Fixed Sash}+C=BOMV V,3219{=13/16-20"
		' NOTES: QA7-P-053: Rule for Mull Assembly Material Impact B/M.  Using MX0493 as reference
		' NOTES:      set Dimension Value = (ISNUMERIC: 7 LINEAL FT, 0 EACH) & Commodity Code, QL0 = 20GAGE
		bResult = True
		If (bResult) Then ' then branch 0
			sValue = "1"
			rc = sValue
			AddHistoryLogEntryStandardValueRule(88040, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Part, "1")
		End If
		Return rc
	End Function

	''' <summary>
	''' Chooses between a fixed quantity and a width-driven length for assembly 216. If neither
	''' branch runs, the incoming rc is returned as it was.
	''' </summary>
	Private Function GetWindowPartValue_Case512_R86933(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV512, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim bResult As Boolean
		' Type: Standard Value 
		' Section: Part Attributes 
		' Part: Carriage Assembly (3474), UseDefaultParts () 
		' Part Value: ((A=BOMV V,74470{=One} x C=BOMV V,74761{=Carriage Track})) + ISNULL A = (GG=BOMV V,73126{=1/2" } & C=BOMV V,74779{=Nylon}) + B=BOMV V,74469{=Two}x(A + B) x 2 x C=BOMV V,74780{=Aluminum Extrusion} + NOT ISBLANK(A) = BOMV Depth-(BOMV V,74806{=1/2"+BOMV V,74468{=1})
		' Filter: <    ((     >     (A=BOMV V,75204{=Fixed Sash}+B=BOMV V,0{=}+C=BOMV V,3219{=13/16-20"
		' NOTES: QA7-P-053: Rule for Mull Assembly Material Impact B/M.  Using MX0493 as reference
		' NOTES:      3 LINEAL FT, 1 EACH Commodity Code, QL0 = 100% LONG BB
		' NOTES:      - 5/16" & 1/4" corner keystock : each / (ISNUMERIC: 5 LINEAL FT, 0 EACH)
		' NOTES:      - 1/4" x .500" length keystock: each / (ISNUMERIC: 1 LINEAL FT, 0 EACH)
		' NOTES:      QL0 = .080 GAGE EXTRUSION
		' NOTES:      Dimension Value starts at (BOMV V,74497{1=Last})
		' NOTES:     QA7-F-067. Increased the Aluminum insert and Nylon for Keystock
		' NOTES:     QA7-F-067. Increased the Aluminum insert length
		bResult = (winProps.DV1_FrameWidthValue <= 94.5)
		' Both tests read the same width and split at 94.5. Exactly 94.5 takes the fixed
		' quantity of 1; anything larger takes the formula.
		If (bResult) Then ' then branch 0
			rc = GetWindowPartValue_Case512_R86934(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
		End If
		bResult = (winProps.DV1_FrameWidthValue > 94.5)
		If (bResult) Then ' then branch 1
			rc = GetWindowPartValue_Case512_R86936(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
		End If
		Return rc
	End Function

	''' <summary>
	''' Fixed quantity of 1 for frame widths of 94.5 and below. The width test is made by the
	''' caller, not here.
	''' </summary>
	Private Function GetWindowPartValue_Case512_R86934(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV512, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sValue As String = String.Empty
		Dim bResult As Boolean
		' Type: Standard Value 
		' Section: Part Attributes 
		' Part: Carriage Assembly (3474), UseDefaultParts () 
		' Part Value: 1
		' NOTES: QA7-P-053: Rule for Mull Assembly Material Impact B/M.  Using MX0493 as reference
		' NOTES:      3 LINEAL FT, 1 EACH Commodity Code, QL0 = 100% LONG BB
		' NOTES:      - 5/16" & 1/4" corner keystock : each / (ISNUMERIC: 5 LINEAL FT, 0 EACH)
		' NOTES:      - 1/4" x .500" length keystock: each / (ISNUMERIC: 1 LINEAL FT, 0 EACH)
		' NOTES:     QA7-F-067. Increased the Aluminum insert and Nylon for Keystock
		' NOTES:     QA7-F-067. Increased the Aluminum insert length
		bResult = True
		If (bResult) Then ' then branch 0
			sValue = "1"
			rc = sValue
			AddHistoryLogEntryStandardValueRule(86935, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Part, "1")
		End If
		Return rc
	End Function

	''' <summary>
	''' Cut length for frames wider than 94.5, worked as (Frame Width - 1.5) / 95.5 * 1.15. A
	''' width of 97 gives 95.5 / 95.5 * 1.15 = 1.15, and a width of 96.5 gives 95 / 95.5 * 1.15
	''' ≈ 1.144. Just above the split, 94.6 gives 93.1 / 95.5 * 1.15 ≈ 1.12. The value therefore
	''' steps up from the fixed 1 that the other branch uses at 94.5 and below.
	''' </summary>
	Private Function GetWindowPartValue_Case512_R86936(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPV512, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sValue As String = String.Empty
		Dim bResult As Boolean
		' Type: Standard Value 
		' Section: Part Attributes 
		' Part: Carriage Assembly (3474), UseDefaultParts () 
		' Part Value: Frame Width - 1.5, divided by 95.5, multiplied by 1.15
		' NOTES: QA7-P-053: Rule for Mull Assembly Material Impact B/M.  Using MX0493 as reference
		' NOTES:      3 LINEAL FT, 1 EACH Commodity Code, QL0 = 100% LONG BB
		' NOTES:      - 5/16" & 1/4" corner keystock : each / (ISNUMERIC: 5 LINEAL FT, 0 EACH)
		' NOTES:      - 1/4" x .500" length keystock: each / (ISNUMERIC: 1 LINEAL FT, 0 EACH)
		' NOTES:      QL0 = .080 GAGE EXTRUSION
		' NOTES:      Dimension Value starts at (BOMV V,74497{1=Last})
		' NOTES:     QA7-F-067. Increased the Aluminum insert and Nylon for Keystock
		' NOTES:     QA7-F-067. Increased the Aluminum insert length
		Dim iValue As Single = 0 ' holds conversion values. 
		Dim iValueB As Single = 0 ' holds conversion values. 
		bResult = True
		If (bResult) Then ' then branch 0
			' The length comes from the "Frame Width" dimension lookup, but the caller picks
			' this branch with winProps.DV1_FrameWidthValue. Both must give the same width, or
			' the 94.5 split will not line up with the formula.
			sValue = GetWindowDimensionValue(oAttributes, "Frame Width")
			rc = sValue
			AddHistoryLogEntryVirtualFunctionRule(86937, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Part, "Get Dimension Value (Window)", "Frame Width")
			sValue = "1.5"
			' Every step reads rc back from the string made by SingleToString, so each later
			' step works on that string's precision. If rc does not parse and is empty, it
			' becomes the error text for rule 86938. If it does not parse and is not empty, it
			' passes through unchanged.
			If (FormatAsSingle(rc, iValue)) Then
				If (FormatAsSingle(sValue, iValueB)) Then
					iValue = iValue - iValueB
					rc = SingleToString(iValue)
				Else
					rc = sValue
				End If
			ElseIf (rc.Length = 0) Then
				rc = String.Format(m_sError, "86938", "subtract from")
			End If
			' History is written after each step, so the log shows the intermediate values.
			' For a width of 97 it shows 95.5, then 1, then 1.15.
			AddHistoryLogEntryStandardValueRule(86938, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Subtract, BomHistoryTargets.Part, "1.5")
			sValue = "95.5"
			' Error text left by the subtract step goes through here unchanged as long as it
			' does not parse as a number, so the first failing step is the one reported. The
			' rule ids in the error texts (86938, 88028, 88027) match the history ids logged
			' after each step.
			If (FormatAsSingle(rc, iValue)) Then
				If (FormatAsSingle(sValue, iValueB)) Then
					iValue = iValue / iValueB
					rc = SingleToString(iValue)
				Else
					rc = sValue
				End If
			ElseIf (rc.Length = 0) Then
				rc = String.Format(m_sError, "88028", "divide by")
			End If
			' This logs the value after the divide step; dividing by the literal 95.5 never
			' divides by zero.
			AddHistoryLogEntryStandardValueRule(88028, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Divide, BomHistoryTargets.Part, "95.5")
			sValue = "1.15"
			If (FormatAsSingle(rc, iValue)) Then
				If (FormatAsSingle(sValue, iValueB)) Then
					iValue = iValue * iValueB
					rc = SingleToString(iValue)
				Else
					rc = sValue
				End If
			ElseIf (rc.Length = 0) Then
				rc = String.Format(m_sError, "88027", "multiply by")
			End If
			' This logs the final value that is returned, which for a width of 97 is 1.15.
			AddHistoryLogEntryStandardValueRule(88027, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Multiply, BomHistoryTargets.Part, "1.15")
		End If
		Return rc
	End Function

	''' <summary>
	''' Always returns 1. Per the header note, the lock count here is not the number of spacers,
	''' so it is not tied to any spacer quantity.
	''' </summary>
	Private Function GetWindowPartValue_Case516(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		Dim sResult As String = String.Empty
		Dim oWindow As AWindow = SourceWindow
		Dim oWrapping As MIREVELWrapping = Nothing, oGrille As AGrilleApp = Nothing
		' Set wrapping and grille variables
		oWrapping = oWindow.ParentWrapping
		oGrille = oWindow.Grilleapp
		Dim oRule As New BOMRule
		oRule.Window = oWindow : oRule.Wrapping = oWrapping : oRule.GrilleApp = oGrille
		Dim sValue As String = String.Empty ' holds conversion values. 
		Dim bResult As Boolean
		' Part Value: 1                       ; Comment: "Due to how this is handled in Wichita the number of locks isn't the same as the number of spacers"
		' NOTES: QA7-F-065. Increased the Lock Quantity per requirements.
		bResult = True
		If (bResult) Then ' then branch 0
			sValue = "1"
			sResult = sValue
			AddHistoryLogEntryStandardValueRule(69832, sResult, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Part, "1")
		End If
		Return sResult
	End Function

	''' <summary>
	''' Always returns 1. No condition is tested in this method.
	''' </summary>
	Private Function GetWindowPartValue_Case517(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		Dim sResult As String = String.Empty
		Dim oWindow As AWindow = SourceWindow
		Dim oWrapping As MIREVELWrapping = Nothing, oGrille As AGrilleApp = Nothing
		' Set wrapping and grille variables
		oWrapping = oWindow.ParentWrapping
		oGrille = oWindow.Grilleapp
		Dim oRule As New BOMRule
		oRule.Window = oWindow : oRule.Wrapping = oWrapping : oRule.GrilleApp = oGrille
		Dim sValue As String = String.Empty ' holds conversion values. 
		Dim bResult As Boolean
		' Part Value: 1
		' NOTES: QA7-P-053: Rule for Mull Assembly Material Impact B/M.  Using MX0493 as reference
		' NOTES:     Update to 3/16" Tubing Plug Bundle (Thin Profile Hardware)
		bResult = True
		If (bResult) Then ' then branch 0
			sValue = "1"
			sResult = sValue
			AddHistoryLogEntryStandardValueRule(69862, sResult, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Part, "1")
		End If
		Return sResult
	End Function

	''' <summary>
	''' Always returns 1. No condition is tested in this method.
	''' </summary>
	Private Function GetWindowPartValue_Case518(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		Dim sResult As String = String.Empty
		Dim oWindow As AWindow = SourceWindow
		Dim oWrapping As MIREVELWrapping = Nothing, oGrille As AGrilleApp = Nothing
		' Set wrapping and grille variables
		oWrapping = oWindow.ParentWrapping
		oGrille = oWindow.Grilleapp
		Dim oRule As New BOMRule
		oRule.Window = oWindow : oRule.Wrapping = oWrapping : oRule.GrilleApp = oGrille
		Dim sValue As String = String.Empty ' holds conversion values. 
		Dim bResult As Boolean
		' Part Value: 1
		' NOTES: QA7-P-053: Rule for Mull Assembly Material Impact B/M.  Using MX0493 as reference
		bResult = True
		If (bResult) Then ' then branch 0
			sValue = "1"
			sResult = sValue
			AddHistoryLogEntryStandardValueRule(69863, sResult, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Part, "1")
		End If
		Return sResult
	End Function

	''' <summary>
	''' Part quantity for case 520. It is 2 for a Level 40 handle with either backplate or for a
	''' Mortise One Point lock, and 3 for Mortise Two Point. There is no default step, so any
	''' other lock type returns an empty string.
	''' </summary>
	Private Function GetWindowPartValue_Case520(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		Dim sResult As String = String.Empty
		Dim oWindow As AWindow = SourceWindow
		Dim oWrapping As MIREVELWrapping = Nothing, oGrille As AGrilleApp = Nothing
		' Set wrapping and grille variables
		oWrapping = oWindow.ParentWrapping
		oGrille = oWindow.Grilleapp
		Dim oRule As New BOMRule
		oRule.Window = oWindow : oRule.Wrapping = oWrapping : oRule.GrilleApp = oGrille
		Dim sValue As String = String.Empty ' holds conversion values. 
		Dim bResult As Boolean
		Dim oProps As New WindowInfo_WNPV520(oWindow) ' for faster execution of rules with large number of properties being referenced
		oRule.SetMainProperties(69871, 0, 0, 520, 0, 0)
		bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.ProposalEZ, oProps.QV2_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Level 40 Handle w/ Regular Backplate")
		' The doubled quotes are the Visual Basic escape for a quote, so the text compared is:
		' Level 40 Handle w/ "D" Backplate.
		If (Not bResult) Then bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.ProposalEZ, oProps.QV2_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Level 40 Handle w/ ""D"" Backplate")
		If (Not bResult) Then bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.ProposalEZ, oProps.QV2_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise One Point")
		If (bResult) Then ' then branch 0 
			sValue = "2"
			sResult = sValue
			AddHistoryLogEntryStandardValueRule(69871, sResult, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Part, "2")
		End If
		' This group runs after the first one. If both matched, the 3 would replace the 2.
		' Each group sets its own rule id before reading the lock type.
		oRule.SetMainProperties(69872, 0, 0, 520, 0, 0)
		bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.ProposalEZ, oProps.QV2_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise Two Point")
		If (bResult) Then ' then branch 0 
			sValue = "3"
			sResult = sValue
			AddHistoryLogEntryStandardValueRule(69872, sResult, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Part, "3")
		End If
		Return sResult
	End Function

	''' <summary>
	''' Part quantity for case 521: 1 by default, doubled to 2 when the base product type is
	''' Glass.
	''' </summary>
	Private Function GetWindowPartValue_Case521(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		Dim sResult As String = String.Empty
		Dim oWindow As AWindow = SourceWindow
		Dim oWrapping As MIREVELWrapping = Nothing, oGrille As AGrilleApp = Nothing
		' Set wrapping and grille variables
		oWrapping = oWindow.ParentWrapping
		oGrille = oWindow.Grilleapp
		Dim oRule As New BOMRule
		oRule.Window = oWindow : oRule.Wrapping = oWrapping : oRule.GrilleApp = oGrille
		Dim sValue As String = String.Empty ' holds conversion values. 
		Dim iValue As Single = 0 ' holds conversion values. 
		Dim iValueB As Single = 0 ' holds conversion values. 
		Dim bResult As Boolean
		Dim oProps As New WindowInfo_WNPV521(oWindow) ' for faster execution of rules with large number of properties being referenced
		bResult = True
		If (bResult) Then ' then branch 0
			sValue = "1"
			sResult = sValue
			AddHistoryLogEntryStandardValueRule(69875, sResult, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Part, "1")
		End If
		bResult = (oProps.iBasePType = ProductTypes.Glass)
		If (bResult) Then ' then branch 1 
			sValue = "2"
			' The same parse rules apply as in the other Multiply steps. An unparseable empty
			' result becomes the error text for rule 69881; 1 times 2 gives 2.
			If (FormatAsSingle(sResult, iValue)) Then
				If (FormatAsSingle(sValue, iValueB)) Then
					iValue = iValue * iValueB
					sResult = SingleToString(iValue)
				Else
					sResult = sValue
				End If
			ElseIf (sResult.Length = 0) Then
				sResult = String.Format(m_sError, "69881", "multiply by")
			End If
			AddHistoryLogEntryStandardValueRule(69881, sResult, AssemblyID, -1, PartID, -1, BomHistoryActions.Multiply, BomHistoryTargets.Part, "2")
		End If
		Return sResult
	End Function

	''' <summary>
	''' Always returns 1. The filter listed in the header is not evaluated in this method.
	''' </summary>
	Private Function GetWindowPartValue_Case506(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		Dim sResult As String = String.Empty
		Dim oWindow As AWindow = SourceWindow
		Dim oWrapping As MIREVELWrapping = Nothing, oGrille As AGrilleApp = Nothing
		' Set wrapping and grille variables
		oWrapping = oWindow.ParentWrapping
		oGrille = oWindow.Grilleapp
		Dim oRule As New BOMRule
		oRule.Window = oWindow : oRule.Wrapping = oWrapping : oRule.GrilleApp = oGrille
		Dim sValue As String = String.Empty ' holds conversion values. 
		Dim bResult As Boolean
		' Type: Standard Value 
		' Section: Part Attributes 
		' Part: One Piece Z-Bar 
		' Part Value: 1
		' Filter: (A=BOMM V,76111{=Low E,Stationary} + A=BOMM V,75113{=Low E,Stationary} + A=BOMM V,76389{=Low E,Stationary (High Impact)})
		' NOTES: MS0551- 1.5 LINEAL FT, 0 EACH Commodity Code, QL0 = 100% .625" long
		bResult = True
		If (bResult) Then ' then branch 0
			sValue = "1"
			sResult = sValue
			AddHistoryLogEntryStandardValueRule(69563, sResult, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Part, "1")
		End If
		Return sResult
	End Function

	''' <summary>
	''' Part quantity for case 507: 2 for series 5, 6 or 21. There is no default step, so every
	''' other series returns an empty string.
	''' </summary>
	Private Function GetWindowPartValue_Case507(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		Dim sResult As String = String.Empty
		Dim oWindow As AWindow = SourceWindow
		Dim oWrapping As MIREVELWrapping = Nothing, oGrille As AGrilleApp = Nothing
		' Set wrapping and grille variables
		oWrapping = oWindow.ParentWrapping
		oGrille = oWindow.Grilleapp
		Dim oRule As New BOMRule
		oRule.Window = oWindow : oRule.Wrapping = oWrapping : oRule.GrilleApp = oGrille
		Dim sValue As String = String.Empty ' holds conversion values. 
		Dim bResult As Boolean
		Dim oProps As New WindowInfo_WNPV507(oWindow) ' for faster execution of rules with large number of properties being referenced
		' The series tests are an OR chain, and each runs only while no earlier series has
		' matched.
		bResult = (oProps.iSeriesID = 5)
		If (Not bResult) Then bResult = (oProps.iSeriesID = 6)
		If (Not bResult) Then bResult = (oProps.iSeriesID = 21)
		If (bResult) Then ' then branch 0 
			sValue = "2"
			sResult = sValue
			AddHistoryLogEntryStandardValueRule(86658, sResult, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Part, "2")
		End If
		Return sResult
	End Function

	''' <summary>
	''' Always returns 1. The filter listed in the header is not evaluated in this method.
	''' </summary>
	Private Function GetWindowPartValue_Case508(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		Dim sResult As String = String.Empty
		Dim oWindow As AWindow = SourceWindow
		Dim oWrapping As MIREVELWrapping = Nothing, oGrille As AGrilleApp = Nothing
		' Set wrapping and grille variables
		oWrapping = oWindow.ParentWrapping
		oGrille = oWindow.Grilleapp
		Dim oRule As New BOMRule
		oRule.Window = oWindow : oRule.Wrapping = oWrapping : oRule.GrilleApp = oGrille
		Dim sValue As String = String.Empty ' holds conversion values. 
		Dim bResult As Boolean
		' Type: Standard Value 
		' Section: Part Attributes 
		' Part: Calla Clip to Calla Glass Seal 
		' Part Value: 1
		' Filter: A = BOMM V,76111{=Low E,Stationary} + A= BOMM V,76389{=Low E,Stationary (High Impact)}
		' NOTES: MS0551- 0.00555556 Total Area, 0 LINEAL FT, 1 EACH Commodity Code, QL0 = Flat Pack
		' NOTES:      Change QL0 = Kit Pack Service Part Kit
		bResult = True
		If (bResult) Then ' then branch 0
			sValue = "1"
			sResult = sValue
			AddHistoryLogEntryStandardValueRule(69660, sResult, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Part, "1")
		End If
		Return sResult
	End Function

	''' <summary>
	''' Always returns 1. The filter listed in the header is not evaluated in this method.
	''' </summary>
	Private Function GetWindowPartValue_Case509(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		Dim sResult As String = String.Empty
		Dim oWindow As AWindow = SourceWindow
		Dim oWrapping As MIREVELWrapping = Nothing, oGrille As AGrilleApp = Nothing
		' Set wrapping and grille variables
		oWrapping = oWindow.ParentWrapping
		oGrille = oWindow.Grilleapp
		Dim oRule As New BOMRule
		oRule.Window = oWindow : oRule.Wrapping = oWrapping : oRule.GrilleApp = oGrille
		Dim sValue As String = String.Empty ' holds conversion values. 
		Dim bResult As Boolean
		' Type: Standard Value 
		' Section: Part Attributes 
		' Part: M-Bar 
		' Part Value: 1
		' Filter: A = BOMM V,76111{=Low E,Stationary} + A= BOMM V,76389{=Low E,Stationary (High Impact)}
		' NOTES: MS0551- 1.5 LINEAL FT, 0 EACH Commodity Code, QL0 = 100% .625" long
		bResult = True
		If (bResult) Then ' then branch 0
			sValue = "1"
			sResult = sValue
			AddHistoryLogEntryStandardValueRule(69661, sResult, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Part, "1")
		End If
		Return sResult
	End Function

	''' <summary>
	''' Always returns 1. The filter listed in the header is not evaluated in this method.
	''' </summary>
	Private Function GetWindowPartValue_Case510(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		Dim sResult As String = String.Empty
		Dim oWindow As AWindow = SourceWindow
		Dim oWrapping As MIREVELWrapping = Nothing, oGrille As AGrilleApp = Nothing
		' Set wrapping and grille variables
		oWrapping = oWindow.ParentWrapping
		oGrille = oWindow.Grilleapp
		Dim oRule As New BOMRule
		oRule.Window = oWindow : oRule.Wrapping = oWrapping : oRule.GrilleApp = oGrille
		Dim sValue As String = String.Empty ' holds conversion values. 
		Dim bResult As Boolean
		' Type: Standard Value 
		' Section: Part Attributes 
		' Part: Tee Bar 
		' Part Value: 1
		' Filter: A = BOMM V,76111{=Low E,Stationary} + A= BOMM V,76389{=Low E,Stationary (High Impact)}
		' NOTES: MS0551- 3 LINEAL FT, 0 EACH Commodity Code, QL0 = 100% .625" short
		bResult = True
		If (bResult) Then ' then branch 0
			sValue = "1"
			sResult = sValue
			AddHistoryLogEntryStandardValueRule(69662, sResult, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Part, "1")
		End If
		Return sResult
	End Function

	''' <summary>
	''' Always returns 2. The filter listed in the header is not evaluated in this method.
	''' </summary>
	Private Function GetWindowPartValue_Case511(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		Dim sResult As String = String.Empty
		Dim oWindow As AWindow = SourceWindow
		Dim oWrapping As MIREVELWrapping = Nothing, oGrille As AGrilleApp = Nothing
		' Set wrapping and grille variables
		oWrapping = oWindow.ParentWrapping
		oGrille = oWindow.Grilleapp
		Dim oRule As New BOMRule
		oRule.Window = oWindow : oRule.Wrapping = oWrapping : oRule.GrilleApp = oGrille
		Dim sValue As String = String.Empty ' holds conversion values. 
		Dim bResult As Boolean
		' Type: Standard Value 
		' Section: Part Attributes 
		' Part: Screen Retainer 
		' Part Value: 2
		' Filter: A = BOMM V,76111{=Low E,Stationary} + A= BOMM V,76389{=Low E,Stationary (High Impact)}
		' NOTES: MS0551- 0.88888888 Total Area, 0 LINEAL FT, 2 EACH Commodity Code, QL0 = .125" (½") depth BB retainer w/ 1 .75" (3/4") adjustment
		bResult = True
		If (bResult) Then ' then branch 0
			sValue = "2"
			sResult = sValue
			AddHistoryLogEntryStandardValueRule(69663, sResult, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Part, "2")
		End If
		Return sResult
	End Function

	''' <summary>
	''' Always returns 1. The filter listed in the header is not evaluated in this method.
	''' </summary>
	Private Function GetWindowPartValue_Case503(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		Dim sResult As String = String.Empty
		Dim oWindow As AWindow = SourceWindow
		Dim oWrapping As MIREVELWrapping = Nothing, oGrille As AGrilleApp = Nothing
		' Set wrapping and grille variables
		oWrapping = oWindow.ParentWrapping
		oGrille = oWindow.Grilleapp
		Dim oRule As New BOMRule
		oRule.Window = oWindow : oRule.Wrapping = oWrapping : oRule.GrilleApp = oGrille
		Dim sValue As String = String.Empty ' holds conversion values. 
		Dim bResult As Boolean
		' Type: Standard Value 
		' Section: Part Attributes 
		' Part: Deflector 
		' Part Value: 1
		' Filter: A=BOMV V,9498{=Shim Zee to Zee}
		' NOTES: MS0637 - 1.5 LINEAL FT, 0 EACH Commodity Code, QL0 = With Fasteners - W8.5" H.5" CP .875" FP.875"
		bResult = True
		If (bResult) Then ' then branch 0
			sValue = "1"
			sResult = sValue
			AddHistoryLogEntryStandardValueRule(69521, sResult, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Part, "1")
		End If
		Return sResult
	End Function

	''' <summary>
	''' Always returns 1. The filter listed in the header is not evaluated in this method.
	''' </summary>
	Private Function GetWindowPartValue_Case499(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		Dim sResult As String = String.Empty
		Dim oWindow As AWindow = SourceWindow
		Dim oWrapping As MIREVELWrapping = Nothing, oGrille As AGrilleApp = Nothing
		' Set wrapping and grille variables
		oWrapping = oWindow.ParentWrapping
		oGrille = oWindow.Grilleapp
		Dim oRule As New BOMRule
		oRule.Window = oWindow : oRule.Wrapping = oWrapping : oRule.GrilleApp = oGrille
		Dim sValue As String = String.Empty ' holds conversion values. 
		Dim bResult As Boolean
		' Type: Standard Value 
		' Section: Part Attributes 
		' Part: A location End Kit 
		' Part Value: 1
		' Filter: (B=BOMM V,76208{=C/F Balance Stat +}+ B=BOMM V,76208{=C/F Balance Stat +} + B=BOMM V,76208{=C/F Balance Stat +} + B=BOMM V,76112{=C/F Balance Str +} + B=BOMM V,76112{=C/F Balance Str +} + B=BOMM V,76112{=C/F Balance Str +} + B=BOMM V,76113{=C/F Balance Str +Cam Latch} + B=BOMM V,76113{=C/F Balance Str +Cam Latch} + B=BOMM V,76113{=C/F Balance Str +Cam Latch} + B=BOMM V,76386{=Bi-Part}) x A=BOMM V,76111{=Low E,Stationary} x OR(BOMM "Wizard Type"=BOMV V,22{=Single Hung} + BOMM "Wizard Type"=BOMV V,23{=Horizontal Roller})   -> NOT BOMM " End"=BOMV V,1966{=C}
		' NOTES: MS0551- 0.022222224 Total Area, 0 LINEAL FT, 1 EACH Commodity Code, QL0 = Flat Pack
		' NOTES:      Change QL0 = Kit Pack
		bResult = True
		If (bResult) Then ' then branch 0
			sValue = "1"
			sResult = sValue
			AddHistoryLogEntryStandardValueRule(69527, sResult, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Part, "1")
		End If
		Return sResult
	End Function

	''' <summary>
	''' Always returns 1. The filter listed in the header is not evaluated in this method.
	''' </summary>
	Private Function GetWindowPartValue_Case495(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
		Dim sResult As String = String.Empty
		Dim oWindow As AWindow = SourceWindow
		Dim oWrapping As MIREVELWrapping = Nothing, oGrille As AGrilleApp = Nothing
		' Set wrapping and grille variables
		oWrapping = oWindow.ParentWrapping
		oGrille = oWindow.Grilleapp
		Dim oRule As New BOMRule
		oRule.Window = oWindow : oRule.Wrapping = oWrapping : oRule.GrilleApp = oGrille
		Dim sValue As String = String.Empty ' holds conversion values. 
		Dim bResult As Boolean
		' Type: Standard Value 
		' Section: Part Attributes 
		' Part: B location end kit 
		' Part Value: 1
		' Filter: (B=BOMM V,76212{=C/F Balance Stat -}+ B=BOMM V,76212{=C/F Balance Stat -} + B=BOMM V,76212{=C/F Balance Stat -} + B=BOMM V,76091{=C/F Balance Str, -} + B=BOMM V,76091{=C/F Balance Str, -} + B=BOMM V,76091{=C/F Balance Str, -} + B=BOMM V,76114{=C/F Balance Str -, Cam Latch} + B=BOMM V,76114{=C/F Balance Str -, Cam Latch} + B=BOMM V,76114{=C/F Balance Str -, Cam Latch} + B=BOMM V,76387{=Bi-Parting} x A=BOMM V,76111{=Low E,Stationary}x OR(BOMM "Wizard Type"=BOMV V,22{=Single Hung} + BOMM "Wizard Type"=BOMV V,23{=Horizontal Roller}) ->NOT BOMM "Jamb Type"=BOMV V,6742{=Tube End Jamb}) 
		' NOTES: MS0551- 0.022222224 Total Area, 0 LINEAL FT, 1 EACH Commodity Code, QL0 = Flat Pack
		' NOTES:      Change QL0 = Kit Pack
		bResult = True
		If (bResult) Then ' then branch 0
			sValue = "1"
			sResult = sValue
			AddHistoryLogEntryStandardValueRule(69528, sResult, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Part, "1")
		End If
		Return sResult
	End Function

End Class
