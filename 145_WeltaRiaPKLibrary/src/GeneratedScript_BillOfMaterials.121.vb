' Under the Paradigm build constant, these functions decide whether a bill-of-materials assembly
' stays under a given routing code, returning True to keep it and False to drop it. Each Case
' function starts at True, reads a property snapshot built from SourceWindow, and runs its rules
' in sequence. A matching rule sets the result and logs it through AddHistoryLogEntryFilterRule
' with its rule number and an include or exclude action. Rules do not stop at the first match, so
' several can log for one call, and a later rule can overturn an earlier one. The _R helpers take
' the running result and the built snapshot and return the updated result.
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#If Manufacturer = "Paradigm" Then
#Region "Assembly Routing Code Filtering"
    ''' <summary>
    ''' Drops the assembly for series 1, 18 and 21 to 24, or when the unit type answer is "Frame
    ''' Extensions". Both checks always run, so series 22 with "Frame Extensions" logs 69099 and
    ''' then 73066 and returns False.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case105(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNRCE105 = New GeneratedScript_BillOfMaterials.WindowInfo_WNRCE105(SourceWindow)
        If winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 18 OrElse winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then
            ' rc is set before the call on the same line, so the log entry records the new False
            ' value rather than the starting True.
            rc = False : AddHistoryLogEntryFilterRule(69099, rc, AssemblyID, , , RoutingCodeID, BomHistoryActions.ExcludeAssemblyByRoutingCodeFilter, BomHistoryTargets.ROUTING_CODE_FILTER)
        End If
        If (winProps.QV2_UnitType_UnitTypeAnswer = "Frame Extensions") Then
            rc = False : AddHistoryLogEntryFilterRule(73066, rc, AssemblyID, , , RoutingCodeID, BomHistoryActions.ExcludeAssemblyByRoutingCodeFilter, BomHistoryTargets.ROUTING_CODE_FILTER)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Keeps the assembly only for series 1. Any other series, for example 18, logs 69082 and
    ''' returns False.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case76(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNRCE76 = New GeneratedScript_BillOfMaterials.WindowInfo_WNRCE76(SourceWindow)
        If Not (winProps.iSeriesID = 1) Then
            rc = False : AddHistoryLogEntryFilterRule(69082, rc, AssemblyID, , , RoutingCodeID, BomHistoryActions.ExcludeAssemblyByRoutingCodeFilter, BomHistoryTargets.ROUTING_CODE_FILTER)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Drops the assembly when the series is 5, 4, 21 or 22 and the DoesPanelFitInRobot custom
    ''' condition holds. Other series never evaluate the condition and are kept.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case87(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNRCE87 = New GeneratedScript_BillOfMaterials.WindowInfo_WNRCE87(SourceWindow)
        ' The four blocks below form an OR chain. A later block runs only while bMatch is still
        ' False, and each block tests one series before it consults the condition. For series 4
        ' with the condition False, the first block fails on the series test. The second block
        ' evaluates the condition and gets False. The series tests for 21 and 22 also fail, so rc
        ' stays True.
        Dim bMatch As Boolean = (winProps.iSeriesID = 5)
        If bMatch Then
            ' The CFNotSet flag caches the custom condition on this snapshot, so CustomCondition
            ' is called at most once however many blocks reach this point.
            If winProps.CFNotSet_DoesPanelFitInRobot Then
                winProps.CF_DoesPanelFitInRobot = CustomCondition("DoesPanelFitInRobot", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_DoesPanelFitInRobot = False
            End If
            bMatch = winProps.CF_DoesPanelFitInRobot
        End If
        ' The same lazy evaluate-and-cache pattern is repeated for series 4, so it reuses a value
        ' computed by an earlier block if one exists.
        If Not bMatch Then
            bMatch = (winProps.iSeriesID = 4)
            If bMatch Then
                If winProps.CFNotSet_DoesPanelFitInRobot Then
                    winProps.CF_DoesPanelFitInRobot = CustomCondition("DoesPanelFitInRobot", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_DoesPanelFitInRobot = False
                End If
                bMatch = winProps.CF_DoesPanelFitInRobot
            End If
        End If
        If Not bMatch Then
            bMatch = (winProps.iSeriesID = 21)
            If bMatch Then
                If winProps.CFNotSet_DoesPanelFitInRobot Then
                    winProps.CF_DoesPanelFitInRobot = CustomCondition("DoesPanelFitInRobot", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_DoesPanelFitInRobot = False
                End If
                bMatch = winProps.CF_DoesPanelFitInRobot
            End If
        End If
        If Not bMatch Then
            bMatch = (winProps.iSeriesID = 22)
            If bMatch Then
                If winProps.CFNotSet_DoesPanelFitInRobot Then
                    winProps.CF_DoesPanelFitInRobot = CustomCondition("DoesPanelFitInRobot", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_DoesPanelFitInRobot = False
                End If
                bMatch = winProps.CF_DoesPanelFitInRobot
            End If
        End If
        ' A single exclusion with rule 69119 covers whichever series block matched.
        If bMatch Then
            rc = False : AddHistoryLogEntryFilterRule(69119, rc, AssemblyID, , , RoutingCodeID, BomHistoryActions.ExcludeAssemblyByRoutingCodeFilter, BomHistoryTargets.ROUTING_CODE_FILTER)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Keeps the assembly only for series 18, logging 69084 for every other series.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case79(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNRCE79 = New GeneratedScript_BillOfMaterials.WindowInfo_WNRCE79(SourceWindow)
        If Not (winProps.iSeriesID = 18) Then
            rc = False : AddHistoryLogEntryFilterRule(69084, rc, AssemblyID, , , RoutingCodeID, BomHistoryActions.ExcludeAssemblyByRoutingCodeFilter, BomHistoryTargets.ROUTING_CODE_FILTER)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Drops the assembly when the brickmould or nail fin answer is "Nail Fin Only" or "None".
    ''' Under Visual Basic string equality an answer of Nothing compares as an empty string, so it
    ''' matches neither value and the assembly is kept.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case95(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNRCE95 = New GeneratedScript_BillOfMaterials.WindowInfo_WNRCE95(SourceWindow)
        If winProps.QV2_Frame_BrickmouldorNailFinAnswer = "Nail Fin Only" OrElse winProps.QV2_Frame_BrickmouldorNailFinAnswer = "None" Then
            rc = False : AddHistoryLogEntryFilterRule(72547, rc, AssemblyID, , , RoutingCodeID, BomHistoryActions.ExcludeAssemblyByRoutingCodeFilter, BomHistoryTargets.ROUTING_CODE_FILTER)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Two independent rules read the jamb extension width and the extension material. Either rule
    ''' can exclude the assembly.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case96(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNRCE96 = New GeneratedScript_BillOfMaterials.WindowInfo_WNRCE96(SourceWindow)
        ' The doubled quote marks inside the literals are an escaped inch sign. "8 1/4" and "9
        ' 1/4" extensions exclude for every series, while "9 3/4" excludes only outside series 18.
        If winProps.QV2_Frame_OtherJambExtensionWidthAnswer = "8 1/4"" (Extended to Interior)" OrElse winProps.QV2_Frame_OtherJambExtensionWidthAnswer = "9 1/4"" (Extended to Interior)" OrElse (winProps.iSeriesID <> 18 AndAlso winProps.QV2_Frame_OtherJambExtensionWidthAnswer = "9 3/4"" (Extended to Interior)") Then
            rc = False : AddHistoryLogEntryFilterRule(72323, rc, AssemblyID, , , RoutingCodeID, BomHistoryActions.ExcludeAssemblyByRoutingCodeFilter, BomHistoryTargets.ROUTING_CODE_FILTER)
        End If
        ' Series 18 is exempt from the 9 3/4 rule above, but it is still dropped with rule 84286
        ' when the extension material is Aluminum. For example, series 18 with a 9 3/4 extension
        ' and Aluminum skips 72323 and is excluded here.
        If (winProps.iSeriesID = 18 AndAlso winProps.QV3_Frame_LumaExtensionMaterialAnswer = "Aluminum") Then
            rc = False : AddHistoryLogEntryFilterRule(84286, rc, AssemblyID, , , RoutingCodeID, BomHistoryActions.ExcludeAssemblyByRoutingCodeFilter, BomHistoryTargets.ROUTING_CODE_FILTER)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Keeps only knocked-down units of assemblies other than 376, and only outside series 1 and
    ''' 18.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case101(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNRCE101 = New GeneratedScript_BillOfMaterials.WindowInfo_WNRCE101(SourceWindow)
        ' The first clause excludes every answer other than "Knocked Down". The second clause also
        ' excludes assembly 376 when it is knocked down. So assembly 376 is always dropped here,
        ' while assembly 400 knocked down passes this rule.
        If Not (winProps.QV2_UnitType_AssemblyAnswer = "Knocked Down") OrElse (AssemblyID = 376 AndAlso winProps.QV2_UnitType_AssemblyAnswer = "Knocked Down") Then
            rc = False : AddHistoryLogEntryFilterRule(69115, rc, AssemblyID, , , RoutingCodeID, BomHistoryActions.ExcludeAssemblyByRoutingCodeFilter, BomHistoryTargets.ROUTING_CODE_FILTER)
        End If
        If winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 18 Then
            rc = False : AddHistoryLogEntryFilterRule(69116, rc, AssemblyID, , , RoutingCodeID, BomHistoryActions.ExcludeAssemblyByRoutingCodeFilter, BomHistoryTargets.ROUTING_CODE_FILTER)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Three independent exclusion rules check series with frame width, the knocked-down answer and
    ''' the frame-extension unit type.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case102(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNRCE102 = New GeneratedScript_BillOfMaterials.WindowInfo_WNRCE102(SourceWindow)
        ' Excludes every series except 1, 18, 19 and 24 when the frame width is 94.25 or less.
        ' Series 5 at 94.25 is dropped, while series 5 at 94.5 passes this rule.
        If Not (winProps.iSeriesID = 1) AndAlso winProps.iSeriesID <> 18 AndAlso winProps.iSeriesID <> 19 AndAlso winProps.iSeriesID <> 24 AndAlso winProps.DV1_FrameWidthValue <= 94.25 Then
            rc = False : AddHistoryLogEntryFilterRule(69111, rc, AssemblyID, , , RoutingCodeID, BomHistoryActions.ExcludeAssemblyByRoutingCodeFilter, BomHistoryTargets.ROUTING_CODE_FILTER)
        End If
        If (winProps.QV3_UnitType_AssemblyAnswer = "Knocked Down") Then
            rc = False : AddHistoryLogEntryFilterRule(69114, rc, AssemblyID, , , RoutingCodeID, BomHistoryActions.ExcludeAssemblyByRoutingCodeFilter, BomHistoryTargets.ROUTING_CODE_FILTER)
        End If
        If (winProps.QV4_UnitType_UnitTypeAnswer = "Frame Extensions") Then
            rc = False : AddHistoryLogEntryFilterRule(73070, rc, AssemblyID, , , RoutingCodeID, BomHistoryActions.ExcludeAssemblyByRoutingCodeFilter, BomHistoryTargets.ROUTING_CODE_FILTER)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Keeps the assembly only for series 1, logging rule 69080 otherwise.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case74(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNRCE74 = New GeneratedScript_BillOfMaterials.WindowInfo_WNRCE74(SourceWindow)
        If Not (winProps.iSeriesID = 1) Then
            rc = False : AddHistoryLogEntryFilterRule(69080, rc, AssemblyID, , , RoutingCodeID, BomHistoryActions.ExcludeAssemblyByRoutingCodeFilter, BomHistoryTargets.ROUTING_CODE_FILTER)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Keeps the assembly only when the base product type text contains "Sliding" in any letter
    ''' case. "sliding patio" is kept. A null or empty text fails the guard and is excluded through
    ''' the helper.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case104(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNRCE104 = New GeneratedScript_BillOfMaterials.WindowInfo_WNRCE104(SourceWindow)
        ' IsNullOrEmpty is tested first so IndexOf is never called on a null string. The outer Not
        ' turns the "is sliding" test into the exclusion branch.
        If Not (Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
            rc = CSAssemblyRoutingCodeFiltering_Case104_R68782(SourceWindow, AssemblyID, RoutingCodeID, rc, winProps)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' bMatch starts True and is never changed, so every call logs rule 68781 and returns False
    ''' whatever rc was passed in.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case104_R68782(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer, ByVal rc As Boolean, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNRCE104) As Boolean
        Dim bMatch As Boolean = True
        If bMatch Then
            rc = False : AddHistoryLogEntryFilterRule(68781, rc, AssemblyID, , , RoutingCodeID, BomHistoryActions.ExcludeAssemblyByRoutingCodeFilter, BomHistoryTargets.ROUTING_CODE_FILTER)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Keeps the assembly only for series 1, logging rule 69079 for any other series.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case75(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNRCE75 = New GeneratedScript_BillOfMaterials.WindowInfo_WNRCE75(SourceWindow)
        If Not (winProps.iSeriesID = 1) Then
            rc = False : AddHistoryLogEntryFilterRule(69079, rc, AssemblyID, , , RoutingCodeID, BomHistoryActions.ExcludeAssemblyByRoutingCodeFilter, BomHistoryTargets.ROUTING_CODE_FILTER)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Three independent rules apply. The first drops series 1, 18 and 21 to 24. The second drops
    ''' base product type FX at a frame width of 94.25 or less. The third drops frame-extension
    ''' units.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case93(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNRCE93 = New GeneratedScript_BillOfMaterials.WindowInfo_WNRCE93(SourceWindow)
        If winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 18 OrElse winProps.iSeriesID = 24 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 21 Then
            rc = False : AddHistoryLogEntryFilterRule(69105, rc, AssemblyID, , , RoutingCodeID, BomHistoryActions.ExcludeAssemblyByRoutingCodeFilter, BomHistoryTargets.ROUTING_CODE_FILTER)
        End If
        ' This rule tests iBasePType, not iPType. FX at 94.25 is dropped, and FX at 94.5 passes
        ' this rule.
        If (winProps.iBasePType = ProductTypes.FX AndAlso winProps.DV1_FrameWidthValue <= 94.25) Then
            rc = False : AddHistoryLogEntryFilterRule(69106, rc, AssemblyID, , , RoutingCodeID, BomHistoryActions.ExcludeAssemblyByRoutingCodeFilter, BomHistoryTargets.ROUTING_CODE_FILTER)
        End If
        If (winProps.QV3_UnitType_UnitTypeAnswer = "Frame Extensions") Then
            rc = False : AddHistoryLogEntryFilterRule(73068, rc, AssemblyID, , , RoutingCodeID, BomHistoryActions.ExcludeAssemblyByRoutingCodeFilter, BomHistoryTargets.ROUTING_CODE_FILTER)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Keeps the assembly only for series 18, then separately drops product type WC even in series
    ''' 18. A series 18 WC window logs only 75454 and returns False.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case94(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNRCE94 = New GeneratedScript_BillOfMaterials.WindowInfo_WNRCE94(SourceWindow)
        If Not (winProps.iSeriesID = 18) Then
            rc = False : AddHistoryLogEntryFilterRule(69087, rc, AssemblyID, , , RoutingCodeID, BomHistoryActions.ExcludeAssemblyByRoutingCodeFilter, BomHistoryTargets.ROUTING_CODE_FILTER)
        End If
        If (winProps.iPType = ProductTypes.WC) Then
            rc = False : AddHistoryLogEntryFilterRule(75454, rc, AssemblyID, , , RoutingCodeID, BomHistoryActions.ExcludeAssemblyByRoutingCodeFilter, BomHistoryTargets.ROUTING_CODE_FILTER)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Drops series 1, 18 and 21 to 24, the listed product types, and frame-extension units. Each
    ''' rule logs on its own.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case71(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNRCE71 = New GeneratedScript_BillOfMaterials.WindowInfo_WNRCE71(SourceWindow)
        If winProps.iSeriesID = 18 OrElse winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 24 OrElse winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 23 Then
            rc = False : AddHistoryLogEntryFilterRule(69098, rc, AssemblyID, , , RoutingCodeID, BomHistoryActions.ExcludeAssemblyByRoutingCodeFilter, BomHistoryTargets.ROUTING_CODE_FILTER)
        End If
        ' EX and IX are always excluded, but FX is excluded only when wider than 94.25. So FX at
        ' 96 logs 69108, while FX at exactly 94.25 passes this rule.
        If winProps.iPType = ProductTypes.EX OrElse winProps.iPType = ProductTypes.IX OrElse (winProps.iPType = ProductTypes.FX AndAlso winProps.DV1_FrameWidthValue > 94.25) Then
            rc = False : AddHistoryLogEntryFilterRule(69108, rc, AssemblyID, , , RoutingCodeID, BomHistoryActions.ExcludeAssemblyByRoutingCodeFilter, BomHistoryTargets.ROUTING_CODE_FILTER)
        End If
        If (winProps.QV3_UnitType_UnitTypeAnswer = "Frame Extensions") Then
            rc = False : AddHistoryLogEntryFilterRule(73065, rc, AssemblyID, , , RoutingCodeID, BomHistoryActions.ExcludeAssemblyByRoutingCodeFilter, BomHistoryTargets.ROUTING_CODE_FILTER)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Both a grille application snapshot and a window snapshot are built, because the final rule
    ''' reads the grille value iGAI alongside the series.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case73(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim ga As WeltaRia.AGrilleApp = Nothing
        ga = SourceWindow.Grilleapp
        Dim gaProps As GeneratedScript_BillOfMaterials.GrilleAppInfo_WNRCE73 = New GeneratedScript_BillOfMaterials.GrilleAppInfo_WNRCE73(ga)
        Dim winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNRCE73 = New GeneratedScript_BillOfMaterials.WindowInfo_WNRCE73(SourceWindow)
        ' Series other than 4, 5, 21 and 22 are excluded outright. Those four series instead go to
        ' the door-model check in the helper.
        If Not (winProps.iSeriesID = 5) AndAlso winProps.iSeriesID <> 4 AndAlso winProps.iSeriesID <> 21 AndAlso winProps.iSeriesID <> 22 Then
            rc = False : AddHistoryLogEntryFilterRule(69102, rc, AssemblyID, , , RoutingCodeID, BomHistoryActions.ExcludeAssemblyByRoutingCodeFilter, BomHistoryTargets.ROUTING_CODE_FILTER)
        End If
        If winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 21 Then
            rc = CSAssemblyRoutingCodeFiltering_Case73_R69144(SourceWindow, AssemblyID, RoutingCodeID, rc, gaProps, winProps)
        End If
        If (winProps.QV4_UnitType_UnitTypeAnswer = "Glass Only") Then
            rc = False : AddHistoryLogEntryFilterRule(72526, rc, AssemblyID, , , RoutingCodeID, BomHistoryActions.ExcludeAssemblyByRoutingCodeFilter, BomHistoryTargets.ROUTING_CODE_FILTER)
        End If
        ' The two OrElse halves repeat the series test, so together they mean: series not 19 or
        ' 24, and iGAI of 6 or 7. This rule runs last and sets rc back to True with an Include
        ' action, overturning any earlier exclusion. Series 10 with iGAI 6 is first excluded by
        ' 69102 and then included by 73413. The call returns True with both entries logged.
        If (winProps.iSeriesID <> 19 AndAlso winProps.iSeriesID <> 24 AndAlso gaProps.iGAI = 6) OrElse (winProps.iSeriesID <> 19 AndAlso winProps.iSeriesID <> 24 AndAlso gaProps.iGAI = 7) Then
            rc = True : AddHistoryLogEntryFilterRule(73413, rc, AssemblyID, , , RoutingCodeID, BomHistoryActions.IncludeAssemblyByRoutingCodeFilter, BomHistoryTargets.ROUTING_CODE_FILTER)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Returns False with rule 69143 for a "Full Glass" door model. Otherwise the incoming rc is
    ''' passed back unchanged, keeping any exclusion that happened earlier in Case73.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case73_R69144(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer, ByVal rc As Boolean, ByVal gaProps As GeneratedScript_BillOfMaterials.GrilleAppInfo_WNRCE73, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNRCE73) As Boolean
        If (winProps.QV2_Garden_DoorModelAnswer = "Full Glass") Then
            rc = False : AddHistoryLogEntryFilterRule(69143, rc, AssemblyID, , , RoutingCodeID, BomHistoryActions.ExcludeAssemblyByRoutingCodeFilter, BomHistoryTargets.ROUTING_CODE_FILTER)
        End If
        Return rc
    End Function

#End Region
#End If

End Class
