' Builds the script value for window instruction case 847 by running a chain of rules against the
' question answers held in a WindowInfo_WNAIV847 object. Each function takes the running value rc,
' either replaces it or appends a short code fragment when a rule's condition matches, and logs
' every change through AddHistoryLogEntryStandardValueRule with the rule ID and the resulting rc.
' Before a condition reads any answer, the shared oRule is pointed at that rule's ID with
' SetMainProperties, so CSRuleVariableValue evaluates in the right rule's context. Nested
' functions receive the current rc, and their return value replaces it, so the order of the steps
' decides the final string. Custom condition results are cached on winProps behind CFNotSet flags,
' so each one is computed at most once per winProps instance.
Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

#Region " Shell Window Functions "

  ''' <summary>
  ''' Composes the value from an optional exterior color pass, an optional interior color pass, and
  ''' then the hardware suffixes. For example, with only the exterior row condition true, an
  ''' exterior color of "Commercial Brown (K-7390)", a lock type of "Standard w/ Regular Backplate"
  ''' and "With Keylock", rc ends as "L---BR" followed by "HBP" and then "KY", giving "L---BRHBPKY".
  ''' </summary>
  Private Function GetWindowInstructionValue_Case847_R82429(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV847, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim s As String = String.Empty
    With winProps
      ' Evaluates the custom condition only while its NotSet flag is still True and then clears
      ' the flag. Later calls with the same winProps reuse the cached result. Resetting the flag
      ' forces a fresh evaluation.
      If .CFNotSet_DoesAssemblyNameContainExteriorRow Then .CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes)) : .CFNotSet_DoesAssemblyNameContainExteriorRow = False
    End With
    If winProps.CF_DoesAssemblyNameContainExteriorRow Then

      ' The exterior pass may replace rc completely, because its color rules start with a replace.
      ' Anything rc held on entry is therefore lost whenever a color is answered.
      rc = GetWindowInstructionValue_Case847_R84406(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)

    End If
    With winProps
      If .CFNotSet_DoesAssemblyNameContainInteriorRow Then .CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes)) : .CFNotSet_DoesAssemblyNameContainInteriorRow = False
    End With
    ' Both row conditions are tested independently, so both passes can run. In that case the
    ' interior pass works on the exterior result: an interior "White (K-1285)" appends to it,
    ' while any other answered interior color replaces it with "L---".
    If winProps.CF_DoesAssemblyNameContainInteriorRow Then

      rc = GetWindowInstructionValue_Case847_R84410(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)

    End If
    ' Each If True block always runs. It exists to scope one rule, setting that rule's ID on oRule
    ' and then testing its condition.
    If True Then
      oRule.SetMainProperties(82440, 0, 847, 0, 0, 0)
      ' Both backplate rules test the same lock type answer against different literals, so at most
      ' one of "HBP" or "DBP" is appended.
      If CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Question, "Hardware", "Lock Type")) = "Standard w/ Regular Backplate" Then
        s = "HBP"
        rc &= s
        AddHistoryLogEntryStandardValueRule(82440, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.ScriptValue, "HBP")
      End If
    End If
    If True Then
      oRule.SetMainProperties(82441, 0, 847, 0, 0, 0)
      ' Chr(34) inserts double quotes, so the answer matched here contains a quoted D, as in
      ' Standard w/ "D" Backplate.
      If CSRuleVariableValue(oRule, New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.Question, "Hardware", "Lock Type")) = "Standard w/ " & Chr(34) & "D" & Chr(34) & " Backplate" Then
        s = "DBP"
        rc &= s
        AddHistoryLogEntryStandardValueRule(82441, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.ScriptValue, "DBP")
      End If
    End If
    If True Then
      oRule.SetMainProperties(82852, 0, 847, 0, 0, 0)
      ' This keylock suffix is always appended last, after any backplate code. It applies
      ' regardless of which color passes ran before it.
      If CSRuleVariableValue(oRule, New RuleVariable("QV10_Hardware_KeyedOptionAnswer", RuleVariableTypes.Answer, winProps.QV10_Hardware_KeyedOptionAnswer, RuleSections.Question, "Hardware", "Keyed Option")) = "With Keylock" Then
        s = "KY"
        rc &= s
        AddHistoryLogEntryStandardValueRule(82852, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.ScriptValue, "KY")
      End If
    End If
    Return rc
  End Function

  ''' <summary>
  ''' Exterior color pass. A white answer produces the full code "S---VW". Any other answered color
  ''' first resets rc to "L---", and then exactly one color-specific suffix rule can add to it. For
  ''' example, "Black (K-90421)" gives "L---BK" and "Clear Anodized" gives "L---AN". An "Unanswered"
  ''' exterior color matches no rule here, so rc comes back unchanged.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case847_R84406(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV847, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim s As String = String.Empty
    If True Then
      oRule.SetMainProperties(85597, 0, 847, 0, 0, 0)
      ' This rule replaces rather than appends, so a white exterior discards whatever rc held
      ' before. No later rule in this method matches white, so "S---VW" is the final result of
      ' this pass.
      If CSRuleVariableValue(oRule, New RuleVariable("QV11_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV11_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Question, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)" Then
        s = "S---VW"
        rc = s
        AddHistoryLogEntryStandardValueRule(85597, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReplaceValue, BomHistoryTargets.ScriptValue, "S---VW")
      End If
    End If
    If True Then
      oRule.SetMainProperties(85598, 0, 847, 0, 0, 0)
      ' The condition excludes both "Unanswered" and white, so the "L---" base is set only when
      ' one of the suffix colors or another answered value is present. An answered color that
      ' matches none of the suffix rules below leaves rc as a bare "L---".
      If CSRuleVariableValue(oRule, New RuleVariable("QV11_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV11_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Question, "Base Color", "Exterior Aluminum Base Color")) <> "Unanswered" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV11_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Question, "Base Color", "Exterior Aluminum Base Color")) <> "White (K-1285)" Then
        s = "L---"
        rc = s
        AddHistoryLogEntryStandardValueRule(85598, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReplaceValue, BomHistoryTargets.ScriptValue, "L---")
      End If
    End If
    If True Then
      oRule.SetMainProperties(84408, 0, 847, 0, 0, 0)
      ' The suffix rules below only append. They rely on the replacement above having already
      ' reset rc to "L---".
      If CSRuleVariableValue(oRule, New RuleVariable("QV11_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV11_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Question, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)" Then
        s = "BR"
        rc &= s
        AddHistoryLogEntryStandardValueRule(84408, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.ScriptValue, "BR")
      End If
    End If
    If True Then
      oRule.SetMainProperties(85600, 0, 847, 0, 0, 0)
      If CSRuleVariableValue(oRule, New RuleVariable("QV11_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV11_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Question, "Base Color", "Exterior Aluminum Base Color")) = "Black (K-90421)" Then
        s = "BK"
        rc &= s
        AddHistoryLogEntryStandardValueRule(85600, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.ScriptValue, "BK")
      End If
    End If
    If True Then
      oRule.SetMainProperties(85601, 0, 847, 0, 0, 0)
      If CSRuleVariableValue(oRule, New RuleVariable("QV11_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV11_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Question, "Base Color", "Exterior Aluminum Base Color")) = "Clear Anodized" Then
        s = "AN"
        rc &= s
        AddHistoryLogEntryStandardValueRule(85601, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.ScriptValue, "AN")
      End If
    End If
    Return rc
  End Function

  ''' <summary>
  ''' Interior color pass, mirroring the exterior one but reading the interior answer. Here the
  ''' white rule appends "S---VW" to rc instead of replacing it. For example, an incoming "L---BR"
  ''' with a white interior becomes "L---BRS---VW". A non-white interior replaces rc with "L---" and
  ''' then adds its suffix.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case847_R84410(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV847, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim s As String = String.Empty
    If True Then
      oRule.SetMainProperties(85602, 0, 847, 0, 0, 0)
      If CSRuleVariableValue(oRule, New RuleVariable("QV12_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV12_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Question, "Base Color", "Interior Aluminum Base Color")) = "White (K-1285)" Then
        s = "S---VW"
        rc &= s
        AddHistoryLogEntryStandardValueRule(85602, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.ScriptValue, "S---VW")
      End If
    End If
    If True Then
      oRule.SetMainProperties(85603, 0, 847, 0, 0, 0)
      ' As in the exterior pass, both the "Unanswered" and white exclusions must hold before rc is
      ' reset. The replace here overrides anything the exterior pass produced.
      If CSRuleVariableValue(oRule, New RuleVariable("QV12_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV12_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Question, "Base Color", "Interior Aluminum Base Color")) <> "Unanswered" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV12_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV12_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Question, "Base Color", "Interior Aluminum Base Color")) <> "White (K-1285)" Then
        s = "L---"
        rc = s
        AddHistoryLogEntryStandardValueRule(85603, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReplaceValue, BomHistoryTargets.ScriptValue, "L---")
      End If
    End If
    If True Then
      oRule.SetMainProperties(84413, 0, 847, 0, 0, 0)
      If CSRuleVariableValue(oRule, New RuleVariable("QV12_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV12_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Question, "Base Color", "Interior Aluminum Base Color")) = "Commercial Brown (K-7390)" Then
        s = "BR"
        rc &= s
        AddHistoryLogEntryStandardValueRule(84413, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.ScriptValue, "BR")
      End If
    End If
    If True Then
      oRule.SetMainProperties(85605, 0, 847, 0, 0, 0)
      If CSRuleVariableValue(oRule, New RuleVariable("QV12_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV12_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Question, "Base Color", "Interior Aluminum Base Color")) = "Black (K-90421)" Then
        s = "BK"
        rc &= s
        AddHistoryLogEntryStandardValueRule(85605, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.ScriptValue, "BK")
      End If
    End If
    If True Then
      oRule.SetMainProperties(85606, 0, 847, 0, 0, 0)
      If CSRuleVariableValue(oRule, New RuleVariable("QV12_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV12_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Question, "Base Color", "Interior Aluminum Base Color")) = "Clear Anodized" Then
        s = "AN"
        rc &= s
        AddHistoryLogEntryStandardValueRule(85606, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.ScriptValue, "AN")
      End If
    End If
    Return rc
  End Function

  ''' <summary>
  ''' Builds a code that always starts with "T600" and always contains "HBP", with optional color
  ''' and keylock fragments. For example, exterior "Commercial Brown (A19)", "With Keylock" and
  ''' AssemblyID 100 give "T600BRHBPKY". The same answers with AssemblyID 173 give "T600BRHBP".
  ''' </summary>
  Private Function GetWindowInstructionValue_Case847_R69971(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV847, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim s As String = String.Empty
    ' This step is unconditional and discards the incoming rc. oRule is not re-pointed here
    ' because no answer is read, and the history entry is logged under rule 69970.
    If 1 = 1 Then
      s = "T600"
      rc = s
      AddHistoryLogEntryStandardValueRule(69970, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReplaceValue, BomHistoryTargets.ScriptValue, "T600")
    End If
    If True Then
      oRule.SetMainProperties(69972, 0, 847, 0, 0, 0)
      ' Matches any of three white exterior answers together with "With Keylock". For example,
      ' "White #137 (Cream)" plus "With Keylock" yields "T600WR".
      If (CSRuleVariableValue(oRule, New RuleVariable("QV11_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV11_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Question, "Base Color", "Exterior Aluminum Base Color")) = "White #141" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_Hardware_KeyedOptionAnswer", RuleVariableTypes.Answer, winProps.QV10_Hardware_KeyedOptionAnswer, RuleSections.Question, "Hardware", "Keyed Option")) = "With Keylock") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV11_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV11_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Question, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_Hardware_KeyedOptionAnswer", RuleVariableTypes.Answer, winProps.QV10_Hardware_KeyedOptionAnswer, RuleSections.Question, "Hardware", "Keyed Option")) = "With Keylock") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV11_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV11_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Question, "Base Color", "Exterior Aluminum Base Color")) = "White #137 (Cream)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_Hardware_KeyedOptionAnswer", RuleVariableTypes.Answer, winProps.QV10_Hardware_KeyedOptionAnswer, RuleSections.Question, "Hardware", "Keyed Option")) = "With Keylock") Then
        s = "WR"
        rc &= s
        AddHistoryLogEntryStandardValueRule(69972, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.ScriptValue, "WR")
      End If
    End If
    If True Then
      oRule.SetMainProperties(82879, 0, 847, 0, 0, 0)
      ' The counterpart of the rule above for "No Key Lock". If the keyed option has any other
      ' value, a white exterior gets neither "WR" nor "WH".
      If (CSRuleVariableValue(oRule, New RuleVariable("QV11_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV11_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Question, "Base Color", "Exterior Aluminum Base Color")) = "White #141" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_Hardware_KeyedOptionAnswer", RuleVariableTypes.Answer, winProps.QV10_Hardware_KeyedOptionAnswer, RuleSections.Question, "Hardware", "Keyed Option")) = "No Key Lock") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV11_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV11_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Question, "Base Color", "Exterior Aluminum Base Color")) = "White (K-1285)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_Hardware_KeyedOptionAnswer", RuleVariableTypes.Answer, winProps.QV10_Hardware_KeyedOptionAnswer, RuleSections.Question, "Hardware", "Keyed Option")) = "No Key Lock") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV11_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV11_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Question, "Base Color", "Exterior Aluminum Base Color")) = "White #137 (Cream)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_Hardware_KeyedOptionAnswer", RuleVariableTypes.Answer, winProps.QV10_Hardware_KeyedOptionAnswer, RuleSections.Question, "Hardware", "Keyed Option")) = "No Key Lock") Then
        s = "WH"
        rc &= s
        AddHistoryLogEntryStandardValueRule(82879, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.ScriptValue, "WH")
      End If
    End If
    If True Then
      oRule.SetMainProperties(69973, 0, 847, 0, 0, 0)
      ' Two different brown answers map to the same "BR" fragment. Because this block follows the
      ' white rules and tests only brown answers, at most one color fragment is appended.
      If CSRuleVariableValue(oRule, New RuleVariable("QV11_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV11_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Question, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (A19)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV11_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.Answer, winProps.QV11_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.Question, "Base Color", "Exterior Aluminum Base Color")) = "Commercial Brown (K-7390)" Then
        s = "BR"
        rc &= s
        AddHistoryLogEntryStandardValueRule(69973, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.ScriptValue, "BR")
      End If
    End If
    ' Unconditional append, so "HBP" always follows the color fragment and precedes any "KY".
    If 1 = 1 Then
      s = "HBP"
      rc &= s
      AddHistoryLogEntryStandardValueRule(69974, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.ScriptValue, "HBP")
    End If
    If True Then
      oRule.SetMainProperties(69975, 0, 847, 0, 0, 0)
      ' Assemblies 173 and 175 never get "KY", even when a keylock is chosen. The integer
      ' comparisons come first, so for those assemblies AndAlso skips reading the answer.
      If AssemblyID <> 173 AndAlso AssemblyID <> 175 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_Hardware_KeyedOptionAnswer", RuleVariableTypes.Answer, winProps.QV10_Hardware_KeyedOptionAnswer, RuleSections.Question, "Hardware", "Keyed Option")) = "With Keylock" Then
        s = "KY"
        rc &= s
        AddHistoryLogEntryStandardValueRule(69975, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.ScriptValue, "KY")
      End If
    End If
    Return rc
  End Function

  ''' <summary>
  ''' Starts from "RTNT", lets exactly one of two nested color functions rework rc, then appends
  ''' "DBP" and, when applicable, "KY". The nested functions get the current rc and fully determine
  ''' what it holds before "DBP" is added.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case847_R69977(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV847, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim s As String = String.Empty
    If 1 = 1 Then
      s = "RTNT"
      rc = s
      AddHistoryLogEntryStandardValueRule(69976, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReplaceValue, BomHistoryTargets.ScriptValue, "RTNT")
    End If
    If True Then
      ' Unlike the other rules in this method, this one and the next are set with 0 instead of 847
      ' as the third property.
      oRule.SetMainProperties(69986, 0, 0, 0, 0, 0)
      ' True when either the exterior color or the paint color is one of the two listed values.
      ' The condition at the next rule is its exact logical negation. So, as long as the answers
      ' read the same each time, exactly one of the two nested functions runs.
      If CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.Question, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.Question, "Color / Finish", "Exterior Color")) = "A-23 gentek black" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV9_ColorFinish_PaintColorAnswer, RuleSections.Question, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV9_ColorFinish_PaintColorAnswer, RuleSections.Question, "Color / Finish", "Paint Color")) = "A-23 gentek black" Then
        ' The nested function's return value replaces rc, so whatever it does with the incoming
        ' "RTNT" becomes the base for the suffixes below.
        rc = GetWindowInstructionValue_Case847_R69986(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
      End If
    End If
    If True Then
      oRule.SetMainProperties(69988, 0, 0, 0, 0, 0)
      ' Requires all four not-equal tests to hold, meaning neither answer is one of the two listed
      ' colors. This covers every remaining case, including unanswered or other colors.
      If CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV9_ColorFinish_PaintColorAnswer, RuleSections.Question, "Color / Finish", "Paint Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV9_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winProps.QV9_ColorFinish_PaintColorAnswer, RuleSections.Question, "Color / Finish", "Paint Color")) <> "A-23 gentek black" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.Question, "Color / Finish", "Exterior Color")) <> "A-19 gentek commercial brown" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.Answer, winProps.QV8_ColorFinish_ExteriorColorAnswer, RuleSections.Question, "Color / Finish", "Exterior Color")) <> "A-23 gentek black" Then
        rc = GetWindowInstructionValue_Case847_R69988(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
      End If
    End If
    ' Always appended after the nested color work, so "DBP" sits between the color portion and the
    ' optional "KY".
    If 1 = 1 Then
      s = "DBP"
      rc &= s
      AddHistoryLogEntryStandardValueRule(69984, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.ScriptValue, "DBP")
    End If
    If True Then
      oRule.SetMainProperties(69985, 0, 847, 0, 0, 0)
      ' Uses the same assembly exclusions as the keylock rule in the T600 method. For assemblies
      ' 173 and 175, the value ends with "DBP".
      If AssemblyID <> 173 AndAlso AssemblyID <> 175 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV10_Hardware_KeyedOptionAnswer", RuleVariableTypes.Answer, winProps.QV10_Hardware_KeyedOptionAnswer, RuleSections.Question, "Hardware", "Keyed Option")) = "With Keylock" Then
        s = "KY"
        rc &= s
        AddHistoryLogEntryStandardValueRule(69985, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.ScriptValue, "KY")
      End If
    End If
    ' The result is "RTNT", as reworked by one nested function, then "DBP", then optionally "KY".
    Return rc
  End Function


#End Region

End Class
