Imports PK40_591.WeltaRia.PKLibrary
Imports System.Windows.Forms
Imports System.Data.OleDb
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

  Private Function GetWindowPartValue_Case141_R79956(ByVal AssemblyID As System.Int32, ByVal PartID As System.Int32, ByVal rc As System.String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPV141, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim sFixed_Value As String = String.Empty
    Dim Dividend As Single = 0
    Dim Divisor As Single = 0
    Dim bConditionPassed As Boolean

    If True Then 'OK
      sFixed_Value = CustomBOMValue("GetOverallWidth", New CustomBOMValueParam(oAttributes)) '********* modify rule 
      rc = sFixed_Value
      AddHistoryLogEntryCustomFunctionRule(79955, rc, AssemblyID, -1, PartID, -1, (NonCS_BillOfMaterials.BomHistoryActions.Assignment), (NonCS_BillOfMaterials.BomHistoryTargets.PartValue), "GetOverallWidth")
    End If


    oRule.SetMainProperties(79957, 0, 0, 141, 0, 0)
    bConditionPassed = Not (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.QuestionValue, winProps.QV3_Frame_BrickmouldorNailFinAnswer, RuleSections.None, "Frame", "Brickmould or Nail Fin")) = "None")
    If bConditionPassed Then
      bConditionPassed = Not (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.QuestionValue, winProps.QV3_Frame_BrickmouldorNailFinAnswer, RuleSections.None, "Frame", "Brickmould or Nail Fin")) = "Nail Fin Only")
    End If
    If bConditionPassed Then
      sFixed_Value = GetWindowQuestionCurrentFloatValue(oAttributes, "Frame", "Brickmould Width (tip to tip)") '********* modify rule 
      rc = sFixed_Value
      AddHistoryLogEntryVirtualFunctionRule(79957, rc, AssemblyID, -1, PartID, -1, (NonCS_BillOfMaterials.BomHistoryActions.Assignment), (NonCS_BillOfMaterials.BomHistoryTargets.PartValue), "Get Question Float Value (Window)", "Frame", "Brickmould Width (tip to tip)")
    End If


    oRule.SetMainProperties(79958, 0, 0, 141, 0, 0)
    bConditionPassed = (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_SillHornLengthAnswer", RuleVariableTypes.QuestionValue, winProps.QV4_Frame_SillHornLengthAnswer, RuleSections.None, "Frame", "Sill Horn Length")) = "Custom")
    If bConditionPassed Then
      sFixed_Value = GetWindowQuestionCurrentFloatValue(oAttributes, "Frame", "Sill w/Horn Length (tip to tip)") '********* modify rule 
      rc = sFixed_Value
      AddHistoryLogEntryVirtualFunctionRule(79958, rc, AssemblyID, -1, PartID, -1, (NonCS_BillOfMaterials.BomHistoryActions.Assignment), (NonCS_BillOfMaterials.BomHistoryTargets.PartValue), "Get Question Float Value (Window)", "Frame", "Sill w/Horn Length (tip to tip)")
    End If
    If True Then
      sFixed_Value = "162"
      If FormatAsSingle(rc, Dividend) Then
        If FormatAsSingle(sFixed_Value, Divisor) Then
          Dividend = Dividend / Divisor
          rc = SingleToString(Dividend)
        Else
          rc = sFixed_Value
        End If
      ElseIf (rc.Length = 0) Then
        rc = String.Format(m_sError, "79959", "divide by")
      End If
      AddHistoryLogEntryStandardValueRule(79959, rc, AssemblyID, -1, PartID, -1, (NonCS_BillOfMaterials.BomHistoryActions.Divide), (NonCS_BillOfMaterials.BomHistoryTargets.PartValue), "162")

      sFixed_Value = "1.1"
      If FormatAsSingle(rc, Dividend) Then
        If FormatAsSingle(sFixed_Value, Divisor) Then
          Dividend = Dividend * Divisor
          Dividend = Round(Dividend, 0.01!, RoundingDirections.Up)
          rc = SingleToString(Dividend)
        Else
          rc = sFixed_Value
        End If
      ElseIf (rc.Length = 0) Then
        rc = String.Format(m_sError, "79960", "multiply by")
      End If
      AddHistoryLogEntryStandardValueRule(79960, rc, AssemblyID, -1, PartID, -1, (NonCS_BillOfMaterials.BomHistoryActions.Multiply), (NonCS_BillOfMaterials.BomHistoryTargets.PartValue), "1.1")
    End If


    Return rc
  End Function

  Private Function GetWindowPartValue_Case141_R79965(ByVal AssemblyID As System.Int32, ByVal PartID As System.Int32, ByVal rc As System.String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPV141, ByVal oAttributes As BOMLookupRoutineAttributes) As String

    oRule.SetMainProperties(79966, 0, 0, 0, 0, 0)
    Dim bConditionPassed As Boolean = Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.QuestionValue, winProps.QV2_Frame_SillTypeAnswer, RuleSections.None, "Frame", "Sill Type")) = "Low Profile Sill")
    If bConditionPassed Then
      rc = GetWindowPartValue_Case141_R79966(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If


    oRule.SetMainProperties(79971, 0, 0, 0, 0, 0)
    bConditionPassed = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.QuestionValue, winProps.QV2_Frame_SillTypeAnswer, RuleSections.None, "Frame", "Sill Type")) = "Low Profile Sill")
    If bConditionPassed Then
      rc = GetWindowPartValue_Case141_R79971(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If


    Return rc
  End Function

  Private Function GetWindowPartValue_Case141_R79966(ByVal AssemblyID As System.Int32, ByVal PartID As System.Int32, ByVal rc As System.String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPV141, ByVal oAttributes As BOMLookupRoutineAttributes) As String

    oRule.SetMainProperties(79968, 0, 0, 0, 0, 0)
    Dim bConditionPassed As Boolean = (CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_SillDepthAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_Frame_SillDepthAnswer, RuleSections.None, "Frame", "Sill Depth")) = "6 1/16"" (w/ 1 1/2 Extended Sill)")
    If Not bConditionPassed Then
      bConditionPassed = (CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_SillDepthAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_Frame_SillDepthAnswer, RuleSections.None, "Frame", "Sill Depth")) = "7"" (w/ 1 1/2"" Extended Sill)")
    End If
    If Not bConditionPassed Then
      bConditionPassed = (CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_SillDepthAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_Frame_SillDepthAnswer, RuleSections.None, "Frame", "Sill Depth")) = "8 1/16"" (w/ 1 1/2"" Extended Sill)")
    End If
    If Not bConditionPassed Then
      bConditionPassed = (CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_SillDepthAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_Frame_SillDepthAnswer, RuleSections.None, "Frame", "Sill Depth")) = "8 3/4"" (w/ 1 1/2"" Extended Sill)")
    End If
    If bConditionPassed Then
      rc = GetWindowPartValue_Case141_R79968(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If


    Return rc
  End Function

  Private Function GetWindowPartValue_Case141_R79968(ByVal AssemblyID As System.Int32, ByVal PartID As System.Int32, ByVal rc As System.String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPV141, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim sFixed_Value As String = String.Empty
    Dim Dividend As Single = 0
    Dim Divisor As Single = 0
    Dim bConditionPassed As Boolean

    oRule.SetMainProperties(79964, 0, 0, 141, 0, 0)
    bConditionPassed = (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_SillHornLengthAnswer", RuleVariableTypes.QuestionValue, winProps.QV4_Frame_SillHornLengthAnswer, RuleSections.None, "Frame", "Sill Horn Length")) = "Flush with Jamb")
    If bConditionPassed Then
      sFixed_Value = GetWindowsetDimensionValue(oAttributes, "Overall Frame Width") '********* modify rule 
      rc = sFixed_Value
      AddHistoryLogEntryVirtualFunctionRule(79964, rc, AssemblyID, -1, PartID, -1, (NonCS_BillOfMaterials.BomHistoryActions.Assignment), (NonCS_BillOfMaterials.BomHistoryTargets.PartValue), "Get Dimension Value (Windowset)", "Overall Frame Width")
    End If


    oRule.SetMainProperties(80726, 0, 0, 141, 0, 0)
    bConditionPassed = (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_SillHornLengthAnswer", RuleVariableTypes.QuestionValue, winProps.QV4_Frame_SillHornLengthAnswer, RuleSections.None, "Frame", "Sill Horn Length")) = "Custom")
    If bConditionPassed Then
      sFixed_Value = GetWindowQuestionCurrentFloatValue(oAttributes, "Frame", "Sill w/Horn Length (tip to tip)") '********* modify rule 
      rc = sFixed_Value
      AddHistoryLogEntryVirtualFunctionRule(80726, rc, AssemblyID, -1, PartID, -1, (NonCS_BillOfMaterials.BomHistoryActions.Assignment), (NonCS_BillOfMaterials.BomHistoryTargets.PartValue), "Get Question Float Value (Window)", "Frame", "Sill w/Horn Length (tip to tip)")
    End If
    If True Then
      sFixed_Value = "1.1"
      If FormatAsSingle(rc, Dividend) Then
        If FormatAsSingle(sFixed_Value, Divisor) Then
          Dividend = Dividend * Divisor
          rc = SingleToString(Dividend)
        Else
          rc = sFixed_Value
        End If
      ElseIf (rc.Length = 0) Then
        rc = String.Format(m_sError, "79969", "multiply by")
      End If
      AddHistoryLogEntryStandardValueRule(79969, rc, AssemblyID, -1, PartID, -1, (NonCS_BillOfMaterials.BomHistoryActions.Multiply), (NonCS_BillOfMaterials.BomHistoryTargets.PartValue), "1.1")

      sFixed_Value = "153"
      If FormatAsSingle(rc, Dividend) Then
        If FormatAsSingle(sFixed_Value, Divisor) Then
          Dividend = Dividend / Divisor
          rc = SingleToString(Dividend)
        Else
          rc = sFixed_Value
        End If
      ElseIf (rc.Length = 0) Then
        rc = String.Format(m_sError, "79967", "divide by")
      End If
      AddHistoryLogEntryStandardValueRule(79967, rc, AssemblyID, -1, PartID, -1, (NonCS_BillOfMaterials.BomHistoryActions.Divide), (NonCS_BillOfMaterials.BomHistoryTargets.PartValue), "153")
    End If


    Return rc
  End Function

  Private Function GetWindowPartValue_Case141_R79971(ByVal AssemblyID As System.Int32, ByVal PartID As System.Int32, ByVal rc As System.String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPV141, ByVal oAttributes As BOMLookupRoutineAttributes) As String

    oRule.SetMainProperties(79972, 0, 0, 0, 0, 0)
    Dim bConditionPassed As Boolean = (CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_SillDepthAnswer", RuleVariableTypes.QuestionValue, winProps.QV5_Frame_SillDepthAnswer, RuleSections.None, "Frame", "Sill Depth")) = "8 1/16"" (w/ 3 1/2"" Extended Sill)")
    If bConditionPassed Then
      rc = GetWindowPartValue_Case141_R79972(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If


    Return rc
  End Function

  Private Function GetWindowPartValue_Case141_R79972(ByVal AssemblyID As System.Int32, ByVal PartID As System.Int32, ByVal rc As System.String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPV141, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim sFixed_Value As String = String.Empty
    Dim Dividend As Single = 0
    Dim Divisor As Single = 0
    Dim bConditionPassed As Boolean

    oRule.SetMainProperties(79970, 0, 0, 141, 0, 0)
    bConditionPassed = (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_SillHornLengthAnswer", RuleVariableTypes.QuestionValue, winProps.QV4_Frame_SillHornLengthAnswer, RuleSections.None, "Frame", "Sill Horn Length")) = "Flush with Jamb")
    If bConditionPassed Then
      sFixed_Value = GetWindowsetDimensionValue(oAttributes, "Overall Frame Width") '********* modify rule 
      rc = sFixed_Value
      AddHistoryLogEntryVirtualFunctionRule(79970, rc, AssemblyID, -1, PartID, -1, (NonCS_BillOfMaterials.BomHistoryActions.Assignment), (NonCS_BillOfMaterials.BomHistoryTargets.PartValue), "Get Dimension Value (Windowset)", "Overall Frame Width")
    End If


    oRule.SetMainProperties(80727, 0, 0, 141, 0, 0)
    bConditionPassed = (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_SillHornLengthAnswer", RuleVariableTypes.QuestionValue, winProps.QV4_Frame_SillHornLengthAnswer, RuleSections.None, "Frame", "Sill Horn Length")) = "Custom")
    If bConditionPassed Then
      sFixed_Value = GetWindowQuestionCurrentFloatValue(oAttributes, "Frame", "Sill w/Horn Length (tip to tip)") '********* modify rule 
      rc = sFixed_Value
      AddHistoryLogEntryVirtualFunctionRule(80727, rc, AssemblyID, -1, PartID, -1, (NonCS_BillOfMaterials.BomHistoryActions.Assignment), (NonCS_BillOfMaterials.BomHistoryTargets.PartValue), "Get Question Float Value (Window)", "Frame", "Sill w/Horn Length (tip to tip)")
    End If
    If True Then
      sFixed_Value = "1.1"
      If FormatAsSingle(rc, Dividend) Then
        If FormatAsSingle(sFixed_Value, Divisor) Then
          Dividend = Dividend * Divisor
          rc = SingleToString(Dividend)
        Else
          rc = sFixed_Value
        End If
      ElseIf (rc.Length = 0) Then
        rc = String.Format(m_sError, "79973", "multiply by")
      End If
      AddHistoryLogEntryStandardValueRule(79973, rc, AssemblyID, -1, PartID, -1, (NonCS_BillOfMaterials.BomHistoryActions.Multiply), (NonCS_BillOfMaterials.BomHistoryTargets.PartValue), "1.1")

      sFixed_Value = "153"
      If FormatAsSingle(rc, Dividend) Then
        If FormatAsSingle(sFixed_Value, Divisor) Then
          Dividend = Dividend / Divisor
          rc = SingleToString(Dividend)
        Else
          rc = sFixed_Value
        End If
      ElseIf (rc.Length = 0) Then
        rc = String.Format(m_sError, "79974", "divide by")
      End If
      AddHistoryLogEntryStandardValueRule(79974, rc, AssemblyID, -1, PartID, -1, (NonCS_BillOfMaterials.BomHistoryActions.Divide), (NonCS_BillOfMaterials.BomHistoryTargets.PartValue), "153")
    End If


    Return rc
  End Function

  Private Function GetWindowPartValue_Case95(ByVal SourceWindow As AWindow, _
   ByVal AssemblyID As Int32, ByVal PartID As Int32) As String

    Dim rc As String = String.Empty
    Dim oWindow As AWindow = SourceWindow
    Dim oWrapping As MIREVELWrapping = Nothing
    Dim oGrilleapp As AGrilleApp = Nothing
    oWrapping = oWindow.ParentWrapping
    oGrilleapp = oWindow.Grilleapp
    Dim oRule As New NonCS_BillOfMaterials.BOMRule
    oRule.Window = oWindow
    oRule.Wrapping = oWrapping
    oRule.GrilleApp = oGrilleapp
    Dim bConditionPassed As Boolean
    Dim winProps As New WindowInfo_WNPV95(oWindow)
    Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
    bConditionPassed = (winProps.DV1_FrameWidthValue <= 70.5!)
    If bConditionPassed Then
      rc = GetWindowPartValue_Case95_R90317(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If
    bConditionPassed = (winProps.DV1_FrameWidthValue > 70.5!)
    If bConditionPassed Then
      rc = GetWindowPartValue_Case95_R90318(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If

    Return rc
  End Function

  Private Function GetWindowPartValue_Case95_R90317(ByVal AssemblyID As System.Int32, ByVal PartID As System.Int32, ByVal rc As System.String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPV95, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim sFixed_Value As String = String.Empty
    If True Then 'OK
      sFixed_Value = "1"
      rc = sFixed_Value
      AddHistoryLogEntryStandardValueRule(14175, rc, AssemblyID, -1, PartID, -1, (NonCS_BillOfMaterials.BomHistoryActions.Assignment), (NonCS_BillOfMaterials.BomHistoryTargets.PartValue), "1")
    End If
    Return rc
  End Function

  Private Function GetWindowPartValue_Case95_R90318(ByVal AssemblyID As System.Int32, ByVal PartID As System.Int32, ByVal rc As System.String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPV95, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim sFixed_Value As String = String.Empty
    Dim Dividend As Single = 0
    Dim Divisor As Single = 0
    If True Then 'OK
      sFixed_Value = GetWindowDimensionValue(oAttributes, "Frame Width") '********* modify rule 
      rc = sFixed_Value
      AddHistoryLogEntryVirtualFunctionRule(90319, rc, AssemblyID, -1, PartID, -1, (NonCS_BillOfMaterials.BomHistoryActions.Assignment), (NonCS_BillOfMaterials.BomHistoryTargets.PartValue), "Get Dimension Value (Window)", "Frame Width")

      sFixed_Value = "72.875"
      If FormatAsSingle(rc, Dividend) Then
        If FormatAsSingle(sFixed_Value, Divisor) Then
          Dividend = Dividend / Divisor
          rc = SingleToString(Dividend)
        Else
          rc = sFixed_Value
        End If
      ElseIf (rc.Length = 0) Then
        rc = String.Format(m_sError, "90320", "divide by")
      End If
      AddHistoryLogEntryStandardValueRule(90320, rc, AssemblyID, -1, PartID, -1, (NonCS_BillOfMaterials.BomHistoryActions.Divide), (NonCS_BillOfMaterials.BomHistoryTargets.PartValue), "72.875")

      sFixed_Value = "1.1"
      If FormatAsSingle(rc, Dividend) Then
        If FormatAsSingle(sFixed_Value, Divisor) Then
          Dividend = Dividend * Divisor
          rc = SingleToString(Dividend)
        Else
          rc = sFixed_Value
        End If
      ElseIf (rc.Length = 0) Then
        rc = String.Format(m_sError, "90321", "multiply by")
      End If
      AddHistoryLogEntryStandardValueRule(90321, rc, AssemblyID, -1, PartID, -1, (NonCS_BillOfMaterials.BomHistoryActions.Multiply), (NonCS_BillOfMaterials.BomHistoryTargets.PartValue), "1.1")
    End If
    Return rc
  End Function

  Private Function GetWindowPartValue_Case96(ByVal SourceWindow As AWindow, _
   ByVal AssemblyID As Int32, ByVal PartID As Int32) As String

    Dim rc As String = String.Empty
    Dim oWindow As AWindow = SourceWindow
    Dim oWrapping As MIREVELWrapping = Nothing
    Dim oGrilleapp As AGrilleApp = Nothing
    oWrapping = oWindow.ParentWrapping
    oGrilleapp = oWindow.Grilleapp
    Dim oRule As New NonCS_BillOfMaterials.BOMRule
    oRule.Window = oWindow
    oRule.Wrapping = oWrapping
    oRule.GrilleApp = oGrilleapp
    Dim sFixed_Value As String = String.Empty
    If True Then 'OK
      sFixed_Value = "1"
      rc = sFixed_Value
      AddHistoryLogEntryStandardValueRule(50965, rc, AssemblyID, -1, PartID, -1, (NonCS_BillOfMaterials.BomHistoryActions.Assignment), (NonCS_BillOfMaterials.BomHistoryTargets.PartValue), "1")
    End If
    Return rc
  End Function
  Private Function GetWindowPartValue_Case100(ByVal SourceWindow As AWindow, _
   ByVal AssemblyID As Int32, ByVal PartID As Int32) As String

    Dim rc As String = String.Empty
    Dim oWindow As AWindow = SourceWindow
    Dim oWrapping As MIREVELWrapping = Nothing
    Dim oGrilleapp As AGrilleApp = Nothing
    oWrapping = oWindow.ParentWrapping
    oGrilleapp = oWindow.Grilleapp
    Dim oRule As New NonCS_BillOfMaterials.BOMRule
    oRule.Window = oWindow
    oRule.Wrapping = oWrapping
    oRule.GrilleApp = oGrilleapp
    Dim sFixed_Value As String = String.Empty
    Dim bConditionPassed As Boolean
    Dim winProps As New WindowInfo_WNPV100(oWindow)

    If True Then 'OK
      sFixed_Value = "3"
      rc = sFixed_Value
      AddHistoryLogEntryStandardValueRule(50322, rc, AssemblyID, -1, PartID, -1, (NonCS_BillOfMaterials.BomHistoryActions.Assignment), (NonCS_BillOfMaterials.BomHistoryTargets.PartValue), "3")
    End If
    bConditionPassed = (winProps.DV1_CallHeightValue > 87.625!)
    If bConditionPassed Then 'OK
      sFixed_Value = "4"
      rc = sFixed_Value
      AddHistoryLogEntryStandardValueRule(50323, rc, AssemblyID, -1, PartID, -1, (NonCS_BillOfMaterials.BomHistoryActions.Assignment), (NonCS_BillOfMaterials.BomHistoryTargets.PartValue), "4")
    End If
    Return rc
  End Function

  Private Function GetWindowPartValue_Case108(ByVal SourceWindow As AWindow, _
   ByVal AssemblyID As Int32, ByVal PartID As Int32) As String

    Dim rc As String = String.Empty
    Dim oWindow As AWindow = SourceWindow
    Dim oWrapping As MIREVELWrapping = Nothing
    Dim oGrilleapp As AGrilleApp = Nothing
    oWrapping = oWindow.ParentWrapping
    oGrilleapp = oWindow.Grilleapp
    Dim oRule As New NonCS_BillOfMaterials.BOMRule
    oRule.Window = oWindow
    oRule.Wrapping = oWrapping
    oRule.GrilleApp = oGrilleapp
    Dim sFixed_Value As String = String.Empty
    If True Then 'OK
      sFixed_Value = "1"
      rc = sFixed_Value
      AddHistoryLogEntryStandardValueRule(14139, rc, AssemblyID, -1, PartID, -1, (NonCS_BillOfMaterials.BomHistoryActions.Assignment), (NonCS_BillOfMaterials.BomHistoryTargets.PartValue), "1")
    End If
    Return rc
  End Function

  Private Function GetWindowPartValue_Case109(ByVal SourceWindow As AWindow, _
   ByVal AssemblyID As Int32, ByVal PartID As Int32) As String

    Dim rc As String = String.Empty
    Dim oWindow As AWindow = SourceWindow
    Dim oWrapping As MIREVELWrapping = Nothing
    Dim oGrilleapp As AGrilleApp = Nothing
    oWrapping = oWindow.ParentWrapping
    oGrilleapp = oWindow.Grilleapp
    Dim oRule As New NonCS_BillOfMaterials.BOMRule
    oRule.Window = oWindow
    oRule.Wrapping = oWrapping
    oRule.GrilleApp = oGrilleapp
    Dim bConditionPassed As Boolean
    Dim winProps As New WindowInfo_WNPV109(oWindow)
    Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
    bConditionPassed = (winProps.DV1_FrameHeightValue <= 79.5!)
    If bConditionPassed Then
      rc = GetWindowPartValue_Case109_R90307(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If
    bConditionPassed = (winProps.DV1_FrameHeightValue > 79.5!)
    If bConditionPassed Then
      rc = GetWindowPartValue_Case109_R90308(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
    End If

    Return rc
  End Function

  Private Function GetWindowPartValue_Case109_R90307(ByVal AssemblyID As System.Int32, ByVal PartID As System.Int32, ByVal rc As System.String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPV109, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim sFixed_Value As String = String.Empty
    If True Then 'OK
      sFixed_Value = "1"
      rc = sFixed_Value
      AddHistoryLogEntryStandardValueRule(14171, rc, AssemblyID, -1, PartID, -1, (NonCS_BillOfMaterials.BomHistoryActions.Assignment), (NonCS_BillOfMaterials.BomHistoryTargets.PartValue), "1")
    End If
    Return rc
  End Function

  Private Function GetWindowPartValue_Case109_R90308(ByVal AssemblyID As System.Int32, ByVal PartID As System.Int32, ByVal rc As System.String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPV109, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim sFixed_Value As String = String.Empty
    Dim Dividend As Single = 0
    Dim Divisor As Single = 0
    If True Then 'OK
      sFixed_Value = GetWindowDimensionValue(oAttributes, "Frame Height") '********* modify rule 
      rc = sFixed_Value
      AddHistoryLogEntryVirtualFunctionRule(90309, rc, AssemblyID, -1, PartID, -1, (NonCS_BillOfMaterials.BomHistoryActions.Assignment), (NonCS_BillOfMaterials.BomHistoryTargets.PartValue), "Get Dimension Value (Window)", "Frame Height")

      sFixed_Value = "79.375"
      If FormatAsSingle(rc, Dividend) Then
        If FormatAsSingle(sFixed_Value, Divisor) Then
          Dividend = Dividend / Divisor
          rc = SingleToString(Dividend)
        Else
          rc = sFixed_Value
        End If
      ElseIf (rc.Length = 0) Then
        rc = String.Format(m_sError, "90310", "divide by")
      End If
      AddHistoryLogEntryStandardValueRule(90310, rc, AssemblyID, -1, PartID, -1, (NonCS_BillOfMaterials.BomHistoryActions.Divide), (NonCS_BillOfMaterials.BomHistoryTargets.PartValue), "79.375")

      sFixed_Value = "1.1"
      If FormatAsSingle(rc, Dividend) Then
        If FormatAsSingle(sFixed_Value, Divisor) Then
          Dividend = Dividend * Divisor
          rc = SingleToString(Dividend)
        Else
          rc = sFixed_Value
        End If
      ElseIf (rc.Length = 0) Then
        rc = String.Format(m_sError, "90311", "multiply by")
      End If
      AddHistoryLogEntryStandardValueRule(90311, rc, AssemblyID, -1, PartID, -1, (NonCS_BillOfMaterials.BomHistoryActions.Multiply), (NonCS_BillOfMaterials.BomHistoryTargets.PartValue), "1.1")
    End If
    Return rc
  End Function

End Class
