' Works out bill-of-materials instruction values for a window as strings, by running numbered
' rules in a fixed order and logging each rule that fires to the BOM history. Each Case entry
' point builds one BOMRule tied to the window, its parent wrapping and its grille app, then
' threads a running result through helper functions. Each helper takes the current value as rc and
' returns the new one. A later step can overwrite an earlier assignment, append a code fragment,
' or subtract a number from it. Question answers come from per-case info wrappers, read through
' CSRuleVariableValue on the shared oRule.
Imports ZALDETIA.DataServices

Partial Public Class GeneratedScript_BillOfMaterials
Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Picks a painted-grille part code from three answers: whether grilles are painted, which side
    ''' is painted, and the colour. If neither rule matches, the rc passed in is returned unchanged.
    ''' The local rtnValue is only scratch for the assigned literal.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case782_R86871(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNAIV782) As String
        Dim rtnValue As String = String.Empty

        ' SetMainProperties stamps oRule with the rule id before its conditions are read, so the
        ' CSRuleVariableValue lookups below are evaluated under rule 86872. Rule 86873 restamps it
        ' before its own checks.
        oRule.SetMainProperties(86872, 0, 782, 0, 0, 0)

        ' AndAlso binds tighter than OrElse, so this reads as (Yes, exterior, A-19) or (Yes,
        ' interior, A-19): either painted side with that colour qualifies.
        If CSRuleVariableValue(oRule, New RuleVariable("QV1_ga_PaintGrillesAnswer", RuleVariableTypes.UserResponse, gaProps.QV1_ga_PaintGrillesAnswer, RuleSections.None, "", "Paint Grilles")) = "Yes" AndAlso
CSRuleVariableValue(oRule, New RuleVariable("QV2_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.UserResponse, gaProps.QV2_ga_PaintedgrillconfigurationAnswer, RuleSections.None, "", "Painted grill configuration")) = "Painted Exterior Side Only" AndAlso
CSRuleVariableValue(oRule, New RuleVariable("QV3_ga_PaintedColorAnswer", RuleVariableTypes.UserResponse, gaProps.QV3_ga_PaintedColorAnswer, RuleSections.None, "", "Painted Color")) = "A-19 gentek commercial brown" OrElse
CSRuleVariableValue(oRule, New RuleVariable("QV1_ga_PaintGrillesAnswer", RuleVariableTypes.UserResponse, gaProps.QV1_ga_PaintGrillesAnswer, RuleSections.None, "", "Paint Grilles")) = "Yes" AndAlso
CSRuleVariableValue(oRule, New RuleVariable("QV2_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.UserResponse, gaProps.QV2_ga_PaintedgrillconfigurationAnswer, RuleSections.None, "", "Painted grill configuration")) = "Painted Interior Side Only" AndAlso
CSRuleVariableValue(oRule, New RuleVariable("QV3_ga_PaintedColorAnswer", RuleVariableTypes.UserResponse, gaProps.QV3_ga_PaintedColorAnswer, RuleSections.None, "", "Painted Color")) = "A-19 gentek commercial brown" Then

            rtnValue = "A152WHGRGA19"
            ' Assigns rather than appends, so any incoming rc is discarded. The history entry
            ' records the new value under rule 86872.
            rc = rtnValue
            AddHistoryLogEntryStandardValueRule(86872, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "A152WHGRGA19")
        End If

        ' These are the same three-answer groups for colours A-23 and S-17, which both map to one
        ' code. The colour tests here never overlap with rule 86872, so at most one of the two
        ' assignments can happen for a given answer set.
        oRule.SetMainProperties(86873, 0, 782, 0, 0, 0)

        If CSRuleVariableValue(oRule, New RuleVariable("QV1_ga_PaintGrillesAnswer", RuleVariableTypes.UserResponse, gaProps.QV1_ga_PaintGrillesAnswer, RuleSections.None, "", "Paint Grilles")) = "Yes" AndAlso
CSRuleVariableValue(oRule, New RuleVariable("QV2_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.UserResponse, gaProps.QV2_ga_PaintedgrillconfigurationAnswer, RuleSections.None, "", "Painted grill configuration")) = "Painted Exterior Side Only" AndAlso
CSRuleVariableValue(oRule, New RuleVariable("QV3_ga_PaintedColorAnswer", RuleVariableTypes.UserResponse, gaProps.QV3_ga_PaintedColorAnswer, RuleSections.None, "", "Painted Color")) = "A-23 gentek black" OrElse
CSRuleVariableValue(oRule, New RuleVariable("QV1_ga_PaintGrillesAnswer", RuleVariableTypes.UserResponse, gaProps.QV1_ga_PaintGrillesAnswer, RuleSections.None, "", "Paint Grilles")) = "Yes" AndAlso
CSRuleVariableValue(oRule, New RuleVariable("QV2_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.UserResponse, gaProps.QV2_ga_PaintedgrillconfigurationAnswer, RuleSections.None, "", "Painted grill configuration")) = "Painted Interior Side Only" AndAlso
CSRuleVariableValue(oRule, New RuleVariable("QV3_ga_PaintedColorAnswer", RuleVariableTypes.UserResponse, gaProps.QV3_ga_PaintedColorAnswer, RuleSections.None, "", "Painted Color")) = "A-23 gentek black" OrElse
CSRuleVariableValue(oRule, New RuleVariable("QV1_ga_PaintGrillesAnswer", RuleVariableTypes.UserResponse, gaProps.QV1_ga_PaintGrillesAnswer, RuleSections.None, "", "Paint Grilles")) = "Yes" AndAlso
CSRuleVariableValue(oRule, New RuleVariable("QV2_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.UserResponse, gaProps.QV2_ga_PaintedgrillconfigurationAnswer, RuleSections.None, "", "Painted grill configuration")) = "Painted Exterior Side Only" AndAlso
CSRuleVariableValue(oRule, New RuleVariable("QV3_ga_PaintedColorAnswer", RuleVariableTypes.UserResponse, gaProps.QV3_ga_PaintedColorAnswer, RuleSections.None, "", "Painted Color")) = "S-17 Standard Matt Black" OrElse
CSRuleVariableValue(oRule, New RuleVariable("QV1_ga_PaintGrillesAnswer", RuleVariableTypes.UserResponse, gaProps.QV1_ga_PaintGrillesAnswer, RuleSections.None, "", "Paint Grilles")) = "Yes" AndAlso
CSRuleVariableValue(oRule, New RuleVariable("QV2_ga_PaintedgrillconfigurationAnswer", RuleVariableTypes.UserResponse, gaProps.QV2_ga_PaintedgrillconfigurationAnswer, RuleSections.None, "", "Painted grill configuration")) = "Painted Interior Side Only" AndAlso
CSRuleVariableValue(oRule, New RuleVariable("QV3_ga_PaintedColorAnswer", RuleVariableTypes.UserResponse, gaProps.QV3_ga_PaintedColorAnswer, RuleSections.None, "", "Painted Color")) = "S-17 Standard Matt Black" Then

            rtnValue = "A152WHGRGA23"
            rc = rtnValue
            AddHistoryLogEntryStandardValueRule(86873, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "A152WHGRGA23")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Builds a grille code by concatenation: an optional "A---" prefix, a colour suffix, and then
    ''' "GRP". For example, iGAI 4 with colour Pewter traces to "A---", then "A---PW", then
    ''' "A---PWGRP".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case782_R67502(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNAIV782) As String
        Dim rtnValue As String = String.Empty

        ' Only iGAI 4 resets rc to the "A---" prefix. For any other value the suffixes below are
        ' appended to whatever rc the caller passed in. This step logs under rule 67501 without
        ' restamping oRule first.
        If gaProps.iGAI = 4 Then

            rtnValue = "A---"
            rc = rtnValue
            AddHistoryLogEntryStandardValueRule(67501, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "A---")
        End If

        oRule.SetMainProperties(67503, 0, 782, 0, 0, 0)

        ' Brass, Pewter and White are tested as separate rules. Since one answer can equal only
        ' one of them, at most one colour suffix is appended.
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_ga_GrilleColorAnswer", RuleVariableTypes.UserResponse, gaProps.QV4_ga_GrilleColorAnswer, RuleSections.None, "", "Grille Color")) = "Brass" Then

            rtnValue = "BR"
            rc += rtnValue
            AddHistoryLogEntryStandardValueRule(67503, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Instruction, "BR")
        End If

        oRule.SetMainProperties(67504, 0, 782, 0, 0, 0)

        If CSRuleVariableValue(oRule, New RuleVariable("QV4_ga_GrilleColorAnswer", RuleVariableTypes.UserResponse, gaProps.QV4_ga_GrilleColorAnswer, RuleSections.None, "", "Grille Color")) = "Pewter" Then

            rtnValue = "PW"
            rc += rtnValue
            AddHistoryLogEntryStandardValueRule(67504, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Instruction, "PW")
        End If

        oRule.SetMainProperties(86584, 0, 782, 0, 0, 0)

        ' "Unanswered" is grouped with White, so a grille colour that was never answered still
        ' yields the WH suffix.
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_ga_GrilleColorAnswer", RuleVariableTypes.UserResponse, gaProps.QV4_ga_GrilleColorAnswer, RuleSections.None, "", "Grille Color")) = "White" OrElse
CSRuleVariableValue(oRule, New RuleVariable("QV4_ga_GrilleColorAnswer", RuleVariableTypes.UserResponse, gaProps.QV4_ga_GrilleColorAnswer, RuleSections.None, "", "Grille Color")) = "Unanswered" Then

            rtnValue = "WH"
            rc += rtnValue
            AddHistoryLogEntryStandardValueRule(86584, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Instruction, "WH")
        End If

        ' This step runs unconditionally and always comes last, so every result of this function
        ' ends in "GRP", even when no colour matched.
        If True Then

            rtnValue = "GRP"
            rc += rtnValue
            AddHistoryLogEntryStandardValueRule(67506, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Append, BomHistoryTargets.Instruction, "GRP")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Starts from an empty value and, only when the grille app's iGAI is non-zero, gets an
    ''' MTS/MTO/PTO code from the helper. Rule 70304 may then replace the whole result with a single
    ''' space. When iGAI is 0 and rule 70304 does not fire, an empty string is returned.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case776(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim rtnValue As String = String.Empty

        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As BOMRule = New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sAttrToUse As String = String.Empty
        ' gaProps and winProps wrap the grille app and the window. They expose the iGAI value and
        ' the glass answers the conditions below compare against.
        Dim gaProps As GrilleAppInfo_WNAIV776 = New GrilleAppInfo_WNAIV776(oGrilleApp)
        Dim winProps As WindowInfo_WNAIV776 = New WindowInfo_WNAIV776(oWindow)
        Dim oAttributes As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If gaProps.iGAI <> 0 Then
            rtnValue = GetWindowInstructionValue_Case776_R67457(AssemblyID, InstructionID, rtnValue, oRule, gaProps, winProps, oAttributes)
        End If

        oRule.SetMainProperties(70304, 0, 776, 0, 0, 0)

        ' AndAlso binds tighter than OrElse. So the groups are: blinds glass type; triple sealed
        ' glazing with iGAI 0; V-Groove on the glass, exterior or interior panel; and triple
        ' sealed glazing with iGAI 10. Any one of them fires the rule.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.UserResponse, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "Internal Blinds (Raise/Lower, TIlt)" OrElse
CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_GlazingMethodAnswer", RuleVariableTypes.UserResponse, winProps.QV3_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Triple - Sealed Unit" AndAlso
gaProps.iGAI = 0 OrElse
CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlassTypeAnswer", RuleVariableTypes.UserResponse, winProps.QV2_Glass_GlassTypeAnswer, RuleSections.None, "Glass", "Glass Type")) = "V-Groove, Low-E/Argon" OrElse
CSRuleVariableValue(oRule, New RuleVariable("QV4_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.UserResponse, winProps.QV4_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.None, "Glass", "Exterior Panel Glass Type")) = "V-Groove, Low-E/Argon" OrElse
CSRuleVariableValue(oRule, New RuleVariable("QV5_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.UserResponse, winProps.QV5_Glass_InteriorPanelGlassTypeAnswer, RuleSections.None, "Glass", "Interior Panel Glass Type")) = "V-Groove, Low-E/Argon" OrElse
CSRuleVariableValue(oRule, New RuleVariable("QV3_Glass_GlazingMethodAnswer", RuleVariableTypes.UserResponse, winProps.QV3_Glass_GlazingMethodAnswer, RuleSections.None, "Glass", "Glazing Method")) = "Triple - Sealed Unit" AndAlso
gaProps.iGAI = 10 Then

            ' A single space assigned here overrides whatever code the helper produced, because it
            ' is an assignment and not an append.
            sAttrToUse = " "
            rtnValue = sAttrToUse
            AddHistoryLogEntryStandardValueRule(70304, rtnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, " ")
        End If

        Return rtnValue
    End Function

    ''' <summary>
    ''' Chooses a code in rising priority: "MTS" by default, "MTO" when the part is not in track
    ''' point 777, and "PTO" when iGAI is 3. Each later match overwrites the earlier one. The
    ''' incoming rc is always replaced, never kept.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case776_R67457(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNAIV776, ByVal winProps As WindowInfo_WNAIV776, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim rtnValue As String = String.Empty

        If True Then

            rtnValue = "MTS"
            rc = rtnValue
            AddHistoryLogEntryStandardValueRule(67455, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "MTS")
        End If

        ' The custom condition is evaluated at most once per winProps instance. The CFNotSet flag
        ' is cleared after the first call, so repeated checks reuse the cached
        ' CF_IsPartInTrackPoint777 result.
        If winProps.CFNotSet_IsPartInTrackPoint777 Then winProps.CF_IsPartInTrackPoint777 = CustomCondition("IsPartInTrackPoint(777)", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_IsPartInTrackPoint777 = False

        If Not winProps.CF_IsPartInTrackPoint777 Then

            rtnValue = "MTO"
            rc = rtnValue
            AddHistoryLogEntryStandardValueRule(67456, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "MTO")
        End If

        ' This is tested after the track point check, so iGAI 3 yields "PTO" whatever that check
        ' returned.
        If gaProps.iGAI = 3 Then

            rtnValue = "PTO"
            rc = rtnValue
            AddHistoryLogEntryStandardValueRule(68093, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "PTO")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Produces a numeric measurement string. It seeds the value from a parent or current
    ''' instruction value depending on AssemblyID, subtracts 13.125 for some door models, and then
    ''' always subtracts 1. When iGPI is 5, the grille bar spacing replaces all of that.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case778(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim rtnValue As String = String.Empty

        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As BOMRule = New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sAttrToUse As String = String.Empty
        Dim dCalculatedValue As Single = 0
        Dim dConvertedValue As Single = 0
        Dim winProps As WindowInfo_WNAIV778 = New WindowInfo_WNAIV778(oWindow)
        Dim oAttributes As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' This set (183 to 192) and the next one (133 to 135 and 176 to 182) share no IDs, so at
        ' most one seeding helper runs. Any other AssemblyID leaves rtnValue empty, and the
        ' subtract steps then turn it into an error message.
        If AssemblyID = 185 OrElse
AssemblyID = 188 OrElse
AssemblyID = 189 OrElse
AssemblyID = 191 OrElse
AssemblyID = 190 OrElse
AssemblyID = 192 OrElse
AssemblyID = 183 OrElse
AssemblyID = 186 OrElse
AssemblyID = 184 OrElse
AssemblyID = 187 Then
            rtnValue = GetWindowInstructionValue_Case778_R68110(AssemblyID, InstructionID, rtnValue, oRule, winProps, oAttributes)
        End If

        If AssemblyID = 135 OrElse
AssemblyID = 178 OrElse
AssemblyID = 179 OrElse
AssemblyID = 180 OrElse
AssemblyID = 181 OrElse
AssemblyID = 182 OrElse
AssemblyID = 133 OrElse
AssemblyID = 177 OrElse
AssemblyID = 134 OrElse
AssemblyID = 176 Then
            rtnValue = GetWindowInstructionValue_Case778_R68112(AssemblyID, InstructionID, rtnValue, oRule, winProps, oAttributes)
        End If

        oRule.SetMainProperties(70932, 0, 778, 0, 0, 0)

        ' Any of the four door models triggers the 13.125 subtraction. Other models skip it and
        ' only the unconditional 1 is taken off.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.UserResponse, winProps.QV2_Garden_DoorModelAnswer, RuleSections.None, "Garden", "Door Model")) = "Embossed" OrElse
CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.UserResponse, winProps.QV2_Garden_DoorModelAnswer, RuleSections.None, "Garden", "Door Model")) = "Flat" OrElse
CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.UserResponse, winProps.QV2_Garden_DoorModelAnswer, RuleSections.None, "Garden", "Door Model")) = "Cambered Top" OrElse
CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.UserResponse, winProps.QV2_Garden_DoorModelAnswer, RuleSections.None, "Garden", "Door Model")) = "Round Top" Then

            sAttrToUse = "13.125"

            ' The subtraction only happens when FormatAsSingle accepts the current value into
            ' dCalculatedValue. A non-numeric, non-empty value passes through unchanged, but its
            ' history entry is still written.
            If FormatAsSingle(rtnValue, dCalculatedValue) Then

                If FormatAsSingle(sAttrToUse, dConvertedValue) Then
                    dCalculatedValue -= dConvertedValue
                    rtnValue = SingleToString(dCalculatedValue)
                Else
                    ' If the constant itself cannot be converted, the constant string replaces the
                    ' running value instead of being subtracted.
                    rtnValue = sAttrToUse
                End If

            ElseIf rtnValue.Length = 0 Then
                ' An empty value has nothing to subtract from, so it becomes the m_sError message
                ' filled with this rule id and the action name.
                rtnValue = String.Format(m_sError, "70932", "subtract from")
            End If

            AddHistoryLogEntryStandardValueRule(70932, rtnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Instruction, "13.125")
        End If

        ' This runs for every AssemblyID, after the optional door-model step. For example, a
        ' seeded "40" with model Flat becomes 26.875 at rule 70932 and 25.875 here, before
        ' SingleToString formats it.
        If True Then

            sAttrToUse = "1"

            If FormatAsSingle(rtnValue, dCalculatedValue) Then

                If FormatAsSingle(sAttrToUse, dConvertedValue) Then
                    dCalculatedValue -= dConvertedValue
                    rtnValue = SingleToString(dCalculatedValue)
                Else
                    rtnValue = sAttrToUse
                End If

            ElseIf rtnValue.Length = 0 Then
                rtnValue = String.Format(m_sError, "67466", "subtract from")
            End If

            AddHistoryLogEntryStandardValueRule(67466, rtnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Instruction, "1")
        End If

        ' When iGPI is 5, the custom bar-spacing value is assigned last, so it overwrites the
        ' computed measurement, including any error message set above.
        If winProps.iGPI = 5 Then

            sAttrToUse = CustomBOMValue("GetGrillBarSpacing", New CustomBOMValueParam(oAttributes))
            rtnValue = sAttrToUse
            AddHistoryLogEntryCustomFunctionRule(85181, rtnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "GetGrillBarSpacing")
        End If

        Return rtnValue
    End Function

    ''' <summary>
    ''' Unconditionally replaces rc with the value the GETPARENTAINST635 custom routine returns for
    ''' these lookup attributes, and logs it as a custom-function assignment under rule 67464.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case778_R68110(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV778, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim rtnValue As String = String.Empty

        If True Then

            rtnValue = CustomBOMValue("GETPARENTAINST635", New CustomBOMValueParam(oAttributes))
            rc = rtnValue
            AddHistoryLogEntryCustomFunctionRule(67464, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "GETPARENTAINST635")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Same shape as the parent variant, but it calls GETCURRENTAINST635 and logs under rule 68111.
    ''' The incoming rc is discarded here too.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case778_R68112(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV778, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim rtnValue As String = String.Empty

        If True Then

            rtnValue = CustomBOMValue("GETCURRENTAINST635", New CustomBOMValueParam(oAttributes))
            rc = rtnValue
            AddHistoryLogEntryCustomFunctionRule(68111, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "GETCURRENTAINST635")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Mirrors Case778 using the 634 custom routines: it seeds from the parent or current value by
    ''' AssemblyID set, then always subtracts 1. There is no door-model step and no grille-spacing
    ''' override.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case779(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim rtnValue As String = String.Empty

        Dim oWindow As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        Dim oRule As BOMRule = New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        Dim sAttrToUse As String = String.Empty
        Dim dCalculatedValue As Single = 0
        Dim dConvertedValue As Single = 0
        Dim oAttributes As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' These are the same two disjoint AssemblyID sets as in Case778, listed in a different
        ' order. An ID outside both leaves the value empty for the subtract step.
        If AssemblyID = 188 OrElse
AssemblyID = 184 OrElse
AssemblyID = 183 OrElse
AssemblyID = 186 OrElse
AssemblyID = 190 OrElse
AssemblyID = 192 OrElse
AssemblyID = 187 OrElse
AssemblyID = 191 OrElse
AssemblyID = 189 OrElse
AssemblyID = 185 Then
            rtnValue = GetWindowInstructionValue_Case779_R68113(AssemblyID, InstructionID, rtnValue, oRule, oAttributes)
        End If

        If AssemblyID = 178 OrElse
AssemblyID = 180 OrElse
AssemblyID = 181 OrElse
AssemblyID = 182 OrElse
AssemblyID = 133 OrElse
AssemblyID = 177 OrElse
AssemblyID = 134 OrElse
AssemblyID = 176 OrElse
AssemblyID = 135 OrElse
AssemblyID = 179 Then
            rtnValue = GetWindowInstructionValue_Case779_R68115(AssemblyID, InstructionID, rtnValue, oRule, oAttributes)
        End If

        ' Subtracts 1 under rule 67467 when the seeded value converts; for example, "30" gives 29.
        ' An empty value becomes the m_sError message for rule 67467.
        If True Then

            sAttrToUse = "1"

            If FormatAsSingle(rtnValue, dCalculatedValue) Then

                If FormatAsSingle(sAttrToUse, dConvertedValue) Then
                    dCalculatedValue -= dConvertedValue
                    rtnValue = SingleToString(dCalculatedValue)
                Else
                    rtnValue = sAttrToUse
                End If

            ElseIf rtnValue.Length = 0 Then
                rtnValue = String.Format(m_sError, "67467", "subtract from")
            End If

            AddHistoryLogEntryStandardValueRule(67467, rtnValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Instruction, "1")
        End If

        Return rtnValue
    End Function

    ''' <summary>
    ''' Assigns the GETPARENTAINST634 custom value unconditionally, discarding the incoming rc, and
    ''' records it under rule 67465.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case779_R68113(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim rtnValue As String = String.Empty

        If True Then

            rtnValue = CustomBOMValue("GETPARENTAINST634", New CustomBOMValueParam(oAttributes))
            rc = rtnValue
            AddHistoryLogEntryCustomFunctionRule(67465, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "GETPARENTAINST634")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Assigns the GETCURRENTAINST634 custom value unconditionally and records it under rule 68114.
    ''' The caller uses it as the base for its subtraction.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case779_R68115(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim rtnValue As String = String.Empty

        If True Then

            rtnValue = CustomBOMValue("GETCURRENTAINST634", New CustomBOMValueParam(oAttributes))
            rc = rtnValue
            AddHistoryLogEntryCustomFunctionRule(68114, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Assign, BomHistoryTargets.Instruction, "GETCURRENTAINST634")
        End If

        Return rc
    End Function

End Class
