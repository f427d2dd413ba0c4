' Chooses a one-letter code, "S" or "F", for instruction 720 from the direct-set sidelite unit
' type answer and two custom conditions held on the window properties. The entry function tests
' the unit type answer against five listed values and hands off to one of two rule helpers. Each
' helper takes the incoming rc and returns either that value or a replacement. The listed answers
' always give "S", while any other answer gives "S" only when the unit has a custom right sidelite
' that is also a cut slab, and "F" otherwise. Each value chosen is written to the BOM history log
' under its own rule number, and custom condition results are cached on winProps through the
' CFNotSet flags.
Imports WeltaRia.DataAccessInterfaces
Imports WeltaRia.DataAccess
Imports ZALDETIA.ProQuote.Util
Imports WeltaRia.DataAccessSqlServer
Partial Public Class GeneratedScript_BillOfMaterials
  Inherits NonCS_BillOfMaterials

#Region "Assembly 1"
#Region "Sidelite Info - (Direct Set 720 Tropical)"
#Region "Instruction 720:  Sidelite Info - (Direct Set 720 Tropical)"
  ''' <summary>
  ''' The first test accepts five listed answers and the second test is its negation. As long as the
  ''' looked-up answer is the same on each call, only one of the two helpers runs, and its result
  ''' replaces rc.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case720_R62876(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV720, ByVal oAttributes As BOMLookupRoutineAttributes) As String

      ' Main properties are set to 62877 before the first test and to 62879 before the second.
      ' Each group of variable lookups therefore runs while oRule carries the properties of the
      ' rule it selects.
      oRule.SetMainProperties(62877, 0, 0, 0, 0, 0) ' Direct Set Sidelite - Unit Type
      ' Example: an answer of "3/4 Lite" matches here and routes to the helper that always yields
      ' "S". Any answer outside these five falls through to the second test.
      If CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Text, winProps.QV2_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.GlassGrid, "Unit Type", "Direct Set Sidelite Options")) = "1/2 Lite" OrElse _
         CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Text, winProps.QV2_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.GlassGrid, "Unit Type", "Direct Set Sidelite Options")) = "3/4 Lite" OrElse _
          CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Text, winProps.QV2_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.GlassGrid, "Unit Type", "Direct Set Sidelite Options")) = "53" OrElse _
         CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Text, winProps.QV2_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.GlassGrid, "Unit Type", "Direct Set Sidelite Options")) = "64" OrElse _
          CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Text, winProps.QV2_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.GlassGrid, "Unit Type", "Direct Set Sidelite Options")) = "Other" Then
          rc = GetWindowInstructionValue_Case720_R62877(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
      End If

      oRule.SetMainProperties(62879, 0, 0, 0, 0, 0) ' Direct Set Sidelite - Custom Slab
      ' Each Not applies to its own comparison, so this holds only when the answer differs from
      ' all five values listed above.
      If Not CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Text, winProps.QV2_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.GlassGrid, "Unit Type", "Direct Set Sidelite Options")) = "1/2 Lite" AndAlso _
         Not CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Text, winProps.QV2_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.GlassGrid, "Unit Type", "Direct Set Sidelite Options")) = "3/4 Lite" AndAlso _
         Not CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Text, winProps.QV2_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.GlassGrid, "Unit Type", "Direct Set Sidelite Options")) = "53" AndAlso _
         Not CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Text, winProps.QV2_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.GlassGrid, "Unit Type", "Direct Set Sidelite Options")) = "64" AndAlso _
         Not CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Text, winProps.QV2_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.GlassGrid, "Unit Type", "Direct Set Sidelite Options")) = "Other" Then
          rc = GetWindowInstructionValue_Case720_R62879(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
      End If

      Return rc

  End Function
#Region "Rule 62876:  This rule paths into part of the other rules in this Instruction block. If this rule fails, then all of the other rule also fail."
  ''' <summary>
  ''' The condition set is empty, so vcw62877 is forced True and the incoming rc is always replaced
  ''' by "S".
  ''' </summary>
  Private Function GetWindowInstructionValue_Case720_R62877(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV720, ByVal oAttributes As BOMLookupRoutineAttributes) As String
      ' Value to return
      Dim rcVal As String = String.Empty


      ' Create and evaluate rule value condition set
      ' <ValueConditionSet operator="AND" />

      Dim vcw62877 As Boolean = False

      'Condition(s)

      vcw62877 = True

      ' If we qualify, then add the column values
      If vcw62877 Then
          rcVal = "S"
          rc = rcVal
          ' The history entry is recorded under 62874, not the number in this function's name.
          AddHistoryLogEntryStandardValueRule(62874, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.RuleValueToWM, BomHistoryTargets.Rule, "S")
      End If

      Return rc
  End Function
#End Region
#Region "Rule 62878: @if HasCustomRightSidelite() is TRUE and IsSideliteCutSlab is TRUE THEN @return(S) If we find a Custom Slab record for this unit type and direct set sidelite size, we will parse the size from the CAD Specific Value, @set_value(,,,{s}""Custom Slab"".H ""x"" ""Custom Slab"".HP"", and post as the second value for the sidelite."
  ''' <summary>
  ''' Returns "S" when both HasCustomRightSidelite and IsSideliteCutSlab hold, and "F" otherwise.
  ''' The two rule blocks below test opposite conditions, so exactly one of them assigns rc.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case720_R62879(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV720, ByVal oAttributes As BOMLookupRoutineAttributes) As String
      ' Value to return
      Dim rcVal As String = String.Empty

      ' CustomCondition runs only while the CFNotSet flag is still True. The flag is then cleared
      ' so that later checks on the same winProps reuse the stored result.
      If winProps.CFNotSet_HasCustomRightSidelite Then
         winProps.CF_HasCustomRightSidelite = CustomCondition("HasCustomRightSidelite", New CustomBOMValueConditionParam(oAttributes))
         winProps.CFNotSet_HasCustomRightSidelite = False
      End If
      ' IsSideliteCutSlab is evaluated only when a custom right sidelite exists. Otherwise
      ' CF_IsSideliteCutSlab keeps its prior value, and the AndAlso below short-circuits on the
      ' first False so that value is never read.
      If winProps.CF_HasCustomRightSidelite Then
         If winProps.CFNotSet_IsSideliteCutSlab Then
            winProps.CF_IsSideliteCutSlab = CustomCondition("IsSideliteCutSlab", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsSideliteCutSlab = False
         End If
      End If
      If winProps.CF_HasCustomRightSidelite AndAlso winProps.CF_IsSideliteCutSlab Then
          rcVal = "S"
          rc = rcVal
          AddHistoryLogEntryStandardValueRule(62878, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.RuleValueToWM, BomHistoryTargets.Rule, "S")
      End If


      ' Create and evaluate rule value condition set
      ' <ValueConditionSet operator="AND" />

      Dim vcw62879 As Boolean = False

      ' These steps repeat the caching from the first block. Any flag that block could clear is
      ' already cleared, so here the cached results are reused rather than calling CustomCondition
      ' again.
      If winProps.CFNotSet_HasCustomRightSidelite Then
         winProps.CF_HasCustomRightSidelite = CustomCondition("HasCustomRightSidelite", New CustomBOMValueConditionParam(oAttributes))
         winProps.CFNotSet_HasCustomRightSidelite = False
      End If
      If winProps.CF_HasCustomRightSidelite Then
         If winProps.CFNotSet_IsSideliteCutSlab Then
            winProps.CF_IsSideliteCutSlab = CustomCondition("IsSideliteCutSlab", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsSideliteCutSlab = False
         End If
      End If
      ' This is the complement of the first block's test. Example: with HasCustomRightSidelite
      ' True and IsSideliteCutSlab False, the first block is skipped and this line sets vcw62879,
      ' giving "F".
      If Not winProps.CF_HasCustomRightSidelite OrElse Not winProps.CF_IsSideliteCutSlab Then
         vcw62879 = True
      End If

      ' If we qualify, then add the column values
      If vcw62879 Then
          rcVal = "F"
          rc = rcVal
          ' The "F" outcome is logged under 62880, while the "S" outcome above is logged under
          ' 62878.
          AddHistoryLogEntryStandardValueRule(62880, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.RuleValueToWM, BomHistoryTargets.Rule, "F")
      End If

      ' Both outcomes assign rc, so the caller's rc never passes through this helper unchanged.
      Return rc
  End Function
#End Region
#End Region
#End Region
#End Region
End Class
