' Computes bill-of-materials instruction values for a window, with one private function per
' instruction case, each returning the instruction's text as a string. Every case binds a BOMRule
' to the window, its parent wrapping and its grille app. Most cases also build a case-specific
' WindowInfo object whose answer values and cached custom-condition results are shared by every
' rule in that call. Rules run in a fixed order, and each one whose answer and custom conditions
' hold either replaces the running return code, appends to it, or adds to or subtracts from it,
' then records a history entry under its rule number. Custom conditions are computed on first use
' and stored behind CFNotSet flags, so later rules reuse the result instead of evaluating it
' again. Cases 499 and 500 pass the running code through helper functions that take it in and hand
' back the new value.
Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

#Region "Instruction Value Methods"
  'ContinueCase Case 494
  Private Function GetWindowInstructionValue_Case494(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

    ' Starts empty; every rule below either overwrites it with = or extends it with &=, so the
    ' order of the blocks decides which result survives.
    Dim sReturnCode As String = String.Empty
    Dim oWindow As WeltaRia.AWindow = SourceWindow
    Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
    Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
    ' The wrapping and grille app are attached to the rule so that each CSRuleVariableValue call
    ' below evaluates its answer against the full window context, not the window alone.
    oWrapping = oWindow.ParentWrapping
    oGrilleApp = oWindow.Grilleapp
    Dim oRule As New BOMRule
    oRule.Window = oWindow
    oRule.Wrapping = oWrapping
    oRule.GrilleApp = oGrilleApp

    Dim oAttributes As BOMLookupRoutineAttributes
    Dim sLookupValue As String = String.Empty
    Dim sValue As String = String.Empty

    Dim bContinue As Boolean
    ' One WindowInfo per call holds the answer values and the CF/CFNotSet pairs; because every
    ' rule below reads the same instance, a custom condition evaluated by one rule is reused by
    ' the rest.
    Dim winProps As New WindowInfo_WNAIV494(oWindow)
    ' Built before any custom condition runs, since each CustomBOMValueConditionParam below wraps
    ' this same object.
    oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

    ' Each rule block first resets the rule's main properties, here to 33030, the same number its
    ' history entry is logged under, so answer evaluation runs against the current rule.
    oRule.SetMainProperties(33030, 0, 494, 0, 0, 0)
    ' The first rule has no condition, so it runs on every call and sets the base code that later
    ' rules override or extend.
    bContinue = True
    If bContinue Then
      ' The lookup properties name table 321, the same table LookupAttribute is queried with
      ' below, keyed by the Weatherstrip answer.
      oRule.SetLookupProperties(277, 321, "Frame Weatherstrip Code")

      sLookupValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.UserVariable, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Action, "Frame", "Weatherstrip"))
      sValue = DataAccess.LookupAttribute(sLookupValue, String.Empty, String.Empty, "321")
      ' Replaces the still-empty code with the lookup result; if the lookup yields an empty
      ' string, the later "-C" and "+P" rules append to nothing.
      sReturnCode = sValue
      AddHistoryLogEntryLookupTableRule(33030, sReturnCode, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReplaceValueInInstruction, BomHistoryTargets.ReturnCodeValue, "Frame Weatherstrip Code")
    End If

    oRule.SetMainProperties(79978, 0, 494, 0, 0, 0)
    ' Rule 79978 needs the Direct Set Sidelite answer to equal "PVC Direct Set" and then the
    ' A11I520Cfx custom condition to be true.
    bContinue = (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.UserVariable, winProps.QV4_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Condition, "Unit Type", "Direct Set Sidelite Options")) = "PVC Direct Set")
    If bContinue Then
      ' Evaluate the custom condition only the first time it is needed in this call, then clear
      ' the flag so later checks read the cached result.
      If winProps.CFNotSet_A11I520Cfx Then
        winProps.CF_A11I520Cfx = CustomCondition("A11I520Cfx", New CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_A11I520Cfx = False
      End If
      bContinue = winProps.CF_A11I520Cfx
    End If
    If bContinue Then
      ' "COMP" replaces the looked-up weatherstrip code outright rather than adding to it.
      sLookupValue = "COMP"
      sReturnCode = sLookupValue
      AddHistoryLogEntryStandardValueRule(79978, sReturnCode, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReplaceValueInInstruction, BomHistoryTargets.ReturnCodeValue, "COMP")
    End If

    ' This block has no answer condition and sits outside any If, so it is reached on every call
    ' and leaves A11I520Cfd cached; when that is true, "FX" overwrites both the lookup code and
    ' "COMP", since it comes after them.
    If winProps.CFNotSet_A11I520Cfd Then
      winProps.CF_A11I520Cfd = CustomCondition("A11I520Cfd", New CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_A11I520Cfd = False
    End If
    bContinue = winProps.CF_A11I520Cfd
    If bContinue Then
      sLookupValue = "FX"
      sReturnCode = sLookupValue
      AddHistoryLogEntryStandardValueRule(33028, sReturnCode, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReplaceValueInInstruction, BomHistoryTargets.ReturnCodeValue, "FX")
    End If

    oRule.SetMainProperties(43390, 0, 494, 0, 0, 0)
    ' AndAlso short-circuits, so the moulding answer is evaluated only when the exterior frame
    ' material is "Wood".
    bContinue = (CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.UserVariable, winProps.QV5_Frame_ExteriorFrameMaterialAnswer, RuleSections.Condition, "Frame", "Exterior Frame Material")) = "Wood" AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.UserVariable, winProps.QV6_Frame_PVCMultipurposemouldingAnswer, RuleSections.Condition, "Frame", "PVC Multipurpose moulding")) = "No Door Stopper"))
    If bContinue Then
      ' The Cfd value cached above is reused here; its flag was already cleared by the block that
      ' every call passes through, so no second evaluation happens.
      If winProps.CFNotSet_A11I520Cfd Then
        winProps.CF_A11I520Cfd = CustomCondition("A11I520Cfd", New CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_A11I520Cfd = False
      End If
      bContinue = winProps.CF_A11I520Cfd
    End If
    If bContinue Then
      ' "-C" is appended, not assigned: with Cfd true the code is "FX" by now, so it becomes
      ' "FX-C".
      sLookupValue = "-C"
      sReturnCode &= sLookupValue
      AddHistoryLogEntryStandardValueRule(43390, sReturnCode, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddCharactersToExistingInstruction, BomHistoryTargets.ReturnCodeValue, "-C")
    End If

    oRule.SetMainProperties(61169, 0, 494, 0, 0, 0)
    ' Rule 61169 passes on either of two branches: Inswing with Polyflex Strip and A11I520Cf
    ' false, or Outswing with Polyflex Strip and A11I520Cfd false.
    bContinue = (CSRuleVariableValue(oRule, New RuleVariable("QV7_UnitType_SwingOrientationAnswer", RuleVariableTypes.UserVariable, winProps.QV7_UnitType_SwingOrientationAnswer, RuleSections.Condition, "Unit Type", "Swing Orientation")) = "Inswing" AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_Frame_PolyflexStripAnswer", RuleVariableTypes.UserVariable, winProps.QV8_Frame_PolyflexStripAnswer, RuleSections.Condition, "Frame", "Polyflex Strip")) = "Polyflex Strip"))
    If bContinue Then
      If winProps.CFNotSet_A11I520Cf Then
        winProps.CF_A11I520Cf = CustomCondition("A11I520Cf", New CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_A11I520Cf = False
      End If
      bContinue = Not winProps.CF_A11I520Cf
    End If
    ' The Outswing branch is tried whenever the Inswing branch fails, including the case where the
    ' answers matched but A11I520Cf was true.
    If Not bContinue Then
      bContinue = (CSRuleVariableValue(oRule, New RuleVariable("QV7_UnitType_SwingOrientationAnswer", RuleVariableTypes.UserVariable, winProps.QV7_UnitType_SwingOrientationAnswer, RuleSections.Condition, "Unit Type", "Swing Orientation")) = "Outswing" AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_Frame_PolyflexStripAnswer", RuleVariableTypes.UserVariable, winProps.QV8_Frame_PolyflexStripAnswer, RuleSections.Condition, "Frame", "Polyflex Strip")) = "Polyflex Strip"))
      If bContinue Then
        If winProps.CFNotSet_A11I520Cfd Then
          winProps.CF_A11I520Cfd = CustomCondition("A11I520Cfd", New CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_A11I520Cfd = False
        End If
        bContinue = Not winProps.CF_A11I520Cfd
      End If
    End If
    If bContinue Then
      ' Appended after any "-C"; for example, Inswing with Polyflex Strip, A11I520Cf false and
      ' A11I520Cfd true gives "FX", then "FX-C", then "FX-C+P".
      sLookupValue = "+P"
      sReturnCode &= sLookupValue
      AddHistoryLogEntryStandardValueRule(61169, sReturnCode, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddCharactersToExistingInstruction, BomHistoryTargets.ReturnCodeValue, "+P")
    End If

    ' The result can be empty when the lookup returned nothing and none of the replacing or
    ' appending rules fired.
    Return sReturnCode
  End Function
  'EndContinueCase

  'ContinueCase Case 499
  Private Function GetWindowInstructionValue_Case499(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

    Dim sReturnCode As String = String.Empty
    Dim oWindow As WeltaRia.AWindow = SourceWindow
    Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
    Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
    oWrapping = oWindow.ParentWrapping
    oGrilleApp = oWindow.Grilleapp
    Dim oRule As New BOMRule
    oRule.Window = oWindow
    oRule.Wrapping = oWrapping
    oRule.GrilleApp = oGrilleApp

    Dim oAttributes As BOMLookupRoutineAttributes

    Dim bContinue As Boolean
    ' The WNAIV499 info object is handed to the helper functions as well, so conditions cached
    ' here stay cached inside them.
    Dim winProps As New WindowInfo_WNAIV499(oWindow)
    oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

    ' Rule 80026 is skipped only when the moulding answer is "No Multipurpose Moulding" and
    ' A11I521Cfd is true, which is exactly when rule 80028 below runs; with the same answer both
    ' times, one of the two helpers runs on each call.
    oRule.SetMainProperties(80026, 0, 0, 0, 0, 0)
    bContinue = Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.UserVariable, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Condition, "Frame", "PVC Multipurpose moulding")) = "No Multipurpose Moulding")
    ' The custom condition is evaluated only for the "No Multipurpose Moulding" answer; for any
    ' other answer the rule passes without it.
    If Not bContinue Then
      If winProps.CFNotSet_A11I521Cfd Then
        winProps.CF_A11I521Cfd = CustomCondition("A11I521Cfd", New CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_A11I521Cfd = False
      End If
      bContinue = Not winProps.CF_A11I521Cfd
    End If
    If bContinue Then
      ' The running code goes in and the helper's result replaces it; the helper overwrites it
      ' with the Panel3Width value before doing any arithmetic.
      sReturnCode = GetWindowInstructionValue_Case499_R80026(AssemblyID, InstructionID, sReturnCode, oRule, winProps, oAttributes)
    End If

    ' Rule 80028 is the complement of 80026: it needs "No Multipurpose Moulding" and a true
    ' A11I521Cfd, reusing the value cached above when the answer matched there.
    oRule.SetMainProperties(80028, 0, 0, 0, 0, 0)
    bContinue = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.UserVariable, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Condition, "Frame", "PVC Multipurpose moulding")) = "No Multipurpose Moulding")
    If bContinue Then
      If winProps.CFNotSet_A11I521Cfd Then
        winProps.CF_A11I521Cfd = CustomCondition("A11I521Cfd", New CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_A11I521Cfd = False
      End If
      bContinue = winProps.CF_A11I521Cfd
    End If
    If bContinue Then
      ' The helper replaces the code with the Frame Head Stopper 3 Length value.
      sReturnCode = GetWindowInstructionValue_Case499_R80028(AssemblyID, InstructionID, sReturnCode, oRule, winProps, oAttributes)
    End If

    Return sReturnCode
  End Function
  'EndContinueCase

  'ContinueCase Case 80026, 80006, 80007, 80008, 80009
  Private Function GetWindowInstructionValue_Case499_R80026(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV499, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    ' Applies rules 80006 to 80009 in order: it starts from the Unit assembly's Panel3Width, then
    ' conditionally adds .125, adds 1.5 and subtracts .125, each step working on the result of the
    ' one before.
    Dim sValue As String = String.Empty

    ' Scratch values for the three arithmetic steps; nOut is refilled by FormatAsSingle from the
    ' current rc in each step, so nothing carries over except through rc.
    Dim nOut As Single = 0
    Dim nIn As Single = 0

    Dim bContinue As Boolean = True
    If bContinue Then
      sValue = GetOtherAssemblyInstructionValue(oAttributes, "Unit", "Panel3Width")
      ' The incoming rc is discarded here, so the caller's running code never affects this
      ' helper's result.
      rc = sValue
      AddHistoryLogEntryVirtualFunctionRule(80006, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReplaceValueInInstruction, BomHistoryTargets.ReturnCodeValue, "Get Other Assembly Instruction Value", "Unit", "Panel3Width")
    End If

    ' A11I521Cac, A11I521Csa and A11I521Csl are independent gates, so any combination of the three
    ' adjustments can apply.
    If winProps.CFNotSet_A11I521Cac Then
      winProps.CF_A11I521Cac = CustomCondition("A11I521Cac", New CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_A11I521Cac = False
    End If
    bContinue = winProps.CF_A11I521Cac

    If bContinue Then
      sValue = ".125"
      ' Arithmetic only happens when rc parses as a Single; for example, a Panel3Width of "30"
      ' becomes 30.125 and is written back through SingleToString.
      If FormatAsSingle(rc, nOut) Then
        If FormatAsSingle(sValue, nIn) Then
          nOut += nIn
          rc = SingleToString(nOut)
        Else
          ' If the constant itself failed to parse, rc is replaced by the constant text.
          rc = sValue
        End If
      Else
        ' A non-numeric rc that is not empty is left as it is; only an empty rc is turned into the
        ' m_sError message, formatted with the rule number and the verb "add to".
        If rc.Length = 0 Then
          rc = String.Format(m_sError, "80007", "add to")
        End If
      End If
      ' The history entry is written whether or not the addition took effect, and records whatever
      ' rc ended up as.
      AddHistoryLogEntryStandardValueRule(80007, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToInstructionValue, BomHistoryTargets.ReturnCodeValue, ".125")
    End If


    If winProps.CFNotSet_A11I521Csa Then
      winProps.CF_A11I521Csa = CustomCondition("A11I521Csa", New CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_A11I521Csa = False
    End If
    bContinue = winProps.CF_A11I521Csa

    If bContinue Then
      ' Stacks on the previous step: "30" with both additions becomes 30.125 and then 31.625.
      sValue = "1.5"
      If FormatAsSingle(rc, nOut) Then
        If FormatAsSingle(sValue, nIn) Then
          nOut += nIn
          rc = SingleToString(nOut)
        Else
          rc = sValue
        End If
      Else
        If rc.Length = 0 Then
          rc = String.Format(m_sError, "80008", "add to")
        End If
      End If
      AddHistoryLogEntryStandardValueRule(80008, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToInstructionValue, BomHistoryTargets.ReturnCodeValue, "1.5")
    End If


    If winProps.CFNotSet_A11I521Csl Then
      winProps.CF_A11I521Csl = CustomCondition("A11I521Csl", New CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_A11I521Csl = False
    End If
    bContinue = winProps.CF_A11I521Csl

    ' The subtraction needs A11I521Csl true and both hinge conditions false; each hinge condition
    ' is evaluated only when the check before it passed.
    If bContinue Then
      If winProps.CFNotSet_IsHingedOnLeftSL Then
        winProps.CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_IsHingedOnLeftSL = False
      End If
      bContinue = Not winProps.CF_IsHingedOnLeftSL
    End If

    If bContinue Then
      If winProps.CFNotSet_IsHingedOnRightSL Then
        winProps.CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_IsHingedOnRightSL = False
      End If
      bContinue = Not winProps.CF_IsHingedOnRightSL
    End If

    If bContinue Then
      sValue = ".125"
      ' Continuing the example, 31.625 minus .125 gives 31.5; from a plain "30" it would give
      ' 29.875.
      If FormatAsSingle(rc, nOut) Then
        If FormatAsSingle(sValue, nIn) Then
          nOut -= nIn
          rc = SingleToString(nOut)
        Else
          rc = sValue
        End If
      Else
        If rc.Length = 0 Then
          ' Same empty-value handling as the additions, but with rule 80009 and the verb "subtract
          ' from".
          rc = String.Format(m_sError, "80009", "subtract from")
        End If
      End If
      AddHistoryLogEntryStandardValueRule(80009, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SubtractFromInstructionValue, BomHistoryTargets.ReturnCodeValue, ".125")
    End If

    Return rc
  End Function
  'EndContinueCase

  'ContinueCase Case 80028, 80027
  Private Function GetWindowInstructionValue_Case499_R80028(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV499, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    ' Applies rules 80027 and 80028 by replacing the incoming code with the current assembly's
    ' Frame Head Stopper 3 Length value, with no further condition or arithmetic.
    Dim sValue As String = String.Empty

    Dim bContinue As Boolean = True

    If bContinue Then
      sValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Frame Head Stopper 3 Length")
      rc = sValue
      AddHistoryLogEntryVirtualFunctionRule(80027, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReplaceValueInInstruction, BomHistoryTargets.ReturnCodeValue, "Get Other Assembly Instruction Value", "Current Assembly", "Frame Head Stopper 3 Length")
    End If

    ' Whatever the other assembly reports is returned unchanged, including an empty string.
    Return rc
  End Function
  'EndContinueCase

  'ContinueCase Case 973
  Private Function GetWindowInstructionValue_Case973(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

    Dim sReturnCode As String = String.Empty
    Dim oWindow As WeltaRia.AWindow = SourceWindow
    Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
    Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
    oWrapping = oWindow.ParentWrapping
    oGrilleApp = oWindow.Grilleapp
    Dim oRule As New BOMRule
    oRule.Window = oWindow
    oRule.Wrapping = oWrapping
    oRule.GrilleApp = oGrilleApp

    Dim oAttributes As BOMLookupRoutineAttributes
    Dim sValue As String = String.Empty

    Dim nOut As Single = 0
    Dim nIn As Single = 0

    oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

    ' Case 973 has no WindowInfo and no conditions: with bContinue fixed at True, it takes
    ' Panel3Width from the Unit assembly and adds 0.25 on every call.
    Dim bContinue As Boolean = True
    If bContinue Then
      sValue = GetOtherAssemblyInstructionValue(oAttributes, "Unit", "Panel3Width")
      sReturnCode = sValue
      AddHistoryLogEntryVirtualFunctionRule(73868, sReturnCode, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReplaceValueInInstruction, BomHistoryTargets.ReturnCodeValue, "Get Other Assembly Instruction Value", "Unit", "Panel3Width")

      ' For example, a Panel3Width of "24" becomes 24.25; a non-numeric value that is not empty
      ' passes through untouched.
      sValue = "0.25"
      If FormatAsSingle(sReturnCode, nOut) Then
        If FormatAsSingle(sValue, nIn) Then
          nOut += nIn
          sReturnCode = SingleToString(nOut)
        Else
          sReturnCode = sValue
        End If
      Else
        ' An empty Panel3Width becomes the m_sError text for rule 73869 rather than 0.25.
        If sReturnCode.Length = 0 Then
          sReturnCode = String.Format(m_sError, "73869", "add to")
        End If
      End If
      ' Logged as a second history entry after the replacement logged under 73868, so both steps
      ' appear in the history.
      AddHistoryLogEntryStandardValueRule(73869, sReturnCode, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToInstructionValue, BomHistoryTargets.ReturnCodeValue, "0.25")
    End If

    Return sReturnCode
  End Function
  'EndContinueCase

  'ContinueCase Case 495
  Private Function GetWindowInstructionValue_Case495(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

    Dim sReturnCode As String = String.Empty
    Dim oWindow As WeltaRia.AWindow = SourceWindow
    Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
    Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
    oWrapping = oWindow.ParentWrapping
    oGrilleApp = oWindow.Grilleapp
    Dim oRule As New BOMRule
    oRule.Window = oWindow
    oRule.Wrapping = oWrapping
    oRule.GrilleApp = oGrilleApp

    Dim oAttributes As BOMLookupRoutineAttributes
    Dim sLookupValue As String = String.Empty
    Dim sValue As String = String.Empty

    Dim bContinue As Boolean
    ' Follows the same sequence as case 494, but with the 521 custom conditions and rule numbers
    ' 33046, 79979, 33044, 43392 and 61170.
    Dim winProps As New WindowInfo_WNAIV495(oWindow)
    oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

    ' As in case 494, the unconditional first rule sets the base code from table 321, keyed by the
    ' Weatherstrip answer.
    oRule.SetMainProperties(33046, 0, 495, 0, 0, 0)
    bContinue = True
    If bContinue Then
      oRule.SetLookupProperties(277, 321, "Frame Weatherstrip Code")

      sLookupValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.UserVariable, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Action, "Frame", "Weatherstrip"))
      sValue = DataAccess.LookupAttribute(sLookupValue, String.Empty, String.Empty, "321")
      sReturnCode = sValue
      AddHistoryLogEntryLookupTableRule(33046, sReturnCode, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReplaceValueInInstruction, BomHistoryTargets.ReturnCodeValue, "Frame Weatherstrip Code")
    End If

    oRule.SetMainProperties(79979, 0, 495, 0, 0, 0)
    ' Unlike case 494, the custom condition A11I521Cfx is checked before the Direct Set Sidelite
    ' answer, so it is evaluated and cached even when the answer does not match.
    If winProps.CFNotSet_A11I521Cfx Then
      winProps.CF_A11I521Cfx = CustomCondition("A11I521Cfx", New CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_A11I521Cfx = False
    End If
    bContinue = winProps.CF_A11I521Cfx
    If bContinue Then
      bContinue = (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.UserVariable, winProps.QV4_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Condition, "Unit Type", "Direct Set Sidelite Options")) = "PVC Direct Set")
    End If
    If bContinue Then
      ' "COMP" additionally needs A11I517C3 to be true, a third gate that case 494 does not have.
      If winProps.CFNotSet_A11I517C3 Then
        winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_A11I517C3 = False
      End If
      bContinue = winProps.CF_A11I517C3
    End If
    If bContinue Then
      sLookupValue = "COMP"
      sReturnCode = sLookupValue
      AddHistoryLogEntryStandardValueRule(79979, sReturnCode, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReplaceValueInInstruction, BomHistoryTargets.ReturnCodeValue, "COMP")
    End If

    ' Reached on every call, leaving A11I521Cfd cached; when it is true, "FX" overwrites any
    ' lookup or "COMP" value set above.
    If winProps.CFNotSet_A11I521Cfd Then
      winProps.CF_A11I521Cfd = CustomCondition("A11I521Cfd", New CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_A11I521Cfd = False
    End If
    bContinue = winProps.CF_A11I521Cfd
    If bContinue Then
      sLookupValue = "FX"
      sReturnCode = sLookupValue
      AddHistoryLogEntryStandardValueRule(33044, sReturnCode, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ReplaceValueInInstruction, BomHistoryTargets.ReturnCodeValue, "FX")
    End If

    oRule.SetMainProperties(43392, 0, 495, 0, 0, 0)
    ' Same Wood and "No Door Stopper" test as case 494; A11I521Cfd is already cached at this
    ' point.
    bContinue = (CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_ExteriorFrameMaterialAnswer", RuleVariableTypes.UserVariable, winProps.QV5_Frame_ExteriorFrameMaterialAnswer, RuleSections.Condition, "Frame", "Exterior Frame Material")) = "Wood" AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.UserVariable, winProps.QV6_Frame_PVCMultipurposemouldingAnswer, RuleSections.Condition, "Frame", "PVC Multipurpose moulding")) = "No Door Stopper"))
    If bContinue Then
      If winProps.CFNotSet_A11I521Cfd Then
        winProps.CF_A11I521Cfd = CustomCondition("A11I521Cfd", New CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_A11I521Cfd = False
      End If
      bContinue = winProps.CF_A11I521Cfd
    End If
    If bContinue Then
      sLookupValue = "-C"
      ' Appended, so an "FX" code becomes "FX-C".
      sReturnCode &= sLookupValue
      AddHistoryLogEntryStandardValueRule(43392, sReturnCode, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddCharactersToExistingInstruction, BomHistoryTargets.ReturnCodeValue, "-C")
    End If

    oRule.SetMainProperties(61170, 0, 495, 0, 0, 0)
    ' Two alternatives as in case 494: Inswing with Polyflex Strip and A11I521Cf false, or else
    ' Outswing with Polyflex Strip and A11I521Cfd false.
    bContinue = (CSRuleVariableValue(oRule, New RuleVariable("QV7_UnitType_SwingOrientationAnswer", RuleVariableTypes.UserVariable, winProps.QV7_UnitType_SwingOrientationAnswer, RuleSections.Condition, "Unit Type", "Swing Orientation")) = "Inswing" AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_Frame_PolyflexStripAnswer", RuleVariableTypes.UserVariable, winProps.QV8_Frame_PolyflexStripAnswer, RuleSections.Condition, "Frame", "Polyflex Strip")) = "Polyflex Strip"))
    If bContinue Then
      If winProps.CFNotSet_A11I521Cf Then
        winProps.CF_A11I521Cf = CustomCondition("A11I521Cf", New CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_A11I521Cf = False
      End If
      bContinue = Not winProps.CF_A11I521Cf
    End If
    If Not bContinue Then
      bContinue = (CSRuleVariableValue(oRule, New RuleVariable("QV7_UnitType_SwingOrientationAnswer", RuleVariableTypes.UserVariable, winProps.QV7_UnitType_SwingOrientationAnswer, RuleSections.Condition, "Unit Type", "Swing Orientation")) = "Outswing" AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_Frame_PolyflexStripAnswer", RuleVariableTypes.UserVariable, winProps.QV8_Frame_PolyflexStripAnswer, RuleSections.Condition, "Frame", "Polyflex Strip")) = "Polyflex Strip"))
      If bContinue Then
        If winProps.CFNotSet_A11I521Cfd Then
          winProps.CF_A11I521Cfd = CustomCondition("A11I521Cfd", New CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_A11I521Cfd = False
        End If
        bContinue = Not winProps.CF_A11I521Cfd
      End If
    End If
    If bContinue Then
      sLookupValue = "+P"
      ' "+P" goes after any "-C", giving for example "FX-C+P".
      sReturnCode &= sLookupValue
      AddHistoryLogEntryStandardValueRule(61170, sReturnCode, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddCharactersToExistingInstruction, BomHistoryTargets.ReturnCodeValue, "+P")
    End If

    Return sReturnCode
  End Function
  'EndContinueCase

  'ContinueCase Case 500
  Private Function GetWindowInstructionValue_Case500(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

    Dim sReturnCode As String = String.Empty
    Dim oWindow As WeltaRia.AWindow = SourceWindow
    Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
    Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
    oWrapping = oWindow.ParentWrapping
    oGrilleApp = oWindow.Grilleapp
    Dim oRule As New BOMRule
    oRule.Window = oWindow
    oRule.Wrapping = oWrapping
    oRule.GrilleApp = oGrilleApp

    Dim oAttributes As BOMLookupRoutineAttributes

    Dim bContinue As Boolean
    ' Follows the same pattern as case 499, using the A11I522Cfd custom condition and rules 80029
    ' and 80031.
    Dim winProps As New WindowInfo_WNAIV500(oWindow)
    oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

    ' Skipped only for "No Multipurpose Moulding" with A11I522Cfd true, the exact case in which
    ' rule 80031 below runs, so with the same answer both times one of the two helpers runs.
    oRule.SetMainProperties(80029, 0, 0, 0, 0, 0)
    bContinue = Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.UserVariable, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Condition, "Frame", "PVC Multipurpose moulding")) = "No Multipurpose Moulding")
    If Not bContinue Then
      If winProps.CFNotSet_A11I522Cfd Then
        winProps.CF_A11I522Cfd = CustomCondition("A11I522Cfd", New CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_A11I522Cfd = False
      End If
      bContinue = Not winProps.CF_A11I522Cfd
    End If
    If bContinue Then
      ' The running code is passed in and replaced by whatever the helper returns.
      sReturnCode = GetWindowInstructionValue_Case500_R80029(AssemblyID, InstructionID, sReturnCode, oRule, winProps, oAttributes)
    End If

    oRule.SetMainProperties(80031, 0, 0, 0, 0, 0)
    bContinue = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.UserVariable, winProps.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Condition, "Frame", "PVC Multipurpose moulding")) = "No Multipurpose Moulding")
    If bContinue Then
      If winProps.CFNotSet_A11I522Cfd Then
        winProps.CF_A11I522Cfd = CustomCondition("A11I522Cfd", New CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_A11I522Cfd = False
      End If
      bContinue = winProps.CF_A11I522Cfd
    End If
    If bContinue Then
      ' Reuses the A11I522Cfd value cached above when the answer matched there.
      sReturnCode = GetWindowInstructionValue_Case500_R80031(AssemblyID, InstructionID, sReturnCode, oRule, winProps, oAttributes)
    End If

    ' The code is still empty here only if neither helper ran or the chosen helper returned an
    ' empty string.
    Return sReturnCode
  End Function
  'EndContinueCase

#End Region
End Class
