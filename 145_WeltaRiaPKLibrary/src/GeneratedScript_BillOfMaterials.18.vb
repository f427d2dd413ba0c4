' Decides, for one assembly on a window, whether the bill of materials keeps it: each
' CSAssemblyFiltering_CaseNNN function wraps the window in its own WindowInfo_WNAENNN object and
' tests that wrapper's question answers against fixed strings. Every function starts from True and
' runs all of its checks in order with no early exit. Each check that fires sets the result to
' False and calls AddHistoryLogEntryFilterRule with its own rule number, so one call can write
' several entries. Case216 also hands its running result and wrapper to
' CSAssemblyFiltering_Case216_R89088 for series 21 to 24, and that return becomes the final
' answer.
Imports WeltaRia.DB
Imports ZALDETIA.Debug
Imports ZALDETIA.Tables
Imports ZALDETIA.Application.V1
Imports System.Math
Imports ZALDETIA.DesignRulesV3.QuestionRuleInterface
Imports ZALDETIA.DesignRulesV3.DR
Imports ZALDETIA.CoreApplication
Imports DBAccessTasks = ZALDETIA.DB.ZaldetiaDBAccessTasks
Imports System.Enum
Imports System.Data.OleDb
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
    ''' <summary>
    ''' Keeps the assembly unless the door has no glass, the glass quantity is 1 to 4, or the unit
    ''' type is outside the three listed ones; any one of these is enough to return False.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case242(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim myWindow As WeltaRia.AWindow
        ' Starting from True means an assembly with none of the listed answers is kept, and each
        ' later block only ever turns the result to False.
        CSAssemblyFiltering_Case242 = True
        myWindow = SourceWindow
        ' The wrapper is built fresh from the window on every call and lives only inside this With
        ' block, so the answers are read once per call.
        With New WindowInfo_WNAE242(myWindow)
            ' "Unanswered" is grouped with the no-glass answers, so a panel whose glass family
            ' question was never answered also drops the part.
            If (.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass") OrElse (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass") OrElse (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") OrElse (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
                CSAssemblyFiltering_Case242 = False
                ' At this point the result is always False, so CStr passes the text "False"; the
                ' number 80670 ties the entry to this check, and the three -1 arguments are the
                ' same in every call in this class.
                Call AddHistoryLogEntryFilterRule(80670, CStr(CSAssemblyFiltering_Case242), AssemblyID, -1, -1, -1, BomHistoryActions.FilteringRemoved, BomHistoryTargets.Part)
            End If
            ' Quantities are compared as text, so only the exact strings "1" to "4" match; another
            ' value such as "5" leaves this check silent.
            If (.QV3_DoorPanel_GlassQuantityAnswer = "1") OrElse (.QV3_DoorPanel_GlassQuantityAnswer = "2") OrElse (.QV3_DoorPanel_GlassQuantityAnswer = "3") OrElse (.QV3_DoorPanel_GlassQuantityAnswer = "4") Then
                CSAssemblyFiltering_Case242 = False
                Call AddHistoryLogEntryFilterRule(80692, CStr(CSAssemblyFiltering_Case242), AssemblyID, -1, -1, -1, BomHistoryActions.FilteringRemoved, BomHistoryTargets.Part)
            End If
            ' This is a negated list: the part is removed when the answer matches none of the
            ' three. For example "Frame Only" fails all three tests and writes entry 81217, while
            ' "Slab Only" passes.
            If (.QV5_UnitType_UnitTypeAnswer <> "Complete Unit") AndAlso (.QV5_UnitType_UnitTypeAnswer <> "Slab Only") AndAlso (.QV5_UnitType_UnitTypeAnswer <> "Glass Only") Then
                CSAssemblyFiltering_Case242 = False
                Call AddHistoryLogEntryFilterRule(81217, CStr(CSAssemblyFiltering_Case242), AssemblyID, -1, -1, -1, BomHistoryActions.FilteringRemoved, BomHistoryTargets.Part)
            End If
        End With
    End Function
    ''' <summary>
    ''' Same three checks as Case242 but with its own rule numbers, and only a glass quantity of
    ''' exactly "1" removes the part, so "2" to "4" keep it.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case243(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim myWindow As WeltaRia.AWindow
        CSAssemblyFiltering_Case243 = True
        myWindow = SourceWindow
        With New WindowInfo_WNAE243(myWindow)
            If (.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass") OrElse (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass") OrElse (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") OrElse (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
                CSAssemblyFiltering_Case243 = False
                Call AddHistoryLogEntryFilterRule(80671, CStr(CSAssemblyFiltering_Case243), AssemblyID, -1, -1, -1, BomHistoryActions.FilteringRemoved, BomHistoryTargets.Part)
            End If
            If (.QV3_DoorPanel_GlassQuantityAnswer = "1") Then
                CSAssemblyFiltering_Case243 = False
                Call AddHistoryLogEntryFilterRule(80684, CStr(CSAssemblyFiltering_Case243), AssemblyID, -1, -1, -1, BomHistoryActions.FilteringRemoved, BomHistoryTargets.Part)
            End If
            If (.QV5_UnitType_UnitTypeAnswer <> "Complete Unit") AndAlso (.QV5_UnitType_UnitTypeAnswer <> "Slab Only") AndAlso (.QV5_UnitType_UnitTypeAnswer <> "Glass Only") Then
                CSAssemblyFiltering_Case243 = False
                Call AddHistoryLogEntryFilterRule(81223, CStr(CSAssemblyFiltering_Case243), AssemblyID, -1, -1, -1, BomHistoryActions.FilteringRemoved, BomHistoryTargets.Part)
            End If
        End With
    End Function
    ''' <summary>
    ''' Same three checks again with rule numbers 80672, 80687 and 81224; here a glass quantity of
    ''' "1" or "2" removes the part.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case244(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim myWindow As WeltaRia.AWindow
        CSAssemblyFiltering_Case244 = True
        myWindow = SourceWindow
        With New WindowInfo_WNAE244(myWindow)
            If (.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass") OrElse (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass") OrElse (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") OrElse (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
                CSAssemblyFiltering_Case244 = False
                Call AddHistoryLogEntryFilterRule(80672, CStr(CSAssemblyFiltering_Case244), AssemblyID, -1, -1, -1, BomHistoryActions.FilteringRemoved, BomHistoryTargets.Part)
            End If
            If (.QV3_DoorPanel_GlassQuantityAnswer = "1") OrElse (.QV3_DoorPanel_GlassQuantityAnswer = "2") Then
                CSAssemblyFiltering_Case244 = False
                Call AddHistoryLogEntryFilterRule(80687, CStr(CSAssemblyFiltering_Case244), AssemblyID, -1, -1, -1, BomHistoryActions.FilteringRemoved, BomHistoryTargets.Part)
            End If
            If (.QV5_UnitType_UnitTypeAnswer <> "Complete Unit") AndAlso (.QV5_UnitType_UnitTypeAnswer <> "Slab Only") AndAlso (.QV5_UnitType_UnitTypeAnswer <> "Glass Only") Then
                CSAssemblyFiltering_Case244 = False
                Call AddHistoryLogEntryFilterRule(81224, CStr(CSAssemblyFiltering_Case244), AssemblyID, -1, -1, -1, BomHistoryActions.FilteringRemoved, BomHistoryTargets.Part)
            End If
        End With
    End Function
    ''' <summary>
    ''' Removes the part when the brickmould is loose or when the unit type itself is "Brickmould";
    ''' each of these two independent checks logs its own entry.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case221(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim myWindow As WeltaRia.AWindow
        CSAssemblyFiltering_Case221 = True
        myWindow = SourceWindow
        With New WindowInfo_WNAE221(myWindow)
            ' Only this exact answer fires; any other installation answer, including "Unanswered",
            ' leaves the result as it was.
            If (.QV2_Frame_BrickmouldInstallationAnswer = "Loose Brickmould") Then
                CSAssemblyFiltering_Case221 = False
                Call AddHistoryLogEntryFilterRule(75947, CStr(CSAssemblyFiltering_Case221), AssemblyID, -1, -1, -1, BomHistoryActions.FilteringRemoved, BomHistoryTargets.Part)
            End If
            ' The unit-type question is read from the QV4 property of this wrapper, not QV5 as in
            ' the door-panel cases, so property numbers must be checked per wrapper when editing.
            If (.QV4_UnitType_UnitTypeAnswer = "Brickmould") Then
                CSAssemblyFiltering_Case221 = False
                Call AddHistoryLogEntryFilterRule(76284, CStr(CSAssemblyFiltering_Case221), AssemblyID, -1, -1, -1, BomHistoryActions.FilteringRemoved, BomHistoryTargets.Part)
            End If
        End With
    End Function
    ''' <summary>
    ''' Keeps the part only when interior trim is chosen and the unit type is a complete unit or a
    ''' frame piece.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case222(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim myWindow As WeltaRia.AWindow
        CSAssemblyFiltering_Case222 = True
        myWindow = SourceWindow
        With New WindowInfo_WNAE222(myWindow)
            ' A trim answer of "None" removes the part; "Unanswered" does not match and so keeps
            ' it.
            If (.QV2_Frame_InteriorPVCJTrim34Answer = "None") Then
                CSAssemblyFiltering_Case222 = False
                Call AddHistoryLogEntryFilterRule(75948, CStr(CSAssemblyFiltering_Case222), AssemblyID, -1, -1, -1, BomHistoryActions.FilteringRemoved, BomHistoryTargets.Part)
            End If
            ' Negated list: the part is removed unless the unit type is one of the listed frame
            ' answers. For example "Left Jamb" matches none of them and writes entry 76012, while
            ' "Jambs" passes.
            If (.QV4_UnitType_UnitTypeAnswer <> "Complete Unit") AndAlso (.QV4_UnitType_UnitTypeAnswer <> "Frame Only") AndAlso (.QV4_UnitType_UnitTypeAnswer <> "Head") AndAlso (.QV4_UnitType_UnitTypeAnswer <> "Sill") AndAlso (.QV4_UnitType_UnitTypeAnswer <> "Right Jamb") AndAlso (.QV4_UnitType_UnitTypeAnswer <> "Jambs") AndAlso (.QV4_UnitType_UnitTypeAnswer <> "Jambs") Then
                CSAssemblyFiltering_Case222 = False
                Call AddHistoryLogEntryFilterRule(76012, CStr(CSAssemblyFiltering_Case222), AssemblyID, -1, -1, -1, BomHistoryActions.FilteringRemoved, BomHistoryTargets.Part)
            End If
        End With
    End Function
    ''' <summary>
    ''' Same pattern as Case243, with a single-pane quantity of "1" removing the part, logged under
    ''' 80663.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case235(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim myWindow As WeltaRia.AWindow
        CSAssemblyFiltering_Case235 = True
        myWindow = SourceWindow
        With New WindowInfo_WNAE235(myWindow)
            If (.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass") OrElse (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass") OrElse (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") OrElse (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
                CSAssemblyFiltering_Case235 = False
                Call AddHistoryLogEntryFilterRule(80659, CStr(CSAssemblyFiltering_Case235), AssemblyID, -1, -1, -1, BomHistoryActions.FilteringRemoved, BomHistoryTargets.Part)
            End If
            If (.QV3_DoorPanel_GlassQuantityAnswer = "1") Then
                CSAssemblyFiltering_Case235 = False
                Call AddHistoryLogEntryFilterRule(80663, CStr(CSAssemblyFiltering_Case235), AssemblyID, -1, -1, -1, BomHistoryActions.FilteringRemoved, BomHistoryTargets.Part)
            End If
            If (.QV5_UnitType_UnitTypeAnswer <> "Complete Unit") AndAlso (.QV5_UnitType_UnitTypeAnswer <> "Slab Only") AndAlso (.QV5_UnitType_UnitTypeAnswer <> "Glass Only") Then
                CSAssemblyFiltering_Case235 = False
                Call AddHistoryLogEntryFilterRule(81204, CStr(CSAssemblyFiltering_Case235), AssemblyID, -1, -1, -1, BomHistoryActions.FilteringRemoved, BomHistoryTargets.Part)
            End If
        End With
    End Function
    ''' <summary>
    ''' The question numbering is reversed in this wrapper: QV2 holds the glass quantity and QV3 the
    ''' glass family, so the checks run in the opposite order to Case242.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case236(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim myWindow As WeltaRia.AWindow
        CSAssemblyFiltering_Case236 = True
        myWindow = SourceWindow
        With New WindowInfo_WNAE236(myWindow)
            ' A quantity of "1" or "2" removes the part; because every check runs, an answer of
            ' "2" together with "No Glass" writes two entries, 80660 and 80662.
            If (.QV2_DoorPanel_GlassQuantityAnswer = "1") OrElse (.QV2_DoorPanel_GlassQuantityAnswer = "2") Then
                CSAssemblyFiltering_Case236 = False
                Call AddHistoryLogEntryFilterRule(80660, CStr(CSAssemblyFiltering_Case236), AssemblyID, -1, -1, -1, BomHistoryActions.FilteringRemoved, BomHistoryTargets.Part)
            End If
            If (.QV3_DoorPanel_DoorGlassFamilyAnswer = "No Glass") OrElse (.QV3_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass") OrElse (.QV3_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") OrElse (.QV3_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
                CSAssemblyFiltering_Case236 = False
                Call AddHistoryLogEntryFilterRule(80662, CStr(CSAssemblyFiltering_Case236), AssemblyID, -1, -1, -1, BomHistoryActions.FilteringRemoved, BomHistoryTargets.Part)
            End If
            If (.QV5_UnitType_UnitTypeAnswer <> "Complete Unit") AndAlso (.QV5_UnitType_UnitTypeAnswer <> "Slab Only") AndAlso (.QV5_UnitType_UnitTypeAnswer <> "Glass Only") Then
                CSAssemblyFiltering_Case236 = False
                Call AddHistoryLogEntryFilterRule(81205, CStr(CSAssemblyFiltering_Case236), AssemblyID, -1, -1, -1, BomHistoryActions.FilteringRemoved, BomHistoryTargets.Part)
            End If
        End With
    End Function
    ''' <summary>
    ''' Same reversed numbering as Case236, with quantities "1" to "3" removing the part.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case237(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim myWindow As WeltaRia.AWindow
        CSAssemblyFiltering_Case237 = True
        myWindow = SourceWindow
        With New WindowInfo_WNAE237(myWindow)
            If (.QV2_DoorPanel_GlassQuantityAnswer = "1") OrElse (.QV2_DoorPanel_GlassQuantityAnswer = "2") OrElse (.QV2_DoorPanel_GlassQuantityAnswer = "3") Then
                CSAssemblyFiltering_Case237 = False
                Call AddHistoryLogEntryFilterRule(80661, CStr(CSAssemblyFiltering_Case237), AssemblyID, -1, -1, -1, BomHistoryActions.FilteringRemoved, BomHistoryTargets.Part)
            End If
            If (.QV3_DoorPanel_DoorGlassFamilyAnswer = "No Glass") OrElse (.QV3_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass") OrElse (.QV3_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") OrElse (.QV3_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
                CSAssemblyFiltering_Case237 = False
                Call AddHistoryLogEntryFilterRule(80664, CStr(CSAssemblyFiltering_Case237), AssemblyID, -1, -1, -1, BomHistoryActions.FilteringRemoved, BomHistoryTargets.Part)
            End If
            If (.QV5_UnitType_UnitTypeAnswer <> "Complete Unit") AndAlso (.QV5_UnitType_UnitTypeAnswer <> "Slab Only") AndAlso (.QV5_UnitType_UnitTypeAnswer <> "Glass Only") Then
                CSAssemblyFiltering_Case237 = False
                Call AddHistoryLogEntryFilterRule(81206, CStr(CSAssemblyFiltering_Case237), AssemblyID, -1, -1, -1, BomHistoryActions.FilteringRemoved, BomHistoryTargets.Part)
            End If
        End With
    End Function
    ''' <summary>
    ''' Same as Case242 with quantities "1" to "4" removing the part, but logged under its own
    ''' numbers 80665, 80666 and 81207.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case238(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim myWindow As WeltaRia.AWindow
        CSAssemblyFiltering_Case238 = True
        myWindow = SourceWindow
        With New WindowInfo_WNAE238(myWindow)
            If (.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass") OrElse (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass") OrElse (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") OrElse (.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
                CSAssemblyFiltering_Case238 = False
                Call AddHistoryLogEntryFilterRule(80665, CStr(CSAssemblyFiltering_Case238), AssemblyID, -1, -1, -1, BomHistoryActions.FilteringRemoved, BomHistoryTargets.Part)
            End If
            If (.QV3_DoorPanel_GlassQuantityAnswer = "1") OrElse (.QV3_DoorPanel_GlassQuantityAnswer = "2") OrElse (.QV3_DoorPanel_GlassQuantityAnswer = "3") OrElse (.QV3_DoorPanel_GlassQuantityAnswer = "4") Then
                CSAssemblyFiltering_Case238 = False
                Call AddHistoryLogEntryFilterRule(80666, CStr(CSAssemblyFiltering_Case238), AssemblyID, -1, -1, -1, BomHistoryActions.FilteringRemoved, BomHistoryTargets.Part)
            End If
            If (.QV5_UnitType_UnitTypeAnswer <> "Complete Unit") AndAlso (.QV5_UnitType_UnitTypeAnswer <> "Slab Only") AndAlso (.QV5_UnitType_UnitTypeAnswer <> "Glass Only") Then
                CSAssemblyFiltering_Case238 = False
                Call AddHistoryLogEntryFilterRule(81207, CStr(CSAssemblyFiltering_Case238), AssemblyID, -1, -1, -1, BomHistoryActions.FilteringRemoved, BomHistoryTargets.Part)
            End If
        End With
    End Function
    ''' <summary>
    ''' Removes the part when a jamb width other than the extension option is chosen, then lets a
    ''' sub-rule settle the result for series 21 to 24.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case216(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim myWindow As WeltaRia.AWindow
        CSAssemblyFiltering_Case216 = True
        myWindow = SourceWindow
        ' The wrapper is kept in a named variable so the same instance can be passed to the
        ' sub-rule below.
        Dim myWindowInfo As New WindowInfo_WNAE216(myWindow)
        With myWindowInfo
            ' Only "Other (Jamb Extension Included)" and "Unanswered" keep the part; for example
            ' any standard width answer fails both tests and writes entry 69630.
            If (.QV2_Frame_JambWidthAnswer <> "Other (Jamb Extension Included)") AndAlso (.QV2_Frame_JambWidthAnswer <> "Unanswered") Then
                CSAssemblyFiltering_Case216 = False
                Call AddHistoryLogEntryFilterRule(69630, CStr(CSAssemblyFiltering_Case216), AssemblyID, -1, -1, -1, BomHistoryActions.FilteringRemoved, BomHistoryTargets.Part)
            End If
            ' The series test runs after the jamb check, so the sub-rule always sees the result
            ' that check produced; series outside 21 to 24 skip it.
            If (.iSeriesID = 21) OrElse (.iSeriesID = 22) OrElse (.iSeriesID = 23) OrElse (.iSeriesID = 24) Then
                ' The current result is passed in and the return value replaces it outright, so
                ' for these series the sub-rule decides the final answer, whatever the jamb check
                ' set.
                CSAssemblyFiltering_Case216 = CSAssemblyFiltering_Case216_R89088(SourceWindow, AssemblyID, CSAssemblyFiltering_Case216, myWindowInfo)
            End If
        End With
    End Function
End Class
