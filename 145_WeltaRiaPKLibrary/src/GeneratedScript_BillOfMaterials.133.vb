' Computes text length values for window bill-of-materials instructions by running ordered rule
' chains over a running result string. When a rule's condition holds, the result and the rule's
' operand are parsed as Single, added, subtracted or multiplied, written back as text, and logged
' as a history entry under the rule number. Conditions come from CustomCondition and are memoised
' on the window-info object through a CFNotSet_ flag paired with a CF_ value. Question answers
' come from CSRuleVariableValue and are read after oRule.SetMainProperties has stamped the rule.
' The case 726 functions take the running value and context from their caller and return the
' updated text, while the case 727 function builds its own context and starts from an empty
' result.
Imports ZALDETIA.Interface
Imports ZALDETIA.DataAccessInterface
Imports WeltaRia


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Applies six rules in a fixed order to rc, each able to fire independently, so their effects
    ''' stack: four may add to the value (a Panel3Width read from the Unit assembly, then .125 three
    ''' ways) and two subtract (.616 and .522). The caller must use the returned string, since rc is
    ''' only a parameter here.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case726_R64700(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
        ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV726, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' sValue holds the current rule's operand text, fResult and fValue receive the parsed
        ' numbers, and bResult carries the condition result as each rule's clauses are chained.
        Dim sValue As String = String.Empty
        Dim fResult As Single = 0
        Dim fValue As Single = 0
        Dim bResult As Boolean

        '*** RULE 1 - Unit - Panel3Width - SV - 64692 - Static value ***
        If winProps.CFNotSet_A11I520Csa Then
            ' Memoisation pattern used for every condition below: CustomCondition runs only while
            ' the NotSet flag is still raised, its answer is stored in CF_, and the flag is
            ' cleared, so later checks of the same name in this method reuse the stored value.
            winProps.CF_A11I520Csa = CustomCondition("A11I520Csa", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I520Csa = False
        End If
        ' Rule 1 fires on (A11I520Csa and A11I521Cac) or (A11I521Csa and A11I520Cac); the second
        ' member of each pair is evaluated only when the first is true.
        bResult = winProps.CF_A11I520Csa
        If bResult Then
            If winProps.CFNotSet_A11I521Cac Then
                winProps.CF_A11I521Cac = CustomCondition("A11I521Cac", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Cac = False
            End If
            bResult = winProps.CF_A11I521Cac
        End If
        ' Reached when the first pair failed at either step; bResult is overwritten, so the second
        ' pair decides alone.
        If Not bResult Then
            If winProps.CFNotSet_A11I521Csa Then
                winProps.CF_A11I521Csa = CustomCondition("A11I521Csa", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Csa = False
            End If
            bResult = winProps.CF_A11I521Csa
            If bResult Then
                If winProps.CFNotSet_A11I520Cac Then
                    winProps.CF_A11I520Cac = CustomCondition("A11I520Cac", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I520Cac = False
                End If
                bResult = winProps.CF_A11I520Cac
            End If
        End If
        If bResult Then
            ' The operand is read from another assembly's instruction rather than being a
            ' constant, so it may not be numeric; in that case the branch below replaces rc with
            ' this text instead of adding.
            sValue = GetOtherAssemblyInstructionValue(oAttributes, "Unit", "Panel3Width")

            ' Shared arithmetic pattern: if both texts parse, rc becomes the sum; if only rc
            ' parses, rc is replaced by the operand text; if rc does not parse and is empty, it
            ' becomes an error message; if rc is non-empty but unparseable, it is left as is. Once
            ' rc holds non-numeric text, every later rule in the chain leaves it unchanged but
            ' still logs.
            If FormatAsSingle(rc, fResult) = True Then
                If FormatAsSingle(sValue, fValue) = True Then
                    fResult = fResult + fValue
                    rc = SingleToString(fResult)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                ' m_sError is filled with the rule number and the verb of the failed operation, so
                ' the text names which rule could not be applied.
                rc = String.Format(m_sError, "64692", "add to")
            End If

            'add history entry
            Me.AddHistoryLogEntryVirtualFunctionRule(64692, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Addto, BomHistoryTargets.LengthAdditionalValue, "Get Other Assembly Instruction Value", "Unit", "Panel3Width")
        End If
        '*** RULE 2 - .125 - SV - 64693 - Static value ***
        If winProps.CFNotSet_A11I521Cac Then
            winProps.CF_A11I521Cac = CustomCondition("A11I521Cac", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I521Cac = False
        End If
        ' Rule 2 depends on A11I521Cac alone; if rule 1 already evaluated it, the cached value is
        ' reused here without calling CustomCondition again.
        bResult = winProps.CF_A11I521Cac
        If bResult Then
            sValue = ".125"

            If FormatAsSingle(rc, fResult) = True Then
                If FormatAsSingle(sValue, fValue) = True Then
                    fResult = fResult + fValue
                    rc = SingleToString(fResult)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "64693", "add to")
            End If

            'add history entry
            Me.AddHistoryLogEntryStandardValueRule(64693, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Addto, BomHistoryTargets.LengthAdditionalValue, ".125")
        End If
        'set main rule properties
        oRule.SetMainProperties(64694, 0, 726, 0, 0, 0)
        ' Rule 3 is an OR of four AND chains, each beginning with the Swing Orientation answer.
        ' Inswing pairs with hinged-on-right and Outswing with hinged-on-left, and each appears
        ' with both 520/521 Csa-Cac pairings plus A11I521Csl. Unlike the CF_ flags, the answer is
        ' fetched again in every alternative.
        bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.QuestionValue, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.UnitType, "Unit Type", "Swing Orientation")) = "Inswing")
        If bResult Then
            If winProps.CFNotSet_A11I520Csa Then
                winProps.CF_A11I520Csa = CustomCondition("A11I520Csa", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I520Csa = False
            End If
            bResult = winProps.CF_A11I520Csa
        End If
        If bResult Then
            If winProps.CFNotSet_A11I521Csl Then
                winProps.CF_A11I521Csl = CustomCondition("A11I521Csl", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Csl = False
            End If
            bResult = winProps.CF_A11I521Csl
        End If
        If bResult Then
            If winProps.CFNotSet_A11I521Cac Then
                winProps.CF_A11I521Cac = CustomCondition("A11I521Cac", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Cac = False
            End If
            bResult = winProps.CF_A11I521Cac
        End If
        If bResult Then
            If winProps.CFNotSet_IsHingedOnRightSL Then
                winProps.CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsHingedOnRightSL = False
            End If
            bResult = winProps.CF_IsHingedOnRightSL
        End If
        ' Second Inswing alternative: the Csa and Cac roles of 520 and 521 are swapped relative to
        ' the first.
        If Not bResult Then
            bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.QuestionValue, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.UnitType, "Unit Type", "Swing Orientation")) = "Inswing")
            If bResult Then
                If winProps.CFNotSet_A11I521Csa Then
                    winProps.CF_A11I521Csa = CustomCondition("A11I521Csa", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I521Csa = False
                End If
                bResult = winProps.CF_A11I521Csa
            End If
            If bResult Then
                If winProps.CFNotSet_A11I521Csl Then
                    winProps.CF_A11I521Csl = CustomCondition("A11I521Csl", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I521Csl = False
                End If
                bResult = winProps.CF_A11I521Csl
            End If
            If bResult Then
                If winProps.CFNotSet_A11I520Cac Then
                    winProps.CF_A11I520Cac = CustomCondition("A11I520Cac", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I520Cac = False
                End If
                bResult = winProps.CF_A11I520Cac
            End If
            If bResult Then
                If winProps.CFNotSet_IsHingedOnRightSL Then
                    winProps.CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsHingedOnRightSL = False
                End If
                bResult = winProps.CF_IsHingedOnRightSL
            End If
        End If
        ' First Outswing alternative, which requires IsHingedOnLeftSL instead of the right-hinge
        ' flag.
        If Not bResult Then
            bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.QuestionValue, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.UnitType, "Unit Type", "Swing Orientation")) = "Outswing")
            If bResult Then
                If winProps.CFNotSet_A11I520Csa Then
                    winProps.CF_A11I520Csa = CustomCondition("A11I520Csa", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I520Csa = False
                End If
                bResult = winProps.CF_A11I520Csa
            End If
            If bResult Then
                If winProps.CFNotSet_A11I521Csl Then
                    winProps.CF_A11I521Csl = CustomCondition("A11I521Csl", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I521Csl = False
                End If
                bResult = winProps.CF_A11I521Csl
            End If
            If bResult Then
                If winProps.CFNotSet_A11I521Cac Then
                    winProps.CF_A11I521Cac = CustomCondition("A11I521Cac", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I521Cac = False
                End If
                bResult = winProps.CF_A11I521Cac
            End If
            If bResult Then
                If winProps.CFNotSet_IsHingedOnLeftSL Then
                    winProps.CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsHingedOnLeftSL = False
                End If
                bResult = winProps.CF_IsHingedOnLeftSL
            End If
        End If
        ' Last Outswing alternative with the swapped 520/521 pairing; if it also fails, bResult
        ' stays False and rule 3 does nothing.
        If Not bResult Then
            bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.QuestionValue, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.UnitType, "Unit Type", "Swing Orientation")) = "Outswing")
            If bResult Then
                If winProps.CFNotSet_A11I521Csa Then
                    winProps.CF_A11I521Csa = CustomCondition("A11I521Csa", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I521Csa = False
                End If
                bResult = winProps.CF_A11I521Csa
            End If
            If bResult Then
                If winProps.CFNotSet_A11I521Csl Then
                    winProps.CF_A11I521Csl = CustomCondition("A11I521Csl", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I521Csl = False
                End If
                bResult = winProps.CF_A11I521Csl
            End If
            If bResult Then
                If winProps.CFNotSet_A11I520Cac Then
                    winProps.CF_A11I520Cac = CustomCondition("A11I520Cac", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I520Cac = False
                End If
                bResult = winProps.CF_A11I520Cac
            End If
            If bResult Then
                If winProps.CFNotSet_IsHingedOnLeftSL Then
                    winProps.CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsHingedOnLeftSL = False
                End If
                bResult = winProps.CF_IsHingedOnLeftSL
            End If
        End If
        ' Adds 0.125 under rule number 64694, which also matches the number set on oRule above.
        ' For example, with rc at 30 after rules 1 and 2, rc becomes 30.125 before SingleToString
        ' formats it.
        If bResult Then
            sValue = "0.125"

            If FormatAsSingle(rc, fResult) = True Then
                If FormatAsSingle(sValue, fValue) = True Then
                    fResult = fResult + fValue
                    rc = SingleToString(fResult)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "64694", "add to")
            End If

            'add history entry
            Me.AddHistoryLogEntryStandardValueRule(64694, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Addto, BomHistoryTargets.LengthAdditionalValue, "0.125")
        End If
        '*** RULE 4 - .125 - SV - 64695 - Static value ***
        If winProps.CFNotSet_A11I521Csa Then
            winProps.CF_A11I521Csa = CustomCondition("A11I521Csa", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I521Csa = False
        End If
        ' Rule 4 fires on (A11I521Csa and not A11I521Csl) or (not A11I521Csl and A11I521Cac) or
        ' A11I521Cdr. The Csl test appears negated in both of the first two clauses and is cached,
        ' so CustomCondition runs for it at most once.
        bResult = winProps.CF_A11I521Csa
        If bResult Then
            If winProps.CFNotSet_A11I521Csl Then
                winProps.CF_A11I521Csl = CustomCondition("A11I521Csl", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Csl = False
            End If
            bResult = Not winProps.CF_A11I521Csl
        End If
        If Not bResult Then
            If winProps.CFNotSet_A11I521Csl Then
                winProps.CF_A11I521Csl = CustomCondition("A11I521Csl", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Csl = False
            End If
            bResult = Not winProps.CF_A11I521Csl
            If bResult Then
                If winProps.CFNotSet_A11I521Cac Then
                    winProps.CF_A11I521Cac = CustomCondition("A11I521Cac", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I521Cac = False
                End If
                bResult = winProps.CF_A11I521Cac
            End If
        End If
        ' A11I521Cdr alone is enough for rule 4, whatever the Csl, Csa and Cac flags hold.
        If Not bResult Then
            If winProps.CFNotSet_A11I521Cdr Then
                winProps.CF_A11I521Cdr = CustomCondition("A11I521Cdr", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Cdr = False
            End If
            bResult = winProps.CF_A11I521Cdr
        End If
        ' Because rules 2 and 4 are separate, both can add .125. For example, with rc "24",
        ' A11I521Cac true, A11I521Csl false, and both Csa flags false, rules 1 and 3 skip, rule 2
        ' gives 24.125 and rule 4 gives 24.25.
        If bResult Then
            sValue = ".125"

            If FormatAsSingle(rc, fResult) = True Then
                If FormatAsSingle(sValue, fValue) = True Then
                    fResult = fResult + fValue
                    rc = SingleToString(fResult)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "64695", "add to")
            End If

            'add history entry
            Me.AddHistoryLogEntryStandardValueRule(64695, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Addto, BomHistoryTargets.LengthAdditionalValue, ".125")
        End If
        '*** RULE 5 - .616 - SV - 64696 - Static value ***
        If winProps.CFNotSet_A11I517C4 Then
            winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I517C4 = False
        End If
        ' Rule 5 requires A11I517C4 true, A11I482Cas false and ICAP482 true; any failure stops the
        ' chain early, leaving later flags unevaluated.
        bResult = winProps.CF_A11I517C4
        If bResult Then
            If winProps.CFNotSet_A11I482Cas Then
                winProps.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I482Cas = False
            End If
            bResult = Not winProps.CF_A11I482Cas
        End If
        If bResult Then
            If winProps.CFNotSet_ICAP482 Then
                winProps.CF_ICAP482 = CustomCondition("ICAP482", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_ICAP482 = False
            End If
            bResult = winProps.CF_ICAP482
        End If
        If bResult Then
            sValue = ".616"

            If FormatAsSingle(rc, fResult) = True Then
                If FormatAsSingle(sValue, fValue) = True Then
                    ' Subtracting rules use the same parse and replace fallbacks as the adding
                    ' ones, but their error text uses "subtract from" and their history entries
                    ' use Subtractfrom.
                    fResult = fResult - fValue
                    rc = SingleToString(fResult)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "64696", "subtract from")
            End If

            'add history entry
            Me.AddHistoryLogEntryStandardValueRule(64696, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtractfrom, BomHistoryTargets.LengthAdditionalValue, ".616")
        End If
        '*** RULE 6 - .522 - SV - 64697 - Static value ***
        If winProps.CFNotSet_A11I517C3 Then
            winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I517C3 = False
        End If
        ' Rule 6 depends only on A11I517C3 and takes .522 off whatever earlier rules left, even if
        ' rule 5 has already subtracted .616.
        bResult = winProps.CF_A11I517C3
        If bResult Then
            sValue = ".522"

            If FormatAsSingle(rc, fResult) = True Then
                If FormatAsSingle(sValue, fValue) = True Then
                    fResult = fResult - fValue
                    rc = SingleToString(fResult)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "64697", "subtract from")
            End If

            'add history entry
            Me.AddHistoryLogEntryStandardValueRule(64697, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtractfrom, BomHistoryTargets.LengthAdditionalValue, ".522")
        End If

        ' Returns the accumulated text, which may be a number, an operand that failed to parse, or
        ' an error message.
        Return (rc)
    End Function

    ''' <summary>
    ''' Runs two rules on rc: a custom branch that hands the value to R64712, then a conditional
    ''' .0625 subtraction.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case726_R64711(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
        ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV726, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sValue As String = String.Empty
        Dim fResult As Single = 0
        Dim fValue As Single = 0
        Dim bResult As Boolean

        '*** RULE 1 - Custom - R64712 ***
        If winProps.CFNotSet_A11I517C3 Then
            winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I517C3 = False
        End If
        ' Rule 1 fires on (A11I517C3 and A11I482Cfx and ICAP482) or (A11I517C4 and A11I483Cfx and
        ' ICAP483); each C3 or C4 group is tested only against its own 482 or 483 flags.
        bResult = winProps.CF_A11I517C3
        If bResult Then
            If winProps.CFNotSet_A11I482Cfx Then
                winProps.CF_A11I482Cfx = CustomCondition("A11I482Cfx", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I482Cfx = False
            End If
            bResult = winProps.CF_A11I482Cfx
        End If
        If bResult Then
            If winProps.CFNotSet_ICAP482 Then
                winProps.CF_ICAP482 = CustomCondition("ICAP482", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_ICAP482 = False
            End If
            bResult = winProps.CF_ICAP482
        End If
        If Not bResult Then
            If winProps.CFNotSet_A11I517C4 Then
                winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I517C4 = False
            End If
            bResult = winProps.CF_A11I517C4
            If bResult Then
                If winProps.CFNotSet_A11I483Cfx Then
                    winProps.CF_A11I483Cfx = CustomCondition("A11I483Cfx", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I483Cfx = False
                End If
                bResult = winProps.CF_A11I483Cfx
            End If
            If bResult Then
                If winProps.CFNotSet_ICAP483 Then
                    winProps.CF_ICAP483 = CustomCondition("ICAP483", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_ICAP483 = False
                End If
                bResult = winProps.CF_ICAP483
            End If
        End If
        ' When the custom branch fires, rc is replaced by R64712's result, and rule 2 then works
        ' on that value.
        If bResult Then
            'call custom rule function
            rc = GetWindowInstructionValue_Case726_R64712(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        '*** RULE 2 - .0625 - SV - 64707 - Static value ***
        If winProps.CFNotSet_A11I517C3 Then
            winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I517C3 = False
        End If
        ' Rule 2 checks five alternatives in sequence. With only A11I517C3 set, it fires if
        ' ICAP483 or A11I483Cfx holds. With only A11I517C4 set, it fires unless ICAP482 and
        ' A11I482Cfx are both true. With neither set, it always fires.
        bResult = winProps.CF_A11I517C3
        If bResult Then
            If winProps.CFNotSet_ICAP483 Then
                winProps.CF_ICAP483 = CustomCondition("ICAP483", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_ICAP483 = False
            End If
            bResult = winProps.CF_ICAP483
        End If
        If Not bResult Then
            If winProps.CFNotSet_A11I517C3 Then
                winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I517C3 = False
            End If
            bResult = winProps.CF_A11I517C3
            If bResult Then
                If winProps.CFNotSet_A11I483Cfx Then
                    winProps.CF_A11I483Cfx = CustomCondition("A11I483Cfx", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I483Cfx = False
                End If
                bResult = winProps.CF_A11I483Cfx
            End If
        End If
        If Not bResult Then
            If winProps.CFNotSet_A11I517C4 Then
                winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I517C4 = False
            End If
            bResult = winProps.CF_A11I517C4
            If bResult Then
                If winProps.CFNotSet_ICAP482 Then
                    winProps.CF_ICAP482 = CustomCondition("ICAP482", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_ICAP482 = False
                End If
                bResult = Not winProps.CF_ICAP482
            End If
        End If
        If Not bResult Then
            If winProps.CFNotSet_A11I517C4 Then
                winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I517C4 = False
            End If
            bResult = winProps.CF_A11I517C4
            If bResult Then
                If winProps.CFNotSet_A11I482Cfx Then
                    winProps.CF_A11I482Cfx = CustomCondition("A11I482Cfx", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I482Cfx = False
                End If
                bResult = Not winProps.CF_A11I482Cfx
            End If
        End If
        ' Final alternative: neither A11I517C3 nor A11I517C4 holds. The repeated C3 and C4 lookups
        ' above hit the cache after their first evaluation.
        If Not bResult Then
            If winProps.CFNotSet_A11I517C3 Then
                winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I517C3 = False
            End If
            bResult = Not winProps.CF_A11I517C3
            If bResult Then
                If winProps.CFNotSet_A11I517C4 Then
                    winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I517C4 = False
                End If
                bResult = Not winProps.CF_A11I517C4
            End If
        End If
        If bResult Then
            sValue = ".0625"

            If FormatAsSingle(rc, fResult) = True Then
                If FormatAsSingle(sValue, fValue) = True Then
                    ' Takes 0.0625 off the parsed value. For example, 36.25 becomes 36.1875.
                    fResult = fResult - fValue
                    rc = SingleToString(fResult)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "64707", "subtract from")
            End If

            'add history entry
            Me.AddHistoryLogEntryStandardValueRule(64707, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtractfrom, BomHistoryTargets.LengthAdditionalValue, ".0625")
        End If

        Return (rc)
    End Function

    ''' <summary>
    ''' Custom rule that always fires and subtracts zero, so the numeric value is unchanged but rc
    ''' passes through the parse and format cycle and a history entry for 64706 is written.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case726_R64712(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
        ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV726, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sValue As String = String.Empty
        Dim fResult As Single = 0
        Dim fValue As Single = 0

        '*** RULE 1 - 0 - SV - 64706 - Static value ***
        If (True) = True Then
            ' Because the operand is "0", a numeric rc comes back as SingleToString of the same
            ' number, for example 24 stays 24. An unparseable non-empty rc is left untouched.
            sValue = "0"

            If FormatAsSingle(rc, fResult) = True Then
                If FormatAsSingle(sValue, fValue) = True Then
                    fResult = fResult - fValue
                    rc = SingleToString(fResult)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                ' An empty rc that FormatAsSingle rejects is the one input this rule turns into
                ' different text: the error message for 64706.
                rc = String.Format(m_sError, "64706", "subtract from")
            End If

            'add history entry
            Me.AddHistoryLogEntryStandardValueRule(64706, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtractfrom, BomHistoryTargets.LengthAdditionalValue, "0")
        End If

        Return (rc)
    End Function

    ''' <summary>
    ''' Builds its own evaluation context from the source window and starts rc empty. It then
    ''' applies a conditional custom rule (R64722) and a multiply-by-1 that snaps the result to a
    ''' 0.0625 step.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case727(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'declare required variables
        Dim rc As String = String.Empty
        Dim oSourceWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        ' The wrapping and grille application are read from the window so the rule object can be
        ' given all three before any rule runs.
        oWrapping = oSourceWindow.ParentWrapping
        oGrilleApp = oSourceWindow.Grilleapp

        'create and initialize rule object
        Dim oRule As New BOMRule
        ' oRule carries the window, wrapping and grille application through CSRuleVariableValue
        ' and the custom rule function.
        oRule.Window = oSourceWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sValue As String = String.Empty
        Dim fResult As Single = 0
        Dim fValue As Single = 0
        Dim bResult As Boolean

        ' This winProps is new for each call, so condition and question caching here lasts only
        ' for this method and the functions it calls.
        Dim winProps As New WindowInfo_WNAIV727(oSourceWindow)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        'set main rule properties
        oRule.SetMainProperties(64722, 0, 0, 0, 0, 0)

        '*** RULE 1 - Custom - R64722 ***
        bResult = (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.QuestionValue, winProps.QV2_UnitType_MullingConstructionMethodAnswer, RuleSections.UnitType, "Unit Type", "Mulling Construction Method")) <> "Box to Box - Modular")
        ' R64722 runs for any Mulling Construction Method answer other than "Box to Box -
        ' Modular". Otherwise rc stays empty for rule 2.
        If (bResult) = True Then
            'call custom rule function
            rc = GetWindowInstructionValue_Case727_R64722(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        '*** RULE 2 - 1 - SV - 64746 - Standard shape subtype width height and add length ***
        bResult = True
        ' Rule 2 always fires, so the result is always normalised, or turned into an error text
        ' when rc is still empty and FormatAsSingle rejects it.
        If (bResult) = True Then
            sValue = "1"

            If FormatAsSingle(rc, fResult) = True Then
                If FormatAsSingle(sValue, fValue) = True Then
                    fResult = fResult * fValue
                    ' Multiplying by 1 keeps the value, so this rule's numeric effect is rounding
                    ' fResult to a multiple of 0.0625 in the direction chosen by
                    ' RoundingDirections.UpOrDown.
                    fResult = Round(fResult, 0.0625F, RoundingDirections.UpOrDown)
                    rc = SingleToString(fResult)
                Else
                    rc = sValue
                End If
            ElseIf rc.Length = 0 Then
                ' The message names rule 64746 with "multiply by", matching the Multiplyby action
                ' in the history entry below.
                rc = String.Format(m_sError, "64746", "multiply by")
            End If

            'add history entry
            Me.AddHistoryLogEntryStandardValueRule(64746, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Multiplyby, BomHistoryTargets.LengthAdditionalValue, "1")
        End If

        ' The result is either the rounded numeric text, an operand that failed to parse, or an
        ' error message; no exception is raised for bad input here.
        Return (rc)
    End Function

End Class
