' Works out the text value of one window instruction by running chains of rules, each of which may
' replace the running value rc with a code such as "MTO", "PTO", "GTO" or "DNO". Each rule that
' fires also logs a history entry naming the fact number that produced the value. Every rule
' method takes the running value and replaces it when its condition holds, then returns it, so
' when several rules hold, the last one evaluated wins. If no rule holds, the incoming value comes
' back unchanged. Conditions combine question answers read through CSRuleVariableValue with named
' custom conditions cached on the shared winProps object, and R84860 picks further rule methods by
' the glazing method answer.
Imports ZALDETIA.BOMDataLayer
Imports ZALDETIA.BOMDataLayer.BOMComponent
Imports ZALDETIA.BOMDataLayer.BOMBreak
Imports ZALDETIA.DataLayer
Imports ZALDETIA.BusinessLayer
Imports ZALDETIA.Language


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Runs three rules in fixed order: 72189 and 74350 can set "MTO", and 85189 can set "PTO".
    ''' Because each rule simply overwrites rc, a unit that meets both an MTO rule and the PTO rule
    ''' ends up with "PTO".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case755_R72190(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNAIV755, ByVal winProps As WindowInfo_WNAIV755, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty
        ' The answer lookups below are made with oRule carrying rule 72189. The later rules call
        ' SetMainProperties again before their own lookups.
        oRule.SetMainProperties(72189, 0, 755, 0, 0, 0)
        Const factnum1 As Integer = 72189
        ' Rule 72189 holds if any of these is true: the glazing method is "Exterior Set Only,
        ' Single" and the exterior-row condition holds; it is "Interior Set Only, Single" and the
        ' interior-row condition holds; it is "Single Exterior & Interior"; or it is "Thermo
        ' Exterior Single Interior" and the interior-row condition holds.
        Dim bCond As Boolean = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Questions, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Exterior Set Only, Single")
        If bCond Then
            ' CFNotSet_ starts True, which means the custom condition has not been computed yet.
            ' The first time it is needed, CustomCondition runs, its result is stored in CF_ and
            ' the flag is cleared. Every later check on the same winProps, in this method or any
            ' other, then reuses the stored result instead of calling CustomCondition again.
            If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
            End If
            bCond = winProps.CF_DoesAssemblyNameContainExteriorRow
        End If
        ' Each "If Not bCond" block tries the next alternative only while none has matched yet,
        ' which gives an OrElse across the alternatives. The glazing answer is looked up again for
        ' each one.
        If Not bCond Then
            bCond = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Questions, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Interior Set Only, Single")
            If bCond Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bCond = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        If Not bCond Then
            ' This alternative needs no assembly-row check. Any unit with "Single Exterior &
            ' Interior" satisfies the rule on the answer alone.
            bCond = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Questions, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Single Exterior & Interior")
        End If
        If Not bCond Then
            bCond = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Questions, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior")
            If bCond Then
                ' The interior-row condition may already have been computed by the "Interior Set
                ' Only, Single" branch on an earlier call. It cannot have been computed by that
                ' branch in this call, because that branch ran only if the answer matched a
                ' different string.
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bCond = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        ' sValue and rc both hold the code, and the history entry records fact 72189 against this
        ' assembly and instruction.
        If bCond Then
            sValue = "MTO"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(factnum1, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.RetrieveInstruction, BomHistoryTargets.Value, sValue)
        End If


        ' Rule 74350 reads three inputs: the series must be 1, the unit type answer anything but
        ' "Complete Unit", and the glass vintage answer "Pre 2016". AndAlso stops at the first
        ' failing test, so for a series other than 1 neither question is read.
        oRule.SetMainProperties(74350, 0, 755, 0, 0, 0)
        Const factnum2 As Integer = 74350
        If (winProps.iSeriesID = 1) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV5_UnitType_UnitTypeAnswer", RuleVariableTypes.Questions, winProps.QV5_UnitType_UnitTypeAnswer, RuleSections.Glass, "Unit Type", "Unit Type")) <> "Complete Unit") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_Glass_DMAGlassVintageAnswer", RuleVariableTypes.Questions, winProps.QV6_Glass_DMAGlassVintageAnswer, RuleSections.Glass, "Glass", "DMA Glass Vintage")) = "Pre 2016") Then
            sValue = "MTO"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(factnum2, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.RetrieveInstruction, BomHistoryTargets.Value, sValue)
        End If


        ' The test for rule 85189 reuses bCond, so its result does not depend on rule 72189.
        ' Because this rule runs last, a "PTO" it sets replaces any "MTO" set above.
        oRule.SetMainProperties(85189, 0, 755, 0, 0, 0)
        Const factnum3 As Integer = 85189
        ' The four alternatives pair series 1 or 18 with "V-Groove, Low-E/Argon" on a panel and
        ' the matching row condition. For example, with series 18, interior "V-Groove,
        ' Low-E/Argon" and some other exterior type, the first two alternatives fail on the
        ' exterior answer. The third then returns the interior-row result.
        bCond = (winProps.iSeriesID = 1) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.Questions, winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.Glass, "Glass", "Exterior Panel Glass Type")) = "V-Groove, Low-E/Argon")
        If bCond Then
            If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
            End If
            bCond = winProps.CF_DoesAssemblyNameContainExteriorRow
        End If
        If Not bCond Then
            bCond = (winProps.iSeriesID = 18) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.Questions, winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.Glass, "Glass", "Exterior Panel Glass Type")) = "V-Groove, Low-E/Argon")
            If bCond Then
                If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                    winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
                End If
                bCond = winProps.CF_DoesAssemblyNameContainExteriorRow
            End If
        End If
        If Not bCond Then
            bCond = (winProps.iSeriesID = 18) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.Questions, winProps.QV8_Glass_InteriorPanelGlassTypeAnswer, RuleSections.Glass, "Glass", "Interior Panel Glass Type")) = "V-Groove, Low-E/Argon")
            If bCond Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bCond = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        If Not bCond Then
            bCond = (winProps.iSeriesID = 1) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.Questions, winProps.QV8_Glass_InteriorPanelGlassTypeAnswer, RuleSections.Glass, "Glass", "Interior Panel Glass Type")) = "V-Groove, Low-E/Argon")
            If bCond Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bCond = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        If bCond Then
            sValue = "PTO"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(factnum3, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.RetrieveInstruction, BomHistoryTargets.Value, sValue)
        End If


        ' rc is passed ByVal, so the caller sees the chosen value only through this return.
        Return rc
    End Function

    ''' <summary>
    ''' Sets "PTO" with fact 68014 when either path holds. The first path is that the condition
    ''' "IsInstLength799&gt;10" is false. The second is that it is true, "ISINSTEND799|-23" holds
    ''' and "IsInstLength799&gt;13" does not. This method never calls SetMainProperties, so oRule
    ''' keeps whatever the caller last set.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case755_R90195(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNAIV755, ByVal winProps As WindowInfo_WNAIV755, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty
        If winProps.CFNotSet_IsInstLength79910 Then
            winProps.CF_IsInstLength79910 = CustomCondition("IsInstLength799>10", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsInstLength79910 = False
        End If
        ' Worked case: if "IsInstLength799>10" returns False, bCond is True at once and neither of
        ' the other two conditions is computed. If it returns True, the result rests on the other
        ' two.
        Dim bCond As Boolean = Not winProps.CF_IsInstLength79910
        If Not bCond Then
            If winProps.CFNotSet_ISINSTEND79923 Then
                winProps.CF_ISINSTEND79923 = CustomCondition("ISINSTEND799|-23", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_ISINSTEND79923 = False
            End If
            ' "IsInstLength799>13" is only computed when the end condition holds, because it sits
            ' inside this If.
            bCond = winProps.CF_ISINSTEND79923
            If bCond Then
                If winProps.CFNotSet_IsInstLength79913 Then
                    winProps.CF_IsInstLength79913 = CustomCondition("IsInstLength799>13", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsInstLength79913 = False
                End If
                bCond = Not winProps.CF_IsInstLength79913
            End If
        End If
        If bCond Then
            sValue = "PTO"
            rc = sValue
            ' The fact number is passed as a literal here rather than through a Const as in the
            ' question-based rules.
            AddHistoryLogEntryStandardValueRule(68014, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.RetrieveInstruction, BomHistoryTargets.Value, sValue)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Runs two rules in order: fact 90196 may set "PTO", then fact 90420 may set "GTO". When both
    ''' hold the result is "GTO".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case755_R90197(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNAIV755, ByVal winProps As WindowInfo_WNAIV755, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty
        If winProps.CFNotSet_IsInstLength79810 Then
            winProps.CF_IsInstLength79810 = CustomCondition("IsInstLength798>10", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsInstLength79810 = False
        End If
        ' The "PTO" rule holds when "IsInstLength798>10" is false. It also holds when that
        ' condition is true but "IsInstLength798>13" is false and either the "-23" or the "-Di89"
        ' end condition holds.
        Dim bCond As Boolean = Not winProps.CF_IsInstLength79810
        If Not bCond Then
            If winProps.CFNotSet_ISINSTEND79823 Then
                winProps.CF_ISINSTEND79823 = CustomCondition("ISINSTEND798|-23", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_ISINSTEND79823 = False
            End If
            bCond = winProps.CF_ISINSTEND79823
            If bCond Then
                If winProps.CFNotSet_IsInstLength79813 Then
                    winProps.CF_IsInstLength79813 = CustomCondition("IsInstLength798>13", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsInstLength79813 = False
                End If
                bCond = Not winProps.CF_IsInstLength79813
            End If
        End If
        ' Reached only when neither earlier path matched. "IsInstLength798>13" is computed at most
        ' once per winProps, so by the time this block runs it may already come from the "-23"
        ' branch above.
        If Not bCond Then
            If winProps.CFNotSet_ISINSTEND798Di89 Then
                winProps.CF_ISINSTEND798Di89 = CustomCondition("ISINSTEND798|-Di89", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_ISINSTEND798Di89 = False
            End If
            bCond = winProps.CF_ISINSTEND798Di89
            If bCond Then
                If winProps.CFNotSet_IsInstLength79813 Then
                    winProps.CF_IsInstLength79813 = CustomCondition("IsInstLength798>13", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsInstLength79813 = False
                End If
                bCond = Not winProps.CF_IsInstLength79813
            End If
        End If
        If bCond Then
            sValue = "PTO"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(90196, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.RetrieveInstruction, BomHistoryTargets.Value, sValue)
        End If


        ' The "GTO" rule starts afresh by assigning bCond, so it does not depend on whether the
        ' "PTO" rule fired. It checks the "-366" end condition together with the ">13" length
        ' check, first for the 798 conditions and then for 799.
        If winProps.CFNotSet_ISINSTEND798366 Then
            winProps.CF_ISINSTEND798366 = CustomCondition("ISINSTEND798|-366", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_ISINSTEND798366 = False
        End If
        bCond = winProps.CF_ISINSTEND798366
        If bCond Then
            If winProps.CFNotSet_IsInstLength79813 Then
                winProps.CF_IsInstLength79813 = CustomCondition("IsInstLength798>13", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsInstLength79813 = False
            End If
            bCond = Not winProps.CF_IsInstLength79813
        End If
        If Not bCond Then
            ' The 799 end condition pairs with the 799 length check, and the 798 conditions are
            ' never mixed in here. Its ">13" result is shared through winProps with R90195's
            ' cached value.
            If winProps.CFNotSet_ISINSTEND799366 Then
                winProps.CF_ISINSTEND799366 = CustomCondition("ISINSTEND799|-366", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_ISINSTEND799366 = False
            End If
            bCond = winProps.CF_ISINSTEND799366
            If bCond Then
                If winProps.CFNotSet_IsInstLength79913 Then
                    winProps.CF_IsInstLength79913 = CustomCondition("IsInstLength799>13", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsInstLength79913 = False
                End If
                bCond = Not winProps.CF_IsInstLength79913
            End If
        End If
        ' The "GTO" written here overwrites a "PTO" set above in the same call, and both history
        ' entries remain logged.
        If bCond Then
            sValue = "GTO"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(90420, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.RetrieveInstruction, BomHistoryTargets.Value, sValue)

        End If
        Return rc
    End Function

    ''' <summary>
    ''' A one-rule method: "GTO" with fact 90387 when "ISINSTEND800|-366" holds and
    ''' "IsInstLength800&gt;13" does not. If the end condition is false, the length condition is not
    ''' computed.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case755_R90388(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNAIV755, ByVal winProps As WindowInfo_WNAIV755, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty
        If winProps.CFNotSet_ISINSTEND800366 Then
            winProps.CF_ISINSTEND800366 = CustomCondition("ISINSTEND800|-366", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_ISINSTEND800366 = False
        End If
        Dim bCond As Boolean = winProps.CF_ISINSTEND800366
        If bCond Then
            If winProps.CFNotSet_IsInstLength80013 Then
                winProps.CF_IsInstLength80013 = CustomCondition("IsInstLength800>13", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsInstLength80013 = False
            End If
            bCond = Not winProps.CF_IsInstLength80013
        End If
        If bCond Then
            sValue = "GTO"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(90387, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.RetrieveInstruction, BomHistoryTargets.Value, sValue)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' A one-rule method: "PTO" with fact 90418 exactly when "IsInstLength800&gt;10" is false.
    ''' Otherwise rc is returned as received.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case755_R90417(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNAIV755, ByVal winProps As WindowInfo_WNAIV755, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty
        If winProps.CFNotSet_IsInstLength80010 Then
            winProps.CF_IsInstLength80010 = CustomCondition("IsInstLength800>10", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsInstLength80010 = False
        End If
        Dim bCond As Boolean = Not winProps.CF_IsInstLength80010
        If bCond Then
            sValue = "PTO"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(90418, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.RetrieveInstruction, BomHistoryTargets.Value, sValue)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Sends the running value through up to four rule methods, chosen by the glazing method
    ''' answer, always in the order R84862, R84864, R85480, R85477. Each one receives the rc
    ''' returned by the one before it.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case755_R84860(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNAIV755, ByVal winProps As WindowInfo_WNAIV755, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        oRule.SetMainProperties(84862, 0, 0, 0, 0, 0)
        ' The groups overlap, so one answer can reach two methods. For example, "Thermo Exterior &
        ' Interior" runs R84862 and then R84864, and "Single Exterior & Interior" runs R85480 and
        ' then R85477. In each pair the later method can overwrite what the earlier one set.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Questions, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Questions, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Thermo Exterior & Interior") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Questions, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Exterior Set Only, Thermo") Then
            rc = GetWindowInstructionValue_Case755_R84862(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        ' SetMainProperties runs before each group's test, so that group's lookups use its own id.
        ' The third argument is 0 here, while the rule methods set it to 755 for their own rules.
        oRule.SetMainProperties(84864, 0, 0, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Questions, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Thermo Exterior & Interior") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Questions, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Interior Set Only, Thermo") Then
            rc = GetWindowInstructionValue_Case755_R84864(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        oRule.SetMainProperties(85480, 0, 0, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Questions, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Single Exterior & Interior") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Questions, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Exterior Set Only, Single") Then
            rc = GetWindowInstructionValue_Case755_R85480(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If
        ' This group tests "Thermo Exterior Single Interior", which also matches the first group.
        ' For that answer R84862 runs first and R85477 last.
        oRule.SetMainProperties(85477, 0, 0, 0, 0, 0)
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Questions, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Questions, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Single Exterior & Interior") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Questions, winProps.QV2_Glass_GlazingMethodAnswer, RuleSections.Glass, "Glass", "Glazing Method")) = "Interior Set Only, Single") Then
            rc = GetWindowInstructionValue_Case755_R85477(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If


        Return rc
    End Function

    ''' <summary>
    ''' Two exterior-panel purchasing rules. Rule 84859 sets "GTO" for "PTOGlass", and rule 84861
    ''' sets "DNO" for "NoPTO". Each also needs the exterior-row condition and the
    ''' purchasing-question-visible condition.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case755_R84862(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNAIV755, ByVal winProps As WindowInfo_WNAIV755, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty
        oRule.SetMainProperties(84859, 0, 755, 0, 0, 0)
        Const factnum1 As Integer = 84859
        ' The three tests are chained as successive "If bCond" steps, which makes a logical AND.
        ' The cached visibility condition is only computed once the answer and row tests have both
        ' passed.
        Dim bCond As Boolean = (CSRuleVariableValue(oRule, New RuleVariable("QV12_Glass_ExteriorPanelGlassPurchasingAnswer", RuleVariableTypes.Questions, winProps.QV12_Glass_ExteriorPanelGlassPurchasingAnswer, RuleSections.Glass, "Glass", "Exterior Panel Glass Purchasing")) = "PTOGlass")
        If bCond Then
            If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
            End If
            bCond = winProps.CF_DoesAssemblyNameContainExteriorRow
        End If
        If bCond Then
            If winProps.CFNotSet_isQuestVisibleGlassExteriorPanelGlassPurchasing Then
                winProps.CF_isQuestVisibleGlassExteriorPanelGlassPurchasing = CustomCondition("isQuestVisibleGlass|ExteriorPanelGlassPurchasing", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isQuestVisibleGlassExteriorPanelGlassPurchasing = False
            End If
            bCond = winProps.CF_isQuestVisibleGlassExteriorPanelGlassPurchasing
        End If
        If bCond Then
            sValue = "GTO"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(factnum1, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.RetrieveInstruction, BomHistoryTargets.Value, sValue)
        End If


        ' Both rules test the same question against different strings. If the lookup returns the
        ' same answer under both rule ids, at most one of "GTO" and "DNO" can be set.
        oRule.SetMainProperties(84861, 0, 755, 0, 0, 0)
        Const factnum2 As Integer = 84861
        bCond = (CSRuleVariableValue(oRule, New RuleVariable("QV12_Glass_ExteriorPanelGlassPurchasingAnswer", RuleVariableTypes.Questions, winProps.QV12_Glass_ExteriorPanelGlassPurchasingAnswer, RuleSections.Glass, "Glass", "Exterior Panel Glass Purchasing")) = "NoPTO")
        If bCond Then
            If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
            End If
            bCond = winProps.CF_DoesAssemblyNameContainExteriorRow
        End If
        If bCond Then
            If winProps.CFNotSet_isQuestVisibleGlassExteriorPanelGlassPurchasing Then
                winProps.CF_isQuestVisibleGlassExteriorPanelGlassPurchasing = CustomCondition("isQuestVisibleGlass|ExteriorPanelGlassPurchasing", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isQuestVisibleGlassExteriorPanelGlassPurchasing = False
            End If
            bCond = winProps.CF_isQuestVisibleGlassExteriorPanelGlassPurchasing
        End If
        ' Reaching here needs "NoPTO", the exterior-row condition and a visible purchasing
        ' question. When they hold, "DNO" is logged under fact 84861.
        If bCond Then
            sValue = "DNO"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(factnum2, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.RetrieveInstruction, BomHistoryTargets.Value, sValue)
        End If

        ' If neither purchasing answer matched, the rc passed in, possibly empty, is returned
        ' untouched to R84860.
        Return rc
    End Function

End Class ' GeneratedScript_BillOfMaterials
