' Builds one window instruction value as a text code by running a fixed sequence of rules, each of
' which may append a short fragment to the running string rc and log what it added. Before every
' rule, oRule.SetMainProperties records that rule's id, and each answer lookup through
' CSRuleVariableValue receives oRule, so every condition is evaluated under the rule just set.
' Answers come from winProps (window questions and series id) and gaProps (grille questions and
' the iGAI number). Some rules hand rc to sibling GetWindowInstructionValue_Case754_R methods,
' which return the string to carry forward. The order of the rule blocks is the order of the
' fragments in the result, so moving a block changes the code produced.
Option Strict Off
Option Explicit On
Imports ZALDETIA.DataServices
Imports ZALDETIA.DataAccessServices
Imports ZALDETIA.Contracts
Imports ZALDETIA.Contracts.DataAccess
Imports ZALDETIA.Contracts.ExceptionManagement
Imports ZALDETIA.Services
Imports ZALDETIA.ServicesCommon
Imports ZALDETIA.Language

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Takes the code built so far in rc and returns it with this case's fragments appended; rc is
    ''' a ByVal String, so the caller sees the new text only through the return value, and each
    ''' delegate call below must assign its result back to rc or that delegate's fragments are lost.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case754_R67859(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal gaProps As GrilleAppInfo_WNAIV754, ByVal winProps As WindowInfo_WNAIV754, _
                       ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String

        ' Scratch holder for the fragment a matching rule appends; it is reassigned before each
        ' append, so a value left from an earlier rule is never appended a second time.
        Dim sInstructionValue As String = String.Empty

        ''''''''''''''''''''''''''''''''''
        'Case 754: Rule Id #84899
        ''''''''''''''''''''''''''''''''''
        oRule.SetMainProperties(84899, 0, 0, 0, 0, 0)


        ' Both answers must match exactly before the custom condition is consulted; AndAlso stops
        ' after the first comparison fails, so Glass Purchasing is not read unless Show Additional
        ' Options is Yes.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV14_UnitType_ShowAdditionalOptionsInternalOnlyAnswer", RuleVariableTypes.Question, winProps.QV14_UnitType_ShowAdditionalOptionsInternalOnlyAnswer, RuleSections.None, "Unit Type", "Show Additional Options  (Internal Only)")) = "Yes" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV15_Glass_GlassPurchasingAnswer", RuleVariableTypes.Question, winProps.QV15_Glass_GlassPurchasingAnswer, RuleSections.None, "Glass", "Glass Purchasing")) = "PTOGlass") Then
            ' The custom condition result is cached on winProps: while the NotSet flag is true the
            ' result is computed and stored, then the flag is cleared so later passes with the
            ' same winProps object reuse the stored value instead of calling CustomCondition
            ' again.
            If winProps.CFNotSet_isQuestVisibleGlassGlassPurchasing Then
                winProps.CF_isQuestVisibleGlassGlassPurchasing = CustomCondition("isQuestVisibleGlass|GlassPurchasing", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                ' Clearing the flag after storing the value is what makes the cache work; without
                ' it CustomCondition would run on every pass.
                winProps.CFNotSet_isQuestVisibleGlassGlassPurchasing = False
            End If

            If winProps.CF_isQuestVisibleGlassGlassPurchasing Then
                ' The delegate receives rc and returns the extended string, which replaces rc
                ' here. Rule blocks that delegate like this pass 0 as the third SetMainProperties
                ' argument, while blocks that append directly pass 754.
                rc = GetWindowInstructionValue_Case754_R84899(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
            End If
        End If


        ''''''''''''''''''''''''''''''''''
        'Case 754: Rule Id #67161
        ''''''''''''''''''''''''''''''''''
        oRule.SetMainProperties(67161, 0, 754, 0, 0, 0)


        ' Door Model picks one of three mutually exclusive fragments: an answer other than
        ' Embossed, Flat, Cambered Top or Round Top, empty included, appends "-"; Embossed, Flat
        ' or Round Top append "G" in the next rule; Cambered Top appends "R" in the one after.
        ' Exactly one of the three is added.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.Question, winProps.QV2_Garden_DoorModelAnswer, RuleSections.None, "Garden", "Door Model")) <> "Embossed" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.Question, winProps.QV2_Garden_DoorModelAnswer, RuleSections.None, "Garden", "Door Model")) <> "Flat" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.Question, winProps.QV2_Garden_DoorModelAnswer, RuleSections.None, "Garden", "Door Model")) <> "Cambered Top" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.Question, winProps.QV2_Garden_DoorModelAnswer, RuleSections.None, "Garden", "Door Model")) <> "Round Top") Then
            sInstructionValue = "-"

            ' Appending rather than assigning is what lets fragments accumulate, and the history
            ' entry below is handed rc as it stands after this append.
            rc &= sInstructionValue

            ' Logs the rule id, the string after the append and the literal fragment; the two -1
            ' arguments and the Add action are the same in every history call in this method.
            AddHistoryLogEntryStandardValueRule(67161, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.InstructionValue, "-")
        End If

        ''''''''''''''''''''''''''''''''''
        'Case 754: Rule Id #67866
        ''''''''''''''''''''''''''''''''''
        oRule.SetMainProperties(67866, 0, 754, 0, 0, 0)


        If ( _
            CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.Question, winProps.QV2_Garden_DoorModelAnswer, RuleSections.None, "Garden", "Door Model")) = "Embossed" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.Question, winProps.QV2_Garden_DoorModelAnswer, RuleSections.None, "Garden", "Door Model")) = "Flat" _
            OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.Question, winProps.QV2_Garden_DoorModelAnswer, RuleSections.None, "Garden", "Door Model")) = "Round Top" _
           ) Then
            sInstructionValue = "G"

            rc &= sInstructionValue

            AddHistoryLogEntryStandardValueRule(67866, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.InstructionValue, "G")
        End If

        ''''''''''''''''''''''''''''''''''
        'Case 754: Rule Id #79621
        ''''''''''''''''''''''''''''''''''
        oRule.SetMainProperties(79621, 0, 754, 0, 0, 0)


        ' Cambered Top is left out of the "G" list above, so it gets "R" here and never both.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.Question, winProps.QV2_Garden_DoorModelAnswer, RuleSections.None, "Garden", "Door Model")) = "Cambered Top") Then
            sInstructionValue = "R"

            rc &= sInstructionValue

            AddHistoryLogEntryStandardValueRule(79621, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.InstructionValue, "R")
        End If

        ''''''''''''''''''''''''''''''''''
        'Case 754: Rule Id #86238
        ''''''''''''''''''''''''''''''''''
        oRule.SetMainProperties(86238, 0, 754, 0, 0, 0)


        ' AndAlso binds tighter than OrElse, so this reads (answer not empty and contains Low-E,
        ' ignoring case) or equals LowE-PLUS or equals Prime LowE. The last two need their own
        ' checks because neither contains the hyphenated text Low-E. Example: "Grey, Low-E/Argon"
        ' appends "6"; "Clear" does not.
        If (String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV7_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type"))) = False AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV7_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")).IndexOf("Low-E", StringComparison.InvariantCultureIgnoreCase) > -1 OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV7_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "LowE-PLUS" OrElse _
            CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV7_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "Prime LowE") Then
            sInstructionValue = "6"

            rc &= sInstructionValue

            AddHistoryLogEntryStandardValueRule(86238, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.InstructionValue, "6")
        End If

        ''''''''''''''''''''''''''''''''''
        'Case 754: Rule Id #86240
        ''''''''''''''''''''''''''''''''''
        oRule.SetMainProperties(86240, 0, 754, 0, 0, 0)


        ' This is the exact negation of the previous rule's condition, so every Glass Type answer
        ' appends exactly one of "6" or "-". An empty answer lands here through IsNullOrEmpty, and
        ' OrElse keeps IndexOf from being called on it.
        If ((String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV7_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type"))) OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV7_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")).IndexOf("Low-E", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV7_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) <> "LowE-PLUS" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV7_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) <> "Prime LowE") Then
            sInstructionValue = "-"

            rc &= sInstructionValue

            AddHistoryLogEntryStandardValueRule(86240, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.InstructionValue, "-")
        End If

        ''''''''''''''''''''''''''''''''''
        'Case 754: Rule Id #67860
        ''''''''''''''''''''''''''''''''''
        oRule.SetMainProperties(67860, 0, 754, 0, 0, 0)


        ' Laminated appends "GLL" and Double or Triple append "GLT" in the next rule; any other
        ' glazing answer gets neither, so nothing is added at this position.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV12_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV12_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Laminated - Sealed Unit") Then
            sInstructionValue = "GLL"

            rc &= sInstructionValue

            AddHistoryLogEntryStandardValueRule(67860, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.InstructionValue, "GLL")
        End If

        ''''''''''''''''''''''''''''''''''
        'Case 754: Rule Id #80043
        ''''''''''''''''''''''''''''''''''
        oRule.SetMainProperties(80043, 0, 754, 0, 0, 0)


        If (CSRuleVariableValue(oRule, New RuleVariable("QV12_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV12_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Double - Sealed Unit" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV12_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV12_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Triple - Sealed Unit") Then
            sInstructionValue = "GLT"

            rc &= sInstructionValue

            AddHistoryLogEntryStandardValueRule(80043, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.InstructionValue, "GLT")
        End If

        ''''''''''''''''''''''''''''''''''
        'Case 754: Rule Id #72261
        ''''''''''''''''''''''''''''''''''
        oRule.SetMainProperties(72261, 0, 0, 0, 0, 0)


        ' Every glazing answer other than Triple, Laminated and empty included, is handed to the
        ' R72261 method here, while Triple appends "T" in the next rule; the two conditions are
        ' complements, so one of them always applies.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV12_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV12_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) <> "Triple - Sealed Unit") Then
            rc = GetWindowInstructionValue_Case754_R72261(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        ''''''''''''''''''''''''''''''''''
        'Case 754: Rule Id #72262
        ''''''''''''''''''''''''''''''''''
        oRule.SetMainProperties(72262, 0, 754, 0, 0, 0)


        If (CSRuleVariableValue(oRule, New RuleVariable("QV12_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV12_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Triple - Sealed Unit") Then
            sInstructionValue = "T"

            rc &= sInstructionValue

            AddHistoryLogEntryStandardValueRule(72262, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.InstructionValue, "T")
        End If

        ''''''''''''''''''''''''''''''''''
        'Case 754: Rule Id #86866
        ''''''''''''''''''''''''''''''''''
        oRule.SetMainProperties(86866, 0, 754, 0, 0, 0)


        ' Triple glazing adds a colour digit: Grey Low-E/Argon appends "4" and Bronze Low-E/Argon
        ' appends "3" in the next rule; other Triple glass types add no digit here.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV12_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV12_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Triple - Sealed Unit" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV7_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "Grey, Low-E/Argon") Then
            sInstructionValue = "4"

            rc &= sInstructionValue

            AddHistoryLogEntryStandardValueRule(86866, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.InstructionValue, "4")
        End If

        ''''''''''''''''''''''''''''''''''
        'Case 754: Rule Id #86867
        ''''''''''''''''''''''''''''''''''
        oRule.SetMainProperties(86867, 0, 754, 0, 0, 0)


        If (CSRuleVariableValue(oRule, New RuleVariable("QV12_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV12_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Triple - Sealed Unit" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV7_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "Bronze, Low-E/Argon") Then
            sInstructionValue = "3"

            rc &= sInstructionValue

            AddHistoryLogEntryStandardValueRule(86867, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.InstructionValue, "3")
        End If

        ''''''''''''''''''''''''''''''''''
        'Case 754: Rule Id #67867
        ''''''''''''''''''''''''''''''''''
        oRule.SetMainProperties(67867, 0, 754, 0, 0, 0)


        ' The grille smart code is appended only for non-Triple glazing, glass types other than
        ' V-Groove and Internal Blinds, and an iGAI other than 0, 6 or 7.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV12_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV12_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) <> "Triple - Sealed Unit" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV7_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) <> "V-Groove, Low-E/Argon" AndAlso _
            CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV7_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) <> "Internal Blinds (Raise/Lower, TIlt)" AndAlso gaProps.iGAI <> 0 AndAlso gaProps.iGAI <> 6 AndAlso gaProps.iGAI <> 7) Then
            ' CustomBOMValue receives the same oAttributes passed into this method; its result is
            ' appended as returned, so an empty result adds nothing to rc. The history call below
            ' logs the function name rather than the returned value.
            sInstructionValue = CustomBOMValue("GenerateSliderGrillSmartCode", New NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))

            rc &= sInstructionValue

            AddHistoryLogEntryCustomFunctionRule(67867, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.InstructionValue, "GenerateSliderGrillSmartCode")
        End If

        ''''''''''''''''''''''''''''''''''
        'Case 754: Rule Id #68158
        ''''''''''''''''''''''''''''''''''
        oRule.SetMainProperties(68158, 0, 754, 0, 0, 0)


        ' With VB precedence this is an OR of these groups: Double with iGAI 0 and glass type not
        ' Internal Blinds, V-Groove or Custom; Internal Blinds with any glazing; Spacer Bar No
        ' with iGAI 6 or 7; Triple with Grey, Bronze, Low-E/Argon, LowE-PLUS or Custom glass. Any
        ' one group appends "-". Example: Triple with "Grey, Low-E/Argon" has already appended "T"
        ' and "4", and gets "-" here as well.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV12_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV12_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Double - Sealed Unit" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV7_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) <> "Internal Blinds (Raise/Lower, TIlt)" AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV7_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) <> "V-Groove, Low-E/Argon" AndAlso _
        CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV7_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) <> "Custom" AndAlso _
        gaProps.iGAI = 0 OrElse _
        CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV7_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "Internal Blinds (Raise/Lower, TIlt)" OrElse _
        CSRuleVariableValue(oRule, New RuleVariable("QV16_ga_SpacerBarIncludedAnswer", RuleVariableTypes.Question, gaProps.QV16_ga_SpacerBarIncludedAnswer, RuleSections.None, "", "Spacer Bar Included")) = "No" AndAlso gaProps.iGAI = 6 OrElse _
        CSRuleVariableValue(oRule, New RuleVariable("QV16_ga_SpacerBarIncludedAnswer", RuleVariableTypes.Question, gaProps.QV16_ga_SpacerBarIncludedAnswer, RuleSections.None, "", "Spacer Bar Included")) = "No" AndAlso gaProps.iGAI = 7 OrElse _
        CSRuleVariableValue(oRule, New RuleVariable("QV12_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV12_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Triple - Sealed Unit" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV7_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "Grey, Low-E/Argon" OrElse _
        CSRuleVariableValue(oRule, New RuleVariable("QV12_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV12_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Triple - Sealed Unit" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV7_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "Bronze, Low-E/Argon" OrElse _
        CSRuleVariableValue(oRule, New RuleVariable("QV12_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV12_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Triple - Sealed Unit" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV7_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "Low-E/Argon" OrElse _
        CSRuleVariableValue(oRule, New RuleVariable("QV12_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV12_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Triple - Sealed Unit" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV7_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "LowE-PLUS" OrElse _
        CSRuleVariableValue(oRule, New RuleVariable("QV12_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV12_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Triple - Sealed Unit" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV7_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "Custom") Then
            sInstructionValue = "-"

            rc &= sInstructionValue

            AddHistoryLogEntryStandardValueRule(68158, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.InstructionValue, "-")
        End If

        ''''''''''''''''''''''''''''''''''
        'Case 754: Rule Id #73420
        ''''''''''''''''''''''''''''''''''
        oRule.SetMainProperties(73420, 0, 754, 0, 0, 0)


        ' Spacer Bar Yes with iGAI 6 or 7 appends "X"; the same iGAI values with Spacer Bar No
        ' matched the "-" rule above, so for these grilles a Yes or No answer chooses between the
        ' two fragments, and any other answer adds neither.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV16_ga_SpacerBarIncludedAnswer", RuleVariableTypes.Question, gaProps.QV16_ga_SpacerBarIncludedAnswer, RuleSections.None, "", "Spacer Bar Included")) = "Yes" AndAlso gaProps.iGAI = 6 OrElse CSRuleVariableValue(oRule, New RuleVariable("QV16_ga_SpacerBarIncludedAnswer", RuleVariableTypes.Question, gaProps.QV16_ga_SpacerBarIncludedAnswer, RuleSections.None, "", "Spacer Bar Included")) = "Yes" AndAlso gaProps.iGAI = 7) Then
            sInstructionValue = "X"

            rc &= sInstructionValue

            AddHistoryLogEntryStandardValueRule(73420, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.InstructionValue, "X")
        End If

        ''''''''''''''''''''''''''''''''''
        'Case 754: Rule Id #72266
        ''''''''''''''''''''''''''''''''''
        oRule.SetMainProperties(72266, 0, 754, 0, 0, 0)


        ' V-Groove glass is excluded from the smart code rule above and appends "2L" here whatever
        ' the glazing method.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV7_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "V-Groove, Low-E/Argon") Then
            sInstructionValue = "2L"

            rc &= sInstructionValue

            AddHistoryLogEntryStandardValueRule(72266, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.InstructionValue, "2L")
        End If

        ''''''''''''''''''''''''''''''''''
        'Case 754: Rule Id #76259
        ''''''''''''''''''''''''''''''''''
        oRule.SetMainProperties(76259, 0, 754, 0, 0, 0)


        ' Laminated glazing or Custom glass appends a single "X", and both together still add it
        ' once; a Laminated unit therefore carries "GLL" from earlier and "X" here.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV12_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, winProps.QV12_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Laminated - Sealed Unit" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_GlassTypeAnswer", RuleVariableTypes.Question, winProps.QV7_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "Custom") Then
            sInstructionValue = "X"

            rc &= sInstructionValue

            AddHistoryLogEntryStandardValueRule(76259, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.InstructionValue, "X")
        End If


        ' Series ids 5, 4, 21 and 22 go to R86981, and 2, 19, 6, 23 and 24 go to R86982; the lists
        ' share no id, so at most one delegate runs and any other series adds nothing. oRule still
        ' holds the settings from the last SetMainProperties call when either is entered.
        If (winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22) Then
            rc = GetWindowInstructionValue_Case754_R86981(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        If (winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 6 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24) Then
            rc = GetWindowInstructionValue_Case754_R86982(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        ' Example: Door Model Flat, Triple glazing, Glass Type "Grey, Low-E/Argon", iGAI 0, series
        ' 3 and Show Additional Options not Yes append G, 6, GLT, T, 4 and -, so the result is the
        ' incoming rc followed by "G6GLTT4-".
        Return rc
    End Function

End Class
