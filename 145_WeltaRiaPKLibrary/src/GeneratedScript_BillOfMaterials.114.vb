' Decides, for each assembly and part of a bill of materials, whether the part stays in the list
' for a given window. Each private Case function returns True to include the part and False to
' exclude it. Each one starts from inclusion and builds a case-specific info object from
' SourceWindow, which supplies answers and caches custom-condition results. The rules then run in
' order, so a later rule overrides an earlier one, and every rule that fires records a history
' entry through AddHistoryLogEntryFilterRule with the resulting flag as text and an included or
' excluded action.
Imports System.Math
Imports ZALDETIA.DataObjectLayer
Imports ZALDETIA.BusinessLayerClient
Imports ZALDETIA.BusinessLayer
Imports ZALDETIA.DataLayer
Imports WeltaRia.Constants
Imports WeltaRia.EnumConstants

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


#Region "AssemblyFilters Conditions Methods"

    ''' <summary>
    ''' Excludes the part unconditionally, then includes it again if any of three custom conditions
    ''' holds. The result is True only when A11I482Cas, A11I481Cas or A11I483Cas evaluates true.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case57(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        Dim NeedToInclude As Boolean = True

        ' The guarded blocks below compute each custom condition through CustomCondition at most
        ' once on this object and store the result in the matching CF field.
        Dim QVWI As New WindowInfo_WNPE57(SourceWindow)

        ' -------- AWE CodeSection for Case 57 Start --------
        If (True) Then
            ' The guard is the constant True, so every call reaches this point and logs an
            ' exclusion. The part stays out unless the custom-condition chain below sets it back.
            NeedToInclude = False
            AddHistoryLogEntryFilterRule(1573, CStr(NeedToInclude), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleExcluded, BomHistoryTargets.Part)
        End If

        Dim ConditionMet As Boolean
        ' The conditions are checked in the order 482, 481, 483. Once one is true, the remaining
        ' If Not ConditionMet blocks are skipped and their conditions are never computed. Example:
        ' 482 false and 481 true gives ConditionMet True, and 483 is not evaluated.
        If QVWI.CFNotSet_A11I482Cas Then
            QVWI.CF_A11I482Cas = CustomCondition("A11I482Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            QVWI.CFNotSet_A11I482Cas = False
        End If
        ConditionMet = QVWI.CF_A11I482Cas
        If Not ConditionMet Then
            If QVWI.CFNotSet_A11I481Cas Then
                QVWI.CF_A11I481Cas = CustomCondition("A11I481Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                QVWI.CFNotSet_A11I481Cas = False
            End If
            ConditionMet = QVWI.CF_A11I481Cas
        End If
        If Not ConditionMet Then
            If QVWI.CFNotSet_A11I483Cas Then
                QVWI.CF_A11I483Cas = CustomCondition("A11I483Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                QVWI.CFNotSet_A11I483Cas = False
            End If
            ConditionMet = QVWI.CF_A11I483Cas
        End If
        ' Any true condition overrides the earlier exclusion and logs an inclusion entry. With
        ' none true, the function returns False.
        If ConditionMet Then
            NeedToInclude = True
            AddHistoryLogEntryFilterRule(50191, CStr(NeedToInclude), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleIncluded, BomHistoryTargets.Part)
        End If
        Return NeedToInclude
        ' -------- AWE CodeSection for Case 57 End ----------
    End Function

    ''' <summary>
    ''' Returns False on every call, because the constant True guard excludes the part and logs it.
    ''' No window data is read, so SourceWindow is here only to match the shared signature.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case58(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        Dim NeedToInclude As Boolean = True


        ' -------- AWE CodeSection for Case 58 Start --------
        If (True) Then
            NeedToInclude = False
            AddHistoryLogEntryFilterRule(546, CStr(NeedToInclude), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleExcluded, BomHistoryTargets.Part)
        End If
        Return NeedToInclude
        ' -------- AWE CodeSection for Case 58 End ----------
    End Function

    ''' <summary>
    ''' Keeps the part only when the screen answer is exactly one of the four listed values. Any
    ''' other value, including an unanswered one, passes all four inequalities and excludes the
    ''' part. Example: "One Sliding Screen" returns True, while "No Screen" returns False.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case60(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        Dim NeedToInclude As Boolean = True

        Dim QVWI As New WindowInfo_WNPE60(SourceWindow)

        ' -------- AWE CodeSection for Case 60 Start --------
        If ((QVWI.QV2_Screen_ScreenOptionAnswer <> "One Screen") AndAlso (QVWI.QV2_Screen_ScreenOptionAnswer <> "Two Screens") AndAlso (QVWI.QV2_Screen_ScreenOptionAnswer <> "Two Sliding Screens") AndAlso (QVWI.QV2_Screen_ScreenOptionAnswer <> "One Sliding Screen")) Then
            NeedToInclude = False
            AddHistoryLogEntryFilterRule(49957, CStr(NeedToInclude), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleExcluded, BomHistoryTargets.Part)
        End If
        Return NeedToInclude
        ' -------- AWE CodeSection for Case 60 End ----------
    End Function

    ''' <summary>
    ''' Excludes the part when the ICAP28 custom condition is false and keeps it when the condition
    ''' is true.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case34(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        Dim NeedToInclude As Boolean = True

        Dim QVWI As New WindowInfo_WNPE34(SourceWindow)

        ' -------- AWE CodeSection for Case 34 Start --------
        If QVWI.CFNotSet_ICAP28 Then
            QVWI.CF_ICAP28 = CustomCondition("ICAP28", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            QVWI.CFNotSet_ICAP28 = False
        End If
        If (QVWI.CF_ICAP28 = False) Then
            NeedToInclude = False
            AddHistoryLogEntryFilterRule(5486, CStr(NeedToInclude), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleExcluded, BomHistoryTargets.Part)
        End If
        Return NeedToInclude
        ' -------- AWE CodeSection for Case 34 End ----------
    End Function

    ''' <summary>
    ''' Excludes the part when the peep site answer is "Unanswered", "None" or "Prep Only". Any
    ''' other answer keeps it.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case35(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        Dim NeedToInclude As Boolean = True

        Dim QVWI As New WindowInfo_WNPE35(SourceWindow)

        ' -------- AWE CodeSection for Case 35 Start --------
        If ((QVWI.QV2_Hardware_PeepSiteAnswer = "Unanswered") OrElse (QVWI.QV2_Hardware_PeepSiteAnswer = "None") OrElse (QVWI.QV2_Hardware_PeepSiteAnswer = "Prep Only")) Then
            NeedToInclude = False
            AddHistoryLogEntryFilterRule(1163, CStr(NeedToInclude), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleExcluded, BomHistoryTargets.Part)
        End If
        Return NeedToInclude
        ' -------- AWE CodeSection for Case 35 End ----------
    End Function

    ''' <summary>
    ''' Applies two independent exclusions in sequence. Either one alone makes the result False, and
    ''' when both fire, two history entries are written for the same part.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case40(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        Dim NeedToInclude As Boolean = True

        Dim QVWI As New WindowInfo_WNPE40(SourceWindow)

        ' -------- AWE CodeSection for Case 40 Start --------
        If (QVWI.QV2_Frame_ExteriorFrameMaterialAnswer <> "Aluminum Capped Outside") Then
            NeedToInclude = False
            AddHistoryLogEntryFilterRule(394, CStr(NeedToInclude), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleExcluded, BomHistoryTargets.Part)
        End If
        ' The second rule applies only to the PUBLIC_VERTICAL_TRANSOM_BAR product type and
        ' excludes the part when the transom material is not "Wood". Example: a capped exterior
        ' with a non-wood transom bar fails only this rule, returning False with one entry.
        If ((QVWI.iPType) = (ProductTypes.PUBLIC_VERTICAL_TRANSOM_BAR) AndAlso (QVWI.QV3_Frame_TransomFrameMaterialAnswer <> "Wood")) Then
            NeedToInclude = False
            AddHistoryLogEntryFilterRule(52952, CStr(NeedToInclude), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleExcluded, BomHistoryTargets.Part)
        End If
        Return NeedToInclude
        ' -------- AWE CodeSection for Case 40 End ----------
    End Function

    ''' <summary>
    ''' Excludes the part when no screen is chosen, treating "No Screen", "None" and "Unanswered"
    ''' the same way.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case44(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        Dim NeedToInclude As Boolean = True

        Dim QVWI As New WindowInfo_WNPE44(SourceWindow)

        ' -------- AWE CodeSection for Case 44 Start --------
        If ((QVWI.QV2_Screen_ScreenOptionAnswer = "No Screen") OrElse (QVWI.QV2_Screen_ScreenOptionAnswer = "None") OrElse (QVWI.QV2_Screen_ScreenOptionAnswer = "Unanswered")) Then
            NeedToInclude = False
            AddHistoryLogEntryFilterRule(49966, CStr(NeedToInclude), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleExcluded, BomHistoryTargets.Part)
        End If
        Return NeedToInclude
        ' -------- AWE CodeSection for Case 44 End ----------
    End Function

    ''' <summary>
    ''' Narrower than the neighbouring screen filters: only "No Screen" excludes the part. An answer
    ''' of "None" or "Unanswered" therefore keeps the part here, though Case 44 and Case 47 would
    ''' drop it.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case45(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        Dim NeedToInclude As Boolean = True

        Dim QVWI As New WindowInfo_WNPE45(SourceWindow)

        ' -------- AWE CodeSection for Case 45 Start --------
        If (QVWI.QV2_Screen_ScreenOptionAnswer = "No Screen") Then
            NeedToInclude = False
            AddHistoryLogEntryFilterRule(1576, CStr(NeedToInclude), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleExcluded, BomHistoryTargets.Part)
        End If
        Return NeedToInclude
        ' -------- AWE CodeSection for Case 45 End ----------
    End Function

    ''' <summary>
    ''' Uses the same three-answer screen exclusion as Case 44 but logs a different rule value. "No
    ''' Screen", "None" or "Unanswered" exclude the part.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case47(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        Dim NeedToInclude As Boolean = True

        Dim QVWI As New WindowInfo_WNPE47(SourceWindow)

        ' -------- AWE CodeSection for Case 47 Start --------
        If ((QVWI.QV2_Screen_ScreenOptionAnswer = "No Screen") OrElse (QVWI.QV2_Screen_ScreenOptionAnswer = "None") OrElse (QVWI.QV2_Screen_ScreenOptionAnswer = "Unanswered")) Then
            NeedToInclude = False
            AddHistoryLogEntryFilterRule(49954, CStr(NeedToInclude), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleExcluded, BomHistoryTargets.Part)
        End If
        Return NeedToInclude
        ' -------- AWE CodeSection for Case 47 End ----------
    End Function

    ''' <summary>
    ''' Excludes the part when ICAP28 is false, then may include it again. For assembly 17, 30, 31,
    ''' 32 or 52 with unit type "Slab Only" and a hinge type other than "None", the part is kept
    ''' when AcI621Clt or AcI621Crt is true.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case22(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        Dim NeedToInclude As Boolean = True

        Dim QVWI As New WindowInfo_WNPE22(SourceWindow)

        ' -------- AWE CodeSection for Case 22 Start --------
        If QVWI.CFNotSet_ICAP28 Then
            QVWI.CF_ICAP28 = CustomCondition("ICAP28", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            QVWI.CFNotSet_ICAP28 = False
        End If
        If (QVWI.CF_ICAP28 = False) Then
            NeedToInclude = False
            AddHistoryLogEntryFilterRule(50155, CStr(NeedToInclude), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleExcluded, BomHistoryTargets.Part)
        End If

        ' Each following block pairs one assembly id with one of the two custom conditions under
        ' the same unit-type and hinge guard. For a given AssemblyID only its own two blocks can
        ' match: the Clt block first, and the Crt block only if Clt was false. Example: AssemblyID
        ' 30, "Slab Only", a non-None hinge, Clt false and Crt true reaches ConditionMet True in
        ' the fourth block.
        Dim ConditionMet As Boolean
        ConditionMet = (AssemblyID = 17) AndAlso (QVWI.QV2_UnitType_UnitTypeAnswer = "Slab Only") AndAlso (QVWI.QV4_Hardware_HingeTypeAnswer <> "None")
        ' The custom condition is evaluated only after the cheaper guard passes. Thanks to the
        ' NotSet flag it runs at most once per call, even though several blocks refer to it.
        If ConditionMet Then
            If QVWI.CFNotSet_AcI621Clt Then
                QVWI.CF_AcI621Clt = CustomCondition("AcI621Clt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                QVWI.CFNotSet_AcI621Clt = False
            End If
            ConditionMet = QVWI.CF_AcI621Clt
        End If
        If Not ConditionMet Then
            ' This guard is the same one tested just above, so it passes exactly when the Clt
            ' block's guard passed. Only then does the Crt condition get its turn.
            ConditionMet = (AssemblyID = 17) AndAlso (QVWI.QV2_UnitType_UnitTypeAnswer = "Slab Only") AndAlso (QVWI.QV4_Hardware_HingeTypeAnswer <> "None")
            If ConditionMet Then
                If QVWI.CFNotSet_AcI621Crt Then
                    QVWI.CF_AcI621Crt = CustomCondition("AcI621Crt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    QVWI.CFNotSet_AcI621Crt = False
                End If
                ConditionMet = QVWI.CF_AcI621Crt
            End If
        End If
        If Not ConditionMet Then
            ConditionMet = (AssemblyID = 30) AndAlso (QVWI.QV2_UnitType_UnitTypeAnswer = "Slab Only") AndAlso (QVWI.QV4_Hardware_HingeTypeAnswer <> "None")
            If ConditionMet Then
                If QVWI.CFNotSet_AcI621Clt Then
                    QVWI.CF_AcI621Clt = CustomCondition("AcI621Clt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    QVWI.CFNotSet_AcI621Clt = False
                End If
                ConditionMet = QVWI.CF_AcI621Clt
            End If
        End If
        If Not ConditionMet Then
            ConditionMet = (AssemblyID = 30) AndAlso (QVWI.QV2_UnitType_UnitTypeAnswer = "Slab Only") AndAlso (QVWI.QV4_Hardware_HingeTypeAnswer <> "None")
            If ConditionMet Then
                If QVWI.CFNotSet_AcI621Crt Then
                    QVWI.CF_AcI621Crt = CustomCondition("AcI621Crt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    QVWI.CFNotSet_AcI621Crt = False
                End If
                ConditionMet = QVWI.CF_AcI621Crt
            End If
        End If
        If Not ConditionMet Then
            ConditionMet = (AssemblyID = 31) AndAlso (QVWI.QV2_UnitType_UnitTypeAnswer = "Slab Only") AndAlso (QVWI.QV4_Hardware_HingeTypeAnswer <> "None")
            If ConditionMet Then
                If QVWI.CFNotSet_AcI621Clt Then
                    QVWI.CF_AcI621Clt = CustomCondition("AcI621Clt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    QVWI.CFNotSet_AcI621Clt = False
                End If
                ConditionMet = QVWI.CF_AcI621Clt
            End If
        End If
        If Not ConditionMet Then
            ConditionMet = (AssemblyID = 31) AndAlso (QVWI.QV2_UnitType_UnitTypeAnswer = "Slab Only") AndAlso (QVWI.QV4_Hardware_HingeTypeAnswer <> "None")
            If ConditionMet Then
                If QVWI.CFNotSet_AcI621Crt Then
                    QVWI.CF_AcI621Crt = CustomCondition("AcI621Crt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    QVWI.CFNotSet_AcI621Crt = False
                End If
                ConditionMet = QVWI.CF_AcI621Crt
            End If
        End If
        If Not ConditionMet Then
            ConditionMet = (AssemblyID = 32) AndAlso (QVWI.QV2_UnitType_UnitTypeAnswer = "Slab Only") AndAlso (QVWI.QV4_Hardware_HingeTypeAnswer <> "None")
            If ConditionMet Then
                If QVWI.CFNotSet_AcI621Clt Then
                    QVWI.CF_AcI621Clt = CustomCondition("AcI621Clt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    QVWI.CFNotSet_AcI621Clt = False
                End If
                ConditionMet = QVWI.CF_AcI621Clt
            End If
        End If
        If Not ConditionMet Then
            ConditionMet = (AssemblyID = 32) AndAlso (QVWI.QV2_UnitType_UnitTypeAnswer = "Slab Only") AndAlso (QVWI.QV4_Hardware_HingeTypeAnswer <> "None")
            If ConditionMet Then
                If QVWI.CFNotSet_AcI621Crt Then
                    QVWI.CF_AcI621Crt = CustomCondition("AcI621Crt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    QVWI.CFNotSet_AcI621Crt = False
                End If
                ConditionMet = QVWI.CF_AcI621Crt
            End If
        End If
        If Not ConditionMet Then
            ConditionMet = (AssemblyID = 52) AndAlso (QVWI.QV2_UnitType_UnitTypeAnswer = "Slab Only") AndAlso (QVWI.QV4_Hardware_HingeTypeAnswer <> "None")
            If ConditionMet Then
                If QVWI.CFNotSet_AcI621Clt Then
                    QVWI.CF_AcI621Clt = CustomCondition("AcI621Clt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    QVWI.CFNotSet_AcI621Clt = False
                End If
                ConditionMet = QVWI.CF_AcI621Clt
            End If
        End If
        If Not ConditionMet Then
            ConditionMet = (AssemblyID = 52) AndAlso (QVWI.QV2_UnitType_UnitTypeAnswer = "Slab Only") AndAlso (QVWI.QV4_Hardware_HingeTypeAnswer <> "None")
            If ConditionMet Then
                If QVWI.CFNotSet_AcI621Crt Then
                    QVWI.CF_AcI621Crt = CustomCondition("AcI621Crt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    QVWI.CFNotSet_AcI621Crt = False
                End If
                ConditionMet = QVWI.CF_AcI621Crt
            End If
        End If
        ' An inclusion here overrides the ICAP28 exclusion above. If ICAP28 was true, the result
        ' is already True and only the log entry is added.
        If ConditionMet Then
            NeedToInclude = True
            AddHistoryLogEntryFilterRule(54013, CStr(NeedToInclude), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleIncluded, BomHistoryTargets.Part)
        End If
        Return NeedToInclude
        ' -------- AWE CodeSection for Case 22 End ----------
    End Function

    ''' <summary>
    ''' Runs hinge and configuration rules in order, each able to overwrite the flag, so the last
    ''' matching rule decides the result. Assemblies 15 and 16 can only be excluded here, and the
    ''' rules for assembly 29 only set inclusion.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case23(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        Dim NeedToInclude As Boolean = True

        Dim QVWI As New WindowInfo_WNPE23(SourceWindow)

        ' -------- AWE CodeSection for Case 23 Start --------
        If ((AssemblyID = 16) AndAlso (QVWI.QV2_UnitType_OperationVentingAnswer = "Left Hinged")) Then
            NeedToInclude = False
            AddHistoryLogEntryFilterRule(1422, CStr(NeedToInclude), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleExcluded, BomHistoryTargets.Part)
        End If
        If ((AssemblyID = 15) AndAlso (QVWI.QV2_UnitType_OperationVentingAnswer = "Right Hinged")) Then
            NeedToInclude = False
            AddHistoryLogEntryFilterRule(1423, CStr(NeedToInclude), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleExcluded, BomHistoryTargets.Part)
        End If
        ' Assembly 15 is also excluded for either fixed-sidelite configuration, independently of
        ' the opening answer checked above. Example: AssemblyID 15 with "Fixed Sidelite / Left
        ' Hinged" returns False with one entry, or with two if the opening is also right hinged.
        If ((AssemblyID = 15) AndAlso (QVWI.QV3_UnitType_ConfigurationOperationVentingAnswer = "Fixed Sidelite / Left Hinged")) Then
            NeedToInclude = False
            AddHistoryLogEntryFilterRule(6523, CStr(NeedToInclude), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleExcluded, BomHistoryTargets.Part)
        End If
        If ((AssemblyID = 15) AndAlso (QVWI.QV3_UnitType_ConfigurationOperationVentingAnswer = "Fixed Sidelite / Right Hinged")) Then
            NeedToInclude = False
            AddHistoryLogEntryFilterRule(6524, CStr(NeedToInclude), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleExcluded, BomHistoryTargets.Part)
        End If
        ' No rule in this function excludes assembly 29. These five rules therefore leave the
        ' result True, and their visible effect is the history entry naming which configuration
        ' matched.
        If ((AssemblyID = 29) AndAlso (QVWI.QV3_UnitType_ConfigurationOperationVentingAnswer = "Fixed Sidelite / Left Hinged")) Then
            NeedToInclude = True
            AddHistoryLogEntryFilterRule(7738, CStr(NeedToInclude), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleIncluded, BomHistoryTargets.Part)
        End If
        If ((AssemblyID = 29) AndAlso (QVWI.QV3_UnitType_ConfigurationOperationVentingAnswer = "Right Hinged / Fixed Sidelite")) Then
            NeedToInclude = True
            AddHistoryLogEntryFilterRule(7739, CStr(NeedToInclude), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleIncluded, BomHistoryTargets.Part)
        End If
        If ((AssemblyID = 29) AndAlso (QVWI.QV3_UnitType_ConfigurationOperationVentingAnswer = "Fixed Sidelite / Left Hinged / Fixed Sidelite")) Then
            NeedToInclude = True
            AddHistoryLogEntryFilterRule(7740, CStr(NeedToInclude), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleIncluded, BomHistoryTargets.Part)
        End If
        If ((AssemblyID = 29) AndAlso (QVWI.QV3_UnitType_ConfigurationOperationVentingAnswer = "Fixed Sidelite / Left Hinged / Semi Oper SL")) Then
            NeedToInclude = True
            AddHistoryLogEntryFilterRule(7741, CStr(NeedToInclude), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleIncluded, BomHistoryTargets.Part)
        End If
        If ((AssemblyID = 29) AndAlso (QVWI.QV3_UnitType_ConfigurationOperationVentingAnswer = "Semi Oper SL / Right Hinged / Fixed Sidelite")) Then
            NeedToInclude = True
            AddHistoryLogEntryFilterRule(7742, CStr(NeedToInclude), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleIncluded, BomHistoryTargets.Part)
        End If
        Return NeedToInclude
        ' -------- AWE CodeSection for Case 23 End ----------
    End Function

    ''' <summary>
    ''' Excludes the part when the IsGlassMouldingShaped custom condition is true and keeps it
    ''' otherwise.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case26(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean

        Dim NeedToInclude As Boolean = True

        Dim QVWI As New WindowInfo_WNPE26(SourceWindow)

        ' -------- AWE CodeSection for Case 26 Start --------
        If QVWI.CFNotSet_IsGlassMouldingShaped Then
            QVWI.CF_IsGlassMouldingShaped = CustomCondition("IsGlassMouldingShaped", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            QVWI.CFNotSet_IsGlassMouldingShaped = False
        End If
        If (QVWI.CF_IsGlassMouldingShaped) Then
            NeedToInclude = False
            AddHistoryLogEntryFilterRule(50705, CStr(NeedToInclude), AssemblyID, -1, PartID, -1, BomHistoryActions.FilterRuleExcluded, BomHistoryTargets.Part)
        End If
        Return NeedToInclude
        ' -------- AWE CodeSection for Case 26 End ----------
    End Function

#End Region

#Region "PartBreakDownFormulae Condition Methods"

#End Region

End Class
