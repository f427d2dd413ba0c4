' Computes the instruction value for one window by running an ordered series of rules, each of
' which may overwrite the running result with "1", "2", "3" or "4". The result is the value set by
' the last rule that matched. The function wraps the window, its parent wrapping and its grille
' app in one BOMRule, and creates a WindowInfo_WNAIV583 for that window. The WindowInfo_WNAIV583
' holds the question answers and caches each CustomCondition result, so a repeated condition is
' evaluated once per call. Each rule that fires writes a history entry with its rule number and
' the value it set.
Imports WeltaRia.ExtensionMethods
Imports WeltaRia.Interface.UCDATA
Imports WeltaRia.Interface.UCABSTRACTBUSINESSOBJECT
Imports WeltaRia.Interface.UCWINDOW
Imports WeltaRia.Interface.UCVSAWRAPPING
Imports WeltaRia.Interface.UCDOOR
Imports WeltaRia.Interface.UCOPERATION
Imports WeltaRia.Interface.UCASSEMBLY
Imports WeltaRia.Interface.UCCOMPONENT
Imports WeltaRia.Interface.UCSYSTEMDOT
Imports WeltaRia.Interface.UCSTANDARDCONFIGURATION
Imports WeltaRia.Interface.UCPROJECT
Imports WeltaRia.Interface.UCSPECS
Imports WeltaRia.Interface.UCINSTRUCTION
Imports WeltaRia.Interface.UCVERTICALLINKGROUP
Imports WeltaRia.Interface.UCSTANDARDVALUE
Imports WeltaRia.Interface.UCSTANDARDOPTION
Imports WeltaRia.Interface.UCGRILLEAPP
Imports WeltaRia.Interface.UCREPORTDEFINITION
Imports WeltaRia.Interface.UCCOLUMNDEFINITION
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    #Region "Rule Methods"

        ''' <summary>
        ''' Rules run in source order, and nothing stops a later rule from replacing an earlier
        ''' result. Reordering rules or passes therefore changes the returned value. AssemblyID is
        ''' compared against the literals 30, 31, 32 and 52, and it is also passed into the lookup
        ''' attributes and every history entry.
        ''' </summary>
        Private Function GetWindowInstructionValue_Case583(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
            '// Perform declarations
            Dim ResultValue As String = String.Empty
            '// Perform assignments
            Dim wind As AWindow = SourceWindow
            Dim parentWrapping As MIREVELWrapping = Nothing
            Dim grille As AGrilleApp = Nothing
            ' Both the wrapping and the grille app are read from the window once here, so every
            ' rule below sees the same objects through bomRuleInfo.
            parentWrapping = wind.ParentWrapping
            grille = wind.Grilleapp


            ' This one BOMRule instance is reused by every CSRuleVariableValue call below. Its
            ' rule-specific fields are changed in place by SetMainProperties before each rule that
            ' reads question variables.
            Dim bomRuleInfo As New BOMRule()
            bomRuleInfo.Window = wind
            bomRuleInfo.Wrapping = parentWrapping
            bomRuleInfo.GrilleApp = grille

            '// Declaration of variables, calculable array sizes and multi-pass temps.
            Dim strResultIV As String = String.Empty
            ' Holds the outcome of the current rule. Within a rule it is threaded through
            ' alternative conditions joined by "If Not ruleResult", so the first alternative that
            ' succeeds ends the search.
            Dim ruleResult As Boolean
            ' Created fresh for each call, so the cached custom-condition results and their
            ' CFNotSet flags live only for this evaluation.
            Dim ivInfo As New WindowInfo_WNAIV583(wind)
            ' Built from the original window and assembly, and handed to every CustomCondition
            ' call so each condition sees the same context.
            Dim lookupAttributes As New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

            ' Pass 1
            '--------------------
            ruleResult = True
            ' Pass 1 begins with a rule whose condition is the constant True, so ResultValue is
            ' always "1" from this point on. The function therefore never returns an empty string.
            If ruleResult Then
                ' Value = "1"
                strResultIV = "1"
                ResultValue = strResultIV

                ' Records rule 47459 setting the instruction result to "1". The last argument
                ' repeats the value that was just set.
                AddHistoryLogEntryStandardValueRule(47459, ResultValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ResultSet, BomHistoryTargets.InstructionResult, "1")
            End If
            ' The first argument, 49324, is the same number this rule later passes to the history
            ' log. CSRuleVariableValue therefore reads bomRuleInfo carrying this rule's number.
            bomRuleInfo.SetMainProperties(49324, 0, 583, 0, 0, 0)
            ' Rule 49324 is an OR of seven alternatives, each needing
            ' QV2_Frame_PVCMultipurposemouldingAnswer to equal "PVC Multipurpose moulding" plus
            ' custom conditions. This first alternative needs that answer together with A11I517C1.
            ruleResult = CSRuleVariableValue(bomRuleInfo, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.QuestionVariable, ivInfo.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Frame, "Frame", "PVC Multipurpose moulding")) = "PVC Multipurpose moulding"
            If ruleResult Then
                ' The cache pattern: CustomCondition runs only while its CFNotSet flag is still
                ' set, and the flag is then cleared. Later alternatives and later rules that name
                ' A11I517C1 reuse the stored Boolean without calling CustomCondition again.
                If ivInfo.CFNotSet_A11I517C1 Then
                    ivInfo.CF_A11I517C1 = CustomCondition("A11I517C1", New CustomBOMValueConditionParam(lookupAttributes))
                    ivInfo.CFNotSet_A11I517C1 = False
                End If
                ruleResult = ivInfo.CF_A11I517C1
            End If
            ' Each fallback alternative is tried only when every earlier one failed, so custom
            ' conditions in later alternatives may never be evaluated at all.
            If Not ruleResult Then
                ' AndAlso short-circuits, so for any assembly other than 30 neither the question
                ' variable nor A11I517C2 is read in this alternative. Alternatives for 31 and 32
                ' follow, each paired with its own condition (C3, C4).
                ruleResult = AssemblyID = 30 AndAlso CSRuleVariableValue(bomRuleInfo, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.QuestionVariable, ivInfo.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Frame, "Frame", "PVC Multipurpose moulding")) = "PVC Multipurpose moulding"
                If ruleResult Then
                    If ivInfo.CFNotSet_A11I517C2 Then
                        ivInfo.CF_A11I517C2 = CustomCondition("A11I517C2", New CustomBOMValueConditionParam(lookupAttributes))
                        ivInfo.CFNotSet_A11I517C2 = False
                    End If
                    ruleResult = ivInfo.CF_A11I517C2
                End If
            End If
            If Not ruleResult Then
                ruleResult = AssemblyID = 31 AndAlso CSRuleVariableValue(bomRuleInfo, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.QuestionVariable, ivInfo.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Frame, "Frame", "PVC Multipurpose moulding")) = "PVC Multipurpose moulding"
                If ruleResult Then
                    If ivInfo.CFNotSet_A11I517C3 Then
                        ivInfo.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(lookupAttributes))
                        ivInfo.CFNotSet_A11I517C3 = False
                    End If
                    ruleResult = ivInfo.CF_A11I517C3
                End If
            End If
            If Not ruleResult Then
                ruleResult = AssemblyID = 32 AndAlso CSRuleVariableValue(bomRuleInfo, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.QuestionVariable, ivInfo.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Frame, "Frame", "PVC Multipurpose moulding")) = "PVC Multipurpose moulding"
                If ruleResult Then
                    If ivInfo.CFNotSet_A11I517C4 Then
                        ivInfo.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(lookupAttributes))
                        ivInfo.CFNotSet_A11I517C4 = False
                    End If
                    ruleResult = ivInfo.CF_A11I517C4
                End If
            End If
            ' The remaining three alternatives repeat the earlier ones but add A11I519Csl as a
            ' further requirement. This one needs only the answer, A11I517C2 and A11I519Csl, with
            ' no AssemblyID check.
            If Not ruleResult Then
                ruleResult = CSRuleVariableValue(bomRuleInfo, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.QuestionVariable, ivInfo.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Frame, "Frame", "PVC Multipurpose moulding")) = "PVC Multipurpose moulding"
                If ruleResult Then
                    If ivInfo.CFNotSet_A11I517C2 Then
                        ivInfo.CF_A11I517C2 = CustomCondition("A11I517C2", New CustomBOMValueConditionParam(lookupAttributes))
                        ivInfo.CFNotSet_A11I517C2 = False
                    End If
                    ruleResult = ivInfo.CF_A11I517C2
                End If
                ' A11I519Csl is evaluated only after A11I517C2 has passed. If A11I517C2 is false,
                ' the Csl cache flag stays untouched here.
                If ruleResult Then
                    If ivInfo.CFNotSet_A11I519Csl Then
                        ivInfo.CF_A11I519Csl = CustomCondition("A11I519Csl", New CustomBOMValueConditionParam(lookupAttributes))
                        ivInfo.CFNotSet_A11I519Csl = False
                    End If
                    ruleResult = ivInfo.CF_A11I519Csl
                End If
            End If
            ' The pattern pairs assembly 30 with A11I517C3 and assembly 31 with A11I517C4, one
            ' step off from the earlier alternatives where 30 went with C2 and 31 with C3.
            If Not ruleResult Then
                ruleResult = AssemblyID = 30 AndAlso CSRuleVariableValue(bomRuleInfo, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.QuestionVariable, ivInfo.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Frame, "Frame", "PVC Multipurpose moulding")) = "PVC Multipurpose moulding"
                If ruleResult Then
                    If ivInfo.CFNotSet_A11I517C3 Then
                        ivInfo.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(lookupAttributes))
                        ivInfo.CFNotSet_A11I517C3 = False
                    End If
                    ruleResult = ivInfo.CF_A11I517C3
                End If
                If ruleResult Then
                    If ivInfo.CFNotSet_A11I519Csl Then
                        ivInfo.CF_A11I519Csl = CustomCondition("A11I519Csl", New CustomBOMValueConditionParam(lookupAttributes))
                        ivInfo.CFNotSet_A11I519Csl = False
                    End If
                    ruleResult = ivInfo.CF_A11I519Csl
                End If
            End If
            If Not ruleResult Then
                ruleResult = AssemblyID = 31 AndAlso CSRuleVariableValue(bomRuleInfo, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.QuestionVariable, ivInfo.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Frame, "Frame", "PVC Multipurpose moulding")) = "PVC Multipurpose moulding"
                If ruleResult Then
                    If ivInfo.CFNotSet_A11I517C4 Then
                        ivInfo.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(lookupAttributes))
                        ivInfo.CFNotSet_A11I517C4 = False
                    End If
                    ruleResult = ivInfo.CF_A11I517C4
                End If
                If ruleResult Then
                    If ivInfo.CFNotSet_A11I519Csl Then
                        ivInfo.CF_A11I519Csl = CustomCondition("A11I519Csl", New CustomBOMValueConditionParam(lookupAttributes))
                        ivInfo.CFNotSet_A11I519Csl = False
                    End If
                    ruleResult = ivInfo.CF_A11I519Csl
                End If
            End If
            ' If any of the seven alternatives held, rule 49324 overwrites the "1" from rule 47459
            ' with "2".
            If ruleResult Then
                ' Value = "2"
                strResultIV = "2"
                ResultValue = strResultIV

                AddHistoryLogEntryStandardValueRule(49324, ResultValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ResultSet, BomHistoryTargets.InstructionResult, "2")
            End If

            ' Pass 2
            '--------------------
            bomRuleInfo.SetMainProperties(57775, 0, 583, 0, 0, 0)
            ' Pass 2 (rule 57775) mirrors rule 49324 alternative for alternative, with the same
            ' assemblies and custom conditions. The difference is that it requires the answer "Two
            ' Steps PVC Installation moulding with WS guard". Because that answer cannot equal
            ' both strings, rules 49324 and 57775 cannot both fire in one call, and a match here
            ' yields "3".
            ruleResult = CSRuleVariableValue(bomRuleInfo, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.QuestionVariable, ivInfo.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Frame, "Frame", "PVC Multipurpose moulding")) = "Two Steps PVC Installation moulding with WS guard"
            If ruleResult Then
                If ivInfo.CFNotSet_A11I517C1 Then
                    ivInfo.CF_A11I517C1 = CustomCondition("A11I517C1", New CustomBOMValueConditionParam(lookupAttributes))
                    ivInfo.CFNotSet_A11I517C1 = False
                End If
                ruleResult = ivInfo.CF_A11I517C1
            End If
            If Not ruleResult Then
                ruleResult = AssemblyID = 30 AndAlso CSRuleVariableValue(bomRuleInfo, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.QuestionVariable, ivInfo.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Frame, "Frame", "PVC Multipurpose moulding")) = "Two Steps PVC Installation moulding with WS guard"
                If ruleResult Then
                    If ivInfo.CFNotSet_A11I517C2 Then
                        ivInfo.CF_A11I517C2 = CustomCondition("A11I517C2", New CustomBOMValueConditionParam(lookupAttributes))
                        ivInfo.CFNotSet_A11I517C2 = False
                    End If
                    ruleResult = ivInfo.CF_A11I517C2
                End If
            End If
            If Not ruleResult Then
                ruleResult = AssemblyID = 31 AndAlso CSRuleVariableValue(bomRuleInfo, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.QuestionVariable, ivInfo.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Frame, "Frame", "PVC Multipurpose moulding")) = "Two Steps PVC Installation moulding with WS guard"
                If ruleResult Then
                    If ivInfo.CFNotSet_A11I517C3 Then
                        ivInfo.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(lookupAttributes))
                        ivInfo.CFNotSet_A11I517C3 = False
                    End If
                    ruleResult = ivInfo.CF_A11I517C3
                End If
            End If
            If Not ruleResult Then
                ruleResult = AssemblyID = 32 AndAlso CSRuleVariableValue(bomRuleInfo, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.QuestionVariable, ivInfo.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Frame, "Frame", "PVC Multipurpose moulding")) = "Two Steps PVC Installation moulding with WS guard"
                If ruleResult Then
                    If ivInfo.CFNotSet_A11I517C4 Then
                        ivInfo.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(lookupAttributes))
                        ivInfo.CFNotSet_A11I517C4 = False
                    End If
                    ruleResult = ivInfo.CF_A11I517C4
                End If
            End If
            ' Conditions already evaluated during rule 49324, for example A11I517C2, are served
            ' from the ivInfo cache here rather than recomputed.
            If Not ruleResult Then
                ruleResult = CSRuleVariableValue(bomRuleInfo, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.QuestionVariable, ivInfo.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Frame, "Frame", "PVC Multipurpose moulding")) = "Two Steps PVC Installation moulding with WS guard"
                If ruleResult Then
                    If ivInfo.CFNotSet_A11I517C2 Then
                        ivInfo.CF_A11I517C2 = CustomCondition("A11I517C2", New CustomBOMValueConditionParam(lookupAttributes))
                        ivInfo.CFNotSet_A11I517C2 = False
                    End If
                    ruleResult = ivInfo.CF_A11I517C2
                End If
                If ruleResult Then
                    If ivInfo.CFNotSet_A11I519Csl Then
                        ivInfo.CF_A11I519Csl = CustomCondition("A11I519Csl", New CustomBOMValueConditionParam(lookupAttributes))
                        ivInfo.CFNotSet_A11I519Csl = False
                    End If
                    ruleResult = ivInfo.CF_A11I519Csl
                End If
            End If
            If Not ruleResult Then
                ruleResult = AssemblyID = 30 AndAlso CSRuleVariableValue(bomRuleInfo, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.QuestionVariable, ivInfo.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Frame, "Frame", "PVC Multipurpose moulding")) = "Two Steps PVC Installation moulding with WS guard"
                If ruleResult Then
                    If ivInfo.CFNotSet_A11I517C3 Then
                        ivInfo.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomBOMValueConditionParam(lookupAttributes))
                        ivInfo.CFNotSet_A11I517C3 = False
                    End If
                    ruleResult = ivInfo.CF_A11I517C3
                End If
                If ruleResult Then
                    If ivInfo.CFNotSet_A11I519Csl Then
                        ivInfo.CF_A11I519Csl = CustomCondition("A11I519Csl", New CustomBOMValueConditionParam(lookupAttributes))
                        ivInfo.CFNotSet_A11I519Csl = False
                    End If
                    ruleResult = ivInfo.CF_A11I519Csl
                End If
            End If
            If Not ruleResult Then
                ruleResult = AssemblyID = 31 AndAlso CSRuleVariableValue(bomRuleInfo, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.QuestionVariable, ivInfo.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Frame, "Frame", "PVC Multipurpose moulding")) = "Two Steps PVC Installation moulding with WS guard"
                If ruleResult Then
                    If ivInfo.CFNotSet_A11I517C4 Then
                        ivInfo.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomBOMValueConditionParam(lookupAttributes))
                        ivInfo.CFNotSet_A11I517C4 = False
                    End If
                    ruleResult = ivInfo.CF_A11I517C4
                End If
                If ruleResult Then
                    If ivInfo.CFNotSet_A11I519Csl Then
                        ivInfo.CF_A11I519Csl = CustomCondition("A11I519Csl", New CustomBOMValueConditionParam(lookupAttributes))
                        ivInfo.CFNotSet_A11I519Csl = False
                    End If
                    ruleResult = ivInfo.CF_A11I519Csl
                End If
            End If
            ' Replaces whatever Pass 1 produced with "3" when any alternative of rule 57775
            ' matched.
            If ruleResult Then
                ' Value = "3"
                strResultIV = "3"
                ResultValue = strResultIV

                AddHistoryLogEntryStandardValueRule(57775, ResultValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ResultSet, BomHistoryTargets.InstructionResult, "3")
            End If

            ' Pass 3
            '--------------------
            ruleResult = AssemblyID = 52
            ' Pass 3 first resets the result to "1" for assembly 52 alone, with no question or
            ' custom condition. This discards any "2" or "3" from the earlier passes for that
            ' assembly. bomRuleInfo is not updated before this rule because it reads no question
            ' variable.
            If ruleResult Then
                ' Value = "1"
                strResultIV = "1"
                ResultValue = strResultIV

                AddHistoryLogEntryStandardValueRule(49311, ResultValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ResultSet, BomHistoryTargets.InstructionResult, "1")
            End If
            ' Unlike the earlier rules, the second argument here is 52, matching the assembly
            ' these Pass 3 rules are limited to.
            bomRuleInfo.SetMainProperties(49312, 52, 583, 0, 0, 0)
            ' Rule 49312 has two alternatives, both requiring assembly 52 and the answer "PVC
            ' Multipurpose moulding". The first alternative also needs custom condition AcI589Crt.
            ruleResult = AssemblyID = 52 AndAlso CSRuleVariableValue(bomRuleInfo, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.QuestionVariable, ivInfo.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Frame, "Frame", "PVC Multipurpose moulding")) = "PVC Multipurpose moulding"
            If ruleResult Then
                If ivInfo.CFNotSet_AcI589Crt Then
                    ivInfo.CF_AcI589Crt = CustomCondition("AcI589Crt", New CustomBOMValueConditionParam(lookupAttributes))
                    ivInfo.CFNotSet_AcI589Crt = False
                End If
                ruleResult = ivInfo.CF_AcI589Crt
            End If
            ' The fallback replaces AcI589Crt with QV4_UnitType_MullingConstructionMethodAnswer
            ' equal to "Box to Box - Modular". It is split into two statements, but the second
            ' still short-circuits on the first's result.
            If Not ruleResult Then
                ruleResult = AssemblyID = 52 AndAlso CSRuleVariableValue(bomRuleInfo, New RuleVariable("QV4_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.QuestionVariable, ivInfo.QV4_UnitType_MullingConstructionMethodAnswer, RuleSections.Frame, "Unit Type", "Mulling Construction Method")) = "Box to Box - Modular"
                ruleResult = ruleResult AndAlso CSRuleVariableValue(bomRuleInfo, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.QuestionVariable, ivInfo.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Frame, "Frame", "PVC Multipurpose moulding")) = "PVC Multipurpose moulding"
            End If
            If ruleResult Then
                ' Value = "2"
                strResultIV = "2"
                ResultValue = strResultIV

                AddHistoryLogEntryStandardValueRule(49312, ResultValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ResultSet, BomHistoryTargets.InstructionResult, "2")
            End If
            ' Rule 49313 is rule 49312 with the other moulding answer, so at most one of the two
            ' can set a value. It yields "3" instead of "2".
            bomRuleInfo.SetMainProperties(49313, 52, 583, 0, 0, 0)
            ruleResult = AssemblyID = 52 AndAlso CSRuleVariableValue(bomRuleInfo, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.QuestionVariable, ivInfo.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Frame, "Frame", "PVC Multipurpose moulding")) = "Two Steps PVC Installation moulding with WS guard"
            If ruleResult Then
                If ivInfo.CFNotSet_AcI589Crt Then
                    ivInfo.CF_AcI589Crt = CustomCondition("AcI589Crt", New CustomBOMValueConditionParam(lookupAttributes))
                    ivInfo.CFNotSet_AcI589Crt = False
                End If
                ruleResult = ivInfo.CF_AcI589Crt
            End If
            ' Example: assembly 52, answer "PVC Multipurpose moulding", AcI589Crt false, mulling
            ' method "Box to Box - Modular", AcI621Csa false. Pass 1 gives "1". Pass 3 gives "1"
            ' and then "2" via this fallback in rule 49312. Rule 49313 and Pass 4 do not match, so
            ' "2" is returned.
            If Not ruleResult Then
                ruleResult = AssemblyID = 52 AndAlso CSRuleVariableValue(bomRuleInfo, New RuleVariable("QV4_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.QuestionVariable, ivInfo.QV4_UnitType_MullingConstructionMethodAnswer, RuleSections.Frame, "Unit Type", "Mulling Construction Method")) = "Box to Box - Modular"
                ruleResult = ruleResult AndAlso CSRuleVariableValue(bomRuleInfo, New RuleVariable("QV2_Frame_PVCMultipurposemouldingAnswer", RuleVariableTypes.QuestionVariable, ivInfo.QV2_Frame_PVCMultipurposemouldingAnswer, RuleSections.Frame, "Frame", "PVC Multipurpose moulding")) = "Two Steps PVC Installation moulding with WS guard"
            End If
            If ruleResult Then
                ' Value = "3"
                strResultIV = "3"
                ResultValue = strResultIV

                AddHistoryLogEntryStandardValueRule(49313, ResultValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ResultSet, BomHistoryTargets.InstructionResult, "3")
            End If

            ' Pass 4
            '--------------------
            If ivInfo.CFNotSet_AcI621Csa Then
                ' Pass 4 applies to every assembly and uses only custom conditions, so AcI621Csa
                ' is evaluated on every call.
                ivInfo.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(lookupAttributes))
                ivInfo.CFNotSet_AcI621Csa = False
            End If
            ruleResult = ivInfo.CF_AcI621Csa
            ' Both AcI621Csa and AcI621Clt must hold. AcI621Clt is evaluated only when AcI621Csa
            ' is true.
            If ruleResult Then
                If ivInfo.CFNotSet_AcI621Clt Then
                    ivInfo.CF_AcI621Clt = CustomCondition("AcI621Clt", New CustomBOMValueConditionParam(lookupAttributes))
                    ivInfo.CFNotSet_AcI621Clt = False
                End If
                ruleResult = ivInfo.CF_AcI621Clt
            End If
            ' As the last rule, a match here makes "4" the final result regardless of anything set
            ' in Passes 1 to 3.
            If ruleResult Then
                ' Value = "4"
                strResultIV = "4"
                ResultValue = strResultIV

                AddHistoryLogEntryStandardValueRule(52880, ResultValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ResultSet, BomHistoryTargets.InstructionResult, "4")
            End If

            ' Returns the value of the last rule that fired. This is at least "1", because of the
            ' unconditional rule in Pass 1.
            Return ResultValue
        End Function

#End Region 'Rule Methods


End Class
