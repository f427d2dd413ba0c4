' Works out the text value of four bill-of-materials instructions (cases 640, 1038, 841 and 631)
' for a window assembly, using the window's answered questions, its series and product type, and
' its assembly id. Each case method builds one BOMRule bound to the window, its parent wrapping
' and its grille app, then tests its rules in a fixed order. A rule that matches overwrites the
' running result, so the last match wins, and every match writes a history log entry under the
' same rule id that was just set on the rule. Cases 640 and 631 hand parts of the work to helper
' methods, passing in the running result, the shared rule and the window info, and taking back the
' possibly replaced value.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

	''' <summary>
	''' Returns an empty string when no rule matches. For a sliding product outside series 1 and 18,
	''' the base-colour display name is taken first and then replaced by a fixed code for two exact
	''' answers. The row-specific helpers and the paint rules that follow can replace it again.
	''' </summary>
	Private Function GetWindowInstructionValue_Case640(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		Dim mInstruction As String = String.Empty
		'Swap instruction variable based on case.
		Dim thisInstruction As String = String.Empty
		Dim thisSpecialValue As String = ""
		Dim oAssemblyRootWindow As WeltaRia.AWindow = SourceWindow
		Dim oInstrWrap As WeltaRia.MIREVELWrapping = Nothing
		Dim oGrilles As WeltaRia.AGrilleApp = Nothing
		oInstrWrap = oAssemblyRootWindow.ParentWrapping
		oGrilles = oAssemblyRootWindow.Grilleapp
        Dim oRule As NonCS_BillOfMaterials.BOMRule
		' A single rule object is reused for every rule below, so SetMainProperties has to run
		' before each test; otherwise the answer would be read and logged under the previous
		' rule's id.
		oRule = New NonCS_BillOfMaterials.BOMRule
		oRule.Window = oAssemblyRootWindow
		oRule.Wrapping = oInstrWrap
		oRule.GrilleApp = oGrilles
		'Declare local instruction variables.
		Dim sDiscreteQuestion As String = String.Empty
		Dim sAnswer As String = ""
		' The window info object carries the answers, series and product type that every condition
		' reads, plus cached custom-condition results that are filled in on first use.
		Dim winProps As New WindowInfo_WNAIV640(oAssemblyRootWindow)
        Dim oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
		' The lookup attributes tie the window to this assembly id and feed the display-name
		' lookup and both custom conditions.
		oAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
		' Series 1 and 18 are excluded here and handled by the row helpers instead. The
		' product-type test is a case-insensitive substring match, so "Single Sliding" or "sliding
		' patio" both count; an empty or missing type fails before IndexOf is reached.
		If winProps.iSeriesID <> 1 AndAlso winProps.iSeriesID <> 18 AndAlso Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
			thisSpecialValue = GetWindowQuestionCurrentAnswerDisplayName(oAttributes, "Base Color", "Base Color")
			mInstruction = thisSpecialValue
			'Add Virtual History Log Entry for GetQuestionCurrentAnswerDisplayName(Window) (Window)
			AddHistoryLogEntryVirtualFunctionRule(53211, mInstruction, AssemblyID, InstructionID, -1, -1, _
				 NonCS_BillOfMaterials.BomHistoryActions.Evaluated, NonCS_BillOfMaterials.BomHistoryTargets.Rule, _
				 "Get Question Current Answer Display Name (Window)", "Base Color", "Base Color")
		End If
		oRule.SetMainProperties(68729, 0, 640, 0, 0, 0)
		If winProps.iSeriesID <> 1 AndAlso winProps.iSeriesID <> 18 AndAlso Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
			' Only an exact "White #141" answer matches. For example, series 3 with type "Double
			' Sliding" first gets the display name and then "W141" replaces it. Other answers keep
			' the display name.
			If CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.IAnswer, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.History, "Base Color", "Base Color")) = "White #141" Then
				thisSpecialValue = "W141"
				mInstruction = thisSpecialValue
				AddHistoryLogEntryStandardValueRule(68729, mInstruction, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Evaluated, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "W141")
			End If
		End If
		' Cannot fire in the same call as the previous rule, because the same answer is compared
		' with a different exact string.
		oRule.SetMainProperties(68730, 0, 640, 0, 0, 0)
		If winProps.iSeriesID <> 1 AndAlso winProps.iSeriesID <> 18 AndAlso Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
			If CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.IAnswer, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.History, "Base Color", "Base Color")) = "Cream White #137" Then
				thisSpecialValue = "W137"
				mInstruction = thisSpecialValue
				AddHistoryLogEntryStandardValueRule(68730, mInstruction, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Evaluated, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "W137")
			End If
		End If
		' Evaluates the custom condition once, caches it on the window info and clears the not-set
		' flag, so later checks reuse the stored result.
		If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = True Then
			winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
		End If
		' The helper receives the current result and returns it unchanged unless one of its series
		' 1 or 18 rules fires.
		If winProps.CF_DoesAssemblyNameContainExteriorRow = True Then
			mInstruction = GetWindowInstructionValue_Case640_R66850(AssemblyID, InstructionID, mInstruction, oRule, winProps, oAttributes)
		End If
		' Runs after the exterior-row helper, so when both row conditions hold, the interior
		' result wins.
		If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = True Then
			winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
		End If
		If winProps.CF_DoesAssemblyNameContainInteriorRow = True Then
			mInstruction = GetWindowInstructionValue_Case640_R66848(AssemblyID, InstructionID, mInstruction, oRule, winProps, oAttributes)
		End If
		' Unlike the base-colour rules, the two paint rules apply to any sliding type whatever the
		' series, and they run last, so a paint match overrides every earlier result.
		oRule.SetMainProperties(53215, 0, 640, 0, 0, 0)
		If Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
			' The answer is fetched twice for the two alternatives. "Interior" and "Yes (Exterior
			' and Interior Different)" both lead to the interior-colour lookup.
			If CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintAnswer", RuleVariableTypes.IAnswer, winProps.QV6_ColorFinish_PaintAnswer, RuleSections.History, "Color / Finish", "Paint")) = "Interior" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintAnswer", RuleVariableTypes.IAnswer, winProps.QV6_ColorFinish_PaintAnswer, RuleSections.History, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" Then
				oRule.SetLookupProperties(69, 89, "Paint Interior Color")
				sDiscreteQuestion = CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_InteriorColorAnswer", RuleVariableTypes.IAnswer, winProps.QV7_ColorFinish_InteriorColorAnswer, RuleSections.Database, "Color / Finish", "Interior Color"))
				' The chosen interior colour is translated through lookup attribute "89" set just
				' above. Whatever the lookup returns, including an empty value, becomes the
				' result.
				thisSpecialValue = DataAccess.LookupAttribute(sDiscreteQuestion, String.Empty, String.Empty, "89")
				mInstruction = thisSpecialValue
				AddHistoryLogEntryLookupTableRule(53215, mInstruction, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Evaluated, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "Paint Interior Color")
			End If
		End If
		' This rule expects a different exact paint answer from the previous rule, so at most one
		' of the two lookups runs per call.
		oRule.SetMainProperties(53217, 0, 640, 0, 0, 0)
		If Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
			If CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_PaintAnswer", RuleVariableTypes.IAnswer, winProps.QV6_ColorFinish_PaintAnswer, RuleSections.History, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" Then
				oRule.SetLookupProperties(68, 88, "Paint Color")
				sDiscreteQuestion = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintColorAnswer", RuleVariableTypes.IAnswer, winProps.QV8_ColorFinish_PaintColorAnswer, RuleSections.Database, "Color / Finish", "Paint Color"))
				' Same pattern as the interior lookup, but it reads the single paint-colour answer
				' and uses attribute "88".
				thisSpecialValue = DataAccess.LookupAttribute(sDiscreteQuestion, String.Empty, String.Empty, "88")
				mInstruction = thisSpecialValue
				AddHistoryLogEntryLookupTableRule(53217, mInstruction, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Evaluated, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "Paint Color")
			End If
		End If
		GetWindowInstructionValue_Case640 = mInstruction
	End Function
	''' <summary>
	''' Handles the exterior-row case. rc is passed by value, so the caller sees a change only
	''' through the returned value. For a series other than 1 or 18, neither rule matches and rc
	''' comes back as it was passed in.
	''' </summary>
	Private Function GetWindowInstructionValue_Case640_R66850(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV640, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim thisSpecialValue As String = String.Empty
		oRule.SetMainProperties(66849, 0, 640, 0, 0, 0)
		' AndAlso binds tighter than OrElse, so this reads as (series 1 and not cream) or series
		' 18. Series 18 always takes the exterior display name; series 1 takes it unless the
		' answer is exactly "White #137 (Cream)".
		If winProps.iSeriesID = 1 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.IAnswer, winProps.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.History, "Base Color", "Exterior Aluminum Base Color")) <> "White #137 (Cream)" OrElse winProps.iSeriesID = 18 Then
			thisSpecialValue = GetWindowQuestionCurrentAnswerDisplayName(oAttributes, "Base Color", "Exterior Aluminum Base Color")
			rc = thisSpecialValue
			'Add Virtual History Log Entry for GetQuestionCurrentAnswerDisplayName(Window) (Window)
			AddHistoryLogEntryVirtualFunctionRule(66849, rc, AssemblyID, InstructionID, -1, -1, _
				 NonCS_BillOfMaterials.BomHistoryActions.Evaluated, NonCS_BillOfMaterials.BomHistoryTargets.Rule, _
				 "Get Question Current Answer Display Name (Window)", "Base Color", "Exterior Aluminum Base Color")
		End If
		oRule.SetMainProperties(72651, 0, 640, 0, 0, 0)
		' The exact complement of the series 1 branch above, so for series 1 exactly one of the
		' two rules fires.
		If winProps.iSeriesID = 1 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.IAnswer, winProps.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.History, "Base Color", "Exterior Aluminum Base Color")) = "White #137 (Cream)" Then
			thisSpecialValue = "W137"
			rc = thisSpecialValue
			AddHistoryLogEntryStandardValueRule(72651, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Evaluated, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "W137")
		End If
		GetWindowInstructionValue_Case640_R66850 = rc
	End Function
	''' <summary>
	''' Mirrors the exterior-row helper for the interior aluminium base colour, with "White #141" as
	''' the exact answer that switches series 1 to a fixed code. rc is likewise passed by value and
	''' returned.
	''' </summary>
	Private Function GetWindowInstructionValue_Case640_R66848(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV640, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim thisSpecialValue As String = String.Empty
		oRule.SetMainProperties(66725, 0, 640, 0, 0, 0)
		' Same precedence as in the exterior helper: series 18 always uses the interior display
		' name; series 1 uses it for any answer except exactly "White #141".
		If winProps.iSeriesID = 1 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.IAnswer, winProps.QV4_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.History, "Base Color", "Interior Aluminum Base Color")) <> "White #141" OrElse winProps.iSeriesID = 18 Then
			thisSpecialValue = GetWindowQuestionCurrentAnswerDisplayName(oAttributes, "Base Color", "Interior Aluminum Base Color")
			rc = thisSpecialValue
			'Add Virtual History Log Entry for GetQuestionCurrentAnswerDisplayName(Window) (Window)
			AddHistoryLogEntryVirtualFunctionRule(66725, rc, AssemblyID, InstructionID, -1, -1, _
				 NonCS_BillOfMaterials.BomHistoryActions.Evaluated, NonCS_BillOfMaterials.BomHistoryTargets.Rule, _
				 "Get Question Current Answer Display Name (Window)", "Base Color", "Interior Aluminum Base Color")
		End If
		oRule.SetMainProperties(72652, 0, 640, 0, 0, 0)
		If winProps.iSeriesID = 1 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.IAnswer, winProps.QV4_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.History, "Base Color", "Interior Aluminum Base Color")) = "White #141" Then
			thisSpecialValue = "W141"
			rc = thisSpecialValue
			AddHistoryLogEntryStandardValueRule(72652, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Evaluated, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "W141")
		End If
		GetWindowInstructionValue_Case640_R66848 = rc
	End Function
    ''' <summary>
    ''' Picks one of two fixed labels by series, product type and frame height. It returns an empty
    ''' string for series not listed, such as 1.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1038(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim mInstruction As String = String.Empty
        'Swap instruction variable based on case.
        Dim thisInstruction As String = String.Empty
        Dim thisSpecialValue As String = ""
        Dim oAssemblyRootWindow As WeltaRia.AWindow = SourceWindow
        Dim oInstrWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilles As WeltaRia.AGrilleApp = Nothing
        oInstrWrap = oAssemblyRootWindow.ParentWrapping
        oGrilles = oAssemblyRootWindow.Grilleapp
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oAssemblyRootWindow
        oRule.Wrapping = oInstrWrap
        oRule.GrilleApp = oGrilles
        'Declare local instruction variables.
        Dim sText As String = String.Empty
        Dim winProps As New WindowInfo_WNAIV1038(oAssemblyRootWindow)
        ' Series 5 and 21 get the first label, but the height rule below can replace it.
        If winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 21 Then
            sText = "Odyssey"
            mInstruction = sText
            AddHistoryLogEntryStandardValueRule(79423, mInstruction, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Evaluated, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "Odyssey")
        End If
        ' The thresholds work out to 82 - 0.8125 = 81.1875 for series 5 and 83 - 1.5 = 81.5 for
        ' series 21, compared strictly. For example, a series 5 picture window at height 82
        ' switches to the second label; at 81 it keeps the first. Series 4 and 22 always get the
        ' second label, whatever their type or height.
        If winProps.iSeriesID = 4 OrElse _
            (winProps.iPType = WeltaRia.ProductTypes.Picture AndAlso _
            winProps.iSeriesID = 5 AndAlso _
            winProps.DV1_FrameHeightValue > (82 - 0.8125)) OrElse _
            (winProps.iPType = WeltaRia.ProductTypes.Single AndAlso _
            winProps.iSeriesID = 5 AndAlso _
            winProps.DV1_FrameHeightValue > (82.0# - 0.8125)) OrElse _
            winProps.iSeriesID = 22 OrElse _
            (winProps.iPType = WeltaRia.ProductTypes.Picture AndAlso _
            winProps.iSeriesID = 21 AndAlso _
            winProps.DV1_FrameHeightValue > (83 - 1.5)) OrElse _
            (winProps.iPType = WeltaRia.ProductTypes.Single AndAlso _
            winProps.iSeriesID = 21 AndAlso _
            winProps.DV1_FrameHeightValue > (83.0# - 1.5)) Then
            sText = "Renaissance"
            mInstruction = sText
            AddHistoryLogEntryStandardValueRule(79424, mInstruction, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Evaluated, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "Renaissance")
        End If
        GetWindowInstructionValue_Case1038 = mInstruction
    End Function
    ''' <summary>
    ''' Builds a code from two instruction values of the current assembly, then replaces it with
    ''' "MO" for assemblies 172 to 175.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case841(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim mInstruction As String = String.Empty
        'Swap instruction variable based on case.
        Dim thisInstruction As String = String.Empty
        Dim thisSpecialValue As String = ""
        Dim oAssemblyRootWindow As WeltaRia.AWindow = SourceWindow
        Dim oInstrWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilles As WeltaRia.AGrilleApp = Nothing
        oInstrWrap = oAssemblyRootWindow.ParentWrapping
        oGrilles = oAssemblyRootWindow.Grilleapp
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        oRule = New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oAssemblyRootWindow
        oRule.Wrapping = oInstrWrap
        oRule.GrilleApp = oGrilles
        'Declare local instruction variables.
        Dim valueVSAAnswer As String = String.Empty
        Dim oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
        oAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' The condition is constant, so this block runs on every call.
        If True Then
            'Add Virtual History Log Entry for GetOtherAssemblyInstructionValue (Window)
            valueVSAAnswer = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Sash Width Code")
            mInstruction = valueVSAAnswer
            AddHistoryLogEntryVirtualFunctionRule(69701, mInstruction, AssemblyID, InstructionID, -1, -1, _
                 NonCS_BillOfMaterials.BomHistoryActions.Evaluated, NonCS_BillOfMaterials.BomHistoryTargets.Rule, _
                 "Get Other Assembly Instruction Value", "Current Assembly", "Slider Sash Width Code")
            'Add Virtual History Log Entry for GetOtherAssemblyInstructionValue (Window)
            valueVSAAnswer = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Sash Height Code")
            ' Appends the height code directly after the width code with no separator. For
            ' example, width "36" and height "48" give "3648". The log entry records the combined
            ' value with the Concatenated action.
            mInstruction &= valueVSAAnswer
            AddHistoryLogEntryVirtualFunctionRule(69702, mInstruction, AssemblyID, InstructionID, -1, -1, _
                 NonCS_BillOfMaterials.BomHistoryActions.Concatenated, NonCS_BillOfMaterials.BomHistoryTargets.Rule, _
                 "Get Other Assembly Instruction Value", "Current Assembly", "Slider Sash Height Code")
        End If
        ' Checked after the concatenation, so for these four assembly ids the combined code is
        ' discarded.
        If AssemblyID = 173 OrElse AssemblyID = 175 OrElse AssemblyID = 172 OrElse AssemblyID = 174 Then
            valueVSAAnswer = "MO"
            mInstruction = valueVSAAnswer
            AddHistoryLogEntryStandardValueRule(72211, mInstruction, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Evaluated, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "MO")
        End If
        GetWindowInstructionValue_Case841 = mInstruction
    End Function

	''' <summary>
	''' Returns "MO" or "FX" for assemblies 130 and 131 according to the operating-panel answer.
	''' Later rules for combination, picture and single products can override that result.
	''' </summary>
	Private Function GetWindowInstructionValue_Case631(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		Dim mInstruction As String = String.Empty
		'Swap instruction variable based on case.
		Dim thisInstruction As String = String.Empty
		Dim thisSpecialValue As String = ""
		Dim oAssemblyRootWindow As WeltaRia.AWindow = SourceWindow
		Dim oInstrWrap As WeltaRia.MIREVELWrapping = Nothing
		Dim oGrilles As WeltaRia.AGrilleApp = Nothing
		oInstrWrap = oAssemblyRootWindow.ParentWrapping
		oGrilles = oAssemblyRootWindow.Grilleapp
		Dim oRule As NonCS_BillOfMaterials.BOMRule
		oRule = New NonCS_BillOfMaterials.BOMRule
		oRule.Window = oAssemblyRootWindow
		oRule.Wrapping = oInstrWrap
		oRule.GrilleApp = oGrilles
		'Declare local instruction variables.
		Dim sText As String = String.Empty
		Dim winProps As New WindowInfo_WNAIV631(oAssemblyRootWindow)
		' The second argument is the assembly id each rule targets, and the rule also checks
		' AssemblyID itself, so only the pair of rules for the current assembly can match.
		oRule.SetMainProperties(53155, 130, 631, 0, 0, 0)
		' Matching is a case-insensitive substring test, so any answer containing "left" in any
		' casing gives "MO" for assembly 130.
		If AssemblyID = 130 AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.IAnswer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.History, "Unit Type", "Operating Panel (Exterior View)"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.IAnswer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.History, "Unit Type", "Operating Panel (Exterior View)")).IndexOf("Left", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
			sText = "MO"
			mInstruction = sText
			AddHistoryLogEntryStandardValueRule(53155, mInstruction, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Evaluated, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "MO")
		End If
		oRule.SetMainProperties(53290, 130, 631, 0, 0, 0)
		' This is the complement of the previous condition: for assembly 130, an empty answer or
		' one without "Left" gives "FX". Exactly one of the two rules fires for that assembly.
		If AssemblyID = 130 AndAlso (String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.IAnswer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.History, "Unit Type", "Operating Panel (Exterior View)"))) OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.IAnswer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.History, "Unit Type", "Operating Panel (Exterior View)")).IndexOf("Left", StringComparison.InvariantCultureIgnoreCase) < 0) Then
			sText = "FX"
			mInstruction = sText
			AddHistoryLogEntryStandardValueRule(53290, mInstruction, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Evaluated, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "FX")
		End If
		oRule.SetMainProperties(53291, 131, 631, 0, 0, 0)
		' Assembly 131 uses the same pattern with "Right". An empty answer or one without "Right"
		' gives "FX", and the next rule covers the other cases.
		If AssemblyID = 131 AndAlso (String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.IAnswer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.History, "Unit Type", "Operating Panel (Exterior View)"))) OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.IAnswer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.History, "Unit Type", "Operating Panel (Exterior View)")).IndexOf("Right", StringComparison.InvariantCultureIgnoreCase) < 0) Then
			sText = "FX"
			mInstruction = sText
			AddHistoryLogEntryStandardValueRule(53291, mInstruction, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Evaluated, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "FX")
		End If
		oRule.SetMainProperties(53292, 131, 631, 0, 0, 0)
		If AssemblyID = 131 AndAlso Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.IAnswer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.History, "Unit Type", "Operating Panel (Exterior View)"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.IAnswer, winProps.QV2_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.History, "Unit Type", "Operating Panel (Exterior View)")).IndexOf("Right", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
			sText = "MO"
			mInstruction = sText
			AddHistoryLogEntryStandardValueRule(53292, mInstruction, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Evaluated, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "MO")
		End If
		' The condition groups as (combination and series 1) or (combination and series 18). It
		' does not check the assembly id, so it overrides the result for any assembly.
		If winProps.iBasePType = WeltaRia.ProductTypes.Combination AndAlso winProps.iSeriesID = 1 OrElse winProps.iBasePType = WeltaRia.ProductTypes.Combination AndAlso winProps.iSeriesID = 18 Then
			sText = "MO"
			mInstruction = sText
			AddHistoryLogEntryStandardValueRule(66770, mInstruction, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Evaluated, NonCS_BillOfMaterials.BomHistoryTargets.Rule, "MO")
		End If
		' The picture and single helpers receive the current result and return the value that
		' becomes final.
		If winProps.iPType = WeltaRia.ProductTypes.Picture Then
			mInstruction = GetWindowInstructionValue_Case631_R66727(AssemblyID, InstructionID, mInstruction, oRule, winProps)
		End If
		If winProps.iPType = WeltaRia.ProductTypes.Single Then
			mInstruction = GetWindowInstructionValue_Case631_R66730(AssemblyID, InstructionID, mInstruction, oRule, winProps)
		End If
		GetWindowInstructionValue_Case631 = mInstruction
	End Function


End Class
