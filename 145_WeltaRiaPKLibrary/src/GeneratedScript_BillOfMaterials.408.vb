' Builds sub-component part ID strings for case-501 windows by replacing or extending a running
' code string with suffixes chosen from the window's answers to configured questions, which are
' read through CSRuleVariableValue. Each conditional rule block first points the shared oRule at
' its rule ID with SetMainProperties, then tests the answers, appends a fixed suffix on a match
' and records the resulting string with AddHistoryLogEntryStandardValueRule. Because rc is passed
' ByVal, every method hands its result back only through its return value. R69597 threads that
' value through R89182 or R89184 before adding a fixed tail. Blocks run in source order, so
' suffixes appear in the result in the order of the blocks.
Imports ZALDETIA.DataLayer
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials
  ''' <summary>
  ''' Appends a lock-color suffix (WH, BR or BK) to the incoming rc and returns it. The three rule
  ''' blocks test disjoint answer combinations, so at most one suffix is added. None is added when
  ''' the lock color is Color Match but the Paint answer is not Interior, Yes (Exterior and Interior
  ''' Same) or Yes (Exterior and Interior Different). Example: rc "X" with lock color Luma Brown
  ''' becomes "XBR".
  ''' </summary>
  Private Function GetWindowPartIDValue_Case501_R87592(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC501, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim ReturnString As String = String.Empty
    ' SetMainProperties must run before this block's CSRuleVariableValue calls because they are
    ' given the same oRule object; later blocks re-point it to 87593 and 87594.
    oRule.SetMainProperties(87590, 0, 0, 501, 0, 0)
    Dim IsValidForAssignment As Boolean
    ' WH applies directly when the lock color is Luma White; otherwise the fallbacks below handle
    ' Color Match, where a finish answer supplies the color.
    IsValidForAssignment = CSRuleVariableValue(oRule, New RuleVariable( _
         "QV22_Hardware_LockColorAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV22_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Luma White"
    ' For Color Match with interior-only paint, the interior color decides. Any color except A-19
    ' gentek commercial brown and A-23 gentek black (which route to BR and BK) yields WH. AndAlso
    ' stops at the first failing test, so the finish answers are only read when the lock color is
    ' Color Match.
    If Not IsValidForAssignment Then
      IsValidForAssignment = CSRuleVariableValue(oRule, New RuleVariable( _
       "QV22_Hardware_LockColorAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV22_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
       "QV8_ColorFinish_PaintAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV8_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Interior" AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
       "QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV10_ColorFinish_InteriorColorAnswer, , "Color / Finish", "Interior Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
       "QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV10_ColorFinish_InteriorColorAnswer, , "Color / Finish", "Interior Color")) <> "A-23 gentek black"
    End If
    ' When the exterior and interior share the paint, the Paint Color answer (QV11) is tested
    ' instead of the Interior Color answer.
    If Not IsValidForAssignment Then
      IsValidForAssignment = CSRuleVariableValue(oRule, New RuleVariable( _
       "QV22_Hardware_LockColorAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV22_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
       "QV8_ColorFinish_PaintAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV8_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
       "QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV11_ColorFinish_PaintColorAnswer, , "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
       "QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV11_ColorFinish_PaintColorAnswer, , "Color / Finish", "Paint Color")) <> "A-23 gentek black"
    End If
    ' With differing exterior and interior paint, the interior color (QV10) decides, as in the
    ' interior-only case.
    If Not IsValidForAssignment Then
      IsValidForAssignment = CSRuleVariableValue(oRule, New RuleVariable( _
       "QV22_Hardware_LockColorAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV22_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
       "QV8_ColorFinish_PaintAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV8_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
       "QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV10_ColorFinish_InteriorColorAnswer, , "Color / Finish", "Interior Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
       "QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV10_ColorFinish_InteriorColorAnswer, , "Color / Finish", "Interior Color")) <> "A-23 gentek black"
    End If
    ' The log receives rc after the append, so the entry shows the whole string so far; the Modify
    ' action marks an extension rather than a new value.
    If IsValidForAssignment Then
      ' ReturnString only holds the suffix being added; the running result is carried in rc.
      ReturnString = "WH"
      rc &= ReturnString
      AddHistoryLogEntryStandardValueRule(87590, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Modify, BomHistoryTargets.SubComponent, "WH")
    End If
    ' Each block reassigns IsValidForAssignment from scratch, so a WH match above does not carry
    ' into the BR test.
    oRule.SetMainProperties(87593, 0, 0, 501, 0, 0)
    IsValidForAssignment = CSRuleVariableValue(oRule, New RuleVariable( _
         "QV22_Hardware_LockColorAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV22_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Luma Brown"
    ' These three fallbacks mirror the WH ones but require the relevant color to equal A-19 gentek
    ' commercial brown rather than differ from it.
    If Not IsValidForAssignment Then
      IsValidForAssignment = CSRuleVariableValue(oRule, New RuleVariable( _
       "QV22_Hardware_LockColorAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV22_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
       "QV8_ColorFinish_PaintAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV8_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Interior" AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
       "QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV10_ColorFinish_InteriorColorAnswer, , "Color / Finish", "Interior Color")) = "A-19 gentek commercial brown"
    End If
    If Not IsValidForAssignment Then
      IsValidForAssignment = CSRuleVariableValue(oRule, New RuleVariable( _
       "QV22_Hardware_LockColorAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV22_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
       "QV8_ColorFinish_PaintAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV8_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
       "QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV11_ColorFinish_PaintColorAnswer, , "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown"
    End If
    If Not IsValidForAssignment Then
      IsValidForAssignment = CSRuleVariableValue(oRule, New RuleVariable( _
       "QV22_Hardware_LockColorAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV22_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
       "QV8_ColorFinish_PaintAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV8_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
       "QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV10_ColorFinish_InteriorColorAnswer, , "Color / Finish", "Interior Color")) = "A-19 gentek commercial brown"
    End If
    If IsValidForAssignment Then
      ReturnString = "BR"
      rc &= ReturnString
      AddHistoryLogEntryStandardValueRule(87593, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Modify, BomHistoryTargets.SubComponent, "BR")
    End If
    oRule.SetMainProperties(87594, 0, 0, 501, 0, 0)
    ' Black uses the same structure with Luma Black and A-23 gentek black.
    IsValidForAssignment = CSRuleVariableValue(oRule, New RuleVariable( _
         "QV22_Hardware_LockColorAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV22_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Luma Black"
    If Not IsValidForAssignment Then
      IsValidForAssignment = CSRuleVariableValue(oRule, New RuleVariable( _
       "QV22_Hardware_LockColorAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV22_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
       "QV8_ColorFinish_PaintAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV8_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Interior" AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
       "QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV10_ColorFinish_InteriorColorAnswer, , "Color / Finish", "Interior Color")) = "A-23 gentek black"
    End If
    If Not IsValidForAssignment Then
      IsValidForAssignment = CSRuleVariableValue(oRule, New RuleVariable( _
       "QV22_Hardware_LockColorAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV22_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
       "QV8_ColorFinish_PaintAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV8_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
       "QV11_ColorFinish_PaintColorAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV11_ColorFinish_PaintColorAnswer, , "Color / Finish", "Paint Color")) = "A-23 gentek black"
    End If
    If Not IsValidForAssignment Then
      IsValidForAssignment = CSRuleVariableValue(oRule, New RuleVariable( _
       "QV22_Hardware_LockColorAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV22_Hardware_LockColorAnswer, , "Hardware", "Lock Color")) = "Color Match" AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
       "QV8_ColorFinish_PaintAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV8_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
       "QV10_ColorFinish_InteriorColorAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV10_ColorFinish_InteriorColorAnswer, , "Color / Finish", "Interior Color")) = "A-23 gentek black"
    End If
    If IsValidForAssignment Then
      ReturnString = "BK"
      rc &= ReturnString
      AddHistoryLogEntryStandardValueRule(87594, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Modify, BomHistoryTargets.SubComponent, "BK")
    End If
    ' Example: rc "T" with lock color Color Match, Paint Interior and interior color A-23 gentek
    ' black fails the WH and BR blocks and returns "TBK".
    Return rc
  End Function
  ''' <summary>
  ''' Builds a code from scratch. The incoming rc is discarded for "T600", one of two color helpers
  ''' may append a suffix depending on the Paint answer, and then HFB and --R are always appended
  ''' last. Example: Paint No and exterior aluminum base color White #141 give "T600" → "T600WH" →
  ''' "T600WHHFB" → "T600WHHFB--R". A Paint answer outside both lists gives "T600HFB--R".
  ''' </summary>
  Private Function GetWindowPartIDValue_Case501_R69597(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC501, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim ReturnString As String = String.Empty
    Dim IsValidForAssignment As Boolean = True ' Always True
    If IsValidForAssignment Then
      ReturnString = "T600"
      ' This is a plain assignment rather than &=, so whatever the caller passed is replaced; the
      ' history entry uses Add to match.
      rc = ReturnString
      AddHistoryLogEntryStandardValueRule(69589, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.SubComponent, "T600")
    End If
    oRule.SetMainProperties(89182, 0, 0, 0, 0, 0)
    ' The Paint answers Unanswered, No and Exterior send the choice to R89182, which keys on the
    ' exterior aluminum base color.
    IsValidForAssignment = CSRuleVariableValue(oRule, New RuleVariable( _
         "QV8_ColorFinish_PaintAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV8_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Unanswered"
    If Not IsValidForAssignment Then
      IsValidForAssignment = CSRuleVariableValue(oRule, New RuleVariable( _
       "QV8_ColorFinish_PaintAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV8_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "No"
    End If
    If Not IsValidForAssignment Then
      IsValidForAssignment = CSRuleVariableValue(oRule, New RuleVariable( _
       "QV8_ColorFinish_PaintAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV8_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Exterior"
    End If
    ' The helper receives and returns rc; its result must be assigned back because rc is ByVal.
    If IsValidForAssignment Then
      rc = GetWindowPartIDValue_Case501_R89182(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If

    ' The helper has re-pointed oRule to its own rule IDs, so this reset to 89184 is needed before
    ' the next answer check.
    oRule.SetMainProperties(89184, 0, 0, 0, 0, 0)
    ' These three Paint answers are disjoint from the three above, so at most one of the two
    ' helpers runs.
    IsValidForAssignment = CSRuleVariableValue(oRule, New RuleVariable( _
         "QV8_ColorFinish_PaintAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV8_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Interior"
    If Not IsValidForAssignment Then
      IsValidForAssignment = CSRuleVariableValue(oRule, New RuleVariable( _
       "QV8_ColorFinish_PaintAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV8_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)"
    End If
    If Not IsValidForAssignment Then
      IsValidForAssignment = CSRuleVariableValue(oRule, New RuleVariable( _
       "QV8_ColorFinish_PaintAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV8_ColorFinish_PaintAnswer, , "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)"
    End If
    ' R89184 appends a suffix chosen by the interior handle color.
    If IsValidForAssignment Then
      rc = GetWindowPartIDValue_Case501_R89184(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If
    ' The tail is appended unconditionally after any color suffix, so HFB--R always ends the
    ' string.
    IsValidForAssignment = True ' Always True
    If IsValidForAssignment Then
      ReturnString = "HFB"
      rc &= ReturnString
      AddHistoryLogEntryStandardValueRule(69595, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Modify, BomHistoryTargets.SubComponent, "HFB")
      ReturnString = "--R"
      rc &= ReturnString
      AddHistoryLogEntryStandardValueRule(69621, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Modify, BomHistoryTargets.SubComponent, "--R")
    End If
    Return rc
  End Function
  ''' <summary>
  ''' Appends WH for three exterior aluminum white base colors or BR for two commercial brown ones.
  ''' The lists do not overlap, so at most one suffix is added, and any other answer leaves rc
  ''' unchanged.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case501_R89182(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC501, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim ReturnString As String = String.Empty
    oRule.SetMainProperties(89183, 0, 0, 501, 0, 0)
    Dim IsValidForAssignment As Boolean
    IsValidForAssignment = CSRuleVariableValue(oRule, New RuleVariable( _
         "QV19_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV19_BaseColor_ExteriorAluminumBaseColorAnswer, , "Base Color", "Exterior Aluminum Base Color")) = "White #141"
    If Not IsValidForAssignment Then
      IsValidForAssignment = CSRuleVariableValue(oRule, New RuleVariable( _
       "QV19_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV19_BaseColor_ExteriorAluminumBaseColorAnswer, , "Base Color", "Exterior Aluminum Base Color")) = "White #137 (Cream)"
    End If
    If Not IsValidForAssignment Then
      IsValidForAssignment = CSRuleVariableValue(oRule, New RuleVariable( _
       "QV19_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV19_BaseColor_ExteriorAluminumBaseColorAnswer, , "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)"
    End If
    ' Example: rc "T600" with base color White #137 (Cream) becomes "T600WH", logged under rule
    ' 89183.
    If IsValidForAssignment Then
      ReturnString = "WH"
      rc &= ReturnString
      AddHistoryLogEntryStandardValueRule(89183, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Modify, BomHistoryTargets.SubComponent, "WH")
    End If
    ' oRule is re-pointed to 89186 so the brown test and its log entry use their own rule ID.
    oRule.SetMainProperties(89186, 0, 0, 501, 0, 0)
    IsValidForAssignment = CSRuleVariableValue(oRule, New RuleVariable( _
         "QV19_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV19_BaseColor_ExteriorAluminumBaseColorAnswer, , "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (A19)"
    If Not IsValidForAssignment Then
      IsValidForAssignment = CSRuleVariableValue(oRule, New RuleVariable( _
       "QV19_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV19_BaseColor_ExteriorAluminumBaseColorAnswer, , "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)"
    End If
    If IsValidForAssignment Then
      ReturnString = "BR"
      rc &= ReturnString
      AddHistoryLogEntryStandardValueRule(89186, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Modify, BomHistoryTargets.SubComponent, "BR")
    End If
    Return rc
  End Function
  ''' <summary>
  ''' Follows the same pattern as R89182 but keys on the interior handle color: two white answers
  ''' give WH, two commercial brown answers give BR, and anything else adds nothing.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case501_R89184(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC501, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim ReturnString As String = String.Empty
    oRule.SetMainProperties(89185, 0, 0, 501, 0, 0)
    Dim IsValidForAssignment As Boolean
    IsValidForAssignment = CSRuleVariableValue(oRule, New RuleVariable( _
         "QV25_ColorFinish_InteriorHandleColorAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV25_ColorFinish_InteriorHandleColorAnswer, , "Color / Finish", "Interior Handle Color")) = "White (2Plus2 #137)"
    If Not IsValidForAssignment Then
      IsValidForAssignment = CSRuleVariableValue(oRule, New RuleVariable( _
       "QV25_ColorFinish_InteriorHandleColorAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV25_ColorFinish_InteriorHandleColorAnswer, , "Color / Finish", "Interior Handle Color")) = "White (K-1285)"
    End If
    If IsValidForAssignment Then
      ReturnString = "WH"
      rc &= ReturnString
      AddHistoryLogEntryStandardValueRule(89185, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Modify, BomHistoryTargets.SubComponent, "WH")
    End If
    ' Rule 89187 re-points oRule before its own test, and the WH result above is overwritten, not
    ' combined.
    oRule.SetMainProperties(89187, 0, 0, 501, 0, 0)
    IsValidForAssignment = CSRuleVariableValue(oRule, New RuleVariable( _
         "QV25_ColorFinish_InteriorHandleColorAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV25_ColorFinish_InteriorHandleColorAnswer, , "Color / Finish", "Interior Handle Color")) = "Commercial Brown (A19)"
    If Not IsValidForAssignment Then
      IsValidForAssignment = CSRuleVariableValue(oRule, New RuleVariable( _
       "QV25_ColorFinish_InteriorHandleColorAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV25_ColorFinish_InteriorHandleColorAnswer, , "Color / Finish", "Interior Handle Color")) = "Commercial Brown (K-7390)"
    End If
    If IsValidForAssignment Then
      ReturnString = "BR"
      rc &= ReturnString
      AddHistoryLogEntryStandardValueRule(89187, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Modify, BomHistoryTargets.SubComponent, "BR")
    End If
    Return rc
  End Function
  ''' <summary>
  ''' Builds a code from "RLVR", discarding the incoming rc, adds WH or CW depending on series and
  ''' base color, then always adds HFB and --R. Series 24 never gets a color suffix, and series 19
  ''' with Cream White #137 gets none either.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case501_R69608(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC501, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim ReturnString As String = String.Empty
    Dim IsValidForAssignment As Boolean = True ' Always True
    If IsValidForAssignment Then
      ReturnString = "RLVR"
      rc = ReturnString
      AddHistoryLogEntryStandardValueRule(69599, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.SubComponent, "RLVR")
    End If
    ' WH applies when the series is neither 19 nor 24 and the base color is White #141. It also
    ' applies when the series is 19 or 23 and the base color is anything but Cream White #137.
    oRule.SetMainProperties(69601, 0, 0, 501, 0, 0)
    ' VB applies Not after =, so this reads Not (iSeriesID = 19).
    IsValidForAssignment = Not winProps.iSeriesID = 19
    ' AndAlso skips the base color lookup when the series is 19 or 24.
    IsValidForAssignment = IsValidForAssignment AndAlso _
      Not winProps.iSeriesID = 24 AndAlso _
       CSRuleVariableValue(oRule, New RuleVariable( _
         "QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV6_BaseColor_BaseColorAnswer, , "Base Color", "Base Color")) = "White #141"
    ' Series 19 is excluded from the first test, so this is its only route to WH; here any base
    ' color answer other than Cream White #137 passes.
    If Not IsValidForAssignment AndAlso winProps.iSeriesID = 19 AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
         "QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV6_BaseColor_BaseColorAnswer, , "Base Color", "Base Color")) <> "Cream White #137" Then
      IsValidForAssignment = True
    End If
    ' Series 23 already got WH above for White #141; this widens it to every base color except
    ' Cream White #137.
    If Not IsValidForAssignment AndAlso winProps.iSeriesID = 23 AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
         "QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV6_BaseColor_BaseColorAnswer, , "Base Color", "Base Color")) <> "Cream White #137" Then
      IsValidForAssignment = True
    End If
    If IsValidForAssignment Then
      ReturnString = "WH"
      rc &= ReturnString
      AddHistoryLogEntryStandardValueRule(69601, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Modify, BomHistoryTargets.SubComponent, "WH")
    End If
    ' CW uses the same series gate as the first WH test. Since CW requires Cream White #137 and
    ' every WH route rejects that color, WH and CW never both apply.
    oRule.SetMainProperties(69603, 0, 0, 501, 0, 0)
    ' Example: series 23 with Cream White #137 skips WH and gets CW, while series 19 with the same
    ' color fails both.
    IsValidForAssignment = Not winProps.iSeriesID = 19
    IsValidForAssignment = IsValidForAssignment AndAlso _
      Not winProps.iSeriesID = 24 AndAlso _
       CSRuleVariableValue(oRule, New RuleVariable( _
         "QV6_BaseColor_BaseColorAnswer", RuleVariableTypes.PLUSSettingName, winProps.QV6_BaseColor_BaseColorAnswer, , "Base Color", "Base Color")) = "Cream White #137"
    If IsValidForAssignment Then
      ReturnString = "CW"
      rc &= ReturnString
      AddHistoryLogEntryStandardValueRule(69603, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Modify, BomHistoryTargets.SubComponent, "CW")
    End If
    ' Example: series 23 with White #141 ends as "RLVRWHHFB--R".
    IsValidForAssignment = True ' Always True
    If IsValidForAssignment Then
      ReturnString = "HFB"
      rc &= ReturnString
      AddHistoryLogEntryStandardValueRule(69606, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Modify, BomHistoryTargets.SubComponent, "HFB")
      ReturnString = "--R"
      rc &= ReturnString
      AddHistoryLogEntryStandardValueRule(69622, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Modify, BomHistoryTargets.SubComponent, "--R")
    End If
    Return rc
  End Function
  ''' <summary>
  ''' Replaces the incoming rc with the fixed code "B-L&amp;SANHBP", logs it as an Add under rule
  ''' 80457 and returns it.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case501_R80458(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC501, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim ReturnString As String = String.Empty
    Dim IsValidForAssignment As Boolean = True ' Always True
    If IsValidForAssignment Then
      ReturnString = "B-L&SANHBP"
      rc = ReturnString
      AddHistoryLogEntryStandardValueRule(80457, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.SubComponent, "B-L&SANHBP")
    End If
    Return rc
  End Function
End Class
