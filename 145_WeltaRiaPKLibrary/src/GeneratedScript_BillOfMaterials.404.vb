' Builds a window part-ID string for case 501 by appending short color and finish suffixes to rc,
' based on the questionnaire answers held in winProps. Each method takes rc ByVal, either appends
' to it or passes it to a deeper method, and returns the new value, so every caller must reassign
' rc from the result. Before each rule's condition is tested, oRule is pointed at that rule's
' number with SetMainProperties. Value rules pass 501 as the fourth argument, and branching rules
' pass 0. Every append is logged through AddHistoryLogEntryStandardValueRule with the same rule
' number, the suffix and the accumulated rc. GetWindowPartIDValue_Case501_R84374 is the entry
' point: it gates on assembly-name conditions that are cached on winProps, then routes by paint
' answer to either base-color suffixes or door-type branches.
Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

  ''' <summary>
  ''' Appends at most one lock-color suffix. The three conditions are mutually exclusive because
  ''' each reads the same single lock answer and splits the color-match case on the same color
  ''' values. If the lock answer is "Color Match" but the paint answer is "No", "Exterior" or
  ''' "Unanswered", none of the three fires and rc is returned unchanged. For example, lock "Color
  ''' Match", paint "Yes (Exterior and Interior Same)" and the paint color equal to the first
  ''' excluded color fails this test, passes the second, and turns rc "X" into "XBC".
  ''' </summary>
  Private Function GetWindowPartIDValue_Case501_R87582(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC501, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim a As String = String.Empty
    oRule.SetMainProperties(87580, 0, 0, 501, 0, 0)
    ' Fires for the explicit white lock answer, or for a color-matched lock whose color is neither
    ' of the two colors tested in the next two rules. The color is read from QV10 (interior color)
    ' when paint is "Interior" or "Different", and from QV11 (paint color) when paint is "Same".
    ' The answers are re-read for each clause rather than stored in locals.
    If CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV22_Hardware_LockColorAnswer, RuleSections.Hardware_Lock_Color, "Hardware", "Lock Color")) = "Luma White" OrElse
       (CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV22_Hardware_LockColorAnswer, RuleSections.Hardware_Lock_Color, "Hardware", "Lock Color")) = "Color Match" AndAlso
          CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Color_Finish_Paint, "Color / Finish", "Paint")) = "Interior" AndAlso
          CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Question, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Color_Finish_Interior_Color, "Color / Finish", "Interior Color")) <> "A-19 gentek commercial brown" AndAlso
          CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Question, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Color_Finish_Interior_Color, "Color / Finish", "Interior Color")) <> "A-23 gentek black") OrElse
       (CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV22_Hardware_LockColorAnswer, RuleSections.Hardware_Lock_Color, "Hardware", "Lock Color")) = "Color Match" AndAlso
          CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Color_Finish_Paint, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso
          CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Question, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.Color_Finish_Paint_Color, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown" AndAlso
          CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Question, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.Color_Finish_Paint_Color, "Color / Finish", "Paint Color")) <> "A-23 gentek black") OrElse
       (CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV22_Hardware_LockColorAnswer, RuleSections.Hardware_Lock_Color, "Hardware", "Lock Color")) = "Color Match" AndAlso
          CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Color_Finish_Paint, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso
          CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Question, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Color_Finish_Interior_Color, "Color / Finish", "Interior Color")) <> "A-19 gentek commercial brown" AndAlso
          CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Question, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Color_Finish_Interior_Color, "Color / Finish", "Interior Color")) <> "A-23 gentek black") Then
      ' a holds only the suffix, so the history entry records the exact piece added, while rc
      ' passed to the log is the full string after the append.
      a = "WC"
      rc &= a
      AddHistoryLogEntryStandardValueRule(87580, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.RuleVariableValue, a)
    End If
    ' Retarget oRule before each rule's test so the following evaluations and the log entry carry
    ' this rule's number rather than the previous one.
    oRule.SetMainProperties(87583, 0, 0, 501, 0, 0)
    ' Brown suffix: the explicit brown lock answer, or a color-matched lock whose governing color
    ' equals the first color excluded from the white rule.
    If CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV22_Hardware_LockColorAnswer, RuleSections.Hardware_Lock_Color, "Hardware", "Lock Color")) = "Luma Brown" OrElse
       (CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV22_Hardware_LockColorAnswer, RuleSections.Hardware_Lock_Color, "Hardware", "Lock Color")) = "Color Match" AndAlso
          CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Color_Finish_Paint, "Color / Finish", "Paint")) = "Interior" AndAlso
          CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Question, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Color_Finish_Interior_Color, "Color / Finish", "Interior Color")) = "A-19 gentek commercial brown") OrElse
       (CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV22_Hardware_LockColorAnswer, RuleSections.Hardware_Lock_Color, "Hardware", "Lock Color")) = "Color Match" AndAlso
          CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Color_Finish_Paint, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso
          CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Question, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.Color_Finish_Paint_Color, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown") OrElse
       (CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV22_Hardware_LockColorAnswer, RuleSections.Hardware_Lock_Color, "Hardware", "Lock Color")) = "Color Match" AndAlso
          CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Color_Finish_Paint, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso
          CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Question, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Color_Finish_Interior_Color, "Color / Finish", "Interior Color")) = "A-19 gentek commercial brown") Then
      a = "BC"
      rc &= a
      AddHistoryLogEntryStandardValueRule(87583, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.RuleVariableValue, a)
    End If
    oRule.SetMainProperties(87584, 0, 0, 501, 0, 0)
    ' Black suffix: the explicit black lock answer, or a color-matched lock whose governing color
    ' equals the second excluded color.
    If CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV22_Hardware_LockColorAnswer, RuleSections.Hardware_Lock_Color, "Hardware", "Lock Color")) = "Luma Black" OrElse
       (CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV22_Hardware_LockColorAnswer, RuleSections.Hardware_Lock_Color, "Hardware", "Lock Color")) = "Color Match" AndAlso
          CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Color_Finish_Paint, "Color / Finish", "Paint")) = "Interior" AndAlso
          CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Question, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Color_Finish_Interior_Color, "Color / Finish", "Interior Color")) = "A-23 gentek black") OrElse
       (CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV22_Hardware_LockColorAnswer, RuleSections.Hardware_Lock_Color, "Hardware", "Lock Color")) = "Color Match" AndAlso
          CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Color_Finish_Paint, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso
          CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.Question, winProps.QV11_ColorFinish_PaintColorAnswer, RuleSections.Color_Finish_Paint_Color, "Color / Finish", "Paint Color")) = "A-23 gentek black") OrElse
       (CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockColorAnswer", RuleVariableTypes.Question, winProps.QV22_Hardware_LockColorAnswer, RuleSections.Hardware_Lock_Color, "Hardware", "Lock Color")) = "Color Match" AndAlso
          CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Color_Finish_Paint, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso
          CSRuleVariableValue(oRule, New RuleVariable("QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Question, winProps.QV10_ColorFinish_InteriorColorAnswer, RuleSections.Color_Finish_Interior_Color, "Color / Finish", "Interior Color")) = "A-23 gentek black") Then
      a = "KC"
      rc &= a
      AddHistoryLogEntryStandardValueRule(87584, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.RuleVariableValue, a)
    End If
    ' rc is a ByVal copy, so the caller sees the appended suffix only through this return value.
    Return rc
  End Function
  ''' <summary>
  ''' Entry point for this group of rules. The exterior and interior tests are independent, so both
  ''' branches can run, and exterior suffixes always come before interior ones in rc. If neither
  ''' condition holds, rc comes back unchanged.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case501_R84374(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC501, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    ' Lazy caching: CustomCondition runs only while the NotSet flag is True, and its result is
    ' then kept on winProps. Later calls with the same winProps reuse the result instead of
    ' re-evaluating. Setting the flag back to True forces a fresh evaluation.
    If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
      winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
    End If
    ' Reads the cached value, which is valid here because the block above guarantees it has been
    ' set at least once for this winProps.
    If winProps.CF_DoesAssemblyNameContainExteriorRow Then
      ' The branch's result must be reassigned to rc, or the suffixes it appended would be lost
      ' before the interior check runs.
      rc = GetWindowPartIDValue_Case501_R84461(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If
    ' Same cache pattern as the exterior condition, with its own flag, so each condition is
    ' evaluated at most once per winProps.
    If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
      winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
    End If
    If winProps.CF_DoesAssemblyNameContainInteriorRow Then
      ' Runs after the exterior branch, so it receives and extends the rc that branch already
      ' produced.
      rc = GetWindowPartIDValue_Case501_R84462(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If
    Return rc
  End Function
  ''' <summary>
  ''' Splits on the paint answer. The two answer groups share no value, so at most one branch runs.
  ''' An answer outside the six listed values, such as an empty string, matches neither group and
  ''' leaves rc unchanged.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case501_R84461(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC501, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    ' Branching rules pass 0 as the fourth argument, where the rules that append values pass 501.
    oRule.SetMainProperties(87555, 0, 0, 0, 0, 0)
    ' An unpainted, unanswered or interior-only paint answer means the exterior shows its base
    ' color, which is handled by the base-color suffixes.
    If (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Color_Finish_Paint, "Color / Finish", "Paint")) = "No" OrElse
        CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Color_Finish_Paint, "Color / Finish", "Paint")) = "Unanswered" OrElse
        CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Color_Finish_Paint, "Color / Finish", "Paint")) = "Interior") Then
      rc = GetWindowPartIDValue_Case501_R87555(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If
    oRule.SetMainProperties(87560, 0, 0, 0, 0, 0)
    ' Every answer that paints the exterior goes to the door-type branch instead of the base-color
    ' suffixes.
    If (CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Color_Finish_Paint, "Color / Finish", "Paint")) = "Exterior" OrElse
        CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Color_Finish_Paint, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" OrElse
        CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.Question, winProps.QV8_ColorFinish_PaintAnswer, RuleSections.Color_Finish_Paint, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)") Then
      rc = GetWindowPartIDValue_Case501_R87560(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If
    Return rc
  End Function
  ''' <summary>
  ''' Appends one two-letter suffix chosen by the exterior aluminum base color answer. The four
  ''' exact-match tests compare against distinct strings, so at most one fires. For example, "Clear
  ''' Anodized" turns rc "P" into "PAN". Any other answer appends nothing and writes no log entry.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case501_R87555(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC501, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim a As String = String.Empty
    oRule.SetMainProperties(87556, 0, 0, 501, 0, 0)
    ' The comparison is an exact string match, so a different spelling or label text adds no
    ' suffix.
    If CSRuleVariableValue(oRule, New RuleVariable("QV19_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV19_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Base_Color_Exterior_Aluminum_Base_Color, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)" Then
      a = "WH"
      rc &= a
      ' Logged with the same rule number set just above, along with the new accumulated rc.
      AddHistoryLogEntryStandardValueRule(87556, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.RuleVariableValue, a)
    End If
    ' Rules are tested in sequence rather than with ElseIf. This is correct only because the
    ' compared values differ, and adding an overlapping value would append two suffixes.
    oRule.SetMainProperties(87557, 0, 0, 501, 0, 0)
    If CSRuleVariableValue(oRule, New RuleVariable("QV19_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV19_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Base_Color_Exterior_Aluminum_Base_Color, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)" Then
      a = "BR"
      rc &= a
      AddHistoryLogEntryStandardValueRule(87557, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.RuleVariableValue, a)
    End If
    oRule.SetMainProperties(87558, 0, 0, 501, 0, 0)
    If CSRuleVariableValue(oRule, New RuleVariable("QV19_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV19_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Base_Color_Exterior_Aluminum_Base_Color, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)" Then
      a = "BK"
      rc &= a
      AddHistoryLogEntryStandardValueRule(87558, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.RuleVariableValue, a)
    End If
    oRule.SetMainProperties(87559, 0, 0, 501, 0, 0)
    If CSRuleVariableValue(oRule, New RuleVariable("QV19_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV19_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Base_Color_Exterior_Aluminum_Base_Color, "Base Color", "Exterior Aluminum Base Color")) = "Clear Anodized" Then
      a = "AN"
      rc &= a
      AddHistoryLogEntryStandardValueRule(87559, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.RuleVariableValue, a)
    End If
    ' Return the possibly extended rc so GetWindowPartIDValue_Case501_R84461 can pass it on.
    Return rc
  End Function
  ''' <summary>
  ''' Chooses the door-type branch for an exterior-painted window by the complete-door answer. The
  ''' two exact values are exclusive, so at most one deeper method runs. Any other answer returns rc
  ''' unchanged.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case501_R87560(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC501, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    oRule.SetMainProperties(87586, 0, 0, 0, 0, 0)
    ' A full door with two panel sets is handled by its own rule method, which receives and
    ' returns the running rc.
    If CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_CompleteDoorAnswer", RuleVariableTypes.Question, winProps.QV13_Frame_CompleteDoorAnswer, RuleSections.Frame_Complete_Door, "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)" Then
      rc = GetWindowPartIDValue_Case501_R87586(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If
    oRule.SetMainProperties(87587, 0, 0, 0, 0, 0)
    ' A half door with one panel set goes to a separate rule method. Its result replaces rc in the
    ' same chained way as the full-door branch.
    If CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_CompleteDoorAnswer", RuleVariableTypes.Question, winProps.QV13_Frame_CompleteDoorAnswer, RuleSections.Frame_Complete_Door, "Frame", "Complete Door")) = "Half Door (1 Set of Panel)" Then
      rc = GetWindowPartIDValue_Case501_R87587(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If
    ' Return rc whether or not a door branch ran, keeping the chain of reassignments intact up to
    ' the entry point.
    Return rc
  End Function

End Class
