' Builds a window part ID string for case 46 by running a fixed series of rules against a
' WindowInfo_WNPC46 and its answers, logging each segment it writes through
' AddHistoryLogEntryStandardValueRule. The main function runs in two stages. First, a chain of
' base-colour rules replaces the whole string, so the last rule that fires wins. Then later rules
' prepend or append segments, or hand the string to GetWindowPartIDValue_Case46_R72536, _R72537
' and _R89718, taking back what they return. Two custom conditions are computed once and cached on
' winProps behind CFNotSet flags. Because rc is passed ByVal, every change reaches the caller only
' through the returned value.
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.CommonDataStructures

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    'Rule 72535
    Private Function GetWindowPartIDValue_Case46_R72535(ByVal AssemblyID As Integer, ByVal PartID As Integer, _
                        ByVal rc As String, _
                        ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC46, _
                        ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' sSegment holds only the text the current rule writes, so the history entry and rc are
        ' built from the same value.
        Dim sSegment As String = String.Empty
        Dim bFiresRule As Boolean

        ' This default rule always fires, so rc is "VW" whenever none of the later colour rules
        ' match, whatever the caller passed in.
        bFiresRule = True
        If bFiresRule Then
            sSegment = "VW"
            rc = sSegment
            AddHistoryLogEntryStandardValueRule(71986, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Setting_Value, BomHistoryTargets.PartID, "VW")
        End If

        ' Each rule first loads its own id (89957 here) and case number 46 into oRule, before the
        ' CSRuleVariableValue calls that receive oRule run for that rule.
        oRule.SetMainProperties(89957, 0, 0, 46, 0, 0)
        ' "WH" needs series 24 together with the "White (K-1285)" aluminium base colour; AndAlso
        ' skips the answer lookups as soon as one test fails.
        bFiresRule = winProps.iSeriesID = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Window, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)"
        ' These three lines exclude every listed painted answer, so an unpainted window keeps its
        ' base colour code; any other Paint answer, such as an empty one, passes.
        bFiresRule = bFiresRule AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Window, "Color / Finish", "Paint")) <> "Exterior"
        bFiresRule = bFiresRule AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Window, "Color / Finish", "Paint")) <> "Yes (Exterior and Interior Same)"
        bFiresRule = bFiresRule AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Window, "Color / Finish", "Paint")) <> "Yes (Exterior and Interior Different)"
        If bFiresRule Then
            sSegment = "WH"
            rc = sSegment
            AddHistoryLogEntryStandardValueRule(89957, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Setting_Value, BomHistoryTargets.PartID, "WH")
        End If

        oRule.SetMainProperties(89543, 0, 0, 46, 0, 0)
        bFiresRule = CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_BaseColorAnswer", RuleVariableTypes.Answer, winProps.QV5_BaseColor_BaseColorAnswer, RuleSections.Window, "Base Color", "Base Color")) = "Cream White #137"
        bFiresRule = bFiresRule AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Window, "Color / Finish", "Paint")) <> "Exterior"
        bFiresRule = bFiresRule AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Window, "Color / Finish", "Paint")) <> "Yes (Exterior and Interior Same)"
        bFiresRule = bFiresRule AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Window, "Color / Finish", "Paint")) <> "Yes (Exterior and Interior Different)"
        ' The second group is tried only when the base-colour group failed, which makes the rule
        ' an OR of two AND groups.
        If Not bFiresRule Then
            ' True when sBasePType is null, empty or lacks "Sliding" in any letter case; the null
            ' check comes first so IndexOf is never called on Nothing.
            bFiresRule = Not (((Not String.IsNullOrEmpty(winProps.sBasePType)) AndAlso winProps.sBasePType.IndexOf("Sliding", System.StringComparison.InvariantCultureIgnoreCase) >= 0))
            bFiresRule = bFiresRule AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Answer, winProps.QV6_ColorFinish_FrameOptionsColorAnswer, RuleSections.Window, "Color / Finish", "Frame Options Color")) = "Cream White (#137)"
            bFiresRule = bFiresRule AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Window, "Color / Finish", "Paint")) <> "Exterior"
            bFiresRule = bFiresRule AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Window, "Color / Finish", "Paint")) <> "Yes (Exterior and Interior Same)"
            bFiresRule = bFiresRule AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.Window, "Color / Finish", "Paint")) <> "Yes (Exterior and Interior Different)"
        End If
        If bFiresRule Then
            sSegment = "VC"
            rc = sSegment
            AddHistoryLogEntryStandardValueRule(89543, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Setting_Value, BomHistoryTargets.PartID, "VC")
        End If

        oRule.SetMainProperties(89558, 0, 0, 46, 0, 0)
        ' Black matches on any one of four single answers, or on the pair of answers checked
        ' below; each test runs only while the earlier ones have failed.
        bFiresRule = CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.Window, "Color / Finish", "Paint Color")) = "A-23 gentek black"
        If Not bFiresRule Then bFiresRule = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.Window, "Color / Finish", "Exterior Color")) = "A-23 gentek black"
        If Not bFiresRule Then bFiresRule = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Window, "Base Color", "Exterior Aluminum Base Color")) = "Black (A23)"
        If Not bFiresRule Then bFiresRule = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Window, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)"
        ' This fallback covers windows whose exterior is painted in different colours, judging by
        ' the screen colour answer instead.
        If Not bFiresRule Then
            bFiresRule = CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Answer, winProps.QV9_ColorFinish_ExteriorPaintColorAnswer, RuleSections.Window, "Color / Finish", "Exterior Paint Color")) = "Exterior painted different colors"
            bFiresRule = bFiresRule AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ScreenColorAnswer", RuleVariableTypes.Answer, winProps.QV10_ColorFinish_ScreenColorAnswer, RuleSections.Window, "Color / Finish", "Screen Color")) = "A-23 gentek black"
        End If

        If bFiresRule Then
            sSegment = "BK"
            rc = sSegment
            AddHistoryLogEntryStandardValueRule(89558, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Setting_Value, BomHistoryTargets.PartID, "BK")
        End If

        ' Same structure as the black rule, with brown answers and the segment "BR". Because these
        ' rules run in order, a window matching both black and brown ends as "BR".
        oRule.SetMainProperties(89559, 0, 0, 46, 0, 0)
        bFiresRule = CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.Window, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown"
        If Not bFiresRule Then bFiresRule = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.Window, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown"
        If Not bFiresRule Then bFiresRule = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Window, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (A19)"
        If Not bFiresRule Then bFiresRule = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Window, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)"
        If Not bFiresRule Then
            bFiresRule = CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Answer, winProps.QV9_ColorFinish_ExteriorPaintColorAnswer, RuleSections.Window, "Color / Finish", "Exterior Paint Color")) = "Exterior painted different colors"
            bFiresRule = bFiresRule AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ScreenColorAnswer", RuleVariableTypes.Answer, winProps.QV10_ColorFinish_ScreenColorAnswer, RuleSections.Window, "Color / Finish", "Screen Color")) = "A-19 gentek commercial brown"
        End If

        If bFiresRule Then
            sSegment = "BR"
            rc = sSegment
            AddHistoryLogEntryStandardValueRule(89559, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Setting_Value, BomHistoryTargets.PartID, "BR")
        End If

        ' Slate checks only one base-colour spelling, "Slate (A33)", where black and brown each
        ' check two.
        oRule.SetMainProperties(89560, 0, 0, 46, 0, 0)
        bFiresRule = CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.Window, "Color / Finish", "Paint Color")) = "A-33 gentek slate"
        If Not bFiresRule Then bFiresRule = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.Window, "Color / Finish", "Exterior Color")) = "A-33 gentek slate"
        If Not bFiresRule Then bFiresRule = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Window, "Base Color", "Exterior Aluminum Base Color")) = "Slate (A33)"
        If Not bFiresRule Then
            bFiresRule = CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Answer, winProps.QV9_ColorFinish_ExteriorPaintColorAnswer, RuleSections.Window, "Color / Finish", "Exterior Paint Color")) = "Exterior painted different colors"
            bFiresRule = bFiresRule AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ScreenColorAnswer", RuleVariableTypes.Answer, winProps.QV10_ColorFinish_ScreenColorAnswer, RuleSections.Window, "Color / Finish", "Screen Color")) = "A-33 gentek slate"
        End If

        If bFiresRule Then
            sSegment = "SL"
            rc = sSegment
            AddHistoryLogEntryStandardValueRule(89560, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Setting_Value, BomHistoryTargets.PartID, "SL")
        End If

        ' Clear anodized is the last colour rule, so if it fires it overrides any earlier colour
        ' segment.
        oRule.SetMainProperties(71991, 0, 0, 46, 0, 0)
        bFiresRule = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Window, "Base Color", "Exterior Aluminum Base Color")) = "Clear Anodized"
        If bFiresRule Then
            sSegment = "AN"
            rc = sSegment
            AddHistoryLogEntryStandardValueRule(71991, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Setting_Value, BomHistoryTargets.PartID, "AN")
        End If

        ' While the not-set flag is True, the condition has not yet been computed. Once it is
        ' False, the GoTo skips straight to the cached result in CF_isInstMid24111S.
        If Not winProps.CFNotSet_isInstMid24111S Then
            GoTo no11241Siassign
        End If

        ' The result is stored on winProps and the flag is cleared, so later checks of the same
        ' winProps reuse it instead of calling CustomCondition again.
        winProps.CF_isInstMid24111S = (CustomCondition("isInstMid(241,1,1)=S", New CustomBOMValueConditionParam(oAttributes)))
        winProps.CFNotSet_isInstMid24111S = False
no11241Siassign:
        bFiresRule = winProps.CF_isInstMid24111S
        If bFiresRule Then
            ' When the S condition holds, R72536 wraps the colour code. For example, "WH" becomes
            ' "SV__WHLVC".
            rc = GetWindowPartIDValue_Case46_R72536(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        If Not winProps.CFNotSet_isInstMid24111R Then
            GoTo no11241Riassign
        End If

        ' Same caching pattern as above, for the R condition.
        winProps.CF_isInstMid24111R = (CustomCondition("isInstMid(241,1,1)=R", New CustomBOMValueConditionParam(oAttributes)))
        winProps.CFNotSet_isInstMid24111R = False
no11241Riassign:
        bFiresRule = winProps.CF_isInstMid24111R
        ' R72537 runs either when the R condition holds or when sBasePType does not mention
        ' "Sliding", using the same null-safe test as rule 89543.
        If Not bFiresRule Then
            bFiresRule = Not (((Not String.IsNullOrEmpty(winProps.sBasePType)) AndAlso winProps.sBasePType.IndexOf("Sliding", System.StringComparison.InvariantCultureIgnoreCase) >= 0))
        End If
        If bFiresRule Then
            rc = GetWindowPartIDValue_Case46_R72537(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        ' Rule 89498 appends a "-" separator. It is an OR of five cases tried in order, keyed
        ' mainly on iBasePType 24, 25 or 26.
        oRule.SetMainProperties(89498, 0, 0, 46, 0, 0)
        ' iBasePType 24 qualifies unless the operating panel is on the right; rule 87034 below
        ' covers that right-panel case.
        bFiresRule = winProps.iBasePType = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV12_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Answer, winProps.QV12_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Window, "Unit Type", "Operating Panel (Exterior View)")) <> "Right Operating Panel (Exterior View)"
        If Not bFiresRule Then
            bFiresRule = winProps.iBasePType = 25 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_Screen_ScreenOptionAnswer", RuleVariableTypes.Answer, winProps.QV14_Screen_ScreenOptionAnswer, RuleSections.Window, "Screen", "Screen Option")) = "One Sliding Screen"
            bFiresRule = bFiresRule AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV15_Screen_ScreenSideAnswer", RuleVariableTypes.Answer, winProps.QV15_Screen_ScreenSideAnswer, RuleSections.Window, "Screen", "Screen Side")) <> "Right"
        End If
        If Not bFiresRule Then
            ' With iBasePType 25, two sliding screens qualify only when AssemblyID is 24. Rule
            ' 87034 accepts the same answer only for AssemblyID 39.
            bFiresRule = AssemblyID = 24 AndAlso winProps.iBasePType = 25 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_Screen_ScreenOptionAnswer", RuleVariableTypes.Answer, winProps.QV14_Screen_ScreenOptionAnswer, RuleSections.Window, "Screen", "Screen Option")) = "Two Sliding Screens"
        End If
        If Not bFiresRule Then
            ' iBasePType 26 qualifies here for any assembly except 24, while rule 87034 accepts 26
            ' only for assembly 24.
            bFiresRule = AssemblyID <> 24 AndAlso winProps.iBasePType = 26
        End If
        ' As the last fallback, any window whose sBasePType lacks "Sliding" also gets the
        ' separator.
        If Not bFiresRule Then
            bFiresRule = Not (((Not String.IsNullOrEmpty(winProps.sBasePType)) AndAlso winProps.sBasePType.IndexOf("Sliding", System.StringComparison.InvariantCultureIgnoreCase) >= 0))
        End If
        If bFiresRule Then
            sSegment = "-"
            ' From here on, segments are appended to whatever rc holds at this point, including
            ' text returned by the helper calls above.
            rc = rc & sSegment
            AddHistoryLogEntryStandardValueRule(89498, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenating_Value, BomHistoryTargets.PartID, "-")
        End If

        ' Rule 87034 appends "Q" in the complementary cases: right operating panel, a right-side
        ' single sliding screen, assembly 39 with two screens, or assembly 24 with iBasePType 26.
        oRule.SetMainProperties(87034, 0, 0, 46, 0, 0)
        bFiresRule = winProps.iBasePType = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV12_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.Answer, winProps.QV12_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.Window, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)"
        If Not bFiresRule Then
            bFiresRule = winProps.iBasePType = 25 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_Screen_ScreenOptionAnswer", RuleVariableTypes.Answer, winProps.QV14_Screen_ScreenOptionAnswer, RuleSections.Window, "Screen", "Screen Option")) = "One Sliding Screen"
            bFiresRule = bFiresRule AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV15_Screen_ScreenSideAnswer", RuleVariableTypes.Answer, winProps.QV15_Screen_ScreenSideAnswer, RuleSections.Window, "Screen", "Screen Side")) = "Right"
        End If
        If Not bFiresRule Then
            ' Example: AssemblyID 39, iBasePType 25 and "Two Sliding Screens" skip the screen-side
            ' test and append "Q".
            bFiresRule = AssemblyID = 39 AndAlso winProps.iBasePType = 25 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV14_Screen_ScreenOptionAnswer", RuleVariableTypes.Answer, winProps.QV14_Screen_ScreenOptionAnswer, RuleSections.Window, "Screen", "Screen Option")) = "Two Sliding Screens"
        End If
        If Not bFiresRule Then
            bFiresRule = AssemblyID = 24 AndAlso winProps.iBasePType = 26
        End If
        If bFiresRule Then
            sSegment = "Q"
            rc = rc & sSegment
            AddHistoryLogEntryStandardValueRule(87034, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenating_Value, BomHistoryTargets.PartID, "Q")
        End If

        ' "R" is always appended. Worked example: black paint gives "BK". With iBasePType 24, a
        ' left panel, a "Sliding" sBasePType and both cached conditions False, this gives "BK-"
        ' and then "BK-R".
        bFiresRule = True
        If bFiresRule Then
            sSegment = "R"
            rc = rc & sSegment
            AddHistoryLogEntryStandardValueRule(85780, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenating_Value, BomHistoryTargets.PartID, "R")
        End If

        ' Series ids 21 through 24 are each tested in turn; any one of them routes rc through
        ' R89718.
        bFiresRule = winProps.iSeriesID = 21
        If Not bFiresRule Then bFiresRule = winProps.iSeriesID = 22
        If Not bFiresRule Then bFiresRule = winProps.iSeriesID = 23
        If Not bFiresRule Then bFiresRule = winProps.iSeriesID = 24
        If bFiresRule Then
            ' Whatever R89718 returns becomes the final value, so it can change the string built
            ' so far.
            rc = GetWindowPartIDValue_Case46_R89718(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If

        ' The caller sees only this returned string; the ByVal rc it passed in is left unchanged.
        Return rc
    End Function
    'Rule 72536
    Private Function GetWindowPartIDValue_Case46_R72536(ByVal AssemblyID As Integer, ByVal PartID As Integer, _
                        ByVal rc As String, _
                        ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC46, _
                        ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sSegment As String = String.Empty
        Dim bFiresRule As Boolean

        ' This rule always fires, so every call both prefixes and suffixes rc.
        bFiresRule = True
        If bFiresRule Then
            sSegment = "SV__"
            ' The prefix goes in front of the incoming code and is logged as Adding_Value_Before.
            ' For example, "AN" becomes "SV__AN".
            rc = sSegment & rc
            AddHistoryLogEntryStandardValueRule(51609, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Adding_Value_Before, BomHistoryTargets.PartID, "SV__")
            sSegment = "LVC"
            ' The suffix is added after the prefix step, so the logged values are "SV__AN" and
            ' then "SV__ANLVC".
            rc = rc & sSegment
            AddHistoryLogEntryStandardValueRule(85774, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenating_Value, BomHistoryTargets.PartID, "LVC")
        End If

        ' The caller must assign this result back to its own rc, as the main function does, for
        ' the wrapping to take effect.
        Return rc
    End Function
End Class
