' Computes bill-of-materials instruction values for a window, one private function per instruction
' case, each returning a string. Every case function builds a BOMRule from the window, its parent
' wrapping and its grille app. It then tests its rules in order, and each rule that matches
' overwrites the result and writes a history entry under that rule's id. The last matching rule
' therefore wins, and an empty string comes back when none match. Case 267 and case 944 split into
' helper functions: they pass the current result and the shared WindowInfo object along, and the
' helpers return the possibly updated result.
#If CONFIG <> "PostBuild" Then
Imports System.Math
#End If

Partial Public Class GeneratedScript_BillOfMaterials
   Inherits NonCS_BillOfMaterials

   ''' <summary>
   ''' Always returns the output of the custom routine "GetOverallWidth" for this window and
   ''' assembly, because its single rule has no condition.
   ''' </summary>
   Private Function GetWindowInstructionValue_Case689(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
      Dim rv As String = [String].Empty
      Dim oTempWin As AWindow = SourceWindow
      ' Create the Primitive and Pro Tools as needed
      Dim oWrapping As MIREVELWrapping = Nothing
      Dim oGrille As AGrilleApp = Nothing
      oWrapping = oTempWin.ParentWrapping
      oGrille = oTempWin.Grilleapp
      ' The rule object carries the window, wrapping and grille context, so the rule-variable
      ' lookups in the other cases are evaluated against this window.
      Dim oRule As New BOMRule()
      oRule.Window = oTempWin
      oRule.Wrapping = oWrapping
      oRule.GrilleApp = oGrille
      ' Create the variables and Info Classes that will be used
      Dim sValue As String = [String].Empty
      ' Bundles the window and assembly id; the custom and lookup routines receive the window
      ' context through this object.
      Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
      ' Value Instruction
      If True Then
         'Get the value as a string
         sValue = CustomBOMValue("GetOverallWidth", New CustomBOMValueParam(oAttributes))
         ' Whatever the routine returns, including an empty string, becomes the result without any
         ' conversion.
         rv = sValue
         ' Add history as string
         Me.AddHistoryLogEntryCustomFunctionRule(60274, rv, AssemblyID, InstructionID, -1, -1, BomHistoryActions.LoadValue, BomHistoryTargets.XMLFile, "GetOverallWidth")
      End If

      Return rv
   End Function

   ''' <summary>
   ''' Picks which Frame question supplies a float width, based on the Jamb Width answer and the
   ''' Other Jamb Extension Width answer. As long as each answer reads the same on repeated calls,
   ''' the three rules split the cases so that exactly one rule loads a value.
   ''' </summary>
   Private Function GetWindowInstructionValue_Case984(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
      Dim rv As String = [String].Empty
      Dim oTempWin As AWindow = SourceWindow
      ' Create the Primitive and Pro Tools as needed
      Dim oWrapping As MIREVELWrapping = Nothing
      Dim oGrille As AGrilleApp = Nothing
      oWrapping = oTempWin.ParentWrapping
      oGrille = oTempWin.Grilleapp
      Dim oRule As New BOMRule()
      oRule.Window = oTempWin
      oRule.Wrapping = oWrapping
      oRule.GrilleApp = oGrille
      ' Create the variables and Info Classes that will be used
      Dim sValue As String = [String].Empty
      ' The case-specific WindowInfo supplies the raw answer values that are wrapped in
      ' RuleVariable objects below.
      Dim oWinInfo As New WindowInfo_WNAIV984(oTempWin)
      Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
      ' Value Instruction
      oRule.SetMainProperties(74277, 0, 984, 0, 0, 0)
      ' Rule 74277 applies whenever Jamb Width is anything other than "Other (Jamb Extension
      ' Included)". In that case the Jamb Width float answer is the result.
      If Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Answer, oWinInfo.QV2_Frame_JambWidthAnswer, RuleSections.NotSet, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") Then
         'Get the value as a string
         sValue = GetWindowQuestionCurrentFloatValue(oAttributes, "Frame", "Jamb Width")
         rv = sValue
         ' Add history as string
         Me.AddHistoryLogEntryVirtualFunctionRule(74277, rv, AssemblyID, InstructionID, -1, -1, BomHistoryActions.LoadValue, BomHistoryTargets.XMLFile, "Get Question Float Value (Window)", "Frame", "Jamb Width")
      End If
      ' Rule 74278 applies when Jamb Width is "Other (Jamb Extension Included)" and the extension
      ' answer is not "Custom"; the double negative Not (... <> ...) is simply an equality test.
      ' Example: Jamb Width "Other (Jamb Extension Included)" with some non-Custom extension gives
      ' the "Other Jamb Extension Width" value.
      oRule.SetMainProperties(74278, 0, 984, 0, 0, 0)
      If Not (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Answer, oWinInfo.QV3_Frame_OtherJambExtensionWidthAnswer, RuleSections.NotSet, "Frame", "Other Jamb Extension Width")) = "Custom") AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Answer, oWinInfo.QV2_Frame_JambWidthAnswer, RuleSections.NotSet, "Frame", "Jamb Width")) <> "Other (Jamb Extension Included)") Then
         'Get the value as a string
         sValue = GetWindowQuestionCurrentFloatValue(oAttributes, "Frame", "Other Jamb Extension Width")
         rv = sValue
         ' Add history as string
         Me.AddHistoryLogEntryVirtualFunctionRule(74278, rv, AssemblyID, InstructionID, -1, -1, BomHistoryActions.LoadValue, BomHistoryTargets.XMLFile, "Get Question Float Value (Window)", "Frame", "Other Jamb Extension Width")
      End If
      ' Rule 74279 applies when the extension answer is "Custom" and Jamb Width is "Other (Jamb
      ' Extension Included)". The value then comes from a different question, "Custom Jamb Overall
      ' Width", not from either question that was tested.
      oRule.SetMainProperties(74279, 0, 984, 0, 0, 0)
      If (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Answer, oWinInfo.QV3_Frame_OtherJambExtensionWidthAnswer, RuleSections.NotSet, "Frame", "Other Jamb Extension Width")) = "Custom") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Answer, oWinInfo.QV2_Frame_JambWidthAnswer, RuleSections.NotSet, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") Then
         'Get the value as a string
         sValue = GetWindowQuestionCurrentFloatValue(oAttributes, "Frame", "Custom Jamb Overall Width")
         rv = sValue
         ' Add history as string
         Me.AddHistoryLogEntryVirtualFunctionRule(74279, rv, AssemblyID, InstructionID, -1, -1, BomHistoryActions.LoadValue, BomHistoryTargets.XMLFile, "Get Question Float Value (Window)", "Frame", "Custom Jamb Overall Width")
      End If

      Return rv
   End Function

   ''' <summary>
   ''' Returns the display name of the current answer to the Packaging Type question in the Unit
   ''' Type section, unconditionally, and logs it as rule 70214.
   ''' </summary>
   Private Function GetWindowInstructionValue_Case864(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
      Dim rv As String = [String].Empty
      Dim oTempWin As AWindow = SourceWindow
      ' Create the Primitive and Pro Tools as needed
      Dim oWrapping As MIREVELWrapping = Nothing
      Dim oGrille As AGrilleApp = Nothing
      oWrapping = oTempWin.ParentWrapping
      oGrille = oTempWin.Grilleapp
      Dim oRule As New BOMRule()
      oRule.Window = oTempWin
      oRule.Wrapping = oWrapping
      oRule.GrilleApp = oGrille
      ' Create the variables and Info Classes that will be used
      Dim sValue As String = [String].Empty
      Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
      ' Value Instruction
      If True Then
         'Get the value as a string
         sValue = GetWindowQuestionCurrentAnswerDisplayName(oAttributes, "Unit Type", "Packaging Type")
         rv = sValue
         ' Add history as string
         Me.AddHistoryLogEntryVirtualFunctionRule(70214, rv, AssemblyID, InstructionID, -1, -1, BomHistoryActions.LoadValue, BomHistoryTargets.XMLFile, "Get Question Current Answer Display Name (Window)", "Unit Type", "Packaging Type")
      End If

      Return rv
   End Function

   ''' <summary>
   ''' Returns "Yes" when the custom condition IsFramePainted holds; otherwise it returns the empty
   ''' initial value, and no history entry is written.
   ''' </summary>
   Private Function GetWindowInstructionValue_Case948(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
      Dim rv As String = [String].Empty
      Dim oTempWin As AWindow = SourceWindow
      ' Create the Primitive and Pro Tools as needed
      Dim oWrapping As MIREVELWrapping = Nothing
      Dim oGrille As AGrilleApp = Nothing
      oWrapping = oTempWin.ParentWrapping
      oGrille = oTempWin.Grilleapp
      Dim oRule As New BOMRule()
      oRule.Window = oTempWin
      oRule.Wrapping = oWrapping
      oRule.GrilleApp = oGrille
      ' Create the variables and Info Classes that will be used
      Dim sValue As String = [String].Empty
      Dim oWinInfo As New WindowInfo_WNAIV948(oTempWin)
      Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
      ' Value Instruction
      If oWinInfo.CFNotSet_IsFramePainted Then
         oWinInfo.CF_IsFramePainted = CustomCondition("IsFramePainted", New CustomBOMValueConditionParam(oAttributes))
         oWinInfo.CFNotSet_IsFramePainted = False
      End If
      If oWinInfo.CF_IsFramePainted Then
         'Get the value as a string
         sValue = "Yes"
         rv = sValue
         ' Add history as string
         Me.AddHistoryLogEntryStandardValueRule(72700, rv, AssemblyID, InstructionID, -1, -1, BomHistoryActions.LoadValue, BomHistoryTargets.XMLFile, "Yes")
      End If

      Return rv
   End Function

   ''' <summary>
   ''' Same shape as case 948, but tests IsGlassMouldingPainted and logs rule 72701 when it returns
   ''' "Yes". It returns an empty string when the condition is false.
   ''' </summary>
   Private Function GetWindowInstructionValue_Case947(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
      Dim rv As String = [String].Empty
      Dim oTempWin As AWindow = SourceWindow
      ' Create the Primitive and Pro Tools as needed
      Dim oWrapping As MIREVELWrapping = Nothing
      Dim oGrille As AGrilleApp = Nothing
      oWrapping = oTempWin.ParentWrapping
      oGrille = oTempWin.Grilleapp
      Dim oRule As New BOMRule()
      oRule.Window = oTempWin
      oRule.Wrapping = oWrapping
      oRule.GrilleApp = oGrille
      ' Create the variables and Info Classes that will be used
      Dim sValue As String = [String].Empty
      Dim oWinInfo As New WindowInfo_WNAIV947(oTempWin)
      Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
      ' Value Instruction
      If oWinInfo.CFNotSet_IsGlassMouldingPainted Then
         oWinInfo.CF_IsGlassMouldingPainted = CustomCondition("IsGlassMouldingPainted", New CustomBOMValueConditionParam(oAttributes))
         oWinInfo.CFNotSet_IsGlassMouldingPainted = False
      End If
      If oWinInfo.CF_IsGlassMouldingPainted Then
         'Get the value as a string
         sValue = "Yes"
         rv = sValue
         ' Add history as string
         Me.AddHistoryLogEntryStandardValueRule(72701, rv, AssemblyID, InstructionID, -1, -1, BomHistoryActions.LoadValue, BomHistoryTargets.XMLFile, "Yes")
      End If

      Return rv
   End Function

   ''' <summary>
   ''' Same shape as case 948, but tests IsSlabPainted and logs rule 72702. The result is "Yes" or
   ''' an empty string.
   ''' </summary>
   Private Function GetWindowInstructionValue_Case946(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
      Dim rv As String = [String].Empty
      Dim oTempWin As AWindow = SourceWindow
      ' Create the Primitive and Pro Tools as needed
      Dim oWrapping As MIREVELWrapping = Nothing
      Dim oGrille As AGrilleApp = Nothing
      oWrapping = oTempWin.ParentWrapping
      oGrille = oTempWin.Grilleapp
      Dim oRule As New BOMRule()
      oRule.Window = oTempWin
      oRule.Wrapping = oWrapping
      oRule.GrilleApp = oGrille
      ' Create the variables and Info Classes that will be used
      Dim sValue As String = [String].Empty
      Dim oWinInfo As New WindowInfo_WNAIV946(oTempWin)
      Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
      ' Value Instruction
      If oWinInfo.CFNotSet_IsSlabPainted Then
         oWinInfo.CF_IsSlabPainted = CustomCondition("IsSlabPainted", New CustomBOMValueConditionParam(oAttributes))
         oWinInfo.CFNotSet_IsSlabPainted = False
      End If
      If oWinInfo.CF_IsSlabPainted Then
         'Get the value as a string
         sValue = "Yes"
         rv = sValue
         ' Add history as string
         Me.AddHistoryLogEntryStandardValueRule(72702, rv, AssemblyID, InstructionID, -1, -1, BomHistoryActions.LoadValue, BomHistoryTargets.XMLFile, "Yes")
      End If

      Return rv
   End Function

   ''' <summary>
   ''' Always returns the constant "0" and logs it as rule 72708. No WindowInfo or lookup attributes
   ''' are needed because nothing is looked up.
   ''' </summary>
   Private Function GetWindowInstructionValue_Case950(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
      Dim rv As String = [String].Empty
      Dim oTempWin As AWindow = SourceWindow
      ' Create the Primitive and Pro Tools as needed
      Dim oWrapping As MIREVELWrapping = Nothing
      Dim oGrille As AGrilleApp = Nothing
      oWrapping = oTempWin.ParentWrapping
      oGrille = oTempWin.Grilleapp
      Dim oRule As New BOMRule()
      oRule.Window = oTempWin
      oRule.Wrapping = oWrapping
      oRule.GrilleApp = oGrille
      ' Create the variables and Info Classes that will be used
      Dim sValue As String = [String].Empty
      ' Value Instruction
      If True Then
         'Get the value as a string
         sValue = "0"
         rv = sValue
         ' Add history as string
         Me.AddHistoryLogEntryStandardValueRule(72708, rv, AssemblyID, InstructionID, -1, -1, BomHistoryActions.LoadValue, BomHistoryTargets.XMLFile, "0")
      End If

      Return rv
   End Function

   ''' <summary>
   ''' Always returns the constant "0" and logs it as rule 72709.
   ''' </summary>
   Private Function GetWindowInstructionValue_Case945(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
      Dim rv As String = [String].Empty
      Dim oTempWin As AWindow = SourceWindow
      ' Create the Primitive and Pro Tools as needed
      Dim oWrapping As MIREVELWrapping = Nothing
      Dim oGrille As AGrilleApp = Nothing
      oWrapping = oTempWin.ParentWrapping
      oGrille = oTempWin.Grilleapp
      Dim oRule As New BOMRule()
      oRule.Window = oTempWin
      oRule.Wrapping = oWrapping
      oRule.GrilleApp = oGrille
      ' Create the variables and Info Classes that will be used
      Dim sValue As String = [String].Empty
      ' Value Instruction
      If True Then
         'Get the value as a string
         sValue = "0"
         rv = sValue
         ' Add history as string
         Me.AddHistoryLogEntryStandardValueRule(72709, rv, AssemblyID, InstructionID, -1, -1, BomHistoryActions.LoadValue, BomHistoryTargets.XMLFile, "0")
      End If

      Return rv
   End Function

   ''' <summary>
   ''' Always returns the constant "0" and logs it as rule 72710.
   ''' </summary>
   Private Function GetWindowInstructionValue_Case949(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
      Dim rv As String = [String].Empty
      Dim oTempWin As AWindow = SourceWindow
      ' Create the Primitive and Pro Tools as needed
      Dim oWrapping As MIREVELWrapping = Nothing
      Dim oGrille As AGrilleApp = Nothing
      oWrapping = oTempWin.ParentWrapping
      oGrille = oTempWin.Grilleapp
      Dim oRule As New BOMRule()
      oRule.Window = oTempWin
      oRule.Wrapping = oWrapping
      oRule.GrilleApp = oGrille
      ' Create the variables and Info Classes that will be used
      Dim sValue As String = [String].Empty
      ' Value Instruction
      If True Then
         'Get the value as a string
         sValue = "0"
         rv = sValue
         ' Add history as string
         Me.AddHistoryLogEntryStandardValueRule(72710, rv, AssemblyID, InstructionID, -1, -1, BomHistoryActions.LoadValue, BomHistoryTargets.XMLFile, "0")
      End If

      Return rv
   End Function

   ''' <summary>
   ''' Chooses the finish description by base product type. Types whose name contains "Sliding", in
   ''' any letter case, go to one helper, and all others go to the other.
   ''' </summary>
   Private Function GetWindowInstructionValue_Case267(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
      Dim rv As String = [String].Empty
      Dim oTempWin As AWindow = SourceWindow
      ' Create the Primitive and Pro Tools as needed
      Dim oWrapping As MIREVELWrapping = Nothing
      Dim oGrille As AGrilleApp = Nothing
      oWrapping = oTempWin.ParentWrapping
      oGrille = oTempWin.Grilleapp
      Dim oRule As New BOMRule()
      oRule.Window = oTempWin
      oRule.Wrapping = oWrapping
      oRule.GrilleApp = oGrille
      ' Create the variables and Info Classes that will be used
      Dim oWinInfo As New WindowInfo_WNAIV267(oTempWin)
      Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
      ' Value Instruction
      If Not (Not ([String].IsNullOrEmpty(oWinInfo.sBasePType)) AndAlso oWinInfo.sBasePType.IndexOf("Sliding", System.StringComparison.InvariantCultureIgnoreCase) >= 0) Then
         ' The current result, still empty here, is passed in and the helper's return replaces it.
         rv = GetWindowInstructionValue_Case267_R69055(AssemblyID, InstructionID, rv, oRule, oWinInfo, oAttributes)
      End If
      ' Example: a type named "Sliding Patio" matches regardless of case, so only the second
      ' helper runs and its value is returned.
      If (Not ([String].IsNullOrEmpty(oWinInfo.sBasePType)) AndAlso oWinInfo.sBasePType.IndexOf("Sliding", System.StringComparison.InvariantCultureIgnoreCase) >= 0) Then
         rv = GetWindowInstructionValue_Case267_R69057(AssemblyID, InstructionID, rv, oRule, oWinInfo, oAttributes)
      End If

      Return rv
   End Function

   ''' <summary>
   ''' Maps the painted and stained custom conditions to one of four labels. Painted only gives
   ''' "Painted", stained only gives "Stained", both give "Painted+Stained", and neither gives "Not
   ''' Painted". The four rules cover every combination, so exactly one of them sets the result.
   ''' </summary>
   Private Function GetWindowInstructionValue_Case267_R69055(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
      Dim sReturn As String = [String].Empty
      ' Each rule repeats the lazy-evaluation guards for both conditions, so whichever rule runs
      ' first triggers each custom call at most once. Later guards find the NotSet flags cleared
      ' and do nothing.
      If winProps.CFNotSet_IsAnyWindowPainted Then
         winProps.CF_IsAnyWindowPainted = CustomCondition("IsAnyWindowPainted", New CustomBOMValueConditionParam(oAttributes))
         winProps.CFNotSet_IsAnyWindowPainted = False
      End If
      ' IsAnyWindowStained is fetched here only when painted is True. The guard at the next rule
      ' fetches it when painted is False, so it is known before any rule reads it.
      If winProps.CF_IsAnyWindowPainted AndAlso winProps.CFNotSet_IsAnyWindowStained Then
         winProps.CF_IsAnyWindowStained = CustomCondition("IsAnyWindowStained", New CustomBOMValueConditionParam(oAttributes))
         winProps.CFNotSet_IsAnyWindowStained = False
      End If
      ' Because = binds tighter than AndAlso, this reads as painted AndAlso (stained = False).
      ' Example: painted True and stained False gives "Painted" under rule 46923.
      If winProps.CF_IsAnyWindowPainted AndAlso winProps.CF_IsAnyWindowStained = False Then
         sReturn = "Painted"
         rc = sReturn
         ' Add history as string
         Me.AddHistoryLogEntryStandardValueRule(46923, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.LoadValue, BomHistoryTargets.XMLFile, "Painted")
      End If
      If winProps.CFNotSet_IsAnyWindowPainted Then
         winProps.CF_IsAnyWindowPainted = CustomCondition("IsAnyWindowPainted", New CustomBOMValueConditionParam(oAttributes))
         winProps.CFNotSet_IsAnyWindowPainted = False
      End If
      If winProps.CF_IsAnyWindowPainted = False AndAlso winProps.CFNotSet_IsAnyWindowStained Then
         winProps.CF_IsAnyWindowStained = CustomCondition("IsAnyWindowStained", New CustomBOMValueConditionParam(oAttributes))
         winProps.CFNotSet_IsAnyWindowStained = False
      End If
      ' Example: painted False and stained True gives "Stained", logged as rule 65538.
      If winProps.CF_IsAnyWindowPainted = False AndAlso winProps.CF_IsAnyWindowStained Then
         sReturn = "Stained"
         rc = sReturn
         ' Add history as string
         Me.AddHistoryLogEntryStandardValueRule(65538, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.LoadValue, BomHistoryTargets.XMLFile, "Stained")
      End If
      If winProps.CFNotSet_IsAnyWindowPainted Then
         winProps.CF_IsAnyWindowPainted = CustomCondition("IsAnyWindowPainted", New CustomBOMValueConditionParam(oAttributes))
         winProps.CFNotSet_IsAnyWindowPainted = False
      End If
      If winProps.CF_IsAnyWindowPainted AndAlso winProps.CFNotSet_IsAnyWindowStained Then
         winProps.CF_IsAnyWindowStained = CustomCondition("IsAnyWindowStained", New CustomBOMValueConditionParam(oAttributes))
         winProps.CFNotSet_IsAnyWindowStained = False
      End If
      ' Example: both conditions True give "Painted+Stained", logged as rule 65539.
      If winProps.CF_IsAnyWindowPainted AndAlso winProps.CF_IsAnyWindowStained Then
         sReturn = "Painted+Stained"
         rc = sReturn
         ' Add history as string
         Me.AddHistoryLogEntryStandardValueRule(65539, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.LoadValue, BomHistoryTargets.XMLFile, "Painted+Stained")
      End If
      If winProps.CFNotSet_IsAnyWindowPainted Then
         winProps.CF_IsAnyWindowPainted = CustomCondition("IsAnyWindowPainted", New CustomBOMValueConditionParam(oAttributes))
         winProps.CFNotSet_IsAnyWindowPainted = False
      End If
      If winProps.CF_IsAnyWindowPainted = False AndAlso winProps.CFNotSet_IsAnyWindowStained Then
         winProps.CF_IsAnyWindowStained = CustomCondition("IsAnyWindowStained", New CustomBOMValueConditionParam(oAttributes))
         winProps.CFNotSet_IsAnyWindowStained = False
      End If
      ' Example: both conditions False give "Not Painted", logged as rule 46925.
      If winProps.CF_IsAnyWindowPainted = False AndAlso winProps.CF_IsAnyWindowStained = False Then
         sReturn = "Not Painted"
         rc = sReturn
         ' Add history as string
         Me.AddHistoryLogEntryStandardValueRule(46925, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.LoadValue, BomHistoryTargets.XMLFile, "Not Painted")
      End If

      ' The returned value is the label of whichever rule fired, replacing the value that was
      ' passed in.
      Return rc
   End Function

   ''' <summary>
   ''' For sliding types the result starts as "Not Painted" and is upgraded to "Painted" when the
   ''' Paint answer shows a real choice. When that happens, both history entries are written.
   ''' </summary>
   Private Function GetWindowInstructionValue_Case267_R69057(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String
      Dim sReturn As String = [String].Empty
      ' This default rule always fires and logs 69058, so the result is never left empty.
      If True Then
         sReturn = "Not Painted"
         rc = sReturn
         ' Add history as string
         Me.AddHistoryLogEntryStandardValueRule(69058, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.LoadValue, BomHistoryTargets.XMLFile, "Not Painted")
      End If
      ' The rule is stamped with id 67056's neighbour and the case number 267 before the Paint
      ' answer is read, matching the id logged if the rule fires.
      oRule.SetMainProperties(69056, 0, 267, 0, 0, 0)
      ' The Paint answer is read twice, once for each test. Any answer other than "Unanswered" and
      ' "No" overwrites the default with "Painted" under rule 69056.
      If Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.NotSet, "Color / Finish", "Paint")) = "Unanswered") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winProps.QV2_ColorFinish_PaintAnswer, RuleSections.NotSet, "Color / Finish", "Paint")) <> "No") Then
         sReturn = "Painted"
         rc = sReturn
         ' Add history as string
         Me.AddHistoryLogEntryStandardValueRule(69056, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.LoadValue, BomHistoryTargets.XMLFile, "Painted")
      End If

      Return rc
   End Function

   ''' <summary>
   ''' Answers "No" when the Paint question is "No" or "Unanswered"; otherwise it hands the decision
   ''' to a helper that splits on product type.
   ''' </summary>
   Private Function GetWindowInstructionValue_Case944(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
      Dim rv As String = [String].Empty
      Dim oTempWin As AWindow = SourceWindow
      ' Create the Primitive and Pro Tools as needed
      Dim oWrapping As MIREVELWrapping = Nothing
      Dim oGrille As AGrilleApp = Nothing
      oWrapping = oTempWin.ParentWrapping
      oGrille = oTempWin.Grilleapp
      Dim oRule As New BOMRule()
      oRule.Window = oTempWin
      oRule.Wrapping = oWrapping
      oRule.GrilleApp = oGrille
      ' Create the variables and Info Classes that will be used
      Dim sValue As String = [String].Empty
      Dim oWinInfo As New WindowInfo_WNAIV944(oTempWin)
      Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
      ' Value Instruction
      oRule.SetMainProperties(72669, 0, 944, 0, 0, 0)
      If CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, oWinInfo.QV2_ColorFinish_PaintAnswer, RuleSections.NotSet, "Color / Finish", "Paint")) = "No" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, oWinInfo.QV2_ColorFinish_PaintAnswer, RuleSections.NotSet, "Color / Finish", "Paint")) = "Unanswered" Then
         'Get the value as a string
         sValue = "No"
         rv = sValue
         ' Add history as string
         Me.AddHistoryLogEntryStandardValueRule(72669, rv, AssemblyID, InstructionID, -1, -1, BomHistoryActions.LoadValue, BomHistoryTargets.XMLFile, "No")
      End If
      ' This stamp uses 0 in the third argument where the other stamps use the case number; the
      ' rule id 72671 matches the helper it leads into.
      oRule.SetMainProperties(72671, 0, 0, 0, 0, 0)
      ' By De Morgan this is the negation of the "No" OrElse "Unanswered" test above, so the
      ' helper runs only for a real paint choice.
      If Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, oWinInfo.QV2_ColorFinish_PaintAnswer, RuleSections.NotSet, "Color / Finish", "Paint")) = "No") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, oWinInfo.QV2_ColorFinish_PaintAnswer, RuleSections.NotSet, "Color / Finish", "Paint")) <> "Unanswered") Then
         rv = GetWindowInstructionValue_Case944_R72671(AssemblyID, InstructionID, rv, oRule, oWinInfo, oAttributes)
      End If

      Return rv
   End Function

   ''' <summary>
   ''' Splits the painted case on base product type, using the same case-insensitive "Sliding" test
   ''' as case 267. A null or empty type counts as non-sliding.
   ''' </summary>
   Private Function GetWindowInstructionValue_Case944_R72671(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV944, ByVal oAttributes As BOMLookupRoutineAttributes) As String
      ' Sliding types take the value from the 72661 helper, which receives and may replace the
      ' running result rc.
      If Not ([String].IsNullOrEmpty(winProps.sBasePType)) AndAlso winProps.sBasePType.IndexOf("Sliding", System.StringComparison.InvariantCultureIgnoreCase) >= 0 Then
         rc = GetWindowInstructionValue_Case944_R72661(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
      End If
      ' This condition is the exact negation of the one above, so only one of the two helpers runs
      ' for any window.
      If Not (Not ([String].IsNullOrEmpty(winProps.sBasePType)) AndAlso winProps.sBasePType.IndexOf("Sliding", System.StringComparison.InvariantCultureIgnoreCase) >= 0) Then
         rc = GetWindowInstructionValue_Case944_R72666(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
      End If

      ' Returns whatever the chosen helper produced, which the caller then uses as the case 944
      ' result.
      Return rc
   End Function

End Class
