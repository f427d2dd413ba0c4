' Decides, for each assembly instruction on a bill of materials, whether the entry stays (True) or
' is filtered out (False), based on answers and custom conditions read from a window. Each
' function wraps the window in its own WindowInfo object and starts by keeping the entry. It then
' applies one or two independent exclusion rules. Custom conditions are evaluated through
' CustomCondition and cached on the wrapper behind a CFNotSet flag, so each one runs at most once
' per call. Every rule that fires sets the result to False and logs a FilteredOut history entry
' for the assembly and instruction.
Option Strict Off
Option Explicit On

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "CSharpConvertedCodeBlocks"

    ''' <summary>
    ''' Keeps the entry only when the hardware type answer exactly matches one of three
    ''' multipoint-lock answers; any other answer excludes it.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case216(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        ' The default is to keep the entry, so a rule that does not fire leaves the result True.
        Dim OUT_KeepThisEntry As Boolean = True
        ' The wrapper is built fresh from SourceWindow on every call, and the answer properties
        ' below are read from it.
        With New WindowInfo_WNAIE216(SourceWindow)
        ' All three tests must be unequal for the rule to fire. The comparison is a plain string
        ' comparison, so an empty or Nothing answer counts as a mismatch and excludes the entry.
        ' For example, "Multipoint Lock Installed" fails the first test, so the entry is kept.
        If .QV2_Hardware_HardwareTypeAnswer <> "Multipoint Lock Installed" AndAlso .QV2_Hardware_HardwareTypeAnswer <> "Multipoint Lock Installed (Active Only)" AndAlso .QV2_Hardware_HardwareTypeAnswer <> "MP Active / Dummy Handleset Semi-Active" Then
            OUT_KeepThisEntry = False
            ' The flag is set to False before the log call, so the history entry receives the
            ' final keep/exclude value along with the assembly and instruction IDs.
            Call AddHistoryLogEntryFilterRule(47136, OUT_KeepThisEntry, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.AssemblyInstruction)
        End If
        End With
        ' Returns True unless the rule above fired.
        Return OUT_KeepThisEntry
    End Function

    ''' <summary>
    ''' Excludes the entry whenever the custom condition IsThisWindowTheMainUnit is false for
    ''' SourceWindow. Cases 987, 985 and 986 apply the same logic through their own wrapper types
    ''' and log with different rule numbers.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case988(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim OUT_KeepThisEntry As Boolean = True
        With New WindowInfo_WNAIE988(SourceWindow)
        ' CustomCondition runs only while the NotSet flag is still True. Clearing the flag after
        ' storing the result makes any later read in this block reuse the cached value instead of
        ' evaluating again.
        If .CFNotSet_IsThisWindowTheMainUnit Then
            .CF_IsThisWindowTheMainUnit = CustomCondition("IsThisWindowTheMainUnit", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            .CFNotSet_IsThisWindowTheMainUnit = False
        End If
        ' The condition is read from the cached field, not re-evaluated, so the check that follows
        ' depends on the caching step above.
        If Not .CF_IsThisWindowTheMainUnit Then
            OUT_KeepThisEntry = False
            ' This is the only way this function returns False, and the history entry is written
            ' only in that case.
            Call AddHistoryLogEntryFilterRule(74385, OUT_KeepThisEntry, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.AssemblyInstruction)
        End If
        End With
        Return OUT_KeepThisEntry
    End Function

    ''' <summary>
    ''' Same main-unit rule as Case988, evaluated through WindowInfo_WNAIE987 and logged under its
    ''' own rule number.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case987(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim OUT_KeepThisEntry As Boolean = True
        With New WindowInfo_WNAIE987(SourceWindow)
        If .CFNotSet_IsThisWindowTheMainUnit Then
            .CF_IsThisWindowTheMainUnit = CustomCondition("IsThisWindowTheMainUnit", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            .CFNotSet_IsThisWindowTheMainUnit = False
        End If
        If Not .CF_IsThisWindowTheMainUnit Then
            OUT_KeepThisEntry = False
            Call AddHistoryLogEntryFilterRule(74386, OUT_KeepThisEntry, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.AssemblyInstruction)
        End If
        End With
        Return OUT_KeepThisEntry
    End Function

    ''' <summary>
    ''' Same main-unit rule as Case988, evaluated through WindowInfo_WNAIE985.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case985(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim OUT_KeepThisEntry As Boolean = True
        With New WindowInfo_WNAIE985(SourceWindow)
        If .CFNotSet_IsThisWindowTheMainUnit Then
            .CF_IsThisWindowTheMainUnit = CustomCondition("IsThisWindowTheMainUnit", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            .CFNotSet_IsThisWindowTheMainUnit = False
        End If
        If Not .CF_IsThisWindowTheMainUnit Then
            OUT_KeepThisEntry = False
            Call AddHistoryLogEntryFilterRule(74387, OUT_KeepThisEntry, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.AssemblyInstruction)
        End If
        End With
        Return OUT_KeepThisEntry
    End Function

    ''' <summary>
    ''' Same main-unit rule as Case988, evaluated through WindowInfo_WNAIE986.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case986(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim OUT_KeepThisEntry As Boolean = True
        With New WindowInfo_WNAIE986(SourceWindow)
        If .CFNotSet_IsThisWindowTheMainUnit Then
            .CF_IsThisWindowTheMainUnit = CustomCondition("IsThisWindowTheMainUnit", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            .CFNotSet_IsThisWindowTheMainUnit = False
        End If
        If Not .CF_IsThisWindowTheMainUnit Then
            OUT_KeepThisEntry = False
            Call AddHistoryLogEntryFilterRule(74388, OUT_KeepThisEntry, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.AssemblyInstruction)
        End If
        End With
        Return OUT_KeepThisEntry
    End Function

    ''' <summary>
    ''' Applies two independent rules. The first excludes the entry when all four A11I596 custom
    ''' conditions are false. The second excludes it when the relevant steel panel style is neither
    ''' of two moulding styles. If both rules fire, two history entries are written.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case611(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim OUT_KeepThisEntry As Boolean = True
        Dim ConditionMet As Boolean
        With New WindowInfo_WNAIE611(SourceWindow)
        ' Each condition uses the same lazy cache: it is evaluated once, stored, and then the
        ' NotSet flag is cleared.
        If .CFNotSet_A11I596C1 Then
            .CF_A11I596C1 = CustomCondition("A11I596C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            .CFNotSet_A11I596C1 = False
        End If
        ' ConditionMet stays True only while every condition checked so far is false.
        ConditionMet = Not .CF_A11I596C1
        ' Later conditions are evaluated only while ConditionMet is still True. For example, if C1
        ' is false and C2 is true, ConditionMet becomes False, C3 and C4 are never passed to
        ' CustomCondition, and this rule keeps the entry.
        If ConditionMet Then
            If .CFNotSet_A11I596C2 Then
                .CF_A11I596C2 = CustomCondition("A11I596C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I596C2 = False
            End If
            ConditionMet = Not .CF_A11I596C2
        End If
        If ConditionMet Then
            If .CFNotSet_A11I596C3 Then
                .CF_A11I596C3 = CustomCondition("A11I596C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I596C3 = False
            End If
            ConditionMet = Not .CF_A11I596C3
        End If
        If ConditionMet Then
            If .CFNotSet_A11I596C4 Then
                .CF_A11I596C4 = CustomCondition("A11I596C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I596C4 = False
            End If
            ConditionMet = Not .CF_A11I596C4
        End If
        ' Reached as True only when C1 through C4 were all evaluated and all came back false.
        If ConditionMet Then
            OUT_KeepThisEntry = False
            Call AddHistoryLogEntryFilterRule(55650, OUT_KeepThisEntry, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.AssemblyInstruction)
        End If
        ' When iPType is not 39, the door-panel slab style from QV2 is tested; when iPType is 39,
        ' the sidelite style from QV4 is tested. For example, iPType 12 with slab style "Executive
        ' Panel" fails the first clause, and the second clause needs iPType 39, so the entry is
        ' kept. iPType 39 with any sidelite style outside the two listed excludes it.
        If (.iPType <> 39 AndAlso .QV2_DoorPanel_SteelSlabStyleAnswer <> "Dynastie Moulding Pattern" AndAlso .QV2_DoorPanel_SteelSlabStyleAnswer <> "Executive Panel") OrElse (.iPType = 39 AndAlso .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel" AndAlso .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Dynastie Moulding Pattern") Then
            OUT_KeepThisEntry = False
            ' This rule does not check whether the first rule already excluded the entry, so it
            ' may log a second FilteredOut entry for the same instruction.
            Call AddHistoryLogEntryFilterRule(73762, OUT_KeepThisEntry, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.AssemblyInstruction)
        End If
        End With
        Return OUT_KeepThisEntry
    End Function

    ''' <summary>
    ''' Same two-rule structure as Case611, with its own wrapper type and rule numbers. Only the
    ''' order of the two style strings in the sidelite clause differs, and that order does not
    ''' change the result.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case597(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim OUT_KeepThisEntry As Boolean = True
        Dim ConditionMet As Boolean
        With New WindowInfo_WNAIE597(SourceWindow)
        If .CFNotSet_A11I596C1 Then
            .CF_A11I596C1 = CustomCondition("A11I596C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            .CFNotSet_A11I596C1 = False
        End If
        ConditionMet = Not .CF_A11I596C1
        If ConditionMet Then
            If .CFNotSet_A11I596C2 Then
                .CF_A11I596C2 = CustomCondition("A11I596C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I596C2 = False
            End If
            ConditionMet = Not .CF_A11I596C2
        End If
        If ConditionMet Then
            If .CFNotSet_A11I596C3 Then
                .CF_A11I596C3 = CustomCondition("A11I596C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I596C3 = False
            End If
            ConditionMet = Not .CF_A11I596C3
        End If
        If ConditionMet Then
            If .CFNotSet_A11I596C4 Then
                .CF_A11I596C4 = CustomCondition("A11I596C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I596C4 = False
            End If
            ConditionMet = Not .CF_A11I596C4
        End If
        If ConditionMet Then
            OUT_KeepThisEntry = False
            Call AddHistoryLogEntryFilterRule(55654, OUT_KeepThisEntry, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.AssemblyInstruction)
        End If
        ' With AndAlso, the first clause is decided by iPType before any style answer is compared,
        ' so only one style answer matters for a given window.
        If (.iPType <> 39 AndAlso .QV2_DoorPanel_SteelSlabStyleAnswer <> "Dynastie Moulding Pattern" AndAlso .QV2_DoorPanel_SteelSlabStyleAnswer <> "Executive Panel") OrElse (.iPType = 39 AndAlso .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Dynastie Moulding Pattern" AndAlso .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel") Then
            OUT_KeepThisEntry = False
            Call AddHistoryLogEntryFilterRule(73763, OUT_KeepThisEntry, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.AssemblyInstruction)
        End If
        End With
        Return OUT_KeepThisEntry
    End Function

    ''' <summary>
    ''' Same four-condition exclusion as Case611, but the style rule reads different answer
    ''' properties, shown below.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case603(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim OUT_KeepThisEntry As Boolean = True
        Dim ConditionMet As Boolean
        With New WindowInfo_WNAIE603(SourceWindow)
        If .CFNotSet_A11I596C1 Then
            .CF_A11I596C1 = CustomCondition("A11I596C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            .CFNotSet_A11I596C1 = False
        End If
        ConditionMet = Not .CF_A11I596C1
        If ConditionMet Then
            If .CFNotSet_A11I596C2 Then
                .CF_A11I596C2 = CustomCondition("A11I596C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I596C2 = False
            End If
            ConditionMet = Not .CF_A11I596C2
        End If
        If ConditionMet Then
            If .CFNotSet_A11I596C3 Then
                .CF_A11I596C3 = CustomCondition("A11I596C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I596C3 = False
            End If
            ConditionMet = Not .CF_A11I596C3
        End If
        If ConditionMet Then
            If .CFNotSet_A11I596C4 Then
                .CF_A11I596C4 = CustomCondition("A11I596C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I596C4 = False
            End If
            ConditionMet = Not .CF_A11I596C4
        End If
        If ConditionMet Then
            OUT_KeepThisEntry = False
            Call AddHistoryLogEntryFilterRule(55658, OUT_KeepThisEntry, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.AssemblyInstruction)
        End If
        ' Here the 39 branch tests the QV2 sidelite style and the other branch tests the QV4 door
        ' slab style. The rule still fires when the tested answer is neither "Dynastie Moulding
        ' Pattern" nor "Executive Panel".
        If (.iPType = 39 AndAlso .QV2_SidelitePanel_SteelSideliteStyleAnswer <> "Dynastie Moulding Pattern" AndAlso .QV2_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel") OrElse (.iPType <> 39 AndAlso .QV4_DoorPanel_SteelSlabStyleAnswer <> "Dynastie Moulding Pattern" AndAlso .QV4_DoorPanel_SteelSlabStyleAnswer <> "Executive Panel") Then
            OUT_KeepThisEntry = False
            Call AddHistoryLogEntryFilterRule(73331, OUT_KeepThisEntry, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.AssemblyInstruction)
        End If
        End With
        Return OUT_KeepThisEntry
    End Function

    ''' <summary>
    ''' Same four-condition exclusion as Case611, but the style rule branches on iBasePType instead
    ''' of iPType.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case607(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim OUT_KeepThisEntry As Boolean = True
        Dim ConditionMet As Boolean
        With New WindowInfo_WNAIE607(SourceWindow)
        If .CFNotSet_A11I596C1 Then
            .CF_A11I596C1 = CustomCondition("A11I596C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            .CFNotSet_A11I596C1 = False
        End If
        ConditionMet = Not .CF_A11I596C1
        If ConditionMet Then
            If .CFNotSet_A11I596C2 Then
                .CF_A11I596C2 = CustomCondition("A11I596C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I596C2 = False
            End If
            ConditionMet = Not .CF_A11I596C2
        End If
        If ConditionMet Then
            If .CFNotSet_A11I596C3 Then
                .CF_A11I596C3 = CustomCondition("A11I596C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I596C3 = False
            End If
            ConditionMet = Not .CF_A11I596C3
        End If
        If ConditionMet Then
            If .CFNotSet_A11I596C4 Then
                .CF_A11I596C4 = CustomCondition("A11I596C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I596C4 = False
            End If
            ConditionMet = Not .CF_A11I596C4
        End If
        If ConditionMet Then
            OUT_KeepThisEntry = False
            Call AddHistoryLogEntryFilterRule(55681, OUT_KeepThisEntry, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.AssemblyInstruction)
        End If
        ' With iBasePType 39 and sidelite style "Dynastie Moulding Pattern", neither clause holds,
        ' so the entry is kept. With iBasePType 5 and an empty slab style, the first clause holds
        ' and the entry is excluded.
        If (.iBasePType <> 39 AndAlso .QV2_DoorPanel_SteelSlabStyleAnswer <> "Executive Panel" AndAlso .QV2_DoorPanel_SteelSlabStyleAnswer <> "Dynastie Moulding Pattern") OrElse (.iBasePType = 39 AndAlso .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Dynastie Moulding Pattern" AndAlso .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel") Then
            OUT_KeepThisEntry = False
            Call AddHistoryLogEntryFilterRule(73351, OUT_KeepThisEntry, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.AssemblyInstruction)
        End If
        End With
        Return OUT_KeepThisEntry
    End Function

    ''' <summary>
    ''' Logic identical to Case607, including the iBasePType branch, with its own wrapper and rule
    ''' numbers.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case228(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim OUT_KeepThisEntry As Boolean = True
        Dim ConditionMet As Boolean
        With New WindowInfo_WNAIE228(SourceWindow)
        If .CFNotSet_A11I596C1 Then
            .CF_A11I596C1 = CustomCondition("A11I596C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            .CFNotSet_A11I596C1 = False
        End If
        ConditionMet = Not .CF_A11I596C1
        If ConditionMet Then
            If .CFNotSet_A11I596C2 Then
                .CF_A11I596C2 = CustomCondition("A11I596C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I596C2 = False
            End If
            ConditionMet = Not .CF_A11I596C2
        End If
        If ConditionMet Then
            If .CFNotSet_A11I596C3 Then
                .CF_A11I596C3 = CustomCondition("A11I596C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I596C3 = False
            End If
            ConditionMet = Not .CF_A11I596C3
        End If
        If ConditionMet Then
            If .CFNotSet_A11I596C4 Then
                .CF_A11I596C4 = CustomCondition("A11I596C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I596C4 = False
            End If
            ConditionMet = Not .CF_A11I596C4
        End If
        If ConditionMet Then
            OUT_KeepThisEntry = False
            Call AddHistoryLogEntryFilterRule(55685, OUT_KeepThisEntry, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.AssemblyInstruction)
        End If
        ' An answer that matches either listed style, in any branch, leaves the result as set by
        ' the first rule.
        If (.iBasePType <> 39 AndAlso .QV2_DoorPanel_SteelSlabStyleAnswer <> "Executive Panel" AndAlso .QV2_DoorPanel_SteelSlabStyleAnswer <> "Dynastie Moulding Pattern") OrElse (.iBasePType = 39 AndAlso .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Dynastie Moulding Pattern" AndAlso .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel") Then
            OUT_KeepThisEntry = False
            Call AddHistoryLogEntryFilterRule(73350, OUT_KeepThisEntry, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.AssemblyInstruction)
        End If
        End With
        Return OUT_KeepThisEntry
    End Function

    ''' <summary>
    ''' Logic identical to Case611 (branching on iPType), with its own wrapper and rule numbers.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case238(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim OUT_KeepThisEntry As Boolean = True
        Dim ConditionMet As Boolean
        With New WindowInfo_WNAIE238(SourceWindow)
        If .CFNotSet_A11I596C1 Then
            .CF_A11I596C1 = CustomCondition("A11I596C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            .CFNotSet_A11I596C1 = False
        End If
        ConditionMet = Not .CF_A11I596C1
        If ConditionMet Then
            If .CFNotSet_A11I596C2 Then
                .CF_A11I596C2 = CustomCondition("A11I596C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I596C2 = False
            End If
            ConditionMet = Not .CF_A11I596C2
        End If
        If ConditionMet Then
            If .CFNotSet_A11I596C3 Then
                .CF_A11I596C3 = CustomCondition("A11I596C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I596C3 = False
            End If
            ConditionMet = Not .CF_A11I596C3
        End If
        If ConditionMet Then
            If .CFNotSet_A11I596C4 Then
                .CF_A11I596C4 = CustomCondition("A11I596C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I596C4 = False
            End If
            ConditionMet = Not .CF_A11I596C4
        End If
        If ConditionMet Then
            OUT_KeepThisEntry = False
            Call AddHistoryLogEntryFilterRule(55662, OUT_KeepThisEntry, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.AssemblyInstruction)
        End If
        ' In both clauses the order of the two string tests does not affect the outcome; only
        ' iPType and the selected answer matter.
        If (.iPType <> 39 AndAlso .QV2_DoorPanel_SteelSlabStyleAnswer <> "Executive Panel" AndAlso .QV2_DoorPanel_SteelSlabStyleAnswer <> "Dynastie Moulding Pattern") OrElse (.iPType = 39 AndAlso .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel" AndAlso .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Dynastie Moulding Pattern") Then
            OUT_KeepThisEntry = False
            Call AddHistoryLogEntryFilterRule(73332, OUT_KeepThisEntry, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.AssemblyInstruction)
        End If
        End With
        Return OUT_KeepThisEntry
    End Function

    ''' <summary>
    ''' A single rule: the entry is excluded when A11I596C2, C3 and C4 are all false. Unlike the
    ''' other multi-condition cases, C1 is not consulted here, and there is no style rule.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case612(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim OUT_KeepThisEntry As Boolean = True
        Dim ConditionMet As Boolean
        With New WindowInfo_WNAIE612(SourceWindow)
        If .CFNotSet_A11I596C2 Then
            .CF_A11I596C2 = CustomCondition("A11I596C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            .CFNotSet_A11I596C2 = False
        End If
        ' The chain starts at C2, so ConditionMet is first set from C2 alone. C3 and C4 are
        ' evaluated only while no earlier condition was true.
        ConditionMet = Not .CF_A11I596C2
        If ConditionMet Then
            If .CFNotSet_A11I596C3 Then
                .CF_A11I596C3 = CustomCondition("A11I596C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I596C3 = False
            End If
            ConditionMet = Not .CF_A11I596C3
        End If
        If ConditionMet Then
            If .CFNotSet_A11I596C4 Then
                .CF_A11I596C4 = CustomCondition("A11I596C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I596C4 = False
            End If
            ConditionMet = Not .CF_A11I596C4
        End If
        ' For example, C2 false, C3 false and C4 false gives ConditionMet True, so the entry is
        ' excluded. If C3 is true, C4 is skipped and the entry is kept.
        If ConditionMet Then
            OUT_KeepThisEntry = False
            Call AddHistoryLogEntryFilterRule(55665, OUT_KeepThisEntry, AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.AssemblyInstruction)
        End If
        End With
        ' Returns False only when the three-condition rule fired.
        Return OUT_KeepThisEntry
    End Function

#End Region
End Class
