' Builds part of a bill-of-materials string for case 754 by running four rules in order. Each rule
' may append a fragment to the incoming rc and log a history entry. Before its test, each rule
' passes its rule number to SetMainProperties on the shared oRule. It then checks the glazing
' method and interior glass answers from winProps through CSRuleVariableValue. The fragments come
' from lookup table 533, the GenerateSliderGrillSmartCode custom value, the literal "2L" or "-",
' and the built string is returned.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


#Region "Generated Active Code"
    ''' <summary>
    ''' rc carries the value built so far and each history entry receives rc including the newly
    ''' appended fragment; gaProps is not read here.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case754_R72219(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GrilleAppInfo_WNAIV754, ByVal winProps As WindowInfo_WNAIV754, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim s As String = String.Empty
        Dim LookupTemp As String = ""
        ' The main properties are set before the rule's variables are read, so the evaluation runs
        ' under rule 72221.
        oRule.SetMainProperties(72221, 0, 754, 0, 0, 0)

        If CSRuleVariableValue(oRule, New RuleVariable("QV11_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.QuestionVariable, winProps.QV11_Glass_InteriorPanelGlassTypeAnswer, RuleSections.None, "Glass", "Interior Panel Glass Type")) <> "V-Groove, Low-E/Argon" Then
            oRule.SetLookupProperties(436, 533, "Smart Code Glass 2PLUS2 Int")
            ' The glass answer is read again with RuleSections.MoveLast and used as the key into
            ' table 533.
            LookupTemp = CSRuleVariableValue(oRule, New RuleVariable("QV11_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.QuestionVariable, winProps.QV11_Glass_InteriorPanelGlassTypeAnswer, RuleSections.MoveLast, "Glass", "Interior Panel Glass Type"))
            s = DataAccess.LookupAttribute(LookupTemp, String.Empty, String.Empty, "533")
            rc = rc & s
            ' AssemblyID, InstructionID, ShopGroupID, SequenceNumber, HistoryActionId, HistoryTargetID, RuleText as parameters.
            AddHistoryLogEntryLookupTableRule(72221, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToBOM, BomHistoryTargets.UnevaluatedBOMValue, "Smart Code Glass 2PLUS2 Int")
        End If


        oRule.SetMainProperties(68259, 0, 754, 0, 0, 0)

        ' Worked cases: Thermo glazing with any non-V-Groove glass appends the table 533 value,
        ' then the smart code. Thermo with V-Groove appends only "2L". Other glazing with
        ' non-V-Groove glass appends the table 533 value, then "-".
        If CSRuleVariableValue(oRule, New RuleVariable("QV12_Glass_GlazingMethodAnswer", RuleVariableTypes.QuestionVariable, winProps.QV12_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Interior Set Only, Thermo" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.QuestionVariable, winProps.QV11_Glass_InteriorPanelGlassTypeAnswer, RuleSections.None, "Glass", "Interior Panel Glass Type")) <> "V-Groove, Low-E/Argon" Then
            s = CustomBOMValue("GenerateSliderGrillSmartCode", New CustomBOMValueParam(oAttributes))
            rc = rc & s
            ' AssemblyID, InstructionID, ShopGroupID, SequenceNumber, HistoryActionId, HistoryTargetID, RuleText as parameters.

            AddHistoryLogEntryCustomFunctionRule(68259, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToBOM, BomHistoryTargets.UnevaluatedBOMValue, "GenerateSliderGrillSmartCode")
        End If

        oRule.SetMainProperties(72265, 0, 754, 0, 0, 0)

        If CSRuleVariableValue(oRule, New RuleVariable("QV12_Glass_GlazingMethodAnswer", RuleVariableTypes.QuestionVariable, winProps.QV12_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Interior Set Only, Thermo" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV11_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.QuestionVariable, winProps.QV11_Glass_InteriorPanelGlassTypeAnswer, RuleSections.None, "Glass", "Interior Panel Glass Type")) = "V-Groove, Low-E/Argon" Then
            s = "2L"
            rc = rc & s
            ' AssemblyID, InstructionID, ShopGroupID, SequenceNumber, HistoryActionId, HistoryTargetID, RuleText as parameters.
            AddHistoryLogEntryStandardValueRule(72265, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToBOM, BomHistoryTargets.UnevaluatedBOMValue, "2L")
        End If

        oRule.SetMainProperties(72223, 0, 754, 0, 0, 0)

        ' This is the complement of the glazing test in the two previous rules, so "-" stands in
        ' place of the smart code or "2L".
        If CSRuleVariableValue(oRule, New RuleVariable("QV12_Glass_GlazingMethodAnswer", RuleVariableTypes.QuestionVariable, winProps.QV12_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) <> "Interior Set Only, Thermo" Then
            s = "-"
            rc = rc & s
            AddHistoryLogEntryStandardValueRule(72223, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToBOM, BomHistoryTargets.UnevaluatedBOMValue, "-")
        End If

        Return rc

    End Function
#End Region

End Class
