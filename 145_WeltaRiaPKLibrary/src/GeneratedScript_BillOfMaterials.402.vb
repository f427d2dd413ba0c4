' Builds part ID codes for case 501 bill-of-materials lookups by appending two-letter color
' suffixes to a running string rc. The suffixes are chosen from window questionnaire answers read
' through CSRuleVariableValue. The router R84457 checks the paint answer and passes rc either to
' the interior aluminum base color rule or to a door-type router, and every method returns the
' possibly extended rc for its caller to keep. All methods share one BOMRule, re-stamping it with
' SetMainProperties before each condition, so each check needs its own stamp in front of it.
' R87577 maps lock color answers to the same suffix family, and every appended suffix is logged
' through AddHistoryLogEntryStandardValueRule under the rule number that produced it.
Imports WeltaRia.GlobalSettings.Common
Imports WeltaRia.FormulaInterface
Imports Ci = System.Globalization.CultureInfo
Imports System.Math


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Router"


  ''' <summary>
  ''' Routes on the paint answer. No, Unanswered or Exterior go to the base-color rule R87545, and
  ''' Interior or either Yes variant go to R87550. Both groups compare the same answer against
  ''' different literals, so an answer that reads the same each time runs at most one branch. Any
  ''' other value returns rc untouched.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case501_R84457(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC501, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    ' Stamps the shared oRule with 87545 before the first condition is read, so the three paint
    ' lookups below are evaluated under that rule number.
    oRule.SetMainProperties(87545, 0, 0, 0, 0, 0)

    'Router 87545 is also used to determine if we should jump to this router
    If CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.QVValue, winProps.QV8_ColorFinish_PaintAnswer, Nothing, "Color / Finish", "Paint")) = "No" OrElse _
    CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.QVValue, winProps.QV8_ColorFinish_PaintAnswer, Nothing, "Color / Finish", "Paint")) = "Unanswered" OrElse _
    CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.QVValue, winProps.QV8_ColorFinish_PaintAnswer, Nothing, "Color / Finish", "Paint")) = "Exterior" Then
      ' The result must be assigned back to rc. The string is passed ByVal, so the suffix appended
      ' by the callee exists only in its return value.
      rc = Me.GetWindowPartIDValue_Case501_R87545(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If

    'Router 87550 is also used to determine if we should jump to this router
    oRule.SetMainProperties(87550, 0, 0, 0, 0, 0)

    ' oRule is re-stamped just above because the call to R87545 leaves it carrying that method's
    ' last rule number, 87549. Without the reset, this test would be evaluated under the wrong
    ' rule.
    If CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.QVValue, winProps.QV8_ColorFinish_PaintAnswer, Nothing, "Color / Finish", "Paint")) = "Interior" OrElse _
    CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.QVValue, winProps.QV8_ColorFinish_PaintAnswer, Nothing, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" OrElse _
    CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.QVValue, winProps.QV8_ColorFinish_PaintAnswer, Nothing, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" Then
      ' Example: paint "Interior" skips the first branch and sends rc here, where the door-type
      ' answer decides the next rule.
      rc = Me.GetWindowPartIDValue_Case501_R87550(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If

    ' Returns rc as passed in when the paint answer matched neither group.
    Return rc
  End Function
#End Region
#Region "Route Rules"

  ''' <summary>
  ''' Second-level router for the painted-interior answers, chosen by the Frame / Complete Door
  ''' answer. Two panel sets go to R87581 and one panel set goes to R87582. Any other answer leaves
  ''' rc as passed in.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case501_R87550(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC501, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    oRule.SetMainProperties(87581, 0, 0, 0, 0, 0)

    If _
     CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_CompleteDoorAnswer", RuleVariableTypes.QVValue, winProps.QV13_Frame_CompleteDoorAnswer, Nothing, "Frame", "Complete Door")) = "Complete Door (2 Sets of Panel)" Then
      ' The first call receives the same oRule, so its result must be kept in rc before the second
      ' test runs.
      rc = GetWindowPartIDValue_Case501_R87581(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If

    ' Re-stamped because the callee above was handed the same oRule and the check below must run
    ' under 87582.
    oRule.SetMainProperties(87582, 0, 0, 0, 0, 0)

    If _
     CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_CompleteDoorAnswer", RuleVariableTypes.QVValue, winProps.QV13_Frame_CompleteDoorAnswer, Nothing, "Frame", "Complete Door")) = "Half Door (1 Set of Panel)" Then
      rc = GetWindowPartIDValue_Case501_R87582(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If

    ' Returns whatever the chosen rule produced, or the incoming rc when no door answer matched.
    Return rc
  End Function

#End Region
#Region "Answer Rules"

  ''' <summary>
  ''' Appends a code from the Interior Aluminum Base Color answer: White gives WC, Commercial Brown
  ''' gives BC, Black gives KC and Clear Anodized gives AC. Each check is stamped with its own rule
  ''' number, 87546 to 87549, and logged under that number. Example: rc "P100" with "Black
  ''' (K-90421)" returns "P100KC", and an unmatched answer returns "P100".
  ''' </summary>
  Private Function GetWindowPartIDValue_Case501_R87545(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC501, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim AValue As String = String.Empty

    'Router Set A value
    oRule.SetMainProperties(87546, 0, 0, 501, 0, 0)
    ' The stamp above passes 501 in its fourth argument, while the router stamps pass 0. The full
    ' answer text, including the code in parentheses, is compared.
    If _
     CSRuleVariableValue(oRule, New RuleVariable("QV23_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.QVValue, winProps.QV23_BaseColor_InteriorAluminumBaseColorAnswer, Nothing, "Base Color", "Interior Aluminum Base Color")) = _
      "White (K-1285)" Then
      AValue = "WC"
      rc = rc & AValue
      ' Logs after the append, so the history entry receives rc already extended, with the added
      ' suffix also passed separately as the last argument.
      Me.AddHistoryLogEntryStandardValueRule(87546, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPartID, BomHistoryTargets.PartSubcategory, "WC")
    End If

    'Router Set B color value for Window Frame Color
    oRule.SetMainProperties(87547, 0, 0, 501, 0, 0)

    ' Same answer, different literal. Because the four literals differ, a consistently read answer
    ' appends at most one suffix across these blocks.
    If _
     CSRuleVariableValue(oRule, New RuleVariable("QV23_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.QVValue, winProps.QV23_BaseColor_InteriorAluminumBaseColorAnswer, Nothing, "Base Color", "Interior Aluminum Base Color")) = _
     "Commercial Brown (K-7390)" Then
      AValue = "BC"
      rc = rc & AValue
      ' The rule number logged here matches the 87547 stamp set before this condition.
      Me.AddHistoryLogEntryStandardValueRule(87547, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPartID, BomHistoryTargets.PartSubcategory, "BC")
    End If

    'Router Set the C value for Window Frame Color
    oRule.SetMainProperties(87548, 0, 0, 501, 0, 0)

    ' A Black base color yields KC, the same suffix the lock color rule uses for black.
    If _
     CSRuleVariableValue(oRule, New RuleVariable("QV23_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.QVValue, winProps.QV23_BaseColor_InteriorAluminumBaseColorAnswer, Nothing, "Base Color", "Interior Aluminum Base Color")) = _
     "Black (K-90421)" Then
      AValue = "KC"
      rc = rc & AValue
      Me.AddHistoryLogEntryStandardValueRule(87548, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPartID, BomHistoryTargets.PartSubcategory, "KC")
    End If

    'Router Set the D value for Window Frame Color
    oRule.SetMainProperties(87549, 0, 0, 501, 0, 0)

    ' Clear Anodized is the only choice here without a parenthesized code, and it maps to AC.
    If _
     CSRuleVariableValue(oRule, New RuleVariable("QV23_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.QVValue, winProps.QV23_BaseColor_InteriorAluminumBaseColorAnswer, Nothing, "Base Color", "Interior Aluminum Base Color")) = _
     "Clear Anodized" Then
      AValue = "AC"
      rc = rc & AValue
      Me.AddHistoryLogEntryStandardValueRule(87549, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPartID, BomHistoryTargets.PartSubcategory, "AC")
    End If
    ' Returns rc with at most one base-color suffix added.
    Return rc
  End Function

#End Region

#Region "Rules - GetWindowPartIDValue_Case501_R87577"
  ''' <summary>
  ''' Appends a lock color code: WC, BC or KC. A direct Luma White, Luma Brown or Luma Black answer
  ''' decides it outright. Color Match instead takes the code from the finish color. That color is
  ''' read from Exterior Color when paint is Exterior or "Yes (Exterior and Interior Different)",
  ''' and from Paint Color when paint is "Yes (Exterior and Interior Same)".
  ''' </summary>
  Private Function GetWindowPartIDValue_Case501_R87577(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC501, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim partValue As String = String.Empty

    'Router Set A value
    oRule.SetMainProperties(87575, 0, 0, 501, 0, 0)

    ' WC is the catch-all for Color Match. It fires when the relevant finish color is neither A-19
    ' gentek commercial brown nor A-23 gentek black. Example: Color Match with paint Exterior and
    ' any other exterior color gives WC. With Color Match and a paint answer such as Interior or
    ' No, none of the three blocks matches, and rc comes back without a lock suffix.
    If _
     CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockColorAnswer", RuleVariableTypes.QVValue, winProps.QV22_Hardware_LockColorAnswer, Nothing, "Hardware", "Lock Color")) = _
      "Luma White" OrElse _
     (CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockColorAnswer", RuleVariableTypes.QVValue, winProps.QV22_Hardware_LockColorAnswer, Nothing, "Hardware", "Lock Color")) = "Color Match" AndAlso _
      CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.QVValue, winProps.QV8_ColorFinish_PaintAnswer, Nothing, "Color / Finish", "Paint")) = "Exterior" AndAlso _
      (CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.QVValue, winProps.QV21_ColorFinish_ExteriorColorAnswer, Nothing, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown" AndAlso _
       CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.QVValue, winProps.QV21_ColorFinish_ExteriorColorAnswer, Nothing, "Color / Finish", "Exterior Color")) <> "A-23 gentek black")) OrElse _
     (CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockColorAnswer", RuleVariableTypes.QVValue, winProps.QV22_Hardware_LockColorAnswer, Nothing, "Hardware", "Lock Color")) = "Color Match" AndAlso _
      CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.QVValue, winProps.QV8_ColorFinish_PaintAnswer, Nothing, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso _
      (CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.QVValue, winProps.QV11_ColorFinish_PaintColorAnswer, Nothing, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown" AndAlso _
       CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.QVValue, winProps.QV11_ColorFinish_PaintColorAnswer, Nothing, "Color / Finish", "Paint Color")) <> "A-23 gentek black")) OrElse _
     (CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockColorAnswer", RuleVariableTypes.QVValue, winProps.QV22_Hardware_LockColorAnswer, Nothing, "Hardware", "Lock Color")) = "Color Match" AndAlso _
      CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.QVValue, winProps.QV8_ColorFinish_PaintAnswer, Nothing, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso _
      (CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.QVValue, winProps.QV21_ColorFinish_ExteriorColorAnswer, Nothing, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown" AndAlso _
       CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.QVValue, winProps.QV21_ColorFinish_ExteriorColorAnswer, Nothing, "Color / Finish", "Exterior Color")) <> "A-23 gentek black")) Then
      ' Example: rc "L7" with Luma White returns "L7WC".
      partValue = "WC"
      rc = rc & partValue
      ' Logged under 87575, the number stamped before this condition.
      Me.AddHistoryLogEntryStandardValueRule(87575, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPartID, BomHistoryTargets.PartSubcategory, "WC")
    End If

    'Router Set B value
    oRule.SetMainProperties(87578, 0, 0, 501, 0, 0)

    ' BC mirrors the WC block but requires the relevant color to equal A-19 gentek commercial
    ' brown. For one set of answers, the WC and BC conditions therefore cannot both hold.
    If _
     CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockColorAnswer", RuleVariableTypes.QVValue, winProps.QV22_Hardware_LockColorAnswer, Nothing, "Hardware", "Lock Color")) = _
      "Luma Brown" OrElse _
     (CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockColorAnswer", RuleVariableTypes.QVValue, winProps.QV22_Hardware_LockColorAnswer, Nothing, "Hardware", "Lock Color")) = "Color Match" AndAlso _
      CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.QVValue, winProps.QV8_ColorFinish_PaintAnswer, Nothing, "Color / Finish", "Paint")) = "Exterior" AndAlso _
      CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.QVValue, winProps.QV21_ColorFinish_ExteriorColorAnswer, Nothing, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown") OrElse _
     (CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockColorAnswer", RuleVariableTypes.QVValue, winProps.QV22_Hardware_LockColorAnswer, Nothing, "Hardware", "Lock Color")) = "Color Match" AndAlso _
      CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.QVValue, winProps.QV8_ColorFinish_PaintAnswer, Nothing, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso _
      CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.QVValue, winProps.QV11_ColorFinish_PaintColorAnswer, Nothing, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown") OrElse _
     (CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockColorAnswer", RuleVariableTypes.QVValue, winProps.QV22_Hardware_LockColorAnswer, Nothing, "Hardware", "Lock Color")) = "Color Match" AndAlso _
      CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.QVValue, winProps.QV8_ColorFinish_PaintAnswer, Nothing, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso _
      CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.QVValue, winProps.QV21_ColorFinish_ExteriorColorAnswer, Nothing, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown") Then
      ' Example: Color Match, paint "Yes (Exterior and Interior Same)" and Paint Color A-19 gentek
      ' commercial brown give BC.
      partValue = "BC"
      rc = rc & partValue
      Me.AddHistoryLogEntryStandardValueRule(87578, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPartID, BomHistoryTargets.PartSubcategory, "BC")
    End If

    'Router Set C value
    oRule.SetMainProperties(87579, 0, 0, 501, 0, 0)

    ' KC mirrors BC, using A-23 gentek black. Together the three blocks split Color Match answers
    ' into brown, black and everything else.
    If _
     CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockColorAnswer", RuleVariableTypes.QVValue, winProps.QV22_Hardware_LockColorAnswer, Nothing, "Hardware", "Lock Color")) = _
      "Luma Black" OrElse _
     (CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockColorAnswer", RuleVariableTypes.QVValue, winProps.QV22_Hardware_LockColorAnswer, Nothing, "Hardware", "Lock Color")) = "Color Match" AndAlso _
      CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.QVValue, winProps.QV8_ColorFinish_PaintAnswer, Nothing, "Color / Finish", "Paint")) = "Exterior" AndAlso _
      CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.QVValue, winProps.QV21_ColorFinish_ExteriorColorAnswer, Nothing, "Color / Finish", "Exterior Color")) = "A-23 gentek black") OrElse _
     (CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockColorAnswer", RuleVariableTypes.QVValue, winProps.QV22_Hardware_LockColorAnswer, Nothing, "Hardware", "Lock Color")) = "Color Match" AndAlso _
      CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.QVValue, winProps.QV8_ColorFinish_PaintAnswer, Nothing, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso _
      CSRuleVariableValue(oRule, New RuleVariable("QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.QVValue, winProps.QV11_ColorFinish_PaintColorAnswer, Nothing, "Color / Finish", "Paint Color")) = "A-23 gentek black") OrElse _
     (CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockColorAnswer", RuleVariableTypes.QVValue, winProps.QV22_Hardware_LockColorAnswer, Nothing, "Hardware", "Lock Color")) = "Color Match" AndAlso _
      CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_PaintAnswer", RuleVariableTypes.QVValue, winProps.QV8_ColorFinish_PaintAnswer, Nothing, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso _
      CSRuleVariableValue(oRule, New RuleVariable("QV21_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.QVValue, winProps.QV21_ColorFinish_ExteriorColorAnswer, Nothing, "Color / Finish", "Exterior Color")) = "A-23 gentek black") Then
      ' Example: Luma Black appends KC whatever the paint answers are, because the first operand
      ' of the OrElse already holds.
      partValue = "KC"
      rc = rc & partValue
      Me.AddHistoryLogEntryStandardValueRule(87579, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.AddPartID, BomHistoryTargets.PartSubcategory, "KC")
    End If

    ' Callers must keep this return value, since the incoming rc was passed ByVal.
    Return rc

  End Function
#End Region

End Class
