' Works out the value of one window instruction for case 907 by trying two bill-of-materials rules
' in turn. A single BOMRule is loaded with the window's wrapping and grille app, and a
' WindowInfo_WNAIV907 supplies the product type and glass-family answers that the rule conditions
' test. Before each rule's condition is evaluated, SetMainProperties points the shared BOMRule at
' that rule's ID. When a condition holds, the matching per-rule routine receives the current value
' and returns the new one. Diffuser-only products are judged by the sidelite glass family, and all
' other product types by the door glass family.
Imports ZALDETIA.ProductStructure.DataAccessObjects
Imports ZALDETIA.Framework.DataAccessObjects
Imports ZALDETIA.Framework.DataInterfaces
Imports WeltaRia.DataAccessObjects
Imports ZALDETIA.ProductStructure.DataInterfaces
Imports ZALDETIA.ProductStructure.BusinessEntities
Imports ZALDETIA.ProductStructure.ServiceInterfaces
Imports WeltaRia.Interface
Imports ZALDETIA

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
#Region " Window Instructions "

#Region " Case 907 : Glass Family Application for Diffusers "

    ''' <summary>
    ''' Returns an empty string when neither rule applies. For example, a non-diffuser window whose
    ''' door glass family is "Unanswered" fails the "&lt;&gt; Unanswered" test of 71691 and the
    ''' equality tests of 71694.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case907(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'declare new variable
        Dim strInstructionValue As String = String.Empty

        With SourceWindow

            ' Both are filled from the window, so the rule sees the same wrapping and grille app
            ' as the window itself.
            Dim aWrapping As WeltaRia.MIREVELWrapping = Nothing
            Dim aGrilleApp As WeltaRia.AGrilleApp = Nothing

            aWrapping = .ParentWrapping

            aGrilleApp = .Grilleapp

            'create a new BOMRule
            Dim aBOMRule As NonCS_BillOfMaterials.BOMRule

            ' One rule object serves both rules. Each CSRuleVariableValue call receives it, so its
            ' ID must be set before the condition that uses it.
            aBOMRule = New NonCS_BillOfMaterials.BOMRule
            aBOMRule.Window = SourceWindow
            aBOMRule.Wrapping = aWrapping
            aBOMRule.GrilleApp = aGrilleApp


            Dim aWindowInfo_WNAIV907 As WindowInfo_WNAIV907
            ' Built once and read by both conditions and both rule routines.
            aWindowInfo_WNAIV907 = New WindowInfo_WNAIV907(SourceWindow)

            Dim aLookupRoutineAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
            ' Built from the window and assembly and handed unchanged to each rule routine.
            aLookupRoutineAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''Win
            aBOMRule.SetMainProperties(71691, 0, 0, 0, 0, 0)
            ' Rule 71691 applies when the relevant family holds real glass. For a non-diffuser,
            ' the door answer must be none of "No Glass", "Bore No Glass" or "Unanswered". For a
            ' diffuser-only product, the sidelite answer must be none of them.
            If (Not (aWindowInfo_WNAIV907.iPType = WeltaRia.ProductTypes.DiffuserOnly) _
                AndAlso CSRuleVariableValue(aBOMRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, aWindowInfo_WNAIV907.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.DoorPanel, "Door Panel", "Door Glass Family")) <> "No Glass" _
                AndAlso CSRuleVariableValue(aBOMRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, aWindowInfo_WNAIV907.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.DoorPanel, "Door Panel", "Door Glass Family")) <> "Bore No Glass" _
                AndAlso CSRuleVariableValue(aBOMRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, aWindowInfo_WNAIV907.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.DoorPanel, "Door Panel", "Door Glass Family")) <> "Unanswered") _
                OrElse (aWindowInfo_WNAIV907.iPType = WeltaRia.ProductTypes.DiffuserOnly _
                AndAlso CSRuleVariableValue(aBOMRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, aWindowInfo_WNAIV907.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Glass Family")) <> "No Glass" _
                AndAlso CSRuleVariableValue(aBOMRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, aWindowInfo_WNAIV907.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Glass Family")) <> "Bore No Glass" _
                AndAlso CSRuleVariableValue(aBOMRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, aWindowInfo_WNAIV907.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Glass Family")) <> "Unanswered") Then


                ' The current value goes in and the returned value replaces it, so later code sees
                ' this rule's result.
                strInstructionValue = GetWindowInstructionValue_Case907_R71691(AssemblyID, InstructionID, strInstructionValue, aBOMRule, aWindowInfo_WNAIV907, aLookupRoutineAttributes)



            End If

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''Win
            aBOMRule.SetMainProperties(71694, 0, 0, 0, 0, 0)
            ' Rule 71694 covers the glassless answers "No Glass" and "Bore No Glass" for the same
            ' door-or-sidelite split. For a given answer, it and 71691 cannot both hold, and
            ' "Unanswered" satisfies neither.
            If (Not (aWindowInfo_WNAIV907.iPType = WeltaRia.ProductTypes.DiffuserOnly) _
                AndAlso CSRuleVariableValue(aBOMRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, aWindowInfo_WNAIV907.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.DoorPanel, "Door Panel", "Door Glass Family")) = "Bore No Glass") _
                OrElse (Not (aWindowInfo_WNAIV907.iPType = WeltaRia.ProductTypes.DiffuserOnly) _
                AndAlso CSRuleVariableValue(aBOMRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, aWindowInfo_WNAIV907.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.DoorPanel, "Door Panel", "Door Glass Family")) = "No Glass") _
                OrElse (aWindowInfo_WNAIV907.iPType = WeltaRia.ProductTypes.DiffuserOnly _
                AndAlso CSRuleVariableValue(aBOMRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, aWindowInfo_WNAIV907.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Glass Family")) = "No Glass") _
                OrElse (aWindowInfo_WNAIV907.iPType = WeltaRia.ProductTypes.DiffuserOnly _
                AndAlso CSRuleVariableValue(aBOMRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.QuestionVariable, aWindowInfo_WNAIV907.QV4_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.DoorPanel, "Sidelite Panel", "Sidelite Glass Family")) = "Bore No Glass") Then


                ' Receives whatever 71691 left, which is the empty string when 71691 did not
                ' apply.
                strInstructionValue = GetWindowInstructionValue_Case907_R71694(AssemblyID, InstructionID, strInstructionValue, aBOMRule, aWindowInfo_WNAIV907, aLookupRoutineAttributes)



            End If

        End With

        ' Holds the result of whichever rule matched, or the initial empty string.
        Return strInstructionValue

    End Function
#End Region

#End Region
End Class
