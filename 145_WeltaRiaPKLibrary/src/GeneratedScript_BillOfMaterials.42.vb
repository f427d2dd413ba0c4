' Decides whether one assembly instruction stays in a window's bill of materials. The function
' reads the window's answers through a WindowInfo_WNAIE220 wrapper and starts from inclusion. It
' then runs a fixed series of rules in order, and each matching rule overwrites the running
' result, so the last matching rule decides. Every rule that fires logs its rule number and the
' resulting decision through AddHistoryLogEntryFilterRule. Named custom conditions are evaluated
' lazily through CustomCondition and cached on the wrapper, so each is computed at most once per
' call and only when an assembly check needs it.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Returns True to keep the instruction and False to filter it out. Only AssemblyID 17, 30, 31
    ''' and 32 reach the assembly-specific rules; any other ID is judged by the hardware answers and
    ''' iPType alone. InstructionID is only passed through to the history log.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case220(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        ' The wrapper is created here for each call, so any custom-condition values cached on it
        ' below last only for this call.
        Dim windowInfo As New WindowInfo_WNAIE220(SourceWindow)
        '' Assembly Instruction Filtering Script 
        '' Return False means instruction is filtered. Return True means instruction is not filtered.

        Dim shouldInstructionBeIncludedInBom As Boolean = True	  '' Set to true to display the assembly instruction
        ' Reused by each assembly block below to carry a chained test across its nested Ifs; it is
        ' reassigned at the start of each block, so no value carries from one block into the next.
        Dim condition As Boolean

        ' The hardware-type rules compare the whole answer for equality against different texts,
        ' so at most one of them fires for a given answer. They only ever clear the flag, so their
        ' order among themselves does not change the result.
        If windowInfo.QV2_Hardware_HardwareTypeAnswer = "No Lock Bore" Then
            shouldInstructionBeIncludedInBom = False
            ' The logged decision is the value just set, so the history records each rule's effect
            ' in the order it ran, even when a later rule reverses it.
            AddHistoryLogEntryFilterRule(7220, shouldInstructionBeIncludedInBom, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredBOMRule, BomHistoryTargets.Instruction)
        End If

        If windowInfo.QV2_Hardware_HardwareTypeAnswer = "Unanswered" Then
            shouldInstructionBeIncludedInBom = False
            AddHistoryLogEntryFilterRule(57778, shouldInstructionBeIncludedInBom, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredBOMRule, BomHistoryTargets.Instruction)
        End If

        ' This tests a different question from the hardware type, so it can fire together with one
        ' of the hardware-type exclusions; both then leave the result False and both are logged.
        If windowInfo.QV3_Hardware_BoreRequirementsAnswer = "1 hole 2 1/8"" - No deadbolt" Then
            shouldInstructionBeIncludedInBom = False
            AddHistoryLogEntryFilterRule(7223, shouldInstructionBeIncludedInBom, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredBOMRule, BomHistoryTargets.Instruction)
        End If

        If windowInfo.QV2_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed" Then
            shouldInstructionBeIncludedInBom = False
            AddHistoryLogEntryFilterRule(7221, shouldInstructionBeIncludedInBom, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredBOMRule, BomHistoryTargets.Instruction)
        End If

        If windowInfo.QV2_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed (Active Only)" Then
            shouldInstructionBeIncludedInBom = False
            AddHistoryLogEntryFilterRule(7222, shouldInstructionBeIncludedInBom, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredBOMRule, BomHistoryTargets.Instruction)
        End If

        If windowInfo.QV2_Hardware_HardwareTypeAnswer = "MP Active / Dummy Handleset Semi-Active" Then
            shouldInstructionBeIncludedInBom = False
            AddHistoryLogEntryFilterRule(57320, shouldInstructionBeIncludedInBom, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredBOMRule, BomHistoryTargets.Instruction)
        End If

        ' Rule 57321: the chain below ends True exactly when AssemblyID is 17, 30, 31 or 32 and
        ' the AcI621Cac custom condition is False. Each step runs only when the previous one left
        ' condition False. For example, with AssemblyID 17 and AcI621Cac True, condition becomes
        ' False, the 30, 31 and 32 tests then fail, and the rule does not fire.
        condition = AssemblyID = 17
        If condition Then
            ' CustomCondition is called only on first use. The flag is cleared after the result is
            ' stored, so later blocks read the cached value instead of evaluating the condition
            ' again.
            If windowInfo.CFNotSet_AcI621Cac Then
                windowInfo.CF_AcI621Cac = CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                windowInfo.CFNotSet_AcI621Cac = False
            End If
            condition = Not windowInfo.CF_AcI621Cac
        End If
        If Not condition Then
            condition = AssemblyID = 30
            If condition Then
                If windowInfo.CFNotSet_AcI621Cac Then
                    windowInfo.CF_AcI621Cac = CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    windowInfo.CFNotSet_AcI621Cac = False
                End If
                condition = Not windowInfo.CF_AcI621Cac
            End If
        End If
        If Not condition Then
            condition = AssemblyID = 31
            If condition Then
                If windowInfo.CFNotSet_AcI621Cac Then
                    windowInfo.CF_AcI621Cac = CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    windowInfo.CFNotSet_AcI621Cac = False
                End If
                condition = Not windowInfo.CF_AcI621Cac
            End If
        End If
        If Not condition Then
            condition = AssemblyID = 32
            If condition Then
                If windowInfo.CFNotSet_AcI621Cac Then
                    windowInfo.CF_AcI621Cac = CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    windowInfo.CFNotSet_AcI621Cac = False
                End If
                condition = Not windowInfo.CF_AcI621Cac
            End If
        End If
        If condition Then
            shouldInstructionBeIncludedInBom = False
            AddHistoryLogEntryFilterRule(57321, shouldInstructionBeIncludedInBom, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredBOMRule, BomHistoryTargets.Instruction)
        End If

        ' Rule 57322 can turn earlier exclusions back into inclusion. For each of assemblies 17,
        ' 30, 31 and 32 it requires that assembly's own condition (A11I670C1 to C4 in that order)
        ' and a False AcI621Cac.
        condition = AssemblyID = 17
        If condition Then
            If windowInfo.CFNotSet_A11I670C1 Then
                windowInfo.CF_A11I670C1 = CustomCondition("A11I670C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                windowInfo.CFNotSet_A11I670C1 = False
            End If
            condition = windowInfo.CF_A11I670C1
        End If
        ' Because the assembly-specific condition is tested first, AcI621Cac is reached here only
        ' when that condition holds. If AssemblyID is 17 but A11I670C1 is False, condition stays
        ' False, and the chain moves on to the 30 test, which then fails.
        If condition Then
            If windowInfo.CFNotSet_AcI621Cac Then
                windowInfo.CF_AcI621Cac = CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                windowInfo.CFNotSet_AcI621Cac = False
            End If
            condition = Not windowInfo.CF_AcI621Cac
        End If
        If Not condition Then
            condition = AssemblyID = 30
            If condition Then
                If windowInfo.CFNotSet_A11I670C2 Then
                    windowInfo.CF_A11I670C2 = CustomCondition("A11I670C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    windowInfo.CFNotSet_A11I670C2 = False
                End If
                condition = windowInfo.CF_A11I670C2
            End If
            If condition Then
                If windowInfo.CFNotSet_AcI621Cac Then
                    windowInfo.CF_AcI621Cac = CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    windowInfo.CFNotSet_AcI621Cac = False
                End If
                condition = Not windowInfo.CF_AcI621Cac
            End If
        End If
        If Not condition Then
            condition = AssemblyID = 31
            If condition Then
                If windowInfo.CFNotSet_A11I670C3 Then
                    windowInfo.CF_A11I670C3 = CustomCondition("A11I670C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    windowInfo.CFNotSet_A11I670C3 = False
                End If
                condition = windowInfo.CF_A11I670C3
            End If
            If condition Then
                If windowInfo.CFNotSet_AcI621Cac Then
                    windowInfo.CF_AcI621Cac = CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    windowInfo.CFNotSet_AcI621Cac = False
                End If
                condition = Not windowInfo.CF_AcI621Cac
            End If
        End If
        If Not condition Then
            condition = AssemblyID = 32
            If condition Then
                If windowInfo.CFNotSet_A11I670C4 Then
                    windowInfo.CF_A11I670C4 = CustomCondition("A11I670C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    windowInfo.CFNotSet_A11I670C4 = False
                End If
                condition = windowInfo.CF_A11I670C4
            End If
            If condition Then
                If windowInfo.CFNotSet_AcI621Cac Then
                    windowInfo.CF_AcI621Cac = CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    windowInfo.CFNotSet_AcI621Cac = False
                End If
                condition = Not windowInfo.CF_AcI621Cac
            End If
        End If
        ' Worked case: AssemblyID 30, hardware answer No Lock Bore, AcI621Cac False and A11I670C2
        ' True. Rule 7220 sets False, 57321 sets False again, and this rule sets True. The
        ' instruction is therefore kept unless a later rule clears it.
        If condition Then
            shouldInstructionBeIncludedInBom = True
            ' Logged with NotFilteredBOMRuleOverride rather than FilteredBOMRule, marking this as
            ' the only rule here that sets the result back to True.
            AddHistoryLogEntryFilterRule(57322, shouldInstructionBeIncludedInBom, AssemblyID, InstructionID, -1, -1, BomHistoryActions.NotFilteredBOMRuleOverride, BomHistoryTargets.Instruction)
        End If

        ' Rule 57323 runs after the override, so for the four assemblies a Bored Active Only
        ' answer with AcI621Cac False excludes the instruction even when rule 57322 just kept it.
        ' AndAlso skips the answer comparison for other IDs, and no custom condition is evaluated
        ' unless both the ID and the answer match.
        condition = AssemblyID = 17 AndAlso windowInfo.QV2_Hardware_HardwareTypeAnswer = "Bored Active Only"
        If condition Then
            If windowInfo.CFNotSet_AcI621Cac Then
                windowInfo.CF_AcI621Cac = CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                windowInfo.CFNotSet_AcI621Cac = False
            End If
            condition = Not windowInfo.CF_AcI621Cac
        End If
        If Not condition Then
            condition = AssemblyID = 30 AndAlso windowInfo.QV2_Hardware_HardwareTypeAnswer = "Bored Active Only"
            If condition Then
                If windowInfo.CFNotSet_AcI621Cac Then
                    windowInfo.CF_AcI621Cac = CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    windowInfo.CFNotSet_AcI621Cac = False
                End If
                condition = Not windowInfo.CF_AcI621Cac
            End If
        End If
        If Not condition Then
            condition = AssemblyID = 31 AndAlso windowInfo.QV2_Hardware_HardwareTypeAnswer = "Bored Active Only"
            If condition Then
                If windowInfo.CFNotSet_AcI621Cac Then
                    windowInfo.CF_AcI621Cac = CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    windowInfo.CFNotSet_AcI621Cac = False
                End If
                condition = Not windowInfo.CF_AcI621Cac
            End If
        End If
        If Not condition Then
            condition = AssemblyID = 32 AndAlso windowInfo.QV2_Hardware_HardwareTypeAnswer = "Bored Active Only"
            If condition Then
                If windowInfo.CFNotSet_AcI621Cac Then
                    windowInfo.CF_AcI621Cac = CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    windowInfo.CFNotSet_AcI621Cac = False
                End If
                condition = Not windowInfo.CF_AcI621Cac
            End If
        End If
        If condition Then
            shouldInstructionBeIncludedInBom = False
            AddHistoryLogEntryFilterRule(57323, shouldInstructionBeIncludedInBom, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredBOMRule, BomHistoryTargets.Instruction)
        End If

        ' Rule 57324 has the same shape but keys on the semi-active panel bore answer instead of
        ' the hardware type. It excludes the instruction when that answer is the single 2 1/8 inch
        ' hole without deadbolt and AcI621Cac is False.
        condition = AssemblyID = 17 AndAlso windowInfo.QV4_Hardware_SemiActivePanelBoreRequirementsAnswer = "1 hole 2 1/8"" - No deadbolt"
        If condition Then
            If windowInfo.CFNotSet_AcI621Cac Then
                windowInfo.CF_AcI621Cac = CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                windowInfo.CFNotSet_AcI621Cac = False
            End If
            condition = Not windowInfo.CF_AcI621Cac
        End If
        If Not condition Then
            condition = AssemblyID = 30 AndAlso windowInfo.QV4_Hardware_SemiActivePanelBoreRequirementsAnswer = "1 hole 2 1/8"" - No deadbolt"
            If condition Then
                If windowInfo.CFNotSet_AcI621Cac Then
                    windowInfo.CF_AcI621Cac = CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    windowInfo.CFNotSet_AcI621Cac = False
                End If
                condition = Not windowInfo.CF_AcI621Cac
            End If
        End If
        If Not condition Then
            condition = AssemblyID = 31 AndAlso windowInfo.QV4_Hardware_SemiActivePanelBoreRequirementsAnswer = "1 hole 2 1/8"" - No deadbolt"
            If condition Then
                If windowInfo.CFNotSet_AcI621Cac Then
                    windowInfo.CF_AcI621Cac = CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    windowInfo.CFNotSet_AcI621Cac = False
                End If
                condition = Not windowInfo.CF_AcI621Cac
            End If
        End If
        If Not condition Then
            condition = AssemblyID = 32 AndAlso windowInfo.QV4_Hardware_SemiActivePanelBoreRequirementsAnswer = "1 hole 2 1/8"" - No deadbolt"
            If condition Then
                If windowInfo.CFNotSet_AcI621Cac Then
                    windowInfo.CF_AcI621Cac = CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    windowInfo.CFNotSet_AcI621Cac = False
                End If
                condition = Not windowInfo.CF_AcI621Cac
            End If
        End If
        If condition Then
            shouldInstructionBeIncludedInBom = False
            AddHistoryLogEntryFilterRule(57324, shouldInstructionBeIncludedInBom, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredBOMRule, BomHistoryTargets.Instruction)
        End If

        ' Runs last, so an iPType of 39 excludes the instruction whatever the rules above decided,
        ' including the override.
        If windowInfo.iPType = 39 Then
            shouldInstructionBeIncludedInBom = False
            AddHistoryLogEntryFilterRule(57798, shouldInstructionBeIncludedInBom, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredBOMRule, BomHistoryTargets.Instruction)
        End If

        ' Assigning to the function name sets the return value. The result is whatever the last
        ' matching rule left, or True when no rule matched.
        CSAssemblyInstructionFiltering_Case220 = shouldInstructionBeIncludedInBom

    End Function

End Class
