' Works out a window part instruction value by copying one of several instruction values from the
' current assembly or the unit. The choice depends on the part ID, a cached sill-with-horn
' condition, and the frame's jamb width and sill depth answers. R62214 dispatches on PartID alone.
' R80723 evaluates the custom condition once, stores it on winProps, and passes control to R80724
' when it is true or to R80729 when it is false. Each routine takes the current result in rc and
' replaces it each time a rule matches, so a later match overwrites an earlier one and, where
' nothing matches, the incoming rc comes back unchanged.
Imports ZALDETIA.BOMBase.DLL
Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Maps four part IDs to the matching head stopper length of the current assembly: 198 reads
    ''' stopper 1, 382 reads stopper 2, 383 reads stopper 3 and 384 reads stopper 4. rc is passed by
    ''' value, so assigning it changes only the local copy and the caller sees the result only
    ''' through the return value. Any other PartID returns rc as received.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case15_R62214(AssemblyID As Integer, PartID As Integer, InstructionID As Integer, rc As String, _
        oRule As BOMRule, gaProps As GrilleAppInfo_WNPIV15, winProps As WindowInfo_WNPIV15, oAttributes As BOMLookupRoutineAttributes) As String

        Dim s As String = String.Empty

        ' Select Case True runs the first Case whose expression is true. The tested part IDs are
        ' distinct, so at most one branch runs per call.
        Select Case True
            Case (PartID = 198)
                s = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Frame Head Stopper 1 Length")
                rc = s
                ' The history entry records the rule number, the fetched value and the two lookup
                ' arguments, so the log shows which rule produced the value and where it was read
                ' from.
                AddHistoryLogEntryVirtualFunctionRule(62213, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.GetOtherAssemblyInstructionValue, BomHistoryTargets.Rule, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Frame Head Stopper 1 Length"})
            Case (PartID = 382)
                s = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Frame Head Stopper 2 Length")
                rc = s
                AddHistoryLogEntryVirtualFunctionRule(61927, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.GetOtherAssemblyInstructionValue, BomHistoryTargets.Rule, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Frame Head Stopper 2 Length"})
            Case (PartID = 383)
                s = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Frame Head Stopper 3 Length")
                rc = s
                AddHistoryLogEntryVirtualFunctionRule(61928, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.GetOtherAssemblyInstructionValue, BomHistoryTargets.Rule, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Frame Head Stopper 3 Length"})
            Case (PartID = 384)
                s = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Frame Head Stopper 4 Length")
                rc = s
                AddHistoryLogEntryVirtualFunctionRule(61929, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.GetOtherAssemblyInstructionValue, BomHistoryTargets.Rule, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Frame Head Stopper 4 Length"})
        End Select

        Return rc

    End Function

    ''' <summary>
    ''' Chooses between the horn and no-horn sill routines on the IsSillWithHorn custom condition,
    ''' and passes rc through whichever one runs.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case15_R80723(AssemblyID As Integer, PartID As Integer, InstructionID As Integer, rc As String, _
        oRule As BOMRule, gaProps As GrilleAppInfo_WNPIV15, winProps As WindowInfo_WNPIV15, oAttributes As BOMLookupRoutineAttributes) As String

        ' Lazy cache: CustomCondition is called only while CFNotSet_IsSillWithHorn is true, and
        ' the flag is then cleared so that later checks on the same winProps reuse
        ' CF_IsSillWithHorn.
        If (winProps.CFNotSet_IsSillWithHorn) Then winProps.CF_IsSillWithHorn = CustomCondition("IsSillWithHorn", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_IsSillWithHorn = False
        If (winProps.CF_IsSillWithHorn) Then
            rc = GetWindowPartInstructionValue_Case15_R80724(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        ' The flag was cleared by the check above, so this line reuses the cached value. Because
        ' R80724 does not touch it, exactly one of the two routines runs on each call.
        If (winProps.CFNotSet_IsSillWithHorn) Then winProps.CF_IsSillWithHorn = CustomCondition("IsSillWithHorn", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_IsSillWithHorn = False
        If (Not winProps.CF_IsSillWithHorn) Then
            rc = GetWindowPartInstructionValue_Case15_R80729(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Handles sills with a horn by applying two rules in order. Rule 80725 is evaluated second, so
    ''' if both matched, its Sill horn Length would replace the Frame Width set by rule 49852.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case15_R80724(AssemblyID As Integer, PartID As Integer, InstructionID As Integer, rc As String, _
        oRule As BOMRule, gaProps As GrilleAppInfo_WNPIV15, winProps As WindowInfo_WNPIV15, oAttributes As BOMLookupRoutineAttributes) As String

        Dim s As String = String.Empty

        ' Sets the rule number on oRule before the condition is evaluated, so the
        ' CSRuleVariableValue calls that follow receive oRule carrying rule 49852.
        oRule.SetMainProperties(49852, 0, 0, 15, 15, 0)
        ' The test matches a standard jamb whose sill depth stays within that jamb's limit, or an
        ' Other jamb with one of three listed extension widths. The 4 5/8 jamb needs the exact
        ' base sill answer 4 9/16, while the 5 1/2, 6 5/8 and 7 1/4 jambs compare the float value
        ' with <= 5.5, 6.5625 and 7.25. Example: a 6 5/8 jamb with depth 6.5 matches and yields
        ' Frame Width, while depth 7.0 fails.
        If ((CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.String, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "4 5/8"" (Standard Jamb Width - No Extension)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_BaseSillDepthAnswer", RuleVariableTypes.String, winProps.QV3_Frame_BaseSillDepthAnswer, RuleSections.Frame, "Frame", "Base Sill Depth")) = "4 9/16""")) OrElse ((CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.String, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "5 1/2"" (Standard Jamb Width - No Extension)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_BaseSillDepthFloatValue", RuleVariableTypes.String, winProps.QV4_Frame_BaseSillDepthFloatValue, RuleSections.Frame, "Frame", "Base Sill Depth")) <= 5.5)) OrElse ((CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.String, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "6 5/8"" (Standard Jamb Width - No Extension)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_BaseSillDepthFloatValue", RuleVariableTypes.String, winProps.QV4_Frame_BaseSillDepthFloatValue, RuleSections.Frame, "Frame", "Base Sill Depth")) <= 6.5625)) OrElse ((CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.String, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "7 1/4"" (Standard Jamb Width - No Extension)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_BaseSillDepthFloatValue", RuleVariableTypes.String, winProps.QV4_Frame_BaseSillDepthFloatValue, RuleSections.Frame, "Frame", "Base Sill Depth")) <= 7.25)) OrElse ((CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.String, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.String, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "9 1/4"" (Extended to Exterior)")) OrElse ((CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.String, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.String, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "9 3/4"" (Extended to Exterior)")) OrElse ((CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.String, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.String, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "Custom")) Then
            s = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Frame Width")
            rc = s
            AddHistoryLogEntryVirtualFunctionRule(49852, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.GetOtherAssemblyInstructionValue, BomHistoryTargets.Rule, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Frame Width"})
        End If

        ' Rule 80725 gets its own rule number on oRule before its variables are read, in the same
        ' way as rule 49852 above.
        oRule.SetMainProperties(80725, 0, 0, 15, 15, 0)
        ' Uses the same thresholds as rule 49852 but with > instead of <=, and the 4 5/8 jamb uses
        ' the float value above 4.5625 instead of a string match. Example: a 5 1/2 jamb with depth
        ' 5.5 is left with Frame Width, while depth 5.75 switches to Sill horn Length. Other jamb
        ' widths never match this rule.
        If ((CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.String, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "4 5/8"" (Standard Jamb Width - No Extension)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_BaseSillDepthFloatValue", RuleVariableTypes.String, winProps.QV4_Frame_BaseSillDepthFloatValue, RuleSections.Frame, "Frame", "Base Sill Depth")) > 4.5625)) OrElse ((CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.String, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "5 1/2"" (Standard Jamb Width - No Extension)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_BaseSillDepthFloatValue", RuleVariableTypes.String, winProps.QV4_Frame_BaseSillDepthFloatValue, RuleSections.Frame, "Frame", "Base Sill Depth")) > 5.5)) OrElse ((CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.String, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "6 5/8"" (Standard Jamb Width - No Extension)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_BaseSillDepthFloatValue", RuleVariableTypes.String, winProps.QV4_Frame_BaseSillDepthFloatValue, RuleSections.Frame, "Frame", "Base Sill Depth")) > 6.5625)) OrElse ((CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.String, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "7 1/4"" (Standard Jamb Width - No Extension)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_BaseSillDepthFloatValue", RuleVariableTypes.String, winProps.QV4_Frame_BaseSillDepthFloatValue, RuleSections.Frame, "Frame", "Base Sill Depth")) > 7.25)) Then
            s = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Sill horn Length")
            rc = s
            AddHistoryLogEntryVirtualFunctionRule(80725, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.GetOtherAssemblyInstructionValue, BomHistoryTargets.Rule, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Sill horn Length"})
        End If

        ' If neither rule matched, this is the rc that was passed in.
        Return rc

    End Function

    ''' <summary>
    ''' Handles sills without a horn. Frame Width is always taken first under rule 80722, and rule
    ''' 80728 may then replace it, so this routine never returns the incoming rc.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case15_R80729(AssemblyID As Integer, PartID As Integer, InstructionID As Integer, rc As String, _
        oRule As BOMRule, gaProps As GrilleAppInfo_WNPIV15, winProps As WindowInfo_WNPIV15, oAttributes As BOMLookupRoutineAttributes) As String

        Dim s As String = String.Empty

        ' The constant condition makes the current assembly's Frame Width the default result for
        ' every call.
        If (True) Then
            s = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Frame Width")
            rc = s
            AddHistoryLogEntryVirtualFunctionRule(80722, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.GetOtherAssemblyInstructionValue, BomHistoryTargets.Rule, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Frame Width"})
        End If

        ' Sets rule 80728 on oRule before its two variables are read, so that the conditional
        ' override below is evaluated with that rule set.
        oRule.SetMainProperties(80728, 0, 0, 15, 15, 0)
        ' Only a 4 5/8 standard jamb with the exact sill depth answer 6 9/16 switches to the
        ' unit-level Overall Frame Width. Both tests are exact string comparisons, so any other
        ' wording of the answers keeps the Frame Width set above.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.String, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "4 5/8"" (Standard Jamb Width - No Extension)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_SillDepthAnswer", RuleVariableTypes.String, winProps.QV6_Frame_SillDepthAnswer, RuleSections.Frame, "Frame", "Sill Depth")) = "6 9/16""") Then
            s = GetOtherAssemblyInstructionValue(oAttributes, "Unit", "Overall Frame Width")
            rc = s
            ' The history entry records Unit as the source, which distinguishes this override from
            ' the Current Assembly lookups in the log.
            AddHistoryLogEntryVirtualFunctionRule(80728, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.GetOtherAssemblyInstructionValue, BomHistoryTargets.Rule, "Get Other Assembly Instruction Value", New String() {"Unit", "Overall Frame Width"})
        End If

        Return rc

    End Function

End Class
