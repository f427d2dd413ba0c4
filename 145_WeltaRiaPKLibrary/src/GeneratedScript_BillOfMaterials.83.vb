' Decides, for one window, whether a given assembly instruction stays in the bill of materials.
' Each private function wraps the source window in its own WindowInfo view, runs a fixed series of
' tests on its answers, product type and configuration, and returns False to drop the instruction
' or True to keep it. Every test that changes the outcome writes a history entry through
' AddHistoryLogEntryFilterRule with its rule number, the result as text and either
' AssemblyFilteredOut or AssemblyForced. An earlier failure does not stop later tests, so one call
' can log several filtered-out entries, and a later forcing test can turn an earlier False back
' into True. Custom conditions are fetched through CustomCondition only when first needed, and a
' CFNotSet flag on the view records that the value is now stored.
Option Strict Off
Option Explicit On

Imports WeltaRia.Interface
Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials
#Region "CSASSEMBLY_INSTRUCTION_FILTERING_CASE_AND_INSTRUCTION_GROUP_SUPPORT"
    ''' <summary>
    ''' Drops the instruction when the product configuration is invalid, or when the product type
    ''' text contains "Sliding" in any letter case. Both checks always run, so a sliding window with
    ''' an invalid configuration logs rules 27038 and 53170 and returns False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case454(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        ' Starts as True so that an instruction with no failing test is kept; each failing test
        ' sets False and nothing in this method sets it back.
        Dim bSuccessfulSoFar As Boolean = True
        Dim SI = SourceWindow
        ' The view is built fresh from the source window on each call, and the checks read its
        ' properties through the With block.
        With New WindowInfo_WNAIE454(SI)
            If .iPConf = ProductConfigurations.op_Invalid Then
                bSuccessfulSoFar = False
                ' The result is passed as text, so filtered-out entries record "False"; every rule
                ' in this class passes the same two -1 arguments.
                Me.AddHistoryLogEntryFilterRule(27038, bSuccessfulSoFar.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssemblyFilteredOut, BomHistoryTargets.Assembly)
            End If
            ' Filters out only a non-empty type that contains "Sliding": for "sliding patio"
            ' IndexOf returns 0, the inner test is False and Not makes it True. For Nothing or "",
            ' OrElse stops before IndexOf, so IndexOf is never called on a null string.
            If Not (String.IsNullOrEmpty(.sPType) OrElse .sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0) Then
                bSuccessfulSoFar = False
                Me.AddHistoryLogEntryFilterRule(53170, bSuccessfulSoFar.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssemblyFilteredOut, BomHistoryTargets.Assembly)
            End If
        End With
        Return bSuccessfulSoFar

    End Function
    ''' <summary>
    ''' Runs the same two tests as Case454 under its own rule numbers, plus a third that drops the
    ''' instruction when the mulling construction answer is exactly "Box to Box - Modular".
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case461(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bSuccessfulSoFar As Boolean = True
        Dim SI = SourceWindow
        With New WindowInfo_WNAIE461(SI)
            If .iPConf = ProductConfigurations.op_Invalid Then
                bSuccessfulSoFar = False
                Me.AddHistoryLogEntryFilterRule(27045, bSuccessfulSoFar.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssemblyFilteredOut, BomHistoryTargets.Assembly)
            End If
            If Not (String.IsNullOrEmpty(.sPType) OrElse .sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0) Then
                bSuccessfulSoFar = False
                Me.AddHistoryLogEntryFilterRule(53171, bSuccessfulSoFar.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssemblyFilteredOut, BomHistoryTargets.Assembly)
            End If
            ' The whole answer must equal this text; an answer that merely contains it does not
            ' match, unlike the IndexOf test above.
            If .QV2_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular" Then
                bSuccessfulSoFar = False
                Me.AddHistoryLogEntryFilterRule(57793, bSuccessfulSoFar.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssemblyFilteredOut, BomHistoryTargets.Assembly)
            End If
        End With
        Return bSuccessfulSoFar

    End Function
    ''' <summary>
    ''' Requires the combination configuration: any other value, op_Invalid included, drops the
    ''' instruction. This is stricter than Case454, which rejects only op_Invalid.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case455(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bSuccessfulSoFar As Boolean = True
        Dim SI = SourceWindow
        With New WindowInfo_WNAIE455(SI)
            If .iPConf <> ProductConfigurations.op_Combination Then
                bSuccessfulSoFar = False
                Me.AddHistoryLogEntryFilterRule(27039, bSuccessfulSoFar.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssemblyFilteredOut, BomHistoryTargets.Assembly)
            End If
            If Not (String.IsNullOrEmpty(.sPType) OrElse .sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0) Then
                bSuccessfulSoFar = False
                Me.AddHistoryLogEntryFilterRule(53172, bSuccessfulSoFar.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssemblyFilteredOut, BomHistoryTargets.Assembly)
            End If
        End With
        Return bSuccessfulSoFar

    End Function
    ''' <summary>
    ''' Joins Case455's configuration and sliding tests with Case461's box-to-box test, each logged
    ''' under its own rule number.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case462(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bSuccessfulSoFar As Boolean = True
        Dim SI = SourceWindow
        With New WindowInfo_WNAIE462(SI)
            If .iPConf <> ProductConfigurations.op_Combination Then
                bSuccessfulSoFar = False
                Me.AddHistoryLogEntryFilterRule(27046, bSuccessfulSoFar.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssemblyFilteredOut, BomHistoryTargets.Assembly)
            End If
            If Not (String.IsNullOrEmpty(.sPType) OrElse .sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0) Then
                bSuccessfulSoFar = False
                Me.AddHistoryLogEntryFilterRule(53173, bSuccessfulSoFar.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssemblyFilteredOut, BomHistoryTargets.Assembly)
            End If
            If .QV2_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular" Then
                bSuccessfulSoFar = False
                Me.AddHistoryLogEntryFilterRule(57794, bSuccessfulSoFar.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssemblyFilteredOut, BomHistoryTargets.Assembly)
            End If
        End With
        Return bSuccessfulSoFar

    End Function
    ''' <summary>
    ''' Applies only to non-architectural products; for any other product type it returns True
    ''' without evaluating the custom condition at all.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case1127(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bSuccessfulSoFar As Boolean = True
        Dim SI = SourceWindow
        With New WindowInfo_WNAIE1127(SI)
            If .iPType = ProductTypes.NonArchitectural Then
                ' Evaluates IsThisWindowTheMainUnit at most once on this view: the result is
                ' stored in CF_IsThisWindowTheMainUnit and the CFNotSet flag is cleared, so any
                ' later read on the same object uses the stored value.
                If .CFNotSet_IsThisWindowTheMainUnit Then
                    ' The condition receives a new parameter object that wraps the original
                    ' SourceWindow, not the WindowInfo view.
                    .CF_IsThisWindowTheMainUnit = CustomCondition("IsThisWindowTheMainUnit", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_IsThisWindowTheMainUnit = False
                End If
                ' A non-architectural window that is not the main unit is dropped under rule
                ' 88380.
                If Not .CF_IsThisWindowTheMainUnit Then
                    bSuccessfulSoFar = False
                    Me.AddHistoryLogEntryFilterRule(88380, bSuccessfulSoFar.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssemblyFilteredOut, BomHistoryTargets.Assembly)
                End If
            End If
        End With
        Return bSuccessfulSoFar

    End Function
#End Region


    ''' <summary>
    ''' Combines a branding filter with a forcing rule. The forcing rule runs second and sets True
    ''' outright, so it can override a branding failure, and the log then holds both the
    ''' filtered-out entry and the forced entry.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case865(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bSuccessfulSoFar As Boolean = True
        Dim SI = SourceWindow
        With New WindowInfo_WNAIE865(SI)
            ' Keeps only four accepted branding answers; any other value, including an empty or
            ' Nothing answer, fails. For example, an answer outside the four sets False and logs
            ' rule 70244.
            If .QV2_UnitType_ProductBrandingAnswer <> "Nuance" AndAlso .QV2_UnitType_ProductBrandingAnswer <> "Omega" AndAlso .QV2_UnitType_ProductBrandingAnswer <> "Classic" AndAlso .QV2_UnitType_ProductBrandingAnswer <> "Oreana" Then
                bSuccessfulSoFar = False
                Me.AddHistoryLogEntryFilterRule(70244, bSuccessfulSoFar.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssemblyFilteredOut, BomHistoryTargets.Assembly)
            End If
            ' Reverses the sliding test used by the other cases: this branch runs when the type is
            ' empty or lacks "sliding", so sliding products never reach the custom condition.
            If String.IsNullOrEmpty(.sPType) OrElse .sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0 Then
                If .CFNotSet_IsClientD1994 Then
                    .CF_IsClientD1994 = CustomCondition("IsClientD1994", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_IsClientD1994 = False
                End If
                ' Forcing: a true IsClientD1994 result sets True and logs AssemblyForced under
                ' rule 73770. Trace: an unaccepted branding answer, type "Casement" and a true
                ' condition give False, then True, so the method returns True.
                If .CF_IsClientD1994 Then
                    bSuccessfulSoFar = True
                    Me.AddHistoryLogEntryFilterRule(73770, bSuccessfulSoFar.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssemblyForced, BomHistoryTargets.Assembly)
                End If
            End If
        End With
        Return bSuccessfulSoFar

    End Function

    ''' <summary>
    ''' Starts from an unconditional drop and keeps the instruction only if the applicable U-value
    ''' lies in the accepted range, so the outcome depends solely on the second test.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case662(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bSuccessfulSoFar As Boolean = True
        Dim SI = SourceWindow
        With New WindowInfo_WNAIE662(SI)
            ' This branch is always taken, so rule 55890 is logged as filtered out on every call
            ' before the forcing test runs.
            If True Then
                bSuccessfulSoFar = False
                Me.AddHistoryLogEntryFilterRule(55890, bSuccessfulSoFar.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssemblyFilteredOut, BomHistoryTargets.Assembly)
            End If
            ' AndAlso binds tighter than OrElse, so this reads as (not a door system and door
            ' panel value in (0, 9999]) or (door system and sidelite value in (0, 9999]). For
            ' example, a non-door product with a door panel value of 1.8 is forced, while one with
            ' 0 stays dropped. The lower bound is exclusive and 9999 itself is accepted.
            If Not (.iPType = ProductTypes.DoorSystem) AndAlso .QV2_DoorPanel_UvaluemetricFloatValue > 0.0F AndAlso .QV2_DoorPanel_UvaluemetricFloatValue <= 9999.0F OrElse .iPType = ProductTypes.DoorSystem AndAlso .QV4_SidelitePanel_SideliteUvaluemetricFloatValue > 0.0F AndAlso .QV4_SidelitePanel_SideliteUvaluemetricFloatValue <= 9999.0F Then
                bSuccessfulSoFar = True
                Me.AddHistoryLogEntryFilterRule(55833, bSuccessfulSoFar.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssemblyForced, BomHistoryTargets.Assembly)
            End If
        End With
        Return bSuccessfulSoFar

    End Function

#Region "CSASSEMBLY_INSTRUCTION_FILTERING_CASE_AND_INSTRUCTION_GROUP_SUPPORT"
    ''' <summary>
    ''' Drops the instruction for a non-architectural product whose transom frame material answer is
    ''' "Welded PVC". Both parts must hold, so the same material on another product type keeps the
    ''' instruction.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case429(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bSuccessfulSoFar As Boolean = True
        Dim SI = SourceWindow
        With New WindowInfo_WNAIE429(SI)
            If .iPType = ProductTypes.NonArchitectural AndAlso .QV2_Frame_TransomFrameMaterialAnswer = "Welded PVC" Then
                bSuccessfulSoFar = False
                Me.AddHistoryLogEntryFilterRule(53827, bSuccessfulSoFar.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssemblyFilteredOut, BomHistoryTargets.Assembly)
            End If
        End With
        Return bSuccessfulSoFar

    End Function
    ''' <summary>
    ''' Runs the same test as Case429, logged under rule 53835 instead of 53827.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case439(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bSuccessfulSoFar As Boolean = True
        Dim SI = SourceWindow
        With New WindowInfo_WNAIE439(SI)
            If .iPType = ProductTypes.NonArchitectural AndAlso .QV2_Frame_TransomFrameMaterialAnswer = "Welded PVC" Then
                bSuccessfulSoFar = False
                Me.AddHistoryLogEntryFilterRule(53835, bSuccessfulSoFar.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssemblyFilteredOut, BomHistoryTargets.Assembly)
            End If
        End With
        Return bSuccessfulSoFar

    End Function
    ''' <summary>
    ''' Keeps the instruction only when all three tests pass: the jamb width answer is the
    ''' jamb-extension option, the transom is not welded PVC on a non-architectural product, and the
    ''' custom exterior extension depth is positive.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case525(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bSuccessfulSoFar As Boolean = True
        Dim SI = SourceWindow
        With New WindowInfo_WNAIE525(SI)
            ' Only this exact option passes; every other jamb width answer fails with rule 43460.
            If .QV2_Frame_JambWidthAnswer <> "Other (Jamb Extension Included)" Then
                bSuccessfulSoFar = False
                Me.AddHistoryLogEntryFilterRule(43460, bSuccessfulSoFar.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssemblyFilteredOut, BomHistoryTargets.Assembly)
            End If
            ' Reads the QV3_ transom answer, not the QV2_ one used by Case429 and Case439, so
            ' copying one of those tests here would read a different property.
            If .iPType = ProductTypes.NonArchitectural AndAlso .QV3_Frame_TransomFrameMaterialAnswer = "Welded PVC" Then
                bSuccessfulSoFar = False
                Me.AddHistoryLogEntryFilterRule(53862, bSuccessfulSoFar.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssemblyFilteredOut, BomHistoryTargets.Assembly)
            End If
            ' Zero counts as failing: a depth of 0.0 fails with rule 60303 just as a negative one
            ' does, and only values above zero pass.
            If .QV4_Frame_CustomExteriorJambExtensionDepthFloatValue <= 0.0F Then
                bSuccessfulSoFar = False
                Me.AddHistoryLogEntryFilterRule(60303, bSuccessfulSoFar.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssemblyFilteredOut, BomHistoryTargets.Assembly)
            End If
        End With
        Return bSuccessfulSoFar

    End Function
    ''' <summary>
    ''' Drops the instruction when the brickmould or nail fin answer is "None" or "Unanswered"; any
    ''' other answer, including an empty string, keeps it.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case113(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bSuccessfulSoFar As Boolean = True
        Dim SI = SourceWindow
        With New WindowInfo_WNAIE113(SI)
            If .QV2_Frame_BrickmouldorNailFinAnswer = "None" OrElse .QV2_Frame_BrickmouldorNailFinAnswer = "Unanswered" Then
                bSuccessfulSoFar = False
                Me.AddHistoryLogEntryFilterRule(24899, bSuccessfulSoFar.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssemblyFilteredOut, BomHistoryTargets.Assembly)
            End If
        End With
        Return bSuccessfulSoFar

    End Function
#End Region


    ''' <summary>
    ''' Keeps the instruction if any of A11I517C2, A11I517C3 or A11I517C4 is true, and drops it only
    ''' when all three are false. The nesting short-circuits: C3 is evaluated only if C2 is false,
    ''' and C4 only if C3 is also false. For example, C2 false and C3 true returns True without ever
    ''' calling CustomCondition for C4.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case534(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bSuccessfulSoFar As Boolean = True
        Dim SI = SourceWindow
        With New WindowInfo_WNAIE534(SI)
            ' Follows the same lazy pattern used throughout: ask CustomCondition once, store the
            ' answer, then clear the flag.
            If .CFNotSet_A11I517C2 Then
                .CF_A11I517C2 = CustomCondition("A11I517C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I517C2 = False
            End If
            If Not .CF_A11I517C2 Then
                If .CFNotSet_A11I517C3 Then
                    .CF_A11I517C3 = CustomCondition("A11I517C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I517C3 = False
                End If
                If Not .CF_A11I517C3 Then
                    If .CFNotSet_A11I517C4 Then
                        .CF_A11I517C4 = CustomCondition("A11I517C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I517C4 = False
                    End If
                    If Not .CF_A11I517C4 Then
                        ' Reached only when all three conditions are false, and logged under rule
                        ' 79981.
                        bSuccessfulSoFar = False
                        Me.AddHistoryLogEntryFilterRule(79981, bSuccessfulSoFar.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssemblyFilteredOut, BomHistoryTargets.Assembly)
                    End If
                End If
            End If
        End With
        Return bSuccessfulSoFar

    End Function
    ''' <summary>
    ''' Runs a shorter form of the Case534 chain that starts at A11I517C3: the instruction is
    ''' dropped only when both C3 and C4 are false, and C2 is never consulted.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case535(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bSuccessfulSoFar As Boolean = True
        Dim SI = SourceWindow
        With New WindowInfo_WNAIE535(SI)
            If .CFNotSet_A11I517C3 Then
                .CF_A11I517C3 = CustomCondition("A11I517C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I517C3 = False
            End If
            If Not .CF_A11I517C3 Then
                If .CFNotSet_A11I517C4 Then
                    .CF_A11I517C4 = CustomCondition("A11I517C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I517C4 = False
                End If
                If Not .CF_A11I517C4 Then
                    bSuccessfulSoFar = False
                    Me.AddHistoryLogEntryFilterRule(79982, bSuccessfulSoFar.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssemblyFilteredOut, BomHistoryTargets.Assembly)
                End If
            End If
        End With
        Return bSuccessfulSoFar

    End Function
    ''' <summary>
    ''' Runs the last link of the chain on its own: the instruction survives only if A11I517C4 is
    ''' true.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case536(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bSuccessfulSoFar As Boolean = True
        Dim SI = SourceWindow
        With New WindowInfo_WNAIE536(SI)
            If .CFNotSet_A11I517C4 Then
                .CF_A11I517C4 = CustomCondition("A11I517C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I517C4 = False
            End If
            If Not .CF_A11I517C4 Then
                bSuccessfulSoFar = False
                Me.AddHistoryLogEntryFilterRule(79983, bSuccessfulSoFar.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssemblyFilteredOut, BomHistoryTargets.Assembly)
            End If
        End With
        Return bSuccessfulSoFar

    End Function
    ''' <summary>
    ''' Runs the same three-condition chain as Case534, differing only in logging rule 79984.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case498(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bSuccessfulSoFar As Boolean = True
        Dim SI = SourceWindow
        With New WindowInfo_WNAIE498(SI)
            If .CFNotSet_A11I517C2 Then
                .CF_A11I517C2 = CustomCondition("A11I517C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I517C2 = False
            End If
            If Not .CF_A11I517C2 Then
                If .CFNotSet_A11I517C3 Then
                    .CF_A11I517C3 = CustomCondition("A11I517C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I517C3 = False
                End If
                If Not .CF_A11I517C3 Then
                    If .CFNotSet_A11I517C4 Then
                        .CF_A11I517C4 = CustomCondition("A11I517C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I517C4 = False
                    End If
                    If Not .CF_A11I517C4 Then
                        bSuccessfulSoFar = False
                        Me.AddHistoryLogEntryFilterRule(79984, bSuccessfulSoFar.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssemblyFilteredOut, BomHistoryTargets.Assembly)
                    End If
                End If
            End If
        End With
        Return bSuccessfulSoFar

    End Function
    ''' <summary>
    ''' Runs the same two-condition chain as Case535, logging rule 79985.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case972(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bSuccessfulSoFar As Boolean = True
        Dim SI = SourceWindow
        With New WindowInfo_WNAIE972(SI)
            If .CFNotSet_A11I517C3 Then
                .CF_A11I517C3 = CustomCondition("A11I517C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I517C3 = False
            End If
            If Not .CF_A11I517C3 Then
                If .CFNotSet_A11I517C4 Then
                    .CF_A11I517C4 = CustomCondition("A11I517C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I517C4 = False
                End If
                If Not .CF_A11I517C4 Then
                    bSuccessfulSoFar = False
                    Me.AddHistoryLogEntryFilterRule(79985, bSuccessfulSoFar.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssemblyFilteredOut, BomHistoryTargets.Assembly)
                End If
            End If
        End With
        Return bSuccessfulSoFar

    End Function
    ''' <summary>
    ''' Runs the same three-condition chain as Case534 and Case498, logging rule 79987.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case494(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bSuccessfulSoFar As Boolean = True
        Dim SI = SourceWindow
        With New WindowInfo_WNAIE494(SI)
            If .CFNotSet_A11I517C2 Then
                .CF_A11I517C2 = CustomCondition("A11I517C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I517C2 = False
            End If
            If Not .CF_A11I517C2 Then
                If .CFNotSet_A11I517C3 Then
                    .CF_A11I517C3 = CustomCondition("A11I517C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I517C3 = False
                End If
                If Not .CF_A11I517C3 Then
                    If .CFNotSet_A11I517C4 Then
                        .CF_A11I517C4 = CustomCondition("A11I517C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                        .CFNotSet_A11I517C4 = False
                    End If
                    If Not .CF_A11I517C4 Then
                        bSuccessfulSoFar = False
                        Me.AddHistoryLogEntryFilterRule(79987, bSuccessfulSoFar.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssemblyFilteredOut, BomHistoryTargets.Assembly)
                    End If
                End If
            End If
        End With
        Return bSuccessfulSoFar

    End Function
    ''' <summary>
    ''' Runs the same C3-then-C4 chain as Case535 and Case972, logging rule 79988.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case499(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bSuccessfulSoFar As Boolean = True
        Dim SI = SourceWindow
        With New WindowInfo_WNAIE499(SI)
            If .CFNotSet_A11I517C3 Then
                .CF_A11I517C3 = CustomCondition("A11I517C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I517C3 = False
            End If
            If Not .CF_A11I517C3 Then
                If .CFNotSet_A11I517C4 Then
                    .CF_A11I517C4 = CustomCondition("A11I517C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I517C4 = False
                End If
                If Not .CF_A11I517C4 Then
                    bSuccessfulSoFar = False
                    Me.AddHistoryLogEntryFilterRule(79988, bSuccessfulSoFar.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssemblyFilteredOut, BomHistoryTargets.Assembly)
                End If
            End If
        End With
        Return bSuccessfulSoFar

    End Function
    ''' <summary>
    ''' Runs a single C4 test like Case536, logging rule 79986. Rule numbers in this group do not
    ''' follow the order of the case numbers, so check each method for its own number.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case973(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
        Dim bSuccessfulSoFar As Boolean = True
        Dim SI = SourceWindow
        With New WindowInfo_WNAIE973(SI)
            If .CFNotSet_A11I517C4 Then
                .CF_A11I517C4 = CustomCondition("A11I517C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I517C4 = False
            End If
            If Not .CF_A11I517C4 Then
                bSuccessfulSoFar = False
                Me.AddHistoryLogEntryFilterRule(79986, bSuccessfulSoFar.ToString, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AssemblyFilteredOut, BomHistoryTargets.Assembly)
            End If
        End With
        Return bSuccessfulSoFar

    End Function

End Class
