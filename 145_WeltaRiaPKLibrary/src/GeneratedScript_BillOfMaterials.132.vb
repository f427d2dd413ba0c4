' Computes one bill-of-materials instruction value for a window as a numeric string. The starting
' figure is the Unit assembly's Panel2Width, which is then shifted by fixed fractional offsets
' chosen by unit-type answers and named custom conditions. The entry method binds a BOMRule to the
' window, its wrapping and its grille app. It runs the adjustment chain unless mulling
' construction is "Box to Box - Modular", then multiplies by 1 and rounds to a 0.0625 step. Each
' condition result is cached on the shared winProps through paired CFNotSet_/CF_ fields, so the
' chain and the R64700 and R64711 steps it calls all see one evaluation per condition.
Imports System.Data.OleDb
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

  ''' <summary>
  ''' Entry point for this instruction. It returns the adjusted width string, or an error text built
  ''' from m_sError when no numeric value was produced.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case726(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
    Dim rc As String = String.Empty
    Dim theWindow As WeltaRia.AWindow = SourceWindow
    Dim theVSWrap As WeltaRia.MIREVELWrapping = Nothing
    Dim theAppUnit As WeltaRia.AGrilleApp = Nothing
    ' The rule is given the window, its parent wrapping and its grille app so that
    ' CSRuleVariableValue can resolve question answers against this unit.
    theVSWrap = theWindow.ParentWrapping
    theAppUnit = theWindow.Grilleapp
    Dim oRule As New BOMRule()
    oRule.Window = theWindow
    oRule.Wrapping = theVSWrap
    oRule.GrilleApp = theAppUnit

    Dim sVal As String = String.Empty
    ' These hold Single values despite the prefix; every parse and arithmetic step below works in
    ' single precision.
    Dim dblPartValue1 As Single = 0
    Dim dblPartValue2 As Single = 0

    ' Windows Instruction: #37989

    ' Tab: Mullion
    ' Section: Box to Box
    ' Set Value : Panel2Width

    Dim winProps As New WindowInfo_WNAIV726(theWindow)
    ' The attributes object carries the window and assembly id, and it is reused for the
    ' other-assembly lookup and for every custom condition parameter.
    Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow,AssemblyID)

  ' The rule identity is set before the first answer lookup so the variable check is attributed to
  ' rule 64682; the chain later resets it to 64676.
  oRule.SetMainProperties(64682,0,0,0,0,0)
  ' For modular box-to-box mulling the chain is skipped, rc stays empty, and the block below turns
  ' that into the 64709 error message.
  If Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.Text, winProps.QV2_UnitType_MullingConstructionMethodAnswer, RuleSections.UnitType, "Unit Type", "Mulling Construction Method")) = "Box to Box - Modular") Then
      rc = GetWindowInstructionValue_Case726_R64682(AssemblyID, InstructionID, rc, oRule, winProps,oAttributes)
  End If
  ' Add My Width 
  If True Then
      ' Multiplying by "1" leaves the number unchanged, so this step mainly normalises it through
      ' rounding. For example, 35.6 becomes 35.625 with a 0.0625 step and nearest direction.
      sVal = "1"
      If FormatAsSingle(rc, dblPartValue1) Then
        If FormatAsSingle(sVal, dblPartValue2) Then
          dblPartValue1 = dblPartValue1 * dblPartValue2
          dblPartValue1 = Round(dblPartValue1, 0.0625, RoundingDirections.Nearest)
          rc = SingleToString(dblPartValue1)
        Else
          rc = sVal
        End If
      ElseIf rc.Length = 0 Then
        rc = String.Format(m_sError, "64709", "multiply by")
      End If
      ' The history entry is written whether or not the arithmetic succeeded, and it records the
      ' value as it stands after this step.
      AddHistoryLogEntryStandardValueRule(64709, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.multiplyBy, BomHistoryTargets.AssemblyHeight, "1")
  End If

    Return rc
  End Function

''' <summary>
''' Runs the ordered chain of offsets. The incoming rc is ignored because the first step overwrites
''' it, and the result is passed back by return value rather than by reference.
''' </summary>
Private Function GetWindowInstructionValue_Case726_R64682(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV726,oAttributes as BOMLookupRoutineAttributes) As String

Dim sVal As String = String.Empty
Dim dblPartValue1 As Single = 0
Dim dblPartValue2 As Single = 0
Dim bCondition As Boolean


If True Then
  Dim ov_sVal As String = String.Empty
  ' The base value comes from another assembly's "Panel2Width" instruction. Every offset below is
  ' added to or subtracted from this figure, in the order written.
  ov_sVal = GetOtherAssemblyInstructionValue(oAttributes,"Unit","Panel2Width")
  rc = ov_sVal
  AddHistoryLogEntryVirtualFunctionRule(64673, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.AssemblyHeight, "Get Other Assembly Instruction Value",New String(){"Unit","Panel2Width"})
End If
' The lazy-evaluation idiom used throughout: call CustomCondition only while the NotSet flag is
' true, store the result, then clear the flag so later checks reuse it.
If winProps.CFNotSet_A11I481Cas Then
  winProps.CF_A11I481Cas = CustomCondition("A11I481Cas", New CustomBOMValueConditionParam(oAttributes))
  winProps.CFNotSet_A11I481Cas = False
End If
' ICAP481 is only needed when A11I481Cas is false, which mirrors the AndAlso short circuit below,
' so its cached field is never read unevaluated.
If Not winProps.CF_A11I481Cas Then
  If winProps.CFNotSet_ICAP481 Then
    winProps.CF_ICAP481 = CustomCondition("ICAP481", New CustomBOMValueConditionParam(oAttributes))
    winProps.CFNotSet_ICAP481 = False
  End If
End If
If Not winProps.CF_A11I481Cas AndAlso winProps.CF_ICAP481 Then
  ' Example: a base of 36 becomes 35.384 after subtracting .616.
  sVal = ".616"
  If FormatAsSingle(rc, dblPartValue1) Then
    If FormatAsSingle(sVal, dblPartValue2) Then
      dblPartValue1 = dblPartValue1 - dblPartValue2
      rc = SingleToString(dblPartValue1)
    Else
      rc = sVal
    End If
  ElseIf rc.Length = 0 Then
    rc = String.Format(m_sError, "64674", "subtract from")
  End If
  AddHistoryLogEntryStandardValueRule(64674, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.RemoveValue, BomHistoryTargets.AssemblyHeight, ".616")
End If
' get Dr from Installation Tab
If winProps.CFNotSet_A11I520Cdr Then
  winProps.CF_A11I520Cdr = CustomCondition("A11I520Cdr", New CustomBOMValueConditionParam(oAttributes))
  winProps.CFNotSet_A11I520Cdr = False
End If
' When A11I520Cdr is false, .0625 is removed here and again by the final step at the end, so the
' total removal is .125. For example, 36 becomes 35.875.
If Not winProps.CF_A11I520Cdr Then
  sVal = ".0625"
  If FormatAsSingle(rc, dblPartValue1) Then
    If FormatAsSingle(sVal, dblPartValue2) Then
      dblPartValue1 = dblPartValue1 - dblPartValue2
      rc = SingleToString(dblPartValue1)
    Else
      rc = sVal
    End If
  ElseIf rc.Length = 0 Then
    rc = String.Format(m_sError, "64675", "subtract from")
  End If
  AddHistoryLogEntryStandardValueRule(64675, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.RemoveValue, BomHistoryTargets.AssemblyHeight, ".0625")
End If

' The rule is re-targeted to 64676 with 726 in the third slot before the swing-orientation answers
' are read.
oRule.SetMainProperties(64676, 0, 726, 0, 0, 0)

' The first branch needs Inswing together with A11I520Csl and IsHingedOnRightSL; each condition is
' evaluated only if the previous one held.
bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.Text, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.UnitType, "Unit Type", "Swing Orientation")) = "Inswing"
If bCondition Then
  If winProps.CFNotSet_A11I520Csl Then
    winProps.CF_A11I520Csl = CustomCondition("A11I520Csl", New CustomBOMValueConditionParam(oAttributes))
    winProps.CFNotSet_A11I520Csl = False
  End If
  bCondition = winProps.CF_A11I520Csl
End If
If bCondition Then
  If winProps.CFNotSet_IsHingedOnRightSL Then
    winProps.CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New CustomBOMValueConditionParam(oAttributes))
    winProps.CFNotSet_IsHingedOnRightSL = False
  End If
  bCondition = winProps.CF_IsHingedOnRightSL
End If

' If the inswing case failed, the outswing case is tried: Outswing with A11I520Csl and
' IsHingedOnLeftSL. Either match adds .125 below.
If Not bCondition Then
  bCondition = CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.Text, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.UnitType, "Unit Type", "Swing Orientation")) = "Outswing"
  If bCondition Then
    If winProps.CFNotSet_A11I520Csl Then
      winProps.CF_A11I520Csl = CustomCondition("A11I520Csl", New CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_A11I520Csl = False
    End If
    bCondition = winProps.CF_A11I520Csl
  End If
  If bCondition Then
    If winProps.CFNotSet_IsHingedOnLeftSL Then
      winProps.CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_IsHingedOnLeftSL = False
    End If
    bCondition = winProps.CF_IsHingedOnLeftSL
  End If
End If
If bCondition Then
  sVal = ".125"
  If FormatAsSingle(rc, dblPartValue1) Then
    If FormatAsSingle(sVal, dblPartValue2) Then
      dblPartValue1 = dblPartValue1 + dblPartValue2
      rc = SingleToString(dblPartValue1)
    Else
      rc = sVal
    End If
  ElseIf rc.Length = 0 Then
    rc = String.Format(m_sError, "64676", "add to")
  End If
  AddHistoryLogEntryStandardValueRule(64676, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddValue, BomHistoryTargets.AssemblyHeight, ".125")
End If
If winProps.CFNotSet_A11I520Csa Then
  winProps.CF_A11I520Csa = CustomCondition("A11I520Csa", New CustomBOMValueConditionParam(oAttributes))
  winProps.CFNotSet_A11I520Csa = False
End If
' These pre-evaluation blocks compute only the flags that the combined test at the 64677 step can
' actually reach, following its OrElse/AndAlso order.
If winProps.CF_A11I520Csa Then
  If winProps.CFNotSet_A11I520Csl Then
    winProps.CF_A11I520Csl = CustomCondition("A11I520Csl", New CustomBOMValueConditionParam(oAttributes))
    winProps.CFNotSet_A11I520Csl = False
  End If
End If
' A11I520Csl is needed unless Csa is true and Csl has already been computed; A11I520Cac matters
' only when Csl is false.
If Not winProps.CF_A11I520Csa OrElse winProps.CF_A11I520Csl Then
  If winProps.CFNotSet_A11I520Csl Then
    winProps.CF_A11I520Csl = CustomCondition("A11I520Csl", New CustomBOMValueConditionParam(oAttributes))
    winProps.CFNotSet_A11I520Csl = False
  End If
  If Not winProps.CF_A11I520Csl Then
    If winProps.CFNotSet_A11I520Cac Then
      winProps.CF_A11I520Cac = CustomCondition("A11I520Cac", New CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_A11I520Cac = False
    End If
  End If
End If
' A11I520Cdr is evaluated only when neither Csa/Csl clause already makes the test true.
If Not ((winProps.CF_A11I520Csa AndAlso Not winProps.CF_A11I520Csl) OrElse (Not winProps.CF_A11I520Csl AndAlso winProps.CF_A11I520Cac)) Then
  If winProps.CFNotSet_A11I520Cdr Then
    winProps.CF_A11I520Cdr = CustomCondition("A11I520Cdr", New CustomBOMValueConditionParam(oAttributes))
    winProps.CFNotSet_A11I520Cdr = False
  End If
End If
' Adds .125 when (Csa and not Csl), or (not Csl and Cac), or Cdr holds.
If (winProps.CF_A11I520Csa AndAlso Not winProps.CF_A11I520Csl) OrElse (Not winProps.CF_A11I520Csl AndAlso winProps.CF_A11I520Cac) OrElse winProps.CF_A11I520Cdr Then
  sVal = ".125"
  If FormatAsSingle(rc, dblPartValue1) Then
    If FormatAsSingle(sVal, dblPartValue2) Then
      dblPartValue1 = dblPartValue1 + dblPartValue2
      rc = SingleToString(dblPartValue1)
    Else
      rc = sVal
    End If
  ElseIf rc.Length = 0 Then
    rc = String.Format(m_sError, "64677", "add to")
  End If
  AddHistoryLogEntryStandardValueRule(64677, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddValue, BomHistoryTargets.AssemblyHeight, ".125")
End If
' Cac adds a further .125 independently, so with Cac true and Csl false the 64677 and 64678 steps
' together add .25.
If winProps.CFNotSet_A11I520Cac Then
  winProps.CF_A11I520Cac = CustomCondition("A11I520Cac", New CustomBOMValueConditionParam(oAttributes))
  winProps.CFNotSet_A11I520Cac = False
End If
If winProps.CF_A11I520Cac Then
  sVal = ".125"
  If FormatAsSingle(rc, dblPartValue1) Then
    If FormatAsSingle(sVal, dblPartValue2) Then
      dblPartValue1 = dblPartValue1 + dblPartValue2
      rc = SingleToString(dblPartValue1)
    Else
      rc = sVal
    End If
  ElseIf rc.Length = 0 Then
    rc = String.Format(m_sError, "64678", "add to")
  End If
  AddHistoryLogEntryStandardValueRule(64678, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddValue, BomHistoryTargets.AssemblyHeight, ".125")
End If
If winProps.CFNotSet_A11I517C3 Then
  winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(oAttributes))
  winProps.CFNotSet_A11I517C3 = False
End If
' The same pre-evaluation pattern applies here: 482Cas only if C3 holds, and ICAP482 only if C3
' holds and 482Cas does not.
If winProps.CF_A11I517C3 Then
  If winProps.CFNotSet_A11I482Cas Then
    winProps.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomBOMValueConditionParam(oAttributes))
    winProps.CFNotSet_A11I482Cas = False
  End If
End If
If winProps.CF_A11I517C3 AndAlso Not winProps.CF_A11I482Cas Then
  If winProps.CFNotSet_ICAP482 Then
    winProps.CF_ICAP482 = CustomCondition("ICAP482", New CustomBOMValueConditionParam(oAttributes))
    winProps.CFNotSet_ICAP482 = False
  End If
End If
' The second group (C4, 483Cas, ICAP483) is evaluated only when the first group does not already
' satisfy the test below.
If Not (winProps.CF_A11I517C3 AndAlso Not winProps.CF_A11I482Cas AndAlso winProps.CF_ICAP482) Then
  If winProps.CFNotSet_A11I517C4 Then
    winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(oAttributes))
    winProps.CFNotSet_A11I517C4 = False
  End If
  If winProps.CF_A11I517C4 Then
    If winProps.CFNotSet_A11I483Cas Then
      winProps.CF_A11I483Cas = CustomCondition("A11I483Cas", New CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_A11I483Cas = False
    End If
  End If
  If winProps.CF_A11I517C4 AndAlso Not winProps.CF_A11I483Cas Then
    If winProps.CFNotSet_ICAP483 Then
      winProps.CF_ICAP483 = CustomCondition("ICAP483", New CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_ICAP483 = False
    End If
  End If
End If
' Subtracts .616 when either the C3/482 path or the C4/483 path has its Cas flag false and its
' ICAP flag true.
If (winProps.CF_A11I517C3 AndAlso Not winProps.CF_A11I482Cas AndAlso winProps.CF_ICAP482) OrElse (winProps.CF_A11I517C4 AndAlso Not winProps.CF_A11I483Cas AndAlso winProps.CF_ICAP483) Then
  sVal = ".616"
  If FormatAsSingle(rc, dblPartValue1) Then
    If FormatAsSingle(sVal, dblPartValue2) Then
      dblPartValue1 = dblPartValue1 - dblPartValue2
      rc = SingleToString(dblPartValue1)
    Else
      rc = sVal
    End If
  ElseIf rc.Length = 0 Then
    rc = String.Format(m_sError, "64679", "subtract from")
  End If
  AddHistoryLogEntryStandardValueRule(64679, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.RemoveValue, BomHistoryTargets.AssemblyHeight, ".616")
End If
If winProps.CFNotSet_A11I517C2 Then
  winProps.CF_A11I517C2 = CustomCondition("A11I517C2", New CustomBOMValueConditionParam(oAttributes))
  winProps.CFNotSet_A11I517C2 = False
End If
' Example: 35.384 becomes 34.862 after subtracting .522.
If winProps.CF_A11I517C2 Then
  sVal = ".522"
  If FormatAsSingle(rc, dblPartValue1) Then
    If FormatAsSingle(sVal, dblPartValue2) Then
      dblPartValue1 = dblPartValue1 - dblPartValue2
      rc = SingleToString(dblPartValue1)
    Else
      rc = sVal
    End If
  ElseIf rc.Length = 0 Then
    rc = String.Format(m_sError, "64680", "subtract from")
  End If
  AddHistoryLogEntryStandardValueRule(64680, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.RemoveValue, BomHistoryTargets.AssemblyHeight, ".522")
End If
If winProps.CFNotSet_A11I517C3 Then
  winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(oAttributes))
  winProps.CFNotSet_A11I517C3 = False
End If
If winProps.CF_A11I517C3 Then
  If winProps.CFNotSet_A11I482Cas Then
    winProps.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomBOMValueConditionParam(oAttributes))
    winProps.CFNotSet_A11I482Cas = False
  End If
End If
' Flags for the C4/483 path are computed only when the C3/482 path does not already satisfy the
' 1.375 test.
If Not winProps.CF_A11I517C3 OrElse Not winProps.CF_A11I482Cas Then
  If winProps.CFNotSet_A11I517C4 Then
    winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(oAttributes))
    winProps.CFNotSet_A11I517C4 = False
  End If
  If winProps.CF_A11I517C4 Then
    If winProps.CFNotSet_A11I483Cas Then
      winProps.CF_A11I483Cas = CustomCondition("A11I483Cas", New CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_A11I483Cas = False
    End If
  End If
End If
' Adds 1.375 when either path has both its C flag and its Cas flag true; this is the complement
' case of the .616 subtraction for that same path.
If (winProps.CF_A11I517C3 AndAlso winProps.CF_A11I482Cas) OrElse (winProps.CF_A11I517C4 AndAlso winProps.CF_A11I483Cas) Then
  sVal = "1.375"
  If FormatAsSingle(rc, dblPartValue1) Then
    If FormatAsSingle(sVal, dblPartValue2) Then
      dblPartValue1 = dblPartValue1 + dblPartValue2
      rc = SingleToString(dblPartValue1)
    Else
      rc = sVal
    End If
  ElseIf rc.Length = 0 Then
    rc = String.Format(m_sError, "64681", "add to")
  End If
  AddHistoryLogEntryStandardValueRule(64681, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddValue, BomHistoryTargets.AssemblyHeight, "1.375")
End If
If winProps.CFNotSet_A11I482Cas Then
  winProps.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomBOMValueConditionParam(oAttributes))
  winProps.CFNotSet_A11I482Cas = False
End If
' This re-evaluates the same flags in reversed order; because they are cached, the results match
' the 64681 test exactly.
If winProps.CF_A11I482Cas Then
  If winProps.CFNotSet_A11I517C3 Then
    winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(oAttributes))
    winProps.CFNotSet_A11I517C3 = False
  End If
End If
If Not winProps.CF_A11I482Cas OrElse Not winProps.CF_A11I517C3 Then
  If winProps.CFNotSet_A11I483Cas Then
    winProps.CF_A11I483Cas = CustomCondition("A11I483Cas", New CustomBOMValueConditionParam(oAttributes))
    winProps.CFNotSet_A11I483Cas = False
  End If
  If winProps.CF_A11I483Cas Then
    If winProps.CFNotSet_A11I517C4 Then
      winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_A11I517C4 = False
    End If
  End If
End If
' The condition is identical to the 1.375 step, so whenever 1.375 was added, the R64700 chain is
' applied next to the updated rc.
If (winProps.CF_A11I482Cas AndAlso winProps.CF_A11I517C3) OrElse (winProps.CF_A11I483Cas AndAlso winProps.CF_A11I517C4) Then
  rc = GetWindowInstructionValue_Case726_R64700(AssemblyID, InstructionID, rc, oRule, winProps,oAttributes)
End If
' get Dr from Installation Tab
If winProps.CFNotSet_A11I520Cdr Then
  winProps.CF_A11I520Cdr = CustomCondition("A11I520Cdr", New CustomBOMValueConditionParam(oAttributes))
  winProps.CFNotSet_A11I520Cdr = False
End If
' When A11I520Cdr is true, the R64711 step replaces the plain .0625 subtraction below; the two
' branches are mutually exclusive through the single cached flag.
If winProps.CF_A11I520Cdr Then
  rc = GetWindowInstructionValue_Case726_R64711(AssemblyID, InstructionID, rc, oRule, winProps,oAttributes)
End If
If winProps.CFNotSet_A11I520Cdr Then
  winProps.CF_A11I520Cdr = CustomCondition("A11I520Cdr", New CustomBOMValueConditionParam(oAttributes))
  winProps.CFNotSet_A11I520Cdr = False
End If
' This is the second .0625 removal for the not-Cdr case, logged under 64708.
If Not winProps.CF_A11I520Cdr Then

  sVal = ".0625"
  If FormatAsSingle(rc, dblPartValue1) Then
    If FormatAsSingle(sVal, dblPartValue2) Then
      dblPartValue1 = dblPartValue1 - dblPartValue2
      rc = SingleToString(dblPartValue1)
    Else
      rc = sVal
    End If
  ElseIf rc.Length = 0 Then
    rc = String.Format(m_sError, "64708", "subtract from")
  End If
  AddHistoryLogEntryStandardValueRule(64708, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.RemoveValue, BomHistoryTargets.AssemblyHeight, ".0625")
End If
  ' The caller multiplies this result by 1 and rounds it, so the unrounded Single-derived text
  ' returned here is not the final value.
  Return rc
End Function

End Class
