' Builds part ID strings for case 285 window parts in a bill of materials. Each one starts from a
' prefix, appends a base-color code looked up in table "450", then appends fixed segments chosen
' by assembly ID, series ID, product type and the lock-type answer. Each function takes the
' running string rc ByVal and returns the new value, so callers must assign the result, as the
' calls into R89819, R89821, R83928 and R83964 do. Every segment change is paired with a history
' entry holding the rule number, the string after the change, and whether the segment was inserted
' or concatenated. The shared oRule receives rule properties through SetMainProperties before
' answers are read through it, and winProps caches one custom condition across calls.
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

  ''' <summary>
  ''' Builds the part ID for assemblies 130, 131 and 132, appending segments in the order of the If
  ''' blocks below, so reordering them changes the output. With X standing for the looked-up color
  ''' code, assembly 131 yields "RV__", X, "P", "PSF" = "RV__XPPSF", and assembly 130 yields
  ''' "RV__X#MSRF-R". For any other assembly no prefix is set, so the incoming rc is kept and X is
  ''' appended to it.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case285_R73713(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim tempRC As String
    tempRC = String.Empty
    Dim lookupValue As String = ""
    ' A prefix replaces whatever rc held instead of appending to it, which is why the history logs
    ' it as Insert while later segments are logged as Concatenate.
    If AssemblyID = 132 Then
      'Standard Value Rule
      tempRC = "SV__"
      rc = tempRC
      AddHistoryLogEntryStandardValueRule(73715, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Insert, BomHistoryTargets.PartID, tempRC)
    End If

    If AssemblyID = 130 OrElse AssemblyID = 131 Then
      'Standard Value Rule
      tempRC = "RV__"
      rc = tempRC
      AddHistoryLogEntryStandardValueRule(73712, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Insert, BomHistoryTargets.PartID, tempRC)
    End If

    oRule.SetMainProperties(73735, OptionalColor.Black, 0, 285, 0, 0)
    ' The lookup block always runs. The base-color answer is read through oRule, translated by
    ' DataAccess.LookupAttribute against table "450", and appended whatever it returns, including
    ' an empty string.
    If True Then
      oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
      lookupValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.QandA, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.BaseColor, "Base Color", "Base Color"))
      tempRC = DataAccess.LookupAttribute(lookupValue, String.Empty, String.Empty, "450")
      rc &= tempRC
      AddHistoryLogEntryLookupTableRule(73735, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.PartID, "Slider PVC Base Color Code")
    End If

    ' Here only assembly 130 gets "#MSR", so 131 and 132 go straight from the color code to their
    ' next segment.
    If AssemblyID = 130 Then
      'Standard Value Rule
      tempRC = "#MSR"
      rc &= tempRC
      AddHistoryLogEntryStandardValueRule(73736, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.PartID, tempRC)
    End If

    oRule.SetMainProperties(86381, OptionalColor.Black, 0, 285, 0, 0)
    ' Assembly 131 always gets "P". For assembly 132, "P" is added only when the lock answer is
    ' neither mortise option, so together with the next two blocks the lock answer picks one of
    ' "P", "1" or "2".
    If (AssemblyID = 132 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QandA, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) <> "Mortise One Point" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QandA, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) <> "Mortise Two Point") OrElse AssemblyID = 131 Then
      'Standard Value Rule
      tempRC = "P"
      rc &= tempRC
      AddHistoryLogEntryStandardValueRule(86381, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.PartID, tempRC)
    End If

    oRule.SetMainProperties(86382, OptionalColor.Black, 0, 285, 0, 0)
    If AssemblyID = 132 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QandA, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise One Point" Then
      'Standard Value Rule
      tempRC = "1"
      rc &= tempRC
      AddHistoryLogEntryStandardValueRule(86382, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.PartID, tempRC)
    End If

    oRule.SetMainProperties(86383, OptionalColor.Black, 0, 285, 0, 0)
    If AssemblyID = 132 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QandA, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise Two Point" Then
      'Standard Value Rule
      tempRC = "2"
      rc &= tempRC
      AddHistoryLogEntryStandardValueRule(86383, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.PartID, tempRC)
    End If

    ' For assembly 132, "PSS" and then "MO" follow the lock segment as two separately logged
    ' rules.
    If AssemblyID = 132 Then
      'Standard Value Rule
      tempRC = "PSS"
      rc &= tempRC
      AddHistoryLogEntryStandardValueRule(86384, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.PartID, tempRC)
    End If

    If AssemblyID = 131 Then
      'Standard Value Rule
      tempRC = "PSF"
      rc &= tempRC
      AddHistoryLogEntryStandardValueRule(73724, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.PartID, tempRC)
    End If

    If AssemblyID = 132 Then
      'Standard Value Rule
      tempRC = "MO"
      rc &= tempRC
      AddHistoryLogEntryStandardValueRule(86385, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.PartID, tempRC)
    End If

    ' Series 21 and 22 route through R89819, which adds "-H3" only for a mortise lock on assembly
    ' 132. For 130 and 131 the call returns rc unchanged.
    If winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 Then
      rc = GetWindowPartIDValue_Case285_R89819(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

    End If
    ' The custom condition "AcI631Cmo" is evaluated at most once per winProps, because
    ' CFNotSet_AcI631Cmo is cleared after the first evaluation and later calls reuse CF_AcI631Cmo.
    ' It is evaluated only for assembly 132, the only assembly whose next test reads it.
    If AssemblyID = 132 Then
      If winProps.CFNotSet_AcI631Cmo Then
        winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_AcI631Cmo = False
      End If
    End If
    ' "F-" is appended for assembly 130, and for 132 only when the cached condition is false. For
    ' example, assembly 132 with series 21, lock "Mortise One Point" and a false condition gives
    ' "SV__", X, "1", "PSS", "MO", "-H3", "F-" = "SV__X1PSSMO-H3F-".
    If (AssemblyID = 132 AndAlso Not winProps.CF_AcI631Cmo) OrElse AssemblyID = 130 Then
      'Standard Value Rule
      tempRC = "F-"
      rc &= tempRC
      AddHistoryLogEntryStandardValueRule(73727, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.PartID, tempRC)
    End If

    If AssemblyID = 130 Then
      'Standard Value Rule
      tempRC = "R"
      rc &= tempRC
      AddHistoryLogEntryStandardValueRule(73733, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.PartID, tempRC)
    End If

    Return rc
  End Function

  ''' <summary>
  ''' Gate for the mortise branch: it calls R89858 only when the lock answer is "Mortise One Point"
  ''' or "Mortise Two Point", and otherwise returns rc as received.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case285_R89819(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    oRule.SetMainProperties(89858, OptionalColor.Black, 0, 0, 0, 0)
    If CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QandA, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise One Point" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QandA, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise Two Point" Then
      rc = GetWindowPartIDValue_Case285_R89858(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

    End If
    Return rc
  End Function

  ''' <summary>
  ''' Appends "-H3" for assembly 132 alone. The other assemblies that reach this from R73713 (130
  ''' and 131) leave rc unchanged.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case285_R89858(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim tempRC As String
    tempRC = String.Empty
    If AssemblyID = 132 Then
      'Standard Value Rule
      tempRC = "-H3"
      rc &= tempRC
      AddHistoryLogEntryStandardValueRule(89818, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.PartID, tempRC)
    End If

    Return rc
  End Function

  ''' <summary>
  ''' Variant for assemblies 172, 173, 130 and 131. Unlike R73713, its two prefix tests are
  ''' complementary, so rc is always reset to "SV__" or "RV__" and the incoming value never
  ''' survives. Example: assembly 173 gives "RV__", X, "#MSR", "M", "-", "L" = "RV__X#MSRM-L", and
  ''' assembly 130 gives "RV__X#MSRF-R".
  ''' </summary>
  Private Function GetWindowPartIDValue_Case285_R73640(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim tempRC As String
    tempRC = String.Empty
    Dim lookupValue As String = ""
    If AssemblyID = 172 Then
      'Standard Value Rule
      tempRC = "SV__"
      rc = tempRC
      AddHistoryLogEntryStandardValueRule(73639, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Insert, BomHistoryTargets.PartID, tempRC)
    End If

    If Not (AssemblyID = 172) Then
      'Standard Value Rule
      tempRC = "RV__"
      rc = tempRC
      AddHistoryLogEntryStandardValueRule(73642, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Insert, BomHistoryTargets.PartID, tempRC)
    End If

    oRule.SetMainProperties(73644, OptionalColor.Black, 0, 285, 0, 0)
    If True Then
      oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
      lookupValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.QandA, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.BaseColor, "Base Color", "Base Color"))
      tempRC = DataAccess.LookupAttribute(lookupValue, String.Empty, String.Empty, "450")
      rc &= tempRC
      AddHistoryLogEntryLookupTableRule(73644, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.PartID, "Slider PVC Base Color Code")
    End If

    ' "#MSR" goes to every assembly except 172 and 131, so assembly IDs not tested elsewhere in
    ' this function also receive it.
    If Not (AssemblyID = 172) AndAlso Not (AssemblyID = 131) Then
      'Standard Value Rule
      tempRC = "#MSR"
      rc &= tempRC
      AddHistoryLogEntryStandardValueRule(73646, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.PartID, tempRC)
    End If

    If AssemblyID = 131 Then
      'Standard Value Rule
      tempRC = "P"
      rc &= tempRC
      AddHistoryLogEntryStandardValueRule(73648, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.PartID, tempRC)
    End If

    oRule.SetMainProperties(86543, OptionalColor.Black, 0, 285, 0, 0)
    ' Unlike R73713, there is no "P" fallback for a non-mortise lock here. Assembly 172 with
    ' another lock type gets neither "1" nor "2", giving "SV__XPSSMO".
    If AssemblyID = 172 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QandA, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise One Point" Then
      'Standard Value Rule
      tempRC = "1"
      rc &= tempRC
      AddHistoryLogEntryStandardValueRule(86543, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.PartID, tempRC)
    End If

    oRule.SetMainProperties(86544, OptionalColor.Black, 0, 285, 0, 0)
    If AssemblyID = 172 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QandA, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise Two Point" Then
      'Standard Value Rule
      tempRC = "2"
      rc &= tempRC
      AddHistoryLogEntryStandardValueRule(86544, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.PartID, tempRC)
    End If

    If AssemblyID = 172 Then
      'Standard Value Rule
      tempRC = "PSS"
      rc &= tempRC
      AddHistoryLogEntryStandardValueRule(73657, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.PartID, tempRC)
    End If

    ' "PSF" needs both assembly 131 and product type minuteBinderJIT. Assembly 131 of any other
    ' product type ends after "P", as "RV__XP".
    If AssemblyID = 131 AndAlso winProps.iPType = ProductTypes.minuteBinderJIT Then
      'Standard Value Rule
      tempRC = "PSF"
      rc &= tempRC
      AddHistoryLogEntryStandardValueRule(73659, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.PartID, tempRC)
    End If

    If AssemblyID = 172 Then
      'Standard Value Rule
      tempRC = "MO"
      rc &= tempRC
      AddHistoryLogEntryStandardValueRule(73662, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.PartID, tempRC)
    End If

    ' Same series gate as in R73713, but this chain ends in R89859, which appends "-H3" only for
    ' assembly 172.
    If winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 Then
      rc = GetWindowPartIDValue_Case285_R89821(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

    End If
    If AssemblyID = 130 Then
      'Standard Value Rule
      tempRC = "F-"
      rc &= tempRC
      AddHistoryLogEntryStandardValueRule(73664, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.PartID, tempRC)
    End If

    ' Assembly 173 receives two segments logged as separate rules, 73666 then 73668, giving "M-"
    ' ahead of the later "L".
    If AssemblyID = 173 Then
      'Standard Value Rule
      tempRC = "M"
      rc &= tempRC
      AddHistoryLogEntryStandardValueRule(73666, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.PartID, tempRC)

      'Standard Value Rule
      tempRC = "-"
      rc &= tempRC
      AddHistoryLogEntryStandardValueRule(73668, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.PartID, tempRC)
    End If

    If AssemblyID = 130 Then
      'Standard Value Rule
      tempRC = "R"
      rc &= tempRC
      AddHistoryLogEntryStandardValueRule(73671, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.PartID, tempRC)
    End If

    If AssemblyID = 173 Then
      'Standard Value Rule
      tempRC = "L"
      rc &= tempRC
      AddHistoryLogEntryStandardValueRule(73673, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.PartID, tempRC)
    End If

    Return rc
  End Function

  ''' <summary>
  ''' Same lock-type gate as R89819, forwarding to R89859 under rule 89859.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case285_R89821(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    oRule.SetMainProperties(89859, OptionalColor.Black, 0, 0, 0, 0)
    If CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QandA, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise One Point" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_Hardware_LockTypeAnswer", RuleVariableTypes.QandA, winProps.QV6_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise Two Point" Then
      rc = GetWindowPartIDValue_Case285_R89859(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

    End If
    Return rc
  End Function

  ''' <summary>
  ''' Appends "-H3" for assembly 172 only; any other assembly passes through unchanged.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case285_R89859(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim tempRC As String
    tempRC = String.Empty
    If AssemblyID = 172 Then
      'Standard Value Rule
      tempRC = "-H3"
      rc &= tempRC
      AddHistoryLogEntryStandardValueRule(89820, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.PartID, tempRC)
    End If

    Return rc
  End Function

  ''' <summary>
  ''' Chooses segments by series ID rather than assembly ID. Series 5 and 21 get "SV__", X,
  ''' "PPSSFX", and series 4 and 22 get "RV__", X, "PPSF", so series 22 yields "RV__XPPSF". Any
  ''' other series keeps the incoming rc and gets only X appended.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case285_R72449(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim tempRC As String
    tempRC = String.Empty
    Dim lookupValue As String = ""
    If winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 21 Then
      'Standard Value Rule
      tempRC = "SV__"
      rc = tempRC
      AddHistoryLogEntryStandardValueRule(72448, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Insert, BomHistoryTargets.PartID, tempRC)
    End If

    If winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 22 Then
      'Standard Value Rule
      tempRC = "RV__"
      rc = tempRC
      AddHistoryLogEntryStandardValueRule(72450, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Insert, BomHistoryTargets.PartID, tempRC)
    End If

    oRule.SetMainProperties(72451, OptionalColor.Black, 0, 285, 0, 0)
    If True Then
      oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
      lookupValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.QandA, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.BaseColor, "Base Color", "Base Color"))
      tempRC = DataAccess.LookupAttribute(lookupValue, String.Empty, String.Empty, "450")
      rc &= tempRC
      AddHistoryLogEntryLookupTableRule(72451, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.PartID, "Slider PVC Base Color Code")
    End If

    If winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 21 Then
      'Standard Value Rule
      tempRC = "PPSSFX"
      rc &= tempRC
      AddHistoryLogEntryStandardValueRule(72452, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.PartID, tempRC)
    End If

    If winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 22 Then
      'Standard Value Rule
      tempRC = "PPSF"
      rc &= tempRC
      AddHistoryLogEntryStandardValueRule(72460, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.PartID, tempRC)
    End If

    Return rc
  End Function

  ''' <summary>
  ''' Sets a "TV__" prefix for series 1 or "LV__" for series 18, leaving rc as passed for other
  ''' series. It then hands the string to R83928 for twinPane base products or to R83964 for the two
  ''' minuteBinder base types. If neither type test matches, rc returns with only the prefix step
  ''' applied.
  ''' </summary>
  Private Function GetWindowPartIDValue_Case285_R83926(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC285, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim tempRC As String
    tempRC = String.Empty
    If winProps.iSeriesID = 1 Then
      'Standard Value Rule
      tempRC = "TV__"
      rc = tempRC
      AddHistoryLogEntryStandardValueRule(83924, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Insert, BomHistoryTargets.PartID, tempRC)
    End If

    If winProps.iSeriesID = 18 Then
      'Standard Value Rule
      tempRC = "LV__"
      rc = tempRC
      AddHistoryLogEntryStandardValueRule(83962, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Insert, BomHistoryTargets.PartID, tempRC)
    End If

    If winProps.iBasePType = ProductTypes.twinPane Then
      rc = GetWindowPartIDValue_Case285_R83928(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

    End If
    If winProps.iBasePType = ProductTypes.minuteBinderTILT OrElse winProps.iBasePType = ProductTypes.minuteBinderJIT Then
      rc = GetWindowPartIDValue_Case285_R83964(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

    End If
    Return rc
  End Function

End Class
