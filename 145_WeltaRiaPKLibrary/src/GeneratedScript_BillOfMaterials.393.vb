' Derives a two-letter colour code for a window part from the configured answers and appends it to
' a code string supplied by the caller. The single function evaluates three numbered rules in a
' fixed order against one shared BOMRule object. Before each rule's condition, SetMainProperties
' re-points that object, and the condition then reads answers from the WindowInfo_WNPC495
' properties through CSRuleVariableValue. A matching rule appends its code ("WC", "BC" or "KC")
' and writes a determination entry to the BOM history log under the same rule number. The extended
' string comes back only as the return value, so callers must use the result.
Imports ZALDETIA.BusinessLayerNG.BusinessRules
Imports ZALDETIA.DataLayer.NG
Imports ZALDETIA.DataLayer.NG.DALParadigm30
Imports ZALDETIA.DataLayer.NG.ParadigmConfig

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


#Region "sections for window specs"

    ''' <summary>
    ''' The handle colour answer picks White, Brown or Black directly, while "Color Match" defers to
    ''' the paint answer. "Interior" or "Yes (Exterior and Interior Different)" compares the
    ''' interior colour, and "Yes (Exterior and Interior Same)" compares the paint colour. For
    ''' example, a Color Match handle with paint "Interior" and interior colour A-23 fails the WC
    ''' and BC conditions and returns rc &amp; "KC". Any other handle or paint answer leaves rc
    ''' unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case495_R87519(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, _
                                        ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC495, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' sol holds only the code of the latest matching rule and is never returned; the result is
        ' carried in rc.
        Dim sol As String = String.Empty
        ' Rule 87489 produces WC. Calling SetMainProperties before the If means every
        ' CSRuleVariableValue call in the condition runs while oRule carries this rule's number;
        ' moving it after the condition would evaluate under whatever state oRule already had.
        oRule.SetMainProperties(87489, Nothing, Nothing, 495, Nothing, Nothing)
        ' WC covers an explicit White handle and every Color Match case whose selected colour is
        ' neither A-19 nor A-23. Because those colour tests use <>, an empty or unlisted colour
        ' answer still yields WC, provided the paint answer is one of the three listed values.
        If CSRuleVariableValue(oRule, New RuleVariable("QV23_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Answer, winProps.QV23_Hardware_LumaInteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Interior Handle Color")) = "White" OrElse _
         (CSRuleVariableValue(oRule, New RuleVariable("QV23_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Answer, winProps.QV23_Hardware_LumaInteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Interior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Interior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.None, "Color / Finish", "Interior Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.None, "Color / Finish", "Interior Color")) <> "A-23 gentek black") OrElse _
         (CSRuleVariableValue(oRule, New RuleVariable("QV23_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Answer, winProps.QV23_Hardware_LumaInteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Interior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) <> "A-23 gentek black") OrElse _
         (CSRuleVariableValue(oRule, New RuleVariable("QV23_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Answer, winProps.QV23_Hardware_LumaInteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Interior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.None, "Color / Finish", "Interior Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.None, "Color / Finish", "Interior Color")) <> "A-23 gentek black") Then
            sol = "WC"
            ' rc is passed ByVal, so appending here changes only the local copy that the function
            ' later returns.
            rc &= sol
            ' The log entry repeats the rule number and code of this branch and receives rc after
            ' the code has already been appended, with -1 in the fourth and sixth arguments.
            AddHistoryLogEntryStandardValueRule(87489, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Determination, BomHistoryTargets.StandardValue, "WC")
        End If
        ' Rule 87490 produces BC. It is a separate If rather than an ElseIf, so it is evaluated
        ' even when WC already matched; any exclusion between the codes comes only from the
        ' conditions themselves.
        oRule.SetMainProperties(87490, Nothing, Nothing, 495, Nothing, Nothing)
        ' BC mirrors the WC structure but requires the selected colour to equal A-19, which
        ' matches exactly the Color Match cases that WC rejected for that colour.
        If CSRuleVariableValue(oRule, New RuleVariable("QV23_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Answer, winProps.QV23_Hardware_LumaInteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Interior Handle Color")) = "Brown" OrElse _
         (CSRuleVariableValue(oRule, New RuleVariable("QV23_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Answer, winProps.QV23_Hardware_LumaInteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Interior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Interior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.None, "Color / Finish", "Interior Color")) = "A-19 gentek commercial brown") OrElse _
         (CSRuleVariableValue(oRule, New RuleVariable("QV23_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Answer, winProps.QV23_Hardware_LumaInteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Interior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown") OrElse _
         (CSRuleVariableValue(oRule, New RuleVariable("QV23_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Answer, winProps.QV23_Hardware_LumaInteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Interior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.None, "Color / Finish", "Interior Color")) = "A-19 gentek commercial brown") Then
            sol = "BC"
            ' On a match, rc gains "BC"; for instance an input of "X" with a Brown handle becomes
            ' "XBC".
            rc &= sol
            ' The logged rule number must stay in step with the one passed to SetMainProperties
            ' above, because both identify rule 87490.
            AddHistoryLogEntryStandardValueRule(87490, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Determination, BomHistoryTargets.StandardValue, "BC")
        End If
        ' Rule 87491 produces KC and, like the previous rule, is evaluated regardless of earlier
        ' matches.
        oRule.SetMainProperties(87491, Nothing, Nothing, 495, Nothing, Nothing)
        ' KC requires the selected colour to equal A-23. Given the same answers on every read, the
        ' three conditions split the Color Match cases that have a listed paint answer by the
        ' selected colour: A-19 gives BC, A-23 gives KC, and anything else gives WC.
        If CSRuleVariableValue(oRule, New RuleVariable("QV23_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Answer, winProps.QV23_Hardware_LumaInteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Interior Handle Color")) = "Black" OrElse _
         (CSRuleVariableValue(oRule, New RuleVariable("QV23_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Answer, winProps.QV23_Hardware_LumaInteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Interior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Interior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.None, "Color / Finish", "Interior Color")) = "A-23 gentek black") OrElse _
         (CSRuleVariableValue(oRule, New RuleVariable("QV23_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Answer, winProps.QV23_Hardware_LumaInteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Interior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) = "A-23 gentek black") OrElse _
         (CSRuleVariableValue(oRule, New RuleVariable("QV23_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Answer, winProps.QV23_Hardware_LumaInteriorHandleColorAnswer, RuleSections.None, "Hardware", "Luma Interior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.None, "Color / Finish", "Interior Color")) = "A-23 gentek black") Then
            sol = "KC"
            rc &= sol
            ' Uses the same logging pattern as the other two rules, with the rule number and code
            ' literal specific to KC.
            AddHistoryLogEntryStandardValueRule(87491, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Determination, BomHistoryTargets.StandardValue, "KC")
        End If
        ' Returns the input unchanged when no rule matched; otherwise it is the input followed by
        ' the code of the matching rule.
        Return rc
    End Function

#End Region
End Class
