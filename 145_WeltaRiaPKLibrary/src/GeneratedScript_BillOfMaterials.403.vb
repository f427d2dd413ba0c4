' Extends a case-501 window part ID string with a two-letter code for the interior handle colour,
' chosen from the window's question answers. The single function runs three rule tests in a fixed
' order: 87551, 87552, then 87553. Before each test it re-points the shared oRule at that test's
' rule number, then reads answers through CSRuleVariableValue from the WindowInfo_WNPC501
' properties. A matching test appends WC, BC or KC to the incoming rc and records a history entry.
' The function returns the extended string.
Option Strict Off
Option Explicit On

Imports ZALDETIA.DataServices
Imports ZALDETIA.DataEntities
Imports ZALDETIA.BusinessServices
Imports ZALDETIA.BusinessEntities

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " Case-Specific Code "
    '-- *** STVT 1927 *** the old Rule 87581
    Private Function GetWindowPartIDValue_Case501_R87581(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC501, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' Holds the code of the most recently matched rule, so that one value is both appended to
        ' rc and passed to the history log. It is never returned, so its empty start value has no
        ' effect on the result.
        Dim GetValue_Case501_R87581 As String = String.Empty
        ' Each of the three tests reassigns this flag, so each If below sees only its own rule's
        ' outcome. The initial False is never read.
        Dim bFoundRule As Boolean = False

        ' Sets rule 87551 and case 501 on the one BOMRule object that all three tests share. oRule
        ' is handed to every CSRuleVariableValue call below, so this line must stay ahead of them.
        ' Otherwise those calls would see the previous rule's settings.
        oRule.SetMainProperties(87551, 0, 0, 501, 0, 0)
        ' Matches when the handle answer is White. It also matches when the handle answer is Color
        ' Match and the relevant colour is neither A-19 torbeto commercial brown nor A-23 torbeto
        ' black. With Paint set to Interior or Yes (Exterior and Interior Different), the relevant
        ' colour is the Interior Color answer; with Yes (Exterior and Interior Same), it is the
        ' Paint Color answer. OrElse and AndAlso stop once the result is settled, so a White
        ' answer skips every later lookup.
        bFoundRule = CSRuleVariableValue(oRule, _
            New RuleVariable("QV24_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Text, winProps.QV24_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Question, "Hardware", "Luma Interior Handle Color")) = "White" _
            OrElse (CSRuleVariableValue(oRule, _
                New RuleVariable("QV24_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Text, winProps.QV24_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Question, "Hardware", "Luma Interior Handle Color")) = "Color Match" _
            AndAlso CSRuleVariableValue(oRule, _
                New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Question, "Color / Finish", "Paint")) = "Interior" _
            AndAlso CSRuleVariableValue(oRule, _
                New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Text, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Question, "Color / Finish", "Interior Color")) <> "A-19 torbeto commercial brown" _
            AndAlso CSRuleVariableValue(oRule, _
                New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Text, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Question, "Color / Finish", "Interior Color")) <> "A-23 torbeto black") _
            OrElse (CSRuleVariableValue(oRule, _
                New RuleVariable("QV24_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Text, winProps.QV24_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Question, "Hardware", "Luma Interior Handle Color")) = "Color Match" _
            AndAlso CSRuleVariableValue(oRule, _
                New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Question, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" _
            AndAlso CSRuleVariableValue(oRule, _
                New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Text, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.Question, "Color / Finish", "Paint Color")) <> "A-19 torbeto commercial brown" _
            AndAlso CSRuleVariableValue(oRule, _
                New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Text, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.Question, "Color / Finish", "Paint Color")) <> "A-23 torbeto black") _
            OrElse (CSRuleVariableValue(oRule, _
                New RuleVariable("QV24_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Text, winProps.QV24_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Question, "Hardware", "Luma Interior Handle Color")) = "Color Match" _
            AndAlso CSRuleVariableValue(oRule, _
                New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Question, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" _
            AndAlso CSRuleVariableValue(oRule, _
                New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Text, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Question, "Color / Finish", "Interior Color")) <> "A-19 torbeto commercial brown" _
            AndAlso CSRuleVariableValue(oRule, _
                New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Text, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Question, "Color / Finish", "Interior Color")) <> "A-23 torbeto black")

        ' A match appends the code to rc rather than replacing it, so the returned value keeps
        ' whatever prefix the caller passed in.
        If bFoundRule Then
            GetValue_Case501_R87581 = "WC"
            rc &= GetValue_Case501_R87581
            ' Logs rule 87551 with rc already holding the appended code, and with the code alone
            ' as the final argument, recorded as an imported question value against the part.
            AddHistoryLogEntryStandardValueRule(87551, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ImportedQuestionValue, BomHistoryTargets.Part, GetValue_Case501_R87581)
        End If

        ' This is the same question set as 87551 with Brown and A-19 torbeto commercial brown as
        ' equality tests, producing BC.
        oRule.SetMainProperties(87552, 0, 0, 501, 0, 0)
        ' The Color Match branches are the 87551 branches with equality in place of the two
        ' inequalities. An A-19 colour therefore fails 87551 and can land here: Color Match, Paint
        ' Interior and Interior Color A-19 torbeto commercial brown turn rc "P" into "PBC".
        bFoundRule = CSRuleVariableValue(oRule, _
            New RuleVariable("QV24_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Text, winProps.QV24_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Question, "Hardware", "Luma Interior Handle Color")) = "Brown" _
            OrElse (CSRuleVariableValue(oRule, _
                New RuleVariable("QV24_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Text, winProps.QV24_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Question, "Hardware", "Luma Interior Handle Color")) = "Color Match" _
            AndAlso CSRuleVariableValue(oRule, _
                New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Question, "Color / Finish", "Paint")) = "Interior" _
            AndAlso CSRuleVariableValue(oRule, _
                New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Text, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Question, "Color / Finish", "Interior Color")) = "A-19 torbeto commercial brown") _
            OrElse (CSRuleVariableValue(oRule, _
                New RuleVariable("QV24_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Text, winProps.QV24_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Question, "Hardware", "Luma Interior Handle Color")) = "Color Match" _
            AndAlso CSRuleVariableValue(oRule, _
                New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Question, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" _
            AndAlso CSRuleVariableValue(oRule, _
                New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Text, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.Question, "Color / Finish", "Paint Color")) = "A-19 torbeto commercial brown") _
            OrElse (CSRuleVariableValue(oRule, _
                New RuleVariable("QV24_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Text, winProps.QV24_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Question, "Hardware", "Luma Interior Handle Color")) = "Color Match" _
            AndAlso CSRuleVariableValue(oRule, _
                New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Question, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" _
            AndAlso CSRuleVariableValue(oRule, _
                New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Text, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Question, "Color / Finish", "Interior Color")) = "A-19 torbeto commercial brown")

        If bFoundRule Then
            ' Overwrites only the local code variable. rc already carries anything appended
            ' earlier in this call.
            GetValue_Case501_R87581 = "BC"
            rc &= GetValue_Case501_R87581
            ' Logged under 87552 in the same form as 87551, with rc as it stands after this
            ' append.
            AddHistoryLogEntryStandardValueRule(87552, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ImportedQuestionValue, BomHistoryTargets.Part, GetValue_Case501_R87581)
        End If

        ' This is the same structure with Black and A-23 torbeto black, producing KC. For example,
        ' Color Match with Yes (Exterior and Interior Same) and paint colour A-23 torbeto black
        ' turns rc "P" into "PKC".
        oRule.SetMainProperties(87553, 0, 0, 501, 0, 0)
        ' White, Brown and Black are distinct handle answers, and the A-19 / A-23 tests split
        ' Color Match three ways. Given consistent lookups, at most one of the three rules fires
        ' per call, so the order of the blocks does not change which code is added.
        bFoundRule = CSRuleVariableValue(oRule, _
            New RuleVariable("QV24_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Text, winProps.QV24_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Question, "Hardware", "Luma Interior Handle Color")) = "Black" _
            OrElse (CSRuleVariableValue(oRule, _
                New RuleVariable("QV24_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Text, winProps.QV24_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Question, "Hardware", "Luma Interior Handle Color")) = "Color Match" _
            AndAlso CSRuleVariableValue(oRule, _
                New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Question, "Color / Finish", "Paint")) = "Interior" _
            AndAlso CSRuleVariableValue(oRule, _
                New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Text, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Question, "Color / Finish", "Interior Color")) = "A-23 torbeto black") _
            OrElse (CSRuleVariableValue(oRule, _
                New RuleVariable("QV24_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Text, winProps.QV24_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Question, "Hardware", "Luma Interior Handle Color")) = "Color Match" _
            AndAlso CSRuleVariableValue(oRule, _
                New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Question, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" _
            AndAlso CSRuleVariableValue(oRule, _
                New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Text, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.Question, "Color / Finish", "Paint Color")) = "A-23 torbeto black") _
            OrElse (CSRuleVariableValue(oRule, _
                New RuleVariable("QV24_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Text, winProps.QV24_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Question, "Hardware", "Luma Interior Handle Color")) = "Color Match" _
            AndAlso CSRuleVariableValue(oRule, _
                New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Text, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Question, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" _
            AndAlso CSRuleVariableValue(oRule, _
                New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Text, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Question, "Color / Finish", "Interior Color")) = "A-23 torbeto black")

        If bFoundRule Then
            ' Reached only when this block's own test passed, because bFoundRule was reassigned
            ' just above.
            GetValue_Case501_R87581 = "KC"
            rc &= GetValue_Case501_R87581
            ' Logged under 87553 like the other two rules, with the full rc after the append and
            ' the code on its own.
            AddHistoryLogEntryStandardValueRule(87553, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ImportedQuestionValue, BomHistoryTargets.Part, GetValue_Case501_R87581)
        End If

        ' rc is passed ByVal, so the caller's string is untouched and the caller must use this
        ' return value. If no rule matched, rc comes back exactly as passed in. For example, a
        ' Color Match handle with a Paint answer other than the three checked returns "P"
        ' unchanged.
        Return rc

    End Function
    '-- end - *** STVT 1927 *** the old Rule 87581
#End Region

End Class
