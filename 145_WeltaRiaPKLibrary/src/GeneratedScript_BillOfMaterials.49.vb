Option Strict Off
Imports WeltaRia.PKLibrary.NonCS_BillOfMaterials

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "GeneratedCS Filtering"
#End Region


#Region "CS Case Methods"
    ''' <summary>
    ''' Contains the CS package instructions for WNAIE480
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case480(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        ' True means the instruction is kept in the bill of materials, and False means it is
        ' filtered out. The instruction is kept unless a rule below clears this flag.
        Dim FilterFlag As Boolean = True
        'Local variable declarations can safely be set here; however any reassignment of variables that occurs
        'later perform the reassignment in the appropriate spot so as not to disturb the flow of execution. Variables
        'that can be modified outside of the instruction flow have been duplicated as local variables and renamed
        '______W; e.g. 'local variable declarations are no-ops at this point in the code; therefore the duplicated
        'variables have no effect on the execution of the filtering instructions.

        Dim SourceWindow_W As WeltaRia.AWindow = SourceWindow
        ' The WindowInfo is built anew for each call and lives only inside this With block. Any
        ' cached custom-condition result therefore never carries over to another instruction or
        ' window.
        With New WindowInfo_WNAIE480(SourceWindow_W)
            ' VB gives AndAlso higher precedence than OrElse, so this reads as a list of AND
            ' groups joined by OR. Any single group filters the instruction. Patio doors are
            ' judged only on the sidelite moulding and glass answers, and every other product type
            ' only on the door panel answers. The answer strings are compared exactly, including
            ' case, so "No glass moulding" and "No Glass Moulding" are two different values. Keep
            ' each spelling paired with the question it belongs to.
            If .iPType = ProductTypes.Patio_Door AndAlso .QV2_SidelitePanel_SideliteGlassMouldingAnswer = "Unanswered" OrElse .iPType = ProductTypes.Patio_Door AndAlso .QV2_SidelitePanel_SideliteGlassMouldingAnswer = "No glass moulding" OrElse .iPType <> ProductTypes.Patio_Door AndAlso .QV4_DoorPanel_GlassMouldingAnswer = "Unanswered" OrElse .iPType <> ProductTypes.Patio_Door AndAlso .QV4_DoorPanel_GlassMouldingAnswer = "No Glass Moulding" OrElse .iPType <> ProductTypes.Patio_Door AndAlso .QV5_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse .iPType = ProductTypes.Patio_Door AndAlso .QV6_SidelitePanel_SideliteGlassFamilyAnswer = "Bore No Glass" OrElse .iPType <> ProductTypes.Patio_Door AndAlso .QV5_DoorPanel_DoorGlassFamilyAnswer = "No Glass" AndAlso .QV4_DoorPanel_GlassMouldingAnswer = "Unanswered" OrElse .iPType <> ProductTypes.Patio_Door AndAlso .QV5_DoorPanel_DoorGlassFamilyAnswer = "No Glass" AndAlso .QV4_DoorPanel_GlassMouldingAnswer = "No Glass Moulding" OrElse .iPType = ProductTypes.Patio_Door AndAlso .QV6_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass" AndAlso .QV2_SidelitePanel_SideliteGlassMouldingAnswer = "Unanswered" OrElse .iPType = ProductTypes.Patio_Door AndAlso .QV6_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass" AndAlso .QV2_SidelitePanel_SideliteGlassMouldingAnswer = "No glass moulding" Then
                FilterFlag = False
                AddHistoryLogEntryFilterRule(55817, CStr(FilterFlag), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterProduct, BomHistoryTargets.Instruction)
            End If
        End With

        ' If no rule fired, this returns True and no history entry is written for this
        ' instruction.
        Return FilterFlag
    End Function
    ''' <summary>
    ''' Contains the CS package instructions for WNAIE872
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case872(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim FilterFlag As Boolean = True
        'Local variable declarations can safely be set here; however any reassignment of variables that occurs
        'later perform the reassignment in the appropriate spot so as not to disturb the flow of execution. Variables
        'that can be modified outside of the instruction flow have been duplicated as local variables and renamed
        '______W; e.g. 'local variable declarations are no-ops at this point in the code; therefore the duplicated
        'variables have no effect on the execution of the filtering instructions.

        Dim SourceWindow_W As WeltaRia.AWindow = SourceWindow
        With New WindowInfo_WNAIE872(SourceWindow_W)
            ' Only series 1 and 18 keep this instruction. Every other series ID filters it.
            If .iSeriesID <> 18 AndAlso .iSeriesID <> 1 Then
                FilterFlag = False
                AddHistoryLogEntryFilterRule(70253, CStr(FilterFlag), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterProduct, BomHistoryTargets.Instruction)
            End If
        End With

        ' Series 1 or 18 returns True with no history entry.
        Return FilterFlag
    End Function
    ''' <summary>
    ''' Contains the CS package instructions for WNAIE470
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case470(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim FilterFlag As Boolean = True
        'Local variable declarations can safely be set here; however any reassignment of variables that occurs
        'later perform the reassignment in the appropriate spot so as not to disturb the flow of execution. Variables
        'that can be modified outside of the instruction flow have been duplicated as local variables and renamed
        '______W; e.g. 'local variable declarations are no-ops at this point in the code; therefore the duplicated
        'variables have no effect on the execution of the filtering instructions.

        Dim SourceWindow_W As WeltaRia.AWindow = SourceWindow
        Dim Condition As Boolean
        With New WindowInfo_WNAIE470(SourceWindow_W)
            ' This always fires, so the instruction starts out filtered and the later rules can
            ' include it again. The last assignment to FilterFlag wins, so these steps must stay
            ' in this order. Moving the include rule after the interior-row rule would let it
            ' override that filter.
            If True Then
                FilterFlag = False
                AddHistoryLogEntryFilterRule(28337, CStr(FilterFlag), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterProduct, BomHistoryTargets.Instruction)
            End If
            ' A match here re-includes the instruction that was filtered unconditionally above.
            ' Any other iGPI value leaves it filtered.
            If .iGPI = 5 Then
                FilterFlag = True
                AddHistoryLogEntryFilterRule(28338, CStr(FilterFlag), AssemblyID, InstructionID, -1, -1, BomHistoryActions.IncludeProduct, BomHistoryTargets.Instruction)
            End If
            ' Series and glazing are tested before the custom condition, so the cost of the custom
            ' condition is only paid when both match.
            Condition = .iSeriesID = 1 AndAlso .QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"
            If Condition Then
                ' The custom condition is evaluated at most once per WindowInfo instance. The
                ' NotSet flag is cleared after the first call, so the series 18 branch reuses the
                ' cached result instead of calling CustomCondition again. If the flag is not
                ' cleared, the check runs again on every branch.
                If .CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    ' SourceWindow and SourceWindow_W refer to the same window, so the custom
                    ' condition sees the window that the series and glazing answers were read
                    ' from.
                    .CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                Condition = .CF_DoesAssemblyNameContainInteriorRow
            End If
            ' This second branch runs only when the series 1 check did not filter. Series 1 and 18
            ' exclude each other, so at most one branch calls the custom condition. A series 1
            ' window whose interior-row check is false falls through here and fails the series 18
            ' test.
            If Not Condition Then
                Condition = .iSeriesID = 18 AndAlso .QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"
                If Condition Then
                    If .CFNotSet_DoesAssemblyNameContainInteriorRow Then
                        .CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_DoesAssemblyNameContainInteriorRow = False
                    End If
                    Condition = .CF_DoesAssemblyNameContainInteriorRow
                End If
            End If
            ' This rule comes last, so it overrides the grille-based include above. Example: iGPI
            ' = 5, series 1, glazing "Thermo Exterior & Interior" and an interior row in the
            ' assembly name. That window logs filter, then include, then filter, and returns
            ' False.
            If Condition Then
                FilterFlag = False
                AddHistoryLogEntryFilterRule(86200, CStr(FilterFlag), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterProduct, BomHistoryTargets.Instruction)
            End If
        End With

        ' The returned value always matches the action of the last history entry written, because
        ' at least one entry is always logged.
        Return FilterFlag
    End Function
    ''' <summary>
    ''' Contains the CS package instructions for WNAIE251
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case251(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim FilterFlag As Boolean = True
        'Local variable declarations can safely be set here; however any reassignment of variables that occurs
        'later perform the reassignment in the appropriate spot so as not to disturb the flow of execution. Variables
        'that can be modified outside of the instruction flow have been duplicated as local variables and renamed
        '______W; e.g. 'local variable declarations are no-ops at this point in the code; therefore the duplicated
        'variables have no effect on the execution of the filtering instructions.

        Dim SourceWindow_W As WeltaRia.AWindow = SourceWindow
        Dim SourceGrilleApp_W As WeltaRia.AGrilleApp = Nothing
        ' The grille app is read once here and wrapped before the window rules run. Every grille
        ' rule in this method reads this same GrilleInfo instance.
        SourceGrilleApp_W = SourceWindow_W.Grilleapp
        Dim GrilleInfo As New GrilleAppInfo_WNAIE251(SourceGrilleApp_W)
        Dim Condition As Boolean
            With New WindowInfo_WNAIE251(SourceWindow_W)
                ' The unconditional filter makes exclusion the default. From here on, the
                ' instruction is only kept if its grille passes the next rule and the interior-row
                ' rule does not fire.
                If True Then
                    FilterFlag = False
                    AddHistoryLogEntryFilterRule(24393, CStr(FilterFlag), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterProduct, BomHistoryTargets.Instruction)
                End If
                ' An iGAI of 0 or 10 leaves the instruction filtered. Any other value includes it,
                ' unless the interior-row rule below filters it again. Example: iGAI = 3 with
                ' series 18 and a different glazing answer gives one filter entry and one include
                ' entry, and returns True.
                If GrilleInfo.iGAI <> 0 AndAlso GrilleInfo.iGAI <> 10 Then
                    FilterFlag = True
                    AddHistoryLogEntryFilterRule(24396, CStr(FilterFlag), AssemblyID, InstructionID, -1, -1, BomHistoryActions.IncludeProduct, BomHistoryTargets.Instruction)
                End If
                Condition = .iSeriesID = 1 AndAlso .QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"
                If Condition Then
                    If .CFNotSet_DoesAssemblyNameContainInteriorRow Then
                        .CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_DoesAssemblyNameContainInteriorRow = False
                    End If
                    Condition = .CF_DoesAssemblyNameContainInteriorRow
                End If
                If Not Condition Then
                    Condition = .iSeriesID = 18 AndAlso .QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"
                    If Condition Then
                        If .CFNotSet_DoesAssemblyNameContainInteriorRow Then
                            .CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                            .CFNotSet_DoesAssemblyNameContainInteriorRow = False
                        End If
                        Condition = .CF_DoesAssemblyNameContainInteriorRow
                    End If
                End If
                ' This must stay after the grille include, because it has to be able to undo that
                ' include.
                If Condition Then
                    FilterFlag = False
                    AddHistoryLogEntryFilterRule(86199, CStr(FilterFlag), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterProduct, BomHistoryTargets.Instruction)
                End If
            End With

        ' A window with iGAI 0 or 10 and no interior-row match returns False with only the
        ' unconditional filter entry logged.
        Return FilterFlag
    End Function
    ''' <summary>
    ''' Contains the CS package instructions for WNAIE256
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case256(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim FilterFlag As Boolean = True
        'Local variable declarations can safely be set here; however any reassignment of variables that occurs
        'later perform the reassignment in the appropriate spot so as not to disturb the flow of execution. Variables
        'that can be modified outside of the instruction flow have been duplicated as local variables and renamed
        '______W; e.g. 'local variable declarations are no-ops at this point in the code; therefore the duplicated
        'variables have no effect on the execution of the filtering instructions.

        Dim SourceWindow_W As WeltaRia.AWindow = SourceWindow
        Dim SourceGrilleApp_W As WeltaRia.AGrilleApp = Nothing
        SourceGrilleApp_W = SourceWindow_W.Grilleapp
        Dim GrilleInfo As New GrilleAppInfo_WNAIE256(SourceGrilleApp_W)
        Dim Condition As Boolean
            With New WindowInfo_WNAIE256(SourceWindow_W)
                ' This has the same default-filter pattern as Case251. The grille include must
                ' follow it, and the interior-row filter must come last.
                If True Then
                    FilterFlag = False
                    AddHistoryLogEntryFilterRule(24397, CStr(FilterFlag), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterProduct, BomHistoryTargets.Instruction)
                End If
                ' iGAI 0 and 10 are the two values that keep the default filter in place.
                If GrilleInfo.iGAI <> 0 AndAlso GrilleInfo.iGAI <> 10 Then
                    FilterFlag = True
                    AddHistoryLogEntryFilterRule(24399, CStr(FilterFlag), AssemblyID, InstructionID, -1, -1, BomHistoryActions.IncludeProduct, BomHistoryTargets.Instruction)
                End If
                Condition = .iSeriesID = 1 AndAlso .QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"
                If Condition Then
                    If .CFNotSet_DoesAssemblyNameContainInteriorRow Then
                        .CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_DoesAssemblyNameContainInteriorRow = False
                    End If
                    Condition = .CF_DoesAssemblyNameContainInteriorRow
                End If
                If Not Condition Then
                    Condition = .iSeriesID = 18 AndAlso .QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"
                    If Condition Then
                        If .CFNotSet_DoesAssemblyNameContainInteriorRow Then
                            .CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                            .CFNotSet_DoesAssemblyNameContainInteriorRow = False
                        End If
                        Condition = .CF_DoesAssemblyNameContainInteriorRow
                    End If
                End If
                ' This comes last so that it takes precedence over the grille include.
                If Condition Then
                    FilterFlag = False
                    AddHistoryLogEntryFilterRule(86206, CStr(FilterFlag), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterProduct, BomHistoryTargets.Instruction)
                End If
            End With

        Return FilterFlag
    End Function
    ''' <summary>
    ''' Contains the CS package instructions for WNAIE590
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case590(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim FilterFlag As Boolean = True
        'Local variable declarations can safely be set here; however any reassignment of variables that occurs
        'later perform the reassignment in the appropriate spot so as not to disturb the flow of execution. Variables
        'that can be modified outside of the instruction flow have been duplicated as local variables and renamed
        '______W; e.g. 'local variable declarations are no-ops at this point in the code; therefore the duplicated
        'variables have no effect on the execution of the filtering instructions.

        Dim SourceWindow_W As WeltaRia.AWindow = SourceWindow
        Dim SourceGrilleApp_W As WeltaRia.AGrilleApp = Nothing
        SourceGrilleApp_W = SourceWindow_W.Grilleapp
        Dim GrilleInfo As New GrilleAppInfo_WNAIE590(SourceGrilleApp_W)
        Dim Condition As Boolean
            With New WindowInfo_WNAIE590(SourceWindow_W)
                ' This reaches the same keep-or-filter result as the default-filter cases, but it
                ' is stated the other way round. The instruction stays included and is only
                ' filtered when iGAI is 0 or 10. As a result, a window with another iGAI writes no
                ' history entry unless the interior-row rule fires.
                If GrilleInfo.iGAI = 0 OrElse GrilleInfo.iGAI = 10 Then
                    FilterFlag = False
                    AddHistoryLogEntryFilterRule(48268, CStr(FilterFlag), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterProduct, BomHistoryTargets.Instruction)
                End If
                Condition = .iSeriesID = 1 AndAlso .QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"
                If Condition Then
                    If .CFNotSet_DoesAssemblyNameContainInteriorRow Then
                        .CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_DoesAssemblyNameContainInteriorRow = False
                    End If
                    Condition = .CF_DoesAssemblyNameContainInteriorRow
                End If
                If Not Condition Then
                    Condition = .iSeriesID = 18 AndAlso .QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"
                    If Condition Then
                        If .CFNotSet_DoesAssemblyNameContainInteriorRow Then
                            .CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                            .CFNotSet_DoesAssemblyNameContainInteriorRow = False
                        End If
                        Condition = .CF_DoesAssemblyNameContainInteriorRow
                    End If
                End If
                ' The interior-row filter applies regardless of the grille result. A window
                ' filtered above may log a second filter entry here.
                If Condition Then
                    FilterFlag = False
                    AddHistoryLogEntryFilterRule(86201, CStr(FilterFlag), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterProduct, BomHistoryTargets.Instruction)
                End If
            End With

        ' This returns True only when iGAI is neither 0 nor 10 and the interior-row rule did not
        ' fire.
        Return FilterFlag
    End Function
    ''' <summary>
    ''' Contains the CS package instructions for WNAIE253
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case253(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim FilterFlag As Boolean = True
        'Local variable declarations can safely be set here; however any reassignment of variables that occurs
        'later perform the reassignment in the appropriate spot so as not to disturb the flow of execution. Variables
        'that can be modified outside of the instruction flow have been duplicated as local variables and renamed
        '______W; e.g. 'local variable declarations are no-ops at this point in the code; therefore the duplicated
        'variables have no effect on the execution of the filtering instructions.

        Dim SourceWindow_W As WeltaRia.AWindow = SourceWindow
        Dim SourceGrilleApp_W As WeltaRia.AGrilleApp = Nothing
        SourceGrilleApp_W = SourceWindow_W.Grilleapp
        Dim GrilleInfo As New GrilleAppInfo_WNAIE253(SourceGrilleApp_W)
        Dim Condition As Boolean
            With New WindowInfo_WNAIE253(SourceWindow_W)
                ' Same default-filter ordering as Case251. The grille include must come before the
                ' interior-row filter.
                If True Then
                    FilterFlag = False
                    AddHistoryLogEntryFilterRule(24404, CStr(FilterFlag), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterProduct, BomHistoryTargets.Instruction)
                End If
                ' iGAI 0 or 10 keeps the instruction filtered.
                If GrilleInfo.iGAI <> 0 AndAlso GrilleInfo.iGAI <> 10 Then
                    FilterFlag = True
                    AddHistoryLogEntryFilterRule(24407, CStr(FilterFlag), AssemblyID, InstructionID, -1, -1, BomHistoryActions.IncludeProduct, BomHistoryTargets.Instruction)
                End If
                Condition = .iSeriesID = 1 AndAlso .QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"
                If Condition Then
                    If .CFNotSet_DoesAssemblyNameContainInteriorRow Then
                        .CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_DoesAssemblyNameContainInteriorRow = False
                    End If
                    Condition = .CF_DoesAssemblyNameContainInteriorRow
                End If
                If Not Condition Then
                    Condition = .iSeriesID = 18 AndAlso .QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"
                    If Condition Then
                        If .CFNotSet_DoesAssemblyNameContainInteriorRow Then
                            .CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                            .CFNotSet_DoesAssemblyNameContainInteriorRow = False
                        End If
                        Condition = .CF_DoesAssemblyNameContainInteriorRow
                    End If
                End If
                ' As the final rule, this overrides any grille include above it.
                If Condition Then
                    FilterFlag = False
                    AddHistoryLogEntryFilterRule(86190, CStr(FilterFlag), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterProduct, BomHistoryTargets.Instruction)
                End If
            End With

        Return FilterFlag
    End Function
    ''' <summary>
    ''' Contains the CS package instructions for WNAIE868
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case868(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim FilterFlag As Boolean = True
        'Local variable declarations can safely be set here; however any reassignment of variables that occurs
        'later perform the reassignment in the appropriate spot so as not to disturb the flow of execution. Variables
        'that can be modified outside of the instruction flow have been duplicated as local variables and renamed
        '______W; e.g. 'local variable declarations are no-ops at this point in the code; therefore the duplicated
        'variables have no effect on the execution of the filtering instructions.

        Dim SourceWindow_W As WeltaRia.AWindow = SourceWindow
        Dim SourceGrilleApp_W As WeltaRia.AGrilleApp = Nothing
        SourceGrilleApp_W = SourceWindow_W.Grilleapp
        Dim GrilleInfo As New GrilleAppInfo_WNAIE868(SourceGrilleApp_W)
        Dim Condition As Boolean
            With New WindowInfo_WNAIE868(SourceWindow_W)
                ' Same inverted form as Case590. The instruction stays included unless iGAI is 0
                ' or 10, and a passing grille logs nothing.
                If GrilleInfo.iGAI = 0 OrElse GrilleInfo.iGAI = 10 Then
                    FilterFlag = False
                    AddHistoryLogEntryFilterRule(70255, CStr(FilterFlag), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterProduct, BomHistoryTargets.Instruction)
                End If
                Condition = .iSeriesID = 1 AndAlso .QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"
                If Condition Then
                    If .CFNotSet_DoesAssemblyNameContainInteriorRow Then
                        .CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_DoesAssemblyNameContainInteriorRow = False
                    End If
                    Condition = .CF_DoesAssemblyNameContainInteriorRow
                End If
                If Not Condition Then
                    Condition = .iSeriesID = 18 AndAlso .QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"
                    If Condition Then
                        If .CFNotSet_DoesAssemblyNameContainInteriorRow Then
                            .CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                            .CFNotSet_DoesAssemblyNameContainInteriorRow = False
                        End If
                        Condition = .CF_DoesAssemblyNameContainInteriorRow
                    End If
                End If
                ' This can add a second filter entry after the grille rule has already filtered.
                If Condition Then
                    FilterFlag = False
                    AddHistoryLogEntryFilterRule(86202, CStr(FilterFlag), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterProduct, BomHistoryTargets.Instruction)
                End If
            End With

        Return FilterFlag
    End Function
    ''' <summary>
    ''' Contains the CS package instructions for WNAIE252
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case252(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim FilterFlag As Boolean = True
        'Local variable declarations can safely be set here; however any reassignment of variables that occurs
        'later perform the reassignment in the appropriate spot so as not to disturb the flow of execution. Variables
        'that can be modified outside of the instruction flow have been duplicated as local variables and renamed
        '______W; e.g. 'local variable declarations are no-ops at this point in the code; therefore the duplicated
        'variables have no effect on the execution of the filtering instructions.

        Dim SourceWindow_W As WeltaRia.AWindow = SourceWindow
        Dim SourceGrilleApp_W As WeltaRia.AGrilleApp = Nothing
        SourceGrilleApp_W = SourceWindow_W.Grilleapp
        Dim GrilleInfo As New GrilleAppInfo_WNAIE252(SourceGrilleApp_W)
        Dim Condition As Boolean
            With New WindowInfo_WNAIE252(SourceWindow_W)
                ' Same default-filter ordering as Case251. The steps must stay in this order for
                ' the last-assignment-wins result to hold.
                If True Then
                    FilterFlag = False
                    AddHistoryLogEntryFilterRule(24410, CStr(FilterFlag), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterProduct, BomHistoryTargets.Instruction)
                End If
                ' Any iGAI other than 0 or 10 re-includes the instruction.
                If GrilleInfo.iGAI <> 0 AndAlso GrilleInfo.iGAI <> 10 Then
                    FilterFlag = True
                    AddHistoryLogEntryFilterRule(24413, CStr(FilterFlag), AssemblyID, InstructionID, -1, -1, BomHistoryActions.IncludeProduct, BomHistoryTargets.Instruction)
                End If
                Condition = .iSeriesID = 1 AndAlso .QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"
                If Condition Then
                    If .CFNotSet_DoesAssemblyNameContainInteriorRow Then
                        .CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_DoesAssemblyNameContainInteriorRow = False
                    End If
                    Condition = .CF_DoesAssemblyNameContainInteriorRow
                End If
                If Not Condition Then
                    Condition = .iSeriesID = 18 AndAlso .QV2_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"
                    If Condition Then
                        If .CFNotSet_DoesAssemblyNameContainInteriorRow Then
                            .CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                            .CFNotSet_DoesAssemblyNameContainInteriorRow = False
                        End If
                        Condition = .CF_DoesAssemblyNameContainInteriorRow
                    End If
                End If
                ' This is last, so an interior-row match filters the instruction even after the
                ' grille include.
                If Condition Then
                    FilterFlag = False
                    AddHistoryLogEntryFilterRule(86191, CStr(FilterFlag), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterProduct, BomHistoryTargets.Instruction)
                End If
            End With

        Return FilterFlag
    End Function
#End Region

End Class
