' Derives a two-letter color code for a window part from configurator answers and appends it to
' the string passed in as rc. The single method runs three rule blocks in order: WC, then BC, then
' KC. Each block first loads its rule number into oRule, then tests the handle color answer
' together with the paint and color answers, read through CSRuleVariableValue. A block that
' matches appends its code to rc and records a history entry carrying the rule number and the
' extended string. When no block matches, rc is returned unchanged.
Imports WeltaRia.PKCommon

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " Rule set 501 "
    ' Color code

    Private Function GetWindowPartIDValue_Case501_R87576(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC501, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Holds the code picked by whichever block matches; rc is only extended inside a block
        ' whose condition holds.
        Dim strCurrentSelection As String = String.Empty
        ' Color cde WC
        oRule.SetMainProperties(87540, 0, 0, 501, 0, 0)
        ' WC matches a White handle outright. It also matches a Color Match handle whose governing
        ' color is neither A-19 nor A-23. With Paint set to Exterior or Different, the governing
        ' color is the exterior color answer; with Same, it is the paint color answer. A Color
        ' Match handle with any other Paint answer matches none of the three blocks. Every
        ' comparison is against exact literal text, so the answers must be spelled exactly as
        ' written here.
        If CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.grupp, winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, RuleSections.rvtHardware, "Hardware", "Luma Exterior Handle Color")) = "White" OrElse
           (CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.grupp, winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, RuleSections.rvtHardware, "Hardware", "Luma Exterior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.grupp, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.rvtHardware, "Color / Finish", "Paint")) = "Exterior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.grupp, winProps.QV21_ColorFinish_ExteriorColorAnswer, RuleSections.rvtHardware, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.grupp, winProps.QV21_ColorFinish_ExteriorColorAnswer, RuleSections.rvtHardware, "Color / Finish", "Exterior Color")) <> "A-23 gentek black") OrElse
           (CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.grupp, winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, RuleSections.rvtHardware, "Hardware", "Luma Exterior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.grupp, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.rvtHardware, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.grupp, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.rvtHardware, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.grupp, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.rvtHardware, "Color / Finish", "Paint Color")) <> "A-23 gentek black") OrElse
           (CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.grupp, winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, RuleSections.rvtHardware, "Hardware", "Luma Exterior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.grupp, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.rvtHardware, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.grupp, winProps.QV21_ColorFinish_ExteriorColorAnswer, RuleSections.rvtHardware, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.grupp, winProps.QV21_ColorFinish_ExteriorColorAnswer, RuleSections.rvtHardware, "Color / Finish", "Exterior Color")) <> "A-23 gentek black") Then
            ' The code is stored first and then appended, so the value logged below and the text
            ' added to rc are the same two letters.
            strCurrentSelection = "WC"
            ' Appending rather than replacing keeps whatever the caller already built; for
            ' example, rc of "X100" becomes "X100WC".
            rc &= strCurrentSelection
            ' The log receives rc after the append, so it records the full extended string under
            ' rule 87540, the same number just set on oRule, with WC passed separately as the
            ' chosen value.
            AddHistoryLogEntryStandardValueRule(87540, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.REPLACE, BomHistoryTargets.COMP_RULES, "WC")
        End If
        ' Color cde BC
        oRule.SetMainProperties(87541, 0, 0, 501, 0, 0)
        ' BC mirrors the WC test for brown: it matches a Brown handle, or a Color Match handle
        ' whose governing color equals A-19 gentek commercial brown. Since WC rejects exactly that
        ' color, WC and BC cannot both match for one set of answers, provided CSRuleVariableValue
        ' returns the same value each time it is asked for a variable.
        If CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.grupp, winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, RuleSections.rvtHardware, "Hardware", "Luma Exterior Handle Color")) = "Brown" OrElse
           (CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.grupp, winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, RuleSections.rvtHardware, "Hardware", "Luma Exterior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.grupp, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.rvtHardware, "Color / Finish", "Paint")) = "Exterior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.grupp, winProps.QV21_ColorFinish_ExteriorColorAnswer, RuleSections.rvtHardware, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown") OrElse
           (CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.grupp, winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, RuleSections.rvtHardware, "Hardware", "Luma Exterior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.grupp, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.rvtHardware, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.grupp, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.rvtHardware, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown") OrElse
           (CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.grupp, winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, RuleSections.rvtHardware, "Hardware", "Luma Exterior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.grupp, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.rvtHardware, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.grupp, winProps.QV21_ColorFinish_ExteriorColorAnswer, RuleSections.rvtHardware, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown") Then
            ' This branch is reached only through a Brown handle or through the brown governing
            ' color under Color Match.
            strCurrentSelection = "BC"
            ' rc may already hold earlier text; BC is added at its end, as WC would be.
            rc &= strCurrentSelection
            ' Logged under 87541, matching the rule number loaded into oRule before this block's
            ' test.
            AddHistoryLogEntryStandardValueRule(87541, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.REPLACE, BomHistoryTargets.COMP_RULES, "BC")
        End If
        ' Color cde KC
        oRule.SetMainProperties(87542, 0, 0, 501, 0, 0)
        ' KC completes the split: it matches a Black handle, or a Color Match handle whose
        ' governing color is A-23 gentek black, the other value WC rejects. Under stable answers,
        ' the three blocks therefore yield at most one code per part. However, nothing stops a
        ' later block from running after an earlier one has matched.
        If CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.grupp, winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, RuleSections.rvtHardware, "Hardware", "Luma Exterior Handle Color")) = "Black" OrElse
           (CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.grupp, winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, RuleSections.rvtHardware, "Hardware", "Luma Exterior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.grupp, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.rvtHardware, "Color / Finish", "Paint")) = "Exterior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.grupp, winProps.QV21_ColorFinish_ExteriorColorAnswer, RuleSections.rvtHardware, "Color / Finish", "Exterior Color")) = "A-23 gentek black") OrElse
           (CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.grupp, winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, RuleSections.rvtHardware, "Hardware", "Luma Exterior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.grupp, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.rvtHardware, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.grupp, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.rvtHardware, "Color / Finish", "Paint Color")) = "A-23 gentek black") OrElse
           (CSRuleVariableValue(oRule, New RuleVariable("QV20_Hardware_LumaExteriorHandleColorAnswer", RuleVariableTypes.grupp, winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, RuleSections.rvtHardware, "Hardware", "Luma Exterior Handle Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.grupp, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.rvtHardware, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.grupp, winProps.QV21_ColorFinish_ExteriorColorAnswer, RuleSections.rvtHardware, "Color / Finish", "Exterior Color")) = "A-23 gentek black") Then
            ' If an earlier block had also matched, this would append a second code, because each
            ' block extends rc on its own.
            strCurrentSelection = "KC"
            ' For example, a Color Match handle with Paint Exterior and exterior color A-23 gentek
            ' black turns "X100" into "X100KC".
            rc &= strCurrentSelection
            ' Logged under 87542, the same number set on oRule before the test, again with the
            ' whole extended rc.
            AddHistoryLogEntryStandardValueRule(87542, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.REPLACE, BomHistoryTargets.COMP_RULES, "KC")
        End If

        ' Returns the caller's string extended by at most one code when answers are stable. It
        ' comes back unchanged when the handle answer is none of White, Brown, Black or Color
        ' Match, or when Color Match is paired with a Paint answer other than the three tested.
        Return rc
    End Function
#End Region

End Class
