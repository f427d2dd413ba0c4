' Decides, for each of several window configurations, whether an assembly stays in the bill of
' materials, using answers read through a per-case WindowInfo_WNAE wrapper built from the source
' window. Every method starts from True and runs three independent checks in order: a glass-family
' answer, a glass-quantity answer and a unit-type answer. Each check that matches sets the result
' to False and records a history entry with its own rule number, the assembly ID, the FilterRule
' action and the Assembly target, passing -1 in the three slots between. Because the checks are
' separate If blocks rather than ElseIf, one call can write up to three entries, and a False
' result is never set back to True. The door-panel and sidelite-panel cases differ only in which
' answers they read and how many quantity values they reject.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
#Region "Generated Methods"
#Region "Bill Of Material Methods"

    ''' <summary>
    ''' Door-panel filter: the assembly is kept only if the door glass family names actual glass,
    ''' the glass quantity is not "1" through "5", and the unit type is one of the three accepted
    ''' types.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case260(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        ' Starts as kept; each failing check below can only lower it to False.
        Dim RetVal As Boolean = True
        ' The wrapper is built once and every answer below is read from it, so all three checks
        ' see the same window.
        Dim wInfo = New WindowInfo_WNAE260(SourceWindow)
        ' Rejects the three no-glass families and the Unanswered placeholder; any other family
        ' string passes this check.
        If wInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse wInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse wInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" OrElse wInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered" Then
            RetVal = False
            ' RetVal is always False at this point, so the entry records a rejection under rule
            ' 80761.
            AddHistoryLogEntryFilterRule(80761, RetVal, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        ' Answers are compared as strings, so only the exact strings "1" to "5" reject; for
        ' example "6" passes, and so does any non-numeric answer.
        If wInfo.QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse wInfo.QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse wInfo.QV3_DoorPanel_GlassQuantityAnswer = "3" OrElse wInfo.QV3_DoorPanel_GlassQuantityAnswer = "4" OrElse wInfo.QV3_DoorPanel_GlassQuantityAnswer = "5" Then
            RetVal = False
            AddHistoryLogEntryFilterRule(80776, RetVal, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        ' Inverted whitelist: rejects unless the unit type equals one of the three listed values,
        ' so an unanswered or unexpected type fails.
        If Not wInfo.QV5_UnitType_UnitTypeAnswer = "Complete Unit" AndAlso Not wInfo.QV5_UnitType_UnitTypeAnswer = "Slab Only" AndAlso Not wInfo.QV5_UnitType_UnitTypeAnswer = "Glass Only" Then
            RetVal = False
            AddHistoryLogEntryFilterRule(81218, RetVal, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        ' Example: family "Clear", quantity "3" and unit "Slab Only" fail only the quantity check,
        ' so the call logs rule 80776 once and returns False.
        Return RetVal
    End Function

    ''' <summary>
    ''' Same three checks as case 260 against its own wrapper, but the quantity check rejects "1"
    ''' through "6" and the rules logged are 80762, 80780 and 81219.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case261(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim RetVal As Boolean = True
        Dim wInfo = New WindowInfo_WNAE261(SourceWindow)
        If wInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse wInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse wInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" OrElse wInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered" Then
            RetVal = False
            AddHistoryLogEntryFilterRule(80762, RetVal, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        ' One value wider than case 260: "6" now rejects, so the lowest count in this sequence
        ' that passes is "7".
        If wInfo.QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse wInfo.QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse wInfo.QV3_DoorPanel_GlassQuantityAnswer = "3" OrElse wInfo.QV3_DoorPanel_GlassQuantityAnswer = "4" OrElse wInfo.QV3_DoorPanel_GlassQuantityAnswer = "5" OrElse wInfo.QV3_DoorPanel_GlassQuantityAnswer = "6" Then
            RetVal = False
            AddHistoryLogEntryFilterRule(80780, RetVal, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        ' Shares the accepted unit types with every other case in this file; only the rule number
        ' differs.
        If Not wInfo.QV5_UnitType_UnitTypeAnswer = "Complete Unit" AndAlso Not wInfo.QV5_UnitType_UnitTypeAnswer = "Slab Only" AndAlso Not wInfo.QV5_UnitType_UnitTypeAnswer = "Glass Only" Then
            RetVal = False
            AddHistoryLogEntryFilterRule(81219, RetVal, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        Return RetVal
    End Function

    ''' <summary>
    ''' Sidelite-panel filter: reads the sidelite glass family and sidelite glass quantity instead
    ''' of the door answers, and rejects only a quantity of "1".
    ''' </summary>
    Private Function CSAssemblyFiltering_Case251(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim RetVal As Boolean = True
        Dim wInfo = New WindowInfo_WNAE251(SourceWindow)
        ' Same four rejected families as the door cases, listed in a different order; OrElse makes
        ' the order irrelevant to the result.
        If wInfo.QV2_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass" OrElse wInfo.QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered" OrElse wInfo.QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" OrElse wInfo.QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Bore No Glass" Then
            RetVal = False
            AddHistoryLogEntryFilterRule(80679, RetVal, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        ' Example: quantity "2" passes here but is rejected by cases 252, 253 and 254.
        If wInfo.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "1" Then
            RetVal = False
            AddHistoryLogEntryFilterRule(80695, RetVal, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        If Not wInfo.QV5_UnitType_UnitTypeAnswer = "Complete Unit" AndAlso Not wInfo.QV5_UnitType_UnitTypeAnswer = "Slab Only" AndAlso Not wInfo.QV5_UnitType_UnitTypeAnswer = "Glass Only" Then
            RetVal = False
            AddHistoryLogEntryFilterRule(81241, RetVal, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        Return RetVal
    End Function

    ''' <summary>
    ''' Sidelite filter like case 251, with the quantity check widened to "1" and "2".
    ''' </summary>
    Private Function CSAssemblyFiltering_Case252(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim RetVal As Boolean = True
        Dim wInfo = New WindowInfo_WNAE252(SourceWindow)
        If wInfo.QV2_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass" OrElse wInfo.QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered" OrElse wInfo.QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" OrElse wInfo.QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Bore No Glass" Then
            RetVal = False
            AddHistoryLogEntryFilterRule(80680, RetVal, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        If wInfo.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "1" OrElse wInfo.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "2" Then
            RetVal = False
            AddHistoryLogEntryFilterRule(80696, RetVal, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        If Not wInfo.QV5_UnitType_UnitTypeAnswer = "Complete Unit" AndAlso Not wInfo.QV5_UnitType_UnitTypeAnswer = "Slab Only" AndAlso Not wInfo.QV5_UnitType_UnitTypeAnswer = "Glass Only" Then
            RetVal = False
            AddHistoryLogEntryFilterRule(81242, RetVal, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        ' Returns True only when none of the three If blocks fired.
        Return RetVal
    End Function

    ''' <summary>
    ''' Sidelite filter that rejects quantities "1" through "3"; its rules are 80681, 80697 and
    ''' 81243.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case253(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim RetVal As Boolean = True
        Dim wInfo = New WindowInfo_WNAE253(SourceWindow)
        If wInfo.QV2_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass" OrElse wInfo.QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered" OrElse wInfo.QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" OrElse wInfo.QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Bore No Glass" Then
            RetVal = False
            AddHistoryLogEntryFilterRule(80681, RetVal, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        ' Rejected quantities grow by one per case from 251 to 254, so "3" fails here while "4"
        ' still passes.
        If wInfo.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "1" OrElse wInfo.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "2" OrElse wInfo.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "3" Then
            RetVal = False
            AddHistoryLogEntryFilterRule(80697, RetVal, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        If Not wInfo.QV5_UnitType_UnitTypeAnswer = "Complete Unit" AndAlso Not wInfo.QV5_UnitType_UnitTypeAnswer = "Slab Only" AndAlso Not wInfo.QV5_UnitType_UnitTypeAnswer = "Glass Only" Then
            RetVal = False
            AddHistoryLogEntryFilterRule(81243, RetVal, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        Return RetVal
    End Function

    ''' <summary>
    ''' Sidelite filter that rejects quantities "1" through "4" under rules 80682, 80698 and 81244.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case254(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim RetVal As Boolean = True
        Dim wInfo = New WindowInfo_WNAE254(SourceWindow)
        If wInfo.QV2_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass" OrElse wInfo.QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered" OrElse wInfo.QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" OrElse wInfo.QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Bore No Glass" Then
            RetVal = False
            AddHistoryLogEntryFilterRule(80682, RetVal, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        ' Example: a real glass family, quantity "5" and unit "Glass Only" pass all three checks,
        ' so the call returns True and writes no history entry.
        If wInfo.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "1" OrElse wInfo.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "2" OrElse wInfo.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "3" OrElse wInfo.QV3_SidelitePanel_SideliteGlassQuantityAnswer = "4" Then
            RetVal = False
            AddHistoryLogEntryFilterRule(80698, RetVal, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        If Not wInfo.QV5_UnitType_UnitTypeAnswer = "Complete Unit" AndAlso Not wInfo.QV5_UnitType_UnitTypeAnswer = "Slab Only" AndAlso Not wInfo.QV5_UnitType_UnitTypeAnswer = "Glass Only" Then
            RetVal = False
            AddHistoryLogEntryFilterRule(81244, RetVal, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        Return RetVal
    End Function

    ''' <summary>
    ''' Door-panel filter with the same rejected values as case 260, but with its own wrapper type
    ''' and rule numbers 80755, 80775 and 81208.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case255(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim RetVal As Boolean = True
        Dim wInfo = New WindowInfo_WNAE255(SourceWindow)
        If wInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse wInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse wInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" OrElse wInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered" Then
            RetVal = False
            AddHistoryLogEntryFilterRule(80755, RetVal, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        If wInfo.QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse wInfo.QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse wInfo.QV3_DoorPanel_GlassQuantityAnswer = "3" OrElse wInfo.QV3_DoorPanel_GlassQuantityAnswer = "4" OrElse wInfo.QV3_DoorPanel_GlassQuantityAnswer = "5" Then
            RetVal = False
            AddHistoryLogEntryFilterRule(80775, RetVal, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        If Not wInfo.QV5_UnitType_UnitTypeAnswer = "Complete Unit" AndAlso Not wInfo.QV5_UnitType_UnitTypeAnswer = "Slab Only" AndAlso Not wInfo.QV5_UnitType_UnitTypeAnswer = "Glass Only" Then
            RetVal = False
            ' Logged even when an earlier check has already rejected, so the history can list
            ' every reason that applied to one assembly.
            AddHistoryLogEntryFilterRule(81208, RetVal, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        Return RetVal
    End Function

    ''' <summary>
    ''' Door-panel filter matching case 261's rejected values, including quantity "6", under rules
    ''' 80756, 80779 and 81209.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case256(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim RetVal As Boolean = True
        Dim wInfo = New WindowInfo_WNAE256(SourceWindow)
        If wInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse wInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse wInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" OrElse wInfo.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered" Then
            RetVal = False
            AddHistoryLogEntryFilterRule(80756, RetVal, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        If wInfo.QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse wInfo.QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse wInfo.QV3_DoorPanel_GlassQuantityAnswer = "3" OrElse wInfo.QV3_DoorPanel_GlassQuantityAnswer = "4" OrElse wInfo.QV3_DoorPanel_GlassQuantityAnswer = "5" OrElse wInfo.QV3_DoorPanel_GlassQuantityAnswer = "6" Then
            RetVal = False
            AddHistoryLogEntryFilterRule(80779, RetVal, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        If Not wInfo.QV5_UnitType_UnitTypeAnswer = "Complete Unit" AndAlso Not wInfo.QV5_UnitType_UnitTypeAnswer = "Slab Only" AndAlso Not wInfo.QV5_UnitType_UnitTypeAnswer = "Glass Only" Then
            RetVal = False
            AddHistoryLogEntryFilterRule(81209, RetVal, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
        End If
        ' The result depends only on the wrapper's three answers; AssemblyID is used only for the
        ' history entries.
        Return RetVal
    End Function

#End Region
#End Region
End Class
