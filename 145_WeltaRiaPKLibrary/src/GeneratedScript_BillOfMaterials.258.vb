' Works out bill-of-materials instruction values for a window by running rules in a fixed order,
' where each matching rule overwrites the result, so the last match wins. Rules test configuration
' answers read through CSRuleVariableValue. Each takes its value from a lookup table, a fixed
' text, a window dimension, another assembly's instruction or a named custom function, and records
' the outcome through an AddHistoryLogEntry method. Methods ending in a rule number start from the
' caller's rc and prepared rule, while the others build their own BOMRule and attributes from a
' source window and start from an empty string. Named custom conditions are cached on the window
' property object through CFNotSet flags.
Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

	''' <summary>
	''' Applies the rules of case 522 for rule 57770. At most one of the four lookups can match,
	''' because the configuration either is QuicVue or is not, and the swing answer is compared
	''' against two different texts. Fixed-value rule 57490 then runs last and may replace that
	''' lookup result with "SL-FX". rc is passed by value, so when nothing matches the caller's own
	''' value is returned. The caller must supply oRule and winProps; winProps is also written to
	''' when the custom condition is cached.
	''' </summary>
	Private Function GetWindowInstructionValue_Case522_R57770(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV522, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		Dim tmpResult As String
		Dim rcResult As String = String.Empty
		Dim condResult As Boolean

		tmpResult = ""

		' SetMainProperties is called before each rule's condition so that the CSRuleVariableValue
		' calls that follow receive oRule carrying this rule's number (42613 here) together with
		' case 522.
		oRule.SetMainProperties(42613, 0, 522, 0, 0, 0)

		' Matches non-QuicVue inswing units. AndAlso skips reading the swing answer when the
		' configuration test already fails.
		condResult = (winProps.iPConf <> ProductConfigurations.QuicVue AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.DropDownListItemText, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.Dimensions_AssemblyInfo_Customer, "Unit Type", "Swing Orientation")) = "Inswing")
		If condResult Then
			''ACTION: History LookupTable Rule
			''SearchTable: Product ID Panel 4 Operation (269) -> Output Table: Result Panel 4 Operation Sidelite Inswing (313)
			oRule.SetLookupProperties(269, 313, "Panel 4 Operation Sidelite Inswing")
			' For non-QuicVue units the search key is the configuration/venting answer, not the
			' plain operation/venting answer, and it feeds sidelite tables 313 and 418.
			tmpResult = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.DropDownListItemText, winProps.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.LookupTable_Input, "Unit Type", "Configuration Operation / Venting"))
			' The key is looked up in output table "313" with both other criteria empty. The
			' returned text replaces rc without any check for a miss.
			rcResult = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupAttribute(tmpResult, String.Empty, String.Empty, "313")
			' rc is overwritten here rather than returned at once, so the fixed-value rule further
			' down can still replace it.
			rc = rcResult
			''Log the results
			AddHistoryLogEntryLookupTableRule(42613, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Result, NonCS_BillOfMaterials.BomHistoryTargets.Quantity, "Panel 4 Operation Sidelite Inswing")
		End If ' LookupTable
		oRule.SetMainProperties(55496, 0, 522, 0, 0, 0)

		' Same as rule 42613 but for outswing units and table 418. The two can never both match,
		' because the swing answer cannot equal both texts.
		condResult = (winProps.iPConf <> ProductConfigurations.QuicVue AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.DropDownListItemText, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.Dimensions_AssemblyInfo_Customer, "Unit Type", "Swing Orientation")) = "Outswing")
		If condResult Then
			''ACTION: History LookupTable Rule
			''SearchTable: Product ID Panel 4 Operation (360) -> Output Table: Result Panel 4 Operation Sidelite Outswing (418)
			oRule.SetLookupProperties(360, 418, "Panel 4 Operation Sidelite Outswing")
			tmpResult = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.DropDownListItemText, winProps.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.LookupTable_Input, "Unit Type", "Configuration Operation / Venting"))
			rcResult = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupAttribute(tmpResult, String.Empty, String.Empty, "418")
			rc = rcResult
			''Log the results
			AddHistoryLogEntryLookupTableRule(55496, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Result, NonCS_BillOfMaterials.BomHistoryTargets.Quantity, "Panel 4 Operation Sidelite Outswing")
		End If ' LookupTable
		oRule.SetMainProperties(42614, 0, 522, 0, 0, 0)

		' QuicVue units use the standard tables 314 and 422 instead, keyed on the
		' operation/venting answer.
		condResult = (winProps.iPConf = ProductConfigurations.QuicVue AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.DropDownListItemText, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.Dimensions_AssemblyInfo_Customer, "Unit Type", "Swing Orientation")) = "Inswing")
		If condResult Then
			''ACTION: History LookupTable Rule
			''SearchTable: Product ID Panel 4 Operation (270) -> Output Table: Result Panel 4 Operation Standard Inswing (314)
			oRule.SetLookupProperties(270, 314, "Panel 4 Operation Standard Inswing")
			' This is the plain operation/venting field, unlike the configuration field used for
			' the non-QuicVue tables above.
			tmpResult = CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_OperationVentingAnswer", RuleVariableTypes.DropDownListItemText, winProps.QV5_UnitType_OperationVentingAnswer, RuleSections.LookupTable_Input, "Unit Type", "Operation / Venting"))
			rcResult = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupAttribute(tmpResult, String.Empty, String.Empty, "314")
			rc = rcResult
			''Log the results
			AddHistoryLogEntryLookupTableRule(42614, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Result, NonCS_BillOfMaterials.BomHistoryTargets.Quantity, "Panel 4 Operation Standard Inswing")
		End If ' LookupTable
		oRule.SetMainProperties(55497, 0, 522, 0, 0, 0)

		condResult = (winProps.iPConf = ProductConfigurations.QuicVue AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.DropDownListItemText, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.Dimensions_AssemblyInfo_Customer, "Unit Type", "Swing Orientation")) = "Outswing")
		If condResult Then
			''ACTION: History LookupTable Rule
			''SearchTable: Product ID Panel 4 Operation (364) -> Output Table: Result Panel 4 Operation Standard Outswing (422)
			oRule.SetLookupProperties(364, 422, "Panel 4 Operation Standard Outswing")
			tmpResult = CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_OperationVentingAnswer", RuleVariableTypes.DropDownListItemText, winProps.QV5_UnitType_OperationVentingAnswer, RuleSections.LookupTable_Input, "Unit Type", "Operation / Venting"))
			' Same key as rule 42614, but read from output table "422" for outswing.
			rcResult = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupAttribute(tmpResult, String.Empty, String.Empty, "422")
			rc = rcResult
			''Log the results
			AddHistoryLogEntryLookupTableRule(55497, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Result, NonCS_BillOfMaterials.BomHistoryTargets.Quantity, "Panel 4 Operation Standard Outswing")
		End If ' LookupTable
		' Rule 57490 is a chain of alternatives joined as an OR. Each later block runs only while
		' condResult is still False, so the first alternative that ends True skips the rest.
		oRule.SetMainProperties(57490, 0, 522, 0, 0, 0)

		' First alternative: a C-shape multi-panel unit with the PVC direct set sidelite option, a
		' configuration answer beginning with "SL-DS", outswing, and the custom condition.
		condResult = (winProps.iPConf = ProductConfigurations.MultiPanel_C_Shape AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.DropDownListItemText, winProps.QV6_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Dimensions_AssemblyInfo_Customer, "Unit Type", "Direct Set Sidelite Options")) = "PVC Direct Set")
		' The IsNullOrEmpty test runs first so that StartsWith is never called on a Nothing
		' answer. AndAlso stops before the second read when the test fails.
		condResult = (condResult AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.DropDownListItemText, winProps.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.Dimensions_AssemblyInfo_Customer, "Unit Type", "Configuration Operation / Venting"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.DropDownListItemText, winProps.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.Dimensions_AssemblyInfo_Customer, "Unit Type", "Configuration Operation / Venting")).StartsWith("SL-DS", StringComparison.InvariantCultureIgnoreCase))
		condResult = (condResult AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.DropDownListItemText, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.Dimensions_AssemblyInfo_Customer, "Unit Type", "Swing Orientation")) = "Outswing")
		If condResult Then
			' The custom condition is evaluated once and stored on winProps. Every later
			' alternative, and any later call made with the same winProps, reuses the stored value
			' instead of calling CustomCondition again.
			If winProps.CFNotSet_A11I517C4 Then
				winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A11I517C4 = False
			End If
			' If the custom condition is False, this alternative fails even though its answer
			' tests passed, and the next alternative repeats the answer tests with a different
			' pattern.
			condResult = winProps.CF_A11I517C4
		End If
		If Not (condResult) Then
			' Second alternative: the same tests as the first, except that the configuration
			' answer must begin with "Direct".
			condResult = (winProps.iPConf = ProductConfigurations.MultiPanel_C_Shape AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.DropDownListItemText, winProps.QV6_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Dimensions_AssemblyInfo_Customer, "Unit Type", "Direct Set Sidelite Options")) = "PVC Direct Set")
			condResult = (condResult AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.DropDownListItemText, winProps.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.Dimensions_AssemblyInfo_Customer, "Unit Type", "Configuration Operation / Venting"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.DropDownListItemText, winProps.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.Dimensions_AssemblyInfo_Customer, "Unit Type", "Configuration Operation / Venting")).StartsWith("Direct", StringComparison.InvariantCultureIgnoreCase))
			condResult = (condResult AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.DropDownListItemText, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.Dimensions_AssemblyInfo_Customer, "Unit Type", "Swing Orientation")) = "Outswing")
			If condResult Then
				If winProps.CFNotSet_A11I517C4 Then
					winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I517C4 = False
				End If
				condResult = winProps.CF_A11I517C4
			End If
		End If
		If Not (condResult) Then
			' Third alternative: switches to inswing and matches configuration answers ending in
			' "Direct Set Sidelite". The two outswing alternatives above use StartsWith, while
			' both inswing alternatives use EndsWith.
			condResult = (winProps.iPConf = ProductConfigurations.MultiPanel_C_Shape AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.DropDownListItemText, winProps.QV6_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Dimensions_AssemblyInfo_Customer, "Unit Type", "Direct Set Sidelite Options")) = "PVC Direct Set")
			condResult = (condResult AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.DropDownListItemText, winProps.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.Dimensions_AssemblyInfo_Customer, "Unit Type", "Configuration Operation / Venting"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.DropDownListItemText, winProps.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.Dimensions_AssemblyInfo_Customer, "Unit Type", "Configuration Operation / Venting")).EndsWith("Direct Set Sidelite", StringComparison.InvariantCultureIgnoreCase))
			condResult = (condResult AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.DropDownListItemText, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.Dimensions_AssemblyInfo_Customer, "Unit Type", "Swing Orientation")) = "Inswing")
			If condResult Then
				If winProps.CFNotSet_A11I517C4 Then
					winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I517C4 = False
				End If
				condResult = winProps.CF_A11I517C4
			End If
		End If
		If Not (condResult) Then
			' Fourth alternative: inswing with answers ending in "SL-DS". Example: a C-shape unit
			' with PVC Direct Set, configuration "X SL-DS" and Inswing fails the first two
			' alternatives on swing and the third on its suffix, then passes here, so the outcome
			' rests on the cached custom condition.
			condResult = (winProps.iPConf = ProductConfigurations.MultiPanel_C_Shape AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.DropDownListItemText, winProps.QV6_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Dimensions_AssemblyInfo_Customer, "Unit Type", "Direct Set Sidelite Options")) = "PVC Direct Set")
			condResult = (condResult AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.DropDownListItemText, winProps.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.Dimensions_AssemblyInfo_Customer, "Unit Type", "Configuration Operation / Venting"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.DropDownListItemText, winProps.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.Dimensions_AssemblyInfo_Customer, "Unit Type", "Configuration Operation / Venting")).EndsWith("SL-DS", StringComparison.InvariantCultureIgnoreCase))
			condResult = (condResult AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.DropDownListItemText, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.Dimensions_AssemblyInfo_Customer, "Unit Type", "Swing Orientation")) = "Inswing")
			If condResult Then
				If winProps.CFNotSet_A11I517C4 Then
					winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I517C4 = False
				End If
				condResult = winProps.CF_A11I517C4
			End If
		End If
		If Not (condResult) Then
			' Hybrid bow units need only the PVC direct set option plus the custom condition, with
			' no swing or configuration test.
			condResult = (winProps.iPConf = ProductConfigurations.Hybrid_Bow AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.DropDownListItemText, winProps.QV6_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Dimensions_AssemblyInfo_Customer, "Unit Type", "Direct Set Sidelite Options")) = "PVC Direct Set")
			If condResult Then
				If winProps.CFNotSet_A11I517C4 Then
					winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A11I517C4 = False
				End If
				condResult = winProps.CF_A11I517C4
			End If
		End If
		If Not (condResult) Then
			' Last alternative: a sidelite base product type with the PVC direct set option
			' matches without consulting the custom condition.
			condResult = (winProps.iBasePType = ProductTypes.Sidelite AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.DropDownListItemText, winProps.QV6_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Dimensions_AssemblyInfo_Customer, "Unit Type", "Direct Set Sidelite Options")) = "PVC Direct Set")
		End If
		' A match here overrides any lookup result above because this rule runs last. For example,
		' a non-QuicVue inswing unit whose base type is sidelite, with PVC Direct Set, first gets
		' the table 313 value and then ends as "SL-FX".
		If condResult Then
			' This fixed text is both the returned value and the value logged under rule 57490.
			rcResult = "SL-FX"
			rc = rcResult
			''Log the results
			AddHistoryLogEntryStandardValueRule(57490, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Result, NonCS_BillOfMaterials.BomHistoryTargets.Quantity, "SL-FX")
		End If ' StandardValue

		' Returns the last value assigned, or the caller's rc unchanged when no rule matched.
		Return rc
	End Function
	''' <summary>
	''' Rule 57773 keeps only the two standard-table lookups of case 522, with no configuration test
	''' and no fixed-value override. The swing answer alone chooses table 314 or 422, and any answer
	''' other than "Inswing" or "Outswing" returns rc as it was passed in.
	''' </summary>
	Private Function GetWindowInstructionValue_Case522_R57773(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV522, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		Dim tmpResult As String
		Dim rcResult As String = String.Empty
		Dim condResult As Boolean

		tmpResult = ""

		oRule.SetMainProperties(57771, 0, 522, 0, 0, 0)

		' No product configuration check is made here, so QuicVue and other units both reach the
		' standard tables.
		condResult = (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.DropDownListItemText, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.Dimensions_AssemblyInfo_Customer, "Unit Type", "Swing Orientation")) = "Inswing")
		If condResult Then
			''ACTION: History LookupTable Rule
			''SearchTable: Product ID Panel 4 Operation (270) -> Output Table: Result Panel 4 Operation Standard Inswing (314)
			oRule.SetLookupProperties(270, 314, "Panel 4 Operation Standard Inswing")
			' The operation/venting answer is the search key for output table 314.
			tmpResult = CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_OperationVentingAnswer", RuleVariableTypes.DropDownListItemText, winProps.QV5_UnitType_OperationVentingAnswer, RuleSections.LookupTable_Input, "Unit Type", "Operation / Venting"))
			rcResult = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupAttribute(tmpResult, String.Empty, String.Empty, "314")
			rc = rcResult
			''Log the results
			AddHistoryLogEntryLookupTableRule(57771, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Result, NonCS_BillOfMaterials.BomHistoryTargets.Quantity, "Panel 4 Operation Standard Inswing")
		End If ' LookupTable
		oRule.SetMainProperties(57772, 0, 522, 0, 0, 0)

		' The swing answer cannot match both texts, so at most one of the two lookups overwrites
		' rc.
		condResult = (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.DropDownListItemText, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.Dimensions_AssemblyInfo_Customer, "Unit Type", "Swing Orientation")) = "Outswing")
		If condResult Then
			''ACTION: History LookupTable Rule
			''SearchTable: Product ID Panel 4 Operation (364) -> Output Table: Result Panel 4 Operation Standard Outswing (422)
			oRule.SetLookupProperties(364, 422, "Panel 4 Operation Standard Outswing")
			tmpResult = CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_OperationVentingAnswer", RuleVariableTypes.DropDownListItemText, winProps.QV5_UnitType_OperationVentingAnswer, RuleSections.LookupTable_Input, "Unit Type", "Operation / Venting"))
			' The same search key is read against output table 422 for outswing.
			rcResult = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupAttribute(tmpResult, String.Empty, String.Empty, "422")
			rc = rcResult
			''Log the results
			AddHistoryLogEntryLookupTableRule(57772, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Result, NonCS_BillOfMaterials.BomHistoryTargets.Quantity, "Panel 4 Operation Standard Outswing")
		End If ' LookupTable

		Return rc
	End Function
	''' <summary>
	''' Case 619 always yields the window's "Panel Height" dimension, because its condition is set
	''' to True. It starts from an empty result.
	''' </summary>
	Private Function GetWindowInstructionValue_Case619(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		Dim rcResult As String = String.Empty
		Dim tempGrille As WeltaRia.AGrilleApp
		Dim oRule As NonCS_BillOfMaterials.BOMRule
		Dim tmpWindow As WeltaRia.AWindow = SourceWindow
		Dim tmpWrap As WeltaRia.MIREVELWrapping = Nothing
		Dim condResult As Boolean

		tempGrille = Nothing

		' The parent wrapping and grille application are read from the window and placed on oRule
		' together with the window itself.
		tmpWrap = tmpWindow.ParentWrapping
		tempGrille = tmpWindow.Grilleapp

		oRule = New NonCS_BillOfMaterials.BOMRule()
		oRule.Window = tmpWindow
		oRule.Wrapping = tmpWrap
		oRule.GrilleApp = tempGrille

		Dim strResult As String = String.Empty
		' The attributes bind the source window and the assembly id for the lookup helpers called
		' below.
		Dim winAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

		condResult = True
		If condResult Then
			' Whatever GetWindowDimensionValue returns is returned directly and logged under rule
			' 49679.
			strResult = GetWindowDimensionValue(winAttributes, "Panel Height")
			rcResult = strResult
			''Log the results.
			AddHistoryLogEntryVirtualFunctionRule(49679, rcResult, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Result, NonCS_BillOfMaterials.BomHistoryTargets.Quantity, "Get Dimension Value (Window)", "Panel Height")
		End If 'Virtual Function Rule
		Return rcResult
	End Function
	''' <summary>
	''' Case 621 chooses which instruction of the "Unit" assembly to copy, based on AssemblyID: 52
	''' or 122 give the sidelite unit operation, and 17, 30, 31 and 32 give base unit panel
	''' operations 1 to 4. Any other id returns an empty string and writes no history entry.
	''' </summary>
	Private Function GetWindowInstructionValue_Case621(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		Dim rcResult As String = String.Empty
		Dim tempGrille As WeltaRia.AGrilleApp
		Dim oRule As NonCS_BillOfMaterials.BOMRule
		Dim tmpWindow As WeltaRia.AWindow = SourceWindow
		Dim tmpWrap As WeltaRia.MIREVELWrapping = Nothing
		Dim condResult As Boolean

		tempGrille = Nothing

		tmpWrap = tmpWindow.ParentWrapping
		tempGrille = tmpWindow.Grilleapp

		oRule = New NonCS_BillOfMaterials.BOMRule()
		oRule.Window = tmpWindow
		oRule.Wrapping = tmpWrap
		oRule.GrilleApp = tempGrille

		Dim strResult As String = String.Empty
		Dim winAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

		' The two equality checks form an OR, so both 52 and 122 take the sidelite branch.
		condResult = (AssemblyID = 52)
		If Not (condResult) Then
			condResult = (AssemblyID = 122)
		End If
		If condResult Then
			strResult = GetOtherAssemblyInstructionValue(winAttributes, "Unit", "Sidelite Unit Operation")
			rcResult = strResult
			''Log the results.
			AddHistoryLogEntryVirtualFunctionRule(50074, rcResult, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Result, NonCS_BillOfMaterials.BomHistoryTargets.Quantity, "Get Other Assembly Instruction Value", "Unit", "Sidelite Unit Operation")
		End If 'Virtual Function Rule
		' Each following test reassigns condResult from AssemblyID alone, so an earlier result
		' does not carry over. Because the ids are distinct, at most one block runs. Example:
		' AssemblyID = 31 skips every block except panel 3 and returns the "Base Unit Panel 3
		' Operation" value.
		condResult = (AssemblyID = 17)
		If condResult Then 'Base Unit Panel 1
			strResult = GetOtherAssemblyInstructionValue(winAttributes, "Unit", "Base Unit Panel 1 Operation")
			rcResult = strResult
			''Log the results.
			AddHistoryLogEntryVirtualFunctionRule(50075, rcResult, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Result, NonCS_BillOfMaterials.BomHistoryTargets.Quantity, "Get Other Assembly Instruction Value", "Unit", "Base Unit Panel 1 Operation")
		End If 'Virtual Function Rule
		condResult = (AssemblyID = 30)
		If condResult Then 'Base Unit Panel 2
			strResult = GetOtherAssemblyInstructionValue(winAttributes, "Unit", "Base Unit Panel 2 Operation")
			rcResult = strResult
			''Log the results.
			AddHistoryLogEntryVirtualFunctionRule(50076, rcResult, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Result, NonCS_BillOfMaterials.BomHistoryTargets.Quantity, "Get Other Assembly Instruction Value", "Unit", "Base Unit Panel 2 Operation")
		End If 'Virtual Function Rule
		condResult = (AssemblyID = 31)
		If condResult Then 'Base Unit Panel 3
			strResult = GetOtherAssemblyInstructionValue(winAttributes, "Unit", "Base Unit Panel 3 Operation")
			rcResult = strResult
			''Log the results.
			AddHistoryLogEntryVirtualFunctionRule(50077, rcResult, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Result, NonCS_BillOfMaterials.BomHistoryTargets.Quantity, "Get Other Assembly Instruction Value", "Unit", "Base Unit Panel 3 Operation")
		End If 'Virtual Function Rule
		condResult = (AssemblyID = 32)
		If condResult Then 'Base Unit Panel 4
			strResult = GetOtherAssemblyInstructionValue(winAttributes, "Unit", "Base Unit Panel 4 Operation")
			rcResult = strResult
			''Log the results.
			AddHistoryLogEntryVirtualFunctionRule(50078, rcResult, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Result, NonCS_BillOfMaterials.BomHistoryTargets.Quantity, "Get Other Assembly Instruction Value", "Unit", "Base Unit Panel 4 Operation")
		End If 'Virtual Function Rule
		Return rcResult
	End Function
	''' <summary>
	''' Case 456 returns a door panel width or a sidelite panel width from named custom functions.
	''' The choice is made by two custom conditions evaluated on a new WindowInfo_WNAIV456.
	''' </summary>
	Private Function GetWindowInstructionValue_Case456(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		Dim rcResult As String = String.Empty
		Dim tempGrille As WeltaRia.AGrilleApp
		Dim oRule As NonCS_BillOfMaterials.BOMRule
		Dim tmpWindow As WeltaRia.AWindow = SourceWindow
		Dim tmpWrap As WeltaRia.MIREVELWrapping = Nothing
		Dim condResult As Boolean

		tempGrille = Nothing

		tmpWrap = tmpWindow.ParentWrapping
		tempGrille = tmpWindow.Grilleapp

		oRule = New NonCS_BillOfMaterials.BOMRule()
		oRule.Window = tmpWindow
		oRule.Wrapping = tmpWrap
		oRule.GrilleApp = tempGrille

		Dim strResult As String = String.Empty
		' This properties object is created for this call only, so its cached custom conditions
		' last only for this evaluation.
		Dim winProps As New WindowInfo_WNAIV456(tmpWindow)

		Dim winAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

		''WNAIV Instruction

		If winProps.CFNotSet_A11I519Cdr Then
			' Condition "A11I519Cdr" gates the door panel width. The CFNotSet flag ensures
			' CustomCondition runs at most once for this object.
			winProps.CF_A11I519Cdr = CustomCondition("A11I519Cdr", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(winAttributes))
			winProps.CFNotSet_A11I519Cdr = False
		End If
		condResult = winProps.CF_A11I519Cdr
		If condResult Then
			' The door width comes from custom function "GetDoorPanelWidth" and is logged under
			' rule 27051.
			strResult = CustomBOMValue("GetDoorPanelWidth", New NonCS_BillOfMaterials.CustomBOMValueParam(winAttributes))
			rcResult = strResult
			''Log the results
			AddHistoryLogEntryCustomFunctionRule(27051, rcResult, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Result, NonCS_BillOfMaterials.BomHistoryTargets.Quantity, "GetDoorPanelWidth")
		End If ' CustomFunction
		' The second condition is checked even after the door rule matched. If both hold, the
		' sidelite width computed next overwrites the door width, so the sidelite rule wins.
		If winProps.CFNotSet_A11I519Csl Then
			winProps.CF_A11I519Csl = CustomCondition("A11I519Csl", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(winAttributes))
			winProps.CFNotSet_A11I519Csl = False
		End If
		condResult = winProps.CF_A11I519Csl
		If condResult Then
			' The sidelite width comes from "GetSidelitePanelWidth" and is logged under rule
			' 42627.
			strResult = CustomBOMValue("GetSidelitePanelWidth", New NonCS_BillOfMaterials.CustomBOMValueParam(winAttributes))
			rcResult = strResult
			''Log the results
			AddHistoryLogEntryCustomFunctionRule(42627, rcResult, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Result, NonCS_BillOfMaterials.BomHistoryTargets.Quantity, "GetSidelitePanelWidth")
		End If ' CustomFunction

		' Returns an empty string when neither custom condition holds.
		Return rcResult
	End Function
End Class
