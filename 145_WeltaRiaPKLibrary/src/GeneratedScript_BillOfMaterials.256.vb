' Computes bill-of-materials instruction values for a window by evaluating generated rule elements
' against the window's answers. Each rule-element function receives the running result rc and
' tests its rules in order. When a rule matches, it overwrites rc with a lookup-table attribute or
' a fixed text and writes a history entry, so a later match replaces an earlier one. Before each
' rule's condition, oRule gets SetMainProperties with the rule number that the history entry later
' reuses. The Case521 entry builds the shared BOMRule, window info and lookup attributes, then
' hands them to one of two rule functions chosen by the mulling construction method answer.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials

#Region "Case520"

    ''' <summary>
    ''' Generated code for ZALDETIARuleElementiD:57762
    ''' </summary>
    Private Function GetWindowInstructionValue_Case520_R57762(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV520, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        ' rc arrives holding whatever the caller has produced so far and is replaced only when a
        ' rule below matches, so with no match the incoming value is returned unchanged.
        Dim retAttribute As String = String.Empty
        Dim tmpSearchValue As String = ""

        ' The first two rules apply only when the product configuration is not Unknown. They
        ' differ only in the swing orientation they test and in the lookup table and rule number
        ' they use.
        oRule.SetMainProperties(42609, 0, 520, 0, 0, 0)
        ' A swing answer that is neither exactly Inswing nor exactly Outswing leaves both of these
        ' rules unmatched.
        If winProps.iPConf <> ProductConfigurations.Unknown AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.Text, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.Question, "Unit Type", "Swing Orientation")) = "Inswing" Then
            ' The lookup identifiers and description are recorded on oRule before the search value
            ' is read, so that the value read and the history entry belong to this lookup.
            oRule.SetLookupProperties(265, 309, "Panel 2 Operation Sidelite Inswing")
            ' For a known configuration the search key is the configuration operation/venting
            ' answer, read here from the Answer section, while the swing test above reads from the
            ' Question section.
            tmpSearchValue = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.Text, winProps.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.Answer, "Unit Type", "Configuration Operation / Venting"))
            ' Whatever the lookup returns for this key in table "309", even an empty string,
            ' becomes the new rc.
            retAttribute = DataAccess.LookupAttribute(tmpSearchValue, String.Empty, String.Empty, "309")
            rc = retAttribute
            ' The history entry records rule 42609, the value just written and the target
            ' instruction, with the lookup description as its label.
            AddHistoryLogEntryLookupTableRule(42609, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.wrote_to, BomHistoryTargets.instruction, "Panel 2 Operation Sidelite Inswing")
        End If
        ' With a single swing answer, at most one of the two known-configuration rules can write
        ' rc.
        oRule.SetMainProperties(55492, 0, 520, 0, 0, 0)
        If winProps.iPConf <> ProductConfigurations.Unknown AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.Text, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.Question, "Unit Type", "Swing Orientation")) = "Outswing" Then
            oRule.SetLookupProperties(358, 416, "Panel 2 Operation Sidelite Outswing")
            tmpSearchValue = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.Text, winProps.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.Answer, "Unit Type", "Configuration Operation / Venting"))
            retAttribute = DataAccess.LookupAttribute(tmpSearchValue, String.Empty, String.Empty, "416")
            rc = retAttribute
            AddHistoryLogEntryLookupTableRule(55492, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.wrote_to, BomHistoryTargets.instruction, "Panel 2 Operation Sidelite Outswing")
        End If
        ' These two rules mirror the pair above for an Unknown configuration. They use the
        ' operation/venting answer as the search key instead of the configuration answer, and
        ' tables "310" and "420".
        oRule.SetMainProperties(42610, 0, 520, 0, 0, 0)
        If winProps.iPConf = ProductConfigurations.Unknown AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.Text, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.Question, "Unit Type", "Swing Orientation")) = "Inswing" Then
            oRule.SetLookupProperties(266, 310, "Panel 2 Operation Standard Inswing")
            tmpSearchValue = CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_OperationVentingAnswer", RuleVariableTypes.Text, winProps.QV5_UnitType_OperationVentingAnswer, RuleSections.Answer, "Unit Type", "Operation / Venting"))
            retAttribute = DataAccess.LookupAttribute(tmpSearchValue, String.Empty, String.Empty, "310")
            rc = retAttribute
            AddHistoryLogEntryLookupTableRule(42610, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.wrote_to, BomHistoryTargets.instruction, "Panel 2 Operation Standard Inswing")
        End If
        ' The Outswing counterpart for an Unknown configuration, reading table "420".
        oRule.SetMainProperties(55493, 0, 520, 0, 0, 0)
        If winProps.iPConf = ProductConfigurations.Unknown AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.Text, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.Question, "Unit Type", "Swing Orientation")) = "Outswing" Then
            oRule.SetLookupProperties(362, 420, "Panel 2 Operation Standard Outswing")
            tmpSearchValue = CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_OperationVentingAnswer", RuleVariableTypes.Text, winProps.QV5_UnitType_OperationVentingAnswer, RuleSections.Answer, "Unit Type", "Operation / Venting"))
            retAttribute = DataAccess.LookupAttribute(tmpSearchValue, String.Empty, String.Empty, "420")
            rc = retAttribute
            AddHistoryLogEntryLookupTableRule(55493, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.wrote_to, BomHistoryTargets.instruction, "Panel 2 Operation Standard Outswing")
        End If
        ' Rule 57488 writes the fixed value "SL-FX" when any of four alternative condition groups
        ' holds. Every group needs a Mulled configuration, the "PVC Direct Set" sidelite option, a
        ' non-empty configuration answer with a given prefix or suffix, a given swing orientation,
        ' and finally the custom condition.
        oRule.SetMainProperties(57488, 0, 520, 0, 0, 0)
        ' First group: the configuration answer starts with "SL-DS" and the swing is Outswing.
        Dim ruleMet As Boolean = winProps.iPConf = ProductConfigurations.Mulled AndAlso _
                CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Text, winProps.QV6_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Question, "Unit Type", "Direct Set Sidelite Options")) = "PVC Direct Set"
        ' AndAlso short-circuits, so StartsWith is reached only after the emptiness check passes.
        ' Example: "sl-ds 3 lite" matches because the comparison ignores case, while "SL-D" does
        ' not.
        ruleMet = ruleMet AndAlso _
                Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.Text, winProps.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.Question, "Unit Type", "Configuration Operation / Venting"))) AndAlso _
                CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.Text, winProps.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.Question, "Unit Type", "Configuration Operation / Venting")).StartsWith("SL-DS", StringComparison.InvariantCultureIgnoreCase)
        ruleMet = ruleMet AndAlso _
                CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.Text, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.Question, "Unit Type", "Swing Orientation")) = "Outswing"
        If ruleMet Then
            ' The custom condition is evaluated at most once per winProps object. After the first
            ' evaluation the flag is cleared and the stored result is reused by every later group.
            If winProps.CFNotSet_A11I517C2 Then
                winProps.CF_A11I517C2 = CustomCondition("A11I517C2", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I517C2 = False
            End If
            ' Once the answer tests pass, the group's outcome is the custom condition alone, so a
            ' False result lets the next group be tried.
            ruleMet = winProps.CF_A11I517C2
        End If
        ' Second group: the configuration answer starts with "Direct" and the swing is Outswing.
        If Not ruleMet Then
            ruleMet = winProps.iPConf = ProductConfigurations.Mulled AndAlso _
                    CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Text, winProps.QV6_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Question, "Unit Type", "Direct Set Sidelite Options")) = "PVC Direct Set"
            ruleMet = ruleMet AndAlso _
                    Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.Text, winProps.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.Question, "Unit Type", "Configuration Operation / Venting"))) AndAlso _
                    CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.Text, winProps.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.Question, "Unit Type", "Configuration Operation / Venting")).StartsWith("Direct", StringComparison.InvariantCultureIgnoreCase)
            ruleMet = ruleMet AndAlso _
                    CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.Text, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.Question, "Unit Type", "Swing Orientation")) = "Outswing"
            If ruleMet Then
                ' Reuses the cached custom result if an earlier group already computed it.
                If winProps.CFNotSet_A11I517C2 Then
                    winProps.CF_A11I517C2 = CustomCondition("A11I517C2", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I517C2 = False
                End If
                ruleMet = winProps.CF_A11I517C2
            End If
        End If
        ' Third group switches to Inswing and requires the configuration answer to end with
        ' "Direct Set Sidelite". Example: "SL Direct Set Sidelite" matches, "Direct Set Sidelite
        ' X" does not.
        If Not ruleMet Then
            ruleMet = winProps.iPConf = ProductConfigurations.Mulled AndAlso _
                    CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Text, winProps.QV6_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Question, "Unit Type", "Direct Set Sidelite Options")) = "PVC Direct Set"
            ruleMet = ruleMet AndAlso _
                    Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.Text, winProps.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.Question, "Unit Type", "Configuration Operation / Venting"))) AndAlso _
                    CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.Text, winProps.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.Question, "Unit Type", "Configuration Operation / Venting")).EndsWith("Direct Set Sidelite", StringComparison.InvariantCultureIgnoreCase)
            ruleMet = ruleMet AndAlso _
                    CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.Text, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.Question, "Unit Type", "Swing Orientation")) = "Inswing"
            If ruleMet Then
                ' Same single-evaluation cache for the Inswing suffix group.
                If winProps.CFNotSet_A11I517C2 Then
                    winProps.CF_A11I517C2 = CustomCondition("A11I517C2", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I517C2 = False
                End If
                ruleMet = winProps.CF_A11I517C2
            End If
        End If
        ' Fourth group: the configuration answer ends with "SL-DS" and the swing is Inswing. For
        ' example, "Fixed SL-DS" matches.
        If Not ruleMet Then
            ruleMet = winProps.iPConf = ProductConfigurations.Mulled AndAlso _
                    CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Text, winProps.QV6_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Question, "Unit Type", "Direct Set Sidelite Options")) = "PVC Direct Set"
            ruleMet = ruleMet AndAlso _
                    Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.Text, winProps.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.Question, "Unit Type", "Configuration Operation / Venting"))) AndAlso _
                    CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.Text, winProps.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.Question, "Unit Type", "Configuration Operation / Venting")).EndsWith("SL-DS", StringComparison.InvariantCultureIgnoreCase)
            ruleMet = ruleMet AndAlso _
                    CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.Text, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.Question, "Unit Type", "Swing Orientation")) = "Inswing"
            If ruleMet Then
                ' Same single-evaluation cache for the last group.
                If winProps.CFNotSet_A11I517C2 Then
                    winProps.CF_A11I517C2 = CustomCondition("A11I517C2", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_A11I517C2 = False
                End If
                ruleMet = winProps.CF_A11I517C2
            End If
        End If
        ' This rule runs after the lookup rules, so a match replaces any lookup result they wrote.
        ' Example: a Mulled, PVC Direct Set, Outswing window with answer "SL-DS 2" and a true
        ' custom condition first gets its table "416" value, if Mulled is not Unknown, then
        ' "SL-FX".
        If ruleMet Then
            retAttribute = "SL-FX"
            rc = retAttribute
            ' The standard-value history entry records the fixed text as both the written value
            ' and the label, instead of a lookup description.
            AddHistoryLogEntryStandardValueRule(57488, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.wrote_to, BomHistoryTargets.instruction, "SL-FX")
        End If
        ' Returns the last value written by a matching rule, or the incoming rc if none matched.
        Return rc
    End Function
    ''' <summary>
    ''' Generated code for ZALDETIARuleElementiD:57765
    ''' </summary>
    Private Function GetWindowInstructionValue_Case520_R57765(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As WeltaRia.PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV520, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        ' Same contract as the function above: rc is replaced only on a match and is otherwise
        ' returned unchanged.
        Dim retAttribute As String = String.Empty
        Dim tmpSearchValue As String = ""

        ' Unlike the earlier lookups, these two rules do not test the product configuration. They
        ' always key on the operation/venting answer against tables "310" and "420", under rule
        ' numbers of their own.
        oRule.SetMainProperties(57763, 0, 520, 0, 0, 0)
        ' Only an exact Inswing answer selects table "310".
        If CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.Text, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.Question, "Unit Type", "Swing Orientation")) = "Inswing" Then
            oRule.SetLookupProperties(266, 310, "Panel 2 Operation Standard Inswing")
            tmpSearchValue = CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_OperationVentingAnswer", RuleVariableTypes.Text, winProps.QV5_UnitType_OperationVentingAnswer, RuleSections.Answer, "Unit Type", "Operation / Venting"))
            retAttribute = DataAccess.LookupAttribute(tmpSearchValue, String.Empty, String.Empty, "310")
            rc = retAttribute
            AddHistoryLogEntryLookupTableRule(57763, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.wrote_to, BomHistoryTargets.instruction, "Panel 2 Operation Standard Inswing")
        End If
        oRule.SetMainProperties(57764, 0, 520, 0, 0, 0)
        ' Only an exact Outswing answer selects table "420"; any other swing answer skips both
        ' rules.
        If CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.Text, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.Question, "Unit Type", "Swing Orientation")) = "Outswing" Then
            oRule.SetLookupProperties(362, 420, "Panel 2 Operation Standard Outswing")
            tmpSearchValue = CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_OperationVentingAnswer", RuleVariableTypes.Text, winProps.QV5_UnitType_OperationVentingAnswer, RuleSections.Answer, "Unit Type", "Operation / Venting"))
            retAttribute = DataAccess.LookupAttribute(tmpSearchValue, String.Empty, String.Empty, "420")
            rc = retAttribute
            ' Logged under rule 57764 with the Outswing lookup description.
            AddHistoryLogEntryLookupTableRule(57764, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.wrote_to, BomHistoryTargets.instruction, "Panel 2 Operation Standard Outswing")
        End If
        ' Either the looked-up value or the caller's rc unchanged.
        Return rc
    End Function

#End Region


#Region "Case521"

    ''' <summary>
    ''' Get the Instruction values for Case521
    ''' </summary>
    Private Function GetWindowInstructionValue_Case521(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' rc starts empty, and it stays empty if the rule function that runs matches nothing.
        Dim rc As String = String.Empty
        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrap As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing
        ' The parent wrapping and the grille app are taken from the window and attached to oRule
        ' alongside it, so rule evaluation works from the same window context.
        oWrap = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGrilleApp
        ' Built once per call from the window, then passed to whichever rule function runs.
        Dim winProps As New WindowInfo_WNAIV521(oWindow)
        ' Built from the source window and assembly, and handed on for the custom-condition checks
        ' inside the rule functions.
        Dim oAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        'BOM Rule Elements
        'Header Rule: None
        'Question or Lookup Items
        oRule.SetMainProperties(57766, 0, 0, 0, 0, 0)
        ' The negated test sends every answer other than exactly "Box to Box - Modular", empty
        ' included, to the rule 57766 function.
        If Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.Text, winProps.QV2_UnitType_MullingConstructionMethodAnswer, RuleSections.Question, "Unit Type", "Mulling Construction Method")) = "Box to Box - Modular") Then
            rc = GetWindowInstructionValue_Case521_R57766(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        'Header Rule: None
        'Question or Lookup Items
        oRule.SetMainProperties(57769, 0, 0, 0, 0, 0)
        ' This equality test is the complement of the one above, so for a given answer one of the
        ' two rule functions runs.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.Text, winProps.QV2_UnitType_MullingConstructionMethodAnswer, RuleSections.Question, "Unit Type", "Mulling Construction Method")) = "Box to Box - Modular" Then
            rc = GetWindowInstructionValue_Case521_R57769(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' Returns whatever the selected rule function produced.
        Return rc
    End Function

#End Region

End Class
