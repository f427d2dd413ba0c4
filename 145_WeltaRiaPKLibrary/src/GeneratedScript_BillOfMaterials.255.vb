' Computes bill-of-materials instruction values for a window by testing configured rules against
' the answers recorded for that window. Entry methods such as the Case519, Case520 and Case943
' functions bind one BOMRule to the window, its parent wrapping and its grille app, then wrap the
' window in a typed WindowInfo object that exposes its question answers. Conditional instructions
' in the entry methods choose which per-rule helper runs. The helpers test conditions through
' CSRuleVariableValue and set rc from a lookup table, a fixed string, a custom function or another
' assembly's instruction. The result string rc is passed into each helper and returned from it, so
' a later matching rule overwrites an earlier value, and every assignment is followed by a history
' log entry carrying the new value.
Imports System.Data
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic
Imports ZALDETIA.DataAccessInterface
Imports ZALDETIA.Notifier
Imports ZALDETIA.UIInterface
Imports ZALDETIA.Interface
Imports ZALDETIA.Tools
Imports ZALDETIA.DependencyAnalysis
Imports ZALDETIA.DependencyAnalysis.VeritySaveImportToModel
Imports System.Reflection
Imports System.xml

Imports WeltaRia
Imports ZALDETIA.Database
Imports ZALDETIA.Applications.VeritySubmittal

Partial Public Class GeneratedScript_BillOfMaterials
   Inherits NonCS_BillOfMaterials

#Region "     WINDOW INSTRUCTIONS FUNCTIONS"


   ''' <summary>
   ''' Sets the paint color instruction from the Paint answer. Each of the four rules compares that
   ''' answer with a different string: "Exterior", "Interior", "Yes (Exterior and Interior Same)" or
   ''' "Yes (Exterior and Interior Different)". When no rule matches, rc comes back exactly as the
   ''' caller passed it in, because it is only reassigned inside a matching branch.
   ''' </summary>
   Private Function GetWindowInstructionValue_Case944_R72661(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV944, ByVal oAttributes As BOMLookupRoutineAttributes) As String

      Dim sAnswer As String
      Dim sResult As String = String.Empty
      sAnswer = ""

      ' The rule's main properties are set before its condition is read, so the condition variable
      ' is evaluated while oRule carries this rule's id. Every rule below repeats this step for
      ' the same reason, because oRule is one shared object whose identity changes from rule to
      ' rule.
      oRule.SetMainProperties(72653, 0, 944, 0, 0, 0) 'Instruction Rule "Paint Exterior Color"
      If (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionOrVariable, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Exterior") Then
         ' Lookup properties are set only after the condition has passed, and before the lookup
         ' answer is read, so the answer is evaluated in the lookup context of this rule.
         oRule.SetLookupProperties(141, 166, "Paint Exterior Color")
         sAnswer = CSRuleVariableValue(oRule, New RuleVariable("QV3_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.QuestionOrVariable, winProps.QV3_ColorFinish_ExteriorColorAnswer, RuleSections.Lookup, "Color / Finish", "Exterior Color"))
         ' The table argument "166" matches the second value given to SetLookupProperties. For
         ' example, with Paint = "Exterior", the Exterior Color answer is looked up in table 166
         ' and rc becomes whatever that lookup returns.
         sResult = DataAccess.LookupAttribute(sAnswer, String.Empty, String.Empty, "166")
         rc = sResult 'must be before log entry
         AddHistoryLogEntryLookupTableRule(72653, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Instruction, "Paint Exterior Color")
      End If

      oRule.SetMainProperties(72654, 0, 944, 0, 0, 0) 'Instruction Rule "Paint Interior Color"
      If (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionOrVariable, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Interior") Then
         oRule.SetLookupProperties(69, 89, "Paint Interior Color")
         sAnswer = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_InteriorColorAnswer", RuleVariableTypes.QuestionOrVariable, winProps.QV4_ColorFinish_InteriorColorAnswer, RuleSections.Lookup, "Color / Finish", "Interior Color"))
         ' This branch works like the exterior one, but it reads the Interior Color answer and
         ' looks it up in table "89", which is again the second SetLookupProperties value.
         sResult = DataAccess.LookupAttribute(sAnswer, String.Empty, String.Empty, "89")
         rc = sResult 'must be before log entry
         AddHistoryLogEntryLookupTableRule(72654, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Instruction, "Paint Interior Color")
      End If

      oRule.SetMainProperties(72659, 0, 944, 0, 0, 0) 'Instruction Rule "Paint Color"
      If (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionOrVariable, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)") Then
         oRule.SetLookupProperties(68, 88, "Paint Color")
         sAnswer = CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.QuestionOrVariable, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.Lookup, "Color / Finish", "Paint Color"))
         ' When exterior and interior are the same, the single Paint Color answer is looked up in
         ' table "88" instead of the separate exterior and interior tables.
         sResult = DataAccess.LookupAttribute(sAnswer, String.Empty, String.Empty, "88")
         rc = sResult 'must be before log entry
         AddHistoryLogEntryLookupTableRule(72659, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Instruction, "Paint Color")
      End If

      oRule.SetMainProperties(72660, 0, 944, 0, 0, 0) 'Instruction Rule "Paint"
      If (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.QuestionOrVariable, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)") Then
         ' When the two sides differ, no lookup is done. The fixed text "Multi Color" is used and
         ' is logged as a standard value rule rather than as a lookup table rule.
         sResult = "Multi Color"
         rc = sResult 'must be before log entry
         AddHistoryLogEntryStandardValueRule(72660, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Instruction, "Multi Color")
      End If

      ' rc is either the value passed in or the last value set by a matching rule above.
      Return rc

   End Function

   ''' <summary>
   ''' Always computes the value through the custom function "GetGenericDoorColor", giving it the
   ''' routine attributes, and logs the result under rule 72668.
   ''' </summary>
   Private Function GetWindowInstructionValue_Case944_R72666(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV944, ByVal oAttributes As BOMLookupRoutineAttributes) As String

      Dim sResult As String = String.Empty

      ' The condition is the constant True, so the custom value always replaces whatever rc held
      ' on entry.
      If (True) Then
         sResult = CustomBOMValue("GetGenericDoorColor", New CustomBOMValueParam(oAttributes))
         rc = sResult 'must be before log entry
         AddHistoryLogEntryCustomFunctionRule(72668, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Instruction, "GetGenericDoorColor")
      End If

      Return rc

   End Function

   ''' <summary>
   ''' Builds the same rule context as the other entry methods, but its only rule is unconditional,
   ''' so the instruction value is always the fixed text "Not Scheduled", logged under rule 72639.
   ''' </summary>
   Private Function GetWindowInstructionValue_Case943(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

      Dim rc As String = String.Empty
      Dim win As AWindow = SourceWindow
      Dim MyOldestWrap As MIREVELWrapping = Nothing
      Dim Grille As AGrilleApp = Nothing

      ' win must not be Nothing, because reading ParentWrapping from Nothing throws a
      ' NullReferenceException before any rule runs.
      MyOldestWrap = win.ParentWrapping
      Grille = win.Grilleapp

      Dim oRule As New BOMRule()
      oRule.Window = win
      oRule.Wrapping = MyOldestWrap
      oRule.GrilleApp = Grille

      Dim sResult As String = String.Empty

      If (True) Then

         sResult = "Not Scheduled"

         rc = sResult 'must be before log entry
         AddHistoryLogEntryStandardValueRule(72639, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Instruction, "Not Scheduled")

      End If

      Return rc


   End Function


   ''' <summary>
   ''' Entry point for case 519. It builds the shared rule context and then sends the work to one of
   ''' two helpers, depending on the Mulling Construction Method answer.
   ''' </summary>
   Private Function GetWindowInstructionValue_Case519(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

      Dim rc As String = String.Empty
      Dim win As AWindow = SourceWindow
      Dim MyOldestWrap As MIREVELWrapping = Nothing
      Dim Grille As AGrilleApp = Nothing

      MyOldestWrap = win.ParentWrapping
      Grille = win.Grilleapp

      Dim oRule As New BOMRule()
      oRule.Window = win
      oRule.Wrapping = MyOldestWrap
      oRule.GrilleApp = Grille

      ' winProps supplies the answers that every condition reads. oAttributes is built once here
      ' and passed down so that helpers can call custom functions or other-assembly lookups
      ' without rebuilding it.
      Dim winProps As New WindowInfo_WNAIV519(win)
      Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


      ' Conditional instructions set 0 in the third SetMainProperties slot, while the instruction
      ' rules inside the helpers set 519 there.
      oRule.SetMainProperties(57757, 0, 0, 0, 0, 0) 'Conditional Instruction "Mulling Construction Method"
      ' This test and the one below compare the same answer with "Box to Box - Modular", one for
      ' inequality and one for equality. An answer of "Box to Box - Modular" sends the work to
      ' R57761, and any other answer, including an empty one, sends it to R57757.
      If (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.QuestionOrVariable, winProps.QV2_UnitType_MullingConstructionMethodAnswer, RuleSections.Condition, "Unit Type", "Mulling Construction Method")) <> "Box to Box - Modular") Then
         rc = GetWindowInstructionValue_Case519_R57757(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
      End If

      oRule.SetMainProperties(57761, 0, 0, 0, 0, 0) 'Conditional Instruction "Configuration Operation Venting"
      If (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.QuestionOrVariable, winProps.QV2_UnitType_MullingConstructionMethodAnswer, RuleSections.Condition, "Unit Type", "Mulling Construction Method")) = "Box to Box - Modular") Then
         ' rc is the empty string from its declaration, unless the first branch ran for an answer
         ' that changed before this second read.
         rc = GetWindowInstructionValue_Case519_R57761(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
      End If

      Return rc

   End Function

   ''' <summary>
   ''' Handles non-modular mulling. Panel 1 operation depends on whether iPConf is SatelliteMullion
   ''' and on the swing orientation. Non-satellite units look up the Configuration Operation /
   ''' Venting answer in tables 307 or 415, and satellite units look up the Operation / Venting
   ''' answer in tables 308 or 419. The fixed-sidelite rule is checked last and can overwrite either
   ''' result.
   ''' </summary>
   Private Function GetWindowInstructionValue_Case519_R57757(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV519, ByVal oAttributes As BOMLookupRoutineAttributes) As String

      Dim sAnswer As String
      Dim sResult As String = String.Empty
      sAnswer = ""

      oRule.SetMainProperties(42588, 0, 519, 0, 0, 0) 'Instruction Rule "Panel 1 Operation Sidelite Inswing"
      ' AndAlso short-circuits, so the swing orientation answer is only evaluated when iPConf
      ' already passes.
      If (winProps.iPConf <> ProductConfigurations.SatelliteMullion AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.QuestionOrVariable, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.Condition, "Unit Type", "Swing Orientation")) = "Inswing") Then
         oRule.SetLookupProperties(263, 307, "Panel 1 Operation Sidelite Inswing")
         sAnswer = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.QuestionOrVariable, winProps.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.Lookup, "Unit Type", "Configuration Operation / Venting"))
         sResult = DataAccess.LookupAttribute(sAnswer, String.Empty, String.Empty, "307")
         rc = sResult 'must be before log entry
         AddHistoryLogEntryLookupTableRule(42588, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Instruction, "Panel 1 Operation Sidelite Inswing")
      End If

      oRule.SetMainProperties(55490, 0, 519, 0, 0, 0) 'Instruction Rule "Panel 1 Operation Sidelite Outswing"
      If (winProps.iPConf <> ProductConfigurations.SatelliteMullion AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.QuestionOrVariable, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.Condition, "Unit Type", "Swing Orientation")) = "Outswing") Then
         oRule.SetLookupProperties(357, 415, "Panel 1 Operation Sidelite Outswing")
         sAnswer = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.QuestionOrVariable, winProps.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.Lookup, "Unit Type", "Configuration Operation / Venting"))
         sResult = DataAccess.LookupAttribute(sAnswer, String.Empty, String.Empty, "415")
         rc = sResult 'must be before log entry
         AddHistoryLogEntryLookupTableRule(55490, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Instruction, "Panel 1 Operation Sidelite Outswing")
      End If

      ' This is the satellite counterpart of the inswing rule above. The iPConf test is the
      ' opposite one, so for a given iPConf only one of the two inswing rules can match.
      oRule.SetMainProperties(57731, 0, 519, 0, 0, 0) 'Instruction Rule "Panel 1 Operation Standard Inswing"
      If (winProps.iPConf = ProductConfigurations.SatelliteMullion AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.QuestionOrVariable, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.Condition, "Unit Type", "Swing Orientation")) = "Inswing") Then
         oRule.SetLookupProperties(264, 308, "Panel 1 Operation Standard Inswing")
         sAnswer = CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_OperationVentingAnswer", RuleVariableTypes.QuestionOrVariable, winProps.QV5_UnitType_OperationVentingAnswer, RuleSections.Lookup, "Unit Type", "Operation / Venting"))
         sResult = DataAccess.LookupAttribute(sAnswer, String.Empty, String.Empty, "308")
         rc = sResult 'must be before log entry
         AddHistoryLogEntryLookupTableRule(57731, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Instruction, "Panel 1 Operation Standard Inswing")
      End If

      oRule.SetMainProperties(55491, 0, 519, 0, 0, 0) 'Instruction Rule "Panel 1 Operation Standard Oustwing"
      If (winProps.iPConf = ProductConfigurations.SatelliteMullion AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.QuestionOrVariable, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.Condition, "Unit Type", "Swing Orientation")) = "Outswing") Then
         oRule.SetLookupProperties(361, 419, "Panel 1 Operation Standard Oustwing")
         sAnswer = CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_OperationVentingAnswer", RuleVariableTypes.QuestionOrVariable, winProps.QV5_UnitType_OperationVentingAnswer, RuleSections.Lookup, "Unit Type", "Operation / Venting"))
         sResult = DataAccess.LookupAttribute(sAnswer, String.Empty, String.Empty, "419")
         rc = sResult 'must be before log entry
         AddHistoryLogEntryLookupTableRule(55491, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Instruction, "Panel 1 Operation Standard Oustwing")
      End If

      ' The condition below ORs six groups, and any one of them is enough to produce "SL-FX". The
      ' first four groups require FixedMullion, the "PVC Direct Set" sidelite option and a
      ' non-empty Configuration Operation / Venting answer. The fifth requires
      ' OperableFixedMullion with PVC Direct Set. The sixth requires base product type NonTempered
      ' with PVC Direct Set, whatever iPConf is.
      oRule.SetMainProperties(57487, 0, 519, 0, 0, 0) 'Instruction Rule "Panel Operation Fixed Direct Set Sidelite"
      ' Inswing groups need the configuration answer to start with "SL-DS" or "Direct", and
      ' outswing groups need it to end with "Direct Set Sidelite" or "SL-DS". All four checks
      ' ignore case. The IsNullOrEmpty check runs first, so StartsWith or EndsWith is never called
      ' on Nothing. Example: FixedMullion, PVC Direct Set, answer "sl-ds left", Inswing gives
      ' SL-FX.
      If (((winProps.iPConf = ProductConfigurations.FixedMullion AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.QuestionOrVariable, winProps.QV6_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Condition, "Unit Type", "Direct Set Sidelite Options")) = "PVC Direct Set") AndAlso
         (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.QuestionOrVariable, winProps.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.Condition, "Unit Type", "Configuration Operation / Venting"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.QuestionOrVariable, winProps.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.Condition, "Unit Type", "Configuration Operation / Venting")).StartsWith("SL-DS", StringComparison.InvariantCultureIgnoreCase)) AndAlso
         CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.QuestionOrVariable, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.Condition, "Unit Type", "Swing Orientation")) = "Inswing") OrElse
         ((winProps.iPConf = ProductConfigurations.FixedMullion AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.QuestionOrVariable, winProps.QV6_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Condition, "Unit Type", "Direct Set Sidelite Options")) = "PVC Direct Set") AndAlso
         (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.QuestionOrVariable, winProps.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.Condition, "Unit Type", "Configuration Operation / Venting"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.QuestionOrVariable, winProps.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.Condition, "Unit Type", "Configuration Operation / Venting")).StartsWith("Direct", StringComparison.InvariantCultureIgnoreCase)) AndAlso
         CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.QuestionOrVariable, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.Condition, "Unit Type", "Swing Orientation")) = "Inswing") OrElse
         ((winProps.iPConf = ProductConfigurations.FixedMullion AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.QuestionOrVariable, winProps.QV6_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Condition, "Unit Type", "Direct Set Sidelite Options")) = "PVC Direct Set") AndAlso
         (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.QuestionOrVariable, winProps.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.Condition, "Unit Type", "Configuration Operation / Venting"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.QuestionOrVariable, winProps.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.Condition, "Unit Type", "Configuration Operation / Venting")).EndsWith("Direct Set Sidelite", StringComparison.InvariantCultureIgnoreCase)) AndAlso
         CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.QuestionOrVariable, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.Condition, "Unit Type", "Swing Orientation")) = "Outswing") OrElse
         ((winProps.iPConf = ProductConfigurations.FixedMullion AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.QuestionOrVariable, winProps.QV6_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Condition, "Unit Type", "Direct Set Sidelite Options")) = "PVC Direct Set") AndAlso
         (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.QuestionOrVariable, winProps.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.Condition, "Unit Type", "Configuration Operation / Venting"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.QuestionOrVariable, winProps.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.Condition, "Unit Type", "Configuration Operation / Venting")).EndsWith("SL-DS", StringComparison.InvariantCultureIgnoreCase)) AndAlso
         CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.QuestionOrVariable, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.Condition, "Unit Type", "Swing Orientation")) = "Outswing") OrElse
         (winProps.iPConf = ProductConfigurations.OperableFixedMullion AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.QuestionOrVariable, winProps.QV6_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Condition, "Unit Type", "Direct Set Sidelite Options")) = "PVC Direct Set") OrElse
         (winProps.iBasePType = ProductTypes.NonTempered AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.QuestionOrVariable, winProps.QV6_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Condition, "Unit Type", "Direct Set Sidelite Options")) = "PVC Direct Set")) Then
         ' This rule comes after the four panel operation rules, so when it matches, "SL-FX"
         ' replaces any looked-up operation value.
         sResult = "SL-FX"
         rc = sResult 'must be before log entry
         AddHistoryLogEntryStandardValueRule(57487, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Instruction, "SL-FX")
      End If

      ' If no rule matched, the caller's rc is returned unchanged.
      Return rc

   End Function

   ''' <summary>
   ''' Handles modular ("Box to Box - Modular") mulling. The swing orientation alone chooses between
   ''' tables 308 and 419 for the Operation / Venting answer, and iPConf is not checked. A final
   ''' product type check can then replace that result with another assembly's value.
   ''' </summary>
   Private Function GetWindowInstructionValue_Case519_R57761(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV519, ByVal oAttributes As BOMLookupRoutineAttributes) As String

      Dim sAnswer As String
      Dim sResult As String = String.Empty
      sAnswer = ""

      oRule.SetMainProperties(57758, 0, 519, 0, 0, 0) 'Instruction Rule "Panel 1 Operation Standard Inswing"
      If (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.QuestionOrVariable, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.Condition, "Unit Type", "Swing Orientation")) = "Inswing") Then
         oRule.SetLookupProperties(264, 308, "Panel 1 Operation Standard Inswing")
         sAnswer = CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_OperationVentingAnswer", RuleVariableTypes.QuestionOrVariable, winProps.QV5_UnitType_OperationVentingAnswer, RuleSections.Lookup, "Unit Type", "Operation / Venting"))
         sResult = DataAccess.LookupAttribute(sAnswer, String.Empty, String.Empty, "308")
         rc = sResult 'must be before log entry
         AddHistoryLogEntryLookupTableRule(57758, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Instruction, "Panel 1 Operation Standard Inswing")
      End If

      oRule.SetMainProperties(57759, 0, 519, 0, 0, 0) 'Instruction Rule "Panel 1 Operation Standard Oustwing"
      If (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.QuestionOrVariable, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.Condition, "Unit Type", "Swing Orientation")) = "Outswing") Then
         oRule.SetLookupProperties(361, 419, "Panel 1 Operation Standard Oustwing")
         sAnswer = CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_OperationVentingAnswer", RuleVariableTypes.QuestionOrVariable, winProps.QV5_UnitType_OperationVentingAnswer, RuleSections.Lookup, "Unit Type", "Operation / Venting"))
         sResult = DataAccess.LookupAttribute(sAnswer, String.Empty, String.Empty, "419")
         rc = sResult 'must be before log entry
         AddHistoryLogEntryLookupTableRule(57759, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Instruction, "Panel 1 Operation Standard Oustwing")
      End If


      ' When iPType is 39, the value comes from the "Sidelite Unit Operation" instruction of the
      ' "Unit" assembly and overrides any lookup result above. It is logged as virtual function
      ' rule 57760, together with the assembly and instruction names used.
      If winProps.iPType = 39 Then

         sResult = GetOtherAssemblyInstructionValue(oAttributes, "Unit", "Sidelite Unit Operation")
         ' rc is assigned before the log call, so the log entry records the value taken from the
         ' other assembly.
         rc = sResult
         AddHistoryLogEntryVirtualFunctionRule(57760, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Unit", "Sidelite Unit Operation")

      End If


      Return rc

   End Function


   ''' <summary>
   ''' Entry point for case 520, and it mirrors case 519. It uses WindowInfo_WNAIV520 for the
   ''' answers and conditional instruction ids 57762 and 57765.
   ''' </summary>
   Private Function GetWindowInstructionValue_Case520(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

      Dim rc As String = String.Empty
      Dim win As AWindow = SourceWindow
      Dim MyOldestWrap As MIREVELWrapping = Nothing
      Dim Grille As AGrilleApp = Nothing

      MyOldestWrap = win.ParentWrapping
      Grille = win.Grilleapp

      Dim oRule As New BOMRule()
      oRule.Window = win
      oRule.Wrapping = MyOldestWrap
      oRule.GrilleApp = Grille

      Dim winProps As New WindowInfo_WNAIV520(win)
      Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


      oRule.SetMainProperties(57762, 0, 0, 0, 0, 0) 'Conditional Instruction "Mulling Construction Method"
      ' As in case 519, a Mulling Construction Method answer of "Box to Box - Modular" selects
      ' R57765, and any other answer selects R57762.
      If (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.QuestionOrVariable, winProps.QV2_UnitType_MullingConstructionMethodAnswer, RuleSections.Condition, "Unit Type", "Mulling Construction Method")) <> "Box to Box - Modular") Then
         rc = GetWindowInstructionValue_Case520_R57762(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
      End If

      oRule.SetMainProperties(57765, 0, 0, 0, 0, 0) 'Conditional Instruction "Configuration Operation Venting"
      If (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.QuestionOrVariable, winProps.QV2_UnitType_MullingConstructionMethodAnswer, RuleSections.Condition, "Unit Type", "Mulling Construction Method")) = "Box to Box - Modular") Then
         rc = GetWindowInstructionValue_Case520_R57765(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
      End If

      ' The returned rc is the empty string unless the selected helper assigned a value.
      Return rc
   End Function

#End Region

End Class
