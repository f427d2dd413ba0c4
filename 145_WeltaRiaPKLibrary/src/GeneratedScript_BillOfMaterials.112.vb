' Decides, case by case, whether a part stays on a window's bill of materials, and is compiled
' only when CompilingBasePKLibraryNotScripts is 0. Each CSAssemblyPartFiltering_CaseN builds a
' WindowInfo object for the source window, starts with Result True and applies its rules in order.
' A rule that fires overwrites Result and logs a history entry with its rule number, as an
' exception for False or an inclusion for True, so the last rule to fire decides. Custom
' conditions are fetched through CustomCondition only when first needed and then cached on that
' info object behind CFNotSet flags. Some cases pass the running result as rc into _R helper
' functions and take back the value each one returns.
#If CompilingBasePKLibraryNotScripts = 0 Then

#Region " GenericScript_CheckBoxQuestionFilter "
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Excludes the part by default and re-includes it when any of three custom conditions holds.
    ''' They are checked in the order A11I482Cas, A11I481Cas, A11I483Cas, and checking stops at the
    ''' first true one, so later conditions are never evaluated then.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case111(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'Initialize Window information
        Dim NPEProperties As WindowInfo_WNPE111 = New WindowInfo_WNPE111(SourceWindow)
        'First determine if the source window's assembly parts match based on the QandA answers
        Dim Result As Boolean = True
        ' Criteria starts True, so rule 50188 always fires and exclusion is the starting point
        ' that only the inclusion rule below can undo.
        Dim Criteria As Boolean = True
        If Criteria Then
            Result = False
            AddHistoryLogEntryFilterRule(50188, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.ConditionalException, BomHistoryTargets.BomMaterialsList)
        End If
        ' The flag makes CustomCondition run at most once per condition on this info object;
        ' clearing it after storing the value keeps later reads on the cached result.
        If NPEProperties.CFNotSet_A11I482Cas Then
            NPEProperties.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            NPEProperties.CFNotSet_A11I482Cas = False
        End If
        Criteria = NPEProperties.CF_A11I482Cas
        ' Evaluated only if the previous condition was false, which gives OR semantics without
        ' calling CustomCondition needlessly.
        If Not (Criteria) Then
            If NPEProperties.CFNotSet_A11I481Cas Then
                NPEProperties.CF_A11I481Cas = CustomCondition("A11I481Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                NPEProperties.CFNotSet_A11I481Cas = False
            End If
            Criteria = NPEProperties.CF_A11I481Cas
        End If
        If Not (Criteria) Then
            If NPEProperties.CFNotSet_A11I483Cas Then
                NPEProperties.CF_A11I483Cas = CustomCondition("A11I483Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                NPEProperties.CFNotSet_A11I483Cas = False
            End If
            Criteria = NPEProperties.CF_A11I483Cas
        End If
        ' Inclusion overrides the default exclusion logged above; if no condition held, Result
        ' stays False.
        If Criteria Then
            Result = True
            AddHistoryLogEntryFilterRule(50194, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.ConditionalInclusion, BomHistoryTargets.BomMaterialsList)
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Excludes by default and includes when the exterior jamb extension width answer is anything
    ''' but "None" or "Unanswered". For example, "None" leaves Result False, while any other text
    ''' makes it True under rule 1547.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case115(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'Initialize Window information
        Dim NPEProperties As WindowInfo_WNPE115 = New WindowInfo_WNPE115(SourceWindow)
        'First determine if the source window's assembly parts match based on the QandA answers
        Dim Result As Boolean = True
        Dim Criteria As Boolean = True
        If Criteria Then
            Result = False
            AddHistoryLogEntryFilterRule(1546, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.ConditionalException, BomHistoryTargets.BomMaterialsList)
        End If
        ' Both inequality tests must pass (AND chain); the second runs only when the first did.
        Criteria = NPEProperties.QV2_Frame_CustomExteriorJambExtensionWidthAnswer <> "None"
        If Criteria Then
            Criteria = NPEProperties.QV2_Frame_CustomExteriorJambExtensionWidthAnswer <> "Unanswered"
        End If
        If Criteria Then
            Result = True
            AddHistoryLogEntryFilterRule(1547, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.ConditionalInclusion, BomHistoryTargets.BomMaterialsList)
        End If
        Return Result
    End Function

    Private Function CSAssemblyPartFiltering_Case78(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'Initialize Window information
        Dim NPEProperties As WindowInfo_WNPE78 = New WindowInfo_WNPE78(SourceWindow)
        'First determine if the source window's assembly parts match based on the QandA answers
        Dim Result As Boolean = True
        ' True when sBasePType is null, empty, or lacks "Sliding" in any letter case; the
        ' IsNullOrEmpty guard keeps IndexOf from being called on Nothing. The check below is its
        ' exact complement, so exactly one helper runs.
        Dim Criteria As Boolean = Not (Not (String.IsNullOrEmpty(NPEProperties.sBasePType)) AndAlso NPEProperties.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
        If Criteria Then
            ' The helper gets the current Result and returns it, possibly set to False; rc is
            ' ByVal, so only the returned value carries the change.
            Result = CSAssemblyPartFiltering_Case78_R70607(SourceWindow, AssemblyID, PartID, Result, NPEProperties)
        End If
        Criteria = (Not (String.IsNullOrEmpty(NPEProperties.sBasePType)) AndAlso NPEProperties.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
        If Criteria Then
            Result = CSAssemblyPartFiltering_Case78_R70608(SourceWindow, AssemblyID, PartID, Result, NPEProperties)
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Excludes the part unless the AcI873CMTO custom condition holds; otherwise rc comes back
    ''' unchanged.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case78_R70607(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE78) As Boolean
        If winProps.CFNotSet_AcI873CMTO Then
            winProps.CF_AcI873CMTO = CustomCondition("AcI873CMTO", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_AcI873CMTO = False
        End If
        Dim Criteria As Boolean = Not (winProps.CF_AcI873CMTO)
        If Criteria Then
            rc = False
            AddHistoryLogEntryFilterRule(70792, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ConditionalException, BomHistoryTargets.BomMaterialsList)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Applies three exclusion rules in turn; none of them sets rc back to True, so once excluded
    ''' the part stays excluded for the rest of this helper.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case78_R70608(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE78) As Boolean
        If winProps.CFNotSet_AcI755Cmts Then
            winProps.CF_AcI755Cmts = CustomCondition("AcI755Cmts", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_AcI755Cmts = False
        End If
        ' OR over three custom conditions, each fetched lazily and only if the earlier ones were
        ' false.
        Dim Criteria As Boolean = winProps.CF_AcI755Cmts
        If Not (Criteria) Then
            If winProps.CFNotSet_AcI755Cpto Then
                winProps.CF_AcI755Cpto = CustomCondition("AcI755Cpto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_AcI755Cpto = False
            End If
            Criteria = winProps.CF_AcI755Cpto
        End If
        If Not (Criteria) Then
            If winProps.CFNotSet_AcI755CDNO Then
                winProps.CF_AcI755CDNO = CustomCondition("AcI755CDNO", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_AcI755CDNO = False
            End If
            Criteria = winProps.CF_AcI755CDNO
        End If
        If Criteria Then
            rc = False
            AddHistoryLogEntryFilterRule(68048, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ConditionalException, BomHistoryTargets.BomMaterialsList)
        End If
        ' For series other than 1 and 18, excludes when the glass type has no "Argon"
        ' (case-insensitive) and is not "LowE-PLUS". For example, series 5 with "Clear" is
        ' excluded under 90081, while "Clear argon" is not.
        Criteria = winProps.iSeriesID <> 1
        If Criteria Then
            Criteria = winProps.iSeriesID <> 18
        End If
        If Criteria Then
            Criteria = Not (Not (String.IsNullOrEmpty(winProps.QV2_Glass_GlassTypeAnswer)) AndAlso winProps.QV2_Glass_GlassTypeAnswer.IndexOf("Argon", StringComparison.InvariantCultureIgnoreCase) >= 0)
        End If
        If Criteria Then
            Criteria = winProps.QV2_Glass_GlassTypeAnswer <> "LowE-PLUS"
        End If
        If Criteria Then
            rc = False
            AddHistoryLogEntryFilterRule(90081, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ConditionalException, BomHistoryTargets.BomMaterialsList)
        End If
        ' Covers exactly the series skipped above, so for series 1 or 18 the glass decision goes
        ' to R68062, which checks exterior and interior panel glass separately.
        Criteria = winProps.iSeriesID = 1
        If Not (Criteria) Then
            Criteria = winProps.iSeriesID = 18
        End If
        If Criteria Then
            rc = CSAssemblyPartFiltering_Case78_R68062(SourceWindow, AssemblyID, PartID, rc, winProps)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Excludes when exterior panel glass lacks Argon, is not "LowE-PLUS" and the assembly matches
    ''' the exterior-row condition, or the same holds for interior panel glass with the interior-row
    ''' condition.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case78_R68062(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE78) As Boolean
        Dim Criteria As Boolean = Not (Not (String.IsNullOrEmpty(winProps.QV3_Glass_ExteriorPanelGlassTypeAnswer)) AndAlso winProps.QV3_Glass_ExteriorPanelGlassTypeAnswer.IndexOf("Argon", StringComparison.InvariantCultureIgnoreCase) >= 0)
        If Criteria Then
            Criteria = winProps.QV3_Glass_ExteriorPanelGlassTypeAnswer <> "LowE-PLUS"
        End If
        ' The exterior-row custom condition is fetched only when the glass test already passed, so
        ' it is never evaluated for Argon or LowE-PLUS exterior glass.
        If Criteria Then
            If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
            End If
            Criteria = winProps.CF_DoesAssemblyNameContainExteriorRow
        End If
        ' The interior branch runs only when the exterior branch came out false, forming an OR of
        ' the two branches.
        If Not (Criteria) Then
            Criteria = Not (Not (String.IsNullOrEmpty(winProps.QV4_Glass_InteriorPanelGlassTypeAnswer)) AndAlso winProps.QV4_Glass_InteriorPanelGlassTypeAnswer.IndexOf("Argon", StringComparison.InvariantCultureIgnoreCase) >= 0)
            If Criteria Then
                Criteria = winProps.QV4_Glass_InteriorPanelGlassTypeAnswer <> "LowE-PLUS"
            End If
            If Criteria Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                Criteria = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        If Criteria Then
            rc = False
            AddHistoryLogEntryFilterRule(90083, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ConditionalException, BomHistoryTargets.BomMaterialsList)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Four independent exclusion rules and no inclusion rule, so the part is kept only when none
    ''' of them fires.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case79(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'Initialize Window information
        Dim NPEProperties As WindowInfo_WNPE79 = New WindowInfo_WNPE79(SourceWindow)
        'First determine if the source window's assembly parts match based on the QandA answers
        Dim Result As Boolean = True
        Dim Criteria As Boolean = NPEProperties.QV2_UnitType_OperationVentingAnswer = "Direct Set Sidelite"
        If Criteria Then
            Result = False
            AddHistoryLogEntryFilterRule(45332, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.ConditionalException, BomHistoryTargets.BomMaterialsList)
        End If
        ' Fires only in cases where rule 45332 has also fired, because it needs the same answer;
        ' Result is already False then, so its effect is the extra history entry 47074.
        Criteria = (ShortDescriptionIDList.Contains(21) AndAlso NPEProperties.QV2_UnitType_OperationVentingAnswer = "Direct Set Sidelite")
        If Criteria Then
            Result = False
            AddHistoryLogEntryFilterRule(47074, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.ConditionalException, BomHistoryTargets.BomMaterialsList)
        End If
        ' Any unit type other than "Complete Unit" or "Slab Only", including an unanswered one,
        ' excludes the part.
        Criteria = NPEProperties.QV3_UnitType_UnitTypeAnswer <> "Complete Unit"
        If Criteria Then
            Criteria = NPEProperties.QV3_UnitType_UnitTypeAnswer <> "Slab Only"
        End If
        If Criteria Then
            Result = False
            AddHistoryLogEntryFilterRule(49046, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.ConditionalException, BomHistoryTargets.BomMaterialsList)
        End If
        ' A "Fiberglass" slab material excludes the part regardless of the earlier rules.
        Criteria = NPEProperties.QV4_UnitType_SlabMaterialAnswer = "Fiberglass"
        If Criteria Then
            Result = False
            AddHistoryLogEntryFilterRule(60493, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.ConditionalException, BomHistoryTargets.BomMaterialsList)
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Same logic as Case115 with its own WindowInfo type and rule numbers: excluded by default and
    ''' included when the exterior jamb extension width answer is neither "None" nor "Unanswered".
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case87(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'Initialize Window information
        Dim NPEProperties As WindowInfo_WNPE87 = New WindowInfo_WNPE87(SourceWindow)
        'First determine if the source window's assembly parts match based on the QandA answers
        Dim Result As Boolean = True
        Dim Criteria As Boolean = True
        If Criteria Then
            Result = False
            AddHistoryLogEntryFilterRule(1542, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.ConditionalException, BomHistoryTargets.BomMaterialsList)
        End If
        Criteria = NPEProperties.QV2_Frame_CustomExteriorJambExtensionWidthAnswer <> "None"
        If Criteria Then
            Criteria = NPEProperties.QV2_Frame_CustomExteriorJambExtensionWidthAnswer <> "Unanswered"
        End If
        If Criteria Then
            Result = True
            AddHistoryLogEntryFilterRule(50690, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.ConditionalInclusion, BomHistoryTargets.BomMaterialsList)
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Excluded by default and included only when the interior jamb extension width is a positive
    ''' number. For example, 0 or a negative value stays excluded under 1550, while 0.5 is included
    ''' under 1553.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case88(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'Initialize Window information
        Dim NPEProperties As WindowInfo_WNPE88 = New WindowInfo_WNPE88(SourceWindow)
        'First determine if the source window's assembly parts match based on the QandA answers
        Dim Result As Boolean = True
        Dim Criteria As Boolean = True
        If Criteria Then
            Result = False
            AddHistoryLogEntryFilterRule(1550, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.ConditionalException, BomHistoryTargets.BomMaterialsList)
        End If
        Criteria = NPEProperties.QV2_Frame_CustomInteriorJambExtensionWidthFloatValue > 0
        If Criteria Then
            Result = True
            AddHistoryLogEntryFilterRule(1553, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.ConditionalInclusion, BomHistoryTargets.BomMaterialsList)
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Excludes when the interior frame material is not "PVC Capped Inside", or when it is but the
    ''' width is 0 or less. For example, "PVC Capped Inside" with width 1.25 keeps the part, and the
    ''' same material with width 0 excludes it.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case89(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'Initialize Window information
        Dim NPEProperties As WindowInfo_WNPE89 = New WindowInfo_WNPE89(SourceWindow)
        'First determine if the source window's assembly parts match based on the QandA answers
        Dim Result As Boolean = True
        Dim Criteria As Boolean = NPEProperties.QV2_Frame_InteriorFrameMaterialAnswer <> "PVC Capped Inside"
        ' The width test runs only when the material matched, so it decides the outcome only for
        ' "PVC Capped Inside" frames.
        If Not (Criteria) Then
            Criteria = NPEProperties.QV3_Frame_CustomInteriorJambExtensionWidthFloatValue <= 0
        End If
        If Criteria Then
            Result = False
            AddHistoryLogEntryFilterRule(1157, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.ConditionalException, BomHistoryTargets.BomMaterialsList)
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Excludes when the interior frame is not "PVC Capped Inside", then re-includes for IC product
    ''' types with "PVC" exterior frames when HasOutswingMainWindow holds. The inclusion can
    ''' override the exclusion because it comes later.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case94(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'Initialize Window information
        Dim NPEProperties As WindowInfo_WNPE94 = New WindowInfo_WNPE94(SourceWindow)
        'First determine if the source window's assembly parts match based on the QandA answers
        Dim Result As Boolean = True
        Dim Criteria As Boolean = NPEProperties.QV2_Frame_InteriorFrameMaterialAnswer <> "PVC Capped Inside"
        If Criteria Then
            Result = False
            AddHistoryLogEntryFilterRule(50196, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.ConditionalException, BomHistoryTargets.BomMaterialsList)
        End If
        ' The custom condition is fetched only after both the product-type and material tests
        ' pass.
        Criteria = (NPEProperties.iPType = ProductTypes.IC AndAlso NPEProperties.QV3_Frame_ExteriorFrameMaterialAnswer = "PVC")
        If Criteria Then
            If NPEProperties.CFNotSet_HasOutswingMainWindow Then
                NPEProperties.CF_HasOutswingMainWindow = CustomCondition("HasOutswingMainWindow", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                NPEProperties.CFNotSet_HasOutswingMainWindow = False
            End If
            Criteria = NPEProperties.CF_HasOutswingMainWindow
        End If
        If Criteria Then
            Result = True
            AddHistoryLogEntryFilterRule(79843, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.ConditionalInclusion, BomHistoryTargets.BomMaterialsList)
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Excludes the part when the screen option is "No Screen", "None" or "Unanswered", checked as
    ''' an OR chain that stops at the first match.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case61(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'Initialize Window information
        Dim NPEProperties As WindowInfo_WNPE61 = New WindowInfo_WNPE61(SourceWindow)
        'First determine if the source window's assembly parts match based on the QandA answers
        Dim Result As Boolean = True
        Dim Criteria As Boolean = NPEProperties.QV2_Screen_ScreenOptionAnswer = "No Screen"
        If Not (Criteria) Then
            Criteria = NPEProperties.QV2_Screen_ScreenOptionAnswer = "None"
        End If
        If Not (Criteria) Then
            Criteria = NPEProperties.QV2_Screen_ScreenOptionAnswer = "Unanswered"
        End If
        If Criteria Then
            Result = False
            AddHistoryLogEntryFilterRule(49936, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.ConditionalException, BomHistoryTargets.BomMaterialsList)
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Excludes the part unless the ICAP526 custom condition holds; the condition is fetched once
    ''' and cached on the info object.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case65(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'Initialize Window information
        Dim NPEProperties As WindowInfo_WNPE65 = New WindowInfo_WNPE65(SourceWindow)
        'First determine if the source window's assembly parts match based on the QandA answers
        Dim Result As Boolean = True
        If NPEProperties.CFNotSet_ICAP526 Then
            NPEProperties.CF_ICAP526 = CustomCondition("ICAP526", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            NPEProperties.CFNotSet_ICAP526 = False
        End If
        Dim Criteria As Boolean = Not (NPEProperties.CF_ICAP526)
        If Criteria Then
            Result = False
            AddHistoryLogEntryFilterRule(57336, Result, AssemblyID, -1, PartID, -1, BomHistoryActions.ConditionalException, BomHistoryTargets.BomMaterialsList)
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Runs R85169 only for assemblies 39 and 24, then exactly one of R67724 or R67723, because the
    ''' two series tests are complements. Result is passed through each helper in turn, so every
    ''' helper sees the earlier outcome.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case66(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'Initialize Window information
        Dim NPEProperties As WindowInfo_WNPE66 = New WindowInfo_WNPE66(SourceWindow)
        'First determine if the source window's assembly parts match based on the QandA answers
        Dim Result As Boolean = True
        Dim Criteria As Boolean = AssemblyID = 39
        If Not (Criteria) Then
            Criteria = AssemblyID = 24
        End If
        If Criteria Then
            Result = CSAssemblyPartFiltering_Case66_R85169(SourceWindow, AssemblyID, PartID, Result, NPEProperties)
        End If
        ' True for any series other than 1 and 18.
        Criteria = NPEProperties.iSeriesID <> 1
        If Criteria Then
            Criteria = NPEProperties.iSeriesID <> 18
        End If
        If Criteria Then
            Result = CSAssemblyPartFiltering_Case66_R67724(SourceWindow, AssemblyID, PartID, Result, NPEProperties)
        End If
        ' True only for series 1 or 18, the complement of the test above.
        Criteria = NPEProperties.iSeriesID = 1
        If Not (Criteria) Then
            Criteria = NPEProperties.iSeriesID = 18
        End If
        If Criteria Then
            Result = CSAssemblyPartFiltering_Case66_R67723(SourceWindow, AssemblyID, PartID, Result, NPEProperties)
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Excludes unless the product type is HWD, the series is neither 1 nor 18, and the isInstMid
    ''' custom condition is false. The custom condition is fetched only after all three earlier
    ''' tests came out false.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case66_R85169(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE66) As Boolean
        Dim Criteria As Boolean = winProps.iPType <> ProductTypes.HWD
        If Not (Criteria) Then
            Criteria = winProps.iSeriesID = 1
        End If
        If Not (Criteria) Then
            Criteria = winProps.iSeriesID = 18
        End If
        If Not (Criteria) Then
            ' The cache field name differs from the key string passed to CustomCondition; the key
            ' is what is looked up, and the field only stores the answer.
            If winProps.CFNotSet_isInstMid24111S Then
                winProps.CF_isInstMid24111S = CustomCondition("isInstMid(241,1,1)=S", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_isInstMid24111S = False
            End If
            Criteria = winProps.CF_isInstMid24111S
        End If
        If Criteria Then
            rc = False
            AddHistoryLogEntryFilterRule(85168, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ConditionalException, BomHistoryTargets.BomMaterialsList)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Two exclusion rules: 69927 fires when the screen option is none of the four listed screen
    ''' answers; 66425 fires when assembly 127 or 128 does not match the operating panel side chosen
    ''' in the answer.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case66_R67724(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE66) As Boolean
        Dim Criteria As Boolean = winProps.QV2_Screen_ScreenOptionAnswer <> "Two Screens"
        If Criteria Then
            Criteria = winProps.QV2_Screen_ScreenOptionAnswer <> "Two Sliding Screens"
        End If
        If Criteria Then
            Criteria = winProps.QV2_Screen_ScreenOptionAnswer <> "One Screen"
        End If
        If Criteria Then
            Criteria = winProps.QV2_Screen_ScreenOptionAnswer <> "One Sliding Screen"
        End If
        If Criteria Then
            rc = False
            AddHistoryLogEntryFilterRule(69927, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ConditionalException, BomHistoryTargets.BomMaterialsList)
        End If
        ' For assembly 127, excludes unless the answer is one of the three left-panel answers. If
        ' this chain is false, including any assembly other than 127, the assembly 128 check below
        ' runs.
        Criteria = (AssemblyID = 127 AndAlso winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Panel (Exterior View)")
        If Criteria Then
            Criteria = winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels"
        End If
        If Criteria Then
            Criteria = winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Panel (Exterior View 3LITE)"
        End If
        ' For example, assembly 127 with "Left & Right Operating Panels" fails both chains and is
        ' kept; assembly 127 with "Right Operating Panel (Exterior View)" passes the first chain
        ' and is excluded.
        If Not (Criteria) Then
            ' For assembly 128, excludes unless the answer is one of the three right-panel
            ' answers.
            Criteria = (AssemblyID = 128 AndAlso winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Panel (Exterior View)")
            If Criteria Then
                Criteria = winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels"
            End If
            If Criteria Then
                Criteria = winProps.QV4_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Panel (Exterior View 3LITE)"
            End If
        End If
        ' Sets rc to False only; the value rc brought from the screen rule is otherwise returned
        ' unchanged.
        If Criteria Then
            rc = False
            AddHistoryLogEntryFilterRule(66425, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.ConditionalException, BomHistoryTargets.BomMaterialsList)
        End If
        Return rc
    End Function

End Class
#End Region
#End If
