' Builds the part-code string for window part 48 from the answers held in a WindowInfo_WNPC48
' object. Each function takes the code built so far in rc, runs its rule tests in order, and
' either appends a short code or replaces rc outright, then returns rc for the caller to pass on.
' Before each test the shared oRule is given that rule's number through SetMainProperties. Each
' change to rc is logged through AddHistoryLogEntryStandardValueRule with the new full code and
' the piece just set. GetWindowPartIDValue_Case48_R85007 starts from a fixed prefix, passes rc
' through the paint-dependent functions in a fixed order, and ends with a fixed suffix, so that
' call order decides the layout of the finished code.
Partial Public Class GeneratedScript_BillOfMaterials
        Inherits NonCS_BillOfMaterials


#Region " Generated Code from Rules "

#Region " Window Part Rules "
#Region " Window Parts for PartID 48 "

    ''' <summary>
    ''' Appends exterior color codes to rc. The six tests are separate If blocks, not Else branches,
    ''' so every rule that matches adds its code in the order written. When none match, rc comes
    ''' back unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case48_R84993(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC48) As String
        ' Holds only the piece about to be added, not the running code, which lives in rc.
        Dim ruleCodeValue As String = String.Empty
        ' oRule is set to this rule's number before its variables are read, and the same number
        ' goes to the history entry below. A rule added here needs both numbers kept in step.
        oRule.SetMainProperties(89493, 0, 0, 48, 0, 0)
        ' AndAlso binds tighter than OrElse, and Not applies to the whole comparison. The test
        ' reads: (series neither 19 nor 24 and base color "White #141"), or exterior aluminum
        ' "White #141" or "White (K-1285)", or (not sliding and frame options color "White
        ' (#141)"). The sliding part is true when sBasePType is null, empty, or lacks "Sliding" in
        ' any letter case. Example: series 19 with base color "White #141" fails the first group
        ' but still gets "W" if the exterior aluminum answer is "White #141".
        If (Not winProps.iSeriesID = 19 AndAlso Not winProps.iSeriesID = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_BaseColorAnswer", RuleVariableTypes.Column, winProps.QV5_BaseColor_BaseColorAnswer, RuleSections.None, "Base Color", "Base Color")) = "White #141") OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Column, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "White #141" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Column, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)" OrElse (Not (Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding", System.StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Column, winProps.QV6_ColorFinish_FrameOptionsColorAnswer, RuleSections.None, "Color / Finish", "Frame Options Color")) = "White (#141)") Then
            ruleCodeValue = "W"
            ' rc grows before logging, so an incoming "X" is logged as "X" then "XW" in full,
            ' while the last argument records just "W".
            rc &= ruleCodeValue
            AddHistoryLogEntryStandardValueRule(89493, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Part, "W")
        End If

        oRule.SetMainProperties(89495, 0, 0, 48, 0, 0)
        ' The two questions spell this color differently, "Cream White #137" and "Cream White
        ' (#137)". Each test is an exact string comparison against the answer text. The frame
        ' options answer only counts when the base product type is not a sliding one, as in the
        ' white rule above.
        If CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_BaseColorAnswer", RuleVariableTypes.Column, winProps.QV5_BaseColor_BaseColorAnswer, RuleSections.None, "Base Color", "Base Color")) = "Cream White #137" OrElse (Not (Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding", System.StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Column, winProps.QV6_ColorFinish_FrameOptionsColorAnswer, RuleSections.None, "Color / Finish", "Frame Options Color")) = "Cream White (#137)") Then
            ruleCodeValue = "C"
            rc &= ruleCodeValue
            AddHistoryLogEntryStandardValueRule(89495, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Part, "C")
        End If

        ' Rules 84995 to 84998 test the same exterior aluminum answer against different texts, so
        ' at most one of them can add a code. A code from them may still follow a "W" or "C"
        ' already added above.
        oRule.SetMainProperties(84995, 0, 0, 48, 0, 0)
        ' OrElse stops at the first match, so the second RuleVariable is only built when the first
        ' spelling fails.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Column, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (A19)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Column, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)" Then
            ruleCodeValue = "BR"
            rc &= ruleCodeValue
            AddHistoryLogEntryStandardValueRule(84995, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Part, "BR")
        End If

        oRule.SetMainProperties(84996, 0, 0, 48, 0, 0)
        ' Accepts either listed spelling of the black answer, in the same way as the brown rule
        ' above.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Column, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Black (A23)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Column, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)" Then
            ruleCodeValue = "BK"
            rc &= ruleCodeValue
            AddHistoryLogEntryStandardValueRule(84996, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Part, "BK")
        End If

        oRule.SetMainProperties(84997, 0, 0, 48, 0, 0)
        ' Clear Anodized and Slate each match a single exact text, with no alternate spelling.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Column, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Clear Anodized" Then
            ruleCodeValue = "A"
            rc &= ruleCodeValue
            AddHistoryLogEntryStandardValueRule(84997, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Part, "A")
        End If

        oRule.SetMainProperties(84998, 0, 0, 48, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Column, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.None, "Base Color", "Exterior Aluminum Base Color")) = "Slate (A33)" Then
            ruleCodeValue = "SL"
            rc &= ruleCodeValue
            AddHistoryLogEntryStandardValueRule(84998, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Part, "SL")
        End If

        ' Returns the input code with zero or more color codes appended, e.g. "X" plus "BR" gives
        ' "XBR".
        Return rc
    End Function

    ''' <summary>
    ''' Appends paint color codes. BR, BK or SL is added when the paint color or exterior color
    ''' names that gentek color, or when the exterior paint answer is "Exterior painted different
    ''' colors" and the screen color names it. The last rule adds "W" when the answer that applies
    ''' names none of the three.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case48_R85000(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC48) As String
        Dim ruleCodeValue As String = String.Empty
        oRule.SetMainProperties(89550, 0, 0, 48, 0, 0)
        ' Three ways to match: paint color, exterior color, or the screen color but only when the
        ' exterior paint answer says "different colors". Any one is enough.
        If CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Column, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Column, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown" OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Column, winProps.QV9_ColorFinish_ExteriorPaintColorAnswer, RuleSections.None, "Color / Finish", "Exterior Paint Color")) = "Exterior painted different colors" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ScreenColorAnswer", RuleVariableTypes.Column, winProps.QV10_ColorFinish_ScreenColorAnswer, RuleSections.None, "Color / Finish", "Screen Color")) = "A-19 gentek commercial brown") Then
            ruleCodeValue = "BR"
            rc &= ruleCodeValue
            AddHistoryLogEntryStandardValueRule(89550, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Part, "BR")
        End If

        oRule.SetMainProperties(89552, 0, 0, 48, 0, 0)
        ' Same three-way test as the brown rule, for "A-23 gentek black".
        If CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Column, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) = "A-23 gentek black" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Column, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) = "A-23 gentek black" OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Column, winProps.QV9_ColorFinish_ExteriorPaintColorAnswer, RuleSections.None, "Color / Finish", "Exterior Paint Color")) = "Exterior painted different colors" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ScreenColorAnswer", RuleVariableTypes.Column, winProps.QV10_ColorFinish_ScreenColorAnswer, RuleSections.None, "Color / Finish", "Screen Color")) = "A-23 gentek black") Then
            ruleCodeValue = "BK"
            rc &= ruleCodeValue
            AddHistoryLogEntryStandardValueRule(89552, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Part, "BK")
        End If

        oRule.SetMainProperties(89554, 0, 0, 48, 0, 0)
        ' Same three-way test again, for "A-33 gentek slate".
        If CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Column, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) = "A-33 gentek slate" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Column, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) = "A-33 gentek slate" OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Column, winProps.QV9_ColorFinish_ExteriorPaintColorAnswer, RuleSections.None, "Color / Finish", "Exterior Paint Color")) = "Exterior painted different colors" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ScreenColorAnswer", RuleVariableTypes.Column, winProps.QV10_ColorFinish_ScreenColorAnswer, RuleSections.None, "Color / Finish", "Screen Color")) = "A-33 gentek slate") Then
            ruleCodeValue = "SL"
            rc &= ruleCodeValue
            AddHistoryLogEntryStandardValueRule(89554, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Part, "SL")
        End If

        ' Rule 89553 runs last in this function, so its "W" is appended after any BR, BK or SL
        ' added above.
        oRule.SetMainProperties(89553, 0, 0, 48, 0, 0)
        ' Four OrElse groups. (1) Paint "Exterior" and (2) paint "Yes (Exterior and Interior
        ' Different)" each need a non-"different colors" exterior paint answer and an exterior
        ' color that is none of the three gentek colors. (3) Paint "Yes (Exterior and Interior
        ' Same)" checks the paint color answer instead. (4) "Different colors" checks the screen
        ' color. Example: paint "Exterior" with exterior color "A-23 gentek black" fails group 1,
        ' so only "BK" is added. Paint "No" can only reach group 4.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Column, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Exterior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Column, winProps.QV9_ColorFinish_ExteriorPaintColorAnswer, RuleSections.None, "Color / Finish", "Exterior Paint Color")) <> "Exterior painted different colors" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Column, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) <> "A-23 gentek black" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Column, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) <> "A-33 gentek slate" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Column, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Column, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Column, winProps.QV9_ColorFinish_ExteriorPaintColorAnswer, RuleSections.None, "Color / Finish", "Exterior Paint Color")) <> "Exterior painted different colors" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Column, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Column, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) <> "A-33 gentek slate" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Column, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) <> "A-23 gentek black") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Column, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Column, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Column, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) <> "A-23 gentek black" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Column, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) <> "A-33 gentek slate") AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Column, winProps.QV9_ColorFinish_ExteriorPaintColorAnswer, RuleSections.None, "Color / Finish", "Exterior Paint Color")) <> "Exterior painted different colors") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Column, winProps.QV9_ColorFinish_ExteriorPaintColorAnswer, RuleSections.None, "Color / Finish", "Exterior Paint Color")) = "Exterior painted different colors" AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ScreenColorAnswer", RuleVariableTypes.Column, winProps.QV10_ColorFinish_ScreenColorAnswer, RuleSections.None, "Color / Finish", "Screen Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ScreenColorAnswer", RuleVariableTypes.Column, winProps.QV10_ColorFinish_ScreenColorAnswer, RuleSections.None, "Color / Finish", "Screen Color")) <> "A-23 gentek black") AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ScreenColorAnswer", RuleVariableTypes.Column, winProps.QV10_ColorFinish_ScreenColorAnswer, RuleSections.None, "Color / Finish", "Screen Color")) <> "A-33 gentek slate") Then
            ruleCodeValue = "W"
            rc &= ruleCodeValue
            AddHistoryLogEntryStandardValueRule(89553, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Part, "W")
        End If

        ' Returns rc with any codes added by the four rules.
        Return rc
    End Function

    ''' <summary>
    ''' Builds the whole code for rule 85007. It sets a prefix, routes rc through helpers chosen by
    ''' the paint answer, then adds a fixed suffix. The incoming rc is discarded at the first step.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case48_R85007(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC48) As String
        Dim ruleCodeValue As String = String.Empty
        ' Always runs and replaces rc rather than appending. It is logged as Init under rule
        ' 85006, not 85007.
        If True Then
            ruleCodeValue = "TH__"
            rc = ruleCodeValue
            AddHistoryLogEntryStandardValueRule(85006, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Init, BomHistoryTargets.Part, "TH__")
        End If

        ' These routing rules pass 0 where the color rules pass 48 to SetMainProperties.
        oRule.SetMainProperties(85812, 0, 0, 0, 0, 0)
        ' Runs for the three painted answers. R85812 can replace the "TH__" prefix outright, so it
        ' has to run before any helper that appends to rc.
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Column, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Exterior" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Column, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Column, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" Then
            rc = GetWindowPartIDValue_Case48_R85812(AssemblyID, PartID, rc, oRule, winProps)
        End If

        oRule.SetMainProperties(85111, 0, 0, 0, 0, 0)
        ' "No" and "Interior" share no answer with the painted set, so for a given paint answer
        ' either R85111 runs or the pair R85812 and R85112 runs, never both. An answer in neither
        ' set, such as an empty one, skips all three helpers.
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Column, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "No" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Column, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Interior" Then
            rc = GetWindowPartIDValue_Case48_R85111(AssemblyID, PartID, rc, oRule, winProps)
        End If

        oRule.SetMainProperties(85112, 0, 0, 0, 0, 0)
        ' Tests the same three answers as the first routing rule, so R85112 runs exactly when
        ' R85812 did, and it receives either "TH__" or "RH__".
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Column, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Exterior" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Column, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Column, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.None, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" Then
            rc = GetWindowPartIDValue_Case48_R85112(AssemblyID, PartID, rc, oRule, winProps)
        End If

        ' Always appends "#BSC" after the paint-dependent helpers, so it is the final suffix.
        ' Example: an empty paint answer gives "TH__#BSC".
        If True Then
            ruleCodeValue = "#BSC"
            rc &= ruleCodeValue
            AddHistoryLogEntryStandardValueRule(85011, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Set, BomHistoryTargets.Part, "#BSC")
        End If

        ' Returns the finished code for the caller to use as the part value.
        Return rc
    End Function

    ''' <summary>
    ''' May swap the "TH__" prefix for "RH__" when neither the paint color nor the exterior color is
    ''' gentek brown or black. Otherwise it returns rc untouched.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case48_R85812(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC48) As String
        Dim ruleCodeValue As String = String.Empty
        oRule.SetMainProperties(85811, 0, 0, 48, 0, 0)
        ' Both answers must avoid brown and black. Slate is not excluded, so paint color "A-33
        ' gentek slate" with any exterior color other than brown or black still gives "RH__".
        ' Paint color "A-23 gentek black" keeps "TH__".
        If (Not CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Column, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_PaintColorAnswer", RuleVariableTypes.Column, winProps.QV7_ColorFinish_PaintColorAnswer, RuleSections.None, "Color / Finish", "Paint Color")) <> "A-23 gentek black") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Column, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Column, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.None, "Color / Finish", "Exterior Color")) <> "A-23 gentek black") Then
            ruleCodeValue = "RH__"
            ' Assigns rather than appends, so anything already in rc is lost. When called from
            ' R85007, rc holds only "TH__" at that point.
            rc = ruleCodeValue
            AddHistoryLogEntryStandardValueRule(85811, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Init, BomHistoryTargets.Part, "RH__")
        End If

        ' rc is unchanged unless the rule matched, and the history entry is written only on a
        ' match.
        Return rc
    End Function

#End Region
#End Region
#End Region

End Class
