' Decides whether a single assembly instruction should run for a given window while its bill of
' materials is built. Each function reads the window through its own window-info wrapper, starts
' from "execute", and then applies its rules in a fixed order. Each matching rule overwrites the
' result and records its rule number, the outcome, the assembly and instruction IDs and an
' action/target pair through the inherited AddHistoryLogEntryFilterRule. Because a later match
' overwrites an earlier one, the last rule that matches decides the returned value. When several
' rules match, each one still adds its own log entry.
Option Explicit On

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Keeps the instruction only for windows whose series ID is exactly 1. Any other value, such
    ''' as 2 or 0, returns False and logs rule 67775.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case759(ByVal SourceWindow As WeltaRia.AWindow, _
                                                            ByVal AssemblyID As Integer, _
                                                            ByVal InstructionID As Integer) _
                                                            As Boolean

        ' With no rule matching, the default True lets the instruction run.
        Dim bExecuteInstruction As Boolean = True

        ' The wrapper is built fresh on every call, so the fields read below reflect the window as
        ' it is at call time.
        Dim winInfo As New WindowInfo_WNAIE759(SourceWindow)

        ' Not applies to the whole comparison, because = binds tighter than Not in VB. The test
        ' therefore means "series ID is not 1".
        If Not winInfo.iSeriesID = 1 Then
            bExecuteInstruction = False
            AddHistoryLogEntryFilterRule(67775, bExecuteInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BomFilterInstructDisplay, BomHistoryTargets.BomFilterTargetOption)
        End If

        Return bExecuteInstruction

    End Function
    ''' <summary>
    ''' Same series-ID-equals-1 test as the neighbouring case, but it uses its own wrapper type and
    ''' logs rule 67774 when the window is filtered out.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case757(ByVal SourceWindow As WeltaRia.AWindow, _
                                                            ByVal AssemblyID As Integer, _
                                                            ByVal InstructionID As Integer) _
                                                            As Boolean

        Dim bExecuteInstruction As Boolean = True

        Dim winInfo As New WindowInfo_WNAIE757(SourceWindow)

        If Not winInfo.iSeriesID = 1 Then
            bExecuteInstruction = False
            AddHistoryLogEntryFilterRule(67774, bExecuteInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BomFilterInstructDisplay, BomHistoryTargets.BomFilterTargetOption)
        End If

        Return bExecuteInstruction

    End Function
    ''' <summary>
    ''' Disables the instruction unless the base product type mentions "Sliding", then re-enables it
    ''' for screen products. A screen therefore runs the instruction even when its base type is not
    ''' sliding.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case806(ByVal SourceWindow As WeltaRia.AWindow, _
                                                            ByVal AssemblyID As Integer, _
                                                            ByVal InstructionID As Integer) _
                                                            As Boolean

        Dim bExecuteInstruction As Boolean = True

        Dim winInfo As New WindowInfo_WNAIE806(SourceWindow)

        ' IsNullOrEmpty is checked first, so IndexOf is never called on Nothing; an empty or
        ' missing base type counts as not sliding. The match is case-insensitive and can occur
        ' anywhere in the text. For example, "Horizontal SLIDING" gives an index of 11 and stays
        ' enabled, while "Casement" gives -1 and is disabled with rule 68744.
        If Not (Not String.IsNullOrEmpty(winInfo.sBasePType) AndAlso winInfo.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
            bExecuteInstruction = False
            AddHistoryLogEntryFilterRule(68744, bExecuteInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BomFilterInstructDisplay, BomHistoryTargets.BomFilterTargetOption)
        End If
        ' This runs after the sliding test and overrides it. It is logged with the Execute action
        ' rather than Display to mark that it switched the instruction on.
        If winInfo.iPType = ProductTypes.Screen Then
            bExecuteInstruction = True
            AddHistoryLogEntryFilterRule(74634, bExecuteInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BomFilterInstructExecute, BomHistoryTargets.BomFilterTargetOption)
        End If

        Return bExecuteInstruction

    End Function
    ''' <summary>
    ''' Same sliding test with a screen override as the case above, logging rule 68745 when
    ''' disabling and rule 74635 when a screen re-enables it.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case807(ByVal SourceWindow As WeltaRia.AWindow, _
                                                            ByVal AssemblyID As Integer, _
                                                            ByVal InstructionID As Integer) _
                                                            As Boolean

        Dim bExecuteInstruction As Boolean = True

        Dim winInfo As New WindowInfo_WNAIE807(SourceWindow)

        If Not (Not String.IsNullOrEmpty(winInfo.sBasePType) AndAlso winInfo.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
            bExecuteInstruction = False
            AddHistoryLogEntryFilterRule(68745, bExecuteInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BomFilterInstructDisplay, BomHistoryTargets.BomFilterTargetOption)
        End If
        If winInfo.iPType = ProductTypes.Screen Then
            bExecuteInstruction = True
            AddHistoryLogEntryFilterRule(74635, bExecuteInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BomFilterInstructExecute, BomHistoryTargets.BomFilterTargetOption)
        End If

        Return bExecuteInstruction

    End Function
    ''' <summary>
    ''' Same sliding test with a screen override, logging rules 68746 and 74636.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case808(ByVal SourceWindow As WeltaRia.AWindow, _
                                                            ByVal AssemblyID As Integer, _
                                                            ByVal InstructionID As Integer) _
                                                            As Boolean

        Dim bExecuteInstruction As Boolean = True

        Dim winInfo As New WindowInfo_WNAIE808(SourceWindow)

        If Not (Not String.IsNullOrEmpty(winInfo.sBasePType) AndAlso winInfo.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
            bExecuteInstruction = False
            AddHistoryLogEntryFilterRule(68746, bExecuteInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BomFilterInstructDisplay, BomHistoryTargets.BomFilterTargetOption)
        End If
        If winInfo.iPType = ProductTypes.Screen Then
            bExecuteInstruction = True
            AddHistoryLogEntryFilterRule(74636, bExecuteInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BomFilterInstructExecute, BomHistoryTargets.BomFilterTargetOption)
        End If

        Return bExecuteInstruction

    End Function
    ''' <summary>
    ''' Same sliding test with a screen override, logging rules 68747 and 74637.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case809(ByVal SourceWindow As WeltaRia.AWindow, _
                                                            ByVal AssemblyID As Integer, _
                                                            ByVal InstructionID As Integer) _
                                                            As Boolean

        Dim bExecuteInstruction As Boolean = True

        Dim winInfo As New WindowInfo_WNAIE809(SourceWindow)

        If Not (Not String.IsNullOrEmpty(winInfo.sBasePType) AndAlso winInfo.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
            bExecuteInstruction = False
            AddHistoryLogEntryFilterRule(68747, bExecuteInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BomFilterInstructDisplay, BomHistoryTargets.BomFilterTargetOption)
        End If
        If winInfo.iPType = ProductTypes.Screen Then
            bExecuteInstruction = True
            AddHistoryLogEntryFilterRule(74637, bExecuteInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BomFilterInstructExecute, BomHistoryTargets.BomFilterTargetOption)
        End If

        Return bExecuteInstruction

    End Function
    ''' <summary>
    ''' Same sliding test with a screen override, logging rules 68748 and 74638.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case810(ByVal SourceWindow As WeltaRia.AWindow, _
                                                            ByVal AssemblyID As Integer, _
                                                            ByVal InstructionID As Integer) _
                                                            As Boolean

        Dim bExecuteInstruction As Boolean = True

        Dim winInfo As New WindowInfo_WNAIE810(SourceWindow)

        If Not (Not String.IsNullOrEmpty(winInfo.sBasePType) AndAlso winInfo.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
            bExecuteInstruction = False
            AddHistoryLogEntryFilterRule(68748, bExecuteInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BomFilterInstructDisplay, BomHistoryTargets.BomFilterTargetOption)
        End If
        If winInfo.iPType = ProductTypes.Screen Then
            bExecuteInstruction = True
            AddHistoryLogEntryFilterRule(74638, bExecuteInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BomFilterInstructExecute, BomHistoryTargets.BomFilterTargetOption)
        End If

        Return bExecuteInstruction

    End Function
    ''' <summary>
    ''' Has the same sliding test as its neighbours, but here the screen rule disables rather than
    ''' re-enables. The instruction runs only for sliding base types that are not screens.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case937(ByVal SourceWindow As WeltaRia.AWindow, _
                                                            ByVal AssemblyID As Integer, _
                                                            ByVal InstructionID As Integer) _
                                                            As Boolean

        Dim bExecuteInstruction As Boolean = True

        Dim winInfo As New WindowInfo_WNAIE937(SourceWindow)

        If Not (Not String.IsNullOrEmpty(winInfo.sBasePType) AndAlso winInfo.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
            bExecuteInstruction = False
            AddHistoryLogEntryFilterRule(72627, bExecuteInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BomFilterInstructDisplay, BomHistoryTargets.BomFilterTargetOption)
        End If
        ' A non-sliding screen matches both rules, so it is logged twice (72627, then 74639) and
        ' still returns False.
        If winInfo.iPType = ProductTypes.Screen Then
            bExecuteInstruction = False
            AddHistoryLogEntryFilterRule(74639, bExecuteInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BomFilterInstructDisplay, BomHistoryTargets.BomFilterTargetOption)
        End If

        Return bExecuteInstruction

    End Function
    ''' <summary>
    ''' Applies only the sliding base-type test, with no product-type override. A missing base type
    ''' or one without "Sliding" returns False and logs rule 69141.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case828(ByVal SourceWindow As WeltaRia.AWindow, _
                                                            ByVal AssemblyID As Integer, _
                                                            ByVal InstructionID As Integer) _
                                                            As Boolean

        Dim bExecuteInstruction As Boolean = True

        Dim winInfo As New WindowInfo_WNAIE828(SourceWindow)

        If Not (Not String.IsNullOrEmpty(winInfo.sBasePType) AndAlso winInfo.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
            bExecuteInstruction = False
            AddHistoryLogEntryFilterRule(69141, bExecuteInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BomFilterInstructDisplay, BomHistoryTargets.BomFilterTargetOption)
        End If

        Return bExecuteInstruction

    End Function
    ''' <summary>
    ''' Applies three rules in order: two disable rules based on frame answers, then an enable rule
    ''' for a specific door build that overrides both. All answer checks compare the stored answer
    ''' text exactly as written, including inch marks and colour codes.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case622(ByVal SourceWindow As WeltaRia.AWindow, _
                                                            ByVal AssemblyID As Integer, _
                                                            ByVal InstructionID As Integer) _
                                                            As Boolean

        Dim bExecuteInstruction As Boolean = True

        Dim winInfo As New WindowInfo_WNAIE622(SourceWindow)

        ' An exterior frame material that is unanswered or wood turns the instruction off before
        ' any of the detailed combinations are examined.
        If winInfo.QV2_Frame_ExteriorFrameMaterialAnswer = "Unanswered" OrElse
           winInfo.QV2_Frame_ExteriorFrameMaterialAnswer = "Wood" Then
            bExecuteInstruction = False
            AddHistoryLogEntryFilterRule(50473, bExecuteInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BomFilterInstructDisplay, BomHistoryTargets.BomFilterTargetOption)
        End If

        ' AndAlso binds tighter than OrElse, so each physical line is one all-must-match clause,
        ' and any single clause disables the instruction. The first clause repeats the wood case,
        ' so such a window is also logged as rule 53824. The remaining clauses need a PVC frame,
        ' "No Door Stopper" and White (#141), with a jamb of 7 1/4", 6 5/8" or 4 5/8". For
        ' assemblies other than 13 they also need a 1 1/4" frame thickness; assembly 13 instead
        ' needs a DoorSeries base type with iPConf 0.
        If winInfo.QV2_Frame_ExteriorFrameMaterialAnswer = "Wood" AndAlso winInfo.QV3_Frame_PVCMultipurposemouldingAnswer = "No Door Stopper" OrElse
           AssemblyID <> 13 AndAlso winInfo.QV4_Frame_FrameThicknessAnswer = "1 1/4""" AndAlso winInfo.QV5_Frame_JambWidthAnswer = "7 1/4"" (Standard Jamb Width - No Extension)" AndAlso winInfo.QV2_Frame_ExteriorFrameMaterialAnswer = "PVC" AndAlso winInfo.QV3_Frame_PVCMultipurposemouldingAnswer = "No Door Stopper" AndAlso winInfo.QV7_ColorFinish_FrameOptionsColorAnswer = "White (#141)" OrElse
           AssemblyID = 13 AndAlso winInfo.iBasePType = ProductTypes.DoorSeries AndAlso winInfo.iPConf = 0 AndAlso winInfo.QV5_Frame_JambWidthAnswer = "7 1/4"" (Standard Jamb Width - No Extension)" AndAlso winInfo.QV2_Frame_ExteriorFrameMaterialAnswer = "PVC" AndAlso winInfo.QV3_Frame_PVCMultipurposemouldingAnswer = "No Door Stopper" AndAlso winInfo.QV7_ColorFinish_FrameOptionsColorAnswer = "White (#141)" OrElse
           AssemblyID <> 13 AndAlso winInfo.QV4_Frame_FrameThicknessAnswer = "1 1/4""" AndAlso winInfo.QV5_Frame_JambWidthAnswer = "6 5/8"" (Standard Jamb Width - No Extension)" AndAlso winInfo.QV2_Frame_ExteriorFrameMaterialAnswer = "PVC" AndAlso winInfo.QV3_Frame_PVCMultipurposemouldingAnswer = "No Door Stopper" AndAlso winInfo.QV7_ColorFinish_FrameOptionsColorAnswer = "White (#141)" OrElse
           AssemblyID <> 13 AndAlso winInfo.QV4_Frame_FrameThicknessAnswer = "1 1/4""" AndAlso winInfo.QV5_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso winInfo.QV2_Frame_ExteriorFrameMaterialAnswer = "PVC" AndAlso winInfo.QV3_Frame_PVCMultipurposemouldingAnswer = "No Door Stopper" AndAlso winInfo.QV7_ColorFinish_FrameOptionsColorAnswer = "White (#141)" OrElse
           AssemblyID = 13 AndAlso winInfo.iBasePType = ProductTypes.DoorSeries AndAlso winInfo.iPConf = 0 AndAlso winInfo.QV5_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso winInfo.QV2_Frame_ExteriorFrameMaterialAnswer = "PVC" AndAlso winInfo.QV3_Frame_PVCMultipurposemouldingAnswer = "No Door Stopper" AndAlso winInfo.QV7_ColorFinish_FrameOptionsColorAnswer = "White (#141)" OrElse
           AssemblyID = 13 AndAlso winInfo.iBasePType = ProductTypes.DoorSeries AndAlso winInfo.iPConf = 0 AndAlso winInfo.QV5_Frame_JambWidthAnswer = "6 5/8"" (Standard Jamb Width - No Extension)" AndAlso winInfo.QV2_Frame_ExteriorFrameMaterialAnswer = "PVC" AndAlso winInfo.QV3_Frame_PVCMultipurposemouldingAnswer = "No Door Stopper" AndAlso winInfo.QV7_ColorFinish_FrameOptionsColorAnswer = "White (#141)" Then
            ' Example: assembly 5 with a 1 1/4" frame, a 6 5/8" jamb, PVC, "No Door Stopper" and
            ' White (#141) is disabled here. Assembly 13 with the same answers but iPConf 1
            ' matches none of the clauses.
            bExecuteInstruction = False
            AddHistoryLogEntryFilterRule(53824, bExecuteInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BomFilterInstructDisplay, BomHistoryTargets.BomFilterTargetOption)
        End If

        ' Checked last, so a Doors product with a welded PVC transom and a wood interior runs the
        ' instruction even if both earlier rules disabled it. The override is logged with the
        ' Execute action.
        If winInfo.iPType = ProductTypes.Doors AndAlso winInfo.QV8_Frame_TransomFrameMaterialAnswer = "Welded PVC" AndAlso winInfo.QV9_Frame_InteriorFrameMaterialAnswer = "Wood Inside" Then
            bExecuteInstruction = True
            AddHistoryLogEntryFilterRule(53825, bExecuteInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BomFilterInstructExecute, BomHistoryTargets.BomFilterTargetOption)
        End If

        Return bExecuteInstruction

    End Function
    ''' <summary>
    ''' Keeps the instruction only when the slab material is "Fiberglass" and the staining mode is
    ''' "Staining Kit".
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case694(ByVal SourceWindow As WeltaRia.AWindow, _
                                                            ByVal AssemblyID As Integer, _
                                                            ByVal InstructionID As Integer) _
                                                            As Boolean

        Dim bExecuteInstruction As Boolean = True

        Dim winInfo As New WindowInfo_WNAIE694(SourceWindow)

        ' Read as (not fiberglass) OrElse (not staining kit AndAlso fiberglass). A non-fiberglass
        ' slab fails through the first clause alone. A fiberglass slab fails only if its staining
        ' mode differs, so fiberglass with "Staining Kit" is the single combination that stays
        ' enabled.
        If Not winInfo.QV2_UnitType_SlabMaterialAnswer = "Fiberglass" OrElse
           Not winInfo.QV4_ColorFinish_StainingmodeAnswer = "Staining Kit" AndAlso winInfo.QV2_UnitType_SlabMaterialAnswer = "Fiberglass" Then
            bExecuteInstruction = False
            AddHistoryLogEntryFilterRule(60949, bExecuteInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BomFilterInstructDisplay, BomHistoryTargets.BomFilterTargetOption)
        End If

        Return bExecuteInstruction

    End Function
    ''' <summary>
    ''' Identical slab and staining test to the case above, with its own wrapper type and log rule
    ''' 60950.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case695(ByVal SourceWindow As WeltaRia.AWindow, _
                                                            ByVal AssemblyID As Integer, _
                                                            ByVal InstructionID As Integer) _
                                                            As Boolean

        Dim bExecuteInstruction As Boolean = True

        Dim winInfo As New WindowInfo_WNAIE695(SourceWindow)

        If Not winInfo.QV2_UnitType_SlabMaterialAnswer = "Fiberglass" OrElse
           Not winInfo.QV4_ColorFinish_StainingmodeAnswer = "Staining Kit" AndAlso winInfo.QV2_UnitType_SlabMaterialAnswer = "Fiberglass" Then
            bExecuteInstruction = False
            AddHistoryLogEntryFilterRule(60950, bExecuteInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BomFilterInstructDisplay, BomHistoryTargets.BomFilterTargetOption)
        End If

        Return bExecuteInstruction

    End Function
    ''' <summary>
    ''' Follows the same frame combinations as the earlier wood/PVC case, but has no
    ''' unanswered-or-wood precheck and no assembly-13 or door-series clauses. Every clause here
    ''' applies to any assembly.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case426(ByVal SourceWindow As WeltaRia.AWindow, _
                                                            ByVal AssemblyID As Integer, _
                                                            ByVal InstructionID As Integer) _
                                                            As Boolean

        Dim bExecuteInstruction As Boolean = True

        Dim winInfo As New WindowInfo_WNAIE426(SourceWindow)

        ' As above, each line is one AndAlso clause joined by OrElse. A wood frame with "No Door
        ' Stopper", or a 1 1/4" PVC frame in White (#141) with "No Door Stopper" and one of the
        ' three listed jamb widths, disables the instruction with rule 53777.
        If winInfo.QV2_Frame_ExteriorFrameMaterialAnswer = "Wood" AndAlso winInfo.QV3_Frame_PVCMultipurposemouldingAnswer = "No Door Stopper" OrElse
           winInfo.QV4_Frame_FrameThicknessAnswer = "1 1/4""" AndAlso winInfo.QV5_Frame_JambWidthAnswer = "7 1/4"" (Standard Jamb Width - No Extension)" AndAlso winInfo.QV2_Frame_ExteriorFrameMaterialAnswer = "PVC" AndAlso winInfo.QV3_Frame_PVCMultipurposemouldingAnswer = "No Door Stopper" AndAlso winInfo.QV7_ColorFinish_FrameOptionsColorAnswer = "White (#141)" OrElse
           winInfo.QV4_Frame_FrameThicknessAnswer = "1 1/4""" AndAlso winInfo.QV5_Frame_JambWidthAnswer = "6 5/8"" (Standard Jamb Width - No Extension)" AndAlso winInfo.QV2_Frame_ExteriorFrameMaterialAnswer = "PVC" AndAlso winInfo.QV3_Frame_PVCMultipurposemouldingAnswer = "No Door Stopper" AndAlso winInfo.QV7_ColorFinish_FrameOptionsColorAnswer = "White (#141)" OrElse
           winInfo.QV4_Frame_FrameThicknessAnswer = "1 1/4""" AndAlso winInfo.QV5_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso winInfo.QV2_Frame_ExteriorFrameMaterialAnswer = "PVC" AndAlso winInfo.QV3_Frame_PVCMultipurposemouldingAnswer = "No Door Stopper" AndAlso winInfo.QV7_ColorFinish_FrameOptionsColorAnswer = "White (#141)" Then
            bExecuteInstruction = False
            AddHistoryLogEntryFilterRule(53777, bExecuteInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BomFilterInstructDisplay, BomHistoryTargets.BomFilterTargetOption)
        End If

        ' Unlike the similar earlier case, a Doors product with a welded PVC transom disables the
        ' instruction here instead of enabling it. The interior frame material is not checked, and
        ' a window matching both rules gets two log entries.
        If winInfo.iPType = ProductTypes.Doors AndAlso winInfo.QV8_Frame_TransomFrameMaterialAnswer = "Welded PVC" Then
            bExecuteInstruction = False
            AddHistoryLogEntryFilterRule(53833, bExecuteInstruction, AssemblyID, InstructionID, -1, -1, BomHistoryActions.BomFilterInstructDisplay, BomHistoryTargets.BomFilterTargetOption)
        End If

        Return bExecuteInstruction

    End Function

End Class
