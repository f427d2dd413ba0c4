' Works out the case 673 instruction value for a window's bill of materials by running a fixed,
' ordered list of rules against the window's weatherstrip answer and a set of named custom
' conditions. The entry method gathers the window, its parent wrapping and its grille app into one
' BOMRule. It also builds a WindowInfo_WNAIV673 and lookup attributes, then hands them to a rule
' method chosen by series ID. The rule method re-stamps that same BOMRule for each rule, and every
' rule that holds overwrites the result and logs a history entry, so the last match wins.
' Custom-condition results are cached on the WindowInfo_WNAIV673 object, so within
' GetWindowInstructionValue_Case673_R57556 each named condition is computed at most once per call.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


    ''' <summary>
    ''' Series 13 and 14 each route to their own rule method, and any other series returns an empty
    ''' string, since sValue starts empty and is passed in as the fallback result.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case673(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sValue As String = String.Empty

        Dim oThisWindow As AWindow = SourceWindow
        Dim oThisWrapping As MIREVELWrapping = Nothing
        Dim oThisGrilleApp As AGrilleApp = Nothing

        ' The wrapping and grille app are read from the window itself, so the rule object always
        ' describes the window it was built for.
        oThisWrapping = oThisWindow.ParentWrapping
        oThisGrilleApp = oThisWindow.Grilleapp

        Dim MainBOMRule As New BOMRule
        MainBOMRule.Window = oThisWindow
        MainBOMRule.Wrapping = oThisWrapping
        MainBOMRule.GrilleApp = oThisGrilleApp

        ' A fresh WindowInfo_WNAIV673 is made on every call; its CF and CFNotSet fields serve as
        ' the cache of custom-condition results, so nothing carries over from one call to the
        ' next.
        Dim winProps As New WindowInfo_WNAIV673(oThisWindow)

        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        If winProps.iSeriesID = 13 Then
            ' sValue is still empty here, so it becomes the value the rule method returns when
            ' none of its rules hold.
            sValue = GetWindowInstructionValue_Case673_R57556(AssemblyID, InstructionID, sValue, MainBOMRule, winProps, oAttributes)
        End If
        If winProps.iSeriesID = 14 Then
            sValue = GetWindowInstructionValue_Case673_R57563(AssemblyID, InstructionID, sValue, MainBOMRule, winProps, oAttributes)
        End If
        Return sValue
    End Function

    ''' <summary>
    ''' Runs seven rules in a fixed order. Each rule pairs a weatherstrip-answer test with custom
    ''' conditions, and every rule that holds overwrites rc and logs it. The last rule to hold
    ''' therefore decides the value, and rc comes back unchanged if none holds. The local sValue
    ''' only feeds rc and the log entry; the function returns rc.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case673_R57556(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV673, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sValue As String = String.Empty

        ' Rule 57545 yields "01" for a Double Action Compression answer plus any one of the pairs
        ' (Cstkw, Cwhng), (Chngw, Cwfx) or (Cstkw, Cwfx). Each later pair is tried only when the
        ' previous pair failed, which is why the answer is read again inside each Not bRuleMet
        ' block.
        oRule.SetMainProperties(57545, 0, 673, 0, 0, 0)
        Dim bRuleMet As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.ComboBox, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Frame, "Frame", "Weatherstrip")) = "Double Action Compression Weatherstrip"
        If bRuleMet Then
            ' This is the caching step used throughout. CustomCondition runs only while the
            ' CFNotSet flag is still True; the flag is then cleared so later rules reuse the
            ' stored result. A condition is reached only when every earlier test in its chain
            ' held, so some conditions may never be computed.
            If winProps.CFNotSet_AcI532Cstkw Then
                winProps.CF_AcI532Cstkw = CustomCondition("AcI532Cstkw", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI532Cstkw = False
            End If
            bRuleMet = winProps.CF_AcI532Cstkw
        End If
        If bRuleMet Then
            If winProps.CFNotSet_AcI532Cwhng Then
                winProps.CF_AcI532Cwhng = CustomCondition("AcI532Cwhng", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI532Cwhng = False
            End If
            bRuleMet = winProps.CF_AcI532Cwhng
        End If
        ' Example: answer Double Action, Cstkw True, Cwhng False, Chngw False, Cwfx True. The
        ' first pair fails at Cwhng, and this pair fails at Chngw without touching Cwfx. The third
        ' pair reuses the cached Cstkw and computes Cwfx, so the rule holds and the value becomes
        ' "01".
        If Not bRuleMet Then
            bRuleMet = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.ComboBox, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Frame, "Frame", "Weatherstrip")) = "Double Action Compression Weatherstrip"
            If bRuleMet Then
                If winProps.CFNotSet_AcI532Chngw Then
                    winProps.CF_AcI532Chngw = CustomCondition("AcI532Chngw", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI532Chngw = False
                End If
                bRuleMet = winProps.CF_AcI532Chngw
            End If
            If bRuleMet Then
                If winProps.CFNotSet_AcI532Cwfx Then
                    winProps.CF_AcI532Cwfx = CustomCondition("AcI532Cwfx", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI532Cwfx = False
                End If
                bRuleMet = winProps.CF_AcI532Cwfx
            End If
        End If
        If Not bRuleMet Then
            bRuleMet = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.ComboBox, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Frame, "Frame", "Weatherstrip")) = "Double Action Compression Weatherstrip"
            If bRuleMet Then
                If winProps.CFNotSet_AcI532Cstkw Then
                    winProps.CF_AcI532Cstkw = CustomCondition("AcI532Cstkw", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI532Cstkw = False
                End If
                bRuleMet = winProps.CF_AcI532Cstkw
            End If
            If bRuleMet Then
                If winProps.CFNotSet_AcI532Cwfx Then
                    winProps.CF_AcI532Cwfx = CustomCondition("AcI532Cwfx", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI532Cwfx = False
                End If
                bRuleMet = winProps.CF_AcI532Cwfx
            End If
        End If
        ' Assigning rc instead of returning lets later rules override this value. The -1, -1
        ' arguments are passed to the history log unchanged by every rule in this method.
        If bRuleMet Then
            sValue = "01"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(57545, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.setvalue, BomHistoryTargets.instructionvalue, "01")
        End If

        ' Rule 57546 yields "02" for a Double Action answer plus (Cfxw, Cwhng), (Cfxw, Cwstk) or
        ' (Chngw, Cwstk). bRuleMet is reassigned rather than combined, so the outcome of rule
        ' 57545 has no effect on this test.
        oRule.SetMainProperties(57546, 0, 673, 0, 0, 0)
        bRuleMet = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.ComboBox, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Frame, "Frame", "Weatherstrip")) = "Double Action Compression Weatherstrip"
        If bRuleMet Then
            If winProps.CFNotSet_AcI532Cfxw Then
                winProps.CF_AcI532Cfxw = CustomCondition("AcI532Cfxw", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI532Cfxw = False
            End If
            bRuleMet = winProps.CF_AcI532Cfxw
        End If
        If bRuleMet Then
            If winProps.CFNotSet_AcI532Cwhng Then
                winProps.CF_AcI532Cwhng = CustomCondition("AcI532Cwhng", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI532Cwhng = False
            End If
            bRuleMet = winProps.CF_AcI532Cwhng
        End If
        If Not bRuleMet Then
            bRuleMet = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.ComboBox, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Frame, "Frame", "Weatherstrip")) = "Double Action Compression Weatherstrip"
            If bRuleMet Then
                If winProps.CFNotSet_AcI532Cfxw Then
                    winProps.CF_AcI532Cfxw = CustomCondition("AcI532Cfxw", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI532Cfxw = False
                End If
                bRuleMet = winProps.CF_AcI532Cfxw
            End If
            If bRuleMet Then
                If winProps.CFNotSet_AcI532Cwstk Then
                    winProps.CF_AcI532Cwstk = CustomCondition("AcI532Cwstk", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI532Cwstk = False
                End If
                bRuleMet = winProps.CF_AcI532Cwstk
            End If
        End If
        If Not bRuleMet Then
            bRuleMet = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.ComboBox, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Frame, "Frame", "Weatherstrip")) = "Double Action Compression Weatherstrip"
            If bRuleMet Then
                If winProps.CFNotSet_AcI532Chngw Then
                    winProps.CF_AcI532Chngw = CustomCondition("AcI532Chngw", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI532Chngw = False
                End If
                bRuleMet = winProps.CF_AcI532Chngw
            End If
            If bRuleMet Then
                If winProps.CFNotSet_AcI532Cwstk Then
                    winProps.CF_AcI532Cwstk = CustomCondition("AcI532Cwstk", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI532Cwstk = False
                End If
                bRuleMet = winProps.CF_AcI532Cwstk
            End If
        End If
        If bRuleMet Then
            sValue = "02"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(57546, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.setvalue, BomHistoryTargets.instructionvalue, "02")
        End If

        ' Rule 57547 yields "03" for a Double Action answer with Cwds together with any of Chngw,
        ' Cstkw or Cfxw. Cwds is read only after its partner has held, so its cached value may be
        ' filled in for the first time here.
        oRule.SetMainProperties(57547, 0, 673, 0, 0, 0)
        bRuleMet = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.ComboBox, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Frame, "Frame", "Weatherstrip")) = "Double Action Compression Weatherstrip"
        If bRuleMet Then
            If winProps.CFNotSet_AcI532Chngw Then
                winProps.CF_AcI532Chngw = CustomCondition("AcI532Chngw", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI532Chngw = False
            End If
            bRuleMet = winProps.CF_AcI532Chngw
        End If
        If bRuleMet Then
            If winProps.CFNotSet_AcI532Cwds Then
                winProps.CF_AcI532Cwds = CustomCondition("AcI532Cwds", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI532Cwds = False
            End If
            bRuleMet = winProps.CF_AcI532Cwds
        End If
        If Not bRuleMet Then
            bRuleMet = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.ComboBox, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Frame, "Frame", "Weatherstrip")) = "Double Action Compression Weatherstrip"
            If bRuleMet Then
                If winProps.CFNotSet_AcI532Cstkw Then
                    winProps.CF_AcI532Cstkw = CustomCondition("AcI532Cstkw", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI532Cstkw = False
                End If
                bRuleMet = winProps.CF_AcI532Cstkw
            End If
            If bRuleMet Then
                If winProps.CFNotSet_AcI532Cwds Then
                    winProps.CF_AcI532Cwds = CustomCondition("AcI532Cwds", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI532Cwds = False
                End If
                bRuleMet = winProps.CF_AcI532Cwds
            End If
        End If
        If Not bRuleMet Then
            bRuleMet = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.ComboBox, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Frame, "Frame", "Weatherstrip")) = "Double Action Compression Weatherstrip"
            If bRuleMet Then
                If winProps.CFNotSet_AcI532Cfxw Then
                    winProps.CF_AcI532Cfxw = CustomCondition("AcI532Cfxw", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI532Cfxw = False
                End If
                bRuleMet = winProps.CF_AcI532Cfxw
            End If
            If bRuleMet Then
                If winProps.CFNotSet_AcI532Cwds Then
                    winProps.CF_AcI532Cwds = CustomCondition("AcI532Cwds", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI532Cwds = False
                End If
                bRuleMet = winProps.CF_AcI532Cwds
            End If
        End If
        If bRuleMet Then
            sValue = "03"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(57547, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.setvalue, BomHistoryTargets.instructionvalue, "03")
        End If

        ' Rule 57548 yields "04" for a Double Action answer with Cdsw together with any of Cwstk,
        ' Cwhng or Cwfx. When several of rules 57545 to 57548 hold at once, the later one wins;
        ' for example, a window meeting the tests for both "01" and "04" ends up with "04".
        oRule.SetMainProperties(57548, 0, 673, 0, 0, 0)
        bRuleMet = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.ComboBox, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Frame, "Frame", "Weatherstrip")) = "Double Action Compression Weatherstrip"
        If bRuleMet Then
            If winProps.CFNotSet_AcI532Cdsw Then
                winProps.CF_AcI532Cdsw = CustomCondition("AcI532Cdsw", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI532Cdsw = False
            End If
            bRuleMet = winProps.CF_AcI532Cdsw
        End If
        If bRuleMet Then
            If winProps.CFNotSet_AcI532Cwstk Then
                winProps.CF_AcI532Cwstk = CustomCondition("AcI532Cwstk", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI532Cwstk = False
            End If
            bRuleMet = winProps.CF_AcI532Cwstk
        End If
        If Not bRuleMet Then
            bRuleMet = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.ComboBox, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Frame, "Frame", "Weatherstrip")) = "Double Action Compression Weatherstrip"
            If bRuleMet Then
                If winProps.CFNotSet_AcI532Cdsw Then
                    winProps.CF_AcI532Cdsw = CustomCondition("AcI532Cdsw", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI532Cdsw = False
                End If
                bRuleMet = winProps.CF_AcI532Cdsw
            End If
            If bRuleMet Then
                If winProps.CFNotSet_AcI532Cwhng Then
                    winProps.CF_AcI532Cwhng = CustomCondition("AcI532Cwhng", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI532Cwhng = False
                End If
                bRuleMet = winProps.CF_AcI532Cwhng
            End If
        End If
        If Not bRuleMet Then
            bRuleMet = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.ComboBox, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Frame, "Frame", "Weatherstrip")) = "Double Action Compression Weatherstrip"
            If bRuleMet Then
                If winProps.CFNotSet_AcI532Cdsw Then
                    winProps.CF_AcI532Cdsw = CustomCondition("AcI532Cdsw", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI532Cdsw = False
                End If
                bRuleMet = winProps.CF_AcI532Cdsw
            End If
            If bRuleMet Then
                If winProps.CFNotSet_AcI532Cwfx Then
                    winProps.CF_AcI532Cwfx = CustomCondition("AcI532Cwfx", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI532Cwfx = False
                End If
                bRuleMet = winProps.CF_AcI532Cwfx
            End If
        End If
        If bRuleMet Then
            sValue = "04"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(57548, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.setvalue, BomHistoryTargets.instructionvalue, "04")
        End If

        ' Rule 57555 yields "05" for a Magnetic Weatherstrip answer when AcI674Cas is False.
        oRule.SetMainProperties(57555, 0, 673, 0, 0, 0)
        bRuleMet = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.ComboBox, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Frame, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip"
        If bRuleMet Then
            If winProps.CFNotSet_AcI674Cas Then
                winProps.CF_AcI674Cas = CustomCondition("AcI674Cas", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI674Cas = False
            End If
            ' The condition is negated here, while rule 57564 reads the same cached AcI674Cas
            ' without Not. A Magnetic answer therefore leads to "05" or "12" by that one flag,
            ' never to both.
            bRuleMet = Not winProps.CF_AcI674Cas
        End If
        If bRuleMet Then
            sValue = "05"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(57555, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.setvalue, BomHistoryTargets.instructionvalue, "05")
        End If

        ' Rule 57565 yields "11" for a Double Action answer when AcI674Cas is True. Because it
        ' runs after the "01" to "04" rules, it overrides them. For example, Double Action with
        ' Cstkw, Cwhng and AcI674Cas all True ends as "11", not "01".
        oRule.SetMainProperties(57565, 0, 673, 0, 0, 0)
        bRuleMet = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.ComboBox, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Frame, "Frame", "Weatherstrip")) = "Double Action Compression Weatherstrip"
        If bRuleMet Then
            If winProps.CFNotSet_AcI674Cas Then
                winProps.CF_AcI674Cas = CustomCondition("AcI674Cas", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI674Cas = False
            End If
            bRuleMet = winProps.CF_AcI674Cas
        End If
        If bRuleMet Then
            sValue = "11"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(57565, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.setvalue, BomHistoryTargets.instructionvalue, "11")
        End If

        ' Rule 57564 yields "12" and runs after 57565 despite its lower number; the order of these
        ' blocks, not the rule number, decides which value survives.
        oRule.SetMainProperties(57564, 0, 673, 0, 0, 0)
        bRuleMet = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_WeatherstripAnswer", RuleVariableTypes.ComboBox, winProps.QV2_Frame_WeatherstripAnswer, RuleSections.Frame, "Frame", "Weatherstrip")) = "Magnetic Weatherstrip"
        If bRuleMet Then
            If winProps.CFNotSet_AcI674Cas Then
                winProps.CF_AcI674Cas = CustomCondition("AcI674Cas", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI674Cas = False
            End If
            bRuleMet = winProps.CF_AcI674Cas
        End If
        If bRuleMet Then
            sValue = "12"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(57564, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.setvalue, BomHistoryTargets.instructionvalue, "12")
        End If
        ' When no rule held, rc still carries the caller's value, which is an empty string when
        ' called from GetWindowInstructionValue_Case673.
        Return rc
    End Function

End Class
