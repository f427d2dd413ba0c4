' Decides, for each of seven window configuration cases, whether an assembly may be included in a
' bill of materials by testing a window's recorded question answers against fixed string rules.
' Each function wraps the source window in its own case-specific info object and reads three
' answers from it: door glass family, glass quantity and unit type. It applies one rule to each
' answer. A failing rule clears a local pass flag and writes a history entry through the inherited
' AddHistoryLogEntryFilterRule, tagged with that rule's number and the assembly ID. All three
' rules run on every call, so one rejected assembly can leave up to three log entries, and the
' caller gets the combined Boolean.
#Region " Imports "

Imports System
Imports ZALDETIA.Framework
Imports ZALDETIA.DataAccess
Imports WeltaRia

#End Region

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
'AUTO GENERATED CODE

#Region " Case 80771 Functions "
    ''' <summary>
    ''' Returns True only when none of the three rules below fails. The checks are independent and
    ''' none returns early, so their order only decides the order in which failure entries are
    ''' logged.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case270(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        ' Starts as passed, so the result is the AND of the three rules: any one failing rule
        ' makes the whole filter fail, and a later passing rule never sets it back to True.
        Dim FilterPassed As Boolean = True
        ' The case-specific wrapper is built from the window on every call, and every answer below
        ' is read through it and compared as a string.
        Dim WindowInfo_WNAE270 As New WindowInfo_WNAE270(SourceWindow)

        ' Rejects assemblies whose glass family answer is one of these four exact strings,
        ' including the literal "Unanswered". Comparison is whole-string equality, so a value with
        ' extra spaces or other wording is not caught here. An answer of Nothing compares equal to
        ' "" in Visual Basic, so it does not trigger this rule either.
        If (WindowInfo_WNAE270.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse _
            WindowInfo_WNAE270.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse _
            WindowInfo_WNAE270.QV2_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" OrElse _
            WindowInfo_WNAE270.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
            FilterPassed = False
            ' The flag was just set, so FilterPassed.ToString always passes "False" here. The
            ' first number identifies the rule that failed, the three -1 arguments are the same in
            ' every call in this file, and the action and target mark the assembly as not
            ' includable.
            AddHistoryLogEntryFilterRule(80771, FilterPassed.ToString, AssemblyID, -1, -1, -1, BomHistoryActions.CouldNotIncludeA, BomHistoryTargets.Assembly)
        End If

        ' Rejects quantities "1" through "5" for this case. The test is on text, not on a parsed
        ' number: "6" passes and "5" fails, while "10", "0", "05" or an empty answer all pass
        ' because none equals a listed string.
        If (WindowInfo_WNAE270.QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse _
            WindowInfo_WNAE270.QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse _
            WindowInfo_WNAE270.QV3_DoorPanel_GlassQuantityAnswer = "3" OrElse _
            WindowInfo_WNAE270.QV3_DoorPanel_GlassQuantityAnswer = "4" OrElse _
            WindowInfo_WNAE270.QV3_DoorPanel_GlassQuantityAnswer = "5") Then
            FilterPassed = False
            ' Logged under its own rule number, separate from the glass family rule, so a window
            ' with both "No Glass" and quantity "3" produces two entries for one call.
            AddHistoryLogEntryFilterRule(80778, FilterPassed.ToString, AssemblyID, -1, -1, -1, BomHistoryActions.CouldNotIncludeA, BomHistoryTargets.Assembly)
        End If

        ' Unlike the two rules above, this is an allow-list: the assembly fails unless the unit
        ' type is exactly one of these three strings. An empty, Nothing or "Unanswered" unit type
        ' therefore fails. For example, "Complete Unit" passes while "Slab" fails.
        If (WindowInfo_WNAE270.QV5_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso _
            WindowInfo_WNAE270.QV5_UnitType_UnitTypeAnswer <> "Slab Only" AndAlso _
            WindowInfo_WNAE270.QV5_UnitType_UnitTypeAnswer <> "Glass Only") Then
            FilterPassed = False
            AddHistoryLogEntryFilterRule(81236, FilterPassed.ToString, AssemblyID, -1, -1, -1, BomHistoryActions.CouldNotIncludeA, BomHistoryTargets.Assembly)
        End If

        ' False if one or more of the rules above logged a failure. True means this call wrote no
        ' history entry.
        Return FilterPassed
    End Function
#End Region

#Region " Case 80772 Functions "
    ''' <summary>
    ''' Applies the same three rules as the case above, read through its own wrapper type. Only the
    ''' rejected quantity range and the logged rule numbers differ.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case271(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim FilterPassed As Boolean = True
        Dim WindowInfo_WNAE271 As New WindowInfo_WNAE271(SourceWindow)

        If (WindowInfo_WNAE271.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse _
            WindowInfo_WNAE271.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse _
            WindowInfo_WNAE271.QV2_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" OrElse _
            WindowInfo_WNAE271.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
            FilterPassed = False
            ' The glass family failure is logged under the number in this region's heading, as it
            ' is in each function in this file.
            AddHistoryLogEntryFilterRule(80772, FilterPassed.ToString, AssemblyID, -1, -1, -1, BomHistoryActions.CouldNotIncludeA, BomHistoryTargets.Assembly)
        End If

        ' The rejected quantities widen by one here to "1" through "6". A quantity of "6", which
        ' passes the previous case, fails this one, while "7" passes.
        If (WindowInfo_WNAE271.QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse _
            WindowInfo_WNAE271.QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse _
            WindowInfo_WNAE271.QV3_DoorPanel_GlassQuantityAnswer = "3" OrElse _
            WindowInfo_WNAE271.QV3_DoorPanel_GlassQuantityAnswer = "4" OrElse _
            WindowInfo_WNAE271.QV3_DoorPanel_GlassQuantityAnswer = "5" OrElse _
            WindowInfo_WNAE271.QV3_DoorPanel_GlassQuantityAnswer = "6") Then
            FilterPassed = False
            AddHistoryLogEntryFilterRule(80782, FilterPassed.ToString, AssemblyID, -1, -1, -1, BomHistoryActions.CouldNotIncludeA, BomHistoryTargets.Assembly)
        End If

        ' The unit type allow-list is identical to the other cases, and only its logged rule
        ' number changes.
        If (WindowInfo_WNAE271.QV5_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso _
            WindowInfo_WNAE271.QV5_UnitType_UnitTypeAnswer <> "Slab Only" AndAlso _
            WindowInfo_WNAE271.QV5_UnitType_UnitTypeAnswer <> "Glass Only") Then
            FilterPassed = False
            AddHistoryLogEntryFilterRule(81237, FilterPassed.ToString, AssemblyID, -1, -1, -1, BomHistoryActions.CouldNotIncludeA, BomHistoryTargets.Assembly)
        End If

        Return FilterPassed
    End Function
#End Region

#Region " Case 80773 Functions "
    ''' <summary>
    ''' Applies the shared three-rule pattern with rejected quantities "1" through "7", so "8" is
    ''' the smallest single-digit quantity that passes.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case272(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim FilterPassed As Boolean = True
        Dim WindowInfo_WNAE272 As New WindowInfo_WNAE272(SourceWindow)

        If (WindowInfo_WNAE272.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse _
            WindowInfo_WNAE272.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse _
            WindowInfo_WNAE272.QV2_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" OrElse _
            WindowInfo_WNAE272.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
            FilterPassed = False
            AddHistoryLogEntryFilterRule(80773, FilterPassed.ToString, AssemblyID, -1, -1, -1, BomHistoryActions.CouldNotIncludeA, BomHistoryTargets.Assembly)
        End If

        ' Seven quantity strings are listed for this case. Adding or removing one changes which
        ' glass counts let the assembly through.
        If (WindowInfo_WNAE272.QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse _
            WindowInfo_WNAE272.QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse _
            WindowInfo_WNAE272.QV3_DoorPanel_GlassQuantityAnswer = "3" OrElse _
            WindowInfo_WNAE272.QV3_DoorPanel_GlassQuantityAnswer = "4" OrElse _
            WindowInfo_WNAE272.QV3_DoorPanel_GlassQuantityAnswer = "5" OrElse _
            WindowInfo_WNAE272.QV3_DoorPanel_GlassQuantityAnswer = "6" OrElse _
            WindowInfo_WNAE272.QV3_DoorPanel_GlassQuantityAnswer = "7") Then
            FilterPassed = False
            AddHistoryLogEntryFilterRule(80786, FilterPassed.ToString, AssemblyID, -1, -1, -1, BomHistoryActions.CouldNotIncludeA, BomHistoryTargets.Assembly)
        End If

        If (WindowInfo_WNAE272.QV5_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso _
            WindowInfo_WNAE272.QV5_UnitType_UnitTypeAnswer <> "Slab Only" AndAlso _
            WindowInfo_WNAE272.QV5_UnitType_UnitTypeAnswer <> "Glass Only") Then
            FilterPassed = False
            ' A unit type outside the allow-list is logged here even when the two earlier rules
            ' already failed, because the flag is not checked before each rule.
            AddHistoryLogEntryFilterRule(81238, FilterPassed.ToString, AssemblyID, -1, -1, -1, BomHistoryActions.CouldNotIncludeA, BomHistoryTargets.Assembly)
        End If

        Return FilterPassed
    End Function
#End Region

#Region " Case 80774 Functions "
    ''' <summary>
    ''' Same pattern with quantities "1" through "8" rejected, leaving "9" as the only single-digit
    ''' answer that passes this rule.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case273(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim FilterPassed As Boolean = True
        Dim WindowInfo_WNAE273 As New WindowInfo_WNAE273(SourceWindow)

        If (WindowInfo_WNAE273.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse _
            WindowInfo_WNAE273.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse _
            WindowInfo_WNAE273.QV2_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" OrElse _
            WindowInfo_WNAE273.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
            FilterPassed = False
            AddHistoryLogEntryFilterRule(80774, FilterPassed.ToString, AssemblyID, -1, -1, -1, BomHistoryActions.CouldNotIncludeA, BomHistoryTargets.Assembly)
        End If

        If (WindowInfo_WNAE273.QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse _
            WindowInfo_WNAE273.QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse _
            WindowInfo_WNAE273.QV3_DoorPanel_GlassQuantityAnswer = "3" OrElse _
            WindowInfo_WNAE273.QV3_DoorPanel_GlassQuantityAnswer = "4" OrElse _
            WindowInfo_WNAE273.QV3_DoorPanel_GlassQuantityAnswer = "5" OrElse _
            WindowInfo_WNAE273.QV3_DoorPanel_GlassQuantityAnswer = "6" OrElse _
            WindowInfo_WNAE273.QV3_DoorPanel_GlassQuantityAnswer = "7" OrElse _
            WindowInfo_WNAE273.QV3_DoorPanel_GlassQuantityAnswer = "8") Then
            FilterPassed = False
            AddHistoryLogEntryFilterRule(80790, FilterPassed.ToString, AssemblyID, -1, -1, -1, BomHistoryActions.CouldNotIncludeA, BomHistoryTargets.Assembly)
        End If

        If (WindowInfo_WNAE273.QV5_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso _
            WindowInfo_WNAE273.QV5_UnitType_UnitTypeAnswer <> "Slab Only" AndAlso _
            WindowInfo_WNAE273.QV5_UnitType_UnitTypeAnswer <> "Glass Only") Then
            FilterPassed = False
            ' Same allow-list as the other cases, logged under this case's own unit type rule
            ' number.
            AddHistoryLogEntryFilterRule(81239, FilterPassed.ToString, AssemblyID, -1, -1, -1, BomHistoryActions.CouldNotIncludeA, BomHistoryTargets.Assembly)
        End If

        Return FilterPassed
    End Function
#End Region

#Region " Case 80763 Functions "
    ''' <summary>
    ''' Uses the same rules and the same rejected quantity range as Case272, but reads them through
    ''' its own wrapper and logs different rule numbers.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case262(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim FilterPassed As Boolean = True
        Dim WindowInfo_WNAE262 As New WindowInfo_WNAE262(SourceWindow)

        If (WindowInfo_WNAE262.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse _
            WindowInfo_WNAE262.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse _
            WindowInfo_WNAE262.QV2_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" OrElse _
            WindowInfo_WNAE262.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
            FilterPassed = False
            AddHistoryLogEntryFilterRule(80763, FilterPassed.ToString, AssemblyID, -1, -1, -1, BomHistoryActions.CouldNotIncludeA, BomHistoryTargets.Assembly)
        End If

        ' Matches Case272's range: "7" fails and "8" passes.
        If (WindowInfo_WNAE262.QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse _
            WindowInfo_WNAE262.QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse _
            WindowInfo_WNAE262.QV3_DoorPanel_GlassQuantityAnswer = "3" OrElse _
            WindowInfo_WNAE262.QV3_DoorPanel_GlassQuantityAnswer = "4" OrElse _
            WindowInfo_WNAE262.QV3_DoorPanel_GlassQuantityAnswer = "5" OrElse _
            WindowInfo_WNAE262.QV3_DoorPanel_GlassQuantityAnswer = "6" OrElse _
            WindowInfo_WNAE262.QV3_DoorPanel_GlassQuantityAnswer = "7") Then
            FilterPassed = False
            AddHistoryLogEntryFilterRule(80784, FilterPassed.ToString, AssemblyID, -1, -1, -1, BomHistoryActions.CouldNotIncludeA, BomHistoryTargets.Assembly)
        End If

        If (WindowInfo_WNAE262.QV5_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso _
            WindowInfo_WNAE262.QV5_UnitType_UnitTypeAnswer <> "Slab Only" AndAlso _
            WindowInfo_WNAE262.QV5_UnitType_UnitTypeAnswer <> "Glass Only") Then
            FilterPassed = False
            AddHistoryLogEntryFilterRule(81220, FilterPassed.ToString, AssemblyID, -1, -1, -1, BomHistoryActions.CouldNotIncludeA, BomHistoryTargets.Assembly)
        End If

        Return FilterPassed
    End Function
#End Region

#Region " Case 80764 Functions "
    ''' <summary>
    ''' Mirrors Case273: quantities "1" through "8" fail, with its own wrapper type and rule
    ''' numbers.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case263(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim FilterPassed As Boolean = True
        Dim WindowInfo_WNAE263 As New WindowInfo_WNAE263(SourceWindow)

        If (WindowInfo_WNAE263.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse _
            WindowInfo_WNAE263.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse _
            WindowInfo_WNAE263.QV2_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" OrElse _
            WindowInfo_WNAE263.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
            FilterPassed = False
            AddHistoryLogEntryFilterRule(80764, FilterPassed.ToString, AssemblyID, -1, -1, -1, BomHistoryActions.CouldNotIncludeA, BomHistoryTargets.Assembly)
        End If

        ' "8" is the last rejected string here, so a window answering "9" passes this rule.
        If (WindowInfo_WNAE263.QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse _
            WindowInfo_WNAE263.QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse _
            WindowInfo_WNAE263.QV3_DoorPanel_GlassQuantityAnswer = "3" OrElse _
            WindowInfo_WNAE263.QV3_DoorPanel_GlassQuantityAnswer = "4" OrElse _
            WindowInfo_WNAE263.QV3_DoorPanel_GlassQuantityAnswer = "5" OrElse _
            WindowInfo_WNAE263.QV3_DoorPanel_GlassQuantityAnswer = "6" OrElse _
            WindowInfo_WNAE263.QV3_DoorPanel_GlassQuantityAnswer = "7" OrElse _
            WindowInfo_WNAE263.QV3_DoorPanel_GlassQuantityAnswer = "8") Then
            FilterPassed = False
            AddHistoryLogEntryFilterRule(80788, FilterPassed.ToString, AssemblyID, -1, -1, -1, BomHistoryActions.CouldNotIncludeA, BomHistoryTargets.Assembly)
        End If

        If (WindowInfo_WNAE263.QV5_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso _
            WindowInfo_WNAE263.QV5_UnitType_UnitTypeAnswer <> "Slab Only" AndAlso _
            WindowInfo_WNAE263.QV5_UnitType_UnitTypeAnswer <> "Glass Only") Then
            FilterPassed = False
            AddHistoryLogEntryFilterRule(81221, FilterPassed.ToString, AssemblyID, -1, -1, -1, BomHistoryActions.CouldNotIncludeA, BomHistoryTargets.Assembly)
        End If

        Return FilterPassed
    End Function
#End Region

#Region " Case 80765 Functions "
    ''' <summary>
    ''' Has the widest quantity rule in this file: every single-digit answer "1" through "9" fails.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case269(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim FilterPassed As Boolean = True
        Dim WindowInfo_WNAE269 As New WindowInfo_WNAE269(SourceWindow)

        If (WindowInfo_WNAE269.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse _
            WindowInfo_WNAE269.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse _
            WindowInfo_WNAE269.QV2_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" OrElse _
            WindowInfo_WNAE269.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
            FilterPassed = False
            AddHistoryLogEntryFilterRule(80765, FilterPassed.ToString, AssemblyID, -1, -1, -1, BomHistoryActions.CouldNotIncludeA, BomHistoryTargets.Assembly)
        End If

        ' With all nine digits listed, a quantity answer passes here only if it is not a single
        ' nonzero digit string. For example, "0", "10" or an empty answer passes.
        If (WindowInfo_WNAE269.QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse _
            WindowInfo_WNAE269.QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse _
            WindowInfo_WNAE269.QV3_DoorPanel_GlassQuantityAnswer = "3" OrElse _
            WindowInfo_WNAE269.QV3_DoorPanel_GlassQuantityAnswer = "4" OrElse _
            WindowInfo_WNAE269.QV3_DoorPanel_GlassQuantityAnswer = "5" OrElse _
            WindowInfo_WNAE269.QV3_DoorPanel_GlassQuantityAnswer = "6" OrElse _
            WindowInfo_WNAE269.QV3_DoorPanel_GlassQuantityAnswer = "7" OrElse _
            WindowInfo_WNAE269.QV3_DoorPanel_GlassQuantityAnswer = "8" OrElse _
            WindowInfo_WNAE269.QV3_DoorPanel_GlassQuantityAnswer = "9") Then
            FilterPassed = False
            AddHistoryLogEntryFilterRule(80793, FilterPassed.ToString, AssemblyID, -1, -1, -1, BomHistoryActions.CouldNotIncludeA, BomHistoryTargets.Assembly)
        End If

        ' A window that fails all three rules here logs three entries, under the glass family,
        ' quantity and unit type rule numbers in that order.
        If (WindowInfo_WNAE269.QV5_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso _
            WindowInfo_WNAE269.QV5_UnitType_UnitTypeAnswer <> "Slab Only" AndAlso _
            WindowInfo_WNAE269.QV5_UnitType_UnitTypeAnswer <> "Glass Only") Then
            FilterPassed = False
            AddHistoryLogEntryFilterRule(81222, FilterPassed.ToString, AssemblyID, -1, -1, -1, BomHistoryActions.CouldNotIncludeA, BomHistoryTargets.Assembly)
        End If

        ' Same return rule as the other cases: True only if none of the three rules above failed.
        Return FilterPassed
    End Function
#End Region

End Class
