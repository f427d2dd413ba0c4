' Decides, per window type, whether a bill-of-materials assembly stays on the list for a window.
' Each CSAssemblyFiltering_CaseNNN builds a typed WindowInfo view of the source window, starts
' from a passing result and runs independent exclusion rules in order. A rule that fires clears
' the result and records a history entry with its rule number, the assembly ID, an Exclude action
' and a LineItem target. No step here ever turns a cleared result back on, so several rules may
' fire and log in one call. Larger rules live in _Rnnnnn helpers that receive the current result
' and the same WindowInfo, which also carries cached custom-condition outcomes shared between a
' case and its helpers.
Imports WeltaRia
Imports ClassLibrary1

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


#Region "Case Statement Generated Script"
#Region "Case WNAE157->WNAE157 (W154)"
    ''' <summary>
    ''' Keeps the assembly only when both rules stay quiet. At least one of the custom conditions
    ''' A11I596C3 or A11I596C4 must be true, and the style answer checked for the product type must
    ''' equal "Dynastie Moulding Pattern". Example: a non-curtainwall window with slab style
    ''' "Executive Panel" and C3 true skips rule 57230 but trips 57251, so it returns False.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case157(SourceWindow as AWindow, AssemblyID as Integer) as Boolean
        Dim Passes as Boolean = True
        Dim WinObj As AWindow = SourceWindow
        Dim ConditionMet As Boolean
        Dim WindowInfo As WindowInfo_WNAE157 = New WindowInfo_WNAE157(WinObj)
        ' The CFNotSet flag guards the CustomCondition call. The outcome is computed once, stored
        ' in CF_A11I596C3 and reused by any later check that reads the same WindowInfo. Clearing
        ' the flag after storing is what stops a second evaluation.
        If WindowInfo.CFNotSet_A11I596C3 Then
            WindowInfo.CF_A11I596C3 = CustomCondition("A11I596C3",New CustomWindowBOMExclusionConditionParam(SourceWindow))
            WindowInfo.CFNotSet_A11I596C3 = False
        End If
        ' The exclusion is built as a chain of negations. It stays armed only while every
        ' condition checked so far is false. Later conditions are evaluated only when earlier ones
        ' were false, so a true C3 leaves C4 unevaluated.
        ConditionMet = Not WindowInfo.CF_A11I596C3
        If ConditionMet Then
            If WindowInfo.CFNotSet_A11I596C4 Then
                WindowInfo.CF_A11I596C4 = CustomCondition("A11I596C4",New CustomWindowBOMExclusionConditionParam(SourceWindow))
                WindowInfo.CFNotSet_A11I596C4 = False
            End If
            ConditionMet = Not WindowInfo.CF_A11I596C4
        End If
        If ConditionMet Then
            Passes = False
            ' Passes is already False here, so the log entry records the exclusion result for rule
            ' 57230.
            AddHistoryLogEntryFilterRule(57230, Passes, AssemblyID, -1, -1, -1, ((BomHistoryActions.Exclude)), ((BomHistoryTargets.LineItem)))
        End If
        ' Curtain walls are judged by the sidelite style answer (QV4) and every other product type
        ' by the door slab style (QV2). Whichever applies must be "Dynastie Moulding Pattern", or
        ' this rule excludes.
        If (WindowInfo.iPType <> ProductTypes.curtainwalls AndAlso WindowInfo.QV2_DoorPanel_SteelSlabStyleAnswer <> "Dynastie Moulding Pattern") OrElse (WindowInfo.iPType = ProductTypes.curtainwalls AndAlso WindowInfo.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Dynastie Moulding Pattern") Then
            Passes = False
            AddHistoryLogEntryFilterRule(57251, Passes, AssemblyID, -1, -1, -1, ((BomHistoryActions.Exclude)), ((BomHistoryTargets.LineItem)))
        End If
        Return Passes
    End Function
#End Region ' Case WNAE157->WNAE157 (W154)

#Region "Case WNAE142->WNAE142 (W137)"
    ''' <summary>
    ''' Same shape as case 157, but the custom-condition rule (57231) depends on A11I596C4 alone: a
    ''' false C4 excludes. Rule 57252 applies the identical Dynastie style test.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case142(SourceWindow as AWindow, AssemblyID as Integer) as Boolean
        Dim Passes as Boolean = True
        Dim WinObj As AWindow = SourceWindow
        Dim ConditionMet As Boolean
        Dim WindowInfo As WindowInfo_WNAE142 = New WindowInfo_WNAE142(WinObj)
        If WindowInfo.CFNotSet_A11I596C4 Then
            WindowInfo.CF_A11I596C4 = CustomCondition("A11I596C4",New CustomWindowBOMExclusionConditionParam(SourceWindow))
            WindowInfo.CFNotSet_A11I596C4 = False
        End If
        ConditionMet = Not WindowInfo.CF_A11I596C4
        If ConditionMet Then
            Passes = False
            AddHistoryLogEntryFilterRule(57231, Passes, AssemblyID, -1, -1, -1, ((BomHistoryActions.Exclude)), ((BomHistoryTargets.LineItem)))
        End If
        If (WindowInfo.iPType <> ProductTypes.curtainwalls AndAlso WindowInfo.QV2_DoorPanel_SteelSlabStyleAnswer <> "Dynastie Moulding Pattern") OrElse (WindowInfo.iPType = ProductTypes.curtainwalls AndAlso WindowInfo.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Dynastie Moulding Pattern") Then
            Passes = False
            AddHistoryLogEntryFilterRule(57252, Passes, AssemblyID, -1, -1, -1, ((BomHistoryActions.Exclude)), ((BomHistoryTargets.LineItem)))
        End If
        Return Passes
    End Function
#End Region ' Case WNAE142->WNAE142 (W137)

#Region "Case WNAE155->WNAE155 (W152)"
    ''' <summary>
    ''' Every style test here reads the single sidelite answer
    ''' QV2_SidelitePanel_SteelSideliteStyleAnswer, whatever the product type. Trace: a curtainwall
    ''' with "1-Panel 36 XE" skips the custom-condition helper. It passes rule 57240 because that
    ''' style is in the allowed list, then goes to R73324. It stays True unless the prestige
    ''' moulding answer is "None" or "Unanswered".
    ''' </summary>
    Private Function CSAssemblyFiltering_Case155(SourceWindow as AWindow, AssemblyID as Integer) as Boolean
        Dim Passes as Boolean = True
        Dim WinObj As AWindow = SourceWindow
        Dim WindowInfo As WindowInfo_WNAE155 = New WindowInfo_WNAE155(WinObj)
        ' Only the Executive Panel and Dynastie styles are subject to the four-condition custom
        ' check.
        If WindowInfo.QV2_SidelitePanel_SteelSideliteStyleAnswer = "Executive Panel" OrElse WindowInfo.QV2_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern" Then
            Passes = CSAssemblyFiltering_Case155_R86211(SourceWindow, AssemblyID, Passes, WindowInfo)
        End If
        ' Any non-curtainwall product is excluded outright by this rule. A curtainwall is excluded
        ' unless its style is Dynastie or one of the five XE panel styles, so an Executive Panel
        ' curtainwall is excluded here even if R86211 kept it.
        If Not (WindowInfo.iPType = ProductTypes.curtainwalls) OrElse (WindowInfo.iPType = ProductTypes.curtainwalls AndAlso WindowInfo.QV2_SidelitePanel_SteelSideliteStyleAnswer <> "Dynastie Moulding Pattern" AndAlso WindowInfo.QV2_SidelitePanel_SteelSideliteStyleAnswer <> "1-Panel 36 XE" AndAlso WindowInfo.QV2_SidelitePanel_SteelSideliteStyleAnswer <> "1-Panel 48 XE" AndAlso WindowInfo.QV2_SidelitePanel_SteelSideliteStyleAnswer <> "2-Panel 36 XE Slab" AndAlso WindowInfo.QV2_SidelitePanel_SteelSideliteStyleAnswer <> "3-Panel XE Slab" AndAlso WindowInfo.QV2_SidelitePanel_SteelSideliteStyleAnswer <> "2-Panel 48 XE Slab") Then
            Passes = False
            AddHistoryLogEntryFilterRule(57240, Passes, AssemblyID, -1, -1, -1, ((BomHistoryActions.Exclude)), ((BomHistoryTargets.LineItem)))
        End If
        ' The five XE styles also need a prestige moulding choice, which R73324 checks.
        If WindowInfo.QV2_SidelitePanel_SteelSideliteStyleAnswer = "2-Panel 48 XE Slab" OrElse WindowInfo.QV2_SidelitePanel_SteelSideliteStyleAnswer = "1-Panel 48 XE" OrElse WindowInfo.QV2_SidelitePanel_SteelSideliteStyleAnswer = "3-Panel XE Slab" OrElse WindowInfo.QV2_SidelitePanel_SteelSideliteStyleAnswer = "2-Panel 36 XE Slab" OrElse WindowInfo.QV2_SidelitePanel_SteelSideliteStyleAnswer = "1-Panel 36 XE" Then
            Passes = CSAssemblyFiltering_Case155_R73324(SourceWindow, AssemblyID, Passes, WindowInfo)
        End If
        Return Passes
    End Function
#End Region ' Case WNAE155->WNAE155 (W152)
    ''' <summary>
    ''' Receives the current result in rc and returns it unchanged unless all four custom conditions
    ''' C1 through C4 are false. In that case it logs rule 57220 and returns False. Cached outcomes
    ''' are read and written through winProps, so they are shared with the caller.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case155_R86211(SourceWindow as AWindow, AssemblyID as Integer, rc As Boolean, winProps as WindowInfo_WNAE155) As Boolean
        If winProps.CFNotSet_A11I596C1 Then
            winProps.CF_A11I596C1 = CustomCondition("A11I596C1",New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_A11I596C1 = False
        End If
        ' Evaluation stops at the first true condition, and the conditions after it keep their
        ' not-set flags.
        Dim ConditionMet As Boolean = Not winProps.CF_A11I596C1
        If ConditionMet Then
            If winProps.CFNotSet_A11I596C2 Then
                winProps.CF_A11I596C2 = CustomCondition("A11I596C2",New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A11I596C2 = False
            End If
            ConditionMet = Not winProps.CF_A11I596C2
        End If
        If ConditionMet Then
            If winProps.CFNotSet_A11I596C3 Then
                winProps.CF_A11I596C3 = CustomCondition("A11I596C3",New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A11I596C3 = False
            End If
            ConditionMet = Not winProps.CF_A11I596C3
        End If
        If ConditionMet Then
            If winProps.CFNotSet_A11I596C4 Then
                winProps.CF_A11I596C4 = CustomCondition("A11I596C4",New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A11I596C4 = False
            End If
            ConditionMet = Not winProps.CF_A11I596C4
        End If
        If ConditionMet Then
            rc = False
            AddHistoryLogEntryFilterRule(57220, rc, AssemblyID, -1, -1, -1, ((BomHistoryActions.Exclude)), ((BomHistoryTargets.LineItem)))
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Excludes when no prestige moulding style was picked, treating the literal answers "None" and
    ''' "Unanswered" as no choice. Any other answer returns rc as received.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case155_R73324(SourceWindow as AWindow, AssemblyID as Integer, rc As Boolean, winProps as WindowInfo_WNAE155) As Boolean
        If winProps.QV3_SidelitePanel_SidelitePrestigeMouldingStyleAnswer = "None" OrElse winProps.QV3_SidelitePanel_SidelitePrestigeMouldingStyleAnswer = "Unanswered" Then
            rc = False
            AddHistoryLogEntryFilterRule(73311, rc, AssemblyID, -1, -1, -1, ((BomHistoryActions.Exclude)), ((BomHistoryTargets.LineItem)))
        End If
        Return rc
    End Function

#Region "Case WNAE140->WNAE140 (W135)"
    ''' <summary>
    ''' Mixes both style answers. Executive or Dynastie styles trigger the three-condition custom
    ''' check in R75997, and rule 57241 limits the allowed styles per product type. The three
    ''' multi-panel XE slab styles also require a P14 or P17 prestige moulding. Example: a
    ''' non-curtainwall with slab "Executive Panel" runs R75997, then is excluded by 57241 because
    ''' Executive Panel is not in that rule's allowed list.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case140(SourceWindow as AWindow, AssemblyID as Integer) as Boolean
        Dim Passes as Boolean = True
        Dim WinObj As AWindow = SourceWindow
        Dim WindowInfo As WindowInfo_WNAE140 = New WindowInfo_WNAE140(WinObj)
        ' Each of the four clauses pairs the product-type test with the answer that applies to it:
        ' QV2 slab for non-curtainwalls and QV4 sidelite for curtainwalls.
        If (WindowInfo.iPType <> ProductTypes.curtainwalls AndAlso WindowInfo.QV2_DoorPanel_SteelSlabStyleAnswer = "Executive Panel") OrElse (WindowInfo.iPType = ProductTypes.curtainwalls AndAlso WindowInfo.QV4_SidelitePanel_SteelSideliteStyleAnswer = "Executive Panel") OrElse (WindowInfo.iPType <> ProductTypes.curtainwalls AndAlso WindowInfo.QV2_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern") OrElse (WindowInfo.iPType = ProductTypes.curtainwalls AndAlso WindowInfo.QV4_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern") Then
            Passes = CSAssemblyFiltering_Case140_R75997(SourceWindow, AssemblyID, Passes, WindowInfo)
        End If
        ' Non-curtainwalls may use Dynastie or the three multi-panel XE slab styles. Curtainwalls
        ' may use Dynastie or any of six XE sidelite styles, which include single-panel ones.
        If (WindowInfo.iPType <> ProductTypes.curtainwalls AndAlso WindowInfo.QV2_DoorPanel_SteelSlabStyleAnswer <> "Dynastie Moulding Pattern" AndAlso WindowInfo.QV2_DoorPanel_SteelSlabStyleAnswer <> "2-Panel 36 XE Slab" AndAlso WindowInfo.QV2_DoorPanel_SteelSlabStyleAnswer <> "2-Panel 48 XE Slab" AndAlso WindowInfo.QV2_DoorPanel_SteelSlabStyleAnswer <> "3-Panel XE Slab") OrElse (WindowInfo.iPType = ProductTypes.curtainwalls AndAlso WindowInfo.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Dynastie Moulding Pattern" AndAlso WindowInfo.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "1-Panel 36 XE" AndAlso WindowInfo.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "1-Panel 48 XE" AndAlso WindowInfo.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "2-Panel 36 XE Slab" AndAlso WindowInfo.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "3-Panel XE Slab" AndAlso WindowInfo.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "2-Panel 48 XE Slab") Then
            Passes = False
            AddHistoryLogEntryFilterRule(57241, Passes, AssemblyID, -1, -1, -1, ((BomHistoryActions.Exclude)), ((BomHistoryTargets.LineItem)))
        End If
        ' This test reads the slab answer without checking the product type, so a curtainwall
        ' whose slab answer is one of these styles also goes through R73320.
        If WindowInfo.QV2_DoorPanel_SteelSlabStyleAnswer = "2-Panel 48 XE Slab" OrElse WindowInfo.QV2_DoorPanel_SteelSlabStyleAnswer = "2-Panel 36 XE Slab" OrElse WindowInfo.QV2_DoorPanel_SteelSlabStyleAnswer = "3-Panel XE Slab" Then
            Passes = CSAssemblyFiltering_Case140_R73320(SourceWindow, AssemblyID, Passes, WindowInfo)
        End If
        Return Passes
    End Function
#End Region ' Case WNAE140->WNAE140 (W135)
    ''' <summary>
    ''' Same chain as the case-155 helper but starting at C2. It returns False with rule 57221 only
    ''' when C2, C3 and C4 are all false, and otherwise hands back rc as received.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case140_R75997(SourceWindow as AWindow, AssemblyID as Integer, rc As Boolean, winProps as WindowInfo_WNAE140) As Boolean
        If winProps.CFNotSet_A11I596C2 Then
            winProps.CF_A11I596C2 = CustomCondition("A11I596C2",New CustomWindowBOMExclusionConditionParam(SourceWindow))
            winProps.CFNotSet_A11I596C2 = False
        End If
        Dim ConditionMet As Boolean = Not winProps.CF_A11I596C2
        If ConditionMet Then
            If winProps.CFNotSet_A11I596C3 Then
                winProps.CF_A11I596C3 = CustomCondition("A11I596C3",New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A11I596C3 = False
            End If
            ConditionMet = Not winProps.CF_A11I596C3
        End If
        If ConditionMet Then
            If winProps.CFNotSet_A11I596C4 Then
                winProps.CF_A11I596C4 = CustomCondition("A11I596C4",New CustomWindowBOMExclusionConditionParam(SourceWindow))
                winProps.CFNotSet_A11I596C4 = False
            End If
            ConditionMet = Not winProps.CF_A11I596C4
        End If
        If ConditionMet Then
            rc = False
            AddHistoryLogEntryFilterRule(57221, rc, AssemblyID, -1, -1, -1, ((BomHistoryActions.Exclude)), ((BomHistoryTargets.LineItem)))
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Keeps rc only for prestige moulding answers "P14" or "P17"; any other answer excludes with
    ''' rule 73312.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case140_R73320(SourceWindow as AWindow, AssemblyID as Integer, rc As Boolean, winProps as WindowInfo_WNAE140) As Boolean
        If Not (winProps.QV5_DoorPanel_PrestigeMouldingStyleAnswer = "P14") AndAlso Not (winProps.QV5_DoorPanel_PrestigeMouldingStyleAnswer = "P17") Then
            rc = False
            AddHistoryLogEntryFilterRule(73312, rc, AssemblyID, -1, -1, -1, ((BomHistoryActions.Exclude)), ((BomHistoryTargets.LineItem)))
        End If
        Return rc
    End Function

#Region "Case WNAE144->WNAE144 (W139)"
    ''' <summary>
    ''' Applies the C2–C4 custom check unconditionally (rule 57222), whereas case 140 applies it
    ''' only for Executive or Dynastie styles. The style rule 57243 and the prestige moulding helper
    ''' match case 140's.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case144(SourceWindow as AWindow, AssemblyID as Integer) as Boolean
        Dim Passes as Boolean = True
        Dim WinObj As AWindow = SourceWindow
        Dim ConditionMet As Boolean
        Dim WindowInfo As WindowInfo_WNAE144 = New WindowInfo_WNAE144(WinObj)
        If WindowInfo.CFNotSet_A11I596C2 Then
            WindowInfo.CF_A11I596C2 = CustomCondition("A11I596C2",New CustomWindowBOMExclusionConditionParam(SourceWindow))
            WindowInfo.CFNotSet_A11I596C2 = False
        End If
        ConditionMet = Not WindowInfo.CF_A11I596C2
        If ConditionMet Then
            If WindowInfo.CFNotSet_A11I596C3 Then
                WindowInfo.CF_A11I596C3 = CustomCondition("A11I596C3",New CustomWindowBOMExclusionConditionParam(SourceWindow))
                WindowInfo.CFNotSet_A11I596C3 = False
            End If
            ConditionMet = Not WindowInfo.CF_A11I596C3
        End If
        If ConditionMet Then
            If WindowInfo.CFNotSet_A11I596C4 Then
                WindowInfo.CF_A11I596C4 = CustomCondition("A11I596C4",New CustomWindowBOMExclusionConditionParam(SourceWindow))
                WindowInfo.CFNotSet_A11I596C4 = False
            End If
            ConditionMet = Not WindowInfo.CF_A11I596C4
        End If
        If ConditionMet Then
            Passes = False
            AddHistoryLogEntryFilterRule(57222, Passes, AssemblyID, -1, -1, -1, ((BomHistoryActions.Exclude)), ((BomHistoryTargets.LineItem)))
        End If
        If (WindowInfo.iPType <> ProductTypes.curtainwalls AndAlso WindowInfo.QV2_DoorPanel_SteelSlabStyleAnswer <> "Dynastie Moulding Pattern" AndAlso WindowInfo.QV2_DoorPanel_SteelSlabStyleAnswer <> "2-Panel 36 XE Slab" AndAlso WindowInfo.QV2_DoorPanel_SteelSlabStyleAnswer <> "2-Panel 48 XE Slab" AndAlso WindowInfo.QV2_DoorPanel_SteelSlabStyleAnswer <> "3-Panel XE Slab") OrElse (WindowInfo.iPType = ProductTypes.curtainwalls AndAlso WindowInfo.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "Dynastie Moulding Pattern" AndAlso WindowInfo.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "1-Panel 36 XE" AndAlso WindowInfo.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "1-Panel 48 XE" AndAlso WindowInfo.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "2-Panel 36 XE Slab" AndAlso WindowInfo.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "3-Panel XE Slab" AndAlso WindowInfo.QV4_SidelitePanel_SteelSideliteStyleAnswer <> "2-Panel 48 XE Slab") Then
            Passes = False
            AddHistoryLogEntryFilterRule(57243, Passes, AssemblyID, -1, -1, -1, ((BomHistoryActions.Exclude)), ((BomHistoryTargets.LineItem)))
        End If
        If WindowInfo.QV2_DoorPanel_SteelSlabStyleAnswer = "2-Panel 48 XE Slab" OrElse WindowInfo.QV2_DoorPanel_SteelSlabStyleAnswer = "2-Panel 36 XE Slab" OrElse WindowInfo.QV2_DoorPanel_SteelSlabStyleAnswer = "3-Panel XE Slab" Then
            Passes = CSAssemblyFiltering_Case144_R73321(SourceWindow, AssemblyID, Passes, WindowInfo)
        End If
        Return Passes
    End Function
#End Region ' Case WNAE144->WNAE144 (W139)
    ''' <summary>
    ''' Same test as R73320, logged as rule 73313: only "P14" or "P17" keep rc.
    ''' </summary>
    Private Function CSAssemblyFiltering_Case144_R73321(SourceWindow as AWindow, AssemblyID as Integer, rc As Boolean, winProps as WindowInfo_WNAE144) As Boolean
        If Not (winProps.QV5_DoorPanel_PrestigeMouldingStyleAnswer = "P14") AndAlso Not (winProps.QV5_DoorPanel_PrestigeMouldingStyleAnswer = "P17") Then
            rc = False
            AddHistoryLogEntryFilterRule(73313, rc, AssemblyID, -1, -1, -1, ((BomHistoryActions.Exclude)), ((BomHistoryTargets.LineItem)))
        End If
        Return rc
    End Function

#End Region ' Case Statement Generated Script
End Class
