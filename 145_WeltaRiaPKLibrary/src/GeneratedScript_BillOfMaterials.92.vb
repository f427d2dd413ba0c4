' Holds assembly-level bill-of-materials filter rules. Each private function decides, for one
' window case, whether an assembly and part stay in the build. Every function wraps the source
' window in its case-specific WindowInfo object, starts from include (True) and runs its rules in
' order, clearing the result when a series number, a custom condition or a questionnaire answer
' does not match. No rule returns early or sets the result back to True, so the outcome is the AND
' of all rules, and every failing rule writes its own entry through AddHistoryLogEntryFilterRule.
' PartID is only passed to that log call, while AssemblyID also selects which rules apply.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Assembly Filtering Rules"
#Region "issue 177"
    ''' <summary>
    ''' Excludes for series 1 or 18 and includes for every other series; for example series 18
    ''' returns False after logging rule 69830, while series 2 returns True with no log entry.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case468(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim bAssembyFiltered As Boolean = True 'return false to exclude, true to include
        With New WindowInfo_WNPE468(SourceWindow) : If .iSeriesID = 1 OrElse .iSeriesID = 18 Then
                'Assembly Filter: Exclude HOOK
                bAssembyFiltered = False
                ' The log call receives the already cleared result, the assembly and the part; the
                ' fourth argument is left to its default.
                AddHistoryLogEntryFilterRule(69830, bAssembyFiltered, AssemblyID, , PartID)
            End If
        End With
        Return bAssembyFiltered
    End Function
#End Region
#Region "issue 178"
    ''' <summary>
    ''' Combines a series allow-list with a per-assembly check on the operating panel answer; the
    ''' answer rules only touch assemblies 127 and 128, so every other assembly depends on the
    ''' series alone.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case516(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim bAssembyFiltered As Boolean = True 'return false to exclude, true to include

        With New WindowInfo_WNPE516(SourceWindow)
            ' Only series 2, 4, 19, 22, 23 and 24 pass; any other series, including 1 and 18,
            ' excludes every assembly of this case.
            If .iSeriesID <> 4 AndAlso .iSeriesID <> 2 AndAlso .iSeriesID <> 19 AndAlso .iSeriesID <> 22 AndAlso .iSeriesID <> 23 AndAlso .iSeriesID <> 24 Then
                bAssembyFiltered = False
                AddHistoryLogEntryFilterRule(69833, bAssembyFiltered, AssemblyID, , PartID)
            End If
            ' 127 needs a left panel answer and 128 a right one, with the left-and-right answer
            ' satisfying both; both failures log the same rule 69834. For example series 4 with
            ' "Right Operating Panel (Exterior View)" keeps 128 and drops 127.
            If AssemblyID = 127 AndAlso .QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Panel (Exterior View)" AndAlso .QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels" Then
                bAssembyFiltered = False
                AddHistoryLogEntryFilterRule(69834, bAssembyFiltered, AssemblyID, , PartID)
            ElseIf AssemblyID = 128 AndAlso .QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Panel (Exterior View)" AndAlso .QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels" Then
                bAssembyFiltered = False
                AddHistoryLogEntryFilterRule(69834, bAssembyFiltered, AssemblyID, , PartID)
            End If

        End With
        Return bAssembyFiltered
    End Function
#End Region
#Region "issue 179"
    ''' <summary>
    ''' Applies the same series exclusion as case 468, then a cached custom condition, then a
    ''' lock-type allow-list; the three rules are independent, so one call can log up to three
    ''' entries.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case517(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim bAssembyFiltered As Boolean = True 'return false to exclude, true to include
        With New WindowInfo_WNPE517(SourceWindow) : If .iSeriesID = 1 OrElse .iSeriesID = 18 Then
                'Assembly Filter: Exclude HOOK
                bAssembyFiltered = False
                AddHistoryLogEntryFilterRule(69900, bAssembyFiltered, AssemblyID, , PartID)
            End If                                                                                                                  'Hook CF
            ' The custom condition is evaluated only while the not-set flag is True, and the
            ' single-line If makes the flag reset part of the same branch, so later reads of this
            ' object reuse the stored result instead of calling CustomCondition again.
            If .CFNotSet_P396IAc Then .CF_P396IAc = CustomCondition("P396IAc", New CustomWindowBOMExclusionConditionParam(SourceWindow)) : .CFNotSet_P396IAc = False
            ' A False condition result excludes and logs 69908; because both statements sit after
            ' Then on one line, nothing is logged when the condition holds.
            If Not .CF_P396IAc Then bAssembyFiltered = False : AddHistoryLogEntryFilterRule(69908, bAssembyFiltered, AssemblyID, , PartID) 'Assembly Filter: Exclude HOOK DETAINED BY CF_P396IAc


            ' Keeps the assembly only for the two Level 40 handle answers; the doubled quote in
            ' the second literal is an escaped quote character, so the answer must contain D
            ' wrapped in double quotes.
            If .QV2_Hardware_LockTypeAnswer <> "Level 40 Handle w/ Regular Backplate" AndAlso .QV2_Hardware_LockTypeAnswer <> "Level 40 Handle w/ ""D"" Backplate" Then
                bAssembyFiltered = False
                AddHistoryLogEntryFilterRule(69848, bAssembyFiltered, AssemblyID, , PartID)
            End If


        End With
        Return bAssembyFiltered
    End Function
#End Region
#Region "issue 180"
    ''' <summary>
    ''' Same three rules in the same order as case 517, on its own window info type, differing only
    ''' in the rule ids it logs (69901, 69909, 69849), so the two stay in step only if edited
    ''' together.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case518(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim bAssembyFiltered As Boolean = True 'return false to exclude, true to include
        With New WindowInfo_WNPE518(SourceWindow) : If .iSeriesID = 1 OrElse .iSeriesID = 18 Then
                'Assembly Filter: Exclude HOOK
                bAssembyFiltered = False
                AddHistoryLogEntryFilterRule(69901, bAssembyFiltered, AssemblyID, , PartID)
            End If                                                                                                                  'Hook CF
            ' Same lazy evaluation as in case 517: once the flag is cleared, the stored condition
            ' result is reused for this window info object.
            If .CFNotSet_P396IAc Then .CF_P396IAc = CustomCondition("P396IAc", New CustomWindowBOMExclusionConditionParam(SourceWindow)) : .CFNotSet_P396IAc = False
            If Not .CF_P396IAc Then bAssembyFiltered = False : AddHistoryLogEntryFilterRule(69909, bAssembyFiltered, AssemblyID, , PartID) 'Assembly Filter: Exclude HOOK DETAINED BY CF_P396IAc


            If .QV2_Hardware_LockTypeAnswer <> "Level 40 Handle w/ Regular Backplate" AndAlso .QV2_Hardware_LockTypeAnswer <> "Level 40 Handle w/ ""D"" Backplate" Then
                bAssembyFiltered = False
                AddHistoryLogEntryFilterRule(69849, bAssembyFiltered, AssemblyID, , PartID)
            End If


        End With
        Return bAssembyFiltered
    End Function
#End Region
#Region "issue 176"
    ''' <summary>
    ''' Checks lock type first for every assembly, then panel answers for three pairs of assembly
    ''' ids, then one internal-only combination; all rules run, so a call can collect several log
    ''' entries.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case508(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim bAssembyFiltered As Boolean = True 'return false to exclude, true to include
        With New WindowInfo_WNPE508(SourceWindow)
            ' Any lock type other than the two mortise answers excludes every assembly of this
            ' case, including an answer of "None".
            If .QV2_Hardware_LockTypeAnswer <> "Mortise One Point" AndAlso .QV2_Hardware_LockTypeAnswer <> "Mortise Two Point" Then
                bAssembyFiltered = False
                AddHistoryLogEntryFilterRule(69633, bAssembyFiltered, AssemblyID, , PartID)
            End If
            ' Assemblies 132 and 171 share one rule and id 69675 and need a center panel answer;
            ' the two branches differ only in the assembly id.
            If AssemblyID = 132 AndAlso .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" AndAlso .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" Then
                bAssembyFiltered = False
                AddHistoryLogEntryFilterRule(69675, bAssembyFiltered, AssemblyID, , PartID)
            ElseIf AssemblyID = 171 AndAlso .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" AndAlso .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" Then
                bAssembyFiltered = False
                AddHistoryLogEntryFilterRule(69675, bAssembyFiltered, AssemblyID, , PartID)
            End If

            ' 130 and 169 (rule 69676) accept the left answers and both left-and-right answers,
            ' while 131 and 170 below (rule 69677) accept the matching right answers; for example
            ' "Left Operating No Screen" keeps 130 and 169 but drops 131, 170, 132 and 171.
            If AssemblyID = 130 AndAlso .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Panel (Exterior View)" AndAlso .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Panel (Exterior View 3LITE)" AndAlso .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels (2LITE)" AndAlso .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Screen (Exterior View)" AndAlso .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating No Screen" AndAlso .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels" Then
                bAssembyFiltered = False
                AddHistoryLogEntryFilterRule(69676, bAssembyFiltered, AssemblyID, , PartID)
            ElseIf AssemblyID = 169 AndAlso .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Panel (Exterior View)" AndAlso .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Panel (Exterior View 3LITE)" AndAlso .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels (2LITE)" AndAlso .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Screen (Exterior View)" AndAlso .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating No Screen" AndAlso .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels" Then
                bAssembyFiltered = False
                AddHistoryLogEntryFilterRule(69676, bAssembyFiltered, AssemblyID, , PartID)
            End If

            ' Right-side counterpart of the previous block; any given assembly id matches at most
            ' one of the three panel blocks.
            If AssemblyID = 131 AndAlso .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Panel (Exterior View)" AndAlso .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Panel (Exterior View 3LITE)" AndAlso .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels (2LITE)" AndAlso .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Screen (Exterior View)" AndAlso .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating No Screen" AndAlso .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels" Then
                bAssembyFiltered = False
                AddHistoryLogEntryFilterRule(69677, bAssembyFiltered, AssemblyID, , PartID)
            ElseIf AssemblyID = 170 AndAlso .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Panel (Exterior View)" AndAlso .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Panel (Exterior View 3LITE)" AndAlso .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels (2LITE)" AndAlso .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Screen (Exterior View)" AndAlso .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating No Screen" AndAlso .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels" Then
                bAssembyFiltered = False
                AddHistoryLogEntryFilterRule(69677, bAssembyFiltered, AssemblyID, , PartID)
            End If


            ' All three answers must match to exclude; since "None" already fails the mortise
            ' check above, this rule only adds log entry 72170 on top of the earlier 69633 without
            ' changing the result.
            If .QV5_UnitType_UnitTypeAnswer = "Panel Only" AndAlso .QV6_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" AndAlso .QV2_Hardware_LockTypeAnswer = ("None") Then
                bAssembyFiltered = False
                AddHistoryLogEntryFilterRule(72170, bAssembyFiltered, AssemblyID, , PartID)
            End If
        End With
        Return bAssembyFiltered
    End Function
#End Region

#End Region
End Class
