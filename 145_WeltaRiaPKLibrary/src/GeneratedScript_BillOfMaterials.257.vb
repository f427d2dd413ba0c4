Imports WeltaRia.DataAccessInterface
Imports WeltaRia.Interface
Imports WeltaRia.LookupTypes
Imports WeltaRia.PKLibrary.BillOfMaterials

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Runs the Panel 3 Operation rules in a fixed order. Each rule that fires overwrites rc, so
    ''' the last one to fire wins, and rc comes back unchanged if none fires.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case521_R57766(ByVal AssemblyID As Integer,
                                                       ByVal InstructionID As Integer,
                                                       ByVal rc As String,
                                                       ByVal oRule As BOMRule,
                                                       ByVal winProps As WindowInfo_WNAIV521,
                                                       ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' loResult starts empty, but it is only read after a branch assigns it, so an empty value
        ' never reaches rc by itself.
        Dim loResult As String = String.Empty
        Dim lsLkupValue As String
        Dim bFlag As Boolean
        lsLkupValue = ""

        ' The rule identity is set before its condition is tested, because every
        ' CSRuleVariableValue call below is passed oRule.
        oRule.SetMainProperties(42611, 0, 521, 0, 0, 0)  ' Disable  ' 42611 Window Instruction Step 1 Assign Q6 QV4_UnitType_ConfigurationOperationVentingAnswer from FA QV3_UnitType_SwingOrientationAnswer BB


        ' bFlag here means "skip". The lookup runs only when the series is not HorizontalSlider
        ' and the swing answer is exactly "Inswing". Either test failing on its own skips the
        ' rule.
        bFlag = ((winProps.iPConf = WeltaRia.ProductConfigurations.HorizontalSlider) OrElse  ' Pml: If Window Product Series is not equal to "Horizontal Slider" AndAlso QV3_UnitType_SwingOrientationAnswer is not equal to "Inswing" 
                    (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.FreeForm, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.UnitType, "Unit Type", "Swing Orientation")) <> "Inswing"))  ' Pml:    Then Skip "Panel 3 Operation Sidelite Inswing" '311 in 42611

        If bFlag = False Then
            ' The second argument, 311, is the same table that LookupAttribute is given as the
            ' string "311" below. Keep the two in step when changing the table.
            oRule.SetLookupProperties(267, 311, "Panel 3 Operation Sidelite Inswing")  ' Lookup Inswing Sidelite from Panel 3 Operation
            ' The lookup key is the Configuration Operation / Venting answer, read under
            ' RuleSections.LookupValue rather than UnitType.
            lsLkupValue = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.FreeForm, winProps.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.LookupValue, "Unit Type", "Configuration Operation / Venting"))
            loResult = DataAccess.LookupAttribute(lsLkupValue, String.Empty, String.Empty, "311")

            rc = loResult
            ' The entry is logged only when the lookup actually ran, and it records whatever
            ' LookupAttribute returned.
            AddHistoryLogEntryLookupTableRule(42611, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Rule, "Panel 3 Operation Sidelite Inswing")
        End If

        oRule.SetMainProperties(55494, 0, 521, 0, 0, 0)  ' Disable  ' 55494 Window Instruction Step 1 Assign Q6 QV4_UnitType_ConfigurationOperationVentingAnswer from FA QV3_UnitType_SwingOrientationAnswer BB


        ' This is the Outswing twin of rule 42611. Since the swing answer cannot equal both
        ' strings, at most one of 42611 and 55494 fires.
        bFlag = ((winProps.iPConf = WeltaRia.ProductConfigurations.HorizontalSlider) OrElse  ' Pml: If Window Product Series is not equal to "Horizontal Slider" AndAlso QV3_UnitType_SwingOrientationAnswer is not equal to "Outswing" 
                    (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.FreeForm, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.UnitType, "Unit Type", "Swing Orientation")) <> "Outswing"))  ' Pml:    Then Skip "Panel 3 Operation Sidelite Outswing" '417 in 55494

        If bFlag = False Then
            oRule.SetLookupProperties(359, 417, "Panel 3 Operation Sidelite Outswing")  ' Lookup Outswing Sidelite from Panel 3 Operation
            lsLkupValue = CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.FreeForm, winProps.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.LookupValue, "Unit Type", "Configuration Operation / Venting"))
            loResult = DataAccess.LookupAttribute(lsLkupValue, String.Empty, String.Empty, "417")

            rc = loResult
            AddHistoryLogEntryLookupTableRule(55494, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Rule, "Panel 3 Operation Sidelite Outswing")
        End If

        oRule.SetMainProperties(42612, 0, 521, 0, 0, 0)  ' Disable  ' 42612 Window Instruction Step 1 Assign Q7 QV5_UnitType_OperationVentingAnswer from FA QV3_UnitType_SwingOrientationAnswer


        ' The series test is inverted from rule 42611: this rule requires HorizontalSlider. So at
        ' most one of the four Panel 3 rules fires for a given answer pair.
        bFlag = ((winProps.iPConf <> WeltaRia.ProductConfigurations.HorizontalSlider) OrElse  ' Pml: If Window Product Series is  equal to "Horizontal Slider" AndAlso QV3_UnitType_SwingOrientationAnswer is not equal to "Inswing" 
                    (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.FreeForm, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.UnitType, "Unit Type", "Swing Orientation")) <> "Inswing"))  ' Pml:    Then Skip "Panel 3 Operation Standard Inswing" '312 in 42612

        If bFlag = False Then
            oRule.SetLookupProperties(268, 312, "Panel 3 Operation Standard Inswing")  ' Lookup Inswing from Panel 3 Operation

            ' Horizontal sliders key on the Operation / Venting answer, not on the Configuration
            ' Operation / Venting answer used by the sidelite rules.
            lsLkupValue = CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_OperationVentingAnswer", RuleVariableTypes.FreeForm, winProps.QV5_UnitType_OperationVentingAnswer, RuleSections.LookupValue, "Unit Type", "Operation / Venting"))
            loResult = DataAccess.LookupAttribute(lsLkupValue, String.Empty, String.Empty, "312")

            rc = loResult
            AddHistoryLogEntryLookupTableRule(42612, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Rule, "Panel 3 Operation Standard Inswing")
        End If

        oRule.SetMainProperties(55495, 0, 521, 0, 0, 0)  ' Disable  ' 55495 Window Instruction Step 1 Assign Q7 QV5_UnitType_OperationVentingAnswer from FA QV3_UnitType_SwingOrientationAnswer


        bFlag = ((winProps.iPConf <> WeltaRia.ProductConfigurations.HorizontalSlider) OrElse  ' Pml: If Window Product Series is  equal to "Horizontal Slider" AndAlso QV3_UnitType_SwingOrientationAnswer is not equal to "Outswing" 
                    (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.FreeForm, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.UnitType, "Unit Type", "Swing Orientation")) <> "Outswing"))  ' Pml:    Then Skip "Panel 3 Operation Standard Outswing" '421 in 55495

        If bFlag = False Then
            oRule.SetLookupProperties(363, 421, "Panel 3 Operation Standard Outswing")  ' Lookup Outswing from Panel 3 Operation

            lsLkupValue = CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_OperationVentingAnswer", RuleVariableTypes.FreeForm, winProps.QV5_UnitType_OperationVentingAnswer, RuleSections.LookupValue, "Unit Type", "Operation / Venting"))
            loResult = DataAccess.LookupAttribute(lsLkupValue, String.Empty, String.Empty, "421")

            rc = loResult
            AddHistoryLogEntryLookupTableRule(55495, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Rule, "Panel 3 Operation Standard Outswing")
        End If

        ' Rule 57489 is a chain of alternatives. Each branch is tried only while bFlag is still
        ' False, and the first branch that ends True forces "SL-FX".
        oRule.SetMainProperties(57489, 0, 521, 0, 0, 0)  ' Disable  ' 57489 Window Instruction Step 1 Assign Q31 QV4_UnitType_ConfigurationOperationVentingAnswer 


        ' First branch: Single Hung with "PVC Direct Set", then the tests below add a
        ' Configuration answer starting with "SL-DS" and an Outswing swing.
        bFlag = ((winProps.iPConf = WeltaRia.ProductConfigurations.SingleHung) AndAlso  ' Pml: If Window Product Series is not equal to "Single Hung" AndAlso QV6_UnitType_DirectSetSideliteOptionsAnswer is not equal to "PVC Direct Set" 
                    (CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.FreeForm, winProps.QV6_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.UnitType, "Unit Type", "Direct Set Sidelite Options")) = "PVC Direct Set"))  ' Pml:    Then Skip "SL-FX" '521 in 57489

        ' Pml: If QV4_UnitType_ConfigurationOperationVentingAnswer is not Empty and  QV4_UnitType_ConfigurationOperationVentingAnswer starts with "SL-DS" and  Reverse-Q QV3_UnitType_SwingOrientationAnswer is not equal to "Outswing" then
        bFlag = bFlag _
                AndAlso (String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.FreeForm, winProps.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.UnitType, "Unit Type", "Configuration Operation / Venting"))) = False) _
                AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.FreeForm, winProps.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.UnitType, "Unit Type", "Configuration Operation / Venting")).StartsWith("SL-DS", StringComparison.InvariantCultureIgnoreCase))
        ' This requires an exact "Outswing" match. The prefix and suffix tests above ignore case,
        ' but this comparison does not pass that option.
        bFlag = bFlag _
                AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.FreeForm, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.UnitType, "Unit Type", "Swing Orientation")) = "Outswing")
        ' When the answer tests all pass, the painted-unit custom condition has the final say. A
        ' False result lets the chain go on to the next branch.
        If bFlag Then
            ' CustomCondition is evaluated at most once per winProps. The result is cached in
            ' CF_A11I517C3, and CFNotSet_A11I517C3 must be cleared right after, or every branch
            ' would evaluate it again.
            If (winProps.CFNotSet_A11I517C3) Then
                winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(oAttributes))  ' Pml:    Reverse-C A11I517C3 as CF_A11I517C3 'Check for Painted NN Unit MI
                winProps.CFNotSet_A11I517C3 = False
            End If
            bFlag = winProps.CF_A11I517C3
        End If
        ' Second branch: the same as the first, except that the Configuration answer must start
        ' with "Direct".
        If bFlag = False Then  ' Pml: If QV4_UnitType_ConfigurationOperationVentingAnswer is not Empty and  QV4_UnitType_ConfigurationOperationVentingAnswer starts with "Direct" and  Reverse-Q QV3_UnitType_SwingOrientationAnswer is not equal to "Outswing" then
            bFlag = (winProps.iPConf = WeltaRia.ProductConfigurations.SingleHung) _
                    AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.FreeForm, winProps.QV6_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.UnitType, "Unit Type", "Direct Set Sidelite Options")) = "PVC Direct Set")
            ' The emptiness test comes first, so AndAlso skips the StartsWith call whenever that
            ' test fails.
            bFlag = bFlag _
                    AndAlso (String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.FreeForm, winProps.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.UnitType, "Unit Type", "Configuration Operation / Venting"))) = False) _
                    AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.FreeForm, winProps.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.UnitType, "Unit Type", "Configuration Operation / Venting")).StartsWith("Direct", StringComparison.InvariantCultureIgnoreCase))
            bFlag = bFlag _
                    AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.FreeForm, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.UnitType, "Unit Type", "Swing Orientation")) = "Outswing")
            If bFlag Then
                If (winProps.CFNotSet_A11I517C3) Then
                    winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(oAttributes))  ' Pml:    Reverse-C A11I517C3 as CF_A11I517C3 'Check for Painted NN Unit MI
                    winProps.CFNotSet_A11I517C3 = False
                End If
                bFlag = winProps.CF_A11I517C3
            End If
        End If
        ' Third branch: a Configuration answer ending with "Direct Set Sidelite" combined with an
        ' Inswing swing.
        If bFlag = False Then  ' Pml: If QV4_UnitType_ConfigurationOperationVentingAnswer is not Empty and  QV4_UnitType_ConfigurationOperationVentingAnswer Ends with "Direct Set Sidelite" and  Reverse-Q QV3_UnitType_SwingOrientationAnswer is not equal to "Inswing" then
            bFlag = (winProps.iPConf = WeltaRia.ProductConfigurations.SingleHung) _
                    AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.FreeForm, winProps.QV6_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.UnitType, "Unit Type", "Direct Set Sidelite Options")) = "PVC Direct Set")
            bFlag = bFlag _
                    AndAlso (String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.FreeForm, winProps.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.UnitType, "Unit Type", "Configuration Operation / Venting"))) = False) _
                    AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.FreeForm, winProps.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.UnitType, "Unit Type", "Configuration Operation / Venting")).EndsWith("Direct Set Sidelite", StringComparison.InvariantCultureIgnoreCase))
            bFlag = bFlag _
                    AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.FreeForm, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.UnitType, "Unit Type", "Swing Orientation")) = "Inswing")
            If bFlag Then
                If (winProps.CFNotSet_A11I517C3) Then
                    winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(oAttributes))  ' Pml:    Reverse-C A11I517C3 as CF_A11I517C3 'Check for Painted NN Unit MI
                    winProps.CFNotSet_A11I517C3 = False
                End If
                bFlag = winProps.CF_A11I517C3
            End If
        End If
        ' Fourth branch: a Configuration answer ending with "SL-DS" with an Inswing swing. A value
        ' such as "SL-DS" alone passes both this suffix test and the first branch's prefix test,
        ' so the swing answer decides which branch applies.
        If bFlag = False Then  ' Pml: If QV4_UnitType_ConfigurationOperationVentingAnswer is not Empty and  QV4_UnitType_ConfigurationOperationVentingAnswer ends with "SL-DS" and  Reverse-Q QV3_UnitType_SwingOrientationAnswer is not equal to "Inswing" then
            bFlag = (winProps.iPConf = WeltaRia.ProductConfigurations.SingleHung) _
                    AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.FreeForm, winProps.QV6_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.UnitType, "Unit Type", "Direct Set Sidelite Options")) = "PVC Direct Set")
            bFlag = bFlag _
                    AndAlso (String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.FreeForm, winProps.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.UnitType, "Unit Type", "Configuration Operation / Venting"))) = False) _
                    AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_ConfigurationOperationVentingAnswer", RuleVariableTypes.FreeForm, winProps.QV4_UnitType_ConfigurationOperationVentingAnswer, RuleSections.UnitType, "Unit Type", "Configuration Operation / Venting")).EndsWith("SL-DS", StringComparison.InvariantCultureIgnoreCase))
            bFlag = bFlag _
                    AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.FreeForm, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.UnitType, "Unit Type", "Swing Orientation")) = "Inswing")
            If bFlag Then
                If (winProps.CFNotSet_A11I517C3) Then
                    winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(oAttributes))  ' Pml:    Reverse-C A11I517C3 as CF_A11I517C3 'Check for Painted NN Unit MI
                    winProps.CFNotSet_A11I517C3 = False
                End If
                bFlag = winProps.CF_A11I517C3
            End If
        End If
        ' Fifth branch: the Single Sash series with "PVC Direct Set" and the custom condition,
        ' with no check on the Configuration answer or the swing answer.
        If bFlag = False Then  ' Pml: If QV6_UnitType_DirectSetSideliteOptionsAnswer is equal to "PVC Direct Set" AndAlso Reverse-Q A11I517C3 is equal to "True" from FA 'Check for Painted NN Unit MI' BG
            bFlag = (winProps.iPConf = WeltaRia.ProductConfigurations.SingleSash) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.FreeForm, winProps.QV6_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.UnitType, "Unit Type", "Direct Set Sidelite Options")) = "PVC Direct Set")
            If bFlag Then
                If (winProps.CFNotSet_A11I517C3) Then
                    winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(oAttributes))  ' Pml:    Reverse-C A11I517C3 as CF_A11I517C3 'Check for Painted NN Unit MI
                    winProps.CFNotSet_A11I517C3 = False
                End If
                bFlag = winProps.CF_A11I517C3
            End If
        End If
        ' Last branch: the Circles base product type with "PVC Direct Set" is enough by itself.
        ' The custom condition is never consulted for it.
        If bFlag = False Then
            bFlag = (winProps.iBasePType = WeltaRia.ProductTypes.Circles) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.FreeForm, winProps.QV6_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.UnitType, "Unit Type", "Direct Set Sidelite Options")) = "PVC Direct Set")
        End If

        ' "SL-FX" replaces any value set by the lookup rules above, which is why this rule must
        ' stay after them.
        If bFlag Then  ' Pml:   Lookup "SL-FX" on Panel 3 Operation
            loResult = "SL-FX"
            rc = loResult
            ' This is logged as a standard value rule, not a lookup table rule, because no table
            ' is read.
            AddHistoryLogEntryStandardValueRule(57489, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Rule, "SL-FX")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Chooses Panel 3 Operation from the swing answer alone, with no product series check. Any
    ''' swing other than exactly "Inswing" or "Outswing" leaves rc unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case521_R57769(ByVal AssemblyID As Integer,
                                                       ByVal InstructionID As Integer,
                                                       ByVal rc As String,
                                                       ByVal oRule As BOMRule,
                                                       ByVal winProps As WindowInfo_WNAIV521,
                                                       ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim loResult As String = String.Empty
        Dim lsLkupValue As String
        Dim bFlag As Boolean
        lsLkupValue = ""


        oRule.SetMainProperties(57767, 0, 521, 0, 0, 0)  ' Disable  ' 57767 Window Instruction Step 1 Q7 QV5_UnitType_OperationVentingAnswer from FA QV3_UnitType_SwingOrientationAnswer is equal to "Inswing" BW


        bFlag = (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.FreeForm, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.UnitType, "Unit Type", "Swing Orientation")) = "Inswing")  ' Pml: If Reverse-Q QV3_UnitType_SwingOrientationAnswer is equal to "Inswing" from FA
        If bFlag = True Then
            ' These are the same table pair (268/312) as rule 42612, keyed on the Operation /
            ' Venting answer.
            oRule.SetLookupProperties(268, 312, "Panel 3 Operation Standard Inswing")  ' Lookup Inswing from Panel 3 Operation

            lsLkupValue = CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_OperationVentingAnswer", RuleVariableTypes.FreeForm, winProps.QV5_UnitType_OperationVentingAnswer, RuleSections.LookupValue, "Unit Type", "Operation / Venting"))
            loResult = DataAccess.LookupAttribute(lsLkupValue, String.Empty, String.Empty, "312")

            rc = loResult
            AddHistoryLogEntryLookupTableRule(57767, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Rule, "Panel 3 Operation Standard Inswing")
        End If

        oRule.SetMainProperties(57768, 0, 521, 0, 0, 0)  ' Disable  ' 57768 Window Instruction Step 1 Q7 QV5_UnitType_OperationVentingAnswer from FA QV3_UnitType_SwingOrientationAnswer is equal to "Outswing" and BX


        bFlag = (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_SwingOrientationAnswer", RuleVariableTypes.FreeForm, winProps.QV3_UnitType_SwingOrientationAnswer, RuleSections.UnitType, "Unit Type", "Swing Orientation")) = "Outswing")  ' Pml: If Reverse-Q QV3_UnitType_SwingOrientationAnswer is equal to "Outswing"  from FA
        If bFlag = True Then
            ' These are the same table pair (363/421) as rule 55495.
            oRule.SetLookupProperties(363, 421, "Panel 3 Operation Standard Outswing")  ' Lookup Outswing from Panel 3 Operation

            lsLkupValue = CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_OperationVentingAnswer", RuleVariableTypes.FreeForm, winProps.QV5_UnitType_OperationVentingAnswer, RuleSections.LookupValue, "Unit Type", "Operation / Venting"))
            loResult = DataAccess.LookupAttribute(lsLkupValue, String.Empty, String.Empty, "421")

            rc = loResult
            AddHistoryLogEntryLookupTableRule(57768, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.Rule, "Panel 3 Operation Standard Outswing")
        End If

        Return rc
    End Function

'------------------------------------------------------------------------------------------
'------------------------------------------------------------------------------------------
'---------- Window Instruction 522: Window Mulling Style
'------------------------------------------------------------------------------------------
    Private Function GetWindowInstructionValue_Case522(ByVal SourceWindow As AWindow,
                                                   ByVal AssemblyID As Integer,
                                                   ByVal InstructionID As Integer) As String
        Dim loResult As String = String.Empty
        Dim loWindow As AWindow = SourceWindow
        Dim loWrapping As MIREVELWrapping = Nothing
        Dim loGrilleApp As AGrilleApp = Nothing

        ' The wrapping and grille app are read from the window before oRule is built, so the rule
        ' carries all three.
        loWrapping = loWindow.ParentWrapping
        loGrilleApp = loWindow.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = loWindow
        oRule.Wrapping = loWrapping
        oRule.GrilleApp = loGrilleApp

        ' winProps and oAttributes are created fresh on each call, so cached custom conditions do
        ' not carry over between calls.
        Dim winProps As New WindowInfo_WNAIV522(loWindow)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        Dim bFlag As Boolean  'Sum of all rule control flags

        oRule.SetMainProperties(57770, 0, 0, 0, 0, 0)  ' Disable  '57770  Window Instruction Step 1 Assign Option I522C147T90, Box to Box Top Trim, 'Left Box Width'   ====================

        ' The two conditions test the same answer for "not equal" and "equal" to "Box to Box -
        ' Modular", so exactly one of R57770 and R57773 is called.
        bFlag = (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.FreeForm, winProps.QV2_UnitType_MullingConstructionMethodAnswer, RuleSections.UnitType, "Unit Type", "Mulling Construction Method")) <> "Box to Box - Modular")  ' Pml: If QV2_UnitType_MullingConstructionMethodAnswer is not equal to "Box to Box - Modular" from FA     [Box to Box Option]

        If bFlag = True Then
            ' loResult is passed in empty as the starting value, and the routine's return value
            ' replaces it.
            loResult = GetWindowInstructionValue_Case522_R57770(AssemblyID, InstructionID, loResult, oRule, winProps, oAttributes)
        End If

        ' The rule identity is reset before the second condition is tested, because that test is
        ' passed oRule.
        oRule.SetMainProperties(57773, 0, 0, 0, 0, 0)  ' Disable  ' Step 1 .57773 Assign Option I522C112T"RH Box Width" 

        bFlag = (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.FreeForm, winProps.QV2_UnitType_MullingConstructionMethodAnswer, RuleSections.UnitType, "Unit Type", "Mulling Construction Method")) = "Box to Box - Modular")  ' Pml: If QV2_UnitType_MullingConstructionMethodAnswer is equal to "Box to Box - Modular" from FA

        If bFlag = True Then
            loResult = GetWindowInstructionValue_Case522_R57773(AssemblyID, InstructionID, loResult, oRule, winProps, oAttributes)
        End If


        ' If the called routine leaves the value it was given unchanged, this returns the empty
        ' string.
        Return loResult
    End Function

End Class
