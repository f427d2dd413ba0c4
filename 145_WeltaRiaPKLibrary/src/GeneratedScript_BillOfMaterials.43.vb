' Decides, for one window and one assembly instruction, whether the bill-of-materials run should
' process that instruction or skip it. The main filter starts from "process" and applies a fixed
' sequence of rules. The rules draw on questionnaire answers read from a WindowInfo_WNAIE221
' snapshot, the assembly ID, the product type and named custom conditions. Each rule that fires
' overwrites the result and records its rule number through AddHistoryLogEntryFilterRule. Because
' rules run in order and overwrite rather than combine, a later rule beats an earlier one, which
' is how one rule can re-enable an instruction that others skipped. Custom conditions are
' evaluated lazily and cached on the WinProps object, which is also handed to a helper for a small
' set of assemblies, so both methods share those cached results within one call.
Option Strict Off
Option Explicit On

Imports WeltaRia


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials


#Region " Assembly Instruction Filtering "

    ''' <summary>
    ''' Returns True when the instruction should be processed. The rule blocks are evaluated top to
    ''' bottom and only the final value of DoProcessing is returned. Every rule that fires still
    ''' logs, so one call can leave several history entries for the same instruction, for example a
    ''' skip followed by a later re-enable.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case221(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean

        ' Processing is the default; only a firing rule changes it.
        Dim DoProcessing As Boolean = True
        Dim Cond As Boolean
        ' Built fresh on every call, so the cached CF_/CFNotSet_ results live only for this one
        ' decision and are then passed on to the helper for the assemblies it covers.
        Dim WinProps As New WindowInfo_WNAIE221(SourceWindow)
        With WinProps

            ' The answers are compared as whole strings. Each of these five hardware or bore
            ' answers skips the instruction for every assembly, though the re-enable rule further
            ' down can still turn processing back on.
            If .QV2_Hardware_HardwareTypeAnswer = "Unanswered" Then
                DoProcessing = False
                ' Each firing rule logs its own rule number with the new DoProcessing value and
                ' the matching action, here Skipped.
                AddHistoryLogEntryFilterRule(57779, DoProcessing, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Skipped, BomHistoryTargets.Instruction)
            End If
            If .QV2_Hardware_HardwareTypeAnswer = "No Lock Bore" Then
                DoProcessing = False
                AddHistoryLogEntryFilterRule(7200, DoProcessing, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Skipped, BomHistoryTargets.Instruction)
            End If
            ' The doubled quote is VB escaping inside a string literal, so the compared answer
            ' contains a single inch mark.
            If .QV3_Hardware_BoreRequirementsAnswer = "1 hole 2 1/8"" - No deadbolt" Then
                DoProcessing = False
                AddHistoryLogEntryFilterRule(7333, DoProcessing, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Skipped, BomHistoryTargets.Instruction)
            End If
            If .QV2_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed" Then
                DoProcessing = False
                AddHistoryLogEntryFilterRule(7209, DoProcessing, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Skipped, BomHistoryTargets.Instruction)
            End If
            If .QV2_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed (Active Only)" Then
                DoProcessing = False
                AddHistoryLogEntryFilterRule(7217, DoProcessing, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Skipped, BomHistoryTargets.Instruction)
            End If

            ' Rule 25986 is an OR of five alternatives, each tried only while the previous ones
            ' came out False. The first is assembly 15, not built "Box to Box - Modular", with
            ' A11I519Crt False. The other four are assembly 16, non-modular, where one of
            ' A11I517C1 to C4 is True and its paired A11I519Clt to A11I522Clt is False. Once an
            ' alternative is True, the later conditions are never evaluated.
            Cond = (AssemblyID = 15 AndAlso .QV5_UnitType_MullingConstructionMethodAnswer <> "Box to Box - Modular")
            If Cond Then
                ' Lazy cache pattern used throughout. CustomCondition is called only while the
                ' CFNotSet_ flag is set, and the flag is then cleared, so later checks of the same
                ' name reuse the stored CF_ value instead of computing it again.
                If .CFNotSet_A11I519Crt Then
                    .CF_A11I519Crt = CustomCondition("A11I519Crt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I519Crt = False
                End If
                Cond = Not .CF_A11I519Crt
            End If
            If Not Cond Then
                ' Reached only when the assembly-15 alternative did not fire. Assembly 16 needs
                ' A11I517C1 True and then A11I519Clt False; if A11I517C1 is False, the pairing
                ' check is not run and Cond stays False for the next alternative.
                Cond = (AssemblyID = 16 AndAlso .QV5_UnitType_MullingConstructionMethodAnswer <> "Box to Box - Modular")
                If Cond Then
                    If .CFNotSet_A11I517C1 Then
                        .CF_A11I517C1 = CustomCondition("A11I517C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I517C1 = False
                    End If
                    Cond = .CF_A11I517C1
                End If
                If Cond Then
                    If .CFNotSet_A11I519Clt Then
                        .CF_A11I519Clt = CustomCondition("A11I519Clt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I519Clt = False
                    End If
                    Cond = Not .CF_A11I519Clt
                End If
            End If
            If Not Cond Then
                ' Same shape as the alternative above, using the A11I517C2 and A11I520Clt pair.
                ' The assembly and construction tests are repeated because Cond is reused as the
                ' running result.
                Cond = (AssemblyID = 16 AndAlso .QV5_UnitType_MullingConstructionMethodAnswer <> "Box to Box - Modular")
                If Cond Then
                    If .CFNotSet_A11I517C2 Then
                        .CF_A11I517C2 = CustomCondition("A11I517C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I517C2 = False
                    End If
                    Cond = .CF_A11I517C2
                End If
                If Cond Then
                    If .CFNotSet_A11I520Clt Then
                        .CF_A11I520Clt = CustomCondition("A11I520Clt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I520Clt = False
                    End If
                    Cond = Not .CF_A11I520Clt
                End If
            End If
            If Not Cond Then
                ' Third assembly-16 alternative, pairing A11I517C3 with A11I521Clt.
                Cond = (AssemblyID = 16 AndAlso .QV5_UnitType_MullingConstructionMethodAnswer <> "Box to Box - Modular")
                If Cond Then
                    If .CFNotSet_A11I517C3 Then
                        .CF_A11I517C3 = CustomCondition("A11I517C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I517C3 = False
                    End If
                    Cond = .CF_A11I517C3
                End If
                If Cond Then
                    If .CFNotSet_A11I521Clt Then
                        .CF_A11I521Clt = CustomCondition("A11I521Clt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I521Clt = False
                    End If
                    Cond = Not .CF_A11I521Clt
                End If
            End If
            If Not Cond Then
                ' Last assembly-16 alternative, pairing A11I517C4 with A11I522Clt.
                Cond = (AssemblyID = 16 AndAlso .QV5_UnitType_MullingConstructionMethodAnswer <> "Box to Box - Modular")
                If Cond Then
                    If .CFNotSet_A11I517C4 Then
                        .CF_A11I517C4 = CustomCondition("A11I517C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I517C4 = False
                    End If
                    Cond = .CF_A11I517C4
                End If
                If Cond Then
                    If .CFNotSet_A11I522Clt Then
                        .CF_A11I522Clt = CustomCondition("A11I522Clt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I522Clt = False
                    End If
                    Cond = Not .CF_A11I522Clt
                End If
            End If
            ' Cond is True only if one of the five alternatives matched, and that match skips the
            ' instruction under rule 25986.
            If Cond Then
                DoProcessing = False
                AddHistoryLogEntryFilterRule(25986, DoProcessing, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Skipped, BomHistoryTargets.Instruction)
            End If

            ' Rule 57747 is the modular counterpart. Assembly 15 built "Box to Box - Modular" is
            ' skipped when A11I547Crt is False. For assembly 16 built modular, the product type
            ' picks which check must be False: A11I547Clt for curtainwall, A11I548Clt for BTB
            ' mulled, A11I549Clt for horizontal grid, A11I550Clt for vertical grid. Windows not
            ' built "Box to Box - Modular" never fire this rule.
            Cond = (AssemblyID = 15 AndAlso .QV5_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular")
            If Cond Then
                If .CFNotSet_A11I547Crt Then
                    .CF_A11I547Crt = CustomCondition("A11I547Crt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I547Crt = False
                End If
                Cond = Not .CF_A11I547Crt
            End If
            If Not Cond Then
                ' Each assembly-16 branch tests a different product type, so only the condition
                ' tied to the window's own type is ever computed here.
                Cond = (AssemblyID = 16 AndAlso .iPType = ProductTypes.WindowAndWall_MullCTD_IntLttr_Curtainwall AndAlso .QV5_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular")
                If Cond Then
                    If .CFNotSet_A11I547Clt Then
                        .CF_A11I547Clt = CustomCondition("A11I547Clt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I547Clt = False
                    End If
                    Cond = Not .CF_A11I547Clt
                End If
            End If
            If Not Cond Then
                Cond = (AssemblyID = 16 AndAlso .iPType = ProductTypes.WindowAndWall_MullCTD_IntLttr_BTBMulled AndAlso .QV5_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular")
                If Cond Then
                    If .CFNotSet_A11I548Clt Then
                        .CF_A11I548Clt = CustomCondition("A11I548Clt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I548Clt = False
                    End If
                    Cond = Not .CF_A11I548Clt
                End If
            End If
            If Not Cond Then
                Cond = (AssemblyID = 16 AndAlso .iPType = ProductTypes.WindowAndWall_MullCTD_IntLttr_HorizontalGrid AndAlso .QV5_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular")
                If Cond Then
                    If .CFNotSet_A11I549Clt Then
                        .CF_A11I549Clt = CustomCondition("A11I549Clt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I549Clt = False
                    End If
                    Cond = Not .CF_A11I549Clt
                End If
            End If
            If Not Cond Then
                Cond = (AssemblyID = 16 AndAlso .iPType = ProductTypes.WindowAndWall_MullCTD_IntLttr_VerticalGrid AndAlso .QV5_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular")
                If Cond Then
                    If .CFNotSet_A11I550Clt Then
                        .CF_A11I550Clt = CustomCondition("A11I550Clt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I550Clt = False
                    End If
                    Cond = Not .CF_A11I550Clt
                End If
            End If
            ' A match from any of the five modular alternatives skips under rule 57747.
            If Cond Then
                DoProcessing = False
                AddHistoryLogEntryFilterRule(57747, DoProcessing, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Skipped, BomHistoryTargets.Instruction)
            End If

            ' Rule 57325: every alternative tests the same AcI621Cac result, so in effect assembly
            ' 17, 30, 31 or 32 is skipped whenever AcI621Cac is False. The condition is computed
            ' at most once and reused by each branch here and by the rules after it.
            Cond = (AssemblyID = 17)
            If Cond Then
                If .CFNotSet_AcI621Cac Then
                    .CF_AcI621Cac = CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_AcI621Cac = False
                End If
                Cond = Not .CF_AcI621Cac
            End If
            If Not Cond Then
                Cond = (AssemblyID = 30)
                If Cond Then
                    If .CFNotSet_AcI621Cac Then
                        .CF_AcI621Cac = CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_AcI621Cac = False
                    End If
                    Cond = Not .CF_AcI621Cac
                End If
            End If
            If Not Cond Then
                Cond = (AssemblyID = 31)
                If Cond Then
                    If .CFNotSet_AcI621Cac Then
                        .CF_AcI621Cac = CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_AcI621Cac = False
                    End If
                    Cond = Not .CF_AcI621Cac
                End If
            End If
            If Not Cond Then
                Cond = (AssemblyID = 32)
                If Cond Then
                    If .CFNotSet_AcI621Cac Then
                        .CF_AcI621Cac = CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_AcI621Cac = False
                    End If
                    Cond = Not .CF_AcI621Cac
                End If
            End If
            ' A match logs rule 57325; the next rule can still reverse this skip.
            If Cond Then
                DoProcessing = False
                AddHistoryLogEntryFilterRule(57325, DoProcessing, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Skipped, BomHistoryTargets.Instruction)
            End If

            ' Rule 57326 is the only rule that sets processing back to True. For assembly 17, 30,
            ' 31 or 32, the matching A11I670C1 to C4 check must be True and AcI621Cac must be
            ' False, so the rule overrides the 57325 skip and any earlier hardware skip. Example:
            ' assembly 30 with hardware "Unanswered", A11I670C2 True and AcI621Cac False is
            ' skipped by 57779 and 57325, then re-enabled here. It stays processed unless 57328 or
            ' the louver rule fires later.
            Cond = (AssemblyID = 17)
            If Cond Then
                If .CFNotSet_A11I670C1 Then
                    .CF_A11I670C1 = CustomCondition("A11I670C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I670C1 = False
                End If
                Cond = .CF_A11I670C1
            End If
            ' The AcI621Cac test runs only when the assembly-17 check above was True; otherwise
            ' Cond stays False and the next assembly is tried.
            If Cond Then
                If .CFNotSet_AcI621Cac Then
                    .CF_AcI621Cac = CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_AcI621Cac = False
                End If
                Cond = Not .CF_AcI621Cac
            End If
            If Not Cond Then
                Cond = (AssemblyID = 30)
                If Cond Then
                    If .CFNotSet_A11I670C2 Then
                        .CF_A11I670C2 = CustomCondition("A11I670C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I670C2 = False
                    End If
                    Cond = .CF_A11I670C2
                End If
                If Cond Then
                    If .CFNotSet_AcI621Cac Then
                        .CF_AcI621Cac = CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_AcI621Cac = False
                    End If
                    Cond = Not .CF_AcI621Cac
                End If
            End If
            If Not Cond Then
                Cond = (AssemblyID = 31)
                If Cond Then
                    If .CFNotSet_A11I670C3 Then
                        .CF_A11I670C3 = CustomCondition("A11I670C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I670C3 = False
                    End If
                    Cond = .CF_A11I670C3
                End If
                If Cond Then
                    If .CFNotSet_AcI621Cac Then
                        .CF_AcI621Cac = CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_AcI621Cac = False
                    End If
                    Cond = Not .CF_AcI621Cac
                End If
            End If
            If Not Cond Then
                Cond = (AssemblyID = 32)
                If Cond Then
                    If .CFNotSet_A11I670C4 Then
                        .CF_A11I670C4 = CustomCondition("A11I670C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I670C4 = False
                    End If
                    Cond = .CF_A11I670C4
                End If
                If Cond Then
                    If .CFNotSet_AcI621Cac Then
                        .CF_AcI621Cac = CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_AcI621Cac = False
                    End If
                    Cond = Not .CF_AcI621Cac
                End If
            End If
            ' Logged as Processed rather than Skipped, so the history shows the re-enable.
            If Cond Then
                DoProcessing = True
                AddHistoryLogEntryFilterRule(57326, DoProcessing, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Processed, BomHistoryTargets.Instruction)
            End If

            ' Rule 57327 skips assembly 17, 30, 31 or 32 with "Bored Active Only" hardware when
            ' AcI621Cac is False. Because it comes after 57326 and needs the same AcI621Cac value,
            ' it undoes that re-enable whenever the hardware answer matches.
            Cond = (AssemblyID = 17 AndAlso .QV2_Hardware_HardwareTypeAnswer = "Bored Active Only")
            If Cond Then
                If .CFNotSet_AcI621Cac Then
                    .CF_AcI621Cac = CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_AcI621Cac = False
                End If
                Cond = Not .CF_AcI621Cac
            End If
            If Not Cond Then
                Cond = (AssemblyID = 30 AndAlso .QV2_Hardware_HardwareTypeAnswer = "Bored Active Only")
                If Cond Then
                    If .CFNotSet_AcI621Cac Then
                        .CF_AcI621Cac = CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_AcI621Cac = False
                    End If
                    Cond = Not .CF_AcI621Cac
                End If
            End If
            If Not Cond Then
                Cond = (AssemblyID = 31 AndAlso .QV2_Hardware_HardwareTypeAnswer = "Bored Active Only")
                If Cond Then
                    If .CFNotSet_AcI621Cac Then
                        .CF_AcI621Cac = CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_AcI621Cac = False
                    End If
                    Cond = Not .CF_AcI621Cac
                End If
            End If
            If Not Cond Then
                Cond = (AssemblyID = 32 AndAlso .QV2_Hardware_HardwareTypeAnswer = "Bored Active Only")
                If Cond Then
                    If .CFNotSet_AcI621Cac Then
                        .CF_AcI621Cac = CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_AcI621Cac = False
                    End If
                    Cond = Not .CF_AcI621Cac
                End If
            End If
            If Cond Then
                DoProcessing = False
                AddHistoryLogEntryFilterRule(57327, DoProcessing, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Skipped, BomHistoryTargets.Instruction)
            End If

            ' Rule 57328 applies the same test to the semi-active panel bore answer, again only
            ' for these four assemblies with AcI621Cac False.
            Cond = (AssemblyID = 17 AndAlso .QV6_Hardware_SemiActivePanelBoreRequirementsAnswer = "1 hole 2 1/8"" - No deadbolt")
            If Cond Then
                If .CFNotSet_AcI621Cac Then
                    .CF_AcI621Cac = CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_AcI621Cac = False
                End If
                Cond = Not .CF_AcI621Cac
            End If
            If Not Cond Then
                Cond = (AssemblyID = 30 AndAlso .QV6_Hardware_SemiActivePanelBoreRequirementsAnswer = "1 hole 2 1/8"" - No deadbolt")
                If Cond Then
                    If .CFNotSet_AcI621Cac Then
                        .CF_AcI621Cac = CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_AcI621Cac = False
                    End If
                    Cond = Not .CF_AcI621Cac
                End If
            End If
            If Not Cond Then
                Cond = (AssemblyID = 31 AndAlso .QV6_Hardware_SemiActivePanelBoreRequirementsAnswer = "1 hole 2 1/8"" - No deadbolt")
                If Cond Then
                    If .CFNotSet_AcI621Cac Then
                        .CF_AcI621Cac = CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_AcI621Cac = False
                    End If
                    Cond = Not .CF_AcI621Cac
                End If
            End If
            If Not Cond Then
                Cond = (AssemblyID = 32 AndAlso .QV6_Hardware_SemiActivePanelBoreRequirementsAnswer = "1 hole 2 1/8"" - No deadbolt")
                If Cond Then
                    If .CFNotSet_AcI621Cac Then
                        .CF_AcI621Cac = CustomCondition("AcI621Cac", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_AcI621Cac = False
                    End If
                    Cond = Not .CF_AcI621Cac
                End If
            End If
            If Cond Then
                DoProcessing = False
                AddHistoryLogEntryFilterRule(57328, DoProcessing, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Skipped, BomHistoryTargets.Instruction)
            End If

            ' For these six assemblies the helper may force a skip. It receives the current result
            ' and WinProps, so it can keep an earlier decision and reuse cached conditions.
            If (AssemblyID = 29 OrElse AssemblyID = 48 OrElse AssemblyID = 49 OrElse AssemblyID = 164 OrElse AssemblyID = 165 OrElse AssemblyID = 166) Then
                DoProcessing = CSAssemblyInstructionFiltering_Case221_R66009(SourceWindow, AssemblyID, InstructionID, DoProcessing, WinProps)
            End If
            ' Integral louver products are checked last, so this rule overrides every earlier
            ' outcome, including the 57326 re-enable.
            If .iPType = ProductTypes.rWindowAndWall_IntegralLouver Then
                DoProcessing = False
                AddHistoryLogEntryFilterRule(57799, DoProcessing, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Skipped, BomHistoryTargets.Instruction)
            End If

            Return DoProcessing
        End With
    End Function

    ''' <summary>
    ''' Applies rule 57579, which skips when both AcI532Cstkw and AcI532Cwstk are False and
    ''' otherwise returns rc unchanged. It can only turn processing off, never on, so a skip the
    ''' caller already decided is kept. Conditions are read through the caller's winProps with the
    ''' same lazy caching, so a condition computed here is not computed again for this call.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case221_R66009(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNAIE221) As Boolean

        With winProps
            If .CFNotSet_AcI532Cstkw Then
                .CF_AcI532Cstkw = CustomCondition("AcI532Cstkw", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_AcI532Cstkw = False
            End If
            ' AcI532Cwstk is evaluated only when AcI532Cstkw is False. If the first is True, Cond
            ' is False and the second condition is never computed.
            Dim Cond As Boolean = Not .CF_AcI532Cstkw
            If Cond Then
                If .CFNotSet_AcI532Cwstk Then
                    .CF_AcI532Cwstk = CustomCondition("AcI532Cwstk", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_AcI532Cwstk = False
                End If
                Cond = Not .CF_AcI532Cwstk
            End If
            If Cond Then
                rc = False
                ' rc is a ByVal copy of the caller's result, so the new value reaches the caller
                ' only through the return below.
                AddHistoryLogEntryFilterRule(57579, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Skipped, BomHistoryTargets.Instruction)
            End If
            Return rc
        End With
    End Function
#End Region

End Class
