' Computes a bill-of-materials part attribute value for case 267 from the window's configuration
' answers, mostly the paint mode and color choices. Dispatcher methods route a PartID to rule
' methods. Each rule method takes the current value rc, applies a fixed default, then applies its
' conditional overrides, and returns the new value, so the last matching rule wins. When no branch
' matches, the caller's rc comes back unchanged. Colors come from other instructions of the
' current assembly through GetOtherAssemblyInstructionValue, and each assignment or append is
' logged with its rule ID. The shared oRule is reconfigured with SetMainProperties before each
' group of conditions is evaluated against it.
Imports WeltaRia.PKLibrary.NonCS_BillOfMaterials

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Routes parts 447 to 450 to the exterior-color rule and part 451 to the interior-color rule.
    ''' The two tests cannot both be true, so at most one rule runs. Any other PartID returns rc
    ''' exactly as passed in.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R88343(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        If PartID = 447 _
          OrElse PartID = 448 _
          OrElse PartID = 449 _
          OrElse PartID = 450 _
          Then
            ' rc is passed ByVal, so the rule's result is kept only because it is assigned back
            ' here; the same holds at every call site in this class.
            rc = GetWindowPartInstructionValue_Case267_R88345(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        If PartID = 451 Then
            rc = GetWindowPartInstructionValue_Case267_R88349(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Defaults to "No", then replaces it with the current assembly's Slider Sash Exterior Color
    ''' when the paint covers the exterior and the relevant color is none of the three listed gentek
    ''' colors. For "Exterior" and "Yes (Exterior and Interior Different)" the exterior color answer
    ''' is checked. For "Yes (Exterior and Interior Same)" the paint color answer is checked
    ''' instead. Example: Paint "Exterior" with exterior color "A-23 gentek black" fails every
    ''' alternative, so the result stays "No".
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R88345(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String


        Dim sRuleOutput As String = String.Empty
        Dim bConditions As Boolean = True

        ' bConditions starts True, so the default is always applied first and exists only to be
        ' overridden by the conditional rule below.
        If bConditions Then
            sRuleOutput = "No"
            rc = sRuleOutput
            ' The default is logged under 88342, an ID separate from the conditional rule 88344
            ' that follows, so the history shows both steps when the override applies.
            AddHistoryLogEntryStandardValueRule(88342, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartAttribute, "No")
        End If

        ' Configures the shared oRule as rule 88344 before any condition is evaluated with it.
        oRule.SetMainProperties(88344, 0, 0, 0, 267, 0)
        bConditions = CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.String, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Exterior" _
          AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.String, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown" _
          AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.String, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) <> "A-23 gentek black" _
          AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.String, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) <> "A-33 gentek slate"
        ' AndAlso binds tighter than OrElse, so each added block is one whole alternative. OrElse
        ' skips evaluating it once an earlier alternative has already matched.
        bConditions = bConditions OrElse CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.String, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" _
          AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.String, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown" _
          AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.String, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) <> "A-23 gentek black" _
          AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.String, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) <> "A-33 gentek slate"
        bConditions = bConditions OrElse CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.String, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" _
          AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.String, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown" _
          AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.String, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) <> "A-23 gentek black" _
          AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.String, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) <> "A-33 gentek slate"
        If bConditions Then
            ' Overwrites the "No" default instead of appending to it, so when any alternative
            ' matches, the returned value is just the looked-up color.
            sRuleOutput = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Sash Exterior Color")
            rc = sRuleOutput
            AddHistoryLogEntryVirtualFunctionRule(88344, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartAttribute, "Get Other Assembly Instruction Value", New String(0 To 1) {"Current Assembly", "Slider Sash Exterior Color"})
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Defaults to "No" and replaces it with the current assembly's Slider Sash Interior Color when
    ''' the paint answer is "Interior" or either "Yes" answer. A paint answer of "Exterior", or any
    ''' other value, keeps "No".
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R88349(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String


        Dim sRuleOutput As String = String.Empty
        Dim bConditions As Boolean = True

        If bConditions Then
            sRuleOutput = "No"
            rc = sRuleOutput
            ' As in the exterior rule, the default is logged under its own ID 88350, distinct from
            ' conditional rule 88351.
            AddHistoryLogEntryStandardValueRule(88350, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartAttribute, "No")
        End If

        oRule.SetMainProperties(88351, 0, 0, 0, 267, 0)
        ' All three comparisons read the same paint answer, so at most one is true; the OrElse
        ' chain just accepts any of the three listed values.
        bConditions = CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.String, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Interior"
        bConditions = bConditions OrElse CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.String, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)"
        bConditions = bConditions OrElse CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.String, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)"
        If bConditions Then
            sRuleOutput = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Sash Interior Color")
            rc = sRuleOutput
            AddHistoryLogEntryVirtualFunctionRule(88351, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartAttribute, "Get Other Assembly Instruction Value", New String(0 To 1) {"Current Assembly", "Slider Sash Interior Color"})
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Routes a PartID to one of three color rules using fixed part lists. The lists share no ID,
    ''' so at most one branch applies, and a part on none of them gets rc unchanged. The first list
    ''' chooses its output by paint answer, the second yields the exterior frame color and the third
    ''' the interior frame color.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R68216(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        If PartID = 291 _
          OrElse PartID = 488 _
          OrElse PartID = 612 _
          OrElse PartID = 395 _
          OrElse PartID = 480 _
          OrElse PartID = 290 _
          OrElse PartID = 482 _
          Then
            rc = GetWindowPartInstructionValue_Case267_R72395(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        If PartID = 363 _
          OrElse PartID = 294 _
          OrElse PartID = 485 _
          OrElse PartID = 483 _
          OrElse PartID = 380 _
          OrElse PartID = 299 _
          OrElse PartID = 405 _
          OrElse PartID = 408 _
          OrElse PartID = 109 _
          OrElse PartID = 110 _
          OrElse PartID = 95 _
          OrElse PartID = 532 _
          OrElse PartID = 533 _
          OrElse PartID = 534 _
          OrElse PartID = 348 _
          OrElse PartID = 349 _
          OrElse PartID = 540 _
          OrElse PartID = 539 _
          OrElse PartID = 595 _
          OrElse PartID = 596 _
          Then
            rc = GetWindowPartInstructionValue_Case267_R68218(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        ' This is set here, for every PartID, because the rules called above reconfigure the same
        ' oRule. The third condition must be evaluated as rule 68219, not under whatever ID a
        ' callee left behind.
        oRule.SetMainProperties(68219, 0, 0, 0, 0, 0)
        If PartID = 438 _
          OrElse PartID = 381 _
          OrElse PartID = 295 _
          OrElse PartID = 486 _
          OrElse PartID = 487 _
          OrElse PartID = 484 _
          OrElse PartID = 549 _
          OrElse PartID = 179 _
          OrElse PartID = 194 _
          OrElse PartID = 66 _
          OrElse PartID = 396 _
          OrElse PartID = 345 _
          OrElse PartID = 536 _
          OrElse PartID = 535 _
          OrElse PartID = 537 _
          OrElse PartID = 517 _
          OrElse PartID = 554 _
          OrElse PartID = 361 _
          OrElse PartID = 550 _
        AndAlso winProps.iSeriesID = 18 _
        AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV42_Frame_LumaExtensionMaterialAnswer", RuleVariableTypes.String, winProps.QV42_Frame_LumaExtensionMaterialAnswer, RuleSections.Frame, "Frame", "Luma Extension Material")) = "Aluminum" _
          Then
            rc = GetWindowPartInstructionValue_Case267_R68219(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Chooses the frame-color format by paint answer. "Yes (Exterior and Interior Same)" yields
    ''' the exterior frame color alone, while "Different", "Interior" or "Exterior" yields the
    ''' combined EXT/INT string. The answers are distinct, so at most one branch runs, and any other
    ''' answer returns rc unchanged.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R72395(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        oRule.SetMainProperties(72396, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.String, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" _
          Then
            rc = GetWindowPartInstructionValue_Case267_R72396(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        ' Each check configures oRule with its own rule ID before it evaluates against it, so the
        ' second check runs as 72398.
        oRule.SetMainProperties(72398, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.String, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" _
          OrElse CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.String, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Interior" _
          OrElse CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.String, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Exterior" _
          Then
            rc = GetWindowPartInstructionValue_Case267_R72398(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Unconditionally returns the current assembly's Exterior Frame Color, discarding the incoming
    ''' rc, and logs it as a SetValue under rule 72394.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R72396(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String


        Dim sRuleOutput As String = String.Empty
        Dim bConditions As Boolean = True

        If bConditions Then
            sRuleOutput = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Exterior Frame Color")
            rc = sRuleOutput
            AddHistoryLogEntryVirtualFunctionRule(72394, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartAttribute, "Get Other Assembly Instruction Value", New String(0 To 1) {"Current Assembly", "Exterior Frame Color"})
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Builds a combined label from four pieces. The first piece replaces rc and the rest are
    ''' appended with &amp;=, so the incoming value is always discarded. Example: an exterior color
    ''' "White" and an interior color "Oak" give "EXT:White / INT:Oak".
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R72398(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String


        Dim sRuleOutput As String = String.Empty
        Dim bConditions As Boolean = True

        If bConditions Then
            ' The literal prefix replaces rc, so nothing from the caller survives, and the color
            ' lookups are appended after it.
            sRuleOutput = "EXT:"
            rc = sRuleOutput
            AddHistoryLogEntryStandardValueRule(72399, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartAttribute, "EXT:")
            sRuleOutput = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Exterior Frame Color")
            rc &= sRuleOutput
            ' Append steps log AppendValue with the running total, so the history shows the string
            ' growing piece by piece. In the example above, this entry records "EXT:White" and the
            ' last one records the full label.
            AddHistoryLogEntryVirtualFunctionRule(72397, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartAttribute, "Get Other Assembly Instruction Value", New String(0 To 1) {"Current Assembly", "Exterior Frame Color"})
            sRuleOutput = " / INT:"
            rc &= sRuleOutput
            AddHistoryLogEntryStandardValueRule(72400, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartAttribute, " / INT:")
            sRuleOutput = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Interior Frame Color")
            rc &= sRuleOutput
            AddHistoryLogEntryVirtualFunctionRule(72393, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.AppendValue, BomHistoryTargets.PartAttribute, "Get Other Assembly Instruction Value", New String(0 To 1) {"Current Assembly", "Interior Frame Color"})
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Returns the exterior frame color, except that a paint answer of "Interior" overrides it with
    ''' "No". The lookup still runs and is logged before the override, so the history holds both
    ''' entries when the paint is "Interior".
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R68218(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String


        Dim sRuleOutput As String = String.Empty
        Dim bConditions As Boolean = True

        If bConditions Then
            sRuleOutput = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Exterior Frame Color")
            rc = sRuleOutput
            AddHistoryLogEntryVirtualFunctionRule(68215, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartAttribute, "Get Other Assembly Instruction Value", New String(0 To 1) {"Current Assembly", "Exterior Frame Color"})
        End If

        oRule.SetMainProperties(72402, 0, 0, 0, 267, 0)
        ' 72402 serves as both the rule's main ID and its history ID here, while the unconditional
        ' lookup above logs under 68215.
        bConditions = CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.String, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Interior"
        If bConditions Then
            sRuleOutput = "No"
            rc = sRuleOutput
            AddHistoryLogEntryStandardValueRule(72402, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartAttribute, "No")
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Mirrors the exterior rule: returns the interior frame color, overridden by "No" when the
    ''' paint answer is "Exterior". The history holds both entries in that case.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R68219(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String


        Dim sRuleOutput As String = String.Empty
        Dim bConditions As Boolean = True

        If bConditions Then
            sRuleOutput = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Interior Frame Color")
            rc = sRuleOutput
            AddHistoryLogEntryVirtualFunctionRule(68217, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartAttribute, "Get Other Assembly Instruction Value", New String(0 To 1) {"Current Assembly", "Interior Frame Color"})
        End If

        oRule.SetMainProperties(72401, 0, 0, 0, 267, 0)
        ' Only the answer "Exterior" replaces the looked-up interior color; rule 72401 is used for
        ' both the condition and its history entry.
        bConditions = CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.String, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint")) = "Exterior"
        If bConditions Then
            sRuleOutput = "No"
            rc = sRuleOutput
            AddHistoryLogEntryStandardValueRule(72401, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartAttribute, "No")
        End If

        Return rc

    End Function

    ''' <summary>
    ''' Sets "No" when any of nine answers names an A-19, A-23 or A-33 color across the base color,
    ''' paint color and exterior color questions. It then sets "S-14" when the exterior aluminum
    ''' base color is "Clear Anodized". That rule runs second and overwrites the first, so "S-14"
    ''' wins even when a paint or exterior color answer also matched. There is no unconditional
    ''' default, so if neither rule holds, rc is returned as received.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R86338(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sRuleOutput As String = String.Empty
        oRule.SetMainProperties(86337, 0, 0, 0, 267, 0)
        ' Each following line ORs in one more answer. Once any answer matches, OrElse skips the
        ' remaining lookups.
        Dim bConditions As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV17_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.String, winProps.QV17_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (A19)"
        bConditions = bConditions OrElse CSRuleVariableValue(oRule, New RuleVariable("QV17_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.String, winProps.QV17_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Exterior Aluminum Base Color")) = "Black (A23)"
        bConditions = bConditions OrElse CSRuleVariableValue(oRule, New RuleVariable("QV17_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.String, winProps.QV17_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Exterior Aluminum Base Color")) = "Slate (A33)"
        bConditions = bConditions OrElse CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.String, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown"
        bConditions = bConditions OrElse CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.String, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) = "A-23 gentek black"
        bConditions = bConditions OrElse CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.String, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Paint Color")) = "A-33 gentek slate"
        bConditions = bConditions OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.String, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown"
        bConditions = bConditions OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.String, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) = "A-23 gentek black"
        bConditions = bConditions OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.String, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.ColorFinish, "Color / Finish", "Exterior Color")) = "A-33 gentek slate"
        ' Nothing is logged when no color matches; the caller's rc then passes through untouched
        ' to the next rule.
        If bConditions Then
            sRuleOutput = "No"
            rc = sRuleOutput
            AddHistoryLogEntryStandardValueRule(86337, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartAttribute, "No")
        End If

        oRule.SetMainProperties(86339, 0, 0, 0, 267, 0)
        ' bConditions is reassigned, not ORed, so this rule depends only on the base color answer
        ' and ignores the result above.
        bConditions = CSRuleVariableValue(oRule, New RuleVariable("QV17_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.String, winProps.QV17_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.BaseColor, "Base Color", "Exterior Aluminum Base Color")) = "Clear Anodized"
        If bConditions Then
            sRuleOutput = "S-14"
            rc = sRuleOutput
            AddHistoryLogEntryStandardValueRule(86339, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetValue, BomHistoryTargets.PartAttribute, "S-14")
        End If

        Return rc

    End Function


End Class
