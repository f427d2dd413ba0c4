''' <summary>
''' This class has all the property calculations for BillOfMaterials.
''' DO NOT MODIFY unless you know what you are doing.
''' </summary>
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


    ''' <summary>
    ''' Builds the instruction text for one window and assembly by running rule blocks in a fixed
    ''' order over a shared result string. rc starts empty; the assembly-specific blocks for 126 and
    ''' 129 may set it; the 89111, 89137 and 89107 blocks may then replace or extend it; and a
    ''' series suffix is appended last. Because every block takes the current rc and returns the new
    ''' one, a later block sees and can overwrite what an earlier one wrote. SourceWindow must not
    ''' be Nothing, because its ParentWrapping is read straight away.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1128(ByVal SourceWindow As Global.WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' An empty start means that an assembly with no matching rule and a series outside both
        ' suffix lists returns an empty string.
        Dim rc As String = String.Empty
        Dim oWin As Global.WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oApp As WeltaRia.AGrilleApp = Nothing
        ' Both the wrapping and the grille app are read from the same window, so the rule context
        ' always describes the window being evaluated.
        oWrapping = oWin.ParentWrapping
        oApp = oWin.Grilleapp
        '
        Dim oRule As BOMRule = New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oApp
        '
        Dim RequestedValue As String = String.Empty
        '
        Dim winProps As New WindowInfo_WNAIV1128(oWin)
        '
        Dim oAttributes As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        '
        If AssemblyID = 126 Then rc = GetWindowInstructionValue_Case1128_R89115(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        ' Worked case: assembly 129 with depth 7.0 and "Applied 3 Sides" gives "[D5]" from R89104.
        ' A later block runs only if its own condition also holds.
        If AssemblyID = 129 Then rc = GetWindowInstructionValue_Case1128_R89104(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        ' The rule number set here matches the sub-block called below. The same pattern follows at
        ' 89137 and 89107, and the number is set even when the condition fails.
        oRule.SetMainProperties(89111, 0, 0, 0, 0, 0)
        ' AndAlso binds tighter than OrElse, so this is an OR of five groups. Outswing with
        ' assembly 128 and a Left panel, or outswing with assembly 127 and a Right panel. Fixed
        ' SGD with either center-panel answer, for any assembly. Three-sided fixed SGD, for any
        ' assembly.
        If (AssemblyID = 128 AndAlso winProps.iPType = ProductTypes.INDIVIDUAL_SGD_OUTSWING) AndAlso _
         (CSRuleVariableValue(oRule, New RuleVariable("QV10_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV10_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unassigned, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)") OrElse _
         (AssemblyID = 127 AndAlso winProps.iPType = ProductTypes.INDIVIDUAL_SGD_OUTSWING) AndAlso _
         (CSRuleVariableValue(oRule, New RuleVariable("QV10_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV10_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unassigned, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)") OrElse _
         (winProps.iPType = ProductTypes.INDIVIDUAL_FIXED_SGD) AndAlso _
         (CSRuleVariableValue(oRule, New RuleVariable("QV10_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV10_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unassigned, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left") OrElse _
         (winProps.iPType = ProductTypes.INDIVIDUAL_FIXED_SGD) AndAlso _
         (CSRuleVariableValue(oRule, New RuleVariable("QV10_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV10_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unassigned, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right") OrElse _
         winProps.iPType = ProductTypes.INDIVIDUAL_FIXED_THREE_SIDED_SGD Then _
         rc = GetWindowInstructionValue_Case1128_R89111(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        ' This block depends only on the product type and the security bar answer, not on
        ' AssemblyID. It can therefore act on top of whatever the assembly blocks produced.
        oRule.SetMainProperties(89137, 0, 0, 0, 0, 0)
        ' True only for a fixed SGD whose security bar answer is one of the five listed values.
        ' Any other answer, including an empty one, skips R89137.
        If (winProps.iPType = ProductTypes.INDIVIDUAL_FIXED_SGD) AndAlso _
         (CSRuleVariableValue(oRule, New RuleVariable("QV11_Hardware_SecurityBarAnswer", RuleVariableTypes.Question, winProps.QV11_Hardware_SecurityBarAnswer, RuleSections.Unassigned, "Hardware", "Security Bar")) = "Security Bar") OrElse _
         (winProps.iPType = ProductTypes.INDIVIDUAL_FIXED_SGD) AndAlso _
         (CSRuleVariableValue(oRule, New RuleVariable("QV11_Hardware_SecurityBarAnswer", RuleVariableTypes.Question, winProps.QV11_Hardware_SecurityBarAnswer, RuleSections.Unassigned, "Hardware", "Security Bar")) = "Prep for Security Bar") OrElse _
         (winProps.iPType = ProductTypes.INDIVIDUAL_FIXED_SGD) AndAlso _
         (CSRuleVariableValue(oRule, New RuleVariable("QV11_Hardware_SecurityBarAnswer", RuleVariableTypes.Question, winProps.QV11_Hardware_SecurityBarAnswer, RuleSections.Unassigned, "Hardware", "Security Bar")) = "Adjustable Security Bar White") OrElse _
         (winProps.iPType = ProductTypes.INDIVIDUAL_FIXED_SGD) AndAlso _
         (CSRuleVariableValue(oRule, New RuleVariable("QV11_Hardware_SecurityBarAnswer", RuleVariableTypes.Question, winProps.QV11_Hardware_SecurityBarAnswer, RuleSections.Unassigned, "Hardware", "Security Bar")) = "Adjustable Security Bar Black") OrElse _
         (winProps.iPType = ProductTypes.INDIVIDUAL_FIXED_SGD) AndAlso _
         (CSRuleVariableValue(oRule, New RuleVariable("QV11_Hardware_SecurityBarAnswer", RuleVariableTypes.Question, winProps.QV11_Hardware_SecurityBarAnswer, RuleSections.Unassigned, "Hardware", "Security Bar")) = "Prep for Adjusted Security Bar") Then _
         rc = GetWindowInstructionValue_Case1128_R89137(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        ' This block mirrors 89111: outswing Left with assembly 127 and outswing Right with
        ' assembly 128 come here, the reverse of the pairing above.
        oRule.SetMainProperties(89107, 0, 0, 0, 0, 0)
        ' Four OR groups. The fixed SGD groups need assembly 127 or 128 and an answer that is
        ' neither center-panel value, the exact opposite of the 89111 fixed SGD test. So a given
        ' window and assembly reaches R89111 or R89107, never both.
        If (AssemblyID = 127 AndAlso winProps.iPType = ProductTypes.INDIVIDUAL_SGD_OUTSWING) AndAlso _
         (CSRuleVariableValue(oRule, New RuleVariable("QV10_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV10_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unassigned, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)") OrElse _
         (AssemblyID = 128 AndAlso winProps.iPType = ProductTypes.INDIVIDUAL_SGD_OUTSWING) AndAlso _
         (CSRuleVariableValue(oRule, New RuleVariable("QV10_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV10_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unassigned, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)") OrElse _
         (AssemblyID = 128 AndAlso winProps.iPType = ProductTypes.INDIVIDUAL_FIXED_SGD) AndAlso _
         (Not (CSRuleVariableValue(oRule, New RuleVariable("QV10_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV10_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unassigned, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left")) AndAlso _
         (Not (CSRuleVariableValue(oRule, New RuleVariable("QV10_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV10_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unassigned, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right")) OrElse _
         (AssemblyID = 127 AndAlso winProps.iPType = ProductTypes.INDIVIDUAL_FIXED_SGD) AndAlso _
         (Not (CSRuleVariableValue(oRule, New RuleVariable("QV10_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV10_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unassigned, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left")) AndAlso _
         (Not (CSRuleVariableValue(oRule, New RuleVariable("QV10_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Question, winProps.QV10_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Unassigned, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right")) Then _
         rc = GetWindowInstructionValue_Case1128_R89107(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        ' Suffixes are appended with &=, not assigned, so they keep whatever code the rule blocks
        ' chose. For example, "[D3]" with series 24 becomes "[D3][HYB]".
        If winProps.iSeriesID = 24 OrElse winProps.iSeriesID = 19 Then
            RequestedValue = "[HYB]"
            rc &= RequestedValue
            AddHistoryLogEntryStandardValueRule(89124, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Appended, BomHistoryTargets.Window, "[HYB]")
        End If
        ' This series list shares no ID with the one above, so at most one suffix is appended. For
        ' example, "[D5]" with series 5 becomes "[D5][PVC]", while a series in neither list gets
        ' no suffix.
        If winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 6 Then
            RequestedValue = "[PVC]"
            rc &= RequestedValue
            AddHistoryLogEntryStandardValueRule(89125, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Appended, BomHistoryTargets.Window, "[PVC]")
        End If
        ' Worked case: assembly 126, outswing type, jamb width not "Other (Jamb Extension
        ' Included)", depth 7.0 and series 5. R89115 gives "[D3]", and no later block matches
        ' assembly 126 with an outswing type, so the result is "[D3][PVC]".
        Return rc
    End Function

    ''' <summary>
    ''' Chooses among "[D5]", "[D3]" and "[D4]" for assembly 126. The incoming rc is discarded
    ''' because every branch here uses a Set_ assignment.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1128_R89115(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1128, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim RequestedValue As String = String.Empty
        ' The condition is constant, so "[D5]" is always written and logged first. It is the
        ' default that remains when neither test below matches.
        If (1 = 1) Then
            RequestedValue = "[D5]"
            rc = RequestedValue
            AddHistoryLogEntryStandardValueRule(89103, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set_, BomHistoryTargets.Window, "[D5]")
        End If
        ' This rule number, with 1128 in the third argument, matches the history entry logged by
        ' the branch below.
        oRule.SetMainProperties(89101, 0, 1128, 0, 0, 0)
        ' Depth 7.25 is inclusive: 7.25 gives "[D3]", while 7.5 keeps "[D5]". This branch needs
        ' the jamb width to be anything except the "Other" answer, so it can never overlap with
        ' the 89102 test, which requires "Other".
        If (Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Unassigned, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)")) AndAlso _
         ((CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_BaseJambDepthFloatValue", RuleVariableTypes.Question, winProps.QV3_Frame_BaseJambDepthFloatValue, RuleSections.Unassigned, "Frame", "Base Jamb Depth"))) <= 7.25) Then
            RequestedValue = "[D3]"
            rc = RequestedValue
            AddHistoryLogEntryStandardValueRule(89101, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set_, BomHistoryTargets.Window, "[D3]")
        End If
        ' Because the D3 and D4 conditions exclude each other on the jamb width answer, the order
        ' of these two blocks does not change the result.
        oRule.SetMainProperties(89102, 0, 1128, 0, 0, 0)
        ' Each OR group requires jamb width "Other" plus one listed extension width. The "Custom"
        ' group also needs an overall width strictly below 9.25, so 9.25 itself keeps "[D5]" and
        ' 9.0 gives "[D4]".
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Unassigned, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") AndAlso _
         (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Question, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Unassigned, "Frame", "Other Jamb Extension Width")) = "8 1/4"" (Extended to Interior)") OrElse _
         (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Unassigned, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") AndAlso _
         (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Question, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Unassigned, "Frame", "Other Jamb Extension Width")) = "8 1/2"" Extended to Interior") OrElse _
         (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Unassigned, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") AndAlso _
         (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Question, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Unassigned, "Frame", "Other Jamb Extension Width")) = "8 3/4"" Extended to Interior") OrElse _
         (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Unassigned, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") AndAlso _
         (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Question, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Unassigned, "Frame", "Other Jamb Extension Width")) = "8 1/4"" (Extended to Interior)") OrElse _
         (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Unassigned, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") AndAlso _
         (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Question, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Unassigned, "Frame", "Other Jamb Extension Width")) = "Custom") AndAlso _
         (CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Question, winProps.QV5_Frame_CustomJambOverallWidthFloatValue, RuleSections.Unassigned, "Frame", "Custom Jamb Overall Width"))) < 9.25 Then
            RequestedValue = "[D4]"
            rc = RequestedValue
            AddHistoryLogEntryStandardValueRule(89102, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set_, BomHistoryTargets.Window, "[D4]")
        End If
        ' The caller assigns this value back to its own rc, so the chosen code replaces anything
        ' set earlier in that method.
        Return rc
    End Function

    ''' <summary>
    ''' Handles assembly 129. It writes the default "[D7]", may replace it with "[D5]", and then
    ''' lets the R89123 and R89143 sub-blocks act on the result in that order.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1128_R89104(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1128, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim RequestedValue As String = String.Empty
        ' Always true, so "[D7]" is logged under 89118 before any test runs.
        If (1 = 1) Then
            RequestedValue = "[D7]"
            rc = RequestedValue
            AddHistoryLogEntryStandardValueRule(89118, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set_, BomHistoryTargets.Window, "[D7]")
        End If
        ' The rule number matches the 89117 history entry that the branch writes.
        oRule.SetMainProperties(89117, 0, 1128, 0, 0, 0)
        ' Three OR groups, each of which requires depth 7.25 or less: jamb width not "Other",
        ' "Applied 3 Sides", or "Loose 3 Sides". A depth above 7.25 therefore always keeps "[D7]".
        If (Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Unassigned, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)")) AndAlso _
         ((CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_BaseJambDepthFloatValue", RuleVariableTypes.Question, winProps.QV3_Frame_BaseJambDepthFloatValue, RuleSections.Unassigned, "Frame", "Base Jamb Depth"))) <= 7.25) OrElse _
         ((CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_BaseJambDepthFloatValue", RuleVariableTypes.Question, winProps.QV3_Frame_BaseJambDepthFloatValue, RuleSections.Unassigned, "Frame", "Base Jamb Depth"))) <= 7.25) AndAlso _
         (CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_InteriorJambExtensionApplicationMethodAnswer", RuleVariableTypes.Question, winProps.QV6_Frame_InteriorJambExtensionApplicationMethodAnswer, RuleSections.Unassigned, "Frame", "Interior Jamb Extension Application Method")) = "Applied 3 Sides") OrElse _
         ((CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_BaseJambDepthFloatValue", RuleVariableTypes.Question, winProps.QV3_Frame_BaseJambDepthFloatValue, RuleSections.Unassigned, "Frame", "Base Jamb Depth"))) <= 7.25) AndAlso _
         (CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_InteriorJambExtensionApplicationMethodAnswer", RuleVariableTypes.Question, winProps.QV6_Frame_InteriorJambExtensionApplicationMethodAnswer, RuleSections.Unassigned, "Frame", "Interior Jamb Extension Application Method")) = "Loose 3 Sides") Then
            RequestedValue = "[D5]"
            rc = RequestedValue
            AddHistoryLogEntryStandardValueRule(89117, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set_, BomHistoryTargets.Window, "[D5]")
        End If
        ' The 4-sided application methods are routed to R89123. Since 3-sided and 4-sided answers
        ' cannot both hold, a 4-sided window keeps "[D7]" from the step above unless R89123 sets
        ' "[D6]".
        oRule.SetMainProperties(89123, 0, 0, 0, 0, 0)
        ' Only "Applied 4 Sides" or "Loose 4 Sides" enter R89123. Any other answer leaves rc as
        ' set above.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_InteriorJambExtensionApplicationMethodAnswer", RuleVariableTypes.Question, winProps.QV6_Frame_InteriorJambExtensionApplicationMethodAnswer, RuleSections.Unassigned, "Frame", "Interior Jamb Extension Application Method")) = "Applied 4 Sides") OrElse _
         (CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_InteriorJambExtensionApplicationMethodAnswer", RuleVariableTypes.Question, winProps.QV6_Frame_InteriorJambExtensionApplicationMethodAnswer, RuleSections.Unassigned, "Frame", "Interior Jamb Extension Application Method")) = "Loose 4 Sides") Then
            rc = GetWindowInstructionValue_Case1128_R89123(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' The footlock check runs last, after the jamb-extension blocks, so a value it returns
        ' takes precedence over theirs.
        oRule.SetMainProperties(89143, 0, 0, 0, 0, 0)
        ' Either the "Footlock" or the "Prepped for Footlock" answer sends the current rc to
        ' R89143.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV8_Hardware_FootlockAnswer", RuleVariableTypes.Question, winProps.QV8_Hardware_FootlockAnswer, RuleSections.Unassigned, "Hardware", "Footlock")) = "Footlock") OrElse _
         (CSRuleVariableValue(oRule, New RuleVariable("QV8_Hardware_FootlockAnswer", RuleVariableTypes.Question, winProps.QV8_Hardware_FootlockAnswer, RuleSections.Unassigned, "Hardware", "Footlock")) = "Prepped for Footlock") Then
            rc = GetWindowInstructionValue_Case1128_R89143(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' For example, depth 8.0 with "Loose 4 Sides", a non-"Other" jamb width and no footlock
        ' answer returns "[D7]".
        Return rc
    End Function

    ''' <summary>
    ''' Called only from R89104 for 4-sided extension methods. It either replaces rc with "[D6]" or
    ''' returns it unchanged, and it never writes a default of its own.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1128_R89123(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1128, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim RequestedValue As String = String.Empty
        ' The rule number matches the 89116 history entry below.
        oRule.SetMainProperties(89116, 0, 1128, 0, 0, 0)
        ' This uses the same jamb width and extension width test as the 89102 block in R89115,
        ' including the strict 9.25 limit for "Custom", but it yields "[D6]" instead of "[D4]".
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Unassigned, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") AndAlso _
         (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Question, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Unassigned, "Frame", "Other Jamb Extension Width")) = "8 1/4"" (Extended to Interior)") OrElse _
         (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Unassigned, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") AndAlso _
         (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Question, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Unassigned, "Frame", "Other Jamb Extension Width")) = "8 1/2"" Extended to Interior") OrElse _
         (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Unassigned, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") AndAlso _
         (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Question, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Unassigned, "Frame", "Other Jamb Extension Width")) = "8 3/4"" Extended to Interior") OrElse _
         (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Unassigned, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") AndAlso _
         (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Question, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Unassigned, "Frame", "Other Jamb Extension Width")) = "8 1/4"" (Extended to Interior)") OrElse _
         (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Unassigned, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") AndAlso _
         (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Question, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Unassigned, "Frame", "Other Jamb Extension Width")) = "Custom") AndAlso _
         (CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Question, winProps.QV5_Frame_CustomJambOverallWidthFloatValue, RuleSections.Unassigned, "Frame", "Custom Jamb Overall Width"))) < 9.25 Then
            RequestedValue = "[D6]"
            rc = RequestedValue
            AddHistoryLogEntryStandardValueRule(89116, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set_, BomHistoryTargets.Window, "[D6]")
        End If
        ' When the test fails, the incoming value, usually "[D7]" from R89104, is passed back
        ' untouched.
        Return rc
    End Function

End Class
