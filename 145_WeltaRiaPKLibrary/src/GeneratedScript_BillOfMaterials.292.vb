' Works out bill-of-materials instruction values for a window by running rules in order against
' configurator answers and returning the resulting string. The Case755 methods each take the
' current value in rc and run one or two rules. Each rule compares a glass purchasing answer to a
' literal, gates on custom conditions cached in the shared WindowInfo_WNAIV755, and on a match
' overwrites rc with "GTO" or "DNO" and writes a history entry; otherwise rc passes through.
' GetWindowInstructionValue_Case938 builds its own BOMRule and WindowInfo_WNAIV938, seeds the
' result from a base color lookup, then lets a product-type branch replace it through a helper
' that looks up an exterior aluminum color code. Each rule that reads a variable first sets
' oRule's main properties, and that rule ID is then passed to the history log.
Imports WeltaRia
Imports ZALDETIA.Paradigm.API

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " 84864 - GetWindowInstructionValue_Case755_R84864() "
    ''' <summary>
    ''' Runs rule 84865 ("PTOGlass" gives "GTO") and then rule 84863 ("NoPTO" gives "DNO") on the
    ''' interior panel glass purchasing answer, and returns rc changed only when a rule matches.
    ''' Both rules also need the interior-row assembly name condition and the interior visibility
    ''' condition, each computed at most once per winProps instance. If both rules matched, the
    ''' later one would win because it runs second. Example: answer "NoPTO" with both conditions
    ''' true returns "DNO"; answer "PTOGlass" with the assembly name condition false returns rc as
    ''' passed in.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case755_R84864(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNAIV755, ByVal winProps As WindowInfo_WNAIV755, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' result only carries the matched literal into rc; it is not what the method returns.
        Dim result As String = String.Empty

        ' BEGIN RULE - 755 - 84865
        oRule.SetMainProperties(84865, 0, 755, 0, 0, 0)
        ' The answer is read through CSRuleVariableValue with oRule, which already holds rule
        ' 84865's main properties set just above, and the returned string is compared to the
        ' literal.
        Dim bCondition As Boolean = (CSRuleVariableValue(oRule, New RuleVariable(
                                                    "QV13_Glass_InteriorPanelGlassPurchasingAnswer",
                                                    RuleVariableTypes.Q_Value,
                                                    winProps.QV13_Glass_InteriorPanelGlassPurchasingAnswer,
                                                    RuleSections.General,
                                                    "Glass",
                                                    "Interior Panel Glass Purchasing"
                                                 )) = "PTOGlass")
        ' The custom conditions are checked only after the answer matches, so a non-matching
        ' answer never triggers a CustomCondition call for this rule.
        If bCondition Then
            ' CFNotSet_ stays true until the condition has been computed. The first rule that
            ' needs the condition evaluates it and stores it in CF_, and any later rule or method
            ' that checks the flag on this same winProps reuses the stored value.
            If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                winProps.CF_DoesAssemblyNameContainInteriorRow = Me.CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                ' Clearing the flag after storing the value is what makes the cache hold; without
                ' it, each rule would call CustomCondition again.
                winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If
            bCondition = winProps.CF_DoesAssemblyNameContainInteriorRow
        End If
        ' bCondition is false here if either the answer check or the assembly name check failed,
        ' so the visibility condition is not evaluated in that case.
        If bCondition Then
            If winProps.CFNotSet_isQuestVisibleGlassInteriorPanelGlassPurchasing Then
                ' The condition key joins section and question with a pipe; its result is cached
                ' under the matching CF_ field.
                winProps.CF_isQuestVisibleGlassInteriorPanelGlassPurchasing = Me.CustomCondition("isQuestVisibleGlass|InteriorPanelGlassPurchasing", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isQuestVisibleGlassInteriorPanelGlassPurchasing = False
            End If
            bCondition = winProps.CF_isQuestVisibleGlassInteriorPanelGlassPurchasing
        End If
        ' The value is set only when the answer, the assembly name condition and the visibility
        ' condition all hold.
        If bCondition Then
            result = "GTO"
            ' rc is a ByVal parameter, so assigning it changes only the value this method returns,
            ' not the caller's variable.
            rc = result
            ' The history entry is written only when the rule fires and records the literal
            ' assigned, under the same rule ID given to SetMainProperties.
            AddHistoryLogEntryStandardValueRule(84865, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Instruction, "GTO")
        End If ' IF 

        ' oRule is switched to rule 84863 before the second read, so that read runs under this
        ' rule's properties rather than 84865's.
        oRule.SetMainProperties(84863, 0, 755, 0, 0, 0)
        ' This reads the same answer as the first rule but compares it to "NoPTO", so the two
        ' rules match on different answers.
        bCondition = (CSRuleVariableValue(oRule, New RuleVariable(
                                                    "QV13_Glass_InteriorPanelGlassPurchasingAnswer",
                                                    RuleVariableTypes.Q_Value,
                                                    winProps.QV13_Glass_InteriorPanelGlassPurchasingAnswer,
                                                    RuleSections.General,
                                                    "Glass",
                                                    "Interior Panel Glass Purchasing"
                                                 )) = "NoPTO")
        ' If the first rule already computed this condition, the cached value is used; if the
        ' first rule stopped at its answer check, the condition is computed here for the first
        ' time.
        If bCondition Then
            If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                winProps.CF_DoesAssemblyNameContainInteriorRow = Me.CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If
            bCondition = winProps.CF_DoesAssemblyNameContainInteriorRow
        End If
        ' Same visibility gate as in the first rule, again served from the winProps cache when
        ' already set.
        If bCondition Then
            If winProps.CFNotSet_isQuestVisibleGlassInteriorPanelGlassPurchasing Then
                winProps.CF_isQuestVisibleGlassInteriorPanelGlassPurchasing = Me.CustomCondition("isQuestVisibleGlass|InteriorPanelGlassPurchasing", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isQuestVisibleGlassInteriorPanelGlassPurchasing = False
            End If
            bCondition = winProps.CF_isQuestVisibleGlassInteriorPanelGlassPurchasing
        End If
        If bCondition Then
            ' "DNO" replaces any value set by the earlier rule, because this rule runs later.
            result = "DNO"
            rc = result
            ' Logged under rule 84863 with the literal just assigned.
            AddHistoryLogEntryStandardValueRule(84863, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Instruction, "DNO")
        End If ' IF 

        ' Returns the value of the last rule that matched, or the incoming rc when neither
        ' matched.
        Return rc
    End Function
#End Region

#Region " 85480 - GetWindowInstructionValue_Case755_R85480() "
    ''' <summary>
    ''' Applies the same two-rule pattern to the exterior panel glass purchasing answer. Rule 85481
    ''' maps "NoPTO" to "DNO" and runs first; rule 85479 then maps "PTOGlassOnlyProject" to "GTO".
    ''' Both also need the exterior-row assembly name condition and the exterior visibility
    ''' condition from winProps. Example: "PTOGlassOnlyProject" with both conditions true returns
    ''' "GTO"; "PTOGlass" matches neither rule here and returns rc unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case755_R85480(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNAIV755, ByVal winProps As WindowInfo_WNAIV755, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Holds the matched literal before it is copied into rc.
        Dim result As String = String.Empty

        ' BEGIN RULE - 755 - Exterior Panel Glass Purchasing
        oRule.SetMainProperties(85481, 0, 755, 0, 0, 0)
        ' Read under rule 85481, whose main properties were set just above.
        Dim bCondition As Boolean = (CSRuleVariableValue(oRule, New RuleVariable(
                                                    "QV12_Glass_ExteriorPanelGlassPurchasingAnswer",
                                                    RuleVariableTypes.Q_Value,
                                                    winProps.QV12_Glass_ExteriorPanelGlassPurchasingAnswer,
                                                    RuleSections.General,
                                                    "Glass",
                                                    "Exterior Panel Glass Purchasing"
                                                 )) = "NoPTO")
        ' The exterior-row condition is evaluated only once the answer is "NoPTO".
        If bCondition Then
            ' The exterior caches are separate from the interior ones, so running an interior
            ' method first does not fill these fields.
            If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                winProps.CF_DoesAssemblyNameContainExteriorRow = Me.CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
            End If
            bCondition = winProps.CF_DoesAssemblyNameContainExteriorRow
        End If
        ' The exterior visibility condition is evaluated only when both earlier checks passed.
        If bCondition Then
            If winProps.CFNotSet_isQuestVisibleGlassExteriorPanelGlassPurchasing Then
                winProps.CF_isQuestVisibleGlassExteriorPanelGlassPurchasing = Me.CustomCondition("isQuestVisibleGlass|ExteriorPanelGlassPurchasing", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isQuestVisibleGlassExteriorPanelGlassPurchasing = False
            End If
            bCondition = winProps.CF_isQuestVisibleGlassExteriorPanelGlassPurchasing
        End If
        ' The rule fires only when all three checks hold.
        If bCondition Then
            result = "DNO"
            rc = result
            ' Logged under rule 85481 with "DNO".
            AddHistoryLogEntryStandardValueRule(85481, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Instruction, "DNO")
        End If ' IF 

        ' BEGIN RULE - 755 - Exterior Panel Glass Purchasing - PTO Glass Only Project
        oRule.SetMainProperties(85479, 0, 755, 0, 0, 0)
        ' The answer is read again under rule 85479 and compared to "PTOGlassOnlyProject", a
        ' literal the first rule does not test.
        bCondition = (CSRuleVariableValue(oRule, New RuleVariable(
                                                    "QV12_Glass_ExteriorPanelGlassPurchasingAnswer",
                                                    RuleVariableTypes.Q_Value,
                                                    winProps.QV12_Glass_ExteriorPanelGlassPurchasingAnswer,
                                                    RuleSections.General,
                                                    "Glass",
                                                    "Exterior Panel Glass Purchasing"
                                                 )) = "PTOGlassOnlyProject")
        ' Exterior conditions computed by the first rule are reused here through the CFNotSet
        ' flags.
        If bCondition Then
            If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                winProps.CF_DoesAssemblyNameContainExteriorRow = Me.CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
            End If
            bCondition = winProps.CF_DoesAssemblyNameContainExteriorRow
        End If
        ' Same visibility gate as in rule 85481.
        If bCondition Then
            If winProps.CFNotSet_isQuestVisibleGlassExteriorPanelGlassPurchasing Then
                winProps.CF_isQuestVisibleGlassExteriorPanelGlassPurchasing = Me.CustomCondition("isQuestVisibleGlass|ExteriorPanelGlassPurchasing", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isQuestVisibleGlassExteriorPanelGlassPurchasing = False
            End If
            bCondition = winProps.CF_isQuestVisibleGlassExteriorPanelGlassPurchasing
        End If
        If bCondition Then
            ' "GTO" overrides any earlier value because this rule is evaluated last.
            result = "GTO"
            rc = result
            ' Logged under rule 85479 with "GTO".
            AddHistoryLogEntryStandardValueRule(85479, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Instruction, "GTO")
        End If ' IF 

        ' Returns "DNO", "GTO" or the incoming rc, depending on which rule, if any, matched last.
        Return rc
    End Function
#End Region

#Region " 85477 - GetWindowInstructionValue_Case755_R85477() "
    ''' <summary>
    ''' Applies the interior counterpart of the exterior method: rule 85478 maps "NoPTO" to "DNO"
    ''' and rule 85476 maps "PTOGlassOnlyProject" to "GTO". It shares the interior-row and interior
    ''' visibility caches with the 84864 method, so on a shared winProps whichever method runs first
    ''' makes the CustomCondition calls. Example: answer "PTOGlass" yields "GTO" in the 84864 method
    ''' but passes rc through unchanged here.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case755_R85477(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNAIV755, ByVal winProps As WindowInfo_WNAIV755, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Holds the matched literal before it is copied into rc.
        Dim result As String = String.Empty

        ' BEGIN RULE - 755 - Interior Panel Glass Purchasing
        oRule.SetMainProperties(85478, 0, 755, 0, 0, 0)
        ' Read under rule 85478, set just above.
        Dim bCondition As Boolean = (CSRuleVariableValue(oRule, New RuleVariable(
                                                    "QV13_Glass_InteriorPanelGlassPurchasingAnswer",
                                                    RuleVariableTypes.Q_Value,
                                                    winProps.QV13_Glass_InteriorPanelGlassPurchasingAnswer,
                                                    RuleSections.General,
                                                    "Glass",
                                                    "Interior Panel Glass Purchasing"
                                                 )) = "NoPTO")
        ' The interior-row condition is evaluated lazily, only after the answer matches.
        If bCondition Then
            If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                winProps.CF_DoesAssemblyNameContainInteriorRow = Me.CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If
            bCondition = winProps.CF_DoesAssemblyNameContainInteriorRow
        End If
        ' The visibility condition is evaluated only when both earlier checks hold.
        If bCondition Then
            If winProps.CFNotSet_isQuestVisibleGlassInteriorPanelGlassPurchasing Then
                winProps.CF_isQuestVisibleGlassInteriorPanelGlassPurchasing = Me.CustomCondition("isQuestVisibleGlass|InteriorPanelGlassPurchasing", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isQuestVisibleGlassInteriorPanelGlassPurchasing = False
            End If
            bCondition = winProps.CF_isQuestVisibleGlassInteriorPanelGlassPurchasing
        End If
        If bCondition Then
            result = "DNO"
            rc = result
            ' Logged under rule 85478 with "DNO".
            AddHistoryLogEntryStandardValueRule(85478, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Instruction, "DNO")
        End If ' IF 

        ' oRule is reset to rule 85476 before the second read.
        oRule.SetMainProperties(85476, 0, 755, 0, 0, 0)
        ' The same interior answer is compared to "PTOGlassOnlyProject".
        bCondition = (CSRuleVariableValue(oRule, New RuleVariable(
                                                    "QV13_Glass_InteriorPanelGlassPurchasingAnswer",
                                                    RuleVariableTypes.Q_Value,
                                                    winProps.QV13_Glass_InteriorPanelGlassPurchasingAnswer,
                                                    RuleSections.General,
                                                    "Glass",
                                                    "Interior Panel Glass Purchasing"
                                                 )) = "PTOGlassOnlyProject")
        ' A condition already cached by rule 85478 or by another interior method is reused here
        ' without calling CustomCondition again.
        If bCondition Then
            If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                winProps.CF_DoesAssemblyNameContainInteriorRow = Me.CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If
            bCondition = winProps.CF_DoesAssemblyNameContainInteriorRow
        End If
        ' Same interior visibility gate as above.
        If bCondition Then
            If winProps.CFNotSet_isQuestVisibleGlassInteriorPanelGlassPurchasing Then
                winProps.CF_isQuestVisibleGlassInteriorPanelGlassPurchasing = Me.CustomCondition("isQuestVisibleGlass|InteriorPanelGlassPurchasing", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isQuestVisibleGlassInteriorPanelGlassPurchasing = False
            End If
            bCondition = winProps.CF_isQuestVisibleGlassInteriorPanelGlassPurchasing
        End If
        If bCondition Then
            result = "GTO"
            rc = result
            ' Logged under rule 85476 with "GTO".
            AddHistoryLogEntryStandardValueRule(85476, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Instruction, "GTO")
        End If ' IF 

        ' Returns the last matched literal or the incoming rc.
        Return rc
    End Function
#End Region

#Region " 84893 - GetWindowInstructionValue_Case755_R84893() "
    ''' <summary>
    ''' Runs rules 84891 and 84894 on the general glass purchasing answer: "PTOGlass" gives "GTO"
    ''' and "NoPTO" gives "DNO". Unlike the panel methods, each rule is gated only by the
    ''' glass-purchasing visibility condition, with no assembly name check. Example: "NoPTO" with
    ''' the visibility condition true returns "DNO"; with it false, rc comes back unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case755_R84893(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNAIV755, ByVal winProps As WindowInfo_WNAIV755, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Holds the matched literal before it is copied into rc.
        Dim result As String = String.Empty

        ' BEGIN RULE - 755 - 84891
        oRule.SetMainProperties(84891, 0, 755, 0, 0, 0)
        ' Read under rule 84891, set just above.
        Dim bCondition As Boolean = (CSRuleVariableValue(oRule, New RuleVariable(
                                                    "QV15_Glass_GlassPurchasingAnswer",
                                                    RuleVariableTypes.Q_Value,
                                                    winProps.QV15_Glass_GlassPurchasingAnswer,
                                                    RuleSections.General,
                                                    "Glass",
                                                    "Glass Purchasing"
                                                 )) = "PTOGlass")
        ' The visibility condition is evaluated only when the answer is "PTOGlass", and is then
        ' cached on winProps.
        If bCondition Then
            If winProps.CFNotSet_isQuestVisibleGlassGlassPurchasing Then
                winProps.CF_isQuestVisibleGlassGlassPurchasing = Me.CustomCondition("isQuestVisibleGlass|GlassPurchasing", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isQuestVisibleGlassGlassPurchasing = False
            End If
            bCondition = winProps.CF_isQuestVisibleGlassGlassPurchasing
        End If
        If bCondition Then
            result = "GTO"
            rc = result
            ' Logged under rule 84891 with "GTO".
            AddHistoryLogEntryStandardValueRule(84891, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Instruction, "GTO")
        End If ' IF 

        ' oRule is switched to rule 84894 before the answer is read again.
        oRule.SetMainProperties(84894, 0, 755, 0, 0, 0)
        bCondition = (CSRuleVariableValue(oRule, New RuleVariable(
                                                    "QV15_Glass_GlassPurchasingAnswer",
                                                    RuleVariableTypes.Q_Value,
                                                    winProps.QV15_Glass_GlassPurchasingAnswer,
                                                    RuleSections.General,
                                                    "Glass",
                                                    "Glass Purchasing"
                                                 )) = "NoPTO")
        ' Reuses the visibility result cached by the first rule when it was computed there.
        If bCondition Then
            If winProps.CFNotSet_isQuestVisibleGlassGlassPurchasing Then
                winProps.CF_isQuestVisibleGlassGlassPurchasing = Me.CustomCondition("isQuestVisibleGlass|GlassPurchasing", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_isQuestVisibleGlassGlassPurchasing = False
            End If
            bCondition = winProps.CF_isQuestVisibleGlassGlassPurchasing
        End If
        If bCondition Then
            result = "DNO"
            rc = result
            ' Logged under rule 84894 with "DNO".
            AddHistoryLogEntryStandardValueRule(84894, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Instruction, "DNO")
        End If ' IF 

        ' Returns the last matched literal or the incoming rc.
        Return rc
    End Function
#End Region

#Region " 86268 - GetWindowInstructionValue_Case755_R86268() "
    ''' <summary>
    ''' Acts as the gate for the 86269 method: it delegates only when the call width answer or the
    ''' call height answer equals "Custom". The answers are read directly from winProps rather than
    ''' through CSRuleVariableValue, and no SetMainProperties call comes before the test. Example:
    ''' width "Custom" and any height delegates and returns "GTO"; when neither answer equals
    ''' "Custom", rc is returned unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case755_R86268(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNAIV755, ByVal winProps As WindowInfo_WNAIV755, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        If (("Custom" = winProps.DV10_CallWidthAnswer) OrElse
            ("Custom" = winProps.DV11_CallHeightAnswer)) Then
            ' Because of OrElse, the height answer is compared only when the width answer is not
            ' "Custom".
            rc = GetWindowInstructionValue_Case755_R86269(AssemblyID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If ' IF Custom width or height 
        Return rc
    End Function

    ''' <summary>
    ''' Sets rc to "GTO" and logs it under rule 86267, without reading any answer; the caller's
    ''' width or height test is the only gate.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case755_R86269(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNAIV755, ByVal winProps As WindowInfo_WNAIV755, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim result As String = String.Empty
            ' The guard always holds, so every call reaches the assignment and the log entry.
            If (True) Then
                result = "GTO"
                rc = result
                AddHistoryLogEntryStandardValueRule(86267, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Instruction, "GTO")
            End If ' IF 
        ' Always returns "GTO".
        Return rc
    End Function
#End Region

#Region " 72580 - GetWindowInstructionValue_Case938 "
    ''' <summary>
    ''' Builds a new BOMRule bound to the window, its parent wrapping and its grille app, then
    ''' applies rules in order, each later match overwriting sResult. Rule 72580 always runs and
    ''' seeds sResult from a base color lookup. Rules 72585, 72590 and 72592 each require a
    ''' different iPType value, so for a given window at most one of them can call its helper. That
    ''' helper replaces sResult only when the exterior sash paint answer is "Yes".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case938(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' Stays empty until the end, when it takes the final sResult.
        Dim rc As String = String.Empty
        Dim aWin As WeltaRia.AWindow = SourceWindow
        Dim awrp As MIREVELWrapping = Nothing
        Dim aga As AGrilleApp = Nothing
        ' The wrapping and grille app are read from the window and attached to oRule together with
        ' the window itself.
        awrp = aWin.ParentWrapping
        aga = aWin.Grilleapp
        Dim oRule As BOMRule = New BOMRule()
        oRule.Window = aWin
        oRule.Wrapping = awrp
        oRule.GrilleApp = aga
        Dim sResult As String = String.Empty
        Dim qBaseColor As String = ""
        Dim tblBaseColorCode As String = ""
        ' Declared without a value; its first use is at rule 72585, which assigns it before
        ' reading it.
        Dim bCondition As Boolean
        ' A new instance is created on each call, so conditions cached here are not shared between
        ' calls of this method.
        Dim winProps As New WindowInfo_WNAIV938(aWin)
        ' Passed into every CustomCondition call below through CustomBOMValueConditionParam.
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' BEGIN RULE - Case 938 - ID 72580

        oRule.SetMainProperties(72580, 0, 938, 0, 0, 0)
        ' The guard always holds, so rule 72580 runs for every window.
        If True Then

            ' Sets table 386 and return field 450 on oRule before the answer is read; the same
            ' field ID is passed as a string to LookupAttribute below.
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code") ' AD_Table() db fields: Table_ID = 386, Return_Field_ID = 450, Table_Name = Slider PVC Base Color Code

            qBaseColor = CSRuleVariableValue(oRule, New RuleVariable(
                                                    "QV2_BaseColor_BaseColorAnswer",
                                                    RuleVariableTypes.Q_Value,
                                                    winProps.QV2_BaseColor_BaseColorAnswer,
                                                    RuleSections.BaseColor,
                                                    "Base Color",
                                                    "Base Color"
                                                 ))

            ' LookupAttribute is called with the base color answer as its first argument, empty
            ' strings for the next two, and field "450".
            tblBaseColorCode = DataAccess.LookupAttribute(qBaseColor, String.Empty, String.Empty, "450")

            ' This value is the default result; it stands unless a later helper replaces it, even
            ' when the lookup returned an empty string.
            sResult = tblBaseColorCode
            ' add history log entry for lookup tables or value assignment instructions
            AddHistoryLogEntryLookupTableRule(72580, sResult, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Instruction, "Slider PVC Base Color Code")
        End If ' IF

        ' END RULE - 938 - ID 72580

        ' BEGIN CASE - 938 - Slider
        ' BEGIN RULE - Case 938 - ID 72585

        oRule.SetMainProperties(72585, 0, 0, 0, 0, 0)
        ' The product type is tested first, and AndAlso skips reading the operating panel answer
        ' for windows that are not Slider.
        bCondition = (winProps.iPType = ProductTypes.Slider) AndAlso
            (("Left Operating Panel (Exterior View)" = CSRuleVariableValue(oRule, New RuleVariable(
                                                    "QV4_UnitType_OperatingPanelExteriorViewAnswer",
                                                    RuleVariableTypes.Q_Value,
                                                    winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer,
                                                    RuleSections.General,
                                                    "Unit Type",
                                                    "Operating Panel (Exterior View)"
                                                 ))))
        ' AcI821Cfx is evaluated only for a Slider whose operating panel answer matched, and is
        ' then cached on winProps.
        If bCondition Then
            If winProps.CFNotSet_AcI821Cfx Then
                winProps.CF_AcI821Cfx = Me.CustomCondition("AcI821Cfx", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI821Cfx = False
            End If
            ' Rule 72585 requires AcI821Cfx to be true.
            bCondition = winProps.CF_AcI821Cfx
        End If
        ' The helper receives the current sResult and returns it unchanged unless the paint answer
        ' is "Yes". Example: a Slider with the left operating panel, AcI821Cfx true and paint
        ' "Yes" gets the table 404 exterior aluminum code; with paint "No", the table 386 code
        ' from rule 72580 stays.
        If bCondition Then
            sResult = GetWindowInstructionValue_Case938_R72585(AssemblyID, InstructionID, sResult, oRule, winProps, oAttributes)
        End If ' IF

        ' END RULE - 938 - ID 72585

        ' BEGIN RULE - Case 938 - ID 72590

        oRule.SetMainProperties(72590, 0, 0, 0, 0, 0)
        ' Rule 72590 accepts two operating panel answers for a Slider3Lite; this first alternative
        ' tests "Left & Right Operating Panels".
        bCondition = (winProps.iPType = ProductTypes.Slider3Lite) AndAlso
            (("Left & Right Operating Panels" = CSRuleVariableValue(oRule, New RuleVariable(
                                                    "QV4_UnitType_OperatingPanelExteriorViewAnswer",
                                                    RuleVariableTypes.Q_Value,
                                                    winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer,
                                                    RuleSections.General,
                                                    "Unit Type",
                                                    "Operating Panel (Exterior View)"
                                                 ))))
        If bCondition Then
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = Me.CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            ' Rule 72590 requires AcI631Cmo to be false, the reverse of the way rule 72585 uses
            ' AcI821Cfx.
            bCondition = Not winProps.CF_AcI631Cmo
        End If
        ' The second alternative is tried whenever the first fails for any reason; an AcI631Cmo
        ' value cached during the first attempt is reused instead of calling CustomCondition
        ' again.
        If Not bCondition Then
            ' The second accepted answer is "Left Operating Panel (Exterior View 3LITE)", again
            ' only for Slider3Lite.
            bCondition = (winProps.iPType = ProductTypes.Slider3Lite) AndAlso
                (("Left Operating Panel (Exterior View 3LITE)" = CSRuleVariableValue(oRule, New RuleVariable(
                                                    "QV4_UnitType_OperatingPanelExteriorViewAnswer",
                                                    RuleVariableTypes.Q_Value,
                                                    winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer,
                                                    RuleSections.General,
                                                    "Unit Type",
                                                    "Operating Panel (Exterior View)"
                                                 ))))
            If bCondition Then
                If winProps.CFNotSet_AcI631Cmo Then
                    winProps.CF_AcI631Cmo = Me.CustomCondition("AcI631Cmo", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI631Cmo = False
                End If
                ' Same negated condition as in the first alternative, so both answers share one
                ' AcI631Cmo requirement.
                bCondition = Not winProps.CF_AcI631Cmo
            End If
        End If
        ' Either alternative leads to the same helper.
        If bCondition Then
            sResult = GetWindowInstructionValue_Case938_R72590(AssemblyID, InstructionID, sResult, oRule, winProps, oAttributes)
        End If ' IF

        ' END RULE - 938 - ID 72590

        ' BEGIN RULE - Case 938 - ID 72592

        If (AssemblyID = 131) AndAlso
            (winProps.iPType = ProductTypes.SliderNFC) Then
            ' This rule tests only AssemblyID 131 and the SliderNFC type and reads no rule
            ' variable, so oRule keeps rule 72590's main properties until the helper sets 72591.
            sResult = GetWindowInstructionValue_Case938_R72592(AssemblyID, InstructionID, sResult, oRule, winProps, oAttributes)
        End If ' IF

        ' END RULE - 938 - ID 72592


        ' change the return value of this script to the desired return value
        ' this final result will drive the instruction value if the instruction
        ' is being set. It also drives the condition if there is a condition testing against
        ' this instruction
        rc = sResult

        ' Returns the last value written to sResult: the base color code, or a helper's exterior
        ' aluminum code when its rule matched with paint "Yes".
        Return rc
    End Function

    ''' <summary>
    ''' Replaces rc with an exterior aluminum base color code from table 404 when the exterior sash
    ''' paint answer is "Yes", and otherwise returns rc unchanged. The 72590 and 72592 helpers
    ''' repeat this logic; only the rule ID given to SetMainProperties and to the history log
    ''' differs.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case938_R72585(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV938, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Holds the lookup result before it is copied into rc.
        Dim result As String = String.Empty
        Dim qBaseColor As String = ""
        Dim tblExteriorAluminumBaseColorCode As String = ""

        ' BEGIN RULE - 938 - Slider
        ' BEGIN RULE - Base Color
        oRule.SetMainProperties(72581, 0, 938, 0, 0, 0) ' 72581, 0, 938, 0, 0, Base Color - Exterior Aluminum Base Color
        ' The paint answer is read under rule 72581, set just above, and must equal "Yes" exactly
        ' for the lookup to run.
        If ((CSRuleVariableValue(oRule, New RuleVariable(
                                                    "QV6_ColorFinish_PaintBellevueMobileSashExteriorAnswer",
                                                    RuleVariableTypes.Q_Value,
                                                    winProps.QV6_ColorFinish_PaintBellevueMobileSashExteriorAnswer,
                                                    RuleSections.General,
                                                    "Color / Finish",
                                                    "Paint Bellevue Mobile Sash Exterior"
                                                 )) = "Yes")) Then
            '' BEGIN RULE - 938 - Slider
            '' BEGIN RULE - Base Color
            ''  - table/value
            oRule.SetLookupProperties(404, 487, "Slider Aluminum Exterior Color Code Simplified") ' AD_Table() db fields: Table_ID = 404, Return_Field_ID = 487, Table_Name = Slider Aluminum Exterior Color Code Simplified
            ' Lookup properties for table 404 and field 487 are set on oRule before this answer is
            ' read, replacing the table 386 settings from rule 72580.
            qBaseColor = CSRuleVariableValue(oRule, New RuleVariable(
                                                    "QV7_BaseColor_ExteriorAluminumBaseColorAnswer",
                                                    RuleVariableTypes.Q_Value,
                                                    winProps.QV7_BaseColor_ExteriorAluminumBaseColorAnswer,
                                                    RuleSections.BaseColor,
                                                    "Base Color",
                                                    "Exterior Aluminum Base Color"
                                                 ))
            ' Field "487" matches the return field set on oRule above; the exterior aluminum base
            ' color answer is the first argument.
            tblExteriorAluminumBaseColorCode = DataAccess.LookupAttribute(qBaseColor, String.Empty, String.Empty, "487")
            result = tblExteriorAluminumBaseColorCode
            ' Overwrites the incoming rc, which held the table 386 base color code from rule
            ' 72580.
            rc = result
            ' Logged as a lookup-table rule under 72581 with the table name.
            AddHistoryLogEntryLookupTableRule(72581, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Instruction, "Slider Aluminum Exterior Color Code Simplified")
        End If ' IF QV6_ColorFinish_PaintBellevueMobileSashExteriorAnswer = Yes
        ' Returns the aluminum code, or the caller's value when the paint answer was not "Yes".
        Return rc
    End Function
    ''' <summary>
    ''' Same as the 72585 helper but under rule 72589; its caller reaches it for Slider3Lite
    ''' windows.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case938_R72590(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV938, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Holds the lookup result before it is copied into rc.
        Dim result As String = String.Empty
        Dim qBaseColor As String = ""
        Dim tblExteriorAluminumBaseColorCode As String = ""

        ' BEGIN RULE - 938 - Slider
        ' BEGIN RULE - Base Color
        oRule.SetMainProperties(72589, 0, 938, 0, 0, 0) ' 72589, 0, 938, 0, 0, Base Color - Exterior Aluminum Base Color
        ' Read under rule 72589; only "Yes" leads to the lookup.
        If ((CSRuleVariableValue(oRule, New RuleVariable(
                                                    "QV6_ColorFinish_PaintBellevueMobileSashExteriorAnswer",
                                                    RuleVariableTypes.Q_Value,
                                                    winProps.QV6_ColorFinish_PaintBellevueMobileSashExteriorAnswer,
                                                    RuleSections.General,
                                                    "Color / Finish",
                                                    "Paint Bellevue Mobile Sash Exterior"
                                                 )) = "Yes")) Then
            '' BEGIN RULE - 938 - Slider
            '' BEGIN RULE - Base Color
            ''  - table/value
            oRule.SetLookupProperties(404, 487, "Slider Aluminum Exterior Color Code Simplified") ' AD_Table() db fields: Table_ID = 404, Return_Field_ID = 487, Table_Name = Slider Aluminum Exterior Color Code Simplified
            ' Read after table 404 and field 487 have been set on oRule.
            qBaseColor = CSRuleVariableValue(oRule, New RuleVariable(
                                                    "QV7_BaseColor_ExteriorAluminumBaseColorAnswer",
                                                    RuleVariableTypes.Q_Value,
                                                    winProps.QV7_BaseColor_ExteriorAluminumBaseColorAnswer,
                                                    RuleSections.BaseColor,
                                                    "Base Color",
                                                    "Exterior Aluminum Base Color"
                                                 ))
            ' Uses the same return field "487" as the 72585 helper.
            tblExteriorAluminumBaseColorCode = DataAccess.LookupAttribute(qBaseColor, String.Empty, String.Empty, "487")
            result = tblExteriorAluminumBaseColorCode
            rc = result
            ' Logged under rule 72589.
            AddHistoryLogEntryLookupTableRule(72589, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Instruction, "Slider Aluminum Exterior Color Code Simplified")
        End If ' IF QV6_ColorFinish_PaintBellevueMobileSashExteriorAnswer = Yes
        ' Returns the aluminum code or the unchanged incoming value.
        Return rc
    End Function
    ''' <summary>
    ''' Same as the 72585 helper but under rule 72591; its caller reaches it only for assembly 131
    ''' with a SliderNFC product type.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case938_R72592(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV938, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Holds the lookup result before it is copied into rc.
        Dim result As String = String.Empty
        Dim qBaseColor As String = ""
        Dim tblExteriorAluminumBaseColorCode As String = ""

        ' BEGIN RULE - 938 - Slider
        ' BEGIN RULE - Base Color
        oRule.SetMainProperties(72591, 0, 938, 0, 0, 0) ' 72591, 0, 938, 0, 0, Base Color - Exterior Aluminum Base Color
        ' Setting rule 72591 just above replaces the 72590 properties left on oRule by the caller
        ' before this read.
        If ((CSRuleVariableValue(oRule, New RuleVariable(
                                                    "QV6_ColorFinish_PaintBellevueMobileSashExteriorAnswer",
                                                    RuleVariableTypes.Q_Value,
                                                    winProps.QV6_ColorFinish_PaintBellevueMobileSashExteriorAnswer,
                                                    RuleSections.General,
                                                    "Color / Finish",
                                                    "Paint Bellevue Mobile Sash Exterior"
                                                 )) = "Yes")) Then
            '' BEGIN RULE - 938 - Slider
            '' BEGIN RULE - Base Color
            ''  - table/value
            oRule.SetLookupProperties(404, 487, "Slider Aluminum Exterior Color Code Simplified") ' AD_Table() db fields: Table_ID = 404, Return_Field_ID = 487, Table_Name = Slider Aluminum Exterior Color Code Simplified
            ' Read with table 404 and field 487 set on oRule.
            qBaseColor = CSRuleVariableValue(oRule, New RuleVariable(
                                                    "QV7_BaseColor_ExteriorAluminumBaseColorAnswer",
                                                    RuleVariableTypes.Q_Value,
                                                    winProps.QV7_BaseColor_ExteriorAluminumBaseColorAnswer,
                                                    RuleSections.BaseColor,
                                                    "Base Color",
                                                    "Exterior Aluminum Base Color"
                                                 ))
            ' Uses the same return field "487" as the other two helpers.
            tblExteriorAluminumBaseColorCode = DataAccess.LookupAttribute(qBaseColor, String.Empty, String.Empty, "487")
            result = tblExteriorAluminumBaseColorCode
            rc = result
            ' Logged under rule 72591.
            AddHistoryLogEntryLookupTableRule(72591, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Instruction, "Slider Aluminum Exterior Color Code Simplified")
        End If ' IF QV6_ColorFinish_PaintBellevueMobileSashExteriorAnswer = Yes
        ' Returns the aluminum code when paint is "Yes", otherwise the caller's base color code.
        Return rc
    End Function
#End Region

End Class
