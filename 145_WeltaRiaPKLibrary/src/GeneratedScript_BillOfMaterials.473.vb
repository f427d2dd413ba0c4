' Builds a window part code for case 286 by appending short text fragments to a running string.
' Each fragment is chosen from the assembly number (130, 131 or 132), the series number in
' winProps, the lock type answer and a cached custom condition. Each function receives the code so
' far in rc, appends in a fixed order, logs every append with a rule number and the code as it
' stands after the append, and returns the longer string, so callers must assign the result back.
' R68488 and R86407 hand series 23 and 24 on to follow-on functions, and R89865 forwards to R89866
' only for the two mortise lock answers. Every evaluation of the custom condition first checks the
' CFNotSet_AcI631Cmo flag, so whichever function reads it first fixes its value for the rest.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Appends the lock, series, custom-condition, custom-value and handle fragments in a fixed
    ''' order. For example, assembly 130 in series 19 with lock Mortise One Point gets 1, WP and H,
    ''' then M or F, then the custom value, then L.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R68488(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sVal As String = String.Empty

        ' Points oRule at the same rule number that is logged below before the lock type is read
        ' through CSRuleVariableValue; this pattern repeats before each lock-type test.
        oRule.SetMainProperties(86473, 0, 0, 286, 0, 0)
        ' AndAlso binds tighter than OrElse, so this reads as (assembly 130 with a lock that is
        ' neither mortise answer) or (assembly 132 in series 19). A mortise lock on 130 gets 1 or
        ' 2 from the next two rules instead.
        If AssemblyID = 130 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Text, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) <> "Mortise One Point" AndAlso _
                CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Text, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) <> "Mortise Two Point" OrElse _
                AssemblyID = 132 AndAlso winProps.iSeriesID = 19 Then
            sVal = "P"
            ' rc is passed ByVal, so the append only reaches the caller through the Return at the
            ' end; the log entry receives rc after the append.
            rc &= sVal
            AddHistoryLogEntryStandardValueRule(86473, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "P")
        End If
        oRule.SetMainProperties(86474, 0, 0, 286, 0, 0)
        If AssemblyID = 130 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Text, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) = "Mortise One Point" Then
            sVal = "1"
            rc &= sVal
            AddHistoryLogEntryStandardValueRule(86474, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "1")
        End If
        oRule.SetMainProperties(86475, 0, 0, 286, 0, 0)
        If AssemblyID = 130 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Text, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) = "Mortise Two Point" Then
            sVal = "2"
            rc &= sVal
            AddHistoryLogEntryStandardValueRule(86475, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "2")
        End If
        oRule.SetMainProperties(86476, 0, 0, 286, 0, 0)
        ' Reads as (130 without a Lift & Slide Handle lock) or (132 in series 19). On 130 this
        ' rule and the LP rule below exclude each other, so 130 gets exactly one of WP or LP.
        If AssemblyID = 130 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Text, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) <> "Lift & Slide Handle" OrElse _
                AssemblyID = 132 AndAlso winProps.iSeriesID = 19 Then
            sVal = "WP"
            rc &= sVal
            AddHistoryLogEntryStandardValueRule(86476, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "WP")
        End If
        oRule.SetMainProperties(86477, 0, 0, 286, 0, 0)
        If AssemblyID = 130 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Text, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) = "Lift & Slide Handle" Then
            sVal = "LP"
            rc &= sVal
            AddHistoryLogEntryStandardValueRule(86477, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "LP")
        End If
        ' Assembly 131 always qualifies, and 132 qualifies in any series other than 19, which
        ' already takes in series 24. That leaves 132 in series 19 with P and WP from the rules
        ' above and no #WM.
        If AssemblyID = 131 OrElse _
                AssemblyID = 132 AndAlso winProps.iSeriesID <> 19 OrElse _
                AssemblyID = 132 AndAlso winProps.iSeriesID = 24 Then
            sVal = "#WM"
            rc &= sVal
            AddHistoryLogEntryStandardValueRule(86479, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "#WM")
        End If
        ' Series 19 and 24 take H and every other series takes S, so exactly one of the two is
        ' appended.
        If winProps.iSeriesID <> 19 AndAlso winProps.iSeriesID <> 24 Then
            sVal = "S"
            rc &= sVal
            AddHistoryLogEntryStandardValueRule(86489, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "S")
        End If
        If winProps.iSeriesID = 19 OrElse _
                winProps.iSeriesID = 24 Then
            sVal = "H"
            rc &= sVal
            AddHistoryLogEntryStandardValueRule(86490, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "H")
        End If
        ' Evaluates the custom condition only on first use and then clears the flag, so later
        ' checks here and in the other functions reuse the stored result instead of calling
        ' CustomCondition again.
        If winProps.CFNotSet_AcI631Cmo Then
            winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI631Cmo = False
        End If
        If winProps.CF_AcI631Cmo = True Then
            sVal = "M"
            rc &= sVal
            AddHistoryLogEntryStandardValueRule(68476, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "M")
        End If
        ' The flag was already cleared by the block above, so this check does nothing here. M and
        ' F therefore test the same stored value.
        If winProps.CFNotSet_AcI631Cmo Then
            winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI631Cmo = False
        End If
        If winProps.CF_AcI631Cmo = False Then
            sVal = "F"
            rc &= sVal
            AddHistoryLogEntryStandardValueRule(68477, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "F")
        End If
        If True Then
            ' Always appends whatever the custom value returns. It is logged through the
            ' custom-function entry, with the function name in place of a literal.
            sVal = CustomBOMValue("GETCURRENTAINST804", New CustomBOMValueParam(oAttributes))
            rc &= sVal
            AddHistoryLogEntryCustomFunctionRule(86482, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "GETCURRENTAINST804")
        End If

        oRule.SetMainProperties(86485, 0, 0, 286, 0, 0)
        ' Assemblies 131 and 132 always get L; 130 gets it only with a Lift & Slide Handle lock or
        ' in series 19 or 24.
        If AssemblyID = 132 OrElse _
                AssemblyID = 131 OrElse _
                AssemblyID = 130 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Text, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) = "Lift & Slide Handle" OrElse _
                AssemblyID = 130 AndAlso winProps.iSeriesID = 19 OrElse _
                AssemblyID = 130 AndAlso winProps.iSeriesID = 24 Then
            sVal = "L"
            rc &= sVal
            AddHistoryLogEntryStandardValueRule(86485, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "L")
        End If
        ' Series 23 and 24 pass the code so far to R89865, which may append -H3; the returned
        ' string replaces rc before the final rule.
        If winProps.iSeriesID = 23 OrElse _
                winProps.iSeriesID = 24 Then
            rc = GetWindowPartIDValue_Case286_R89865(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(86533, 0, 0, 286, 0, 0)
        ' Only assembly 131 with a Lift & Slide Handle lock ends with -L/S, after every other
        ' fragment.
        If AssemblyID = 131 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Text, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) = "Lift & Slide Handle" Then
            sVal = "-L/S"
            rc &= sVal
            AddHistoryLogEntryStandardValueRule(86533, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "-L/S")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Forwards to R89866 only when the lock type is one of the two mortise answers; otherwise rc
    ''' comes back unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R89865(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Passes 0 as the fourth argument, where the other rules in this file pass 286.
        oRule.SetMainProperties(89866, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Text, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) = "Mortise One Point" OrElse _
                CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Text, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) = "Mortise Two Point" Then
            rc = GetWindowPartIDValue_Case286_R89866(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Appends -H3 only for assembly 130 when the cached custom condition is True; any other
    ''' assembly returns rc unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R89866(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sVal As String = String.Empty
        ' The condition is computed here only for assembly 130. For other assemblies the AndAlso
        ' below short-circuits before reading the stored value, so it may stay unset.
        If AssemblyID = 130 Then
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
        End If
        If AssemblyID = 130 AndAlso _
                winProps.CF_AcI631Cmo = True Then
            sVal = "-H3"
            rc &= sVal
            AddHistoryLogEntryStandardValueRule(89864, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "-H3")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Follows the same fragment order as R68488 but without any lock-type lookups. PWP takes the
    ''' place of the P, 1, 2, WP and LP rules, assembly 130 always gets F and never M, and there is
    ''' no follow-on call.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R68487(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sVal As String = String.Empty
        ' Reads as (130) or (132 in series 19), so for assembly 132 this is the exact complement
        ' of the #WM rule below.
        If AssemblyID = 130 OrElse _
                AssemblyID = 132 AndAlso winProps.iSeriesID = 19 Then
            sVal = "PWP"
            rc &= sVal
            AddHistoryLogEntryStandardValueRule(86488, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "PWP")
        End If
        If AssemblyID = 131 OrElse _
                AssemblyID = 132 AndAlso winProps.iSeriesID <> 19 OrElse _
                AssemblyID = 132 AndAlso winProps.iSeriesID = 24 Then
            sVal = "#WM"
            rc &= sVal
            AddHistoryLogEntryStandardValueRule(86496, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "#WM")
        End If
        If winProps.iSeriesID <> 19 AndAlso winProps.iSeriesID <> 24 Then
            sVal = "S"
            rc &= sVal
            AddHistoryLogEntryStandardValueRule(86493, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "S")
        End If
        If winProps.iSeriesID = 19 OrElse _
                winProps.iSeriesID = 24 Then
            sVal = "H"
            rc &= sVal
            AddHistoryLogEntryStandardValueRule(86494, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "H")
        End If
        ' Computes the condition only for assemblies other than 130, because only they can take M.
        If AssemblyID <> 130 Then
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
        End If
        If AssemblyID <> 130 AndAlso _
                winProps.CF_AcI631Cmo = True Then
            sVal = "M"
            rc &= sVal
            AddHistoryLogEntryStandardValueRule(68489, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "M")
        End If
        ' For assembly 130 this evaluates the condition if no earlier call has set it. The result
        ' does not change the outcome for 130, because the OrElse below holds either way.
        If winProps.CFNotSet_AcI631Cmo Then
            winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI631Cmo = False
        End If
        ' Assembly 131 with the condition True gets M and no F. Assembly 130 gets F whether the
        ' condition is True or False.
        If winProps.CF_AcI631Cmo = False OrElse _
                AssemblyID = 130 Then
            sVal = "F"
            rc &= sVal
            AddHistoryLogEntryStandardValueRule(68485, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "F")
        End If
        If True Then
            sVal = CustomBOMValue("GETCURRENTAINST804", New CustomBOMValueParam(oAttributes))
            rc &= sVal
            AddHistoryLogEntryCustomFunctionRule(86528, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "GETCURRENTAINST804")
        End If

        ' Matches the L rule in R68488 without the Lift & Slide Handle clause: 131 and 132 always
        ' get L, and 130 gets it only in series 19 or 24.
        If AssemblyID = 132 OrElse _
                AssemblyID = 131 OrElse _
                AssemblyID = 130 AndAlso winProps.iSeriesID = 19 OrElse _
                AssemblyID = 130 AndAlso winProps.iSeriesID = 24 Then
            sVal = "L"
            rc &= sVal
            AddHistoryLogEntryStandardValueRule(86529, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "L")
        End If
        oRule.SetMainProperties(86497, 0, 0, 286, 0, 0)
        ' The last fragment, -L/S, is added only for assembly 131 with a Lift & Slide Handle lock.
        If AssemblyID = 131 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Text, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) = "Lift & Slide Handle" Then
            sVal = "-L/S"
            rc &= sVal
            AddHistoryLogEntryStandardValueRule(86497, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "-L/S")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Mirrors R68488 with assemblies 130 and 132 swapped in the lock rules, puts #WM first, and
    ''' hands series 23 and 24 on to R89872 at the end.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case286_R86407(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC286, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sVal As String = String.Empty
        ' Only assembly 131 qualifies, in any series other than 19; series 24 already satisfies
        ' the first clause.
        If AssemblyID = 131 AndAlso winProps.iSeriesID <> 19 OrElse _
                AssemblyID = 131 AndAlso winProps.iSeriesID = 24 Then
            sVal = "#WM"
            rc &= sVal
            AddHistoryLogEntryStandardValueRule(86418, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "#WM")
        End If
        oRule.SetMainProperties(86405, 0, 0, 286, 0, 0)
        ' Reads as (130) or (132 with a lock that is neither mortise answer) or (131 in series
        ' 19), so 130 gets P whatever its lock type.
        If AssemblyID = 130 OrElse _
                AssemblyID = 132 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Text, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) <> "Mortise One Point" AndAlso _
                CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Text, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) <> "Mortise Two Point" OrElse _
                AssemblyID = 131 AndAlso winProps.iSeriesID = 19 Then
            sVal = "P"
            rc &= sVal
            AddHistoryLogEntryStandardValueRule(86405, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "P")
        End If
        oRule.SetMainProperties(86414, 0, 0, 286, 0, 0)
        ' On assembly 132 a mortise lock gets 1 or 2 here in place of the P above.
        If AssemblyID = 132 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Text, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) = "Mortise One Point" Then
            sVal = "1"
            rc &= sVal
            AddHistoryLogEntryStandardValueRule(86414, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "1")
        End If
        oRule.SetMainProperties(86415, 0, 0, 286, 0, 0)
        If AssemblyID = 132 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Text, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) = "Mortise Two Point" Then
            sVal = "2"
            rc &= sVal
            AddHistoryLogEntryStandardValueRule(86415, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "2")
        End If
        oRule.SetMainProperties(86416, 0, 0, 286, 0, 0)
        ' Assembly 130 always gets WP. Assembly 132 gets WP unless the lock is Lift & Slide
        ' Handle, in which case it gets LP below instead.
        If AssemblyID = 130 OrElse _
                AssemblyID = 132 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Text, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) <> "Lift & Slide Handle" OrElse _
                AssemblyID = 131 AndAlso winProps.iSeriesID = 19 Then
            sVal = "WP"
            rc &= sVal
            AddHistoryLogEntryStandardValueRule(86416, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "WP")
        End If
        oRule.SetMainProperties(86417, 0, 0, 286, 0, 0)
        If AssemblyID = 132 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Text, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) = "Lift & Slide Handle" Then
            sVal = "LP"
            rc &= sVal
            AddHistoryLogEntryStandardValueRule(86417, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "LP")
        End If
        If winProps.iSeriesID <> 19 AndAlso winProps.iSeriesID <> 24 Then
            sVal = "S"
            rc &= sVal
            AddHistoryLogEntryStandardValueRule(86410, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "S")
        End If
        If winProps.iSeriesID = 19 OrElse _
                winProps.iSeriesID = 24 Then
            sVal = "H"
            rc &= sVal
            AddHistoryLogEntryStandardValueRule(86412, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "H")
        End If
        ' Uses the same lazy evaluation as R68488, so if another function already set the
        ' condition for this winProps, its stored result is reused.
        If winProps.CFNotSet_AcI631Cmo Then
            winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI631Cmo = False
        End If
        If winProps.CF_AcI631Cmo = True Then
            sVal = "M"
            rc &= sVal
            AddHistoryLogEntryStandardValueRule(86419, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "M")
        End If
        If winProps.CFNotSet_AcI631Cmo Then
            winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI631Cmo = False
        End If
        If winProps.CF_AcI631Cmo = False Then
            sVal = "F"
            rc &= sVal
            AddHistoryLogEntryStandardValueRule(86420, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "F")
        End If
        If True Then
            sVal = CustomBOMValue("GETCURRENTAINST804", New CustomBOMValueParam(oAttributes))
            rc &= sVal
            AddHistoryLogEntryCustomFunctionRule(86421, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "GETCURRENTAINST804")
        End If

        oRule.SetMainProperties(86422, 0, 0, 286, 0, 0)
        ' Assembly 131 always gets L and 130 only in series 19 or 24. Assembly 132 gets it in
        ' series 19 or 24 or with a Lift & Slide Handle lock.
        If AssemblyID = 131 OrElse _
                AssemblyID = 132 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.Text, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) = "Lift & Slide Handle" OrElse _
                AssemblyID = 130 AndAlso winProps.iSeriesID = 19 OrElse _
                AssemblyID = 132 AndAlso winProps.iSeriesID = 19 OrElse _
                AssemblyID = 130 AndAlso winProps.iSeriesID = 24 OrElse _
                AssemblyID = 132 AndAlso winProps.iSeriesID = 24 Then
            sVal = "L"
            rc &= sVal
            AddHistoryLogEntryStandardValueRule(86422, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "L")
        End If
        ' Series 23 and 24 continue in R89872, and its returned string becomes this function's
        ' result.
        If winProps.iSeriesID = 23 OrElse _
                winProps.iSeriesID = 24 Then
            rc = GetWindowPartIDValue_Case286_R89872(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function
End Class
