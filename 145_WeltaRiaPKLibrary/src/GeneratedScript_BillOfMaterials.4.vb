' Assembly filter rules for a bill of materials. Each function wraps the given window in a
' case-specific WindowInfo object, then checks its series or product-type numbers and its question
' answers against fixed rules. Every rule that fails sets the result to False and logs its own
' rule number with the assembly ID through AddHistoryLogEntryFilterRule. There is no early return,
' so one call can log several failures. True comes back only when no rule failed.
Imports ZALDETIA.DataLayer
Imports WeltaRia
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Filtering"

    ''' <summary>
    ''' Both rules must pass: the series must be 19 or 24, and the unit type must be one of four
    ''' answers. For example, series 24 with "Slab Only" passes the first rule but fails the second,
    ''' so only rule 87610 is logged.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case384(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim bResult As Boolean = True
        Dim CurrentWindow As WeltaRia.AWindow = SourceWindow

        Dim wnae384 = New WindowInfo_WNAE384(CurrentWindow)
        If (wnae384.iSeriesID <> 19 AndAlso wnae384.iSeriesID <> 24) Then
            bResult = False
            ' bResult is always False at this point, so the log entry records the failure. The
            ' trailing constants are the same in every call in this class.
            AddHistoryLogEntryFilterRule(87606,bResult, AssemblyID, -1, -1, -1, 8, 1)
        End If

        If (wnae384.QV2_UnitType_UnitTypeAnswer <> "Frame Only" AndAlso wnae384.QV2_UnitType_UnitTypeAnswer <> "Jambs" AndAlso wnae384.QV2_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso wnae384.QV2_UnitType_UnitTypeAnswer <> "Right Jamb") Then
            bResult = False
            AddHistoryLogEntryFilterRule(87610,bResult, AssemblyID, -1, -1, -1, 8, 1)
        End If

        Return bResult
    End Function


    ''' <summary>
    ''' The glass rule passes when iPType is 39 or the door glass family is "Standard Complete
    ''' Line". For example, iPType 12 with any other family fails and logs 83495. The unit type must
    ''' be Glass Only, Complete Unit or Slab Only.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case374(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim bResult As Boolean = True
        Dim CurrentWindow As WeltaRia.AWindow = SourceWindow

        Dim wnae374 = New WindowInfo_WNAE374(CurrentWindow)
        If (wnae374.iPType <> 39 AndAlso wnae374.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Standard Complete Line") Then
            bResult = False
            AddHistoryLogEntryFilterRule(83495,bResult, AssemblyID, -1, -1, -1, 8, 1)
        End If

        If (wnae374.QV4_UnitType_UnitTypeAnswer <> "Glass Only" AndAlso wnae374.QV4_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso wnae374.QV4_UnitType_UnitTypeAnswer <> "Slab Only") Then
            bResult = False
            AddHistoryLogEntryFilterRule(83534,bResult, AssemblyID, -1, -1, -1, 8, 1)
        End If

        Return bResult
    End Function


    ''' <summary>
    ''' This inverts the glass test in the sibling cases. It fails only when iPType is 39 and the
    ''' sidelite glass family is not "Standard Complete Line", so any other iPType passes that rule.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case375(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim bResult As Boolean = True
        Dim CurrentWindow As WeltaRia.AWindow = SourceWindow

        Dim wnae375 = New WindowInfo_WNAE375(CurrentWindow)
        If (wnae375.iPType = 39 AndAlso wnae375.QV2_SidelitePanel_SideliteGlassFamilyAnswer <> "Standard Complete Line") Then
            bResult = False
            AddHistoryLogEntryFilterRule(83496,bResult, AssemblyID, -1, -1, -1, 8, 1)
        End If

        If (wnae375.QV4_UnitType_UnitTypeAnswer <> "Glass Only" AndAlso wnae375.QV4_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso wnae375.QV4_UnitType_UnitTypeAnswer <> "Slab Only") Then
            bResult = False
            AddHistoryLogEntryFilterRule(83535,bResult, AssemblyID, -1, -1, -1, 8, 1)
        End If

        Return bResult
    End Function


    ''' <summary>
    ''' This function lists the answers that exclude the assembly rather than those that allow it.
    ''' An assembly answer of Knocked Down or Assembled fails, and a unit type of "Panel Only"
    ''' fails. Any other answers pass.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case376(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim bResult As Boolean = True
        Dim CurrentWindow As WeltaRia.AWindow = SourceWindow

        Dim wnae376 = New WindowInfo_WNAE376(CurrentWindow)
        If (wnae376.QV2_UnitType_AssemblyAnswer = "Knocked Down" OrElse wnae376.QV2_UnitType_AssemblyAnswer = "Assembled") Then
            bResult = False
            AddHistoryLogEntryFilterRule(83633,bResult, AssemblyID, -1, -1, -1, 8, 1)
        End If

        If (wnae376.QV3_UnitType_UnitTypeAnswer = "Panel Only") Then
            bResult = False
            AddHistoryLogEntryFilterRule(86459,bResult, AssemblyID, -1, -1, -1, 8, 1)
        End If

        Return bResult
    End Function


    ''' <summary>
    ''' The filter passes only for series 18, 19 or 24 with a sill extension answer other than "No
    ''' Sill Extension".
    ''' </summary>
    Private Function CSAssemblyFiltering_Case378(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim bResult As Boolean = True
        Dim CurrentWindow As WeltaRia.AWindow = SourceWindow

        Dim wnae378 = New WindowInfo_WNAE378(CurrentWindow)
        ' In Visual Basic, AndAlso binds tighter than OrElse, so the first three tests form one
        ' group: "series not 18, 19 or 24". Series 20 therefore fails whatever the answer, and
        ' series 19 fails only with "No Sill Extension". The three bracketed cases apply the same
        ' answer test to each allowed series.
        If (wnae378.iSeriesID <> 18 AndAlso wnae378.iSeriesID <> 19 AndAlso wnae378.iSeriesID <> 24 OrElse (wnae378.iSeriesID = 18 AndAlso wnae378.QV2_Frame_AnodizedSillExtensionAnswer = "No Sill Extension") OrElse (wnae378.iSeriesID = 19 AndAlso wnae378.QV2_Frame_AnodizedSillExtensionAnswer = "No Sill Extension") OrElse (wnae378.iSeriesID = 24 AndAlso wnae378.QV2_Frame_AnodizedSillExtensionAnswer = "No Sill Extension")) Then
            bResult = False
            AddHistoryLogEntryFilterRule(84070,bResult, AssemblyID, -1, -1, -1, 8, 1)
        End If

        Return bResult
    End Function


    ''' <summary>
    ''' The filter passes only when the series is 18, 19 or 24 and the exterior frame extension
    ''' answer is exactly "1 3/8 Aluminum Extension".
    ''' </summary>
    Private Function CSAssemblyFiltering_Case377(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim bResult As Boolean = True
        Dim CurrentWindow As WeltaRia.AWindow = SourceWindow

        Dim wnae377 = New WindowInfo_WNAE377(CurrentWindow)
        ' By the same precedence rule, series 20 fails at once. Series 18 with any other extension
        ' answer also fails and logs 84071.
        If (wnae377.iSeriesID <> 18 AndAlso wnae377.iSeriesID <> 19 AndAlso wnae377.iSeriesID <> 24 OrElse (wnae377.iSeriesID = 18 AndAlso wnae377.QV2_Frame_LumaExteriorFrameExtensionAnswer <> "1 3/8 Aluminum Extension") OrElse (wnae377.iSeriesID = 19 AndAlso wnae377.QV2_Frame_LumaExteriorFrameExtensionAnswer <> "1 3/8 Aluminum Extension") OrElse (wnae377.iSeriesID = 24 AndAlso wnae377.QV2_Frame_LumaExteriorFrameExtensionAnswer <> "1 3/8 Aluminum Extension")) Then
            bResult = False
            AddHistoryLogEntryFilterRule(84071,bResult, AssemblyID, -1, -1, -1, 8, 1)
        End If

        Return bResult
    End Function


    ''' <summary>
    ''' These rules are the same as in case 377, read from the WNAE379 wrapper and logged under rule
    ''' 84072.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case379(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim bResult As Boolean = True
        Dim CurrentWindow As WeltaRia.AWindow = SourceWindow

        Dim wnae379 = New WindowInfo_WNAE379(CurrentWindow)
        If (wnae379.iSeriesID <> 18 AndAlso wnae379.iSeriesID <> 19 AndAlso wnae379.iSeriesID <> 24 OrElse (wnae379.iSeriesID = 18 AndAlso wnae379.QV2_Frame_LumaExteriorFrameExtensionAnswer <> "1 3/8 Aluminum Extension") OrElse (wnae379.iSeriesID = 19 AndAlso wnae379.QV2_Frame_LumaExteriorFrameExtensionAnswer <> "1 3/8 Aluminum Extension") OrElse (wnae379.iSeriesID = 24 AndAlso wnae379.QV2_Frame_LumaExteriorFrameExtensionAnswer <> "1 3/8 Aluminum Extension")) Then
            bResult = False
            AddHistoryLogEntryFilterRule(84072,bResult, AssemblyID, -1, -1, -1, 8, 1)
        End If

        Return bResult
    End Function


    ''' <summary>
    ''' Two independent rules. Certain assembly answers exclude the assembly, and the custom
    ''' condition IsThisASliderDoor must be true for it to pass.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case370(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim bResult As Boolean = True
        Dim CurrentWindow As WeltaRia.AWindow = SourceWindow

        Dim wnae370 = New WindowInfo_WNAE370(CurrentWindow)
        ' These are exact string matches. An assembly answer not in this list, including one that
        ' differs only slightly, passes this rule.
        If (wnae370.QV2_UnitType_AssemblyAnswer = "Assembled" OrElse wnae370.QV2_UnitType_AssemblyAnswer = "Knocked Down (Frame Assembled)" OrElse wnae370.QV2_UnitType_AssemblyAnswer = "Knocked Down (Frame Assembled, Handle Installed)" OrElse wnae370.QV2_UnitType_AssemblyAnswer = "FA Mobile panel Loose Handle Kit" OrElse wnae370.QV2_UnitType_AssemblyAnswer = "FA Mobile panel Loose Handle Installed") Then
            bResult = False
            AddHistoryLogEntryFilterRule(83476,bResult, AssemblyID, -1, -1, -1, 8, 1)
        End If

        ' The custom condition is evaluated only while the wrapper's not-set flag is True. The
        ' flag is then cleared, so later reads of CF_IsThisASliderDoor on the same wrapper reuse
        ' the stored value instead of calling CustomCondition again.
        If wnae370.CFNotSet_IsThisASliderDoor Then
            ' CustomCondition is passed the original window, wrapped in the exclusion-condition
            ' parameter type of the base class.
            wnae370.CF_IsThisASliderDoor = CustomCondition("IsThisASliderDoor", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
            wnae370.CFNotSet_IsThisASliderDoor = False
        End If
        If (Not wnae370.CF_IsThisASliderDoor) Then
            bResult = False
            AddHistoryLogEntryFilterRule(83477,bResult, AssemblyID, -1, -1, -1, 8, 1)
        End If

        Return bResult
    End Function


    ''' <summary>
    ''' These rules match case 374, with their own wrapper and rule numbers (83492, 83531). The
    ''' glass rule passes when iPType is 39 or the family is "Standard Complete Line".
    ''' </summary>
    Private Function CSAssemblyFiltering_Case371(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim bResult As Boolean = True
        Dim CurrentWindow As WeltaRia.AWindow = SourceWindow

        Dim wnae371 = New WindowInfo_WNAE371(CurrentWindow)
        If (wnae371.iPType <> 39 AndAlso wnae371.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Standard Complete Line") Then
            bResult = False
            AddHistoryLogEntryFilterRule(83492,bResult, AssemblyID, -1, -1, -1, 8, 1)
        End If

        If (wnae371.QV4_UnitType_UnitTypeAnswer <> "Glass Only" AndAlso wnae371.QV4_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso wnae371.QV4_UnitType_UnitTypeAnswer <> "Slab Only") Then
            bResult = False
            AddHistoryLogEntryFilterRule(83531,bResult, AssemblyID, -1, -1, -1, 8, 1)
        End If

        Return bResult
    End Function


    ''' <summary>
    ''' These rules match case 374, with their own wrapper and rule numbers (83493, 83532).
    ''' </summary>
    Private Function CSAssemblyFiltering_Case372(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim bResult As Boolean = True
        Dim CurrentWindow As WeltaRia.AWindow = SourceWindow

        Dim wnae372 = New WindowInfo_WNAE372(CurrentWindow)
        If (wnae372.iPType <> 39 AndAlso wnae372.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Standard Complete Line") Then
            bResult = False
            AddHistoryLogEntryFilterRule(83493,bResult, AssemblyID, -1, -1, -1, 8, 1)
        End If

        If (wnae372.QV4_UnitType_UnitTypeAnswer <> "Glass Only" AndAlso wnae372.QV4_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso wnae372.QV4_UnitType_UnitTypeAnswer <> "Slab Only") Then
            bResult = False
            AddHistoryLogEntryFilterRule(83532,bResult, AssemblyID, -1, -1, -1, 8, 1)
        End If

        Return bResult
    End Function


    ''' <summary>
    ''' These rules match case 374, with their own wrapper and rule numbers (83494, 83533).
    ''' </summary>
    Private Function CSAssemblyFiltering_Case373(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim bResult As Boolean = True
        Dim CurrentWindow As WeltaRia.AWindow = SourceWindow

        Dim wnae373 = New WindowInfo_WNAE373(CurrentWindow)
        If (wnae373.iPType <> 39 AndAlso wnae373.QV2_DoorPanel_DoorGlassFamilyAnswer <> "Standard Complete Line") Then
            bResult = False
            AddHistoryLogEntryFilterRule(83494,bResult, AssemblyID, -1, -1, -1, 8, 1)
        End If

        If (wnae373.QV4_UnitType_UnitTypeAnswer <> "Glass Only" AndAlso wnae373.QV4_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso wnae373.QV4_UnitType_UnitTypeAnswer <> "Slab Only") Then
            bResult = False
            AddHistoryLogEntryFilterRule(83533,bResult, AssemblyID, -1, -1, -1, 8, 1)
        End If

        Return bResult
    End Function


    ''' <summary>
    ''' Three rules, all evaluated: the sidelite glass quantity, the sidelite glass family, and the
    ''' unit type. Each failure logs its own rule number, so one window can produce up to three
    ''' entries.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case279(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim bResult As Boolean = True
        Dim CurrentWindow As WeltaRia.AWindow = SourceWindow

        Dim wnae279 = New WindowInfo_WNAE279(CurrentWindow)
        ' The quantity is compared as text against the single digits "1" to "9". For example, "3"
        ' fails and logs 81193, while any answer outside those nine strings passes this rule.
        If (wnae279.QV2_SidelitePanel_SideliteGlassQuantityAnswer = "1" OrElse wnae279.QV2_SidelitePanel_SideliteGlassQuantityAnswer = "2" OrElse wnae279.QV2_SidelitePanel_SideliteGlassQuantityAnswer = "3" OrElse wnae279.QV2_SidelitePanel_SideliteGlassQuantityAnswer = "4" OrElse wnae279.QV2_SidelitePanel_SideliteGlassQuantityAnswer = "5" OrElse wnae279.QV2_SidelitePanel_SideliteGlassQuantityAnswer = "6" OrElse wnae279.QV2_SidelitePanel_SideliteGlassQuantityAnswer = "7" OrElse wnae279.QV2_SidelitePanel_SideliteGlassQuantityAnswer = "8" OrElse wnae279.QV2_SidelitePanel_SideliteGlassQuantityAnswer = "9") Then
            bResult = False
            AddHistoryLogEntryFilterRule(81193,bResult, AssemblyID, -1, -1, -1, 8, 1)
        End If

        ' The assembly is excluded when the glass family is one of four listed answers, including
        ' "Unanswered". Any other family passes.
        If (wnae279.QV3_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass" OrElse wnae279.QV3_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered" OrElse wnae279.QV3_SidelitePanel_SideliteGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" OrElse wnae279.QV3_SidelitePanel_SideliteGlassFamilyAnswer = "Bore No Glass") Then
            bResult = False
            AddHistoryLogEntryFilterRule(81202,bResult, AssemblyID, -1, -1, -1, 8, 1)
        End If

        ' Unlike the two rules above, this one lists the allowed values. Any unit type other than
        ' Complete Unit, Slab Only or Glass Only fails.
        If (wnae279.QV5_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso wnae279.QV5_UnitType_UnitTypeAnswer <> "Slab Only" AndAlso wnae279.QV5_UnitType_UnitTypeAnswer <> "Glass Only") Then
            bResult = False
            AddHistoryLogEntryFilterRule(81240,bResult, AssemblyID, -1, -1, -1, 8, 1)
        End If

        Return bResult
    End Function

#End Region

End Class
