' Computes a window instruction's cut-size value by passing a running string rc through a series
' of conditional rules, each of which may add, subtract or multiply a constant or a value read
' from another assembly. Each rule tests custom conditions and question answers, combining them
' into AND chains that are joined as OR alternatives. When a rule fires, it parses rc as a Single,
' applies the operation, writes the result back as a string and logs a history entry under its
' rule number. Custom condition results are cached on the window-info object in paired CF_ and
' CFNotSet_ members, so each condition is evaluated once per window-info instance and reused
' across these methods. GetWindowInstructionValue_Case728 builds the rule, window-info and
' attribute objects from a source window, and every rule method takes rc in and returns it for the
' next step.
Option Strict Off
Option Explicit On

Imports ZALDETIA.Data
Imports ZALDETIA.BillOfMaterials
Imports ZALDETIA.Interface.BillOfMaterials
Imports WeltaRia.Interface
Imports ZALDETIA.Columbia.DataAccess

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


    ''' <summary>
    ''' Applies rule groups 64732, 64733, 64734, 64741 and 64735 in order to rc, using the cached
    ''' conditions in winProps. Because each group modifies rc before the next one runs, the groups
    ''' compound. For example, with rc "10", where only A11I522Cac and A11I517C4 hold, rc becomes
    ''' 10.125 after 64733 and 9.603 after 64735.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case727_R64737(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV727, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sIfTrue As String = String.Empty
        Dim nValue As Single = 0
        Dim nIgnore As Single = 0
        ' bDidWork carries the running result of each AND chain; a False at any step skips the
        ' remaining checks in that chain.
        Dim bDidWork As Boolean
        ' Lazy cache: while CFNotSet_A11I521Csa is true, the condition has not been evaluated yet.
        ' It is computed once, stored in CF_A11I521Csa, and the flag is cleared so later checks in
        ' this or other methods reuse the stored result instead of calling CustomCondition again.
        If CBool(winProps.CFNotSet_A11I521Csa) Then
            winProps.CF_A11I521Csa = CustomCondition("A11I521Csa", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I521Csa = CBool(False)
        End If
        bDidWork = CBool(winProps.CF_A11I521Csa)
        If bDidWork Then
            'check next condition 
            If CBool(winProps.CFNotSet_A11I522Cac) Then
                winProps.CF_A11I522Cac = CustomCondition("A11I522Cac", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I522Cac = CBool(False)
            End If
            bDidWork = CBool(winProps.CF_A11I522Cac)
        End If
        ' Second OR alternative for rule 64732, tried only if the first chain (A11I521Csa and
        ' A11I522Cac) failed. It pairs the conditions the other way round: A11I522Csa with
        ' A11I521Cac.
        If Not bDidWork Then
            'check next condition 
            If CBool(winProps.CFNotSet_A11I522Csa) Then
                winProps.CF_A11I522Csa = CustomCondition("A11I522Csa", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I522Csa = CBool(False)
            End If
            bDidWork = CBool(winProps.CF_A11I522Csa)
            If bDidWork Then
                'check next condition 
                If CBool(winProps.CFNotSet_A11I521Cac) Then
                    winProps.CF_A11I521Cac = CustomCondition("A11I521Cac", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I521Cac = CBool(False)
                End If
                bDidWork = CBool(winProps.CF_A11I521Cac)
            End If
        End If
        ' Rule 64732 adds the Panel4Width instruction value from the Unit assembly rather than a
        ' fixed constant.
        If bDidWork Then
            'Width
            sIfTrue = GetOtherAssemblyInstructionValue(oAttributes, "Unit", "Panel4Width")
            ' Numeric path: when rc parses, the operand is added and the sum is written back. For
            ' example, rc "20" with an operand of "1.5" gives "21.5" through SingleToString.
            If FormatAsSingle(rc, nValue) Then
                If FormatAsSingle(sIfTrue, nIgnore) Then
                    nValue = nValue + nIgnore
                    rc = SingleToString(nValue)
                Else
                    ' If the operand cannot be parsed as a number, rc is replaced by the operand
                    ' text itself rather than left unchanged.
                    rc = sIfTrue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "64732", "add to")
            End If
            ' The history entry is written whenever the rule fires, including when rc ended up as
            ' error text or was replaced by non-numeric text.
            AddHistoryLogEntryVirtualFunctionRule(64732, rc, _
                        AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.MaterialCut, "Get Other Assembly Instruction Value", New String() {"Unit", "Panel4Width"})
        End If

        ' Rule 64733 depends on A11I522Cac alone. If the first block already evaluated it, the
        ' cached value is reused here without calling CustomCondition again.
        If CBool(winProps.CFNotSet_A11I522Cac) Then
            winProps.CF_A11I522Cac = CustomCondition("A11I522Cac", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I522Cac = CBool(False)
        End If
        ' When true, this adds 0.125 to a numeric rc, for example turning "10" into "10.125".
        bDidWork = CBool(winProps.CF_A11I522Cac)
        If bDidWork Then
            'Width
            sIfTrue = ".125"
            If FormatAsSingle(rc, nValue) Then
                If FormatAsSingle(sIfTrue, nIgnore) Then
                    nValue = nValue + nIgnore
                    rc = SingleToString(nValue)
                Else
                    rc = sIfTrue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "64733", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(64733, rc, _
                        AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.MaterialCut, ".125")
        End If

        'instruction specific rule
        Call oRule.SetMainProperties(64734, 0, 727, 0, 0, 0)
        ' oRule was just given rule 64734's main properties, so the question lookups below are
        ' made in that rule's context. The swing orientation answer must equal "Inswing" exactly
        ' for this first alternative.
        bDidWork = CBool(CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", _
                    RuleVariableTypes.Qtrx, _
                    winProps.QV3_UnitType_SwingOrientationAnswer, _
                    RuleSections.Unit_UnitoftheProject, _
                    "Unit Type", _
                    "Swing Orientation")) = "Inswing")
        ' First alternative for 64734: Inswing with A11I521Csa, A11I522Csl, A11I522Cac and
        ' IsHingedOnRightSL all true.
        If bDidWork Then
            'check next condition 
            If CBool(winProps.CFNotSet_A11I521Csa) Then
                winProps.CF_A11I521Csa = CustomCondition("A11I521Csa", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I521Csa = CBool(False)
            End If
            bDidWork = CBool(winProps.CF_A11I521Csa)
        End If

        If bDidWork Then
            'check next condition 
            If CBool(winProps.CFNotSet_A11I522Csl) Then
                winProps.CF_A11I522Csl = CustomCondition("A11I522Csl", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I522Csl = CBool(False)
            End If
            bDidWork = CBool(winProps.CF_A11I522Csl)
        End If

        If bDidWork Then
            'check next condition 
            If CBool(winProps.CFNotSet_A11I522Cac) Then
                winProps.CF_A11I522Cac = CustomCondition("A11I522Cac", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I522Cac = CBool(False)
            End If
            bDidWork = CBool(winProps.CF_A11I522Cac)
        End If

        If bDidWork Then
            'check next condition 
            If CBool(winProps.CFNotSet_IsHingedOnRightSL) Then
                winProps.CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsHingedOnRightSL = CBool(False)
            End If
            bDidWork = CBool(winProps.CF_IsHingedOnRightSL)
        End If

        ' Second alternative, tried only if the first failed: Inswing with A11I522Csa, A11I522Csl,
        ' A11I521Cac and IsHingedOnRightSL.
        If Not bDidWork Then
            ' Unlike the custom conditions, the swing orientation answer is not cached;
            ' CSRuleVariableValue is called again for each alternative that reaches this point.
            bDidWork = CBool(CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", _
                        RuleVariableTypes.Qtrx, _
                        winProps.QV3_UnitType_SwingOrientationAnswer, _
                        RuleSections.Unit_UnitoftheProject, _
                        "Unit Type", _
                        "Swing Orientation")) = "Inswing")
            If bDidWork Then
                'check next condition 
                If CBool(winProps.CFNotSet_A11I522Csa) Then
                    winProps.CF_A11I522Csa = CustomCondition("A11I522Csa", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I522Csa = CBool(False)
                End If
                bDidWork = CBool(winProps.CF_A11I522Csa)
            End If

            If bDidWork Then
                'check next condition 
                If CBool(winProps.CFNotSet_A11I522Csl) Then
                    winProps.CF_A11I522Csl = CustomCondition("A11I522Csl", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I522Csl = CBool(False)
                End If
                bDidWork = CBool(winProps.CF_A11I522Csl)
            End If

            If bDidWork Then
                'check next condition 
                If CBool(winProps.CFNotSet_A11I521Cac) Then
                    winProps.CF_A11I521Cac = CustomCondition("A11I521Cac", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I521Cac = CBool(False)
                End If
                bDidWork = CBool(winProps.CF_A11I521Cac)
            End If

            If bDidWork Then
                'check next condition 
                If CBool(winProps.CFNotSet_IsHingedOnRightSL) Then
                    winProps.CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsHingedOnRightSL = CBool(False)
                End If
                bDidWork = CBool(winProps.CF_IsHingedOnRightSL)
            End If
        End If

        ' Third alternative: Outswing with A11I521Csa, A11I522Csl, A11I522Cac and
        ' IsHingedOnLeftSL.
        If Not bDidWork Then
            bDidWork = CBool(CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", _
                        RuleVariableTypes.Qtrx, _
                        winProps.QV3_UnitType_SwingOrientationAnswer, _
                        RuleSections.Unit_UnitoftheProject, _
                        "Unit Type", _
                        "Swing Orientation")) = "Outswing")
            If bDidWork Then
                'check next condition 
                If CBool(winProps.CFNotSet_A11I521Csa) Then
                    winProps.CF_A11I521Csa = CustomCondition("A11I521Csa", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I521Csa = CBool(False)
                End If
                bDidWork = CBool(winProps.CF_A11I521Csa)
            End If

            If bDidWork Then
                'check next condition 
                If CBool(winProps.CFNotSet_A11I522Csl) Then
                    winProps.CF_A11I522Csl = CustomCondition("A11I522Csl", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I522Csl = CBool(False)
                End If
                bDidWork = CBool(winProps.CF_A11I522Csl)
            End If

            If bDidWork Then
                'check next condition 
                If CBool(winProps.CFNotSet_A11I522Cac) Then
                    winProps.CF_A11I522Cac = CustomCondition("A11I522Cac", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I522Cac = CBool(False)
                End If
                bDidWork = CBool(winProps.CF_A11I522Cac)
            End If

            If bDidWork Then
                'check next condition 
                If CBool(winProps.CFNotSet_IsHingedOnLeftSL) Then
                    winProps.CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsHingedOnLeftSL = CBool(False)
                End If
                bDidWork = CBool(winProps.CF_IsHingedOnLeftSL)
            End If
        End If

        ' Fourth alternative: Outswing with A11I522Csa, A11I522Csl, A11I521Cac and
        ' IsHingedOnLeftSL.
        If Not bDidWork Then
            bDidWork = CBool(CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", _
                        RuleVariableTypes.Qtrx, _
                        winProps.QV3_UnitType_SwingOrientationAnswer, _
                        RuleSections.Unit_UnitoftheProject, _
                        "Unit Type", _
                        "Swing Orientation")) = "Outswing")
            If bDidWork Then
                'check next condition 
                If CBool(winProps.CFNotSet_A11I522Csa) Then
                    winProps.CF_A11I522Csa = CustomCondition("A11I522Csa", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I522Csa = CBool(False)
                End If
                bDidWork = CBool(winProps.CF_A11I522Csa)
            End If

            If bDidWork Then
                'check next condition 
                If CBool(winProps.CFNotSet_A11I522Csl) Then
                    winProps.CF_A11I522Csl = CustomCondition("A11I522Csl", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I522Csl = CBool(False)
                End If
                bDidWork = CBool(winProps.CF_A11I522Csl)
            End If

            If bDidWork Then
                'check next condition 
                If CBool(winProps.CFNotSet_A11I521Cac) Then
                    winProps.CF_A11I521Cac = CustomCondition("A11I521Cac", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I521Cac = CBool(False)
                End If
                bDidWork = CBool(winProps.CF_A11I521Cac)
            End If

            If bDidWork Then
                'check next condition 
                If CBool(winProps.CFNotSet_IsHingedOnLeftSL) Then
                    winProps.CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsHingedOnLeftSL = CBool(False)
                End If
                bDidWork = CBool(winProps.CF_IsHingedOnLeftSL)
            End If
        End If

        ' Any one of the four alternatives adds 0.125 under rule 64734, which is logged against
        ' the same rule number set on oRule.
        If bDidWork Then
            'Width
            sIfTrue = ".125"
            If FormatAsSingle(rc, nValue) Then
                If FormatAsSingle(sIfTrue, nIgnore) Then
                    nValue = nValue + nIgnore
                    rc = SingleToString(nValue)
                Else
                    rc = sIfTrue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "64734", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(64734, rc, _
                        AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.MaterialCut, ".125")
        End If
        ' Rule 64741 fires when any of these holds: A11I522Csa with A11I522Csl false; A11I522Csl
        ' false with A11I522Cac true; or A11I522Cdr true.
        If CBool(winProps.CFNotSet_A11I522Csa) Then
            winProps.CF_A11I522Csa = CustomCondition("A11I522Csa", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I522Csa = CBool(False)
        End If
        bDidWork = CBool(winProps.CF_A11I522Csa)
        If bDidWork Then
            'check next condition 
            If CBool(winProps.CFNotSet_A11I522Csl) Then
                winProps.CF_A11I522Csl = CustomCondition("A11I522Csl", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I522Csl = CBool(False)
            End If
            ' The inverted condition is stored in bDidWork; the cached CF_A11I522Csl itself is not
            ' changed.
            bDidWork = CBool(Not winProps.CF_A11I522Csl)
        End If
        ' This second alternative re-reads the cached A11I522Csl. It differs from the first only
        ' in pairing the negated condition with A11I522Cac instead of A11I522Csa.
        If Not bDidWork Then
            'check next condition 
            If CBool(winProps.CFNotSet_A11I522Csl) Then
                winProps.CF_A11I522Csl = CustomCondition("A11I522Csl", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I522Csl = CBool(False)
            End If
            bDidWork = CBool(Not winProps.CF_A11I522Csl)
            If bDidWork Then
                If CBool(winProps.CFNotSet_A11I522Cac) Then
                    winProps.CF_A11I522Cac = CustomCondition("A11I522Cac", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I522Cac = CBool(False)
                End If
                bDidWork = CBool(winProps.CF_A11I522Cac)
            End If
        End If
        ' A11I522Cdr on its own is enough, and it is checked only when both earlier alternatives
        ' failed.
        If Not bDidWork Then
            'check next condition 
            If CBool(winProps.CFNotSet_A11I522Cdr) Then
                winProps.CF_A11I522Cdr = CustomCondition("A11I522Cdr", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I522Cdr = CBool(False)
            End If
            bDidWork = CBool(winProps.CF_A11I522Cdr)
        End If
        If bDidWork Then
            'Width
            sIfTrue = ".125"
            If FormatAsSingle(rc, nValue) Then
                If FormatAsSingle(sIfTrue, nIgnore) Then
                    nValue = nValue + nIgnore
                    rc = SingleToString(nValue)
                Else
                    rc = sIfTrue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "64741", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(64741, rc, _
                        AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.MaterialCut, ".125")
        End If

        ' Rule 64735 subtracts 0.522 whenever A11I517C4 holds, independent of every earlier group
        ' in this method.
        If CBool(winProps.CFNotSet_A11I517C4) Then
            winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I517C4 = CBool(False)
        End If
        bDidWork = CBool(winProps.CF_A11I517C4)

        If bDidWork Then
            'Width
            sIfTrue = ".522"
            If FormatAsSingle(rc, nValue) Then
                If FormatAsSingle(sIfTrue, nIgnore) Then
                    nValue = nValue - nIgnore
                    rc = SingleToString(nValue)
                Else
                    rc = sIfTrue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "64735", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(64735, rc, _
                        AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.MaterialCut, ".522")
        End If

        ' If rc entered empty, the first rule that fired wrote its own error text, and later rules
        ' left that non-numeric text in place. So the error message names the earliest rule that
        ' applied.
        Return rc
    End Function

    ''' <summary>
    ''' Splits into two mutually exclusive branches on the same three conditions: A11I517C4,
    ''' A11I482Cfx and ICAP482. When all three hold, rc is passed through rule 64749; otherwise
    ''' 0.0625 is subtracted under rule 64744.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case727_R64748(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV727, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sIfTrue As String = String.Empty
        Dim nValue As Single = 0
        Dim nIgnore As Single = 0
        Dim bDidWork As Boolean
        If CBool(winProps.CFNotSet_A11I517C4) Then
            winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I517C4 = CBool(False)
        End If
        bDidWork = CBool(winProps.CF_A11I517C4)
        If bDidWork Then
            'check next condition 
            If CBool(winProps.CFNotSet_A11I482Cfx) Then
                winProps.CF_A11I482Cfx = CustomCondition("A11I482Cfx", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I482Cfx = CBool(False)
            End If
            bDidWork = CBool(winProps.CF_A11I482Cfx)
        End If
        If bDidWork Then
            'check next condition 
            If CBool(winProps.CFNotSet_ICAP482) Then
                winProps.CF_ICAP482 = CustomCondition("ICAP482", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_ICAP482 = CBool(False)
            End If
            bDidWork = CBool(winProps.CF_ICAP482)
        End If
        ' Only this branch calls the 64749 method, and its result replaces rc.
        If bDidWork Then
            rc = GetWindowInstructionValue_Case727_R64749(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        If CBool(winProps.CFNotSet_A11I517C4) Then
            winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I517C4 = CBool(False)
        End If
        ' This chain computes the negation of the one above. It starts with Not A11I517C4, and
        ' each following test runs only while bDidWork is still False. So bDidWork ends True
        ' unless all three conditions are true, which makes the 0.0625 subtraction the exact
        ' complement of the 64749 call.
        bDidWork = CBool(Not winProps.CF_A11I517C4)
        If Not bDidWork Then
            'check next condition 
            If CBool(winProps.CFNotSet_A11I482Cfx) Then
                winProps.CF_A11I482Cfx = CustomCondition("A11I482Cfx", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I482Cfx = CBool(False)
            End If
            bDidWork = CBool(Not winProps.CF_A11I482Cfx)
        End If
        If Not bDidWork Then
            'check next condition 
            If CBool(winProps.CFNotSet_ICAP482) Then
                winProps.CF_ICAP482 = CustomCondition("ICAP482", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_ICAP482 = CBool(False)
            End If
            bDidWork = CBool(Not winProps.CF_ICAP482)
        End If
        ' For example, with A11I482Cfx false and rc "30", rc becomes "29.9375".
        If bDidWork Then
            sIfTrue = ".0625"
            If FormatAsSingle(rc, nValue) Then
                If FormatAsSingle(sIfTrue, nIgnore) Then
                    nValue = nValue - nIgnore
                    rc = SingleToString(nValue)
                Else
                    rc = sIfTrue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "64744", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(64744, rc, _
                        AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.MaterialCut, ".0625")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Unconditional rule 64743 that subtracts "0". A numeric rc keeps its value but is rewritten
    ''' through SingleToString, an empty rc becomes the 64743 error text, and a history entry is
    ''' always added.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case727_R64749(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV727, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sIfTrue As String = String.Empty
        Dim nValue As Single = 0
        Dim nIgnore As Single = 0
        Dim bDidWork As Boolean
        ' Forced True, so the block below always runs; there is no condition to test for this
        ' rule.
        bDidWork = True
        If bDidWork Then
            sIfTrue = "0"
            If FormatAsSingle(rc, nValue) Then
                If FormatAsSingle(sIfTrue, nIgnore) Then
                    nValue = nValue - nIgnore
                    rc = SingleToString(nValue)
                Else
                    rc = sIfTrue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "64743", "subtract from")
            End If
            AddHistoryLogEntryStandardValueRule(64743, rc, _
                        AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.MaterialCut, "0")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Builds the rule context for instruction case 728 from the source window and returns the
    ''' computed value. rc starts empty, so when rule 64760 does not apply, the final step sees an
    ''' empty value and produces the 64759 error text.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case728(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim rc As String = String.Empty

        Dim oCurrentWindow As AWindow = SourceWindow
        Dim oCurrentWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing

        ' The rule is given the window, its parent wrapping and its grille app before any question
        ' lookup uses it.
        oCurrentWrapping = oCurrentWindow.ParentWrapping
        oGrilleApp = oCurrentWindow.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = oCurrentWindow
        oRule.Wrapping = oCurrentWrapping
        oRule.GrilleApp = oGrilleApp


        Dim sIfTrue As String = String.Empty
        Dim nValue As Single = 0
        Dim nIgnore As Single = 0
        Dim bDidWork As Boolean

        ' wiProps holds this window's question answers and cached custom conditions for case 728;
        ' oAttributes supplies the context that custom conditions and other-assembly lookups
        ' receive.
        Dim wiProps As New WindowInfo_WNAIV728(oCurrentWindow)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        oRule.SetMainProperties(64760, 0, 0, 0, 0, 0)
        ' The 64760 branch runs for every mulling construction method except the exact answer "Box
        ' to Box - Modular".
        bDidWork = CBool(CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_MullingConstructionMethodAnswer", _
                    RuleVariableTypes.Qtrx, _
                    wiProps.QV2_UnitType_MullingConstructionMethodAnswer, _
                    RuleSections.Unit_UnitoftheProject, _
                    "Unit Type", _
                    "Mulling Construction Method")) <> "Box to Box - Modular")
        If bDidWork Then
            rc = GetWindowInstructionValue_Case728_R64760(AssemblyID, InstructionID, rc, oRule, wiProps, oAttributes)
        End If
        ' Rule 64759 always runs. Multiplying by 1 leaves the value as it is, so its effect is to
        ' pass rc through Round with a 0.0625 step and the RoundUp direction, then write the
        ' result back as a string.
        bDidWork = True
        If bDidWork Then
            sIfTrue = "1"
            If FormatAsSingle(rc, nValue) Then
                If FormatAsSingle(sIfTrue, nIgnore) Then
                    nValue = nValue * nIgnore
                    ' The rounding is applied only on the numeric path. Non-numeric non-empty text
                    ' from earlier passes through unchanged.
                    nValue = Round(nValue, 0.0625F, RoundingDirections.RoundUp)
                    rc = SingleToString(nValue)
                Else
                    rc = sIfTrue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "64759", "multiply by")
            End If
            AddHistoryLogEntryStandardValueRule(64759, rc, _
                        AssemblyID, InstructionID, -1, -1, BomHistoryActions.Multiply, BomHistoryTargets.MaterialCut, "1")
        End If
        ' The returned string is either a numeric value produced by SingleToString or error or
        ' operand text carried along from a step that could not parse.
        Return rc
    End Function

End Class
