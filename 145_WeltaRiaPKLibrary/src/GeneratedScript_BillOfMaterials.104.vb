' Decides, per window, whether a given part of a given assembly stays in the bill of materials:
' True keeps it and False filters it out. Each case function builds its own WindowInfo_WNPE
' wrapper from the source window, starts at True and runs independent checks in a fixed order. Any
' check that matches sets the result to False and logs a history entry carrying its rule number,
' the assembly and part IDs, and the Filtered action on a Part target. No check sets the result
' back to True, so a later match can only add another log entry. Cases 361 and 344 hand rule
' groups to helper functions that take the current result and the wrapper already built, and
' return that result either unchanged or cleared.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Keeps the part only when iSeriesID is 19, 1 or 24, and drops assembly 126 under series 19 or
    ''' 24. The second check can only fire for series that pass the first, so each call logs at most
    ''' one entry. For example, series 5 logs rule 60823, while series 19 with assembly 126 logs
    ''' rule 74188; both return False.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case363(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim ReturnCode As Boolean = True
        Dim winProps As WindowInfo_WNPE363 = New WindowInfo_WNPE363(SourceWindow)

        'Assembly: Jamb - Part: JH05211: Complete Frame
        If winProps.iSeriesID <> 19 AndAlso winProps.iSeriesID <> 1 AndAlso winProps.iSeriesID <> 24 Then
            ReturnCode = False
            AddHistoryLogEntryFilterRule(60823, CStr(ReturnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If

        '10/12/2018: Modified the "OR" condition to "OR (Hybrid Curv, CMC)" because of CMC-976

        If (AssemblyID = 126 AndAlso winProps.iSeriesID = 19) OrElse (AssemblyID = 126 AndAlso winProps.iSeriesID = 24) Then
            ReturnCode = False
            AddHistoryLogEntryFilterRule(74188, CStr(ReturnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If

        Return ReturnCode
    End Function

    ''' <summary>
    ''' Filters the part only when the extension width answer is exactly "Unanswered"; any other
    ''' answer keeps it and logs nothing.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case364(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim ReturnCode As Boolean = True
        Dim winProps As WindowInfo_WNPE364 = New WindowInfo_WNPE364(SourceWindow)

        'Assembly: Jamb - Part: JH05211: Complete Frame
        If winProps.QV2_Frame_OtherJambExtensionWidthAnswer = "Unanswered" Then
            ReturnCode = False
            AddHistoryLogEntryFilterRule(60830, CStr(ReturnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If
        Return ReturnCode
    End Function

    ''' <summary>
    ''' Runs three independent checks, each with its own rule number, so one window can produce up
    ''' to three history entries while still returning a single False.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case356(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim ReturnCode As Boolean = True
        Dim winProps As WindowInfo_WNPE356 = New WindowInfo_WNPE356(SourceWindow)

        'Assembly: N/A - Part: JN50331: French Panel - BNP
        If winProps.iSeriesID <> 18 AndAlso winProps.iSeriesID <> 1 AndAlso winProps.QV2_Glass_GlassTypeAnswer <> "V-Groove, Low-E/Argon" AndAlso winProps.QV2_Glass_GlassTypeAnswer <> "Bronze, Low-E/Argon" AndAlso winProps.QV2_Glass_GlassTypeAnswer <> "Low-E/Argon" AndAlso winProps.QV2_Glass_GlassTypeAnswer <> "Grey, Low-E/Argon" _
        OrElse (winProps.iSeriesID = 18 AndAlso winProps.QV3_Glass_ExteriorPanelGlassTypeAnswer <> "Low-E/Argon" AndAlso winProps.QV3_Glass_ExteriorPanelGlassTypeAnswer <> "Grey, Low-E/Argon" AndAlso winProps.QV3_Glass_ExteriorPanelGlassTypeAnswer <> "Bronze, Low-E/Argon" AndAlso winProps.QV3_Glass_ExteriorPanelGlassTypeAnswer <> "V-Groove, Low-E/Argon" _
                AndAlso winProps.QV4_Glass_InteriorPanelGlassTypeAnswer <> "Low-E/Argon" AndAlso winProps.QV4_Glass_InteriorPanelGlassTypeAnswer <> "Grey, Low-E/Argon" AndAlso winProps.QV4_Glass_InteriorPanelGlassTypeAnswer <> "Bronze, Low-E/Argon" AndAlso winProps.QV4_Glass_InteriorPanelGlassTypeAnswer <> "V-Groove, Low-E/Argon") _
        OrElse (winProps.iSeriesID = 1 AndAlso winProps.QV3_Glass_ExteriorPanelGlassTypeAnswer <> "Low-E/Argon" AndAlso winProps.QV3_Glass_ExteriorPanelGlassTypeAnswer <> "Grey, Low-E/Argon" AndAlso winProps.QV3_Glass_ExteriorPanelGlassTypeAnswer <> "Bronze, Low-E/Argon" AndAlso winProps.QV3_Glass_ExteriorPanelGlassTypeAnswer <> "V-Groove, Low-E/Argon" _
                AndAlso winProps.QV4_Glass_InteriorPanelGlassTypeAnswer <> "Low-E/Argon" AndAlso winProps.QV4_Glass_InteriorPanelGlassTypeAnswer <> "Grey, Low-E/Argon" AndAlso winProps.QV4_Glass_InteriorPanelGlassTypeAnswer <> "Bronze, Low-E/Argon" AndAlso winProps.QV4_Glass_InteriorPanelGlassTypeAnswer <> "V-Groove, Low-E/Argon") Then
            ' AndAlso binds tighter than OrElse, so the first clause reads as: series neither 18
            ' nor 1, and the single glass answer outside the four accepted types. Series 18 and 1
            ' instead need both the exterior and interior answers outside those types. For
            ' example, series 1 with exterior "Low-E/Argon" skips this rule.
            ReturnCode = False
            AddHistoryLogEntryFilterRule(60878, CStr(ReturnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If

        ' Stop FR 60880: Stop sill window configuration for Eclipse, Select, Pro, Extra and Deluxe
        ' The modification has been completed with PK 23.74
        If winProps.QV6_Garden_DoorModelAnswer = "Eclispe" OrElse winProps.QV6_Garden_DoorModelAnswer = "Select" _
        OrElse winProps.QV6_Garden_DoorModelAnswer = "Pro" OrElse winProps.QV6_Garden_DoorModelAnswer = "Extra" OrElse winProps.QV6_Garden_DoorModelAnswer = "Deluxe" Then
            ' Any of the five listed door model answers removes the part, whatever the series or
            ' glass answers are.
            ReturnCode = False
            AddHistoryLogEntryFilterRule(60880, CStr(ReturnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If

        'CMC-977

        If winProps.iSeriesID = 18 Then
            ' Series 18 is removed here unconditionally. For that series, the glass rule above
            ' only changes which entries are logged, not the returned value.
            ReturnCode = False
            AddHistoryLogEntryFilterRule(83603, CStr(ReturnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If

        Return ReturnCode
    End Function

    ''' <summary>
    ''' Keeps the part for series 18 or 1, except series 18 with the "Half Door (1 Set of Panel)"
    ''' answer. The two checks cover disjoint series, so at most one entry is logged. For example,
    ''' series 18 with any other door answer returns True and logs nothing.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case354(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim ReturnCode As Boolean = True
        Dim winProps As WindowInfo_WNPE354 = New WindowInfo_WNPE354(SourceWindow)

        'Assembly: Jamb - Part: JH05211: Complete Frame
        If winProps.iSeriesID <> 18 AndAlso winProps.iSeriesID <> 1 Then
            ReturnCode = False
            AddHistoryLogEntryFilterRule(60793, CStr(ReturnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If


        'CMC-5287 Constant Shrinkage Order: Complete Doors and Windows, Curtain Walls and Skylights(Filtered) ; Primus doors with deep sill
        If winProps.iSeriesID = 18 AndAlso winProps.QV2_Frame_CompleteDoorAnswer = "Half Door (1 Set of Panel)" Then
            ReturnCode = False
            AddHistoryLogEntryFilterRule(85736, CStr(ReturnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If

        Return ReturnCode
    End Function

    ''' <summary>
    ''' Uses the same series test as case 354 with its operands swapped: only series 1 or 18 keep
    ''' the part.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case355(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim ReturnCode As Boolean = True
        Dim winProps As WindowInfo_WNPE355 = New WindowInfo_WNPE355(SourceWindow)

        'Assembly: Jamb - Part: JH05211: Complete Frame
        If winProps.iSeriesID <> 1 AndAlso winProps.iSeriesID <> 18 Then
            ReturnCode = False
            AddHistoryLogEntryFilterRule(60796, CStr(ReturnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If
        Return ReturnCode
    End Function

    ''' <summary>
    ''' Keeps the part only when iSeriesID is 19 or 24; every other series is logged under rule
    ''' 60783.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case360(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim ReturnCode As Boolean = True
        Dim winProps As WindowInfo_WNPE360 = New WindowInfo_WNPE360(SourceWindow)

        'Assembly: Jamb - Part: JH05211: Complete Frame
        If winProps.iSeriesID <> 19 AndAlso winProps.iSeriesID <> 24 Then
            ReturnCode = False
            AddHistoryLogEntryFilterRule(60783, CStr(ReturnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If
        Return ReturnCode
    End Function

    ''' <summary>
    ''' Drops the part for series 18 and 1, and for series 21 through 24; every other series keeps
    ''' it. The two sets don't overlap, so each call logs at most one entry.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case359(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim ReturnCode As Boolean = True
        Dim winProps As WindowInfo_WNPE359 = New WindowInfo_WNPE359(SourceWindow)

        'Assembly: Jamb - Part: JH05211: Complete Frame
        If winProps.iSeriesID = 18 OrElse winProps.iSeriesID = 1 Then
            ReturnCode = False
            AddHistoryLogEntryFilterRule(60784, CStr(ReturnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If

        If winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then
            ReturnCode = False
            AddHistoryLogEntryFilterRule(88436, CStr(ReturnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If

        Return ReturnCode
    End Function

    ''' <summary>
    ''' Filters the same series sets as case 359 but logs under rule numbers 60785 and 88435.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case347(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim ReturnCode As Boolean = True
        Dim winProps As WindowInfo_WNPE347 = New WindowInfo_WNPE347(SourceWindow)

        'Assembly: Jamb - Part: JH05211: Complete Frame
        If winProps.iSeriesID = 18 OrElse winProps.iSeriesID = 1 Then
            ReturnCode = False
            AddHistoryLogEntryFilterRule(60785, CStr(ReturnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If


        If winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then
            ReturnCode = False
            AddHistoryLogEntryFilterRule(88435, CStr(ReturnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If

        Return ReturnCode
    End Function

    ''' <summary>
    ''' Sends each window to exactly one helper: series 21 to 24 go to the custom-width rule, and
    ''' all other series go to the trim rule. Both helpers reuse the wrapper built here instead of
    ''' building their own.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case361(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim ReturnCode As Boolean = True
        Dim winProps As WindowInfo_WNPE361 = New WindowInfo_WNPE361(SourceWindow)


        If winProps.iSeriesID <> 21 AndAlso winProps.iSeriesID <> 22 AndAlso winProps.iSeriesID <> 23 _
                AndAlso winProps.iSeriesID <> 24 Then
            ReturnCode = CSAssemblyPartFiltering_Case361_R89340(SourceWindow, AssemblyID, PartID, ReturnCode, winProps)
        End If


        ' This condition is the exact complement of the one above, so the two branches never both
        ' run.
        If winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then
            ReturnCode = CSAssemblyPartFiltering_Case361_R89342(SourceWindow, AssemblyID, PartID, ReturnCode, winProps)

        End If

        Return ReturnCode
    End Function
    ''' <summary>
    ''' Outside series 18 and 1 the part is always dropped. Series 18 and 1 keep it when the jamb
    ''' width answer is "Other (Jamb Extension Included)" or the trim answer is "3 sides" or "4
    ''' Sides". For example, series 1 with that jamb width fails all three clauses and returns rc
    ''' unchanged.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case361_R89340(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE361) As Boolean
        Dim ReturnCode As Boolean = rc

        If (winProps.iSeriesID <> 18 AndAlso winProps.iSeriesID <> 1) OrElse _
           (winProps.iSeriesID = 18 AndAlso winProps.QV2_Frame_JambWidthAnswer <> "Other (Jamb Extension Included)" AndAlso _
                winProps.QV3_Frame_InteriorPVCJTrim34Answer <> "3 sides" AndAlso winProps.QV3_Frame_InteriorPVCJTrim34Answer <> "4 Sides") OrElse _
           (winProps.iSeriesID = 1 AndAlso winProps.QV2_Frame_JambWidthAnswer <> "Other (Jamb Extension Included)" AndAlso _
                winProps.QV3_Frame_InteriorPVCJTrim34Answer <> "3 sides" AndAlso winProps.QV3_Frame_InteriorPVCJTrim34Answer <> "4 Sides") Then
            ReturnCode = False
            AddHistoryLogEntryFilterRule(60792, CStr(ReturnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If
        Return ReturnCode
    End Function
    ''' <summary>
    ''' The three clauses together keep the part only when the jamb width is "Other (Jamb Extension
    ''' Included)", the extension answer is "Custom" and the custom overall width is above 9.75. A
    ''' width of 9.75 is filtered and 10 is kept; any other combination logs rule 89341.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case361_R89342(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE361) As Boolean
        Dim ReturnCode As Boolean = rc

        If (winProps.QV2_Frame_JambWidthAnswer <> "Other (Jamb Extension Included)") _
           OrElse (winProps.QV2_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso winProps.QV4_Frame_OtherJambExtensionWidthAnswer <> "Custom") _
           OrElse (winProps.QV2_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso winProps.QV4_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso winProps.QV5_Frame_CustomJambOverallWidthFloatValue <= 9.75) Then
            ReturnCode = False
            AddHistoryLogEntryFilterRule(89341, CStr(ReturnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If
        Return ReturnCode
    End Function

    ''' <summary>
    ''' Runs two series-based filters for every window, then a screen-side rule that applies only to
    ''' series 1.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case344(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim ReturnCode As Boolean = True
        Dim winProps As WindowInfo_WNPE344 = New WindowInfo_WNPE344(SourceWindow)


        'CAS-81552
        If winProps.iSeriesID = 14 OrElse winProps.iSeriesID = 13 OrElse winProps.iSeriesID = 16 Then
            ReturnCode = False
            AddHistoryLogEntryFilterRule(60685, CStr(ReturnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If


        ' Assemblies 15 and 16 share one test: they survive only under series 5, 1 or 21. Any
        ' other assembly ID skips this rule.
        If (AssemblyID = 15 AndAlso winProps.iSeriesID <> 5 AndAlso winProps.iSeriesID <> 1 AndAlso winProps.iSeriesID <> 21) OrElse (AssemblyID = 16 AndAlso winProps.iSeriesID <> 5 AndAlso winProps.iSeriesID <> 1 AndAlso winProps.iSeriesID <> 21) Then
            ReturnCode = False
            AddHistoryLogEntryFilterRule(69815, CStr(ReturnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If

        ' For series 1 neither check above can fire, so on this path the helper alone decides the
        ' result.
        If winProps.iSeriesID = 1 Then
            ReturnCode = CSAssemblyPartFiltering_Case344_R67748(SourceWindow, AssemblyID, PartID, ReturnCode, winProps)
        End If
        Return ReturnCode
    End Function
    ''' <summary>
    ''' Assembly 128 is dropped when the screen side answer is "Left". Assembly 127 is dropped when
    ''' the answer is "Right", or when the option answer is neither "One Screen" nor "One Sliding
    ''' Screen". Every other assembly ID passes through with rc unchanged.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case344_R67748(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE344) As Boolean
        Dim ReturnCode As Boolean = rc

        If (AssemblyID = 128 AndAlso winProps.QV2_Screen_ScreenSideAnswer = "Left") OrElse _
           (AssemblyID = 127 AndAlso winProps.QV2_Screen_ScreenSideAnswer = "Right") OrElse _
           (AssemblyID = 127 AndAlso winProps.QV3_Screen_ScreenOptionAnswer <> "One Screen" AndAlso _
                                  winProps.QV3_Screen_ScreenOptionAnswer <> "One Sliding Screen") Then
            ReturnCode = False
            AddHistoryLogEntryFilterRule(67747, CStr(ReturnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If
        Return ReturnCode
    End Function

    ''' <summary>
    ''' Drops the part when the base product type is SNScreen or the series is 18 or 1. Even if
    ''' several of these conditions hold, only one entry is logged.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case345(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim ReturnCode As Boolean = True
        Dim winProps As WindowInfo_WNPE345 = New WindowInfo_WNPE345(SourceWindow)

        'Assembly: Screen - Part: SN1253: Screen
        If winProps.iBasePType = WeltaRia.ProductTypes.SNScreen OrElse winProps.iSeriesID = 18 OrElse winProps.iSeriesID = 1 Then
            ReturnCode = False
            AddHistoryLogEntryFilterRule(60735, CStr(ReturnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If
        Return ReturnCode
    End Function

    ''' <summary>
    ''' Keeps the part only under series 1; every other series is logged under rule 60763 and
    ''' returns False.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case351(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim ReturnCode As Boolean = True
        Dim winProps As WindowInfo_WNPE351 = New WindowInfo_WNPE351(SourceWindow)

        'Assembly: N/A - Part: SN4024: Install Kit
        If winProps.iSeriesID <> 1 Then
            ReturnCode = False
            AddHistoryLogEntryFilterRule(60763, CStr(ReturnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Part)
        End If
        Return ReturnCode
    End Function

End Class
