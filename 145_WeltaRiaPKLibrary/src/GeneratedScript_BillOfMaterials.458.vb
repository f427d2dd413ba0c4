' Builds window part ID strings for case 285. Each routine takes the text so far in rc and appends
' short code tokens in a fixed order, chosen by assembly ID (130, 131 or 132), series ID, the
' hardware lock type answer and a custom condition. Every append is recorded in the BOM history
' under its rule number, and the extended string is returned, so callers must use the return
' value. The custom condition is evaluated lazily and cached in winProps through a not-set flag,
' so within one routine's run, including the routines it calls, it is evaluated at most once.
' R68508 hands off to R89853 and then R89854 to add a lock-dependent suffix for series 23 and 24.
Imports WeltaRiaCS
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "WNPC Code for Case285"

    ''' <summary>
    ''' Assemblies 130 to 132 get exactly one of PWP or #WM. Then come one of S or H by series, M or
    ''' F by the custom condition, the custom value, R, and -L/S. Example: assembly 131 in series 19
    ''' gives rc &amp; "PWPHF" &amp; custom value &amp; "R". Assembly 130 in series 5, with the
    ''' condition true and lock "Lift &amp; Slide Handle", gives rc &amp; "#WMSM" &amp; custom value
    ''' &amp; "R-L/S".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R68509(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim sTempResult As String = String.Empty
        If AssemblyID = 131 OrElse (AssemblyID = 132 AndAlso winProps.iSeriesID = 19) Then
            sTempResult = "PWP"
            rc &= sTempResult
            ' The entry is logged after the append, so it carries rc with PWP already on it; every
            ' append below follows the same pattern.
            AddHistoryLogEntryStandardValueRule(86510, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "PWP")
        End If
        ' For assembly 132 this matches every series except 19, so it is the complement of the PWP
        ' test above for that assembly.
        If AssemblyID = 130 OrElse (AssemblyID = 132 AndAlso winProps.iSeriesID <> 19) OrElse (AssemblyID = 132 AndAlso winProps.iSeriesID = 24) Then
            'BID -31321 - Rule_242-R86509.09 - CS Changes - Change code to add '#WM' instead of 'WM' to part ID
            sTempResult = "#WM"
            rc &= sTempResult
            AddHistoryLogEntryStandardValueRule(86509, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "#WM")
        End If
        ' S and H are complements: exactly one is added, H only for series 19 or 24.
        If Not winProps.iSeriesID = 19 AndAlso Not winProps.iSeriesID = 24 Then
            sTempResult = "S"
            rc &= sTempResult
            AddHistoryLogEntryStandardValueRule(86511, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "S")
        End If
        If winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 24 Then
            sTempResult = "H"
            rc &= sTempResult
            AddHistoryLogEntryStandardValueRule(86513, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "H")
        End If
        ' Assembly 131 never uses the condition for M, so evaluation is skipped for it here.
        ' Clearing the flag once the value is cached makes later checks reuse it.
        If AssemblyID <> 131 Then
            If winProps.CFNotSet_AcI631Cmo = True Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
        End If
        If (AssemblyID <> 131 AndAlso winProps.CF_AcI631Cmo) Then
            sTempResult = "M"
            rc &= sTempResult
            AddHistoryLogEntryStandardValueRule(68500, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "M")
        End If
        ' The flag is still set here only when assembly 131 skipped the block above. Evaluating
        ' now fills the cached value that the F test reads.
        If winProps.CFNotSet_AcI631Cmo = True Then
            winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI631Cmo = False
        End If
        ' This is the complement of the M test, so assemblies other than 131 get exactly one of M
        ' or F, and 131 always gets F.
        If (Not winProps.CF_AcI631Cmo OrElse AssemblyID = 131) Then
            sTempResult = "F"
            rc &= sTempResult
            AddHistoryLogEntryStandardValueRule(68501, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "F")
        End If
        ' Always runs. It appends whatever the custom value routine returns for these attributes
        ' and logs it as a custom-function rule under the function name, not the appended text.
        If (True) Then
            sTempResult = CustomBOMValue("GETCURRENTAINST804", New CustomBOMValueParam(oAttributes))
            rc &= sTempResult
            AddHistoryLogEntryCustomFunctionRule(68515, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "GETCURRENTAINST804")
        End If
        ' R is added for assemblies 130 and 132 in any series, and for 131 only in series 19 or
        ' 24.
        If AssemblyID = 130 OrElse AssemblyID = 132 OrElse (AssemblyID = 131 AndAlso winProps.iSeriesID = 19) OrElse (AssemblyID = 131 AndAlso winProps.iSeriesID = 24) Then
            sTempResult = "R"
            rc &= sTempResult
            AddHistoryLogEntryStandardValueRule(86512, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "R")
        End If
        ' oRule is given this rule number before the lock type lookup, so CSRuleVariableValue
        ' receives it with these main properties; the fourth argument matches case 285.
        oRule.SetMainProperties(86514, 0, 0, 285, 0, 0)
        ' -L/S is the final token, added only for assembly 130 with the lift and slide lock.
        ' AndAlso skips the lookup for other assemblies.
        If AssemblyID = 130 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Answer, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Lift & Slide Handle" Then
            sTempResult = "-L/S"
            rc &= sTempResult
            AddHistoryLogEntryStandardValueRule(86514, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "-L/S")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' For assembly 131 the lock type picks one of P, 1 or 2 and one of WP or LP. The shared S/H,
    ''' M/F, custom value and R tokens follow, with a -H3 hook for series 23 and 24. Example:
    ''' assembly 131 in series 24, with lock "Mortise Two Point" and the condition true, yields rc
    ''' &amp; "2WPHM" &amp; custom value &amp; "R-H3".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R68508(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim sTempResult As String = String.Empty
        ' Each lock type test is preceded by its own SetMainProperties call, so every lookup is
        ' made under that test's rule number.
        oRule.SetMainProperties(86516, 0, 0, 285, 0, 0)
        ' P is added for assembly 131 when the lock is neither mortise option, or for assembly 132
        ' in series 19. Together with the two tests below, assembly 131 gets exactly one of P, 1
        ' or 2.
        If (AssemblyID = 131 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Answer, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) <> "Mortise One Point" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Answer, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) <> "Mortise Two Point") OrElse (AssemblyID = 132 AndAlso winProps.iSeriesID = 19) Then
            sTempResult = "P"
            rc &= sTempResult
            AddHistoryLogEntryStandardValueRule(86516, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "P")
        End If
        oRule.SetMainProperties(86518, 0, 0, 285, 0, 0)
        If AssemblyID = 131 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Answer, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise One Point" Then
            sTempResult = "1"
            rc &= sTempResult
            AddHistoryLogEntryStandardValueRule(86518, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "1")
        End If
        oRule.SetMainProperties(86519, 0, 0, 285, 0, 0)
        If AssemblyID = 131 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Answer, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise Two Point" Then
            sTempResult = "2"
            rc &= sTempResult
            AddHistoryLogEntryStandardValueRule(86519, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "2")
        End If
        oRule.SetMainProperties(86520, 0, 0, 285, 0, 0)
        ' For assembly 131, WP and LP split on the lift and slide lock, so exactly one of them is
        ' added; assembly 132 in series 19 also gets WP.
        If (AssemblyID = 131 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Answer, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) <> "Lift & Slide Handle") OrElse (AssemblyID = 132 AndAlso winProps.iSeriesID = 19) Then
            sTempResult = "WP"
            rc &= sTempResult
            AddHistoryLogEntryStandardValueRule(86520, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "WP")
        End If
        oRule.SetMainProperties(86521, 0, 0, 285, 0, 0)
        If AssemblyID = 131 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Answer, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Lift & Slide Handle" Then
            sTempResult = "LP"
            rc &= sTempResult
            AddHistoryLogEntryStandardValueRule(86521, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "LP")
        End If
        ' #WM follows the same rule as in R68509: assembly 130, or assembly 132 outside series 19.
        If AssemblyID = 130 OrElse (AssemblyID = 132 AndAlso winProps.iSeriesID <> 19) OrElse (AssemblyID = 132 AndAlso winProps.iSeriesID = 24) Then
            'BID -31321 - Rule_242-R86522.13 - CS Changes - Change code to add '#WM' instead of 'WM' to part ID
            sTempResult = "#WM"
            rc &= sTempResult
            AddHistoryLogEntryStandardValueRule(86522, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "#WM")
        End If
        If Not winProps.iSeriesID = 19 AndAlso Not winProps.iSeriesID = 24 Then
            sTempResult = "S"
            rc &= sTempResult
            AddHistoryLogEntryStandardValueRule(86535, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "S")
        End If
        If winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 24 Then
            sTempResult = "H"
            rc &= sTempResult
            AddHistoryLogEntryStandardValueRule(86536, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "H")
        End If
        ' This is the first use of the condition in this routine. Afterwards the flag is false, so
        ' the check before F reads the cached value and does not evaluate again.
        If winProps.CFNotSet_AcI631Cmo = True Then
            winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI631Cmo = False
        End If
        If winProps.CF_AcI631Cmo Then
            sTempResult = "M"
            rc &= sTempResult
            AddHistoryLogEntryStandardValueRule(68504, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "M")
        End If
        If winProps.CFNotSet_AcI631Cmo = True Then
            winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI631Cmo = False
        End If
        ' Exactly one of M or F is appended here, whatever the assembly.
        If Not winProps.CF_AcI631Cmo Then
            sTempResult = "F"
            rc &= sTempResult
            AddHistoryLogEntryStandardValueRule(68503, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "F")
        End If
        If (True) Then
            sTempResult = CustomBOMValue("GETCURRENTAINST804", New CustomBOMValueParam(oAttributes))
            rc &= sTempResult
            AddHistoryLogEntryCustomFunctionRule(68514, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "GETCURRENTAINST804")
        End If
        oRule.SetMainProperties(86517, 0, 0, 285, 0, 0)
        ' R is added for assemblies 130 and 132, and for 131 when the lock is lift and slide or
        ' the series is 19 or 24. The lock lookup runs only for assembly 131, because OrElse
        ' short-circuits on 130 or 132 and AndAlso stops other assemblies.
        If AssemblyID = 130 OrElse AssemblyID = 132 OrElse (AssemblyID = 131 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Answer, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Lift & Slide Handle") OrElse (AssemblyID = 131 AndAlso winProps.iSeriesID = 19) OrElse (AssemblyID = 131 AndAlso winProps.iSeriesID = 24) Then
            sTempResult = "R"
            rc &= sTempResult
            AddHistoryLogEntryStandardValueRule(86517, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "R")
        End If
        ' Series 23 and 24 may add -H3 after R through R89853. The result must be reassigned,
        ' because rc is passed by value.
        If (winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24) Then
            rc = GetWindowPartIDValue_Case285_R89853(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(86523, 0, 0, 285, 0, 0)
        ' -L/S needs assembly 130 while -H3 needs 131, so a single call never adds both.
        If AssemblyID = 130 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Answer, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Lift & Slide Handle" Then
            sTempResult = "-L/S"
            rc &= sTempResult
            AddHistoryLogEntryStandardValueRule(86523, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "-L/S")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Forwards to R89854 only when the lock type is one of the two mortise options; otherwise rc
    ''' comes back unchanged. The fourth main property on oRule is set to 0 here, not 285.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R89853(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        oRule.SetMainProperties(89854, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Answer, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise One Point" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Answer, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise Two Point" Then
            rc = GetWindowPartIDValue_Case285_R89854(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Appends -H3 only for assembly 131 when the custom condition is true, evaluating and caching
    ''' the condition first if the flag is still set. When called through R68508, the condition has
    ''' already been cached there.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R89854(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim sTempResult As String = String.Empty
        If AssemblyID = 131 AndAlso winProps.CFNotSet_AcI631Cmo = True Then
            winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI631Cmo = False
        End If
        If AssemblyID = 131 AndAlso winProps.CF_AcI631Cmo = True Then
            sTempResult = "-H3"
            rc &= sTempResult
            AddHistoryLogEntryStandardValueRule(89852, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "-H3")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Assembly 132 leads with #WM and ends with L and, optionally, -L/S. Assemblies 130 and 131
    ''' lead with PWP and get R in series 19 or 24. Example: assembly 132 in series 19, with the
    ''' condition false and lock "Lift &amp; Slide Handle", gives rc &amp; "#WMHF" &amp; custom
    ''' value &amp; "L-L/S".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case285_R86432(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim sTempResult As String = String.Empty
        If AssemblyID = 132 Then
            sTempResult = "#WM"
            rc &= sTempResult
            AddHistoryLogEntryStandardValueRule(86434, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "#WM")
        End If
        If AssemblyID = 130 OrElse AssemblyID = 131 Then
            sTempResult = "PWP"
            rc &= sTempResult
            AddHistoryLogEntryStandardValueRule(86429, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "PWP")
        End If
        If Not winProps.iSeriesID = 19 AndAlso Not winProps.iSeriesID = 24 Then
            sTempResult = "S"
            rc &= sTempResult
            AddHistoryLogEntryStandardValueRule(86436, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "S")
        End If
        If winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 24 Then
            sTempResult = "H"
            rc &= sTempResult
            AddHistoryLogEntryStandardValueRule(86437, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "H")
        End If
        ' The condition is evaluated lazily as in the other routines, and exactly one of M or F
        ' follows.
        If winProps.CFNotSet_AcI631Cmo = True Then
            winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI631Cmo = False
        End If
        If winProps.CF_AcI631Cmo Then
            sTempResult = "M"
            rc &= sTempResult
            AddHistoryLogEntryStandardValueRule(86438, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "M")
        End If
        If winProps.CFNotSet_AcI631Cmo = True Then
            winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI631Cmo = False
        End If
        If Not winProps.CF_AcI631Cmo Then
            sTempResult = "F"
            rc &= sTempResult
            AddHistoryLogEntryStandardValueRule(86439, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "F")
        End If
        If (True) Then
            sTempResult = CustomBOMValue("GETCURRENTAINST804", New CustomBOMValueParam(oAttributes))
            rc &= sTempResult
            AddHistoryLogEntryCustomFunctionRule(86440, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "GETCURRENTAINST804")
        End If
        ' L is added only for assembly 132, placed after the custom value.
        If AssemblyID = 132 Then
            sTempResult = "L"
            rc &= sTempResult
            AddHistoryLogEntryStandardValueRule(87065, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "L")
        End If
        ' AndAlso binds tighter than OrElse, so this reads as four assembly and series pairs: 130
        ' or 131 with series 19 or 24. Assembly 132 never gets R in this routine.
        If AssemblyID = 131 AndAlso winProps.iSeriesID = 19 OrElse AssemblyID = 130 AndAlso winProps.iSeriesID = 19 OrElse AssemblyID = 131 AndAlso winProps.iSeriesID = 24 OrElse AssemblyID = 130 AndAlso winProps.iSeriesID = 24 Then
            sTempResult = "R"
            rc &= sTempResult
            AddHistoryLogEntryStandardValueRule(87064, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "R")
        End If
        oRule.SetMainProperties(86442, 0, 0, 285, 0, 0)
        ' In this routine -L/S goes to assembly 132 with the lift and slide lock, not to assembly
        ' 130.
        If AssemblyID = 132 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Answer, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Lift & Slide Handle" Then
            sTempResult = "-L/S"
            rc &= sTempResult
            AddHistoryLogEntryStandardValueRule(86442, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartID, "-L/S")
        End If
        Return rc
    End Function

#End Region

End Class
