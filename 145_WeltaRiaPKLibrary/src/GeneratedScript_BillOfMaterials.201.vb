' Derives the bill-of-materials value for window instructions 717 and 718 as the letter "S" or "F"
' by walking a tree of private rule routines. Case718 builds a BOMRule, a per-window WindowInfo
' object and lookup attributes. The 717 routines receive the same kinds of objects as parameters.
' Each routine passes these objects and the running result rc down to child routines; each routine
' either assigns rc and logs it, or hands off to a deeper routine. Named custom conditions are
' evaluated lazily through CustomCondition and cached on the WindowInfo object, so every routine
' in one call chain sees the same answers. Where a routine has two blocks, the second block's test
' is the logical negation of the first, and each assignment is logged with
' AddHistoryLogEntryStandardValueRule under its own rule number.
Imports CofC_Window777_CS

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "  Module Generated Code  -  do not modify  "
#Region "Properites for pseudo Control Flags"

#End Region
#Region "Properites for real Control Flags"

#End Region
#Region "Rule Windows Info class"

#End Region
#Region "Rule Reports Info class"

#End Region
#End Region
#Region "Rule Windows Info classes - do not modify - generated  "

#End Region
#Region "Rule Reports Info classes - do not modify - generated  "

#End Region


#Region "Rule Window Instruction value routines  "
#Region "Window Instruction routine  717"

#Region "   GetWindowInstructionValue_Case717_R62831() is called from Case717("
''' <summary>
''' Leaf routine whose test is the constant True. It always sets rc to "S" and logs it under rule
''' 62826, whatever rc held on entry.
''' </summary>
Private Function GetWindowInstructionValue_Case717_R62831(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV717, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim bResult As Boolean
    Dim sExpectedVariable As String = String.Empty

    bResult = True
    If bResult Then
      sExpectedVariable = "S"


      rc = sExpectedVariable
      ' The history entry carries the rule number, the new value, the assembly and instruction it
      ' applies to, and the value literal again. The two -1 arguments are the same in every call
      ' in this file.
      AddHistoryLogEntryStandardValueRule(62826, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetBomValue, BomHistoryTargets.AssemblyInstruction, "S")
    End If
    Return rc
  End Function

  ''' <summary>
  ''' Sets rc to "S" when the window has a custom left sidelite that is a cut slab, and to "F"
  ''' otherwise. The two blocks cover every combination of the two flags, so rc is always
  ''' overwritten here. Example: HasCustomLeftSidelite True and IsSideliteCutSlab False make the
  ''' first test False and the second True, giving "F".
  ''' </summary>
  Private Function GetWindowInstructionValue_Case717_R62833(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV717, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim bResult As Boolean
    Dim sExpectedVariable As String = String.Empty

    ' The condition is evaluated only on first use for this WindowInfo object. Clearing the NotSet
    ' flag afterwards makes later checks in this chain read the cached CF_ value instead of
    ' calling CustomCondition again.
    If winProps.CFNotSet_HasCustomLeftSidelite Then
      winProps.CF_HasCustomLeftSidelite = CustomCondition("HasCustomLeftSidelite", New CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_HasCustomLeftSidelite = False
    End If
    ' bResult holds the running AND of the first block; the cut-slab test below only runs while it
    ' is still True.
    bResult = winProps.CF_HasCustomLeftSidelite
    If bResult Then
      If winProps.CFNotSet_IsSideliteCutSlab Then
        winProps.CF_IsSideliteCutSlab = CustomCondition("IsSideliteCutSlab", New CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_IsSideliteCutSlab = False
      End If
      ' IsSideliteCutSlab is only evaluated when the left custom sidelite test passed. For a
      ' window without one, CustomCondition is never called for it in this block.
      bResult = winProps.CF_IsSideliteCutSlab
    End If
    If bResult Then
      sExpectedVariable = "S"


      rc = sExpectedVariable
      AddHistoryLogEntryStandardValueRule(62832, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetBomValue, BomHistoryTargets.AssemblyInstruction, "S")
    End If
    ' Each block repeats the cache guard so it can stand on its own. After the first block the
    ' flag is already cleared, so this reads the cached value.
    If winProps.CFNotSet_HasCustomLeftSidelite Then
      winProps.CF_HasCustomLeftSidelite = CustomCondition("HasCustomLeftSidelite", New CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_HasCustomLeftSidelite = False
    End If
    bResult = Not winProps.CF_HasCustomLeftSidelite
    ' By De Morgan, this block computes Not HasCustomLeftSidelite Or Not IsSideliteCutSlab. The
    ' cut-slab test is only consulted when the sidelite flag is True, which is when bResult is
    ' False.
    If Not bResult Then
      If winProps.CFNotSet_IsSideliteCutSlab Then
        winProps.CF_IsSideliteCutSlab = CustomCondition("IsSideliteCutSlab", New CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_IsSideliteCutSlab = False
      End If
      bResult = Not winProps.CF_IsSideliteCutSlab
    End If
    If bResult Then
      sExpectedVariable = "F"


      rc = sExpectedVariable
      AddHistoryLogEntryStandardValueRule(62834, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetBomValue, BomHistoryTargets.AssemblyInstruction, "F")
    End If
    Return rc
  End Function

#End Region

#Region "   GetWindowInstructionValue_Case717_R62836() is called from Case717("
''' <summary>
''' Routes on A11I517C2. When it is set, the result comes from R62837; when it is clear, rc becomes
''' "F" and is logged under rule 62840. Both tests read the same cached value, so one branch acts.
''' </summary>
Private Function GetWindowInstructionValue_Case717_R62836(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV717, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim bResult As Boolean
    Dim sExpectedVariable As String = String.Empty

    If winProps.CFNotSet_A11I517C2 Then
      winProps.CF_A11I517C2 = CustomCondition("A11I517C2", New CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_A11I517C2 = False
    End If
    ' The cached value read here is reused by the negated test below without calling
    ' CustomCondition again.
    bResult = winProps.CF_A11I517C2
    If bResult Then
      ' rc is passed by value, so the child's result only takes effect through this assignment.
      rc = GetWindowInstructionValue_Case717_R62837(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
    End If
    If winProps.CFNotSet_A11I517C2 Then
      winProps.CF_A11I517C2 = CustomCondition("A11I517C2", New CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_A11I517C2 = False
    End If
    bResult = Not winProps.CF_A11I517C2
    If bResult Then
      sExpectedVariable = "F"


      rc = sExpectedVariable
      AddHistoryLogEntryStandardValueRule(62840, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetBomValue, BomHistoryTargets.AssemblyInstruction, "F")
    End If
    Return rc
  End Function

#Region "      GetWindowInstructionValue_Case717_R62837() is called from Case717_R62836("
  ''' <summary>
  ''' Same shape one level down: A11I481Cas True hands off to R62838, and False yields "F" logged
  ''' under rule 62839. This routine is reached from R62836 only when A11I517C2 was True.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case717_R62837(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV717, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim bResult As Boolean
    Dim sExpectedVariable As String = String.Empty

    If winProps.CFNotSet_A11I481Cas Then
      winProps.CF_A11I481Cas = CustomCondition("A11I481Cas", New CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_A11I481Cas = False
    End If
    ' The cache slot for A11I481Cas lives on winProps, so a value computed here is also seen by
    ' any later routine given the same object.
    bResult = winProps.CF_A11I481Cas
    If bResult Then
      rc = GetWindowInstructionValue_Case717_R62838(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
    End If
    If winProps.CFNotSet_A11I481Cas Then
      winProps.CF_A11I481Cas = CustomCondition("A11I481Cas", New CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_A11I481Cas = False
    End If
    bResult = Not winProps.CF_A11I481Cas
    If bResult Then
      sExpectedVariable = "F"


      rc = sExpectedVariable
      AddHistoryLogEntryStandardValueRule(62839, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetBomValue, BomHistoryTargets.AssemblyInstruction, "F")
    End If
    Return rc
  End Function

#Region "        GetWindowInstructionValue_Case717_R62838() is called from Case717_R62837("
  ''' <summary>
  ''' Chooses between a fixed "S" (R62846) and a right-sidelite test (R62848) from the Direct Set
  ''' Sidelite Options answer. If the answer equals any of "1/2 Lite", "3/4 Lite", "53", "64" or
  ''' "Other", R62846 runs; if it equals none of them, R62848 runs.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case717_R62838(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV717, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    With oRule
      ' Stamps rule number 62846 on the shared oRule before the lookups of the first group. The
      ' second group is stamped with 62848 further down.
      .SetMainProperties(62846, 0, 0, 0, 0, 0)
    End With
    ' Each comparison calls CSRuleVariableValue afresh with a new RuleVariable naming the
    ' question's section and prompt. The If Not chain stops calling it once one value matches.
    Dim bResult As Boolean = CSRuleVariableValue(oRule, _
                          New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", _
                                           RuleVariableTypes.Value, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, _
                                           RuleSections.UseCurrentSection, "Unit Type", _
                                           "Direct Set Sidelite Options")) = "1/2 Lite"
    If Not bResult Then
      bResult = CSRuleVariableValue(oRule, _
                          New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", _
                                           RuleVariableTypes.Value, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, _
                                           RuleSections.UseCurrentSection, "Unit Type", _
                                           "Direct Set Sidelite Options")) = "3/4 Lite"
    End If
    If Not bResult Then
      bResult = CSRuleVariableValue(oRule, _
                          New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", _
                                           RuleVariableTypes.Value, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, _
                                           RuleSections.UseCurrentSection, "Unit Type", _
                                           "Direct Set Sidelite Options")) = "53"
    End If
    If Not bResult Then
      bResult = CSRuleVariableValue(oRule, _
                          New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", _
                                           RuleVariableTypes.Value, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, _
                                           RuleSections.UseCurrentSection, "Unit Type", _
                                           "Direct Set Sidelite Options")) = "64"
    End If
    If Not bResult Then
      bResult = CSRuleVariableValue(oRule, _
                          New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", _
                                           RuleVariableTypes.Value, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, _
                                           RuleSections.UseCurrentSection, "Unit Type", _
                                           "Direct Set Sidelite Options")) = "Other"
    End If
    ' bResult is True here exactly when one of the five comparisons matched.
    If bResult Then
      rc = GetWindowInstructionValue_Case717_R62846(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
    End If
    ' The rule stamp changes before the negated group, so its lookups run under 62848 rather than
    ' 62846.
    With oRule
      .SetMainProperties(62848, 0, 0, 0, 0, 0)
    End With
    ' Negated form of the chain above: bResult stays True only while every comparison fails, and
    ' the If bResult guards stop the lookups at the first match.
    bResult = Not CSRuleVariableValue(oRule, _
                          New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", _
                                           RuleVariableTypes.Value, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, _
                                           RuleSections.UseCurrentSection, "Unit Type", _
                                           "Direct Set Sidelite Options")) = "1/2 Lite"
    If bResult Then
      bResult = Not CSRuleVariableValue(oRule, _
                          New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", _
                                           RuleVariableTypes.Value, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, _
                                           RuleSections.UseCurrentSection, "Unit Type", _
                                           "Direct Set Sidelite Options")) = "3/4 Lite"
    End If
    If bResult Then
      bResult = Not CSRuleVariableValue(oRule, _
                          New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", _
                                           RuleVariableTypes.Value, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, _
                                           RuleSections.UseCurrentSection, "Unit Type", _
                                           "Direct Set Sidelite Options")) = "53"
    End If
    If bResult Then
      bResult = Not CSRuleVariableValue(oRule, _
                          New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", _
                                           RuleVariableTypes.Value, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, _
                                           RuleSections.UseCurrentSection, "Unit Type", _
                                           "Direct Set Sidelite Options")) = "64"
    End If
    If bResult Then
      bResult = Not CSRuleVariableValue(oRule, _
                          New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", _
                                           RuleVariableTypes.Value, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, _
                                           RuleSections.UseCurrentSection, "Unit Type", _
                                           "Direct Set Sidelite Options")) = "Other"
    End If
    ' Reached only when the answer matched none of the five values.
    If bResult Then
      rc = GetWindowInstructionValue_Case717_R62848(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
    End If
    Return rc
  End Function

#End Region

#Region "        GetWindowInstructionValue_Case717_R62846() is called from Case717_R62838("
  ''' <summary>
  ''' Leaf routine reached when the sidelite answer matched the listed set. It always sets "S" and
  ''' logs it under rule 62835.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case717_R62846(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV717, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim bResult As Boolean
    Dim sExpectedVariable As String = String.Empty

    bResult = True
    If bResult Then
      sExpectedVariable = "S"


      rc = sExpectedVariable
      AddHistoryLogEntryStandardValueRule(62835, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetBomValue, BomHistoryTargets.AssemblyInstruction, "S")
    End If
    Return rc
  End Function

#End Region

#Region "        GetWindowInstructionValue_Case717_R62848() is called from Case717_R62838("
  ''' <summary>
  ''' Right-hand counterpart of R62833: it gives "S" (rule 62847) when the window has a custom right
  ''' sidelite that is a cut slab, and "F" (rule 62849) otherwise. IsSideliteCutSlab shares its
  ''' cache slot on winProps with R62833.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case717_R62848(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV717, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim bResult As Boolean
    Dim sExpectedVariable As String = String.Empty

    If winProps.CFNotSet_HasCustomRightSidelite Then
      winProps.CF_HasCustomRightSidelite = CustomCondition("HasCustomRightSidelite", New CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_HasCustomRightSidelite = False
    End If
    ' bResult is the running AND; IsSideliteCutSlab is only looked up while the right-sidelite
    ' flag holds.
    bResult = winProps.CF_HasCustomRightSidelite
    If bResult Then
      If winProps.CFNotSet_IsSideliteCutSlab Then
        winProps.CF_IsSideliteCutSlab = CustomCondition("IsSideliteCutSlab", New CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_IsSideliteCutSlab = False
      End If
      bResult = winProps.CF_IsSideliteCutSlab
    End If
    If bResult Then
      sExpectedVariable = "S"


      rc = sExpectedVariable
      AddHistoryLogEntryStandardValueRule(62847, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetBomValue, BomHistoryTargets.AssemblyInstruction, "S")
    End If
    If winProps.CFNotSet_HasCustomRightSidelite Then
      winProps.CF_HasCustomRightSidelite = CustomCondition("HasCustomRightSidelite", New CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_HasCustomRightSidelite = False
    End If
    bResult = Not winProps.CF_HasCustomRightSidelite
    ' As in R62833, entering only when the sidelite flag is True turns this block into Not
    ' HasCustomRightSidelite Or Not IsSideliteCutSlab, the complement of the first block.
    If Not bResult Then
      If winProps.CFNotSet_IsSideliteCutSlab Then
        winProps.CF_IsSideliteCutSlab = CustomCondition("IsSideliteCutSlab", New CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_IsSideliteCutSlab = False
      End If
      bResult = Not winProps.CF_IsSideliteCutSlab
    End If
    If bResult Then
      sExpectedVariable = "F"


      rc = sExpectedVariable
      AddHistoryLogEntryStandardValueRule(62849, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetBomValue, BomHistoryTargets.AssemblyInstruction, "F")
    End If
    Return rc
  End Function

#End Region

#End Region

#End Region

#Region "   GetWindowInstructionValue_Case717_R62829() is called from Case717("
  ''' <summary>
  ''' Chooses a child routine from the parent modular sidelite flags. With neither the right nor the
  ''' left flag set, R62842 sets "F"; with either set, R62844 decides. Example: Right False and Left
  ''' True fail the first test at the left check and pass the second test at once, so only R62844
  ''' runs.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case717_R62829(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV717, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim bResult As Boolean

    If winProps.CFNotSet_IsParentModularRightSidelite Then
      winProps.CF_IsParentModularRightSidelite = CustomCondition("IsParentModularRightSidelite", New CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_IsParentModularRightSidelite = False
    End If
    ' The right flag is tested first here; the left flag is evaluated only when the right one is
    ' False.
    bResult = Not winProps.CF_IsParentModularRightSidelite
    If bResult Then
      If winProps.CFNotSet_IsParentModularLeftSidelite Then
        winProps.CF_IsParentModularLeftSidelite = CustomCondition("IsParentModularLeftSidelite", New CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_IsParentModularLeftSidelite = False
      End If
      bResult = Not winProps.CF_IsParentModularLeftSidelite
    End If
    If bResult Then
      rc = GetWindowInstructionValue_Case717_R62842(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
    End If
    ' The second test checks the left flag first and the right flag only when left is False. When
    ' the first block stopped at a True right flag, the left flag is evaluated for the first time
    ' here.
    If winProps.CFNotSet_IsParentModularLeftSidelite Then
      winProps.CF_IsParentModularLeftSidelite = CustomCondition("IsParentModularLeftSidelite", New CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_IsParentModularLeftSidelite = False
    End If
    bResult = winProps.CF_IsParentModularLeftSidelite
    If Not bResult Then
      If winProps.CFNotSet_IsParentModularRightSidelite Then
        winProps.CF_IsParentModularRightSidelite = CustomCondition("IsParentModularRightSidelite", New CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_IsParentModularRightSidelite = False
      End If
      bResult = winProps.CF_IsParentModularRightSidelite
    End If
    If bResult Then
      rc = GetWindowInstructionValue_Case717_R62844(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
    End If
    Return rc
  End Function

#Region "      GetWindowInstructionValue_Case717_R62842() is called from Case717_R62829("
  ''' <summary>
  ''' Leaf routine for a window whose parent has neither modular sidelite flag. It always sets "F"
  ''' and logs it under rule 62828.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case717_R62842(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV717, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim bResult As Boolean
    Dim sExpectedVariable As String = String.Empty

    bResult = True
    If bResult Then
      sExpectedVariable = "F"


      rc = sExpectedVariable
      AddHistoryLogEntryStandardValueRule(62828, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetBomValue, BomHistoryTargets.AssemblyInstruction, "F")
    End If
    Return rc
  End Function

#End Region

#Region "      GetWindowInstructionValue_Case717_R62844() is called from Case717_R62829("
  ''' <summary>
  ''' Sets "S" (rule 62843) when the window has a custom left or right sidelite, or when the
  ''' sidelite options answer is one of the five listed values; otherwise it sets "F" (rule 62845).
  ''' The second block tests the answer first and the custom flags last, the reverse order of the
  ''' first block, but the cache keeps the custom conditions from being evaluated twice.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case717_R62844(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV717, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim bResult As Boolean
    Dim sExpectedVariable As String = String.Empty

    ' Unlike the stamps in R62838, this one passes 717 as the third argument. It is restamped with
    ' 62845 before the negated tests below.
    oRule.SetMainProperties(62843, 0, 717, 0, 0, 0)
    If winProps.CFNotSet_HasCustomLeftSidelite Then
      winProps.CF_HasCustomLeftSidelite = CustomCondition("HasCustomLeftSidelite", New CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_HasCustomLeftSidelite = False
    End If
    bResult = winProps.CF_HasCustomLeftSidelite
    If Not bResult Then
      If winProps.CFNotSet_HasCustomRightSidelite Then
        winProps.CF_HasCustomRightSidelite = CustomCondition("HasCustomRightSidelite", New CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_HasCustomRightSidelite = False
      End If
      bResult = winProps.CF_HasCustomRightSidelite
    End If
    ' Reached only when neither custom sidelite flag is set. From here each listed answer is tried
    ' in turn until one matches.
    If Not bResult Then
      bResult = CSRuleVariableValue(oRule, _
                            New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", _
                                             RuleVariableTypes.Value, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, _
                                             RuleSections.UseCurrentSection, "Unit Type", _
                                             "Direct Set Sidelite Options")) = "1/2 Lite"
    End If
    If Not bResult Then
      bResult = CSRuleVariableValue(oRule, _
                            New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", _
                                             RuleVariableTypes.Value, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, _
                                             RuleSections.UseCurrentSection, "Unit Type", _
                                             "Direct Set Sidelite Options")) = "3/4 Lite"
    End If
    If Not bResult Then
      bResult = CSRuleVariableValue(oRule, _
                            New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", _
                                             RuleVariableTypes.Value, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, _
                                             RuleSections.UseCurrentSection, "Unit Type", _
                                             "Direct Set Sidelite Options")) = "53"
    End If
    If Not bResult Then
      bResult = CSRuleVariableValue(oRule, _
                            New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", _
                                             RuleVariableTypes.Value, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, _
                                             RuleSections.UseCurrentSection, "Unit Type", _
                                             "Direct Set Sidelite Options")) = "64"
    End If
    If Not bResult Then
      bResult = CSRuleVariableValue(oRule, _
                            New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", _
                                             RuleVariableTypes.Value, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, _
                                             RuleSections.UseCurrentSection, "Unit Type", _
                                             "Direct Set Sidelite Options")) = "Other"
    End If
    ' bResult is now the OR of both custom flags and the five answer comparisons.
    If bResult Then
      sExpectedVariable = "S"


      rc = sExpectedVariable
      AddHistoryLogEntryStandardValueRule(62843, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetBomValue, BomHistoryTargets.AssemblyInstruction, "S")
    End If
    oRule.SetMainProperties(62845, 0, 717, 0, 0, 0)
    ' bResult starts as the AND of five negated comparisons and stays True only if the answer
    ' matched none of them.
    bResult = Not CSRuleVariableValue(oRule, _
                            New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", _
                                             RuleVariableTypes.Value, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, _
                                             RuleSections.UseCurrentSection, "Unit Type", _
                                             "Direct Set Sidelite Options")) = "1/2 Lite"
    If bResult Then
      bResult = Not CSRuleVariableValue(oRule, _
                            New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", _
                                             RuleVariableTypes.Value, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, _
                                             RuleSections.UseCurrentSection, "Unit Type", _
                                             "Direct Set Sidelite Options")) = "3/4 Lite"
    End If
    If bResult Then
      bResult = Not CSRuleVariableValue(oRule, _
                            New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", _
                                             RuleVariableTypes.Value, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, _
                                             RuleSections.UseCurrentSection, "Unit Type", _
                                             "Direct Set Sidelite Options")) = "53"
    End If
    If bResult Then
      bResult = Not CSRuleVariableValue(oRule, _
                            New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", _
                                             RuleVariableTypes.Value, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, _
                                             RuleSections.UseCurrentSection, "Unit Type", _
                                             "Direct Set Sidelite Options")) = "64"
    End If
    If bResult Then
      bResult = Not CSRuleVariableValue(oRule, _
                            New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", _
                                             RuleVariableTypes.Value, winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer, _
                                             RuleSections.UseCurrentSection, "Unit Type", _
                                             "Direct Set Sidelite Options")) = "Other"
    End If
    ' The custom flags are consulted only once the answer has matched none of the five values. If
    ' the answer matched, this block is skipped and the "S" set above stands.
    If bResult Then
      If winProps.CFNotSet_HasCustomLeftSidelite Then
        winProps.CF_HasCustomLeftSidelite = CustomCondition("HasCustomLeftSidelite", New CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_HasCustomLeftSidelite = False
      End If
      bResult = Not winProps.CF_HasCustomLeftSidelite
    End If
    If bResult Then
      If winProps.CFNotSet_HasCustomRightSidelite Then
        winProps.CF_HasCustomRightSidelite = CustomCondition("HasCustomRightSidelite", New CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_HasCustomRightSidelite = False
      End If
      bResult = Not winProps.CF_HasCustomRightSidelite
    End If
    ' True only when the answer matched nothing and neither custom sidelite exists, the exact
    ' negation of the "S" test.
    If bResult Then
      sExpectedVariable = "F"


      rc = sExpectedVariable
      AddHistoryLogEntryStandardValueRule(62845, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetBomValue, BomHistoryTargets.AssemblyInstruction, "F")
    End If
    Return rc
  End Function

#End Region

#End Region

#End Region

#Region "Window Instruction routine  718"

#Region "  GetWindowInstructionValue_Case718() is called from BillOfMaterials"
  ''' <summary>
  ''' Entry routine for instruction 718. It wires the window, its parent wrapping and its grille app
  ''' into a new BOMRule, then runs two complementary tests: the first delegates to R62857 and the
  ''' second sets "F". rc starts empty and is returned as whichever branch left it.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case718(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
    Dim oGrilleApp As AGrilleApp
    Dim oAttributes As BOMLookupRoutineAttributes
    Dim oRule As BOMRule
    Dim oWin As AWindow
    Dim oVSA As MIREVELWrapping
    Dim rc As String = String.Empty

    oWin = SourceWindow
    oVSA = Nothing
    oGrilleApp = Nothing
    oVSA = oWin.ParentWrapping
    oGrilleApp = oWin.Grilleapp

    ' oRule is handed to every child routine, which may restamp it with SetMainProperties before
    ' variable lookups.
    oRule = New BOMRule
    oRule.Window = oWin
    oRule.Wrapping = oVSA
    oRule.GrilleApp = oGrilleApp

    Dim sExpectedVariable As String = String.Empty
    Dim bLeaveIVInRCAlone As Boolean
    ' winProps is created per call, so cached condition values are not carried over from an
    ' earlier call through this object.
    Dim winProps As New WindowInfo_WNAIV718(oWin)
    ' The same attributes object feeds every CustomBOMValueConditionParam built below.
    oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


    ' This block computes A11I517C2 Or (A11I481Cas And A11I517C3) Or (A11I482Cas And A11I517C3). A
    ' True result sends control to R62857.
    If winProps.CFNotSet_A11I517C2 Then
      winProps.CF_A11I517C2 = CustomCondition("A11I517C2", New CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_A11I517C2 = False
    End If
    bLeaveIVInRCAlone = winProps.CF_A11I517C2
    If Not bLeaveIVInRCAlone Then
      If winProps.CFNotSet_A11I481Cas Then
        winProps.CF_A11I481Cas = CustomCondition("A11I481Cas", New CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_A11I481Cas = False
      End If
      bLeaveIVInRCAlone = winProps.CF_A11I481Cas
      ' A11I517C3 is only needed when A11I481Cas holds. If that term fails, bLeaveIVInRCAlone
      ' stays False and the A11I482Cas branch below gets its turn.
      If bLeaveIVInRCAlone Then
        If winProps.CFNotSet_A11I517C3 Then
          winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_A11I517C3 = False
        End If
        bLeaveIVInRCAlone = winProps.CF_A11I517C3
      End If
    End If
    ' Runs only when the earlier terms all failed, so A11I517C3 may already be cached from the
    ' A11I481Cas branch.
    If Not bLeaveIVInRCAlone Then
      If winProps.CFNotSet_A11I482Cas Then
        winProps.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_A11I482Cas = False
      End If
      bLeaveIVInRCAlone = winProps.CF_A11I482Cas
      If bLeaveIVInRCAlone Then
        If winProps.CFNotSet_A11I517C3 Then
          winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_A11I517C3 = False
        End If
        bLeaveIVInRCAlone = winProps.CF_A11I517C3
      End If
    End If
    ' Example: A11I517C2 False, A11I481Cas True and A11I517C3 True make this True and call R62857.
    ' With A11I517C3 False instead, every term fails and the second block below sets "F".
    If bLeaveIVInRCAlone Then
      rc = GetWindowInstructionValue_Case718_R62857(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
    End If
    ' This block computes (Not A11I517C2 And Not A11I517C3) Or (Not A11I517C2 And A11I517C3 And
    ' Not A11I482Cas And Not A11I481Cas). Conditions that the first block already evaluated come
    ' from the cache here.
    If winProps.CFNotSet_A11I517C2 Then
      winProps.CF_A11I517C2 = CustomCondition("A11I517C2", New CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_A11I517C2 = False
    End If
    bLeaveIVInRCAlone = Not winProps.CF_A11I517C2
    If bLeaveIVInRCAlone Then
      If winProps.CFNotSet_A11I517C3 Then
        winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_A11I517C3 = False
      End If
      bLeaveIVInRCAlone = Not winProps.CF_A11I517C3
    End If
    ' CF_A11I517C2 is read straight from the cache, which the check just above has filled. When
    ' bLeaveIVInRCAlone is False and A11I517C2 is also False, A11I517C3 must be True, so this part
    ' adds the case where neither A11I482Cas nor A11I481Cas holds.
    If Not bLeaveIVInRCAlone AndAlso Not winProps.CF_A11I517C2 Then
      If winProps.CFNotSet_A11I517C3 Then
        winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(oAttributes))
        winProps.CFNotSet_A11I517C3 = False
      End If
      bLeaveIVInRCAlone = winProps.CF_A11I517C3
      If bLeaveIVInRCAlone Then
        If winProps.CFNotSet_A11I482Cas Then
          winProps.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_A11I482Cas = False
        End If
        bLeaveIVInRCAlone = Not winProps.CF_A11I482Cas
      End If
      If bLeaveIVInRCAlone Then
        If winProps.CFNotSet_A11I481Cas Then
          winProps.CF_A11I481Cas = CustomCondition("A11I481Cas", New CustomBOMValueConditionParam(oAttributes))
          winProps.CFNotSet_A11I481Cas = False
        End If
        bLeaveIVInRCAlone = Not winProps.CF_A11I481Cas
      End If
    End If
    ' The two blocks are complements, so in every combination exactly one of them runs.
    If bLeaveIVInRCAlone Then
      ' Example: A11I517C2 False, A11I517C3 True, and A11I481Cas and A11I482Cas both False leave
      ' the first block False. The second block passes through the lines above, and rc becomes "F"
      ' under rule 62864.
      sExpectedVariable = "F"
      rc = sExpectedVariable


      AddHistoryLogEntryStandardValueRule(62864, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetBomValue, BomHistoryTargets.AssemblyInstruction, "F")
    End If

    Return rc
  End Function

#Region "    GetWindowInstructionValue_Case718_R62857() is called from Case718("
  ''' <summary>
  ''' Child of Case718: HasRightSidelite True hands off to R62858, and False sets "F" under rule
  ''' 62863. The caller's winProps is passed through, so conditions cached in Case718 stay cached
  ''' here.
  ''' </summary>
  Private Function GetWindowInstructionValue_Case718_R62857(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV718, ByVal oAttributes As BOMLookupRoutineAttributes) As String
    Dim bResult As Boolean
    Dim sExpectedVariable As String = String.Empty

    If winProps.CFNotSet_HasRightSidelite Then
      winProps.CF_HasRightSidelite = CustomCondition("HasRightSidelite", New CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_HasRightSidelite = False
    End If
    bResult = winProps.CF_HasRightSidelite
    If bResult Then
      ' rc comes back from R62858 only through this assignment, since it is passed by value.
      rc = GetWindowInstructionValue_Case718_R62858(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
    End If
    If winProps.CFNotSet_HasRightSidelite Then
      winProps.CF_HasRightSidelite = CustomCondition("HasRightSidelite", New CustomBOMValueConditionParam(oAttributes))
      winProps.CFNotSet_HasRightSidelite = False
    End If
    ' Negation of the test above on the same cached flag, so exactly one of the two branches acts.
    bResult = Not winProps.CF_HasRightSidelite
    If bResult Then
      sExpectedVariable = "F"


      rc = sExpectedVariable
      AddHistoryLogEntryStandardValueRule(62863, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetBomValue, BomHistoryTargets.AssemblyInstruction, "F")
    End If
    Return rc
  End Function
#End Region

#End Region


#End Region

#End Region
End Class
