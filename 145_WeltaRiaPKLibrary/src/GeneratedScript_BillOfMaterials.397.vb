' Builds a part ID value for a window part by adding a two-letter colour suffix to the code passed
' in, based on questionnaire answers. The one function runs three rules in a fixed order: 87510
' adds WH, 87511 adds BR and 87512 adds BK. Each rule first loads its id into the shared BOMRule,
' then checks the interior handle colour answer. When that answer is "Color Match", the rule also
' checks the paint answer and the colour answer that the paint answer selects. A rule that passes
' adds its suffix to rc and writes a history entry with the code built so far, and the function
' returns rc after all three rules.
Imports System
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Data.SqlClient


Imports ZALDETIA.DataServices
Imports ZALDETIA.Experient.PICKBOM


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " Window Part ID Value Methods "
#Region " Case 495 "
    ''' <summary>
    ''' rc is passed ByVal, so the caller's string is not changed and the caller must use the return
    ''' value. oRule is reused by all three rules, and winProps supplies every answer tested. For
    ''' example, rc "X123" with handle colour "Black" returns "X123BK".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case495_R87529(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC495, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Holds the suffix of the last rule that passed, for appending and logging. The caller
        ' gets rc, not this variable.
        Dim strReturn As String = String.Empty

        ' The rule's properties are set before its condition because the same oRule is passed into
        ' every CSRuleVariableValue call in that condition. If this line moved below the If, the
        ' checks would see whatever state oRule arrived with.
        oRule.SetMainProperties(87510, 0, 0, 495, 0, 0)
        ' WH matches when the handle colour is "White", or when it is "Color Match" and the
        ' selected colour is neither brown nor black. The paint answers "Interior" and "Yes
        ' (Exterior and Interior Different)" select the interior colour (QV10). "Yes (Exterior and
        ' Interior Same)" selects the paint colour (QV11). Any other paint answer fails all three
        ' Color Match groups. Because AndAlso and OrElse short-circuit, later answers are read
        ' only when earlier tests leave the result open. Example: Color Match, Same and paint
        ' colour "A-23 gentek black" fails here but passes rule 87512.
        If ((CSRuleVariableValue(oRule, New RuleVariable("QV23_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV23_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Interior Handle Color")) = "White" OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV23_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV23_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Interior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Questionnaire, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Interior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Hardware, "Color / Finish", "Interior Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Hardware, "Color / Finish", "Interior Color")) <> "A-23 gentek black")) OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV23_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV23_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Interior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Questionnaire, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.Hardware, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.Hardware, "Color / Finish", "Paint Color")) <> "A-23 gentek black") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV23_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV23_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Interior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Questionnaire, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Hardware, "Color / Finish", "Interior Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Hardware, "Color / Finish", "Interior Color")) <> "A-23 gentek black")) Then
            strReturn = "WH"
            ' The suffix is added to whatever rc already holds, including any suffix added by an
            ' earlier rule in this function.
            rc += strReturn
            ' The entry is logged after the append, so it records the full code with the suffix,
            ' plus the suffix on its own.
            Me.AddHistoryLogEntryStandardValueRule(87510, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.PartIDValue, "WH")
        End If

        ' Loads rule 87511 into oRule, replacing the properties left by rule 87510, before its
        ' condition reads any answers.
        oRule.SetMainProperties(87511, 0, 0, 495, 0, 0)
        ' BR mirrors the WH test: the same choice of colour answer for each paint answer, but it
        ' tests for equality with the brown colour instead of inequality. When each variable reads
        ' the same in every call, a Color Match answer with one of the three paint answers meets
        ' exactly one of the three rules.
        If ((CSRuleVariableValue(oRule, New RuleVariable("QV23_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV23_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Interior Handle Color")) = "Brown" OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV23_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV23_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Interior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Questionnaire, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Interior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Hardware, "Color / Finish", "Interior Color")) = "A-19 gentek commercial brown")) OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV23_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV23_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Interior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Questionnaire, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.Hardware, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV23_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV23_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Interior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Questionnaire, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Hardware, "Color / Finish", "Interior Color")) = "A-19 gentek commercial brown")) Then
            strReturn = "BR"
            ' If an earlier rule also passed, rc now carries both suffixes, for example
            ' "X123WHBR".
            rc += strReturn
            ' Logs the code built so far under rule id 87511, alongside the BR suffix.
            Me.AddHistoryLogEntryStandardValueRule(87511, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.PartIDValue, "BR")
        End If

        ' Loads rule 87512 into oRule so the black checks run with this rule's id rather than
        ' 87511's.
        oRule.SetMainProperties(87512, 0, 0, 495, 0, 0)
        ' BK matches on handle colour "Black", or on Color Match where the selected colour answer
        ' is "A-23 gentek black". Example: Color Match, paint "Interior" and interior colour "A-23
        ' gentek black" passes here but fails both earlier rules.
        If ((CSRuleVariableValue(oRule, New RuleVariable("QV23_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV23_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Interior Handle Color")) = "Black" OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV23_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV23_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Interior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Questionnaire, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Interior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Hardware, "Color / Finish", "Interior Color")) = "A-23 gentek black")) OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV23_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV23_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Interior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Questionnaire, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.Hardware, "Color / Finish", "Paint Color")) = "A-23 gentek black") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV23_Hardware_LumaInteriorHandleColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV23_Hardware_LumaInteriorHandleColorAnswer, RuleSections.Hardware, "Hardware", "Luma Interior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Questionnaire, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Hardware, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Questionnaire, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Hardware, "Color / Finish", "Interior Color")) = "A-23 gentek black")) Then
            strReturn = "BK"
            ' BK is the last suffix added, so it always ends up after any WH or BR added above.
            rc += strReturn
            ' Logs the final appended code with the BK suffix under rule id 87512.
            Me.AddHistoryLogEntryStandardValueRule(87512, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.PartIDValue, "BK")
        End If

        ' If no rule passes, for instance when the handle answer is none of White, Brown, Black or
        ' Color Match, rc comes back exactly as given.
        Return rc
    End Function
#End Region
#End Region

End Class
