' Decides, for one window, whether an assembly stays in the bill of materials, using the
' door-panel answers exposed by a per-case WindowInfo_WNAE wrapper built over the source window.
' Each method starts from True. It returns False when the glass family answer is "No Glass", "Bore
' No Glass" or "Unanswered", and in most methods also when the glass quantity answer is one of a
' fixed set of digit strings. Every rejection writes one history entry through the inherited
' AddHistoryLogEntryFilterRule, tagged with its own rule number. The methods share no state, and
' within each method the family check always runs before the quantity check, which fixes the order
' of the log entries.
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Case300 rejects on a no-glass family or a quantity of "1", "2" or "3". For example, family
    ''' "No Glass" with quantity "2" returns False and logs rule 80921 and then rule 81005. A family
    ''' outside the three values with quantity "4" returns True and logs nothing.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case300(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

        Dim Window As AWindow
        ' The result starts as True, so answers that match no rule keep the assembly. The code
        ' only ever moves it from True to False, never back, so one matching rule decides the
        ' outcome.
        Dim defaultReturn As Boolean = True

        ' Window is only another reference to SourceWindow. The wrapper below is built from it,
        ' and nothing else reads it.
        Window = SourceWindow
        ' A new wrapper is built on every call and used only inside this With block. Its answer
        ' properties are read fresh on each evaluation, nothing is kept between calls, and the
        ' wrapper type is chosen to match the case number.
        With New WindowInfo_WNAE300(Window)

            ' The two checks are separate If blocks, not ElseIf, so a window can fail both, and
            ' then two history entries are written. A Nothing answer matches none of the three
            ' strings, so it does not trigger this rule.
            If .QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered" Then
                defaultReturn = False
                ' defaultReturn has already been set to False here, so the entry records the
                ' rejected result. The three -1 arguments are passed unchanged, and the log
                ' targets the assembly with the FilterRule action.
                AddHistoryLogEntryFilterRule(80921, defaultReturn, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If

            ' Matching compares whole strings. "10", "0" or " 1" match none of the listed digits,
            ' so such quantities leave the result unchanged.
            If .QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "3" Then
                defaultReturn = False
                AddHistoryLogEntryFilterRule(81005, defaultReturn, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If

        End With

        ' The method returns False if either rule matched and True otherwise. The log entries have
        ' already been written by this point.
        Return defaultReturn

    End Function

    ''' <summary>
    ''' Case298 has the same no-glass rule, logged as 80922. Its quantity rule covers only "1" and
    ''' "2" (rule 80996), so quantity "3" keeps the assembly, whereas Case300 rejects it.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case298(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

        Dim Window As AWindow
        Dim defaultReturn As Boolean = True

        Window = SourceWindow
        With New WindowInfo_WNAE298(Window)

            If .QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered" Then
                defaultReturn = False
                AddHistoryLogEntryFilterRule(80922, defaultReturn, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If

            ' This set is narrower than Case300's. A family that passes with quantity "2" returns
            ' False and writes a single entry, 80996.
            If .QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "2" Then
                defaultReturn = False
                AddHistoryLogEntryFilterRule(80996, defaultReturn, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If

        End With

        Return defaultReturn

    End Function

    ''' <summary>
    ''' Case299 logs the no-glass rule as 80923 and rejects only quantity "1" (rule 81012).
    ''' Quantities "2" and above keep the assembly unless the family rule fires.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case299(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

        Dim Window As AWindow
        Dim defaultReturn As Boolean = True

        Window = SourceWindow
        With New WindowInfo_WNAE299(Window)

            If .QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered" Then
                defaultReturn = False
                AddHistoryLogEntryFilterRule(80923, defaultReturn, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If

            ' Only the exact string "1" is excluded here, the narrowest quantity rule among the
            ' methods.
            If .QV3_DoorPanel_GlassQuantityAnswer = "1" Then
                defaultReturn = False
                AddHistoryLogEntryFilterRule(81012, defaultReturn, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If

        End With

        Return defaultReturn

    End Function

    ''' <summary>
    ''' Case225 has only the no-glass family rule (80924). The quantity answer is never read, so the
    ''' result depends on the family answer alone.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case225(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

        Dim Window As AWindow
        Dim defaultReturn As Boolean = True

        Window = SourceWindow
        With New WindowInfo_WNAE225(Window)

            If .QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered" Then
                defaultReturn = False
                ' This is the only place the method can write a history entry, so a rejected
                ' Case225 assembly always has exactly one entry.
                AddHistoryLogEntryFilterRule(80924, defaultReturn, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If

        End With

        Return defaultReturn

    End Function

    ''' <summary>
    ''' Case308 uses the same two checks as Case298: no-glass family logged as 80912, and quantity
    ''' "1" or "2" logged as 80997.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case308(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

        Dim Window As AWindow
        Dim defaultReturn As Boolean = True

        Window = SourceWindow
        With New WindowInfo_WNAE308(Window)

            If .QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered" Then
                defaultReturn = False
                AddHistoryLogEntryFilterRule(80912, defaultReturn, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If

            ' Family "Unanswered" with quantity "1" returns False with two entries, 80912 followed
            ' by 80997.
            If .QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "2" Then
                defaultReturn = False
                AddHistoryLogEntryFilterRule(80997, defaultReturn, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If

        End With

        Return defaultReturn

    End Function

    ''' <summary>
    ''' Case307 logs the no-glass rule as 80913 and, like Case299, rejects only quantity "1" (rule
    ''' 81013).
    ''' </summary>
    Private Function CSAssemblyFiltering_Case307(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

        Dim Window As AWindow
        Dim defaultReturn As Boolean = True

        Window = SourceWindow
        With New WindowInfo_WNAE307(Window)

            If .QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered" Then
                defaultReturn = False
                AddHistoryLogEntryFilterRule(80913, defaultReturn, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If

            If .QV3_DoorPanel_GlassQuantityAnswer = "1" Then
                defaultReturn = False
                AddHistoryLogEntryFilterRule(81013, defaultReturn, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If

        End With

        Return defaultReturn

    End Function

    ''' <summary>
    ''' Case226, like Case225, checks only the glass family and logs a rejection as 80914. Every
    ''' quantity answer passes.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case226(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

        Dim Window As AWindow
        Dim defaultReturn As Boolean = True

        Window = SourceWindow
        With New WindowInfo_WNAE226(Window)

            If .QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered" Then
                defaultReturn = False
                AddHistoryLogEntryFilterRule(80914, defaultReturn, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If

        End With

        Return defaultReturn

    End Function

    ''' <summary>
    ''' Case305 logs the no-glass rule as 80916 and rejects any quantity from "1" through "8" (rule
    ''' 80956). Only answers outside those eight strings, such as "9" or an empty string, can keep
    ''' the assembly.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case305(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

        Dim Window As AWindow
        Dim defaultReturn As Boolean = True

        Window = SourceWindow
        With New WindowInfo_WNAE305(Window)

            If .QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered" Then
                defaultReturn = False
                AddHistoryLogEntryFilterRule(80916, defaultReturn, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If

            ' The eight OrElse comparisons stop at the first match. Because every branch leads to
            ' the same result, their order affects only how many comparisons run.
            If .QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "3" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "4" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "5" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "6" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "7" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "8" Then
                defaultReturn = False
                AddHistoryLogEntryFilterRule(80956, defaultReturn, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If

        End With

        Return defaultReturn

    End Function

    ''' <summary>
    ''' Case304 logs the no-glass rule as 80917 and rejects quantities "1" through "7" (rule 80960).
    ''' Quantity "8" passes here but is rejected by Case305.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case304(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

        Dim Window As AWindow
        Dim defaultReturn As Boolean = True

        Window = SourceWindow
        With New WindowInfo_WNAE304(Window)

            If .QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered" Then
                defaultReturn = False
                AddHistoryLogEntryFilterRule(80917, defaultReturn, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If

            ' With family "Bore No Glass" and quantity "5", both blocks fire: False is returned
            ' and rules 80917 and 80960 are logged, in that order.
            If .QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "3" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "4" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "5" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "6" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "7" Then
                defaultReturn = False
                AddHistoryLogEntryFilterRule(80960, defaultReturn, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If

        End With

        Return defaultReturn

    End Function

    ''' <summary>
    ''' Case303 logs the no-glass rule as 80918 and rejects quantities "1" through "6" (rule 80964).
    ''' "7" and "8" pass.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case303(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

        Dim Window As AWindow
        Dim defaultReturn As Boolean = True

        Window = SourceWindow
        With New WindowInfo_WNAE303(Window)

            If .QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered" Then
                defaultReturn = False
                AddHistoryLogEntryFilterRule(80918, defaultReturn, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If

            If .QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "3" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "4" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "5" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "6" Then
                defaultReturn = False
                AddHistoryLogEntryFilterRule(80964, defaultReturn, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If

        End With

        Return defaultReturn

    End Function

    ''' <summary>
    ''' Case314 repeats Case305's rules with different log numbers: no-glass is 80906, and quantity
    ''' "1" through "8" is 80957.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case314(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

        Dim Window As AWindow
        Dim defaultReturn As Boolean = True

        Window = SourceWindow
        With New WindowInfo_WNAE314(Window)

            If .QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered" Then
                defaultReturn = False
                AddHistoryLogEntryFilterRule(80906, defaultReturn, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If

            If .QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "3" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "4" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "5" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "6" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "7" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "8" Then
                defaultReturn = False
                AddHistoryLogEntryFilterRule(80957, defaultReturn, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If

        End With

        Return defaultReturn

    End Function

    ''' <summary>
    ''' Case313 mirrors Case304: no-glass is logged as 80907, and quantities "1" through "7" are
    ''' rejected as 80961.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case313(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

        Dim Window As AWindow
        Dim defaultReturn As Boolean = True

        Window = SourceWindow
        With New WindowInfo_WNAE313(Window)

            If .QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered" Then
                defaultReturn = False
                AddHistoryLogEntryFilterRule(80907, defaultReturn, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If

            If .QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "3" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "4" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "5" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "6" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "7" Then
                defaultReturn = False
                AddHistoryLogEntryFilterRule(80961, defaultReturn, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If

        End With

        Return defaultReturn

    End Function

    ''' <summary>
    ''' Case312 mirrors Case303: no-glass is logged as 80908, and quantities "1" through "6" are
    ''' rejected as 80965. A passing family with quantity "6" returns False after one entry, while
    ''' "7" returns True.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case312(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer) As Boolean

        Dim Window As AWindow
        Dim defaultReturn As Boolean = True

        Window = SourceWindow
        With New WindowInfo_WNAE312(Window)

            If .QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" OrElse .QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered" Then
                defaultReturn = False
                AddHistoryLogEntryFilterRule(80908, defaultReturn, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If

            If .QV3_DoorPanel_GlassQuantityAnswer = "1" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "2" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "3" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "4" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "5" OrElse .QV3_DoorPanel_GlassQuantityAnswer = "6" Then
                defaultReturn = False
                AddHistoryLogEntryFilterRule(80965, defaultReturn, AssemblyID, -1, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.FilterRule, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
            End If

        End With

        ' If neither block matched, this returns the initial True and no history entry was written
        ' during the call.
        Return defaultReturn

    End Function

End Class
