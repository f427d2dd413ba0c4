' Decides, for one window and one assembly, whether a routing code is kept, with a separate rule
' set for each case (56, 16, 24 and 10). Each case method starts from True, wraps the window (and
' for case 24 its grille app) in a property object, and runs its checks in order. Any check that
' matches sets the result to False and writes a filter entry through AddHistoryLogEntryFilterRule,
' tagged with a rule number. Helper rule methods receive the running result and the property
' objects and return the result. No step ever sets the result back to True, so check order changes
' only the order of the log entries.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "CSAssemblyRoutingCodeFiltering_Case56"

    ''' <summary>
    ''' Returns False if any window-level check or the assembly-specific rule matches, and True
    ''' otherwise; every matching check writes its own log entry, so one call can log several.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case56(SourceWindow As AWindow, AssemblyID As Integer, RoutingCodeID As Integer) As Boolean
        'Return value initialized to True
        Dim returnCode As Boolean = True

        ' The window is read only through this alias and through winProps.
        Dim sourceAssemblyBOM As AWindow = SourceWindow
        ' Built once here and passed to each sub-rule, so all rules for this call read the same
        ' property snapshot.
        Dim winProps As New WindowInfo_WNRCE56(sourceAssemblyBOM)

        ' The emptiness test comes first so that OrElse short-circuits and IndexOf is never called
        ' on a null string. The match is a case-insensitive substring search, so "SLIDING PATIO"
        ' passes and "Casement" fails.
        If String.IsNullOrEmpty(winProps.sBasePType) OrElse winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0 Then
            returnCode = False
            ' The -1 arguments fill two positions that this rule does not use. The action and
            ' target mark the entry as a routing-code filter.
            AddHistoryLogEntryFilterRule(65706, returnCode, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Filtered, BomHistoryTargets.RoutingCode)
        End If
        ' This fires only when the base type does not contain "Sliding" and the door answer is
        ' exactly "Economy". Example: an empty base type with "Economy" fails the check above and
        ' also this one. returnCode is already False at that point, so this check only adds a
        ' second log entry.
        If Not (Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso winProps.QV2_UnitType_CommodityDoorAnswer = "Economy" Then
            returnCode = False
            AddHistoryLogEntryFilterRule(76165, returnCode, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Filtered, BomHistoryTargets.RoutingCode)
        End If
        ' Either of the two named custom conditions filters the code. The second condition is
        ' evaluated only if the first one is false.
        If CustomCondition("IsThisASliderDoor", New CustomWindowBOMExclusionConditionParam(SourceWindow)) OrElse CustomCondition("IsThisASliderDoorSidelite", New CustomWindowBOMExclusionConditionParam(SourceWindow)) Then
            returnCode = False
            AddHistoryLogEntryFilterRule(72549, returnCode, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Filtered, BomHistoryTargets.RoutingCode)
        End If
        ' Compares the product type enum directly. Other mullion types do not match here.
        If winProps.iPType = ProductTypes.M2MStorefrontMullion Then
            returnCode = False
            AddHistoryLogEntryFilterRule(75487, returnCode, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Filtered, BomHistoryTargets.RoutingCode)
        End If

        ' The five ID groups in this method do not overlap, so at most one assembly-specific rule
        ' runs. Example: AssemblyID 257 matches only this group. AssemblyID 100 matches none, and
        ' the window checks above alone decide the result.
        If AssemblyID = 18 OrElse AssemblyID = 235 OrElse AssemblyID = 236 OrElse AssemblyID = 237 OrElse AssemblyID = 238 OrElse AssemblyID = 255 OrElse AssemblyID = 256 OrElse AssemblyID = 257 OrElse AssemblyID = 258 OrElse AssemblyID = 259 Then
            ' The current result is passed in and the returned value replaces it, so a False from
            ' an earlier check survives even if the sub-rule condition is false.
            returnCode = CSAssemblyRoutingCodeFiltering_Case56_R83515(SourceWindow, AssemblyID, RoutingCodeID, returnCode, winProps)
        End If
        If AssemblyID = 36 OrElse AssemblyID = 239 OrElse AssemblyID = 240 OrElse AssemblyID = 241 OrElse AssemblyID = 242 OrElse AssemblyID = 260 OrElse AssemblyID = 261 OrElse AssemblyID = 262 OrElse AssemblyID = 263 OrElse AssemblyID = 264 Then
            returnCode = CSAssemblyRoutingCodeFiltering_Case56_R83517(SourceWindow, AssemblyID, RoutingCodeID, returnCode, winProps)
        End If
        If AssemblyID = 37 OrElse AssemblyID = 243 OrElse AssemblyID = 244 OrElse AssemblyID = 245 OrElse AssemblyID = 246 OrElse AssemblyID = 265 OrElse AssemblyID = 266 OrElse AssemblyID = 267 OrElse AssemblyID = 268 OrElse AssemblyID = 269 Then
            returnCode = CSAssemblyRoutingCodeFiltering_Case56_R83522(SourceWindow, AssemblyID, RoutingCodeID, returnCode, winProps)
        End If
        If AssemblyID = 38 OrElse AssemblyID = 247 OrElse AssemblyID = 248 OrElse AssemblyID = 249 OrElse AssemblyID = 250 OrElse AssemblyID = 270 OrElse AssemblyID = 271 OrElse AssemblyID = 272 OrElse AssemblyID = 273 OrElse AssemblyID = 274 Then
            returnCode = CSAssemblyRoutingCodeFiltering_Case56_R83523(SourceWindow, AssemblyID, RoutingCodeID, returnCode, winProps)
        End If
        If AssemblyID = 61 OrElse AssemblyID = 251 OrElse AssemblyID = 252 OrElse AssemblyID = 253 OrElse AssemblyID = 254 OrElse AssemblyID = 275 OrElse AssemblyID = 276 OrElse AssemblyID = 277 OrElse AssemblyID = 278 OrElse AssemblyID = 279 Then
            returnCode = CSAssemblyRoutingCodeFiltering_Case56_R83521(SourceWindow, AssemblyID, RoutingCodeID, returnCode, winProps)
        End If

        ' True here means no check matched.
        Return returnCode
    End Function

    ''' <summary>
    ''' Clears the result only when the named custom condition holds for the window; otherwise it
    ''' returns rc unchanged. rc is passed by value, so the caller sees a change only through the
    ''' return value.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case56_R83515(SourceWindow As AWindow, AssemblyID As Integer, RoutingCodeID As Integer, rc As Boolean, winProps As WindowInfo_WNRCE56) As Boolean
        If CustomCondition("A18I873Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow)) Then
            rc = False
            AddHistoryLogEntryFilterRule(83514, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Filtered, BomHistoryTargets.RoutingCode)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Same pattern for the group starting at 36. The logged rule number is 83516, not the number
    ''' in the method name.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case56_R83517(SourceWindow As AWindow, AssemblyID As Integer, RoutingCodeID As Integer, rc As Boolean, winProps As WindowInfo_WNRCE56) As Boolean
        If CustomCondition("A36I873Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow)) Then
            rc = False
            AddHistoryLogEntryFilterRule(83516, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Filtered, BomHistoryTargets.RoutingCode)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Same pattern for the group starting at 37. It logs 83518, so searching logs by the method
    ''' suffix will not find these entries.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case56_R83522(SourceWindow As AWindow, AssemblyID As Integer, RoutingCodeID As Integer, rc As Boolean, winProps As WindowInfo_WNRCE56) As Boolean
        If CustomCondition("A37I873Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow)) Then
            rc = False
            AddHistoryLogEntryFilterRule(83518, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Filtered, BomHistoryTargets.RoutingCode)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Same pattern for the group starting at 38. It logs 83519.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case56_R83523(SourceWindow As AWindow, AssemblyID As Integer, RoutingCodeID As Integer, rc As Boolean, winProps As WindowInfo_WNRCE56) As Boolean
        If CustomCondition("A38I873Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow)) Then
            rc = False
            AddHistoryLogEntryFilterRule(83519, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Filtered, BomHistoryTargets.RoutingCode)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Same pattern for the group starting at 61. It logs 83520.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case56_R83521(SourceWindow As AWindow, AssemblyID As Integer, RoutingCodeID As Integer, rc As Boolean, winProps As WindowInfo_WNRCE56) As Boolean
        If CustomCondition("A61I873Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow)) Then
            rc = False
            AddHistoryLogEntryFilterRule(83520, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Filtered, BomHistoryTargets.RoutingCode)
        End If
        Return rc
    End Function

#End Region 'CSAssemblyRoutingCodeFiltering_Case56

#Region "CSAssemblyRoutingCodeFiltering_Case16"

    ''' <summary>
    ''' Has no window-level checks, so only the assembly-specific rule can clear the result. An
    ''' assembly outside all five groups always returns True.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case16(SourceWindow As AWindow, AssemblyID As Integer, RoutingCodeID As Integer) As Boolean
        'Return value initialized to True
        Dim returnCode As Boolean = True

        Dim sourceAssemblyBOM As AWindow = SourceWindow
        ' Only passed through to the sub-rules.
        Dim winProps As New WindowInfo_WNRCE16(sourceAssemblyBOM)

        ' These are the same five ID groups as case 56. The group starting at 61 is tested first
        ' here, which affects only log order, because the groups are disjoint.
        If AssemblyID = 61 OrElse AssemblyID = 251 OrElse AssemblyID = 252 OrElse AssemblyID = 253 OrElse AssemblyID = 254 OrElse AssemblyID = 275 OrElse AssemblyID = 276 OrElse AssemblyID = 277 OrElse AssemblyID = 278 OrElse AssemblyID = 279 Then
            returnCode = CSAssemblyRoutingCodeFiltering_Case16_R83505(SourceWindow, AssemblyID, RoutingCodeID, returnCode, winProps)
        End If
        If AssemblyID = 18 OrElse AssemblyID = 235 OrElse AssemblyID = 236 OrElse AssemblyID = 237 OrElse AssemblyID = 238 OrElse AssemblyID = 255 OrElse AssemblyID = 256 OrElse AssemblyID = 257 OrElse AssemblyID = 258 OrElse AssemblyID = 259 Then
            returnCode = CSAssemblyRoutingCodeFiltering_Case16_R83510(SourceWindow, AssemblyID, RoutingCodeID, returnCode, winProps)
        End If
        If AssemblyID = 36 OrElse AssemblyID = 239 OrElse AssemblyID = 240 OrElse AssemblyID = 241 OrElse AssemblyID = 242 OrElse AssemblyID = 260 OrElse AssemblyID = 261 OrElse AssemblyID = 262 OrElse AssemblyID = 263 OrElse AssemblyID = 264 Then
            returnCode = CSAssemblyRoutingCodeFiltering_Case16_R83511(SourceWindow, AssemblyID, RoutingCodeID, returnCode, winProps)
        End If
        If AssemblyID = 37 OrElse AssemblyID = 243 OrElse AssemblyID = 244 OrElse AssemblyID = 245 OrElse AssemblyID = 246 OrElse AssemblyID = 265 OrElse AssemblyID = 266 OrElse AssemblyID = 267 OrElse AssemblyID = 268 OrElse AssemblyID = 269 Then
            returnCode = CSAssemblyRoutingCodeFiltering_Case16_R83512(SourceWindow, AssemblyID, RoutingCodeID, returnCode, winProps)
        End If
        If AssemblyID = 38 OrElse AssemblyID = 247 OrElse AssemblyID = 248 OrElse AssemblyID = 249 OrElse AssemblyID = 250 OrElse AssemblyID = 270 OrElse AssemblyID = 271 OrElse AssemblyID = 272 OrElse AssemblyID = 273 OrElse AssemblyID = 274 Then
            returnCode = CSAssemblyRoutingCodeFiltering_Case16_R83513(SourceWindow, AssemblyID, RoutingCodeID, returnCode, winProps)
        End If

        Return returnCode
    End Function

    ''' <summary>
    ''' The condition name matches the one case 56 uses for this group, but this method logs a
    ''' different rule number, 83504.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case16_R83505(SourceWindow As AWindow, AssemblyID As Integer, RoutingCodeID As Integer, rc As Boolean, winProps As WindowInfo_WNRCE16) As Boolean
        If CustomCondition("A61I873Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow)) Then
            rc = False
            AddHistoryLogEntryFilterRule(83504, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Filtered, BomHistoryTargets.RoutingCode)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' This uses a different condition name from the one case 56 uses for the same assembly group.
    ''' The two cases can therefore filter the same assembly differently.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case16_R83510(SourceWindow As AWindow, AssemblyID As Integer, RoutingCodeID As Integer, rc As Boolean, winProps As WindowInfo_WNRCE16) As Boolean
        If CustomCondition("A181I755Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow)) Then
            rc = False
            AddHistoryLogEntryFilterRule(83506, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Filtered, BomHistoryTargets.RoutingCode)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Follows the same pattern as the other case 16 sub-rules. It logs 83507.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case16_R83511(SourceWindow As AWindow, AssemblyID As Integer, RoutingCodeID As Integer, rc As Boolean, winProps As WindowInfo_WNRCE16) As Boolean
        If CustomCondition("A36I873Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow)) Then
            rc = False
            AddHistoryLogEntryFilterRule(83507, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Filtered, BomHistoryTargets.RoutingCode)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Follows the same pattern. It logs 83508.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case16_R83512(SourceWindow As AWindow, AssemblyID As Integer, RoutingCodeID As Integer, rc As Boolean, winProps As WindowInfo_WNRCE16) As Boolean
        If CustomCondition("A37I873Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow)) Then
            rc = False
            AddHistoryLogEntryFilterRule(83508, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Filtered, BomHistoryTargets.RoutingCode)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Follows the same pattern. It logs 83509.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case16_R83513(SourceWindow As AWindow, AssemblyID As Integer, RoutingCodeID As Integer, rc As Boolean, winProps As WindowInfo_WNRCE16) As Boolean
        If CustomCondition("A38I873Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow)) Then
            rc = False
            AddHistoryLogEntryFilterRule(83509, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Filtered, BomHistoryTargets.RoutingCode)
        End If
        Return rc
    End Function

#End Region 'CSAssemblyRoutingCodeFiltering_Case16

#Region "CSAssemblyRoutingCodeFiltering_Case24"

    ''' <summary>
    ''' Combines a grille-app rule set, which applies only to non-sliding base types, with one check
    ''' for assembly 219.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case24(SourceWindow As AWindow, AssemblyID As Integer, RoutingCodeID As Integer) As Boolean
        'Return value initialized to True
        Dim returnCode As Boolean = True

        Dim sourceWindowGrilleApp As AGrilleApp = Nothing
        Dim sourceAssemblyBOM As AWindow = SourceWindow
        ' The grille app is read from the window before the property objects are built, because
        ' the grille rules in the sub-rule read gAppProps, not winProps.
        sourceWindowGrilleApp = sourceAssemblyBOM.Grilleapp
        Dim gAppProps As New GrilleAppInfo_WNRCE24(sourceWindowGrilleApp)
        Dim winProps As New WindowInfo_WNRCE24(sourceAssemblyBOM)

        ' Same null-safe, case-insensitive "Sliding" test as case 56. Here a non-sliding type does
        ' not filter by itself; it only enables the grille sub-rule.
        If String.IsNullOrEmpty(winProps.sBasePType) OrElse winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0 Then
            returnCode = CSAssemblyRoutingCodeFiltering_Case24_R68182(SourceWindow, AssemblyID, RoutingCodeID, returnCode, gAppProps, winProps)
        End If
        ' All three parts must hold. Example: assembly 219 in series 20 is filtered unless the
        ' named condition is true; assembly 219 in series 21 is never filtered by this check.
        If AssemblyID = 219 AndAlso winProps.iSeriesID = 20 AndAlso Not CustomCondition("AcI873CMTO", New CustomWindowBOMExclusionConditionParam(SourceWindow)) Then
            returnCode = False
            AddHistoryLogEntryFilterRule(70679, returnCode, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Filtered, BomHistoryTargets.RoutingCode)
        End If

        Return returnCode
    End Function

    ''' <summary>
    ''' Applies two independent checks, so both may log for the same call.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case24_R68182(SourceWindow As AWindow, AssemblyID As Integer, RoutingCodeID As Integer, rc As Boolean, gaProps As GrilleAppInfo_WNRCE24, winProps As WindowInfo_WNRCE24) As Boolean
        ' AndAlso binds tighter than OrElse, so the unparenthesised first term groups like the
        ' others. Each assembly ID from 183 to 192 is paired only with its own condition name.
        ' Example: AssemblyID 188 is filtered when "A188I776Cmto" is false. AssemblyID 200 never
        ' matches, and no condition is evaluated for it.
        If AssemblyID = 184 AndAlso Not CustomCondition("A184I776Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow)) OrElse (AssemblyID = 187 AndAlso Not CustomCondition("A187I776Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))) OrElse (AssemblyID = 185 AndAlso Not CustomCondition("A185I776Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))) OrElse (AssemblyID = 188 AndAlso Not CustomCondition("A188I776Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))) OrElse (AssemblyID = 189 AndAlso Not CustomCondition("A189I776Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))) OrElse (AssemblyID = 191 AndAlso Not CustomCondition("A191I776Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))) OrElse (AssemblyID = 190 AndAlso Not CustomCondition("A190I776Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))) OrElse (AssemblyID = 192 AndAlso Not CustomCondition("A192I776Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))) OrElse (AssemblyID = 183 AndAlso Not CustomCondition("A183I776Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))) OrElse (AssemblyID = 186 AndAlso Not CustomCondition("A186I776Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))) Then
            rc = False
            AddHistoryLogEntryFilterRule(68183, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Filtered, BomHistoryTargets.RoutingCode)
        End If
        ' Only grille-app kinds 6 and 7 are checked. The answer must equal "No" exactly
        ' (case-sensitive), so any other value, including an empty one, keeps the code.
        If (gaProps.iGAI = 7 AndAlso gaProps.QV1_ga_SpacerBarIncludedAnswer = "No") OrElse (gaProps.iGAI = 6 AndAlso gaProps.QV1_ga_SpacerBarIncludedAnswer = "No") Then
            rc = False
            AddHistoryLogEntryFilterRule(86224, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Filtered, BomHistoryTargets.RoutingCode)
        End If
        Return rc
    End Function

#End Region 'CSAssemblyRoutingCodeFiltering_Case24

#Region "CSAssemblyRoutingCodeFiltering_Case10"

    ''' <summary>
    ''' A single compound check on product type, configuration and mulling method decides the
    ''' result.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case10(SourceWindow As AWindow, AssemblyID As Integer, RoutingCodeID As Integer) As Boolean
        'Return value initialized to True
        Dim returnCode As Boolean = True

        Dim sourceAssemblyBOM As AWindow = SourceWindow
        Dim winProps As New WindowInfo_WNRCE10(sourceAssemblyBOM)

        ' The four branches reduce to this: the product type is one of the two listed types, and
        ' either the configuration is Type1 or the mulling answer is exactly "Box to Box -
        ' Modular". Example: a CurtainWallMullion with a different configuration and that answer
        ' is filtered. The same unit with another answer is kept.
        If (winProps.iPType = ProductTypes.CurtainWallMullion AndAlso winProps.iPConf = ProductConfigurations.Type1) OrElse (winProps.iPType = ProductTypes.HorizontalScreenUnitWiCryst AndAlso winProps.iPConf = ProductConfigurations.Type1) OrElse (winProps.iPType = ProductTypes.HorizontalScreenUnitWiCryst AndAlso winProps.QV2_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular") OrElse (winProps.iPType = ProductTypes.CurtainWallMullion AndAlso winProps.QV2_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular") Then
            returnCode = False
            AddHistoryLogEntryFilterRule(58995, returnCode, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Filtered, BomHistoryTargets.RoutingCode)
        End If

        ' Returns True unless the compound check above matched.
        Return returnCode
    End Function

#End Region 'CSAssemblyRoutingCodeFiltering_Case10

End Class
