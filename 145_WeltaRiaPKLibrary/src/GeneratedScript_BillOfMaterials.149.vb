Option Strict Off
Option Explicit On

Imports ZALDETIA.Utilities.StringManipulation
Imports ZALDETIA.Utilities.ErrorLogging
Imports ZALDETIA.Utilities.ConfigFile
Imports WeltaRia

Imports ZALDETIA.Utilities.RegularExpressions

Partial Public Class GeneratedScript_BillOfMaterials
Inherits NonCS_BillOfMaterials

#Region " AUTO-GENERATED: CASE SCRIPTS INDEXED BY CASE ID "


  ''' <summary>
  ''' Builds one cut dimension as text. It starts from the window's Frame Height and then runs every
  ''' step below in order. A later Set step replaces whatever the earlier steps built, so for some
  ''' assemblies the last matching step decides the result.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case427(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

    Dim sSheetValue As String = String.Empty

    Dim Height As Single = 0
    Dim Subtrahend As Single = 0
    Dim CurrentWindow As AWindow = SourceWindow
    Dim CurrentWrapping As WeltaRia.MIREVELWrapping = Nothing
    Dim CurrentGrilleApp As WeltaRia.AGrilleApp = Nothing
    CurrentWrapping = CurrentWindow.ParentWrapping
    CurrentGrilleApp = CurrentWindow.Grilleapp
    ' The rule carries the window, its parent wrapping and its grille app. Each
    ' CSRuleVariableValue call below reads its answer through it.
    Dim rule As New BOMRule
    rule.Window = CurrentWindow
    rule.Wrapping = CurrentWrapping
    rule.GrilleApp = CurrentGrilleApp

    Dim varValue As String = String.Empty
    Height = 0
    Subtrahend = 0


    ' The With block gives the conditions access to the QV answer properties of this window's info
    ' object.
    With New WindowInfo_WNAIV427(CurrentWindow)
      ' MODEL: Spacer 1 uses WNAIV427 
      ' MODEL: Spacer 2 uses WNAIV427 
      ' MODEL: Spacer 3 uses WNAIV427 
      Dim lookup As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
      ' This step always runs, so every assembly starts from Frame Height.
      If True Then
        ' MODEL: Spacer 5 uses WNAIV427 
        varValue = GetWindowDimensionValue(lookup, "Frame Height")
        ' MODEL: Spacer 6 uses WNAIV427 
        ' MODEL: Spacer 7 uses WNAIV427 
        ' MODEL: Spacer 8 uses WNAIV427 
        sSheetValue = varValue

        AddHistoryLogEntryVirtualFunctionRule(24844, sSheetValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.BOM, "Get Dimension Value (Window)", "Frame Height")
        ' MODEL: Spacer 4 uses WNAIV427 
      End If
      If AssemblyID = 13 Then
        ' MODEL: Spacer 10 uses WNAIV427 
        varValue = ".125"
        ' If the current value is text that is not numeric, such as an error message, it passes
        ' through unchanged. If it is empty, it becomes an error naming this step. If the amount
        ' cannot be parsed, the raw amount text replaces the value.
        If FormatAsSingle(sSheetValue, Height) Then
          If FormatAsSingle(varValue, Subtrahend) Then
            Height = Height - Subtrahend
            sSheetValue = SingleToString(Height)
          Else
            sSheetValue = varValue
          End If
        ElseIf sSheetValue.Length = 0 Then
          sSheetValue = String.Format(m_sError, "57394", "subtract from")
        End If
        ' MODEL: Spacer 11 uses WNAIV427 
        ' MODEL: Spacer 12 uses WNAIV427 
        ' MODEL: Spacer 13 uses WNAIV427 
        AddHistoryLogEntryStandardValueRule(57394, sSheetValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.BOM, ".125")
        ' MODEL: Spacer 9 uses WNAIV427 
      End If
      ' For assemblies 15 and 16, two amounts are taken off in order. For example, a Frame Height
      ' of 80 becomes 79.9375, and then the GetSHAO result is taken off that.
      If AssemblyID = 15 OrElse AssemblyID = 16 Then
        ' MODEL: Spacer 15 uses WNAIV427 
        varValue = ".0625"
        If FormatAsSingle(sSheetValue, Height) Then
          If FormatAsSingle(varValue, Subtrahend) Then
            Height = Height - Subtrahend
            sSheetValue = SingleToString(Height)
          Else
            sSheetValue = varValue
          End If
        ElseIf sSheetValue.Length = 0 Then
          sSheetValue = String.Format(m_sError, "66132", "subtract from")
        End If
        ' MODEL: Spacer 16 uses WNAIV427 
        ' MODEL: Spacer 17 uses WNAIV427 
        ' MODEL: Spacer 18 uses WNAIV427 
        AddHistoryLogEntryStandardValueRule(66132, sSheetValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.BOM, ".0625")
        ' MODEL: Spacer 19 uses WNAIV427 
        varValue = CustomBOMValue("GetSHAO", New CustomBOMValueParam(lookup))
        ' MODEL: Spacer 20 uses WNAIV427 
        ' MODEL: Spacer 21 uses WNAIV427 
        ' MODEL: Spacer 22 uses WNAIV427 
        If FormatAsSingle(sSheetValue, Height) Then
          If FormatAsSingle(varValue, Subtrahend) Then
            Height = Height - Subtrahend
            sSheetValue = SingleToString(Height)
          Else
            sSheetValue = varValue
          End If
        ElseIf sSheetValue.Length = 0 Then
          sSheetValue = String.Format(m_sError, "80306", "subtract from")
        End If
        ' MODEL: Spacer 23 uses WNAIV427 
        ' MODEL: Spacer 24 uses WNAIV427 
        ' MODEL: Spacer 25 uses WNAIV427 
        AddHistoryLogEntryCustomFunctionRule(80306, sSheetValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.BOM, "GetSHAO")
        ' MODEL: Spacer 14 uses WNAIV427 
      End If
      ' The rule's main properties are set before each answer lookup, so the lookup runs under the
      ' same ID that the step logs with.
      rule.SetMainProperties(57353, 0, 427, 0, 0, 0)
      ' The two sill checks are independent and both use the adjusted value. For example, Low
      ' Profile Sill turns 80 into 80.75.
      If CSRuleVariableValue(rule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Variable, .QV2_Frame_SillTypeAnswer, RuleSections.Frame, "Frame", "Sill Type")) = "Low Profile Sill" Then
        ' MODEL: Spacer 27 uses WNAIV427 
        varValue = ".75"
        If FormatAsSingle(sSheetValue, Height) Then
          If FormatAsSingle(varValue, Subtrahend) Then
            Height = Height + Subtrahend
            sSheetValue = SingleToString(Height)
          Else
            sSheetValue = varValue
          End If
        ElseIf sSheetValue.Length = 0 Then
          sSheetValue = String.Format(m_sError, "57353", "add to")
        End If
        ' MODEL: Spacer 28 uses WNAIV427 
        ' MODEL: Spacer 29 uses WNAIV427 
        ' MODEL: Spacer 30 uses WNAIV427 
        AddHistoryLogEntryStandardValueRule(57353, sSheetValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.BOM, ".75")
        ' MODEL: Spacer 26 uses WNAIV427 
      End If
      rule.SetMainProperties(66131, 0, 427, 0, 0, 0)
      If CSRuleVariableValue(rule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Variable, .QV2_Frame_SillTypeAnswer, RuleSections.Frame, "Frame", "Sill Type")) = "Handicapped" Then
        ' MODEL: Spacer 32 uses WNAIV427 
        varValue = ".5"
        If FormatAsSingle(sSheetValue, Height) Then
          If FormatAsSingle(varValue, Subtrahend) Then
            Height = Height - Subtrahend
            sSheetValue = SingleToString(Height)
          Else
            sSheetValue = varValue
          End If
        ElseIf sSheetValue.Length = 0 Then
          sSheetValue = String.Format(m_sError, "66131", "subtract from")
        End If
        ' MODEL: Spacer 33 uses WNAIV427 
        ' MODEL: Spacer 34 uses WNAIV427 
        ' MODEL: Spacer 35 uses WNAIV427 
        AddHistoryLogEntryStandardValueRule(66131, sSheetValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.BOM, ".5")
        ' MODEL: Spacer 31 uses WNAIV427 
      End If
      ' For assembly 13, this replaces the value built so far, so the .125 reduction and any sill
      ' adjustment above do not reach the result.
      If AssemblyID = 13 Then
        ' MODEL: Spacer 37 uses WNAIV427 
        varValue = GetWindowsetDimensionValue(lookup, "Overall Frame Width")
        ' MODEL: Spacer 38 uses WNAIV427 
        ' MODEL: Spacer 39 uses WNAIV427 
        ' MODEL: Spacer 40 uses WNAIV427 
        sSheetValue = varValue

        AddHistoryLogEntryVirtualFunctionRule(26634, sSheetValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.BOM, "Get Dimension Value (Windowset)", "Overall Frame Width")
        ' MODEL: Spacer 36 uses WNAIV427 
      End If
      rule.SetMainProperties(57684, 13, 427, 0, 0, 0)
      ' MODEL: Spacer 42 uses WNAIV427 
      ' MODEL: Spacer 43 uses WNAIV427 
      'MODEL: ConditionChildren uses WNAIV427 - Subconditions
      If AssemblyID = 13 AndAlso CSRuleVariableValue(rule, New RuleVariable("QV4_UnitType_AssembledSideliteAnswer", RuleVariableTypes.Variable, .QV4_UnitType_AssembledSideliteAnswer, RuleSections.Frame, "Unit Type", "Assembled Sidelite")) = "Loose Sidelite" Then
        ' MODEL: Spacer 44 uses WNAIV427 
        ' MODEL: Spacer 45 uses WNAIV427 
        varValue = GetWindowDimensionValue(lookup, "Frame Width")
        ' MODEL: Spacer 46 uses WNAIV427 
        ' MODEL: Spacer 47 uses WNAIV427 
        ' MODEL: Spacer 48 uses WNAIV427 
        sSheetValue = varValue

        AddHistoryLogEntryVirtualFunctionRule(57684, sSheetValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.BOM, "Get Dimension Value (Window)", "Frame Width")

        ' MODEL: Spacer 41 uses WNAIV427 
      End If
      rule.SetMainProperties(52050, 124, 427, 0, 0, 0)
      ' MODEL: Spacer 50 uses WNAIV427 
      ' MODEL: Spacer 51 uses WNAIV427 
      'MODEL: ConditionChildren uses WNAIV427 - Subconditions
      If AssemblyID = 124 AndAlso CSRuleVariableValue(rule, New RuleVariable("QV5_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.Variable, .QV5_Frame_TransomFrameMaterialAnswer, RuleSections.Frame, "Frame", "Transom Frame Material")) = "Wood" OrElse AssemblyID = 79 AndAlso CSRuleVariableValue(rule, New RuleVariable("QV5_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.Variable, .QV5_Frame_TransomFrameMaterialAnswer, RuleSections.Frame, "Frame", "Transom Frame Material")) = "Wood" Then
        ' MODEL: Spacer 52 uses WNAIV427 
        ' MODEL: Spacer 53 uses WNAIV427 
        varValue = GetWindowDimensionValue(lookup, "Frame Width")
        ' MODEL: Spacer 54 uses WNAIV427 
        ' MODEL: Spacer 55 uses WNAIV427 
        ' MODEL: Spacer 56 uses WNAIV427 
        sSheetValue = varValue

        AddHistoryLogEntryVirtualFunctionRule(52050, sSheetValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.BOM, "Get Dimension Value (Window)", "Frame Width")

        ' MODEL: Spacer 49 uses WNAIV427 
      End If
      rule.SetMainProperties(53902, 125, 427, 0, 0, 0)
      ' MODEL: Spacer 58 uses WNAIV427 
      ' MODEL: Spacer 59 uses WNAIV427 
      'MODEL: ConditionChildren uses WNAIV427 - Subconditions
      If AssemblyID = 80 AndAlso CSRuleVariableValue(rule, New RuleVariable("QV5_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.Variable, .QV5_Frame_TransomFrameMaterialAnswer, RuleSections.Frame, "Frame", "Transom Frame Material")) = "Wood" OrElse AssemblyID = 125 AndAlso CSRuleVariableValue(rule, New RuleVariable("QV5_Frame_TransomFrameMaterialAnswer", RuleVariableTypes.Variable, .QV5_Frame_TransomFrameMaterialAnswer, RuleSections.Frame, "Frame", "Transom Frame Material")) = "Wood" Then
        ' MODEL: Spacer 60 uses WNAIV427 
        ' MODEL: Spacer 61 uses WNAIV427 
        varValue = GetWindowDimensionValue(lookup, "Frame Height")
        ' MODEL: Spacer 62 uses WNAIV427 
        ' MODEL: Spacer 63 uses WNAIV427 
        ' MODEL: Spacer 64 uses WNAIV427 
        sSheetValue = varValue

        AddHistoryLogEntryVirtualFunctionRule(53902, sSheetValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.BOM, "Get Dimension Value (Window)", "Frame Height")

        ' MODEL: Spacer 57 uses WNAIV427 
      End If
      ' The returned value can be an error message or unparsed text rather than a number.
      Return sSheetValue

    End With
  End Function

#End Region

End Class
