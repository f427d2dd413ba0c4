' Computes three string-valued window instructions for a bill of materials by running rules in a
' fixed order, where each rule that fires replaces or adjusts a running CurrentValue. Each
' function binds a BOMRule to the window, its parent wrapping and its grille application, builds a
' per-case window info object, and builds lookup attributes used to read other instructions of the
' current assembly or window dimensions. Before each conditional rule, SetMainProperties retags
' the shared BOMRule, and the CSRuleVariableValue lookups in that rule's condition then read
' through it. Every step that changes the value writes a history entry with its rule number and
' operation, so the log shows how the returned string was reached.
Imports WeltaRia
Partial Public Class GeneratedScript_BillOfMaterials
 Inherits NonCS_BillOfMaterials


#Region "Window Instruction Get Value Functions"
#Region "GetWindowInstructionValue_Case126"
 ''' <summary>
 ''' Returns the current assembly's "Glass Cut Out Width", unless the door or sidelite glass size
 ''' answer contains "Half", in which case it returns ".005". For example, a door answer of "Half
 ''' Lite" gives ".005". An empty door answer with a sidelite answer of "Full" leaves the width
 ''' unchanged.
 ''' </summary>
 Private Function GetWindowInstructionValue_Case126(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
   ' Acts as a 0/1 flag. It becomes 1 once either glass size answer is found to contain "Half",
   ' and a nonzero value selects the override rule below.
   Dim m_args As Integer
   Dim CurrentValue As String = String.Empty
   Dim CurrentWindow As AWindow = SourceWindow
   Dim CurrentWrapping As MIREVELWrapping = Nothing
   Dim CurrentVSAGrilleApplication As AGrilleApp = Nothing
   CurrentWrapping = CurrentWindow.ParentWrapping
   CurrentVSAGrilleApplication = CurrentWindow.Grilleapp
   ' Shared by every conditional rule in this function. SetMainProperties re-points it at each
   ' rule before that rule's variables are read.
   Dim CurrentBOMRule As New BOMRule
   CurrentBOMRule.Window = CurrentWindow
   CurrentBOMRule.Wrapping = CurrentWrapping
   CurrentBOMRule.GrilleApp = CurrentVSAGrilleApplication
   Dim GetCurrentValueTemp As String = String.Empty
   Dim bvi As New WindowInfo_WNAIV126(CurrentWindow)
   Dim LookupRoutineAttributes126 As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
   ' This block always runs, so the looked-up width becomes the default result before any
   ' condition is checked.
   If True Then
     GetCurrentValueTemp = GetOtherAssemblyInstructionValue(LookupRoutineAttributes126, "Current Assembly", "Glass Cut Out Width")
     CurrentValue = GetCurrentValueTemp
     AddHistoryLogEntryVirtualFunctionRule(10362, CurrentValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.StandardValue, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Cut Out Width")
   End If
   ' The first argument is the same rule number that the override below logs, so the condition
   ' lookups and the history entry carry the same number.
   CurrentBOMRule.SetMainProperties(60405, 0, 126, 0, 0, 0)
   ' The lookup is called twice: once for the empty check, and once for the case-insensitive
   ' search. A null or empty answer counts as "not Half" and leaves the flag at 0.
   If String.IsNullOrEmpty(CSRuleVariableValue(CurrentBOMRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.Manual, bvi.QV2_DoorPanel_GlassSizeAnswer, RuleSections.NONE, "Door Panel", "Glass Size"))) OrElse CSRuleVariableValue(CurrentBOMRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.Manual, bvi.QV2_DoorPanel_GlassSizeAnswer, RuleSections.NONE, "Door Panel", "Glass Size")).IndexOf("Half", System.StringComparison.InvariantCultureIgnoreCase) < 0 Then
     m_args = 0
   Else
     m_args = 1
   End If
   ' The sidelite answer is consulted only when the door answer did not already set the flag, so a
   ' "Half" door answer short-circuits this check.
   If 0 = m_args Then
     If String.IsNullOrEmpty(CSRuleVariableValue(CurrentBOMRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.Manual, bvi.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.NONE, "Sidelite Panel", "Sidelite Glass Size"))) OrElse CSRuleVariableValue(CurrentBOMRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.Manual, bvi.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.NONE, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Half", System.StringComparison.InvariantCultureIgnoreCase) < 0 Then
       m_args = 0
     Else
       m_args = 1
     End If
   End If
   ' When neither answer contains "Half", this is skipped and the width from the first rule is
   ' returned as is.
   If 0 <> m_args Then
     GetCurrentValueTemp = ".005"
     CurrentValue = GetCurrentValueTemp
     AddHistoryLogEntryStandardValueRule(60405, CurrentValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.StandardValue, ".005")
   End If
   Return CurrentValue
 End Function
#End Region
#Region "GetWindowInstructionValue_Case127"
 ''' <summary>
 ''' Works the same way as case 126, but starts from "Glass Cut Out Height" and uses rule numbers
 ''' 10364 and 60406. A "Half" door or sidelite glass size answer replaces the height with ".005".
 ''' </summary>
 Private Function GetWindowInstructionValue_Case127(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
   Dim m_args As Integer
   Dim CurrentValue As String = String.Empty
   Dim CurrentWindow As AWindow = SourceWindow
   Dim CurrentWrapping As MIREVELWrapping = Nothing
   Dim CurrentVSAGrilleApplication As AGrilleApp = Nothing
   CurrentWrapping = CurrentWindow.ParentWrapping
   CurrentVSAGrilleApplication = CurrentWindow.Grilleapp
   Dim CurrentBOMRule As New BOMRule
   CurrentBOMRule.Window = CurrentWindow
   CurrentBOMRule.Wrapping = CurrentWrapping
   CurrentBOMRule.GrilleApp = CurrentVSAGrilleApplication
   Dim GetCurrentValueTemp As String = String.Empty
   Dim bvi As New WindowInfo_WNAIV127(CurrentWindow)
   Dim LookupRoutineAttributes127 As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
   If True Then
     GetCurrentValueTemp = GetOtherAssemblyInstructionValue(LookupRoutineAttributes127, "Current Assembly", "Glass Cut Out Height")
     CurrentValue = GetCurrentValueTemp
     AddHistoryLogEntryVirtualFunctionRule(10364, CurrentValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.StandardValue, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Cut Out Height")
   End If
   CurrentBOMRule.SetMainProperties(60406, 0, 127, 0, 0, 0)
   If String.IsNullOrEmpty(CSRuleVariableValue(CurrentBOMRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.Manual, bvi.QV2_DoorPanel_GlassSizeAnswer, RuleSections.NONE, "Door Panel", "Glass Size"))) OrElse CSRuleVariableValue(CurrentBOMRule, New RuleVariable("QV2_DoorPanel_GlassSizeAnswer", RuleVariableTypes.Manual, bvi.QV2_DoorPanel_GlassSizeAnswer, RuleSections.NONE, "Door Panel", "Glass Size")).IndexOf("Half", System.StringComparison.InvariantCultureIgnoreCase) < 0 Then
     m_args = 0
   Else
     m_args = 1
   End If
   If 0 = m_args Then
     If String.IsNullOrEmpty(CSRuleVariableValue(CurrentBOMRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.Manual, bvi.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.NONE, "Sidelite Panel", "Sidelite Glass Size"))) OrElse CSRuleVariableValue(CurrentBOMRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.Manual, bvi.QV4_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.NONE, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Half", System.StringComparison.InvariantCultureIgnoreCase) < 0 Then
       m_args = 0
     Else
       m_args = 1
     End If
   End If
   If 0 <> m_args Then
     GetCurrentValueTemp = ".005"
     CurrentValue = GetCurrentValueTemp
     AddHistoryLogEntryStandardValueRule(60406, CurrentValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.StandardValue, ".005")
   End If
   Return CurrentValue
 End Function
#End Region
#Region "GetWindowInstructionValue_Case128"
 ''' <summary>
 ''' Builds a value through up to ten ordered rules. The early rules adjust the running value
 ''' arithmetically, and several later rules discard it and start again from a new base.
 ''' </summary>
 Private Function GetWindowInstructionValue_Case128(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
   Dim m_args As Integer
   Dim CurrentValue As String = String.Empty
   Dim CurrentWindow As AWindow = SourceWindow
   Dim CurrentWrapping As MIREVELWrapping = Nothing
   Dim CurrentVSAGrilleApplication As AGrilleApp = Nothing
   CurrentWrapping = CurrentWindow.ParentWrapping
   CurrentVSAGrilleApplication = CurrentWindow.Grilleapp
   Dim CurrentBOMRule As New BOMRule
   CurrentBOMRule.Window = CurrentWindow
   CurrentBOMRule.Wrapping = CurrentWrapping
   CurrentBOMRule.GrilleApp = CurrentVSAGrilleApplication
   ' Holds the right-hand operand of each arithmetic step, whether it comes from a lookup or from
   ' a literal such as "3" or "2".
   Dim OtherValue As String = String.Empty
   ' Receives the numeric form of CurrentValue from FormatAsSingle. OtherAsSingle does the same
   ' for OtherValue.
   Dim AsSingle As Single = 0
   Dim OtherAsSingle As Single = 0
   Dim bvi As New WindowInfo_WNAIV128(CurrentWindow)
   Dim LookupRoutineAttributes128 As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
   ' This block always runs. It sets the base to "KVAL.1.61.10" minus "Glass Cut Out Width". For
   ' example, 40 and 10 give 30.
   If True Then
     OtherValue = GetOtherAssemblyInstructionValue(LookupRoutineAttributes128, "Current Assembly", "KVAL.1.61.10")
     CurrentValue = OtherValue
     AddHistoryLogEntryVirtualFunctionRule(10365, CurrentValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.StandardValue, "Get Other Assembly Instruction Value", "Current Assembly", "KVAL.1.61.10")
     OtherValue = GetOtherAssemblyInstructionValue(LookupRoutineAttributes128, "Current Assembly", "Glass Cut Out Width")
     ' This is the shared arithmetic pattern. When both sides convert, the result is written back
     ' as a string. When only the right side fails, the result becomes that right-side text. When
     ' the left side fails and is non-empty, it passes through unchanged. When the left side is
     ' empty, it becomes the m_sError text, formatted with the rule number and the verb.
     If FormatAsSingle(CurrentValue, AsSingle) Then
       If FormatAsSingle(OtherValue, OtherAsSingle) Then
         AsSingle = AsSingle - OtherAsSingle
         CurrentValue = SingleToString(AsSingle)
       Else
         CurrentValue = OtherValue
       End If
     ElseIf CurrentValue.Length = 0 Then
       CurrentValue = String.Format(m_sError, "58551", "subtract from")
     End If
     AddHistoryLogEntryVirtualFunctionRule(58551, CurrentValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.StandardValue, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Cut Out Width")
   End If
   CurrentBOMRule.SetMainProperties(58562, 0, 128, 0, 0, 0)
   ' When either the door or the sidelite glass quantity answer equals "2", the cut-out width is
   ' subtracted a second time. Continuing the example, 30 - 10 = 20.
   If CSRuleVariableValue(CurrentBOMRule, New RuleVariable("QV2_DoorPanel_GlassQuantityAnswer", RuleVariableTypes.Manual, bvi.QV2_DoorPanel_GlassQuantityAnswer, RuleSections.NONE, "Door Panel", "Glass Quantity")) = "2" OrElse CSRuleVariableValue(CurrentBOMRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassQuantityAnswer", RuleVariableTypes.Manual, bvi.QV4_SidelitePanel_SideliteGlassQuantityAnswer, RuleSections.NONE, "Sidelite Panel", "Sidelite Glass Quantity")) = "2" Then
     OtherValue = GetOtherAssemblyInstructionValue(LookupRoutineAttributes128, "Current Assembly", "Glass Cut Out Width")
     If FormatAsSingle(CurrentValue, AsSingle) Then
       If FormatAsSingle(OtherValue, OtherAsSingle) Then
         AsSingle = AsSingle - OtherAsSingle
         CurrentValue = SingleToString(AsSingle)
       Else
         CurrentValue = OtherValue
       End If
     ElseIf CurrentValue.Length = 0 Then
       CurrentValue = String.Format(m_sError, "58562", "subtract from")
     End If
     AddHistoryLogEntryVirtualFunctionRule(58562, CurrentValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.StandardValue, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Cut Out Width")
   End If
   CurrentBOMRule.SetMainProperties(58553, 0, 128, 0, 0, 0)
   ' AndAlso binds tighter than OrElse, so this means a width of at most 29.75 together with
   ' either quantity equal to "2". Together with the next rule, exactly one of the two applies
   ' when a quantity is "2". For example, a panel width of 28 gives 20 - 3 = 17.
   If bvi.DV5_PanelWidthValue <= 29.75 AndAlso CSRuleVariableValue(CurrentBOMRule, New RuleVariable("QV2_DoorPanel_GlassQuantityAnswer", RuleVariableTypes.Manual, bvi.QV2_DoorPanel_GlassQuantityAnswer, RuleSections.NONE, "Door Panel", "Glass Quantity")) = "2" OrElse bvi.DV5_PanelWidthValue <= 29.75 AndAlso CSRuleVariableValue(CurrentBOMRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassQuantityAnswer", RuleVariableTypes.Manual, bvi.QV4_SidelitePanel_SideliteGlassQuantityAnswer, RuleSections.NONE, "Sidelite Panel", "Sidelite Glass Quantity")) = "2" Then
     OtherValue = "3"
     If FormatAsSingle(CurrentValue, AsSingle) Then
       If FormatAsSingle(OtherValue, OtherAsSingle) Then
         AsSingle = AsSingle - OtherAsSingle
         CurrentValue = SingleToString(AsSingle)
       Else
         CurrentValue = OtherValue
       End If
     ElseIf CurrentValue.Length = 0 Then
       CurrentValue = String.Format(m_sError, "58553", "subtract from")
     End If
     AddHistoryLogEntryStandardValueRule(58553, CurrentValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.StandardValue, "3")
   End If
   CurrentBOMRule.SetMainProperties(58554, 0, 128, 0, 0, 0)
   ' This is the wider-panel counterpart: above 29.75 it subtracts 5 instead of 3. A width of
   ' exactly 29.75 falls into the previous rule.
   If bvi.DV5_PanelWidthValue > 29.75 AndAlso CSRuleVariableValue(CurrentBOMRule, New RuleVariable("QV2_DoorPanel_GlassQuantityAnswer", RuleVariableTypes.Manual, bvi.QV2_DoorPanel_GlassQuantityAnswer, RuleSections.NONE, "Door Panel", "Glass Quantity")) = "2" OrElse bvi.DV5_PanelWidthValue > 29.75 AndAlso CSRuleVariableValue(CurrentBOMRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassQuantityAnswer", RuleVariableTypes.Manual, bvi.QV4_SidelitePanel_SideliteGlassQuantityAnswer, RuleSections.NONE, "Sidelite Panel", "Sidelite Glass Quantity")) = "2" Then
     OtherValue = "5"
     If FormatAsSingle(CurrentValue, AsSingle) Then
       If FormatAsSingle(OtherValue, OtherAsSingle) Then
         AsSingle = AsSingle - OtherAsSingle
         CurrentValue = SingleToString(AsSingle)
       Else
         CurrentValue = OtherValue
       End If
     ElseIf CurrentValue.Length = 0 Then
       CurrentValue = String.Format(m_sError, "58554", "subtract from")
     End If
     AddHistoryLogEntryStandardValueRule(58554, CurrentValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.StandardValue, "5")
   End If
   ' The division by 2 always happens, whether or not any quantity rule fired. The example becomes
   ' 17 / 2 = 8.5. Without quantity "2" it would be 30 / 2 = 15.
   If True Then
     OtherValue = "2"
     If FormatAsSingle(CurrentValue, AsSingle) Then
       If FormatAsSingle(OtherValue, OtherAsSingle) Then
         AsSingle = AsSingle / OtherAsSingle
         CurrentValue = SingleToString(AsSingle)
       Else
         CurrentValue = OtherValue
       End If
     ElseIf CurrentValue.Length = 0 Then
       CurrentValue = String.Format(m_sError, "58552", "divide by")
     End If
     AddHistoryLogEntryStandardValueRule(58552, CurrentValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Divide, BomHistoryTargets.StandardValue, "2")
   End If
   CurrentBOMRule.SetMainProperties(59075, 0, 128, 0, 0, 0)
   ' For widths from 26.75 up to but not including 29.75, with a custom glass size of at least 17,
   ' this discards everything so far and returns "4.375". The door's custom size is checked unless
   ' iPType is 39, in which case the sidelite's custom size is checked.
   If bvi.iPType <> 39 AndAlso bvi.DV5_PanelWidthValue >= 26.75 AndAlso bvi.DV5_PanelWidthValue < 29.75 AndAlso CSRuleVariableValue(CurrentBOMRule, New RuleVariable("QV6_DoorPanel_CustomDoorGlassSizeFloatValue", RuleVariableTypes.Manual, bvi.QV6_DoorPanel_CustomDoorGlassSizeFloatValue, RuleSections.NONE, "Door Panel", "Custom Door Glass Size")) >= 17 OrElse bvi.iPType = 39 AndAlso bvi.DV5_PanelWidthValue >= 26.75 AndAlso bvi.DV5_PanelWidthValue < 29.75 AndAlso CSRuleVariableValue(CurrentBOMRule, New RuleVariable("QV7_SidelitePanel_SideliteCustomGlassSizeFloatValue", RuleVariableTypes.Manual, bvi.QV7_SidelitePanel_SideliteCustomGlassSizeFloatValue, RuleSections.NONE, "Sidelite Panel", "Sidelite Custom Glass Size")) >= 17 Then
     OtherValue = "4.375"
     CurrentValue = OtherValue
     AddHistoryLogEntryStandardValueRule(59075, CurrentValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.StandardValue, "4.375")
   End If
   CurrentBOMRule.SetMainProperties(60342, 0, 128, 0, 0, 0)
   ' This applies only to iPType 36 with iBasePType 31, in the same width range, with a door
   ' custom size of at least 17. When it applies, it replaces any "4.375" just set by the previous
   ' rule.
   If bvi.iPType = 36 AndAlso bvi.iBasePType = 31 AndAlso bvi.DV5_PanelWidthValue >= 26.75 AndAlso bvi.DV5_PanelWidthValue < 29.75 AndAlso CSRuleVariableValue(CurrentBOMRule, New RuleVariable("QV6_DoorPanel_CustomDoorGlassSizeFloatValue", RuleVariableTypes.Manual, bvi.QV6_DoorPanel_CustomDoorGlassSizeFloatValue, RuleSections.NONE, "Door Panel", "Custom Door Glass Size")) >= 17 Then
     ' The custom condition is evaluated at most once for this bvi instance. Its result is stored
     ' on bvi, and the flag is cleared, so any later check reuses the stored result.
     If bvi.CFNotSet_AcI621Cac Then
       bvi.CF_AcI621Cac = CustomCondition("AcI621Cac", New CustomBOMValueConditionParam(LookupRoutineAttributes128))
       bvi.CFNotSet_AcI621Cac = False
     End If
     ' Only when the custom condition is false does the value become the decreased Panel Width
     ' dimension minus "Glass Cut Out Width". When it is true, the value from the earlier rules
     ' stands.
     If Not bvi.CF_AcI621Cac Then
       OtherValue = DecreaseWindowDimensionValue(LookupRoutineAttributes128, "Panel Width", "4.375")
       CurrentValue = OtherValue
       AddHistoryLogEntryVirtualFunctionRule(60342, CurrentValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.StandardValue, "Decrease Dimension Value (Window)", "Panel Width", "4.375")
       CurrentBOMRule.SetMainProperties(60343, 0, 128, 0, 0, 0)
       OtherValue = GetOtherAssemblyInstructionValue(LookupRoutineAttributes128, "Current Assembly", "Glass Cut Out Width")
       If FormatAsSingle(CurrentValue, AsSingle) Then
         If FormatAsSingle(OtherValue, OtherAsSingle) Then
           AsSingle = AsSingle - OtherAsSingle
           CurrentValue = SingleToString(AsSingle)
         Else
           CurrentValue = OtherValue
         End If
       ElseIf CurrentValue.Length = 0 Then
         CurrentValue = String.Format(m_sError, "60343", "subtract from")
       End If
       AddHistoryLogEntryVirtualFunctionRule(60343, CurrentValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.StandardValue, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Cut Out Width")
     End If
   End If
   CurrentBOMRule.SetMainProperties(59259, 0, 128, 0, 0, 0)
   ' Matches any of three steel slab styles on the door or on the sidelite. A match throws away
   ' all earlier results, including the halving, and restarts from "KVAL.1.61.10".
   If CSRuleVariableValue(CurrentBOMRule, New RuleVariable("QV8_DoorPanel_SteelSlabStyleAnswer", RuleVariableTypes.Manual, bvi.QV8_DoorPanel_SteelSlabStyleAnswer, RuleSections.NONE, "Door Panel", "Steel Slab Style")) = "5-Panel Linea" OrElse CSRuleVariableValue(CurrentBOMRule, New RuleVariable("QV8_DoorPanel_SteelSlabStyleAnswer", RuleVariableTypes.Manual, bvi.QV8_DoorPanel_SteelSlabStyleAnswer, RuleSections.NONE, "Door Panel", "Steel Slab Style")) = "Oso Slab" OrElse CSRuleVariableValue(CurrentBOMRule, New RuleVariable("QV8_DoorPanel_SteelSlabStyleAnswer", RuleVariableTypes.Manual, bvi.QV8_DoorPanel_SteelSlabStyleAnswer, RuleSections.NONE, "Door Panel", "Steel Slab Style")) = "Urbano" OrElse CSRuleVariableValue(CurrentBOMRule, New RuleVariable("QV9_SidelitePanel_SteelSideliteStyleAnswer", RuleVariableTypes.Manual, bvi.QV9_SidelitePanel_SteelSideliteStyleAnswer, RuleSections.NONE, "Sidelite Panel", "Steel Sidelite Style")) = "5-Panel Linea" OrElse CSRuleVariableValue(CurrentBOMRule, New RuleVariable("QV9_SidelitePanel_SteelSideliteStyleAnswer", RuleVariableTypes.Manual, bvi.QV9_SidelitePanel_SteelSideliteStyleAnswer, RuleSections.NONE, "Sidelite Panel", "Steel Sidelite Style")) = "Oso Slab" OrElse CSRuleVariableValue(CurrentBOMRule, New RuleVariable("QV9_SidelitePanel_SteelSideliteStyleAnswer", RuleVariableTypes.Manual, bvi.QV9_SidelitePanel_SteelSideliteStyleAnswer, RuleSections.NONE, "Sidelite Panel", "Steel Sidelite Style")) = "Urbano" Then
     OtherValue = GetOtherAssemblyInstructionValue(LookupRoutineAttributes128, "Current Assembly", "KVAL.1.61.10")
     CurrentValue = OtherValue
     AddHistoryLogEntryVirtualFunctionRule(59259, CurrentValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.StandardValue, "Get Other Assembly Instruction Value", "Current Assembly", "KVAL.1.61.10")
     CurrentBOMRule.SetMainProperties(59260, 0, 128, 0, 0, 0)
     ' After the restart, 20 is subtracted and then the cut-out width. For example, 40 - 20 - 10 =
     ' 10.
     OtherValue = "20"
     If FormatAsSingle(CurrentValue, AsSingle) Then
       If FormatAsSingle(OtherValue, OtherAsSingle) Then
         AsSingle = AsSingle - OtherAsSingle
         CurrentValue = SingleToString(AsSingle)
       Else
         CurrentValue = OtherValue
       End If
     ElseIf CurrentValue.Length = 0 Then
       CurrentValue = String.Format(m_sError, "59260", "subtract from")
     End If
     AddHistoryLogEntryStandardValueRule(59260, CurrentValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.StandardValue, "20")
     CurrentBOMRule.SetMainProperties(59261, 0, 128, 0, 0, 0)
     OtherValue = GetOtherAssemblyInstructionValue(LookupRoutineAttributes128, "Current Assembly", "Glass Cut Out Width")
     If FormatAsSingle(CurrentValue, AsSingle) Then
       If FormatAsSingle(OtherValue, OtherAsSingle) Then
         AsSingle = AsSingle - OtherAsSingle
         CurrentValue = SingleToString(AsSingle)
       Else
         CurrentValue = OtherValue
       End If
     ElseIf CurrentValue.Length = 0 Then
       CurrentValue = String.Format(m_sError, "59261", "subtract from")
     End If
     AddHistoryLogEntryVirtualFunctionRule(59261, CurrentValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.StandardValue, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Cut Out Width")
   End If
   CurrentBOMRule.SetMainProperties(60408, 0, 128, 0, 0, 0)
   ' This uses QV10 and QV11 answers rather than the QV2 and QV4 answers that cases 126 and 127
   ' read. It sets the same 0/1 flag through a door-then-sidelite "Half" check.
   If String.IsNullOrEmpty(CSRuleVariableValue(CurrentBOMRule, New RuleVariable("QV10_DoorPanel_GlassSizeAnswer", RuleVariableTypes.Manual, bvi.QV10_DoorPanel_GlassSizeAnswer, RuleSections.NONE, "Door Panel", "Glass Size"))) OrElse CSRuleVariableValue(CurrentBOMRule, New RuleVariable("QV10_DoorPanel_GlassSizeAnswer", RuleVariableTypes.Manual, bvi.QV10_DoorPanel_GlassSizeAnswer, RuleSections.NONE, "Door Panel", "Glass Size")).IndexOf("Half", System.StringComparison.InvariantCultureIgnoreCase) < 0 Then
     m_args = 0
   Else
     m_args = 1
   End If
   If 0 = m_args Then
     If String.IsNullOrEmpty(CSRuleVariableValue(CurrentBOMRule, New RuleVariable("QV11_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.Manual, bvi.QV11_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.NONE, "Sidelite Panel", "Sidelite Glass Size"))) OrElse CSRuleVariableValue(CurrentBOMRule, New RuleVariable("QV11_SidelitePanel_SideliteGlassSizeAnswer", RuleVariableTypes.Manual, bvi.QV11_SidelitePanel_SideliteGlassSizeAnswer, RuleSections.NONE, "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Half", System.StringComparison.InvariantCultureIgnoreCase) < 0 Then
       m_args = 0
     Else
       m_args = 1
     End If
   End If
   ' A "Half" answer overrides every earlier rule with half of the Panel Width dimension. For
   ' example, a panel width of 30 gives 15.
   If 0 <> m_args Then
     OtherValue = GetWindowDimensionValue(LookupRoutineAttributes128, "Panel Width")
     CurrentValue = OtherValue
     AddHistoryLogEntryVirtualFunctionRule(60408, CurrentValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.GetValue, BomHistoryTargets.StandardValue, "Get Dimension Value (Window)", "Panel Width")
     CurrentBOMRule.SetMainProperties(60409, 0, 128, 0, 0, 0)
     OtherValue = "2"
     If FormatAsSingle(CurrentValue, AsSingle) Then
       If FormatAsSingle(OtherValue, OtherAsSingle) Then
         AsSingle = AsSingle / OtherAsSingle
         CurrentValue = SingleToString(AsSingle)
       Else
         CurrentValue = OtherValue
       End If
     ElseIf CurrentValue.Length = 0 Then
       CurrentValue = String.Format(m_sError, "60409", "divide by")
     End If
     AddHistoryLogEntryStandardValueRule(60409, CurrentValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Divide, BomHistoryTargets.StandardValue, "2")
   End If
   ' The returned value is whatever the last rule that fired produced. It may be error text from
   ' m_sError, or a non-numeric value passed through unchanged.
   Return CurrentValue
 End Function
#End Region
#End Region

End Class
