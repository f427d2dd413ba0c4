' Works out a one-letter bill-of-materials instruction value, "S" or "F", for a window, based on
' the assembly ID, answers to unit-type questions and named custom conditions. Entry methods such
' as GetWindowInstructionValue_Case712 and GetWindowInstructionValue_Case532 build a BOMRule
' context, a per-window WindowInfo object and a BOMLookupRoutineAttributes object, then hand them
' down a chain of rule methods. Each rule method receives the running result as rc and hands it
' back as its return value, so a later rule's assignment replaces an earlier one. Each custom
' condition is evaluated at most once per WindowInfo object: its result goes into a CF_ field and
' its CFNotSet_ flag is cleared. Every value assigned is also recorded with
' AddHistoryLogEntryStandardValueRule.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Returns "S" only for assembly 29 when the window has a left sidelite, and "F" in every other
    ''' case, so the incoming rc is always replaced. For example, AssemblyID 48 returns "F" whatever
    ''' the condition says. For AssemblyID 29 with the condition false, the result is "F" from the
    ''' first block.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case711_R61734(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV711, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        'WNAIV711 Rule 61734
        Dim sValue As String = String.Empty
        ' Lazy cache: CustomCondition runs only while the CFNotSet flag is still set. Clearing the
        ' flag makes later readers of this winProps object reuse the stored result instead of
        ' evaluating it again.
        If winProps.CFNotSet_HasLeftSidelite Then
            winProps.CF_HasLeftSidelite = CustomCondition("HasLeftSidelite", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_HasLeftSidelite = False
        End If
        ' The first test covers every case except "assembly 29 with a left sidelite", which the
        ' block below handles. Together the two blocks cover every input.
        If (winProps.CF_HasLeftSidelite = False) OrElse AssemblyID <> 29 Then
            sValue = "F"
            ' rc is passed ByVal, so this assignment only reaches the caller through the Return
            ' below.
            rc = sValue
            AddHistoryLogEntryStandardValueRule(61730, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FinalValue, BomHistoryTargets.BOM, "F")
        End If
        If AssemblyID = 29 Then
            ' The first check above has already cleared this flag, so this block only reads the
            ' cached value.
            If winProps.CFNotSet_HasLeftSidelite Then
                winProps.CF_HasLeftSidelite = CustomCondition("HasLeftSidelite", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_HasLeftSidelite = False
            End If
            If winProps.CF_HasLeftSidelite Then
                sValue = "S"
                rc = sValue
                AddHistoryLogEntryStandardValueRule(61735, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FinalValue, BomHistoryTargets.BOM, "S")
            End If
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Entry point for instruction 712. It chooses between two rule branches by the Mulling
    ''' Construction Method answer. If the branch taken assigns nothing, it returns String.Empty.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case712(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'Rule 61738
        'Rule 61750
        Dim sValue As String = String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGA As WeltaRia.AGrilleApp = Nothing
        ' The parent wrapping and grille app are stored on oRule beside the window, so the rule
        ' lookups can use the whole unit context.
        oWrapping = oWindow.ParentWrapping
        oGA = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGA
        ' A new WindowInfo_WNAIV712 is built on each call. Its cached custom-condition results
        ' therefore last only for this call, and every nested rule method below shares them.
        Dim winProps As New WindowInfo_WNAIV712(oWindow)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' The rule number is stored on oRule before the lookup, so CSRuleVariableValue receives
        ' the rule that is currently being checked. It is set again before the second test.
        oRule.SetMainProperties(61738, 0, 0, 0, 0, 0)
        ' The Box to Box - Modular case is handled by rule 61750 below. Every other answer,
        ' including an empty one, goes to rule 61738.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.LookupValue, winProps.QV2_UnitType_MullingConstructionMethodAnswer, RuleSections.UnitType, "Unit Type", "Mulling Construction Method")) <> "Box to Box - Modular" Then
            sValue = GetWindowInstructionValue_Case712_R61738(AssemblyID, InstructionID, sValue, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(61750, 0, 0, 0, 0, 0)
        ' This tests the same answer for equality, the opposite of the test above. The value is
        ' read again after the rule number on oRule has changed to 61750.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.LookupValue, winProps.QV2_UnitType_MullingConstructionMethodAnswer, RuleSections.UnitType, "Unit Type", "Mulling Construction Method")) = "Box to Box - Modular" Then
            sValue = GetWindowInstructionValue_Case712_R61750(AssemblyID, InstructionID, sValue, oRule, winProps, oAttributes)
        End If
        ' Holds the value from whichever branch ran last, or String.Empty if no rule assigned one.
        Return sValue
    End Function
    ''' <summary>
    ''' Splits on the Direct Set Sidelite Options answer. Answers outside the five listed values go
    ''' to rule 61739, and answers inside that list go to rule 61741.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case712_R61738(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV712, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        'WNAIV712 Rule 61738
        oRule.SetMainProperties(61739, 0, 0, 0, 0, 0)
        ' Each comparison calls CSRuleVariableValue again. AndAlso stops at the first comparison
        ' that equals one of the listed values, so a match skips rule 61739.
        If CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.LookupValue, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.UnitType, "Unit Type", "Direct Set Sidelite Options")) <> "1/2 Lite" AndAlso
            CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.LookupValue, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.UnitType, "Unit Type", "Direct Set Sidelite Options")) <> "3/4 Lite" AndAlso
            CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.LookupValue, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.UnitType, "Unit Type", "Direct Set Sidelite Options")) <> "53" AndAlso
            CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.LookupValue, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.UnitType, "Unit Type", "Direct Set Sidelite Options")) <> "64" AndAlso
            CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.LookupValue, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.UnitType, "Unit Type", "Direct Set Sidelite Options")) <> "Other" Then
            ' The rule number was set to 61739 on oRule just before this test, and that number
            ' stays on oRule while the nested rules run.
            rc = GetWindowInstructionValue_Case712_R61739(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(61741, 0, 0, 0, 0, 0)
        ' This is the exact complement of the test above: OrElse stops at the first listed value
        ' that matches.
        If CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.LookupValue, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.UnitType, "Unit Type", "Direct Set Sidelite Options")) = "1/2 Lite" OrElse
            CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.LookupValue, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.UnitType, "Unit Type", "Direct Set Sidelite Options")) = "3/4 Lite" OrElse
            CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.LookupValue, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.UnitType, "Unit Type", "Direct Set Sidelite Options")) = "53" OrElse
            CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.LookupValue, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.UnitType, "Unit Type", "Direct Set Sidelite Options")) = "64" OrElse
            CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.LookupValue, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.UnitType, "Unit Type", "Direct Set Sidelite Options")) = "Other" Then
            rc = GetWindowInstructionValue_Case712_R61741(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' If neither branch ran, the rc passed in from the caller is returned unchanged.
        Return rc
    End Function
    ''' <summary>
    ''' For a cut-slab sidelite, the result comes from the assembly dispatch in rule 62136.
    ''' Otherwise it is "F". On the cut-slab path, an assembly ID outside the dispatch lists leaves
    ''' rc as passed in.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case712_R61739(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV712, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        'WNAIV712 Rule 61739
        Dim sValue As String = String.Empty
        ' Caches IsSideliteCutSlab on winProps, so rules 62136 and below can read it without
        ' calling CustomCondition again.
        If winProps.CFNotSet_IsSideliteCutSlab Then
            winProps.CF_IsSideliteCutSlab = CustomCondition("IsSideliteCutSlab", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsSideliteCutSlab = False
        End If
        If winProps.CF_IsSideliteCutSlab Then
            'WNAIV712 Rule 62136
            rc = GetWindowInstructionValue_Case712_R62136(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' The flag was cleared above, so this block never calls CustomCondition a second time in
        ' this method.
        If winProps.CFNotSet_IsSideliteCutSlab Then
            winProps.CF_IsSideliteCutSlab = CustomCondition("IsSideliteCutSlab", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsSideliteCutSlab = False
        End If
        ' Runs only when the cached condition is False, so it cannot overwrite a value set by rule
        ' 62136.
        If winProps.CF_IsSideliteCutSlab = False Then
            sValue = "F"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(62130, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FinalValue, BomHistoryTargets.BOM, "F")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Chooses the detail rule by assembly ID pair: 29/164, 48/165 and 49/166. The pairs do not
    ''' overlap, so at most one nested rule runs. Any other ID returns rc unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case712_R62136(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV712, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        'WNAIV712 Rule 62136
        If AssemblyID = 29 OrElse AssemblyID = 164 Then
            'WNAIV712 Rule 61743
            rc = GetWindowInstructionValue_Case712_R61743(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' Assemblies 48 and 165 use rule 61746, which tests the A11I708C3 condition instead of
        ' A11I708C2.
        If AssemblyID = 48 OrElse AssemblyID = 165 Then
            'WNAIV712 Rule 61746
            rc = GetWindowInstructionValue_Case712_R61746(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' Assemblies 49 and 166 use rule 61748, which can leave rc unchanged; see that method.
        If AssemblyID = 49 OrElse AssemblyID = 166 Then
            'WNAIV712 Rule 61748
            rc = GetWindowInstructionValue_Case712_R61748(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Result table, tracing the blocks below. HasCustomRightSidelite true and A11I708C2 true gives
    ''' "S". Every other combination gives "F". The incoming rc is therefore always replaced.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case712_R61743(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV712, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        'WNAIV712 Rule 61743
        Dim sValue As String = String.Empty
        ' Computes HasCustomRightSidelite on first use. Later rules that share winProps reuse the
        ' stored value.
        If winProps.CFNotSet_HasCustomRightSidelite Then
            winProps.CF_HasCustomRightSidelite = CustomCondition("HasCustomRightSidelite", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_HasCustomRightSidelite = False
        End If
        If winProps.CF_HasCustomRightSidelite Then
            ' A11I708C2 is only evaluated here when the custom right sidelite is present. The
            ' blocks below evaluate it for the other case.
            If winProps.CFNotSet_A11I708C2 Then
                winProps.CF_A11I708C2 = CustomCondition("A11I708C2", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I708C2 = False
            End If
            If winProps.CF_A11I708C2 Then
                sValue = "S"
                rc = sValue
                AddHistoryLogEntryStandardValueRule(61744, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FinalValue, BomHistoryTargets.BOM, "S")
            End If
        End If
        ' The flag is already cleared at this point, so this only reads the cached
        ' HasCustomRightSidelite.
        If winProps.CFNotSet_HasCustomRightSidelite Then
            winProps.CF_HasCustomRightSidelite = CustomCondition("HasCustomRightSidelite", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_HasCustomRightSidelite = False
        End If
        ' When there is no custom right sidelite, A11I708C2 has not been computed yet. It must be
        ' computed before the final test reads CF_A11I708C2.
        If winProps.CF_HasCustomRightSidelite = False AndAlso winProps.CFNotSet_A11I708C2 Then
            winProps.CF_A11I708C2 = CustomCondition("A11I708C2", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I708C2 = False
        End If
        ' Catch-all so CF_A11I708C2 is always evaluated before the test below, whichever path ran
        ' above.
        If winProps.CFNotSet_A11I708C2 Then
            winProps.CF_A11I708C2 = CustomCondition("A11I708C2", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I708C2 = False
        End If
        ' Trace: HasCustom true and C2 true gives False OrElse False, so the earlier "S" is kept.
        ' HasCustom true and C2 false gives "F". HasCustom false gives "F" for either C2 value.
        If (winProps.CF_HasCustomRightSidelite = False AndAlso winProps.CF_A11I708C2) OrElse winProps.CF_A11I708C2 = False Then
            sValue = "F"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(61736, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FinalValue, BomHistoryTargets.BOM, "F")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Same structure and result table as rule 61743, with condition A11I708C3 in place of
    ''' A11I708C2. It returns "S" only when both conditions are true and "F" otherwise. The values
    ''' are logged under rules 61742 and 61747.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case712_R61746(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV712, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        'WNAIV712 Rule 61746
        Dim sValue As String = String.Empty
        If winProps.CFNotSet_HasCustomRightSidelite Then
            winProps.CF_HasCustomRightSidelite = CustomCondition("HasCustomRightSidelite", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_HasCustomRightSidelite = False
        End If
        If winProps.CF_HasCustomRightSidelite Then
            ' A11I708C3 has its own cache flag, separate from C2 and C4, so each variant is
            ' evaluated on its own.
            If winProps.CFNotSet_A11I708C3 Then
                winProps.CF_A11I708C3 = CustomCondition("A11I708C3", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I708C3 = False
            End If
            If winProps.CF_A11I708C3 Then
                sValue = "S"
                rc = sValue
                AddHistoryLogEntryStandardValueRule(61742, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FinalValue, BomHistoryTargets.BOM, "S")
            End If
        End If
        If winProps.CFNotSet_HasCustomRightSidelite Then
            winProps.CF_HasCustomRightSidelite = CustomCondition("HasCustomRightSidelite", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_HasCustomRightSidelite = False
        End If
        If winProps.CF_HasCustomRightSidelite = False AndAlso winProps.CFNotSet_A11I708C3 Then
            winProps.CF_A11I708C3 = CustomCondition("A11I708C3", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I708C3 = False
        End If
        If winProps.CFNotSet_A11I708C3 Then
            winProps.CF_A11I708C3 = CustomCondition("A11I708C3", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I708C3 = False
        End If
        ' Same trace as rule 61743: only HasCustomRightSidelite true with A11I708C3 true avoids
        ' "F".
        If (winProps.CF_HasCustomRightSidelite = False AndAlso winProps.CF_A11I708C3) OrElse winProps.CF_A11I708C3 = False Then
            sValue = "F"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(61747, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FinalValue, BomHistoryTargets.BOM, "F")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Unlike rules 61743 and 61746, this one gives "S" when HasCustomRightSidelite and A11I708C4
    ''' are both true. It gives "F" only when HasCustomRightSidelite is false and A11I708C4 is true.
    ''' In the other two cases the incoming rc is returned unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case712_R61748(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV712, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        'WNAIV712 Rule 61748
        Dim sValue As String = String.Empty
        If winProps.CFNotSet_HasCustomRightSidelite Then
            winProps.CF_HasCustomRightSidelite = CustomCondition("HasCustomRightSidelite", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_HasCustomRightSidelite = False
        End If
        If winProps.CF_HasCustomRightSidelite Then
            If winProps.CFNotSet_A11I708C4 Then
                winProps.CF_A11I708C4 = CustomCondition("A11I708C4", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I708C4 = False
            End If
            If winProps.CF_A11I708C4 Then
                sValue = "S"
                rc = sValue
                AddHistoryLogEntryStandardValueRule(61745, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FinalValue, BomHistoryTargets.BOM, "S")
            End If
        End If
        If winProps.CFNotSet_HasCustomRightSidelite Then
            winProps.CF_HasCustomRightSidelite = CustomCondition("HasCustomRightSidelite", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_HasCustomRightSidelite = False
        End If
        ' There is no separate catch-all evaluation of A11I708C4 here. This block and the one
        ' above already cover both values of HasCustomRightSidelite.
        If winProps.CF_HasCustomRightSidelite = False AndAlso winProps.CFNotSet_A11I708C4 Then
            winProps.CF_A11I708C4 = CustomCondition("A11I708C4", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I708C4 = False
        End If
        ' Trace: HasCustom false and C4 false fails this test, and the "S" block is skipped too,
        ' so rc keeps the value from the caller. That value may be String.Empty.
        If winProps.CF_HasCustomRightSidelite = False AndAlso winProps.CF_A11I708C4 Then
            sValue = "F"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(61749, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FinalValue, BomHistoryTargets.BOM, "F")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Dispatches by the same assembly ID pairs as rule 62136. The nested rules here test
    ''' HasRightSidelite instead of HasCustomRightSidelite. Any other ID returns rc unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case712_R61741(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV712, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        'WNAIV712 Rule 61741
        If AssemblyID = 29 OrElse AssemblyID = 164 Then
            'WNAIV712 Rule 61752
            rc = GetWindowInstructionValue_Case712_R61752(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        If AssemblyID = 48 OrElse AssemblyID = 165 Then
            'WNAIV712 Rule 61755
            rc = GetWindowInstructionValue_Case712_R61755(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        If AssemblyID = 49 OrElse AssemblyID = 166 Then
            'WNAIV712 Rule 61757
            rc = GetWindowInstructionValue_Case712_R61757(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Result table: HasRightSidelite true with A11I708C2 true gives "S". Every other combination
    ''' gives "F" (logged under 61753), so rc is always replaced.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case712_R61752(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV712, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        'WNAIV712 Rule 61752
        Dim sValue As String = String.Empty
        If winProps.CFNotSet_HasRightSidelite Then
            winProps.CF_HasRightSidelite = CustomCondition("HasRightSidelite", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_HasRightSidelite = False
        End If
        If winProps.CF_HasRightSidelite Then
            ' The A11I708C2 cache is shared with rule 61743 through winProps, so the value may
            ' already be stored and CustomCondition skipped.
            If winProps.CFNotSet_A11I708C2 Then
                winProps.CF_A11I708C2 = CustomCondition("A11I708C2", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I708C2 = False
            End If
            If winProps.CF_A11I708C2 Then
                sValue = "S"
                rc = sValue
                AddHistoryLogEntryStandardValueRule(61740, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FinalValue, BomHistoryTargets.BOM, "S")
            End If
        End If
        If winProps.CFNotSet_HasRightSidelite Then
            winProps.CF_HasRightSidelite = CustomCondition("HasRightSidelite", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_HasRightSidelite = False
        End If
        If winProps.CF_HasRightSidelite = False AndAlso winProps.CFNotSet_A11I708C2 Then
            winProps.CF_A11I708C2 = CustomCondition("A11I708C2", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I708C2 = False
        End If
        ' Makes sure A11I708C2 is evaluated before the final test, even on paths where neither
        ' block above computed it.
        If winProps.CFNotSet_A11I708C2 Then
            winProps.CF_A11I708C2 = CustomCondition("A11I708C2", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I708C2 = False
        End If
        ' Trace: HasRightSidelite true with C2 false gives "F". HasRightSidelite false gives "F"
        ' whatever C2 is.
        If (winProps.CF_HasRightSidelite = False AndAlso winProps.CF_A11I708C2) OrElse winProps.CF_A11I708C2 = False Then
            sValue = "F"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(61753, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FinalValue, BomHistoryTargets.BOM, "F")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Same pattern as rule 61752, using A11I708C3. It returns "S" only when both conditions are
    ''' true, logged under 61751, and "F" otherwise, logged under 61756.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case712_R61755(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV712, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        'WNAIV712 Rule 61755
        Dim sValue As String = String.Empty
        If winProps.CFNotSet_HasRightSidelite Then
            winProps.CF_HasRightSidelite = CustomCondition("HasRightSidelite", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_HasRightSidelite = False
        End If
        If winProps.CF_HasRightSidelite Then
            If winProps.CFNotSet_A11I708C3 Then
                winProps.CF_A11I708C3 = CustomCondition("A11I708C3", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I708C3 = False
            End If
            If winProps.CF_A11I708C3 Then
                sValue = "S"
                rc = sValue
                AddHistoryLogEntryStandardValueRule(61751, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FinalValue, BomHistoryTargets.BOM, "S")
            End If
        End If
        If winProps.CFNotSet_HasRightSidelite Then
            winProps.CF_HasRightSidelite = CustomCondition("HasRightSidelite", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_HasRightSidelite = False
        End If
        If winProps.CF_HasRightSidelite = False AndAlso winProps.CFNotSet_A11I708C3 Then
            winProps.CF_A11I708C3 = CustomCondition("A11I708C3", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I708C3 = False
        End If
        If winProps.CFNotSet_A11I708C3 Then
            winProps.CF_A11I708C3 = CustomCondition("A11I708C3", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I708C3 = False
        End If
        ' Only HasRightSidelite true with A11I708C3 true avoids this "F" assignment.
        If (winProps.CF_HasRightSidelite = False AndAlso winProps.CF_A11I708C3) OrElse winProps.CF_A11I708C3 = False Then
            sValue = "F"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(61756, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FinalValue, BomHistoryTargets.BOM, "F")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Same pattern as rule 61748, using HasRightSidelite and A11I708C4. It gives "S" when both are
    ''' true and "F" when only A11I708C4 is true. When A11I708C4 is false, rc is returned as passed
    ''' in.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case712_R61757(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV712, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        'WNAIV712 Rule 61757
        Dim sValue As String = String.Empty
        If winProps.CFNotSet_HasRightSidelite Then
            winProps.CF_HasRightSidelite = CustomCondition("HasRightSidelite", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_HasRightSidelite = False
        End If
        If winProps.CF_HasRightSidelite Then
            If winProps.CFNotSet_A11I708C4 Then
                winProps.CF_A11I708C4 = CustomCondition("A11I708C4", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I708C4 = False
            End If
            If winProps.CF_A11I708C4 Then
                sValue = "S"
                rc = sValue
                AddHistoryLogEntryStandardValueRule(61754, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FinalValue, BomHistoryTargets.BOM, "S")
            End If
        End If
        If winProps.CFNotSet_HasRightSidelite Then
            winProps.CF_HasRightSidelite = CustomCondition("HasRightSidelite", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_HasRightSidelite = False
        End If
        If winProps.CF_HasRightSidelite = False AndAlso winProps.CFNotSet_A11I708C4 Then
            winProps.CF_A11I708C4 = CustomCondition("A11I708C4", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I708C4 = False
        End If
        ' Trace: HasRightSidelite true and C4 false matches neither this block nor the "S" block,
        ' so the incoming rc is returned.
        If winProps.CF_HasRightSidelite = False AndAlso winProps.CF_A11I708C4 Then
            sValue = "F"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(61758, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FinalValue, BomHistoryTargets.BOM, "F")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Unconditional rule for the Box to Box - Modular mulling method: it always replaces rc with
    ''' "F".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case712_R61750(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV712, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        'WNAIV712 Rule 61750
        Dim sValue As String = String.Empty
        ' The condition is the literal True, so this block runs on every call.
        If True Then
            sValue = "F"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(61737, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FinalValue, BomHistoryTargets.BOM, "F")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Entry point for instruction 532. It builds the same BOMRule and attribute context as
    ''' instruction 712, but chooses its rule only by assembly ID pair. It does not set a rule
    ''' number on oRule first.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case532(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'Rule 57516
        'Rule 57511
        Dim sValue As String = String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGA As WeltaRia.AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGA = oWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGA
        ' A new WindowInfo_WNAIV532 is built on each call, so any cached conditions last for this
        ' call only.
        Dim winProps As New WindowInfo_WNAIV532(oWindow)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' The pairs 29/164, 48/165 and 49/166 do not overlap, so at most one of the three rules
        ' runs.
        If AssemblyID = 29 OrElse AssemblyID = 164 Then
            'WNAIV532 Rule 57498
            sValue = GetWindowInstructionValue_Case532_R57498(AssemblyID, InstructionID, sValue, oRule, winProps, oAttributes)
        End If
        If AssemblyID = 48 OrElse AssemblyID = 165 Then
            'WNAIV532 Rule 57516
            sValue = GetWindowInstructionValue_Case532_R57516(AssemblyID, InstructionID, sValue, oRule, winProps, oAttributes)
        End If
        If AssemblyID = 49 OrElse AssemblyID = 166 Then
            'WNAIV532 Rule 57511
            sValue = GetWindowInstructionValue_Case532_R57511(AssemblyID, InstructionID, sValue, oRule, winProps, oAttributes)
        End If
        ' For an assembly ID outside the three pairs, no rule runs and String.Empty is returned.
        Return sValue
    End Function
End Class
