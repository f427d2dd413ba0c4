' Decides, for each window case, whether an assembly stays in the bill of materials, using
' door-panel answers read from a case-specific WindowInfo wrapper built around the source window.
' Every filter follows one pattern. It starts with Include True and clears it when the glass
' family answer is "No Glass", "Bore No Glass" or "Unanswered". It clears it again when the glass
' quantity answer is one of a listed run of digit strings, and records each rule that fires
' through AddHistoryLogEntryFilterRule under its own rule number. The two tests are independent,
' so one call can write zero, one or two log entries, and nothing sets Include back to True once
' it is cleared. The functions read no fields of the class; their only side effect is the history
' entries they write.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


#Region "  Assembly Filter Rules  "

    ''' <summary>
    ''' For case 321 the quantity test covers "1" through "6". Tracing two inputs: a glass family
    ''' outside the three listed answers with quantity "7" passes both tests and returns True with
    ''' no log entry. Family "No Glass" with quantity "2" fails both tests, logs rules 80898 then
    ''' 80966, and returns False.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case321(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim Include As Boolean = True   'Assume true, set false to ignore assembly.

        Dim pWindow As AWindow
        pWindow = SourceWindow

        ' The wrapper type is specific to this case, so the answer properties read below come from
        ' WindowInfo_WNAE321 and must exist on that class; reusing this body for another case
        ' means swapping the wrapper type too.
        Dim WindowInfo As New WindowInfo_WNAE321(pWindow)

        ' The answers are compared as exact strings with =, so a value that differs in spacing or
        ' wording does not match and the assembly stays included; a Nothing answer equals none of
        ' these literals and also leaves Include True.
        If WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" _
           OrElse WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" _
           OrElse WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered" Then
            Include = False
            ' Include is already False here, so the logger always receives False; the three -1
            ' arguments are the same in every call in this file, and the entry is tagged as
            ' filtered out and hidden in both report and take-off.
            Call AddHistoryLogEntryFilterRule(80898, Include, AssemblyID, -1, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.HiddenInReportAndTakeOff)
        End If
        ' No ElseIf joins this block to the one above, so a window with no glass and a listed
        ' quantity is logged twice under two rule numbers, though the result is the same False.
        If WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "1" _
           OrElse WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "2" _
           OrElse WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "3" _
           OrElse WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "4" _
           OrElse WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "5" _
           OrElse WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "6" Then
            Include = False
            Call AddHistoryLogEntryFilterRule(80966, Include, AssemblyID, -1, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.HiddenInReportAndTakeOff)
        End If
        ' True comes back only when neither rule fired.
        Return Include
    End Function




    ''' <summary>
    ''' Case 296 accepts the widest quantity range here, "1" through "8", logging rule 80886 for the
    ''' glass family and 80982 for the quantity.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case296(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim Include As Boolean = True   'Assume true, set false to ignore assembly.

        Dim pWindow As AWindow
        pWindow = SourceWindow

        Dim WindowInfo As New WindowInfo_WNAE296(pWindow)

        If WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" _
           OrElse WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" _
           OrElse WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered" Then
            Include = False
            Call AddHistoryLogEntryFilterRule(80886, Include, AssemblyID, -1, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.HiddenInReportAndTakeOff)
        End If
        ' Quantities are matched as text, not parsed, so "9", "10" or a padded "08" fall outside
        ' the list and keep the assembly.
        If WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "1" _
           OrElse WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "2" _
           OrElse WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "3" _
           OrElse WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "4" _
           OrElse WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "5" _
           OrElse WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "6" _
           OrElse WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "7" _
           OrElse WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "8" Then
            Include = False
            Call AddHistoryLogEntryFilterRule(80982, Include, AssemblyID, -1, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.HiddenInReportAndTakeOff)
        End If
        Return Include
    End Function



    ''' <summary>
    ''' Case 295 hides the assembly for quantities "1" through "7", with family rule 80887 and
    ''' quantity rule 80986.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case295(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim Include As Boolean = True   'Assume true, set false to ignore assembly.

        Dim pWindow As AWindow
        pWindow = SourceWindow

        Dim WindowInfo As New WindowInfo_WNAE295(pWindow)

        If WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" _
           OrElse WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" _
           OrElse WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered" Then
            Include = False
            Call AddHistoryLogEntryFilterRule(80887, Include, AssemblyID, -1, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.HiddenInReportAndTakeOff)
        End If
        ' For example, quantity "7" clears Include here, while the same answer passes the case 321
        ' check, which stops at "6".
        If WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "1" _
           OrElse WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "2" _
           OrElse WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "3" _
           OrElse WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "4" _
           OrElse WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "5" _
           OrElse WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "6" _
           OrElse WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "7" Then
            Include = False
            Call AddHistoryLogEntryFilterRule(80986, Include, AssemblyID, -1, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.HiddenInReportAndTakeOff)
        End If
        Return Include
    End Function




    ''' <summary>
    ''' Case 294 uses the same "1" to "6" range as case 321 but reads WindowInfo_WNAE294 and logs
    ''' under 80888 and 80987, so the rule numbers are what tell the two cases apart in the history.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case294(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim Include As Boolean = True   'Assume true, set false to ignore assembly.

        Dim pWindow As AWindow
        pWindow = SourceWindow

        Dim WindowInfo As New WindowInfo_WNAE294(pWindow)

        If WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" _
           OrElse WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" _
           OrElse WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered" Then
            Include = False
            Call AddHistoryLogEntryFilterRule(80888, Include, AssemblyID, -1, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.HiddenInReportAndTakeOff)
        End If
        ' "6" is the highest quantity that excludes here; "7" leaves Include True unless the
        ' family test already fired.
        If WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "1" _
           OrElse WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "2" _
           OrElse WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "3" _
           OrElse WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "4" _
           OrElse WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "5" _
           OrElse WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "6" Then
            Include = False
            Call AddHistoryLogEntryFilterRule(80987, Include, AssemblyID, -1, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.HiddenInReportAndTakeOff)
        End If
        Return Include
    End Function




    ''' <summary>
    ''' Case 293 narrows the quantity run to "1" through "5", with rules 80889 and 80991.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case293(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim Include As Boolean = True   'Assume true, set false to ignore assembly.

        Dim pWindow As AWindow
        pWindow = SourceWindow

        Dim WindowInfo As New WindowInfo_WNAE293(pWindow)

        If WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" _
           OrElse WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" _
           OrElse WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered" Then
            Include = False
            Call AddHistoryLogEntryFilterRule(80889, Include, AssemblyID, -1, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.HiddenInReportAndTakeOff)
        End If
        ' The list is a chain of OrElse equality tests, so widening or narrowing the range means
        ' adding or removing whole comparison lines; the logger call below does not depend on
        ' which value matched.
        If WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "1" _
           OrElse WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "2" _
           OrElse WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "3" _
           OrElse WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "4" _
           OrElse WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "5" Then
            Include = False
            Call AddHistoryLogEntryFilterRule(80991, Include, AssemblyID, -1, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.HiddenInReportAndTakeOff)
        End If
        Return Include
    End Function




    ''' <summary>
    ''' Case 292 excludes quantities "1" through "4", logging rule 80890 or 80975.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case292(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim Include As Boolean = True   'Assume true, set false to ignore assembly.

        Dim pWindow As AWindow
        pWindow = SourceWindow

        Dim WindowInfo As New WindowInfo_WNAE292(pWindow)

        If WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" _
           OrElse WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" _
           OrElse WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered" Then
            Include = False
            Call AddHistoryLogEntryFilterRule(80890, Include, AssemblyID, -1, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.HiddenInReportAndTakeOff)
        End If
        ' Quantity "4" excludes and "5" keeps, as long as the family answer is not one of the
        ' three no-glass values.
        If WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "1" _
           OrElse WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "2" _
           OrElse WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "3" _
           OrElse WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "4" Then
            Include = False
            Call AddHistoryLogEntryFilterRule(80975, Include, AssemblyID, -1, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.HiddenInReportAndTakeOff)
        End If
        Return Include
    End Function




    ''' <summary>
    ''' Case 291 stops at quantity "3", with rules 80891 and 81008.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case291(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim Include As Boolean = True   'Assume true, set false to ignore assembly.

        Dim pWindow As AWindow
        pWindow = SourceWindow

        Dim WindowInfo As New WindowInfo_WNAE291(pWindow)

        If WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" _
           OrElse WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" _
           OrElse WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered" Then
            Include = False
            Call AddHistoryLogEntryFilterRule(80891, Include, AssemblyID, -1, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.HiddenInReportAndTakeOff)
        End If
        ' With family "No Glass" and quantity "5", only the first rule fires, giving one log entry
        ' and a False result.
        If WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "1" _
           OrElse WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "2" _
           OrElse WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "3" Then
            Include = False
            Call AddHistoryLogEntryFilterRule(81008, Include, AssemblyID, -1, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.HiddenInReportAndTakeOff)
        End If
        Return Include
    End Function




    ''' <summary>
    ''' Case 338 shares the "1" to "5" range of case 293 but reads WindowInfo_WNAE338 and logs 80879
    ''' and 80992.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case338(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim Include As Boolean = True   'Assume true, set false to ignore assembly.

        Dim pWindow As AWindow
        pWindow = SourceWindow

        Dim WindowInfo As New WindowInfo_WNAE338(pWindow)

        If WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" _
           OrElse WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" _
           OrElse WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered" Then
            Include = False
            Call AddHistoryLogEntryFilterRule(80879, Include, AssemblyID, -1, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.HiddenInReportAndTakeOff)
        End If
        ' An empty quantity answer matches none of these values and leaves the assembly included,
        ' so only the family test can drop such a window.
        If WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "1" _
           OrElse WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "2" _
           OrElse WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "3" _
           OrElse WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "4" _
           OrElse WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "5" Then
            Include = False
            Call AddHistoryLogEntryFilterRule(80992, Include, AssemblyID, -1, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.HiddenInReportAndTakeOff)
        End If
        Return Include
    End Function




    ''' <summary>
    ''' Case 336 excludes quantities "1" through "4", like case 292, under rules 80880 and 80976.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case336(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim Include As Boolean = True   'Assume true, set false to ignore assembly.

        Dim pWindow As AWindow
        pWindow = SourceWindow

        Dim WindowInfo As New WindowInfo_WNAE336(pWindow)

        If WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" _
           OrElse WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" _
           OrElse WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered" Then
            Include = False
            Call AddHistoryLogEntryFilterRule(80880, Include, AssemblyID, -1, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.HiddenInReportAndTakeOff)
        End If
        ' The family check above is not a guard: this test still runs after it fires and may add a
        ' second entry.
        If WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "1" _
           OrElse WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "2" _
           OrElse WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "3" _
           OrElse WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "4" Then
            Include = False
            Call AddHistoryLogEntryFilterRule(80976, Include, AssemblyID, -1, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.HiddenInReportAndTakeOff)
        End If
        Return Include
    End Function




    ''' <summary>
    ''' Case 337 excludes quantities "1" through "3", like case 291, under rules 80881 and 81009.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case337(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim Include As Boolean = True   'Assume true, set false to ignore assembly.

        Dim pWindow As AWindow
        pWindow = SourceWindow

        Dim WindowInfo As New WindowInfo_WNAE337(pWindow)

        If WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" _
           OrElse WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" _
           OrElse WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered" Then
            Include = False
            Call AddHistoryLogEntryFilterRule(80881, Include, AssemblyID, -1, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.HiddenInReportAndTakeOff)
        End If
        ' Quantity "3" clears Include; "4" leaves it set.
        If WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "1" _
           OrElse WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "2" _
           OrElse WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "3" Then
            Include = False
            Call AddHistoryLogEntryFilterRule(81009, Include, AssemblyID, -1, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.HiddenInReportAndTakeOff)
        End If
        Return Include
    End Function




    ''' <summary>
    ''' Case 335 excludes only quantities "1" and "2", with rules 80882 and 81000.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case335(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim Include As Boolean = True   'Assume true, set false to ignore assembly.

        Dim pWindow As AWindow
        pWindow = SourceWindow

        Dim WindowInfo As New WindowInfo_WNAE335(pWindow)

        If WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" _
           OrElse WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" _
           OrElse WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered" Then
            Include = False
            Call AddHistoryLogEntryFilterRule(80882, Include, AssemblyID, -1, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.HiddenInReportAndTakeOff)
        End If
        ' For example, quantity "2" with a glass family answer gives one entry under 81000 and
        ' returns False, while quantity "3" with the same family returns True and writes no entry.
        If WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "1" _
           OrElse WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "2" Then
            Include = False
            Call AddHistoryLogEntryFilterRule(81000, Include, AssemblyID, -1, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.HiddenInReportAndTakeOff)
        End If
        Return Include
    End Function




    ''' <summary>
    ''' Case 334 has the narrowest quantity rule, a single value, and logs under 80883 or 81016.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case334(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim Include As Boolean = True   'Assume true, set false to ignore assembly.

        Dim pWindow As AWindow
        pWindow = SourceWindow

        Dim WindowInfo As New WindowInfo_WNAE334(pWindow)

        If WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" _
           OrElse WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" _
           OrElse WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered" Then
            Include = False
            Call AddHistoryLogEntryFilterRule(80883, Include, AssemblyID, -1, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.HiddenInReportAndTakeOff)
        End If
        ' A single equality takes the place of the OrElse chain used by the other cases; adding a
        ' value means extending this condition in the same way.
        If WindowInfo.QV3_DoorPanel_GlassQuantityAnswer = "1" Then
            Include = False
            Call AddHistoryLogEntryFilterRule(81016, Include, AssemblyID, -1, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.HiddenInReportAndTakeOff)
        End If
        Return Include
    End Function




    ''' <summary>
    ''' Case 229 keeps only the glass family test, so the assembly is excluded only for "No Glass",
    ''' "Bore No Glass" or "Unanswered", logged under 80884, and the quantity answer has no effect.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case229(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim Include As Boolean = True   'Assume true, set false to ignore assembly.

        Dim pWindow As AWindow
        pWindow = SourceWindow

        Dim WindowInfo As New WindowInfo_WNAE229(pWindow)

        If WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" _
           OrElse WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" _
           OrElse WindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered" Then
            Include = False
            Call AddHistoryLogEntryFilterRule(80884, Include, AssemblyID, -1, -1, -1, BomHistoryActions.FilteredOut, BomHistoryTargets.HiddenInReportAndTakeOff)
        End If
        ' With one rule, this function writes at most one log entry per call.
        Return Include
    End Function

#End Region

End Class
