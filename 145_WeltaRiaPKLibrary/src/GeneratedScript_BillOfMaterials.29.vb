' Decides, for several window configurations, whether a bill-of-materials assembly stays included:
' each case function returns True to keep the assembly and False to exclude it. Each case builds a
' typed view of the source window's answers, then runs three rule steps in order. Every step that
' fails sets the result to False and writes a filter-rule history entry with its own rule number,
' so one call can log several entries. The third step hands the running result to a paired
' sub-rule function, which can only lower it to False. No step sets the result back to True once
' it is False.
Imports ZALDETIA.DataLayer
Imports ZALDETIA.BusinessLayer
Imports System.Reflection
Imports WeltaRia.Interface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Assembly Filtering Case Methods"

    ''' <summary>
    ''' Three checks run in sequence with no early exit. At least one of four custom conditions must
    ''' hold; the panel style must be one of the accepted XE or Dynastie styles for the product
    ''' type; and XE styles also need a prestige moulding answer. Example: a non-patio window with
    ''' slab "3-Panel XE Slab", custom condition C2 true and moulding "None" passes the first two
    ''' steps. The sub-rule then rejects it, so the function returns False with entry 73306 logged.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case139(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        ' Starts as keep. Each failing step below only ever assigns False, so the final value is
        ' the AND of all three steps.
        Dim rc As Boolean = True
        ' Wraps SourceWindow in the case-specific window view. That view exposes the question
        ' answers and the cached custom-condition flags used throughout this function, and it is
        ' passed on to the sub-rule.
        Dim winProps As New WindowInfo_WNAE139(SourceWindow)
        With winProps
            ' Custom conditions are evaluated lazily. CustomCondition is only called while the
            ' NotSet flag is up, and the result is stored on winProps so later reads use the
            ' stored value.
            If .CFNotSet_A11I596C1 Then
                .CF_A11I596C1 = CustomCondition("A11I596C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                ' Lowering the flag after storing marks the cached result as valid; without it the
                ' condition would be evaluated again on the next read.
                .CFNotSet_A11I596C1 = False
            End If
            ' The four conditions form an OR chain. noCustomMatch stays True only while every
            ' condition checked so far is False, and once one is True the rest are not evaluated.
            Dim noCustomMatch As Boolean = Not .CF_A11I596C1
            If noCustomMatch Then
                If .CFNotSet_A11I596C2 Then
                    .CF_A11I596C2 = CustomCondition("A11I596C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I596C2 = False
                End If
                noCustomMatch = Not .CF_A11I596C2
            End If
            ' C3 and C4 follow the same pattern. When C1 or C2 already matched, their
            ' CustomCondition calls are skipped and their flags and cached values are left as they
            ' were.
            If noCustomMatch Then
                If .CFNotSet_A11I596C3 Then
                    .CF_A11I596C3 = CustomCondition("A11I596C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I596C3 = False
                End If
                noCustomMatch = Not .CF_A11I596C3
            End If
            If noCustomMatch Then
                If .CFNotSet_A11I596C4 Then
                    .CF_A11I596C4 = CustomCondition("A11I596C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I596C4 = False
                End If
                noCustomMatch = Not .CF_A11I596C4
            End If
            ' noCustomMatch is still True here only when none of C1 to C4 held. The assembly is
            ' excluded and rule 57215 is logged, with the string form of rc (False) as the value
            ' and -1 for the three other numeric arguments.
            If noCustomMatch Then
                rc = False
                AddHistoryLogEntryFilterRule(57215, CStr(rc), AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
            End If

            ' Style gate chosen by product type: non-patio doors are judged by the steel slab
            ' answer and GeniusPatioDoor by the sidelite answer. The assembly is excluded when the
            ' relevant answer matches none of the listed styles. Example: a non-patio door with
            ' slab "1-Panel 36 XE" is not in the slab list and fails here, while the same answer
            ' in the sidelite field of a patio door passes. Comparisons are exact matches on the
            ' literal answer text.
            If (.iPType <> ProductTypes.GeniusPatioDoor AndAlso .QV2_DoorPanel_SteelSlabStyleAnswer <> "2-Panel 36 XE Slab" AndAlso .QV2_DoorPanel_SteelSlabStyleAnswer <> "2-Panel 48 XE Slab" AndAlso .QV2_DoorPanel_SteelSlabStyleAnswer <> "3-Panel XE Slab" AndAlso .QV2_DoorPanel_SteelSlabStyleAnswer <> "Dynastie Moulding Pattern") OrElse
               (.iPType = ProductTypes.GeniusPatioDoor AndAlso .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Dynastie Moulding Pattern" AndAlso .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "1-Panel 36 XE" AndAlso .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "1-Panel 48 XE" AndAlso .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "2-Panel 36 XE Slab" AndAlso .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "3-Panel XE Slab" AndAlso .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "2-Panel 48 XE Slab") Then
                rc = False
                AddHistoryLogEntryFilterRule(57236, CStr(rc), AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
            End If

            ' Unlike the step above, this test ignores product type and looks at both answers, so
            ' a slab XE answer sends even a patio door to the moulding sub-rule. "Dynastie
            ' Moulding Pattern" is absent here, so that style passes step two with no moulding
            ' check.
            If .QV4_SidelitePanel_SteelSideliteStyleAnswer = "1-Panel 48 XE" OrElse .QV4_SidelitePanel_SteelSideliteStyleAnswer = "2-Panel 48 XE Slab" OrElse .QV4_SidelitePanel_SteelSideliteStyleAnswer = "3-Panel XE Slab" OrElse .QV4_SidelitePanel_SteelSideliteStyleAnswer = "2-Panel 36 XE Slab" OrElse .QV4_SidelitePanel_SteelSideliteStyleAnswer = "1-Panel 36 XE" OrElse .QV2_DoorPanel_SteelSlabStyleAnswer = "2-Panel 36 XE Slab" OrElse .QV2_DoorPanel_SteelSlabStyleAnswer = "2-Panel 48 XE Slab" OrElse .QV2_DoorPanel_SteelSlabStyleAnswer = "3-Panel XE Slab" Then
                ' rc is passed by value, and the sub-rule returns it unchanged or False, so an
                ' exclusion from an earlier step is kept.
                rc = CSAssemblyFiltering_Case139_R73307(SourceWindow, AssemblyID, rc, winProps)
            End If
        End With

        ' False if any of the three steps rejected the assembly; the history log may hold one
        ' entry per failed step.
        Return rc
    End Function

    ''' <summary>
    ''' Sub-rule for XE styles that excludes the assembly when no real prestige moulding was chosen.
    ''' Both "None" and "Unanswered" count as no moulding, and any other answer leaves the incoming
    ''' rc as it was.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case139_R73307(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNAE139) As Boolean
        If winProps.QV5_DoorPanel_PrestigeMouldingStyleAnswer = "None" OrElse winProps.QV5_DoorPanel_PrestigeMouldingStyleAnswer = "Unanswered" Then
            rc = False
            ' Logged under 73306 whether or not rc was already False on entry.
            AddHistoryLogEntryFilterRule(73306, CStr(rc), AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
        End If
        Return rc
    End Function


    ''' <summary>
    ''' Same three-step structure as Case139, built on the WindowInfo_WNAE143 view and logging
    ''' 57216, 57237 and, through its sub-rule, 73308. Step three here reads the slab answer only. A
    ''' patio door with an XE sidelite but a non-XE slab answer therefore gets no moulding check.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case143(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As New WindowInfo_WNAE143(SourceWindow)
        With winProps
            If .CFNotSet_A11I596C1 Then
                .CF_A11I596C1 = CustomCondition("A11I596C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I596C1 = False
            End If
            Dim noCustomMatch As Boolean = Not .CF_A11I596C1
            If noCustomMatch Then
                If .CFNotSet_A11I596C2 Then
                    .CF_A11I596C2 = CustomCondition("A11I596C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I596C2 = False
                End If
                noCustomMatch = Not .CF_A11I596C2
            End If
            If noCustomMatch Then
                If .CFNotSet_A11I596C3 Then
                    .CF_A11I596C3 = CustomCondition("A11I596C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I596C3 = False
                End If
                noCustomMatch = Not .CF_A11I596C3
            End If
            If noCustomMatch Then
                If .CFNotSet_A11I596C4 Then
                    .CF_A11I596C4 = CustomCondition("A11I596C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I596C4 = False
                End If
                noCustomMatch = Not .CF_A11I596C4
            End If
            ' Rejects when none of the four custom conditions matched; numbered 57216 for this
            ' case.
            If noCustomMatch Then
                rc = False
                AddHistoryLogEntryFilterRule(57216, CStr(rc), AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
            End If

            ' Same accepted style lists as Case139 in a different order. The order does not change
            ' the result, since every term must differ for the gate to reject.
            If (.iPType <> ProductTypes.GeniusPatioDoor AndAlso .QV2_DoorPanel_SteelSlabStyleAnswer <> "Dynastie Moulding Pattern" AndAlso .QV2_DoorPanel_SteelSlabStyleAnswer <> "2-Panel 36 XE Slab" AndAlso .QV2_DoorPanel_SteelSlabStyleAnswer <> "2-Panel 48 XE Slab" AndAlso .QV2_DoorPanel_SteelSlabStyleAnswer <> "3-Panel XE Slab") OrElse
               (.iPType = ProductTypes.GeniusPatioDoor AndAlso .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Dynastie Moulding Pattern" AndAlso .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "1-Panel 36 XE" AndAlso .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "1-Panel 48 XE" AndAlso .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "2-Panel 36 XE Slab" AndAlso .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "3-Panel XE Slab" AndAlso .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "2-Panel 48 XE Slab") Then
                rc = False
                AddHistoryLogEntryFilterRule(57237, CStr(rc), AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
            End If

            ' Only the three XE slab answers route to the sub-rule; sidelite answers are not
            ' consulted here.
            If .QV2_DoorPanel_SteelSlabStyleAnswer = "2-Panel 48 XE Slab" OrElse .QV2_DoorPanel_SteelSlabStyleAnswer = "2-Panel 36 XE Slab" OrElse .QV2_DoorPanel_SteelSlabStyleAnswer = "3-Panel XE Slab" Then
                rc = CSAssemblyFiltering_Case143_R73317(SourceWindow, AssemblyID, rc, winProps)
            End If
        End With

        Return rc
    End Function

    ''' <summary>
    ''' Moulding sub-rule for Case143. It runs the same test as the Case139 sub-rule, logs 73308,
    ''' and returns rc untouched when a moulding style was picked.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case143_R73317(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNAE143) As Boolean
        If winProps.QV5_DoorPanel_PrestigeMouldingStyleAnswer = "Unanswered" OrElse winProps.QV5_DoorPanel_PrestigeMouldingStyleAnswer = "None" Then
            rc = False
            AddHistoryLogEntryFilterRule(73308, CStr(rc), AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
        End If
        Return rc
    End Function


    ''' <summary>
    ''' Same logic as Case143 apart from the WindowInfo_WNAE147 view and log numbers 57218, 57238
    ''' and 73309. Results can differ only through what that view reports for the same window.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case147(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As New WindowInfo_WNAE147(SourceWindow)
        With winProps
            If .CFNotSet_A11I596C1 Then
                .CF_A11I596C1 = CustomCondition("A11I596C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I596C1 = False
            End If
            Dim noCustomMatch As Boolean = Not .CF_A11I596C1
            If noCustomMatch Then
                If .CFNotSet_A11I596C2 Then
                    .CF_A11I596C2 = CustomCondition("A11I596C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I596C2 = False
                End If
                noCustomMatch = Not .CF_A11I596C2
            End If
            If noCustomMatch Then
                If .CFNotSet_A11I596C3 Then
                    .CF_A11I596C3 = CustomCondition("A11I596C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I596C3 = False
                End If
                noCustomMatch = Not .CF_A11I596C3
            End If
            If noCustomMatch Then
                If .CFNotSet_A11I596C4 Then
                    .CF_A11I596C4 = CustomCondition("A11I596C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I596C4 = False
                End If
                noCustomMatch = Not .CF_A11I596C4
            End If
            ' Custom-condition rejection for this case is logged as 57218.
            If noCustomMatch Then
                rc = False
                AddHistoryLogEntryFilterRule(57218, CStr(rc), AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
            End If

            If (.iPType <> ProductTypes.GeniusPatioDoor AndAlso .QV2_DoorPanel_SteelSlabStyleAnswer <> "Dynastie Moulding Pattern" AndAlso .QV2_DoorPanel_SteelSlabStyleAnswer <> "2-Panel 36 XE Slab" AndAlso .QV2_DoorPanel_SteelSlabStyleAnswer <> "2-Panel 48 XE Slab" AndAlso .QV2_DoorPanel_SteelSlabStyleAnswer <> "3-Panel XE Slab") OrElse
               (.iPType = ProductTypes.GeniusPatioDoor AndAlso .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Dynastie Moulding Pattern" AndAlso .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "1-Panel 36 XE" AndAlso .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "1-Panel 48 XE" AndAlso .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "2-Panel 36 XE Slab" AndAlso .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "3-Panel XE Slab" AndAlso .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "2-Panel 48 XE Slab") Then
                rc = False
                AddHistoryLogEntryFilterRule(57238, CStr(rc), AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
            End If

            ' Same three XE slab answers as Case143 in a different order, so the sub-rule runs for
            ' exactly the same inputs.
            If .QV2_DoorPanel_SteelSlabStyleAnswer = "2-Panel 48 XE Slab" OrElse .QV2_DoorPanel_SteelSlabStyleAnswer = "3-Panel XE Slab" OrElse .QV2_DoorPanel_SteelSlabStyleAnswer = "2-Panel 36 XE Slab" Then
                rc = CSAssemblyFiltering_Case147_R73318(SourceWindow, AssemblyID, rc, winProps)
            End If
        End With

        Return rc
    End Function

    ''' <summary>
    ''' Returns False and logs 73309 for a "None" or "Unanswered" moulding answer; otherwise returns
    ''' the rc it was given.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case147_R73318(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNAE147) As Boolean
        If winProps.QV5_DoorPanel_PrestigeMouldingStyleAnswer = "Unanswered" OrElse winProps.QV5_DoorPanel_PrestigeMouldingStyleAnswer = "None" Then
            rc = False
            AddHistoryLogEntryFilterRule(73309, CStr(rc), AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
        End If
        Return rc
    End Function


    ''' <summary>
    ''' Fourth variant of the pattern, reading answers through WindowInfo_WNAE151 and logging 57219,
    ''' 57239 and 73310 for its three steps.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case151(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer) As Boolean
        Dim rc As Boolean = True
        Dim winProps As New WindowInfo_WNAE151(SourceWindow)
        With winProps
            If .CFNotSet_A11I596C1 Then
                .CF_A11I596C1 = CustomCondition("A11I596C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                .CFNotSet_A11I596C1 = False
            End If
            Dim noCustomMatch As Boolean = Not .CF_A11I596C1
            If noCustomMatch Then
                If .CFNotSet_A11I596C2 Then
                    .CF_A11I596C2 = CustomCondition("A11I596C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I596C2 = False
                End If
                noCustomMatch = Not .CF_A11I596C2
            End If
            If noCustomMatch Then
                If .CFNotSet_A11I596C3 Then
                    .CF_A11I596C3 = CustomCondition("A11I596C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I596C3 = False
                End If
                noCustomMatch = Not .CF_A11I596C3
            End If
            If noCustomMatch Then
                If .CFNotSet_A11I596C4 Then
                    .CF_A11I596C4 = CustomCondition("A11I596C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
                    .CFNotSet_A11I596C4 = False
                End If
                noCustomMatch = Not .CF_A11I596C4
            End If
            ' None of C1 to C4 matched, so rule 57219 excludes the assembly.
            If noCustomMatch Then
                rc = False
                AddHistoryLogEntryFilterRule(57219, CStr(rc), AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
            End If

            ' Style gate identical to Case143. A failure here is logged as 57239 even if the
            ' custom-condition step already excluded the assembly.
            If (.iPType <> ProductTypes.GeniusPatioDoor AndAlso .QV2_DoorPanel_SteelSlabStyleAnswer <> "Dynastie Moulding Pattern" AndAlso .QV2_DoorPanel_SteelSlabStyleAnswer <> "2-Panel 36 XE Slab" AndAlso .QV2_DoorPanel_SteelSlabStyleAnswer <> "2-Panel 48 XE Slab" AndAlso .QV2_DoorPanel_SteelSlabStyleAnswer <> "3-Panel XE Slab") OrElse
               (.iPType = ProductTypes.GeniusPatioDoor AndAlso .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Dynastie Moulding Pattern" AndAlso .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "1-Panel 36 XE" AndAlso .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "1-Panel 48 XE" AndAlso .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "2-Panel 36 XE Slab" AndAlso .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "3-Panel XE Slab" AndAlso .QV4_SidelitePanel_SteelSideliteStyleAnswer <> "2-Panel 48 XE Slab") Then
                rc = False
                AddHistoryLogEntryFilterRule(57239, CStr(rc), AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
            End If

            ' Routes the three XE slab answers to the Case151 moulding sub-rule.
            If .QV2_DoorPanel_SteelSlabStyleAnswer = "2-Panel 48 XE Slab" OrElse .QV2_DoorPanel_SteelSlabStyleAnswer = "2-Panel 36 XE Slab" OrElse .QV2_DoorPanel_SteelSlabStyleAnswer = "3-Panel XE Slab" Then
                rc = CSAssemblyFiltering_Case151_R73319(SourceWindow, AssemblyID, rc, winProps)
            End If
        End With

        Return rc
    End Function

    ''' <summary>
    ''' Final moulding check for Case151, logged as 73310. Like the other sub-rules, it never raises
    ''' rc back to True.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case151_R73319(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNAE151) As Boolean
        If winProps.QV5_DoorPanel_PrestigeMouldingStyleAnswer = "Unanswered" OrElse winProps.QV5_DoorPanel_PrestigeMouldingStyleAnswer = "None" Then
            rc = False
            AddHistoryLogEntryFilterRule(73310, CStr(rc), AssemblyID, -1, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.Assembly)
        End If
        Return rc
    End Function


#End Region

End Class
