' Computes smart-code strings for window instructions in cases 873 and 878 by running chains of
' rules. Each matching rule either overwrites or appends to the running result rc, and each one
' records a history entry under its own rule ID. The Case 873 functions share one BOMRule, the
' grille and window property objects, and the lookup attributes, and pass them to nested rule
' functions when both instruction-length conditions hold. Later matches win, so the order of the
' rule blocks decides the final code. Custom conditions are cached on winProps behind CFNotSet_
' flags, so CustomCondition runs only while the flag is still set. Case 878 builds its own rule
' context from the source window and enters its nested rule only when iGAI is neither 0 nor 10.
Option Explicit On

Imports WeltaRia.PK140Interface
Imports WeltaRia.PK140DAInterface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
#Region " Grilles "

#Region "Set Smart Codes - Case 873"

#Region "Get WindowInstructionValue - Case 873 R70352"

    ''' <summary>
    ''' Starts rc as "PTO" unconditionally, so the caller's rc is always discarded. Rule 70351 may
    ''' then override it with "PTS", rule 73182 may set it back to "PTO", and when both length
    ''' conditions hold, R70327 replaces it again. Example: family "Standard Complete Line", method
    ''' "Clear Vent", iGAI 5, iGPI 50, both length conditions false gives "PTO" → "PTS" → "PTO", so
    ''' the result is "PTO". The same inputs with iGAI 10 stop at "PTS".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case873_R70352(ByVal AssemblyID As Integer, _
                                                              ByVal InstructionID As Integer, _
                                                              ByVal rc As String, _
                                                              ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
                                                              ByVal gaProps As GrilleAppInfo_WNAIV873, _
                                                              ByVal winProps As WindowInfo_WNAIV873, _
                                                              ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sTempValue As String = String.Empty
        ' bRuleFound starts True, so the first block acts as an unconditional default; later
        ' blocks reuse the variable for each rule's own match.
        Dim bRuleFound As Boolean = True

        If bRuleFound Then
            sTempValue = "PTO"
            rc = sTempValue
            AddHistoryLogEntryStandardValueRule(70317, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.SmartCode, "PTO")
        End If

        ' Rebinds the shared oRule to rule 70351 before that rule's answer checks. The same oRule
        ' is passed into every CSRuleVariableValue call below, so this must come before them.
        oRule.SetMainProperties(70351, 0, 873, 0, 0, 0)
        ' Rule 70351 is an OR of alternatives written as a cascade: each later block runs only
        ' while bRuleFound is still False, so the first matching alternative stops further answer
        ' lookups. Inside each alternative, AndAlso short-circuits, so the glazing-method answer
        ' is not read when the door-glass family differs.
        bRuleFound = _
            (CSRuleVariableValue(oRule, New RuleVariable("QV4_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV4_DoorPanel_DoorGlassFamilyAnswer, RuleSections.DoorPanel, "Door Panel", "Door Glass Family")) = "Standard Complete Line") _
            AndAlso _
            (CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV5_DoorPanel_StandardGlazingMethodAnswer, RuleSections.DoorPanel, "Door Panel", "Standard Glazing Method")) = "Clear Vent")
        If Not bRuleFound Then
            bRuleFound = _
                (CSRuleVariableValue(oRule, New RuleVariable("QV4_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV4_DoorPanel_DoorGlassFamilyAnswer, RuleSections.DoorPanel, "Door Panel", "Door Glass Family")) = "Standard Complete Line") _
                AndAlso _
                (CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV5_DoorPanel_StandardGlazingMethodAnswer, RuleSections.DoorPanel, "Door Panel", "Standard Glazing Method")) = "Low E/Argon Vent")
        End If
        If Not bRuleFound Then
            bRuleFound = _
                (CSRuleVariableValue(oRule, New RuleVariable("QV4_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV4_DoorPanel_DoorGlassFamilyAnswer, RuleSections.DoorPanel, "Door Panel", "Door Glass Family")) = "Standard Complete Line") _
                AndAlso _
                (CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV5_DoorPanel_StandardGlazingMethodAnswer, RuleSections.DoorPanel, "Door Panel", "Standard Glazing Method")) = "Mini-Blinds, Raise/Lower and Tilt, Low E")
        End If
        If Not bRuleFound Then
            ' This alternative has no glazing-method test. Once the family is "Standard Complete
            ' Line", the match depends only on the IsHingeThermoStock custom condition.
            bRuleFound = _
                (CSRuleVariableValue(oRule, New RuleVariable("QV4_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV4_DoorPanel_DoorGlassFamilyAnswer, RuleSections.DoorPanel, "Door Panel", "Door Glass Family")) = "Standard Complete Line")
            If bRuleFound Then
                ' CustomCondition is called only while CFNotSet_IsHingeThermoStock is True.
                ' Clearing the flag afterwards makes later checks on this winProps read the stored
                ' CF_IsHingeThermoStock instead of evaluating again.
                If winProps.CFNotSet_IsHingeThermoStock Then
                    winProps.CF_IsHingeThermoStock = CustomCondition("IsHingeThermoStock", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsHingeThermoStock = False
                End If
                bRuleFound = winProps.CF_IsHingeThermoStock
            End If
        End If
        If Not bRuleFound Then
            bRuleFound = _
                (CSRuleVariableValue(oRule, New RuleVariable("QV4_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV4_DoorPanel_DoorGlassFamilyAnswer, RuleSections.DoorPanel, "Door Panel", "Door Glass Family")) = "Standard Complete Line") _
                AndAlso _
                (CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV5_DoorPanel_StandardGlazingMethodAnswer, RuleSections.DoorPanel, "Door Panel", "Standard Glazing Method")) = "Elevation Vent")
        End If
        If Not bRuleFound Then
            bRuleFound = _
                (CSRuleVariableValue(oRule, New RuleVariable("QV4_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV4_DoorPanel_DoorGlassFamilyAnswer, RuleSections.DoorPanel, "Door Panel", "Door Glass Family")) = "Standard Complete Line") _
                AndAlso _
                (CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV5_DoorPanel_StandardGlazingMethodAnswer, RuleSections.DoorPanel, "Door Panel", "Standard Glazing Method")) = "Elevation Vent With Georgian Grills")
        End If
        If Not bRuleFound Then
            bRuleFound = _
                (CSRuleVariableValue(oRule, New RuleVariable("QV4_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV4_DoorPanel_DoorGlassFamilyAnswer, RuleSections.DoorPanel, "Door Panel", "Door Glass Family")) = "Standard Complete Line") _
                AndAlso _
                (CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV5_DoorPanel_StandardGlazingMethodAnswer, RuleSections.DoorPanel, "Door Panel", "Standard Glazing Method")) = "Elevation Vent With Rectangular Grills")
        End If
        If Not bRuleFound Then
            bRuleFound = _
                (CSRuleVariableValue(oRule, New RuleVariable("QV4_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV4_DoorPanel_DoorGlassFamilyAnswer, RuleSections.DoorPanel, "Door Panel", "Door Glass Family")) = "Standard Complete Line") _
                AndAlso _
                (CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV5_DoorPanel_StandardGlazingMethodAnswer, RuleSections.DoorPanel, "Door Panel", "Standard Glazing Method")) = "Half Moon With Georgian Grills")
        End If
        ' Any matching alternative of rule 70351 overwrites the default "PTO" with "PTS" and logs
        ' it under 70351.
        If bRuleFound Then
            sTempValue = "PTS"
            rc = sTempValue
            AddHistoryLogEntryStandardValueRule(70351, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.SmartCode, "PTS")
        End If

        ' Rule 73182 starts a fresh evaluation: bRuleFound is reassigned, not OR-ed, so a match of
        ' rule 70351 does not carry into it.
        oRule.SetMainProperties(73182, 0, 873, 0, 0, 0)
        ' Besides the family and the glazing method, iGAI must avoid 0 and 10, and iGPI must avoid
        ' 0 and 100. For example, iGAI 3 with iGPI 0 fails, which leaves a prior "PTS" in place.
        bRuleFound = _
            (CSRuleVariableValue(oRule, New RuleVariable("QV4_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV4_DoorPanel_DoorGlassFamilyAnswer, RuleSections.DoorPanel, "Door Panel", "Door Glass Family")) = "Standard Complete Line") _
            AndAlso _
            (CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV5_DoorPanel_StandardGlazingMethodAnswer, RuleSections.DoorPanel, "Door Panel", "Standard Glazing Method")) = "Clear Vent") _
            AndAlso _
            (gaProps.iGAI <> 0) AndAlso _
            (gaProps.iGAI <> 10) AndAlso _
            (winProps.iGPI <> 0) AndAlso _
            (winProps.iGPI <> 100)
        If Not bRuleFound Then
            bRuleFound = _
                (CSRuleVariableValue(oRule, New RuleVariable("QV4_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV4_DoorPanel_DoorGlassFamilyAnswer, RuleSections.DoorPanel, "Door Panel", "Door Glass Family")) = "Standard Complete Line") _
                AndAlso _
                (CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV5_DoorPanel_StandardGlazingMethodAnswer, RuleSections.DoorPanel, "Door Panel", "Standard Glazing Method")) = "Low E/Argon Vent") _
                AndAlso _
                (gaProps.iGAI <> 0) AndAlso _
                (gaProps.iGAI <> 10) AndAlso _
                (winProps.iGPI <> 0) AndAlso _
                (winProps.iGPI <> 100)
        End If

        ' A match here overwrites whatever the earlier rules produced, so "Clear Vent" or "Low
        ' E/Argon Vent" with acceptable iGAI and iGPI values ends up back at "PTO".
        If bRuleFound Then
            sTempValue = "PTO"
            rc = sTempValue
            AddHistoryLogEntryStandardValueRule(73182, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.SmartCode, "PTO")
        End If

        ' Both length conditions must be true to reach the nested rule. The 874 condition is
        ' evaluated and cached only when the 875 one holds, so CFNotSet_IsInstLength8745 can still
        ' be True after this block.
        If winProps.CFNotSet_IsInstLength8755 Then
            winProps.CF_IsInstLength8755 = CustomCondition("IsInstLength875>=5", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsInstLength8755 = False
        End If
        bRuleFound = winProps.CF_IsInstLength8755
        If bRuleFound Then
            If winProps.CFNotSet_IsInstLength8745 Then
                winProps.CF_IsInstLength8745 = CustomCondition("IsInstLength874>=5", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsInstLength8745 = False
            End If
            bRuleFound = winProps.CF_IsInstLength8745
        End If
        If bRuleFound Then
            ' The nested call receives the current rc, but R70327 assigns "MTO" before it reads
            ' rc. Its return value therefore fully replaces the "PTO" or "PTS" chosen above.
            rc = GetWindowInstructionValue_Case873_R70327(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        Return (rc)

    End Function

#End Region

#Region "Get WindowInstructionValue - Case 873 R70327"

    ''' <summary>
    ''' Returns "MTO", or "MTS" when the IsHingeThermoStock condition holds, and ignores the
    ''' incoming rc. Both assignments are logged, so a hinge match leaves two history entries:
    ''' 70318, then 70319.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case873_R70327(ByVal AssemblyID As Integer, _
                                                              ByVal InstructionID As Integer, _
                                                              ByVal rc As String, _
                                                              ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
                                                              ByVal gaProps As GrilleAppInfo_WNAIV873, _
                                                              ByVal winProps As WindowInfo_WNAIV873, _
                                                              ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sTempValue As String = String.Empty
        Dim bRuleFound As Boolean = True

        If bRuleFound Then
            sTempValue = "MTO"
            rc = sTempValue
            AddHistoryLogEntryStandardValueRule(70318, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.SmartCode, "MTO")
        End If

        ' The condition may already be cached from the fourth alternative of rule 70351 in the
        ' caller. In that case the flag is already False and CustomCondition is not called again.
        If winProps.CFNotSet_IsHingeThermoStock Then
            winProps.CF_IsHingeThermoStock = CustomCondition("IsHingeThermoStock", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsHingeThermoStock = False
        End If
        bRuleFound = winProps.CF_IsHingeThermoStock
        If bRuleFound Then
            sTempValue = "MTS"
            rc = sTempValue
            AddHistoryLogEntryStandardValueRule(70319, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.SmartCode, "MTS")
        End If

        Return (rc)

    End Function

#End Region

#Region "Get WindowInstructionValue - Case 873 R80058"

    ''' <summary>
    ''' Unlike the default-first functions, this one can return rc unchanged. It gives "MTS" when
    ''' IsHingeThermoStock holds, and "MTO" when it does not and both length conditions hold.
    ''' Otherwise it returns the caller's rc.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case873_R80058(ByVal AssemblyID As Integer, _
                                                              ByVal InstructionID As Integer, _
                                                              ByVal rc As String, _
                                                              ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
                                                              ByVal gaProps As GrilleAppInfo_WNAIV873, _
                                                              ByVal winProps As WindowInfo_WNAIV873, _
                                                              ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sTempValue As String = String.Empty

        If winProps.CFNotSet_IsHingeThermoStock Then
            winProps.CF_IsHingeThermoStock = CustomCondition("IsHingeThermoStock", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsHingeThermoStock = False
        End If
        Dim bRuleFound As Boolean = winProps.CF_IsHingeThermoStock
        If bRuleFound Then
            sTempValue = "MTS"
            rc = sTempValue
            AddHistoryLogEntryStandardValueRule(80062, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.SmartCode, "MTS")
        End If

        ' The block above has already cleared the flag, so this check does not call
        ' CustomCondition again and the negation reads the stored value.
        If winProps.CFNotSet_IsHingeThermoStock Then
            winProps.CF_IsHingeThermoStock = CustomCondition("IsHingeThermoStock", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsHingeThermoStock = False
        End If
        ' Negating the same stored value makes the two rules exclusive, so at most one of "MTS"
        ' and "MTO" is assigned. Example: hinge false, 874 true, 875 false returns the incoming rc
        ' unchanged.
        bRuleFound = Not winProps.CF_IsHingeThermoStock
        If bRuleFound Then
            ' Here the 874 condition is checked before the 875 one, the reverse of R70352 and
            ' R70673. Because of short-circuiting, only the first is evaluated and cached when it
            ' is false.
            If winProps.CFNotSet_IsInstLength8745 Then
                winProps.CF_IsInstLength8745 = CustomCondition("IsInstLength874>=5", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsInstLength8745 = False
            End If
            bRuleFound = winProps.CF_IsInstLength8745
        End If
        If bRuleFound Then
            If winProps.CFNotSet_IsInstLength8755 Then
                winProps.CF_IsInstLength8755 = CustomCondition("IsInstLength875>=5", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsInstLength8755 = False
            End If
            bRuleFound = winProps.CF_IsInstLength8755
        End If
        If bRuleFound Then
            sTempValue = "MTO"
            rc = sTempValue
            AddHistoryLogEntryStandardValueRule(80057, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.SmartCode, "MTO")
        End If

        Return (rc)

    End Function

#End Region

#Region "Get WindowInstructionValue - Case 873 R70673"

    ''' <summary>
    ''' Sets "PTO" by default, replaces it with R70678's result when both lengths hold, then
    ''' overrides with "PTS" if rule 70675 matches. Because rule 70675 runs after the nested call, a
    ''' "PTS" match beats any "MTO" or "MTS" from it. Example: both lengths true, hinge false,
    ''' family "Standard Complete Line", method "Clear Vent" gives "PTO" → "MTO" → "PTS".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case873_R70673(ByVal AssemblyID As Integer, _
                                                              ByVal InstructionID As Integer, _
                                                              ByVal rc As String, _
                                                              ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
                                                              ByVal gaProps As GrilleAppInfo_WNAIV873, _
                                                              ByVal winProps As WindowInfo_WNAIV873, _
                                                              ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sTempValue As String = String.Empty
        Dim bRuleFound As Boolean = True

        If bRuleFound Then
            sTempValue = "PTO"
            rc = sTempValue
            AddHistoryLogEntryStandardValueRule(70672, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.SmartCode, "PTO")
        End If

        If winProps.CFNotSet_IsInstLength8755 Then
            winProps.CF_IsInstLength8755 = CustomCondition("IsInstLength875>=5", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsInstLength8755 = False
        End If
        bRuleFound = winProps.CF_IsInstLength8755
        If bRuleFound Then
            If winProps.CFNotSet_IsInstLength8745 Then
                winProps.CF_IsInstLength8745 = CustomCondition("IsInstLength874>=5", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_IsInstLength8745 = False
            End If
            bRuleFound = winProps.CF_IsInstLength8745
        End If
        If bRuleFound Then
            ' R70678 always returns either "MTO" or "MTS", so rc becomes one of those two here.
            rc = GetWindowInstructionValue_Case873_R70678(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If

        ' Rule 70675 is evaluated whether or not the nested rule ran. bRuleFound is reassigned, so
        ' the length result does not count toward this rule.
        oRule.SetMainProperties(70675, 0, 873, 0, 0, 0)
        bRuleFound = _
            (CSRuleVariableValue(oRule, New RuleVariable("QV4_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV4_DoorPanel_DoorGlassFamilyAnswer, RuleSections.DoorPanel, "Door Panel", "Door Glass Family")) = "Standard Complete Line") _
            AndAlso _
            (CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV5_DoorPanel_StandardGlazingMethodAnswer, RuleSections.DoorPanel, "Door Panel", "Standard Glazing Method")) = "Clear Vent")
        If Not bRuleFound Then
            bRuleFound = _
                (CSRuleVariableValue(oRule, New RuleVariable("QV4_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV4_DoorPanel_DoorGlassFamilyAnswer, RuleSections.DoorPanel, "Door Panel", "Door Glass Family")) = "Standard Complete Line") _
                AndAlso _
                (CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV5_DoorPanel_StandardGlazingMethodAnswer, RuleSections.DoorPanel, "Door Panel", "Standard Glazing Method")) = "Low E/Argon Vent")
        End If
        If Not bRuleFound Then
            bRuleFound = _
                (CSRuleVariableValue(oRule, New RuleVariable("QV4_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV4_DoorPanel_DoorGlassFamilyAnswer, RuleSections.DoorPanel, "Door Panel", "Door Glass Family")) = "Standard Complete Line") _
                AndAlso _
                (CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_StandardGlazingMethodAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV5_DoorPanel_StandardGlazingMethodAnswer, RuleSections.DoorPanel, "Door Panel", "Standard Glazing Method")) = "Mini-Blinds, Raise/Lower and Tilt, Low E")
        End If
        If Not bRuleFound Then
            ' The glass-size answer is fetched twice. The IsNullOrEmpty test comes first, so
            ' IndexOf is never called on a Nothing answer, which would throw. "Moon" is matched
            ' case-insensitively anywhere in the text, so an answer containing "half moon"
            ' qualifies.
            bRuleFound = _
                (CSRuleVariableValue(oRule, New RuleVariable("QV4_DoorPanel_DoorGlassFamilyAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV4_DoorPanel_DoorGlassFamilyAnswer, RuleSections.DoorPanel, "Door Panel", "Door Glass Family")) = "Standard Complete Line") _
                AndAlso _
                Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV6_DoorPanel_GlassSizeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV6_DoorPanel_GlassSizeAnswer, RuleSections.DoorPanel, "Door Panel", "Glass Size"))) _
                AndAlso _
                (CSRuleVariableValue(oRule, New RuleVariable("QV6_DoorPanel_GlassSizeAnswer", RuleVariableTypes.QuestionAnswer, winProps.QV6_DoorPanel_GlassSizeAnswer, RuleSections.DoorPanel, "Door Panel", "Glass Size")).IndexOf("Moon", StringComparison.InvariantCultureIgnoreCase) >= 0)
            ' Only when both the family and the glass size match does the hinge condition decide
            ' this alternative.
            If bRuleFound Then
                If winProps.CFNotSet_IsHingeThermoStock Then
                    winProps.CF_IsHingeThermoStock = CustomCondition("IsHingeThermoStock", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_IsHingeThermoStock = False
                End If
                bRuleFound = winProps.CF_IsHingeThermoStock
            End If
        End If
        ' Any match overwrites rc with "PTS", including a value that R70678 produced.
        If bRuleFound Then
            sTempValue = "PTS"
            rc = sTempValue
            AddHistoryLogEntryStandardValueRule(70675, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.SmartCode, "PTS")
        End If

        Return (rc)

    End Function

#End Region

#Region "Get WindowInstructionValue - Case 873 R70678"

    ''' <summary>
    ''' Same logic as R70327 but with history IDs 70676 and 70677: "MTO" by default, "MTS" when
    ''' IsHingeThermoStock holds. The incoming rc is ignored.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case873_R70678(ByVal AssemblyID As Integer, _
                                                              ByVal InstructionID As Integer, _
                                                              ByVal rc As String, _
                                                              ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
                                                              ByVal gaProps As GrilleAppInfo_WNAIV873, _
                                                              ByVal winProps As WindowInfo_WNAIV873, _
                                                              ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sTempValue As String = String.Empty
        Dim bRuleFound As Boolean = True

        If bRuleFound Then
            sTempValue = "MTO"
            rc = sTempValue
            AddHistoryLogEntryStandardValueRule(70676, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.SmartCode, "MTO")
        End If

        If winProps.CFNotSet_IsHingeThermoStock Then
            winProps.CF_IsHingeThermoStock = CustomCondition("IsHingeThermoStock", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsHingeThermoStock = False
        End If
        bRuleFound = winProps.CF_IsHingeThermoStock
        If bRuleFound Then
            sTempValue = "MTS"
            rc = sTempValue
            AddHistoryLogEntryStandardValueRule(70677, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.SmartCode, "MTS")
        End If

        Return (rc)

    End Function

#End Region

#Region "Get WindowInstructionValue - Case 873 R83526"

    ''' <summary>
    ''' Always returns one of two codes: "MTS" when IsHingeThermoStock holds, otherwise "MTO". The
    ''' two rules are exact complements, so the incoming rc never survives.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case873_R83526(ByVal AssemblyID As Integer, _
                                                              ByVal InstructionID As Integer, _
                                                              ByVal rc As String, _
                                                              ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
                                                              ByVal gaProps As GrilleAppInfo_WNAIV873, _
                                                              ByVal winProps As WindowInfo_WNAIV873, _
                                                              ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sTempValue As String = String.Empty

        If winProps.CFNotSet_IsHingeThermoStock Then
            winProps.CF_IsHingeThermoStock = CustomCondition("IsHingeThermoStock", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_IsHingeThermoStock = False
        End If
        Dim bRuleFound As Boolean = winProps.CF_IsHingeThermoStock
        If bRuleFound Then
            sTempValue = "MTS"
            rc = sTempValue
            AddHistoryLogEntryStandardValueRule(85141, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.SmartCode, "MTS")
        End If

        ' Reading CF_IsHingeThermoStock without the flag check works because the block above has
        ' already made sure the value is computed.
        bRuleFound = Not winProps.CF_IsHingeThermoStock
        If bRuleFound Then
            sTempValue = "MTO"
            rc = sTempValue
            AddHistoryLogEntryStandardValueRule(83525, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.SmartCode, "MTO")
        End If

        Return (rc)

    End Function

#End Region

#End Region

#Region "Set Smart Codes - Case 878"

#Region "Get WindowInstructionValue - Case 878"

    ''' <summary>
    ''' Entry point for case 878. It builds the rule context from the source window and returns an
    ''' empty string unless iGAI is neither 10 nor 0; in that case it returns the smart code built
    ''' by rule R86216.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case878(ByVal SourceWindow As AWindow, _
                                                       ByVal AssemblyID As Integer, _
                                                       ByVal InstructionID As Integer) As String

        Dim oGrilleApp As AGrilleApp
        Dim gaProps As GrilleAppInfo_WNAIV878
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oRule As NonCS_BillOfMaterials.BOMRule
        Dim oWindow As AWindow
        Dim oWrapping As MIREVELWrapping
        Dim rc As String = String.Empty

        oWindow = SourceWindow
        oWrapping = Nothing
        oGrilleApp = Nothing
        ' The rule object carries the window, its parent wrapping and its grille app, and gaProps
        ' is built from that same grille app, so all of them come from one source window. The
        ' Nothing assignments just above are overwritten here.
        oWrapping = oWindow.ParentWrapping
        oGrilleApp = oWindow.Grilleapp
        oRule = New NonCS_BillOfMaterials.BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp
        gaProps = New GrilleAppInfo_WNAIV878(oGrilleApp)
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' Not (iGAI = 10) is the same test as iGAI <> 10. So iGAI 10 or 0 returns String.Empty,
        ' while iGAI 4 proceeds to the nested rule.
        Dim bRuleFound As Boolean = _
            Not (gaProps.iGAI = 10) _
            AndAlso _
            (gaProps.iGAI <> 0)
        If bRuleFound Then
            rc = GetWindowInstructionValue_Case878_R86216(AssemblyID, InstructionID, rc, oRule, gaProps, oAttributes)
        End If

        Return (rc)

    End Function

#End Region

#Region "Get WindowInstructionValue - Case 878 R86216"

    ''' <summary>
    ''' Builds the code by concatenation in a fixed order: "H", glass width, "X", glass height, "-",
    ''' then the custom grille value. For example, width "24", height "36" and custom value "G2"
    ''' give "H24X36-G2". Only the first step logs SetValue; the rest log AppendValue with the
    ''' cumulative rc after each append.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case878_R86216(ByVal AssemblyID As Integer, _
                                                              ByVal InstructionID As Integer, _
                                                              ByVal rc As String, _
                                                              ByVal oRule As NonCS_BillOfMaterials.BOMRule, _
                                                              ByVal gaProps As GrilleAppInfo_WNAIV878, _
                                                              ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim sTempValue As String = String.Empty
        Dim bRuleFound As Boolean = True

        If bRuleFound Then
            sTempValue = "H"
            rc = sTempValue
            AddHistoryLogEntryStandardValueRule(70405, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.SmartCode, "H")
            ' Width and height come from this assembly's own "Glass Width" and "Glass Height"
            ' instructions. Whatever strings are returned are appended as they are, so an empty
            ' width produces "HX" followed by the height.
            sTempValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Width")
            rc &= sTempValue
            ' The virtual-function entry records the function's display name and the two arguments
            ' used, alongside the cumulative rc.
            AddHistoryLogEntryVirtualFunctionRule(70406, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.SmartCode, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Glass Width"})
            sTempValue = "X"
            rc &= sTempValue
            AddHistoryLogEntryStandardValueRule(70407, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.SmartCode, "X")
            sTempValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Height")
            rc &= sTempValue
            AddHistoryLogEntryVirtualFunctionRule(70408, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.SmartCode, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Glass Height"})
            sTempValue = "-"
            rc &= sTempValue
            AddHistoryLogEntryStandardValueRule(70409, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.SmartCode, "-")
            ' CustomBOMValue receives only the lookup attributes, and its result becomes the tail
            ' after "-".
            sTempValue = CustomBOMValue("GenerateSliderGrillSmartCode", New CustomBOMValueParam(oAttributes))
            rc &= sTempValue
            AddHistoryLogEntryCustomFunctionRule(70410, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.SmartCode, "GenerateSliderGrillSmartCode")
        End If

        ' The block above always runs, so the returned rc always begins with "H".
        Return (rc)

    End Function

#End Region

#End Region

#End Region


End Class
