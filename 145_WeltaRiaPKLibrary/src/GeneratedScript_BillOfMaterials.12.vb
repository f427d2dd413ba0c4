' Decides, for twelve assembly cases, whether an assembly survives filtering by reading the
' answers exposed by a per-case WindowInfo wrapper built around the source window. Each function
' starts with the assembly kept, then runs independent answer checks, usually one on the door
' glass family and one on the glass quantity (Case231 has only the family check). Any matching
' check sets the result to False and records a filter-rule history entry with that rule's number
' and the assembly ID. The checks are separate If blocks rather than ElseIf, so an assembly that
' fails both gets two history entries, one per rule. In Cases 315, 306 and 288 the quantity answer
' is read from QV2 and the family answer from QV3; the other cases read them the other way round.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


#Region "AnswerValueStructure"
#End Region
#Region "Begin CSAssemblyFiltering"
    ''' <summary>
    ''' Case356 rejects when the glass family answer is one of the three listed values, or when the
    ''' quantity answer is "1" through "5". For example, quantity "3" matches the second check, so
    ''' it returns False and logs rule 80994. Quantity "6", with a family answer outside the list,
    ''' returns True with no log entry.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case356(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        ' Starts as True so that only a matching rule can exclude the assembly; with no match the
        ' function returns True.
        Dim Filter_State As Boolean = True
        ' The wrapper is created once per call, and every answer read in the With block goes
        ' through this one instance.
        With New WindowInfo_WNAE356(SourceWindow)
            ' The test is plain string equality against the listed values. Any other family
            ' answer, including an empty string, passes this check.
            If (.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" _
OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" _
OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
                'Add appropriate history log.
                Filter_State = False
                ' CStr(False) writes "False" into the entry. The entry is written only when the
                ' rule rejects, so kept assemblies leave no trace here. The three -1 arguments
                ' fill the remaining ID parameters.
                AddHistoryLogEntryFilterRule(80859, CStr(Filter_State), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)

            End If
            ' This is a separate If, not ElseIf, so it runs even after the family check has
            ' rejected. A single call can therefore log both 80859 and 80994.
            If (.QV3_DoorPanel_GlassQuantityAnswer = "1" _
OrElse .QV3_DoorPanel_GlassQuantityAnswer = "2" _
OrElse .QV3_DoorPanel_GlassQuantityAnswer = "3" _
OrElse .QV3_DoorPanel_GlassQuantityAnswer = "4" _
OrElse .QV3_DoorPanel_GlassQuantityAnswer = "5") Then
                'Add appropriate history log.
                Filter_State = False
                AddHistoryLogEntryFilterRule(80994, CStr(Filter_State), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)

            End If
        End With
        ' Returns False if either check matched, and True otherwise.
        Return Filter_State
    End Function
    ''' <summary>
    ''' Case353 has the same family rule but a narrower quantity rule: only "1" and "2" reject.
    ''' Quantity "3" passes.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case353(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim Filter_State As Boolean = True
        With New WindowInfo_WNAE353(SourceWindow)
            If (.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" _
OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" _
OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
                'Add appropriate history log.
                Filter_State = False
                ' Logs rule 80862 when the family answer rejects the assembly.
                AddHistoryLogEntryFilterRule(80862, CStr(Filter_State), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)

            End If
            ' Runs whatever the family check decided. "1" or "2" logs 81002 and forces False.
            If (.QV3_DoorPanel_GlassQuantityAnswer = "1" _
OrElse .QV3_DoorPanel_GlassQuantityAnswer = "2") Then
                'Add appropriate history log.
                Filter_State = False
                AddHistoryLogEntryFilterRule(81002, CStr(Filter_State), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)

            End If
        End With
        Return Filter_State
    End Function
    ''' <summary>
    ''' Case355 rejects for the three family values or for a quantity of "1" through "4". Quantity
    ''' "5" passes the quantity rule.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case355(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim Filter_State As Boolean = True
        With New WindowInfo_WNAE355(SourceWindow)
            If (.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" _
OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" _
OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
                'Add appropriate history log.
                Filter_State = False
                ' Logs rule 80860, and the result is already False.
                AddHistoryLogEntryFilterRule(80860, CStr(Filter_State), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)

            End If
            ' Four listed quantities. A match logs 80978, even if 80860 was logged just before.
            If (.QV3_DoorPanel_GlassQuantityAnswer = "1" _
OrElse .QV3_DoorPanel_GlassQuantityAnswer = "2" _
OrElse .QV3_DoorPanel_GlassQuantityAnswer = "3" _
OrElse .QV3_DoorPanel_GlassQuantityAnswer = "4") Then
                'Add appropriate history log.
                Filter_State = False
                AddHistoryLogEntryFilterRule(80978, CStr(Filter_State), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)

            End If
        End With
        Return Filter_State
    End Function
    ''' <summary>
    ''' Case354 rejects for the three family values or for a quantity of "1" through "3". "4" and
    ''' above pass.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case354(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim Filter_State As Boolean = True
        With New WindowInfo_WNAE354(SourceWindow)
            If (.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" _
OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" _
OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
                'Add appropriate history log.
                Filter_State = False
                ' Logs rule 80861 with the assembly ID.
                AddHistoryLogEntryFilterRule(80861, CStr(Filter_State), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)

            End If
            ' Independent second rule. A quantity of "1", "2" or "3" logs 81011.
            If (.QV3_DoorPanel_GlassQuantityAnswer = "1" _
OrElse .QV3_DoorPanel_GlassQuantityAnswer = "2" _
OrElse .QV3_DoorPanel_GlassQuantityAnswer = "3") Then
                'Add appropriate history log.
                Filter_State = False
                AddHistoryLogEntryFilterRule(81011, CStr(Filter_State), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)

            End If
        End With
        Return Filter_State
    End Function
    ''' <summary>
    ''' Case352 has the narrowest quantity rule of the cases that have one: only "1" rejects.
    ''' Quantity "2" with an unlisted family returns True.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case352(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim Filter_State As Boolean = True
        With New WindowInfo_WNAE352(SourceWindow)
            If (.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" _
OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" _
OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
                'Add appropriate history log.
                Filter_State = False
                ' Logs rule 80863 when the family answer matches.
                AddHistoryLogEntryFilterRule(80863, CStr(Filter_State), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)

            End If
            ' A single exact comparison, so "2" or any other value passes this rule.
            If (.QV3_DoorPanel_GlassQuantityAnswer = "1") Then
                'Add appropriate history log.
                Filter_State = False
                AddHistoryLogEntryFilterRule(81018, CStr(Filter_State), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)

            End If
        End With
        Return Filter_State
    End Function
    ''' <summary>
    ''' Case231 checks only the glass family. The quantity answer is never read, so it cannot affect
    ''' the result.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case231(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim Filter_State As Boolean = True
        With New WindowInfo_WNAE231(SourceWindow)
            If (.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" _
OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" _
OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
                'Add appropriate history log.
                Filter_State = False
                ' The only rule here. Logging 80864 is the sole way this function returns False.
                AddHistoryLogEntryFilterRule(80864, CStr(Filter_State), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)

            End If
        End With
        ' With one rule, True means the family answer was none of the three listed values.
        Return Filter_State
    End Function
    ''' <summary>
    ''' Case315 reverses the property order: quantity comes from QV2 and family from QV3. Quantities
    ''' "1" through "9" reject. A value such as "10" is not in the list, so it passes, because the
    ''' match is on exact strings, not on a numeric range.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case315(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim Filter_State As Boolean = True
        With New WindowInfo_WNAE315(SourceWindow)
            If (.QV2_DoorPanel_GlassQuantityAnswer = "1" _
OrElse .QV2_DoorPanel_GlassQuantityAnswer = "2" _
OrElse .QV2_DoorPanel_GlassQuantityAnswer = "3" _
OrElse .QV2_DoorPanel_GlassQuantityAnswer = "4" _
OrElse .QV2_DoorPanel_GlassQuantityAnswer = "5" _
OrElse .QV2_DoorPanel_GlassQuantityAnswer = "6" _
OrElse .QV2_DoorPanel_GlassQuantityAnswer = "7" _
OrElse .QV2_DoorPanel_GlassQuantityAnswer = "8" _
OrElse .QV2_DoorPanel_GlassQuantityAnswer = "9") Then
                'Add appropriate history log.
                Filter_State = False
                ' Logs rule 80852 for a rejecting quantity.
                AddHistoryLogEntryFilterRule(80852, CStr(Filter_State), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)

            End If
            ' The family rule still runs after a quantity rejection, so a quantity of "2" with "No
            ' Glass" logs both 80852 and 80905.
            If (.QV3_DoorPanel_DoorGlassFamilyAnswer = "No Glass" _
OrElse .QV3_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" _
OrElse .QV3_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
                'Add appropriate history log.
                Filter_State = False
                ' Logs rule 80905. The result is False whether or not the quantity rule also
                ' matched.
                AddHistoryLogEntryFilterRule(80905, CStr(Filter_State), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)

            End If
        End With
        ' Returns True only when the quantity is outside "1" through "9" and the family is not one
        ' of the three listed values.
        Return Filter_State
    End Function
    ''' <summary>
    ''' Case306 follows the Case315 layout: quantity from QV2 with "1" through "9" rejecting, then
    ''' family from QV3. Only the rule numbers differ.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case306(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim Filter_State As Boolean = True
        With New WindowInfo_WNAE306(SourceWindow)
            If (.QV2_DoorPanel_GlassQuantityAnswer = "1" _
OrElse .QV2_DoorPanel_GlassQuantityAnswer = "2" _
OrElse .QV2_DoorPanel_GlassQuantityAnswer = "3" _
OrElse .QV2_DoorPanel_GlassQuantityAnswer = "4" _
OrElse .QV2_DoorPanel_GlassQuantityAnswer = "5" _
OrElse .QV2_DoorPanel_GlassQuantityAnswer = "6" _
OrElse .QV2_DoorPanel_GlassQuantityAnswer = "7" _
OrElse .QV2_DoorPanel_GlassQuantityAnswer = "8" _
OrElse .QV2_DoorPanel_GlassQuantityAnswer = "9") Then
                'Add appropriate history log.
                Filter_State = False
                ' Logs rule 80853 for a matching quantity.
                AddHistoryLogEntryFilterRule(80853, CStr(Filter_State), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)

            End If
            ' Evaluated even when the quantity rule has already set False.
            If (.QV3_DoorPanel_DoorGlassFamilyAnswer = "No Glass" _
OrElse .QV3_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" _
OrElse .QV3_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
                'Add appropriate history log.
                Filter_State = False
                ' Logs rule 80915 when the QV3 family answer matches.
                AddHistoryLogEntryFilterRule(80915, CStr(Filter_State), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)

            End If
        End With
        Return Filter_State
    End Function
    ''' <summary>
    ''' Case288 has the same layout and value lists as Cases 315 and 306, with rule numbers 80854
    ''' and 80925.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case288(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim Filter_State As Boolean = True
        With New WindowInfo_WNAE288(SourceWindow)
            If (.QV2_DoorPanel_GlassQuantityAnswer = "1" _
OrElse .QV2_DoorPanel_GlassQuantityAnswer = "2" _
OrElse .QV2_DoorPanel_GlassQuantityAnswer = "3" _
OrElse .QV2_DoorPanel_GlassQuantityAnswer = "4" _
OrElse .QV2_DoorPanel_GlassQuantityAnswer = "5" _
OrElse .QV2_DoorPanel_GlassQuantityAnswer = "6" _
OrElse .QV2_DoorPanel_GlassQuantityAnswer = "7" _
OrElse .QV2_DoorPanel_GlassQuantityAnswer = "8" _
OrElse .QV2_DoorPanel_GlassQuantityAnswer = "9") Then
                'Add appropriate history log.
                Filter_State = False
                ' Logs rule 80854 for a quantity from "1" to "9".
                AddHistoryLogEntryFilterRule(80854, CStr(Filter_State), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)

            End If
            ' The family rule runs regardless of the quantity result.
            If (.QV3_DoorPanel_DoorGlassFamilyAnswer = "No Glass" _
OrElse .QV3_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" _
OrElse .QV3_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
                'Add appropriate history log.
                Filter_State = False
                ' Logs rule 80925. Either rule alone is enough to return False.
                AddHistoryLogEntryFilterRule(80925, CStr(Filter_State), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)

            End If
        End With
        Return Filter_State
    End Function
    ''' <summary>
    ''' Case359 rejects for the three family values or for a quantity of "1" through "8". Quantity
    ''' "9" passes the quantity rule.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case359(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim Filter_State As Boolean = True
        With New WindowInfo_WNAE359(SourceWindow)
            If (.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" _
OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" _
OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
                'Add appropriate history log.
                Filter_State = False
                ' Logs rule 80856 when the family answer matches.
                AddHistoryLogEntryFilterRule(80856, CStr(Filter_State), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)

            End If
            ' Eight listed quantities. A match logs 80979 in addition to any family entry.
            If (.QV3_DoorPanel_GlassQuantityAnswer = "1" _
OrElse .QV3_DoorPanel_GlassQuantityAnswer = "2" _
OrElse .QV3_DoorPanel_GlassQuantityAnswer = "3" _
OrElse .QV3_DoorPanel_GlassQuantityAnswer = "4" _
OrElse .QV3_DoorPanel_GlassQuantityAnswer = "5" _
OrElse .QV3_DoorPanel_GlassQuantityAnswer = "6" _
OrElse .QV3_DoorPanel_GlassQuantityAnswer = "7" _
OrElse .QV3_DoorPanel_GlassQuantityAnswer = "8") Then
                'Add appropriate history log.
                Filter_State = False
                AddHistoryLogEntryFilterRule(80979, CStr(Filter_State), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)

            End If
        End With
        Return Filter_State
    End Function
    ''' <summary>
    ''' Case358 rejects for the three family values or for a quantity of "1" through "7". "8"
    ''' passes.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case358(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim Filter_State As Boolean = True
        With New WindowInfo_WNAE358(SourceWindow)
            If (.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" _
OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" _
OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
                'Add appropriate history log.
                Filter_State = False
                ' Logs rule 80857 when the family answer matches.
                AddHistoryLogEntryFilterRule(80857, CStr(Filter_State), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)

            End If
            ' Seven listed quantities. For example, "7" rejects and logs 80983, while "8" leaves
            ' the result unchanged.
            If (.QV3_DoorPanel_GlassQuantityAnswer = "1" _
OrElse .QV3_DoorPanel_GlassQuantityAnswer = "2" _
OrElse .QV3_DoorPanel_GlassQuantityAnswer = "3" _
OrElse .QV3_DoorPanel_GlassQuantityAnswer = "4" _
OrElse .QV3_DoorPanel_GlassQuantityAnswer = "5" _
OrElse .QV3_DoorPanel_GlassQuantityAnswer = "6" _
OrElse .QV3_DoorPanel_GlassQuantityAnswer = "7") Then
                'Add appropriate history log.
                Filter_State = False
                AddHistoryLogEntryFilterRule(80983, CStr(Filter_State), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)

            End If
        End With
        Return Filter_State
    End Function
    ''' <summary>
    ''' Case357 rejects for the three family values or for a quantity of "1" through "6". "7" passes
    ''' the quantity rule.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case357(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim Filter_State As Boolean = True
        With New WindowInfo_WNAE357(SourceWindow)
            If (.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" _
OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" _
OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") Then
                'Add appropriate history log.
                Filter_State = False
                ' Logs rule 80858 when the family answer matches.
                AddHistoryLogEntryFilterRule(80858, CStr(Filter_State), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)

            End If
            ' Six listed quantities. A match logs 80990 and sets False, independently of the
            ' family check.
            If (.QV3_DoorPanel_GlassQuantityAnswer = "1" _
OrElse .QV3_DoorPanel_GlassQuantityAnswer = "2" _
OrElse .QV3_DoorPanel_GlassQuantityAnswer = "3" _
OrElse .QV3_DoorPanel_GlassQuantityAnswer = "4" _
OrElse .QV3_DoorPanel_GlassQuantityAnswer = "5" _
OrElse .QV3_DoorPanel_GlassQuantityAnswer = "6") Then
                'Add appropriate history log.
                Filter_State = False
                AddHistoryLogEntryFilterRule(80990, CStr(Filter_State), AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)

            End If
        End With
        ' Returns False if either rule matched, and True when neither did.
        Return Filter_State
    End Function
#End Region
End Class
