' Works out bill-of-materials window instruction values for instructions 985 and 986 by running an
' ordered list of rules against a window's question answers, series number and product type.
' GetWindowInstructionValue_Case986 builds one BOMRule, one WindowInfo_WNAIV986 and one
' BOMLookupRoutineAttributes from the source window. It seeds the value "Regular", passes it to at
' most one of its two helpers according to the series, and then applies its own closing overrides.
' Each helper receives the running value as rc, overwrites it whenever a rule matches, records
' each match in the history log under that rule's number, and returns rc. Because checks run in
' source order, the last matching rule decides the value, and when nothing matches the incoming
' value comes back unchanged.
Imports WeltaRia.PKLibrary.BOMRules

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Window Instructions"
    
    ''' <summary>
    ''' Resolves instruction 985 from a WindowInfo_WNAIV985. When no rule matches, the incoming rc
    ''' is returned as is; otherwise each match replaces it, so later rules take precedence.
    ''' Example: a Commodity Door answer of "Economy" first yields "Economy", but if the Liquidation
    ''' answer is also "Yes" the final check turns it into "HINGED LIQUIDATION". oAttributes is not
    ''' read here.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case985_R74376(ByVal AssemblyID As Integer, ByVal InstructionID As Integer,
         ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV985,
         ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        ' result only mirrors the latest matched value; the method returns rc, which is what
        ' carries the incoming value through when no rule fires.
        Dim result As String = String.Empty

        ' oRule is shared by every check, so before each evaluation its main properties are reset
        ' to the rule number being tested (the same number later logged) and instruction case 985.
        oRule.SetMainProperties(74381, 0, 985, 0, 0, 0)
        ' OrElse short-circuits, so the second lookup of the same question only runs when the
        ' first comparison fails; each comparison builds a fresh RuleVariable from the question
        ' name, its answer in winProps and two label strings.
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_CommodityDoorAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_CommodityDoorAnswer, RuleSections.Any, "Unit Type", "Commodity Door")) = "Builder" _
               OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_CommodityDoorAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_CommodityDoorAnswer, RuleSections.Any, "Unit Type", "Commodity Door")) = "Economy" Then
            result = "Economy"
            rc = result
            AddHistoryLogEntryStandardValueRule(74381, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardValueRule, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "Economy")
        End If

        oRule.SetMainProperties(74380, 0, 985, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_CommodityDoorAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_CommodityDoorAnswer, RuleSections.Any, "Unit Type", "Commodity Door")) = "Special Order" Then
            result = "Special Order"
            rc = result
            AddHistoryLogEntryStandardValueRule(74380, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardValueRule, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "Special Order")
        End If

        oRule.SetMainProperties(74379, 0, 985, 0, 0, 0)
        ' Either glass family answer equal to "Standard Complete Line" is enough; the sidelite
        ' answer is checked first.
        If CSRuleVariableValue(oRule, New RuleVariable("QV6_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.Question, winProps.QV6_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.Any, "Sidelite Panel", "Sidelite Glass Family")) = "Standard Complete Line" _
               OrElse CSRuleVariableValue(oRule, New RuleVariable("QV8_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, winProps.QV8_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Any, "Door Panel", "Door Glass Family")) = "Standard Complete Line" Then
            result = "Commodity"
            rc = result
            AddHistoryLogEntryStandardValueRule(74379, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardValueRule, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "Commodity")
        End If

        ' Rules 76220 and 74375 both produce "Promo / Promo+" from different Commodity Door
        ' answers, and both sit after rule 74379, so a matching promo answer overrides a
        ' "Commodity" result.
        oRule.SetMainProperties(76220, 0, 985, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_CommodityDoorAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_CommodityDoorAnswer, RuleSections.Any, "Unit Type", "Commodity Door")) = "Commodity Stock Program ON" _
               OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_CommodityDoorAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_CommodityDoorAnswer, RuleSections.Any, "Unit Type", "Commodity Door")) = "Commodity Stock Program QC" Then
            result = "Promo / Promo+"
            rc = result
            AddHistoryLogEntryStandardValueRule(76220, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardValueRule, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "Promo / Promo+")
        End If

        oRule.SetMainProperties(74375, 0, 985, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_CommodityDoorAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_CommodityDoorAnswer, RuleSections.Any, "Unit Type", "Commodity Door")) = "Commodity Door" _
               OrElse CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_CommodityDoorAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_CommodityDoorAnswer, RuleSections.Any, "Unit Type", "Commodity Door")) = "Promo Plus" Then
            result = "Promo / Promo+"
            rc = result
            AddHistoryLogEntryStandardValueRule(74375, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardValueRule, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "Promo / Promo+")
        End If

        oRule.SetMainProperties(74378, 0, 985, 0, 0, 0)
        ' The IsNullOrEmpty guard runs first through AndAlso, so IndexOf is never called on a
        ' Nothing answer, which would throw a NullReferenceException. The search is a
        ' case-insensitive substring match, so an answer that merely contains "quick ship" in any
        ' casing counts, and either the door or the sidelite family can trigger it.
        If (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV8_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, winProps.QV8_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Any, "Door Panel", "Door Glass Family"))) AndAlso
             CSRuleVariableValue(oRule, New RuleVariable("QV8_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, winProps.QV8_DoorPanel_DoorGlassFamilyAnswer, RuleSections.Any, "Door Panel", "Door Glass Family")).IndexOf("Quick Ship", StringComparison.InvariantCultureIgnoreCase) >= 0) _
               OrElse (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV6_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.Question, winProps.QV6_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.Any, "Sidelite Panel", "Sidelite Glass Family"))) AndAlso
                  CSRuleVariableValue(oRule, New RuleVariable("QV6_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.Question, winProps.QV6_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.Any, "Sidelite Panel", "Sidelite Glass Family")).IndexOf("Quick Ship", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
            result = "Prefered Selection"
            rc = result
            AddHistoryLogEntryStandardValueRule(74378, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardValueRule, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "Prefered Selection")
        End If

        ' Series 20 and 16 are tested straight from winProps without a rule variable, so oRule is
        ' not reset here; the match is still logged under 74377.
        If winProps.iSeriesID = 20 _
               OrElse winProps.iSeriesID = 16 Then
            result = "PARTS HINGED"
            rc = result
            AddHistoryLogEntryStandardValueRule(74377, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardValueRule, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "PARTS HINGED")
        End If

        oRule.SetMainProperties(74389, 0, 985, 0, 0, 0)
        ' A not-equal test: any Unit Type answer other than exactly "Complete Unit", including an
        ' empty one, forces "PARTS HINGED".
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_UnitTypeAnswer", RuleVariableTypes.Question, winProps.QV2_UnitType_UnitTypeAnswer, RuleSections.Any, "Unit Type", "Unit Type")) <> "Complete Unit" Then
            result = "PARTS HINGED"
            rc = result
            AddHistoryLogEntryStandardValueRule(74389, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardValueRule, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "PARTS HINGED")
        End If

        ' Product type pFCOMUnitPartsBoxStandard forces the same value regardless of the answers,
        ' logged as rule 75486.
        If winProps.iPType = ProductTypes.pFCOMUnitPartsBoxStandard Then
            result = "PARTS HINGED"
            rc = result
            AddHistoryLogEntryStandardValueRule(75486, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardValueRule, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "PARTS HINGED")
        End If

        oRule.SetMainProperties(79785, 0, 985, 0, 0, 0)
        ' Liquidation is the last rule, so a "Yes" answer overrides every earlier result,
        ' including "PARTS HINGED".
        If CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_LiquidationAnswer", RuleVariableTypes.Question, winProps.QV3_UnitType_LiquidationAnswer, RuleSections.Any, "Unit Type", "Liquidation")) = "Yes" Then
            result = "HINGED LIQUIDATION"
            rc = result
            AddHistoryLogEntryStandardValueRule(79785, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardValueRule, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "HINGED LIQUIDATION")
        End If


        ' Returning rc rather than result means an unmatched call passes the caller's value
        ' straight back.
        Return rc
    End Function

    
    ''' <summary>
    ''' This method contains logic to return Bom value based on rules
    ''' </summary>
    ''' <returns>String</returns>
    Private Function GetWindowInstructionValue_Case986(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' result is the running value that the default, the chosen helper and the closing
        ' overrides each replace in turn.
        Dim result As String = String.Empty

        Dim oWindow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing

        ' The wrapping and grille app are read once and attached to oRule, so every rule evaluated
        ' in this method and its helpers sees the same window context.
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp

        Dim oRule As New NonCS_BillOfMaterials.BOMRule
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim sVal As String = String.Empty

        ' Window properties are captured once here and handed to the helpers instead of being read
        ' again for each rule.
        Dim winProps As WindowInfo_WNAIV986 = New WindowInfo_WNAIV986(oWindow)

        ' Of the two helpers, only the custom-function helper for the second series group consumes
        ' oAttributes.
        Dim oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        'sets the default value
        If True Then
            ' The enclosing block always runs, so every window starts from "Regular", logged under
            ' rule 74688, before any series-specific rule is applied.
            sVal = "Regular"

            'Set window Instruction value 
            result = sVal
            AddHistoryLogEntryStandardValueRule(74688, result, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardValueRule, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "Regular")
        End If

        ' The two series groups share no number, so at most one helper runs; a series in neither
        ' group, such as 3, keeps "Regular" until the closing overrides.
        If winProps.iSeriesID = 1 _
               OrElse winProps.iSeriesID = 2 _
               OrElse winProps.iSeriesID = 19 _
               OrElse winProps.iSeriesID = 18 _
               OrElse winProps.iSeriesID = 5 _
               OrElse winProps.iSeriesID = 6 _
               OrElse winProps.iSeriesID = 4 _
               OrElse winProps.iSeriesID = 21 _
               OrElse winProps.iSeriesID = 22 _
               OrElse winProps.iSeriesID = 23 _
               OrElse winProps.iSeriesID = 24 Then
            ' The current value goes in as rc; if no rule in the helper matches, it comes back
            ' unchanged.
            result = GetWindowInstructionValue_Case986_R74384(AssemblyID, InstructionID, result, oRule, winProps, oAttributes)
        End If

        If winProps.iSeriesID = 14 _
               OrElse winProps.iSeriesID = 13 _
               OrElse winProps.iSeriesID = 16 _
               OrElse winProps.iSeriesID = 20 Then
            ' This helper always replaces the value with the custom function's result, so for
            ' series 13, 14, 16 and 20 the default "Regular" only returns if a later override
            ' applies.
            result = GetWindowInstructionValue_Case986_R74383(AssemblyID, InstructionID, result, oRule, winProps, oAttributes)
        End If


        ' This runs after the helpers, so a parts-box product type resets whatever they produced
        ' back to "Regular".
        If winProps.iPType = ProductTypes.pFCOMUnitPartsBoxStandard Then
            sVal = "Regular"
            'Set window Instruction value 
            result = sVal
            AddHistoryLogEntryStandardValueRule(74396, result, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardValueRule, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "Regular")
        End If


        oRule.SetMainProperties(79762, 0, 986, 0, 0, 0)
        ' Exact equality against the two part numbers, trailing hyphen included, means a longer
        ' part number string does not match; this check is last and therefore final.
        If CSRuleVariableValue(oRule, New RuleVariable("QV7_Parts_PartNumberStringValue", RuleVariableTypes.Question, winProps.QV7_Parts_PartNumberStringValue, RuleSections.Any, "Parts", "Part Number")) = "P567-6GLT2-" _
               OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_Parts_PartNumberStringValue", RuleVariableTypes.Question, winProps.QV7_Parts_PartNumberStringValue, RuleSections.Any, "Parts", "Part Number")) = "P667-6GLT2-" Then
            sVal = "Regular"
            'Set window Instruction value 
            result = sVal
            AddHistoryLogEntryStandardValueRule(79762, result, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardValueRule, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "Regular")
        End If

        ' The returned value reflects the default, at most one helper, and both overrides in that
        ' order.
        Return result
    End Function
    
    ''' <summary>
    ''' This method contains logic to return Bom value based on rules
    ''' </summary>
    ''' <returns>String</returns>
    Private Function GetWindowInstructionValue_Case986_R74384(ByVal AssemblyID As Integer, ByVal InstructionID As Integer,
     ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV986,
     ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        ' result only mirrors the latest match; rc carries the value in and out.
        Dim result As String = String.Empty

        ' Door Model rules 74360 to 74363 map groups of model answers to instruction values; a
        ' model matching none of them leaves rc as received.
        oRule.SetMainProperties(74360, 0, 986, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.Question, winProps.QV2_Garden_DoorModelAnswer, RuleSections.Any, "Garden", "Door Model")) = "Full Glass" Then
            result = "Regular"
            rc = result
            AddHistoryLogEntryStandardValueRule(74360, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardValueRule, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "Regular")
        End If

        oRule.SetMainProperties(74361, 0, 986, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.Question, winProps.QV2_Garden_DoorModelAnswer, RuleSections.Any, "Garden", "Door Model")) = "Embossed" _
               OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.Question, winProps.QV2_Garden_DoorModelAnswer, RuleSections.Any, "Garden", "Door Model")) = "Flat" Then
            result = "Garden"
            rc = result
            AddHistoryLogEntryStandardValueRule(74361, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardValueRule, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "Garden")
        End If

        oRule.SetMainProperties(74362, 0, 986, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.Question, winProps.QV2_Garden_DoorModelAnswer, RuleSections.Any, "Garden", "Door Model")) = "Eclispe" _
               OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.Question, winProps.QV2_Garden_DoorModelAnswer, RuleSections.Any, "Garden", "Door Model")) = "Pro" _
               OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.Question, winProps.QV2_Garden_DoorModelAnswer, RuleSections.Any, "Garden", "Door Model")) = "Extra" _
               OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.Question, winProps.QV2_Garden_DoorModelAnswer, RuleSections.Any, "Garden", "Door Model")) = "Deluxe" Then
            result = "BelleVue Eclipse"
            rc = result
            AddHistoryLogEntryStandardValueRule(74362, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardValueRule, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "BelleVue Eclipse")
        End If

        oRule.SetMainProperties(74363, 0, 986, 0, 0, 0)
        ' Four further model answers map to "BelleVue PRIMA"; since this follows the Eclipse rule,
        ' each answer can match only one of the two groups.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.Question, winProps.QV2_Garden_DoorModelAnswer, RuleSections.Any, "Garden", "Door Model")) = "Prima" _
               OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.Question, winProps.QV2_Garden_DoorModelAnswer, RuleSections.Any, "Garden", "Door Model")) = "Impression" _
               OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.Question, winProps.QV2_Garden_DoorModelAnswer, RuleSections.Any, "Garden", "Door Model")) = "Plus" _
               OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.Question, winProps.QV2_Garden_DoorModelAnswer, RuleSections.Any, "Garden", "Door Model")) = "WS" Then
            result = "BelleVue PRIMA"
            rc = result
            AddHistoryLogEntryStandardValueRule(74363, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardValueRule, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "BelleVue PRIMA")
        End If

        ' Series 1 and 18 are both in the group that calls this helper, so for those windows any
        ' Door Model result above is overwritten with "Regular". Example: series 18 with model
        ' "Embossed" returns "Regular", while series 2 with the same model returns "Garden".
        If winProps.iSeriesID = 1 _
               OrElse winProps.iSeriesID = 18 Then
            result = "Regular"
            rc = result
            AddHistoryLogEntryStandardValueRule(74364, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardValueRule, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "Regular")
        End If

        oRule.SetMainProperties(74395, 0, 986, 0, 0, 0)
        ' In the last check, a Unit Type answer other than "Complete Unit" (empty included) or a
        ' Liquidation answer of "Yes" resets the value to "Regular" for every series in this
        ' group.
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_UnitTypeAnswer", RuleVariableTypes.Question, winProps.QV4_UnitType_UnitTypeAnswer, RuleSections.Any, "Unit Type", "Unit Type")) <> "Complete Unit" _
               OrElse CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_LiquidationAnswer", RuleVariableTypes.Question, winProps.QV5_UnitType_LiquidationAnswer, RuleSections.Any, "Unit Type", "Liquidation")) = "Yes" Then
            result = "Regular"
            rc = result
            AddHistoryLogEntryStandardValueRule(74395, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardValueRule, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "Regular")
        End If

        Return rc
    End Function
    
    ''' <summary>
    ''' This method contains logic to return Bom value based on rules
    ''' </summary>
    ''' <returns>String</returns>
    Private Function GetWindowInstructionValue_Case986_R74383(ByVal AssemblyID As Integer, ByVal InstructionID As Integer,
     ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV986,
     ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        ' result becomes the custom function's output and rc is overwritten with it, so the
        ' incoming rc is never returned from this helper.
        Dim result As String = String.Empty

        'gets the value from custom function
        If True Then
            ' The custom function is named by string and given the window's lookup attributes;
            ' whatever string it returns becomes the instruction value unchanged.
            result = CustomBOMValue("GenerateNAVHingeStyleCode", New NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))

            rc = result
            ' The custom-function history entry is used here, under rule 74390, recording the
            ' function name instead of a literal value.
            AddHistoryLogEntryCustomFunctionRule(74390, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardValueRule, NonCS_BillOfMaterials.BomHistoryTargets.Instruction, "GenerateNAVHingeStyleCode")
        End If

        Return rc
    End Function
    


#End Region

End Class
