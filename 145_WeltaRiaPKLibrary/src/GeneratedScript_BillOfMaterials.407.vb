' Appends a two-letter interior handle colour code to a running part-ID string for a window of
' case 501. It checks three value rules in a fixed order: white, brown, then black. Each rule
' passes if the handle colour answer names the colour directly, or if it is "Color Match" and the
' governing finish colour matches. The paint answer decides which finish colour governs. When a
' rule passes, the code is appended to the returned string and a history entry is logged under
' that rule's number.
Imports ZALDETIA.DataLayer

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' rc is passed ByVal, so each append only changes the local copy, and the caller sees the
    ''' result only through the return value. AssemblyID and PartID are used only in the history
    ''' entries. With "Color Match", the paint answer picks the governing colour: "Interior" and
    ''' "Yes (Exterior and Interior Different)" read the interior colour, and "Yes (Exterior and
    ''' Interior Same)" reads the paint colour. Any other paint answer leaves every block false, so
    ''' rc comes back unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case501_R87591(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC501, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        ' strID holds the code of the last rule that passed and serves only as the appended text.
        Dim strID As String = String.Empty
        Dim blnAns As Boolean
        ' Each block first points oRule at its own rule number, so the variable lookups that
        ' follow are read in that rule's context. The same number is passed to the history entry.
        oRule.SetMainProperties(87571, Nothing, Nothing, 501, Nothing, Nothing)
        ' The direct answer "White" passes outright, and the three "Color Match" variants below
        ' are then skipped by the If Not guards.
        blnAns = (CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Answer, winProps.QV24_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Interior Handle Color")) = "White")
        ' AndAlso short-circuits, so the paint and interior colour lookups run only when the
        ' handle answer is "Color Match". White here means the governing colour is neither of the
        ' two colours that the brown and black rules claim.
        If Not blnAns Then blnAns = (CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Answer, winProps.QV24_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Interior Handle Color")) = "Color Match") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Interior") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Hardware, "Color / Finish", "Interior Color")) <> "A-19 gentek commercial brown") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Hardware, "Color / Finish", "Interior Color")) <> "A-23 gentek black")
        ' The paint colour governs here because exterior and interior are painted the same.
        If Not blnAns Then blnAns = (CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Answer, winProps.QV24_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Interior Handle Color")) = "Color Match") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.Hardware, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.Hardware, "Color / Finish", "Paint Color")) <> "A-23 gentek black")
        ' Separate finishes send the check back to the interior colour, exactly as in the
        ' "Interior" paint case.
        If Not blnAns Then blnAns = (CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Answer, winProps.QV24_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Interior Handle Color")) = "Color Match") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Hardware, "Color / Finish", "Interior Color")) <> "A-19 gentek commercial brown") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Hardware, "Color / Finish", "Interior Color")) <> "A-23 gentek black")
        ' For one handle answer, the white, brown and black conditions exclude each other. At most
        ' one code is appended, assuming each lookup returns the same value every time it is
        ' called.
        If blnAns Then
            strID = "WH"
            ' For example, with rc "X", the string becomes "XWH", and that extended string is also
            ' what gets logged.
            rc = rc & strID
            ' The log records the rule number, the string after the append, and the code that was
            ' added, all tied to the given assembly and part.
            AddHistoryLogEntryStandardValueRule(87571, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Value_Rule_Calc, BomHistoryTargets.V_W_P_Element, "WH")
        End If
        ' The brown rule is evaluated independently of the outcome of the white rule. It mirrors
        ' the white rule's structure but requires the governing colour to equal "A-19 gentek
        ' commercial brown".
        oRule.SetMainProperties(87572, Nothing, Nothing, 501, Nothing, Nothing)
        blnAns = (CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Answer, winProps.QV24_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Interior Handle Color")) = "Brown")
        ' With paint "Interior", a brown interior colour selects brown. The same colour makes the
        ' white rule's second clause fail.
        If Not blnAns Then blnAns = (CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Answer, winProps.QV24_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Interior Handle Color")) = "Color Match") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Interior") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Hardware, "Color / Finish", "Interior Color")) = "A-19 gentek commercial brown")
        If Not blnAns Then blnAns = (CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Answer, winProps.QV24_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Interior Handle Color")) = "Color Match") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.Hardware, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown")
        If Not blnAns Then blnAns = (CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Answer, winProps.QV24_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Interior Handle Color")) = "Color Match") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Hardware, "Color / Finish", "Interior Color")) = "A-19 gentek commercial brown")
        ' The history call must follow the append so that the logged string already carries "BR".
        If blnAns Then
            strID = "BR"
            rc = rc & strID
            AddHistoryLogEntryStandardValueRule(87572, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Value_Rule_Calc, BomHistoryTargets.V_W_P_Element, "BR")
        End If
        ' The black rule uses "A-23 gentek black" as its governing colour.
        oRule.SetMainProperties(87573, Nothing, Nothing, 501, Nothing, Nothing)
        blnAns = (CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Answer, winProps.QV24_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Interior Handle Color")) = "Black")
        If Not blnAns Then blnAns = (CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Answer, winProps.QV24_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Interior Handle Color")) = "Color Match") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Interior") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Hardware, "Color / Finish", "Interior Color")) = "A-23 gentek black")
        If Not blnAns Then blnAns = (CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Answer, winProps.QV24_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Interior Handle Color")) = "Color Match") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.Hardware, "Color / Finish", "Paint Color")) = "A-23 gentek black")
        If Not blnAns Then blnAns = (CSRuleVariableValue(oRule, New RuleVariable("QV24_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Answer, winProps.QV24_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Interior Handle Color")) = "Color Match") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Hardware, "Color / Finish", "Interior Color")) = "A-23 gentek black")
        ' The history entry is logged only when a code is appended, so a window with no matching
        ' rule leaves no entry for these three rule numbers.
        If blnAns Then
            strID = "BK"
            rc = rc & strID
            AddHistoryLogEntryStandardValueRule(87573, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Value_Rule_Calc, BomHistoryTargets.V_W_P_Element, "BK")
        End If
        ' The result is the incoming rc, extended by at most one code, ready for the caller to
        ' keep building the part ID.
        Return rc
    End Function

End Class
