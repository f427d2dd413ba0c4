' Builds window part-number strings for case 47. It tests answers held in a WindowInfo_WNPC47
' against fixed colour and paint strings, and for each rule that matches it either restarts the
' number or appends a code, logging every change through the base class's history helpers.
' GetWindowPartIDValue_Case47_R84973 seeds the number with "TH__", passes it on to R85810, R85114
' and R85115 depending on the Paint answer, and always closes it with "#TSC". The shared BOMRule
' object is changed by each block through SetMainProperties before that block reads any variable
' through it, so each block's reads come after its own set-up call. rc is passed ByVal, so every
' caller has to take the returned string.
Imports WeltaRia.VSAPKLibrary

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Appends zero or more colour codes to rc, one block per rule, each starting with its own
    ''' SetMainProperties call on the shared oRule. The blocks do not exclude each other. With QV7 =
    ''' "A-19 gentek commercial brown" and QV8 = "A-23 gentek black", BR and then BK are both
    ''' appended, turning "X" into "XBRBK".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case47_R84964(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC47) As String
        Dim tempRC As String = String.Empty

        'BR-00001-01 :Commercial Brown (A19)
        oRule.SetMainProperties(89545, 0, 0, 47, 0, 0)

        ' Brown is tried against QV7, then QV8, then the QV9/QV10 pair. Each later test runs only
        ' while bTest is still False, so the first match settles it and later answers are not
        ' read.
        Dim bTest As Boolean = _
            CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Single, winProps.QV7_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) = _
            "A-19 gentek commercial brown"
        If Not bTest Then
            bTest = _
            CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintColorAnswer", RuleVariableTypes.Single, winProps.QV8_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) = _
            "A-19 gentek commercial brown"
        End If
        ' The screen colour QV10 counts only when QV9 says the exterior is painted different
        ' colours; AndAlso skips reading QV10 otherwise.
        If Not bTest Then
            bTest = _
            CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Single, winProps.QV9_ColorFinish_ExteriorPaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Paint Color")) = _
            "Exterior painted different colors" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ScreenColorAnswer", RuleVariableTypes.Single, winProps.QV10_ColorFinish_ScreenColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Screen Color")) = _
            "A-19 gentek commercial brown"
        End If
        If bTest Then
            tempRC = "BR"
            rc = rc & tempRC
            ' rc already holds the new suffix when it is handed to the history log, so the entry
            ' records the running part number after the append, while the last argument names only
            ' the piece added.
            AddHistoryLogEntryStandardValueRule(89545, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartNumber, "BR")
        End If

        'BK-00001-01 :A-23 gentek black
        oRule.SetMainProperties(89547, 0, 0, 47, 0, 0)

        ' Same three-step test as the brown block, against "A-23 gentek black"; it is evaluated
        ' regardless of whether BR was appended.
        bTest = _
            CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Single, winProps.QV7_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) = _
            "A-23 gentek black"
        If Not bTest Then
            bTest = _
            CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintColorAnswer", RuleVariableTypes.Single, winProps.QV8_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) = _
            "A-23 gentek black"
        End If
        If Not bTest Then
            bTest = _
            CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Single, winProps.QV9_ColorFinish_ExteriorPaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Paint Color")) = _
            "Exterior painted different colors" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ScreenColorAnswer", RuleVariableTypes.Single, winProps.QV10_ColorFinish_ScreenColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Screen Color")) = _
            "A-23 gentek black"
        End If
        If bTest Then
            tempRC = "BK"
            rc = rc & tempRC
            AddHistoryLogEntryStandardValueRule(89547, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartNumber, "BK")
        End If

        'SL-00001-01 :A-33 gentek slate
        oRule.SetMainProperties(89548, 0, 0, 47, 0, 0)

        ' Same three-step test again for "A-33 gentek slate", which likewise can add to a number
        ' that already carries BR or BK.
        bTest = _
            CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Single, winProps.QV7_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) = _
            "A-33 gentek slate"
        If Not bTest Then
            bTest = _
            CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintColorAnswer", RuleVariableTypes.Single, winProps.QV8_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) = _
            "A-33 gentek slate"
        End If
        If Not bTest Then
            bTest = _
            CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Single, winProps.QV9_ColorFinish_ExteriorPaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Paint Color")) = _
            "Exterior painted different colors" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ScreenColorAnswer", RuleVariableTypes.Single, winProps.QV10_ColorFinish_ScreenColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Screen Color")) = _
            "A-33 gentek slate"
        End If
        If bTest Then
            tempRC = "SL"
            rc = rc & tempRC
            AddHistoryLogEntryStandardValueRule(89548, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartNumber, "SL")
        End If

        'W-00001-01 :White
        oRule.SetMainProperties(89549, 0, 0, 47, 0, 0)

        ' W is reached through four alternative branches, each tried only if the earlier ones
        ' failed. The first requires Paint = "Exterior", QV9 not "Exterior painted different
        ' colors" and QV7 none of the three gentek colours. For example, Paint = "Exterior", QV9 =
        ' "" and QV7 = "White" makes bTest True here.
        bTest = _
            CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Single, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = _
            "Exterior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Single, winProps.QV9_ColorFinish_ExteriorPaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Paint Color")) <> _
            "Exterior painted different colors"
        ' Folded into bTest with AndAlso so the QV7 exclusions apply only to the "Exterior"
        ' branch; the "Different" branch below repeats them inline.
        bTest = bTest AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Single, winProps.QV7_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) <> _
            "A-33 gentek slate" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Single, winProps.QV7_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) <> _
            "A-23 gentek black" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Single, winProps.QV7_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) <> _
            "A-19 gentek commercial brown"
        ' With exterior and interior painted differently, the exterior colour QV7 still decides,
        ' under the same exclusions as the "Exterior" branch.
        If Not bTest Then
            bTest = _
                    CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Single, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = _
                    "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Single, winProps.QV9_ColorFinish_ExteriorPaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Paint Color")) <> _
                    "Exterior painted different colors" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Single, winProps.QV7_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) <> _
                    "A-23 gentek black" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Single, winProps.QV7_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) <> _
                    "A-33 gentek slate" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Single, winProps.QV7_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) <> _
                    "A-19 gentek commercial brown"
        End If
        ' With interior and exterior the same, the colour comes from QV8, so QV8 rather than QV7
        ' is checked against the three gentek colours.
        If Not bTest Then
            bTest = _
            CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Single, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = _
            "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintColorAnswer", RuleVariableTypes.Single, winProps.QV8_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) <> _
                    "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintColorAnswer", RuleVariableTypes.Single, winProps.QV8_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) <> _
                    "A-23 gentek black" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintColorAnswer", RuleVariableTypes.Single, winProps.QV8_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) <> _
                    "A-33 gentek slate" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Single, winProps.QV9_ColorFinish_ExteriorPaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Paint Color")) <> _
                    "Exterior painted different colors"
        End If
        ' When the exterior is painted different colours the screen answer QV10 decides: W applies
        ' if it is none of the three gentek colours, whatever Paint says.
        If Not bTest Then
            bTest = CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_ExteriorPaintColorAnswer", RuleVariableTypes.Single, winProps.QV9_ColorFinish_ExteriorPaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Paint Color")) = _
                    "Exterior painted different colors" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ScreenColorAnswer", RuleVariableTypes.Single, winProps.QV10_ColorFinish_ScreenColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Screen Color")) <> _
                    "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ScreenColorAnswer", RuleVariableTypes.Single, winProps.QV10_ColorFinish_ScreenColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Screen Color")) <> _
                    "A-23 gentek black" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_ScreenColorAnswer", RuleVariableTypes.Single, winProps.QV10_ColorFinish_ScreenColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Screen Color")) <> _
                    "A-33 gentek slate"
        End If
        If bTest Then
            tempRC = "W"
            rc = rc & tempRC
            AddHistoryLogEntryStandardValueRule(89549, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartNumber, "W")
        End If

        ' Because rc is ByVal, the appended suffixes reach the caller only through this return
        ' value; if no block matched, rc comes back exactly as passed in.
        Return rc
    End Function

    ''' <summary>
    ''' Assembles the trim part number: the incoming rc is discarded for "TH__", sub-rules then
    ''' adjust it, and "#TSC" is always appended last. Take Paint = "No", QV7 = "A-23 gentek black",
    ''' and QV8 and QV2 with no brown answers. rc becomes "TH__", R85810 and R85115 are skipped,
    ''' R85114 appends "BK", and the result is "TH__BK#TSC".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case47_R84973(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC47) As String
        Dim tempRC As String = String.Empty
        'TH__-00001-01 :Classic Trim

        Dim bTest As Boolean = True

        ' bTest is fixed True, so this start step always runs. It is logged under 84975 without
        ' its own SetMainProperties call. StartPartNumber fits rc being overwritten here rather
        ' than appended to.
        If bTest Then
            tempRC = "TH__"
            rc = tempRC
            AddHistoryLogEntryStandardValueRule(84975, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.StartPartNumber, BomHistoryTargets.PartNumber, "TH__")
        End If

        'RH__-00001-01 :Square Coil
        oRule.SetMainProperties(85810, 0, 0, 0, 0, 0)

        ' R85810 is called only for the three painted answers. It can replace rc outright with
        ' "RH__", so anything appended before it would be lost; that is why it runs ahead of
        ' R85115.
        bTest = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Single, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = _
                "Exterior"
        If Not bTest Then
            bTest = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Single, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = _
            "Yes (Exterior and Interior Same)"
        End If
        If Not bTest Then
            bTest = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Single, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = _
            "Yes (Exterior and Interior Different)"
        End If
        If bTest Then rc = GetWindowPartIDValue_Case47_R85810(AssemblyID, PartID, rc, oRule, winProps)

        'FB__-00001-01 :Fin Blank 1 Inch
        oRule.SetMainProperties(85114, 0, 0, 0, 0, 0)

        ' The two Paint sets do not overlap, so R85810 and R85114 never both run. A Paint answer
        ' outside all five strings, such as an empty one, runs neither.
        bTest = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Single, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = _
                "No"
        If Not bTest Then
            bTest = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Single, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = _
            "Interior"
        End If
        If bTest Then rc = GetWindowPartIDValue_Case47_R85114(AssemblyID, PartID, rc, oRule, winProps)

        'TSC-00001-00 :Classic Trim
        oRule.SetMainProperties(85115, 0, 0, 0, 0, 0)

        bTest = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Single, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = _
               "Exterior"
        If Not bTest Then
            bTest = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Single, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = _
            "Yes (Exterior and Interior Same)"
        End If
        If Not bTest Then
            bTest = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintAnswer", RuleVariableTypes.Single, winProps.QV4_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = _
            "Yes (Exterior and Interior Different)"
        End If
        ' R85115 is gated on the same three painted answers as R85810 and receives rc after R85810
        ' may have turned "TH__" into "RH__".
        If bTest Then rc = GetWindowPartIDValue_Case47_R85115(AssemblyID, PartID, rc, oRule, winProps)
        'TSC_____00001-00 :Classic Trim
        bTest = True
        ' Always runs, closing every number built here with "#TSC". It is logged under 84971
        ' without a SetMainProperties call of its own.
        If bTest Then
            tempRC = "#TSC"
            rc = rc & tempRC
            AddHistoryLogEntryStandardValueRule(84971, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartNumber, "#TSC")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Swaps the whole part number for "RH__" when neither the paint colour QV8 nor the exterior
    ''' colour QV7 is gentek brown or black; slate and any other colour do not block it. QV8 = ""
    ''' with QV7 = "A-33 gentek slate" gives "RH__", while QV7 = "A-23 gentek black" returns rc as
    ''' passed in.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case47_R85810(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC47) As String
        Dim tempRC As String = String.Empty

        'RH__-00001-01 :Square Coil
        oRule.SetMainProperties(85809, 0, 0, 47, 0, 0)

        Dim bTest As Boolean = _
        CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintColorAnswer", RuleVariableTypes.Single, winProps.QV8_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) <> _
        "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintColorAnswer", RuleVariableTypes.Single, winProps.QV8_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) <> _
        "A-23 gentek black" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Single, winProps.QV7_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) <> _
        "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Single, winProps.QV7_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) <> _
        "A-23 gentek black"
        If bTest Then
            tempRC = "RH__"
            ' Assignment rather than concatenation: earlier content such as "TH__" is discarded,
            ' matching the StartPartNumber log action.
            rc = tempRC
            AddHistoryLogEntryStandardValueRule(85809, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.StartPartNumber, BomHistoryTargets.PartNumber, "RH__")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Appends a colour code for unpainted windows: BR and BK from fixed tests, otherwise a code
    ''' looked up from the exterior aluminum base colour. BR and BK can both be appended together,
    ''' for example when QV7 is brown and QV8 is black.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case47_R85114(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC47) As String
        Dim tempRC As String = String.Empty
        ' Holds the QV2 answer used as the lookup key; it stays empty unless the lookup block
        ' runs.
        Dim sLookupInterID As String = ""

        'BR-00001-01 :Commercial Brown (A19)
        oRule.SetMainProperties(86973, 0, 0, 47, 0, 0)

        Dim bTest As Boolean = _
            CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Single, winProps.QV7_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) = _
            "A-19 gentek commercial brown"
        If Not bTest Then
            bTest = _
            CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintColorAnswer", RuleVariableTypes.Single, winProps.QV8_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) = _
            "A-19 gentek commercial brown"
        End If
        ' Brown is also detected from the aluminum base colour answer QV2, which uses its own
        ' wording "Commercial Brown (A19)" rather than the gentek string.
        If Not bTest Then
            bTest = _
            CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Single, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.ColorFinish, "Base Color", "Exterior Aluminum Base Color")) = _
            "Commercial Brown (A19)"
        End If
        If bTest Then
            tempRC = "BR"
            rc = rc & tempRC
            AddHistoryLogEntryStandardValueRule(86973, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartNumber, "BR")
        End If

        'BK-00001-01 :A-23 gentek black
        oRule.SetMainProperties(85163, 0, 0, 47, 0, 0)

        ' Black has no base-colour check, only QV7 and then QV8.
        bTest = _
            CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Single, winProps.QV7_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) = _
            "A-23 gentek black"
        If Not bTest Then _
            bTest = CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintColorAnswer", RuleVariableTypes.Single, winProps.QV8_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) = _
                "A-23 gentek black"
        If bTest Then
            tempRC = "BK"
            rc = rc & tempRC
            AddHistoryLogEntryStandardValueRule(85163, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartNumber, "BK")
        End If

        oRule.SetMainProperties(86975, 0, 0, 47, 0, 0)

        ' True exactly when both the BR and the BK tests above were False: QV2 is not "Commercial
        ' Brown (A19)" and neither QV7 nor QV8 is gentek brown or black. The lookup therefore
        ' never adds a second code after BR or BK.
        bTest = Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Single, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.ColorFinish, "Base Color", "Exterior Aluminum Base Color")) = _
            "Commercial Brown (A19)") AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintColorAnswer", RuleVariableTypes.Single, winProps.QV8_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) <> _
            "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintColorAnswer", RuleVariableTypes.Single, winProps.QV8_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) <> _
            "A-23 gentek black" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Single, winProps.QV7_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) <> _
            "A-23 gentek black" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Single, winProps.QV7_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) <> _
            "A-19 gentek commercial brown"
        If bTest Then
            ' The lookup settings are put on oRule before the variable is read. The read on the
            ' next line is made under RuleSections.BaseColor, not ColorFinish as in the tests.
            oRule.SetLookupProperties(404, 487, "Slider Aluminum Exterior Color Code Simplified")
            sLookupInterID = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Single, winProps.QV2_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Exterior Aluminum Base Color"))
            ' The QV2 answer is the key, and "487", the same number given as the second lookup
            ' property, is the attribute. The returned text is appended as is, so an empty result
            ' leaves rc unchanged apart from the log entry.
            tempRC = DataAccess.LookupAttribute(sLookupInterID, String.Empty, String.Empty, "487")
            rc = rc & tempRC
            ' Logged through the lookup-table variant of the history helper, with the table name
            ' rather than the appended code as the last argument.
            AddHistoryLogEntryLookupTableRule(86975, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.PartNumber, "Slider Aluminum Exterior Color Code Simplified")
        End If

        ' Returns rc with at most BR and BK, or with the single looked-up code, added to what was
        ' passed in.
        Return rc
    End Function

End Class
