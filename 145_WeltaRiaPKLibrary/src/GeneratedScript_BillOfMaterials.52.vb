' Decides for one window whether a given assembly instruction stays in the bill of materials. Each
' CSAssemblyInstructionFiltering_CaseN function starts from True (keep), wraps the window in its
' matching WindowInfo_WNAIE type and sets the result to False when the window's answers or named
' custom conditions call for exclusion. Every exclusion is recorded through
' AddHistoryLogEntryFilterRule under its own rule number, so one call can write several log
' entries when more than one rule fires. Custom conditions are cached on the wrapper: a CFNotSet_
' flag guards each CustomCondition call and the matching CF_ field keeps its result. For assembly
' IDs 29, 48, 49, 164, 165 and 166, several cases pass the running result and the same wrapper to
' an _R helper, which can only keep it or lower it to False.
#Region " Imports "

Imports ZALDETIA.DataObjects
Imports ZALDETIA.BusinessLayer
Imports ZALDETIA.ProductModel
Imports ZALDETIA.DataConversions
Imports ZALDETIA.Factories
Imports ZALDETIA.Services.BillOfMaterials
Imports System
Imports ZALDETIA.Data
Imports WeltaRia
Imports System.Runtime.InteropServices
Imports services = ZALDETIA.Services
#Const DEBUG_ACCESSORYCOUNTS = True
#End Region

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region " Constants "
#End Region

#Region " WindowInfo_WNAIE28 structure "
#Region "WindowInfo_WNAIE28Structure"
#End Region
#End Region

#Region " WindowInfo_WNAIE428 structure "
#Region "WindowInfo_WNAIE428Structure"
#End Region
#End Region

#Region " WindowInfo_WNAIE442 structure "
#Region "WindowInfo_WNAIE442Structure"
#End Region
#End Region

#Region " WindowInfo_WNAIE543 structure "
#Region "WindowInfo_WNAIE543Structure"
#End Region
#End Region

#Region " WindowInfo_WNAIE648 structure "
#Region "WindowInfo_WNAIE648Structure"
#End Region
#End Region

#Region " WindowInfo_WNAIE654 structure "
#Region "WindowInfo_WNAIE654Structure"
#End Region
#End Region

#Region " WindowInfo_WNAIE703 structure "
#Region "WindowInfo_WNAIE703Structure"
#End Region
#End Region

#Region " WindowInfo_WNAIE721 structure "
#Region "WindowInfo_WNAIE721Structure"
#End Region
#End Region

#Region " WindowInfo_WNAIE722 structure "
#Region "WindowInfo_WNAIE722Structure"
#End Region
#End Region

#Region " WindowInfo_WNAIE723 structure "
#Region "WindowInfo_WNAIE723Structure"
#End Region
#End Region

#Region " WindowInfo_WNAIE724 structure "
#Region "WindowInfo_WNAIE724Structure"
#End Region
#End Region

#Region " WindowInfo_WNAIE726 structure "
#Region "WindowInfo_WNAIE726Structure"
#End Region
#End Region

#Region " Methods "

#Region " Open Assembly Instruction Filtering Case 648 Methods "
#Region " Open Filtering Case 648 Methods "

    ''' <summary>
    ''' Excludes under rule 57574 only when both the AcI532Chngw and AcI532Cwhng conditions are
    ''' False. Otherwise the incoming rc is returned as it came, so a False already set by the
    ''' caller is never turned back to True.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case648_R66014(ByVal SourceWindow As WeltaRia.AWindow _
         , ByVal AssemblyID As Integer _
         , ByVal InstructionID As Integer _
         , ByVal rc As Boolean _
         , ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIE648 _
         ) As Boolean
        ' IF CONTAINS WINDOW.AcI532 Window Change Marker [NOT], Exclude 

        If winProps.CFNotSet_AcI532Chngw Then
            ' Once the flag is cleared, later checks on the same winProps read the stored
            ' CF_AcI532Chngw instead of calling CustomCondition again.
            winProps.CF_AcI532Chngw = Me.CustomCondition("AcI532Chngw", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_AcI532Chngw = False
        End If
        If Not winProps.CF_AcI532Chngw _
            Then
            ' The second marker is evaluated only when the first is False, so CustomCondition is
            ' not called for AcI532Cwhng on windows where AcI532Chngw already holds.
            If winProps.CFNotSet_AcI532Cwhng Then
                winProps.CF_AcI532Cwhng = Me.CustomCondition("AcI532Cwhng", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_AcI532Cwhng = False
            End If
            If Not winProps.CF_AcI532Cwhng _
                Then
                ' rc is assigned only False here, so CStr(rc) always sends "False" to the log,
                ' with -1 in the two further ID slots.
                rc = False
                'Add header level comments to indicate Initial Assembly Instruction (by Area) filtering took place
                AddHistoryLogEntryFilterRule(57574, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludeAssemblyOrInstruction, BomHistoryTargets.AssemblyInstruction)

            End If
        End If
        Return rc
    End Function

#End Region
#End Region

    ''' <summary>
    ''' Runs four rules in turn (11154, 11155, 24876 and 56269), then the AcI532 check of R66015 for
    ''' the six listed assembly IDs. Each rule can only set rc to False and write its own log entry,
    ''' and none resets rc. The instruction is kept only if no rule fires, and a window that breaks
    ''' several rules leaves several entries.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case28(ByVal SourceWindow As WeltaRia.AWindow, _
                                                           ByVal AssemblyID As Integer, _
                                                           ByVal InstructionID As Integer) As Boolean
        Dim rc As Boolean = True
        With SourceWindow

            ' One wrapper serves every rule below. A condition tested by several clauses, such as
            ' A11I519Csl, therefore reaches CustomCondition at most once after its flag is
            ' cleared.
            Dim WindowProperties As New WindowInfo_WNAIE28(SourceWindow)
            ' Rule 11154 applies to assembly 15 only, which is excluded when A11I519Clt is False.
            ' For any other ID, cond stays False and A11I519Clt is never evaluated.
            Dim cond As Boolean = (AssemblyID = 15)
            If cond Then
                If WindowProperties.CFNotSet_A11I519Clt Then
                    WindowProperties.CF_A11I519Clt = Me.CustomCondition("A11I519Clt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WindowProperties.CFNotSet_A11I519Clt = False
                End If
                cond = Not WindowProperties.CF_A11I519Clt
            End If
            If cond Then
                rc = False
                'Add header level comments to indicate Initial Assembly Instruction (by Area) filtering took place
                AddHistoryLogEntryFilterRule(11154, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludeAssemblyOrInstruction, BomHistoryTargets.AssemblyInstruction)
            End If

            ' Rule 11155 is an OR of four clauses for assembly 16. Each clause pairs an A11I517Cn
            ' condition that must hold with a matching Crt condition that must not. Each following
            ' If Not cond block tries the next clause only when the previous one failed, which
            ' gives a short-circuit OR. Example: C1 True with A11I519Crt True fails the first
            ' clause, then C2 True with A11I520Crt False makes cond True and the last two clauses
            ' are skipped.
            cond = (AssemblyID = 16)
            If cond Then
                If WindowProperties.CFNotSet_A11I517C1 Then
                    WindowProperties.CF_A11I517C1 = Me.CustomCondition("A11I517C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WindowProperties.CFNotSet_A11I517C1 = False
                End If
                cond = WindowProperties.CF_A11I517C1
            End If
            If cond Then
                If WindowProperties.CFNotSet_A11I519Crt Then
                    WindowProperties.CF_A11I519Crt = Me.CustomCondition("A11I519Crt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WindowProperties.CFNotSet_A11I519Crt = False
                End If
                cond = Not WindowProperties.CF_A11I519Crt
            End If
            If Not cond Then
                cond = (AssemblyID = 16)
                If cond Then
                    If WindowProperties.CFNotSet_A11I517C2 Then
                        WindowProperties.CF_A11I517C2 = Me.CustomCondition("A11I517C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        WindowProperties.CFNotSet_A11I517C2 = False
                    End If
                    cond = WindowProperties.CF_A11I517C2
                End If
                If cond Then
                    If WindowProperties.CFNotSet_A11I520Crt Then
                        WindowProperties.CF_A11I520Crt = Me.CustomCondition("A11I520Crt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        WindowProperties.CFNotSet_A11I520Crt = False
                    End If
                    cond = Not WindowProperties.CF_A11I520Crt
                End If
            End If
            If Not cond Then
                cond = (AssemblyID = 16)
                If cond Then
                    If WindowProperties.CFNotSet_A11I517C3 Then
                        WindowProperties.CF_A11I517C3 = Me.CustomCondition("A11I517C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        WindowProperties.CFNotSet_A11I517C3 = False
                    End If
                    cond = WindowProperties.CF_A11I517C3
                End If
                If cond Then
                    If WindowProperties.CFNotSet_A11I521Crt Then
                        WindowProperties.CF_A11I521Crt = Me.CustomCondition("A11I521Crt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        WindowProperties.CFNotSet_A11I521Crt = False
                    End If
                    cond = Not WindowProperties.CF_A11I521Crt
                End If
            End If
            If Not cond Then
                cond = (AssemblyID = 16)
                If cond Then
                    If WindowProperties.CFNotSet_A11I517C4 Then
                        WindowProperties.CF_A11I517C4 = Me.CustomCondition("A11I517C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        WindowProperties.CFNotSet_A11I517C4 = False
                    End If
                    cond = WindowProperties.CF_A11I517C4
                End If
                If cond Then
                    If WindowProperties.CFNotSet_A11I522Crt Then
                        WindowProperties.CF_A11I522Crt = Me.CustomCondition("A11I522Crt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        WindowProperties.CFNotSet_A11I522Crt = False
                    End If
                    cond = Not WindowProperties.CF_A11I522Crt
                End If
            End If
            ' cond here is True when one of the four clauses succeeded, or False after the last
            ' clause failed.
            If cond Then
                rc = False
                'Add header level comments to indicate Initial Assembly Instruction (by Area) filtering took place
                AddHistoryLogEntryFilterRule(11155, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludeAssemblyOrInstruction, BomHistoryTargets.AssemblyInstruction)
            End If
            ' Rule 24876 ignores the assembly ID. A hinge type answer of exactly "None" excludes
            ' the instruction even when rc is already False, which adds another log entry.
            If WindowProperties.QV2_Hardware_HingeTypeAnswer = "None" Then
                rc = False
                'Add header level comments to indicate Initial Assembly Instruction (by Area) filtering took place
                AddHistoryLogEntryFilterRule(24876, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludeAssemblyOrInstruction, BomHistoryTargets.AssemblyInstruction)

            End If

            ' Rule 56269 is a chained OR of six clauses. For assembly 15 with A11I519Csl True,
            ' Inswing requires left hinging and Outswing requires right hinging, and any other
            ' combination excludes. For assembly 16 not built "Box to Box - Modular", Outswing
            ' requires left hinging and Inswing right hinging. The ECP clauses apply only when
            ' A11I519Csl is False, while the SC clauses ignore it.
            cond = (AssemblyID = 15 AndAlso WindowProperties.QV4_UnitType_SwingOrientationAnswer = "Inswing")
            If cond Then
                If WindowProperties.CFNotSet_A11I519Csl Then
                    WindowProperties.CF_A11I519Csl = Me.CustomCondition("A11I519Csl", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WindowProperties.CFNotSet_A11I519Csl = False
                End If
                cond = WindowProperties.CF_A11I519Csl
            End If
            If cond Then
                If WindowProperties.CFNotSet_IsHingedOnLeftSL Then
                    WindowProperties.CF_IsHingedOnLeftSL = Me.CustomCondition("IsHingedOnLeftSL", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WindowProperties.CFNotSet_IsHingedOnLeftSL = False
                End If
                cond = Not WindowProperties.CF_IsHingedOnLeftSL
            End If
            If Not cond Then
                cond = (AssemblyID = 15 AndAlso WindowProperties.QV4_UnitType_SwingOrientationAnswer = "Outswing")
                If cond Then
                    ' The guard is repeated because the first clause may have stopped before
                    ' reaching A11I519Csl, for example when the swing answer was Outswing.
                    If WindowProperties.CFNotSet_A11I519Csl Then
                        WindowProperties.CF_A11I519Csl = Me.CustomCondition("A11I519Csl", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        WindowProperties.CFNotSet_A11I519Csl = False
                    End If
                    cond = WindowProperties.CF_A11I519Csl
                End If
                If cond Then
                    If WindowProperties.CFNotSet_IsHingedOnRightSL Then
                        WindowProperties.CF_IsHingedOnRightSL = Me.CustomCondition("IsHingedOnRightSL", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        WindowProperties.CFNotSet_IsHingedOnRightSL = False
                    End If
                    cond = Not WindowProperties.CF_IsHingedOnRightSL
                End If
            End If
            If Not cond Then
                ' The parentheses do not change the meaning: all four tests are joined by AndAlso
                ' and evaluation stops at the first False. Example: assembly 16, ECP, not modular,
                ' Outswing, A11I519Csl False and IsHingedOnLeftSL False makes cond True, and rule
                ' 56269 logs.
                cond = (AssemblyID = 16 AndAlso WindowProperties.iPConf = ProductConfigurations.ECPConfiguration AndAlso WindowProperties.QV5_UnitType_MullingConstructionMethodAnswer <> "Box to Box - Modular") AndAlso WindowProperties.QV4_UnitType_SwingOrientationAnswer = "Outswing"
                If cond Then
                    If WindowProperties.CFNotSet_A11I519Csl Then
                        WindowProperties.CF_A11I519Csl = Me.CustomCondition("A11I519Csl", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        WindowProperties.CFNotSet_A11I519Csl = False
                    End If
                    cond = Not WindowProperties.CF_A11I519Csl
                End If
                If cond Then
                    If WindowProperties.CFNotSet_IsHingedOnLeftSL Then
                        WindowProperties.CF_IsHingedOnLeftSL = Me.CustomCondition("IsHingedOnLeftSL", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        WindowProperties.CFNotSet_IsHingedOnLeftSL = False
                    End If
                    cond = Not WindowProperties.CF_IsHingedOnLeftSL
                End If
            End If
            If Not cond Then
                cond = (AssemblyID = 16 AndAlso WindowProperties.iPConf = ProductConfigurations.ECPConfiguration AndAlso WindowProperties.QV5_UnitType_MullingConstructionMethodAnswer <> "Box to Box - Modular") AndAlso WindowProperties.QV4_UnitType_SwingOrientationAnswer = "Inswing"
                If cond Then
                    If WindowProperties.CFNotSet_A11I519Csl Then
                        WindowProperties.CF_A11I519Csl = Me.CustomCondition("A11I519Csl", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        WindowProperties.CFNotSet_A11I519Csl = False
                    End If
                    cond = Not WindowProperties.CF_A11I519Csl
                End If
                If cond Then
                    If WindowProperties.CFNotSet_IsHingedOnRightSL Then
                        WindowProperties.CF_IsHingedOnRightSL = Me.CustomCondition("IsHingedOnRightSL", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        WindowProperties.CFNotSet_IsHingedOnRightSL = False
                    End If
                    cond = Not WindowProperties.CF_IsHingedOnRightSL
                End If
            End If
            If Not cond Then
                ' For the SC configuration only the hinge side is tested, so A11I519Csl is not
                ' consulted in these last two clauses.
                cond = (AssemblyID = 16 AndAlso WindowProperties.iPConf = ProductConfigurations.SCConfiguration AndAlso WindowProperties.QV5_UnitType_MullingConstructionMethodAnswer <> "Box to Box - Modular") AndAlso WindowProperties.QV4_UnitType_SwingOrientationAnswer = "Outswing"
                If cond Then
                    If WindowProperties.CFNotSet_IsHingedOnLeftSL Then
                        WindowProperties.CF_IsHingedOnLeftSL = Me.CustomCondition("IsHingedOnLeftSL", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        WindowProperties.CFNotSet_IsHingedOnLeftSL = False
                    End If
                    cond = Not WindowProperties.CF_IsHingedOnLeftSL
                End If
            End If
            If Not cond Then
                cond = (AssemblyID = 16 AndAlso WindowProperties.iPConf = ProductConfigurations.SCConfiguration AndAlso WindowProperties.QV5_UnitType_MullingConstructionMethodAnswer <> "Box to Box - Modular") AndAlso WindowProperties.QV4_UnitType_SwingOrientationAnswer = "Inswing"
                If cond Then
                    If WindowProperties.CFNotSet_IsHingedOnRightSL Then
                        WindowProperties.CF_IsHingedOnRightSL = Me.CustomCondition("IsHingedOnRightSL", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        WindowProperties.CFNotSet_IsHingedOnRightSL = False
                    End If
                    cond = Not WindowProperties.CF_IsHingedOnRightSL
                End If
            End If
            ' One log entry is written no matter which of the six clauses matched, so the log does
            ' not show which one it was.
            If cond Then
                rc = False
                'Add header level comments to indicate Initial Assembly Instruction (by Area) filtering took place
                AddHistoryLogEntryFilterRule(56269, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludeAssemblyOrInstruction, BomHistoryTargets.AssemblyInstruction)
            End If

            ' The AcI532 check runs only for these six IDs. It receives the current rc, so an
            ' exclusion made above survives whatever the markers say.
            If AssemblyID = 29 OrElse AssemblyID = 48 OrElse AssemblyID = 49 OrElse AssemblyID = 164 OrElse AssemblyID = 165 OrElse AssemblyID = 166 Then
                rc = CSAssemblyInstructionFiltering_Case28_R66015(SourceWindow, AssemblyID, InstructionID, rc, WindowProperties)

            End If

        End With
        ' True keeps the instruction, while False means at least one rule above excluded it.
        Return rc
    End Function

#Region " Open Filtering Case 28 Methods "

    ''' <summary>
    ''' Applies the same AcI532 check as the Case648 helper, but on the WNAIE28 wrapper and under
    ''' rule 57575. Exclusion needs both AcI532Chngw and AcI532Cwhng to be False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case28_R66015(ByVal SourceWindow As WeltaRia.AWindow _
         , ByVal AssemblyID As Integer _
         , ByVal InstructionID As Integer _
         , ByVal rc As Boolean _
         , ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIE28 _
         ) As Boolean
        ' IF CONTAINS WINDOW.AcI532 Window Change Marker [NOT], Exclude 

        If winProps.CFNotSet_AcI532Chngw Then
            winProps.CF_AcI532Chngw = Me.CustomCondition("AcI532Chngw", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_AcI532Chngw = False
        End If
        If Not winProps.CF_AcI532Chngw _
            Then
            If winProps.CFNotSet_AcI532Cwhng Then
                winProps.CF_AcI532Cwhng = Me.CustomCondition("AcI532Cwhng", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_AcI532Cwhng = False
            End If
            If Not winProps.CF_AcI532Cwhng _
                Then
                ' Setting rc to False here overrides a True from the caller. When neither branch
                ' is taken, the caller's value comes back unchanged.
                rc = False
                'Add header level comments to indicate Initial Assembly Instruction (by Area) filtering took place
                AddHistoryLogEntryFilterRule(57575, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludeAssemblyOrInstruction, BomHistoryTargets.AssemblyInstruction)

            End If
        End If
        Return rc
    End Function

#End Region

    ''' <summary>
    ''' Has a single rule, 55317, for every assembly ID: an exterior frame material answer of
    ''' exactly "Wood" excludes the instruction, and any other answer keeps it. No custom condition
    ''' is evaluated.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case654(ByVal SourceWindow As WeltaRia.AWindow _
         , ByVal AssemblyID As Integer _
         , ByVal InstructionID As Integer _
         ) As Boolean
        Dim rc As Boolean = True
        With SourceWindow

            Dim WindowProperties As New WindowInfo_WNAIE654(SourceWindow)
            If WindowProperties.QV2_Frame_ExteriorFrameMaterialAnswer = "Wood" Then
                rc = False
                'Add header level comments to indicate Initial Assembly Instruction (by Area) filtering took place
                AddHistoryLogEntryFilterRule(55317, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludeAssemblyOrInstruction, BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return rc
    End Function

    ''' <summary>
    ''' Splits on the six assembly IDs. Outside the set, an interior answer of "Wood Inside"
    ''' excludes under rule 24848. Inside the set, R66016 keeps only "PVC Capped Inside". Example:
    ''' assembly 48 with "Wood Inside" skips the first rule and is excluded by 44190 instead, while
    ''' assembly 10 with the same answer is excluded by 24848.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case428(ByVal SourceWindow As WeltaRia.AWindow _
         , ByVal AssemblyID As Integer _
         , ByVal InstructionID As Integer _
         ) As Boolean
        Dim rc As Boolean = True
        With SourceWindow

            Dim WindowProperties As New WindowInfo_WNAIE428(SourceWindow)
            If Not (AssemblyID = 29 OrElse AssemblyID = 48 OrElse AssemblyID = 49 OrElse AssemblyID = 164 OrElse AssemblyID = 165 OrElse AssemblyID = 166) AndAlso WindowProperties.QV2_Frame_InteriorFrameMaterialAnswer = "Wood Inside" Then
                rc = False
                'Add header level comments to indicate Initial Assembly Instruction (by Area) filtering took place
                AddHistoryLogEntryFilterRule(24848, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludeAssemblyOrInstruction, BomHistoryTargets.AssemblyInstruction)
            End If

            ' The membership test is repeated instead of using Else, but for any given ID only one
            ' of the two branches can act.
            If AssemblyID = 29 OrElse AssemblyID = 48 OrElse AssemblyID = 49 OrElse AssemblyID = 164 OrElse AssemblyID = 165 OrElse AssemblyID = 166 Then
                rc = CSAssemblyInstructionFiltering_Case428_R66016(SourceWindow, AssemblyID, InstructionID, rc, WindowProperties)

            End If

        End With
        Return rc
    End Function

#Region " Open Filtering Case 428 Methods "

    ''' <summary>
    ''' Excludes under rule 44190 any interior frame material answer other than exactly "PVC Capped
    ''' Inside". Not binds looser than =, so it negates the whole comparison and the test works like
    ''' &lt;&gt;.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case428_R66016(ByVal SourceWindow As WeltaRia.AWindow _
         , ByVal AssemblyID As Integer _
         , ByVal InstructionID As Integer _
         , ByVal rc As Boolean _
         , ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIE428 _
         ) As Boolean
        If Not winProps.QV2_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" Then
            rc = False
            'Add header level comments to indicate Initial Assembly Instruction (by Area) filtering took place
            AddHistoryLogEntryFilterRule(44190, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludeAssemblyOrInstruction, BomHistoryTargets.AssemblyInstruction)

        End If
        Return rc
    End Function

#End Region

    ''' <summary>
    ''' Filters only the six listed assembly IDs, through R66017. Any other ID returns True without
    ''' evaluating a condition. Case702 applies the same AcI674Cas test to the IDs outside the set.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case703(ByVal SourceWindow As WeltaRia.AWindow _
         , ByVal AssemblyID As Integer _
         , ByVal InstructionID As Integer _
         ) As Boolean
        Dim rc As Boolean = True
        With SourceWindow

            Dim WindowProperties As New WindowInfo_WNAIE703(SourceWindow)
            If AssemblyID = 29 OrElse AssemblyID = 48 OrElse AssemblyID = 49 OrElse AssemblyID = 164 OrElse AssemblyID = 165 OrElse AssemblyID = 166 Then
                rc = CSAssemblyInstructionFiltering_Case703_R66017(SourceWindow, AssemblyID, InstructionID, rc, WindowProperties)

            End If

        End With
        Return rc
    End Function

#Region " Open Assembly Instruction Filtering Case 703 Methods "
#Region " Open Filtering Case 703 Methods "

    ''' <summary>
    ''' Excludes under rule 61351 when the AcI674Cas condition is False. Otherwise it returns the rc
    ''' it was given.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case703_R66017(ByVal SourceWindow As WeltaRia.AWindow _
         , ByVal AssemblyID As Integer _
         , ByVal InstructionID As Integer _
         , ByVal rc As Boolean _
         , ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIE703 _
         ) As Boolean
        ' IF CONTAINS WINDOW AcI674 Casing Exist [NOT], Exclude 

        If winProps.CFNotSet_AcI674Cas Then
            winProps.CF_AcI674Cas = Me.CustomCondition("AcI674Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_AcI674Cas = False
        End If
        If Not winProps.CF_AcI674Cas _
            Then
            rc = False
            'Add header level comments to indicate Initial Assembly Instruction (by Area) filtering took place
            AddHistoryLogEntryFilterRule(61351, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludeAssemblyOrInstruction, BomHistoryTargets.AssemblyInstruction)

        End If
        Return rc
    End Function

#End Region
#End Region

    ''' <summary>
    ''' Excludes under rule 62886 when the ICAP717 condition is False, whatever the assembly ID.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case721(ByVal SourceWindow As WeltaRia.AWindow _
         , ByVal AssemblyID As Integer _
         , ByVal InstructionID As Integer _
         ) As Boolean
        Dim rc As Boolean = True
        With SourceWindow

            Dim WindowProperties As New WindowInfo_WNAIE721(SourceWindow)
            ' A new wrapper is built on each call, so this guard decides whether ICAP717 is
            ' evaluated on that wrapper.
            If WindowProperties.CFNotSet_ICAP717 Then
                WindowProperties.CF_ICAP717 = Me.CustomCondition("ICAP717", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                WindowProperties.CFNotSet_ICAP717 = False
            End If
            If Not WindowProperties.CF_ICAP717 Then
                rc = False
                'Add header level comments to indicate Initial Assembly Instruction (by Area) filtering took place
                AddHistoryLogEntryFilterRule(62886, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludeAssemblyOrInstruction, BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return rc
    End Function
    ''' <summary>
    ''' Excludes under rule 62887 when the ICAP718 condition is False, whatever the assembly ID.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case722(ByVal SourceWindow As WeltaRia.AWindow _
         , ByVal AssemblyID As Integer _
         , ByVal InstructionID As Integer _
         ) As Boolean
        Dim rc As Boolean = True
        With SourceWindow

            Dim WindowProperties As New WindowInfo_WNAIE722(SourceWindow)
            If WindowProperties.CFNotSet_ICAP718 Then
                WindowProperties.CF_ICAP718 = Me.CustomCondition("ICAP718", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                WindowProperties.CFNotSet_ICAP718 = False
            End If
            If Not WindowProperties.CF_ICAP718 Then
                rc = False
                'Add header level comments to indicate Initial Assembly Instruction (by Area) filtering took place
                AddHistoryLogEntryFilterRule(62887, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludeAssemblyOrInstruction, BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return rc
    End Function
    ''' <summary>
    ''' Excludes under rule 62890 when the ICAP719 condition is False, whatever the assembly ID.
    ''' Search the history log by that number, not by order among its neighbours.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case723(ByVal SourceWindow As WeltaRia.AWindow _
         , ByVal AssemblyID As Integer _
         , ByVal InstructionID As Integer _
         ) As Boolean
        Dim rc As Boolean = True
        With SourceWindow

            Dim WindowProperties As New WindowInfo_WNAIE723(SourceWindow)
            If WindowProperties.CFNotSet_ICAP719 Then
                WindowProperties.CF_ICAP719 = Me.CustomCondition("ICAP719", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                WindowProperties.CFNotSet_ICAP719 = False
            End If
            If Not WindowProperties.CF_ICAP719 Then
                rc = False
                'Add header level comments to indicate Initial Assembly Instruction (by Area) filtering took place
                AddHistoryLogEntryFilterRule(62890, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludeAssemblyOrInstruction, BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return rc
    End Function
    ''' <summary>
    ''' Excludes under rule 62888 when the ICAP720 condition is False, whatever the assembly ID.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case724(ByVal SourceWindow As WeltaRia.AWindow _
         , ByVal AssemblyID As Integer _
         , ByVal InstructionID As Integer _
         ) As Boolean
        Dim rc As Boolean = True
        With SourceWindow

            Dim WindowProperties As New WindowInfo_WNAIE724(SourceWindow)
            If WindowProperties.CFNotSet_ICAP720 Then
                WindowProperties.CF_ICAP720 = Me.CustomCondition("ICAP720", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                WindowProperties.CFNotSet_ICAP720 = False
            End If
            If Not WindowProperties.CF_ICAP720 Then
                rc = False
                'Add header level comments to indicate Initial Assembly Instruction (by Area) filtering took place
                AddHistoryLogEntryFilterRule(62888, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludeAssemblyOrInstruction, BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return rc
    End Function
    ''' <summary>
    ''' Excludes under rule 25940 when the interior frame material answer is exactly "Wood Inside".
    ''' Unlike Case428, it does not split on assembly ID.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case442(ByVal SourceWindow As WeltaRia.AWindow _
         , ByVal AssemblyID As Integer _
         , ByVal InstructionID As Integer _
         ) As Boolean
        Dim rc As Boolean = True
        With SourceWindow

            Dim WindowProperties As New WindowInfo_WNAIE442(SourceWindow)
            If WindowProperties.QV2_Frame_InteriorFrameMaterialAnswer = "Wood Inside" Then
                rc = False
                'Add header level comments to indicate Initial Assembly Instruction (by Area) filtering took place
                AddHistoryLogEntryFilterRule(25940, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludeAssemblyOrInstruction, BomHistoryTargets.AssemblyInstruction)
            End If
        End With
        Return rc
    End Function
    ''' <summary>
    ''' Mirrors Case703: the AcI674Cas test runs only for IDs outside 29, 48, 49, 164, 165 and 166
    ''' and logs rule 61352. IDs in the set return True and leave AcI674Cas unevaluated.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case702(ByVal SourceWindow As WeltaRia.AWindow _
         , ByVal AssemblyID As Integer _
         , ByVal InstructionID As Integer _
         ) As Boolean
        Dim rc As Boolean = True
        With SourceWindow

            Dim WindowProperties As New WindowInfo_WNAIE702(SourceWindow)
            If Not (AssemblyID = 29 OrElse AssemblyID = 48 OrElse AssemblyID = 49 OrElse AssemblyID = 164 OrElse AssemblyID = 165 OrElse AssemblyID = 166) Then
                If WindowProperties.CFNotSet_AcI674Cas Then
                    WindowProperties.CF_AcI674Cas = Me.CustomCondition("AcI674Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WindowProperties.CFNotSet_AcI674Cas = False
                End If
                ' A False condition excludes the instruction, so only windows for which AcI674Cas
                ' holds keep it here.
                If Not WindowProperties.CF_AcI674Cas Then
                    rc = False
                    'Add header level comments to indicate Initial Assembly Instruction (by Area) filtering took place
                    AddHistoryLogEntryFilterRule(61352, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.ExcludeAssemblyOrInstruction, BomHistoryTargets.AssemblyInstruction)

                End If
            End If
        End With
        Return rc
    End Function

#End Region
  
End Class
