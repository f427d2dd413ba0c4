' Computes the text value of one bill-of-materials instruction for a window, with one function per
' case number. Each function puts the window, its parent wrapping and its grille app into a
' BOMRule, builds that case's WindowInfo reader, and where a custom routine needs it, a
' BOMLookupRoutineAttributes. It then checks rules in a fixed order. When all of a rule's
' conditions hold, the rule sets the value from a literal, a custom routine, a lookup table or
' another assembly's instruction, and logs a history entry under the rule's ID. A later passing
' rule overwrites an earlier one, except the last rule of Case551, which appends, so the order of
' the blocks decides the result.
Imports WeltaRia.ElevationLibrary

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Runs seven rules in order and returns the value set by the last one that passed, or an empty
    ''' string if none did. tRuleFailed is True when a rule's conditions hold, despite its name.
    ''' Example: a sill type of Handicapped, not extended to sit brickmould, with horn length Flush
    ''' with Jamb gives "1". Rule 43770 sets the GetSillNumber value, rule 47691 sets "1" and rule
    ''' 52876 sets "1" again, while rule 47695 fails. Rules 57813 and 79920 could still change the
    ''' result after that.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case527(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim ReturnValue As String = String.Empty

        Dim CurrentWindow As WeltaRia.AWindow
        Dim ParentWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim CurrentGrilleApp As WeltaRia.AGrilleApp = Nothing

        CurrentWindow = SourceWindow
        ParentWrapping = CurrentWindow.ParentWrapping
        CurrentGrilleApp = CurrentWindow.Grilleapp
        ' Every rule lookup below reads the window, wrapping and grille app through this one
        ' BOMRule, which SetMainProperties re-targets before each rule.
        Dim BRule As New NonCS_BillOfMaterials.BOMRule
        BRule.Window = CurrentWindow
        BRule.Wrapping = ParentWrapping
        BRule.GrilleApp = CurrentGrilleApp
        Dim CustomValueReturn As String = String.Empty
        Dim tRuleFailed As Boolean
        ' Gives the question answers that the RuleVariable lookups in this case compare against.
        Dim wInfo As New WindowInfo_WNAIV527(CurrentWindow)
        ' Carries the window and assembly ID into the custom sill-number routine.
        Dim RDP As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' Forced True, so rule 43770 always runs and sets a starting value that later rules may
        ' overwrite.
        tRuleFailed = True
        If tRuleFailed Then
            ' The custom function's result is taken as it is; if no later rule passes, it is the
            ' value returned.
            CustomValueReturn = CustomBOMValue("GetSillNumber", New CustomBOMValueParam(RDP))
            '//assign the ReturnValue (the BOM value)
            ReturnValue = CustomValueReturn
            '//set up History logging
            AddHistoryLogEntryCustomFunctionRule(43770, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Set, NonCS_BillOfMaterials.BomHistoryTargets.BOMValue, "GetSillNumber")
        End If
        ' The third argument is this function's case number, 527.
        BRule.SetMainProperties(47691, 0, 527, 0, 0, 0)
        ' Rule 47691 is an OR of two AND groups. The first group needs Handicapped and a sill not
        ' extended to sit brickmould. Once a condition fails, the `If tRuleFailed Then` form skips
        ' the lookups after it in the group.
        tRuleFailed = CSRuleVariableValue(BRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.StandardWindowLookup, wInfo.QV2_Frame_SillTypeAnswer, RuleSections.Unit_Type_Initial, "Frame", "Sill Type")) = "Handicapped"
        '//Rule QV3_Frame_SillExtendedtositbrickmouldAnswer 
        If tRuleFailed Then tRuleFailed = CSRuleVariableValue(BRule, New RuleVariable("QV3_Frame_SillExtendedtositbrickmouldAnswer", RuleVariableTypes.StandardWindowLookup, wInfo.QV3_Frame_SillExtendedtositbrickmouldAnswer, RuleSections.Unit_Type_Initial, "Frame", "Sill Extended to sit brickmould")) <> "Sill extended to sit brickmould"
        '//Rule QV4_Frame_SillHornLengthAnswer 
        If Not tRuleFailed Then
            ' Runs only if the first group failed. It repeats the sill type test and then needs an
            ' unanswered horn length, so the rule passes for a Handicapped sill that is either not
            ' extended or has no horn length.
            tRuleFailed = CSRuleVariableValue(BRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.StandardWindowLookup, wInfo.QV2_Frame_SillTypeAnswer, RuleSections.Unit_Type_Initial, "Frame", "Sill Type")) = "Handicapped"
            '//Rule QV4_Frame_SillHornLengthAnswer 
            If tRuleFailed Then tRuleFailed = CSRuleVariableValue(BRule, New RuleVariable("QV4_Frame_SillHornLengthAnswer", RuleVariableTypes.StandardWindowLookup, wInfo.QV4_Frame_SillHornLengthAnswer, RuleSections.Unit_Type_Initial, "Frame", "Sill Horn Length")) = "Unanswered"
        End If
        ' Overwrites any value already set by rule 43770.
        If tRuleFailed Then
            ' Logged as a standard value rule, with the literal recorded as the value's source.
            CustomValueReturn = "1"
            '//assign the ReturnValue (the BOM value)
            ReturnValue = CustomValueReturn
            '//set up History logging
            AddHistoryLogEntryStandardValueRule(47691, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Set, NonCS_BillOfMaterials.BomHistoryTargets.BOMValue, "1")
        End If
        ' Rule 49696 needs all four answers to match exactly. The doubled quotes in the literals
        ' stand for inch marks, so text with even one character different fails.
        BRule.SetMainProperties(49696, 0, 527, 0, 0, 0)
        ' Because each later test runs only while the chain is still True, an answer other than
        ' Classic skips the other three lookups.
        tRuleFailed = CSRuleVariableValue(BRule, New RuleVariable("QV6_UnitType_ProductBrandingAnswer", RuleVariableTypes.StandardWindowLookup, wInfo.QV6_UnitType_ProductBrandingAnswer, RuleSections.Unit_Type_Initial, "Unit Type", "Product Branding")) = "Classic"
        '//Rule QV7_Frame_JambWidthAnswer 
        If tRuleFailed Then tRuleFailed = CSRuleVariableValue(BRule, New RuleVariable("QV7_Frame_JambWidthAnswer", RuleVariableTypes.StandardWindowLookup, wInfo.QV7_Frame_JambWidthAnswer, RuleSections.Unit_Type_Initial, "Frame", "Jamb Width")) = "6 5/8"" (Standard Jamb Width - No Extension)"
        '//Rule QV8_Frame_SillDepthAnswer 
        If tRuleFailed Then tRuleFailed = CSRuleVariableValue(BRule, New RuleVariable("QV8_Frame_SillDepthAnswer", RuleVariableTypes.StandardWindowLookup, wInfo.QV8_Frame_SillDepthAnswer, RuleSections.Unit_Type_Initial, "Frame", "Sill Depth")) = "7 1/2"" (w/ 2"" Extended Sill)"
        '//Rule QV10_DoorPanel_StandardGlazingTypeAnswer 
        If tRuleFailed Then tRuleFailed = CSRuleVariableValue(BRule, New RuleVariable("QV10_DoorPanel_StandardGlazingTypeAnswer", RuleVariableTypes.StandardWindowLookup, wInfo.QV10_DoorPanel_StandardGlazingTypeAnswer, RuleSections.Unit_Type_Initial, "Door Panel", "Standard Glazing Type")) = "Esquire Glass"
        ' Sets "1" for this rule, which can overwrite the value from rule 43770 or 47691.
        If tRuleFailed Then
            CustomValueReturn = "1"
            '//assign the ReturnValue (the BOM value)
            ReturnValue = CustomValueReturn
            '//set up History logging
            AddHistoryLogEntryStandardValueRule(49696, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Set, NonCS_BillOfMaterials.BomHistoryTargets.BOMValue, "1")
        End If
        ' Rule 50750 combines two equality tests with two exclusions. Sill type must not be Low
        ' Profile Sill, and finish must not be Bronze Annodized, spelled exactly as written.
        BRule.SetMainProperties(50750, 0, 527, 0, 0, 0)
        ' The compared text is 4 9/16 followed by an inch mark, produced by the escaped quote at
        ' the end of the literal.
        tRuleFailed = CSRuleVariableValue(BRule, New RuleVariable("QV11_Frame_BaseJambDepthAnswer", RuleVariableTypes.StandardWindowLookup, wInfo.QV11_Frame_BaseJambDepthAnswer, RuleSections.Unit_Type_Initial, "Frame", "Base Jamb Depth")) = "4 9/16"""
        '//Rule QV2_Frame_SillTypeAnswer 
        If tRuleFailed Then tRuleFailed = CSRuleVariableValue(BRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.StandardWindowLookup, wInfo.QV2_Frame_SillTypeAnswer, RuleSections.Unit_Type_Initial, "Frame", "Sill Type")) <> "Low Profile Sill"
        '//Rule QV12_Frame_SillFinishAnswer 
        If tRuleFailed Then tRuleFailed = CSRuleVariableValue(BRule, New RuleVariable("QV12_Frame_SillFinishAnswer", RuleVariableTypes.StandardWindowLookup, wInfo.QV12_Frame_SillFinishAnswer, RuleSections.Unit_Type_Initial, "Frame", "Sill Finish")) <> "Bronze Annodized"
        '//Rule QV8_Frame_SillDepthAnswer 
        If tRuleFailed Then tRuleFailed = CSRuleVariableValue(BRule, New RuleVariable("QV8_Frame_SillDepthAnswer", RuleVariableTypes.StandardWindowLookup, wInfo.QV8_Frame_SillDepthAnswer, RuleSections.Unit_Type_Initial, "Frame", "Sill Depth")) = "6 9/16"" (w/ 2"" Extended Sill)"
        ' This is the only rule in this case that yields "4".
        If tRuleFailed Then
            CustomValueReturn = "4"
            '//assign the ReturnValue (the BOM value)
            ReturnValue = CustomValueReturn
            '//set up History logging
            AddHistoryLogEntryStandardValueRule(50750, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Set, NonCS_BillOfMaterials.BomHistoryTargets.BOMValue, "4")
        End If
        ' Rule 52876 passes only for a Handicapped sill whose horn length is exactly Flush with
        ' Jamb.
        BRule.SetMainProperties(52876, 0, 527, 0, 0, 0)
        ' Repeats the same sill type lookup used by rule 47691; each rule reads its answers
        ' afresh.
        tRuleFailed = CSRuleVariableValue(BRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.StandardWindowLookup, wInfo.QV2_Frame_SillTypeAnswer, RuleSections.Unit_Type_Initial, "Frame", "Sill Type")) = "Handicapped"
        '//Rule QV4_Frame_SillHornLengthAnswer 
        If tRuleFailed Then tRuleFailed = CSRuleVariableValue(BRule, New RuleVariable("QV4_Frame_SillHornLengthAnswer", RuleVariableTypes.StandardWindowLookup, wInfo.QV4_Frame_SillHornLengthAnswer, RuleSections.Unit_Type_Initial, "Frame", "Sill Horn Length")) = "Flush with Jamb"
        ' Gives the same "1" as rule 47691 but is logged under its own rule ID.
        If tRuleFailed Then
            CustomValueReturn = "1"
            '//assign the ReturnValue (the BOM value)
            ReturnValue = CustomValueReturn
            '//set up History logging
            AddHistoryLogEntryStandardValueRule(52876, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Set, NonCS_BillOfMaterials.BomHistoryTargets.BOMValue, "1")
        End If
        ' Rule 47695 mirrors rule 47691 with opposite tests. It passes for a Handicapped sill that
        ' is either extended to sit brickmould or has a horn length other than Flush with Jamb.
        BRule.SetMainProperties(47695, 0, 527, 0, 0, 0)
        ' First AND group: Handicapped and extended to sit brickmould.
        tRuleFailed = CSRuleVariableValue(BRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.StandardWindowLookup, wInfo.QV2_Frame_SillTypeAnswer, RuleSections.Unit_Type_Initial, "Frame", "Sill Type")) = "Handicapped"
        '//Rule QV3_Frame_SillExtendedtositbrickmouldAnswer 
        If tRuleFailed Then tRuleFailed = CSRuleVariableValue(BRule, New RuleVariable("QV3_Frame_SillExtendedtositbrickmouldAnswer", RuleVariableTypes.StandardWindowLookup, wInfo.QV3_Frame_SillExtendedtositbrickmouldAnswer, RuleSections.Unit_Type_Initial, "Frame", "Sill Extended to sit brickmould")) = "Sill extended to sit brickmould"
        '//Rule QV4_Frame_SillHornLengthAnswer 
        If Not tRuleFailed Then
            ' The fallback group. An unanswered horn length also counts as not Flush, so rules
            ' 47691 and 47695 can both pass, and this rule's "2" wins.
            tRuleFailed = CSRuleVariableValue(BRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.StandardWindowLookup, wInfo.QV2_Frame_SillTypeAnswer, RuleSections.Unit_Type_Initial, "Frame", "Sill Type")) = "Handicapped"
            '//Rule QV4_Frame_SillHornLengthAnswer 
            If tRuleFailed Then tRuleFailed = CSRuleVariableValue(BRule, New RuleVariable("QV4_Frame_SillHornLengthAnswer", RuleVariableTypes.StandardWindowLookup, wInfo.QV4_Frame_SillHornLengthAnswer, RuleSections.Unit_Type_Initial, "Frame", "Sill Horn Length")) <> "Flush with Jamb"
        End If
        ' Because this rule comes after 47691 and 52876, a pass here replaces their "1" with "2".
        If tRuleFailed Then
            CustomValueReturn = "2"
            '//assign the ReturnValue (the BOM value)
            ReturnValue = CustomValueReturn
            '//set up History logging
            AddHistoryLogEntryStandardValueRule(47695, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Set, NonCS_BillOfMaterials.BomHistoryTargets.BOMValue, "2")
        End If
        ' Rule 57813 depends only on the mulling construction method, not on any sill answer.
        BRule.SetMainProperties(57813, 0, 527, 0, 0, 0)
        ' Only the exact answer Box to Box - Modular passes.
        tRuleFailed = CSRuleVariableValue(BRule, New RuleVariable("QV13_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.StandardWindowLookup, wInfo.QV13_UnitType_MullingConstructionMethodAnswer, RuleSections.Unit_Type_Initial, "Unit Type", "Mulling Construction Method")) = "Box to Box - Modular"
        If tRuleFailed Then
            CustomValueReturn = "1"
            '//assign the ReturnValue (the BOM value)
            ReturnValue = CustomValueReturn
            '//set up History logging
            AddHistoryLogEntryStandardValueRule(57813, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Set, NonCS_BillOfMaterials.BomHistoryTargets.BOMValue, "1")
        End If
        ' Rule 79920 is last, so when it passes, its "2" is always the returned value.
        BRule.SetMainProperties(79920, 0, 527, 0, 0, 0)
        ' Compares against 6 9/16 and an inch mark only. The longer answer text that rule 50750
        ' tests, which includes the extended sill, does not match here.
        tRuleFailed = CSRuleVariableValue(BRule, New RuleVariable("QV8_Frame_SillDepthAnswer", RuleVariableTypes.StandardWindowLookup, wInfo.QV8_Frame_SillDepthAnswer, RuleSections.Unit_Type_Initial, "Frame", "Sill Depth")) = "6 9/16"""
        If tRuleFailed Then
            CustomValueReturn = "2"
            '//assign the ReturnValue (the BOM value)
            ReturnValue = CustomValueReturn
            '//set up History logging
            AddHistoryLogEntryStandardValueRule(79920, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Set, NonCS_BillOfMaterials.BomHistoryTargets.BOMValue, "2")
        End If
        ' If no rule passed, this is the value from rule 43770, which always runs.
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Two rules test the same sill type answer with opposite comparisons. A non-Handicapped sill
    ''' takes the GetSillNumberV2 custom value, and a Handicapped sill gets "1".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case958(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim ReturnValue As String = String.Empty

        Dim CurrentWindow As WeltaRia.AWindow
        Dim ParentWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim CurrentGrilleApp As WeltaRia.AGrilleApp = Nothing

        CurrentWindow = SourceWindow
        ParentWrapping = CurrentWindow.ParentWrapping
        CurrentGrilleApp = CurrentWindow.Grilleapp
        Dim BRule As New NonCS_BillOfMaterials.BOMRule
        BRule.Window = CurrentWindow
        BRule.Wrapping = ParentWrapping
        BRule.GrilleApp = CurrentGrilleApp
        Dim CustomValueReturn As String = String.Empty
        Dim tRuleFailed As Boolean
        Dim wInfo As New WindowInfo_WNAIV958(CurrentWindow)
        Dim RDP As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' The third argument matches this function's case number, 958.
        BRule.SetMainProperties(73183, 0, 958, 0, 0, 0)
        ' Passes for every answer other than Handicapped, including an unanswered question.
        tRuleFailed = CSRuleVariableValue(BRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.StandardWindowLookup, wInfo.QV2_Frame_SillTypeAnswer, RuleSections.Unit_Type_Initial, "Frame", "Sill Type")) <> "Handicapped"
        If tRuleFailed Then
            ' The result is logged as a custom function rule under the routine's name.
            CustomValueReturn = CustomBOMValue("GetSillNumberV2", New CustomBOMValueParam(RDP))
            '//assign the ReturnValue (the BOM value)
            ReturnValue = CustomValueReturn
            '//set up History logging
            AddHistoryLogEntryCustomFunctionRule(73183, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Set, NonCS_BillOfMaterials.BomHistoryTargets.BOMValue, "GetSillNumberV2")
        End If
        ' This check runs even after rule 73183 has set a value, so the last of the two to pass
        ' decides the result.
        BRule.SetMainProperties(73184, 0, 958, 0, 0, 0)
        ' The exact opposite of the test in rule 73183.
        tRuleFailed = CSRuleVariableValue(BRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.StandardWindowLookup, wInfo.QV2_Frame_SillTypeAnswer, RuleSections.Unit_Type_Initial, "Frame", "Sill Type")) = "Handicapped"
        If tRuleFailed Then
            CustomValueReturn = "1"
            '//assign the ReturnValue (the BOM value)
            ReturnValue = CustomValueReturn
            '//set up History logging
            AddHistoryLogEntryStandardValueRule(73184, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Set, NonCS_BillOfMaterials.BomHistoryTargets.BOMValue, "1")
        End If
        ' Returns the custom value, "1", or an empty string if the custom routine returned
        ' nothing.
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Returns the attribute from lookup table 326 that matches the window's sill type answer. This
    ''' case uses a single rule that always runs.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case24(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim ReturnValue As String = String.Empty

        Dim CurrentWindow As WeltaRia.AWindow
        Dim ParentWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim CurrentGrilleApp As WeltaRia.AGrilleApp = Nothing

        CurrentWindow = SourceWindow
        ParentWrapping = CurrentWindow.ParentWrapping
        CurrentGrilleApp = CurrentWindow.Grilleapp
        Dim BRule As New NonCS_BillOfMaterials.BOMRule
        BRule.Window = CurrentWindow
        BRule.Wrapping = ParentWrapping
        BRule.GrilleApp = CurrentGrilleApp
        Dim CustomValueReturn As String = String.Empty
        Dim SearchValue As String = ""
        Dim tRuleFailed As Boolean
        Dim wInfo As New WindowInfo_WNAIV24(CurrentWindow)
        ' Sets rule 1570 as the active rule for the lookup that follows.
        BRule.SetMainProperties(1570, 0, 24, 0, 0, 0)
        ' Forced True, so the lookup always runs.
        tRuleFailed = True
        If tRuleFailed Then
            ' SetLookupProperties must come before the lookup, so that BOMRule records the table
            ' and attribute pair it is working from.
            BRule.SetLookupProperties(282, 326, "Frame Sill Types")
            ' Unlike the other cases, this lookup is read in the Frame_Initial section, and its
            ' answer becomes the key to search for.
            SearchValue = CSRuleVariableValue(BRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.StandardWindowLookup, wInfo.QV2_Frame_SillTypeAnswer, RuleSections.Frame_Initial, "Frame", "Sill Type"))
            ' The two empty arguments are passed as String.Empty. The table ID is given as the
            ' text "326", matching the number passed to SetLookupProperties.
            CustomValueReturn = DataAccess.LookupAttribute(SearchValue, String.Empty, String.Empty, "326")
            ' Whatever the lookup returns, including an empty string, is returned as it is.
            ReturnValue = CustomValueReturn
            ' Logged as a lookup table rule, with the table's display name as its source.
            AddHistoryLogEntryLookupTableRule(1570, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Set, NonCS_BillOfMaterials.BomHistoryTargets.BOMValue, "Frame Sill Types")
        End If
        Return ReturnValue
    End Function


    ''' <summary>
    ''' Starts with the frame width for assemblies 13 and 14. It then replaces that with the sill
    ''' horn length when the horn length is answered and at least one of two custom conditions
    ''' holds.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case544(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim ReturnValue As String = String.Empty

        Dim CurrentWindow As WeltaRia.AWindow
        Dim ParentWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim CurrentGrilleApp As WeltaRia.AGrilleApp = Nothing

        CurrentWindow = SourceWindow
        ParentWrapping = CurrentWindow.ParentWrapping
        CurrentGrilleApp = CurrentWindow.Grilleapp
        Dim BRule As New NonCS_BillOfMaterials.BOMRule
        BRule.Window = CurrentWindow
        BRule.Wrapping = ParentWrapping
        BRule.GrilleApp = CurrentGrilleApp
        Dim CustomValueReturn As String = String.Empty
        Dim tRuleFailed As Boolean
        Dim wInfo As New WindowInfo_WNAIV544(CurrentWindow)
        Dim RDP As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' Depends only on the assembly ID. For any assembly other than 13 or 14 this rule is
        ' skipped, and the value stays empty unless rule 73615 passes.
        tRuleFailed = AssemblyID = 13 OrElse AssemblyID = 14
        If tRuleFailed Then
            ' Reads the Frame Width instruction of the current assembly.
            CustomValueReturn = GetOtherAssemblyInstructionValue(RDP, "Current Assembly", "Frame Width")
            '//assign the ReturnValue (the BOM value)
            ReturnValue = CustomValueReturn
            '//set up History logging
            AddHistoryLogEntryVirtualFunctionRule(44678, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Set, NonCS_BillOfMaterials.BomHistoryTargets.BOMValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Frame Width"})
        End If
        ' Rule 73615 sets BOMRule's active rule to case 544 before its lookups.
        BRule.SetMainProperties(73615, 0, 544, 0, 0, 0)
        ' The first group needs an answered horn length and then the custom condition A14I958C2.
        tRuleFailed = CSRuleVariableValue(BRule, New RuleVariable("QV2_Frame_SillHornLengthAnswer", RuleVariableTypes.StandardWindowLookup, wInfo.QV2_Frame_SillHornLengthAnswer, RuleSections.Unit_Type_Initial, "Frame", "Sill Horn Length")) <> "Unanswered"
        '//Rule A14I958C2 
        If tRuleFailed Then
            ' The custom condition is computed at most once for this wInfo, and its result is
            ' stored on wInfo. Later checks reuse the stored result instead of calling
            ' CustomCondition again.
            If wInfo.CFNotSet_A14I958C2 Then
                ' The custom condition receives the same routine attributes, window and assembly,
                ' as the value routines.
                wInfo.CF_A14I958C2 = CustomCondition("A14I958C2", New CustomBOMValueConditionParam(RDP))
                wInfo.CFNotSet_A14I958C2 = False
            End If
            ' The cached result decides whether the first group passes.
            tRuleFailed = wInfo.CF_A14I958C2
        End If
        '//Rule QV2_Frame_SillHornLengthAnswer 
        If Not tRuleFailed Then
            ' The fallback group repeats the horn length test and then tries condition A14I958C3.
            ' In effect, an answered horn length combined with either custom condition passes the
            ' rule.
            tRuleFailed = CSRuleVariableValue(BRule, New RuleVariable("QV2_Frame_SillHornLengthAnswer", RuleVariableTypes.StandardWindowLookup, wInfo.QV2_Frame_SillHornLengthAnswer, RuleSections.Unit_Type_Initial, "Frame", "Sill Horn Length")) <> "Unanswered"
            '//Rule A14I958C3 
            If tRuleFailed Then
                ' Uses the same compute-once caching as A14I958C2, with its own flag pair.
                If wInfo.CFNotSet_A14I958C3 Then
                    wInfo.CF_A14I958C3 = CustomCondition("A14I958C3", New CustomBOMValueConditionParam(RDP))
                    wInfo.CFNotSet_A14I958C3 = False
                End If
                tRuleFailed = wInfo.CF_A14I958C3
            End If
        End If
        ' A pass here overwrites the frame width set for assemblies 13 and 14.
        If tRuleFailed Then
            ' The instruction name is spelled "Sill horn Length" and is passed exactly as written,
            ' both here and in the history log.
            CustomValueReturn = GetOtherAssemblyInstructionValue(RDP, "Current Assembly", "Sill horn Length")
            '//assign the ReturnValue (the BOM value)
            ReturnValue = CustomValueReturn
            '//set up History logging
            AddHistoryLogEntryVirtualFunctionRule(73615, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Set, NonCS_BillOfMaterials.BomHistoryTargets.BOMValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Sill horn Length"})
        End If
        Return ReturnValue
    End Function

    ''' <summary>
    ''' Builds its value in two stages. A helper method produces the base value, and one rule may
    ''' then append a suffix to it.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case551(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim ReturnValue As String = String.Empty

        Dim CurrentWindow As WeltaRia.AWindow
        Dim ParentWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim CurrentGrilleApp As WeltaRia.AGrilleApp = Nothing

        CurrentWindow = SourceWindow
        ParentWrapping = CurrentWindow.ParentWrapping
        CurrentGrilleApp = CurrentWindow.Grilleapp
        Dim BRule As New NonCS_BillOfMaterials.BOMRule
        BRule.Window = CurrentWindow
        BRule.Wrapping = ParentWrapping
        BRule.GrilleApp = CurrentGrilleApp
        Dim CustomValueReturn As String = String.Empty
        Dim tRuleFailed As Boolean
        Dim wInfo As New WindowInfo_WNAIV551(CurrentWindow)
        Dim RDP As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' Forced True, so the helper always runs.
        tRuleFailed = True
        If tRuleFailed Then
            ' The helper receives the empty ReturnValue along with the shared BRule, wInfo and
            ' RDP, and its result replaces ReturnValue.
            ReturnValue = GetWindowInstructionValue_Case551_S1(AssemblyID, InstructionID, ReturnValue, BRule, wInfo, RDP)
        End If
        ' Re-targets the shared BRule to rule 76072 after the helper has used it.
        BRule.SetMainProperties(76072, 0, 551, 0, 0, 0)
        ' Both answers must match: MasterGrain as the fiberglass door maker, and Fiberglass as the
        ' slab material.
        tRuleFailed = CSRuleVariableValue(BRule, New RuleVariable("QV22_UnitType_FiberglassDoorManufacturerAnswer", RuleVariableTypes.StandardWindowLookup, wInfo.QV22_UnitType_FiberglassDoorManufacturerAnswer, RuleSections.Unit_Type_Initial, "Unit Type", "Fiberglass Door Manufacturer")) = "MasterGrain"
        '//Rule QV2_UnitType_SlabMaterialAnswer 
        If tRuleFailed Then tRuleFailed = CSRuleVariableValue(BRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.StandardWindowLookup, wInfo.QV2_UnitType_SlabMaterialAnswer, RuleSections.Unit_Type_Initial, "Unit Type", "Slab Material")) = "Fiberglass"
        ' Unlike every other rule in this document, this one appends instead of replacing. For
        ' example, a helper result of ABC becomes ABC-MASTERGRAIN, and an empty helper result
        ' becomes "-MASTERGRAIN".
        If tRuleFailed Then
            ' The history entry uses the Append action and records the full combined value, not
            ' only the suffix.
            CustomValueReturn = "-MASTERGRAIN"
            '//assign the ReturnValue (the BOM value)
            ReturnValue += CustomValueReturn
            '//set up History logging
            AddHistoryLogEntryStandardValueRule(76072, ReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Append, NonCS_BillOfMaterials.BomHistoryTargets.BOMValue, "-MASTERGRAIN")
        End If
        ' Returns the helper's value, with the suffix added if rule 76072 passed.
        Return ReturnValue
    End Function

End Class
