' Evaluates per-part filtering rules for a bill of materials. Each private function wraps the
' source window in its own info object, tests that object's answers, series and product type, and
' returns a Boolean that starts True. Whenever a rule matches, the function sets the result and
' logs a history entry through AddHistoryLogEntryFilterRule, pairing False with
' BomHistoryActions.Remove and True with BomHistoryActions.Force. Rules inside one function run
' top to bottom and each can overwrite the result, so a later Force rule wins over earlier
' removals while the earlier entries stay logged. Custom conditions are computed lazily through
' CustomCondition and cached on the info object behind a not-set flag.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Removes the part either when the product type is MIN and the transom material is not "Wood",
    ''' or when the Mastergrain answer matches, whatever the product type.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case7(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'Custom bom additions
        Dim bResult As Boolean = True
        Dim oSourceWindowInfo As WindowInfo_WNPE7 = New WindowInfo_WNPE7(SourceWindow)
        With oSourceWindowInfo

            ' AndAlso binds tighter than OrElse, so this reads (MIN AndAlso transom <> "Wood")
            ' OrElse Mastergrain. For example, a non-MIN window with the "Mastergrain Frame"
            ' answer is still removed, while a MIN window with a "Wood" transom and no Mastergrain
            ' answer is kept.
            If .iPType = ProductTypes.MIN AndAlso .QV2_Frame_TransomFrameMaterialAnswer <> "Wood" OrElse .QV4_UnitType_MastergrainFrameAnswer = "Mastergrain Frame" Then
                bResult = False

                'REQUIRED: add history entry so that user knows what happened
                AddHistoryLogEntryFilterRule(53015, bResult, AssemblyID, , PartID, , BomHistoryActions.Remove, BomHistoryTargets.Part)
            End If

        End With
        Return bResult
    End Function
    ''' <summary>
    ''' Four rules run in sequence and all of them can fire on one call. The last rule is the only
    ''' one here that sets True, so its position after the removals lets it override them.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case10(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'Custom bom additions
        Dim bResult As Boolean = True
        Dim oSourceWindowInfo As WindowInfo_WNPE10 = New WindowInfo_WNPE10(SourceWindow)
        With oSourceWindowInfo
            ' Matches on a "Welded PVC" transom, or on any exterior frame answer other than "PVC".
            If .QV2_Frame_TransomFrameMaterialAnswer = "Welded PVC" OrElse .QV3_Frame_ExteriorFrameMaterialAnswer <> "PVC" Then
                bResult = False

                'REQUIRED: add history entry so that user knows what happened
                AddHistoryLogEntryFilterRule(395, bResult, AssemblyID, , PartID, , BomHistoryActions.Remove, BomHistoryTargets.Part)
            End If
            ' The previous rule already matches any non-"PVC" exterior answer, so such a window
            ' gets both the 395 and the 50706 history entries, with the result False either way.
            If .QV3_Frame_ExteriorFrameMaterialAnswer <> "PVC" Then
                bResult = False

                'REQUIRED: add history entry so that user knows what happened
                AddHistoryLogEntryFilterRule(50706, bResult, AssemblyID, , PartID, , BomHistoryActions.Remove, BomHistoryTargets.Part)
            End If
            ' Nested form of MIN AndAlso transom <> "Wood"; the inner test is reached only for MIN
            ' products.
            If .iPType = ProductTypes.MIN Then
                If .QV2_Frame_TransomFrameMaterialAnswer <> "Wood" Then
                    bResult = False

                    'REQUIRED: add history entry so that user knows what happened
                    AddHistoryLogEntryFilterRule(52953, bResult, AssemblyID, , PartID, , BomHistoryActions.Remove, BomHistoryTargets.Part)
                End If
            End If
            ' Only MIN products with the "PVC Capped Inside" interior answer reach the override,
            ' and only then is the custom condition computed.
            If .iPType = ProductTypes.MIN AndAlso .QV4_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" Then
                'INTERNALS ONLY - wizard generated conditional code
                If .CFNotSet_HasOutswingMainWindow Then
                    .CF_HasOutswingMainWindow = CustomCondition("HasOutswingMainWindow", New CustomWindowBOMExclusionConditionParam(SourceWindow)) 'evaluate the custom condition once and keep its value
                    .CFNotSet_HasOutswingMainWindow = False 'these are the tracking values used to manage the tristate values
                End If
                ' Trace: a MIN window with interior "PVC Capped Inside", a non-PVC exterior, a
                ' "Wood" transom and the condition True. The first two rules set False, the MIN
                ' transom rule is skipped, and this rule sets True. The part is returned with
                ' three history entries.
                If .CF_HasOutswingMainWindow AndAlso .QV2_Frame_TransomFrameMaterialAnswer = "Wood" Then
                    bResult = True

                    'REQUIRED: add history entry so that user knows what happened
                    AddHistoryLogEntryFilterRule(79844, bResult, AssemblyID, , PartID, , BomHistoryActions.Force, BomHistoryTargets.Part)
                End If
            End If
        End With
        Return bResult
    End Function
    ''' <summary>
    ''' Removes only MIN products whose transom answer is "Welded PVC"; every other combination
    ''' returns the initial True and logs nothing.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case12(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'Custom bom additions
        Dim bResult As Boolean = True
        Dim oSourceWindowInfo As WindowInfo_WNPE12 = New WindowInfo_WNPE12(SourceWindow)
        With oSourceWindowInfo

            If .iPType = ProductTypes.MIN Then
                If .QV2_Frame_TransomFrameMaterialAnswer = "Welded PVC" Then
                    bResult = False

                    'REQUIRED: add history entry so that user knows what happened
                    AddHistoryLogEntryFilterRule(53828, bResult, AssemblyID, , PartID, , BomHistoryActions.Remove, BomHistoryTargets.Part)
                End If
            End If

        End With
        Return bResult
    End Function
    ''' <summary>
    ''' One combined test over four sill answers, with a single history entry. The doubled quote in
    ''' the granite literal is VB's escape for one quote character inside the string.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case14(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'Custom bom additions
        Dim bResult As Boolean = True
        Dim oSourceWindowInfo As WindowInfo_WNPE14 = New WindowInfo_WNPE14(SourceWindow)
        With oSourceWindowInfo
            If .QV2_Frame_SillTypeAnswer = "Handicapped" OrElse .QV2_Frame_SillTypeAnswer = "Plywood Sill" OrElse .QV2_Frame_SillTypeAnswer = "Granite (7 1/4"" only)" OrElse .QV2_Frame_SillTypeAnswer = "Outswing Butt Sill" Then
                bResult = False

                'REQUIRED: add history entry so that user knows what happened
                AddHistoryLogEntryFilterRule(50695, bResult, AssemblyID, , PartID, , BomHistoryActions.Remove, BomHistoryTargets.Part)
            End If
        End With
        Return bResult
    End Function
    ''' <summary>
    ''' Two separate rules, each with its own history entry. The sill answer can equal only one
    ''' literal, so at most one of them fires per call.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case15(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'Custom bom additions
        Dim bResult As Boolean = True
        Dim oSourceWindowInfo As WindowInfo_WNPE15 = New WindowInfo_WNPE15(SourceWindow)
        With oSourceWindowInfo
            If .QV2_Frame_SillTypeAnswer = "Plywood Sill" Then
                bResult = False

                'REQUIRED: add history entry so that user knows what happened
                AddHistoryLogEntryFilterRule(50712, bResult, AssemblyID, , PartID, , BomHistoryActions.Remove, BomHistoryTargets.Part)
            End If
            If .QV2_Frame_SillTypeAnswer = "Handicapped" Then
                bResult = False

                'REQUIRED: add history entry so that user knows what happened
                AddHistoryLogEntryFilterRule(51216, bResult, AssemblyID, , PartID, , BomHistoryActions.Remove, BomHistoryTargets.Part)
            End If

        End With
        Return bResult
    End Function
    ''' <summary>
    ''' Same shape as the combined sill test above but without the granite answer, so a granite sill
    ''' keeps the part here.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case16(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'Custom bom additions
        Dim bResult As Boolean = True
        Dim oSourceWindowInfo As WindowInfo_WNPE16 = New WindowInfo_WNPE16(SourceWindow)
        With oSourceWindowInfo
            If .QV2_Frame_SillTypeAnswer = "Handicapped" OrElse .QV2_Frame_SillTypeAnswer = "Plywood Sill" OrElse .QV2_Frame_SillTypeAnswer = "Outswing Butt Sill" Then
                bResult = False

                'REQUIRED: add history entry so that user knows what happened
                AddHistoryLogEntryFilterRule(50692, bResult, AssemblyID, , PartID, , BomHistoryActions.Remove, BomHistoryTargets.Part)
            End If
        End With
        Return bResult
    End Function
    ''' <summary>
    ''' Keeps the part only when the brickmould or nail fin answer is "Nail Fin Only". The 615 and
    ''' 614 functions below apply the same test and differ only in the info type and the number
    ''' passed to the log.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case616(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'Custom bom additions
        Dim bResult As Boolean = True
        Dim oSourceWindowInfo As WindowInfo_WNPE616 = New WindowInfo_WNPE616(SourceWindow)
        With oSourceWindowInfo
            If .QV2_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only" Then
                bResult = False

                'REQUIRED: add history entry so that user knows what happened
                AddHistoryLogEntryFilterRule(90259, bResult, AssemblyID, , PartID, , BomHistoryActions.Remove, BomHistoryTargets.Part)
            End If
        End With
        Return bResult
    End Function
    ''' <summary>
    ''' Same nail fin test as the 616 function, logged with 90260.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case615(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'Custom bom additions
        Dim bResult As Boolean = True
        Dim oSourceWindowInfo As WindowInfo_WNPE615 = New WindowInfo_WNPE615(SourceWindow)
        With oSourceWindowInfo
            If .QV2_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only" Then
                bResult = False

                'REQUIRED: add history entry so that user knows what happened
                AddHistoryLogEntryFilterRule(90260, bResult, AssemblyID, , PartID, , BomHistoryActions.Remove, BomHistoryTargets.Part)
            End If
        End With
        Return bResult
    End Function
    ''' <summary>
    ''' Same nail fin test again, logged with 90261.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case614(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'Custom bom additions
        Dim bResult As Boolean = True
        Dim oSourceWindowInfo As WindowInfo_WNPE614 = New WindowInfo_WNPE614(SourceWindow)
        With oSourceWindowInfo
            If .QV2_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only" Then
                bResult = False

                'REQUIRED: add history entry so that user knows what happened
                AddHistoryLogEntryFilterRule(90261, bResult, AssemblyID, , PartID, , BomHistoryActions.Remove, BomHistoryTargets.Part)
            End If
        End With
        Return bResult
    End Function
    ''' <summary>
    ''' Keeps the part only for series 21 through 24.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case613(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'Custom bom additions
        Dim bResult As Boolean = True
        Dim oSourceWindowInfo As WindowInfo_WNPE613 = New WindowInfo_WNPE613(SourceWindow)
        With oSourceWindowInfo
            ' The chain of AndAlso inequalities is True only when the series matches none of the
            ' four. For series 20 every test passes and the part is removed; for series 22 the
            ' second test fails and the part is kept.
            If .iSeriesID <> 21 AndAlso .iSeriesID <> 22 AndAlso .iSeriesID <> 23 AndAlso .iSeriesID <> 24 Then
                bResult = False

                'REQUIRED: add history entry so that user knows what happened
                AddHistoryLogEntryFilterRule(89069, bResult, AssemblyID, , PartID, , BomHistoryActions.Remove, BomHistoryTargets.Part)
            End If
        End With
        Return bResult
    End Function
    ''' <summary>
    ''' Two removal rules, where the second narrows what survives the first. The result is True only
    ''' for series 18 outside the combination of the four listed assembly IDs with the
    ''' City_Two_Third_Circle base type.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case607(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'Custom bom additions
        Dim bResult As Boolean = True
        Dim oSourceWindowInfo As WindowInfo_WNPE607 = New WindowInfo_WNPE607(SourceWindow)
        With oSourceWindowInfo
            If .iSeriesID <> 18 Then
                bResult = False

                'REQUIRED: add history entry so that user knows what happened
                AddHistoryLogEntryFilterRule(85646, bResult, AssemblyID, , PartID, , BomHistoryActions.Remove, BomHistoryTargets.Part)
            End If
            ' This rule tests iBasePType rather than iPType. The trailing series check limits its
            ' entry to series 18 windows, so a non-18 window gets only the first rule's entry.
            If (AssemblyID = 130 OrElse AssemblyID = 169 OrElse AssemblyID = 131 OrElse AssemblyID = 170) AndAlso .iBasePType = ProductTypes.City_Two_Third_Circle AndAlso .iSeriesID = 18 Then

                bResult = False

                'REQUIRED: add history entry so that user knows what happened
                AddHistoryLogEntryFilterRule(85649, bResult, AssemblyID, , PartID, , BomHistoryActions.Remove, BomHistoryTargets.Part)
            End If
        End With
        Return bResult
    End Function
    ''' <summary>
    ''' Keeps the part only when the hardware type answer is "Pull Bar".
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case608(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'Custom bom additions
        Dim bResult As Boolean = True
        Dim oSourceWindowInfo As WindowInfo_WNPE608 = New WindowInfo_WNPE608(SourceWindow)
        With oSourceWindowInfo
            If .QV2_Hardware_HardwareTypeAnswer <> "Pull Bar" Then
                bResult = False

                'REQUIRED: add history entry so that user knows what happened
                AddHistoryLogEntryFilterRule(86977, bResult, AssemblyID, , PartID, , BomHistoryActions.Remove, BomHistoryTargets.Part)
            End If
        End With
        Return bResult
    End Function
    ''' <summary>
    ''' Keeps the part only for series 19 or 24; any other series ID makes both inequalities True
    ''' and removes it.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case609(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'Custom bom additions
        Dim bResult As Boolean = True
        Dim oSourceWindowInfo As WindowInfo_WNPE609 = New WindowInfo_WNPE609(SourceWindow)
        With oSourceWindowInfo
            If .iSeriesID <> 19 AndAlso .iSeriesID <> 24 Then
                bResult = False

                'REQUIRED: add history entry so that user knows what happened
                AddHistoryLogEntryFilterRule(88000, bResult, AssemblyID, , PartID, , BomHistoryActions.Remove, BomHistoryTargets.Part)
            End If
        End With
        Return bResult
    End Function
    ''' <summary>
    ''' Gives the same outcome as a series 19-or-24 test, but reads it from two custom conditions
    ''' evaluated lazily instead of from iSeriesID.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case610(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'Custom bom additions
        Dim bResult As Boolean = True
        Dim oSourceWindowInfo As WindowInfo_WNPE610 = New WindowInfo_WNPE610(SourceWindow)
        With oSourceWindowInfo
            If .CFNotSet_IsMainUnitSeriesID19 Then
                .CF_IsMainUnitSeriesID19 = CustomCondition("IsMainUnitSeriesID(19)", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_IsMainUnitSeriesID19 = False
            End If
            ' The series 24 condition is computed only when the series 19 condition is False, so a
            ' window that passes the first check calls CustomCondition only once.
            If Not .CF_IsMainUnitSeriesID19 Then
                If .CFNotSet_IsMainUnitSeriesID24 Then
                    .CF_IsMainUnitSeriesID24 = CustomCondition("IsMainUnitSeriesID(24)", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_IsMainUnitSeriesID24 = False
                End If
                ' Reached only when both conditions are False, which is the sole path that removes
                ' the part.
                If Not .CF_IsMainUnitSeriesID24 Then
                    bResult = False

                    'REQUIRED: add history entry so that user knows what happened
                    AddHistoryLogEntryFilterRule(88117, bResult, AssemblyID, , PartID, , BomHistoryActions.Remove, BomHistoryTargets.Part)
                End If
            End If
        End With
        Return bResult
    End Function
    ''' <summary>
    ''' bCondition ends True only when neither custom series condition holds. It is then combined
    ''' with two glass answers, so the part is also removed on either "No Glass" answer.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case611(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'Custom bom additions
        Dim bResult As Boolean = True
        Dim bCondition As Boolean
        Dim oSourceWindowInfo As WindowInfo_WNPE611 = New WindowInfo_WNPE611(SourceWindow)
        With oSourceWindowInfo
            If .CFNotSet_IsMainUnitSeriesID19 Then
                .CF_IsMainUnitSeriesID19 = CustomCondition("IsMainUnitSeriesID(19)", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_IsMainUnitSeriesID19 = False
            End If
            ' Holds the negated series 19 result. When that result is True, bCondition is already
            ' False and the series 24 condition is never evaluated.
            bCondition = Not .CF_IsMainUnitSeriesID19
            If bCondition Then
                If .CFNotSet_IsMainUnitSeriesID24 Then
                    .CF_IsMainUnitSeriesID24 = CustomCondition("IsMainUnitSeriesID(24)", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_IsMainUnitSeriesID24 = False
                End If
                bCondition = Not .CF_IsMainUnitSeriesID24
            End If
            ' Example: a series 19 condition that is True, with door glass "No Glass", still
            ' removes the part, because the glass tests are checked after bCondition comes out
            ' False.
            If bCondition OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse .QV4_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass" Then
                bResult = False

                'REQUIRED: add history entry so that user knows what happened
                AddHistoryLogEntryFilterRule(88118, bResult, AssemblyID, , PartID, , BomHistoryActions.Remove, BomHistoryTargets.Part)
            End If
        End With
        Return bResult
    End Function
    ''' <summary>
    ''' Keeps the part only when the lock type answer is "Lift &amp; Slide Handle".
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case612(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'Custom bom additions
        Dim bResult As Boolean = True
        Dim oSourceWindowInfo As WindowInfo_WNPE612 = New WindowInfo_WNPE612(SourceWindow)
        With oSourceWindowInfo
            If .QV2_Hardware_LockTypeAnswer <> "Lift & Slide Handle" Then
                bResult = False

                'REQUIRED: add history entry so that user knows what happened
                AddHistoryLogEntryFilterRule(88149, bResult, AssemblyID, , PartID, , BomHistoryActions.Remove, BomHistoryTargets.Part)
            End If
        End With
        Return bResult
    End Function
    ''' <summary>
    ''' Keeps the part only for series 18. It uses the same test as the first rule of the 607
    ''' function, with a different number passed to the log.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case599(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'Custom bom additions
        Dim bResult As Boolean = True
        Dim oSourceWindowInfo As WindowInfo_WNPE599 = New WindowInfo_WNPE599(SourceWindow)
        With oSourceWindowInfo
            If .iSeriesID <> 18 Then
                bResult = False

                'REQUIRED: add history entry so that user knows what happened
                AddHistoryLogEntryFilterRule(84506, bResult, AssemblyID, , PartID, , BomHistoryActions.Remove, BomHistoryTargets.Part)
            End If
        End With
        Return bResult
    End Function
    ''' <summary>
    ''' The first rule removes the part unless AcI755CGTO holds; the second forces it back in when
    ''' AcI755CDNO holds, whatever the first decided.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case600(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'Custom bom additions
        Dim bResult As Boolean = True
        Dim oSourceWindowInfo As WindowInfo_WNPE600 = New WindowInfo_WNPE600(SourceWindow)
        With oSourceWindowInfo
            If .CFNotSet_AcI755CGTO Then
                .CF_AcI755CGTO = CustomCondition("AcI755CGTO", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_AcI755CGTO = False
            End If
            If Not .CF_AcI755CGTO Then
                bResult = False

                'REQUIRED: add history entry so that user knows what happened
                AddHistoryLogEntryFilterRule(84879, bResult, AssemblyID, , PartID, , BomHistoryActions.Remove, BomHistoryTargets.Part)
            End If
            ' This condition is evaluated on every call, not only after a removal, so the Force
            ' entry is logged even when the part was never removed.
            If .CFNotSet_AcI755CDNO Then
                .CF_AcI755CDNO = CustomCondition("AcI755CDNO", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_AcI755CDNO = False
            End If
            ' Outcomes: CGTO False and CDNO True gives True, with both a Remove and a Force entry.
            ' CGTO False and CDNO False gives False. CGTO True leaves the result True, with a
            ' Force entry only when CDNO is also True.
            If .CF_AcI755CDNO Then
                bResult = True

                'REQUIRED: add history entry so that user knows what happened
                AddHistoryLogEntryFilterRule(85402, bResult, AssemblyID, , PartID, , BomHistoryActions.Force, BomHistoryTargets.Part)
            End If
        End With
        Return bResult
    End Function
    ''' <summary>
    ''' Four removal rules run in sequence, and the last three depend on AssemblyID, so the same
    ''' window can keep a part under one assembly and lose it under another.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case601(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'Custom bom additions
        Dim bResult As Boolean = True
        Dim oSourceWindowInfo As WindowInfo_WNPE601 = New WindowInfo_WNPE601(SourceWindow)
        With oSourceWindowInfo
            ' Applies to every assembly: without the "Security Bar" answer the part is removed
            ' before any assembly-specific test.
            If .QV2_Hardware_SecurityBarAnswer <> "Security Bar" Then
                bResult = False

                'REQUIRED: add history entry so that user knows what happened
                AddHistoryLogEntryFilterRule(85148, bResult, AssemblyID, , PartID, , BomHistoryActions.Remove, BomHistoryTargets.Part)
            End If
            ' The parentheses group three alternatives, and inside them AndAlso binds first. The
            ' last alternative is therefore the Patio_Door_Center_Panel_3_Lite base type together
            ' with an answer other than "Center Panel Operating Right". All of this applies only
            ' to assembly 127.
            If AssemblyID = 127 AndAlso (.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels" OrElse .QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View)" OrElse .iBasePType = ProductTypes.Patio_Door_Center_Panel_3_Lite AndAlso .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right") Then

                bResult = False

                'REQUIRED: add history entry so that user knows what happened
                AddHistoryLogEntryFilterRule(85149, bResult, AssemblyID, , PartID, , BomHistoryActions.Remove, BomHistoryTargets.Part)
            End If
            ' Mirror of the assembly 127 rule for assembly 128, with the right-panel answer and
            ' "Center Panel Operating Left" swapped in.
            If AssemblyID = 128 AndAlso (.QV4_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels" OrElse .QV4_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View)" OrElse .iBasePType = ProductTypes.Patio_Door_Center_Panel_3_Lite AndAlso .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left") Then

                bResult = False

                'REQUIRED: add history entry so that user knows what happened
                AddHistoryLogEntryFilterRule(85152, bResult, AssemblyID, , PartID, , BomHistoryActions.Remove, BomHistoryTargets.Part)
            End If
            ' Without parentheses, AndAlso groups first, giving two alternatives: one for assembly
            ' 130 that allows two answers and one for assembly 131 that allows one. Example:
            ' assembly 131 with the 3-lite base type and "Left & Right Operating Panels" removes
            ' the part, while the same answer under assembly 130 does not trigger this rule.
            If AssemblyID = 130 AndAlso .iBasePType = ProductTypes.Patio_Door_Center_Panel_3_Lite AndAlso .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Panel (Exterior View 3LITE)" AndAlso .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels" OrElse AssemblyID = 131 AndAlso .iBasePType = ProductTypes.Patio_Door_Center_Panel_3_Lite AndAlso .QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Panel (Exterior View 3LITE)" Then

                bResult = False

                'REQUIRED: add history entry so that user knows what happened
                AddHistoryLogEntryFilterRule(85154, bResult, AssemblyID, , PartID, , BomHistoryActions.Remove, BomHistoryTargets.Part)
            End If
        End With
        Return bResult
    End Function

End Class
