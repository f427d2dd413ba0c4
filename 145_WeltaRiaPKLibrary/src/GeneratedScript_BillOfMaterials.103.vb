' Decides, for each filtering case, whether one part of an assembly stays in a window's bill of
' materials: True keeps it, False drops it. Each case reads the window's answers through its own
' WindowInfo_WNPE wrapper, built from SourceWindow, and applies its rules in order. A later rule
' can reverse an earlier one, so the last rule that fires sets the result. Each rule that fires
' records its rule number, the outcome and an Added or Removed action through
' AddHistoryLogEntryFilterRule. Custom conditions are read lazily through CustomCondition. A
' CFNotSet flag on the wrapper guards the cached CF value.
Imports WeltaRia
Imports ZALDETIA.DataWarehouse
Imports ZALDETIA.Tools

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials

#Region "Assembly/Part Filtering"

    ''' <summary>
    ''' Drops the part when any one of several removal conditions holds, and writes one history
    ''' entry, 61630, whichever condition it was.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case384(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim retval As Boolean = True
        Dim winProps As New WindowInfo_WNPE384(SourceWindow)
        Dim condition As Boolean

        ' Assembly 13 is removed unless the interior frame material is exactly "PVC Capped
        ' Inside". Each later block runs only while condition is still False, so the first True
        ' stops the rest from running.
        condition = (AssemblyID = 13) _
              AndAlso (winProps.QV2_Frame_InteriorFrameMaterialAnswer <> "PVC Capped Inside")
        If Not condition Then
            ' CustomCondition runs only while the NotSet flag is True. Clearing the flag
            ' afterwards means later reads on this wrapper take the cached value instead of
            ' evaluating again.
            If winProps.CFNotSet_A11I517C1 Then
                winProps.CF_A11I517C1 = CustomCondition("A11I517C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A11I517C1 = False
            End If
            condition = winProps.CF_A11I517C1
        End If
        If Not condition Then
            If winProps.CFNotSet_A11I517C2 Then
                winProps.CF_A11I517C2 = CustomCondition("A11I517C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A11I517C2 = False
            End If
            condition = winProps.CF_A11I517C2
        End If
        If Not condition Then
            If winProps.CFNotSet_A11I517C3 Then
                winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A11I517C3 = False
            End If
            condition = winProps.CF_A11I517C3
        End If
        If Not condition Then
            If winProps.CFNotSet_A11I482Cas Then
                winProps.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A11I482Cas = False
            End If
            condition = winProps.CF_A11I482Cas
        End If
        ' This block is reached only when every earlier test was False, so overwriting condition
        ' here cannot lose an earlier True.
        If Not condition Then
            If winProps.CFNotSet_A15I709Cs Then
                winProps.CF_A15I709Cs = CustomCondition("A15I709Cs", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A15I709Cs = False
            End If
            ' The last branch removes only when both A15I709Cs and A16I709Cs are False. A16I709Cs
            ' is evaluated only when A15I709Cs is False.
            condition = Not winProps.CF_A15I709Cs
            If condition Then
                If winProps.CFNotSet_A16I709Cs Then
                    winProps.CF_A16I709Cs = CustomCondition("A16I709Cs", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A16I709Cs = False
                End If
                condition = Not winProps.CF_A16I709Cs
            End If
        End If
        If condition Then
            retval = False
            AddHistoryLogEntryFilterRule(61630, CStr(retval), AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If
        Return retval
    End Function

    ''' <summary>
    ''' Three rules run in sequence and each can overwrite retval. Example: ICAP497 False drops the
    ''' part (62410). Then an Entrance with a Wood transom frame adds it back (62411). Then any
    ''' answer other than "Polyflex Strip" drops it again (62421).
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case386(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim retval As Boolean = True
        Dim winProps As New WindowInfo_WNPE386(SourceWindow)

        If winProps.CFNotSet_ICAP497 Then
            winProps.CF_ICAP497 = CustomCondition("ICAP497", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP497 = False
        End If
        If Not winProps.CF_ICAP497 Then
            retval = False
            AddHistoryLogEntryFilterRule(62410, CStr(retval), AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If
        ' Only this rule can return the part to True after the custom condition has removed it.
        If ((winProps.iPType = ProductTypes.Entrance) _
              AndAlso (winProps.QV2_Frame_TransomFrameMaterialAnswer = "Wood")) Then
            retval = True
            AddHistoryLogEntryFilterRule(62411, CStr(retval), AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Part)
        End If
        ' This rule runs last, so a non-Polyflex answer removes the part even after the
        ' Entrance/Wood rule added it back.
        If (winProps.QV3_Frame_PolyflexStripAnswer <> "Polyflex Strip") Then
            retval = False
            AddHistoryLogEntryFilterRule(62421, CStr(retval), AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If
        Return retval
    End Function

    ''' <summary>
    ''' Keeps the part only when ICAP498 is True and the polyflex answer is "Polyflex Strip". Either
    ''' failure logs its own removal, so both entries can be written.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case387(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim retval As Boolean = True
        Dim winProps As New WindowInfo_WNPE387(SourceWindow)

        If winProps.CFNotSet_ICAP498 Then
            winProps.CF_ICAP498 = CustomCondition("ICAP498", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP498 = False
        End If
        If Not winProps.CF_ICAP498 Then
            retval = False
            AddHistoryLogEntryFilterRule(62412, CStr(retval), AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If
        If (winProps.QV2_Frame_PolyflexStripAnswer <> "Polyflex Strip") Then
            retval = False
            AddHistoryLogEntryFilterRule(62422, CStr(retval), AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If
        Return retval
    End Function

    ''' <summary>
    ''' Three independent removal rules run in turn. Nothing adds the part back, so once any rule
    ''' removes it, it stays False.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case357(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim retval As Boolean = True
        Dim winProps As New WindowInfo_WNPE357(SourceWindow)
        Dim condition As Boolean

        ' Series 18 and series 1 check both panels. The part is removed only when neither the
        ' exterior nor the interior glass is one of the four Low-E/Argon types. Every other series
        ' checks the single QV2 glass answer against the same four types.
        If ((winProps.iSeriesID <> 18) _
              AndAlso (winProps.iSeriesID <> 1) _
              AndAlso (winProps.QV2_Glass_GlassTypeAnswer <> "V-Groove, Low-E/Argon") _
              AndAlso (winProps.QV2_Glass_GlassTypeAnswer <> "Bronze, Low-E/Argon") _
              AndAlso (winProps.QV2_Glass_GlassTypeAnswer <> "Low-E/Argon") _
              AndAlso (winProps.QV2_Glass_GlassTypeAnswer <> "Grey, Low-E/Argon")) _
              OrElse ((winProps.iSeriesID = 18) _
              AndAlso (winProps.QV3_Glass_ExteriorPanelGlassTypeAnswer <> "Low-E/Argon") _
              AndAlso (winProps.QV3_Glass_ExteriorPanelGlassTypeAnswer <> "Grey, Low-E/Argon") _
              AndAlso (winProps.QV3_Glass_ExteriorPanelGlassTypeAnswer <> "Bronze, Low-E/Argon") _
              AndAlso (winProps.QV3_Glass_ExteriorPanelGlassTypeAnswer <> "V-Groove, Low-E/Argon") _
              AndAlso (winProps.QV4_Glass_InteriorPanelGlassTypeAnswer <> "Low-E/Argon") _
              AndAlso (winProps.QV4_Glass_InteriorPanelGlassTypeAnswer <> "Grey, Low-E/Argon") _
              AndAlso (winProps.QV4_Glass_InteriorPanelGlassTypeAnswer <> "Bronze, Low-E/Argon") _
              AndAlso (winProps.QV4_Glass_InteriorPanelGlassTypeAnswer <> "V-Groove, Low-E/Argon")) _
              OrElse ((winProps.iSeriesID = 1) _
              AndAlso (winProps.QV3_Glass_ExteriorPanelGlassTypeAnswer <> "Low-E/Argon") _
              AndAlso (winProps.QV3_Glass_ExteriorPanelGlassTypeAnswer <> "Grey, Low-E/Argon") _
              AndAlso (winProps.QV3_Glass_ExteriorPanelGlassTypeAnswer <> "Bronze, Low-E/Argon") _
              AndAlso (winProps.QV3_Glass_ExteriorPanelGlassTypeAnswer <> "V-Groove, Low-E/Argon") _
              AndAlso (winProps.QV4_Glass_InteriorPanelGlassTypeAnswer <> "Low-E/Argon") _
              AndAlso (winProps.QV4_Glass_InteriorPanelGlassTypeAnswer <> "Grey, Low-E/Argon") _
              AndAlso (winProps.QV4_Glass_InteriorPanelGlassTypeAnswer <> "Bronze, Low-E/Argon") _
              AndAlso (winProps.QV4_Glass_InteriorPanelGlassTypeAnswer <> "V-Groove, Low-E/Argon")) Then
            retval = False
            AddHistoryLogEntryFilterRule(60879, CStr(retval), AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If
        ' Matching any of the five listed door-model strings removes the part. The strings must
        ' match exactly, spelling included.
        If ((((winProps.QV6_Garden_DoorModelAnswer = "Eclispe") _
              OrElse (winProps.QV6_Garden_DoorModelAnswer = "Select")) _
              OrElse (winProps.QV6_Garden_DoorModelAnswer = "Pro")) _
              OrElse (winProps.QV6_Garden_DoorModelAnswer = "Extra")) _
              OrElse (winProps.QV6_Garden_DoorModelAnswer = "Deluxe") Then
            retval = False
            AddHistoryLogEntryFilterRule(60881, CStr(retval), AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If
        ' Assemblies 127 and 128 are removed outside series 1, and assembly 126 only inside it.
        ' Example: assembly 126 in series 5 fails all three clauses. It then fails the series-1
        ' fallback below as well, so this rule keeps the part.
        condition = ((AssemblyID = 127) AndAlso (winProps.iSeriesID <> 1)) _
              OrElse ((AssemblyID = 128) AndAlso (winProps.iSeriesID <> 1)) _
              OrElse ((AssemblyID = 126) AndAlso (winProps.iSeriesID = 1))
        ' Otherwise, a series-1 window is removed when AcI641CMO is False. This is reached only
        ' for assemblies other than 126.
        If Not condition Then
            condition = (winProps.iSeriesID = 1)
            If condition Then
                If winProps.CFNotSet_AcI641CMO Then
                    winProps.CF_AcI641CMO = CustomCondition("AcI641CMO", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_AcI641CMO = False
                End If
                condition = Not winProps.CF_AcI641CMO
            End If
        End If
        If condition Then
            retval = False
            AddHistoryLogEntryFilterRule(72349, CStr(retval), AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If
        Return retval
    End Function

    ''' <summary>
    ''' toAdd is always True, so this case drops the part and logs 70830 on every call.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case371(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim retval As Boolean = True
        Dim toAdd As Boolean = True
        If toAdd Then
            retval = False
            AddHistoryLogEntryFilterRule(70830, CStr(retval), AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If
        Return retval
    End Function

    ''' <summary>
    ''' The removal rule applies only to base product types that are not sliding. A later storm-door
    ''' prep rule can add the part back.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case372(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim retval As Boolean = True
        Dim winProps As New WindowInfo_WNPE372(SourceWindow)

        ' A null or empty sBasePType counts as not sliding, so the helper runs. Example: "Sliding
        ' Patio" contains "sliding" under a case-insensitive match, so the helper is skipped.
        If Not ((Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso (winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0))) Then
            retval = CSAssemblyPartFiltering_Case372_R75991(SourceWindow, AssemblyID, PartID, retval, winProps)
        End If
        ' This check is not inside the sliding guard, so a "Yes" answer keeps the part for every
        ' product type.
        If winProps.QV4_Frame_PrepBrickmouldforStormDoorAnswer = "Yes" Then
            retval = True
            AddHistoryLogEntryFilterRule(61159, CStr(retval), AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Part)
        End If
        Return retval
    End Function

    ''' <summary>
    ''' rc carries the caller's current result and is returned unchanged unless the rule fires. The
    ''' local retval holds only the rule's condition, not the result.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case372_R75991(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE372) As Boolean
        Dim retval As Boolean = (winProps.QV2_UnitType_MullingConstructionMethodAnswer <> "Box to Box - Modular")

        ' Any mulling method other than exactly "Box to Box - Modular" removes the part and logs
        ' 61147.
        If retval Then
            rc = False
            AddHistoryLogEntryFilterRule(61147, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' For sliding base types the helper is skipped, so every rule below is bypassed and the part
    ''' is kept.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case373(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim retval As Boolean = True
        Dim winProps As New WindowInfo_WNPE373(SourceWindow)

        If Not ((Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso (winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0))) Then
            retval = CSAssemblyPartFiltering_Case373_R75992(SourceWindow, AssemblyID, PartID, retval, winProps)
        End If
        Return retval
    End Function

    ''' <summary>
    ''' Applies removal, add-back, then removal again on rc. The product-configuration check runs
    ''' last, so it overrides the storm-door add-back.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case373_R75992(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE373) As Boolean
        Dim retval As Boolean = (winProps.QV2_UnitType_MullingConstructionMethodAnswer <> "Box to Box - Modular")

        ' The three tests together remove the part unless the unit is "Box to Box - Modular", the
        ' swing is "Inswing" and the brickmould is "Installed Brickmould". Each test runs only
        ' while the earlier ones are False.
        If Not retval Then
            retval = (winProps.QV2_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular") AndAlso (winProps.QV3_UnitType_SwingOrientationAnswer <> "Inswing")
        End If
        If Not retval Then
            retval = (winProps.QV2_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular") AndAlso ((winProps.QV3_UnitType_SwingOrientationAnswer = "Inswing") AndAlso (winProps.QV5_Frame_BrickmouldInstallationAnswer <> "Installed Brickmould"))
        End If
        If retval Then
            rc = False
            AddHistoryLogEntryFilterRule(61148, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If
        ' retval is reused here as a fresh condition. Its value from the removal tests above is
        ' discarded.
        retval = (winProps.QV6_Frame_PrepBrickmouldforStormDoorAnswer = "Yes")
        If retval Then
            rc = True
            AddHistoryLogEntryFilterRule(61160, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Part)
        End If
        ' Example: modular, Inswing, Installed Brickmould and prep "Yes" give True at this point.
        ' An iPConf other than BoxToBoxModular still drops the part and logs 74001.
        retval = (winProps.iPConf <> ProductConfigurations.BoxToBoxModular)
        If retval Then
            rc = False
            AddHistoryLogEntryFilterRule(74001, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Repeats the modular, swing, brickmould and storm-door rules of the Case373 helper in one
    ''' function, without the sliding guard. It then adds two brickmould-type removals that run
    ''' after the add-back, so they have the final say.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case375(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim retval As Boolean = True
        Dim winProps As New WindowInfo_WNPE375(SourceWindow)

        If ((winProps.QV2_UnitType_MullingConstructionMethodAnswer <> "Box to Box - Modular") _
              OrElse ((winProps.QV2_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular") AndAlso (winProps.QV3_UnitType_SwingOrientationAnswer <> "Inswing"))) _
              OrElse ((winProps.QV2_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular") AndAlso ((winProps.QV3_UnitType_SwingOrientationAnswer = "Inswing") AndAlso (winProps.QV5_Frame_BrickmouldInstallationAnswer <> "Installed Brickmould"))) Then
            retval = False
            AddHistoryLogEntryFilterRule(74004, CStr(retval), AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If
        If winProps.QV6_Frame_PrepBrickmouldforStormDoorAnswer = "Yes" Then
            retval = True
            AddHistoryLogEntryFilterRule(74005, CStr(retval), AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Part)
        End If
        If winProps.iPConf <> ProductConfigurations.BoxToBoxModular Then
            retval = False
            AddHistoryLogEntryFilterRule(74006, CStr(retval), AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If
        ' Only the four PVC capped wood brickmould answers survive this rule. Any other value,
        ' including an empty one, removes the part.
        If (((winProps.QV7_Frame_BrickmouldorNailFinAnswer <> "PVC Capped Wood Brickmould, Ext Sill 1 1/4""") _
              AndAlso (winProps.QV7_Frame_BrickmouldorNailFinAnswer <> "PVC Capped Wood Brickmould, 1 1/2""")) _
              AndAlso (winProps.QV7_Frame_BrickmouldorNailFinAnswer <> "PVC Capped Wood Brickmould, Ext Sill 2""")) _
              AndAlso (winProps.QV7_Frame_BrickmouldorNailFinAnswer <> "Contour PVC Capped Wood Brickmould 2""") Then
            retval = False
            AddHistoryLogEntryFilterRule(61264, CStr(retval), AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If
        ' "Special BM for Shapes" is not among the four answers above, so the part is already
        ' False by this point. This rule only adds a second history entry, 85339.
        If winProps.QV7_Frame_BrickmouldorNailFinAnswer = "Special BM for Shapes" Then
            retval = False
            AddHistoryLogEntryFilterRule(85339, CStr(retval), AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If
        Return retval
    End Function

    ''' <summary>
    ''' Keeps the part only when ICAP886 is True. Otherwise it logs removal 70564.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case348(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim retval As Boolean = True
        Dim winProps As New WindowInfo_WNPE348(SourceWindow)

        If winProps.CFNotSet_ICAP886 Then
            winProps.CF_ICAP886 = CustomCondition("ICAP886", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP886 = False
        End If
        If Not winProps.CF_ICAP886 Then
            retval = False
            AddHistoryLogEntryFilterRule(70564, CStr(retval), AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If
        Return retval
    End Function

    ''' <summary>
    ''' Keeps the part only when ICAP887 is True. Otherwise it logs removal 70565.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case349(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim retval As Boolean = True
        Dim winProps As New WindowInfo_WNPE349(SourceWindow)

        If winProps.CFNotSet_ICAP887 Then
            winProps.CF_ICAP887 = CustomCondition("ICAP887", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_ICAP887 = False
        End If
        If Not winProps.CF_ICAP887 Then
            retval = False
            AddHistoryLogEntryFilterRule(70565, CStr(retval), AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If
        Return retval
    End Function

    ''' <summary>
    ''' Only series 18 can keep the part, and then only when the complete-door answer is not "Half
    ''' Door (1 Set of Panel)".
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case362(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim retval As Boolean = True
        Dim winProps As New WindowInfo_WNPE362(SourceWindow)

        If (winProps.iSeriesID <> 18) Then
            retval = False
            AddHistoryLogEntryFilterRule(60814, CStr(retval), AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If
        ' The series-18 test keeps this rule from logging a second removal for windows already
        ' dropped by the series rule above.
        If ((winProps.iSeriesID = 18) AndAlso (winProps.QV2_Frame_CompleteDoorAnswer = "Half Door (1 Set of Panel)")) Then
            retval = False
            AddHistoryLogEntryFilterRule(85861, CStr(retval), AssemblyID, -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.Part)
        End If
        Return retval
    End Function

#End Region

End Class
