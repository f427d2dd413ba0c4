' Computes the result string for window instruction 439 by running a fixed series of rules, each
' of which either replaces the running value rc or appends to it, and logs every change with a
' history entry. The entry methods pass rc, the shared oRule and winProps down to helper methods,
' which return the updated rc for the caller to assign back. Custom conditions are evaluated
' lazily: each CFNotSet_ flag on winProps is cleared once its CF_ value is computed, so later
' rules and helpers reuse that stored result. Replace rules discard earlier text, so the order of
' the rules decides the final string.
Partial Public Class GeneratedScript_BillOfMaterials


    Inherits NonCS_BillOfMaterials


#Region "Window Instruction #439"
    '**********************************************************************************
    'Start of Window Instruction Parts.
    '--New Method created for each part (piece) of the instruction in order to keep the method size small
    '  and segragate the parts into managable segments.  This allows for easier readability as well as working
    '  editing of the instruction through the code files.
    Private Function GetWindowInstructionValue_Case439_R62037(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
                                                                ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV439, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' Builds the value in two halves joined by a literal "w". Rule 62036 or the helper chain
        ' under 62052 supplies the first half, and rule 62039 or the chain under 62056 appends the
        ' second. For example, a Magnetic Weatherstrip answer with A11I519Crt and A11I520Clt both
        ' true gives "COMP-MAG", then "COMP-MAGw", then "COMP-MAGwCOMP-MAG".
        Dim sTemp As String = String.Empty

        'START RULE 0: 62036
        oRule.SetMainProperties(62036, 0, 439, 0, 0, 0)
        ' The stored-result check is nested in this branch, so A11I519Crt is only evaluated here
        ' when the weatherstrip answer matches. Rule 62052 evaluates it itself if it is still
        ' unset.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Condition, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip" Then
            ' CustomCondition runs at most once for this name per winProps. Clearing the flag
            ' makes every later check reuse CF_A11I519Crt.
            If (winProps.CFNotSet_A11I519Crt) Then
                winProps.CF_A11I519Crt = CustomCondition("A11I519Crt", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I519Crt = False
            End If
            If winProps.CF_A11I519Crt = True Then
                sTemp = "COMP-MAG"
                rc = sTemp
                ' Logged after the assignment so the entry carries the new rc. SetValue records
                ' that earlier content was replaced.
                AddHistoryLogEntryStandardValueRule(62036, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Result, "COMP-MAG")
            End If
        End If
        'END RULE 0

        'START RULE 0: 62052
        oRule.SetMainProperties(62052, 0, 0, 0, 0, 0)
        ' Repeated because rule 62036 skips this check when the answer is not Magnetic
        ' Weatherstrip, which leaves the flag still set.
        If (winProps.CFNotSet_A11I519Crt) Then
            winProps.CF_A11I519Crt = CustomCondition("A11I519Crt", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I519Crt = False
        End If
        ' Negation of rule 62036: a false condition or any other weatherstrip answer jumps to the
        ' True label. The two conditions are complements, so for a given answer only one of them
        ' acts on the first half.
        If winProps.CF_A11I519Crt = False Then GoTo True_RULE_62052
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Condition, "Frame", "Weatherstrip")) <> "Magnetic Weatherstrip" Then GoTo True_RULE_62052
        ' Reached only when both checks fail, which is the case where rule 62036 already set the
        ' value, so the helper call is skipped.
        GoTo False_RULE_62052
True_RULE_62052:
        ' rc is passed ByVal, so the helper's changes exist only in its return value. Dropping
        ' this assignment would discard them.
        rc = GetWindowInstructionValue_Case439_R62052(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        'END RULE 0

False_RULE_62052:

        'START RULE 0: 62041
        If True Then
            ' Appended on every call, whatever the earlier rules produced, so even an empty first
            ' half still yields "w".
            sTemp = "w"
            rc &= sTemp
            AddHistoryLogEntryStandardValueRule(62041, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.Result, "w")
        End If
        'END RULE 0

        'START RULE 0: 62039
        oRule.SetMainProperties(62039, 0, 439, 0, 0, 0)
        ' The second half mirrors the first with A11I520Clt in place of A11I519Crt. It appends
        ' instead of replacing, so the text built so far is kept.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Condition, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip" Then
            If (winProps.CFNotSet_A11I520Clt) Then
                winProps.CF_A11I520Clt = CustomCondition("A11I520Clt", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I520Clt = False
            End If
            If winProps.CF_A11I520Clt = True Then
                sTemp = "COMP-MAG"
                rc &= sTemp
                AddHistoryLogEntryStandardValueRule(62039, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.Result, "COMP-MAG")
            End If
        End If
        'END RULE 0

        'START RULE 0: 62056
        oRule.SetMainProperties(62056, 0, 0, 0, 0, 0)
        ' Checked again because rule 62039 only reaches this flag when the answer is Magnetic
        ' Weatherstrip.
        If (winProps.CFNotSet_A11I520Clt) Then
            winProps.CF_A11I520Clt = CustomCondition("A11I520Clt", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I520Clt = False
        End If
        ' Complement of rule 62039: every other case is routed to the append-only helper chain
        ' under R62056.
        If winProps.CF_A11I520Clt = False Then GoTo True_RULE_62056
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Condition, "Frame", "Weatherstrip")) <> "Magnetic Weatherstrip" Then GoTo True_RULE_62056
        GoTo False_RULE_62056
True_RULE_62056:
        ' Same ByVal hand-off as above. The returned string already contains the first half and
        ' the "w".
        rc = GetWindowInstructionValue_Case439_R62056(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        'END RULE 0

False_RULE_62056:

        Return rc
        'End of Window Instruction Parts.
        '**********************************************************************************

    End Function
    Private Function GetWindowInstructionValue_Case439_R62052(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
                                                               ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV439, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' Supplies the first half when the magnetic code does not apply. Rule 62046 replaces rc
        ' with "COMP" for a PVC Direct Set sidelite answer when A11I519Csl holds, and every other
        ' case falls to R62053. R62053 also replaces rc on both of its rules, so whatever rc held
        ' on entry is discarded on every path.
        Dim sTemp As String = String.Empty

        'START RULE 0: 62046
        oRule.SetMainProperties(62046, 0, 439, 0, 0, 0)
        ' The stored-result check is nested under the sidelite answer, so A11I519Csl is evaluated
        ' here only for PVC Direct Set. Rule 62053 fills it in otherwise.
        If CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV5_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Condition, "Unit Type", "Direct Set Sidelite Options")) = "PVC Direct Set" Then
            If (winProps.CFNotSet_A11I519Csl) Then
                winProps.CF_A11I519Csl = CustomCondition("A11I519Csl", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I519Csl = False
            End If
            If winProps.CF_A11I519Csl = True Then
                sTemp = "COMP"
                rc = sTemp
                AddHistoryLogEntryStandardValueRule(62046, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Result, "COMP")
            End If
        End If
        'END RULE 0

        'START RULE 0: 62053
        oRule.SetMainProperties(62053, 0, 0, 0, 0, 0)
        If (winProps.CFNotSet_A11I519Csl) Then
            winProps.CF_A11I519Csl = CustomCondition("A11I519Csl", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I519Csl = False
        End If
        ' Complement of rule 62046: a false A11I519Csl or any other sidelite answer hands off to
        ' R62053.
        If winProps.CF_A11I519Csl = False Then GoTo True_RULE_62053
        If CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV5_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Condition, "Unit Type", "Direct Set Sidelite Options")) <> "PVC Direct Set" Then GoTo True_RULE_62053
        GoTo False_RULE_62053
True_RULE_62053:
        ' The returned value replaces rc, because R62053 always assigns a new value through one of
        ' its two rules.
        rc = GetWindowInstructionValue_Case439_R62053(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        'END RULE 0

False_RULE_62053:


        Return rc
        'End of Window Instruction Parts.
        '**********************************************************************************

    End Function
    Private Function GetWindowInstructionValue_Case439_R62053(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
                                                               ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV439, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' Chooses between the fixed code "FX" and the weatherstrip code from the lookup table.
        ' Rule 62044 fires when either A11I519Cfd or IsSlab1CustomCutWidth is true, and rule 62042
        ' fires only when both are false, so exactly one of them replaces rc. For instance,
        ' A11I519Cfd false with IsSlab1CustomCutWidth true gives "FX".
        Dim sTemp As String = String.Empty
        ' Holds the raw weatherstrip answer that serves as the lookup key in rule 62042.
        Dim sReturn As String = ""

        'START RULE 0: 62044
        If winProps.CFNotSet_A11I519Cfd Then
            winProps.CF_A11I519Cfd = CustomCondition("A11I519Cfd", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I519Cfd = False
        End If
        ' OR of two conditions: the first true one jumps to the action, so IsSlab1CustomCutWidth
        ' is not evaluated here when A11I519Cfd is true.
        If winProps.CF_A11I519Cfd = True Then GoTo True_RULE_62044
        If winProps.CFNotSet_IsSlab1CustomCutWidth Then
            winProps.CF_IsSlab1CustomCutWidth = CustomCondition("IsSlab1CustomCutWidth", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsSlab1CustomCutWidth = False
        End If
        If winProps.CF_IsSlab1CustomCutWidth = True Then GoTo True_RULE_62044
        ' Neither condition held, so the "FX" assignment is skipped.
        GoTo False_RULE_62044
True_RULE_62044:
        sTemp = "FX"
        rc = sTemp
        AddHistoryLogEntryStandardValueRule(62044, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Result, "FX")
False_RULE_62044:
        'END RULE 0

        'START RULE 0: 62042
        oRule.SetMainProperties(62042, 0, 439, 0, 0, 0)
        If winProps.CFNotSet_A11I519Cfd Then
            winProps.CF_A11I519Cfd = CustomCondition("A11I519Cfd", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I519Cfd = False
        End If
        ' Both conditions come from the values stored by rule 62044. This rule acts only in the
        ' one case that rule skipped.
        If winProps.CF_A11I519Cfd = False Then
            If winProps.CFNotSet_IsSlab1CustomCutWidth Then
                winProps.CF_IsSlab1CustomCutWidth = CustomCondition("IsSlab1CustomCutWidth", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsSlab1CustomCutWidth = False
            End If
            If winProps.CF_IsSlab1CustomCutWidth = False Then
                ' The lookup settings are applied to oRule before CSRuleVariableValue is called
                ' with RuleSections.Action, unlike the condition reads in the other rules.
                oRule.SetLookupProperties(277, 321, "Frame Weatherstrip Code")
                sReturn = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Action, "Frame", "Weatherstrip"))
                ' The weatherstrip answer is the key and attribute "321" is requested, matching
                ' the 321 given to SetLookupProperties. Empty strings fill the two middle
                ' arguments.
                sTemp = DataAccess.LookupAttribute(sReturn, String.Empty, String.Empty, "321")
                rc = sTemp
                ' Logged as a lookup-table rule, naming the table instead of a literal, because
                ' the value depends on the table data.
                AddHistoryLogEntryLookupTableRule(62042, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Result, "Frame Weatherstrip Code")
            End If
        End If
        'END RULE 0
        Return rc
        'End of Window Instruction Parts.
        '**********************************************************************************

    End Function
    Private Function GetWindowInstructionValue_Case439_R62056(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
                                                               ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV439, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' Append-only counterpart of R62052 for the second half. Rule 62047 appends "COMP" for a
        ' PVC Direct Set sidelite answer when A11I520Csl is true; otherwise rule 62057 hands off
        ' to R62057. Either way, the first half and the "w" already in rc are kept.
        Dim sTemp As String = String.Empty

        'START RULE 0: 62047
        oRule.SetMainProperties(62047, 0, 439, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV5_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Condition, "Unit Type", "Direct Set Sidelite Options")) = "PVC Direct Set" Then
            If (winProps.CFNotSet_A11I520Csl) Then
                winProps.CF_A11I520Csl = CustomCondition("A11I520Csl", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I520Csl = False
            End If
            If winProps.CF_A11I520Csl = True Then
                sTemp = "COMP"
                rc &= sTemp
                AddHistoryLogEntryStandardValueRule(62047, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.Result, "COMP")
            End If
        End If
        'END RULE 0

        'START RULE 0: 62057
        oRule.SetMainProperties(62057, 0, 0, 0, 0, 0)
        If (winProps.CFNotSet_A11I520Csl) Then
            winProps.CF_A11I520Csl = CustomCondition("A11I520Csl", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I520Csl = False
        End If
        ' Complement of rule 62047. It evaluates A11I520Csl itself when rule 62047 skipped it
        ' because the sidelite answer differed.
        If winProps.CF_A11I520Csl = False Then GoTo True_RULE_62057
        If CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV5_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Condition, "Unit Type", "Direct Set Sidelite Options")) <> "PVC Direct Set" Then GoTo True_RULE_62057
        GoTo False_RULE_62057
True_RULE_62057:
        ' The returned string keeps everything already in rc plus whatever R62057 appended.
        rc = GetWindowInstructionValue_Case439_R62057(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        'END RULE 0

False_RULE_62057:


        Return rc
        'End of Window Instruction Parts.
        '**********************************************************************************

    End Function
    Private Function GetWindowInstructionValue_Case439_R62057(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
                                                               ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV439, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' Rule 62045 appends "FX" when A11I520Cfd or IsSlab2CustomCutWidth is true, and rule 62043
        ' appends the looked-up weatherstrip code. Rule 62043 also fires when A11I517C2 is false,
        ' so both rules can act in one call. With A11I520Cfd true and A11I517C2 false, "FX" is
        ' appended and then the lookup result after it.
        Dim sTemp As String = String.Empty
        Dim sReturn As String = ""

        'START RULE 0: 62045
        If winProps.CFNotSet_A11I520Cfd Then
            winProps.CF_A11I520Cfd = CustomCondition("A11I520Cfd", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I520Cfd = False
        End If
        ' The first true condition wins, so IsSlab2CustomCutWidth is left unevaluated when
        ' A11I520Cfd is true.
        If winProps.CF_A11I520Cfd = True Then GoTo True_RULE_62045
        If winProps.CFNotSet_IsSlab2CustomCutWidth Then
            winProps.CF_IsSlab2CustomCutWidth = CustomCondition("IsSlab2CustomCutWidth", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsSlab2CustomCutWidth = False
        End If
        If winProps.CF_IsSlab2CustomCutWidth = True Then GoTo True_RULE_62045
        GoTo False_RULE_62045
True_RULE_62045:
        sTemp = "FX"
        rc &= sTemp
        AddHistoryLogEntryStandardValueRule(62045, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.Result, "FX")
False_RULE_62045:
        'END RULE 0

        'START RULE 0: 62043
        oRule.SetMainProperties(62043, 0, 439, 0, 0, 0)
        If winProps.CFNotSet_A11I520Cfd Then
            winProps.CF_A11I520Cfd = CustomCondition("A11I520Cfd", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I520Cfd = False
        End If
        ' Three-way test: the lookup runs when A11I520Cfd and IsSlab2CustomCutWidth are both
        ' false, or when A11I517C2 is false.
        If winProps.CF_A11I520Cfd = False Then
            If winProps.CFNotSet_IsSlab2CustomCutWidth Then
                winProps.CF_IsSlab2CustomCutWidth = CustomCondition("IsSlab2CustomCutWidth", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsSlab2CustomCutWidth = False
            End If
            If winProps.CF_IsSlab2CustomCutWidth = False Then GoTo True_RULE_62043
        End If
        ' When the earlier pair already matched, the jump above skips this, so A11I517C2 may
        ' remain unevaluated on that path.
        If winProps.CFNotSet_A11I517C2 Then
            winProps.CF_A11I517C2 = CustomCondition("A11I517C2", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I517C2 = False
        End If
        If winProps.CF_A11I517C2 = False Then GoTo True_RULE_62043
        GoTo False_RULE_62043
True_RULE_62043:
        oRule.SetLookupProperties(277, 321, "Frame Weatherstrip Code")
        sReturn = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Action, "Frame", "Weatherstrip"))
        ' Same lookup as rule 62042, but the code is appended to rc instead of replacing it.
        sTemp = DataAccess.LookupAttribute(sReturn, String.Empty, String.Empty, "321")
        rc &= sTemp
        AddHistoryLogEntryLookupTableRule(62043, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.Result, "Frame Weatherstrip Code")
False_RULE_62043:
        'END RULE 0
        Return rc
        'End of Window Instruction Parts.
        '**********************************************************************************

    End Function
    Private Function GetWindowInstructionValue_Case439_R62049(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
                                                               ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV439, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' Another sequence for the same instruction, built on the A11I517C3 and A11I517C4
        ' conditions. Rule 62048 or 62060 replaces rc, "w" is appended, then rule 62063 appends
        ' "COMP-MAG" or rule 62066 hands off to R62066. With a Magnetic Weatherstrip answer and
        ' both A11I517C3 and A11I517C4 false, neither replace rule fires, and rc keeps its
        ' incoming value before "w" is added.
        Dim sTemp As String = String.Empty
        Dim sReturn As String = ""

        'START RULE 0: 62048
        oRule.SetMainProperties(62048, 0, 439, 0, 0, 0)
        ' Rule 62048 is (Magnetic, A11I517C3 and A11I520Crt) or (Magnetic, A11I517C4 and
        ' A11I521Crt). The weatherstrip answer is read again for the second term.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Condition, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip" Then
            If winProps.CFNotSet_A11I517C3 Then
                winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I517C3 = False
            End If
            If winProps.CF_A11I517C3 = True Then
                If winProps.CFNotSet_A11I520Crt Then
                    winProps.CF_A11I520Crt = CustomCondition("A11I520Crt", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I520Crt = False
                End If
                ' A match jumps straight to the action, so the A11I517C4 term is not evaluated on
                ' this path.
                If winProps.CF_A11I520Crt = True Then GoTo True_RULE_62048
            End If
        End If
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Condition, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip" Then
            If winProps.CFNotSet_A11I517C4 Then
                winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I517C4 = False
            End If
            If winProps.CF_A11I517C4 = True Then
                If winProps.CFNotSet_A11I521Crt Then
                    winProps.CF_A11I521Crt = CustomCondition("A11I521Crt", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I521Crt = False
                End If
                If winProps.CF_A11I521Crt = True Then GoTo True_RULE_62048
            End If
        End If
        GoTo False_RULE_62048
True_RULE_62048:
        sTemp = "COMP-MAG"
        ' Replaces rc, so the value the caller passed in is lost on this path.
        rc = sTemp
        AddHistoryLogEntryStandardValueRule(62048, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Result, "COMP-MAG")
False_RULE_62048:
        'END RULE 0

        'START RULE 0: 62060
        oRule.SetMainProperties(62060, 0, 439, 0, 0, 0)
        ' Rule 62060 fires when A11I517C3 holds without A11I520Crt, when A11I517C4 holds without
        ' A11I521Crt, or when the answer is not Magnetic Weatherstrip.
        If winProps.CFNotSet_A11I517C3 Then
            winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I517C3 = False
        End If
        If winProps.CF_A11I517C3 = True Then
            If winProps.CFNotSet_A11I520Crt Then
                winProps.CF_A11I520Crt = CustomCondition("A11I520Crt", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I520Crt = False
            End If
            If winProps.CF_A11I520Crt = False Then GoTo True_RULE_62060
        End If
        If winProps.CFNotSet_A11I517C4 Then
            winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I517C4 = False
        End If
        If winProps.CF_A11I517C4 = True Then
            If winProps.CFNotSet_A11I521Crt Then
                winProps.CF_A11I521Crt = CustomCondition("A11I521Crt", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Crt = False
            End If
            If winProps.CF_A11I521Crt = False Then GoTo True_RULE_62060
        End If
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Condition, "Frame", "Weatherstrip")) <> "Magnetic Weatherstrip" Then GoTo True_RULE_62060
        GoTo False_RULE_62060
True_RULE_62060:
        oRule.SetLookupProperties(277, 321, "Frame Weatherstrip Code")
        sReturn = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Action, "Frame", "Weatherstrip"))
        sTemp = DataAccess.LookupAttribute(sReturn, String.Empty, String.Empty, "321")
        ' Overwrites rc, including a "COMP-MAG" just set by rule 62048. With A11I517C3 and
        ' A11I520Crt true but A11I517C4 true and A11I521Crt false, both rules fire and the lookup
        ' code is what remains.
        rc = sTemp
        AddHistoryLogEntryLookupTableRule(62060, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Result, "Frame Weatherstrip Code")
False_RULE_62060:
        'END RULE 0

        'START RULE 0: 62051
        If True Then
            ' Appended on every call after the replace rules, so the first half always ends with
            ' "w".
            sTemp = "w"
            rc &= sTemp
            AddHistoryLogEntryStandardValueRule(62051, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.Result, "w")
        End If
        'END RULE 0

        'START RULE 0: 62063
        oRule.SetMainProperties(62063, 0, 439, 0, 0, 0)
        ' Same two-term shape as rule 62048, with A11I521Clt paired to A11I517C3 and A11I522Clt
        ' paired to A11I517C4. The result is appended instead of replacing rc.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Condition, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip" Then
            If winProps.CFNotSet_A11I517C3 Then
                winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I517C3 = False
            End If
            If winProps.CF_A11I517C3 = True Then
                If winProps.CFNotSet_A11I521Clt Then
                    winProps.CF_A11I521Clt = CustomCondition("A11I521Clt", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I521Clt = False
                End If
                If winProps.CF_A11I521Clt = True Then GoTo True_RULE_62063
            End If
        End If
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Condition, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip" Then
            If winProps.CFNotSet_A11I517C4 Then
                winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I517C4 = False
            End If
            If winProps.CF_A11I517C4 = True Then
                If winProps.CFNotSet_A11I522Clt Then
                    winProps.CF_A11I522Clt = CustomCondition("A11I522Clt", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I522Clt = False
                End If
                If winProps.CF_A11I522Clt = True Then GoTo True_RULE_62063
            End If
        End If
        GoTo False_RULE_62063
True_RULE_62063:
        sTemp = "COMP-MAG"
        rc &= sTemp
        AddHistoryLogEntryStandardValueRule(62063, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.Result, "COMP-MAG")
False_RULE_62063:
        'END RULE 0

        'START RULE 0: 62066
        oRule.SetMainProperties(62066, 0, 0, 0, 0, 0)
        ' Built in the same form as rule 62060, negating each term of rule 62063 separately. Any
        ' match hands rc to R62066.
        If winProps.CFNotSet_A11I517C3 Then
            winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I517C3 = False
        End If
        If winProps.CF_A11I517C3 = True Then
            If winProps.CFNotSet_A11I521Clt Then
                winProps.CF_A11I521Clt = CustomCondition("A11I521Clt", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Clt = False
            End If
            If winProps.CF_A11I521Clt = False Then GoTo True_RULE_62066
        End If
        If winProps.CFNotSet_A11I517C4 Then
            winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I517C4 = False
        End If
        If winProps.CF_A11I517C4 = True Then
            If winProps.CFNotSet_A11I522Clt Then
                winProps.CF_A11I522Clt = CustomCondition("A11I522Clt", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I522Clt = False
            End If
            If winProps.CF_A11I522Clt = False Then GoTo True_RULE_62066
        End If
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Condition, "Frame", "Weatherstrip")) <> "Magnetic Weatherstrip" Then GoTo True_RULE_62066
        GoTo False_RULE_62066
True_RULE_62066:
        ' Assigned back because rc is ByVal. The returned value already contains the text up to
        ' and including "w".
        rc = GetWindowInstructionValue_Case439_R62066(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        'END RULE 0

False_RULE_62066:

        Return rc
        'End of Window Instruction Parts.
        '**********************************************************************************

    End Function


#End Region

End Class
