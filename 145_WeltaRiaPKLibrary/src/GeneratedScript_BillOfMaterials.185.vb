' Builds one glazing text for a window under instruction case 473 by running a fixed list of rules
' from top to bottom, where each rule that matches overwrites the result. Before each rule runs,
' its id is stamped onto one shared BOMRule. The rule then tests the product type from a
' WindowInfo_WNAIV473 snapshot together with question answers read through CSRuleVariableValue. On
' a match it reads a question through the GetWindowQuestionCurrent... lookups, using one
' attributes object built from the window and assembly, and records the outcome with a history log
' entry under the same id. Door Panel rules need a product type other than ProductTypes.Door,
' while Sidelite Panel rules need ProductTypes.Door, so for a given type only one group can match
' and the last match in that group decides the return value.
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.BOMDataModels._BOMData

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
    ''' <summary>
    ''' Returns String.Empty when no rule matches. The rules assign rather than append, except for
    ''' the second step of the two custom rules, so the order of the blocks is part of the result.
    ''' For example, a non-door window whose Door Glass Family is "Standard Complete Line" and whose
    ''' Standard Glazing Method is "Clear Vent" matches both 47450 and 48351, and the later 48351
    ''' value is returned.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case473(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' Left empty unless some rule fires, which makes it the value returned when none does.
        Dim returnValue As String = String.Empty
        Dim CurrentWindow As WeltaRia.AWindow = SourceWindow
        Dim CurrentWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim CurrentGrilleApp As AGrilleApp = Nothing
        ' The wrapping and grille app are read from the window only to be placed on CurrentRule,
        ' which every CSRuleVariableValue call below receives.
        CurrentWrapping = CurrentWindow.ParentWrapping
        CurrentGrilleApp = CurrentWindow.Grilleapp
        ' A single BOMRule is reused for every rule. SetMainProperties rewrites its id before each
        ' block, so each condition is evaluated under the id set most recently above it.
        Dim CurrentRule As New BOMRule()
        CurrentRule.Window = CurrentWindow
        CurrentRule.Wrapping = CurrentWrapping
        CurrentRule.GrilleApp = CurrentGrilleApp
        Dim tempvalue As String = String.Empty
        ' Serves as a per-rule match flag. Visual Basic starts a Boolean at False, and the first
        ' rule relies on that because it does not reset the flag. Each later flag-based rule sets
        ' it back to False first; without that reset, a match left over from the previous rule
        ' would fire the next one.
        Dim IsSDL As Boolean
        ' Wna supplies both the product type tested by every rule and the raw answer values packed
        ' into each RuleVariable.
        Dim Wna As New WindowInfo_WNAIV473(CurrentWindow)
        ' Built once and shared by every question lookup below, so all lookups are tied to this
        ' window and AssemblyID.
        Dim PropertyLookupAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


        ' The first argument is the rule id shown in the bracketed comment and is also passed to
        ' that rule's history entry; the third matches case 473.
        CurrentRule.SetMainProperties(28122, 0, 473, 0, 0, 0)
        '[28122]	DataItem=SAParts, Part=_Glazing_, Product=Windows, Case=473
        If Wna.iPType = ProductTypes.Door OrElse CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, Wna.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.doorpanel, "Door Panel", "Door Glass Family")) <> "Novatech Quick Ship Glass" Then
        Else
            ' The Then branch is empty, so the test is inverted: the flag becomes True only when
            ' the product type is not Door and the Door Glass Family answer equals "Novatech Quick
            ' Ship Glass".
            IsSDL = True
        End If
        ' The second test runs only when the first failed, so together the two tests accept either
        ' the Quick Ship or the Complete Line family name.
        If IsSDL = False Then
            ' OrElse short-circuits, so for a Door product CSRuleVariableValue is not called here
            ' at all.
            If (Wna.iPType = ProductTypes.Door OrElse CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, Wna.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.doorpanel, "Door Panel", "Door Glass Family")) <> "Novatech Complete Line Glass") Then
            Else
                IsSDL = True
            End If
        End If
        ' A match replaces anything an earlier rule stored in returnValue.
        If IsSDL = True Then

            ' Reads the Novatech glass name question from the Door Panel section through the
            ' shared lookup attributes.
            tempvalue = Me.GetWindowQuestionCurrentAnswerDisplayName(PropertyLookupAttributes, "Door Panel", "Novatech Glass Name")
            returnValue = tempvalue
            ' Logged after the assignment so the entry carries the value this rule produced, along
            ' with the section and question it read.
            AddHistoryLogEntryVirtualFunctionRule(28122, returnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FunctionCall, BomHistoryTargets.ManufacturingProperty, "Get Question Current Answer Display Name (Window)", "Door Panel", "Novatech Glass Name")

        End If
        '[47450]	DataItem=SAParts, Part=_Glazing_, Product=Windows, Case=473
        CurrentRule.SetMainProperties(47450, 0, 473, 0, 0, 0)
        ' Clears the match left by rule 28122 so it cannot fire this rule.
        IsSDL = False
        ' Same two-test pattern as above, this time for the "Standard Complete Line" and "Standard
        ' Quick Ship" family names.
        If Wna.iPType = ProductTypes.Door OrElse CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, Wna.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.doorpanel, "Door Panel", "Door Glass Family")) <> "Standard Complete Line" Then
        Else
            IsSDL = True
        End If
        ' Reached only when the Complete Line test failed.
        If IsSDL = False Then
            ' The Quick Ship name lets this rule accept a family that rule 48351 below does not.
            If (Wna.iPType = ProductTypes.Door OrElse CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, Wna.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.doorpanel, "Door Panel", "Door Glass Family")) <> "Standard Quick Ship") Then
            Else
                IsSDL = True
            End If
        End If

        ' Example: a non-door window with family "Standard Quick Ship" and method "Clear Vent"
        ' matches here but not in 48351, so this value is the one kept.
        If IsSDL = True Then

            ' Rule 66275 later tests the raw answer of this same question against "Custom Door
            ' Glass" and can replace this text.
            tempvalue = Me.GetWindowQuestionCurrentAnswerDisplayName(PropertyLookupAttributes, "Door Panel", "Standard Glazing Type")
            returnValue = tempvalue
            ' The history entry uses id 47450, the same id set on CurrentRule for this block.
            AddHistoryLogEntryVirtualFunctionRule(47450, returnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FunctionCall, BomHistoryTargets.ManufacturingProperty, "Get Question Current Answer Display Name (Window)", "Door Panel", "Standard Glazing Type")

        End If
        '[48351]	DataItem=SAParts, Part=_Glazing_, Product=Windows, Case=473
        CurrentRule.SetMainProperties(48351, 0, 473, 0, 0, 0)
        ' Reset, because 47450 may have left the flag True.
        IsSDL = False
        ' Matches when the product is not Door, the family is exactly "Standard Complete Line" and
        ' the Standard Glazing Method is "Clear Vent". The family test is repeated in every one of
        ' the five checks.
        If (Wna.iPType = ProductTypes.Door OrElse CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, Wna.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.doorpanel, "Door Panel", "Door Glass Family")) <> "Standard Complete Line") OrElse CSRuleVariableValue(CurrentRule, New RuleVariable("QV3_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Question, Wna.QV3_DoorPanel_StandardGlazingMethodAnswer, RuleSections.doorpanel, "Door Panel", "Standard Glazing Method")) <> "Clear Vent" Then

        Else
            ' Set only when all three parts of the condition fail, meaning the window is not a
            ' Door, the family matches and the method equals the literal.
            IsSDL = True
        End If
        ' Each further check runs only while no earlier method value has matched.
        If IsSDL = False Then
            ' Second accepted method value: "Low E/Argon Vent".
            If (Wna.iPType = ProductTypes.Door OrElse CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, Wna.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.doorpanel, "Door Panel", "Door Glass Family")) <> "Standard Complete Line") OrElse CSRuleVariableValue(CurrentRule, New RuleVariable("QV3_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Question, Wna.QV3_DoorPanel_StandardGlazingMethodAnswer, RuleSections.doorpanel, "Door Panel", "Standard Glazing Method")) <> "Low E/Argon Vent" Then

            Else
                IsSDL = True
            End If
        End If
        ' Together with the checks around it, this builds an OR over five method names under the
        ' single Standard Complete Line family.
        If IsSDL = False Then
            ' Third accepted method value: the Mini-Blinds option with its exact punctuation.
            If (Wna.iPType = ProductTypes.Door OrElse CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, Wna.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.doorpanel, "Door Panel", "Door Glass Family")) <> "Standard Complete Line") OrElse CSRuleVariableValue(CurrentRule, New RuleVariable("QV3_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Question, Wna.QV3_DoorPanel_StandardGlazingMethodAnswer, RuleSections.doorpanel, "Door Panel", "Standard Glazing Method")) <> "Mini-Blinds, Raise/Lower and Tilt, Low E" Then

            Else
                IsSDL = True
            End If
        End If
        ' Each later check is skipped once an earlier method value has matched.
        If IsSDL = False Then
            ' Fourth accepted value, which must be checked as a whole string separately from
            ' "Elevation Vent" because the comparison is on the full text.
            If (Wna.iPType = ProductTypes.Door OrElse CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, Wna.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.doorpanel, "Door Panel", "Door Glass Family")) <> "Standard Complete Line") OrElse CSRuleVariableValue(CurrentRule, New RuleVariable("QV3_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Question, Wna.QV3_DoorPanel_StandardGlazingMethodAnswer, RuleSections.doorpanel, "Door Panel", "Standard Glazing Method")) <> "Elevation Vent With Georgian Grills" Then

            Else
                IsSDL = True
            End If
        End If
        ' Last of the five method checks for rule 48351.
        If IsSDL = False Then
            ' Fifth accepted method value: "Elevation Vent".
            If (Wna.iPType = ProductTypes.Door OrElse CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, Wna.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.doorpanel, "Door Panel", "Door Glass Family")) <> "Standard Complete Line") OrElse CSRuleVariableValue(CurrentRule, New RuleVariable("QV3_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.Question, Wna.QV3_DoorPanel_StandardGlazingMethodAnswer, RuleSections.doorpanel, "Door Panel", "Standard Glazing Method")) <> "Elevation Vent" Then

            Else
                IsSDL = True
            End If
        End If

        ' Because this block runs after 47450, its result replaces the glazing type name for the
        ' shared Standard Complete Line case.
        If IsSDL = True Then

            ' Reads the same question that the five checks above compared against.
            tempvalue = Me.GetWindowQuestionCurrentAnswerDisplayName(PropertyLookupAttributes, "Door Panel", "Standard Glazing Method")
            returnValue = tempvalue
            ' Logged under 48351, matching the id set on CurrentRule for this block.
            AddHistoryLogEntryVirtualFunctionRule(48351, returnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FunctionCall, BomHistoryTargets.ManufacturingProperty, "Get Question Current Answer Display Name (Window)", "Door Panel", "Standard Glazing Method")

        End If
        '[28124]	DataItem=SAParts, Part=_Glazing_, Product=Windows, Case=473
        CurrentRule.SetMainProperties(28124, 0, 473, 0, 0, 0)
        ' Reset, so a match from 48351 does not carry into the Specialty test.
        IsSDL = False
        ' Accepts either the Specialty Quick Ship or the Specialty Complete Line family name,
        ' using the same inverted empty-Then form.
        If Wna.iPType = ProductTypes.Door OrElse CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, Wna.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.doorpanel, "Door Panel", "Door Glass Family")) <> "Specialty Quick Ship Glass" Then
        Else
            IsSDL = True
        End If
        ' Reached only when the Specialty Quick Ship name did not match.
        If IsSDL = False Then
            ' The second Specialty family name completes the OR for this rule.
            If (Wna.iPType = ProductTypes.Door OrElse CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, Wna.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.doorpanel, "Door Panel", "Door Glass Family")) <> "Specialty Complete Line Glass") Then
            Else
                IsSDL = True
            End If
        End If

        ' The family answer holds a single value, so this rule and the other single-family door
        ' rules cannot both match in one call.
        If IsSDL = True Then

            ' Reads the Specialty glass name question from the Door Panel section.
            tempvalue = Me.GetWindowQuestionCurrentAnswerDisplayName(PropertyLookupAttributes, "Door Panel", "Specialty Glass Name")
            returnValue = tempvalue
            ' Logged under 28124, the id set for this block.
            AddHistoryLogEntryVirtualFunctionRule(28124, returnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FunctionCall, BomHistoryTargets.ManufacturingProperty, "Get Question Current Answer Display Name (Window)", "Door Panel", "Specialty Glass Name")

        End If
        '[28127]	DataItem=SAParts, Part=_Glazing_, Product=Windows, Case=473
        CurrentRule.SetMainProperties(28127, 0, 473, 0, 0, 0)
        ' Reset before the Verre Select test.
        IsSDL = False
        ' Accepts "Verre Quick Ship Select" here or "Verre Complete Line Select" in the next test.
        If Wna.iPType = ProductTypes.Door OrElse CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, Wna.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.doorpanel, "Door Panel", "Door Glass Family")) <> "Verre Quick Ship Select" Then
        Else
            IsSDL = True
        End If
        ' Reached only when the Verre Quick Ship name did not match.
        If IsSDL = False Then
            ' The second Verre name completes the OR for this rule.
            If (Wna.iPType = ProductTypes.Door OrElse CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, Wna.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.doorpanel, "Door Panel", "Door Glass Family")) <> "Verre Complete Line Select") Then
            Else
                IsSDL = True
            End If
        End If

        ' A match here replaces any earlier door result.
        If IsSDL = True Then

            ' Reads the Verre Select glass name question from the Door Panel section.
            tempvalue = Me.GetWindowQuestionCurrentAnswerDisplayName(PropertyLookupAttributes, "Door Panel", "Verre Select Glass Name")
            returnValue = tempvalue
            ' Logged under 28127, with the question names used by the lookup above.
            AddHistoryLogEntryVirtualFunctionRule(28127, returnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FunctionCall, BomHistoryTargets.ManufacturingProperty, "Get Question Current Answer Display Name (Window)", "Door Panel", "Verre Select Glass Name")

        End If
        '[28129]	DataItem=SAParts, Part=_Glazing_, Product=Windows, Case=473
        CurrentRule.SetMainProperties(28129, 0, 473, 0, 0, 0)
        ' Reset before the Vitre-Art test.
        IsSDL = False
        ' Accepts either Vitre-Art family name.
        If Wna.iPType = ProductTypes.Door OrElse CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, Wna.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.doorpanel, "Door Panel", "Door Glass Family")) <> "Vitre-Art Quick Ship Glass" Then
        Else
            IsSDL = True
        End If
        ' Reached only when the Vitre-Art Quick Ship name did not match.
        If IsSDL = False Then
            ' The second Vitre-Art name completes the OR for this rule.
            If (Wna.iPType = ProductTypes.Door OrElse CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, Wna.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.doorpanel, "Door Panel", "Door Glass Family")) <> "Vitre-Art Complete Line Glass") Then
            Else
                IsSDL = True
            End If
        End If

        ' A match here replaces any earlier door result.
        If IsSDL = True Then

            ' Reads the Vitre-Art glass name question from the Door Panel section.
            tempvalue = Me.GetWindowQuestionCurrentAnswerDisplayName(PropertyLookupAttributes, "Door Panel", "Vitre-Art Glass Name")
            returnValue = tempvalue
            ' Logged under 28129, with the question names used by the lookup above.
            AddHistoryLogEntryVirtualFunctionRule(28129, returnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FunctionCall, BomHistoryTargets.ManufacturingProperty, "Get Question Current Answer Display Name (Window)", "Door Panel", "Vitre-Art Glass Name")

        End If
        '[28131]	DataItem=SAParts, Part=_Glazing_, Product=Windows, Case=473
        CurrentRule.SetMainProperties(28131, 0, 473, 0, 0, 0)
        ' Reset before the Trimlite test.
        IsSDL = False
        ' Accepts either Trimlite family name.
        If Wna.iPType = ProductTypes.Door OrElse CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, Wna.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.doorpanel, "Door Panel", "Door Glass Family")) <> "Trimlite Quick Ship Glass" Then
        Else
            IsSDL = True
        End If
        ' Reached only when the Trimlite Quick Ship name did not match.
        If IsSDL = False Then
            ' The second Trimlite name completes the OR for this rule.
            If (Wna.iPType = ProductTypes.Door OrElse CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, Wna.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.doorpanel, "Door Panel", "Door Glass Family")) <> "Trimlite Complete Line Glass") Then
            Else
                IsSDL = True
            End If
        End If

        ' A match here replaces any earlier door result.
        If IsSDL = True Then

            ' Reads the Trimlite glass name question from the Door Panel section.
            tempvalue = Me.GetWindowQuestionCurrentAnswerDisplayName(PropertyLookupAttributes, "Door Panel", "Trimlite Glass Name")
            returnValue = tempvalue
            ' Logged under 28131, with the question names used by the lookup above.
            AddHistoryLogEntryVirtualFunctionRule(28131, returnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FunctionCall, BomHistoryTargets.ManufacturingProperty, "Get Question Current Answer Display Name (Window)", "Door Panel", "Trimlite Glass Name")

        End If
        '[69721]	DataItem=SAParts, Part=_Glazing_, Product=Windows, Case=473
        CurrentRule.SetMainProperties(69721, 0, 473, 0, 0, 0)
        ' This rule has only one family name, so it tests and acts directly without the flag. The
        ' flag keeps whatever 28131 left in it until 47440 resets it.
        If Wna.iPType = ProductTypes.Door OrElse CSRuleVariableValue(CurrentRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.Question, Wna.QV2_DoorPanel_DoorGlassFamilyAnswer, RuleSections.doorpanel, "Door Panel", "Door Glass Family")) <> "ODL Complete Line Glass" Then
        Else

            ' Reads the ODL glass name question from the Door Panel section.
            tempvalue = Me.GetWindowQuestionCurrentAnswerDisplayName(PropertyLookupAttributes, "Door Panel", "ODL Glass Name")
            returnValue = tempvalue
            ' Logged under 69721, the id set for this block.
            AddHistoryLogEntryVirtualFunctionRule(69721, returnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FunctionCall, BomHistoryTargets.ManufacturingProperty, "Get Question Current Answer Display Name (Window)", "Door Panel", "ODL Glass Name")

        End If
        '[47440]	DataItem=SAParts, Part=_Glazing_, Product=Windows, Case=473
        CurrentRule.SetMainProperties(47440, 0, 473, 0, 0, 0)
        ' Reset, because 28131 may have left the flag True.
        IsSDL = False
        ' The sense flips from here: `<>` Door means the Sidelite rules match only when the
        ' product type is Door. They read the Sidelite Glass Family answer, while still passing
        ' RuleSections.doorpanel.
        If Wna.iPType <> ProductTypes.Door OrElse CSRuleVariableValue(CurrentRule, New RuleVariable("QV5_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.Question, Wna.QV5_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.doorpanel, "Sidelite Panel", "Sidelite Glass Family")) <> "Novatech Quick Ship Glass" Then
        Else
            IsSDL = True
        End If
        ' Reached only when the Novatech Quick Ship name did not match.
        If IsSDL = False Then
            ' Second accepted Sidelite family name: "Novatech Complete Line Glass".
            If (Wna.iPType <> ProductTypes.Door OrElse CSRuleVariableValue(CurrentRule, New RuleVariable("QV5_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.Question, Wna.QV5_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.doorpanel, "Sidelite Panel", "Sidelite Glass Family")) <> "Novatech Complete Line Glass") Then
            Else
                IsSDL = True
            End If
        End If

        ' A door-panel result cannot exist here, because those rules required a product type other
        ' than Door.
        If IsSDL = True Then

            ' Reads the Sidelite Novatech glass name question from the Sidelite Panel section.
            tempvalue = Me.GetWindowQuestionCurrentAnswerDisplayName(PropertyLookupAttributes, "Sidelite Panel", "Sidelite Novatech Glass Name")
            returnValue = tempvalue
            ' Logged under 47440, with the Sidelite section and question names.
            AddHistoryLogEntryVirtualFunctionRule(47440, returnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FunctionCall, BomHistoryTargets.ManufacturingProperty, "Get Question Current Answer Display Name (Window)", "Sidelite Panel", "Sidelite Novatech Glass Name")

        End If
        '[47442]	DataItem=SAParts, Part=_Glazing_, Product=Windows, Case=473
        CurrentRule.SetMainProperties(47442, 0, 473, 0, 0, 0)
        ' Reset before the Sidelite Specialty test.
        IsSDL = False
        ' Accepts either Specialty family name in the Sidelite answer.
        If Wna.iPType <> ProductTypes.Door OrElse CSRuleVariableValue(CurrentRule, New RuleVariable("QV5_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.Question, Wna.QV5_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.doorpanel, "Sidelite Panel", "Sidelite Glass Family")) <> "Specialty Quick Ship Glass" Then
        Else
            IsSDL = True
        End If
        ' Reached only when the Specialty Quick Ship name did not match.
        If IsSDL = False Then
            ' The second Specialty name completes the OR for this rule.
            If (Wna.iPType <> ProductTypes.Door OrElse CSRuleVariableValue(CurrentRule, New RuleVariable("QV5_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.Question, Wna.QV5_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.doorpanel, "Sidelite Panel", "Sidelite Glass Family")) <> "Specialty Complete Line Glass") Then
            Else
                IsSDL = True
            End If
        End If

        ' A match here replaces any earlier Sidelite result.
        If IsSDL = True Then

            ' Reads the Sidelite Specialty glass name question.
            tempvalue = Me.GetWindowQuestionCurrentAnswerDisplayName(PropertyLookupAttributes, "Sidelite Panel", "Sidelite Specialty Glass Name")
            returnValue = tempvalue
            ' Logged under 47442, the id set for this block.
            AddHistoryLogEntryVirtualFunctionRule(47442, returnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FunctionCall, BomHistoryTargets.ManufacturingProperty, "Get Question Current Answer Display Name (Window)", "Sidelite Panel", "Sidelite Specialty Glass Name")

        End If
        '[47444]	DataItem=SAParts, Part=_Glazing_, Product=Windows, Case=473
        CurrentRule.SetMainProperties(47444, 0, 473, 0, 0, 0)
        ' Reset before the Sidelite Trimlite test.
        IsSDL = False
        ' Accepts either Trimlite family name in the Sidelite answer.
        If Wna.iPType <> ProductTypes.Door OrElse CSRuleVariableValue(CurrentRule, New RuleVariable("QV5_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.Question, Wna.QV5_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.doorpanel, "Sidelite Panel", "Sidelite Glass Family")) <> "Trimlite Quick Ship Glass" Then
        Else
            IsSDL = True
        End If
        ' Reached only when the Trimlite Quick Ship name did not match.
        If IsSDL = False Then
            ' The second Trimlite name completes the OR for this rule.
            If (Wna.iPType <> ProductTypes.Door OrElse CSRuleVariableValue(CurrentRule, New RuleVariable("QV5_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.Question, Wna.QV5_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.doorpanel, "Sidelite Panel", "Sidelite Glass Family")) <> "Trimlite Complete Line Glass") Then
            Else
                IsSDL = True
            End If
        End If

        ' A match here replaces any earlier Sidelite result.
        If IsSDL = True Then

            ' Reads the Sidelite Trimlite glass name question.
            tempvalue = Me.GetWindowQuestionCurrentAnswerDisplayName(PropertyLookupAttributes, "Sidelite Panel", "Sidelite Trimlite Glass Name")
            returnValue = tempvalue
            ' Logged under 47444, the id set for this block.
            AddHistoryLogEntryVirtualFunctionRule(47444, returnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FunctionCall, BomHistoryTargets.ManufacturingProperty, "Get Question Current Answer Display Name (Window)", "Sidelite Panel", "Sidelite Trimlite Glass Name")

        End If
        '[69722]	DataItem=SAParts, Part=_Glazing_, Product=Windows, Case=473
        CurrentRule.SetMainProperties(69722, 0, 473, 0, 0, 0)
        ' A single-name rule like 69721, so it acts directly without using the flag.
        If Wna.iPType <> ProductTypes.Door OrElse CSRuleVariableValue(CurrentRule, New RuleVariable("QV5_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.Question, Wna.QV5_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.doorpanel, "Sidelite Panel", "Sidelite Glass Family")) <> "ODL Complete Line Glass" Then
        Else

            ' Reads the Sidelite ODL glass name question.
            tempvalue = Me.GetWindowQuestionCurrentAnswerDisplayName(PropertyLookupAttributes, "Sidelite Panel", "Sidelite ODL Glass Name")
            returnValue = tempvalue
            ' Logged under 69722, the id set for this block.
            AddHistoryLogEntryVirtualFunctionRule(69722, returnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FunctionCall, BomHistoryTargets.ManufacturingProperty, "Get Question Current Answer Display Name (Window)", "Sidelite Panel", "Sidelite ODL Glass Name")

        End If
        '[47446]	DataItem=SAParts, Part=_Glazing_, Product=Windows, Case=473
        CurrentRule.SetMainProperties(47446, 0, 473, 0, 0, 0)
        ' Reset, because 47444 may have left the flag True and 69722 does not clear it.
        IsSDL = False
        ' Accepts either Verre Select family name in the Sidelite answer.
        If Wna.iPType <> ProductTypes.Door OrElse CSRuleVariableValue(CurrentRule, New RuleVariable("QV5_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.Question, Wna.QV5_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.doorpanel, "Sidelite Panel", "Sidelite Glass Family")) <> "Verre Quick Ship Select" Then
        Else
            IsSDL = True
        End If
        ' Reached only when the Verre Quick Ship name did not match.
        If IsSDL = False Then
            ' The second Verre name completes the OR for this rule.
            If (Wna.iPType <> ProductTypes.Door OrElse CSRuleVariableValue(CurrentRule, New RuleVariable("QV5_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.Question, Wna.QV5_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.doorpanel, "Sidelite Panel", "Sidelite Glass Family")) <> "Verre Complete Line Select") Then
            Else
                IsSDL = True
            End If
        End If

        ' A match here replaces any earlier Sidelite result.
        If IsSDL = True Then

            ' Reads the Sidelite Verre Select glass name question.
            tempvalue = Me.GetWindowQuestionCurrentAnswerDisplayName(PropertyLookupAttributes, "Sidelite Panel", "Sidelite Verre Select Glass Name")
            returnValue = tempvalue
            ' Logged under 47446, the id set for this block.
            AddHistoryLogEntryVirtualFunctionRule(47446, returnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FunctionCall, BomHistoryTargets.ManufacturingProperty, "Get Question Current Answer Display Name (Window)", "Sidelite Panel", "Sidelite Verre Select Glass Name")

        End If
        '[47448]	DataItem=SAParts, Part=_Glazing_, Product=Windows, Case=473
        CurrentRule.SetMainProperties(47448, 0, 473, 0, 0, 0)
        ' Reset before the Sidelite Vitre-Art test.
        IsSDL = False
        ' Accepts either Vitre-Art family name in the Sidelite answer.
        If Wna.iPType <> ProductTypes.Door OrElse CSRuleVariableValue(CurrentRule, New RuleVariable("QV5_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.Question, Wna.QV5_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.doorpanel, "Sidelite Panel", "Sidelite Glass Family")) <> "Vitre-Art Quick Ship Glass" Then
        Else
            IsSDL = True
        End If
        ' Reached only when the Vitre-Art Quick Ship name did not match.
        If IsSDL = False Then
            ' The second Vitre-Art name completes the OR for this rule.
            If (Wna.iPType <> ProductTypes.Door OrElse CSRuleVariableValue(CurrentRule, New RuleVariable("QV5_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.Question, Wna.QV5_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.doorpanel, "Sidelite Panel", "Sidelite Glass Family")) <> "Vitre-Art Complete Line Glass") Then
            Else
                IsSDL = True
            End If
        End If

        ' A match here replaces any earlier Sidelite result.
        If IsSDL = True Then

            ' Reads the Sidelite Vitre-Art glass name question.
            tempvalue = Me.GetWindowQuestionCurrentAnswerDisplayName(PropertyLookupAttributes, "Sidelite Panel", "Sidelite Vitre-Art Glass Name")
            returnValue = tempvalue
            ' Logged under 47448, the id set for this block.
            AddHistoryLogEntryVirtualFunctionRule(47448, returnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FunctionCall, BomHistoryTargets.ManufacturingProperty, "Get Question Current Answer Display Name (Window)", "Sidelite Panel", "Sidelite Vitre-Art Glass Name")

        End If
        '[47449]	DataItem=SAParts, Part=_Glazing_, Product=Windows, Case=473
        CurrentRule.SetMainProperties(47449, 0, 473, 0, 0, 0)
        ' Reset before the Sidelite Standard test.
        IsSDL = False
        ' Unlike door rule 48351, the Sidelite Standard family has no further glazing-method rule,
        ' so both Standard names lead to the glazing type name here.
        If Wna.iPType <> ProductTypes.Door OrElse CSRuleVariableValue(CurrentRule, New RuleVariable("QV5_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.Question, Wna.QV5_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.doorpanel, "Sidelite Panel", "Sidelite Glass Family")) <> "Standard Complete Line" Then
        Else
            ' Set only for a Door product whose Sidelite family is "Standard Complete Line".
            IsSDL = True
        End If
        ' Reached only when the Standard Complete Line name did not match.
        If IsSDL = False Then
            ' Second accepted name: "Standard Quick Ship".
            If (Wna.iPType <> ProductTypes.Door OrElse CSRuleVariableValue(CurrentRule, New RuleVariable("QV5_SidelitePanel_SideliteGlassFamilyAnswer", RuleVariableTypes.Question, Wna.QV5_SidelitePanel_SideliteGlassFamilyAnswer, RuleSections.doorpanel, "Sidelite Panel", "Sidelite Glass Family")) <> "Standard Quick Ship") Then
            Else
                ' Set only for a Door product whose Sidelite family is "Standard Quick Ship".
                IsSDL = True
            End If
        End If

        ' Rule 66276 below can still replace this value for the custom answer.
        If IsSDL = True Then

            ' Reads the Sidelite Standard Glazing Type question, which 66276 then tests against
            ' its custom literal.
            tempvalue = Me.GetWindowQuestionCurrentAnswerDisplayName(PropertyLookupAttributes, "Sidelite Panel", "Sidelite Standard Glazing Type")
            returnValue = tempvalue
            ' Logged under 47449, the id set for this block.
            AddHistoryLogEntryVirtualFunctionRule(47449, returnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FunctionCall, BomHistoryTargets.ManufacturingProperty, "Get Question Current Answer Display Name (Window)", "Sidelite Panel", "Sidelite Standard Glazing Type")

        End If
        '[66275]	DataItem=SAParts, Part=_Glazing_, Product=Windows, Case=473
        CurrentRule.SetMainProperties(66275, 0, 473, 0, 0, 0)
        ' Tests the raw Standard Glazing Type answer directly, regardless of family. It matches a
        ' product that is not Door whose answer is "Custom Door Glass", and because it comes after
        ' every door family rule, it overrides their result.
        If Wna.iPType = ProductTypes.Door OrElse CSRuleVariableValue(CurrentRule, New RuleVariable("QV6_DoorPanel_StandardGlazingTypeAnswer", RuleVariableTypes.Question, Wna.QV6_DoorPanel_StandardGlazingTypeAnswer, RuleSections.doorpanel, "Door Panel", "Standard Glazing Type")) <> "Custom Door Glass" Then
        Else

            ' Assigns rather than appends, so any earlier door result is discarded before the
            ' description is added.
            tempvalue = "(CUSTOM) "
            returnValue = tempvalue
            ' Logged as a standard-value rule, because the value is a fixed literal rather than a
            ' lookup.
            AddHistoryLogEntryStandardValueRule(66275, returnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FunctionCall, BomHistoryTargets.ManufacturingProperty, "(CUSTOM) ")

            ' Switches the shared rule to id 48428 for the append step, so the description lookup
            ' and its log entry carry that id. The next block sets 66276.
            CurrentRule.SetMainProperties(48428, 0, 473, 0, 0, 0)
            ' Reads the string value of the question, not a display name.
            tempvalue = Me.GetWindowQuestionCurrentStringValue(PropertyLookupAttributes, "Door Panel", "Custom Glass Description")
            ' Example: a description of "Etched oval" gives "(CUSTOM) Etched oval", because the
            ' prefix already ends in a space.
            returnValue += tempvalue

            ' The entry records the whole joined value and uses the append action rather than a
            ' plain function call.
            AddHistoryLogEntryVirtualFunctionRule(48428, returnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FunctionStringBuilderAppend, BomHistoryTargets.ManufacturingProperty, "Get Question String Value (Window)", "Door Panel", "Custom Glass Description")

        End If
        '[66276]	DataItem=SAParts, Part=_Glazing_, Product=Windows, Case=473
        CurrentRule.SetMainProperties(66276, 0, 473, 0, 0, 0)
        ' The Sidelite counterpart of 66275: it matches only Door products, and because it comes
        ' after 47449 it overrides that result. The literal ends in a space, so the answer must
        ' match including that trailing space.
        If Wna.iPType <> ProductTypes.Door OrElse CSRuleVariableValue(CurrentRule, New RuleVariable("QV7_SidelitePanel_SideliteStandardGlazingTypeAnswer", RuleVariableTypes.Question, Wna.QV7_SidelitePanel_SideliteStandardGlazingTypeAnswer, RuleSections.doorpanel, "Sidelite Panel", "Sidelite Standard Glazing Type")) <> "Custom Sidelite Glass " Then
        Else

            ' Assigns, discarding any earlier Sidelite result before the prefix is written.
            tempvalue = "(CUSTOM) "
            returnValue = tempvalue
            ' Logged as a standard-value rule under 66276.
            AddHistoryLogEntryStandardValueRule(66276, returnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FunctionCall, BomHistoryTargets.ManufacturingProperty, "(CUSTOM) ")

            ' Switches to id 48429 for the append step, mirroring 48428 above.
            CurrentRule.SetMainProperties(48429, 0, 473, 0, 0, 0)
            ' Reads the custom Sidelite glass description as a string value.
            tempvalue = Me.GetWindowQuestionCurrentStringValue(PropertyLookupAttributes, "Sidelite Panel", "Custom Sidelite Glass Description")
            ' Joined directly after the prefix with no extra separator.
            returnValue += tempvalue

            ' Records the full joined text under 48429 with the append action.
            AddHistoryLogEntryVirtualFunctionRule(48429, returnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FunctionStringBuilderAppend, BomHistoryTargets.ManufacturingProperty, "Get Question String Value (Window)", "Sidelite Panel", "Custom Sidelite Glass Description")

        End If
        ' Holds the value from the last rule that fired in the group for this product type, or
        ' String.Empty when none fired.
        Return returnValue
    End Function

End Class
