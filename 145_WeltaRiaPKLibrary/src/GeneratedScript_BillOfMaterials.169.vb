' Picks the string value for bill-of-materials window instructions by running chains of rule
' functions for instruction cases 774 and 1135. Each rule function takes the current result rc and
' may overwrite it with a constant or a question answer, logging each assignment as a history
' entry. It then passes rc on to child rules whose conditions hold, so the last matching rule in
' call order decides the result. Case 1135's entry point builds one BOMRule, one
' WindowInfo_WNAIV1135 and one set of lookup attributes, and shares them down the whole chain.
' Custom-condition results are stored on winProps through CF_ and CFNotSet_ flag pairs, so later
' rules reuse them instead of calling CustomCondition again.
Imports ZALDETIA.DataListInterface
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits PKLibrary.NonCS_BillOfMaterials

    'START - WINDOW INSTRUCTION VALUE RULE FUNCTIONS

    Private Function GetWindowInstructionValue_Case774_R67409(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV774, ByVal oAttributes As PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        ' ss holds the value being assigned, and rc is the result handed back to the caller; rc is
        ' a ByVal copy, so only the return value carries it back.
        Dim ss As String = String.Empty

        With winProps
            ' The CFNotSet_ flag turns the evaluation off after the first run, so the result of
            ' CustomCondition is stored on winProps and reused by any later rule in the same chain
            ' that tests this condition.
            If .CFNotSet_DoesAssemblyNameContainExteriorRow Then
                .CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                .CFNotSet_DoesAssemblyNameContainExteriorRow = False
            End If

            ' The glass-thickness visibility check is only evaluated when the assembly name
            ' condition holds; otherwise its CF_ value is left as it was and its CFNotSet_ flag
            ' stays set.
            If .CF_DoesAssemblyNameContainExteriorRow Then
                If .CFNotSet_isQuestVisibleGlassExteriorPanelGlassThickness Then
                    .CF_isQuestVisibleGlassExteriorPanelGlassThickness = CustomCondition("isQuestVisibleGlass|ExteriorPanelGlassThickness", New PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    .CFNotSet_isQuestVisibleGlassExteriorPanelGlassThickness = False
                End If
            End If

            ' Both conditions are needed; AndAlso stops after a False exterior result, so the
            ' thickness flag, which may never have been evaluated, is not read in that case.
            If .CF_DoesAssemblyNameContainExteriorRow AndAlso .CF_isQuestVisibleGlassExteriorPanelGlassThickness Then
                ' The value is the current float answer to the "Exterior Panel Glass Thickness"
                ' question in the "Glass" group, taken as a string, not a constant.
                ss = GetWindowQuestionCurrentFloatValue(oAttributes, "Glass", "Exterior Panel Glass Thickness")
                rc = ss
                ' This records the assignment in the history log together with the question group
                ' and name it came from, so the log shows where the value came from.
                AddHistoryLogEntryVirtualFunctionRule(67407, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ELSE_ASSIGN_VALUE, BomHistoryTargets.QUANTITY, "Get Question Float Value (Window)", "Glass", "Exterior Panel Glass Thickness")
            End If

            ' The interior check runs whatever the exterior outcome was, so when both conditions
            ' hold, the interior thickness replaces the exterior one in rc.
            If .CFNotSet_DoesAssemblyNameContainInteriorRow Then
                .CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                .CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If

            If .CF_DoesAssemblyNameContainInteriorRow Then
                If .CFNotSet_isQuestVisibleGlassInteriorPanelGlassThickness Then
                    .CF_isQuestVisibleGlassInteriorPanelGlassThickness = CustomCondition("isQuestVisibleGlass|InteriorPanelGlassThickness", New PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                    .CFNotSet_isQuestVisibleGlassInteriorPanelGlassThickness = False
                End If
            End If

            ' Example: if an assembly passes both name conditions and both questions are visible,
            ' rc first takes the exterior thickness and then ends with the interior thickness.
            If .CF_DoesAssemblyNameContainInteriorRow AndAlso .CF_isQuestVisibleGlassInteriorPanelGlassThickness Then
                ss = GetWindowQuestionCurrentFloatValue(oAttributes, "Glass", "Interior Panel Glass Thickness")
                rc = ss
                AddHistoryLogEntryVirtualFunctionRule(67408, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ELSE_ASSIGN_VALUE, BomHistoryTargets.QUANTITY, "Get Question Float Value (Window)", "Glass", "Interior Panel Glass Thickness")
            End If

        End With

        ' When neither branch matched, the rc passed in comes back unchanged.
        Return rc
    End Function

    ''' <summary>
    ''' Sets a base value of "3" and then sends the window to the sidelite rule or the door-panel
    ''' rule, depending on whether iPType is FixedDP.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case774_R70265(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV774, ByVal oAttributes As PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim ss As String = String.Empty
        ' The condition is the constant True, so this base assignment always runs before the
        ' product-type branches can override it.
        If True Then
            ss = "3"
            rc = ss
            AddHistoryLogEntryStandardValueRule(70264, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ELSE_ASSIGN_VALUE, BomHistoryTargets.QUANTITY, "3")
        End If
        ' This test and the next one are complements, so exactly one of the two child rules runs,
        ' and it receives the "3" set above.
        If Not (winProps.iPType = ProductTypes.FixedDP) Then
            rc = GetWindowInstructionValue_Case774_R83483(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        If (winProps.iPType = ProductTypes.FixedDP) Then
            rc = GetWindowInstructionValue_Case774_R83481(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Raises rc to "4" through R83484 when the door panel's standard glazing type is "Bronze" or
    ''' "Grey"; any other answer leaves rc as it came in.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case774_R83483(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV774, ByVal oAttributes As PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        ' oRule is shared along the whole chain, so its main properties are set again here before
        ' CSRuleVariableValue reads it for this test.
        oRule.SetMainProperties(83484, 0, 0, 0, 0, 0)
        ' The comparison uses VB's = on strings, so it follows the project's Option Compare
        ' setting; example: "Grey" gives "4", and "Clear" keeps the caller's "3".
        If CSRuleVariableValue(oRule, New RuleVariable("QV13_DoorPanel_StandardGlazingTypeAnswer", RuleVariableTypes.QUESTION_VARIABLE, winProps.QV13_DoorPanel_StandardGlazingTypeAnswer, RuleSections.VARIABLE, "Door Panel", "Standard Glazing Type")) = "Bronze" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV13_DoorPanel_StandardGlazingTypeAnswer", RuleVariableTypes.QUESTION_VARIABLE, winProps.QV13_DoorPanel_StandardGlazingTypeAnswer, RuleSections.VARIABLE, "Door Panel", "Standard Glazing Type")) = "Grey" Then
            rc = GetWindowInstructionValue_Case774_R83484(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' A leaf rule that always assigns "4" and logs it as a standard value; the incoming rc is
    ''' discarded.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case774_R83484(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV774, ByVal oAttributes As PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim ss As String = String.Empty
        If True Then
            ss = "4"
            rc = ss
            AddHistoryLogEntryStandardValueRule(83482, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ELSE_ASSIGN_VALUE, BomHistoryTargets.QUANTITY, "4")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' The sidelite counterpart of R83483, reached only for FixedDP windows, and it tests the
    ''' sidelite panel's glazing question instead of the door panel's.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case774_R83481(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV774, ByVal oAttributes As PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        oRule.SetMainProperties(83485, 0, 0, 0, 0, 0)
        ' Only "Bronze" or "Grey" lead on to R83485; any other sidelite glazing answer keeps the
        ' incoming value.
        If CSRuleVariableValue(oRule, New RuleVariable("QV15_SidelitePanel_SideliteStandardGlazingTypeAnswer", RuleVariableTypes.QUESTION_VARIABLE, winProps.QV15_SidelitePanel_SideliteStandardGlazingTypeAnswer, RuleSections.VARIABLE, "Sidelite Panel", "Sidelite Standard Glazing Type")) = "Bronze" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV15_SidelitePanel_SideliteStandardGlazingTypeAnswer", RuleVariableTypes.QUESTION_VARIABLE, winProps.QV15_SidelitePanel_SideliteStandardGlazingTypeAnswer, RuleSections.VARIABLE, "Sidelite Panel", "Sidelite Standard Glazing Type")) = "Grey" Then
            rc = GetWindowInstructionValue_Case774_R83485(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' A leaf rule that always assigns "4"; it is the sidelite branch's result.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case774_R83485(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV774, ByVal oAttributes As PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim ss As String = String.Empty
        If True Then
            ss = "4"
            rc = ss
            AddHistoryLogEntryStandardValueRule(83480, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ELSE_ASSIGN_VALUE, BomHistoryTargets.QUANTITY, "4")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Handles the same rule as R70265 without branching on product type: it sets "3" and then
    ''' checks the door-panel question inline.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case774_R74742(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV774, ByVal oAttributes As PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim ss As String = String.Empty
        If True Then
            ss = "3"
            rc = ss
            AddHistoryLogEntryStandardValueRule(74741, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ELSE_ASSIGN_VALUE, BomHistoryTargets.QUANTITY, "3")
        End If
        ' Unlike the child rules above, the main properties here carry 774 in their third
        ' argument; they are set before the question test, as in the other rules.
        oRule.SetMainProperties(83486, 0, 774, 0, 0, 0)
        ' Example: a door-panel answer of "Bronze" turns the "3" set above into "4"; any other
        ' answer returns "3".
        If CSRuleVariableValue(oRule, New RuleVariable("QV13_DoorPanel_StandardGlazingTypeAnswer", RuleVariableTypes.QUESTION_VARIABLE, winProps.QV13_DoorPanel_StandardGlazingTypeAnswer, RuleSections.VARIABLE, "Door Panel", "Standard Glazing Type")) = "Bronze" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV13_DoorPanel_StandardGlazingTypeAnswer", RuleVariableTypes.QUESTION_VARIABLE, winProps.QV13_DoorPanel_StandardGlazingTypeAnswer, RuleSections.VARIABLE, "Door Panel", "Standard Glazing Type")) = "Grey" Then
            ss = "4"
            rc = ss
            AddHistoryLogEntryStandardValueRule(83486, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ELSE_ASSIGN_VALUE, BomHistoryTargets.QUANTITY, "4")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Entry point for instruction case 1135: it builds the shared rule context from SourceWindow
    ''' and returns String.Empty unless the product type text matches.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1135(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sReturn As System.String = String.Empty
        ' originalRow is the same object as SourceWindow; its wrapping and grille app are read
        ' once and attached to oRule for the rule chain.
        Dim originalRow As WeltaRia.AWindow = SourceWindow
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing

        oWrapping = originalRow.ParentWrapping
        oGrilleApp = originalRow.Grilleapp

        ' A new BOMRule is created for each call, and the rule functions below reset its main
        ' properties as they go.
        Dim oRule As New PKLibrary.NonCS_BillOfMaterials.BOMRule()
        oRule.Window = originalRow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        ' A new winProps is built on each call, so condition results stored on it do not carry
        ' over from earlier calls.
        Dim winProps As New WindowInfo_WNAIV1135(originalRow)
        Dim oAttributes As New PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' The null or empty check comes first, so IndexOf is never called on Nothing; the match
        ' ignores case, so "sliding patio" matches and "Casement" returns String.Empty.
        If Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Sliding", System.StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            sReturn = GetWindowInstructionValue_Case1135_R90535(AssemblyID, InstructionID, sReturn, oRule, winProps, oAttributes)
        End If

        ' sReturn is whatever the chain left in rc, or String.Empty if the chain was skipped.
        Return sReturn
    End Function

    ''' <summary>
    ''' Sets the base value "Clear" and then picks a branch by iSeriesID: series 1 and 18 go to the
    ''' row-based rule R90536, and every other series goes to the glazing-method rule R90534.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1135_R90535(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1135, ByVal oAttributes As PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim ss As String = String.Empty
        If True Then
            ss = "Clear"
            rc = ss
            AddHistoryLogEntryStandardValueRule(90532, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ELSE_ASSIGN_VALUE, BomHistoryTargets.QUANTITY, "Clear")
        End If
        ' This test and the next one are complements; example: iSeriesID 5 runs R90534 only, and
        ' 18 runs R90536 only.
        If winProps.iSeriesID <> 1 AndAlso Not winProps.iSeriesID = 18 Then
            rc = GetWindowInstructionValue_Case1135_R90534(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        If winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 18 Then
            rc = GetWindowInstructionValue_Case1135_R90536(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Chooses the glass lookup by glazing method: double or laminated sealed units go through
    ''' R90538, and triple sealed units go through R90542.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1135_R90534(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1135, ByVal oAttributes As PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        oRule.SetMainProperties(90538, 0, 0, 0, 0, 0)
        ' Glazing methods other than these three leave the "Clear" set by R90535.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.QUESTION_VARIABLE, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.VARIABLE, "Glass", "Glazing Method")) = "Double - Sealed Unit" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.QUESTION_VARIABLE, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.VARIABLE, "Glass", "Glazing Method")) = "Laminated - Sealed Unit" Then
            rc = GetWindowInstructionValue_Case1135_R90538(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' The main properties are set again for the second test; the glazing answers tested are
        ' distinct, so only one of the two branches can match a given answer.
        oRule.SetMainProperties(90542, 0, 0, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.QUESTION_VARIABLE, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.VARIABLE, "Glass", "Glazing Method")) = "Triple - Sealed Unit" Then
            rc = GetWindowInstructionValue_Case1135_R90542(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Maps the glass type answer to a result string through six tests on distinct values, so at
    ''' most one child rule changes rc; an unlisted type keeps the incoming "Clear".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1135_R90538(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1135, ByVal oAttributes As PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        oRule.SetMainProperties(90544, 0, 0, 0, 0, 0)
        ' Each comparison needs the answer text to match the string exactly as written, including
        ' punctuation and spacing.
        If CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_GlassTypeAnswer", RuleVariableTypes.QUESTION_VARIABLE, winProps.QV3_Glass_GlassTypeAnswer, RuleSections.VARIABLE, "Glass", "Glass Type")) = "Prime LowE" Then
            rc = GetWindowInstructionValue_Case1135_R90544(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(90545, 0, 0, 0, 0, 0)
        ' Example: "Bronze, Low-E/Argon" matches here and gives "Bronze", dropping the Low-E/Argon
        ' part of the answer.
        If CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_GlassTypeAnswer", RuleVariableTypes.QUESTION_VARIABLE, winProps.QV3_Glass_GlassTypeAnswer, RuleSections.VARIABLE, "Glass", "Glass Type")) = "Bronze" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_GlassTypeAnswer", RuleVariableTypes.QUESTION_VARIABLE, winProps.QV3_Glass_GlassTypeAnswer, RuleSections.VARIABLE, "Glass", "Glass Type")) = "Bronze, Low-E/Argon" Then
            rc = GetWindowInstructionValue_Case1135_R90545(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(90547, 0, 0, 0, 0, 0)
        ' Both the plain and the Low-E/Argon grey answers give "Grey".
        If CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_GlassTypeAnswer", RuleVariableTypes.QUESTION_VARIABLE, winProps.QV3_Glass_GlassTypeAnswer, RuleSections.VARIABLE, "Glass", "Glass Type")) = "Grey" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_GlassTypeAnswer", RuleVariableTypes.QUESTION_VARIABLE, winProps.QV3_Glass_GlassTypeAnswer, RuleSections.VARIABLE, "Glass", "Glass Type")) = "Grey, Low-E/Argon" Then
            rc = GetWindowInstructionValue_Case1135_R90547(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(90555, 0, 0, 0, 0, 0)
        ' Only the Low-E/Argon variant of V-Groove is tested, so any other V-Groove answer keeps
        ' "Clear".
        If CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_GlassTypeAnswer", RuleVariableTypes.QUESTION_VARIABLE, winProps.QV3_Glass_GlassTypeAnswer, RuleSections.VARIABLE, "Glass", "Glass Type")) = "V-Groove, Low-E/Argon" Then
            rc = GetWindowInstructionValue_Case1135_R90555(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(90571, 0, 0, 0, 0, 0)
        ' The internal blinds answer gives "BLINDS".
        If CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_GlassTypeAnswer", RuleVariableTypes.QUESTION_VARIABLE, winProps.QV3_Glass_GlassTypeAnswer, RuleSections.VARIABLE, "Glass", "Glass Type")) = "Internal Blinds (Raise/Lower, TIlt)" Then
            rc = GetWindowInstructionValue_Case1135_R90571(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        oRule.SetMainProperties(90573, 0, 0, 0, 0, 0)
        ' A "Custom" glass type gives "CUSTOM-N/A".
        If CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_GlassTypeAnswer", RuleVariableTypes.QUESTION_VARIABLE, winProps.QV3_Glass_GlassTypeAnswer, RuleSections.VARIABLE, "Glass", "Glass Type")) = "Custom" Then
            rc = GetWindowInstructionValue_Case1135_R90573(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' A leaf rule that assigns "LowE 366" for a "Prime LowE" glass type.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1135_R90544(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1135, ByVal oAttributes As PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim ss As String = String.Empty
        If True Then
            ss = "LowE 366"
            rc = ss
            AddHistoryLogEntryStandardValueRule(90533, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ELSE_ASSIGN_VALUE, BomHistoryTargets.QUANTITY, "LowE 366")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' A leaf rule that assigns "Bronze".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1135_R90545(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1135, ByVal oAttributes As PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim ss As String = String.Empty
        If True Then
            ss = "Bronze"
            rc = ss
            AddHistoryLogEntryStandardValueRule(90546, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ELSE_ASSIGN_VALUE, BomHistoryTargets.QUANTITY, "Bronze")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' A leaf rule that assigns "Grey".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1135_R90547(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1135, ByVal oAttributes As PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim ss As String = String.Empty
        If True Then
            ss = "Grey"
            rc = ss
            AddHistoryLogEntryStandardValueRule(90548, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ELSE_ASSIGN_VALUE, BomHistoryTargets.QUANTITY, "Grey")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' A leaf rule that assigns "V-Groove".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1135_R90555(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1135, ByVal oAttributes As PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim ss As String = String.Empty
        If True Then
            ss = "V-Groove"
            rc = ss
            AddHistoryLogEntryStandardValueRule(90556, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ELSE_ASSIGN_VALUE, BomHistoryTargets.QUANTITY, "V-Groove")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' A leaf rule that assigns "BLINDS".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1135_R90571(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1135, ByVal oAttributes As PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim ss As String = String.Empty
        If True Then
            ss = "BLINDS"
            rc = ss
            AddHistoryLogEntryStandardValueRule(90572, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ELSE_ASSIGN_VALUE, BomHistoryTargets.QUANTITY, "BLINDS")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' A leaf rule that assigns "CUSTOM-N/A".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1135_R90573(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1135, ByVal oAttributes As PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim ss As String = String.Empty
        If True Then
            ss = "CUSTOM-N/A"
            rc = ss
            AddHistoryLogEntryStandardValueRule(90574, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ELSE_ASSIGN_VALUE, BomHistoryTargets.QUANTITY, "CUSTOM-N/A")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Triple sealed-unit branch: it sets "Clear" again and then checks only for a "Custom" glass
    ''' type, so types such as "Bronze" give "Clear" here, unlike the double and laminated path.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1135_R90542(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1135, ByVal oAttributes As PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim ss As String = String.Empty
        If True Then
            ss = "Clear"
            rc = ss
            AddHistoryLogEntryStandardValueRule(90543, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ELSE_ASSIGN_VALUE, BomHistoryTargets.QUANTITY, "Clear")
        End If

        ' The main properties here carry 1135 in their third argument, and this rule id is also
        ' the one used in the history entry below.
        oRule.SetMainProperties(90581, 0, 1135, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_GlassTypeAnswer", RuleVariableTypes.QUESTION_VARIABLE, winProps.QV3_Glass_GlassTypeAnswer, RuleSections.VARIABLE, "Glass", "Glass Type")) = "Custom" Then
            ss = "CUSTOM-N/A"
            rc = ss
            AddHistoryLogEntryStandardValueRule(90581, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ELSE_ASSIGN_VALUE, BomHistoryTargets.QUANTITY, "CUSTOM-N/A")
        End If
        Return rc
    End Function

    ''' <summary>
    ''' For series 1 and 18, the result depends on the two assembly-name row conditions instead of
    ''' the glass answers.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1135_R90536(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As PKLibrary.NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV1135, ByVal oAttributes As PKLibrary.NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        With winProps
            ' The condition result is stored on the shared winProps, just as in the case 774
            ' rules, so CustomCondition runs at most once for it in this chain.
            If .CFNotSet_DoesAssemblyNameContainExteriorRow Then
                .CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                .CFNotSet_DoesAssemblyNameContainExteriorRow = False
            End If
            ' When the exterior row condition holds, rc goes through R90539, and its result is
            ' what the interior branch receives.
            If .CF_DoesAssemblyNameContainExteriorRow Then
                rc = GetWindowInstructionValue_Case1135_R90539(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
            End If
            ' The interior condition is evaluated whatever the exterior result was, so both row
            ' branches can run in turn on the same rc.
            If .CFNotSet_DoesAssemblyNameContainInteriorRow Then
                .CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New PKLibrary.NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                .CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If
            If .CF_DoesAssemblyNameContainInteriorRow Then
                rc = GetWindowInstructionValue_Case1135_R90540(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
            End If
        End With
        ' If neither row condition holds, the "Clear" set by R90535 is returned.
        Return rc
    End Function
    'END - WINDOW INSTRUCTION VALUE RULE FUNCTIONS

End Class
