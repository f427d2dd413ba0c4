' Decides, case by case, whether a given part of an assembly stays in the bill of materials for a
' window, returning True to keep it and False to filter it out. Each case function starts from
' True, builds a matching WindowInfo object from the source window, and then runs independent
' rules. Any rule can force the result to False and log a history entry tagged with its rule
' number. Rules never stop early, so a part that breaks two rules gets two log entries. Case 451
' passes its running result through helper functions rather than testing every rule itself.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Used by Case451 only after it has checked for series 19. The incoming rc becomes the
    ''' starting value. For foundation doors, rc is replaced by whatever R68586 returns, and the two
    ''' rules below can then only lower it. Example: assembly 193 on a single pocket section ends as
    ''' False and logs 68601, whatever R68586 returned.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case451_R68833(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE451) As Boolean
        If (winProps.iBasePType = ProductTypes.ptFoundationDoor) Then
            rc = CSAssemblyPartFiltering_Case451_R68586(SourceWindow, AssemblyID, PartID, rc, winProps)
        End If
        ' Tests the base product type (iBasePType), not iPType, so the rule follows the base type
        ' of the window.
        If (((AssemblyID = 195) AndAlso (winProps.iBasePType = ProductTypes.ptFoundationGardenDoor))) Then
            rc = False
            AddHistoryLogEntryFilterRule(68596, rc.ToString, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If
        ' Both alternatives need a single pocket section base type, so this amounts to assembly
        ' 193 or 194 on that base type.
        If ((((AssemblyID = 193) AndAlso (winProps.iBasePType = ProductTypes.ptSinglePocketSection))) OrElse ((AssemblyID = 194) AndAlso (winProps.iBasePType = ProductTypes.ptSinglePocketSection))) Then
            rc = False
            AddHistoryLogEntryFilterRule(68601, rc.ToString, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Series 19 windows get their result from the R68833 chain. Every other series is filtered
    ''' under rule 68834, so the two checks below never both apply.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case451(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As WindowInfo_WNPE451 = New WindowInfo_WNPE451(SourceWindow)


        ' rc is still True here, so R68833 and R68586 see a starting value of True.
        If (winProps.iSeriesID = 19) Then
            rc = CSAssemblyPartFiltering_Case451_R68833(SourceWindow, AssemblyID, PartID, rc, winProps)
        End If
        ' Example: a series 24 window skips the call above, lands here, and returns False with
        ' rule 68834 logged.
        If (winProps.iSeriesID <> 19) Then
            rc = False
            AddHistoryLogEntryFilterRule(68834, rc.ToString, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Keeps the part only for series 19 or 24, a unit type from the jamb, complete-unit or
    ''' frame-only list, and an operating panel that is not a center panel on a non-single-pocket
    ''' product. Each failed rule logs its own entry.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case453(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As WindowInfo_WNPE453 = New WindowInfo_WNPE453(SourceWindow)


        ' Example: series 19 passes, series 5 fails. Both sides of AndAlso must be true to filter,
        ' so only those two series get through.
        If (((winProps.iSeriesID <> 19) AndAlso (winProps.iSeriesID <> 24))) Then
            rc = False
            AddHistoryLogEntryFilterRule(68826, rc.ToString, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If
        ' The answer has to equal one of the five strings. A Nothing or empty answer equals none
        ' of them under VB string comparison, so it is filtered.
        If ((Not (winProps.QV2_UnitType_UnitTypeAnswer = "Right Jamb") AndAlso Not (winProps.QV2_UnitType_UnitTypeAnswer = "Complete Unit") AndAlso Not (winProps.QV2_UnitType_UnitTypeAnswer = "Left Jamb") AndAlso Not (winProps.QV2_UnitType_UnitTypeAnswer = "Jambs") AndAlso Not (winProps.QV2_UnitType_UnitTypeAnswer = "Frame Only"))) Then
            rc = False
            AddHistoryLogEntryFilterRule(75987, rc.ToString, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If
        ' Uses iPType, unlike the iBasePType test in R68833. Either a single pocket section or a
        ' center panel operating answer filters the part.
        If (((winProps.iPType = ProductTypes.ptSinglePocketSection) OrElse (winProps.QV3_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") OrElse (winProps.QV3_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right"))) Then
            rc = False
            AddHistoryLogEntryFilterRule(86296, rc.ToString, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Has only the series rule: series 19 or 24 keep the part, and any other series filters it
    ''' under 68827.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case447(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As WindowInfo_WNPE447 = New WindowInfo_WNPE447(SourceWindow)


        If (((winProps.iSeriesID <> 19) AndAlso (winProps.iSeriesID <> 24))) Then
            rc = False
            AddHistoryLogEntryFilterRule(68827, rc.ToString, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Same series test as Case447, plus a unit-type list for head parts.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case454(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As WindowInfo_WNPE454 = New WindowInfo_WNPE454(SourceWindow)


        If (((winProps.iSeriesID <> 19) AndAlso (winProps.iSeriesID <> 24))) Then
            rc = False
            AddHistoryLogEntryFilterRule(68823, rc.ToString, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If
        ' Keeps only the complete unit, head and frame-only answers. Any jamb or sill answer, or
        ' an empty one, is filtered under 75984.
        If ((Not (winProps.QV2_UnitType_UnitTypeAnswer = "Complete Unit") AndAlso Not (winProps.QV2_UnitType_UnitTypeAnswer = "Head") AndAlso Not (winProps.QV2_UnitType_UnitTypeAnswer = "Frame Only"))) Then
            rc = False
            AddHistoryLogEntryFilterRule(75984, rc.ToString, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Unlike Case454 and Case456, only series 19 passes the series rule here, so series 24 is
    ''' filtered under 68822.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case455(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As WindowInfo_WNPE455 = New WindowInfo_WNPE455(SourceWindow)


        If (winProps.iSeriesID <> 19) Then
            rc = False
            AddHistoryLogEntryFilterRule(68822, rc.ToString, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If
        ' The same three-answer list as Case454 in a different order. Order does not change the
        ' result, because every test must fail before the part is filtered.
        If ((Not (winProps.QV2_UnitType_UnitTypeAnswer = "Head") AndAlso Not (winProps.QV2_UnitType_UnitTypeAnswer = "Complete Unit") AndAlso Not (winProps.QV2_UnitType_UnitTypeAnswer = "Frame Only"))) Then
            rc = False
            AddHistoryLogEntryFilterRule(75983, rc.ToString, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Holds the same rules as Case454 with different rule numbers (68824 and 75985), so the
    ''' history shows which case filtered the part.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case456(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As WindowInfo_WNPE456 = New WindowInfo_WNPE456(SourceWindow)


        If (((winProps.iSeriesID <> 19) AndAlso (winProps.iSeriesID <> 24))) Then
            rc = False
            AddHistoryLogEntryFilterRule(68824, rc.ToString, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If
        If ((Not (winProps.QV2_UnitType_UnitTypeAnswer = "Complete Unit") AndAlso Not (winProps.QV2_UnitType_UnitTypeAnswer = "Head") AndAlso Not (winProps.QV2_UnitType_UnitTypeAnswer = "Frame Only"))) Then
            rc = False
            AddHistoryLogEntryFilterRule(75985, rc.ToString, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Jamb-oriented case: series 19 or 24, a jamb, complete-unit or frame-only unit type, and two
    ''' operating-panel exclusions tested on the same QV3 answer.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case452(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As WindowInfo_WNPE452 = New WindowInfo_WNPE452(SourceWindow)


        If (((winProps.iSeriesID <> 19) AndAlso (winProps.iSeriesID <> 24))) Then
            rc = False
            AddHistoryLogEntryFilterRule(68825, rc.ToString, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If
        If ((Not (winProps.QV2_UnitType_UnitTypeAnswer = "Complete Unit") AndAlso Not (winProps.QV2_UnitType_UnitTypeAnswer = "Right Jamb") AndAlso Not (winProps.QV2_UnitType_UnitTypeAnswer = "Left Jamb") AndAlso Not (winProps.QV2_UnitType_UnitTypeAnswer = "Jambs") AndAlso Not (winProps.QV2_UnitType_UnitTypeAnswer = "Frame Only"))) Then
            rc = False
            AddHistoryLogEntryFilterRule(75986, rc.ToString, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If
        ' The exact text "Left & Right Operating Panels" filters the part. Other answers fall
        ' through to the next rule.
        If ((winProps.QV3_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels")) Then
            rc = False
            AddHistoryLogEntryFilterRule(86297, rc.ToString, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If
        ' Either single-side 3LITE exterior-view answer filters the part under 88098. This is
        ' separate from the two-panel rule above, so at most one of the two can fire for a given
        ' answer.
        If ((winProps.QV3_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)") OrElse (winProps.QV3_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)")) Then
            rc = False
            AddHistoryLogEntryFilterRule(88098, rc.ToString, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Sill-oriented case. It reads the unit type from QV4 rather than QV2, while the sill type
    ''' still comes from QV2.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case457(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As WindowInfo_WNPE457 = New WindowInfo_WNPE457(SourceWindow)


        ' Filters when the series is outside 19 and 24, or when the sill is not aluminum. Example:
        ' series 24 with "Aluminum Sill" passes, series 19 with any other sill answer fails, and
        ' series 5 fails whatever the sill.
        If (((winProps.iSeriesID <> 19) AndAlso (winProps.iSeriesID <> 24)) OrElse Not (winProps.QV2_Frame_SillTypeAnswer = "Aluminum Sill")) Then
            rc = False
            AddHistoryLogEntryFilterRule(68836, rc.ToString, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If
        ' Keeps only the sill, complete unit and frame-only answers. A Nothing answer matches none
        ' and is filtered.
        If ((Not (winProps.QV4_UnitType_UnitTypeAnswer = "Sill") AndAlso Not (winProps.QV4_UnitType_UnitTypeAnswer = "Complete Unit") AndAlso Not (winProps.QV4_UnitType_UnitTypeAnswer = "Frame Only"))) Then
            rc = False
            AddHistoryLogEntryFilterRule(75989, rc.ToString, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Checks four rules in turn. A non-aluminum sill on certain series, a unit type outside the
    ''' sill list, series 18, and series 1 each filter on their own.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case458(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As WindowInfo_WNPE458 = New WindowInfo_WNPE458(SourceWindow)


        ' The eight OR branches all repeat the non-aluminum sill test, so this means the series is
        ' one of 2, 4, 5, 6, 21, 22, 23 or 24 and the sill is not "Aluminum Sill". Example: series
        ' 22 with any other sill answer is filtered, while series 3 never triggers this rule.
        If (((((((((winProps.iSeriesID = 5) AndAlso Not (winProps.QV2_Frame_SillTypeAnswer = "Aluminum Sill")) OrElse ((winProps.iSeriesID = 6) AndAlso Not (winProps.QV2_Frame_SillTypeAnswer = "Aluminum Sill"))) OrElse ((winProps.iSeriesID = 4) AndAlso Not (winProps.QV2_Frame_SillTypeAnswer = "Aluminum Sill"))) OrElse ((winProps.iSeriesID = 2) AndAlso Not (winProps.QV2_Frame_SillTypeAnswer = "Aluminum Sill"))) OrElse ((winProps.iSeriesID = 21) AndAlso Not (winProps.QV2_Frame_SillTypeAnswer = "Aluminum Sill"))) OrElse ((winProps.iSeriesID = 22) AndAlso Not (winProps.QV2_Frame_SillTypeAnswer = "Aluminum Sill"))) OrElse ((winProps.iSeriesID = 23) AndAlso Not (winProps.QV2_Frame_SillTypeAnswer = "Aluminum Sill"))) OrElse ((winProps.iSeriesID = 24) AndAlso Not (winProps.QV2_Frame_SillTypeAnswer = "Aluminum Sill"))) Then
            rc = False
            AddHistoryLogEntryFilterRule(86151, rc.ToString, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If
        If ((Not (winProps.QV4_UnitType_UnitTypeAnswer = "Complete Unit") AndAlso Not (winProps.QV4_UnitType_UnitTypeAnswer = "Sill") AndAlso Not (winProps.QV4_UnitType_UnitTypeAnswer = "Frame Only"))) Then
            rc = False
            AddHistoryLogEntryFilterRule(75988, rc.ToString, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If
        ' Series 18 and 1 are filtered whatever their sill or unit type, each under its own rule
        ' number.
        If ((winProps.iSeriesID = 18)) Then
            rc = False
            AddHistoryLogEntryFilterRule(86279, rc.ToString, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If
        If ((winProps.iSeriesID = 1)) Then
            rc = False
            AddHistoryLogEntryFilterRule(88272, rc.ToString, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Repeats Case458's rules with different rule numbers (86149, 75990, 86278, 88271). The
    ''' unit-type list is checked in a different order, which gives the same result.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case459(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As WindowInfo_WNPE459 = New WindowInfo_WNPE459(SourceWindow)


        ' The same series-and-sill expression as in Case458: listed series with a non-aluminum
        ' sill are filtered.
        If (((((((((winProps.iSeriesID = 5) AndAlso Not (winProps.QV2_Frame_SillTypeAnswer = "Aluminum Sill")) OrElse ((winProps.iSeriesID = 6) AndAlso Not (winProps.QV2_Frame_SillTypeAnswer = "Aluminum Sill"))) OrElse ((winProps.iSeriesID = 4) AndAlso Not (winProps.QV2_Frame_SillTypeAnswer = "Aluminum Sill"))) OrElse ((winProps.iSeriesID = 2) AndAlso Not (winProps.QV2_Frame_SillTypeAnswer = "Aluminum Sill"))) OrElse ((winProps.iSeriesID = 21) AndAlso Not (winProps.QV2_Frame_SillTypeAnswer = "Aluminum Sill"))) OrElse ((winProps.iSeriesID = 22) AndAlso Not (winProps.QV2_Frame_SillTypeAnswer = "Aluminum Sill"))) OrElse ((winProps.iSeriesID = 23) AndAlso Not (winProps.QV2_Frame_SillTypeAnswer = "Aluminum Sill"))) OrElse ((winProps.iSeriesID = 24) AndAlso Not (winProps.QV2_Frame_SillTypeAnswer = "Aluminum Sill"))) Then
            rc = False
            AddHistoryLogEntryFilterRule(86149, rc.ToString, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If
        If ((Not (winProps.QV4_UnitType_UnitTypeAnswer = "Sill") AndAlso Not (winProps.QV4_UnitType_UnitTypeAnswer = "Complete Unit") AndAlso Not (winProps.QV4_UnitType_UnitTypeAnswer = "Frame Only"))) Then
            rc = False
            AddHistoryLogEntryFilterRule(75990, rc.ToString, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If
        If ((winProps.iSeriesID = 18)) Then
            rc = False
            AddHistoryLogEntryFilterRule(86278, rc.ToString, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If
        If ((winProps.iSeriesID = 1)) Then
            rc = False
            AddHistoryLogEntryFilterRule(88271, rc.ToString, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Keeps the part only when the door model answer is exactly "Cambered Top". Any other answer,
    ''' or none, is filtered under 68696.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case462(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As WindowInfo_WNPE462 = New WindowInfo_WNPE462(SourceWindow)

        If (Not (winProps.QV2_Garden_DoorModelAnswer = "Cambered Top")) Then
            rc = False
            AddHistoryLogEntryFilterRule(68696, rc.ToString, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' Same rule as Case462, logged as 68697.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case463(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As WindowInfo_WNPE463 = New WindowInfo_WNPE463(SourceWindow)

        If (Not (winProps.QV2_Garden_DoorModelAnswer = "Cambered Top")) Then
            rc = False
            AddHistoryLogEntryFilterRule(68697, rc.ToString, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If
        Return rc
    End Function

    ''' <summary>
    ''' The opposite of the allow-list cases: every series is kept except 18 and 1, which are
    ''' filtered under 68869.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case466(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As WindowInfo_WNPE466 = New WindowInfo_WNPE466(SourceWindow)

        If (((winProps.iSeriesID = 18) OrElse (winProps.iSeriesID = 1))) Then
            rc = False
            AddHistoryLogEntryFilterRule(68869, rc.ToString, AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If
        Return rc
    End Function
End Class
