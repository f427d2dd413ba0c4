' Builds a window part ID code by appending a two-letter colour suffix to a running code string.
' The suffix is chosen from the exterior handle colour and paint answers held on a
' WindowInfo_WNPC495 instance. The one function runs three rules in a fixed order: 87499 for "WH",
' then 87500 for "BR", then 87501 for "BK". For each rule it loads the rule number into the shared
' BOMRule object and evaluates a compound condition through CSRuleVariableValue. On a match it
' appends the suffix to rc and writes a history log entry, and the accumulated string is returned
' to the caller, which supplies the starting prefix.
Imports System.Data.OleDb
Imports PK.VBCommon.ICoreLogClass
Imports WeltaRia.PKLibrary.PKKeyGen
Imports WeltaRia.PKLibrary.PKUtility

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "AUTO-GEN: Main Generation Function"

#Region "Part ID Value Functions"

    ''' <summary>
    ''' Returns rc with any matching suffixes appended in the order WH, BR, BK. Because rc is passed
    ''' ByVal, the caller's variable is untouched and only the return value carries the result. Each
    ''' answer is read by wrapping a winProps field in a RuleVariable and passing it with oRule to
    ''' CSRuleVariableValue, then comparing the returned string with a literal. If
    ''' CSRuleVariableValue returns the same value each time it is asked for the same variable, at
    ''' most one suffix is added, because the three conditions split the handle and colour cases
    ''' between them.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case495_R87524( _
            ByVal AssemblyID As Integer, _
            ByVal PartID As Integer, _
            ByVal rc As String, _
            ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
            ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPC495, _
            ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes _
      ) As String
        ' Holds only the suffix of the most recent matching rule; it is not returned, and the code
        ' travels in rc instead.
        Dim PartIDValue As String = String.Empty
        ' Loads rule 87499 into oRule before its lookups. Every CSRuleVariableValue call in the
        ' condition receives oRule, so this has to come first, and each later rule resets it
        ' again. The 495 matches the case number in the method and type names.
        oRule.SetMainProperties(87499, 0, 0, 495, 0, 0)
        ' AndAlso binds tighter than OrElse, so this reads as four alternatives: handle "White";
        ' or "Color Match" with Paint "Exterior" and an Exterior Color that is neither listed
        ' gentek colour; or "Color Match" with Paint "Yes (Exterior and Interior Same)" and a
        ' Paint Color that is neither; or "Color Match" with Paint "Yes (Exterior and Interior
        ' Different)" and an Exterior Color that is neither. Only the Same branch checks Paint
        ' Color (QV11); the other two check Exterior Color (QV21).
        If CSRuleVariableValue( _
                oRule, _
                New RuleVariable( _
                    "QV20_Hardware_LumaExteriorHandleColorAnswer", _
                    RuleVariableTypes.ImportantVariable, _
                    winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, _
                    RuleSections.Hardware, _
                    "Hardware", _
                    "Luma Exterior Handle Color" _
                    ) _
                ) = "White" OrElse CSRuleVariableValue( _
                oRule, _
                New RuleVariable( _
                    "QV20_Hardware_LumaExteriorHandleColorAnswer", _
                    RuleVariableTypes.ImportantVariable, _
                    winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, _
                    RuleSections.Hardware, _
                    "Hardware", _
                    "Luma Exterior Handle Color" _
                    ) _
                ) = "Color Match" AndAlso CSRuleVariableValue( _
                oRule, _
                New RuleVariable( _
                    "QV8_ColorFinish_PaintAnswer", _
                    RuleVariableTypes.ImportantVariable, _
                    winProps.QV8_ColorFinish_PaintAnswer, _
                    RuleSections.Hardware, _
                    "Color / Finish", _
                    "Paint" _
                    ) _
                ) = "Exterior" AndAlso CSRuleVariableValue( _
                oRule, _
                New RuleVariable( _
                    "QV21_ColorFinish_ExteriorColorAnswer", _
                    RuleVariableTypes.ImportantVariable, _
                    winProps.QV21_ColorFinish_ExteriorColorAnswer, _
                    RuleSections.Hardware, _
                    "Color / Finish", _
                    "Exterior Color" _
                    ) _
                ) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue( _
                oRule, _
                New RuleVariable( _
                    "QV21_ColorFinish_ExteriorColorAnswer", _
                    RuleVariableTypes.ImportantVariable, _
                    winProps.QV21_ColorFinish_ExteriorColorAnswer, _
                    RuleSections.Hardware, _
                    "Color / Finish", _
                    "Exterior Color" _
                    ) _
                ) <> "A-23 gentek black" OrElse CSRuleVariableValue( _
                oRule, _
                New RuleVariable( _
                    "QV20_Hardware_LumaExteriorHandleColorAnswer", _
                    RuleVariableTypes.ImportantVariable, _
                    winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, _
                    RuleSections.Hardware, _
                    "Hardware", _
                    "Luma Exterior Handle Color" _
                    ) _
                ) = "Color Match" AndAlso CSRuleVariableValue( _
                oRule, _
                New RuleVariable( _
                    "QV8_ColorFinish_PaintAnswer", _
                    RuleVariableTypes.ImportantVariable, _
                    winProps.QV8_ColorFinish_PaintAnswer, _
                    RuleSections.Hardware, _
                    "Color / Finish", _
                    "Paint" _
                    ) _
                ) = "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue( _
                oRule, _
                New RuleVariable( _
                    "QV11_ColorFinish_PaintColorAnswer", _
                    RuleVariableTypes.ImportantVariable, _
                    winProps.QV11_ColorFinish_PaintColorAnswer, _
                    RuleSections.Hardware, _
                    "Color / Finish", _
                    "Paint Color" _
                    ) _
                ) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue( _
                oRule, _
                New RuleVariable( _
                    "QV11_ColorFinish_PaintColorAnswer", _
                    RuleVariableTypes.ImportantVariable, _
                    winProps.QV11_ColorFinish_PaintColorAnswer, _
                    RuleSections.Hardware, _
                    "Color / Finish", _
                    "Paint Color" _
                    ) _
                ) <> "A-23 gentek black" OrElse CSRuleVariableValue( _
                oRule, _
                New RuleVariable( _
                    "QV20_Hardware_LumaExteriorHandleColorAnswer", _
                    RuleVariableTypes.ImportantVariable, _
                    winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, _
                    RuleSections.Hardware, _
                    "Hardware", _
                    "Luma Exterior Handle Color" _
                    ) _
                ) = "Color Match" AndAlso CSRuleVariableValue( _
                oRule, _
                New RuleVariable( _
                    "QV8_ColorFinish_PaintAnswer", _
                    RuleVariableTypes.ImportantVariable, _
                    winProps.QV8_ColorFinish_PaintAnswer, _
                    RuleSections.Hardware, _
                    "Color / Finish", _
                    "Paint" _
                    ) _
                ) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue( _
                oRule, _
                New RuleVariable( _
                    "QV21_ColorFinish_ExteriorColorAnswer", _
                    RuleVariableTypes.ImportantVariable, _
                    winProps.QV21_ColorFinish_ExteriorColorAnswer, _
                    RuleSections.Hardware, _
                    "Color / Finish", _
                    "Exterior Color" _
                    ) _
                ) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue( _
                oRule, _
                New RuleVariable( _
                    "QV21_ColorFinish_ExteriorColorAnswer", _
                    RuleVariableTypes.ImportantVariable, _
                    winProps.QV21_ColorFinish_ExteriorColorAnswer, _
                    RuleSections.Hardware, _
                    "Color / Finish", _
                    "Exterior Color" _
                    ) _
                ) <> "A-23 gentek black" Then
            ' With handle "White" the OrElse short-circuits after the first lookup, so no paint or
            ' colour answers are read for this rule.
            PartIDValue = "WH"
            ' Appends rather than replaces, so a prefix "X" becomes "XWH"; if a later rule also
            ' matched, its suffix would follow this one.
            rc = rc & PartIDValue
            ' Logs rule 87499 with rc already containing "WH", so the entry records the code as it
            ' stands after this rule. The final argument repeats the suffix that was added.
            Call Me.AddHistoryLogEntryStandardValueRule(87499, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.CodeValue, BomHistoryTargets.CodeValuePartIDItems, "WH")
        End If

        ' Resets oRule to rule 87500; without this, the BR lookups would receive oRule still
        ' carrying rule 87499's properties from the block above.
        oRule.SetMainProperties(87500, 0, 0, 495, 0, 0)
        ' Mirrors the WH condition but with equality tests: handle "Brown", or "Color Match" where
        ' the colour field picked by the Paint answer equals "A-19 gentek commercial brown".
        ' Example: handle "Color Match", Paint "Yes (Exterior and Interior Same)", Paint Color
        ' brown. The WH condition fails, because Paint is neither "Exterior" nor "Different" and
        ' its Same branch needs a non-brown colour. This condition matches on its third
        ' alternative.
        If CSRuleVariableValue( _
                oRule, _
                New RuleVariable( _
                    "QV20_Hardware_LumaExteriorHandleColorAnswer", _
                    RuleVariableTypes.ImportantVariable, _
                    winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, _
                    RuleSections.Hardware, _
                    "Hardware", _
                    "Luma Exterior Handle Color" _
                    ) _
                ) = "Brown" OrElse CSRuleVariableValue( _
                oRule, _
                New RuleVariable( _
                    "QV20_Hardware_LumaExteriorHandleColorAnswer", _
                    RuleVariableTypes.ImportantVariable, _
                    winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, _
                    RuleSections.Hardware, _
                    "Hardware", _
                    "Luma Exterior Handle Color" _
                    ) _
                ) = "Color Match" AndAlso CSRuleVariableValue( _
                oRule, _
                New RuleVariable( _
                    "QV8_ColorFinish_PaintAnswer", _
                    RuleVariableTypes.ImportantVariable, _
                    winProps.QV8_ColorFinish_PaintAnswer, _
                    RuleSections.Hardware, _
                    "Color / Finish", _
                    "Paint" _
                    ) _
                ) = "Exterior" AndAlso CSRuleVariableValue( _
                oRule, _
                New RuleVariable( _
                    "QV21_ColorFinish_ExteriorColorAnswer", _
                    RuleVariableTypes.ImportantVariable, _
                    winProps.QV21_ColorFinish_ExteriorColorAnswer, _
                    RuleSections.Hardware, _
                    "Color / Finish", _
                    "Exterior Color" _
                    ) _
                ) = "A-19 gentek commercial brown" OrElse CSRuleVariableValue( _
                oRule, _
                New RuleVariable( _
                    "QV20_Hardware_LumaExteriorHandleColorAnswer", _
                    RuleVariableTypes.ImportantVariable, _
                    winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, _
                    RuleSections.Hardware, _
                    "Hardware", _
                    "Luma Exterior Handle Color" _
                    ) _
                ) = "Color Match" AndAlso CSRuleVariableValue( _
                oRule, _
                New RuleVariable( _
                    "QV8_ColorFinish_PaintAnswer", _
                    RuleVariableTypes.ImportantVariable, _
                    winProps.QV8_ColorFinish_PaintAnswer, _
                    RuleSections.Hardware, _
                    "Color / Finish", _
                    "Paint" _
                    ) _
                ) = "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue( _
                oRule, _
                New RuleVariable( _
                    "QV11_ColorFinish_PaintColorAnswer", _
                    RuleVariableTypes.ImportantVariable, _
                    winProps.QV11_ColorFinish_PaintColorAnswer, _
                    RuleSections.Hardware, _
                    "Color / Finish", _
                    "Paint Color" _
                    ) _
                ) = "A-19 gentek commercial brown" OrElse CSRuleVariableValue( _
                oRule, _
                New RuleVariable( _
                    "QV20_Hardware_LumaExteriorHandleColorAnswer", _
                    RuleVariableTypes.ImportantVariable, _
                    winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, _
                    RuleSections.Hardware, _
                    "Hardware", _
                    "Luma Exterior Handle Color" _
                    ) _
                ) = "Color Match" AndAlso CSRuleVariableValue( _
                oRule, _
                New RuleVariable( _
                    "QV8_ColorFinish_PaintAnswer", _
                    RuleVariableTypes.ImportantVariable, _
                    winProps.QV8_ColorFinish_PaintAnswer, _
                    RuleSections.Hardware, _
                    "Color / Finish", _
                    "Paint" _
                    ) _
                ) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue( _
                oRule, _
                New RuleVariable( _
                    "QV21_ColorFinish_ExteriorColorAnswer", _
                    RuleVariableTypes.ImportantVariable, _
                    winProps.QV21_ColorFinish_ExteriorColorAnswer, _
                    RuleSections.Hardware, _
                    "Color / Finish", _
                    "Exterior Color" _
                    ) _
                ) = "A-19 gentek commercial brown" Then
            ' Reached for brown handles and colour-matched brown finishes; a prefix "X" would
            ' become "XBR" in the next step.
            PartIDValue = "BR"
            rc = rc & PartIDValue
            ' Same logging pattern as the WH rule, tagged with rule 87500 and the "BR" suffix, and
            ' recorded after rc has been extended.
            Call Me.AddHistoryLogEntryStandardValueRule(87500, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.CodeValue, BomHistoryTargets.CodeValuePartIDItems, "BR")
        End If

        ' Resets oRule to rule 87501 for the final lookup set, again before any
        ' CSRuleVariableValue call that depends on it.
        oRule.SetMainProperties(87501, 0, 0, 495, 0, 0)
        ' Same shape as the BR condition with "Black" and "A-23 gentek black" in place of the
        ' brown values. Example: handle "Color Match", Paint "Exterior", Exterior Color "A-23
        ' gentek black". WH's second alternative fails on the black exclusion, BR's second
        ' alternative fails because the colour is not brown, and this second alternative matches,
        ' so rc gains "BK".
        If CSRuleVariableValue( _
                oRule, _
                New RuleVariable( _
                    "QV20_Hardware_LumaExteriorHandleColorAnswer", _
                    RuleVariableTypes.ImportantVariable, _
                    winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, _
                    RuleSections.Hardware, _
                    "Hardware", _
                    "Luma Exterior Handle Color" _
                    ) _
                ) = "Black" OrElse CSRuleVariableValue( _
                oRule, _
                New RuleVariable( _
                    "QV20_Hardware_LumaExteriorHandleColorAnswer", _
                    RuleVariableTypes.ImportantVariable, _
                    winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, _
                    RuleSections.Hardware, _
                    "Hardware", _
                    "Luma Exterior Handle Color" _
                    ) _
                ) = "Color Match" AndAlso CSRuleVariableValue( _
                oRule, _
                New RuleVariable( _
                    "QV8_ColorFinish_PaintAnswer", _
                    RuleVariableTypes.ImportantVariable, _
                    winProps.QV8_ColorFinish_PaintAnswer, _
                    RuleSections.Hardware, _
                    "Color / Finish", _
                    "Paint" _
                    ) _
                ) = "Exterior" AndAlso CSRuleVariableValue( _
                oRule, _
                New RuleVariable( _
                    "QV21_ColorFinish_ExteriorColorAnswer", _
                    RuleVariableTypes.ImportantVariable, _
                    winProps.QV21_ColorFinish_ExteriorColorAnswer, _
                    RuleSections.Hardware, _
                    "Color / Finish", _
                    "Exterior Color" _
                    ) _
                ) = "A-23 gentek black" OrElse CSRuleVariableValue( _
                oRule, _
                New RuleVariable( _
                    "QV20_Hardware_LumaExteriorHandleColorAnswer", _
                    RuleVariableTypes.ImportantVariable, _
                    winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, _
                    RuleSections.Hardware, _
                    "Hardware", _
                    "Luma Exterior Handle Color" _
                    ) _
                ) = "Color Match" AndAlso CSRuleVariableValue( _
                oRule, _
                New RuleVariable( _
                    "QV8_ColorFinish_PaintAnswer", _
                    RuleVariableTypes.ImportantVariable, _
                    winProps.QV8_ColorFinish_PaintAnswer, _
                    RuleSections.Hardware, _
                    "Color / Finish", _
                    "Paint" _
                    ) _
                ) = "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue( _
                oRule, _
                New RuleVariable( _
                    "QV11_ColorFinish_PaintColorAnswer", _
                    RuleVariableTypes.ImportantVariable, _
                    winProps.QV11_ColorFinish_PaintColorAnswer, _
                    RuleSections.Hardware, _
                    "Color / Finish", _
                    "Paint Color" _
                    ) _
                ) = "A-23 gentek black" OrElse CSRuleVariableValue( _
                oRule, _
                New RuleVariable( _
                    "QV20_Hardware_LumaExteriorHandleColorAnswer", _
                    RuleVariableTypes.ImportantVariable, _
                    winProps.QV20_Hardware_LumaExteriorHandleColorAnswer, _
                    RuleSections.Hardware, _
                    "Hardware", _
                    "Luma Exterior Handle Color" _
                    ) _
                ) = "Color Match" AndAlso CSRuleVariableValue( _
                oRule, _
                New RuleVariable( _
                    "QV8_ColorFinish_PaintAnswer", _
                    RuleVariableTypes.ImportantVariable, _
                    winProps.QV8_ColorFinish_PaintAnswer, _
                    RuleSections.Hardware, _
                    "Color / Finish", _
                    "Paint" _
                    ) _
                ) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue( _
                oRule, _
                New RuleVariable( _
                    "QV21_ColorFinish_ExteriorColorAnswer", _
                    RuleVariableTypes.ImportantVariable, _
                    winProps.QV21_ColorFinish_ExteriorColorAnswer, _
                    RuleSections.Hardware, _
                    "Color / Finish", _
                    "Exterior Color" _
                    ) _
                ) = "A-23 gentek black" Then
            ' Like the other branches, this assignment leaves PartIDValue holding "BK" only for
            ' the append and log below.
            PartIDValue = "BK"
            rc = rc & PartIDValue
            ' Logs rule 87501 with the code including "BK", using the same fixed -1 arguments and
            ' history action and target as the other two rules.
            Call Me.AddHistoryLogEntryStandardValueRule(87501, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.CodeValue, BomHistoryTargets.CodeValuePartIDItems, "BK")
        End If

        ' When no rule matched, rc comes back exactly as passed in. That happens, for example,
        ' with handle "Color Match" and a Paint answer other than "Exterior" or the two "Yes
        ' (...)" values, or with a handle answer other than "White", "Brown", "Black" or "Color
        ' Match".
        Return rc
    End Function

#End Region

#End Region

End Class
