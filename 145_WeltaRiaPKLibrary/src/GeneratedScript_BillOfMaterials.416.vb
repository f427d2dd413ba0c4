' Derives a bill-of-materials part code for one window part from the window's series number and
' its base color and paint answers, then appends a fixed suffix. The function builds a rule
' context and a window-info snapshot once, then runs five conditional groups in order. Each group
' stamps its rule number on the shared context, ORs several series and color tests, and on a match
' replaces the running value and records a history entry. Later groups overwrite earlier ones, so
' the last matching group among the first five decides the prefix. A final unconditional group
' appends "HSCSCL", and the combined string is returned.
Option Strict Off
Option Explicit On

Imports WeltaRia
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
    ''' <summary>
    ''' Returns the code for PartID within AssemblyID; the two IDs only tag the history log entries,
    ''' and every decision comes from SourceWindow. Example: series 4 with base color "White #141",
    ''' where no later group matches, gives "R600WV" and then "R600WVHSCSCL".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case505(SourceWindow As AWindow, AssemblyID As Integer, PartID As Integer) As String
        ' Starts empty so that, when no colored group matches, the final append yields just
        ' "HSCSCL".
        Dim Value As String = String.Empty
        Dim SourceWin = SourceWindow
        Dim Wrapping As MIREVELWrapping = Nothing
        Dim Grilleapp As AGrilleApp = Nothing
        ' The parent wrapping and grille application are read off the window so they can be
        ' carried in the rule context built next.
        Wrapping = SourceWin.ParentWrapping
        Grilleapp = SourceWin.Grilleapp
        ' One rule context is reused by every group and only its main properties change between
        ' groups, so its window, wrapping and grille app stay fixed for the whole call.
        Dim RuleMain = New BOMRule() With {.Window = SourceWin, .Wrapping = Wrapping, .GrilleApp = Grilleapp}
        Dim Evaluate As String = String.Empty
        ' Each group's first test assigns this flag outright instead of ORing into it, which stops
        ' a match in one group from carrying into the next.
        Dim bEvaluatedTrue As Boolean
        ' Built once and read by every test below, so all groups see the same series ID and answer
        ' values for this window.
        Dim WindowInfo_WNPC505 = New WindowInfo_WNPC505(SourceWin)
        ' Stamps rule 87619 on the shared context before any of its tests run. The
        ' CSRuleVariableValue calls below receive that context, so moving this after them would
        ' evaluate them under whatever properties the context held before. The same number is
        ' repeated in the history entry.
        RuleMain.SetMainProperties(87619, 0, 0, 505, 0, 0)
        ' Each following line runs only while the flag is still False, so the alternatives act as
        ' one OR chain that stops at the first true one. Within a line, AndAlso skips the answer
        ' lookup when the series test fails.
        bEvaluatedTrue = ((WindowInfo_WNPC505.iSeriesID = 4) AndAlso (CSRuleVariableValue(RuleMain, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV2_BaseColor_BaseColorAnswer, RuleSections.QV2_BaseColor, "Base Color", "Base Color")) = "White #141"))
        If Not bEvaluatedTrue Then bEvaluatedTrue = ((WindowInfo_WNPC505.iSeriesID = 2) AndAlso (CSRuleVariableValue(RuleMain, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV2_BaseColor_BaseColorAnswer, RuleSections.QV2_BaseColor, "Base Color", "Base Color")) = "White #141"))
        ' Series 19 and 24 test the exterior aluminum base color answer rather than the plain base
        ' color, and accept more than one color, each as its own alternative.
        If Not bEvaluatedTrue Then bEvaluatedTrue = ((WindowInfo_WNPC505.iSeriesID = 19) AndAlso (CSRuleVariableValue(RuleMain, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.QV2_BaseColor, "Base Color", "Exterior Aluminum Base Color")) = "White #141"))
        If Not bEvaluatedTrue Then bEvaluatedTrue = ((WindowInfo_WNPC505.iSeriesID = 19) AndAlso (CSRuleVariableValue(RuleMain, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.QV2_BaseColor, "Base Color", "Exterior Aluminum Base Color")) = "Clear Anodized"))
        If Not bEvaluatedTrue Then bEvaluatedTrue = ((WindowInfo_WNPC505.iSeriesID = 5) AndAlso (CSRuleVariableValue(RuleMain, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV2_BaseColor_BaseColorAnswer, RuleSections.QV2_BaseColor, "Base Color", "Base Color")) = "White #141"))
        If Not bEvaluatedTrue Then bEvaluatedTrue = ((WindowInfo_WNPC505.iSeriesID = 22) AndAlso (CSRuleVariableValue(RuleMain, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV2_BaseColor_BaseColorAnswer, RuleSections.QV2_BaseColor, "Base Color", "Base Color")) = "White #141"))
        If Not bEvaluatedTrue Then bEvaluatedTrue = ((WindowInfo_WNPC505.iSeriesID = 23) AndAlso (CSRuleVariableValue(RuleMain, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV2_BaseColor_BaseColorAnswer, RuleSections.QV2_BaseColor, "Base Color", "Base Color")) = "White #141"))
        If Not bEvaluatedTrue Then bEvaluatedTrue = ((WindowInfo_WNPC505.iSeriesID = 24) AndAlso (CSRuleVariableValue(RuleMain, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.QV2_BaseColor, "Base Color", "Exterior Aluminum Base Color")) = "White #141"))
        ' Series 24 accepts three exterior colors in this group, and any one of them sets the
        ' white code.
        If Not bEvaluatedTrue Then bEvaluatedTrue = ((WindowInfo_WNPC505.iSeriesID = 24) AndAlso (CSRuleVariableValue(RuleMain, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.QV2_BaseColor, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)"))
        If Not bEvaluatedTrue Then bEvaluatedTrue = ((WindowInfo_WNPC505.iSeriesID = 24) AndAlso (CSRuleVariableValue(RuleMain, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.QV2_BaseColor, "Base Color", "Exterior Aluminum Base Color")) = "Clear Anodized"))
        If Not bEvaluatedTrue Then bEvaluatedTrue = ((WindowInfo_WNPC505.iSeriesID = 21) AndAlso (CSRuleVariableValue(RuleMain, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV2_BaseColor_BaseColorAnswer, RuleSections.QV2_BaseColor, "Base Color", "Base Color")) = "White #141"))
        ' A match replaces Value outright; nothing here checks whether an earlier group already
        ' set it.
        If bEvaluatedTrue Then
            Evaluate = "R600WV"
            Value = Evaluate
            ' Logged as an Assigned action against the standard value, with this group's rule
            ' number, the literal code, and -1 in the two other ID positions.
            AddHistoryLogEntryStandardValueRule(87619, Value, AssemblyID, -1, PartID, -1, BomHistoryActions.Assigned, BomHistoryTargets.StandardValue, "R600WV")

        End If
        'Group Index: 1
        RuleMain.SetMainProperties(69549, 0, 0, 505, 0, 0)
        ' The first two alternatives check only the exterior aluminum color, with no series test,
        ' so they can match any series.
        bEvaluatedTrue = (CSRuleVariableValue(RuleMain, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.QV2_BaseColor, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (A19)")
        If Not bEvaluatedTrue Then bEvaluatedTrue = (CSRuleVariableValue(RuleMain, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.QV2_BaseColor, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)")
        ' The paint-based alternatives cover every series except 5 and 21. They need both the
        ' paint answer, in one of three listed wordings, and the exterior color to match.
        If Not bEvaluatedTrue Then bEvaluatedTrue = (Not (WindowInfo_WNPC505.iSeriesID = 5) AndAlso Not (WindowInfo_WNPC505.iSeriesID = 21) AndAlso (CSRuleVariableValue(RuleMain, New RuleVariable("QV5_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV5_ColorFinish_PaintAnswer, RuleSections.QV2_BaseColor, "Color / Finish", "Paint")) = "Exterior") AndAlso (CSRuleVariableValue(RuleMain, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.QV2_BaseColor, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown"))
        If Not bEvaluatedTrue Then bEvaluatedTrue = (Not (WindowInfo_WNPC505.iSeriesID = 5) AndAlso Not (WindowInfo_WNPC505.iSeriesID = 21) AndAlso (CSRuleVariableValue(RuleMain, New RuleVariable("QV5_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV5_ColorFinish_PaintAnswer, RuleSections.QV2_BaseColor, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)") AndAlso (CSRuleVariableValue(RuleMain, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.QV2_BaseColor, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown"))
        If Not bEvaluatedTrue Then bEvaluatedTrue = (Not (WindowInfo_WNPC505.iSeriesID = 5) AndAlso Not (WindowInfo_WNPC505.iSeriesID = 21) AndAlso (CSRuleVariableValue(RuleMain, New RuleVariable("QV5_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV5_ColorFinish_PaintAnswer, RuleSections.QV2_BaseColor, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)") AndAlso (CSRuleVariableValue(RuleMain, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.QV2_BaseColor, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown"))
        ' Sets "R600BR". If group 0 already matched, its "R600WV" is discarded here, although both
        ' history entries remain logged.
        If bEvaluatedTrue Then
            Evaluate = "R600BR"
            Value = Evaluate
            AddHistoryLogEntryStandardValueRule(69549, Value, AssemblyID, -1, PartID, -1, BomHistoryActions.Assigned, BomHistoryTargets.StandardValue, "R600BR")

        End If
        'Group Index: 2
        RuleMain.SetMainProperties(69548, 0, 0, 505, 0, 0)
        ' Series 4, 2, 19, 5, 22, 23, 24 and 21 each match on "Black (A23)", and series 24 also
        ' accepts "Black (K-90421)". Series 1 can reach this group only through the paint
        ' alternatives below.
        bEvaluatedTrue = ((WindowInfo_WNPC505.iSeriesID = 4) AndAlso (CSRuleVariableValue(RuleMain, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.QV2_BaseColor, "Base Color", "Exterior Aluminum Base Color")) = "Black (A23)"))
        If Not bEvaluatedTrue Then bEvaluatedTrue = ((WindowInfo_WNPC505.iSeriesID = 2) AndAlso (CSRuleVariableValue(RuleMain, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.QV2_BaseColor, "Base Color", "Exterior Aluminum Base Color")) = "Black (A23)"))
        If Not bEvaluatedTrue Then bEvaluatedTrue = ((WindowInfo_WNPC505.iSeriesID = 19) AndAlso (CSRuleVariableValue(RuleMain, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.QV2_BaseColor, "Base Color", "Exterior Aluminum Base Color")) = "Black (A23)"))
        If Not bEvaluatedTrue Then bEvaluatedTrue = ((WindowInfo_WNPC505.iSeriesID = 5) AndAlso (CSRuleVariableValue(RuleMain, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.QV2_BaseColor, "Base Color", "Exterior Aluminum Base Color")) = "Black (A23)"))
        ' Uses the same three paint wordings as the brown group, here paired with the black
        ' exterior color, and again excludes series 5 and 21.
        If Not bEvaluatedTrue Then bEvaluatedTrue = (Not (WindowInfo_WNPC505.iSeriesID = 5) AndAlso Not (WindowInfo_WNPC505.iSeriesID = 21) AndAlso (CSRuleVariableValue(RuleMain, New RuleVariable("QV5_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV5_ColorFinish_PaintAnswer, RuleSections.QV2_BaseColor, "Color / Finish", "Paint")) = "Exterior") AndAlso (CSRuleVariableValue(RuleMain, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.QV2_BaseColor, "Color / Finish", "Exterior Color")) = "A-23 gentek black"))
        If Not bEvaluatedTrue Then bEvaluatedTrue = (Not (WindowInfo_WNPC505.iSeriesID = 21) AndAlso Not (WindowInfo_WNPC505.iSeriesID = 5) AndAlso (CSRuleVariableValue(RuleMain, New RuleVariable("QV5_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV5_ColorFinish_PaintAnswer, RuleSections.QV2_BaseColor, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)") AndAlso (CSRuleVariableValue(RuleMain, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.QV2_BaseColor, "Color / Finish", "Exterior Color")) = "A-23 gentek black"))
        If Not bEvaluatedTrue Then bEvaluatedTrue = (Not (WindowInfo_WNPC505.iSeriesID = 5) AndAlso Not (WindowInfo_WNPC505.iSeriesID = 21) AndAlso (CSRuleVariableValue(RuleMain, New RuleVariable("QV5_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV5_ColorFinish_PaintAnswer, RuleSections.QV2_BaseColor, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)") AndAlso (CSRuleVariableValue(RuleMain, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.QV2_BaseColor, "Color / Finish", "Exterior Color")) = "A-23 gentek black"))
        If Not bEvaluatedTrue Then bEvaluatedTrue = ((WindowInfo_WNPC505.iSeriesID = 22) AndAlso (CSRuleVariableValue(RuleMain, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.QV2_BaseColor, "Base Color", "Exterior Aluminum Base Color")) = "Black (A23)"))
        If Not bEvaluatedTrue Then bEvaluatedTrue = ((WindowInfo_WNPC505.iSeriesID = 23) AndAlso (CSRuleVariableValue(RuleMain, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.QV2_BaseColor, "Base Color", "Exterior Aluminum Base Color")) = "Black (A23)"))
        If Not bEvaluatedTrue Then bEvaluatedTrue = ((WindowInfo_WNPC505.iSeriesID = 24) AndAlso (CSRuleVariableValue(RuleMain, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.QV2_BaseColor, "Base Color", "Exterior Aluminum Base Color")) = "Black (A23)"))
        If Not bEvaluatedTrue Then bEvaluatedTrue = ((WindowInfo_WNPC505.iSeriesID = 24) AndAlso (CSRuleVariableValue(RuleMain, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.QV2_BaseColor, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)"))
        If Not bEvaluatedTrue Then bEvaluatedTrue = ((WindowInfo_WNPC505.iSeriesID = 21) AndAlso (CSRuleVariableValue(RuleMain, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.QV2_BaseColor, "Base Color", "Exterior Aluminum Base Color")) = "Black (A23)"))
        ' Overwrites any brown or white code set by the groups above.
        If bEvaluatedTrue Then
            Evaluate = "R600BK"
            Value = Evaluate
            AddHistoryLogEntryStandardValueRule(69548, Value, AssemblyID, -1, PartID, -1, BomHistoryActions.Assigned, BomHistoryTargets.StandardValue, "R600BK")

        End If
        'Group Index: 3
        RuleMain.SetMainProperties(86966, 0, 0, 505, 0, 0)
        ' A slate exterior aluminum color matches regardless of series, like the first two brown
        ' tests.
        bEvaluatedTrue = (CSRuleVariableValue(RuleMain, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.QV2_BaseColor, "Base Color", "Exterior Aluminum Base Color")) = "Slate (A33)")
        ' Slate through paint follows the same pattern as brown and black: it requires the paint
        ' answer and the exterior color, and excludes series 5 and 21.
        If Not bEvaluatedTrue Then bEvaluatedTrue = (Not (WindowInfo_WNPC505.iSeriesID = 5) AndAlso Not (WindowInfo_WNPC505.iSeriesID = 21) AndAlso (CSRuleVariableValue(RuleMain, New RuleVariable("QV5_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV5_ColorFinish_PaintAnswer, RuleSections.QV2_BaseColor, "Color / Finish", "Paint")) = "Exterior") AndAlso (CSRuleVariableValue(RuleMain, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.QV2_BaseColor, "Color / Finish", "Exterior Color")) = "A-33 gentek slate"))
        If Not bEvaluatedTrue Then bEvaluatedTrue = (Not (WindowInfo_WNPC505.iSeriesID = 5) AndAlso Not (WindowInfo_WNPC505.iSeriesID = 21) AndAlso (CSRuleVariableValue(RuleMain, New RuleVariable("QV5_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV5_ColorFinish_PaintAnswer, RuleSections.QV2_BaseColor, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)") AndAlso (CSRuleVariableValue(RuleMain, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.QV2_BaseColor, "Color / Finish", "Exterior Color")) = "A-33 gentek slate"))
        If Not bEvaluatedTrue Then bEvaluatedTrue = (Not (WindowInfo_WNPC505.iSeriesID = 5) AndAlso Not (WindowInfo_WNPC505.iSeriesID = 21) AndAlso (CSRuleVariableValue(RuleMain, New RuleVariable("QV5_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV5_ColorFinish_PaintAnswer, RuleSections.QV2_BaseColor, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)") AndAlso (CSRuleVariableValue(RuleMain, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.QV2_BaseColor, "Color / Finish", "Exterior Color")) = "A-33 gentek slate"))
        If bEvaluatedTrue Then
            Evaluate = "R600SL"
            Value = Evaluate
            AddHistoryLogEntryStandardValueRule(86966, Value, AssemblyID, -1, PartID, -1, BomHistoryActions.Assigned, BomHistoryTargets.StandardValue, "R600SL")

        End If
        'Group Index: 4
        RuleMain.SetMainProperties(69550, 0, 0, 505, 0, 0)
        ' For series 1 this holds for any returned exterior aluminum value other than the exact
        ' text "Commercial Brown (A19)". Example: series 1 with "Slate (A33)" gets "R600SL" from
        ' group 3 and then "T600WH" here, giving "T600WHHSCSCL". With "Commercial Brown (A19)" it
        ' keeps "R600BR".
        bEvaluatedTrue = ((WindowInfo_WNPC505.iSeriesID = 1) AndAlso (CSRuleVariableValue(RuleMain, New RuleVariable("QV3_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV3_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.QV2_BaseColor, "Base Color", "Exterior Aluminum Base Color")) <> "Commercial Brown (A19)"))
        ' Any series whose base color answer is "Cream White #137" also gets this code.
        If Not bEvaluatedTrue Then bEvaluatedTrue = (CSRuleVariableValue(RuleMain, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, WindowInfo_WNPC505.QV2_BaseColor_BaseColorAnswer, RuleSections.QV2_BaseColor, "Base Color", "Base Color")) = "Cream White #137")
        ' This is the last overwriting group, so a match here wins over every earlier group.
        If bEvaluatedTrue Then
            Evaluate = "T600WH"
            Value = Evaluate
            AddHistoryLogEntryStandardValueRule(69550, Value, AssemblyID, -1, PartID, -1, BomHistoryActions.Assigned, BomHistoryTargets.StandardValue, "T600WH")

        End If
        'Group Index: 5
        bEvaluatedTrue = True
        ' The flag is forced True just above, so this block always runs. No SetMainProperties call
        ' precedes it. Because it makes no rule-variable lookups, the context still holding rule
        ' 69550 has no effect on it.
        If bEvaluatedTrue Then
            Evaluate = "HSCSCL"
            ' Appends with &= instead of assigning, so the suffix follows whatever prefix the
            ' groups left, or stands alone when Value is still empty.
            Value &= Evaluate
            ' Logged as Appended with rule number 69551. The Value passed is the full concatenated
            ' code, not just the suffix.
            AddHistoryLogEntryStandardValueRule(69551, Value, AssemblyID, -1, PartID, -1, BomHistoryActions.Appended, BomHistoryTargets.StandardValue, "HSCSCL")

        End If
        ' The result is never empty, because the last group always appends its suffix.
        Return Value
    End Function


End Class
