' Decides, for one rule set at a time, whether a bill-of-materials assembly applies to a window.
' Each function reads answers from a window-info object built for its case and tests them against
' fixed lists of accepted or rejected values. Every function starts from a passing result and runs
' its rules in order without stopping at the first failure. Each failing rule that matches turns
' the result false and logs its own rule ID through AddHistoryLogEntryFilterRule, so the history
' shows every reason an assembly was dropped. One function ends with an including rule that forces
' the result back to true after earlier failures.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
 
#Region " WinTools Generated Assembly Filtering Functions "

    '!GENERATED
    Private Function CSAssemblyFiltering_Case12(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        'Array Name(s): WNAE12
        Dim returnVal As Boolean = True
        With SourceWindow
            ' A new wrapper is built from SourceWindow on every call and exposes the question
            ' answers this rule set reads; each case uses its own wrapper type, so the property
            ' names and QV numbers differ from case to case.
            Dim CurrentWindowInfo As New WindowInfo_WNAE12(SourceWindow)
            ' When ShortDescriptionIDList holds 21, the assembly survives this rule only if the
            ' base product type is CustomTube or the mulling method answer is exactly "Box to Box
            ' - Modular". If the list lacks 21, AndAlso stops at the first test, so the rule never
            ' fires and the answers are not read.
            If ShortDescriptionIDList.Contains(21) AndAlso CurrentWindowInfo.iBasePType <> ProductTypes.CustomTube AndAlso CurrentWindowInfo.QV2_UnitType_MullingConstructionMethodAnswer <> "Box to Box - Modular" Then
                returnVal = False
                ' The log call comes after returnVal is set, so the entry records the false
                ' outcome under this rule's ID; later rules still run, so one assembly can collect
                ' several failure entries from a single call.
                AddHistoryLogEntryFilterRule(26837, returnVal, AssemblyID, -1, -1, -1, BomHistoryActions.AssemblyFilterFailed, BomHistoryTargets.Assembly)
            End If
            ' Accepted unit types are the five exact strings plus any answer containing "Post" in
            ' any letter case, e.g. "Corner post". The IsNullOrEmpty guard must stay before
            ' IndexOf, because IndexOf on a Nothing string throws. With the guard, a Nothing or
            ' empty answer just fails the rule, since VB string <> treats Nothing like "" and that
            ' matches none of the listed values.
            If CurrentWindowInfo.QV3_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso _
               CurrentWindowInfo.QV3_UnitType_UnitTypeAnswer <> "Frame Only" AndAlso _
               CurrentWindowInfo.QV3_UnitType_UnitTypeAnswer <> "Interior Capping" AndAlso _
               CurrentWindowInfo.QV3_UnitType_UnitTypeAnswer <> "Exterior Capping" AndAlso _
               Not (Not String.IsNullOrEmpty(CurrentWindowInfo.QV3_UnitType_UnitTypeAnswer) AndAlso CurrentWindowInfo.QV3_UnitType_UnitTypeAnswer.IndexOf("Post", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso _
               CurrentWindowInfo.QV3_UnitType_UnitTypeAnswer <> "Sill Extension" Then
                returnVal = False
                AddHistoryLogEntryFilterRule(54003, returnVal, AssemblyID, -1, -1, -1, BomHistoryActions.AssemblyFilterFailed, BomHistoryTargets.Assembly)
            End If
            ' An exact "Economy" answer rejects the assembly even if both earlier rules passed;
            ' any other answer, an empty one included, leaves returnVal as it was.
            If CurrentWindowInfo.QV4_UnitType_CommodityDoorAnswer = "Economy" Then
                returnVal = False
                AddHistoryLogEntryFilterRule(76121, returnVal, AssemblyID, -1, -1, -1, BomHistoryActions.AssemblyFilterFailed, BomHistoryTargets.Assembly)
            End If
        End With
        ' False if any of the three rules fired, true otherwise; rule order changes only the order
        ' of the log entries, not the result.
        Return returnVal
    End Function
    '!GENERATED
    Private Function CSAssemblyFiltering_Case13(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        'Array Name(s): WNAE13
        Dim returnVal As Boolean = True
        With SourceWindow
            Dim CurrentWindowInfo As New WindowInfo_WNAE13(SourceWindow)
            ' Same ShortDescriptionIDList 21 gate as the other unit-type cases, logged under this
            ' case's own rule ID.
            If ShortDescriptionIDList.Contains(21) AndAlso CurrentWindowInfo.iBasePType <> ProductTypes.CustomTube AndAlso CurrentWindowInfo.QV2_UnitType_MullingConstructionMethodAnswer <> "Box to Box - Modular" Then
                returnVal = False
                AddHistoryLogEntryFilterRule(26831, returnVal, AssemblyID, -1, -1, -1, BomHistoryActions.AssemblyFilterFailed, BomHistoryTargets.Assembly)
            End If
            ' Passes only for "Complete Unit", "Head" or "Frame Only"; any other answer, including
            ' a blank one, fails and logs 60534.
            If CurrentWindowInfo.QV3_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso _
               CurrentWindowInfo.QV3_UnitType_UnitTypeAnswer <> "Head" AndAlso _
               CurrentWindowInfo.QV3_UnitType_UnitTypeAnswer <> "Frame Only" Then
                returnVal = False
                AddHistoryLogEntryFilterRule(60534, returnVal, AssemblyID, -1, -1, -1, BomHistoryActions.AssemblyFilterFailed, BomHistoryTargets.Assembly)
            End If
        End With
        Return returnVal
    End Function
    '!GENERATED
    Private Function CSAssemblyFiltering_Case14(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        'Array Name(s): WNAE14
        Dim returnVal As Boolean = True
        With SourceWindow
            Dim CurrentWindowInfo As New WindowInfo_WNAE14(SourceWindow)
            ' Same ID 21 gate, logged as 26834.
            If ShortDescriptionIDList.Contains(21) AndAlso CurrentWindowInfo.iBasePType <> ProductTypes.CustomTube AndAlso CurrentWindowInfo.QV2_UnitType_MullingConstructionMethodAnswer <> "Box to Box - Modular" Then
                returnVal = False
                AddHistoryLogEntryFilterRule(26834, returnVal, AssemblyID, -1, -1, -1, BomHistoryActions.AssemblyFilterFailed, BomHistoryTargets.Assembly)
            End If
            ' "Plywood Sill" rejects regardless of unit type; the unit-type rule below still runs
            ' and may log a second failure.
            If CurrentWindowInfo.QV4_Frame_SillTypeAnswer = "Plywood Sill" Then
                returnVal = False
                AddHistoryLogEntryFilterRule(60318, returnVal, AssemblyID, -1, -1, -1, BomHistoryActions.AssemblyFilterFailed, BomHistoryTargets.Assembly)
            End If
            ' This wrapper exposes unit type as QV5 rather than QV3; accepted values are "Complete
            ' Unit", "Sill" and "Frame Only". Example: a "Head" answer with a "Plywood Sill" sill
            ' type fails twice, logging 60318 and then 60533, and returns false.
            If CurrentWindowInfo.QV5_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso _
               CurrentWindowInfo.QV5_UnitType_UnitTypeAnswer <> "Sill" AndAlso _
               CurrentWindowInfo.QV5_UnitType_UnitTypeAnswer <> "Frame Only" Then
                returnVal = False
                AddHistoryLogEntryFilterRule(60533, returnVal, AssemblyID, -1, -1, -1, BomHistoryActions.AssemblyFilterFailed, BomHistoryTargets.Assembly)
            End If
        End With
        Return returnVal
    End Function
    '!GENERATED
    Private Function CSAssemblyFiltering_Case15(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        'Array Name(s): WNAE15
        Dim returnVal As Boolean = True
        With SourceWindow
            Dim CurrentWindowInfo As New WindowInfo_WNAE15(SourceWindow)
            If ShortDescriptionIDList.Contains(21) AndAlso CurrentWindowInfo.iBasePType <> ProductTypes.CustomTube AndAlso CurrentWindowInfo.QV2_UnitType_MullingConstructionMethodAnswer <> "Box to Box - Modular" Then
                returnVal = False
                AddHistoryLogEntryFilterRule(26832, returnVal, AssemblyID, -1, -1, -1, BomHistoryActions.AssemblyFilterFailed, BomHistoryTargets.Assembly)
            End If
            ' Accepts "Complete Unit", "Left Jamb" or "Frame Only"; a "Right Jamb" answer fails
            ' here and logs 60531.
            If CurrentWindowInfo.QV3_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso _
               CurrentWindowInfo.QV3_UnitType_UnitTypeAnswer <> "Left Jamb" AndAlso _
               CurrentWindowInfo.QV3_UnitType_UnitTypeAnswer <> "Frame Only" Then
                returnVal = False
                AddHistoryLogEntryFilterRule(60531, returnVal, AssemblyID, -1, -1, -1, BomHistoryActions.AssemblyFilterFailed, BomHistoryTargets.Assembly)
            End If
        End With
        Return returnVal
    End Function
    '!GENERATED
    Private Function CSAssemblyFiltering_Case16(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        'Array Name(s): WNAE16
        Dim returnVal As Boolean = True
        With SourceWindow
            Dim CurrentWindowInfo As New WindowInfo_WNAE16(SourceWindow)
            If ShortDescriptionIDList.Contains(21) AndAlso CurrentWindowInfo.iBasePType <> ProductTypes.CustomTube AndAlso CurrentWindowInfo.QV2_UnitType_MullingConstructionMethodAnswer <> "Box to Box - Modular" Then
                returnVal = False
                AddHistoryLogEntryFilterRule(26833, returnVal, AssemblyID, -1, -1, -1, BomHistoryActions.AssemblyFilterFailed, BomHistoryTargets.Assembly)
            End If
            ' Mirror of the left-jamb case: accepts "Complete Unit", "Right Jamb" or "Frame Only";
            ' failures log 60532.
            If CurrentWindowInfo.QV3_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso _
               CurrentWindowInfo.QV3_UnitType_UnitTypeAnswer <> "Right Jamb" AndAlso _
               CurrentWindowInfo.QV3_UnitType_UnitTypeAnswer <> "Frame Only" Then
                returnVal = False
                AddHistoryLogEntryFilterRule(60532, returnVal, AssemblyID, -1, -1, -1, BomHistoryActions.AssemblyFilterFailed, BomHistoryTargets.Assembly)
            End If
        End With
        Return returnVal
    End Function
    '!GENERATED
    Private Function CSAssemblyFiltering_Case17(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        'Array Name(s): WNAE17
        Dim returnVal As Boolean = True
        With SourceWindow
            Dim CurrentWindowInfo As New WindowInfo_WNAE17(SourceWindow)
            ' Unlike most rules here, this one lists rejected values. "None" or "Panel 2" through
            ' "Panel 4" fail, while any other panel answer, including a blank one, passes.
            If CurrentWindowInfo.QV2_DoorPanel_PanelNeededAnswer = "None" OrElse _
               CurrentWindowInfo.QV2_DoorPanel_PanelNeededAnswer = "Panel 2" OrElse _
               CurrentWindowInfo.QV2_DoorPanel_PanelNeededAnswer = "Panel 3" OrElse _
               CurrentWindowInfo.QV2_DoorPanel_PanelNeededAnswer = "Panel 4" Then
                returnVal = False
                AddHistoryLogEntryFilterRule(54197, returnVal, AssemblyID, -1, -1, -1, BomHistoryActions.AssemblyFilterFailed, BomHistoryTargets.Assembly)
            End If
            ' Five accepted unit types; anything else, e.g. "Frame Only", fails and logs 54388.
            If CurrentWindowInfo.QV4_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso _
               CurrentWindowInfo.QV4_UnitType_UnitTypeAnswer <> "Slab Only" AndAlso _
               CurrentWindowInfo.QV4_UnitType_UnitTypeAnswer <> "Sweep" AndAlso _
               CurrentWindowInfo.QV4_UnitType_UnitTypeAnswer <> "Glass Only" AndAlso _
               CurrentWindowInfo.QV4_UnitType_UnitTypeAnswer <> "Glass Moulding Only" Then
                returnVal = False
                AddHistoryLogEntryFilterRule(54388, returnVal, AssemblyID, -1, -1, -1, BomHistoryActions.AssemblyFilterFailed, BomHistoryTargets.Assembly)
            End If
            ' Exact "Economy" rejects, as in the first case but under rule ID 76122.
            If CurrentWindowInfo.QV5_UnitType_CommodityDoorAnswer = "Economy" Then
                returnVal = False
                AddHistoryLogEntryFilterRule(76122, returnVal, AssemblyID, -1, -1, -1, BomHistoryActions.AssemblyFilterFailed, BomHistoryTargets.Assembly)
            End If
        End With
        Return returnVal
    End Function
    '!GENERATED
    Private Function CSAssemblyFiltering_Case385(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        'Array Name(s): WNAE385
        Dim returnVal As Boolean = True
        With SourceWindow
            Dim CurrentWindowInfo As New WindowInfo_WNAE385(SourceWindow)
            ' Only series IDs 19 and 24 pass. Example: series 18 fails and logs 87607, and the
            ' unit-type rule below still runs and can log 87611 as well.
            If CurrentWindowInfo.iSeriesID <> 19 AndAlso _
               CurrentWindowInfo.iSeriesID <> 24 Then
                returnVal = False
                AddHistoryLogEntryFilterRule(87607, returnVal, AssemblyID, -1, -1, -1, BomHistoryActions.AssemblyFilterFailed, BomHistoryTargets.Assembly)
            End If
            ' Accepts "Frame Only", "Complete Unit" or "Sill".
            If CurrentWindowInfo.QV2_UnitType_UnitTypeAnswer <> "Frame Only" AndAlso _
               CurrentWindowInfo.QV2_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso _
               CurrentWindowInfo.QV2_UnitType_UnitTypeAnswer <> "Sill" Then
                returnVal = False
                AddHistoryLogEntryFilterRule(87611, returnVal, AssemblyID, -1, -1, -1, BomHistoryActions.AssemblyFilterFailed, BomHistoryTargets.Assembly)
            End If
        End With
        Return returnVal
    End Function
    '!GENERATED
    Private Function CSAssemblyFiltering_Case380(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        'Array Name(s): WNAE380
        Dim returnVal As Boolean = True
        With SourceWindow
            Dim CurrentWindowInfo As New WindowInfo_WNAE380(SourceWindow)
            ' AndAlso binds tighter than OrElse, so this reads as: series outside 18, 19 and 24,
            ' or one of those series with an extension answer other than "1 3/8 Aluminum
            ' Extension". The net effect is that the assembly passes only for series 18, 19 or 24
            ' with exactly that extension answer. Example: series 19 with any other extension
            ' answer makes the third clause true and logs 84073. Series 20 fails on the first
            ' clause whatever the extension.
            If CurrentWindowInfo.iSeriesID <> 18 AndAlso _
               CurrentWindowInfo.iSeriesID <> 19 AndAlso _
               CurrentWindowInfo.iSeriesID <> 24 OrElse _
               CurrentWindowInfo.iSeriesID = 18 AndAlso CurrentWindowInfo.QV2_Frame_LumaExteriorFrameExtensionAnswer <> "1 3/8 Aluminum Extension" OrElse _
               CurrentWindowInfo.iSeriesID = 19 AndAlso CurrentWindowInfo.QV2_Frame_LumaExteriorFrameExtensionAnswer <> "1 3/8 Aluminum Extension" OrElse _
               CurrentWindowInfo.iSeriesID = 24 AndAlso CurrentWindowInfo.QV2_Frame_LumaExteriorFrameExtensionAnswer <> "1 3/8 Aluminum Extension" Then
                returnVal = False
                AddHistoryLogEntryFilterRule(84073, returnVal, AssemblyID, -1, -1, -1, BomHistoryActions.AssemblyFilterFailed, BomHistoryTargets.Assembly)
            End If
        End With
        Return returnVal
    End Function
    '!GENERATED
    Private Function CSAssemblyFiltering_Case381(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        'Array Name(s): WNAE381
        Dim returnVal As Boolean = True
        With SourceWindow
            Dim CurrentWindowInfo As New WindowInfo_WNAE381(SourceWindow)
            ' Because AndAlso binds before OrElse, this test has three clauses: the assembly
            ' answer is not "Assembled"; it is assembled but the screen option is not one of the
            ' four screen choices; or it is assembled, the option is neither "None" nor "No
            ' Screen", and installation is "Installed Screen". Together they pass the assembly
            ' only when it is assembled, the option is one of the four, and installation is
            ' anything but "Installed Screen". Example: "Assembled", "Two Screens", "Installed
            ' Screen" fails on the third clause.
            If CurrentWindowInfo.QV2_UnitType_AssemblyAnswer <> "Assembled" OrElse _
               CurrentWindowInfo.QV2_UnitType_AssemblyAnswer = "Assembled" AndAlso CurrentWindowInfo.QV4_Screen_ScreenOptionAnswer <> "One Screen" AndAlso _
               CurrentWindowInfo.QV4_Screen_ScreenOptionAnswer <> "Two Screens" AndAlso _
               CurrentWindowInfo.QV4_Screen_ScreenOptionAnswer <> "Two Sliding Screens" AndAlso _
               CurrentWindowInfo.QV4_Screen_ScreenOptionAnswer <> "One Sliding Screen" OrElse _
               CurrentWindowInfo.QV2_UnitType_AssemblyAnswer = "Assembled" AndAlso CurrentWindowInfo.QV4_Screen_ScreenOptionAnswer <> "None" AndAlso _
               CurrentWindowInfo.QV4_Screen_ScreenOptionAnswer <> "No Screen" AndAlso _
               CurrentWindowInfo.QV5_Screen_ScreenInstallationAnswer = "Installed Screen" Then
                returnVal = False
                AddHistoryLogEntryFilterRule(85171, returnVal, AssemblyID, -1, -1, -1, BomHistoryActions.AssemblyFilterFailed, BomHistoryTargets.Assembly)
            End If
            ' This rule runs last and sets returnVal back to true, so a "Screen Only" unit type
            ' includes the assembly even when the rule above failed. Both log entries remain, one
            ' as failed and this one as included. The rule must stay after the failing rule,
            ' otherwise that rule would overwrite the inclusion.
            If CurrentWindowInfo.QV6_UnitType_UnitTypeAnswer = "Screen Only" Then
                returnVal = True
                AddHistoryLogEntryFilterRule(85188, returnVal, AssemblyID, -1, -1, -1, BomHistoryActions.AssemblyFilterIncluded, BomHistoryTargets.Assembly)
            End If
        End With
        Return returnVal
    End Function
    '!GENERATED
    Private Function CSAssemblyFiltering_Case382(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        'Array Name(s): WNAE382
        Dim returnVal As Boolean = True
        With SourceWindow
            Dim CurrentWindowInfo As New WindowInfo_WNAE382(SourceWindow)
            ' Same three-clause screen test as the previous case, logged as 85172. There is no
            ' "Screen Only" override here, so a failure is final.
            If CurrentWindowInfo.QV2_UnitType_AssemblyAnswer <> "Assembled" OrElse _
               CurrentWindowInfo.QV2_UnitType_AssemblyAnswer = "Assembled" AndAlso CurrentWindowInfo.QV4_Screen_ScreenOptionAnswer <> "One Screen" AndAlso _
               CurrentWindowInfo.QV4_Screen_ScreenOptionAnswer <> "Two Screens" AndAlso _
               CurrentWindowInfo.QV4_Screen_ScreenOptionAnswer <> "Two Sliding Screens" AndAlso _
               CurrentWindowInfo.QV4_Screen_ScreenOptionAnswer <> "One Sliding Screen" OrElse _
               CurrentWindowInfo.QV2_UnitType_AssemblyAnswer = "Assembled" AndAlso CurrentWindowInfo.QV4_Screen_ScreenOptionAnswer <> "None" AndAlso _
               CurrentWindowInfo.QV4_Screen_ScreenOptionAnswer <> "No Screen" AndAlso _
               CurrentWindowInfo.QV5_Screen_ScreenInstallationAnswer = "Installed Screen" Then
                returnVal = False
                AddHistoryLogEntryFilterRule(85172, returnVal, AssemblyID, -1, -1, -1, BomHistoryActions.AssemblyFilterFailed, BomHistoryTargets.Assembly)
            End If
        End With
        Return returnVal
    End Function
    '!GENERATED
    Private Function CSAssemblyFiltering_Case386(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        'Array Name(s): WNAE386
        Dim returnVal As Boolean = True
        With SourceWindow
            Dim CurrentWindowInfo As New WindowInfo_WNAE386(SourceWindow)
            ' Series gate again: only 19 or 24 pass, logged as 87604 on failure.
            If CurrentWindowInfo.iSeriesID <> 19 AndAlso _
               CurrentWindowInfo.iSeriesID <> 24 Then
                returnVal = False
                AddHistoryLogEntryFilterRule(87604, returnVal, AssemblyID, -1, -1, -1, BomHistoryActions.AssemblyFilterFailed, BomHistoryTargets.Assembly)
            End If
            ' Accepts "Frame Only", "Head" or "Complete Unit".
            If CurrentWindowInfo.QV2_UnitType_UnitTypeAnswer <> "Frame Only" AndAlso _
               CurrentWindowInfo.QV2_UnitType_UnitTypeAnswer <> "Head" AndAlso _
               CurrentWindowInfo.QV2_UnitType_UnitTypeAnswer <> "Complete Unit" Then
                returnVal = False
                AddHistoryLogEntryFilterRule(87608, returnVal, AssemblyID, -1, -1, -1, BomHistoryActions.AssemblyFilterFailed, BomHistoryTargets.Assembly)
            End If
        End With
        Return returnVal
    End Function
    '!GENERATED
    Private Function CSAssemblyFiltering_Case383(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        'Array Name(s): WNAE383
        Dim returnVal As Boolean = True
        With SourceWindow
            Dim CurrentWindowInfo As New WindowInfo_WNAE383(SourceWindow)
            ' Only series 19 or 24 pass; failures log 87605.
            If CurrentWindowInfo.iSeriesID <> 19 AndAlso _
               CurrentWindowInfo.iSeriesID <> 24 Then
                returnVal = False
                AddHistoryLogEntryFilterRule(87605, returnVal, AssemblyID, -1, -1, -1, BomHistoryActions.AssemblyFilterFailed, BomHistoryTargets.Assembly)
            End If
            ' Accepts both "Jambs" and "Left Jamb" alongside "Frame Only" and "Complete Unit"; a
            ' "Right Jamb" answer fails and logs 87609.
            If CurrentWindowInfo.QV2_UnitType_UnitTypeAnswer <> "Frame Only" AndAlso _
               CurrentWindowInfo.QV2_UnitType_UnitTypeAnswer <> "Jambs" AndAlso _
               CurrentWindowInfo.QV2_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso _
               CurrentWindowInfo.QV2_UnitType_UnitTypeAnswer <> "Left Jamb" Then
                returnVal = False
                AddHistoryLogEntryFilterRule(87609, returnVal, AssemblyID, -1, -1, -1, BomHistoryActions.AssemblyFilterFailed, BomHistoryTargets.Assembly)
            End If
        End With
        Return returnVal
    End Function


#End Region

End Class
