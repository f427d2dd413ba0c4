' Decides, for each window and assembly part, whether the part stays in the bill of materials:
' each CSAssemblyPartFiltering_CaseNNN function returns True to keep the part and False to drop
' it. Each one builds its own WindowInfo_WNPE wrapper over the source window, then runs its rules
' in a fixed order, reading series, product type, answer text or custom-condition values from that
' wrapper. A rule that matches overwrites the running result and records a history entry through
' AddHistoryLogEntryFilterRule, so later rules start from, and can override, earlier outcomes. The
' nested _R helpers receive the running result and the same wrapper and return the updated result,
' which the caller assigns back. A CFNotSet_ flag on the wrapper lets each custom condition be
' computed once and then reused.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Keeps the part only for series 1 windows whose interior frame material answer is exactly
    ''' "PVC Capped Inside", and either rule alone can drop it. Both rules run even after the first
    ''' one fires. A series 2 window with a "Wood" interior therefore gets two history entries and
    ''' returns False.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case438(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        ' Starts as True (keep), and the rules here can only clear it, so the result is the
        ' logical AND of all the keep conditions.
        Dim returnCode As Boolean = True
        Dim windowToFilter As WeltaRia.AWindow = SourceWindow
        Dim filteringCondition As Boolean
        ' A new wrapper is created on every call, so any custom-condition values cached on it last
        ' only for this call and the _R helpers it is handed to.
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNPE438(windowToFilter)

        'ProdTypes: All
        filteringCondition = (Not (winProps.iSeriesID = 1))
        ' CStr turns the Boolean into the text "False", and that text is what the history entry
        ' records as the result.
        If filteringCondition Then
            'Blade says to filter it out
            returnCode = False
            'add history log entry
            AddHistoryLogEntryFilterRule(67787, CStr(returnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Involved)
        End If

        ' VB string = treats Nothing as an empty string, so a window with no interior material
        ' answer fails the match and is dropped instead of throwing.
        filteringCondition = Not (winProps.QV2_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside")
        If filteringCondition Then
            'Blade says to filter it out
            returnCode = False
            'add history log entry
            AddHistoryLogEntryFilterRule(69816, CStr(returnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Involved)
        End If

        ' True only when neither rule fired.
        Return returnCode
    End Function
    ''' <summary>
    ''' Keeps the part only for series 1 and 18, and also drops series 18 windows answered "Half
    ''' Door (1 Set of Panel)". A series 1 window with that answer is kept, because the second rule
    ''' tests for series 18 first. A series 5 window fires only the first rule.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case410(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim returnCode As Boolean = True
        Dim windowToFilter As WeltaRia.AWindow = SourceWindow
        Dim filteringCondition As Boolean
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNPE410(windowToFilter)

        'ProdTypes: All
        filteringCondition = (Not (winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 18))
        If filteringCondition Then
            'Blade says to filter it out
            returnCode = False
            'add history log entry
            AddHistoryLogEntryFilterRule(67798, CStr(returnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Involved)
        End If

        'ProdTypes: All
        filteringCondition = ((winProps.iSeriesID = 18) _
                    AndAlso (winProps.QV2_Frame_CompleteDoorAnswer = "Half Door (1 Set of Panel)"))
        If filteringCondition Then
            'Blade says to filter it out
            returnCode = False
            'add history log entry
            AddHistoryLogEntryFilterRule(85859, CStr(returnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Involved)
        End If

        Return returnCode
    End Function
    ''' <summary>
    ''' Works the other way from most cases here: it drops the part for series 1 or 18, and
    ''' separately for any window whose base product type is the SlidingWindow enum value. A series
    ''' 1 sliding window fires both rules and is logged twice.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case376(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim returnCode As Boolean = True
        Dim windowToFilter As WeltaRia.AWindow = SourceWindow
        Dim filteringCondition As Boolean
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNPE376(windowToFilter)

        'ProdTypes: All
        filteringCondition = ((winProps.iSeriesID = 1) OrElse (winProps.iSeriesID = 18))
        If filteringCondition Then
            'Blade says to filter it out
            returnCode = False
            'add history log entry
            AddHistoryLogEntryFilterRule(67803, CStr(returnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Involved)
        End If

        'ProdTypes: All
        filteringCondition = winProps.iBasePType = WeltaRia.ProductTypes.SlidingWindow
        ' Compares against the enum value, while Case404 and Case415 search the base type's text
        ' for "Sliding".
        If filteringCondition Then
            'Blade says to filter it out
            returnCode = False
            'add history log entry
            AddHistoryLogEntryFilterRule(72473, CStr(returnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Involved)
        End If

        ' True only for windows outside series 1 and 18 whose base type is not SlidingWindow.
        Return returnCode
    End Function
    ''' <summary>
    ''' Single rule: only series 1 windows keep the part, and every other series is dropped with one
    ''' entry.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case425(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim returnCode As Boolean = True
        Dim windowToFilter As WeltaRia.AWindow = SourceWindow
        Dim filteringCondition As Boolean
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNPE425(windowToFilter)

        'ProdTypes: All
        filteringCondition = (Not (winProps.iSeriesID = 1))
        If filteringCondition Then
            'Blade says to filter it out
            returnCode = False
            'add history log entry
            AddHistoryLogEntryFilterRule(67681, CStr(returnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Involved)
        End If

        Return returnCode
    End Function
    ''' <summary>
    ''' The same series-1-only rule as Case425, but it passes a different first argument to the
    ''' history log.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case426(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim returnCode As Boolean = True
        Dim windowToFilter As WeltaRia.AWindow = SourceWindow
        Dim filteringCondition As Boolean
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNPE426(windowToFilter)

        'ProdTypes: All
        filteringCondition = (Not (winProps.iSeriesID = 1))
        If filteringCondition Then
            'Blade says to filter it out
            returnCode = False
            'add history log entry
            AddHistoryLogEntryFilterRule(67682, CStr(returnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Involved)
        End If

        Return returnCode
    End Function
    ''' <summary>
    ''' Drops the part for every series except 1, and drops series 1 as well when the exterior frame
    ''' material is exactly "Wood" or "PVC". Only series 1 windows with some other exterior material
    ''' keep it. Example: series 1 with "Aluminium" returns True, and series 1 with "PVC" returns
    ''' False with one entry.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case405(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim returnCode As Boolean = True
        Dim windowToFilter As WeltaRia.AWindow = SourceWindow
        Dim filteringCondition As Boolean
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNPE405(windowToFilter)

        'ProdTypes: All
        filteringCondition = (Not (winProps.iSeriesID = 1))
        If filteringCondition Then
            'Blade says to filter it out
            returnCode = False
            'add history log entry
            AddHistoryLogEntryFilterRule(67719, CStr(returnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Involved)
        End If

        'ProdTypes: All
        filteringCondition = (((winProps.iSeriesID = 1) AndAlso (winProps.QV2_Frame_ExteriorFrameMaterialAnswer = "Wood")) OrElse
            ((winProps.iSeriesID = 1) AndAlso (winProps.QV2_Frame_ExteriorFrameMaterialAnswer = "PVC")))
        If filteringCondition Then
            'Blade says to filter it out
            returnCode = False
            'add history log entry
            AddHistoryLogEntryFilterRule(67750, CStr(returnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Involved)
        End If

        ' A series 4 window fires only the first rule, because the second rule requires series 1
        ' in both of its branches.
        Return returnCode
    End Function
    ''' <summary>
    ''' Only series 1 windows reach the nested screen rule. Every other series keeps the part,
    ''' because nothing in this function sets False for them.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case413(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim returnCode As Boolean = True
        Dim windowToFilter As WeltaRia.AWindow = SourceWindow
        Dim filteringCondition As Boolean
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNPE413(windowToFilter)

        'ProdTypes: All
        filteringCondition = (winProps.iSeriesID = 1)
        If filteringCondition Then
            ' The helper takes the running result ByVal and returns it, so this assignment is what
            ' carries any change back.
            returnCode = CSAssemblyPartFiltering_Case413_R67726(SourceWindow, AssemblyID, PartID, returnCode, winProps)
        End If 'Block Resolve
        Return returnCode
    End Function

    ''' <summary>
    ''' Drops the part when the screen option says there is no screen ("No Screen" or "None"), for
    ''' any assembly. It also drops the part when a single sliding screen is on the right and the
    ''' assembly is 127, or on the left and the assembly is 128. The Condition text above does not
    ''' mention these assembly tests, but the code applies them. Example: AssemblyID 127 with "One
    ''' Sliding Screen" and side "Left" matches no clause, so rc comes back unchanged.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case413_R67726(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPE413) As Boolean
        'Condition: (([This].[QV2_Screen_ScreenOption]="One Sliding Screen") And [This].[QV3_Screen_ScreenSide]="Right") OR(([This].[QV2_Screen_ScreenOption]="One Sliding Screen") And [This].[QV3_Screen_ScreenSide]="Left") OR([This].[QV2_Screen_ScreenOption]="No Screen") OR([This].[QV2_Screen_ScreenOption]="None")
        Dim condResult As Boolean = (((AssemblyID = 127) AndAlso (winProps.QV2_Screen_ScreenOptionAnswer = "One Sliding Screen")) AndAlso
            (winProps.QV3_Screen_ScreenSideAnswer = "Right")) OrElse
            (((AssemblyID = 128) AndAlso (winProps.QV2_Screen_ScreenOptionAnswer = "One Sliding Screen")) AndAlso
            (winProps.QV3_Screen_ScreenSideAnswer = "Left")) OrElse
            (winProps.QV2_Screen_ScreenOptionAnswer = "No Screen") OrElse
            (winProps.QV2_Screen_ScreenOptionAnswer = "None")
        If condResult Then
            rc = False
            AddHistoryLogEntryFilterRule(67725, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Involved)
        End If
        ' When nothing matched, rc is returned exactly as the caller passed it in.
        Return rc
    End Function
    ''' <summary>
    ''' Single rule: only series 1 windows keep the part.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case428(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim returnCode As Boolean = True
        Dim windowToFilter As WeltaRia.AWindow = SourceWindow
        Dim filteringCondition As Boolean
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNPE428(windowToFilter)

        'ProdTypes: All
        filteringCondition = (Not (winProps.iSeriesID = 1))
        If filteringCondition Then
            'Blade says to filter it out
            returnCode = False
            'add history log entry
            AddHistoryLogEntryFilterRule(67758, CStr(returnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Involved)
        End If

        Return returnCode
    End Function
    ''' <summary>
    ''' Single rule: only series 1 windows keep the part, with its own first log argument.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case430(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim returnCode As Boolean = True
        Dim windowToFilter As WeltaRia.AWindow = SourceWindow
        Dim filteringCondition As Boolean
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNPE430(windowToFilter)

        'ProdTypes: All
        filteringCondition = (Not (winProps.iSeriesID = 1))
        If filteringCondition Then
            'Blade says to filter it out
            returnCode = False
            'add history log entry
            AddHistoryLogEntryFilterRule(67728, CStr(returnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Involved)
        End If

        Return returnCode
    End Function
    ''' <summary>
    ''' Runs three rules in order. First, drop when the series is none of 2, 19, 6, 23 or 24, unless
    ''' custom condition AcI631Cmo holds. Second, drop every series 1 window. Third, for the listed
    ''' series, defer to the AcI821Cfx helper.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case424(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim returnCode As Boolean = True
        Dim windowToFilter As WeltaRia.AWindow = SourceWindow
        Dim filteringCondition As Boolean
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNPE424(windowToFilter)

        'ProdTypes: All
        filteringCondition = ((winProps.iSeriesID <> 2) AndAlso (winProps.iSeriesID <> 19) AndAlso (winProps.iSeriesID <> 6) AndAlso (winProps.iSeriesID <> 23) AndAlso (winProps.iSeriesID <> 24))
        If filteringCondition Then
            ' The flag is checked before CustomCondition is called, so the condition is computed
            ' at most once per wrapper and only after the series test above has passed. Clearing
            ' the flag afterwards makes later reads use the cached CF_ value.
            If winProps.CFNotSet_AcI631Cmo Then
                winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_AcI631Cmo = False
            End If
            ' Replaces the series test with the negated custom result. For example, a series 7
            ' window passes the series test and is then dropped only if AcI631Cmo is false.
            filteringCondition = Not winProps.CF_AcI631Cmo
        End If
        If filteringCondition Then
            'Blade says to filter it out
            returnCode = False
            'add history log entry
            AddHistoryLogEntryFilterRule(67582, CStr(returnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Involved)
        End If

        'ProdTypes: All
        filteringCondition = (winProps.iSeriesID = 1)
        ' Series 1 is not in the list above, so the first rule may already have dropped it. This
        ' rule drops it regardless of AcI631Cmo, so every series 1 window ends False.
        If filteringCondition Then
            'Blade says to filter it out
            returnCode = False
            'add history log entry
            AddHistoryLogEntryFilterRule(67889, CStr(returnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Involved)
        End If

        'ProdTypes: All
        filteringCondition = ((winProps.iSeriesID = 6) OrElse (winProps.iSeriesID = 19) OrElse (winProps.iSeriesID = 2) OrElse (winProps.iSeriesID = 24) OrElse (winProps.iSeriesID = 23))
        ' This is exactly the complement of the first rule's series test, so each window goes
        ' through either the AcI631Cmo path or the AcI821Cfx helper, never both.
        If filteringCondition Then
            returnCode = CSAssemblyPartFiltering_Case424_R68911(SourceWindow, AssemblyID, PartID, returnCode, winProps)
        End If 'Block Resolve
        Return returnCode
    End Function
    ''' <summary>
    ''' Drops the part whenever custom condition AcI821Cfx holds. It uses the caller's wrapper, so a
    ''' value already cached there is reused rather than recomputed.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case424_R68911(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPE424) As Boolean
        'Condition: [Custom conditions]['AcI821Cfx']
        If winProps.CFNotSet_AcI821Cfx Then
            winProps.CF_AcI821Cfx = CustomCondition("AcI821Cfx", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_AcI821Cfx = False
        End If
        Dim condResult As Boolean = (winProps.CF_AcI821Cfx)
        If condResult Then
            rc = False
            AddHistoryLogEntryFilterRule(68910, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Involved)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Drops the part for series 1 or 18 windows and keeps it for every other series.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case421(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim returnCode As Boolean = True
        Dim windowToFilter As WeltaRia.AWindow = SourceWindow
        Dim filteringCondition As Boolean
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNPE421(windowToFilter)

        'ProdTypes: All
        filteringCondition = ((winProps.iSeriesID = 1) OrElse (winProps.iSeriesID = 18))
        If filteringCondition Then
            'Blade says to filter it out
            returnCode = False
            'add history log entry
            AddHistoryLogEntryFilterRule(67887, CStr(returnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Involved)
        End If

        Return returnCode
    End Function
    ''' <summary>
    ''' Same series 1 or 18 drop rule as Case421, with its own first log argument.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case423(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim returnCode As Boolean = True
        Dim windowToFilter As WeltaRia.AWindow = SourceWindow
        Dim filteringCondition As Boolean
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNPE423(windowToFilter)

        'ProdTypes: All
        filteringCondition = ((winProps.iSeriesID = 1) OrElse (winProps.iSeriesID = 18))
        If filteringCondition Then
            'Blade says to filter it out
            returnCode = False
            'add history log entry
            AddHistoryLogEntryFilterRule(67888, CStr(returnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Involved)
        End If

        Return returnCode
    End Function
    ''' <summary>
    ''' Drops the part for series 1 or 18, and separately drops it whenever custom condition
    ''' AcI823Cb is false.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case422(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim returnCode As Boolean = True
        Dim windowToFilter As WeltaRia.AWindow = SourceWindow
        Dim filteringCondition As Boolean
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNPE422(windowToFilter)

        'ProdTypes: All
        filteringCondition = ((winProps.iSeriesID = 1) OrElse (winProps.iSeriesID = 18))
        If filteringCondition Then
            'Blade says to filter it out
            returnCode = False
            'add history log entry
            AddHistoryLogEntryFilterRule(67890, CStr(returnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Involved)
        End If

        'ProdTypes: All
        If winProps.CFNotSet_AcI823Cb Then
            winProps.CF_AcI823Cb = CustomCondition("AcI823Cb", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_AcI823Cb = False
        End If
        ' Unlike Case424, this custom condition is not gated by a series test, so it is evaluated
        ' for every window.
        filteringCondition = Not winProps.CF_AcI823Cb
        If filteringCondition Then
            'Blade says to filter it out
            returnCode = False
            'add history log entry
            AddHistoryLogEntryFilterRule(68923, CStr(returnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Involved)
        End If

        Return returnCode
    End Function
    ''' <summary>
    ''' Same shape as Case410: keep series 1 and 18, but drop series 18 windows with the "Half Door
    ''' (1 Set of Panel)" answer.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case407(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim returnCode As Boolean = True
        Dim windowToFilter As WeltaRia.AWindow = SourceWindow
        Dim filteringCondition As Boolean
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNPE407(windowToFilter)

        'ProdTypes: All
        filteringCondition = ((Not (winProps.iSeriesID = 1)) AndAlso (Not (winProps.iSeriesID = 18)))
        If filteringCondition Then
            'Blade says to filter it out
            returnCode = False
            'add history log entry
            AddHistoryLogEntryFilterRule(67664, CStr(returnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Involved)
        End If

        'ProdTypes: All
        filteringCondition = ((winProps.iSeriesID = 18) AndAlso
            (winProps.QV2_Frame_CompleteDoorAnswer = "Half Door (1 Set of Panel)"))
        If filteringCondition Then
            'Blade says to filter it out
            returnCode = False
            'add history log entry
            AddHistoryLogEntryFilterRule(85858, CStr(returnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Involved)
        End If

        Return returnCode
    End Function
    ''' <summary>
    ''' Same two rules as Case407, differing only in the first arguments passed to the history log.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case427(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim returnCode As Boolean = True
        Dim windowToFilter As WeltaRia.AWindow = SourceWindow
        Dim filteringCondition As Boolean
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNPE427(windowToFilter)

        'ProdTypes: All
        filteringCondition = ((Not (winProps.iSeriesID = 1)) AndAlso (Not (winProps.iSeriesID = 18)))
        If filteringCondition Then
            'Blade says to filter it out
            returnCode = False
            'add history log entry
            AddHistoryLogEntryFilterRule(67669, CStr(returnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Involved)
        End If

        'ProdTypes: All
        filteringCondition = ((winProps.iSeriesID = 18) AndAlso
            (winProps.QV2_Frame_CompleteDoorAnswer = "Half Door (1 Set of Panel)"))
        If filteringCondition Then
            'Blade says to filter it out
            returnCode = False
            'add history log entry
            AddHistoryLogEntryFilterRule(83694, CStr(returnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Involved)
        End If

        Return returnCode
    End Function
    ''' <summary>
    ''' Single rule: only series 1 windows keep the part.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case409(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim returnCode As Boolean = True
        Dim windowToFilter As WeltaRia.AWindow = SourceWindow
        Dim filteringCondition As Boolean
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNPE409(windowToFilter)

        'ProdTypes: All
        filteringCondition = (Not (winProps.iSeriesID = 1))
        If filteringCondition Then
            'Blade says to filter it out
            returnCode = False
            'add history log entry
            AddHistoryLogEntryFilterRule(67424, CStr(returnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Involved)
        End If

        Return returnCode
    End Function
    ''' <summary>
    ''' Only windows whose base type text contains "Sliding", in any letter case, are examined, and
    ''' for those the helper drops every series except 1 and 18. Windows that are not sliding always
    ''' keep the part.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case404(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim returnCode As Boolean = True
        Dim windowToFilter As WeltaRia.AWindow = SourceWindow
        Dim filteringCondition As Boolean
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNPE404(windowToFilter)

        'ProdTypes: All
        filteringCondition = ((Not (String.IsNullOrEmpty(winProps.sBasePType)))) AndAlso (winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
        ' IsNullOrEmpty is tested first and AndAlso short-circuits, so a Nothing base type never
        ' reaches IndexOf. IndexOf with InvariantCultureIgnoreCase finds the word anywhere:
        ' "Horizontal SLIDING" gives 11, which is >= 0.
        If filteringCondition Then
            returnCode = CSAssemblyPartFiltering_Case404_R67433(SourceWindow, AssemblyID, PartID, returnCode, winProps)
        End If 'Block Resolve
        Return returnCode
    End Function

    ''' <summary>
    ''' Example: a sliding window of series 18 keeps rc True, while series 3 sets it False and adds
    ''' one entry.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case404_R67433(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPE404) As Boolean
        'Condition: ([This].[iSeriesID]<>1 And [This].[iSeriesID]<>18)
        Dim condResult As Boolean = (((winProps.iSeriesID <> 1) AndAlso (winProps.iSeriesID <> 18)))
        If condResult Then
            rc = False
            AddHistoryLogEntryFilterRule(67434, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Involved)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Sliding base types go through the R70348 helper. Other base types are dropped unless
    ''' AcI873CMTO holds, and are then put back if AcI873Cgto holds. The last rule sets True rather
    ''' than False, so order matters: it can undo the drop made just before it.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case415(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As Boolean
        Dim returnCode As Boolean = True
        Dim windowToFilter As WeltaRia.AWindow = SourceWindow
        Dim filteringCondition As Boolean
        Dim winProps As New GeneratedScript_BillOfMaterials.WindowInfo_WNPE415(windowToFilter)

        'ProdTypes: All
        filteringCondition = ((Not (String.IsNullOrEmpty(winProps.sBasePType)))) AndAlso (winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
        ' The two later rules test the negation of this sliding test, so each window takes exactly
        ' one of the two paths.
        If filteringCondition Then
            returnCode = CSAssemblyPartFiltering_Case415_R70348(SourceWindow, AssemblyID, PartID, returnCode, winProps)
        End If 'Block Resolve

        'ProdTypes: All
        filteringCondition = Not ((Not (String.IsNullOrEmpty(winProps.sBasePType))) AndAlso (winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0))
        If filteringCondition Then
            ' This custom condition sits inside the negated sliding test, so it is evaluated only
            ' for windows that are not sliding.
            If winProps.CFNotSet_AcI873CMTO Then
                winProps.CF_AcI873CMTO = CustomCondition("AcI873CMTO", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_AcI873CMTO = False
            End If
            filteringCondition = Not winProps.CF_AcI873CMTO
        End If
        If filteringCondition Then
            'Blade says to filter it out
            returnCode = False
            'add history log entry
            AddHistoryLogEntryFilterRule(70349, CStr(returnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Involved)
        End If

        'ProdTypes: All
        filteringCondition = Not ((Not (String.IsNullOrEmpty(winProps.sBasePType))) AndAlso (winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0))
        If filteringCondition Then
            If winProps.CFNotSet_AcI873Cgto Then
                winProps.CF_AcI873Cgto = CustomCondition("AcI873Cgto", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_AcI873Cgto = False
            End If
            filteringCondition = winProps.CF_AcI873Cgto
        End If
        ' This is the only rule in these functions that sets the result back to True, and it logs
        ' the entry as Included. Example: a window that is not sliding, with AcI873CMTO false and
        ' AcI873Cgto true, is dropped by the previous rule and then re-included, ending True with
        ' two entries.
        If filteringCondition Then
            returnCode = True
            'add history log entry
            AddHistoryLogEntryFilterRule(90096, CStr(returnCode), AssemblyID, -1, PartID, -1, BomHistoryActions.Included, BomHistoryTargets.Involved)
        End If

        ' For sliding windows this is whatever the R70348 helper returned, because neither of the
        ' rules after it fires for them.
        Return returnCode
    End Function

    ''' <summary>
    ''' Applies four steps to the running result: drop unless AcI755CMTO holds, drop when AcI773C0
    ''' holds, then pass rc to one of two further helpers, chosen by series 1 or 18 versus every
    ''' other series. Each step starts from the rc left by the step before it.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case415_R70348(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As Boolean, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNPE415) As Boolean
        'Condition: ([This].[sBasePType] contains "Sliding") And Not [Custom conditions]['AcI755CMTO']
        Dim condResult As Boolean = ((Not (String.IsNullOrEmpty(winProps.sBasePType))) AndAlso (winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0))
        If condResult Then
            If winProps.CFNotSet_AcI755CMTO Then
                winProps.CF_AcI755CMTO = CustomCondition("AcI755CMTO", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_AcI755CMTO = False
            End If
            ' Negated, so the part is dropped here only when AcI755CMTO is false.
            condResult = Not winProps.CF_AcI755CMTO
        End If
        If condResult Then
            rc = False
            AddHistoryLogEntryFilterRule(67430, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Involved)
        End If

        'Condition: ([This].[sBasePType] contains "Sliding") And [Custom conditions]['AcI773C0']
        condResult = ((Not (String.IsNullOrEmpty(winProps.sBasePType))) AndAlso (winProps.sBasePType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0))
        If condResult Then
            If winProps.CFNotSet_AcI773C0 Then
                winProps.CF_AcI773C0 = CustomCondition("AcI773C0", New NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_AcI773C0 = False
            End If
            ' Not negated, so in this rule a true AcI773C0 drops the part. A window with
            ' AcI755CMTO false and AcI773C0 true is dropped twice and gets two entries.
            condResult = winProps.CF_AcI773C0
        End If
        If condResult Then
            rc = False
            AddHistoryLogEntryFilterRule(67898, CStr(rc), AssemblyID, -1, PartID, -1, BomHistoryActions.Filtered, BomHistoryTargets.Involved)
        End If

        'Condition: ([This].[iSeriesID]=1 Or [This].[iSeriesID]=18)
        condResult = ((winProps.iSeriesID = 1) OrElse (winProps.iSeriesID = 18))
        ' The two series tests are complementary, so exactly one further helper receives rc, and
        ' its return value replaces rc.
        If condResult Then
            rc = CSAssemblyPartFiltering_Case415_R85487(SourceWindow, AssemblyID, PartID, rc, winProps)
        End If 'Block Resolve

        'Condition: ([This].[iSeriesID]<>1 And [This].[iSeriesID]<>18)
        condResult = ((Not (winProps.iSeriesID = 1)) AndAlso (winProps.iSeriesID <> 18))
        If condResult Then
            rc = CSAssemblyPartFiltering_Case415_R85489(SourceWindow, AssemblyID, PartID, rc, winProps)
        End If 'Block Resolve
        ' The chosen helper's result becomes the value Case415 keeps.
        Return rc
    End Function
End Class
