' Decides, for several assembly instruction cases of a bill of materials, whether an instruction
' stays in the cut list; each function returns True to keep it and False to suppress it. Each case
' function wraps the source window in its own WindowInfo_WNAIE type and reads answers, product
' type, series and named custom conditions from it. Every rule that matches sets the result to
' False and writes a SuppressInstruction history entry for the cut list through
' AddHistoryLogEntryFilterRule. Rules run one after another with no early exit, so one call can
' log several suppressions. Case467 hands its wrapper to a helper so both share the same cached
' condition values.
Option Strict Off
Option Explicit On

Imports ZALDETIA.Contracts
Imports ZALDETIA.Data.Enumerations
Imports ZALDETIA.DataServer
Imports ZALDETIA.Services
Imports WeltaRia.DataInterface
Imports System
Imports System.Linq


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Starts from True and lowers the result through four condition rules plus a literal answer
    ''' check. Any one matching rule is enough to suppress.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case511(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
        Dim rc As Boolean
        Dim cond As Boolean
        rc = True
        ' Named conditions are read lazily: a CFNotSet flag says the CF value has not been
        ' computed yet. The wrapper is built fresh for this call, so the cache only spans this
        ' call.
        With New WindowInfo_WNAIE511(SourceWindow)
            ' Door Stopper
            If .CFNotSet_A11I517C3 Then
                ' CustomCondition is only called here, on first use. Clearing the flag afterwards
                ' makes later checks of the same name on this wrapper reuse the stored Boolean.
                .CF_A11I517C3 = CustomCondition("A11I517C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I517C3 = False
            End If
            ' Suppresses only when both A11I517C3 and A11I517C4 are false. If C3 is true, C4 is
            ' never evaluated.
            If Not .CF_A11I517C3 Then
                If .CFNotSet_A11I517C4 Then
                    .CF_A11I517C4 = CustomCondition("A11I517C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I517C4 = False
                End If
                If Not .CF_A11I517C4 Then
                    rc = False
                    ' The rule number and the already-lowered rc go to the history log together
                    ' with the assembly and instruction IDs.
                    AddHistoryLogEntryFilterRule(33223, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SuppressInstruction, BomHistoryTargets.CutList)
                End If
            End If

            ' Screen Assemby
            If .CFNotSet_ICAP263 Then
                .CF_ICAP263 = CustomCondition("ICAP263", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP263 = False
            End If
            ' A false ICAP263 condition on its own is enough to suppress the instruction here.
            If Not .CF_ICAP263 Then
                rc = False
                AddHistoryLogEntryFilterRule(58437, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SuppressInstruction, BomHistoryTargets.CutList)
            End If

            ' Door Stopper
            If .CFNotSet_A11I521Csa Then
                .CF_A11I521Csa = CustomCondition("A11I521Csa", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I521Csa = False
            End If
            ' The drywall rule computes (A11I521Csa And Not A11I520Cf) Or (A11I520Csa And Not
            ' A11I521Cf) step by step, so the Cf conditions are only evaluated when needed.
            ' Example: 521Csa true and 520Cf false gives cond True, and the second pair is
            ' skipped.
            cond = .CF_A11I521Csa ' Drywall
            If cond Then
                If .CFNotSet_A11I520Cf Then
                    .CF_A11I520Cf = CustomCondition("A11I520Cf", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I520Cf = False
                End If
                cond = Not .CF_A11I520Cf
            End If
            ' Runs when the first pair failed, either because 521Csa was false or because 520Cf
            ' was true. It then tries the mirrored pair.
            If Not cond Then
                If .CFNotSet_A11I520Csa Then
                    .CF_A11I520Csa = CustomCondition("A11I520Csa", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I520Csa = False
                End If
                cond = .CF_A11I520Csa
                If cond Then
                    If .CFNotSet_A11I521Cf Then
                        .CF_A11I521Cf = CustomCondition("A11I521Cf", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I521Cf = False
                    End If
                    cond = Not .CF_A11I521Cf
                End If
            End If
            ' The instruction is suppressed if either pair matched.
            If cond Then
                rc = False
                AddHistoryLogEntryFilterRule(58441, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SuppressInstruction, BomHistoryTargets.CutList)
            End If

            ' Handle Kit with Lever - None
            If .CFNotSet_AcI45C1 Then
                .CF_AcI45C1 = CustomCondition("AcI45C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_AcI45C1 = False
            End If
            ' The polarity is the reverse of the rules above: here a true condition suppresses.
            If .CF_AcI45C1 Then
                rc = False
                AddHistoryLogEntryFilterRule(64515, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SuppressInstruction, BomHistoryTargets.CutList)
            End If

            ' Wooden Door Stopper
            If .QV2_Frame_PVCMultipurposemouldingAnswer = "No Door Stopper" AndAlso .QV3_Frame_ExteriorFrameMaterialAnswer = "Wood" Then
                rc = False
                AddHistoryLogEntryFilterRule(66129, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SuppressInstruction, BomHistoryTargets.CutList)
            End If
        End With
        ' All rules have run by this point. A False result may carry more than one history entry.
        Return rc
    End Function


    ''' <summary>
    ''' Shaped like Case511 but with fewer and different rules. The first rule depends only on
    ''' A11I517C4, the screen rule also checks ICAP512, the drywall pairs use conditions 522/521,
    ''' and there is no wooden stopper check.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case516(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
        Dim rc As Boolean
        Dim cond As Boolean
        rc = True
        With New WindowInfo_WNAIE516(SourceWindow)
            ' Door Stopper
            If .CFNotSet_A11I517C4 Then
                .CF_A11I517C4 = CustomCondition("A11I517C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I517C4 = False
            End If
            ' There is no A11I517C3 guard here: a false C4 alone suppresses.
            If Not .CF_A11I517C4 Then
                rc = False
                AddHistoryLogEntryFilterRule(33226, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SuppressInstruction, BomHistoryTargets.CutList)
            End If

            ' Screen Assemby Or SelfStorage Door of KnockDown
            If .CFNotSet_ICAP263 Then
                .CF_ICAP263 = CustomCondition("ICAP263", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP263 = False
            End If
            ' The result is Not ICAP263 OrElse Not ICAP512, so the instruction is kept only when
            ' both conditions are true. ICAP512 is skipped when ICAP263 is already false.
            cond = Not .CF_ICAP263
            If Not cond Then
                If .CFNotSet_ICAP512 Then
                    .CF_ICAP512 = CustomCondition("ICAP512", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_ICAP512 = False
                End If
                cond = Not .CF_ICAP512
            End If
            If cond Then
                rc = False
                AddHistoryLogEntryFilterRule(58439, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SuppressInstruction, BomHistoryTargets.CutList)
            End If

            ' Disable Door Stopper for Drywall
            If .CFNotSet_A11I522Csa Then
                .CF_A11I522Csa = CustomCondition("A11I522Csa", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I522Csa = False
            End If
            ' This is the same two-pair pattern as in Case511, with the pairs (522Csa, 521Cf) and
            ' (521Csa, 522Cf). Example: 522Csa false and 521Csa true with 522Cf false gives cond
            ' True.
            cond = .CF_A11I522Csa ' Drywall
            If cond Then
                If .CFNotSet_A11I521Cf Then
                    .CF_A11I521Cf = CustomCondition("A11I521Cf", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I521Cf = False
                End If
                cond = Not .CF_A11I521Cf
            End If
            If Not cond Then
                If .CFNotSet_A11I521Csa Then
                    .CF_A11I521Csa = CustomCondition("A11I521Csa", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I521Csa = False
                End If
                cond = .CF_A11I521Csa
                If cond Then
                    If .CFNotSet_A11I522Cf Then
                        .CF_A11I522Cf = CustomCondition("A11I522Cf", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I522Cf = False
                    End If
                    cond = Not .CF_A11I522Cf
                End If
            End If
            If cond Then
                rc = False
                AddHistoryLogEntryFilterRule(58438, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SuppressInstruction, BomHistoryTargets.CutList)
            End If

            ' Handle Kit with Lever - None
            If .CFNotSet_AcI45C1 Then
                .CF_AcI45C1 = CustomCondition("AcI45C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_AcI45C1 = False
            End If
            ' A true AcI45C1 suppresses, and the rule logs its own number.
            If .CF_AcI45C1 Then
                rc = False
                AddHistoryLogEntryFilterRule(64516, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SuppressInstruction, BomHistoryTargets.CutList)
            End If
        End With
        Return rc
    End Function


    ''' <summary>
    ''' Combines the rules of Case516 and Case511. It has the C4-only stopper rule and the 522/521
    ''' drywall pairs of Case516, the single ICAP263 screen check of Case511, and also the wooden
    ''' stopper check.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case512(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
        Dim rc As Boolean
        Dim cond As Boolean
        rc = True
        With New WindowInfo_WNAIE512(SourceWindow)
            ' Door Stopper
            If .CFNotSet_A11I517C4 Then
                .CF_A11I517C4 = CustomCondition("A11I517C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I517C4 = False
            End If
            If Not .CF_A11I517C4 Then
                rc = False
                AddHistoryLogEntryFilterRule(33231, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SuppressInstruction, BomHistoryTargets.CutList)
            End If

            ' Screen Assemby
            If .CFNotSet_ICAP263 Then
                .CF_ICAP263 = CustomCondition("ICAP263", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_ICAP263 = False
            End If
            ' Unlike Case516, ICAP512 is not consulted: only ICAP263 matters.
            If Not .CF_ICAP263 Then
                rc = False
                AddHistoryLogEntryFilterRule(58440, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SuppressInstruction, BomHistoryTargets.CutList)
            End If

            ' Disable Door Stopper for Drywall
            If .CFNotSet_A11I522Csa Then
                .CF_A11I522Csa = CustomCondition("A11I522Csa", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I522Csa = False
            End If
            ' The pairs are (522Csa, 521Cf) then (521Csa, 522Cf), the same as in Case516, but the
            ' rule logs a different number.
            cond = .CF_A11I522Csa ' Drywall
            If cond Then
                If .CFNotSet_A11I521Cf Then
                    .CF_A11I521Cf = CustomCondition("A11I521Cf", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I521Cf = False
                End If
                cond = Not .CF_A11I521Cf
            End If
            If Not cond Then
                If .CFNotSet_A11I521Csa Then
                    .CF_A11I521Csa = CustomCondition("A11I521Csa", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I521Csa = False
                End If
                cond = .CF_A11I521Csa
                If cond Then
                    If .CFNotSet_A11I522Cf Then
                        .CF_A11I522Cf = CustomCondition("A11I522Cf", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I522Cf = False
                    End If
                    cond = Not .CF_A11I522Cf
                End If
            End If
            If cond Then
                rc = False
                AddHistoryLogEntryFilterRule(33233, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SuppressInstruction, BomHistoryTargets.CutList)
            End If

            ' Handle Kit with Lever - None
            If .CFNotSet_AcI45C1 Then
                .CF_AcI45C1 = CustomCondition("AcI45C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_AcI45C1 = False
            End If
            ' A true AcI45C1 suppresses, as in the other door cases.
            If .CF_AcI45C1 Then
                rc = False
                AddHistoryLogEntryFilterRule(64517, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SuppressInstruction, BomHistoryTargets.CutList)
            End If

            ' Wooden Door Stopper
            If .QV2_Frame_PVCMultipurposemouldingAnswer = "No Door Stopper" AndAlso .QV3_Frame_ExteriorFrameMaterialAnswer = "Wood" Then
                rc = False
                AddHistoryLogEntryFilterRule(66130, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SuppressInstruction, BomHistoryTargets.CutList)
            End If
        End With
        Return rc
    End Function


    ''' <summary>
    ''' Uses a single rule: the SC product type suppresses the instruction, and every other product
    ''' type keeps it.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case13(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
        Dim rc As Boolean
        rc = True
        With New WindowInfo_WNAIE13(SourceWindow)
            If .iPType = ProductTypes.SC Then
                rc = False
                AddHistoryLogEntryFilterRule(74633, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SuppressInstruction, BomHistoryTargets.CutList)
            End If
        End With
        Return rc
    End Function

    Private Function CSAssemblyInstructionFiltering_Case27(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
        Dim rc As Boolean
        rc = True
        With New WindowInfo_WNAIE27(SourceWindow)
            ' AndAlso binds tighter than OrElse, so this reads (FS And transom "Welded PVC") Or
            ' (series not 13, 14 or 16). Example: series 20 is suppressed whatever the product
            ' type; series 14 is suppressed only for FS with a welded PVC transom.
            If .iPType = ProductTypes.FS AndAlso .QV2_Frame_TransomFrameMaterialAnswer = "Welded PVC" OrElse Not .iSeriesID = 14 AndAlso Not .iSeriesID = 13 AndAlso Not .iSeriesID = 16 Then
                rc = False
                AddHistoryLogEntryFilterRule(53801, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SuppressInstruction, BomHistoryTargets.CutList)
            End If
        End With
        Return rc
    End Function


    ''' <summary>
    ''' Same rule as Case13, logged with its own rule number.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case14(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
        Dim rc As Boolean
        rc = True
        With New WindowInfo_WNAIE14(SourceWindow)
            If .iPType = ProductTypes.SC Then
                rc = False
                AddHistoryLogEntryFilterRule(74632, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SuppressInstruction, BomHistoryTargets.CutList)
            End If
        End With
        Return rc
    End Function


    ''' <summary>
    ''' Branches on AssemblyID as well as on window data. The rules cover assembly 13, assemblies 15
    ''' and 16, FS transom material, and a delegated group of assemblies.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case467(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
        Dim rc As Boolean
        Dim cond As Boolean
        rc = True
        ' A named variable is kept here rather than an anonymous With target because the same
        ' wrapper, and its cached conditions, is passed to the helper below.
        Dim winProps As New WindowInfo_WNAIE467(SourceWindow)
        With winProps
            ' Boxed
            If AssemblyID = 13 Then
                ' For assembly 13, the four conditions are checked in order, and each is evaluated
                ' only if the one before it was false.
                If .CFNotSet_A13I493Cfx Then
                    .CF_A13I493Cfx = CustomCondition("A13I493Cfx", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A13I493Cfx = False
                End If
                If Not .CF_A13I493Cfx Then
                    If .CFNotSet_A13I494Cfx Then
                        .CF_A13I494Cfx = CustomCondition("A13I494Cfx", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A13I494Cfx = False
                    End If
                    If Not .CF_A13I494Cfx Then
                        If .CFNotSet_A13I495Cfx Then
                            .CF_A13I495Cfx = CustomCondition("A13I495Cfx", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                            .CFNotSet_A13I495Cfx = False
                        End If
                        If Not .CF_A13I495Cfx Then
                            If .CFNotSet_A13I496Cfx Then
                                .CF_A13I496Cfx = CustomCondition("A13I496Cfx", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                                .CFNotSet_A13I496Cfx = False
                            End If
                            ' The instruction is suppressed only when all four conditions,
                            ' A13I493Cfx to A13I496Cfx, are false.
                            If Not .CF_A13I496Cfx Then
                                rc = False
                                AddHistoryLogEntryFilterRule(66028, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SuppressInstruction, BomHistoryTargets.CutList)
                            End If
                        End If
                    End If
                End If
            End If

            ' Roll In - No Window Sill
            cond = AssemblyID = 15
            ' cond ends up as (AssemblyID is 15 or 16) And AcI439Cfx. The condition is only
            ' computed for those two IDs.
            If cond Then
                If .CFNotSet_AcI439Cfx Then
                    .CF_AcI439Cfx = CustomCondition("AcI439Cfx", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_AcI439Cfx = False
                End If
                cond = .CF_AcI439Cfx
            End If
            ' Also reached for assembly 15 when AcI439Cfx is false. cond then becomes False,
            ' because 15 is not 16.
            If Not cond Then
                cond = AssemblyID = 16
                If cond Then
                    If .CFNotSet_AcI439Cfx Then
                        .CF_AcI439Cfx = CustomCondition("AcI439Cfx", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_AcI439Cfx = False
                    End If
                    cond = .CF_AcI439Cfx
                End If
            End If
            If cond Then
                rc = False
                AddHistoryLogEntryFilterRule(66029, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SuppressInstruction, BomHistoryTargets.CutList)
            End If

            ' For FS products, any transom answer other than the exact literal "Wood" suppresses,
            ' including an empty or "Unanswered" one.
            If .iPType = ProductTypes.FS AndAlso .QV2_Frame_TransomFrameMaterialAnswer <> "Wood" Then
                rc = False
                AddHistoryLogEntryFilterRule(53027, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SuppressInstruction, BomHistoryTargets.CutList)
            End If

            ' For these six assembly IDs, the AcI439Cfx rule is applied through the helper with a
            ' different logged rule number.
            If (AssemblyID = 29 OrElse AssemblyID = 48) OrElse (AssemblyID = 49) OrElse (AssemblyID = 164) OrElse (AssemblyID = 165) OrElse (AssemblyID = 166) Then
                ' The current rc is passed in and the result replaces it. The helper can only
                ' lower it, so an earlier False survives.
                rc = CSAssemblyInstructionFiltering_Case467_R66012(SourceWindow, AssemblyID, InstructionID, rc, winProps)
            End If
        End With

        Return rc
    End Function
    ''' <summary>
    ''' Applies one rule: a true AcI439Cfx suppresses. Otherwise the incoming rc is returned
    ''' unchanged. It reuses the cache on the caller's wrapper, so a value already computed there is
    ''' not recomputed.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case467_R66012(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, InstructionID As Integer, rc As Boolean, winProps As WindowInfo_WNAIE467) As Boolean
        If winProps.CFNotSet_AcI439Cfx Then
            winProps.CF_AcI439Cfx = CustomCondition("AcI439Cfx", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_AcI439Cfx = False
        End If
        If winProps.CF_AcI439Cfx Then
            rc = False
            AddHistoryLogEntryFilterRule(57648, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SuppressInstruction, BomHistoryTargets.CutList)
        End If
        Return rc
    End Function


    ''' <summary>
    ''' The first rule picks which glass answer to test from ShortDescriptionIDList. The second rule
    ''' applies only to assembly 52.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case577(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
        Dim rc As Boolean
        rc = True
        With New WindowInfo_WNAIE577(SourceWindow)
            'Mul-577:EVP-No
            If Not ShortDescriptionIDList.Contains(21) AndAlso .QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse ShortDescriptionIDList.Contains(21) AndAlso .QV4_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass" OrElse Not ShortDescriptionIDList.Contains(21) AndAlso .QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered" OrElse ShortDescriptionIDList.Contains(21) AndAlso .QV4_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered" Then
                ' Reached when the chosen glass answer is "No Glass" or "Unanswered". If
                ' ShortDescriptionIDList contains 21, the sidelite glass family answer is tested;
                ' otherwise the door glass family answer is. AndAlso binds tighter than OrElse,
                ' which gives these four groups.
                rc = False
                AddHistoryLogEntryFilterRule(47152, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SuppressInstruction, BomHistoryTargets.CutList)
            End If

            ' This rule can fire in addition to the glass rule, adding a second history entry.
            If AssemblyID = 52 AndAlso .QV6_UnitType_DirectSetSideliteOptionsAnswer = "Full Lite" Then
                rc = False
                AddHistoryLogEntryFilterRule(57601, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SuppressInstruction, BomHistoryTargets.CutList)
            End If
        End With
        Return rc
    End Function


    ''' <summary>
    ''' Same two rules as Case577, applied to the WNAIE576 wrapper and logged with their own rule
    ''' numbers.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case576(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer, InstructionID As Integer) As Boolean
        Dim rc As Boolean
        rc = True
        With New WindowInfo_WNAIE576(SourceWindow)
            'Mul-576:EVP-No
            If Not ShortDescriptionIDList.Contains(21) AndAlso .QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse ShortDescriptionIDList.Contains(21) AndAlso .QV4_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass" OrElse Not ShortDescriptionIDList.Contains(21) AndAlso .QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered" OrElse ShortDescriptionIDList.Contains(21) AndAlso .QV4_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered" Then
                ' Example: ShortDescriptionIDList without 21 and a door glass answer of
                ' "Unanswered" leads here, whatever the sidelite answer is.
                rc = False
                AddHistoryLogEntryFilterRule(47156, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SuppressInstruction, BomHistoryTargets.CutList)
            End If

            If AssemblyID = 52 AndAlso .QV6_UnitType_DirectSetSideliteOptionsAnswer = "Full Lite" Then
                rc = False
                AddHistoryLogEntryFilterRule(57602, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SuppressInstruction, BomHistoryTargets.CutList)
            End If
        End With
        ' True means no rule matched, so no history entry was written for this instruction.
        Return rc
    End Function


End Class
