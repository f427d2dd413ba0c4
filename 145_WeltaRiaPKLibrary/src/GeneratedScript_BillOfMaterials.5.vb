' Holds per-case assembly filter predicates. Each method wraps the source window in a
' case-specific info object, compares its answer strings against fixed lists, and returns whether
' the assembly identified by AssemblyID is kept. Every method starts from True. Any matching rule
' flips the result to False and calls AddHistoryLogEntryFilterRule with that rule's own number, so
' one call can write several history entries. Rules are checked independently rather than stopping
' at the first match, and no method keeps state between calls. Cases 275 to 278 share three rules;
' cases 365 to 368 share two, with the quantity and family questions in swapped positions.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "  Case 278 "

    ''' <summary>
    ''' Rejects the assembly when the sidelite glass quantity is "1" to "8", when the glass family
    ''' is one of the four no-glass or unanswered values, or when the unit type is outside the three
    ''' accepted values.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case278(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

        ' Starts as True so an assembly that trips no rule is kept; the rules below can only lower
        ' it and never restore it.
        Dim Condition As Boolean = True
        ' A new info object is built from SourceWindow on each call, so nothing carries over from
        ' earlier calls or other cases.
        Dim info As New WindowInfo_WNAE278(SourceWindow)

        ' Matches exact strings only: "8" rejects and logs rule 81194, while "9", "10" or " 3"
        ' leave Condition unchanged. With VB string comparison a Nothing answer behaves like an
        ' empty string and matches none of these values.
        If info.QV2_SidelitePanel_SideliteGlassQuantityAnswer = "1" OrElse info.QV2_SidelitePanel_SideliteGlassQuantityAnswer = "2" OrElse info.QV2_SidelitePanel_SideliteGlassQuantityAnswer = "3" OrElse info.QV2_SidelitePanel_SideliteGlassQuantityAnswer = "4" OrElse info.QV2_SidelitePanel_SideliteGlassQuantityAnswer = "5" OrElse info.QV2_SidelitePanel_SideliteGlassQuantityAnswer = "6" OrElse info.QV2_SidelitePanel_SideliteGlassQuantityAnswer = "7" OrElse info.QV2_SidelitePanel_SideliteGlassQuantityAnswer = "8" Then
            Condition = False
            Me.AddHistoryLogEntryFilterRule(81194, Condition, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        ' Runs even when the quantity rule already matched, so a single call can log both 81194
        ' and 81201.
        If info.QV3_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass" OrElse info.QV3_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered" OrElse info.QV3_SidelitePanel_SideliteGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" OrElse info.QV3_SidelitePanel_SideliteGlassFamilyAnswer = "Bore No Glass" Then
            Condition = False
            Me.AddHistoryLogEntryFilterRule(81201, Condition, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        ' Passes only for "Complete Unit", "Slab Only" or "Glass Only". Any other answer trips
        ' rule 81248, including an empty or Nothing value, because both compare unequal to all
        ' three.
        If info.QV5_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso Not (info.QV5_UnitType_UnitTypeAnswer = "Slab Only") AndAlso Not (info.QV5_UnitType_UnitTypeAnswer = "Glass Only") Then
            Condition = False
            Me.AddHistoryLogEntryFilterRule(81248, Condition, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        ' False when at least one rule matched, however many did; the history entries show which
        ' ones.
        Return Condition

    End Function

#End Region

#Region "  Case 277 "

    ''' <summary>
    ''' Same three rules as case 278 with its own rule numbers, except that the quantity rule stops
    ''' at "7".
    ''' </summary>
    Private Function CSAssemblyFiltering_Case277(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

        Dim Condition As Boolean = True
        Dim info As New WindowInfo_WNAE277(SourceWindow)

        ' For example, "7" logs 81195 and rejects, while "8" passes here even though case 278
        ' rejects it.
        If info.QV2_SidelitePanel_SideliteGlassQuantityAnswer = "1" OrElse info.QV2_SidelitePanel_SideliteGlassQuantityAnswer = "2" OrElse info.QV2_SidelitePanel_SideliteGlassQuantityAnswer = "3" OrElse info.QV2_SidelitePanel_SideliteGlassQuantityAnswer = "4" OrElse info.QV2_SidelitePanel_SideliteGlassQuantityAnswer = "5" OrElse info.QV2_SidelitePanel_SideliteGlassQuantityAnswer = "6" OrElse info.QV2_SidelitePanel_SideliteGlassQuantityAnswer = "7" Then
            Condition = False
            Me.AddHistoryLogEntryFilterRule(81195, Condition, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        ' The family list is repeated in each case rather than shared, so a change to accepted
        ' families must be made in every method that lists them.
        If info.QV3_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass" OrElse info.QV3_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered" OrElse info.QV3_SidelitePanel_SideliteGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" OrElse info.QV3_SidelitePanel_SideliteGlassFamilyAnswer = "Bore No Glass" Then
            Condition = False
            Me.AddHistoryLogEntryFilterRule(81200, Condition, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        If info.QV5_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso Not (info.QV5_UnitType_UnitTypeAnswer = "Slab Only") AndAlso Not (info.QV5_UnitType_UnitTypeAnswer = "Glass Only") Then
            Condition = False
            Me.AddHistoryLogEntryFilterRule(81247, Condition, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        Return Condition

    End Function

#End Region

#Region "  Case 276 "

    ''' <summary>
    ''' Same rules as cases 277 and 278, with the quantity rule stopping at "6".
    ''' </summary>
    Private Function CSAssemblyFiltering_Case276(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

        Dim Condition As Boolean = True
        Dim info As New WindowInfo_WNAE276(SourceWindow)

        ' "6" logs 81196; "7" and "8" pass here.
        If info.QV2_SidelitePanel_SideliteGlassQuantityAnswer = "1" OrElse info.QV2_SidelitePanel_SideliteGlassQuantityAnswer = "2" OrElse info.QV2_SidelitePanel_SideliteGlassQuantityAnswer = "3" OrElse info.QV2_SidelitePanel_SideliteGlassQuantityAnswer = "4" OrElse info.QV2_SidelitePanel_SideliteGlassQuantityAnswer = "5" OrElse info.QV2_SidelitePanel_SideliteGlassQuantityAnswer = "6" Then
            Condition = False
            Me.AddHistoryLogEntryFilterRule(81196, Condition, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        If info.QV3_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass" OrElse info.QV3_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered" OrElse info.QV3_SidelitePanel_SideliteGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" OrElse info.QV3_SidelitePanel_SideliteGlassFamilyAnswer = "Bore No Glass" Then
            Condition = False
            Me.AddHistoryLogEntryFilterRule(81199, Condition, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        ' The unit-type rule is identical across cases 275 to 278; only the logged rule number
        ' differs, 81246 here.
        If info.QV5_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso Not (info.QV5_UnitType_UnitTypeAnswer = "Slab Only") AndAlso Not (info.QV5_UnitType_UnitTypeAnswer = "Glass Only") Then
            Condition = False
            Me.AddHistoryLogEntryFilterRule(81246, Condition, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        Return Condition

    End Function

#End Region

#Region "  Case 275 "

    ''' <summary>
    ''' Same rules as cases 276 to 278, with the quantity rule stopping at "5".
    ''' </summary>
    Private Function CSAssemblyFiltering_Case275(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

        Dim Condition As Boolean = True
        Dim info As New WindowInfo_WNAE275(SourceWindow)

        ' "5" rejects and logs 81197, while "6" passes. Across cases 275 to 278 the largest
        ' rejected quantity is the case number minus 270.
        If info.QV2_SidelitePanel_SideliteGlassQuantityAnswer = "1" OrElse info.QV2_SidelitePanel_SideliteGlassQuantityAnswer = "2" OrElse info.QV2_SidelitePanel_SideliteGlassQuantityAnswer = "3" OrElse info.QV2_SidelitePanel_SideliteGlassQuantityAnswer = "4" OrElse info.QV2_SidelitePanel_SideliteGlassQuantityAnswer = "5" Then
            Condition = False
            Me.AddHistoryLogEntryFilterRule(81197, Condition, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        If info.QV3_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass" OrElse info.QV3_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered" OrElse info.QV3_SidelitePanel_SideliteGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" OrElse info.QV3_SidelitePanel_SideliteGlassFamilyAnswer = "Bore No Glass" Then
            Condition = False
            Me.AddHistoryLogEntryFilterRule(81198, Condition, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        ' A value outside the three accepted unit types logs 81245, even when the earlier rules
        ' already rejected the assembly.
        If info.QV5_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso Not (info.QV5_UnitType_UnitTypeAnswer = "Slab Only") AndAlso Not (info.QV5_UnitType_UnitTypeAnswer = "Glass Only") Then
            Condition = False
            Me.AddHistoryLogEntryFilterRule(81245, Condition, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        Return Condition

    End Function

#End Region

#Region "  Case 365 "

    ''' <summary>
    ''' Only two rules and no unit-type check, so the unit type never affects this result. Here QV2
    ''' holds the glass family and QV3 the quantity, the reverse of cases 275 to 278.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case365(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

        Dim Condition As Boolean = True
        Dim info As New WindowInfo_WNAE365(SourceWindow)

        ' Lists three no-glass values only. "Cut Out - No Glass, With Glass Moulding" is therefore
        ' kept here, although cases 275 to 278 reject it.
        If info.QV2_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass" OrElse info.QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Bore No Glass" OrElse info.QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered" Then
            Condition = False
            Me.AddHistoryLogEntryFilterRule(80950, Condition, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        ' "1" to "5" reject and log 81028; "6" and above, and any non-numeric text, pass.
        If info.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "1" OrElse info.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "2" OrElse info.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "3" OrElse info.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "4" OrElse info.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "5" Then
            Condition = False
            Me.AddHistoryLogEntryFilterRule(81028, Condition, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        Return Condition

    End Function

#End Region

#Region "  Case 366 "

    ''' <summary>
    ''' Same two rules as case 365, with the quantity rule extended to "6".
    ''' </summary>
    Private Function CSAssemblyFiltering_Case366(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

        Dim Condition As Boolean = True
        Dim info As New WindowInfo_WNAE366(SourceWindow)

        ' Family rule identical to case 365; only the logged number differs, 80951 here.
        If info.QV2_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass" OrElse info.QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Bore No Glass" OrElse info.QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered" Then
            Condition = False
            Me.AddHistoryLogEntryFilterRule(80951, Condition, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        ' "6" rejects and logs 81025 here, but passes in case 365.
        If info.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "1" OrElse info.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "2" OrElse info.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "3" OrElse info.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "4" OrElse info.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "5" OrElse info.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "6" Then
            Condition = False
            Me.AddHistoryLogEntryFilterRule(81025, Condition, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        Return Condition

    End Function

#End Region

#Region "  Case 367 "

    ''' <summary>
    ''' Same two rules as cases 365 and 366, with the quantity rule extended to "7".
    ''' </summary>
    Private Function CSAssemblyFiltering_Case367(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

        Dim Condition As Boolean = True
        Dim info As New WindowInfo_WNAE367(SourceWindow)

        If info.QV2_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass" OrElse info.QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Bore No Glass" OrElse info.QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered" Then
            Condition = False
            Me.AddHistoryLogEntryFilterRule(80952, Condition, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        ' "7" logs 81024 and rejects; "8" passes here but not in case 368.
        If info.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "1" OrElse info.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "2" OrElse info.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "3" OrElse info.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "4" OrElse info.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "5" OrElse info.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "6" OrElse info.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "7" Then
            Condition = False
            Me.AddHistoryLogEntryFilterRule(81024, Condition, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        Return Condition

    End Function

#End Region

#Region "  Case 368 "

    ''' <summary>
    ''' Same two rules as cases 365 to 367, with the quantity rule extended to "8".
    ''' </summary>
    Private Function CSAssemblyFiltering_Case368(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

        Dim Condition As Boolean = True
        Dim info As New WindowInfo_WNAE368(SourceWindow)

        ' A family answer of "Bore No Glass" logs 80953 and rejects, independently of the quantity
        ' answer checked next.
        If info.QV2_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass" OrElse info.QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Bore No Glass" OrElse info.QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered" Then
            Condition = False
            Me.AddHistoryLogEntryFilterRule(80953, Condition, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        ' "8" rejects and logs 81021, while "9" and above pass. Across cases 365 to 368 the
        ' largest rejected quantity is the case number minus 360.
        If info.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "1" OrElse info.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "2" OrElse info.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "3" OrElse info.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "4" OrElse info.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "5" OrElse info.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "6" OrElse info.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "7" OrElse info.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "8" Then
            Condition = False
            Me.AddHistoryLogEntryFilterRule(81021, Condition, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        ' True only when the family answer is a glass family and the quantity falls outside "1" to
        ' "8".
        Return Condition

    End Function

#End Region

End Class
