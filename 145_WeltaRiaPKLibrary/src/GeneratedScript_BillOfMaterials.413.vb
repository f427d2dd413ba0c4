' Chooses a window part ID string for case 499 by running three rules in a fixed order against the
' question answers held in winProps. Before each rule, the shared oRule is set up through
' SetMainProperties. The rule then tests the handle colour and paint answers read through
' CSRuleVariableValue. On a match it stores its code in rc and writes a history entry tagged with
' the same rule number. Because each match simply overwrites rc, a later matching rule wins, and
' when none matches the rc passed in comes back unchanged.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' rc is the fallback result and is passed ByVal, so assignments inside reach the caller only
    ''' through the return value. AssemblyID and PartID are used only in the history log entries.
    ''' The last SetMainProperties call made on oRule is always the one for rule 87200, whatever the
    ''' answers are.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case499_R87468(ByVal AssemblyID As Int32, ByVal PartID As Int32, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC499, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim ruleValue As String = String.Empty
        ' Rule 87198 is set on oRule before its condition runs, because every CSRuleVariableValue
        ' call in that condition receives this same oRule; moving this after the If would make
        ' those reads use whatever oRule held on entry.
        oRule.SetMainProperties(87198, 0, 0, 499, 0, 0) 'S---VW''''''''''''''''''''''''''''''''''''
        ' Matches when the handle colour is White, or when it is Color Match and the colour that
        ' applies is neither of the two listed. The Paint answer picks that colour: "Interior" and
        ' "Yes (Exterior and Interior Different)" read Interior Color, while "Yes (Exterior and
        ' Interior Same)" reads Paint Color. OrElse and AndAlso stop as soon as the outcome is
        ' known, so not every answer is read. Example: Color Match, Paint "Interior", Interior
        ' Color "A-23 gentek black" fails the last inequality in its group, so this rule does not
        ' fire.
        If Me.CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV20_Hardware_LumaInteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Interior Handle Color")) = "White" OrElse
             (Me.CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV20_Hardware_LumaInteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Interior Handle Color")) = "Color Match" AndAlso
              Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Interior" AndAlso
              Me.CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Question, winProps.QV21_ColorFinish_InteriorColorAnswer, RuleSections.None, "Color / Finish", "Interior Color")) <> "A-19 gentek commercial brown" AndAlso
              Me.CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Question, winProps.QV21_ColorFinish_InteriorColorAnswer, RuleSections.None, "Color / Finish", "Interior Color")) <> "A-23 gentek black") OrElse
             (Me.CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV20_Hardware_LumaInteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Interior Handle Color")) = "Color Match" AndAlso
             Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso
             Me.CSRuleVariableValue(oRule, New RuleVariable("QV17_ColorFinish_PaintColorAnswer", RuleVariableTypes.Question, winProps.QV17_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown" AndAlso
             Me.CSRuleVariableValue(oRule, New RuleVariable("QV17_ColorFinish_PaintColorAnswer", RuleVariableTypes.Question, winProps.QV17_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) <> "A-23 gentek black") OrElse
             (Me.CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV20_Hardware_LumaInteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Interior Handle Color")) = "Color Match" AndAlso
             Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso
             Me.CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Question, winProps.QV21_ColorFinish_InteriorColorAnswer, RuleSections.None, "Color / Finish", "Interior Color")) <> "A-19 gentek commercial brown" AndAlso
             Me.CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Question, winProps.QV21_ColorFinish_InteriorColorAnswer, RuleSections.None, "Color / Finish", "Interior Color")) <> "A-23 gentek black") Then
            ruleValue = "S---VW"
            ' rc carries the chosen code forward, and a later rule that also matches replaces it.
            rc = ruleValue
            ' The entry repeats the rule number given to SetMainProperties and the code just
            ' stored, so each match is logged once under its own rule.
            Me.AddHistoryLogEntryStandardValueRule(87198, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Stored, BomHistoryTargets.WindowPartIDValue, "S---VW")
        End If

        ' Rule 87199 is set on oRule before its condition runs, for the same reason as rule 87198.
        oRule.SetMainProperties(87199, 0, 0, 499, 0, 0) 'L---BR''''''''''''''''''''''''''''''''''''
        ' Mirrors rule 87198 for brown: the handle colour is Brown, or Color Match with the
        ' applicable colour equal to "A-19 gentek commercial brown", chosen by the same Paint
        ' answer mapping. Example: Color Match, Paint "Yes (Exterior and Interior Same)", Paint
        ' Color "A-19 gentek commercial brown" fails 87198 on its inequality but matches here,
        ' giving "L---BR".
        If Me.CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV20_Hardware_LumaInteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Interior Handle Color")) = "Brown" OrElse
                (Me.CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV20_Hardware_LumaInteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Interior Handle Color")) = "Color Match" AndAlso
                 Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Interior" AndAlso
                 Me.CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Question, winProps.QV21_ColorFinish_InteriorColorAnswer, RuleSections.None, "Color / Finish", "Interior Color")) = "A-19 gentek commercial brown") OrElse
                (Me.CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV20_Hardware_LumaInteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Interior Handle Color")) = "Color Match" AndAlso
                 Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso
                 Me.CSRuleVariableValue(oRule, New RuleVariable("QV17_ColorFinish_PaintColorAnswer", RuleVariableTypes.Question, winProps.QV17_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown") OrElse
                (Me.CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV20_Hardware_LumaInteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Interior Handle Color")) = "Color Match" AndAlso
                 Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso
                 Me.CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Question, winProps.QV21_ColorFinish_InteriorColorAnswer, RuleSections.None, "Color / Finish", "Interior Color")) = "A-19 gentek commercial brown") Then
            ruleValue = "L---BR"
            rc = ruleValue
            Me.AddHistoryLogEntryStandardValueRule(87199, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Stored, BomHistoryTargets.WindowPartIDValue, "L---BR")
        End If

        ' Rule 87200 is set on oRule before its condition runs, for the same reason as the other
        ' two rules.
        oRule.SetMainProperties(87200, 0, 0, 499, 0, 0) 'L---BK''''''''''''''''''''''''''''''''''''
        ' Same structure for black: the handle colour is Black, or Color Match with the applicable
        ' colour equal to "A-23 gentek black". Example: Color Match, Paint "Yes (Exterior and
        ' Interior Different)", Interior Color "A-23 gentek black" gives "L---BK". Since this rule
        ' is tested last, it would win if an earlier rule had also matched.
        If Me.CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV20_Hardware_LumaInteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Interior Handle Color")) = "Black" OrElse
                (Me.CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV20_Hardware_LumaInteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Interior Handle Color")) = "Color Match" AndAlso
                 Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Interior" AndAlso
                 Me.CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Question, winProps.QV21_ColorFinish_InteriorColorAnswer, RuleSections.None, "Color / Finish", "Interior Color")) = "A-23 gentek black") OrElse
                (Me.CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV20_Hardware_LumaInteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Interior Handle Color")) = "Color Match" AndAlso
                 Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso
                 Me.CSRuleVariableValue(oRule, New RuleVariable("QV17_ColorFinish_PaintColorAnswer", RuleVariableTypes.Question, winProps.QV17_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) = "A-23 gentek black") OrElse
                (Me.CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Question, winProps.QV20_Hardware_LumaInteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Interior Handle Color")) = "Color Match" AndAlso
                 Me.CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso
                 Me.CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Question, winProps.QV21_ColorFinish_InteriorColorAnswer, RuleSections.None, "Color / Finish", "Interior Color")) = "A-23 gentek black") Then
            ruleValue = "L---BK"
            rc = ruleValue
            Me.AddHistoryLogEntryStandardValueRule(87200, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Stored, BomHistoryTargets.WindowPartIDValue, "L---BK")
        End If

        ' Returns the code of the last matching rule, or the incoming rc when none matched. That
        ' happens, for example, when the handle colour is Color Match but the Paint answer is none
        ' of the three tested values, or when the handle colour is some other answer.
        Return rc
    End Function

End Class
