' Works out the text value of window bill-of-materials instructions 17, 931 and 513 by running a
' fixed, ordered list of rules against one window. Each rule points the shared oRule at its rule
' ID with SetMainProperties, tests question answers or custom conditions, then assigns or adjusts
' the running value and writes a history entry under that rule ID. Rules that assign overwrite
' earlier results, so the last matching rule wins, while arithmetic rules build on whatever value
' is current. Instruction 513 passes its running value through helper methods as rc and gets the
' updated value back. Those helpers share one winProps object whose CFNotSet flags make each
' custom condition evaluate once per instruction call.
Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

  ''' <summary>
  ''' Starts from the Jamb Width float answer, then two later rules may overwrite it: rule 69182
  ''' with Other Jamb Extension Width and rule 8258 with Custom Jamb Overall Width. Because 8258
  ''' runs last, it wins whenever both match.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case17(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
    'Get Value for Window Instruction ID 17
    Dim result As String = String.Empty
    Dim currentWindow As WeltaRia.AWindow = SourceWindow
    Dim currentWrapping As WeltaRia.MIREVELWrapping = Nothing
    Dim currentGrille As WeltaRia.AGrilleApp = Nothing
    currentWrapping = currentWindow.ParentWrapping
    currentGrille = currentWindow.Grilleapp
    ' oRule carries the window, its parent wrapping and its grille into each CSRuleVariableValue
    ' call; only its main properties change from rule to rule.
    Dim oRule As New NonCS_BillOfMaterials.BOMRule()
    oRule.Window = currentWindow
    oRule.Wrapping = currentWrapping
    oRule.GrilleApp = currentGrille
    Dim cf As Boolean
    Dim sInstructionValue As String = String.Empty
    Dim winProps As New WindowInfo_WNAIV17(currentWindow)
    Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


    ' An unconditional rule, so the result always holds the jamb width answer before any override;
    ' it is logged under 5521 before oRule has been given any rule ID.
    cf = True
    If cf Then
      sInstructionValue = GetWindowQuestionCurrentFloatValue(oAttributes, "Frame", "Jamb Width")
      result = sInstructionValue
      AddHistoryLogEntryVirtualFunctionRule(5521, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssignValue, _
        BomHistoryTargets.WindowInstruction, "Get Question Float Value (Window)", "Frame", "Jamb Width")
    End If

    '17DD78E4 (17)
    oRule.SetMainProperties(69182, 0, 17, 0, 0, 0)

    '1941EDE2
    cf = Not (String.IsNullOrEmpty(winProps.sBasePType)) AndAlso winProps.sBasePType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0
    ' Rule 69182 matches in two ways: a sliding base type (matched case-insensitively, with null
    ' or empty counting as not sliding) whose jamb width is "Other (Jamb Extension Included)", or
    ' the branch below. For sliding units the extension width answer is never checked.
    If cf Then
      '1583C11D
      cf = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)")
    End If
    ' Second way for 69182: not sliding, jamb width "Other (Jamb Extension Included)", and an
    ' extension width answer that is neither "Custom" nor "Unanswered". Each test runs only while
    ' the previous one held.
    If Not cf Then
      '1941EDE1
      cf = Not (Not (String.IsNullOrEmpty(winProps.sBasePType)) AndAlso winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
      If cf Then
        '1583C10B
        cf = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)")
        If cf Then
          '371B0F06
          cf = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Question, winProps.QV3_Frame_OtherJambExtensionWidthAnswer, _
          RuleSections.Frame, "Frame", "Other Jamb Extension Width")) <> "Custom")
          If cf Then
            '371B0F07
            cf = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Question, winProps.QV3_Frame_OtherJambExtensionWidthAnswer, _
            RuleSections.Frame, "Frame", "Other Jamb Extension Width")) <> "Unanswered")
          End If
        End If
      End If
    End If
    ' Overwrites the jamb width value with the extension width answer, so for matching units the
    ' first rule's value is discarded.
    If cf Then
      sInstructionValue = GetWindowQuestionCurrentFloatValue(oAttributes, "Frame", "Other Jamb Extension Width")
      result = sInstructionValue
      AddHistoryLogEntryVirtualFunctionRule(69182, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssignValue, _
        BomHistoryTargets.WindowInstruction, "Get Question Float Value (Window)", "Frame", "Other Jamb Extension Width")
    End If

    '8387C67E (17)
    oRule.SetMainProperties(8258, 0, 17, 0, 0, 0)

    '1941EDE2
    cf = Not (Not (String.IsNullOrEmpty(winProps.sBasePType)) AndAlso winProps.sBasePType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
    ' Rule 8258 also has two ways in: not sliding with jamb width "Other (Jamb Extension
    ' Included)" and extension width "Custom", or, below, sliding with extension width "Custom"
    ' whatever the jamb width answer is.
    If cf Then
      '1583C11D
      cf = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)")
      If cf Then
        '371B0F06
        cf = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Question, winProps.QV3_Frame_OtherJambExtensionWidthAnswer, _
        RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "Custom")
      End If
    End If
    ' Example: a sliding unit with jamb width "Other (Jamb Extension Included)" and extension
    ' width "Custom" first matches 69182, which sets the extension width value. It then matches
    ' here, and the custom overall width replaces that value.
    If Not cf Then
      '1941EDE2
      cf = Not (String.IsNullOrEmpty(winProps.sBasePType)) AndAlso winProps.sBasePType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0
      If cf Then
        '371B0F06
        cf = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Question, winProps.QV3_Frame_OtherJambExtensionWidthAnswer, _
        RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "Custom")
      End If
    End If
    If cf Then
      sInstructionValue = GetWindowQuestionCurrentFloatValue(oAttributes, "Frame", "Custom Jamb Overall Width")
      result = sInstructionValue
      AddHistoryLogEntryVirtualFunctionRule(8258, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssignValue, _
        BomHistoryTargets.WindowInstruction, "Get Question Float Value (Window)", "Frame", "Custom Jamb Overall Width")
    End If

    ' Never String.Empty by default here, since the unconditional first rule always assigns the
    ' result from the question lookup.
    Return result
  End Function
  ''' <summary>
  ''' Returns the backend name of the Interior Jamb Extension Application Method answer, unless one
  ''' later rule replaces it with the literal "SILL ONLY".
  ''' </summary>
  Private Function GetWindowInstructionValue_Case931(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
    'Get Value for Window Instruction ID 931
    Dim result As String = String.Empty
    Dim currentWindow As WeltaRia.AWindow = SourceWindow
    Dim currentWrapping As WeltaRia.MIREVELWrapping = Nothing
    Dim currentGrille As WeltaRia.AGrilleApp = Nothing
    currentWrapping = currentWindow.ParentWrapping
    currentGrille = currentWindow.Grilleapp
    Dim oRule As New NonCS_BillOfMaterials.BOMRule()
    oRule.Window = currentWindow
    oRule.Wrapping = currentWrapping
    oRule.GrilleApp = currentGrille
    Dim cf As Boolean
    Dim sInstructionValue As String = String.Empty
    Dim winProps As New WindowInfo_WNAIV931(currentWindow)
    Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


    cf = True
    If cf Then
      sInstructionValue = GetWindowQuestionCurrentAnswerBackendName(oAttributes, "Frame", "Interior Jamb Extension Application Method")
      result = sInstructionValue
      ' Logged as virtual-function rule 72299 before oRule gets its rule ID for 84570.
      AddHistoryLogEntryVirtualFunctionRule(72299, result, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssignValue, _
        BomHistoryTargets.WindowInstruction, "Get Question Current Answer Backend Name (Window)", "Frame", "Interior Jamb Extension Application Method")
    End If

    '3E990123 (931)
    oRule.SetMainProperties(84570, 0, 931, 0, 0, 0)

    '43A5925C
    cf = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) <> "Other (Jamb Extension Included)")
    ' Both tests must hold: jamb width is anything other than "Other (Jamb Extension Included)",
    ' and sill type is "All PVC Sill". The sill test runs only after the first passes.
    If cf Then
      '27124D89
      cf = (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_SillTypeAnswer", RuleVariableTypes.Question, winProps.QV3_Frame_SillTypeAnswer, RuleSections.Frame, "Frame", "Sill Type")) _
      = "All PVC Sill")
    End If
    ' A plain assignment; the earlier backend name is dropped and the log records the fixed text
    ' as a standard value.
    If cf Then
      sInstructionValue = "SILL ONLY"
      result = sInstructionValue
      AddHistoryLogEntryStandardValueRule(84570, result, AssemblyID, InstructionID, -1, -1, _
                 BomHistoryActions.AssignValue, BomHistoryTargets.WindowInstruction, "SILL ONLY")
    End If

    Return result
  End Function
  ''' <summary>
  ''' Picks one of two rule helpers from the same Mulling Construction Method answer, tested with
  ''' opposite comparisons against "Box to Box - Modular". It then multiplies the value by 1 and
  ''' rounds it with a 0.0625 step in the Up direction.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case513(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
    'Get Value for Window Instruction ID 513
    Dim result As String = String.Empty
    Dim currentWindow As WeltaRia.AWindow = SourceWindow
    Dim currentWrapping As WeltaRia.MIREVELWrapping = Nothing
    Dim currentGrille As WeltaRia.AGrilleApp = Nothing
    currentWrapping = currentWindow.ParentWrapping
    currentGrille = currentWindow.Grilleapp
    Dim oRule As New NonCS_BillOfMaterials.BOMRule()
    oRule.Window = currentWindow
    oRule.Wrapping = currentWrapping
    oRule.GrilleApp = currentGrille
    Dim sInstructionValue As String = String.Empty
    Dim fValueToReturn As Single = 0
    Dim fInstructionValue As Single = 0
    Dim cf As Boolean
    Dim winProps As New WindowInfo_WNAIV513(currentWindow)
    Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

    '390FD0FC (513)
    oRule.SetMainProperties(57690, 0, 0, 0, 0, 0)

    '396CC243
    cf = (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_MullingConstructionMethodAnswer, _
    RuleSections.Frame, "Unit Type", "Mulling Construction Method")) <> "Box to Box - Modular")
    If cf Then
      ' The current result, String.Empty at this point, goes in as rc; the helper's return value
      ' becomes the new result.
      result = GetWindowInstructionValue_Case513_R57690(AssemblyID, InstructionID, result, oRule, winProps, oAttributes)
    End If

    '396CC24B (513)
    oRule.SetMainProperties(57699, 0, 0, 0, 0, 0)

    '396D303F
    cf = (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_MullingConstructionMethodAnswer, _
      RuleSections.Frame, "Unit Type", "Mulling Construction Method")) = "Box to Box - Modular")
    If cf Then
      ' Runs for "Box to Box - Modular", the opposite of the test before it.
      result = GetWindowInstructionValue_Case513_R57699(AssemblyID, InstructionID, result, oRule, winProps, oAttributes)
    End If

    '1583C101
    cf = True
    ' Always runs, so every value leaving this instruction passes through the multiply-and-round
    ' step.
    If cf Then
      sInstructionValue = "1"
      ' If the result is not numeric, it is left as is, unless it is empty. In that case it
      ' becomes the m_sError text filled with rule ID 62172 and "multiply by". The history entry
      ' is written in every case.
      If FormatAsSingle(result, fValueToReturn) Then
        If FormatAsSingle(sInstructionValue, fInstructionValue) Then
          fValueToReturn = fValueToReturn * fInstructionValue
          ' Round receives a 0.0625 step and the Up direction, so a width such as 35.53 would
          ' become 35.5625, the next multiple of 0.0625.
          fValueToReturn = Round(fValueToReturn, 0.0625F, RoundingDirections.Up)
          result = SingleToString(fValueToReturn)
        Else
          ' If the constant itself failed to parse, the constant text would replace the result.
          result = sInstructionValue
        End If
      Else
        If (result.Length = 0) Then
          result = String.Format(m_sError, "62172", "multiply by")
        End If
      End If
      AddHistoryLogEntryStandardValueRule(62172, result, AssemblyID, InstructionID, -1, -1, _
        BomHistoryActions.MultiplyValue, BomHistoryTargets.WindowInstruction, "1")
    End If

    Return result
  End Function
  ''' <summary>
  ''' Builds the first panel's value: it starts from the Unit assembly's Panel1Width and applies
  ''' deductions of 0.9375, 1.125, 1.25 and 0.125, each under its own condition. When A11I481Cas
  ''' holds, it hands off to R73825 to add the second panel.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case513_R57690(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV513, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
    Dim sInstructionValue As String = String.Empty
    Dim fValueToReturn As Single = 0
    Dim fInstructionValue As Single = 0
    Dim cf As Boolean

    cf = True
    If cf Then
      sInstructionValue = GetOtherAssemblyInstructionValue(oAttributes, "Unit", "Panel1Width")
      ' Overwrites the incoming rc, so anything the caller passed in is discarded.
      rc = sInstructionValue
      AddHistoryLogEntryVirtualFunctionRule(73816, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssignValue, _
        BomHistoryTargets.WindowInstruction, "Get Other Assembly Instruction Value", "Unit", "Panel1Width")
    End If

    '396CC1FC
    If winProps.CFNotSet_A11I519Cac Then
      ' Lazy cache: the custom condition is evaluated only while its CFNotSet flag is still set.
      ' Clearing the flag lets every later check in this helper and in R73825 reuse the stored
      ' result for this one winProps instance.
      winProps.CF_A11I519Cac = CustomCondition("A11I519Cac", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_A11I519Cac = False
    End If
    cf = winProps.CF_A11I519Cac
    If cf Then
      sInstructionValue = "0.9375"
      ' Example: a Panel1Width of 30 with A11I519Cac true gives 30 − 0.9375 = 29.0625. If rc is
      ' non-numeric and non-empty, it passes through unchanged, and only an empty rc becomes the
      ' m_sError text with rule ID 73821.
      If FormatAsSingle(rc, fValueToReturn) Then
        If FormatAsSingle(sInstructionValue, fInstructionValue) Then
          fValueToReturn = fValueToReturn - fInstructionValue
          rc = SingleToString(fValueToReturn)
        Else
          rc = sInstructionValue
        End If
      Else
        If (rc.Length = 0) Then
          rc = String.Format(m_sError, "73821", "subtract from")
        End If
      End If
      AddHistoryLogEntryStandardValueRule(73821, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SubtractValue, BomHistoryTargets.WindowInstruction, "0.9375")
    End If

    '396CC1FD
    If winProps.CFNotSet_A11I519Csa Then
      winProps.CF_A11I519Csa = CustomCondition("A11I519Csa", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_A11I519Csa = False
    End If
    cf = winProps.CF_A11I519Csa
    ' The 1.125 deduction applies when any of these hold: A11I519Csa; A11I519Cf without
    ' A11I519Csl; or A11I519Csl with the left hinge or the right hinge. Each later group is tried
    ' only while cf is still false.
    If Not cf Then
      '396D3858
      If winProps.CFNotSet_A11I519Cf Then
        winProps.CF_A11I519Cf = CustomCondition("A11I519Cf", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_A11I519Cf = False
      End If
      cf = winProps.CF_A11I519Cf
      If cf Then
        '396D3853
        If winProps.CFNotSet_A11I519Csl Then
          winProps.CF_A11I519Csl = CustomCondition("A11I519Csl", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_A11I519Csl = False
        End If
        cf = Not winProps.CF_A11I519Csl
      End If
    End If
    ' Third group: A11I519Csl together with IsHingedOnLeftSL. The hinge cache filled here is
    ' shared with R73825's hinge tests.
    If Not cf Then
      '396D3855
      If winProps.CFNotSet_A11I519Csl Then
        winProps.CF_A11I519Csl = CustomCondition("A11I519Csl", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_A11I519Csl = False
      End If
      cf = winProps.CF_A11I519Csl
      If cf Then
        '396D384F
        If winProps.CFNotSet_IsHingedOnLeftSL Then
          winProps.CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_IsHingedOnLeftSL = False
        End If
        cf = winProps.CF_IsHingedOnLeftSL
      End If
    End If
    ' Fourth group: A11I519Csl together with IsHingedOnRightSL.
    If Not cf Then
      '396D3850
      If winProps.CFNotSet_A11I519Csl Then
        winProps.CF_A11I519Csl = CustomCondition("A11I519Csl", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_A11I519Csl = False
      End If
      cf = winProps.CF_A11I519Csl
      If cf Then
        '396D3851
        If winProps.CFNotSet_IsHingedOnRightSL Then
          winProps.CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_IsHingedOnRightSL = False
        End If
        cf = winProps.CF_IsHingedOnRightSL
      End If
    End If
    ' Deductions add up. Example: 30 with A11I519Cac true and A11I519Csl plus left hinge true
    ' gives 30 − 0.9375 − 1.125 = 27.9375.
    If cf Then
      sInstructionValue = "1.125"
      If FormatAsSingle(rc, fValueToReturn) Then
        If FormatAsSingle(sInstructionValue, fInstructionValue) Then
          fValueToReturn = fValueToReturn - fInstructionValue
          rc = SingleToString(fValueToReturn)
        Else
          rc = sInstructionValue
        End If
      Else
        If (rc.Length = 0) Then
          rc = String.Format(m_sError, "73877", "subtract from")
        End If
      End If
      AddHistoryLogEntryStandardValueRule(73877, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SubtractValue, BomHistoryTargets.WindowInstruction, "1.125")
    End If

    '396D3850
    If winProps.CFNotSet_A11I519Csl Then
      winProps.CF_A11I519Csl = CustomCondition("A11I519Csl", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_A11I519Csl = False
    End If
    cf = winProps.CF_A11I519Csl
    ' The 1.25 deduction needs A11I519Csl with neither hinge condition true. So when A11I519Csl
    ' holds and Csa and Cf are false, exactly one of the 1.125 and 1.25 deductions is taken.
    If cf Then
      '396D384F
      If winProps.CFNotSet_IsHingedOnLeftSL Then
        winProps.CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_IsHingedOnLeftSL = False
      End If
      cf = Not winProps.CF_IsHingedOnLeftSL
    End If
    If cf Then
      '396D3851
      If winProps.CFNotSet_IsHingedOnRightSL Then
        winProps.CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_IsHingedOnRightSL = False
      End If
      cf = Not winProps.CF_IsHingedOnRightSL
    End If
    ' Example: 30 with only A11I519Csl true and no hinge gives 30 − 1.25 = 28.75.
    If cf Then
      sInstructionValue = "1.25"
      If FormatAsSingle(rc, fValueToReturn) Then
        If FormatAsSingle(sInstructionValue, fInstructionValue) Then
          fValueToReturn = fValueToReturn - fInstructionValue
          rc = SingleToString(fValueToReturn)
        Else
          rc = sInstructionValue
        End If
      Else
        If (rc.Length = 0) Then
          rc = String.Format(m_sError, "73878", "subtract from")
        End If
      End If
      AddHistoryLogEntryStandardValueRule(73878, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SubtractValue, BomHistoryTargets.WindowInstruction, "1.25")
    End If

    '2944A2B2 (513)
    oRule.SetMainProperties(73843, 0, 513, 0, 0, 0)

    '2944A2B1
    cf = (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_MullingConstructionMethodAnswer, _
      RuleSections.Frame, "Unit Type", "Mulling Construction Method")) = "Double-Jamb Continuous")
    ' Subtracts 0.125 only for "Double-Jamb Continuous" mulling when A13I509Cclp also holds. oRule
    ' was pointed at rule 73843 just before the question lookup.
    If cf Then
      '2B4CEC4E
      If winProps.CFNotSet_A13I509Cclp Then
        winProps.CF_A13I509Cclp = CustomCondition("A13I509Cclp", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_A13I509Cclp = False
      End If
      cf = winProps.CF_A13I509Cclp
    End If
    If cf Then
      sInstructionValue = "0.125"
      If FormatAsSingle(rc, fValueToReturn) Then
        If FormatAsSingle(sInstructionValue, fInstructionValue) Then
          fValueToReturn = fValueToReturn - fInstructionValue
          rc = SingleToString(fValueToReturn)
        Else
          rc = sInstructionValue
        End If
      Else
        If (rc.Length = 0) Then
          rc = String.Format(m_sError, "73843", "subtract from")
        End If
      End If
      AddHistoryLogEntryStandardValueRule(73843, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SubtractValue, BomHistoryTargets.WindowInstruction, "0.125")
    End If

    '2B49FF8D
    If winProps.CFNotSet_A11I481Cas Then
      winProps.CF_A11I481Cas = CustomCondition("A11I481Cas", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_A11I481Cas = False
    End If
    cf = winProps.CF_A11I481Cas
    ' When A11I481Cas holds, the first panel's running value is passed on so the second panel's
    ' width can be added to it.
    If cf Then
      rc = GetWindowInstructionValue_Case513_R73825(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
    End If

    ' Returns the adjusted width text, or an m_sError message if Panel1Width was empty.
    Return rc
  End Function
  ''' <summary>
  ''' Extends the running value with the second panel: it always adds 1.375 and the Unit assembly's
  ''' Panel2Width. It then applies the same deduction pattern as R57690 using the A11I520
  ''' conditions, reusing the hinge results already cached in winProps.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case513_R73825(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV513, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
    Dim sInstructionValue As String = String.Empty
    Dim fValueToReturn As Single = 0
    Dim fInstructionValue As Single = 0
    Dim cf As Boolean

    cf = True
    ' Example: 27.9375 + 1.375 = 29.3125, then adding a Panel2Width of 30 gives 59.3125.
    If cf Then
      sInstructionValue = "1.375"
      If FormatAsSingle(rc, fValueToReturn) Then
        If FormatAsSingle(sInstructionValue, fInstructionValue) Then
          fValueToReturn = fValueToReturn + fInstructionValue
          rc = SingleToString(fValueToReturn)
        Else
          rc = sInstructionValue
        End If
      Else
        If (rc.Length = 0) Then
          rc = String.Format(m_sError, "73826", "add to")
        End If
      End If
      AddHistoryLogEntryStandardValueRule(73826, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddValue, BomHistoryTargets.WindowInstruction, "1.375")
      ' If Panel2Width is not numeric while rc is, rc is replaced by that raw Panel2Width text
      ' instead of being summed.
      sInstructionValue = GetOtherAssemblyInstructionValue(oAttributes, "Unit", "Panel2Width")
      If FormatAsSingle(rc, fValueToReturn) Then
        If FormatAsSingle(sInstructionValue, fInstructionValue) Then
          fValueToReturn = fValueToReturn + fInstructionValue
          rc = SingleToString(fValueToReturn)
        Else
          rc = sInstructionValue
        End If
      Else
        If (rc.Length = 0) Then
          rc = String.Format(m_sError, "73824", "add to")
        End If
      End If
      ' Logged as a virtual-function rule with AddValue, recording which assembly and instruction
      ' supplied the added width.
      AddHistoryLogEntryVirtualFunctionRule(73824, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddValue, BomHistoryTargets.WindowInstruction, "Get Other Assembly Instruction Value", "Unit", "Panel2Width")
    End If

    '2B49FF8E
    If winProps.CFNotSet_A11I520Cac Then
      ' A separate cache entry from A11I519Cac, so the second panel's conditions are evaluated on
      ' their own.
      winProps.CF_A11I520Cac = CustomCondition("A11I520Cac", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_A11I520Cac = False
    End If
    cf = winProps.CF_A11I520Cac
    If cf Then
      sInstructionValue = "0.9375"
      If FormatAsSingle(rc, fValueToReturn) Then
        If FormatAsSingle(sInstructionValue, fInstructionValue) Then
          fValueToReturn = fValueToReturn - fInstructionValue
          rc = SingleToString(fValueToReturn)
        Else
          rc = sInstructionValue
        End If
      Else
        If (rc.Length = 0) Then
          rc = String.Format(m_sError, "73883", "subtract from")
        End If
      End If
      AddHistoryLogEntryStandardValueRule(73883, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SubtractValue, BomHistoryTargets.WindowInstruction, "0.9375")
    End If

    '2B49FF8F
    If winProps.CFNotSet_A11I520Csa Then
      winProps.CF_A11I520Csa = CustomCondition("A11I520Csa", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_A11I520Csa = False
    End If
    cf = winProps.CF_A11I520Csa
    ' The 1.125 deduction applies for A11I520Csa, for A11I520Cf without A11I520Csl, or for
    ' A11I520Csl with either hinge condition. This is the same order of tests as for the first
    ' panel.
    If Not cf Then
      '2B49FFB0
      If winProps.CFNotSet_A11I520Cf Then
        winProps.CF_A11I520Cf = CustomCondition("A11I520Cf", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_A11I520Cf = False
      End If
      cf = winProps.CF_A11I520Cf
      If cf Then
        '2B49FFB2
        If winProps.CFNotSet_A11I520Csl Then
          winProps.CF_A11I520Csl = CustomCondition("A11I520Csl", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_A11I520Csl = False
        End If
        cf = Not winProps.CF_A11I520Csl
      End If
    End If
    If Not cf Then
      '2B49FFB6
      If winProps.CFNotSet_A11I520Csl Then
        winProps.CF_A11I520Csl = CustomCondition("A11I520Csl", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_A11I520Csl = False
      End If
      cf = winProps.CF_A11I520Csl
      If cf Then
        '2B49FFB3
        If winProps.CFNotSet_IsHingedOnLeftSL Then
          ' Normally already cached by R57690 in this same call, so CustomCondition is not called
          ' again here.
          winProps.CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_IsHingedOnLeftSL = False
        End If
        cf = winProps.CF_IsHingedOnLeftSL
      End If
    End If
    If Not cf Then
      '2B49FFB7
      If winProps.CFNotSet_A11I520Csl Then
        winProps.CF_A11I520Csl = CustomCondition("A11I520Csl", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_A11I520Csl = False
      End If
      cf = winProps.CF_A11I520Csl
      If cf Then
        '2B49FFB5
        If winProps.CFNotSet_IsHingedOnRightSL Then
          winProps.CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_IsHingedOnRightSL = False
        End If
        cf = winProps.CF_IsHingedOnRightSL
      End If
    End If
    ' Same error handling as the other steps: an empty rc becomes the m_sError text with rule ID
    ' 73884, and a non-empty non-numeric rc is kept.
    If cf Then
      sInstructionValue = "1.125"
      If FormatAsSingle(rc, fValueToReturn) Then
        If FormatAsSingle(sInstructionValue, fInstructionValue) Then
          fValueToReturn = fValueToReturn - fInstructionValue
          rc = SingleToString(fValueToReturn)
        Else
          rc = sInstructionValue
        End If
      Else
        If (rc.Length = 0) Then
          rc = String.Format(m_sError, "73884", "subtract from")
        End If
      End If
      AddHistoryLogEntryStandardValueRule(73884, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SubtractValue, BomHistoryTargets.WindowInstruction, "1.125")
    End If

    '2B49FFB2
    If winProps.CFNotSet_A11I520Csl Then
      winProps.CF_A11I520Csl = CustomCondition("A11I520Csl", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_A11I520Csl = False
    End If
    cf = winProps.CF_A11I520Csl
    ' The 1.25 deduction needs A11I520Csl with neither hinge condition true.
    If cf Then
      '2B49FFB3
      If winProps.CFNotSet_IsHingedOnLeftSL Then
        winProps.CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_IsHingedOnLeftSL = False
      End If
      cf = Not winProps.CF_IsHingedOnLeftSL
    End If
    If cf Then
      '2B49FFB5
      If winProps.CFNotSet_IsHingedOnRightSL Then
        winProps.CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_IsHingedOnRightSL = False
      End If
      cf = Not winProps.CF_IsHingedOnRightSL
    End If
    ' Example: 59.3125 with only A11I520Csl true and no hinge gives 59.3125 − 1.25 = 58.0625.
    If cf Then
      sInstructionValue = "1.25"
      If FormatAsSingle(rc, fValueToReturn) Then
        If FormatAsSingle(sInstructionValue, fInstructionValue) Then
          fValueToReturn = fValueToReturn - fInstructionValue
          rc = SingleToString(fValueToReturn)
        Else
          rc = sInstructionValue
        End If
      Else
        If (rc.Length = 0) Then
          rc = String.Format(m_sError, "73885", "subtract from")
        End If
      End If
      AddHistoryLogEntryStandardValueRule(73885, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SubtractValue, BomHistoryTargets.WindowInstruction, "1.25")
    End If

    ' Returns the combined value to R57690, which returns it to the multiply-and-round step in
    ' Case513.
    Return rc
  End Function
End Class
