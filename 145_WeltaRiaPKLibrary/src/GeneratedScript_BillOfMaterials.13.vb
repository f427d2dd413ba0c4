' Filters assemblies for a bill of materials using answers read from a source window. Each
' function wraps the window in its own case-specific WindowInfo_WNAE type and starts from True. It
' then runs all of its checks in order, never returning early. When a check matches, it sets the
' result to False and records a filter-rule history entry carrying a rule number, the assembly ID,
' and the AssemblyAdd and AssemblySelection tags. The result is False if any check matched, so one
' call can write several history entries; the functions share no state and can be called in any
' order.
Option Strict Off
Option Explicit On

Imports WeltaRia.PKLibrary.UtilityFunctions
Imports WeltaRia.PKLibrary.BackEndAdminFunctions
Imports WeltaRia.PKLibrary.FileFunctions
Imports WeltaRia.PKLibrary.System_Objects.Base

Imports WeltaRia.PKLibrary.PKWindow
Imports WeltaRia.PKLibrary.PKDocument
Imports WeltaRia.PKLibrary.PKLibraryClass
Imports WeltaRia.PKLibrary.PKToolBox

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Returns False when the door glass quantity is a single digit from "1" to "9", or when the
    ''' door glass family is one of three listed values. For example, quantity "2" with family "No
    ''' Glass" fires both checks, logs rules 80847 and 80855, and returns False. Quantity "10" with
    ''' family "Clear" fires neither and returns True.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case360(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer) As Boolean
        ' Starts as True so that an assembly no check matches is kept. Checks only ever lower it
        ' to False and never set it back to True.
        Dim lvarAssemblyFiltering_Case360Result As Boolean = True
        ' Builds a new wrapper on each call, so the answers are read from SourceWindow's current
        ' state every time the filter runs.
        With New WindowInfo_WNAE360(SourceWindow)
            ' Compares the answer as text against each single-digit string. Values such as "0",
            ' "10", " 3" or an empty answer match none of them and leave the result unchanged.
            If .QV2_DoorPanel_GlassQuantityAnswer = "1" OrElse .QV2_DoorPanel_GlassQuantityAnswer = "2" OrElse .QV2_DoorPanel_GlassQuantityAnswer = "3" OrElse .QV2_DoorPanel_GlassQuantityAnswer = "4" OrElse .QV2_DoorPanel_GlassQuantityAnswer = "5" OrElse .QV2_DoorPanel_GlassQuantityAnswer = "6" OrElse .QV2_DoorPanel_GlassQuantityAnswer = "7" OrElse .QV2_DoorPanel_GlassQuantityAnswer = "8" OrElse .QV2_DoorPanel_GlassQuantityAnswer = "9" Then
                lvarAssemblyFiltering_Case360Result = False
                ' Passes the already-lowered result to the log, so the entry records the rejection
                ' together with this rule's number. The three empty positional arguments fall back
                ' to the method's optional defaults.
                Call Me.AddHistoryLogEntryFilterRule(80847, lvarAssemblyFiltering_Case360Result, AssemblyID, , , , BomHistoryActions.AssemblyAdd, BomHistoryTargets.AssemblySelection)
            End If
            ' Runs even when the quantity check already fired, because there is no early exit.
            ' Each matching rule therefore gets its own log entry.
            If .QV3_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse .QV3_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse .QV3_DoorPanel_DoorGlassFamilyAnswer = "Unanswered" Then
                lvarAssemblyFiltering_Case360Result = False
                Call Me.AddHistoryLogEntryFilterRule(80855, lvarAssemblyFiltering_Case360Result, AssemblyID, , , , BomHistoryActions.AssemblyAdd, BomHistoryTargets.AssemblySelection)
            End If
        End With
        ' False here means at least one of the two rules above matched and was logged.
        Return lvarAssemblyFiltering_Case360Result
    End Function

    ''' <summary>
    ''' Applies the same two kinds of check as Case360 but to the sidelite panel, and in the
    ''' opposite order: the glass family is checked before the glass quantity. The order only
    ''' affects the order of the log entries, because both checks always run.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case369(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer) As Boolean
        Dim lvarAssemblyFiltering_Case369Result As Boolean = True
        With New WindowInfo_WNAE369(SourceWindow)
            ' Rejects a sidelite whose glass family is "No Glass", "Bore No Glass" or
            ' "Unanswered", logging rule 80954.
            If .QV2_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass" OrElse .QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Bore No Glass" OrElse .QV2_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered" Then
                lvarAssemblyFiltering_Case369Result = False
                Call Me.AddHistoryLogEntryFilterRule(80954, lvarAssemblyFiltering_Case369Result, AssemblyID, , , , BomHistoryActions.AssemblyAdd, BomHistoryTargets.AssemblySelection)
            End If
            ' Any sidelite glass quantity from "1" to "9" also rejects, logging rule 81020. Both
            ' this rule and 80954 can be logged in the same call.
            If .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "1" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "2" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "3" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "4" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "5" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "6" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "7" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "8" OrElse .QV3_SidelitePanel_SideliteGlassQuantityAnswer = "9" Then
                lvarAssemblyFiltering_Case369Result = False
                Call Me.AddHistoryLogEntryFilterRule(81020, lvarAssemblyFiltering_Case369Result, AssemblyID, , , , BomHistoryActions.AssemblyAdd, BomHistoryTargets.AssemblySelection)
            End If
        End With
        Return lvarAssemblyFiltering_Case369Result
    End Function

    ''' <summary>
    ''' Has the same logic as Case360, with its own wrapper type and rule numbers 80848 and 80865. A
    ''' change to the matched values must be made in each copy separately.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case351(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer) As Boolean
        Dim lvarAssemblyFiltering_Case351Result As Boolean = True
        With New WindowInfo_WNAE351(SourceWindow)
            If .QV2_DoorPanel_GlassQuantityAnswer = "1" OrElse .QV2_DoorPanel_GlassQuantityAnswer = "2" OrElse .QV2_DoorPanel_GlassQuantityAnswer = "3" OrElse .QV2_DoorPanel_GlassQuantityAnswer = "4" OrElse .QV2_DoorPanel_GlassQuantityAnswer = "5" OrElse .QV2_DoorPanel_GlassQuantityAnswer = "6" OrElse .QV2_DoorPanel_GlassQuantityAnswer = "7" OrElse .QV2_DoorPanel_GlassQuantityAnswer = "8" OrElse .QV2_DoorPanel_GlassQuantityAnswer = "9" Then
                lvarAssemblyFiltering_Case351Result = False
                Call Me.AddHistoryLogEntryFilterRule(80848, lvarAssemblyFiltering_Case351Result, AssemblyID, , , , BomHistoryActions.AssemblyAdd, BomHistoryTargets.AssemblySelection)
            End If
            If .QV3_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse .QV3_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse .QV3_DoorPanel_DoorGlassFamilyAnswer = "Unanswered" Then
                lvarAssemblyFiltering_Case351Result = False
                Call Me.AddHistoryLogEntryFilterRule(80865, lvarAssemblyFiltering_Case351Result, AssemblyID, , , , BomHistoryActions.AssemblyAdd, BomHistoryTargets.AssemblySelection)
            End If
        End With
        Return lvarAssemblyFiltering_Case351Result
    End Function

    ''' <summary>
    ''' Has the same logic as Case360, using the WNAE342 wrapper and logging rules 80849 and 80875.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case342(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer) As Boolean
        Dim lvarAssemblyFiltering_Case342Result As Boolean = True
        With New WindowInfo_WNAE342(SourceWindow)
            If .QV2_DoorPanel_GlassQuantityAnswer = "1" OrElse .QV2_DoorPanel_GlassQuantityAnswer = "2" OrElse .QV2_DoorPanel_GlassQuantityAnswer = "3" OrElse .QV2_DoorPanel_GlassQuantityAnswer = "4" OrElse .QV2_DoorPanel_GlassQuantityAnswer = "5" OrElse .QV2_DoorPanel_GlassQuantityAnswer = "6" OrElse .QV2_DoorPanel_GlassQuantityAnswer = "7" OrElse .QV2_DoorPanel_GlassQuantityAnswer = "8" OrElse .QV2_DoorPanel_GlassQuantityAnswer = "9" Then
                lvarAssemblyFiltering_Case342Result = False
                Call Me.AddHistoryLogEntryFilterRule(80849, lvarAssemblyFiltering_Case342Result, AssemblyID, , , , BomHistoryActions.AssemblyAdd, BomHistoryTargets.AssemblySelection)
            End If
            If .QV3_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse .QV3_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse .QV3_DoorPanel_DoorGlassFamilyAnswer = "Unanswered" Then
                lvarAssemblyFiltering_Case342Result = False
                Call Me.AddHistoryLogEntryFilterRule(80875, lvarAssemblyFiltering_Case342Result, AssemblyID, , , , BomHistoryActions.AssemblyAdd, BomHistoryTargets.AssemblySelection)
            End If
        End With
        Return lvarAssemblyFiltering_Case342Result
    End Function

    ''' <summary>
    ''' Has the same logic as Case360, using the WNAE297 wrapper and logging rules 80850 and 80885.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case297(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer) As Boolean
        Dim lvarAssemblyFiltering_Case297Result As Boolean = True
        With New WindowInfo_WNAE297(SourceWindow)
            If .QV2_DoorPanel_GlassQuantityAnswer = "1" OrElse .QV2_DoorPanel_GlassQuantityAnswer = "2" OrElse .QV2_DoorPanel_GlassQuantityAnswer = "3" OrElse .QV2_DoorPanel_GlassQuantityAnswer = "4" OrElse .QV2_DoorPanel_GlassQuantityAnswer = "5" OrElse .QV2_DoorPanel_GlassQuantityAnswer = "6" OrElse .QV2_DoorPanel_GlassQuantityAnswer = "7" OrElse .QV2_DoorPanel_GlassQuantityAnswer = "8" OrElse .QV2_DoorPanel_GlassQuantityAnswer = "9" Then
                lvarAssemblyFiltering_Case297Result = False
                Call Me.AddHistoryLogEntryFilterRule(80850, lvarAssemblyFiltering_Case297Result, AssemblyID, , , , BomHistoryActions.AssemblyAdd, BomHistoryTargets.AssemblySelection)
            End If
            If .QV3_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse .QV3_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse .QV3_DoorPanel_DoorGlassFamilyAnswer = "Unanswered" Then
                lvarAssemblyFiltering_Case297Result = False
                Call Me.AddHistoryLogEntryFilterRule(80885, lvarAssemblyFiltering_Case297Result, AssemblyID, , , , BomHistoryActions.AssemblyAdd, BomHistoryTargets.AssemblySelection)
            End If
        End With
        Return lvarAssemblyFiltering_Case297Result
    End Function

    ''' <summary>
    ''' Has the same logic as Case360, using the WNAE324 wrapper and logging rules 80851 and 80895.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case324(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer) As Boolean
        Dim lvarAssemblyFiltering_Case324Result As Boolean = True
        With New WindowInfo_WNAE324(SourceWindow)
            If .QV2_DoorPanel_GlassQuantityAnswer = "1" OrElse .QV2_DoorPanel_GlassQuantityAnswer = "2" OrElse .QV2_DoorPanel_GlassQuantityAnswer = "3" OrElse .QV2_DoorPanel_GlassQuantityAnswer = "4" OrElse .QV2_DoorPanel_GlassQuantityAnswer = "5" OrElse .QV2_DoorPanel_GlassQuantityAnswer = "6" OrElse .QV2_DoorPanel_GlassQuantityAnswer = "7" OrElse .QV2_DoorPanel_GlassQuantityAnswer = "8" OrElse .QV2_DoorPanel_GlassQuantityAnswer = "9" Then
                lvarAssemblyFiltering_Case324Result = False
                Call Me.AddHistoryLogEntryFilterRule(80851, lvarAssemblyFiltering_Case324Result, AssemblyID, , , , BomHistoryActions.AssemblyAdd, BomHistoryTargets.AssemblySelection)
            End If
            If .QV3_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse .QV3_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse .QV3_DoorPanel_DoorGlassFamilyAnswer = "Unanswered" Then
                lvarAssemblyFiltering_Case324Result = False
                Call Me.AddHistoryLogEntryFilterRule(80895, lvarAssemblyFiltering_Case324Result, AssemblyID, , , , BomHistoryActions.AssemblyAdd, BomHistoryTargets.AssemblySelection)
            End If
        End With
        Return lvarAssemblyFiltering_Case324Result
    End Function

    ''' <summary>
    ''' Runs three checks: door glass family, door glass quantity, and unit type. Each check that
    ''' matches lowers the result and logs its own rule, so a single call can log up to three
    ''' entries (80769, 80789 and 81230).
    ''' </summary>
    Private Function CSAssemblyFiltering_Case268(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer) As Boolean
        Dim lvarAssemblyFiltering_Case268Result As Boolean = True
        With New WindowInfo_WNAE268(SourceWindow)
            ' Adds "Cut Out - No Glass, With Glass Moulding" to the rejected glass families, so
            ' this case lists four values where the door cases above list three.
            If .QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered" Then
                lvarAssemblyFiltering_Case268Result = False
                Call Me.AddHistoryLogEntryFilterRule(80769, lvarAssemblyFiltering_Case268Result, AssemblyID, , , , BomHistoryActions.AssemblyAdd, BomHistoryTargets.AssemblySelection)
            End If
            ' Matches only "1" through "8". A quantity of "9" passes this check and leaves the
            ' result unchanged.
            If .QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "3" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "4" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "5" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "6" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "7" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "8" Then
                lvarAssemblyFiltering_Case268Result = False
                Call Me.AddHistoryLogEntryFilterRule(80789, lvarAssemblyFiltering_Case268Result, AssemblyID, , , , BomHistoryActions.AssemblyAdd, BomHistoryTargets.AssemblySelection)
            End If
            ' Works as an allow-list, unlike the checks above. The assembly is rejected unless the
            ' unit type is exactly "Complete Unit", "Slab Only" or "Glass Only". For example, an
            ' empty answer or any other text differs from all three, so the AndAlso chain is True
            ' and rule 81230 is logged.
            If .QV5_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso .QV5_UnitType_UnitTypeAnswer <> "Slab Only" AndAlso .QV5_UnitType_UnitTypeAnswer <> "Glass Only" Then
                lvarAssemblyFiltering_Case268Result = False
                Call Me.AddHistoryLogEntryFilterRule(81230, lvarAssemblyFiltering_Case268Result, AssemblyID, , , , BomHistoryActions.AssemblyAdd, BomHistoryTargets.AssemblySelection)
            End If
        End With
        ' Returns True only when the glass family is not in the rejected list, the quantity is not
        ' "1" through "8", and the unit type is one of the three allowed values.
        Return lvarAssemblyFiltering_Case268Result
    End Function

    ''' <summary>
    ''' Follows the same three-check structure as Case268, logging rules 80770, 80794 and 81231.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case274(SourceWindow As WeltaRia.AWindow, AssemblyID As Integer) As Boolean
        Dim lvarAssemblyFiltering_Case274Result As Boolean = True
        With New WindowInfo_WNAE274(SourceWindow)
            If .QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered" Then
                lvarAssemblyFiltering_Case274Result = False
                Call Me.AddHistoryLogEntryFilterRule(80770, lvarAssemblyFiltering_Case274Result, AssemblyID, , , , BomHistoryActions.AssemblyAdd, BomHistoryTargets.AssemblySelection)
            End If
            ' Unlike Case268, matches "1" through "9", so a quantity of "9" rejects the assembly
            ' here.
            If .QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "3" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "4" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "5" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "6" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "7" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "8" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "9" Then
                lvarAssemblyFiltering_Case274Result = False
                Call Me.AddHistoryLogEntryFilterRule(80794, lvarAssemblyFiltering_Case274Result, AssemblyID, , , , BomHistoryActions.AssemblyAdd, BomHistoryTargets.AssemblySelection)
            End If
            ' Uses the same unit-type allow-list as Case268. Any other value, including an empty
            ' one, rejects the assembly and logs rule 81231.
            If .QV5_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso .QV5_UnitType_UnitTypeAnswer <> "Slab Only" AndAlso .QV5_UnitType_UnitTypeAnswer <> "Glass Only" Then
                lvarAssemblyFiltering_Case274Result = False
                Call Me.AddHistoryLogEntryFilterRule(81231, lvarAssemblyFiltering_Case274Result, AssemblyID, , , , BomHistoryActions.AssemblyAdd, BomHistoryTargets.AssemblySelection)
            End If
        End With
        ' True only if none of the three checks matched, which also means no history entry was
        ' written during this call.
        Return lvarAssemblyFiltering_Case274Result
    End Function

End Class
