' Builds bill-of-materials instruction values for windows by running a fixed sequence of numbered
' rules. Each rule either replaces the running string value or appends to or subtracts from it,
' and logs the change to the BOM history under its own entry id. The Case754 functions assemble a
' coded part string from literal fragments and custom lookups, and pass glass-type and
' glazing-method rules to nested helpers that take and return the running value. Case1137 returns
' the window's Custom Color Type answer when series, glass type and an assembly-name condition
' line up. Case635 derives a height by subtracting a series-specific amount from Frame Height,
' then applies later overrides and adjustments in a set order.
Imports ZALDETIA.Components.NCSBOMStructure.BOMParameters
Imports WeltaRia
Imports ZALDETIA.Components.NCSBOMStructure

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials

#Region "Window Instructions (GetWindowInstructionValue_Case754)"
    ''' <summary>
    ''' Builds the part string in a set order: a fixed "TMO-" prefix that replaces the incoming rc,
    ''' one series letter, a call-size part, a "|" separator, then the glass-type branch. Every step
    ''' after the prefix, including those in the nested helpers, only appends, so the returned value
    ''' always starts with "TMO-". Example: series 19, call width 30, height 40 and a glass type
    ''' other than "Prime LowE" gives "TMO-B", then the two custom lookup results, then "|".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case754_R90393(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNAIV754, ByVal winProps As WindowInfo_WNAIV754, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sPartValue As String = String.Empty

        ' This is an unconditional rule logged as SectionValue, so it overwrites rc rather than
        ' appending to it.
        If (True) Then 'R90393
            sPartValue = "TMO-"
            rc = sPartValue
            AddHistoryLogEntryStandardValueRule(90394, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SectionValue, BomHistoryTargets.SectionValue, "TMO-")
        End If

        ' The three series checks test disjoint sets (1; 2, 19, 6, 24, 23; 4, 5, 18, 21, 22), so
        ' at most one letter is added, and a series outside all three adds none.
        If (winProps.iSeriesID = 1) Then 'R90386
            sPartValue = "T"
            rc = rc & sPartValue
            AddHistoryLogEntryStandardValueRule(90397, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToEnd, BomHistoryTargets.SectionValue, "T")
        End If

        If (winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 6 OrElse winProps.iSeriesID = 24 OrElse winProps.iSeriesID = 23) Then 'R90385
            sPartValue = "B"
            rc = rc & sPartValue
            AddHistoryLogEntryStandardValueRule(90396, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToEnd, BomHistoryTargets.SectionValue, "B")
        End If

        If (winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 18 OrElse winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22) Then 'R90384
            sPartValue = "S"
            rc = rc & sPartValue
            AddHistoryLogEntryStandardValueRule(90395, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToEnd, BomHistoryTargets.SectionValue, "S")
        End If

        ' When both call dimensions are positive, two custom lookups are appended. When neither
        ' dimension is negative but at least one is zero, neither this rule nor the next one
        ' fires, and nothing is added for the call size.
        If (winProps.DV5_CallWidthValue > 0 AndAlso winProps.DV6_CallHeightValue > 0) Then 'R90387
            sPartValue = CustomBOMValue("GETPARENTAINST789", New CustomBOMValueParam(oAttributes))
            rc = rc + sPartValue
            AddHistoryLogEntryCustomFunctionRule(90399, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToEnd, BomHistoryTargets.SectionValue, "GETPARENTAINST789")
            sPartValue = CustomBOMValue("SliderGetCallHeightCode", New CustomBOMValueParam(oAttributes))
            rc = rc + sPartValue
            AddHistoryLogEntryCustomFunctionRule(90415, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToEnd, BomHistoryTargets.SectionValue, "SliderGetCallHeightCode")
        End If

        ' This rule cannot fire together with the one above, because it needs a negative dimension
        ' where that one needs both to be positive.
        If (winProps.DV5_CallWidthValue < 0 OrElse winProps.DV6_CallHeightValue < 0) Then 'R90388
            sPartValue = "CUS"
            rc = rc & sPartValue
            AddHistoryLogEntryStandardValueRule(90398, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToEnd, BomHistoryTargets.SectionValue, "CUS")
        End If

        ' The separator is added unconditionally, so the glass section below always follows a "|".
        If (True) Then 'R90389
            sPartValue = "|"
            rc = rc & sPartValue
            AddHistoryLogEntryStandardValueRule(90392, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToEnd, BomHistoryTargets.SectionValue, "|")
        End If

        ' oRule is one object reused across rules. Its main properties are set to this rule's id
        ' just before CSRuleVariableValue evaluates the answer, and each later test repeats this
        ' step.
        oRule.SetMainProperties(90414, 0, 0, 0, 0, 0)
        ' Only the exact answer "Prime LowE" enters the glazing branch; any other glass type
        ' returns the string ending in "|".
        If (CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV7_Glass_GlassTypeAnswer, RuleSections.Window, "Glass", "Glass Type")) = "Prime LowE") Then 'R90414
            rc = Me.GetWindowInstructionValue_Case754_R90414(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Builds the glass section for "Prime LowE". It adds a glazing-method part when the method is
    ''' double or triple sealed, then always appends a "|"-separated tail.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case754_R90414(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNAIV754, ByVal winProps As WindowInfo_WNAIV754, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sPartValue As String = String.Empty

        oRule.SetMainProperties(90408, 0, 0, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV12_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV12_Glass_GlazingMethodAnswer, RuleSections.Window, "Glass", "Glazing Method")) = "Double - Sealed Unit") Then 'R90408
            rc = Me.GetWindowInstructionValue_Case754_R90408(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        ' The glazing answer cannot equal both texts, so this branch and the double-sealed one
        ' never both append. Any other glazing method appends nothing here.
        oRule.SetMainProperties(90402, 0, 0, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV12_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV12_Glass_GlazingMethodAnswer, RuleSections.Window, "Glass", "Glazing Method")) = "Triple - Sealed Unit") Then 'R90402
            rc = Me.GetWindowInstructionValue_Case754_R90402(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        ' This runs whatever the glazing method was. It appends "|", a custom lookup result and
        ' "MDi89|", so the final value ends with that literal.
        If (True) Then 'R90401
            sPartValue = "|"
            rc = rc & sPartValue
            AddHistoryLogEntryStandardValueRule(90401, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToEnd, BomHistoryTargets.SectionValue, "|")
            sPartValue = CustomBOMValue("GETCURRENTAINST773", New CustomBOMValueParam(oAttributes))
            rc = rc + sPartValue
            AddHistoryLogEntryCustomFunctionRule(90404, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToEnd, BomHistoryTargets.SectionValue, "GETCURRENTAINST773")
            sPartValue = "MDi89|"
            rc = rc & sPartValue
            AddHistoryLogEntryStandardValueRule(90403, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToEnd, BomHistoryTargets.SectionValue, "MDi89|")
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Builds the double-sealed glazing part: one custom lookup followed by "M366". Each step is
    ''' logged with the running value as it stands after the append.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case754_R90408(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNAIV754, ByVal winProps As WindowInfo_WNAIV754, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sPartValue As String = String.Empty

        If (True) Then 'R90408
            sPartValue = CustomBOMValue("GETCURRENTAINST774", New CustomBOMValueParam(oAttributes))
            rc = rc + sPartValue
            AddHistoryLogEntryCustomFunctionRule(90405, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToEnd, BomHistoryTargets.SectionValue, "GETCURRENTAINST774")
            sPartValue = "M366"
            rc = rc & sPartValue
            AddHistoryLogEntryStandardValueRule(90407, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToEnd, BomHistoryTargets.SectionValue, "M366")
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Builds the triple-sealed glazing part. It matches the double-sealed one, except that "MCL|"
    ''' and a second custom lookup sit between the first lookup and "M366".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case754_R90402(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNAIV754, ByVal winProps As WindowInfo_WNAIV754, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sPartValue As String = String.Empty

        If (True) Then 'R90402
            sPartValue = CustomBOMValue("GETCURRENTAINST774", New CustomBOMValueParam(oAttributes))
            rc = rc + sPartValue
            AddHistoryLogEntryCustomFunctionRule(90412, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToEnd, BomHistoryTargets.SectionValue, "GETCURRENTAINST774")
            sPartValue = "MCL|"
            rc = rc & sPartValue
            AddHistoryLogEntryStandardValueRule(90413, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToEnd, BomHistoryTargets.SectionValue, "MCL|")
            sPartValue = CustomBOMValue("GETCURRENTAINST775", New CustomBOMValueParam(oAttributes))
            rc = rc + sPartValue
            AddHistoryLogEntryCustomFunctionRule(90406, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToEnd, BomHistoryTargets.SectionValue, "GETCURRENTAINST775")
            sPartValue = "M366"
            rc = rc & sPartValue
            AddHistoryLogEntryStandardValueRule(90411, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToEnd, BomHistoryTargets.SectionValue, "M366")
        End If

        Return rc
    End Function
#End Region ' Window Instructions (GetWindowInstructionValue_Case754)

#Region "Window Instructions (GetWindowInstructionValue_Case1137)"
    ''' <summary>
    ''' Returns the window's Custom Color Type answer when any of three rules matches, otherwise an
    ''' empty string. Every matching rule overwrites sRuleValue from the same question, so the
    ''' result depends only on whether any rule matched, not on which one.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1137(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sRuleValue As String = String.Empty

        Dim oRule As BOMRule
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        ' The rule object carries the window with its wrapping and grille app, and it is passed to
        ' every CSRuleVariableValue call below.
        oRule = New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        'Set calculated/helper variables to their default values.
        Dim sCalculationValue As String = String.Empty
        Dim bCondition As Boolean

        'Retrieve window properties.
        Dim winProps As New WindowInfo_WNAIV1137(oWindow)
        ' oAttributes is built from the source window and assembly id, and it is shared by the
        ' custom condition and question lookups.
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        oRule.SetMainProperties(90712, 0, 1137, 0, 0, 0)
        ' Rule 90712 holds for series 1 or 18 when the exterior panel glass type is "Custom" and
        ' DoesAssemblyNameContainExteriorRow is true. AndAlso skips the glass lookup when the
        ' series does not match.
        bCondition = (winProps.iSeriesID = 1 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.Window, "Glass", "Exterior Panel Glass Type")) = "Custom")
        If (bCondition) Then
            ' The custom condition is computed at most once per winProps. The CFNotSet flag is
            ' cleared after the first call, and later checks reuse the cached CF value.
            If (winProps.CFNotSet_DoesAssemblyNameContainExteriorRow) Then
                winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
            End If
            bCondition = winProps.CF_DoesAssemblyNameContainExteriorRow
        End If
        ' Series 18 is tried only when the series-1 test failed. A window has one series, so a
        ' series-1 window whose custom condition was false is not rescued here.
        If (Not bCondition) Then
            bCondition = (winProps.iSeriesID = 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.Window, "Glass", "Exterior Panel Glass Type")) = "Custom")
            If (bCondition) Then
                If (winProps.CFNotSet_DoesAssemblyNameContainExteriorRow) Then
                    winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainExteriorRow
            End If
        End If
        ' This replaces sRuleValue rather than appending, as the SectionValue action in the log
        ' records.
        If (bCondition) Then 'R90712
            sCalculationValue = GetWindowQuestionCurrentStringValue(oAttributes, "Glass", "Custom Color Type")
            sRuleValue = sCalculationValue
            AddHistoryLogEntryVirtualFunctionRule(90712, sRuleValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SectionValue, BomHistoryTargets.SectionValue, "Get Question String Value (Window)", "Glass", "Custom Color Type")
        End If

        oRule.SetMainProperties(90713, 0, 1137, 0, 0, 0)
        ' Rule 90713 mirrors 90712 for the interior panel, with its own cached condition. Both
        ' rules can fire for one window, and the second write stores the same answer again.
        bCondition = (winProps.iSeriesID = 1 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.Question, winProps.QV3_Glass_InteriorPanelGlassTypeAnswer, RuleSections.Window, "Glass", "Interior Panel Glass Type")) = "Custom")
        If (bCondition) Then
            If (winProps.CFNotSet_DoesAssemblyNameContainInteriorRow) Then
                winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If
            bCondition = winProps.CF_DoesAssemblyNameContainInteriorRow
        End If
        If (Not bCondition) Then
            bCondition = (winProps.iSeriesID = 18 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.Question, winProps.QV3_Glass_InteriorPanelGlassTypeAnswer, RuleSections.Window, "Glass", "Interior Panel Glass Type")) = "Custom")
            If (bCondition) Then
                If (winProps.CFNotSet_DoesAssemblyNameContainInteriorRow) Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bCondition = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        If (bCondition) Then 'R90713
            sCalculationValue = GetWindowQuestionCurrentStringValue(oAttributes, "Glass", "Custom Color Type")
            sRuleValue = sCalculationValue
            AddHistoryLogEntryVirtualFunctionRule(90713, sRuleValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SectionValue, BomHistoryTargets.SectionValue, "Get Question String Value (Window)", "Glass", "Custom Color Type")
        End If

        oRule.SetMainProperties(90714, 0, 1137, 0, 0, 0)
        ' Rule 90714 covers every series other than 1 and 18 and uses the single Glass Type
        ' question, so it never fires together with the two panel rules above.
        If (winProps.iSeriesID <> 18 AndAlso winProps.iSeriesID <> 1 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV4_Glass_GlassTypeAnswer, RuleSections.Window, "Glass", "Glass Type")) = "Custom") Then 'R90714
            sCalculationValue = GetWindowQuestionCurrentStringValue(oAttributes, "Glass", "Custom Color Type")
            sRuleValue = sCalculationValue
            AddHistoryLogEntryVirtualFunctionRule(90714, sRuleValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SectionValue, BomHistoryTargets.SectionValue, "Get Question String Value (Window)", "Glass", "Custom Color Type")
        End If

        ' The value is empty when no rule matched.
        Return sRuleValue
    End Function
#End Region ' Window Instructions (GetWindowInstructionValue_Case1137)

#Region "Window Instructions (GetWindowInstructionValue_Case635)"
    ''' <summary>
    ''' Derives a height value as a string. One of three series-specific helpers first sets it to
    ''' Frame Height minus a fixed amount. Later rules may adjust it, replace it with a custom
    ''' calculation when the call height is negative, subtract a sill allowance, and pass it through
    ''' further series helpers. Order matters because each step works on the value the previous one
    ''' left.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case635(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sRuleValue As String = String.Empty

        Dim oRule As BOMRule
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing

        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        oRule = New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        'Set calculated/helper variables to their default values.
        Dim sCalculationValue As String = String.Empty
        ' These hold the parsed running value and the parsed amount to subtract for the in-line
        ' sill rule below.
        Dim dRuleValue As Single = 0
        Dim dEndValue As Single = 0

        'Retrieve window properties.
        Dim winProps As New WindowInfo_WNAIV635(oWindow)
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' The series sets for 66863, 67856 and 67872 are disjoint, so at most one of them seeds
        ' the value. For a series outside all three, the value is still empty at this point.
        If (winProps.iSeriesID = 1) Then 'R66863
            sRuleValue = Me.GetWindowInstructionValue_Case635_R66863(AssemblyID, InstructionID, sRuleValue, oRule, winProps, oAttributes)
        End If
        If (winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 18 OrElse winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22) Then 'R67856
            sRuleValue = Me.GetWindowInstructionValue_Case635_R67856(AssemblyID, InstructionID, sRuleValue, oRule, winProps, oAttributes)
        End If
        If (winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 6 OrElse winProps.iSeriesID = 24 OrElse winProps.iSeriesID = 23) Then 'R67872
            sRuleValue = Me.GetWindowInstructionValue_Case635_R67872(AssemblyID, InstructionID, sRuleValue, oRule, winProps, oAttributes)
        End If
        ' For series 4 and 5, a further helper is applied to the value 67856 already produced.
        If (winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 4) Then 'R69214
            sRuleValue = Me.GetWindowInstructionValue_Case635_R69214(AssemblyID, InstructionID, sRuleValue, oRule, winProps, oAttributes)
        End If
        ' A negative call height discards everything computed so far and replaces it with the
        ' custom slider glass height calculation.
        If (winProps.DV3_CallHeightValue < 0) Then 'R70634
            sCalculationValue = CustomBOMValue("CustomSliderGlassHeightCalculation", New CustomBOMValueParam(oAttributes))
            sRuleValue = sCalculationValue
            AddHistoryLogEntryCustomFunctionRule(70634, sRuleValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SectionValue, BomHistoryTargets.SectionValue, "CustomSliderGlassHeightCalculation")
        End If

        oRule.SetMainProperties(82841, 0, 635, 0, 0, 0)
        ' "All PVC Sill" subtracts 0.3125 from the current value. Example: series 2 with Frame
        ' Height 60 gives 60 - 9.625 = 50.375, and then 50.0625 here.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_SillTypeAnswer", RuleVariableTypes.Question, winProps.QV5_Frame_SillTypeAnswer, RuleSections.Window, "Frame", "Sill Type")) = "All PVC Sill") Then 'R82841
            sCalculationValue = "0.3125"
            ' FormatAsSingle reports whether the text parsed, and on success the number is in
            ' dRuleValue. An empty running value becomes the formatted m_sError message naming
            ' this rule. A non-empty value that does not parse is left unchanged, and the history
            ' entry is still written.
            If (FormatAsSingle(sRuleValue, dRuleValue)) Then
                If (FormatAsSingle(sCalculationValue, dEndValue)) Then
                    dRuleValue -= dEndValue
                    sRuleValue = SingleToString(dRuleValue)
                Else
                    sRuleValue = sCalculationValue
                End If
            Else
                If (sRuleValue.Length = 0) Then sRuleValue = String.Format(m_sError, "82841", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(82841, sRuleValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SubtractFromValue, BomHistoryTargets.SectionValue, "0.3125")
        End If
        ' Series 21 to 24 pass the running value through a further helper after the sill
        ' adjustment.
        If (winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24) Then 'R89098
            sRuleValue = Me.GetWindowInstructionValue_Case635_R89098(AssemblyID, InstructionID, sRuleValue, oRule, winProps, oAttributes)
        End If

        oRule.SetMainProperties(90124, 0, 0, 0, 0, 0)
        ' Each clause pairs one of series 21 to 24 with a Unit Type answer other than "Complete
        ' Unit". The series test comes first in each clause, so the question is evaluated only for
        ' a matching series.
        If ((winProps.iSeriesID = 21 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_UnitType_UnitTypeAnswer", RuleVariableTypes.Question, winProps.QV7_UnitType_UnitTypeAnswer, RuleSections.Window, "Unit Type", "Unit Type")) <> "Complete Unit") OrElse (winProps.iSeriesID = 22 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_UnitType_UnitTypeAnswer", RuleVariableTypes.Question, winProps.QV7_UnitType_UnitTypeAnswer, RuleSections.Window, "Unit Type", "Unit Type")) <> "Complete Unit") OrElse (winProps.iSeriesID = 23 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_UnitType_UnitTypeAnswer", RuleVariableTypes.Question, winProps.QV7_UnitType_UnitTypeAnswer, RuleSections.Window, "Unit Type", "Unit Type")) <> "Complete Unit") OrElse (winProps.iSeriesID = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_UnitType_UnitTypeAnswer", RuleVariableTypes.Question, winProps.QV7_UnitType_UnitTypeAnswer, RuleSections.Window, "Unit Type", "Unit Type")) <> "Complete Unit")) Then 'R90124
            sRuleValue = Me.GetWindowInstructionValue_Case635_R90124(AssemblyID, InstructionID, sRuleValue, oRule, winProps, oAttributes)
        End If

        Return sRuleValue
    End Function
    ''' <summary>
    ''' Handles series 1: Frame Height minus 8.5. The incoming rc is first replaced by the Frame
    ''' Height, so any earlier value has no effect. Example: a Frame Height parsed as 48 gives 39.5.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case635_R66863(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV635, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sCalculationValue As String = String.Empty
        Dim dRuleValue As Single = 0
        Dim dEndValue As Single = 0

        If (True) Then 'R66863
            sCalculationValue = GetWindowDimensionValue(oAttributes, "Frame Height")
            rc = sCalculationValue
            AddHistoryLogEntryVirtualFunctionRule(53152, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SectionValue, BomHistoryTargets.SectionValue, "Get Dimension Value (Window)", "Frame Height")
            sCalculationValue = "8.5"
            ' When the Frame Height parses, 8.5 is subtracted and SingleToString reformats the
            ' result. An empty Frame Height becomes the m_sError message for entry 53153, and a
            ' non-empty unparseable one passes through unchanged.
            If (FormatAsSingle(rc, dRuleValue)) Then
                If (FormatAsSingle(sCalculationValue, dEndValue)) Then
                    dRuleValue -= dEndValue
                    rc = SingleToString(dRuleValue)
                Else
                    ' This is reached only if the amount text itself does not parse; the running
                    ' value is then replaced by that text.
                    rc = sCalculationValue
                End If
            Else
                If (rc.Length = 0) Then rc = String.Format(m_sError, "53153", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(53153, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SubtractFromValue, BomHistoryTargets.SectionValue, "8.5")
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Handles series 4, 5, 18, 21 and 22: Frame Height minus 7.375 for series 18 and minus 7.5625
    ''' for the others. The two subtraction rules test complementary conditions, so exactly one
    ''' runs. Example: Frame Height 48 gives 40.625 for series 18 and 40.4375 otherwise.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case635_R67856(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV635, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sCalculationValue As String = String.Empty
        Dim dRuleValue As Single = 0
        Dim dEndValue As Single = 0

        If (True) Then 'R67856
            sCalculationValue = GetWindowDimensionValue(oAttributes, "Frame Height")
            rc = sCalculationValue
            AddHistoryLogEntryVirtualFunctionRule(67854, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SectionValue, BomHistoryTargets.SectionValue, "Get Dimension Value (Window)", "Frame Height")
        End If

        If (winProps.iSeriesID <> 18) Then 'R67857
            sCalculationValue = "7.5625"
            If (FormatAsSingle(rc, dRuleValue)) Then
                If (FormatAsSingle(sCalculationValue, dEndValue)) Then
                    dRuleValue -= dEndValue
                    rc = SingleToString(dRuleValue)
                Else
                    rc = sCalculationValue
                End If
            Else
                If (rc.Length = 0) Then rc = String.Format(m_sError, "67855", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(67855, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SubtractFromValue, BomHistoryTargets.SectionValue, "7.5625")
        End If

        If (winProps.iSeriesID = 18) Then 'R68375
            sCalculationValue = "7.375"
            If (FormatAsSingle(rc, dRuleValue)) Then
                If (FormatAsSingle(sCalculationValue, dEndValue)) Then
                    dRuleValue -= dEndValue
                    rc = SingleToString(dRuleValue)
                Else
                    rc = sCalculationValue
                End If
            Else
                If (rc.Length = 0) Then rc = String.Format(m_sError, "68267", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(68267, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SubtractFromValue, BomHistoryTargets.SectionValue, "7.375")
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Handles series 2, 19, 6, 24 and 23: Frame Height minus 9.625, with the same parse and error
    ''' handling as the other seeding helpers. A Frame Height of 60 gives 50.375.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case635_R67872(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV635, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sCalculationValue As String = String.Empty
        Dim dRuleValue As Single = 0
        Dim dEndValue As Single = 0

        If (True) Then 'R67872
            sCalculationValue = GetWindowDimensionValue(oAttributes, "Frame Height")
            rc = sCalculationValue
            AddHistoryLogEntryVirtualFunctionRule(67871, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SectionValue, BomHistoryTargets.SectionValue, "Get Dimension Value (Window)", "Frame Height")
            sCalculationValue = "9.625"
            If (FormatAsSingle(rc, dRuleValue)) Then
                If (FormatAsSingle(sCalculationValue, dEndValue)) Then
                    dRuleValue -= dEndValue
                    rc = SingleToString(dRuleValue)
                Else
                    rc = sCalculationValue
                End If
            Else
                If (rc.Length = 0) Then rc = String.Format(m_sError, "67873", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(67873, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SubtractFromValue, BomHistoryTargets.SectionValue, "9.625")
        End If

        Return rc
    End Function
#End Region ' Window Instructions (GetWindowInstructionValue_Case635)


End Class
