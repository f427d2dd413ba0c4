' Works out the value string for window instruction case 439 through a chain of rule methods. Each
' rule may replace the incoming value with "COMP" or append "-MAG", and every change is logged to
' the history. The entry method sends assembly 15 to one rule group and assembly 16 to another,
' which runs up to four sub-rules in a fixed order; each method takes the current value and hands
' back the updated one. Custom conditions are computed lazily and cached on the shared window
' properties object through paired flag and value fields, so a condition computed in one method is
' reused by any later method that reads the same key. After the assembly-specific rules, the entry
' method applies a final product-type and sidelite check that can overwrite the whole result with
' "COMP".
Imports WeltaRia.DataAccessLayer
Imports ZALDETIA.Interfaces

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " WRVALUE "


    ''' <summary>
    ''' Entry point for case 439: takes the value built so far in rc and returns it after the
    ''' assembly-specific rules and the final override. Any AssemblyID other than 15 or 16 skips
    ''' both the sub-rules and the override, so rc comes back unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case439_R57739(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, _
    ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV439, ByVal oAttributes As BOMLookupRoutineAttributes) As String


        Dim sTempResultHolder As String = String.Empty
        ' Assembly 15 goes through the single rule group in R62096, and its result feeds the
        ' override check below.
        If AssemblyID = 15 Then
            rc = GetWindowInstructionValue_Case439_R62096(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' Assembly 16 goes through R62097, which runs four conditional sub-rules. The two If
        ' blocks can't both fire because AssemblyID holds one value.
        If AssemblyID = 16 Then
            rc = GetWindowInstructionValue_Case439_R62097(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' Sets the rule context on oRule before CSRuleVariableValue reads from it below; 57738 is
        ' also the number this rule's history entry is written under.
        oRule.SetMainProperties(57738, General, 439, 0, 0, 0)
        ' AndAlso binds tighter than OrElse, so this reads as (assembly 15 and Screen Condo and
        ' "PVC Direct Set") or (assembly 16 and the same two tests). The sidelite answer is read
        ' only after the assembly and product type checks pass, so it is read at most once. When
        ' group one fails on the sidelite test, group two stops at its AssemblyID test.
        If (AssemblyID = 15) AndAlso (winProps.iPType = ProductTypes.ScreenCondo) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.String, winProps.QV5_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.General, "Unit Type", "Direct Set Sidelite Options")) = "PVC Direct Set") OrElse (AssemblyID = 16) AndAlso (winProps.iPType = ProductTypes.ScreenCondo) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.String, winProps.QV5_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.General, "Unit Type", "Direct Set Sidelite Options")) = "PVC Direct Set") Then
            sTempResultHolder = "COMP"
            ' This assignment replaces rc outright, so a suffix added by the sub-rules is dropped.
            ' For assembly 15, a Screen Condo unit with "PVC Direct Set" that got "COMP-MAG" back
            ' from R62096 ends with just "COMP".
            rc = sTempResultHolder
            ' Logged as a STANDARDVALUE action because the value is replaced, not extended. The
            ' entry records the new rc together with the literal that was applied.
            AddHistoryLogEntryStandardValueRule(57738, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.STANDARDVALUE, BomHistoryTargets.SingleCopy, "COMP")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Rule group for assembly 15: uses three cached custom conditions and the frame weatherstrip
    ''' answer to decide whether rc becomes "COMP" and whether "-MAG" is then appended. The "-MAG"
    ''' test contains every term of the "COMP" test plus the magnetic weatherstrip check. So "-MAG"
    ''' is only added right after rc was set to "COMP", giving "COMP-MAG", and rc passes through
    ''' untouched when the first test fails.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case439_R62096(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, _
    ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV439, ByVal oAttributes As BOMLookupRoutineAttributes) As String


        Dim sTempResultHolder As String = String.Empty
        ' Lazy cache pattern used throughout: a set CFNotSet flag means the condition hasn't been
        ' computed for this winProps yet. CustomCondition then runs once, its result is stored and
        ' the flag is cleared, and later reads in any method take the stored value. Clearing the
        ' flag after storing is what stops repeated evaluation.
        If winProps.CFNotSet_A11I547Cac Then
            winProps.CF_A11I547Cac = CustomCondition("A11I547Cac", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I547Cac = False
        End If
        Dim bCondition As Boolean = winProps.CF_A11I547Cac
        ' Together with the Not branch below, the first test works out to Clt and (Cac or Csa): it
        ' tries Cac with Clt, and failing that, Clt with Csa. Example: Cac false, Clt true and Csa
        ' true gives true through the second pair.
        If bCondition Then
            If winProps.CFNotSet_A11I547Clt Then
                winProps.CF_A11I547Clt = CustomCondition("A11I547Clt", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I547Clt = False
            End If
            bCondition = winProps.CF_A11I547Clt
        End If
        ' Csa is only computed when the first pair failed and Clt is true, which means Cac was
        ' false. With Cac and Clt both true, its custom condition isn't run here.
        If Not bCondition Then
            If winProps.CFNotSet_A11I547Clt Then
                winProps.CF_A11I547Clt = CustomCondition("A11I547Clt", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I547Clt = False
            End If
            bCondition = winProps.CF_A11I547Clt
            If bCondition Then
                If winProps.CFNotSet_A11I547Csa Then
                    winProps.CF_A11I547Csa = CustomCondition("A11I547Csa", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I547Csa = False
                End If
                bCondition = winProps.CF_A11I547Csa
            End If
        End If
        ' Replaces rc with "COMP" and logs it as a standard value under 57735. When the test
        ' fails, rc keeps whatever the caller passed in.
        If bCondition Then
            sTempResultHolder = "COMP"
            rc = sTempResultHolder
            AddHistoryLogEntryStandardValueRule(57735, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.STANDARDVALUE, BomHistoryTargets.SingleCopy, "COMP")
        End If
        ' Switches oRule to 57737 before the weatherstrip answer is read through
        ' CSRuleVariableValue; this matches the number the "-MAG" history entry uses.
        oRule.SetMainProperties(57737, General, 439, 0, 0, 0)
        ' The weatherstrip test comes first, so the custom conditions are only consulted for a
        ' magnetic weatherstrip. Overall this block evaluates to magnetic and Clt and (Cac or
        ' Csa).
        bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.String, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.General, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip")
        If bCondition Then
            If winProps.CFNotSet_A11I547Cac Then
                winProps.CF_A11I547Cac = CustomCondition("A11I547Cac", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I547Cac = False
            End If
            bCondition = winProps.CF_A11I547Cac
        End If
        If bCondition Then
            If winProps.CFNotSet_A11I547Clt Then
                winProps.CF_A11I547Clt = CustomCondition("A11I547Clt", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I547Clt = False
            End If
            bCondition = winProps.CF_A11I547Clt
        End If
        ' When the first combination fails, the weatherstrip answer is read through
        ' CSRuleVariableValue a second time before Clt with Csa is tried, so that call can run
        ' twice in one pass.
        If Not bCondition Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.String, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.General, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip")
            If bCondition Then
                If winProps.CFNotSet_A11I547Clt Then
                    winProps.CF_A11I547Clt = CustomCondition("A11I547Clt", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I547Clt = False
                End If
                bCondition = winProps.CF_A11I547Clt
            End If
            If bCondition Then
                If winProps.CFNotSet_A11I547Csa Then
                    winProps.CF_A11I547Csa = CustomCondition("A11I547Csa", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I547Csa = False
                End If
                bCondition = winProps.CF_A11I547Csa
            End If
        End If
        ' Appends rather than replaces, and is logged as ADDEND. With rc already "COMP" from the
        ' first block, the result is "COMP-MAG", and the logged rc is the value after appending.
        If bCondition Then
            sTempResultHolder = "-MAG"
            rc += sTempResultHolder
            AddHistoryLogEntryStandardValueRule(57737, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ADDEND, BomHistoryTargets.SingleCopy, "-MAG")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Rule group for assembly 16: checks four custom conditions in order and runs the sub-rule for
    ''' each one that is true, threading rc through so each sub-rule sees the result of those before
    ''' it. Each condition is computed and cached whether or not an earlier one was true, so several
    ''' sub-rules can run in one call.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case439_R62097(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, _
    ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV439, ByVal oAttributes As BOMLookupRoutineAttributes) As String


        If winProps.CFNotSet_A11I517C1 Then
            winProps.CF_A11I517C1 = CustomCondition("A11I517C1", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I517C1 = False
        End If
        ' Passing rc in and taking it back chains the sub-rules. If R62099 returns "COMP-MAG" and
        ' R62101's own "COMP" test then passes, rc is reset to "COMP"; it gets "-MAG" again only
        ' if that sub-rule's magnetic test also passes.
        If winProps.CF_A11I517C1 Then
            rc = GetWindowInstructionValue_Case439_R62099(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        If winProps.CFNotSet_A11I517C2 Then
            winProps.CF_A11I517C2 = CustomCondition("A11I517C2", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I517C2 = False
        End If
        ' Order matters because later sub-rules can overwrite earlier results. A sub-rule whose
        ' "COMP" test fails also fails its "-MAG" test, so the last sub-rule whose "COMP" test
        ' passes decides the final value.
        If winProps.CF_A11I517C2 Then
            rc = GetWindowInstructionValue_Case439_R62101(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        If winProps.CFNotSet_A11I517C3 Then
            winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I517C3 = False
        End If
        If winProps.CF_A11I517C3 Then
            rc = GetWindowInstructionValue_Case439_R62103(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        If winProps.CFNotSet_A11I517C4 Then
            winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I517C4 = False
        End If
        If winProps.CF_A11I517C4 Then
            rc = GetWindowInstructionValue_Case439_R62104(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' If none of the four conditions holds, or none of the called sub-rules' tests pass, rc is
        ' returned as received.
        Return rc
    End Function

    ''' <summary>
    ''' First assembly 16 sub-rule, run when C1 holds. It has the same two-step shape as the
    ''' assembly 15 group but uses Crt in place of Clt: "COMP" needs Crt and (Cac or Csa), and
    ''' "-MAG" also needs a magnetic weatherstrip. It reuses the A11I547 cache fields, so Cac or Csa
    ''' values already computed on this winProps are taken without calling CustomCondition again.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case439_R62099(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, _
    ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV439, ByVal oAttributes As BOMLookupRoutineAttributes) As String


        Dim sTempResultHolder As String = String.Empty
        If winProps.CFNotSet_A11I547Cac Then
            winProps.CF_A11I547Cac = CustomCondition("A11I547Cac", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I547Cac = False
        End If
        Dim bCondition As Boolean = winProps.CF_A11I547Cac
        If bCondition Then
            If winProps.CFNotSet_A11I547Crt Then
                winProps.CF_A11I547Crt = CustomCondition("A11I547Crt", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I547Crt = False
            End If
            bCondition = winProps.CF_A11I547Crt
        End If
        ' With Cac false this branch decides the result: Crt true and Csa true still give "COMP".
        ' With Crt false the result is false and Csa isn't computed.
        If Not bCondition Then
            If winProps.CFNotSet_A11I547Crt Then
                winProps.CF_A11I547Crt = CustomCondition("A11I547Crt", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I547Crt = False
            End If
            bCondition = winProps.CF_A11I547Crt
            If bCondition Then
                If winProps.CFNotSet_A11I547Csa Then
                    winProps.CF_A11I547Csa = CustomCondition("A11I547Csa", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I547Csa = False
                End If
                bCondition = winProps.CF_A11I547Csa
            End If
        End If
        If bCondition Then
            sTempResultHolder = "COMP"
            ' Logged under 62095 as a standard value; the "-MAG" step below uses 62106 and sets
            ' oRule to that number first.
            rc = sTempResultHolder
            AddHistoryLogEntryStandardValueRule(62095, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.STANDARDVALUE, BomHistoryTargets.SingleCopy, "COMP")
        End If
        oRule.SetMainProperties(62106, General, 439, 0, 0, 0)
        bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.String, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.General, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip")
        If bCondition Then
            If winProps.CFNotSet_A11I547Cac Then
                winProps.CF_A11I547Cac = CustomCondition("A11I547Cac", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I547Cac = False
            End If
            bCondition = winProps.CF_A11I547Cac
        End If
        If bCondition Then
            If winProps.CFNotSet_A11I547Crt Then
                winProps.CF_A11I547Crt = CustomCondition("A11I547Crt", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I547Crt = False
            End If
            bCondition = winProps.CF_A11I547Crt
        End If
        ' Second magnetic read, as in the assembly 15 group, so CSRuleVariableValue may run twice
        ' here when the Cac pairing fails.
        If Not bCondition Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.String, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.General, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip")
            If bCondition Then
                If winProps.CFNotSet_A11I547Crt Then
                    winProps.CF_A11I547Crt = CustomCondition("A11I547Crt", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I547Crt = False
                End If
                bCondition = winProps.CF_A11I547Crt
            End If
            If bCondition Then
                If winProps.CFNotSet_A11I547Csa Then
                    winProps.CF_A11I547Csa = CustomCondition("A11I547Csa", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I547Csa = False
                End If
                bCondition = winProps.CF_A11I547Csa
            End If
        End If
        ' Reached only when the "COMP" block above also passed, so the result here is "COMP-MAG".
        If bCondition Then
            sTempResultHolder = "-MAG"
            rc += sTempResultHolder
            AddHistoryLogEntryStandardValueRule(62106, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ADDEND, BomHistoryTargets.SingleCopy, "-MAG")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Second assembly 16 sub-rule, run when C2 holds. It applies the same logic as the first to
    ''' its own A11I548 conditions: "COMP" needs Crt and (Cac or Csa) for that key set, and "-MAG"
    ''' also needs a magnetic weatherstrip. History numbers are 62098 for "COMP" and 62105 for
    ''' "-MAG".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case439_R62101(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, _
    ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV439, ByVal oAttributes As BOMLookupRoutineAttributes) As String


        Dim sTempResultHolder As String = String.Empty
        If winProps.CFNotSet_A11I548Cac Then
            winProps.CF_A11I548Cac = CustomCondition("A11I548Cac", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I548Cac = False
        End If
        Dim bCondition As Boolean = winProps.CF_A11I548Cac
        If bCondition Then
            If winProps.CFNotSet_A11I548Crt Then
                winProps.CF_A11I548Crt = CustomCondition("A11I548Crt", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I548Crt = False
            End If
            bCondition = winProps.CF_A11I548Crt
        End If
        ' Example: Cac true and Crt false fail the first pair. Here Crt is read from the cache
        ' filled just above (false), so bCondition stays false and Csa is never computed.
        If Not bCondition Then
            If winProps.CFNotSet_A11I548Crt Then
                winProps.CF_A11I548Crt = CustomCondition("A11I548Crt", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I548Crt = False
            End If
            bCondition = winProps.CF_A11I548Crt
            If bCondition Then
                If winProps.CFNotSet_A11I548Csa Then
                    winProps.CF_A11I548Csa = CustomCondition("A11I548Csa", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I548Csa = False
                End If
                bCondition = winProps.CF_A11I548Csa
            End If
        End If
        If bCondition Then
            sTempResultHolder = "COMP"
            rc = sTempResultHolder
            AddHistoryLogEntryStandardValueRule(62098, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.STANDARDVALUE, BomHistoryTargets.SingleCopy, "COMP")
        End If
        ' Sets the rule context to 62105, so the weatherstrip read and the ADDEND entry below
        ' carry the same number.
        oRule.SetMainProperties(62105, General, 439, 0, 0, 0)
        bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.String, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.General, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip")
        If bCondition Then
            If winProps.CFNotSet_A11I548Cac Then
                winProps.CF_A11I548Cac = CustomCondition("A11I548Cac", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I548Cac = False
            End If
            bCondition = winProps.CF_A11I548Cac
        End If
        If bCondition Then
            If winProps.CFNotSet_A11I548Crt Then
                winProps.CF_A11I548Crt = CustomCondition("A11I548Crt", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I548Crt = False
            End If
            bCondition = winProps.CF_A11I548Crt
        End If
        If Not bCondition Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.String, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.General, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip")
            If bCondition Then
                If winProps.CFNotSet_A11I548Crt Then
                    winProps.CF_A11I548Crt = CustomCondition("A11I548Crt", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I548Crt = False
                End If
                bCondition = winProps.CF_A11I548Crt
            End If
            If bCondition Then
                If winProps.CFNotSet_A11I548Csa Then
                    winProps.CF_A11I548Csa = CustomCondition("A11I548Csa", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I548Csa = False
                End If
                bCondition = winProps.CF_A11I548Csa
            End If
        End If
        ' The magnetic test includes the "COMP" test's terms, so rc is "COMP" at this point and
        ' becomes "COMP-MAG".
        If bCondition Then
            sTempResultHolder = "-MAG"
            rc += sTempResultHolder
            AddHistoryLogEntryStandardValueRule(62105, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ADDEND, BomHistoryTargets.SingleCopy, "-MAG")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Third assembly 16 sub-rule, run when C3 holds, with the same logic on the A11I549
    ''' conditions. History numbers are 62100 for "COMP" and 62107 for "-MAG". If its "COMP" test
    ''' passes, it replaces whatever earlier sub-rules produced.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case439_R62103(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, _
    ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV439, ByVal oAttributes As BOMLookupRoutineAttributes) As String


        Dim sTempResultHolder As String = String.Empty
        If winProps.CFNotSet_A11I549Cac Then
            winProps.CF_A11I549Cac = CustomCondition("A11I549Cac", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I549Cac = False
        End If
        Dim bCondition As Boolean = winProps.CF_A11I549Cac
        If bCondition Then
            If winProps.CFNotSet_A11I549Crt Then
                winProps.CF_A11I549Crt = CustomCondition("A11I549Crt", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I549Crt = False
            End If
            bCondition = winProps.CF_A11I549Crt
        End If
        If Not bCondition Then
            If winProps.CFNotSet_A11I549Crt Then
                winProps.CF_A11I549Crt = CustomCondition("A11I549Crt", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I549Crt = False
            End If
            bCondition = winProps.CF_A11I549Crt
            If bCondition Then
                If winProps.CFNotSet_A11I549Csa Then
                    winProps.CF_A11I549Csa = CustomCondition("A11I549Csa", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I549Csa = False
                End If
                bCondition = winProps.CF_A11I549Csa
            End If
        End If
        ' When the test fails, rc keeps the value from earlier sub-rules, so a "COMP-MAG" from the
        ' C1 or C2 sub-rule survives.
        If bCondition Then
            sTempResultHolder = "COMP"
            rc = sTempResultHolder
            AddHistoryLogEntryStandardValueRule(62100, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.STANDARDVALUE, BomHistoryTargets.SingleCopy, "COMP")
        End If
        oRule.SetMainProperties(62107, General, 439, 0, 0, 0)
        ' A non-magnetic answer makes this whole second block false without computing any further
        ' custom condition, because both paths test the weatherstrip before reading Cac, Crt or
        ' Csa.
        bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.String, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.General, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip")
        If bCondition Then
            If winProps.CFNotSet_A11I549Cac Then
                winProps.CF_A11I549Cac = CustomCondition("A11I549Cac", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I549Cac = False
            End If
            bCondition = winProps.CF_A11I549Cac
        End If
        If bCondition Then
            If winProps.CFNotSet_A11I549Crt Then
                winProps.CF_A11I549Crt = CustomCondition("A11I549Crt", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I549Crt = False
            End If
            bCondition = winProps.CF_A11I549Crt
        End If
        If Not bCondition Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.String, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.General, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip")
            If bCondition Then
                If winProps.CFNotSet_A11I549Crt Then
                    winProps.CF_A11I549Crt = CustomCondition("A11I549Crt", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I549Crt = False
                End If
                bCondition = winProps.CF_A11I549Crt
            End If
            If bCondition Then
                If winProps.CFNotSet_A11I549Csa Then
                    winProps.CF_A11I549Csa = CustomCondition("A11I549Csa", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I549Csa = False
                End If
                bCondition = winProps.CF_A11I549Csa
            End If
        End If
        If bCondition Then
            sTempResultHolder = "-MAG"
            rc += sTempResultHolder
            AddHistoryLogEntryStandardValueRule(62107, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ADDEND, BomHistoryTargets.SingleCopy, "-MAG")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Last assembly 16 sub-rule, run when C4 holds, on the A11I550 conditions, with history
    ''' numbers 62102 and 62108. As the final call in R62097, its "COMP" result, when its test
    ''' passes, is the value returned to the entry method.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case439_R62104(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, _
    ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV439, ByVal oAttributes As BOMLookupRoutineAttributes) As String


        Dim sTempResultHolder As String = String.Empty
        If winProps.CFNotSet_A11I550Cac Then
            winProps.CF_A11I550Cac = CustomCondition("A11I550Cac", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I550Cac = False
        End If
        Dim bCondition As Boolean = winProps.CF_A11I550Cac
        If bCondition Then
            If winProps.CFNotSet_A11I550Crt Then
                winProps.CF_A11I550Crt = CustomCondition("A11I550Crt", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I550Crt = False
            End If
            bCondition = winProps.CF_A11I550Crt
        End If
        If Not bCondition Then
            If winProps.CFNotSet_A11I550Crt Then
                winProps.CF_A11I550Crt = CustomCondition("A11I550Crt", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I550Crt = False
            End If
            bCondition = winProps.CF_A11I550Crt
            If bCondition Then
                If winProps.CFNotSet_A11I550Csa Then
                    winProps.CF_A11I550Csa = CustomCondition("A11I550Csa", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I550Csa = False
                End If
                bCondition = winProps.CF_A11I550Csa
            End If
        End If
        ' Example: the C1 sub-rule left "COMP-MAG". If Cac and Crt hold here, rc becomes "COMP",
        ' and with a non-magnetic weatherstrip it stays "COMP".
        If bCondition Then
            sTempResultHolder = "COMP"
            rc = sTempResultHolder
            AddHistoryLogEntryStandardValueRule(62102, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.STANDARDVALUE, BomHistoryTargets.SingleCopy, "COMP")
        End If
        oRule.SetMainProperties(62108, General, 439, 0, 0, 0)
        bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.String, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.General, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip")
        If bCondition Then
            If winProps.CFNotSet_A11I550Cac Then
                winProps.CF_A11I550Cac = CustomCondition("A11I550Cac", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I550Cac = False
            End If
            bCondition = winProps.CF_A11I550Cac
        End If
        If bCondition Then
            If winProps.CFNotSet_A11I550Crt Then
                winProps.CF_A11I550Crt = CustomCondition("A11I550Crt", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I550Crt = False
            End If
            bCondition = winProps.CF_A11I550Crt
        End If
        If Not bCondition Then
            bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.String, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.General, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip")
            If bCondition Then
                If winProps.CFNotSet_A11I550Crt Then
                    winProps.CF_A11I550Crt = CustomCondition("A11I550Crt", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I550Crt = False
                End If
                bCondition = winProps.CF_A11I550Crt
            End If
            If bCondition Then
                If winProps.CFNotSet_A11I550Csa Then
                    winProps.CF_A11I550Csa = CustomCondition("A11I550Csa", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I550Csa = False
                End If
                bCondition = winProps.CF_A11I550Csa
            End If
        End If
        If bCondition Then
            sTempResultHolder = "-MAG"
            rc += sTempResultHolder
            AddHistoryLogEntryStandardValueRule(62108, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ADDEND, BomHistoryTargets.SingleCopy, "-MAG")
        End If
        ' The value goes back through R62097 to the entry method, where the Screen Condo sidelite
        ' check can still replace it with "COMP".
        Return rc
    End Function

#End Region

End Class
