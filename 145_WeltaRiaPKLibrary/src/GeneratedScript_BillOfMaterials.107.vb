Imports WeltaRia
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Returns True to keep the part on the Assembly Packager screen and False to exclude it.
    ''' ReturnValue starts at True, and each rule that fires sets it to False and logs an
    ''' excluded-part entry. No rule here sets it back to True. AssemblyID and PartID are used only
    ''' in the log entries.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case109(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'This table controls which assembly parts are relevant to a given window

        'If a part is excluded, it will not appear in the part list on the Assembly Packager screen
        'This means that it cannot be packaged, and will not be looked at by the optimizer
        'Use this when the part should NEVER be used for the given window configuration
        'For example, only include sill extensions when the window HAS a sill

        'If a part is included, it will still appear on the Assembly Packager screen
        'However, this only controls whether it will APPEAR on the screen
        'If it is packaged, then it will be evaluated by the BOM export rules to determine if it goes in the BOM or not
        'This control is used in conjunction with the BOM export rules
        'For example, only allow bullnose profiles if the product is round,
        'and then exclude any round products from the BOM export rules

        'By default this exports every assembly and part that is on the Assembly Packager screen
        'You can exclude parts from appearing on the screen to simplify the part list
        'For example, if you do not quote bullnose, turn off all parts that relate to bullnoses

        Dim ReturnValue As Boolean = True
        Dim Window As AWindow = SourceWindow
        Dim ExclusionCondition As Boolean
        Dim WindowInfo As New WindowInfo_WNPE109(Window)
        ' A missing or empty product type counts as not sliding. IsNullOrEmpty is tested first so
        ' IndexOf is never called on Nothing. The test matches "Sliding" anywhere in the name, in
        ' any case. For example, "Sliding Patio Door" gives index 0 and so escapes this rule.
        ExclusionCondition = String.IsNullOrEmpty(WindowInfo.sPType) OrElse WindowInfo.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0
        ' Each AndAlso narrows the exclusion. The part is excluded only for a non-sliding
        ' Fiberglass slab from MasterGrain with the Mastergrain Frame answer. Any other answer,
        ' including a missing one, keeps the part.
        ExclusionCondition = ExclusionCondition AndAlso WindowInfo.QV2_UnitType_SlabMaterialAnswer = "Fiberglass"
        ExclusionCondition = ExclusionCondition AndAlso WindowInfo.QV3_UnitType_FiberglassDoorManufacturerAnswer = "MasterGrain"
        ExclusionCondition = ExclusionCondition AndAlso WindowInfo.QV4_UnitType_MastergrainFrameAnswer = "Mastergrain Frame"
        If ExclusionCondition Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(76909, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleAppliedExcludedPart, BomHistoryTargets.PartRecord)
        End If
        ' This rule is separate from the one above. The Special BM for Shapes answer excludes the
        ' part on its own, whatever the product type or slab material. If both rules fire, two
        ' excluded entries are logged.
        If WindowInfo.QV6_Frame_BrickmouldorNailFinAnswer = "Special BM for Shapes" Then ReturnValue = False : AddHistoryLogEntryFilterRule(85335, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleAppliedExcludedPart, BomHistoryTargets.PartRecord)    'Level C Web Filter Rule

        Return ReturnValue

    End Function
    ''' <summary>
    ''' This filter follows the same rules as Case109, built on its own WindowInfo type and logging
    ''' under its own rule numbers. It returns True to keep the part.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case110(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'This table controls which assembly parts are relevant to a given window

        'If a part is excluded, it will not appear in the part list on the Assembly Packager screen
        'This means that it cannot be packaged, and will not be looked at by the optimizer
        'Use this when the part should NEVER be used for the given window configuration
        'For example, only include sill extensions when the window HAS a sill

        'If a part is included, it will still appear on the Assembly Packager screen
        'However, this only controls whether it will APPEAR on the screen
        'If it is packaged, then it will be evaluated by the BOM export rules to determine if it goes in the BOM or not
        'This control is used in conjunction with the BOM export rules
        'For example, only allow bullnose profiles if the product is round,
        'and then exclude any round products from the BOM export rules

        'By default this exports every assembly and part that is on the Assembly Packager screen
        'You can exclude parts from appearing on the screen to simplify the part list
        'For example, if you do not quote bullnose, turn off all parts that relate to bullnoses

        Dim ReturnValue As Boolean = True
        Dim Window As AWindow = SourceWindow
        Dim ExclusionCondition As Boolean
        Dim WindowInfo As New WindowInfo_WNPE110(Window)
        ' This is the same exclusion as in Case109. Only a non-sliding Fiberglass MasterGrain slab
        ' with the Mastergrain Frame answer is excluded, and an empty product type counts as
        ' non-sliding.
        ExclusionCondition = String.IsNullOrEmpty(WindowInfo.sPType) OrElse WindowInfo.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0
        ExclusionCondition = ExclusionCondition AndAlso WindowInfo.QV2_UnitType_SlabMaterialAnswer = "Fiberglass"
        ExclusionCondition = ExclusionCondition AndAlso WindowInfo.QV3_UnitType_FiberglassDoorManufacturerAnswer = "MasterGrain"
        ExclusionCondition = ExclusionCondition AndAlso WindowInfo.QV4_UnitType_MastergrainFrameAnswer = "Mastergrain Frame"
        If ExclusionCondition Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(76911, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleAppliedExcludedPart, BomHistoryTargets.PartRecord)
        End If
        ' This is independent of the rule above and can exclude the part even when that rule kept
        ' it.
        If WindowInfo.QV6_Frame_BrickmouldorNailFinAnswer = "Special BM for Shapes" Then ReturnValue = False : AddHistoryLogEntryFilterRule(85336, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleAppliedExcludedPart, BomHistoryTargets.PartRecord)    'Level C Web Filter Rule

        Return ReturnValue

    End Function
    ''' <summary>
    ''' This filter follows the same rules as Case109, built on its own WindowInfo type and logging
    ''' under its own rule numbers. It returns True to keep the part.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case95(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'This table controls which assembly parts are relevant to a given window

        'If a part is excluded, it will not appear in the part list on the Assembly Packager screen
        'This means that it cannot be packaged, and will not be looked at by the optimizer
        'Use this when the part should NEVER be used for the given window configuration
        'For example, only include sill extensions when the window HAS a sill

        'If a part is included, it will still appear on the Assembly Packager screen
        'However, this only controls whether it will APPEAR on the screen
        'If it is packaged, then it will be evaluated by the BOM export rules to determine if it goes in the BOM or not
        'This control is used in conjunction with the BOM export rules
        'For example, only allow bullnose profiles if the product is round,
        'and then exclude any round products from the BOM export rules

        'By default this exports every assembly and part that is on the Assembly Packager screen
        'You can exclude parts from appearing on the screen to simplify the part list
        'For example, if you do not quote bullnose, turn off all parts that relate to bullnoses

        Dim ReturnValue As Boolean = True
        Dim Window As AWindow = SourceWindow
        Dim ExclusionCondition As Boolean
        Dim WindowInfo As New WindowInfo_WNPE95(Window)
        ' This is the same exclusion as in Case109. Only a non-sliding Fiberglass MasterGrain slab
        ' with the Mastergrain Frame answer is excluded, and an empty product type counts as
        ' non-sliding.
        ExclusionCondition = String.IsNullOrEmpty(WindowInfo.sPType) OrElse WindowInfo.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0
        ExclusionCondition = ExclusionCondition AndAlso WindowInfo.QV2_UnitType_SlabMaterialAnswer = "Fiberglass"
        ExclusionCondition = ExclusionCondition AndAlso WindowInfo.QV3_UnitType_FiberglassDoorManufacturerAnswer = "MasterGrain"
        ExclusionCondition = ExclusionCondition AndAlso WindowInfo.QV4_UnitType_MastergrainFrameAnswer = "Mastergrain Frame"
        If ExclusionCondition Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(76912, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleAppliedExcludedPart, BomHistoryTargets.PartRecord)
        End If
        ' This is independent of the rule above and can exclude the part even when that rule kept
        ' it.
        If WindowInfo.QV6_Frame_BrickmouldorNailFinAnswer = "Special BM for Shapes" Then ReturnValue = False : AddHistoryLogEntryFilterRule(85337, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleAppliedExcludedPart, BomHistoryTargets.PartRecord)    'Level C Web Filter Rule

        Return ReturnValue

    End Function
    ''' <summary>
    ''' Returns False when the Dynastie style does not apply to the product's own style question,
    ''' and True otherwise.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case335(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'This table controls which assembly parts are relevant to a given window

        'If a part is excluded, it will not appear in the part list on the Assembly Packager screen
        'This means that it cannot be packaged, and will not be looked at by the optimizer
        'Use this when the part should NEVER be used for the given window configuration
        'For example, only include sill extensions when the window HAS a sill

        'If a part is included, it will still appear on the Assembly Packager screen
        'However, this only controls whether it will APPEAR on the screen
        'If it is packaged, then it will be evaluated by the BOM export rules to determine if it goes in the BOM or not
        'This control is used in conjunction with the BOM export rules
        'For example, only allow bullnose profiles if the product is round,
        'and then exclude any round products from the BOM export rules

        'By default this exports every assembly and part that is on the Assembly Packager screen
        'You can exclude parts from appearing on the screen to simplify the part list
        'For example, if you do not quote bullnose, turn off all parts that relate to bullnoses

        Dim ReturnValue As Boolean = True
        Dim Window As AWindow = SourceWindow
        Dim ExclusionCondition As Boolean
        Dim WindowInfo As New WindowInfo_WNPE335(Window)
        ' Together with the next line, this keeps the part only when the style answer for the
        ' product type is "Dynastie Moulding Pattern". Non-sidelites are checked on the slab style
        ' and steel sidelites on the sidelite style.
        ExclusionCondition = WindowInfo.iPType <> ProductTypes.Steel_Sidelite AndAlso WindowInfo.QV2_DoorPanel_SteelSlabStyleAnswer <> "Dynastie Moulding Pattern"
        ' This runs only when the line above found no exclusion: for a steel sidelite, or for
        ' another type whose slab style is Dynastie. In the second case the product-type test here
        ' is False, so the flag stays False.
        If Not ExclusionCondition Then ExclusionCondition = WindowInfo.iPType = ProductTypes.Steel_Sidelite AndAlso WindowInfo.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Dynastie Moulding Pattern"
        If ExclusionCondition Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(73330, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleAppliedExcludedPart, BomHistoryTargets.PartRecord)
        End If

        Return ReturnValue

    End Function
    ''' <summary>
    ''' Applies two independent exclusion rules, one on the security package and custom conditions
    ''' and one on unit type. Either can exclude the part.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case329(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'This table controls which assembly parts are relevant to a given window

        'If a part is excluded, it will not appear in the part list on the Assembly Packager screen
        'This means that it cannot be packaged, and will not be looked at by the optimizer
        'Use this when the part should NEVER be used for the given window configuration
        'For example, only include sill extensions when the window HAS a sill

        'If a part is included, it will still appear on the Assembly Packager screen
        'However, this only controls whether it will APPEAR on the screen
        'If it is packaged, then it will be evaluated by the BOM export rules to determine if it goes in the BOM or not
        'This control is used in conjunction with the BOM export rules
        'For example, only allow bullnose profiles if the product is round,
        'and then exclude any round products from the BOM export rules

        'By default this exports every assembly and part that is on the Assembly Packager screen
        'You can exclude parts from appearing on the screen to simplify the part list
        'For example, if you do not quote bullnose, turn off all parts that relate to bullnoses

        Dim ReturnValue As Boolean = True
        Dim Window As AWindow = SourceWindow
        Dim ExclusionCondition As Boolean
        Dim WindowInfo As New WindowInfo_WNPE329(Window)
        ' The part is excluded when the Level 40 package is not chosen. When the package is
        ' chosen, the part is still excluded if either AcI621Cf or AcI621Csa returns True.
        ' AcI621Csa is evaluated only when AcI621Cf returned False.
        ExclusionCondition = WindowInfo.QV2_Hardware_Level40SecurityPackageAnswer <> "Level 40 Security Package"
        If Not ExclusionCondition Then
            ' The CFNotSet flag makes CustomCondition run at most once per WindowInfo object, and
            ' later reads use the stored CF value. The flag must be set to False after the result
            ' is stored, or the condition is evaluated again. AcI621Cf is reached only when the
            ' Level 40 package is chosen.
            If WindowInfo.CFNotSet_AcI621Cf Then
                WindowInfo.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                WindowInfo.CFNotSet_AcI621Cf = False
            End If
            ExclusionCondition = WindowInfo.CF_AcI621Cf
        End If
        If Not ExclusionCondition Then
            If WindowInfo.CFNotSet_AcI621Csa Then
                WindowInfo.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                WindowInfo.CFNotSet_AcI621Csa = False
            End If
            ExclusionCondition = WindowInfo.CF_AcI621Csa
        End If
        If ExclusionCondition Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(54152, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleAppliedExcludedPart, BomHistoryTargets.PartRecord)
        End If
        ' This line overwrites the flag and starts a separate rule. It excludes every unit type
        ' other than Complete Unit or Slab Only, whatever the rule above decided, and may add a
        ' second log entry. ReturnValue is never set back to True in this method, so an exclusion
        ' from either rule stands.
        ExclusionCondition = WindowInfo.QV4_UnitType_UnitTypeAnswer <> "Complete Unit"
        ExclusionCondition = ExclusionCondition AndAlso WindowInfo.QV4_UnitType_UnitTypeAnswer <> "Slab Only"
        If ExclusionCondition Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(54309, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleAppliedExcludedPart, BomHistoryTargets.PartRecord)
        End If

        Return ReturnValue

    End Function
    Private Function CSAssemblyPartFiltering_Case333(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'This table controls which assembly parts are relevant to a given window

        'If a part is excluded, it will not appear in the part list on the Assembly Packager screen
        'This means that it cannot be packaged, and will not be looked at by the optimizer
        'Use this when the part should NEVER be used for the given window configuration
        'For example, only include sill extensions when the window HAS a sill

        'If a part is included, it will still appear on the Assembly Packager screen
        'However, this only controls whether it will APPEAR on the screen
        'If it is packaged, then it will be evaluated by the BOM export rules to determine if it goes in the BOM or not
        'This control is used in conjunction with the BOM export rules
        'For example, only allow bullnose profiles if the product is round,
        'and then exclude any round products from the BOM export rules

        'By default this exports every assembly and part that is on the Assembly Packager screen
        'You can exclude parts from appearing on the screen to simplify the part list
        'For example, if you do not quote bullnose, turn off all parts that relate to bullnoses

        Dim ReturnValue As Boolean = True
        Dim Window As AWindow = SourceWindow
        Dim ExclusionCondition As Boolean
        Dim WindowInfo As New WindowInfo_WNPE333(Window)
        ' Only an exterior frame answer of exactly "Wood" excludes the part. Any other answer,
        ' including a missing one, keeps it.
        ExclusionCondition = WindowInfo.QV2_Frame_ExteriorFrameMaterialAnswer = "Wood"
        If ExclusionCondition Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(55318, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleAppliedExcludedPart, BomHistoryTargets.PartRecord)
        End If

        Return ReturnValue

    End Function
    ''' <summary>
    ''' Keeps the part only when the ICAP432 custom condition is True.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case71(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'This table controls which assembly parts are relevant to a given window

        'If a part is excluded, it will not appear in the part list on the Assembly Packager screen
        'This means that it cannot be packaged, and will not be looked at by the optimizer
        'Use this when the part should NEVER be used for the given window configuration
        'For example, only include sill extensions when the window HAS a sill

        'If a part is included, it will still appear on the Assembly Packager screen
        'However, this only controls whether it will APPEAR on the screen
        'If it is packaged, then it will be evaluated by the BOM export rules to determine if it goes in the BOM or not
        'This control is used in conjunction with the BOM export rules
        'For example, only allow bullnose profiles if the product is round,
        'and then exclude any round products from the BOM export rules

        'By default this exports every assembly and part that is on the Assembly Packager screen
        'You can exclude parts from appearing on the screen to simplify the part list
        'For example, if you do not quote bullnose, turn off all parts that relate to bullnoses

        Dim ReturnValue As Boolean = True
        Dim Window As AWindow = SourceWindow
        Dim ExclusionCondition As Boolean
        Dim WindowInfo As New WindowInfo_WNPE71(Window)
        ' Nothing comes before this call to skip it, so CustomCondition is evaluated on every
        ' call. The part is kept only when ICAP432 returns True.
        If WindowInfo.CFNotSet_ICAP432 Then
            WindowInfo.CF_ICAP432 = CustomCondition("ICAP432", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            WindowInfo.CFNotSet_ICAP432 = False
        End If
        ExclusionCondition = Not WindowInfo.CF_ICAP432
        If ExclusionCondition Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(57608, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleAppliedExcludedPart, BomHistoryTargets.PartRecord)
        End If

        Return ReturnValue

    End Function
    Private Function CSAssemblyPartFiltering_Case273(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'This table controls which assembly parts are relevant to a given window

        'If a part is excluded, it will not appear in the part list on the Assembly Packager screen
        'This means that it cannot be packaged, and will not be looked at by the optimizer
        'Use this when the part should NEVER be used for the given window configuration
        'For example, only include sill extensions when the window HAS a sill

        'If a part is included, it will still appear on the Assembly Packager screen
        'However, this only controls whether it will APPEAR on the screen
        'If it is packaged, then it will be evaluated by the BOM export rules to determine if it goes in the BOM or not
        'This control is used in conjunction with the BOM export rules
        'For example, only allow bullnose profiles if the product is round,
        'and then exclude any round products from the BOM export rules

        'By default this exports every assembly and part that is on the Assembly Packager screen
        'You can exclude parts from appearing on the screen to simplify the part list
        'For example, if you do not quote bullnose, turn off all parts that relate to bullnoses

        Dim ReturnValue As Boolean = True
        Dim Window As AWindow = SourceWindow
        Dim ExclusionCondition As Boolean
        Dim WindowInfo As New WindowInfo_WNPE273(Window)
        ' Only the exact answer "Handicapped" keeps the part. A missing sill type compares as an
        ' empty string, so the part is excluded.
        ExclusionCondition = WindowInfo.QV2_Frame_SillTypeAnswer <> "Handicapped"
        If ExclusionCondition Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(51218, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleAppliedExcludedPart, BomHistoryTargets.PartRecord)
        End If

        Return ReturnValue

    End Function
    Private Function CSAssemblyPartFiltering_Case274(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'This table controls which assembly parts are relevant to a given window

        'If a part is excluded, it will not appear in the part list on the Assembly Packager screen
        'This means that it cannot be packaged, and will not be looked at by the optimizer
        'Use this when the part should NEVER be used for the given window configuration
        'For example, only include sill extensions when the window HAS a sill

        'If a part is included, it will still appear on the Assembly Packager screen
        'However, this only controls whether it will APPEAR on the screen
        'If it is packaged, then it will be evaluated by the BOM export rules to determine if it goes in the BOM or not
        'This control is used in conjunction with the BOM export rules
        'For example, only allow bullnose profiles if the product is round,
        'and then exclude any round products from the BOM export rules

        'By default this exports every assembly and part that is on the Assembly Packager screen
        'You can exclude parts from appearing on the screen to simplify the part list
        'For example, if you do not quote bullnose, turn off all parts that relate to bullnoses

        Dim ReturnValue As Boolean = True
        Dim Window As AWindow = SourceWindow
        Dim ExclusionCondition As Boolean
        Dim WindowInfo As New WindowInfo_WNPE274(Window)
        ' Only the exact answer "Handicapped" keeps the part. A missing answer excludes it.
        ExclusionCondition = WindowInfo.QV2_Frame_SillTypeAnswer <> "Handicapped"
        If ExclusionCondition Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(51219, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleAppliedExcludedPart, BomHistoryTargets.PartRecord)
        End If

        Return ReturnValue

    End Function
    Private Function CSAssemblyPartFiltering_Case275(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'This table controls which assembly parts are relevant to a given window

        'If a part is excluded, it will not appear in the part list on the Assembly Packager screen
        'This means that it cannot be packaged, and will not be looked at by the optimizer
        'Use this when the part should NEVER be used for the given window configuration
        'For example, only include sill extensions when the window HAS a sill

        'If a part is included, it will still appear on the Assembly Packager screen
        'However, this only controls whether it will APPEAR on the screen
        'If it is packaged, then it will be evaluated by the BOM export rules to determine if it goes in the BOM or not
        'This control is used in conjunction with the BOM export rules
        'For example, only allow bullnose profiles if the product is round,
        'and then exclude any round products from the BOM export rules

        'By default this exports every assembly and part that is on the Assembly Packager screen
        'You can exclude parts from appearing on the screen to simplify the part list
        'For example, if you do not quote bullnose, turn off all parts that relate to bullnoses

        Dim ReturnValue As Boolean = True
        Dim Window As AWindow = SourceWindow
        Dim ExclusionCondition As Boolean
        Dim WindowInfo As New WindowInfo_WNPE275(Window)
        ' Only the exact answer "Handicapped" keeps the part. A missing answer excludes it.
        ExclusionCondition = WindowInfo.QV2_Frame_SillTypeAnswer <> "Handicapped"
        If ExclusionCondition Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(51217, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleAppliedExcludedPart, BomHistoryTargets.PartRecord)
        End If

        Return ReturnValue

    End Function
    ''' <summary>
    ''' The result depends on rule order. The first rule can exclude the part, and the later
    ''' inclusion rule can restore it for assemblies 29, 48 and 49. This is the only kind of method
    ''' here that can return True after an exclusion.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case277(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'This table controls which assembly parts are relevant to a given window

        'If a part is excluded, it will not appear in the part list on the Assembly Packager screen
        'This means that it cannot be packaged, and will not be looked at by the optimizer
        'Use this when the part should NEVER be used for the given window configuration
        'For example, only include sill extensions when the window HAS a sill

        'If a part is included, it will still appear on the Assembly Packager screen
        'However, this only controls whether it will APPEAR on the screen
        'If it is packaged, then it will be evaluated by the BOM export rules to determine if it goes in the BOM or not
        'This control is used in conjunction with the BOM export rules
        'For example, only allow bullnose profiles if the product is round,
        'and then exclude any round products from the BOM export rules

        'By default this exports every assembly and part that is on the Assembly Packager screen
        'You can exclude parts from appearing on the screen to simplify the part list
        'For example, if you do not quote bullnose, turn off all parts that relate to bullnoses

        Dim ReturnValue As Boolean = True
        Dim Window As AWindow = SourceWindow
        Dim ExclusionCondition As Boolean
        Dim WindowInfo As New WindowInfo_WNPE277(Window)
        ' This excludes the part unless the interior frame is PVC Capped Inside. The inclusion
        ' rule below can undo the exclusion for assemblies 29, 48 and 49.
        ExclusionCondition = WindowInfo.QV2_Frame_InteriorFrameMaterialAnswer <> "PVC Capped Inside"
        If ExclusionCondition Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(51838, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleAppliedExcludedPart, BomHistoryTargets.PartRecord)
        End If
        ' In this chain a true flag means include, not exclude. Each assembly ID is paired with
        ' its own custom condition. AssemblyID can equal only one of 29, 48 or 49, so at most one
        ' CustomCondition call is made. For any other ID none is made and the flag stays False.
        ExclusionCondition = AssemblyID = 29
        If ExclusionCondition Then
            If WindowInfo.CFNotSet_A11I481Cas Then
                WindowInfo.CF_A11I481Cas = CustomCondition("A11I481Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                WindowInfo.CFNotSet_A11I481Cas = False
            End If
            ExclusionCondition = WindowInfo.CF_A11I481Cas
        End If
        ' The flag can be False here because the ID was not 29, or because its condition returned
        ' False. In the second case the ID tests below also fail, so no further condition is
        ' evaluated.
        If Not ExclusionCondition Then
            ExclusionCondition = AssemblyID = 48
            If ExclusionCondition Then
                If WindowInfo.CFNotSet_A11I482Cas Then
                    WindowInfo.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WindowInfo.CFNotSet_A11I482Cas = False
                End If
                ExclusionCondition = WindowInfo.CF_A11I482Cas
            End If
        End If
        If Not ExclusionCondition Then
            ExclusionCondition = AssemblyID = 49
            If ExclusionCondition Then
                If WindowInfo.CFNotSet_A11I483Cas Then
                    WindowInfo.CF_A11I483Cas = CustomCondition("A11I483Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WindowInfo.CFNotSet_A11I483Cas = False
                End If
                ExclusionCondition = WindowInfo.CF_A11I483Cas
            End If
        End If
        ' This inclusion runs after the interior-frame exclusion and sets ReturnValue back to
        ' True. So for assemblies 29, 48 and 49, a matching custom condition overrides that
        ' exclusion. If it were moved above the exclusion, the exclusion would win instead.
        If ExclusionCondition Then
            ReturnValue = True
            AddHistoryLogEntryFilterRule(51841, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleAppliedIncludedPart, BomHistoryTargets.PartRecord)
        End If

        Return ReturnValue

    End Function
    ''' <summary>
    ''' This uses the same exclude-then-include order as Case277, so the inclusion rule must stay
    ''' after the exclusion.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case278(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'This table controls which assembly parts are relevant to a given window

        'If a part is excluded, it will not appear in the part list on the Assembly Packager screen
        'This means that it cannot be packaged, and will not be looked at by the optimizer
        'Use this when the part should NEVER be used for the given window configuration
        'For example, only include sill extensions when the window HAS a sill

        'If a part is included, it will still appear on the Assembly Packager screen
        'However, this only controls whether it will APPEAR on the screen
        'If it is packaged, then it will be evaluated by the BOM export rules to determine if it goes in the BOM or not
        'This control is used in conjunction with the BOM export rules
        'For example, only allow bullnose profiles if the product is round,
        'and then exclude any round products from the BOM export rules

        'By default this exports every assembly and part that is on the Assembly Packager screen
        'You can exclude parts from appearing on the screen to simplify the part list
        'For example, if you do not quote bullnose, turn off all parts that relate to bullnoses

        Dim ReturnValue As Boolean = True
        Dim Window As AWindow = SourceWindow
        Dim ExclusionCondition As Boolean
        Dim WindowInfo As New WindowInfo_WNPE278(Window)
        ' This excludes the part unless the interior frame is PVC Capped Inside. The inclusion
        ' rule below can undo the exclusion for assemblies 29, 48 and 49.
        ExclusionCondition = WindowInfo.QV2_Frame_InteriorFrameMaterialAnswer <> "PVC Capped Inside"
        If ExclusionCondition Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(51842, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleAppliedExcludedPart, BomHistoryTargets.PartRecord)
        End If
        ' A true flag here means include. Only the custom condition paired with the current
        ' assembly ID is ever evaluated.
        ExclusionCondition = AssemblyID = 29
        If ExclusionCondition Then
            If WindowInfo.CFNotSet_A11I481Cas Then
                WindowInfo.CF_A11I481Cas = CustomCondition("A11I481Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                WindowInfo.CFNotSet_A11I481Cas = False
            End If
            ExclusionCondition = WindowInfo.CF_A11I481Cas
        End If
        If Not ExclusionCondition Then
            ExclusionCondition = AssemblyID = 48
            If ExclusionCondition Then
                If WindowInfo.CFNotSet_A11I482Cas Then
                    WindowInfo.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WindowInfo.CFNotSet_A11I482Cas = False
                End If
                ExclusionCondition = WindowInfo.CF_A11I482Cas
            End If
        End If
        If Not ExclusionCondition Then
            ExclusionCondition = AssemblyID = 49
            If ExclusionCondition Then
                If WindowInfo.CFNotSet_A11I483Cas Then
                    WindowInfo.CF_A11I483Cas = CustomCondition("A11I483Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    WindowInfo.CFNotSet_A11I483Cas = False
                End If
                ExclusionCondition = WindowInfo.CF_A11I483Cas
            End If
        End If
        ' This is the same override as in Case277. For assembly 29, 48 or 49 with its custom
        ' condition true, the part is kept even when the interior frame is not PVC Capped Inside.
        ' Both an excluded and an included entry are then logged for the same part.
        If ExclusionCondition Then
            ReturnValue = True
            AddHistoryLogEntryFilterRule(51845, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleAppliedIncludedPart, BomHistoryTargets.PartRecord)
        End If

        Return ReturnValue

    End Function
    ''' <summary>
    ''' Applies three independent exclusion rules, one each for sidelite type, unit type and the
    ''' decorative-glass custom condition. Any one of them excludes the part.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case266(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'This table controls which assembly parts are relevant to a given window

        'If a part is excluded, it will not appear in the part list on the Assembly Packager screen
        'This means that it cannot be packaged, and will not be looked at by the optimizer
        'Use this when the part should NEVER be used for the given window configuration
        'For example, only include sill extensions when the window HAS a sill

        'If a part is included, it will still appear on the Assembly Packager screen
        'However, this only controls whether it will APPEAR on the screen
        'If it is packaged, then it will be evaluated by the BOM export rules to determine if it goes in the BOM or not
        'This control is used in conjunction with the BOM export rules
        'For example, only allow bullnose profiles if the product is round,
        'and then exclude any round products from the BOM export rules

        'By default this exports every assembly and part that is on the Assembly Packager screen
        'You can exclude parts from appearing on the screen to simplify the part list
        'For example, if you do not quote bullnose, turn off all parts that relate to bullnoses

        Dim ReturnValue As Boolean = True
        Dim Window As AWindow = SourceWindow
        Dim ExclusionCondition As Boolean
        Dim WindowInfo As New WindowInfo_WNPE266(Window)
        ' The part survives this rule only for a steel sidelite answered Direct Set Sidelite and
        ' PVC Direct Set. Each following line runs only while the flag is still False, so the
        ' first failing test ends the chain. A missing answer compares as an empty string, so it
        ' counts as failing.
        ExclusionCondition = WindowInfo.iPType <> ProductTypes.Steel_Sidelite
        If Not ExclusionCondition Then ExclusionCondition = WindowInfo.QV2_UnitType_OperationVentingAnswer <> "Direct Set Sidelite"
        If Not ExclusionCondition Then ExclusionCondition = WindowInfo.QV3_UnitType_DirectSetSideliteOptionsAnswer <> "PVC Direct Set"
        If ExclusionCondition Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(49706, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleAppliedExcludedPart, BomHistoryTargets.PartRecord)
        End If
        ' This rule is separate from the sidelite rule. It excludes any unit type other than
        ' Complete Unit, even when the sidelite tests pass, so Slab Only is excluded here.
        ExclusionCondition = WindowInfo.QV4_UnitType_UnitTypeAnswer <> "Complete Unit"
        If ExclusionCondition Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(54224, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleAppliedExcludedPart, BomHistoryTargets.PartRecord)
        End If
        ' This rule does not depend on the two above it. CustomCondition is evaluated even when
        ' the part is already excluded. Each rule that fires adds its own log entry, so one part
        ' can get up to three.
        If WindowInfo.CFNotSet_IsFullSideliteWithFixedSizeDecorativeGlass Then
            WindowInfo.CF_IsFullSideliteWithFixedSizeDecorativeGlass = CustomCondition("IsFullSideliteWithFixedSizeDecorativeGlass", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            WindowInfo.CFNotSet_IsFullSideliteWithFixedSizeDecorativeGlass = False
        End If
        ExclusionCondition = WindowInfo.CF_IsFullSideliteWithFixedSizeDecorativeGlass
        If ExclusionCondition Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(66674, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleAppliedExcludedPart, BomHistoryTargets.PartRecord)
        End If

        Return ReturnValue

    End Function
    ''' <summary>
    ''' Keeps the part only for the four listed PVC capped brickmould answers.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case267(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'This table controls which assembly parts are relevant to a given window

        'If a part is excluded, it will not appear in the part list on the Assembly Packager screen
        'This means that it cannot be packaged, and will not be looked at by the optimizer
        'Use this when the part should NEVER be used for the given window configuration
        'For example, only include sill extensions when the window HAS a sill

        'If a part is included, it will still appear on the Assembly Packager screen
        'However, this only controls whether it will APPEAR on the screen
        'If it is packaged, then it will be evaluated by the BOM export rules to determine if it goes in the BOM or not
        'This control is used in conjunction with the BOM export rules
        'For example, only allow bullnose profiles if the product is round,
        'and then exclude any round products from the BOM export rules

        'By default this exports every assembly and part that is on the Assembly Packager screen
        'You can exclude parts from appearing on the screen to simplify the part list
        'For example, if you do not quote bullnose, turn off all parts that relate to bullnoses

        Dim ReturnValue As Boolean = True
        Dim Window As AWindow = SourceWindow
        Dim ExclusionCondition As Boolean
        Dim WindowInfo As New WindowInfo_WNPE267(Window)
        ' The part is kept only when the brickmould answer is exactly one of these four texts.
        ' Each doubled quote inside a literal is a single quote character in the value, so the
        ' answer must end with that inch mark to match. A missing answer is excluded.
        ExclusionCondition = WindowInfo.QV2_Frame_BrickmouldorNailFinAnswer <> "PVC Capped Wood Brickmould, Ext Sill 1 1/4"""
        ExclusionCondition = ExclusionCondition AndAlso WindowInfo.QV2_Frame_BrickmouldorNailFinAnswer <> "Contour PVC Capped Wood Brickmould 2"""
        ExclusionCondition = ExclusionCondition AndAlso WindowInfo.QV2_Frame_BrickmouldorNailFinAnswer <> "PVC Capped Wood Brickmould, 1 1/2"""
        ExclusionCondition = ExclusionCondition AndAlso WindowInfo.QV2_Frame_BrickmouldorNailFinAnswer <> "PVC Capped Wood Brickmould, Ext Sill 2"""
        If ExclusionCondition Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(50302, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleAppliedExcludedPart, BomHistoryTargets.PartRecord)
        End If
        ' "Special BM for Shapes" is not one of the four answers above, so the rule above has also
        ' fired whenever this one does. Two excluded entries are then logged for the part.
        If WindowInfo.QV2_Frame_BrickmouldorNailFinAnswer = "Special BM for Shapes" Then ReturnValue = False : AddHistoryLogEntryFilterRule(85340, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleAppliedExcludedPart, BomHistoryTargets.PartRecord)    'Level C Web Filter Rule

        Return ReturnValue

    End Function
    Private Function CSAssemblyPartFiltering_Case268(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'This table controls which assembly parts are relevant to a given window

        'If a part is excluded, it will not appear in the part list on the Assembly Packager screen
        'This means that it cannot be packaged, and will not be looked at by the optimizer
        'Use this when the part should NEVER be used for the given window configuration
        'For example, only include sill extensions when the window HAS a sill

        'If a part is included, it will still appear on the Assembly Packager screen
        'However, this only controls whether it will APPEAR on the screen
        'If it is packaged, then it will be evaluated by the BOM export rules to determine if it goes in the BOM or not
        'This control is used in conjunction with the BOM export rules
        'For example, only allow bullnose profiles if the product is round,
        'and then exclude any round products from the BOM export rules

        'By default this exports every assembly and part that is on the Assembly Packager screen
        'You can exclude parts from appearing on the screen to simplify the part list
        'For example, if you do not quote bullnose, turn off all parts that relate to bullnoses

        Dim ReturnValue As Boolean = True
        Dim Window As AWindow = SourceWindow
        Dim ExclusionCondition As Boolean
        Dim WindowInfo As New WindowInfo_WNPE268(Window)
        ' These are the same four answers as in Case267 in a different order. The order does not
        ' change the result, because every test must pass for the exclusion to hold.
        ExclusionCondition = WindowInfo.QV2_Frame_BrickmouldorNailFinAnswer <> "PVC Capped Wood Brickmould, Ext Sill 1 1/4"""
        ExclusionCondition = ExclusionCondition AndAlso WindowInfo.QV2_Frame_BrickmouldorNailFinAnswer <> "PVC Capped Wood Brickmould, 1 1/2"""
        ExclusionCondition = ExclusionCondition AndAlso WindowInfo.QV2_Frame_BrickmouldorNailFinAnswer <> "PVC Capped Wood Brickmould, Ext Sill 2"""
        ExclusionCondition = ExclusionCondition AndAlso WindowInfo.QV2_Frame_BrickmouldorNailFinAnswer <> "Contour PVC Capped Wood Brickmould 2"""
        If ExclusionCondition Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(50303, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleAppliedExcludedPart, BomHistoryTargets.PartRecord)
        End If
        ' This fires only when the rule above has also excluded the part, so two entries are
        ' logged.
        If WindowInfo.QV2_Frame_BrickmouldorNailFinAnswer = "Special BM for Shapes" Then ReturnValue = False : AddHistoryLogEntryFilterRule(85341, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleAppliedExcludedPart, BomHistoryTargets.PartRecord)    'Level C Web Filter Rule

        Return ReturnValue

    End Function
    Private Function CSAssemblyPartFiltering_Case269(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        'This table controls which assembly parts are relevant to a given window

        'If a part is excluded, it will not appear in the part list on the Assembly Packager screen
        'This means that it cannot be packaged, and will not be looked at by the optimizer
        'Use this when the part should NEVER be used for the given window configuration
        'For example, only include sill extensions when the window HAS a sill

        'If a part is included, it will still appear on the Assembly Packager screen
        'However, this only controls whether it will APPEAR on the screen
        'If it is packaged, then it will be evaluated by the BOM export rules to determine if it goes in the BOM or not
        'This control is used in conjunction with the BOM export rules
        'For example, only allow bullnose profiles if the product is round,
        'and then exclude any round products from the BOM export rules

        'By default this exports every assembly and part that is on the Assembly Packager screen
        'You can exclude parts from appearing on the screen to simplify the part list
        'For example, if you do not quote bullnose, turn off all parts that relate to bullnoses

        Dim ReturnValue As Boolean = True
        Dim Window As AWindow = SourceWindow
        Dim ExclusionCondition As Boolean
        Dim WindowInfo As New WindowInfo_WNPE269(Window)
        ' These are the same four answers as in Case267. Only an exact match on one of them keeps
        ' the part.
        ExclusionCondition = WindowInfo.QV2_Frame_BrickmouldorNailFinAnswer <> "PVC Capped Wood Brickmould, Ext Sill 1 1/4"""
        ExclusionCondition = ExclusionCondition AndAlso WindowInfo.QV2_Frame_BrickmouldorNailFinAnswer <> "PVC Capped Wood Brickmould, 1 1/2"""
        ExclusionCondition = ExclusionCondition AndAlso WindowInfo.QV2_Frame_BrickmouldorNailFinAnswer <> "PVC Capped Wood Brickmould, Ext Sill 2"""
        ExclusionCondition = ExclusionCondition AndAlso WindowInfo.QV2_Frame_BrickmouldorNailFinAnswer <> "Contour PVC Capped Wood Brickmould 2"""
        If ExclusionCondition Then
            ReturnValue = False
            AddHistoryLogEntryFilterRule(50304, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleAppliedExcludedPart, BomHistoryTargets.PartRecord)
        End If
        ' This fires only when the rule above has also excluded the part, so two entries are
        ' logged.
        If WindowInfo.QV2_Frame_BrickmouldorNailFinAnswer = "Special BM for Shapes" Then ReturnValue = False : AddHistoryLogEntryFilterRule(85342, ReturnValue, AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleAppliedExcludedPart, BomHistoryTargets.PartRecord)    'Level C Web Filter Rule

        Return ReturnValue

    End Function

End Class
