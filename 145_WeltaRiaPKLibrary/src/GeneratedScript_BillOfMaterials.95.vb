' Decides, for a given assembly and part, whether each of seven configuration cases keeps the item
' in a bill of materials, returning True to keep it and False to drop it. Each method wraps the
' incoming window in its own case-specific info object, reads text answers and numeric properties
' from it, and runs its rules in source order against one result flag that starts as True. Every
' rule that fires overwrites the flag and at once logs an entry through
' AddHistoryLogEntryFilterRule with its rule number, the new flag value, the assembly and part IDs
' and an Added or Removed action. The last rule to fire therefore decides the outcome, while every
' rule that fires leaves its own log entry.
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Case 507 contains only removal rules, so the result is True only when none of the three
    ''' conditions holds. The rules are independent and all of them are checked, so one call can log
    ''' up to three removals.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case507(ByVal SourceWindow As AWindow, _
                                        ByVal AssemblyID As Integer, _
                                        ByVal PartID As Integer) As Boolean
        'Global Declarations block
        Dim MyWindow As AWindow
        Dim CSAP_Window_PPID501_1 As WindowInfo_WNPE507
        '*** Assembly and Part Filtering Start *** 

        Dim CSAP_RetVal As Boolean = True ' Means to include parts and assemblies.

        'Local Declarations block
        'End of local Declarations Block

        MyWindow = SourceWindow

        ' The wrapper is rebuilt from SourceWindow on every call, so the rules always read the
        ' window's current answers and no state carries over between calls.
        CSAP_Window_PPID501_1 = New WindowInfo_WNPE507(MyWindow)

        '%%Start%%
        If CSAP_Window_PPID501_1.QV2_UnitType_AssemblyAnswer = "Knocked Down" Then
            ' Removal does not depend on AssemblyID or PartID here, so every assembly and part
            ' checked under this case is dropped when the answer matches.
            CSAP_RetVal = False
            ' The flag is set before the log call so the entry records the value this rule
            ' produced, which is False here.
            AddHistoryLogEntryFilterRule(69566, CSAP_RetVal, AssemblyID, _
                                                 -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.PartAssyGroup)
        End If
        ' A series of 18 also fails the allowed-series test below, so it produces two Removed
        ' entries, one for rule 69940 and one for rule 86659, while the result is False either
        ' way.
        If CSAP_Window_PPID501_1.iSeriesID = 18 Then
            CSAP_RetVal = False
            AddHistoryLogEntryFilterRule(69940, CSAP_RetVal, AssemblyID, _
                                                 -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.PartAssyGroup)
        End If

        ' Acts as an allow-list: only series 5, 6 and 21 escape this rule. For example, series 5
        ' with a "Knocked Down" answer is still dropped by the first rule and logs one entry, and
        ' series 21 with any other answer returns True and logs nothing.
        If CSAP_Window_PPID501_1.iSeriesID <> 5 AndAlso CSAP_Window_PPID501_1.iSeriesID <> 6 AndAlso CSAP_Window_PPID501_1.iSeriesID <> 21 Then
            CSAP_RetVal = False
            AddHistoryLogEntryFilterRule(86659, CSAP_RetVal, AssemblyID, _
                                                 -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.PartAssyGroup)
        End If

        ' The flag is still True here only when no rule above fired.
        Return CSAP_RetVal
        '%%End%%  

    End Function 'End of CSAssemblyPartFiltering_Case507

    ''' <summary>
    ''' Case 501 keeps the left-side and center-left operating-panel assemblies only for matching
    ''' exterior-view answers and drops any item on certain lock and unit-type combinations.
    ''' AssemblyID is used both in the conditions and in the log, and PartID is used only in the
    ''' log.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case501(ByVal SourceWindow As AWindow, _
                                        ByVal AssemblyID As Integer, _
                                        ByVal PartID As Integer) As Boolean
        'Global Declarations block
        Dim MyWindow As AWindow
        Dim CSAP_Window_PPID501_1 As WindowInfo_WNPE501
        '*** Assembly and Part Filtering Start *** 

        Dim CSAP_RetVal As Boolean = True ' Means to include parts and assemblies.

        'Local Declarations block
        'End of local Declarations Block

        MyWindow = SourceWindow

        CSAP_Window_PPID501_1 = New WindowInfo_WNPE501(MyWindow)

        '%%Start%%
        If (AssemblyID = 132 = True AndAlso CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left") OrElse (AssemblyID = 171 = True AndAlso CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left") Then
            CSAP_RetVal = False
            AddHistoryLogEntryFilterRule(69489, CSAP_RetVal, AssemblyID, _
                                                 -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.PartAssyGroup)
        End If
        ' AndAlso binds tighter than OrElse, so this reads as two groups: assembly 131 with none
        ' of the six listed answers, or assembly 170 with none of them. For example, assembly 131
        ' with "Right Operating No Screen" is kept, while with "Center Panel Operating Left" it is
        ' removed.
        If (AssemblyID = 131 = True AndAlso CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Panel (Exterior View)") AndAlso (CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Panel (Exterior View 3LITE)") AndAlso (CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels (2LITE)") AndAlso (CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Screen (Exterior View)") AndAlso (CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating No Screen") AndAlso (CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels") OrElse (AssemblyID = 170 = True AndAlso CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Panel (Exterior View)") AndAlso (CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Panel (Exterior View 3LITE)") AndAlso (CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels (2LITE)") AndAlso (CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Screen (Exterior View)") AndAlso (CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating No Screen") AndAlso (CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels") Then
            CSAP_RetVal = False
            AddHistoryLogEntryFilterRule(69493, CSAP_RetVal, AssemblyID, _
                                                 -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.PartAssyGroup)
        End If
        ' Applies to every assembly and part in this case: either mortise lock answer drops the
        ' item no matter what the earlier rules decided.
        If CSAP_Window_PPID501_1.QV4_Hardware_LockTypeAnswer = "Mortise One Point" OrElse CSAP_Window_PPID501_1.QV4_Hardware_LockTypeAnswer = "Mortise Two Point" Then
            CSAP_RetVal = False
            AddHistoryLogEntryFilterRule(69680, CSAP_RetVal, AssemblyID, _
                                                 -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.PartAssyGroup)
        End If
        ' All three answers must match together. In this case QV5 carries the unit type and QV6
        ' carries the internal-options flag, which is the reverse of the numbering in Case 495.
        If (CSAP_Window_PPID501_1.QV5_UnitType_UnitTypeAnswer = "Panel Only") AndAlso (CSAP_Window_PPID501_1.QV6_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") AndAlso (CSAP_Window_PPID501_1.QV4_Hardware_LockTypeAnswer = "None") Then
            CSAP_RetVal = False
            AddHistoryLogEntryFilterRule(72169, CSAP_RetVal, AssemblyID, _
                                                 -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.PartAssyGroup)
        End If

        ' Because every rule here can only set False, the order of the rules changes the log
        ' entries but not the result.
        Return CSAP_RetVal
        '%%End%% 

    End Function 'End of CSAssemblyPartFiltering_Case501

    ''' <summary>
    ''' Case 495 is the right-hand counterpart of Case 501 and uses the same assemblies 132 and 171,
    ''' with assemblies 130 and 169 in place of 131 and 170. Its lock-type and panel-only removal
    ''' rules match Case 501 but log under their own rule numbers.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case495(ByVal SourceWindow As AWindow, _
                                        ByVal AssemblyID As Integer, _
                                        ByVal PartID As Integer) As Boolean
        'Global Declarations block
        Dim MyWindow As AWindow
        Dim CSAP_Window_PPID501_1 As WindowInfo_WNPE495
        '*** Assembly and Part Filtering Start *** 

        Dim CSAP_RetVal As Boolean = True ' Means to include parts and assemblies.

        'Local Declarations block
        'End of local Declarations Block

        MyWindow = SourceWindow

        CSAP_Window_PPID501_1 = New WindowInfo_WNPE495(MyWindow)

        '%%Start%%
        If (AssemblyID = 132 = True AndAlso CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right") OrElse (AssemblyID = 171 = True AndAlso CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right") Then
            CSAP_RetVal = False
            AddHistoryLogEntryFilterRule(69487, CSAP_RetVal, AssemblyID, _
                                                 -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.PartAssyGroup)
        End If
        ' Grouped as in Case 501: assembly 130, or assembly 169, is removed when the answer is
        ' none of the six left-side or both-sides values. For example, "Left & Right Operating
        ' Panels" keeps either assembly.
        If (AssemblyID = 130 = True AndAlso CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Panel (Exterior View)") AndAlso (CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Panel (Exterior View 3LITE)") AndAlso (CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels (2LITE)") AndAlso (CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Screen (Exterior View)") AndAlso (CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating No Screen") AndAlso (CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels") OrElse (AssemblyID = 169 = True AndAlso CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Panel (Exterior View)") AndAlso (CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Panel (Exterior View 3LITE)") AndAlso (CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels (2LITE)") AndAlso (CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Screen (Exterior View)") AndAlso (CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating No Screen") AndAlso (CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels") Then
            CSAP_RetVal = False
            AddHistoryLogEntryFilterRule(69491, CSAP_RetVal, AssemblyID, _
                                                 -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.PartAssyGroup)
        End If
        ' Either mortise lock answer removes the item regardless of AssemblyID.
        If CSAP_Window_PPID501_1.QV4_Hardware_LockTypeAnswer = "Mortise One Point" OrElse CSAP_Window_PPID501_1.QV4_Hardware_LockTypeAnswer = "Mortise Two Point" Then
            CSAP_RetVal = False
            AddHistoryLogEntryFilterRule(69679, CSAP_RetVal, AssemblyID, _
                                                 -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.PartAssyGroup)
        End If
        ' Here QV5 is the internal-options flag and QV6 is the unit type. The condition checks the
        ' same three answers as Case 501, only in a different order.
        If (CSAP_Window_PPID501_1.QV5_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") AndAlso (CSAP_Window_PPID501_1.QV6_UnitType_UnitTypeAnswer = "Panel Only") AndAlso (CSAP_Window_PPID501_1.QV4_Hardware_LockTypeAnswer = "None") Then
            CSAP_RetVal = False
            AddHistoryLogEntryFilterRule(72168, CSAP_RetVal, AssemblyID, _
                                                 -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.PartAssyGroup)
        End If

        Return CSAP_RetVal
        '%%End%% 

    End Function 'End of CSAssemblyPartFiltering_Case495

    ''' <summary>
    ''' Case 433 keeps the item only for series 1 or 18. Every other series value is dropped and
    ''' logged under rule 69280.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case433(ByVal SourceWindow As AWindow, _
                                        ByVal AssemblyID As Integer, _
                                        ByVal PartID As Integer) As Boolean
        'Global Declarations block
        Dim MyWindow As AWindow
        Dim CSAP_Window_PPID501_1 As WindowInfo_WNPE433
        '*** Assembly and Part Filtering Start *** 

        Dim CSAP_RetVal As Boolean = True ' Means to include parts and assemblies.

        'Local Declarations block
        'End of local Declarations Block

        MyWindow = SourceWindow

        CSAP_Window_PPID501_1 = New WindowInfo_WNPE433(MyWindow)

        '%%Start%%
        If (CSAP_Window_PPID501_1.iSeriesID <> 1) AndAlso (CSAP_Window_PPID501_1.iSeriesID <> 18) Then
            CSAP_RetVal = False
            AddHistoryLogEntryFilterRule(69280, CSAP_RetVal, AssemblyID, _
                                                 -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.PartAssyGroup)
        End If

        Return CSAP_RetVal
        '%%End%% 

    End Function 'End of CSAssemblyPartFiltering_Case433

    ''' <summary>
    ''' Case 489 starts by unconditionally removing the item and then lets later rules add it back.
    ''' A final series check overrides all of those additions.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case489(ByVal SourceWindow As AWindow, _
                                        ByVal AssemblyID As Integer, _
                                        ByVal PartID As Integer) As Boolean
        'Global Declarations block
        Dim MyWindow As AWindow
        Dim CSAP_Window_PPID501_1 As WindowInfo_WNPE489
        '*** Assembly and Part Filtering Start *** 

        Dim CSAP_RetVal As Boolean = True ' Means to include parts and assemblies.

        'Local Declarations block
        'End of local Declarations Block

        MyWindow = SourceWindow

        CSAP_Window_PPID501_1 = New WindowInfo_WNPE489(MyWindow)

        '%%Start%%
        If (True) Then
            CSAP_RetVal = False
            AddHistoryLogEntryFilterRule(69371, CSAP_RetVal, AssemblyID, _
                                                 -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.PartAssyGroup)
        End If
        ' Re-adds the item for "Left Operating Panel (Exterior View)" only when the series is 4,
        ' 2, 19, 6, 22, 23 or 24. The same answer under any other series leaves it removed.
        If (CSAP_Window_PPID501_1.iSeriesID = 4 AndAlso CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View)") OrElse (CSAP_Window_PPID501_1.iSeriesID = 2 AndAlso CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View)") OrElse (CSAP_Window_PPID501_1.iSeriesID = 19 AndAlso CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View)") OrElse (CSAP_Window_PPID501_1.iSeriesID = 6 AndAlso CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View)") OrElse (CSAP_Window_PPID501_1.iSeriesID = 22 AndAlso CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View)") OrElse (CSAP_Window_PPID501_1.iSeriesID = 23 AndAlso CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View)") OrElse (CSAP_Window_PPID501_1.iSeriesID = 24 AndAlso CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View)") Then
            CSAP_RetVal = True
            AddHistoryLogEntryFilterRule(69367, CSAP_RetVal, AssemblyID, _
                                                 -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartAssyGroup)
        End If
        ' These three answers re-add the item for any series, including the right-hand 3LITE
        ' answer.
        If CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels" OrElse CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)" OrElse CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)" Then
            CSAP_RetVal = True
            AddHistoryLogEntryFilterRule(69373, CSAP_RetVal, AssemblyID, _
                                                 -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartAssyGroup)
        End If
        If CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" Then
            CSAP_RetVal = True
            AddHistoryLogEntryFilterRule(69375, CSAP_RetVal, AssemblyID, _
                                                 -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartAssyGroup)
        End If
        ' The base type check does not depend on any answer: a base type of 26 re-adds the item by
        ' itself.
        If CSAP_Window_PPID501_1.iBasePType = 26 Then
            CSAP_RetVal = True
            AddHistoryLogEntryFilterRule(69377, CSAP_RetVal, AssemblyID, _
                                                 -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartAssyGroup)
        End If
        ' This rule comes last, so it overrides every Added rule above. For example, series 1 with
        ' base type 26 logs rule 69371 as Removed, rule 69377 as Added and rule 83824 as Removed,
        ' and returns False.
        If CSAP_Window_PPID501_1.iSeriesID = 18 OrElse CSAP_Window_PPID501_1.iSeriesID = 1 Then
            CSAP_RetVal = False
            AddHistoryLogEntryFilterRule(83824, CSAP_RetVal, AssemblyID, _
                                                 -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.PartAssyGroup)
        End If

        ' The result is True only when some Added rule fired and the series is neither 1 nor 18.
        Return CSAP_RetVal
        '%%End%% 

    End Function 'End of CSAssemblyPartFiltering_Case489

    ''' <summary>
    ''' Case 490 mirrors Case 489 for the right-hand side. It uses the right-side exterior-view
    ''' answer and "Center Panel Operating Right", and the same shared 3LITE, both-sides and
    ''' base-type rules.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case490(ByVal SourceWindow As AWindow, _
                                        ByVal AssemblyID As Integer, _
                                        ByVal PartID As Integer) As Boolean
        'Global Declarations block
        Dim MyWindow As AWindow
        Dim CSAP_Window_PPID501_1 As WindowInfo_WNPE490
        '*** Assembly and Part Filtering Start *** 

        Dim CSAP_RetVal As Boolean = True ' Means to include parts and assemblies.

        'Local Declarations block
        'End of local Declarations Block

        MyWindow = SourceWindow

        CSAP_Window_PPID501_1 = New WindowInfo_WNPE490(MyWindow)

        '%%Start%%
        If (True) Then
            CSAP_RetVal = False
            AddHistoryLogEntryFilterRule(69368, CSAP_RetVal, AssemblyID, _
                                                 -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.PartAssyGroup)
        End If
        ' Re-adds the item only for "Right Operating Panel (Exterior View)" when the series is one
        ' of 4, 2, 19, 6, 22, 23 or 24.
        If (CSAP_Window_PPID501_1.iSeriesID = 4 AndAlso CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View)") OrElse (CSAP_Window_PPID501_1.iSeriesID = 2 AndAlso CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View)") OrElse (CSAP_Window_PPID501_1.iSeriesID = 19 AndAlso CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View)") OrElse (CSAP_Window_PPID501_1.iSeriesID = 6 AndAlso CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View)") OrElse (CSAP_Window_PPID501_1.iSeriesID = 22 AndAlso CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View)") OrElse (CSAP_Window_PPID501_1.iSeriesID = 23 AndAlso CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View)") OrElse (CSAP_Window_PPID501_1.iSeriesID = 24 AndAlso CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View)") Then
            CSAP_RetVal = True
            AddHistoryLogEntryFilterRule(69372, CSAP_RetVal, AssemblyID, _
                                                 -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartAssyGroup)
        End If
        ' The condition is identical to the one in Case 489, so these answers re-add the item in
        ' both the left and right cases.
        If CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels" OrElse CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)" OrElse CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)" Then
            CSAP_RetVal = True
            AddHistoryLogEntryFilterRule(69374, CSAP_RetVal, AssemblyID, _
                                                 -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartAssyGroup)
        End If
        If CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" Then
            CSAP_RetVal = True
            AddHistoryLogEntryFilterRule(69376, CSAP_RetVal, AssemblyID, _
                                                 -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartAssyGroup)
        End If
        ' A base type of 26 re-adds the item whatever the answers are.
        If CSAP_Window_PPID501_1.iBasePType = 26 Then
            CSAP_RetVal = True
            AddHistoryLogEntryFilterRule(69378, CSAP_RetVal, AssemblyID, _
                                                 -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.PartAssyGroup)
        End If
        ' Placed last, so series 18 or 1 always ends as False, whatever the earlier rules added.
        If CSAP_Window_PPID501_1.iSeriesID = 18 OrElse CSAP_Window_PPID501_1.iSeriesID = 1 Then
            CSAP_RetVal = False
            AddHistoryLogEntryFilterRule(83825, CSAP_RetVal, AssemblyID, _
                                                 -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.PartAssyGroup)
        End If

        Return CSAP_RetVal
        '%%End%% 

    End Function 'End of CSAssemblyPartFiltering_Case490

    ''' <summary>
    ''' Case 491 keeps the item only for the two center-panel answers.
    ''' </summary>
    Private Function CSAssemblyPartFiltering_Case491(ByVal SourceWindow As AWindow, _
                                        ByVal AssemblyID As Integer, _
                                        ByVal PartID As Integer) As Boolean
        'Global Declarations block
        Dim MyWindow As AWindow
        Dim CSAP_Window_PPID501_1 As WindowInfo_WNPE491
        '*** Assembly and Part Filtering Start *** 

        Dim CSAP_RetVal As Boolean = True ' Means to include parts and assemblies.

        'Local Declarations block
        'End of local Declarations Block

        MyWindow = SourceWindow

        CSAP_Window_PPID501_1 = New WindowInfo_WNPE491(MyWindow)

        '%%Start%%
        If (CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left") AndAlso (CSAP_Window_PPID501_1.QV2_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right") Then
            CSAP_RetVal = False
            AddHistoryLogEntryFilterRule(69369, CSAP_RetVal, AssemblyID, _
                                                 -1, PartID, -1, BomHistoryActions.Removed, BomHistoryTargets.PartAssyGroup)
        End If

        ' The result is True only when the answer is one of the two center-panel values.
        Return CSAP_RetVal
        '%%End%% 

    End Function 'End of CSAssemblyPartFiltering_Case491

End Class
