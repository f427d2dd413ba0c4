' Builds a part ID string for one window case by passing the current string through a chain of
' rule functions. Each function may replace or extend the string and then returns it. The entry
' function sets a fixed prefix, then tests question answers from winProps to decide whether the
' door-and-handle branch (84365) runs, and then whether the handle-side branch (84369) runs. Those
' branches fan out through row checks and Paint answers into functions that append color codes or
' pass rc further on. oRule is re-pointed at each rule number before that rule's conditions, and
' winProps also caches custom condition results between calls.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Returns at least the seed prefix, because the seed rule always runs. The two later rule
    ''' groups can each pass rc to a child that extends it, and both may run for one window, with
    ''' the second seeing the first's output.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case495_R82408(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC495, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sRuleValue As String = String.Empty
        Dim bRuleResult As Boolean = False
        'If/Else If Conditions Section
        'Then Section v
        bRuleResult = True
        ' bRuleResult is set to True just above, so this block runs on every call, and whatever rc
        ' held on entry is replaced by the seed value.
        If bRuleResult = True Then
            sRuleValue = "L---"
            ' rc is ByVal, so this changes only the local copy. That copy is what the child rules
            ' below receive and what the function returns.
            rc = sRuleValue
            ' Records the seed in the history log under 82405, passing both the resulting rc and
            ' the literal that produced it; the two other IDs are sent as -1.
            AddHistoryLogEntryStandardValueRule(82405, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AppendedValue, BomHistoryTargets.PartID, "L---")
        End If


        ' Rule 84365 holds when any of four answer combinations matches. Each combination is a
        ' chain of AND checks that stops at its first mismatch, and the next combination is tried
        ' only while bRuleResult is still False.
        oRule.SetMainProperties(84365, 0, 0, 0, 0, 0)
        ' First combination: half door, handle cut, and screen side Right.
        bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_CompleteDoorAnswer", RuleVariableTypes.Question, winProps.QV13_Frame_CompleteDoorAnswer, RuleSections.NA, "Frame", "Complete Door")) = "Half Door (1 Set of Panel)")
        If bRuleResult = True Then
            bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV14_Hardware_CutPanelHandleAnswer", RuleVariableTypes.Question, winProps.QV14_Hardware_CutPanelHandleAnswer, RuleSections.NA, "Hardware", "Cut Panel Handle")) = "Handle Cut")
        End If
        If bRuleResult = True Then
            bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV16_Screen_ScreenSideAnswer", RuleVariableTypes.Question, winProps.QV16_Screen_ScreenSideAnswer, RuleSections.NA, "Screen", "Screen Side")) = "Right")
        End If
        ' Second combination replaces the screen side test with the panel setup test: half door,
        ' handle cut, and panel setup Right. Example: half door, handle cut, screen side Left and
        ' panel setup Right fail the first chain at the side test and pass here.
        If bRuleResult = False Then
            bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_CompleteDoorAnswer", RuleVariableTypes.Question, winProps.QV13_Frame_CompleteDoorAnswer, RuleSections.NA, "Frame", "Complete Door")) = "Half Door (1 Set of Panel)")
            If bRuleResult = True Then
                bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV14_Hardware_CutPanelHandleAnswer", RuleVariableTypes.Question, winProps.QV14_Hardware_CutPanelHandleAnswer, RuleSections.NA, "Hardware", "Cut Panel Handle")) = "Handle Cut")
            End If
            If bRuleResult = True Then
                bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV17_Screen_LumaPanelSetupAnswer", RuleVariableTypes.Question, winProps.QV17_Screen_LumaPanelSetupAnswer, RuleSections.NA, "Screen", "Luma Panel Setup")) = "Right")
            End If
        End If
        ' Third and fourth combinations cover the complete door. On top of handle cut and a Right
        ' side or panel setup, they also require the screen configuration to be Interior Track.
        If bRuleResult = False Then
            bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_CompleteDoorAnswer", RuleVariableTypes.Question, winProps.QV13_Frame_CompleteDoorAnswer, RuleSections.NA, "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)")
            If bRuleResult = True Then
                bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV14_Hardware_CutPanelHandleAnswer", RuleVariableTypes.Question, winProps.QV14_Hardware_CutPanelHandleAnswer, RuleSections.NA, "Hardware", "Cut Panel Handle")) = "Handle Cut")
            End If
            If bRuleResult = True Then
                bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV16_Screen_ScreenSideAnswer", RuleVariableTypes.Question, winProps.QV16_Screen_ScreenSideAnswer, RuleSections.NA, "Screen", "Screen Side")) = "Right")
            End If
            If bRuleResult = True Then
                bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV18_Screen_LumaScreenConfigurationAnswer", RuleVariableTypes.Question, winProps.QV18_Screen_LumaScreenConfigurationAnswer, RuleSections.NA, "Screen", "Luma Screen Configuration")) = "Interior Track")
            End If
        End If
        If bRuleResult = False Then
            bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_CompleteDoorAnswer", RuleVariableTypes.Question, winProps.QV13_Frame_CompleteDoorAnswer, RuleSections.NA, "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)")
            If bRuleResult = True Then
                bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV14_Hardware_CutPanelHandleAnswer", RuleVariableTypes.Question, winProps.QV14_Hardware_CutPanelHandleAnswer, RuleSections.NA, "Hardware", "Cut Panel Handle")) = "Handle Cut")
            End If
            If bRuleResult = True Then
                bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV17_Screen_LumaPanelSetupAnswer", RuleVariableTypes.Question, winProps.QV17_Screen_LumaPanelSetupAnswer, RuleSections.NA, "Screen", "Luma Panel Setup")) = "Right")
            End If
            If bRuleResult = True Then
                bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV18_Screen_LumaScreenConfigurationAnswer", RuleVariableTypes.Question, winProps.QV18_Screen_LumaScreenConfigurationAnswer, RuleSections.NA, "Screen", "Luma Screen Configuration")) = "Interior Track")
            End If
        End If
        'Then Section v
        If bRuleResult = True Then
            ' rc already holds the seed, so the child can build on it; the child's return value
            ' replaces rc.
            rc = GetWindowPartIDValue_Case495_R84365(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If


        ' Rule 84369 holds when the handle is not cut, or when it is cut and either the screen
        ' side or the panel setup answer is Left.
        oRule.SetMainProperties(84369, 0, 0, 0, 0, 0)
        bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV14_Hardware_CutPanelHandleAnswer", RuleVariableTypes.Question, winProps.QV14_Hardware_CutPanelHandleAnswer, RuleSections.NA, "Hardware", "Cut Panel Handle")) <> "Handle Cut")
        ' Reached only when the first test failed, meaning the answer equals "Handle Cut". The
        ' repeated equality check here is therefore True, and the outcome rests on the side test
        ' that follows.
        If bRuleResult = False Then
            bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV14_Hardware_CutPanelHandleAnswer", RuleVariableTypes.Question, winProps.QV14_Hardware_CutPanelHandleAnswer, RuleSections.NA, "Hardware", "Cut Panel Handle")) = "Handle Cut")
            If bRuleResult = True Then
                bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV16_Screen_ScreenSideAnswer", RuleVariableTypes.Question, winProps.QV16_Screen_ScreenSideAnswer, RuleSections.NA, "Screen", "Screen Side")) = "Left")
            End If
        End If
        ' Example: handle cut, screen side Right and panel setup Left fail the block above but
        ' pass here, so 84369 fires.
        If bRuleResult = False Then
            bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV14_Hardware_CutPanelHandleAnswer", RuleVariableTypes.Question, winProps.QV14_Hardware_CutPanelHandleAnswer, RuleSections.NA, "Hardware", "Cut Panel Handle")) = "Handle Cut")
            If bRuleResult = True Then
                bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV17_Screen_LumaPanelSetupAnswer", RuleVariableTypes.Question, winProps.QV17_Screen_LumaPanelSetupAnswer, RuleSections.NA, "Screen", "Luma Panel Setup")) = "Left")
            End If
        End If
        'Then Section v
        If bRuleResult = True Then
            ' This can run after 84365 has already extended rc, in which case this child sees and
            ' builds on that result.
            rc = GetWindowPartIDValue_Case495_R84369(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        ' Returns the seed, possibly extended by one or both rule branches.
        Return rc

    End Function

    ''' <summary>
    ''' Runs the exterior-row branch and then the interior-row branch. Both can apply, in which case
    ''' both children extend rc in that order.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case495_R84365(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC495, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' While the CFNotSet flag is True, the custom condition is computed and stored in the CF
        ' field. Clearing the flag makes later calls with the same winProps reuse the stored
        ' result instead of computing it again.
        If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
            ' Begin standard processing 
            winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
            ' End standard processing 
            winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False ' Mark Item as Set
        End If
        ' Reads the cached value, so the exterior child runs the same way whether the value was
        ' just computed or stored by an earlier call.
        If winProps.CF_DoesAssemblyNameContainExteriorRow Then
            ' Begin standard processing 
            rc = GetWindowPartIDValue_Case495_R84446(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
            ' End standard processing 
        End If
        ' Uses the same compute-once caching as the exterior check, with its own pair of fields.
        If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
            ' Begin standard processing 
            winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
            ' End standard processing 
            winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False ' Mark Item as Set
        End If
        ' The interior child receives rc after any extension made by the exterior branch above.
        If winProps.CF_DoesAssemblyNameContainInteriorRow Then
            ' Begin standard processing 
            rc = GetWindowPartIDValue_Case495_R84447(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
            ' End standard processing 
        End If
        ' rc comes back unchanged when neither row condition holds.
        Return rc
    End Function

    ''' <summary>
    ''' Splits on the Paint answer. No, Unanswered or Interior send rc to 87477 for a color suffix,
    ''' while Exterior or either Yes answer send it to 87473. The two value lists share nothing, so
    ''' for a Paint answer that stays the same between lookups, at most one child runs.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case495_R84446(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC495, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Begin standard processing code
        oRule.SetMainProperties(87477, 0, 0, 0, 0, 0)
        Dim bRuleResult As Boolean = False
        ' Begin If Conditions
        bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.NA, "Color / Finish", "Paint")) = "No")
        ' OR chain: each further comparison is made only while no earlier value has matched.
        If Not bRuleResult Then
            bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.NA, "Color / Finish", "Paint")) = "Unanswered")
        End If
        If Not bRuleResult Then
            bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.NA, "Color / Finish", "Paint")) = "Interior")
        End If
        ' End If Conditions
        If bRuleResult Then
            ' Begin standard processing 
            rc = GetWindowPartIDValue_Case495_R87477(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        ' End Transfer Rule
        oRule.SetMainProperties(87473, 0, 0, 0, 0, 0)
        ' oRule was just re-pointed to 87473, so these comparisons are made with oRule carrying
        ' the second rule's number.
        bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.NA, "Color / Finish", "Paint")) = "Exterior")
        If Not bRuleResult Then
            bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.NA, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)")
        End If
        If Not bRuleResult Then
            bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.NA, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)")
        End If
        ' End If Conditions
        If bRuleResult Then
            ' Begin standard processing 
            rc = GetWindowPartIDValue_Case495_R87473(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        ' End Transfer Rule
        Return rc
    End Function

    ''' <summary>
    ''' Appends a two-letter code chosen by the exterior base color answer. Each of the four colors
    ''' is checked under its own rule number, and a color outside the list leaves rc as it came in.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case495_R87477(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC495, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Begin standard processing code
        Dim sRuleValue As String = String.Empty
        oRule.SetMainProperties(87478, 0, 0, 495, 0, 0)
        Dim bRuleResult As Boolean = False
        ' Begin If Conditions
        bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV19_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV19_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.NA, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)")
        ' End If Conditions
        If bRuleResult Then
            ' Begin standard processing 
            sRuleValue = "WC"
            ' Example: a seed of "L---" with the white answer becomes "L---WC". The four
            ' comparisons test distinct strings, so a stable answer appends at most one code.
            rc = rc & sRuleValue
            ' Logs the value after the append together with the appended code, tagged as a
            ' transfer-rule append under the matching rule number.
            AddHistoryLogEntryStandardValueRule(87478, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.TransferRuleAppend, BomHistoryTargets.PartID, "WC")
            ' End standard processing 
        End If
        ' End Append Rule
        oRule.SetMainProperties(87479, 0, 0, 495, 0, 0)
        bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV19_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV19_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.NA, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)")
        ' End If Conditions
        If bRuleResult Then
            ' Begin standard processing 
            sRuleValue = "BC"
            ' Same pattern as the white check, with its own rule number and code.
            rc = rc & sRuleValue
            AddHistoryLogEntryStandardValueRule(87479, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.TransferRuleAppend, BomHistoryTargets.PartID, "BC")
            ' End standard processing 
        End If
        ' End Append Rule
        oRule.SetMainProperties(87480, 0, 0, 495, 0, 0)
        bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV19_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV19_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.NA, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)")
        ' End If Conditions
        If bRuleResult Then
            ' Begin standard processing 
            sRuleValue = "KC"
            rc = rc & sRuleValue
            AddHistoryLogEntryStandardValueRule(87480, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.TransferRuleAppend, BomHistoryTargets.PartID, "KC")
            ' End standard processing 
        End If
        ' End Append Rule
        oRule.SetMainProperties(87481, 0, 0, 495, 0, 0)
        ' The last color check is compared as a plain literal, like the others, so any spelling
        ' difference in the answer skips it.
        bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV19_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV19_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.NA, "Base Color", "Exterior Aluminum Base Color")) = "Clear Anodized")
        ' End If Conditions
        If bRuleResult Then
            ' Begin standard processing 
            sRuleValue = "AC"
            ' rc only grows here; no code already present in rc is removed.
            rc = rc & sRuleValue
            AddHistoryLogEntryStandardValueRule(87481, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.TransferRuleAppend, BomHistoryTargets.PartID, "AC")
            ' End standard processing 
        End If
        ' End Append Rule
        Return rc
    End Function

    ''' <summary>
    ''' Passes rc to 87514 only for a complete door with two panel sets; any other Frame answer
    ''' returns rc unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case495_R87473(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC495, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Begin standard processing code
        oRule.SetMainProperties(87514, 0, 0, 0, 0, 0)
        ' Starts False, so with no match the function returns the incoming rc untouched.
        Dim bRuleResult As Boolean = False
        ' Begin If Conditions
        bRuleResult = (CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_CompleteDoorAnswer", RuleVariableTypes.Question, winProps.QV13_Frame_CompleteDoorAnswer, RuleSections.NA, "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)")
        ' End If Conditions
        If bRuleResult Then
            ' Begin standard processing 
            rc = GetWindowPartIDValue_Case495_R87514(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
            ' End standard processing 
        End If
        ' End Transfer Rule
        Return rc
    End Function

End Class
