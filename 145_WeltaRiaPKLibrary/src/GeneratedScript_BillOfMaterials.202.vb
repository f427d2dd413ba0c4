' Computes single-letter instruction values for window assemblies in cases 718, 719 and 720 by
' walking a tree of nested rule functions; the branches shown assign either "S" or "F". Each Case
' entry method builds a BOMRule bound to the window, its parent wrapping and its grille app, plus
' a winProps object and lookup attributes, and passes them all down to the R-numbered helpers.
' Helpers take the running result rc ByVal and return it, so each caller must assign the return
' value back to rc, and a later branch that fires overwrites an earlier one. Custom conditions are
' evaluated lazily and cached on winProps through paired CF_ and CFNotSet_ members. Every
' assignment is recorded with AddHistoryLogEntryStandardValueRule under its own rule number.
Option Strict Off
Option Explicit On

Imports WeltaRia.PKLibrary.NonCS_BillOfMaterials
Imports ZALDETIA.DataAccessInterface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Window Logic"

#Region "Window Instruction Breakouts"
    ''' <summary>
    ''' Chooses between two sub-rules on the Direct Set Sidelite Options answer. An answer of "1/2
    ''' Lite", "3/4 Lite", "53", "64" or "Other" goes to R62859, and any other answer goes to
    ''' R62861. The second test is the exact negation of the first, so exactly one helper runs as
    ''' long as CSRuleVariableValue gives the same value on each of its repeated calls. If neither
    ''' branch assigns, the incoming rc is returned unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case718_R62858(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String _
                               , ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV718, ByVal oAttributes As BOMLookupRoutineAttributes _
                               ) As String

        ' The shared rule object is stamped with 62859 just before the lookups that decide whether
        ' R62859 runs. It is stamped again with 62861 before the opposite test, so each group of
        ' lookups is made with the matching number in place.
        oRule.SetMainProperties(62859, 0, 0, 0, 0, 0)
        ' OrElse stops at the first match, so the answer is fetched between one and five times.
        ' For "3/4 Lite" the second comparison is true and the other three are skipped. Each
        ' comparison builds a new RuleVariable that names the question and its "Unit Type" and
        ' "Direct Set Sidelite Options" labels.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.VariableTypeQuestion _
                                                , winProps.QV2_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Window, "Unit Type" _
                                                , "Direct Set Sidelite Options")) = "1/2 Lite") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DirectSetSideliteOptionsAnswer" _
                                                , RuleVariableTypes.VariableTypeQuestion, winProps.QV2_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Window, "Unit Type" _
                                                , "Direct Set Sidelite Options")) = "3/4 Lite") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DirectSetSideliteOptionsAnswer" _
                                                , RuleVariableTypes.VariableTypeQuestion, winProps.QV2_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Window, "Unit Type" _
                                                , "Direct Set Sidelite Options")) = "53") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DirectSetSideliteOptionsAnswer" _
                                                , RuleVariableTypes.VariableTypeQuestion, winProps.QV2_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Window, "Unit Type" _
                                                , "Direct Set Sidelite Options")) = "64") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DirectSetSideliteOptionsAnswer" _
                                                , RuleVariableTypes.VariableTypeQuestion, winProps.QV2_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Window, "Unit Type" _
                                                , "Direct Set Sidelite Options")) = "Other") Then
            ' R62859 returns the new value. Because rc is a ByVal String, assigning the return
            ' value back is the only way that value reaches this method's result.
            rc = GetWindowInstructionValue_Case718_R62859(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes _
                               )
        End If
        oRule.SetMainProperties(62861, 0, 0, 0, 0, 0)
        ' This is the list above in negated form, joined with AndAlso, and it is true only when
        ' the answer matches none of the five values. For "3/4 Lite" the second comparison is
        ' false, evaluation stops and R62861 is skipped, so the "S" that R62859 set stays in rc.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.VariableTypeQuestion _
                                                , winProps.QV2_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Window, "Unit Type" _
                                                , "Direct Set Sidelite Options")) <> "1/2 Lite") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DirectSetSideliteOptionsAnswer" _
                                                , RuleVariableTypes.VariableTypeQuestion, winProps.QV2_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Window, "Unit Type" _
                                                , "Direct Set Sidelite Options")) <> "3/4 Lite") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DirectSetSideliteOptionsAnswer" _
                                                , RuleVariableTypes.VariableTypeQuestion, winProps.QV2_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Window, "Unit Type" _
                                                , "Direct Set Sidelite Options")) <> "53") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DirectSetSideliteOptionsAnswer" _
                                                , RuleVariableTypes.VariableTypeQuestion, winProps.QV2_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Window, "Unit Type" _
                                                , "Direct Set Sidelite Options")) <> "64") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DirectSetSideliteOptionsAnswer" _
                                                , RuleVariableTypes.VariableTypeQuestion, winProps.QV2_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Window, "Unit Type" _
                                                , "Direct Set Sidelite Options")) <> "Other") Then
            rc = GetWindowInstructionValue_Case718_R62861(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes _
                               )
        End If
        Return rc
    End Function
    ''' <summary>
    ''' A leaf rule that always sets rc to "S", because the If True body always runs. The history
    ''' entry is filed under 62856, not under this method's own number, so a search of the log for
    ''' this outcome must look for 62856.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case718_R62859(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String _
                               , ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV718, ByVal oAttributes As BOMLookupRoutineAttributes _
                               ) As String

        Dim cv As String = String.Empty
        If True Then
            cv = "S"
            ' cv holds the value and rc takes it. The same literal appears again as the last
            ' argument of the history entry, so changing the assigned value means changing both
            ' places.
            rc = cv
            AddHistoryLogEntryStandardValueRule(62856, rc, AssemblyID _
                               , InstructionID, -1, -1, BomHistoryActions.AssignStandardValue, BomHistoryTargets.UI, "S")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Chooses between "S" and "F" from two cached custom conditions. The result is "S" when the
    ''' window has a custom right sidelite and that sidelite is a cut slab, and "F" otherwise. The
    ''' two tests below are exact complements over cached values, so exactly one assignment happens
    ''' and the incoming rc is never returned as is.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case718_R62861(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String _
                               , ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV718, ByVal oAttributes As BOMLookupRoutineAttributes _
                               ) As String

        Dim cv As String = String.Empty
        Dim bCondition As Boolean
        ' Lazy cache: CustomCondition is called only while the CFNotSet_ flag is still True. The
        ' flag is then cleared, so any later check on this winProps reuses
        ' CF_HasCustomRightSidelite instead of evaluating the condition again.
        If winProps.CFNotSet_HasCustomRightSidelite Then
            winProps.CF_HasCustomRightSidelite = CustomCondition("HasCustomRightSidelite", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_HasCustomRightSidelite = False
        End If
        If winProps.CF_HasCustomRightSidelite Then
            ' IsSideliteCutSlab is evaluated only when the custom right sidelite condition holds,
            ' so a window without one never triggers that lookup here.
            If winProps.CFNotSet_IsSideliteCutSlab Then
                winProps.CF_IsSideliteCutSlab = CustomCondition("IsSideliteCutSlab", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsSideliteCutSlab = False
            End If
            If winProps.CF_IsSideliteCutSlab Then
                cv = "S"
                rc = cv
                AddHistoryLogEntryStandardValueRule(62860, rc, AssemblyID _
                                   , InstructionID, -1, -1, BomHistoryActions.AssignStandardValue, BomHistoryTargets.UI, "S")
            End If
        End If
        ' The block above has already cleared the flag, so this check finds it False and reuses
        ' the cached value. The guard only matters if this test runs without the first one.
        If winProps.CFNotSet_HasCustomRightSidelite Then
            winProps.CF_HasCustomRightSidelite = CustomCondition("HasCustomRightSidelite", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_HasCustomRightSidelite = False
        End If
        ' bCondition starts as "no custom right sidelite". If that is False, the cut-slab test
        ' replaces it, which gives "not A, or A and not B". For example, custom sidelite True and
        ' cut slab False gives bCondition True and rc "F". When both are True, bCondition is False
        ' and the "S" set above stays.
        bCondition = (winProps.CF_HasCustomRightSidelite = False)
        If Not bCondition Then
            If winProps.CFNotSet_IsSideliteCutSlab Then
                winProps.CF_IsSideliteCutSlab = CustomCondition("IsSideliteCutSlab", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsSideliteCutSlab = False
            End If
            bCondition = (winProps.CF_IsSideliteCutSlab = False)
        End If
        If bCondition Then
            cv = "F"
            rc = cv
            AddHistoryLogEntryStandardValueRule(62862, rc, AssemblyID _
                               , InstructionID, -1, -1, BomHistoryActions.AssignStandardValue, BomHistoryTargets.UI, "F")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Entry point for case 719, which builds the rule context and then applies two top-level rules
    ''' in turn. The first rule sends the window to R62866 when A11I517C3 holds, or when A11I517C4
    ''' holds together with any of A11I481Cas, A11I482Cas or A11I483Cas. The second rule sets "F",
    ''' logged as 62873, when neither A11I517C3 nor A11I517C4 holds, or when A11I517C4 holds and
    ''' none of the three Cas conditions does. With stable lookups, every combination ends in an
    ''' assignment.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case719(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim lCaseVariableAsWindow As AWindow = SourceWindow
        Dim ParentWrapping As MIREVELWrapping = Nothing
        Dim lGrilleApp As AGrilleApp = Nothing
        ' The parent wrapping and the grille app are read from the window and attached to oRule
        ' together with the window itself. The same rule object is then handed to every helper
        ' called below.
        ParentWrapping = lCaseVariableAsWindow.ParentWrapping
        lGrilleApp = lCaseVariableAsWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = lCaseVariableAsWindow
        oRule.Wrapping = ParentWrapping
        oRule.GrilleApp = lGrilleApp
        Dim cv As String = String.Empty
        Dim rc As String = String.Empty
        Dim bCondition As Boolean
        ' winProps and oAttributes are created once per call and passed to every helper, which
        ' reads and fills the cached conditions on winProps.
        Dim winProps As WindowInfo_WNAIV719 = New WindowInfo_WNAIV719(lCaseVariableAsWindow)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' Builds the first rule's test as an OR chain. A11I517C3 alone is enough; otherwise each
        ' Cas condition is tried in turn, and when one holds, A11I517C4 decides. Example: C3
        ' False, 481Cas False, 482Cas True and C4 True give bCondition True, so R62866 runs. With
        ' C4 False the chain falls through to 483Cas.
        If winProps.CFNotSet_A11I517C3 Then
            winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I517C3 = False
        End If
        bCondition = winProps.CF_A11I517C3
        If Not bCondition Then
            If winProps.CFNotSet_A11I481Cas Then
                winProps.CF_A11I481Cas = CustomCondition("A11I481Cas", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I481Cas = False
            End If
            bCondition = winProps.CF_A11I481Cas
            If bCondition Then
                ' A11I517C4 is cached when it is first evaluated here, so the repeated checks in
                ' the next two blocks and in the second rule reuse the same value.
                If winProps.CFNotSet_A11I517C4 Then
                    winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I517C4 = False
                End If
                bCondition = winProps.CF_A11I517C4
            End If
        End If
        If Not bCondition Then
            If winProps.CFNotSet_A11I482Cas Then
                winProps.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I482Cas = False
            End If
            bCondition = winProps.CF_A11I482Cas
            If bCondition Then
                If winProps.CFNotSet_A11I517C4 Then
                    winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I517C4 = False
                End If
                bCondition = winProps.CF_A11I517C4
            End If
        End If
        If Not bCondition Then
            If winProps.CFNotSet_A11I483Cas Then
                winProps.CF_A11I483Cas = CustomCondition("A11I483Cas", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I483Cas = False
            End If
            bCondition = winProps.CF_A11I483Cas
            If bCondition Then
                If winProps.CFNotSet_A11I517C4 Then
                    winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I517C4 = False
                End If
                bCondition = winProps.CF_A11I517C4
            End If
        End If
        If bCondition Then
            rc = GetWindowInstructionValue_Case719_R62866(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' The second rule is tested on its own, not as an else of the first, so when it fires its
        ' result overwrites whatever rc already holds.
        If winProps.CFNotSet_A11I517C3 Then
            winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I517C3 = False
        End If
        ' The first part is true when neither A11I517C3 nor A11I517C4 holds. If it fails, the code
        ' below recomputes bCondition as "A11I517C4 and none of the three Cas conditions".
        bCondition = (winProps.CF_A11I517C3 = False)
        If bCondition Then
            If winProps.CFNotSet_A11I517C4 Then
                winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I517C4 = False
            End If
            bCondition = (winProps.CF_A11I517C4 = False)
        End If
        ' When A11I517C3 and A11I517C4 both hold and no Cas condition does, the first rule has
        ' already run R62866 and this branch also ends True, so the "F" below replaces what R62866
        ' returned. Here 482Cas is checked before 481Cas; this only changes which uncached
        ' conditions get computed first.
        If Not bCondition Then
            If winProps.CFNotSet_A11I517C4 Then
                winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I517C4 = False
            End If
            bCondition = winProps.CF_A11I517C4
            If bCondition Then
                If winProps.CFNotSet_A11I482Cas Then
                    winProps.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I482Cas = False
                End If
                bCondition = (winProps.CF_A11I482Cas = False)
            End If
            If bCondition Then
                If winProps.CFNotSet_A11I481Cas Then
                    winProps.CF_A11I481Cas = CustomCondition("A11I481Cas", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I481Cas = False
                End If
                bCondition = (winProps.CF_A11I481Cas = False)
            End If
            If bCondition Then
                If winProps.CFNotSet_A11I483Cas Then
                    winProps.CF_A11I483Cas = CustomCondition("A11I483Cas", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I483Cas = False
                End If
                bCondition = (winProps.CF_A11I483Cas = False)
            End If
        End If
        If bCondition Then
            cv = "F"
            rc = cv
            AddHistoryLogEntryStandardValueRule(62873, rc, AssemblyID _
                               , InstructionID, -1, -1, BomHistoryActions.AssignStandardValue, BomHistoryTargets.UI, "F")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Splits on the right sidelite condition. With a right sidelite the result comes from R62867;
    ''' without one, rc becomes "F", logged as 62872. The condition is cached before the first test,
    ''' so both tests see the same value and exactly one branch runs.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case719_R62866(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String _
                               , ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV719, ByVal oAttributes As BOMLookupRoutineAttributes _
                               ) As String

        Dim cv As String = String.Empty
        If winProps.CFNotSet_HasRightSidelite Then
            winProps.CF_HasRightSidelite = CustomCondition("HasRightSidelite", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_HasRightSidelite = False
        End If
        If winProps.CF_HasRightSidelite Then
            rc = GetWindowInstructionValue_Case719_R62867(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes _
                               )
        End If
        If winProps.CFNotSet_HasRightSidelite Then
            winProps.CF_HasRightSidelite = CustomCondition("HasRightSidelite", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_HasRightSidelite = False
        End If
        If winProps.CF_HasRightSidelite = False Then
            cv = "F"
            rc = cv
            AddHistoryLogEntryStandardValueRule(62872, rc, AssemblyID _
                               , InstructionID, -1, -1, BomHistoryActions.AssignStandardValue, BomHistoryTargets.UI, "F")
        End If
        Return rc
    End Function
    Private Function GetWindowInstructionValue_Case719_R62867(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String _
                               , ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV719, ByVal oAttributes As BOMLookupRoutineAttributes _
                               ) As String

        ' Uses the same answer split as R62858, with the rule stamped 62868 for the inclusion test
        ' and 62870 for the exclusion test. It branches to R62868, which gives "S", or to R62870,
        ' which runs the cut-slab test.
        oRule.SetMainProperties(62868, 0, 0, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.VariableTypeQuestion _
                                                , winProps.QV2_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Window, "Unit Type" _
                                                , "Direct Set Sidelite Options")) = "1/2 Lite") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DirectSetSideliteOptionsAnswer" _
                                                , RuleVariableTypes.VariableTypeQuestion, winProps.QV2_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Window, "Unit Type" _
                                                , "Direct Set Sidelite Options")) = "3/4 Lite") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DirectSetSideliteOptionsAnswer" _
                                                , RuleVariableTypes.VariableTypeQuestion, winProps.QV2_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Window, "Unit Type" _
                                                , "Direct Set Sidelite Options")) = "53") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DirectSetSideliteOptionsAnswer" _
                                                , RuleVariableTypes.VariableTypeQuestion, winProps.QV2_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Window, "Unit Type" _
                                                , "Direct Set Sidelite Options")) = "64") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DirectSetSideliteOptionsAnswer" _
                                                , RuleVariableTypes.VariableTypeQuestion, winProps.QV2_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Window, "Unit Type" _
                                                , "Direct Set Sidelite Options")) = "Other") Then
            rc = GetWindowInstructionValue_Case719_R62868(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes _
                               )
        End If
        oRule.SetMainProperties(62870, 0, 0, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.VariableTypeQuestion _
                                                , winProps.QV2_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Window, "Unit Type" _
                                                , "Direct Set Sidelite Options")) <> "1/2 Lite") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DirectSetSideliteOptionsAnswer" _
                                                , RuleVariableTypes.VariableTypeQuestion, winProps.QV2_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Window, "Unit Type" _
                                                , "Direct Set Sidelite Options")) <> "3/4 Lite") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DirectSetSideliteOptionsAnswer" _
                                                , RuleVariableTypes.VariableTypeQuestion, winProps.QV2_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Window, "Unit Type" _
                                                , "Direct Set Sidelite Options")) <> "53") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DirectSetSideliteOptionsAnswer" _
                                                , RuleVariableTypes.VariableTypeQuestion, winProps.QV2_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Window, "Unit Type" _
                                                , "Direct Set Sidelite Options")) <> "64") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DirectSetSideliteOptionsAnswer" _
                                                , RuleVariableTypes.VariableTypeQuestion, winProps.QV2_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Window, "Unit Type" _
                                                , "Direct Set Sidelite Options")) <> "Other") Then
            rc = GetWindowInstructionValue_Case719_R62870(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes _
                               )
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Always returns "S", and the history entry uses 62865.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case719_R62868(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String _
                               , ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV719, ByVal oAttributes As BOMLookupRoutineAttributes _
                               ) As String

        Dim cv As String = String.Empty
        If True Then
            cv = "S"
            rc = cv
            AddHistoryLogEntryStandardValueRule(62865, rc, AssemblyID _
                               , InstructionID, -1, -1, BomHistoryActions.AssignStandardValue, BomHistoryTargets.UI, "S")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Follows the same logic as R62861, logging 62869 for "S" and 62871 for "F". The result is "S"
    ''' only when both the custom right sidelite and the cut slab conditions hold, and "F" for every
    ''' other combination.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case719_R62870(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String _
                               , ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV719, ByVal oAttributes As BOMLookupRoutineAttributes _
                               ) As String

        Dim cv As String = String.Empty
        Dim bCondition As Boolean
        If winProps.CFNotSet_HasCustomRightSidelite Then
            winProps.CF_HasCustomRightSidelite = CustomCondition("HasCustomRightSidelite", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_HasCustomRightSidelite = False
        End If
        If winProps.CF_HasCustomRightSidelite Then
            If winProps.CFNotSet_IsSideliteCutSlab Then
                winProps.CF_IsSideliteCutSlab = CustomCondition("IsSideliteCutSlab", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsSideliteCutSlab = False
            End If
            If winProps.CF_IsSideliteCutSlab Then
                cv = "S"
                rc = cv
                AddHistoryLogEntryStandardValueRule(62869, rc, AssemblyID _
                                   , InstructionID, -1, -1, BomHistoryActions.AssignStandardValue, BomHistoryTargets.UI, "S")
            End If
        End If
        If winProps.CFNotSet_HasCustomRightSidelite Then
            winProps.CF_HasCustomRightSidelite = CustomCondition("HasCustomRightSidelite", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_HasCustomRightSidelite = False
        End If
        ' Example: custom right sidelite False makes bCondition True at once, and
        ' IsSideliteCutSlab is never evaluated on this path.
        bCondition = (winProps.CF_HasCustomRightSidelite = False)
        If Not bCondition Then
            If winProps.CFNotSet_IsSideliteCutSlab Then
                winProps.CF_IsSideliteCutSlab = CustomCondition("IsSideliteCutSlab", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsSideliteCutSlab = False
            End If
            bCondition = (winProps.CF_IsSideliteCutSlab = False)
        End If
        If bCondition Then
            cv = "F"
            rc = cv
            AddHistoryLogEntryStandardValueRule(62871, rc, AssemblyID _
                               , InstructionID, -1, -1, BomHistoryActions.AssignStandardValue, BomHistoryTargets.UI, "F")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Entry point for case 720, with the same context setup as case 719 but a single gate.
    ''' A11I517C4 True sends the window to R62875, and False sets "F", logged as 62882. The
    ''' condition is cached at the first check, so the two tests are complementary and only one
    ''' branch runs.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case720(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim lCaseVariableAsWindow As AWindow = SourceWindow
        Dim ParentWrapping As MIREVELWrapping = Nothing
        Dim lGrilleApp As AGrilleApp = Nothing
        ParentWrapping = lCaseVariableAsWindow.ParentWrapping
        lGrilleApp = lCaseVariableAsWindow.Grilleapp
        Dim oRule As New BOMRule
        oRule.Window = lCaseVariableAsWindow
        oRule.Wrapping = ParentWrapping
        oRule.GrilleApp = lGrilleApp
        Dim cv As String = String.Empty
        Dim rc As String = String.Empty
        Dim winProps As WindowInfo_WNAIV720 = New WindowInfo_WNAIV720(lCaseVariableAsWindow)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If winProps.CFNotSet_A11I517C4 Then
            winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I517C4 = False
        End If
        If winProps.CF_A11I517C4 Then
            rc = GetWindowInstructionValue_Case720_R62875(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        If winProps.CFNotSet_A11I517C4 Then
            winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I517C4 = False
        End If
        If winProps.CF_A11I517C4 = False Then
            cv = "F"
            rc = cv
            AddHistoryLogEntryStandardValueRule(62882, rc, AssemblyID _
                               , InstructionID, -1, -1, BomHistoryActions.AssignStandardValue, BomHistoryTargets.UI, "F")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Mirrors R62866 for case 720. A right sidelite passes the work to R62876, whose return
    ''' becomes rc; no right sidelite sets "F", logged as 62881. The cached flag keeps the two tests
    ''' complementary.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case720_R62875(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String _
                               , ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV720, ByVal oAttributes As BOMLookupRoutineAttributes _
                               ) As String

        Dim cv As String = String.Empty
        If winProps.CFNotSet_HasRightSidelite Then
            winProps.CF_HasRightSidelite = CustomCondition("HasRightSidelite", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_HasRightSidelite = False
        End If
        If winProps.CF_HasRightSidelite Then
            rc = GetWindowInstructionValue_Case720_R62876(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes _
                               )
        End If
        If winProps.CFNotSet_HasRightSidelite Then
            winProps.CF_HasRightSidelite = CustomCondition("HasRightSidelite", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_HasRightSidelite = False
        End If
        If winProps.CF_HasRightSidelite = False Then
            cv = "F"
            rc = cv
            AddHistoryLogEntryStandardValueRule(62881, rc, AssemblyID _
                               , InstructionID, -1, -1, BomHistoryActions.AssignStandardValue, BomHistoryTargets.UI, "F")
        End If
        Return rc
    End Function
#End Region

#End Region

End Class
