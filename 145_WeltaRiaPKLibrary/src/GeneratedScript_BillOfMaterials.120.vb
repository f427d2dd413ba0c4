' Decides, for one window, whether a given assembly and routing code pair stays in the bill of
' materials. Each case function wraps the source window in its own WindowInfo type, starts from
' Include = True and applies its rules in order. A matching rule overwrites Include and logs a
' history entry with the rule number and an Include or Exclude action, so the last matching rule
' decides the result. Custom conditions are evaluated only when a rule reaches them, and the
' result is cached on the wrapper by clearing its CFNotSet flag. The _R helpers receive the
' running result and the same wrapper, and return that result either unchanged or set to False.
Imports ZALDETIA.DataEngine
Imports ZALDETIA.DataAccessInterface
Imports WeltaRia.CustomAPI

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "AssemblyRoutingCodeFiltering - Performs filtering logic for assemblies based on routing codes"
    ''' <summary>
    ''' Keeps the pair only for slider doors and slider door sidelites. The nested test evaluates
    ''' IsThisASliderDoorSidelite only when the window is not a slider door. For example, a window
    ''' that is a sidelite but not a door fails the first test, passes the second and stays included
    ''' without any log entry.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case114(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim Include As Boolean = True
        Dim aw As AWindow = SourceWindow
        ' The wrapper is created inline because nothing outside this With block needs it, so any
        ' cached condition lives only for this call.
        With New WindowInfo_WNRCE114(aw)
            If .CFNotSet_IsThisASliderDoor Then
                ' The CF value and its not-set flag are updated as a pair. If the flag were not
                ' cleared, the condition would be evaluated again on every check.
                .CF_IsThisASliderDoor = CustomCondition("IsThisASliderDoor", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_IsThisASliderDoor = False
            End If
            If Not .CF_IsThisASliderDoor Then
                If .CFNotSet_IsThisASliderDoorSidelite Then
                    .CF_IsThisASliderDoorSidelite = CustomCondition("IsThisASliderDoorSidelite", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_IsThisASliderDoorSidelite = False
                End If
                If Not .CF_IsThisASliderDoorSidelite Then
                    Include = False
                    ' Only excluding rules are logged here. A window that is kept gets no entry
                    ' from this case.
                    AddHistoryLogEntryFilterRule(72548, Include, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Exclude, BomHistoryTargets.Window)
                End If
            End If
        End With
        Return Include
    End Function

    ''' <summary>
    ''' Applies five rules in sequence, each able to overwrite the previous result. The
    ''' glazing-method include rule can be undone by the stain and paint rule that follows it. The
    ''' frame-extensions rule runs last, so it excludes assemblies 126 to 129 whatever the earlier
    ''' rules decided.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case115(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim Include As Boolean = True
        Dim aw As AWindow = SourceWindow
        ' Held in a named variable so the helper for product types 24 to 26 gets the same wrapper,
        ' including any condition values already cached on it.
        Dim winInfo As New WindowInfo_WNRCE115(aw)
        With winInfo
            ' AndAlso binds tighter than OrElse, so this reads as four clauses of the form
            ' "AssemblyID is N and the glazing answer is none of the four listed values".
            ' Assemblies 18, 36, 37 and 38 are excluded unless the answer is mini-blinds or one of
            ' the three elevation-vent values. Other assembly IDs are never affected by this rule.
            If AssemblyID = 18 AndAlso Not .QV2_DoorPanel_StandardGlazingMethodAnswer = "Mini-Blinds, Raise/Lower and Tilt, Low E" AndAlso Not .QV2_DoorPanel_StandardGlazingMethodAnswer = "Elevation Vent" AndAlso Not .QV2_DoorPanel_StandardGlazingMethodAnswer = "Elevation Vent With Georgian Grills" AndAlso Not .QV2_DoorPanel_StandardGlazingMethodAnswer = "Elevation Vent With Rectangular Grills" OrElse AssemblyID = 36 AndAlso Not .QV2_DoorPanel_StandardGlazingMethodAnswer = "Mini-Blinds, Raise/Lower and Tilt, Low E" AndAlso Not .QV2_DoorPanel_StandardGlazingMethodAnswer = "Elevation Vent" AndAlso Not .QV2_DoorPanel_StandardGlazingMethodAnswer = "Elevation Vent With Georgian Grills" AndAlso Not .QV2_DoorPanel_StandardGlazingMethodAnswer = "Elevation Vent With Rectangular Grills" OrElse AssemblyID = 37 AndAlso Not .QV2_DoorPanel_StandardGlazingMethodAnswer = "Mini-Blinds, Raise/Lower and Tilt, Low E" AndAlso Not .QV2_DoorPanel_StandardGlazingMethodAnswer = "Elevation Vent" AndAlso Not .QV2_DoorPanel_StandardGlazingMethodAnswer = "Elevation Vent With Georgian Grills" AndAlso Not .QV2_DoorPanel_StandardGlazingMethodAnswer = "Elevation Vent With Rectangular Grills" OrElse AssemblyID = 38 AndAlso Not .QV2_DoorPanel_StandardGlazingMethodAnswer = "Mini-Blinds, Raise/Lower and Tilt, Low E" AndAlso Not .QV2_DoorPanel_StandardGlazingMethodAnswer = "Elevation Vent" AndAlso Not .QV2_DoorPanel_StandardGlazingMethodAnswer = "Elevation Vent With Georgian Grills" AndAlso Not .QV2_DoorPanel_StandardGlazingMethodAnswer = "Elevation Vent With Rectangular Grills" Then
                Include = False
                AddHistoryLogEntryFilterRule(72643, Include, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Exclude, BomHistoryTargets.Window)
            End If
            ' Mini-blinds is one of the answers exempted by the previous rule, so Include is still
            ' True when this rule matches. Its visible effect is an Include entry in the history
            ' log.
            If AssemblyID = 18 AndAlso .QV2_DoorPanel_StandardGlazingMethodAnswer = "Mini-Blinds, Raise/Lower and Tilt, Low E" OrElse AssemblyID = 36 AndAlso .QV2_DoorPanel_StandardGlazingMethodAnswer = "Mini-Blinds, Raise/Lower and Tilt, Low E" OrElse AssemblyID = 37 AndAlso .QV2_DoorPanel_StandardGlazingMethodAnswer = "Mini-Blinds, Raise/Lower and Tilt, Low E" OrElse AssemblyID = 38 AndAlso .QV2_DoorPanel_StandardGlazingMethodAnswer = "Mini-Blinds, Raise/Lower and Tilt, Low E" Then
                Include = True
                AddHistoryLogEntryFilterRule(72642, Include, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Include, BomHistoryTargets.Window)
            End If
            ' HasPaintedParts is evaluated only for windows that are not stained. The pair is
            ' excluded only when both conditions are false, and this overrides an Include set by
            ' the mini-blinds rule.
            If .CFNotSet_IsAnyWindowStained Then
                .CF_IsAnyWindowStained = CustomCondition("IsAnyWindowStained", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_IsAnyWindowStained = False
            End If
            If Not .CF_IsAnyWindowStained Then
                If .CFNotSet_HasPaintedParts Then
                    .CF_HasPaintedParts = CustomCondition("HasPaintedParts", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_HasPaintedParts = False
                End If
                If Not .CF_HasPaintedParts Then
                    Include = False
                    AddHistoryLogEntryFilterRule(72640, Include, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Exclude, BomHistoryTargets.Window)
                End If
            End If
            ' The helper receives the current Include value and can only keep it or set it to
            ' False.
            If .iBasePType = 24 OrElse .iBasePType = 25 OrElse .iBasePType = 26 Then
                Include = CSAssemblyRoutingCodeFiltering_Case115_R73147(SourceWindow, AssemblyID, RoutingCodeID, Include, winInfo)
            End If
            ' The same answer is tested for each of four assembly IDs, so the rule amounts to
            ' assemblies 126 to 129 combined with Frame Extensions.
            If AssemblyID = 126 AndAlso .QV4_UnitType_UnitTypeAnswer = "Frame Extensions" OrElse AssemblyID = 127 AndAlso .QV4_UnitType_UnitTypeAnswer = "Frame Extensions" OrElse AssemblyID = 128 AndAlso .QV4_UnitType_UnitTypeAnswer = "Frame Extensions" OrElse AssemblyID = 129 AndAlso .QV4_UnitType_UnitTypeAnswer = "Frame Extensions" Then
                Include = False
                AddHistoryLogEntryFilterRule(73083, Include, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Exclude, BomHistoryTargets.Window)
            End If
        End With
        Return Include
    End Function
    ''' <summary>
    ''' For a Glass Only unit, every assembly outside 183 to 197 (the fifteen IDs listed) is
    ''' excluded. For example, AssemblyID 200 returns False, while 190 returns rc unchanged. For any
    ''' other unit-type answer, the incoming rc is returned as given.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case115_R73147(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNRCE115) As Boolean
        If Not AssemblyID = 185 AndAlso Not AssemblyID = 188 AndAlso Not AssemblyID = 189 AndAlso Not AssemblyID = 191 AndAlso Not AssemblyID = 190 AndAlso Not AssemblyID = 192 AndAlso Not AssemblyID = 183 AndAlso Not AssemblyID = 186 AndAlso Not AssemblyID = 184 AndAlso Not AssemblyID = 187 AndAlso Not AssemblyID = 196 AndAlso Not AssemblyID = 195 AndAlso Not AssemblyID = 197 AndAlso Not AssemblyID = 193 AndAlso Not AssemblyID = 194 AndAlso winProps.QV4_UnitType_UnitTypeAnswer = "Glass Only" Then
            rc = False
            AddHistoryLogEntryFilterRule(73146, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Exclude, BomHistoryTargets.Window)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Both rules only exclude, so the pair is dropped if either one matches. A window that matches
    ''' both gets two log entries.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case117(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim Include As Boolean = True
        Dim aw As AWindow = SourceWindow
        With New WindowInfo_WNRCE117(aw)
            ' AndAlso binds tighter than OrElse: the rule fires if short description 22 is in
            ' ShortDescriptionIDList, or if product type 39 has either the Full Lite or the PVC
            ' Direct Set sidelite option. The list check does not depend on the window wrapper at
            ' all.
            If ShortDescriptionIDList.Contains(22) OrElse .iPType = 39 AndAlso .QV2_UnitType_DirectSetSideliteOptionsAnswer = "Full Lite" OrElse .iPType = 39 AndAlso .QV2_UnitType_DirectSetSideliteOptionsAnswer = "PVC Direct Set" Then
                Include = False
                AddHistoryLogEntryFilterRule(72787, Include, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Exclude, BomHistoryTargets.Window)
            End If
            ' Glass-only and glass-moulding-only units never keep this routing code.
            If .QV3_UnitType_UnitTypeAnswer = "Glass Only" OrElse .QV3_UnitType_UnitTypeAnswer = "Glass Moulding Only" Then
                Include = False
                AddHistoryLogEntryFilterRule(72789, Include, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Exclude, BomHistoryTargets.Window)
            End If
        End With
        Return Include
    End Function

    ''' <summary>
    ''' Keeps the pair only when the base product type contains "Sliding", compared
    ''' case-insensitively. A null or empty base type counts as non-matching and is excluded. For
    ''' example, a base type of "sliding door" stays included, while "Casement" is dropped.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case111(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim Include As Boolean = True
        Dim aw As AWindow = SourceWindow
        With New WindowInfo_WNRCE111(aw)
            ' The IsNullOrEmpty check comes first so that IndexOf is never called on a null
            ' string.
            If Not (Not String.IsNullOrEmpty(.sBasePType) AndAlso .sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
                Include = False
                AddHistoryLogEntryFilterRule(69077, Include, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Exclude, BomHistoryTargets.Window)
            End If
        End With
        Return Include
    End Function

    ''' <summary>
    ''' Only series 19 and 24 keep this routing code. Every other series ID is excluded.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case108(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim Include As Boolean = True
        Dim aw As AWindow = SourceWindow
        With New WindowInfo_WNRCE108(aw)
            If Not .iSeriesID = 19 AndAlso Not .iSeriesID = 24 Then
                Include = False
                AddHistoryLogEntryFilterRule(69110, Include, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Exclude, BomHistoryTargets.Window)
            End If
        End With
        Return Include
    End Function

    ''' <summary>
    ''' Four independent exclusion rules, all applied in turn. Any match gives False, and each match
    ''' adds its own log entry.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case109(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim Include As Boolean = True
        Dim aw As AWindow = SourceWindow
        With New WindowInfo_WNRCE109(aw)
            ' A strict comparison against a Single literal: a frame width of exactly 94.25 stays
            ' included, while 94.26 is excluded.
            If .DV1_FrameWidthValue > 94.25F Then
                Include = False
                AddHistoryLogEntryFilterRule(69112, Include, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Exclude, BomHistoryTargets.Window)
            End If
            If .iSeriesID = 1 OrElse .iSeriesID = 18 OrElse .iSeriesID = 19 OrElse .iSeriesID = 24 Then
                Include = False
                AddHistoryLogEntryFilterRule(69113, Include, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Exclude, BomHistoryTargets.Window)
            End If
            If .QV3_UnitType_UnitTypeAnswer = "Frame Extensions" Then
                Include = False
                AddHistoryLogEntryFilterRule(73069, Include, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Exclude, BomHistoryTargets.Window)
            End If
            If .QV4_UnitType_AssemblyAnswer = "Knocked Down" Then
                Include = False
                AddHistoryLogEntryFilterRule(88317, Include, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Exclude, BomHistoryTargets.Window)
            End If
        End With
        Return Include
    End Function

    ''' <summary>
    ''' Series 1 is handed to the helper; every other series is excluded. The two guards are
    ''' complementary, so exactly one of them runs for any window.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case110(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim Include As Boolean = True
        Dim aw As AWindow = SourceWindow
        ' Named so the helper can receive the same wrapper instance.
        Dim winInfo As New WindowInfo_WNRCE110(aw)
        With winInfo
            If Not .iSeriesID = 1 Then
                Include = False
                AddHistoryLogEntryFilterRule(69081, Include, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Exclude, BomHistoryTargets.Window)
            End If
            If .iSeriesID = 1 Then
                Include = CSAssemblyRoutingCodeFiltering_Case110_R72129(SourceWindow, AssemblyID, RoutingCodeID, Include, winInfo)
            End If
        End With
        Return Include
    End Function
    ''' <summary>
    ''' Excludes assemblies 200 to 209, 211 and 212 for series-1 windows. Assembly 210 is not in the
    ''' list, so for example 210 returns rc unchanged while 211 returns False.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case110_R72129(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNRCE110) As Boolean
        If AssemblyID = 203 OrElse AssemblyID = 205 OrElse AssemblyID = 202 OrElse AssemblyID = 206 OrElse AssemblyID = 204 OrElse AssemblyID = 207 OrElse AssemblyID = 200 OrElse AssemblyID = 208 OrElse AssemblyID = 201 OrElse AssemblyID = 209 OrElse AssemblyID = 211 OrElse AssemblyID = 212 Then
            rc = False
            AddHistoryLogEntryFilterRule(72128, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Exclude, BomHistoryTargets.Window)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Requires series 1 and excludes product type 83. A window that fails both rules is logged
    ''' twice, but the result is the same False.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case106(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim Include As Boolean = True
        Dim aw As AWindow = SourceWindow
        With New WindowInfo_WNRCE106(aw)
            If Not .iSeriesID = 1 Then
                Include = False
                AddHistoryLogEntryFilterRule(69083, Include, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Exclude, BomHistoryTargets.Window)
            End If
            If .iPType = 83 Then
                Include = False
                AddHistoryLogEntryFilterRule(75455, Include, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Exclude, BomHistoryTargets.Window)
            End If
        End With
        Return Include
    End Function

    ''' <summary>
    ''' Keeps the pair only for series 18.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case78(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim Include As Boolean = True
        Dim aw As AWindow = SourceWindow
        With New WindowInfo_WNRCE78(aw)
            If Not .iSeriesID = 18 Then
                Include = False
                AddHistoryLogEntryFilterRule(69085, Include, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Exclude, BomHistoryTargets.Window)
            End If
        End With
        Return Include
    End Function

    ''' <summary>
    ''' Applies the same series-18 test as case 78, but logs it under its own rule number.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case80(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim Include As Boolean = True
        Dim aw As AWindow = SourceWindow
        With New WindowInfo_WNRCE80(aw)
            If Not .iSeriesID = 18 Then
                Include = False
                AddHistoryLogEntryFilterRule(69086, Include, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Exclude, BomHistoryTargets.Window)
            End If
        End With
        Return Include
    End Function

    ''' <summary>
    ''' Series 4, 5, 21 and 22 go on to the helper; all other series are excluded. The guards are
    ''' complementary, so Include is still True whenever the helper runs.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case107(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer) As Boolean
        Dim Include As Boolean = True
        Dim aw As AWindow = SourceWindow
        ' Named so the helper can read the wrapper's answers and cache DoesPanelFitInRobot on it.
        Dim winInfo As New WindowInfo_WNRCE107(aw)
        With winInfo
            If Not .iSeriesID = 4 AndAlso Not .iSeriesID = 5 AndAlso Not .iSeriesID = 21 AndAlso Not .iSeriesID = 22 Then
                Include = False
                AddHistoryLogEntryFilterRule(69103, Include, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Exclude, BomHistoryTargets.Window)
            End If
            If .iSeriesID = 5 OrElse .iSeriesID = 4 OrElse .iSeriesID = 21 OrElse .iSeriesID = 22 Then
                Include = CSAssemblyRoutingCodeFiltering_Case107_R69138(SourceWindow, AssemblyID, RoutingCodeID, Include, winInfo)
            End If
        End With
        Return Include
    End Function
    ''' <summary>
    ''' Applies two further exclusion rules for the accepted series. An assembled unit excludes
    ''' every assembly except 381. Door models other than Embossed or Flat are excluded when the
    ''' panel does not fit in the robot.
    ''' </summary>
    Private Function CSAssemblyRoutingCodeFiltering_Case107_R69138(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal RoutingCodeID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNRCE107) As Boolean
        If Not AssemblyID = 381 AndAlso winProps.QV2_UnitType_AssemblyAnswer = "Assembled" Then
            rc = False
            AddHistoryLogEntryFilterRule(69120, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Exclude, BomHistoryTargets.Window)
        End If
        ' Embossed and Flat models skip the robot check entirely, so DoesPanelFitInRobot is
        ' evaluated only for the other models.
        If winProps.QV4_Garden_DoorModelAnswer <> "Embossed" AndAlso winProps.QV4_Garden_DoorModelAnswer <> "Flat" Then
            If winProps.CFNotSet_DoesPanelFitInRobot Then
                ' Cached on the shared wrapper, so the condition is not evaluated again if this
                ' wrapper is checked later.
                winProps.CF_DoesPanelFitInRobot = CustomCondition("DoesPanelFitInRobot", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_DoesPanelFitInRobot = False
            End If
            If Not winProps.CF_DoesPanelFitInRobot Then
                rc = False
                AddHistoryLogEntryFilterRule(69137, rc, AssemblyID, -1, -1, RoutingCodeID, BomHistoryActions.Exclude, BomHistoryTargets.Window)
            End If
        End If
        Return rc
    End Function
#End Region

End Class
