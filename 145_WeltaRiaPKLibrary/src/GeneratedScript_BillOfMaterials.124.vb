' Decides, rule by rule, whether routing codes, wrapping assemblies and wrapping-assembly parts
' stay in a window's bill of materials. Each rule function starts from True (keep) and builds a
' WindowInfo snapshot of the window. It tests questionnaire answers, product type and
' configuration, and custom conditions that are computed once and cached. Each match sets the
' result to False (exclude) or True (include) and records the rule number, action and target
' through AddHistoryLogEntryFilterRule. Later rules in a function overwrite earlier ones, so the
' last match wins and reordering changes results. Case57 hands the running result and one shared
' WindowInfo through helper functions, and the two public overrides dispatch on an ID, keeping
' True for IDs without a case.
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials

#Region " CSAssemblyRoutingCodeFiltering "

    ''' <summary>
    ''' Excludes the routing code when the base product type text contains "Sliding" in any letter
    ''' case. For example, "Sliding Window" is excluded, while "Slider" or an empty or Nothing type
    ''' keeps the default True.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case58(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim ReturnStatus As Boolean = True
        Dim CurrentWindow As AWindow = SourceWindow
        Dim WINFO As New WindowInfo_WNRCE58(CurrentWindow)
        ' The IsNullOrEmpty check must come first, because calling IndexOf on Nothing would throw
        ' a NullReferenceException.
        If Not String.IsNullOrEmpty(WINFO.sBasePType) AndAlso WINFO.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            ReturnStatus = False
            AddHistoryLogEntryFilterRule(72540, ReturnStatus, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeFromBOM, BomHistoryTargets.RoutingCode)
        End If
        Return ReturnStatus
    End Function 'CSAssemblyRoutingCodeFiltering_Case58 

    ''' <summary>
    ''' Excludes the routing code for the three sliding product types, or, when none of them
    ''' matches, when the custom condition IsThisASliderDoor holds. Each test runs only while Cond
    ''' is still False.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case17(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim ReturnStatus As Boolean = True
        Dim CurrentWindow As AWindow = SourceWindow
        Dim Cond As Boolean
        Dim WINFO As New WindowInfo_WNRCE17(CurrentWindow)
        Cond = (WINFO.iBasePType = ProductTypes.SlidingDoor)
        If Not Cond Then
            Cond = (WINFO.iBasePType = ProductTypes.MultiSlideDoor)
        End If
        If Not Cond Then
            Cond = (WINFO.iBasePType = ProductTypes.SlidingWindow)
        End If
        If Not Cond Then
            ' CFNotSet marks the cached CF value as not computed yet. CustomCondition runs once,
            ' its result is stored and the flag is cleared, so later reads of this WINFO reuse the
            ' value. Here it is reached only when none of the three enum comparisons matched.
            If WINFO.CFNotSet_IsThisASliderDoor Then
                WINFO.CF_IsThisASliderDoor = CustomCondition("IsThisASliderDoor", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                WINFO.CFNotSet_IsThisASliderDoor = False
            End If
            Cond = WINFO.CF_IsThisASliderDoor
        End If
        If Cond Then
            ReturnStatus = False
            AddHistoryLogEntryFilterRule(65707, ReturnStatus, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeFromBOM, BomHistoryTargets.RoutingCode)
        End If
        Return ReturnStatus
    End Function 'CSAssemblyRoutingCodeFiltering_Case17 

    ''' <summary>
    ''' Keeps the routing code only when the staining mode answer is exactly "Factory Staining".
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case60(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim ReturnStatus As Boolean = True
        Dim CurrentWindow As AWindow = SourceWindow
        Dim WINFO As New WindowInfo_WNRCE60(CurrentWindow)
        ' This is a whole-string comparison, so any other text excludes, including an empty answer
        ' or Nothing (VB compares Nothing as an empty string). A different letter case such as
        ' "factory staining" also excludes.
        If WINFO.QV2_ColorFinish_StainingmodeAnswer <> "Factory Staining" Then
            ReturnStatus = False
            AddHistoryLogEntryFilterRule(61515, ReturnStatus, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeFromBOM, BomHistoryTargets.RoutingCode)
        End If
        Return ReturnStatus
    End Function 'CSAssemblyRoutingCodeFiltering_Case60 

    ''' <summary>
    ''' Chooses one of two helper chains by whether sBasePType contains "Sliding". The running
    ''' result starts at True and comes back from the chosen helper.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case57(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim ReturnStatus As Boolean = True
        Dim CurrentWindow As AWindow = SourceWindow
        Dim WINFO As New WindowInfo_WNRCE57(CurrentWindow)
        If String.IsNullOrEmpty(WINFO.sBasePType) OrElse WINFO.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0 Then
            ReturnStatus = CSAssemblyRoutingCodeFiltering_Case57_R68198(SourceWindow, AssemblyID, RoutingCodeID, ReturnStatus, WINFO)
        End If
        ' This test is the exact negation of the one above, and the first helper does not change
        ' sBasePType, so exactly one helper runs per call.
        If Not String.IsNullOrEmpty(WINFO.sBasePType) AndAlso WINFO.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            ReturnStatus = CSAssemblyRoutingCodeFiltering_Case57_R68194(SourceWindow, AssemblyID, RoutingCodeID, ReturnStatus, WINFO)
        End If
        Return ReturnStatus
    End Function 'CSAssemblyRoutingCodeFiltering_Case57 

    ''' <summary>
    ''' Non-sliding branch. It first excludes when AcI873CMTO is false, then forces inclusion when
    ''' AcI873Cgto is true. Both conditions are always evaluated. For example, CMTO false and Cgto
    ''' true logs 70364 as an exclusion and then 90095 as an inclusion, and returns True. CMTO true
    ''' and Cgto false returns the incoming rc unchanged.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case57_R68198(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNRCE57) As Boolean
        If winProps.CFNotSet_AcI873CMTO Then
            winProps.CF_AcI873CMTO = CustomCondition("AcI873CMTO", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_AcI873CMTO = False
        End If
        If Not winProps.CF_AcI873CMTO Then
            rc = False
            AddHistoryLogEntryFilterRule(70364, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeFromBOM, BomHistoryTargets.RoutingCode)
        End If
        If winProps.CFNotSet_AcI873Cgto Then
            winProps.CF_AcI873Cgto = CustomCondition("AcI873Cgto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_AcI873Cgto = False
        End If
        ' Comes after the exclusion on purpose, so that Cgto overrides any exclusion made just
        ' above.
        If winProps.CF_AcI873Cgto Then
            rc = True
            AddHistoryLogEntryFilterRule(90095, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.IncludeInBOM, BomHistoryTargets.RoutingCode)
        End If
        Return rc
    End Function 'CSAssemblyRoutingCodeFiltering_Case57_R68198 

    ''' <summary>
    ''' Sliding branch. Cond becomes True only when AssemblyID is one of 133–135 or 176–182 and both
    ''' that assembly's Cgto and Cmto custom conditions are false, which excludes the routing code.
    ''' After that, series 18 or 1 goes on to the glazing checks in R69400.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case57_R68194(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNRCE57) As Boolean
        ' For a matching ID, Cgto is evaluated first and Cmto only when Cgto is false. For
        ' example, ID 133 with both false gives Cond True and exclusion 68195. ID 133 with Cgto
        ' true skips Cmto and leaves Cond False.
        Dim Cond As Boolean = (AssemblyID = 133)
        If Cond Then
            If winProps.CFNotSet_A133I755Cgto Then
                winProps.CF_A133I755Cgto = CustomCondition("A133I755Cgto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A133I755Cgto = False
            End If
            Cond = Not winProps.CF_A133I755Cgto
        End If
        If Cond Then
            If winProps.CFNotSet_A133I755Cmto Then
                winProps.CF_A133I755Cmto = CustomCondition("A133I755Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A133I755Cmto = False
            End If
            Cond = Not winProps.CF_A133I755Cmto
        End If
        ' Each later block runs only while Cond is False. Because AssemblyID can equal at most one
        ' listed ID, blocks for other IDs just set Cond back to False without calling
        ' CustomCondition.
        If Not Cond Then
            Cond = (AssemblyID = 134)
            If Cond Then
                If winProps.CFNotSet_A134I755Cgto Then
                    winProps.CF_A134I755Cgto = CustomCondition("A134I755Cgto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A134I755Cgto = False
                End If
                Cond = Not winProps.CF_A134I755Cgto
            End If
            If Cond Then
                If winProps.CFNotSet_A134I755Cmto Then
                    winProps.CF_A134I755Cmto = CustomCondition("A134I755Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A134I755Cmto = False
                End If
                Cond = Not winProps.CF_A134I755Cmto
            End If
        End If
        If Not Cond Then
            Cond = (AssemblyID = 135)
            If Cond Then
                If winProps.CFNotSet_A135I755Cgto Then
                    winProps.CF_A135I755Cgto = CustomCondition("A135I755Cgto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A135I755Cgto = False
                End If
                Cond = Not winProps.CF_A135I755Cgto
            End If
            If Cond Then
                If winProps.CFNotSet_A135I755Cmto Then
                    winProps.CF_A135I755Cmto = CustomCondition("A135I755Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A135I755Cmto = False
                End If
                Cond = Not winProps.CF_A135I755Cmto
            End If
        End If
        If Not Cond Then
            Cond = (AssemblyID = 176)
            If Cond Then
                If winProps.CFNotSet_A176I755Cgto Then
                    winProps.CF_A176I755Cgto = CustomCondition("A176I755Cgto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A176I755Cgto = False
                End If
                Cond = Not winProps.CF_A176I755Cgto
            End If
            If Cond Then
                If winProps.CFNotSet_A176I755Cmto Then
                    winProps.CF_A176I755Cmto = CustomCondition("A176I755Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A176I755Cmto = False
                End If
                Cond = Not winProps.CF_A176I755Cmto
            End If
        End If
        If Not Cond Then
            Cond = (AssemblyID = 177)
            If Cond Then
                If winProps.CFNotSet_A177I755Cgto Then
                    winProps.CF_A177I755Cgto = CustomCondition("A177I755Cgto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A177I755Cgto = False
                End If
                Cond = Not winProps.CF_A177I755Cgto
            End If
            If Cond Then
                If winProps.CFNotSet_A177I755Cmto Then
                    winProps.CF_A177I755Cmto = CustomCondition("A177I755Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A177I755Cmto = False
                End If
                Cond = Not winProps.CF_A177I755Cmto
            End If
        End If
        If Not Cond Then
            Cond = (AssemblyID = 178)
            If Cond Then
                If winProps.CFNotSet_A178I755Cgto Then
                    winProps.CF_A178I755Cgto = CustomCondition("A178I755Cgto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A178I755Cgto = False
                End If
                Cond = Not winProps.CF_A178I755Cgto
            End If
            If Cond Then
                If winProps.CFNotSet_A178I755Cmto Then
                    winProps.CF_A178I755Cmto = CustomCondition("A178I755Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A178I755Cmto = False
                End If
                Cond = Not winProps.CF_A178I755Cmto
            End If
        End If
        If Not Cond Then
            Cond = (AssemblyID = 179)
            If Cond Then
                If winProps.CFNotSet_A179I755Cgto Then
                    winProps.CF_A179I755Cgto = CustomCondition("A179I755Cgto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A179I755Cgto = False
                End If
                Cond = Not winProps.CF_A179I755Cgto
            End If
            If Cond Then
                If winProps.CFNotSet_A179I755Cmto Then
                    winProps.CF_A179I755Cmto = CustomCondition("A179I755Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A179I755Cmto = False
                End If
                Cond = Not winProps.CF_A179I755Cmto
            End If
        End If
        If Not Cond Then
            Cond = (AssemblyID = 180)
            If Cond Then
                If winProps.CFNotSet_A180I755Cgto Then
                    winProps.CF_A180I755Cgto = CustomCondition("A180I755Cgto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A180I755Cgto = False
                End If
                Cond = Not winProps.CF_A180I755Cgto
            End If
            If Cond Then
                If winProps.CFNotSet_A180I755Cmto Then
                    winProps.CF_A180I755Cmto = CustomCondition("A180I755Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A180I755Cmto = False
                End If
                Cond = Not winProps.CF_A180I755Cmto
            End If
        End If
        If Not Cond Then
            Cond = (AssemblyID = 181)
            If Cond Then
                If winProps.CFNotSet_A181I755Cgto Then
                    winProps.CF_A181I755Cgto = CustomCondition("A181I755Cgto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A181I755Cgto = False
                End If
                Cond = Not winProps.CF_A181I755Cgto
            End If
            If Cond Then
                If winProps.CFNotSet_A181I755Cmto Then
                    winProps.CF_A181I755Cmto = CustomCondition("A181I755Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A181I755Cmto = False
                End If
                Cond = Not winProps.CF_A181I755Cmto
            End If
        End If
        If Not Cond Then
            Cond = (AssemblyID = 182)
            If Cond Then
                If winProps.CFNotSet_A182I755Cgto Then
                    winProps.CF_A182I755Cgto = CustomCondition("A182I755Cgto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A182I755Cgto = False
                End If
                Cond = Not winProps.CF_A182I755Cgto
            End If
            If Cond Then
                If winProps.CFNotSet_A182I755Cmto Then
                    winProps.CF_A182I755Cmto = CustomCondition("A182I755Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A182I755Cmto = False
                End If
                Cond = Not winProps.CF_A182I755Cmto
            End If
        End If
        ' Cond reaching this point True means the one matching assembly had both of its conditions
        ' false.
        If Cond Then
            rc = False
            AddHistoryLogEntryFilterRule(68195, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeFromBOM, BomHistoryTargets.RoutingCode)
        End If
        ' R69400 receives rc after any exclusion above. It can only keep rc or set it to False, so
        ' an exclusion made here is never undone.
        If winProps.iSeriesID = 18 OrElse winProps.iSeriesID = 1 Then
            rc = CSAssemblyRoutingCodeFiltering_Case57_R69400(SourceWindow, AssemblyID, RoutingCodeID, rc, winProps)
        End If
        Return rc
    End Function 'CSAssemblyRoutingCodeFiltering_Case57_R68194 

    ''' <summary>
    ''' Excludes the routing code according to the glazing method answer. "Single Exterior &amp;
    ''' Interior" always excludes. "Thermo Exterior Single Interior" and "Interior Set Only, Single"
    ''' exclude when DoesAssemblyNameContainInteriorRow holds. "Exterior Set Only, Single" excludes
    ''' when DoesAssemblyNameContainExteriorRow holds. Any other answer keeps the incoming rc.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case57_R69400(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNRCE57) As Boolean
        Dim Cond As Boolean = (winProps.QV2_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior")
        If Cond Then
            If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If
            Cond = winProps.CF_DoesAssemblyNameContainInteriorRow
        End If
        If Not Cond Then
            ' The answer is a single string, so once the Thermo test fails, only one of the
            ' remaining comparisons can match.
            Cond = (winProps.QV2_Glass_GlazingMethodAnswer = "Single Exterior & Interior")
        End If
        If Not Cond Then
            Cond = (winProps.QV2_Glass_GlazingMethodAnswer = "Exterior Set Only, Single")
            If Cond Then
                If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                    winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
                End If
                Cond = winProps.CF_DoesAssemblyNameContainExteriorRow
            End If
        End If
        If Not Cond Then
            Cond = (winProps.QV2_Glass_GlazingMethodAnswer = "Interior Set Only, Single")
            If Cond Then
                ' The same cache check is repeated here, so the custom condition is computed at
                ' most once whichever path reaches it first.
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                Cond = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        If Cond Then
            rc = False
            AddHistoryLogEntryFilterRule(69399, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeFromBOM, BomHistoryTargets.RoutingCode)
        End If
        Return rc
    End Function 'CSAssemblyRoutingCodeFiltering_Case57_R69400 

    ''' <summary>
    ''' Three rules applied in order, each overriding the last. It excludes when AcI45Cal is false,
    ''' includes assembly 138 regardless, and excludes 138 again when the exterior frame material is
    ''' "Wood". For example, 138 with a non-Wood frame and AcI45Cal false ends True. Any other
    ''' assembly with AcI45Cal false ends False.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case51(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim ReturnStatus As Boolean = True
        Dim CurrentWindow As AWindow = SourceWindow
        Dim WINFO As New WindowInfo_WNRCE51(CurrentWindow)
        If WINFO.CFNotSet_AcI45Cal Then
            WINFO.CF_AcI45Cal = CustomCondition("AcI45Cal", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            WINFO.CFNotSet_AcI45Cal = False
        End If
        If Not WINFO.CF_AcI45Cal Then
            ReturnStatus = False
            AddHistoryLogEntryFilterRule(56399, ReturnStatus, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeFromBOM, BomHistoryTargets.RoutingCode)
        End If
        ' Runs after the AcI45Cal rule, so assembly 138 is re-included even when that rule
        ' excluded it.
        If AssemblyID = 138 Then
            ReturnStatus = True
            AddHistoryLogEntryFilterRule(57835, ReturnStatus, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.IncludeInBOM, BomHistoryTargets.RoutingCode)
        End If
        ' Runs last, so a Wood frame excludes assembly 138 despite the forced inclusion just
        ' above.
        If AssemblyID = 138 AndAlso WINFO.QV2_Frame_ExteriorFrameMaterialAnswer = "Wood" Then
            ReturnStatus = False
            AddHistoryLogEntryFilterRule(57836, ReturnStatus, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeFromBOM, BomHistoryTargets.RoutingCode)
        End If
        Return ReturnStatus
    End Function 'CSAssemblyRoutingCodeFiltering_Case51 

    ''' <summary>
    ''' Excludes unless the product is a mulled window or door unit whose configuration is None. A
    ''' mulled unit built "Box to Box - Modular" is then included whatever its configuration. For
    ''' example, a mulled window with a set configuration and the modular method logs 58990 and then
    ''' 58991 and ends True. A non-mulled product ends False, because the second test requires a
    ''' mulled type.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case9(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim ReturnStatus As Boolean = True
        Dim CurrentWindow As AWindow = SourceWindow
        Dim WINFO As New WindowInfo_WNRCE9(CurrentWindow)
        If (WINFO.iPType = ProductTypes.MulledWindowUnit AndAlso WINFO.iPConf <> ProductConfigurations.None) OrElse (WINFO.iPType = ProductTypes.MulledDoorUnit AndAlso WINFO.iPConf <> ProductConfigurations.None) OrElse (WINFO.iPType <> ProductTypes.MulledDoorUnit AndAlso WINFO.iPType <> ProductTypes.MulledWindowUnit) Then
            ReturnStatus = False
            AddHistoryLogEntryFilterRule(58990, ReturnStatus, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeFromBOM, BomHistoryTargets.RoutingCode)
        End If
        ' Overrides the exclusion above, because it is checked afterwards.
        If (WINFO.iPType = ProductTypes.MulledWindowUnit AndAlso WINFO.QV2_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular") OrElse (WINFO.iPType = ProductTypes.MulledDoorUnit AndAlso WINFO.QV2_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular") Then
            ReturnStatus = True
            AddHistoryLogEntryFilterRule(58991, ReturnStatus, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.IncludeInBOM, BomHistoryTargets.RoutingCode)
        End If
        Return ReturnStatus
    End Function 'CSAssemblyRoutingCodeFiltering_Case9 

    ''' <summary>
    ''' Applies the same two tests as Case9, in the same order, logging under rule numbers 58992 and
    ''' 58993.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case33(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim ReturnStatus As Boolean = True
        Dim CurrentWindow As AWindow = SourceWindow
        Dim WINFO As New WindowInfo_WNRCE33(CurrentWindow)
        If (WINFO.iPType = ProductTypes.MulledWindowUnit AndAlso WINFO.iPConf <> ProductConfigurations.None) OrElse (WINFO.iPType = ProductTypes.MulledDoorUnit AndAlso WINFO.iPConf <> ProductConfigurations.None) OrElse (WINFO.iPType <> ProductTypes.MulledDoorUnit AndAlso WINFO.iPType <> ProductTypes.MulledWindowUnit) Then
            ReturnStatus = False
            AddHistoryLogEntryFilterRule(58992, ReturnStatus, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeFromBOM, BomHistoryTargets.RoutingCode)
        End If
        If (WINFO.iPType = ProductTypes.MulledWindowUnit AndAlso WINFO.QV2_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular") OrElse (WINFO.iPType = ProductTypes.MulledDoorUnit AndAlso WINFO.QV2_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular") Then
            ReturnStatus = True
            AddHistoryLogEntryFilterRule(58993, ReturnStatus, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.IncludeInBOM, BomHistoryTargets.RoutingCode)
        End If
        Return ReturnStatus
    End Function 'CSAssemblyRoutingCodeFiltering_Case33 

    ''' <summary>
    ''' Excludes mulled window or door units whose configuration is None, and mulled units built
    ''' "Box to Box - Modular". Non-mulled products are kept, as are mulled units that have a
    ''' configuration and use another mulling method. For example, a mulled door with configuration
    ''' None is excluded whatever its method.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case8(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim ReturnStatus As Boolean = True
        Dim CurrentWindow As AWindow = SourceWindow
        Dim WINFO As New WindowInfo_WNRCE8(CurrentWindow)
        If (WINFO.iPType = ProductTypes.MulledWindowUnit AndAlso WINFO.iPConf = ProductConfigurations.None) OrElse (WINFO.iPType = ProductTypes.MulledDoorUnit AndAlso WINFO.iPConf = ProductConfigurations.None) OrElse (WINFO.iPType = ProductTypes.MulledDoorUnit AndAlso WINFO.QV2_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular") OrElse (WINFO.iPType = ProductTypes.MulledWindowUnit AndAlso WINFO.QV2_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular") Then
            ReturnStatus = False
            AddHistoryLogEntryFilterRule(58994, ReturnStatus, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.ExcludeFromBOM, BomHistoryTargets.RoutingCode)
        End If
        Return ReturnStatus
    End Function 'CSAssemblyRoutingCodeFiltering_Case8 

#End Region

#Region " CSWrappingAssemblyFiltering "

    ''' <summary>
    ''' Returns True immediately for a Nothing SourceCommon, before any case runs. Only assembly 11
    ''' has a rule, and every other ID keeps True.
    ''' </summary>
    Public Overrides Function CSWrappingAssemblyFiltering(ByVal SourceCommon As MIREVELCommon, ByVal AssemblyID As Integer) As Boolean
        Dim ReturnStatus As Boolean = True
        If SourceCommon Is Nothing Then Return ReturnStatus
        Select Case AssemblyID
            Case 11
                ReturnStatus = CSWrappingAssemblyFiltering_Case11(SourceCommon, AssemblyID)
            Case Else

        End Select
        Return ReturnStatus
    End Function 'CSWrappingAssemblyFiltering 

    ''' <summary>
    ''' Keeps wrapping assembly 11 only when the mulling construction method is exactly "Box to Box
    ''' - Modular".
    ''' </summary>
    Private Function CSWrappingAssemblyFiltering_Case11(ByVal SourceCommon As MIREVELCommon, ByVal AssemblyID As Integer) As Boolean
        Dim ReturnStatus As Boolean = True
        Dim SourceWindow As AWindow = Nothing
        ' SourceWindow stays Nothing when Windows is empty or its first item is not an AWindow,
        ' because TryCast yields Nothing instead of throwing. WindowInfo is built from that value
        ' as it is, and only the first window is consulted.
        If SourceCommon.Windows.Count > 0 Then SourceWindow = TryCast(SourceCommon.Windows(0), AWindow)
        Dim WINFO As New WindowInfo_WRAE11(SourceWindow)
        If WINFO.QV2_UnitType_MullingConstructionMethodAnswer <> "Box to Box - Modular" Then
            ReturnStatus = False
            ' The target is Assembly, and -1 fills every ID position except the assembly.
            AddHistoryLogEntryFilterRule(57809, ReturnStatus, AssemblyID, -1, -1, -1, BomHistoryActions.ExcludeFromBOM, BomHistoryTargets.Assembly)
        End If
        Return ReturnStatus
    End Function 'CSWrappingAssemblyFiltering_Case11 

#End Region

#Region " CSWrappingAssemblyPartFiltering "

    ''' <summary>
    ''' Dispatches on PartID rather than AssemblyID, and AssemblyID is passed through only for
    ''' logging. Part IDs without a case, and a Nothing SourceCommon, keep True.
    ''' </summary>
    Public Overrides Function CSWrappingAssemblyPartFiltering(ByVal SourceCommon As MIREVELCommon, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim ReturnStatus As Boolean = True
        If SourceCommon Is Nothing Then Return ReturnStatus
        Select Case PartID
            Case 79
                ReturnStatus = CSWrappingAssemblyPartFiltering_Case79(SourceCommon, AssemblyID, PartID)
            Case 405
                ReturnStatus = CSWrappingAssemblyPartFiltering_Case405(SourceCommon, AssemblyID, PartID)
            Case 283
                ReturnStatus = CSWrappingAssemblyPartFiltering_Case283(SourceCommon, AssemblyID, PartID)
            Case Else

        End Select
        Return ReturnStatus
    End Function 'CSWrappingAssemblyPartFiltering 

    ''' <summary>
    ''' Excludes part 79 when the operation venting answer is exactly "Direct Set Sidelite", looking
    ''' only at the first window as the assembly rule does.
    ''' </summary>
    Private Function CSWrappingAssemblyPartFiltering_Case79(ByVal SourceCommon As MIREVELCommon, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim ReturnStatus As Boolean = True
        Dim SourceWindow As AWindow = Nothing
        If SourceCommon.Windows.Count > 0 Then SourceWindow = TryCast(SourceCommon.Windows(0), AWindow)
        Dim WINFO As New WindowInfo_WRPE79(SourceWindow)
        If WINFO.QV2_UnitType_OperationVentingAnswer = "Direct Set Sidelite" Then
            ReturnStatus = False
            ' Here PartID goes in the part position and -1 in the routing-code position, with
            ' target Part.
            AddHistoryLogEntryFilterRule(53754, ReturnStatus, AssemblyID, -1, PartID, -1, BomHistoryActions.ExcludeFromBOM, BomHistoryTargets.Part)
        End If
        Return ReturnStatus
    End Function 'CSWrappingAssemblyPartFiltering_Case79 

#End Region

End Class 'GeneratedScript_BillOfMaterials 
