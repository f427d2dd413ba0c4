' Decides, for one window, whether a routing code stays attached to an assembly in the bill of
' materials. There is one private function per rule case, plus helper functions suffixed _R that
' carry a case's nested rules. Each case wraps the source window in its own WindowInfo_WNRCE
' snapshot, starts from included and runs its tests in order; a test that fires sets the result
' and records a history entry with its rule number through AddHistoryLogEntryFilterRule. Tests
' keep running after an exclusion, so one call can log several rules. Custom conditions come from
' CustomCondition and are cached on the snapshot behind a CFNotSet flag that is cleared after the
' first evaluation, and helpers receive the current result ByVal and hand back the updated value,
' which the caller must assign.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
#Region "AssemblyRoutingCodeFilteringMethod"
    ''' <summary>
    ''' Starts included and applies three independent groups. Complete units go through the nested
    ''' R72321 rules, and the listed partial unit types are excluded outright. Panel-only units of
    ''' series 4, 5, 21 or 22 are excluded when the panel fits in the robot. A unit type outside all
    ''' these lists, with no panel match, returns True.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case92(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim SourceProduct As AWindow
        Dim Included As Boolean = True
        SourceProduct = SourceWindow
        Dim matched As Boolean

        Dim r_92 As New WindowInfo_WNRCE92(SourceProduct)

        ' Only "Complete Unit" reaches the nested rules. Their result replaces Included, so an
        ' exclusion there survives the later tests, which can only set False.
        If r_92.QV2_UnitType_UnitTypeAnswer = "Complete Unit" Then
            Included = CSAssemblyRoutingCodeFiltering_Case92_R72321(SourceWindow, AssemblyID, RoutingCodeID, Included, r_92)
        End If
        ' Exact, case-sensitive string match. "Panel Only" is not in this list and is handled by
        ' the series checks below.
        If r_92.QV2_UnitType_UnitTypeAnswer = "Frame Only" OrElse _
            r_92.QV2_UnitType_UnitTypeAnswer = "Brickmould" OrElse _
            r_92.QV2_UnitType_UnitTypeAnswer = "Interior Capping" OrElse _
            r_92.QV2_UnitType_UnitTypeAnswer = "Exterior Capping" OrElse _
            r_92.QV2_UnitType_UnitTypeAnswer = "Sill Extension" OrElse _
            r_92.QV2_UnitType_UnitTypeAnswer = "Head" OrElse _
            r_92.QV2_UnitType_UnitTypeAnswer = "Sill" OrElse _
            r_92.QV2_UnitType_UnitTypeAnswer = "Right Jamb" OrElse _
            r_92.QV2_UnitType_UnitTypeAnswer = "Left Jamb" OrElse _
            r_92.QV2_UnitType_UnitTypeAnswer = "Jambs" OrElse _
            r_92.QV2_UnitType_UnitTypeAnswer = "Glass Only" Then
            Included = False
            AddHistoryLogEntryFilterRule(72322, Included, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Excluded, BomHistoryTargets.RoutingCode)
        End If
        ' The four blocks differ only by series ID and share the same unit-type test, so together
        ' they mean: series 4, 5, 21 or 22, panel only, and the panel fits. Example: series 21
        ' with "Panel Only". The series 5 and 4 blocks leave matched False without touching the
        ' condition, the series 21 block evaluates it, and if it is True the series 22 block is
        ' skipped.
        matched = r_92.iSeriesID = 5 AndAlso _
            r_92.QV2_UnitType_UnitTypeAnswer = "Panel Only"
        If matched Then
            ' The robot condition is evaluated only on first use. The flag is then cleared so
            ' later blocks reuse the stored answer.
            If r_92.CFNotSet_DoesPanelFitInRobot Then
                r_92.CF_DoesPanelFitInRobot = CustomCondition("DoesPanelFitInRobot", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                r_92.CFNotSet_DoesPanelFitInRobot = False
            End If
            matched = r_92.CF_DoesPanelFitInRobot
        End If
        ' Runs only when the previous block did not match, either because the series differs or
        ' because the panel did not fit.
        If Not matched Then
            matched = r_92.iSeriesID = 4 AndAlso _
                r_92.QV2_UnitType_UnitTypeAnswer = "Panel Only"
            If matched Then
                If r_92.CFNotSet_DoesPanelFitInRobot Then
                    r_92.CF_DoesPanelFitInRobot = CustomCondition("DoesPanelFitInRobot", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    r_92.CFNotSet_DoesPanelFitInRobot = False
                End If
                matched = r_92.CF_DoesPanelFitInRobot
            End If
        End If
        If Not matched Then
            matched = r_92.iSeriesID = 21 AndAlso _
                r_92.QV2_UnitType_UnitTypeAnswer = "Panel Only"
            If matched Then
                If r_92.CFNotSet_DoesPanelFitInRobot Then
                    r_92.CF_DoesPanelFitInRobot = CustomCondition("DoesPanelFitInRobot", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    r_92.CFNotSet_DoesPanelFitInRobot = False
                End If
                matched = r_92.CF_DoesPanelFitInRobot
            End If
        End If
        If Not matched Then
            matched = r_92.iSeriesID = 22 AndAlso _
                r_92.QV2_UnitType_UnitTypeAnswer = "Panel Only"
            If matched Then
                If r_92.CFNotSet_DoesPanelFitInRobot Then
                    r_92.CF_DoesPanelFitInRobot = CustomCondition("DoesPanelFitInRobot", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    r_92.CFNotSet_DoesPanelFitInRobot = False
                End If
                matched = r_92.CF_DoesPanelFitInRobot
            End If
        End If
        ' One exclusion entry under rule 86460, whichever series matched.
        If matched Then
            Included = False
            AddHistoryLogEntryFilterRule(86460, Included, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Excluded, BomHistoryTargets.RoutingCode)
        End If

        Return Included
    End Function

    ''' <summary>
    ''' Nested rules for complete units. rc arrives as the caller's current result, which is True
    ''' here because this is the first test in Case92, and is returned after both rules apply.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case92_R72321(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNRCE92) As Boolean
        ' Assembly 381 is exempt. Any other assembly of an "Assembled" unit is excluded under
        ' 69117.
        If AssemblyID <> 381 AndAlso winProps.QV3_UnitType_AssemblyAnswer = "Assembled" Then
            rc = False
            AddHistoryLogEntryFilterRule(69117, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Excluded, BomHistoryTargets.RoutingCode)
        End If
        ' Only these four series reach the door-model and robot checks. Other series keep rc as
        ' the assembly check left it.
        If winProps.iSeriesID = 4 OrElse _
            winProps.iSeriesID = 5 OrElse _
            winProps.iSeriesID = 22 OrElse _
            winProps.iSeriesID = 21 Then
            rc = CSAssemblyRoutingCodeFiltering_Case92_R69126(SourceWindow, AssemblyID, RoutingCodeID, rc, winProps)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Excludes unless the door model is "Full Glass", and also excludes when the panel fits in the
    ''' robot. Both checks run, so a door that is not full glass and fits logs 69142 and then 69125.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case92_R69126(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNRCE92) As Boolean
        If Not (winProps.QV5_Garden_DoorModelAnswer = "Full Glass") Then
            rc = False
            AddHistoryLogEntryFilterRule(69142, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Excluded, BomHistoryTargets.RoutingCode)
        End If
        ' Same lazy evaluation as in the main case. The result is stored on winProps for later
        ' reads through this object.
        If winProps.CFNotSet_DoesPanelFitInRobot Then
            winProps.CF_DoesPanelFitInRobot = CustomCondition("DoesPanelFitInRobot", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_DoesPanelFitInRobot = False
        End If
        ' The opposite polarity of Case72, which excludes when the panel does not fit.
        If winProps.CF_DoesPanelFitInRobot Then
            rc = False
            AddHistoryLogEntryFilterRule(69125, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Excluded, BomHistoryTargets.RoutingCode)
        End If

        Return rc
    End Function
#End Region

#Region "AssemblyRoutingCodeFilteringMethod"
    ''' <summary>
    ''' Keeps the routing code only for series 4, 5, 21 or 22, and only when the panel fits in the
    ''' robot. Failing either test logs its own rule, and failing both logs both.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case72(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim SourceProduct As AWindow
        Dim Included As Boolean = True
        SourceProduct = SourceWindow

        Dim r_72 As New WindowInfo_WNRCE72(SourceProduct)

        ' Example: series 19 passes all four inequalities and is excluded under 69104. Series 21
        ' makes the third inequality False, so it is kept.
        If r_72.iSeriesID <> 4 AndAlso _
            r_72.iSeriesID <> 5 AndAlso _
            r_72.iSeriesID <> 21 AndAlso _
            r_72.iSeriesID <> 22 Then
            Included = False
            AddHistoryLogEntryFilterRule(69104, Included, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Excluded, BomHistoryTargets.RoutingCode)
        End If
        ' The robot condition is checked even when the series test has already excluded, which is
        ' why both rules can be logged for one call.
        If r_72.CFNotSet_DoesPanelFitInRobot Then
            r_72.CF_DoesPanelFitInRobot = CustomCondition("DoesPanelFitInRobot", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            r_72.CFNotSet_DoesPanelFitInRobot = False
        End If
        If Not r_72.CF_DoesPanelFitInRobot Then
            Included = False
            AddHistoryLogEntryFilterRule(69118, Included, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Excluded, BomHistoryTargets.RoutingCode)
        End If

        Return Included
    End Function
#End Region

#Region "AssemblyRoutingCodeFilteringMethod"
    ''' <summary>
    ''' Keeps the routing code only when the base product type contains "Sliding" in any letter
    ''' case. The null check comes first so IndexOf is never called on Nothing.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case64(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim SourceProduct As AWindow
        Dim Included As Boolean = True
        SourceProduct = SourceWindow

        Dim r_64 As New WindowInfo_WNRCE64(SourceProduct)
        ' Negation of the sliding test. Nothing, "" or a value like "Casement" is excluded under
        ' 69078, while "Patio SLIDING" is kept because the comparison ignores case.
        If Not (Not String.IsNullOrEmpty(r_64.sBasePType) AndAlso r_64.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
            Included = False
            AddHistoryLogEntryFilterRule(69078, Included, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Excluded, BomHistoryTargets.RoutingCode)
        End If

        Return Included
    End Function
#End Region

#Region "AssemblyRoutingCodeFilteringMethod"
    ''' <summary>
    ''' Keeps the routing code only for series 19 or 24. Any other series, including 0, is excluded
    ''' under 69109.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case85(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim SourceProduct As AWindow
        Dim Included As Boolean = True
        SourceProduct = SourceWindow

        Dim r_85 As New WindowInfo_WNRCE85(SourceProduct)
        If r_85.iSeriesID <> 19 AndAlso r_85.iSeriesID <> 24 Then
            Included = False
            AddHistoryLogEntryFilterRule(69109, Included, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Excluded, BomHistoryTargets.RoutingCode)
        End If

        Return Included
    End Function
#End Region

#Region "AssemblyRoutingCodeFilteringMethod"
    ''' <summary>
    ''' Three independent exclusions, for series, for product type with width, and for unit type.
    ''' Each logs its own rule, so a unit can be excluded up to three times.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case90(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim SourceProduct As AWindow
        Dim Included As Boolean = True
        SourceProduct = SourceWindow

        Dim r_90 As New WindowInfo_WNRCE90(SourceProduct)

        ' Series 24 is excluded here although Case85 keeps it, because each case is judged on its
        ' own.
        If r_90.iSeriesID = 1 OrElse _
            r_90.iSeriesID = 18 OrElse _
            r_90.iSeriesID = 24 OrElse _
            r_90.iSeriesID = 21 OrElse _
            r_90.iSeriesID = 22 OrElse _
            r_90.iSeriesID = 23 Then
            Included = False
            AddHistoryLogEntryFilterRule(69101, Included, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Excluded, BomHistoryTargets.RoutingCode)
        End If
        ' Specialty and retrofit doors are excluded at any width, but residential patio doors only
        ' when frame width is strictly above 94.25. So 94.25 is kept and 94.5 is excluded. The
        ' parentheses keep the width test bound to patio doors.
        If r_90.iPType = ProductTypes.Doors_Specialty OrElse _
                r_90.iPType = ProductTypes.Retrofit_Doors OrElse _
                (r_90.iPType = ProductTypes.Residential_Patio_Doors AndAlso _
                r_90.DV1_FrameWidthValue > 94.25F) Then
            Included = False
            AddHistoryLogEntryFilterRule(69107, Included, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Excluded, BomHistoryTargets.RoutingCode)
        End If
        ' Only the exact, case-sensitive answer "Frame Extensions" is excluded.
        If r_90.QV3_UnitType_UnitTypeAnswer = "Frame Extensions" Then
            Included = False
            AddHistoryLogEntryFilterRule(73067, Included, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Excluded, BomHistoryTargets.RoutingCode)
        End If

        Return Included
    End Function
#End Region

#Region "AssemblyRoutingCodeFilteringMethod"
    ''' <summary>
    ''' Only sliding base product types reach the per-assembly rules. Everything else returns True.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case37(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim SourceProduct As AWindow
        Dim Included As Boolean = True
        SourceProduct = SourceWindow

        Dim r_37 As New WindowInfo_WNRCE37(SourceProduct)

        ' Same null-safe, case-insensitive "Sliding" test as Case64, but here it gates further
        ' rules instead of excluding.
        If Not String.IsNullOrEmpty(r_37.sBasePType) AndAlso r_37.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            Included = CSAssemblyRoutingCodeFiltering_Case37_R68184(SourceWindow, AssemblyID, RoutingCodeID, Included, r_37)
        End If

        Return Included
    End Function

    ''' <summary>
    ''' Maps ten assembly IDs each to its own custom condition and excludes under 68185 when the
    ''' condition for the passed assembly is true. Any other assembly ID leaves rc unchanged.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case37_R68184(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNRCE37) As Boolean
        ' AssemblyID can equal at most one of the ten IDs, so at most one condition is evaluated
        ' per call. For example, 191 skips 185, 188 and 189 without calling CustomCondition and
        ' evaluates the A191 condition. The remaining blocks run only if that was False, and their
        ' ID tests then fail.
        Dim matched As Boolean = AssemblyID = 185
        If matched Then
            If winProps.CFNotSet_A185I776Cmto Then
                winProps.CF_A185I776Cmto = CustomCondition("A185I776Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A185I776Cmto = False
            End If
            matched = winProps.CF_A185I776Cmto
        End If
        If Not matched Then
            matched = AssemblyID = 188
            If matched Then
                If winProps.CFNotSet_A188I776Cmto Then
                    winProps.CF_A188I776Cmto = CustomCondition("A188I776Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A188I776Cmto = False
                End If
                matched = winProps.CF_A188I776Cmto
            End If
        End If
        If Not matched Then
            matched = AssemblyID = 189
            If matched Then
                If winProps.CFNotSet_A189I776Cmto Then
                    winProps.CF_A189I776Cmto = CustomCondition("A189I776Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A189I776Cmto = False
                End If
                matched = winProps.CF_A189I776Cmto
            End If
        End If
        If Not matched Then
            matched = AssemblyID = 191
            If matched Then
                If winProps.CFNotSet_A191I776Cmto Then
                    winProps.CF_A191I776Cmto = CustomCondition("A191I776Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A191I776Cmto = False
                End If
                matched = winProps.CF_A191I776Cmto
            End If
        End If
        If Not matched Then
            matched = AssemblyID = 190
            If matched Then
                If winProps.CFNotSet_A190I776Cmto Then
                    winProps.CF_A190I776Cmto = CustomCondition("A190I776Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A190I776Cmto = False
                End If
                matched = winProps.CF_A190I776Cmto
            End If
        End If
        If Not matched Then
            matched = AssemblyID = 192
            If matched Then
                If winProps.CFNotSet_A192I776Cmto Then
                    winProps.CF_A192I776Cmto = CustomCondition("A192I776Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A192I776Cmto = False
                End If
                matched = winProps.CF_A192I776Cmto
            End If
        End If
        If Not matched Then
            matched = AssemblyID = 183
            If matched Then
                If winProps.CFNotSet_A183I776Cmto Then
                    winProps.CF_A183I776Cmto = CustomCondition("A183I776Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A183I776Cmto = False
                End If
                matched = winProps.CF_A183I776Cmto
            End If
        End If
        If Not matched Then
            matched = AssemblyID = 186
            If matched Then
                If winProps.CFNotSet_A186I776Cmto Then
                    winProps.CF_A186I776Cmto = CustomCondition("A186I776Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A186I776Cmto = False
                End If
                matched = winProps.CF_A186I776Cmto
            End If
        End If
        If Not matched Then
            matched = AssemblyID = 184
            If matched Then
                If winProps.CFNotSet_A184I776Cmto Then
                    winProps.CF_A184I776Cmto = CustomCondition("A184I776Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A184I776Cmto = False
                End If
                matched = winProps.CF_A184I776Cmto
            End If
        End If
        If Not matched Then
            matched = AssemblyID = 187
            If matched Then
                If winProps.CFNotSet_A187I776Cmto Then
                    winProps.CF_A187I776Cmto = CustomCondition("A187I776Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    winProps.CFNotSet_A187I776Cmto = False
                End If
                matched = winProps.CF_A187I776Cmto
            End If
        End If
        ' rc is only ever lowered here, so callers get back the value they passed unless the
        ' matched condition held.
        If matched Then
            rc = False
            AddHistoryLogEntryFilterRule(68185, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Excluded, BomHistoryTargets.RoutingCode)
        End If

        Return rc
    End Function
#End Region

#Region "AssemblyRoutingCodeFilteringMethod"
    ''' <summary>
    ''' Included starts True and every assignment in this case sets True, so it always returns True.
    ''' The tests only decide which inclusion entries are written to the history log.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case61(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim SourceProduct As AWindow
        Dim Included As Boolean = True
        SourceProduct = SourceWindow
        Dim matched As Boolean

        Dim r_61 As New WindowInfo_WNRCE61(SourceProduct)

        ' Sliding patio doors log rule 72552. Other patio doors and other product types log
        ' nothing here.
        If r_61.iPType = ProductTypes.Patio_Doors AndAlso Not String.IsNullOrEmpty(r_61.sBasePType) AndAlso r_61.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            Included = True
            AddHistoryLogEntryFilterRule(72552, Included, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Included, BomHistoryTargets.RoutingCode)
        End If
        ' Both blocks share the same guard, assembly 11 on a patio door. The slider-door condition
        ' is checked only when the sidelite condition is False, and each condition is cached
        ' separately.
        matched = AssemblyID = 11 AndAlso _
            r_61.iPType = ProductTypes.Patio_Doors
        If matched Then
            If r_61.CFNotSet_IsThisASliderDoorSidelite Then
                r_61.CF_IsThisASliderDoorSidelite = CustomCondition("IsThisASliderDoorSidelite", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                r_61.CFNotSet_IsThisASliderDoorSidelite = False
            End If
            matched = r_61.CF_IsThisASliderDoorSidelite
        End If
        If Not matched Then
            matched = AssemblyID = 11 AndAlso _
                r_61.iPType = ProductTypes.Patio_Doors
            If matched Then
                If r_61.CFNotSet_IsThisASliderDoor Then
                    r_61.CF_IsThisASliderDoor = CustomCondition("IsThisASliderDoor", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    r_61.CFNotSet_IsThisASliderDoor = False
                End If
                matched = r_61.CF_IsThisASliderDoor
            End If
        End If
        ' A single 72557 entry, whether the sidelite or the slider-door condition matched.
        If matched Then
            Included = True
            AddHistoryLogEntryFilterRule(72557, Included, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Included, BomHistoryTargets.RoutingCode)
        End If

        Return Included
    End Function
#End Region

End Class
