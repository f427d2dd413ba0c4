' Computes string values for individual window assembly instructions in the bill of materials, one
' function per instruction case. Each function seeds its result by copying a dimension or another
' instruction's value. It then applies fixed adjustments or lookup offsets chosen by custom
' conditions and rule inquiry answers, and writes a history entry for each step. Custom conditions
' are evaluated lazily: the WindowInfo object stores each result and clears its CFNotSet flag, so
' a condition is computed at most once per WindowInfo instance. A later copy step overwrites
' earlier arithmetic, so the last matching step decides the value.
Imports System.Math
Imports System.Reflection
Imports WeltaRia.VSAPKLibrary
Imports ZALDETIA.DBCode
Imports ZALDETIA.DBCode.ArrayWrapper
Imports ZALDETIA.LogicCode.PK40.ExplodedBasePackage

Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

  ''' <summary>
  ''' Builds the value from the window's Panel Height and adjusts it by one of two fixed amounts
  ''' depending on AcI674Cas, unless a saw condition replaces it with a reduced Panel Height. The
  ''' rc, oRule and winProps arguments come from the caller, so condition results cached in winProps
  ''' are shared with the caller's other case 428 steps. The first step always overwrites the
  ''' incoming rc.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case428_R66004(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV428, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim tempSTR As String, tempSingle1 As Single, tempSingle2 As Single
    tempSTR = String.Empty
    tempSingle1 = 0
    tempSingle2 = 0
    ' The constant-true test means the seeding copy always runs; every later rule works on this
    ' copied string.
    If True <> False Then
      tempSTR = GetWindowDimensionValue(oAttributes, "Panel Height")
      rc = tempSTR
      AddHistoryLogEntryVirtualFunctionRule(25254, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.armCopy, BomHistoryTargets.armAssemblyInstruction, "Get Dimension Value (Window)", New String() {"Panel Height"})
    End If
    ' Evaluates AcI674Cas only if no earlier step cached it on winProps; clearing the flag makes
    ' every later check reuse the stored result.
    If winProps.CFNotSet_AcI674Cas Then
      winProps.CF_AcI674Cas = CustomCondition("AcI674Cas", New CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_AcI674Cas = False
    End If
    ' Adds 1.125 when the condition is false. Example: Panel Height 30 gives 31.125. If the
    ' condition holds, the next block adds 0.125 instead and gives 30.125, so exactly one of the
    ' two additions applies.
    If winProps.CF_AcI674Cas <> True Then
      tempSTR = "1.125"
      ' If rc parses as a number it is summed with the operand. If rc does not parse and is empty,
      ' rc becomes the error text naming rule 61348. A non-empty, non-numeric rc passes through
      ' unchanged.
      If FormatAsSingle(rc, tempSingle1) Then
        If FormatAsSingle(tempSTR, tempSingle2) Then
          tempSingle1 += tempSingle2
          rc = SingleToString(tempSingle1)
        Else
          ' Reached when the operand itself fails to parse; rc then takes the operand text.
          rc = tempSTR
        End If
      ElseIf rc.Length = 0 Then
        rc = String.Format(m_sError, "61348", "add to")
      End If
      ' The history entry is written whether or not the arithmetic succeeded and records the
      ' resulting rc, which may be the error text.
      AddHistoryLogEntryStandardValueRule(61348, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.armAdd, BomHistoryTargets.armAssemblyInstruction, "1.125")
    End If
    ' The flag was already cleared above, so this keeps the stored AcI674Cas result and does not
    ' call CustomCondition again.
    If winProps.CFNotSet_AcI674Cas Then
      winProps.CF_AcI674Cas = CustomCondition("AcI674Cas", New CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_AcI674Cas = False
    End If
    If winProps.CF_AcI674Cas = True Then
      tempSTR = "0.125"
      If FormatAsSingle(rc, tempSingle1) Then
        If FormatAsSingle(tempSTR, tempSingle2) Then
          tempSingle1 += tempSingle2
          rc = SingleToString(tempSingle1)
        Else
          rc = tempSTR
        End If
      ElseIf rc.Length = 0 Then
        rc = String.Format(m_sError, "61349", "add to")
      End If
      AddHistoryLogEntryStandardValueRule(61349, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.armAdd, BomHistoryTargets.armAssemblyInstruction, "0.125")
    End If
    ' Cwsa is evaluated only when Csaw is not true. The OrElse below short-circuits on Csaw, so
    ' Cwsa is read only after it has been evaluated here or cached earlier.
    If winProps.CFNotSet_AcI532Csaw Then
      winProps.CF_AcI532Csaw = CustomCondition("AcI532Csaw", New CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_AcI532Csaw = False
    End If
    If winProps.CF_AcI532Csaw <> True Then
      If winProps.CFNotSet_AcI532Cwsa Then
        winProps.CF_AcI532Cwsa = CustomCondition("AcI532Cwsa", New CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_AcI532Cwsa = False
      End If
    End If
    If winProps.CF_AcI532Csaw = True OrElse winProps.CF_AcI532Cwsa = True Then
      ' Replaces rc rather than adjusting it. Whenever either saw condition holds, the 1.125 or
      ' 0.125 added above is discarded in favour of the DecreaseWindowDimensionValue result.
      tempSTR = DecreaseWindowDimensionValue(oAttributes, "Panel Height", ".125")
      rc = tempSTR
      AddHistoryLogEntryVirtualFunctionRule(59950, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.armCopy, BomHistoryTargets.armAssemblyInstruction, "Decrease Dimension Value (Window)", New String() {"Panel Height", ".125"})
    End If
    Return rc
  End Function


  ''' <summary>
  ''' Builds the value from the windowset's Overall Frame Width minus an offset that depends on
  ''' frame thickness. When the mulling method is Box to Box - Modular, the window's own Frame Width
  ''' replaces that result.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case428_R73981(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV428, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim tempSTR As String, tempSingle3 As Single, tempSingle4 As Single, strFrameThick As String
    tempSTR = String.Empty
    tempSingle3 = 0
    tempSingle4 = 0
    strFrameThick = ""
    If True <> False Then
      tempSTR = GetWindowsetDimensionValue(oAttributes, "Overall Frame Width")
      rc = tempSTR
      AddHistoryLogEntryVirtualFunctionRule(26635, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.armCopy, BomHistoryTargets.armAssemblyInstruction, "Get Dimension Value (Windowset)", New String() {"Overall Frame Width"})
      ' oRule is set up for rule 62517 and its lookup identifiers before the inquiry answer is
      ' read, so the read happens under that rule.
      oRule.SetMainProperties(62517, 13, 428, 0, 0, 0)
      oRule.SetLookupProperties(247, 281, "Frame Horizontal Width Offset")
      ' The frame thickness inquiry answer from winProps is resolved through the rule; the
      ' resulting string is the key for the lookup below.
      strFrameThick = CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_FrameThicknessAnswer", RuleVariableTypes.ARuleInquiryValue, winProps.QV4_Frame_FrameThicknessAnswer, RuleSections.Frame, "Frame", "Frame Thickness"))
      ' Looks up attribute 281 keyed by the frame thickness answer; the result is the offset
      ' subtracted next.
      tempSTR = Me.DataAccess.LookupAttribute(strFrameThick, "", "", "281")
      ' Subtracts in the same way as the add steps. Example: frame width 72 with an offset of 1.5
      ' gives 70.5. An offset that does not parse replaces rc with the lookup text. An empty rc
      ' that does not parse becomes the error text for rule 62517.
      If FormatAsSingle(rc, tempSingle3) Then
        If FormatAsSingle(tempSTR, tempSingle4) Then
          tempSingle3 -= tempSingle4
          rc = SingleToString(tempSingle3)
        Else
          rc = tempSTR
        End If
      ElseIf rc.Length = 0 Then
        rc = String.Format(m_sError, "62517", "subtract from")
      End If
      AddHistoryLogEntryLookupTableRule(62517, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.armSubtract, BomHistoryTargets.armAssemblyInstruction, "Frame Horizontal Width Offset")
    End If
    ' Points the shared oRule at rule 57724 before the mulling-method inquiry, replacing the rule
    ' 62517 settings made above.
    oRule.SetMainProperties(57724, 13, 428, 0, 0, 0)
    ' Uses an exact string match on the inquiry answer; when it matches, the offset result above
    ' is discarded.
    If CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.ARuleInquiryValue, winProps.QV5_UnitType_MullingConstructionMethodAnswer, RuleSections.UnitType, "Unit Type", "Mulling Construction Method")) = "Box to Box - Modular" Then
      tempSTR = GetWindowDimensionValue(oAttributes, "Frame Width")
      rc = tempSTR
      AddHistoryLogEntryVirtualFunctionRule(57724, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.armCopy, BomHistoryTargets.armAssemblyInstruction, "Get Dimension Value (Window)", New String() {"Frame Width"})
    End If
    Return rc
  End Function

  ''' <summary>
  ''' Computes the case 703 value from Panel Height with adjustments that depend on a condition and
  ''' on swing orientation. Unlike the case 428 helpers, it builds its own BOMRule, WindowInfo and
  ''' lookup attributes from the source window.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case703(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
    Dim rc As String, tempSingle1 As Single, tempSingle2 As Single
    Dim wnBOMLookupRoutineAttributes As BOMLookupRoutineAttributes, oRule As BOMRule, oWindow As AWindow, oWrapping As MIREVELWrapping, oGrilleApp As AGrilleApp
    Dim tempSTR As String
    rc = String.Empty
    oWindow = SourceWindow
    oWrapping = Nothing
    oGrilleApp = Nothing
    ' oRule carries the window, its parent wrapping and its grille application for the inquiry
    ' read further down.
    oWrapping = oWindow.ParentWrapping
    oGrilleApp = oWindow.Grilleapp
    oRule = New BOMRule
    oRule.Window = oWindow
    oRule.Wrapping = oWrapping
    oRule.GrilleApp = oGrilleApp
    tempSTR = String.Empty
    tempSingle1 = 0
    tempSingle2 = 0
    ' winProps is created in this call, so its cached condition flags start fresh here and are not
    ' shared with other cases.
    Dim winProps As New WindowInfo_WNAIV703(oWindow)
    wnBOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
    If True <> False Then
      tempSTR = GetWindowDimensionValue(wnBOMLookupRoutineAttributes, "Panel Height")
      rc = tempSTR
      AddHistoryLogEntryVirtualFunctionRule(61353, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.armCopy, BomHistoryTargets.armAssemblyInstruction, "Get Dimension Value (Window)", New String() {"Panel Height"})
    End If
    If winProps.CFNotSet_AcI674Cas Then
      winProps.CF_AcI674Cas = CustomCondition("AcI674Cas", New CustomBOMValueConditionParam(wnBOMLookupRoutineAttributes))
      winProps.CFNotSet_AcI674Cas = False
    End If
    ' Adds 0.8125 when AcI674Cas is false and subtracts 0.5 when it is true. Example: Panel Height
    ' 40 gives 40.8125 or 39.5.
    If winProps.CF_AcI674Cas <> True Then
      tempSTR = "0.8125"
      If FormatAsSingle(rc, tempSingle1) Then
        If FormatAsSingle(tempSTR, tempSingle2) Then
          tempSingle1 += tempSingle2
          rc = SingleToString(tempSingle1)
        Else
          rc = tempSTR
        End If
      ElseIf rc.Length = 0 Then
        ' Error text is used only when rc is empty and unparseable; a non-empty, non-numeric rc is
        ' kept and logged as is.
        rc = String.Format(m_sError, "74028", "add to")
      End If
      AddHistoryLogEntryStandardValueRule(74028, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.armAdd, BomHistoryTargets.armAssemblyInstruction, "0.8125")
    End If
    If winProps.CFNotSet_AcI674Cas Then
      winProps.CF_AcI674Cas = CustomCondition("AcI674Cas", New CustomBOMValueConditionParam(wnBOMLookupRoutineAttributes))
      winProps.CFNotSet_AcI674Cas = False
    End If
    If winProps.CF_AcI674Cas = True Then
      tempSTR = "0.5"
      If FormatAsSingle(rc, tempSingle1) Then
        If FormatAsSingle(tempSTR, tempSingle2) Then
          tempSingle1 -= tempSingle2
          rc = SingleToString(tempSingle1)
        Else
          rc = tempSTR
        End If
      ElseIf rc.Length = 0 Then
        rc = String.Format(m_sError, "74029", "subtract from")
      End If
      AddHistoryLogEntryStandardValueRule(74029, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.armSubtract, BomHistoryTargets.armAssemblyInstruction, "0.5")
    End If
    ' Outswing units then lose a further 0.8125 regardless of the condition, so 40.8125 returns to
    ' 40 and 39.5 becomes 38.6875.
    oRule.SetMainProperties(61354, 0, 703, 0, 0, 0)
    If CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_SwingOrientationAnswer", RuleVariableTypes.ARuleInquiryValue, winProps.QV2_UnitType_SwingOrientationAnswer, RuleSections.UnitType, "Unit Type", "Swing Orientation")) = "Outswing" Then
      tempSTR = "0.8125"
      If FormatAsSingle(rc, tempSingle1) Then
        If FormatAsSingle(tempSTR, tempSingle2) Then
          tempSingle1 -= tempSingle2
          rc = SingleToString(tempSingle1)
        Else
          rc = tempSTR
        End If
      ElseIf rc.Length = 0 Then
        rc = String.Format(m_sError, "61354", "subtract from")
      End If
      AddHistoryLogEntryStandardValueRule(61354, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.armSubtract, BomHistoryTargets.armAssemblyInstruction, "0.8125")
    End If
    ' No copy step follows the seed, so every adjustment above accumulates into this result.
    Return rc
  End Function

  ''' <summary>
  ''' Chooses between two values copied from the current assembly: Frame Width when neither
  ''' A16I709Cs nor A15I709Cs holds, otherwise Frame Head Stopper 1 Length. The two tests are
  ''' complements, so exactly one copy runs.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case721(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
    Dim rc As String
    Dim wnBOMLookupRoutineAttributes As BOMLookupRoutineAttributes, oRule As BOMRule, oWindow As AWindow, oWrapping As MIREVELWrapping, oGrilleApp As AGrilleApp
    Dim tempSTR As String
    rc = String.Empty
    oWindow = SourceWindow
    oWrapping = Nothing
    oGrilleApp = Nothing
    oWrapping = oWindow.ParentWrapping
    oGrilleApp = oWindow.Grilleapp
    oRule = New BOMRule
    oRule.Window = oWindow
    oRule.Wrapping = oWrapping
    oRule.GrilleApp = oGrilleApp
    tempSTR = String.Empty
    Dim winProps As New WindowInfo_WNAIV721(oWindow)
    wnBOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
    ' A15 is evaluated only when A16 is false; when A16 is true, the AndAlso below stops before
    ' reading A15.
    If winProps.CFNotSet_A16I709Cs Then
      winProps.CF_A16I709Cs = CustomCondition("A16I709Cs", New CustomBOMValueConditionParam(wnBOMLookupRoutineAttributes))
      winProps.CFNotSet_A16I709Cs = False
    End If
    If winProps.CF_A16I709Cs <> True Then
      If winProps.CFNotSet_A15I709Cs Then
        winProps.CF_A15I709Cs = CustomCondition("A15I709Cs", New CustomBOMValueConditionParam(wnBOMLookupRoutineAttributes))
        winProps.CFNotSet_A15I709Cs = False
      End If
    End If
    If winProps.CF_A16I709Cs <> True AndAlso winProps.CF_A15I709Cs <> True Then
      ' Copies the other instruction's value as is, with no numeric parsing, so whatever string it
      ' holds, including an empty one, becomes rc.
      tempSTR = GetOtherAssemblyInstructionValue(wnBOMLookupRoutineAttributes, "Current Assembly", "Frame Width")
      rc = tempSTR
      AddHistoryLogEntryVirtualFunctionRule(62851, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.armCopy, BomHistoryTargets.armAssemblyInstruction, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Frame Width"})
    End If
    ' Evaluates A15 first and A16 only if A15 is false, matching the OrElse order below; results
    ' cached by the first block are reused.
    If winProps.CFNotSet_A15I709Cs Then
      winProps.CF_A15I709Cs = CustomCondition("A15I709Cs", New CustomBOMValueConditionParam(wnBOMLookupRoutineAttributes))
      winProps.CFNotSet_A15I709Cs = False
    End If
    If winProps.CF_A15I709Cs <> True Then
      If winProps.CFNotSet_A16I709Cs Then
        winProps.CF_A16I709Cs = CustomCondition("A16I709Cs", New CustomBOMValueConditionParam(wnBOMLookupRoutineAttributes))
        winProps.CFNotSet_A16I709Cs = False
      End If
    End If
    ' Runs exactly when the Frame Width copy did not, so rc is assigned once.
    If winProps.CF_A15I709Cs = True OrElse winProps.CF_A16I709Cs = True Then
      tempSTR = GetOtherAssemblyInstructionValue(wnBOMLookupRoutineAttributes, "Current Assembly", "Frame Head Stopper 1 Length")
      rc = tempSTR
      AddHistoryLogEntryVirtualFunctionRule(62852, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.armCopy, BomHistoryTargets.armAssemblyInstruction, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Frame Head Stopper 1 Length"})
    End If
    Return rc
  End Function

  ''' <summary>
  ''' Copies Frame Head Stopper 2 Length when A15I709Cs or A16I709Cs holds; otherwise rc stays the
  ''' empty string it started as.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case722(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
    Dim rc As String
    Dim wnBOMLookupRoutineAttributes As BOMLookupRoutineAttributes, oRule As BOMRule, oWindow As AWindow, oWrapping As MIREVELWrapping, oGrilleApp As AGrilleApp
    Dim tempSTR As String
    rc = String.Empty
    oWindow = SourceWindow
    oWrapping = Nothing
    oGrilleApp = Nothing
    oWrapping = oWindow.ParentWrapping
    oGrilleApp = oWindow.Grilleapp
    oRule = New BOMRule
    oRule.Window = oWindow
    oRule.Wrapping = oWrapping
    oRule.GrilleApp = oGrilleApp
    tempSTR = String.Empty
    Dim winProps As New WindowInfo_WNAIV722(oWindow)
    wnBOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
    ' A16 is evaluated only when A15 is false, because the OrElse below never reads it otherwise.
    If winProps.CFNotSet_A15I709Cs Then
      winProps.CF_A15I709Cs = CustomCondition("A15I709Cs", New CustomBOMValueConditionParam(wnBOMLookupRoutineAttributes))
      winProps.CFNotSet_A15I709Cs = False
    End If
    If winProps.CF_A15I709Cs <> True Then
      If winProps.CFNotSet_A16I709Cs Then
        winProps.CF_A16I709Cs = CustomCondition("A16I709Cs", New CustomBOMValueConditionParam(wnBOMLookupRoutineAttributes))
        winProps.CFNotSet_A16I709Cs = False
      End If
    End If
    If winProps.CF_A15I709Cs = True OrElse winProps.CF_A16I709Cs = True Then
      tempSTR = GetOtherAssemblyInstructionValue(wnBOMLookupRoutineAttributes, "Current Assembly", "Frame Head Stopper 2 Length")
      rc = tempSTR
      AddHistoryLogEntryVirtualFunctionRule(62853, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.armCopy, BomHistoryTargets.armAssemblyInstruction, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Frame Head Stopper 2 Length"})
    End If
    Return rc
  End Function

  ''' <summary>
  ''' Same shape as case 722, but copies Frame Head Stopper 3 Length and logs under rule 62854.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case723(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
    Dim rc As String
    Dim wnBOMLookupRoutineAttributes As BOMLookupRoutineAttributes, oRule As BOMRule, oWindow As AWindow, oWrapping As MIREVELWrapping, oGrilleApp As AGrilleApp
    Dim tempSTR As String
    rc = String.Empty
    oWindow = SourceWindow
    oWrapping = Nothing
    oGrilleApp = Nothing
    oWrapping = oWindow.ParentWrapping
    oGrilleApp = oWindow.Grilleapp
    oRule = New BOMRule
    oRule.Window = oWindow
    oRule.Wrapping = oWrapping
    oRule.GrilleApp = oGrilleApp
    tempSTR = String.Empty
    Dim winProps As New WindowInfo_WNAIV723(oWindow)
    wnBOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
    If winProps.CFNotSet_A15I709Cs Then
      winProps.CF_A15I709Cs = CustomCondition("A15I709Cs", New CustomBOMValueConditionParam(wnBOMLookupRoutineAttributes))
      winProps.CFNotSet_A15I709Cs = False
    End If
    If winProps.CF_A15I709Cs <> True Then
      If winProps.CFNotSet_A16I709Cs Then
        winProps.CF_A16I709Cs = CustomCondition("A16I709Cs", New CustomBOMValueConditionParam(wnBOMLookupRoutineAttributes))
        winProps.CFNotSet_A16I709Cs = False
      End If
    End If
    If winProps.CF_A15I709Cs = True OrElse winProps.CF_A16I709Cs = True Then
      tempSTR = GetOtherAssemblyInstructionValue(wnBOMLookupRoutineAttributes, "Current Assembly", "Frame Head Stopper 3 Length")
      rc = tempSTR
      AddHistoryLogEntryVirtualFunctionRule(62854, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.armCopy, BomHistoryTargets.armAssemblyInstruction, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Frame Head Stopper 3 Length"})
    End If
    ' Returns the empty string when neither condition held, since no copy ran.
    Return rc
  End Function


  ''' <summary>
  ''' Same shape as case 723, but copies Frame Head Stopper 4 Length and logs under rule 62855.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case724(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
    Dim rc As String
    Dim wnBOMLookupRoutineAttributes As BOMLookupRoutineAttributes, oRule As BOMRule, oWindow As AWindow, oWrapping As MIREVELWrapping, oGrilleApp As AGrilleApp
    Dim tempSTR As String
    rc = String.Empty
    oWindow = SourceWindow
    oWrapping = Nothing
    oGrilleApp = Nothing
    oWrapping = oWindow.ParentWrapping
    oGrilleApp = oWindow.Grilleapp
    oRule = New BOMRule
    oRule.Window = oWindow
    oRule.Wrapping = oWrapping
    oRule.GrilleApp = oGrilleApp
    tempSTR = String.Empty
    Dim winProps As New WindowInfo_WNAIV724(oWindow)
    wnBOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
    If winProps.CFNotSet_A15I709Cs Then
      winProps.CF_A15I709Cs = CustomCondition("A15I709Cs", New CustomBOMValueConditionParam(wnBOMLookupRoutineAttributes))
      winProps.CFNotSet_A15I709Cs = False
    End If
    If winProps.CF_A15I709Cs <> True Then
      If winProps.CFNotSet_A16I709Cs Then
        winProps.CF_A16I709Cs = CustomCondition("A16I709Cs", New CustomBOMValueConditionParam(wnBOMLookupRoutineAttributes))
        winProps.CFNotSet_A16I709Cs = False
      End If
    End If
    If winProps.CF_A15I709Cs = True OrElse winProps.CF_A16I709Cs = True Then
      tempSTR = GetOtherAssemblyInstructionValue(wnBOMLookupRoutineAttributes, "Current Assembly", "Frame Head Stopper 4 Length")
      rc = tempSTR
      AddHistoryLogEntryVirtualFunctionRule(62855, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.armCopy, BomHistoryTargets.armAssemblyInstruction, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Frame Head Stopper 4 Length"})
    End If
    ' Returns the empty string when neither condition held, since no copy ran.
    Return rc
  End Function

End Class
