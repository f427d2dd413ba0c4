' Works out text values for bill-of-materials window instructions from a window's configuration
' answers and dimensions, and records each value it sets in a history log. The two numbered R
' methods receive a prepared BOMRule and a typed window-info object from their caller. Each checks
' a chain of color rules, and each rule that matches overwrites the running value. Every Case
' method takes the source window and builds its own BOMRule, bound to the window, its parent
' wrapping and its grille application. It then returns either a fixed string, an answer display
' name or a frame-width value. Empty string means no rule matched in the Case methods.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Maps the Luma interior handle color to a French color word. The caller must have built oRule
    ''' and winProps for the same window. rc is passed ByVal, so the caller's variable never changes
    ''' and the result comes only from the return value. When no rule matches, the incoming rc is
    ''' returned untouched. For example, a handle answer of "Silver" with no color match returns
    ''' whatever rc held on entry.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case856_R87457(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV856, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim retStr As String = String.Empty

        ' Set the rule's main properties before each test so that every CSRuleVariableValue call
        ' sees the rule being evaluated. The same id, 87454, is logged below when the rule
        ' matches.
        Call oRule.SetMainProperties(87454, 0, 856, 0, 0, 0)

        ' If CSRuleVariableValue returns Nothing, VB's string "=" treats it as an empty string, so
        ' the test fails without an exception.
        If CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV3_Hardware_LumaInteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Interior Handle Color")) = "White" Then
            retStr = "BLANC"
            ' rc carries the value forward, so a later matching rule in this method can overwrite
            ' it. retStr only stages the value.
            rc = retStr
            AddHistoryLogEntryStandardValueRule(87454, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSetByManufacturer, BomHistoryTargets.Instruction, "BLANC")
        End If
        ' Each rule is tested in turn rather than in an ElseIf chain. The last rule that matches
        ' decides the returned value.
        Call oRule.SetMainProperties(87459, 0, 856, 0, 0, 0)

        ' Brown applies on a direct "Brown" answer, or on "Color Match" when the commercial brown
        ' color is chosen on the side that the Paint answer selects. Interior-only and
        ' different-sides painting read the Interior Color answer, and same-sides painting reads
        ' the Paint Color answer. OrElse and AndAlso short-circuit, so later lookups run only when
        ' needed. For example, "Color Match" + "Yes (Exterior and Interior Same)" + Paint Color
        ' "A-19 gentek commercial brown" gives BRUN.
        If CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV3_Hardware_LumaInteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Interior Handle Color")) = "Brown" OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV3_Hardware_LumaInteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Interior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV9_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Interior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Question, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.None, "Color / Finish", "Interior Color")) = "A-19 gentek commercial brown") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV3_Hardware_LumaInteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Interior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV9_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Question, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV3_Hardware_LumaInteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Interior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV9_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Question, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.None, "Color / Finish", "Interior Color")) = "A-19 gentek commercial brown") Then
            retStr = "BRUN"
            rc = retStr
            AddHistoryLogEntryStandardValueRule(87459, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSetByManufacturer, BomHistoryTargets.Instruction, "BRUN")
        End If
        ' The black rule follows the same structure as the brown rule but with "Black" and "A-23
        ' gentek black". Because the Paint answer selects only one branch, a single color-match
        ' answer set cannot satisfy both the brown and the black tests.
        Call oRule.SetMainProperties(87434, 0, 856, 0, 0, 0)

        ' Example: handle "Color Match", Paint "Interior" and Interior Color "A-23 gentek black".
        ' The first alternative fails and the second passes, so the result is NOIR.
        If CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV3_Hardware_LumaInteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Interior Handle Color")) = "Black" OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV3_Hardware_LumaInteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Interior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV9_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Interior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Question, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.None, "Color / Finish", "Interior Color")) = "A-23 gentek black") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV3_Hardware_LumaInteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Interior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV9_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Question, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) = "A-23 gentek black") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV3_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV3_Hardware_LumaInteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Interior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV9_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Question, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.None, "Color / Finish", "Interior Color")) = "A-23 gentek black") Then
            retStr = "NOIR"
            rc = retStr
            AddHistoryLogEntryStandardValueRule(87434, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSetByManufacturer, BomHistoryTargets.Instruction, "NOIR")
        End If
        ' Returns the last matched color word, or the caller's rc if none matched.
        Return rc

    End Function


    ''' <summary>
    ''' Same scheme as the handle-color method, but driven by the Lock Color answer. The direct
    ''' answers are "Luma White", "Luma Brown" and "Luma Black" rather than plain color names.
    ''' Color-match cases resolve through the same Paint, Interior Color and Paint Color answers.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case856_R87458(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV856, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim retStr As String = String.Empty


        ' Rule 87455 is both the active rule for the white test and the id recorded in history if
        ' it matches.
        Call oRule.SetMainProperties(87455, 0, 856, 0, 0, 0)

        ' Only the exact "Luma White" answer gives BLANC. White has no color-match path, unlike
        ' brown and black.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Luma White" Then
            retStr = "BLANC"
            rc = retStr
            AddHistoryLogEntryStandardValueRule(87455, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSetByManufacturer, BomHistoryTargets.Instruction, "BLANC")
        End If
        Call oRule.SetMainProperties(87460, 0, 856, 0, 0, 0)

        ' Example: Lock Color "Color Match", Paint "Yes (Exterior and Interior Different)" and
        ' Interior Color "A-19 gentek commercial brown". This matches the last alternative and
        ' yields BRUN under rule 87460.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Luma Brown" OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV9_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Interior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Question, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.None, "Color / Finish", "Interior Color")) = "A-19 gentek commercial brown") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV9_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Question, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV9_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Question, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.None, "Color / Finish", "Interior Color")) = "A-19 gentek commercial brown") Then
            retStr = "BRUN"
            rc = retStr
            AddHistoryLogEntryStandardValueRule(87460, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSetByManufacturer, BomHistoryTargets.Instruction, "BRUN")
        End If
        Call oRule.SetMainProperties(87461, 0, 856, 0, 0, 0)

        ' A match here overwrites any earlier value in rc with NOIR and logs rule 87461.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Luma Black" OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV9_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Interior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Question, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.None, "Color / Finish", "Interior Color")) = "A-23 gentek black") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV9_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Question, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) = "A-23 gentek black") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV2_Hardware_LockColorAnswer, RuleSections.None, "Hardware", "Lock Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV9_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Question, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.None, "Color / Finish", "Interior Color")) = "A-23 gentek black") Then
            retStr = "NOIR"
            rc = retStr
            AddHistoryLogEntryStandardValueRule(87461, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSetByManufacturer, BomHistoryTargets.Instruction, "NOIR")
        End If
        ' When no lock-color rule matched, the incoming rc passes through unchanged.
        Return rc

    End Function


#Region " Case: 916 "

    ''' <summary>
    ''' Always yields "Sash Lock" and logs it under rule 71718. SourceWindow must not be Nothing,
    ''' because its ParentWrapping and Grilleapp are read straight away.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case916(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim winRef As WeltaRia.AWindow = SourceWindow
        Dim WrapRef As WeltaRia.MIREVELWrapping = Nothing
        Dim VSAG As WeltaRia.AGrilleApp = Nothing
        Dim retStr As String = String.Empty

        ' Wrapping and grille application come from the window itself, so the rule context always
        ' describes one consistent window.
        WrapRef = winRef.ParentWrapping
        VSAG = winRef.Grilleapp

        ' A fresh BOMRule per call keeps rule state from leaking between instruction evaluations.
        Dim vbsRule As BOMRule = New BOMRule

        vbsRule.Window = winRef
        vbsRule.Wrapping = WrapRef
        vbsRule.GrilleApp = VSAG


        Dim tmp As String = String.Empty
        Dim ruleResult As Boolean = False

        'Rule 71718 = "NonStandard - Sash Lock", Company = "", RuleType: DoNothing
        ruleResult = True

        ' ruleResult was just set to True, so this branch always runs and the method never returns
        ' an empty string.
        If (ruleResult = True) Then

            'Action 348598 = "Set Standard Value = Sash Lock (Instruction)"
            tmp = "Sash Lock"
            retStr = tmp
            ' The history entry records the rule id, the value and the assembly and instruction it
            ' was set for.
            AddHistoryLogEntryStandardValueRule(71718, retStr, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSetByManufacturer, BomHistoryTargets.Instruction, "Sash Lock")

        End If

        ' Always "Sash Lock".
        Return retStr

    End Function

#End Region


#Region " Case: 851 "

    ''' <summary>
    ''' Always yields the fixed text "Butoir Barre Sécurité" and logs it under rule 70019. The same
    ''' window precondition as the other Case methods applies.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case851(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim winRef As WeltaRia.AWindow = SourceWindow
        Dim WrapRef As WeltaRia.MIREVELWrapping = Nothing
        Dim VSAG As WeltaRia.AGrilleApp = Nothing
        Dim retStr As String = String.Empty

        WrapRef = winRef.ParentWrapping
        VSAG = winRef.Grilleapp

        Dim vbsRule As BOMRule = New BOMRule

        vbsRule.Window = winRef
        vbsRule.Wrapping = WrapRef
        vbsRule.GrilleApp = VSAG


        Dim tmp As String = String.Empty
        Dim ruleResult As Boolean = False

        'Rule 70019 = "NonStandard - Butoir Barre Sécurité", Company = "", RuleType: DoNothing
        ruleResult = True

        ' Unconditional, since ruleResult is forced to True just above.
        If (ruleResult = True) Then

            'Action 340201 = "Set Standard Value = Butoir Barre Sécurité (Instruction)"
            tmp = "Butoir Barre Sécurité"
            retStr = tmp
            ' The logged value is the literal text, so history shows exactly what was returned.
            AddHistoryLogEntryStandardValueRule(70019, retStr, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSetByManufacturer, BomHistoryTargets.Instruction, "Butoir Barre Sécurité")

        End If

        Return retStr

    End Function

#End Region


#Region " Case: 629 "

    ''' <summary>
    ''' Returns a frame-width value for the instruction. The reduced width is the default, and it is
    ''' replaced by the unreduced width when the window's series ID is 18. Both steps log history,
    ''' so a series-18 window leaves two entries for one call.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case629(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim winRef As WeltaRia.AWindow = SourceWindow
        Dim WrapRef As WeltaRia.MIREVELWrapping = Nothing
        Dim VSAG As WeltaRia.AGrilleApp = Nothing
        Dim retStr As String = String.Empty

        WrapRef = winRef.ParentWrapping
        VSAG = winRef.Grilleapp

        Dim vbsRule As BOMRule = New BOMRule

        vbsRule.Window = winRef
        vbsRule.Wrapping = WrapRef
        vbsRule.GrilleApp = VSAG


        Dim tmp As String = String.Empty
        Dim ruleResult As Boolean = False
        ' The typed window info exposes iSeriesID, which the second rule tests.
        Dim winProps As WindowInfo_WNAIV629 = New WindowInfo_WNAIV629(winRef)
        ' oAttributes bundles the source window and assembly for the dimension helper calls.
        Dim oAttributes As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


        ' The first rule always applies, so a reduced width is always computed even when it is
        ' later replaced.
        ruleResult = True


        If (ruleResult = True) Then
            'Action 343785 = "Decrease Dimension Value = 0.875 (Window)"
            tmp = DecreaseWindowDimensionValue(oAttributes, "Frame Width", "0.875")
            retStr = tmp
            ' Logged under rule 53142 with the function name, dimension and offset, so history
            ' shows how the value was derived.
            AddHistoryLogEntryVirtualFunctionRule(53142, retStr, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSetByManufacturer, BomHistoryTargets.Instruction, "Decrease Dimension Value (Window)", "Frame Width", "0.875")


        End If

        ' ruleResult is reassigned here, so the outcome of the first rule has no effect on this
        ' test.
        ruleResult = (winProps.iSeriesID = 18)


        ' Example: with iSeriesID 18, retStr first holds the reduced width, then is overwritten by
        ' the plain Frame Width value. For any other series, the reduced width is returned.
        If (ruleResult = True) Then
            'Action 364016 = "Get Dimension Value (Window)"
            tmp = GetWindowDimensionValue(oAttributes, "Frame Width")
            retStr = tmp
            AddHistoryLogEntryVirtualFunctionRule(68269, retStr, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSetByManufacturer, BomHistoryTargets.Instruction, "Get Dimension Value (Window)", "Frame Width")

        End If


        ' The reduced frame width, or the plain frame width for series 18.
        Return retStr

    End Function

#End Region


#Region " Case: 902 "

    ''' <summary>
    ''' Maps the glazing-method answer to "Thermo" or "Single" through two rules. Any other answer,
    ''' or an empty one, gives an empty string.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case902(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim winRef As WeltaRia.AWindow = SourceWindow
        Dim WrapRef As WeltaRia.MIREVELWrapping = Nothing
        Dim VSAG As WeltaRia.AGrilleApp = Nothing
        Dim retStr As String = String.Empty

        WrapRef = winRef.ParentWrapping
        VSAG = winRef.Grilleapp

        Dim vbsRule As BOMRule = New BOMRule

        vbsRule.Window = winRef
        vbsRule.Wrapping = WrapRef
        vbsRule.GrilleApp = VSAG


        Dim tmp As String = String.Empty
        Dim ruleResult As Boolean = False
        ' winProps supplies the current glazing-method answer for each comparison.
        Dim winProps As WindowInfo_WNAIV902 = New WindowInfo_WNAIV902(winRef)


        'QV2_Glass_GlazingMethodAnswer_Is_Equal_To_Thermo_Exterior_Interior "Thermo Exterior & Interior" OR QV2_Glass_GlazingMethodAnswer_Is_Equal_To_Interior_Set_Only_Thermo "Thermo" = True, RuleType: DoNothing
        Call vbsRule.SetMainProperties(70752, 0, 902, 0, 0, 0)

        ' First alternative of rule 70752. If it matches, the second comparison is skipped.
        If (CSRuleVariableValue(vbsRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Thermo Exterior & Interior") Then
            ruleResult = True
        Else
            ' Assigning the comparison result directly leaves ruleResult False when neither thermo
            ' answer matches.
            ruleResult = (CSRuleVariableValue(vbsRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Interior Set Only, Thermo")
        End If


        ' Example: "Interior Set Only, Thermo" fails the first check and passes the second, so the
        ' result is "Thermo".
        If (ruleResult = True) Then
            'Action 351231 = "Set Standard Value = Thermo (Instruction)"
            tmp = "Thermo"
            retStr = tmp
            AddHistoryLogEntryStandardValueRule(70752, retStr, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSetByManufacturer, BomHistoryTargets.Instruction, "Thermo")

        End If


        'QV2_Glass_GlazingMethodAnswer_Is_Equal_To_Thermo_Exterior_Single_Interior "Thermo Exterior Single Interior" OR QV2_Glass_GlazingMethodAnswer_Is_Equal_To_Single_Exterior_Interior "Single Exterior & Interior" OR QV2_Glass_GlazingMethodAnswer_Is_Equal_To_Interior_Set_Only_Single "Single" = True, RuleType: DoNothing
        Call vbsRule.SetMainProperties(70753, 0, 902, 0, 0, 0)

        ' Both branches below assign ruleResult, so a True left over from the thermo rule cannot
        ' carry into this rule.
        If (CSRuleVariableValue(vbsRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior") Then
            ruleResult = True
        Else
            ruleResult = (CSRuleVariableValue(vbsRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Single Exterior & Interior")
        End If

        ' The third single-glazing answer is only checked when the first two did not match.
        If (ruleResult = False) Then
            ruleResult = (CSRuleVariableValue(vbsRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Interior Set Only, Single")
        End If

        ' Example: "Interior Set Only, Single" makes the first two comparisons False and the third
        ' True, giving "Single". The thermo and single answer strings are all different, so at
        ' most one of the two rules sets a value.
        If (ruleResult = True) Then
            'Action 351232 = "Set Standard Value = Single (Instruction)"
            tmp = "Single"
            retStr = tmp
            AddHistoryLogEntryStandardValueRule(70753, retStr, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSetByManufacturer, BomHistoryTargets.Instruction, "Single")

        End If

        ' "Thermo", "Single", or an empty string when the answer matched neither rule.
        Return retStr

    End Function

#End Region


#Region " Case: 900 "

    ''' <summary>
    ''' Always returns the display name of the current answer to the Glass question "Interior Panel
    ''' Glass Type". The returned text is whatever GetWindowQuestionCurrentAnswerDisplayName
    ''' produces for this window and assembly.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case900(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim winRef As WeltaRia.AWindow = SourceWindow
        Dim WrapRef As WeltaRia.MIREVELWrapping = Nothing
        Dim VSAG As WeltaRia.AGrilleApp = Nothing
        Dim retStr As String = String.Empty

        WrapRef = winRef.ParentWrapping
        VSAG = winRef.Grilleapp

        Dim vbsRule As BOMRule = New BOMRule

        vbsRule.Window = winRef
        vbsRule.Wrapping = WrapRef
        vbsRule.GrilleApp = VSAG


        Dim tmp As String = String.Empty
        Dim ruleResult As Boolean = False
        ' Built from the source window and assembly so that the question lookup targets the right
        ' window.
        Dim oAttributes As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


        ' No condition applies, so the lookup always runs.
        ruleResult = True


        If (ruleResult = True) Then
            'Action 351216 = "Get Question Current Answer Display Name (Window)"
            tmp = GetWindowQuestionCurrentAnswerDisplayName(oAttributes, "Glass", "Interior Panel Glass Type")
            retStr = tmp
            ' Logs rule 70743 with the function name, section and question, so history shows where
            ' the value was read from.
            AddHistoryLogEntryVirtualFunctionRule(70743, retStr, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ValueSetByManufacturer, BomHistoryTargets.Instruction, "Get Question Current Answer Display Name (Window)", "Glass", "Interior Panel Glass Type")

        End If

        ' The answer display name exactly as returned by the lookup.
        Return retStr

    End Function

#End Region


End Class
