' Decides, for one part within an assembly, whether the bill of materials for a window keeps it,
' returning True to keep it and False to exclude it. Each case method wraps the window in its own
' case-specific property object, starts from True and runs a series of independent rules. Every
' rule that matches sets the result to False and records a history entry carrying that rule's
' number, so one part can log several exclusions. Some cases pass the running result and the same
' property object to a follow-up method for series 21 to 24, which can only turn the result False
' and never back to True. Custom conditions are evaluated lazily through flags on the property
' object, so repeated checks on that object reuse one evaluation.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


#Region " WindowPartFiltering and GrillePartFiltering Script Functions "

    ''' <summary>
    ''' Keeps the part only when the jamb width answer is exactly 6 5/8 followed by a double quote
    ''' and the series is outside 21 to 24. For example, series 18 with that width is kept, while
    ''' series 22 with the same width, or any series with another width, is excluded under rule
    ''' 88809.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case553(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True

        Dim win As AWindow = SourceWindow

        Dim winProps As New WindowInfo_WNPE553(win)

        ' ControlChars.Quote appends a double-quote character, so the comparison is against the
        ' text with its inch mark, not the bare fraction.
        If (winProps.QV2_Frame_JambWidthAnswer <> "6 5/8" + ControlChars.Quote) OrElse (winProps.iSeriesID = 21) OrElse (winProps.iSeriesID = 22) OrElse (winProps.iSeriesID = 23) OrElse (winProps.iSeriesID = 24) Then
            rc = False
            AddHistoryLogEntryFilterRule(88809, rc, AssemblyID, , PartID, , BomHistoryActions.ExcludeByFilter, BomHistoryTargets.Part)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Same rule as the 553 case, read through this case's own property type and logged as rule
    ''' 88811.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case552(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True

        Dim win As AWindow = SourceWindow

        Dim winProps As New WindowInfo_WNPE552(win)

        If (winProps.QV2_Frame_JambWidthAnswer <> "6 5/8" + ControlChars.Quote) OrElse (winProps.iSeriesID = 21) OrElse (winProps.iSeriesID = 22) OrElse (winProps.iSeriesID = 23) OrElse (winProps.iSeriesID = 24) Then
            rc = False
            AddHistoryLogEntryFilterRule(88811, rc, AssemblyID, , PartID, , BomHistoryActions.ExcludeByFilter, BomHistoryTargets.Part)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Here the custom condition being True excludes the part, which is the opposite sense from the
    ''' 512 and 513 cases.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case538(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True

        Dim win As AWindow = SourceWindow

        Dim winProps As New WindowInfo_WNPE538(win)


        ' Evaluates the named condition only if its flag shows it unset, then stores the result
        ' and clears the flag, so later reads on the same object skip the call.
        If winProps.CFNotSet_AcI877Cmto Then
            winProps.CF_AcI877Cmto = CustomCondition("AcI877Cmto", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_AcI877Cmto = False
        End If
        If winProps.CF_AcI877Cmto = True Then
            rc = False
            AddHistoryLogEntryFilterRule(70545, rc, AssemblyID, , PartID, , BomHistoryActions.ExcludeByFilter, BomHistoryTargets.Part)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Works in two stages: the custom condition must hold or the part is excluded under 70771, and
    ''' for series 21 to 24 the follow-up may exclude it too. Both stages run even after the first
    ''' has excluded the part, so two entries can be logged.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case512(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True

        Dim win As AWindow = SourceWindow

        Dim winProps As New WindowInfo_WNPE512(win)


        If winProps.CFNotSet_IsInstValue8430 Then
            winProps.CF_IsInstValue8430 = CustomCondition("IsInstValue843>0", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_IsInstValue8430 = False
        End If
        If winProps.CF_IsInstValue8430 = False Then
            rc = False
            AddHistoryLogEntryFilterRule(70771, rc, AssemblyID, , PartID, , BomHistoryActions.ExcludeByFilter, BomHistoryTargets.Part)
        End If

        If (winProps.iSeriesID = 21) OrElse (winProps.iSeriesID = 22) OrElse (winProps.iSeriesID = 23) OrElse (winProps.iSeriesID = 24) Then
            ' The running result is passed in and reassigned from the return value, so an
            ' exclusion from the first stage survives whatever the follow-up decides.
            rc = CSAssemblyPartFiltering_Case512_R89336(SourceWindow, AssemblyID, PartID, rc, winProps)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Excludes only a custom jamb extension whose overall width is above 9.75. For example, 10.0
    ''' excludes under 89335, while exactly 9.75 returns rc unchanged. The comparison is against a
    ''' Single literal, marked by the F suffix.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case512_R89336(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE512) As Boolean

        If (winProps.QV2_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") AndAlso (winProps.QV3_Frame_OtherJambExtensionWidthAnswer = "Custom") AndAlso (winProps.QV4_Frame_CustomJambOverallWidthFloatValue > 9.75F) Then
            rc = False
            AddHistoryLogEntryFilterRule(89335, rc, AssemblyID, , PartID, , BomHistoryActions.ExcludeByFilter, BomHistoryTargets.Part)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Mirrors the 512 case, with a different condition name, rule 70772 for the condition and a
    ''' follow-up that logs 89333.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case513(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True

        Dim win As AWindow = SourceWindow

        Dim winProps As New WindowInfo_WNPE513(win)


        If winProps.CFNotSet_AcI842Cs Then
            winProps.CF_AcI842Cs = CustomCondition("AcI842Cs", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_AcI842Cs = False
        End If
        If winProps.CF_AcI842Cs = False Then
            rc = False
            AddHistoryLogEntryFilterRule(70772, rc, AssemblyID, , PartID, , BomHistoryActions.ExcludeByFilter, BomHistoryTargets.Part)
        End If

        If (winProps.iSeriesID = 21) OrElse (winProps.iSeriesID = 22) OrElse (winProps.iSeriesID = 23) OrElse (winProps.iSeriesID = 24) Then
            rc = CSAssemblyPartFiltering_Case513_R89334(SourceWindow, AssemblyID, PartID, rc, winProps)
        End If

        Return rc
    End Function

    Private Function CSAssemblyPartFiltering_Case513_R89334(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE513) As Boolean

        ' Same three-part test and 9.75 threshold as the 512 follow-up, so a width of 10.0
        ' excludes and 9.75 does not.
        If (winProps.QV2_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") AndAlso (winProps.QV3_Frame_OtherJambExtensionWidthAnswer = "Custom") AndAlso (winProps.QV4_Frame_CustomJambOverallWidthFloatValue > 9.75F) Then
            rc = False
            AddHistoryLogEntryFilterRule(89333, rc, AssemblyID, , PartID, , BomHistoryActions.ExcludeByFilter, BomHistoryTargets.Part)
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Applies six rule groups in turn, each able to exclude the part on its own, then finishes
    ''' with the custom condition and the series 21 to 24 follow-up.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case542(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True

        Dim win As AWindow = SourceWindow

        Dim winProps As New WindowInfo_WNPE542(win)

        If (winProps.iSeriesID = 1) Then
            rc = False
            AddHistoryLogEntryFilterRule(70803, rc, AssemblyID, , PartID, , BomHistoryActions.ExcludeByFilter, BomHistoryTargets.Part)
        End If

        ' AndAlso groups inside each parenthesis and OrElse joins the groups. The part is excluded
        ' for assembly 217 with series 18 and aluminum extension material; for any series outside
        ' 21 to 24 whose jamb answer is not the Other option; or for series 21 to 24 whose jamb
        ' answer is neither Other nor 6 5/8". For example, series 21 with 6 5/8" passes this rule.
        If (AssemblyID = 217 AndAlso winProps.iSeriesID = 18 AndAlso winProps.QV2_Frame_LumaExtensionMaterialAnswer = "Aluminum") OrElse (winProps.iSeriesID <> 21 AndAlso winProps.iSeriesID <> 22 AndAlso winProps.iSeriesID <> 23 AndAlso winProps.iSeriesID <> 24 AndAlso winProps.QV3_Frame_JambWidthAnswer <> "Other (Jamb Extension Included)") OrElse (winProps.iSeriesID = 21 AndAlso winProps.QV3_Frame_JambWidthAnswer <> "Other (Jamb Extension Included)" AndAlso winProps.QV3_Frame_JambWidthAnswer <> "6 5/8" + ControlChars.Quote) OrElse (winProps.iSeriesID = 22 AndAlso winProps.QV3_Frame_JambWidthAnswer <> "Other (Jamb Extension Included)" AndAlso winProps.QV3_Frame_JambWidthAnswer <> "6 5/8" + ControlChars.Quote) OrElse (winProps.iSeriesID = 23 AndAlso winProps.QV3_Frame_JambWidthAnswer <> "Other (Jamb Extension Included)" AndAlso winProps.QV3_Frame_JambWidthAnswer <> "6 5/8" + ControlChars.Quote) OrElse (winProps.iSeriesID = 24 AndAlso winProps.QV3_Frame_JambWidthAnswer <> "Other (Jamb Extension Included)" AndAlso winProps.QV3_Frame_JambWidthAnswer <> "6 5/8" + ControlChars.Quote) Then
            rc = False
            AddHistoryLogEntryFilterRule(88815, rc, AssemblyID, , PartID, , BomHistoryActions.ExcludeByFilter, BomHistoryTargets.Part)
        End If


        ' For series 21 to 24, choosing Other and then the 9 3/4" extended-to-interior width
        ' excludes the part under 89160.
        If (winProps.iSeriesID = 21 AndAlso winProps.QV3_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso winProps.QV4_Frame_OtherJambExtensionWidthAnswer = "9 3/4" + ControlChars.Quote + " (Extended to Interior)") OrElse (winProps.iSeriesID = 22 AndAlso winProps.QV3_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso winProps.QV4_Frame_OtherJambExtensionWidthAnswer = "9 3/4" + ControlChars.Quote + " (Extended to Interior)") OrElse (winProps.iSeriesID = 23 AndAlso winProps.QV3_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso winProps.QV4_Frame_OtherJambExtensionWidthAnswer = "9 3/4" + ControlChars.Quote + " (Extended to Interior)") OrElse (winProps.iSeriesID = 24 AndAlso winProps.QV3_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso winProps.QV4_Frame_OtherJambExtensionWidthAnswer = "9 3/4" + ControlChars.Quote + " (Extended to Interior)") Then
            rc = False
            AddHistoryLogEntryFilterRule(89160, rc, AssemblyID, , PartID, , BomHistoryActions.ExcludeByFilter, BomHistoryTargets.Part)
        End If

        ' For series outside 21 to 24, the part is excluded unless the interior extension
        ' application method is Applied 4 Sides or Loose 4 Sides. Every clause is joined by
        ' AndAlso, so the inner parentheses do not change the result.
        If (winProps.iSeriesID <> 21) AndAlso (winProps.iSeriesID <> 22) AndAlso (winProps.iSeriesID <> 23) AndAlso (winProps.iSeriesID <> 24 AndAlso winProps.QV5_Frame_InteriorJambExtensionApplicationMethodAnswer <> "Applied 4 Sides") AndAlso (winProps.QV5_Frame_InteriorJambExtensionApplicationMethodAnswer <> "Loose 4 Sides") Then
            rc = False
            AddHistoryLogEntryFilterRule(88817, rc, AssemblyID, , PartID, , BomHistoryActions.ExcludeByFilter, BomHistoryTargets.Part)
        End If

        ' Applies the same application-method test to series 21 to 24, but only when the jamb
        ' width is not 6 5/8". With 6 5/8" the method does not matter here.
        If (winProps.iSeriesID = 21 AndAlso winProps.QV3_Frame_JambWidthAnswer <> "6 5/8" + ControlChars.Quote AndAlso winProps.QV5_Frame_InteriorJambExtensionApplicationMethodAnswer <> "Applied 4 Sides" AndAlso winProps.QV5_Frame_InteriorJambExtensionApplicationMethodAnswer <> "Loose 4 Sides") OrElse (winProps.iSeriesID = 22 AndAlso winProps.QV3_Frame_JambWidthAnswer <> "6 5/8" + ControlChars.Quote AndAlso winProps.QV5_Frame_InteriorJambExtensionApplicationMethodAnswer <> "Applied 4 Sides" AndAlso winProps.QV5_Frame_InteriorJambExtensionApplicationMethodAnswer <> "Loose 4 Sides") OrElse (winProps.iSeriesID = 23 AndAlso winProps.QV3_Frame_JambWidthAnswer <> "6 5/8" + ControlChars.Quote AndAlso winProps.QV5_Frame_InteriorJambExtensionApplicationMethodAnswer <> "Applied 4 Sides" AndAlso winProps.QV5_Frame_InteriorJambExtensionApplicationMethodAnswer <> "Loose 4 Sides") OrElse (winProps.iSeriesID = 24 AndAlso winProps.QV3_Frame_JambWidthAnswer <> "6 5/8" + ControlChars.Quote AndAlso winProps.QV5_Frame_InteriorJambExtensionApplicationMethodAnswer <> "Applied 4 Sides" AndAlso winProps.QV5_Frame_InteriorJambExtensionApplicationMethodAnswer <> "Loose 4 Sides") Then
            rc = False
            AddHistoryLogEntryFilterRule(88818, rc, AssemblyID, , PartID, , BomHistoryActions.ExcludeByFilter, BomHistoryTargets.Part)
        End If


        ' The condition is evaluated at most once in this call, and its result also feeds nothing
        ' else, since the follow-up below reads only question answers.
        If winProps.CFNotSet_AcI842Cs Then
            winProps.CF_AcI842Cs = CustomCondition("AcI842Cs", New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_AcI842Cs = False
        End If
        If winProps.CF_AcI842Cs = False Then
            rc = False
            AddHistoryLogEntryFilterRule(70800, rc, AssemblyID, , PartID, , BomHistoryActions.ExcludeByFilter, BomHistoryTargets.Part)
        End If

        If (winProps.iSeriesID = 21) OrElse (winProps.iSeriesID = 22) OrElse (winProps.iSeriesID = 23) OrElse (winProps.iSeriesID = 24) Then
            rc = CSAssemblyPartFiltering_Case542_R89446(SourceWindow, AssemblyID, PartID, rc, winProps)
        End If

        Return rc
    End Function

    Private Function CSAssemblyPartFiltering_Case542_R89446(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNPE542) As Boolean

        ' The question numbers differ from the 512 and 513 follow-ups because each property type
        ' numbers its own questions; the 9.75 threshold is the same.
        If (winProps.QV3_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") AndAlso (winProps.QV4_Frame_OtherJambExtensionWidthAnswer = "Custom") AndAlso (winProps.QV6_Frame_CustomJambOverallWidthFloatValue > 9.75F) Then
            rc = False
            AddHistoryLogEntryFilterRule(89445, rc, AssemblyID, , PartID, , BomHistoryActions.ExcludeByFilter, BomHistoryTargets.Part)
        End If

        Return rc
    End Function

    Private Function CSAssemblyPartFiltering_Case543(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim rc As Boolean = True

        Dim win As AWindow = SourceWindow
        ' The grille application object is read from the window and wrapped in its own property
        ' object, separate from the window properties built below.
        Dim grApp As WeltaRia.AGrilleApp = Nothing
        grApp = win.Grilleapp
        Dim grAppProps As New GrilleAppInfo_WNPE543(grApp)

        Dim winProps As New WindowInfo_WNPE543(win)

        ' AndAlso binds tighter than OrElse, so this reads as three alternatives. The first is a
        ' nonempty product type containing Sliding in any letter case, with a door model other
        ' than Embossed, Flat, Round Top or Cambered Top. The others are grille app 6 or grille
        ' app 7 with no spacer bar. The empty check runs first, so IndexOf never runs on a null
        ' type. For example, "Sliding Door" with model "Flat" and grille app 5 keeps the part.
        If (String.IsNullOrEmpty(winProps.sPType) = False) AndAlso (winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso ((winProps.QV2_Garden_DoorModelAnswer <> "Embossed") AndAlso (winProps.QV2_Garden_DoorModelAnswer <> "Flat") AndAlso (winProps.QV2_Garden_DoorModelAnswer <> "Round Top") AndAlso (winProps.QV2_Garden_DoorModelAnswer <> "Cambered Top")) OrElse (grAppProps.QV3_ga_SpacerBarIncludedAnswer = "No" AndAlso grAppProps.iGAI = 6) OrElse (grAppProps.iGAI = 7 AndAlso grAppProps.QV3_ga_SpacerBarIncludedAnswer = "No") Then
            rc = False
            AddHistoryLogEntryFilterRule(70933, rc, AssemblyID, , PartID, , BomHistoryActions.ExcludeByFilter, BomHistoryTargets.Part)
        End If

        Return rc
    End Function

#End Region


End Class
