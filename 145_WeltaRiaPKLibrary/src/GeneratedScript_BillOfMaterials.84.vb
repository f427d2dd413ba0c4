' Decides, for one window, assembly and instruction, whether an assembly instruction passes a set
' of custom filter rules for a window bill of materials. Each method wraps the window in its own
' case-specific info object. It calls CustomCondition for a named condition only when that
' object's not-set flag is raised, then stores the result and clears the flag. Every method starts
' from True and drops to False when its test fails, logging the outcome through
' AddHistoryLogEntryFilterRule under a fixed rule number against the instruction.
Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials
    #Region "Custom Window Bill Of Materials"
    Private Function CSAssemblyInstructionFiltering_Case495(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
        Dim IsExcluded  As Boolean = true
        'A11I517C3 (A C P f/float) or A11I517C4 (A C P f/tilt)
        'If A11I517C3 (A C P f/float) or A11I517C4 (A C P f/tilt) - exclude
        Dim V12209285Info_WNAIE495 As New WindowInfo_WNAIE495(SourceWindow)
        If V12209285Info_WNAIE495.CFNotSet_A11I517C3 Then
            V12209285Info_WNAIE495.CF_A11I517C3 = Me.CustomCondition("A11I517C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            V12209285Info_WNAIE495.CFNotSet_A11I517C3 = False
        End If
        ' A11I517C4 is evaluated only when A11I517C3 is false, so CustomCondition runs at most
        ' once per condition and is skipped for the second one once the first has already decided
        ' the result.
        If Not V12209285Info_WNAIE495.CF_A11I517C3 Then
            If V12209285Info_WNAIE495.CFNotSet_A11I517C4 Then
                V12209285Info_WNAIE495.CF_A11I517C4 = Me.CustomCondition("A11I517C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                V12209285Info_WNAIE495.CFNotSet_A11I517C4 = False
            End If
        End If
        ' The result is True when either condition holds; only when both are false does it become
        ' False and get logged under rule 79989.
        If Not V12209285Info_WNAIE495.CF_A11I517C3 AndAlso Not V12209285Info_WNAIE495.CF_A11I517C4 Then
            IsExcluded = False
            AddHistoryLogEntryFilterRule(79989, IsExcluded, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludeFilterRule, BomHistoryTargets.Instruction)
        End If
        Return IsExcluded
    End Function

	Private Function CSAssemblyInstructionFiltering_Case500(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
        Dim IsExcluded  As Boolean = true
        'A11I517C4 (A C P f/tilt)
        'If A11I517C4 (A C P f/tilt) - exclude
        Dim V12209285Info_WNAIE500 As New WindowInfo_WNAIE500(SourceWindow)
        If V12209285Info_WNAIE500.CFNotSet_A11I517C4 Then
            V12209285Info_WNAIE500.CF_A11I517C4 = Me.CustomCondition("A11I517C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            V12209285Info_WNAIE500.CFNotSet_A11I517C4 = False
        End If
        ' A false A11I517C4 turns the result False and logs rule 79990; a true condition leaves
        ' the initial True with no log entry.
        If Not V12209285Info_WNAIE500.CF_A11I517C4 Then
            IsExcluded = False
            AddHistoryLogEntryFilterRule(79990, IsExcluded, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludeFilterRule, BomHistoryTargets.Instruction)
        End If
        Return IsExcluded
    End Function

    Private Function CSAssemblyInstructionFiltering_Case974(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
        Dim IsExcluded  As Boolean = true
        'ICAP500
        'If Is Capped 500 - exclude
        Dim V12209285Info_WNAIE974 As New WindowInfo_WNAIE974(SourceWindow)
        If V12209285Info_WNAIE974.CFNotSet_ICAP500 Then
            V12209285Info_WNAIE974.CF_ICAP500 = Me.CustomCondition("ICAP500", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            V12209285Info_WNAIE974.CFNotSet_ICAP500 = False
        End If
        ' A false ICAP500 turns the result False and logs rule 73887; otherwise True is returned
        ' without logging.
        If Not V12209285Info_WNAIE974.CF_ICAP500 Then
            IsExcluded = False
            AddHistoryLogEntryFilterRule(73887, IsExcluded, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludeFilterRule, BomHistoryTargets.Instruction)
        End If
        Return IsExcluded
    End Function

    Private Function CSAssemblyInstructionFiltering_Case496(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
        Dim IsExcluded  As Boolean = true
        'A11I517C4 (A C P f/tilt)
        'Exclude
        Dim V12209285Info_WNAIE496 As New WindowInfo_WNAIE496(SourceWindow)
        If V12209285Info_WNAIE496.CFNotSet_A11I517C4 Then
            V12209285Info_WNAIE496.CF_A11I517C4 = Me.CustomCondition("A11I517C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            V12209285Info_WNAIE496.CFNotSet_A11I517C4 = False
        End If
        ' Same test as the tilt-only case above, but logged under rule 79991.
        If Not V12209285Info_WNAIE496.CF_A11I517C4 Then
            IsExcluded = False
            AddHistoryLogEntryFilterRule(79991, IsExcluded, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludeFilterRule, BomHistoryTargets.Instruction)
        End If
        Return IsExcluded
    End Function

	Private Function CSAssemblyInstructionFiltering_Case659(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
        Dim IsExcluded  As Boolean = true
        'Standard_Assembly
        '(QV2_DoorPanel_Uvaluemetric not equal to '' And QV4_SidelitePanel_SideliteUvaluemetric not equal to '' And QV2_DoorPanel_Uvaluemetric > 0 And QV4_SidelitePanel_SideliteUvaluemetric > 0)

        Dim V12209285Info_WNAIE659 As New WindowInfo_WNAIE659(SourceWindow)
        ' This block always runs, so every call first sets False and logs rule 55894 before the
        ' U-value checks below can raise the result back to True.
        If 1 = 1 Then
            'exclude
            IsExcluded = False
            AddHistoryLogEntryFilterRule(55894, IsExcluded, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludeFilterRule, BomHistoryTargets.Instruction)
        End If
        ' The door U-value is used when iPType is not 39, and it must lie in (0, 9999]. For
        ' example, iPType 5 with a door value of 0 passes this check but fails the next one, so
        ' control falls through to ELSE_0001.
        If Not (V12209285Info_WNAIE659.iPType <> 39 AndAlso (V12209285Info_WNAIE659.QV2_DoorPanel_UvaluemetricFloatValue <= 9999)) Then
            GoTo ELSE_0001
        End If
        If Not (V12209285Info_WNAIE659.QV2_DoorPanel_UvaluemetricFloatValue > 0) Then
            GoTo ELSE_0001
        End If
        GoTo THEN_0001

ELSE_0001:
        ' The sidelite U-value is used only when iPType is 39. For example, iPType 39 with a
        ' sidelite value of 1.2 fails the door branch above, passes both checks here and jumps to
        ' THEN_0001. A non-39 type reaching this point goes to ELSE_0002 and returns False.
        If Not (V12209285Info_WNAIE659.iPType = 39 AndAlso (V12209285Info_WNAIE659.QV4_SidelitePanel_SideliteUvaluemetricFloatValue <= 9999)) Then
            GoTo ELSE_0002
        End If
        If Not (V12209285Info_WNAIE659.QV4_SidelitePanel_SideliteUvaluemetricFloatValue > 0) Then
            GoTo ELSE_0002
        End If
        GoTo THEN_0001

ELSE_0002:
        GoTo ENDIF_0001

THEN_0001:
        'include
        IsExcluded = True
        ' On the include path the history holds both rule 55894 and rule 55821, the latter logged
        ' with IncludeFilterRule.
        AddHistoryLogEntryFilterRule(55821, IsExcluded, AssemblyID, InstructionID, -1, -1, BomHistoryActions.IncludeFilterRule, BomHistoryTargets.Instruction)

ENDIF_0001:
        Return IsExcluded
    End Function

    #End Region
	
End Class
