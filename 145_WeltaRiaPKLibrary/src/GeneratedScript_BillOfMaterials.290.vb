' Picks the text value of instruction 755 for one window by running a fixed sequence of rule
' groups, where each group that fires overwrites the running result. The last group to fire
' decides what is returned. The window's wrapping and grille app feed a BOMRule plus two info
' objects, and these are passed to CSRuleVariableValue, CustomCondition and the per-rule helper
' routines. Before each group, bomRule.SetMainProperties stamps the rule's ID so later lookups run
' under that rule. Custom-condition results are cached on WindowInfo, so each one is evaluated at
' most once per call no matter how many groups test it.
Imports System.Reflection
Imports ZALDETIA.Data
Imports ZALDETIA.DataLayer
Imports WeltaRia.Enumerations
Imports WeltaRia.VBScriptEvaluator

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "GetWindowInstructionValue_Case755 Routines"
    ''' <summary>
    ''' Returns the last value assigned by the rule groups below. The first group is unconditional,
    ''' so the result is "MTO" unless a later group or helper routine replaces it. Each direct
    ''' assignment is logged through AddHistoryLogEntryStandardValueRule with the rule's ID and the
    ''' value it set.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case755(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' Running result. Each firing group replaces it entirely, and each helper routine receives
        ' it and returns the value to carry forward.
        Dim sWNAIV As String = String.Empty
        Dim CurWindow As AWindow = SourceWindow
        Dim CurAWrapping As MIREVELWrapping = Nothing
        Dim CurAGrilleApp As AGrilleApp = Nothing

        'Grab the wrapping and grilleapp from the window
        CurAWrapping = CurWindow.ParentWrapping
        ' The wrapping and grille app taken here, and the window itself, are the only inputs all
        ' later rules read.
        CurAGrilleApp = CurWindow.Grilleapp

        ' This one BOMRule is shared by every CSRuleVariableValue call and every helper routine.
        ' Its main properties are reset before each group, so a call sees whichever rule ID was
        ' set most recently.
        Dim bomRule As New BOMRule
        bomRule.Window = CurWindow
        bomRule.Wrapping = CurAWrapping
        bomRule.GrilleApp = CurAGrilleApp

        Dim assemblyName As String = String.Empty
        ' GrilleAppInfo exposes iGAI, which is compared to 0 and to specific grill enumeration
        ' values, and it also exposes the spacer-bar answer.
        Dim GrilleAppInfo As New GrilleAppInfo_WNAIV755(CurAGrilleApp)
        Dim bRuleTrue As Boolean
        ' WindowInfo carries the series ID, the question answers and the CF/CFNotSet pairs that
        ' cache custom-condition results for the length of this call.
        Dim WindowInfo As New WindowInfo_WNAIV755(CurWindow)
        ' Every CustomCondition call below receives these attributes wrapped in a new
        ' CustomBOMValueConditionParam, so every condition is evaluated against the same window
        ' and assembly.
        Dim BomLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        'Line: 20
        bRuleTrue = True
        ' bRuleTrue was just set to True, so this branch always runs and seeds the result with
        ' "MTO" under rule 66989.
        If bRuleTrue Then
            assemblyName = "MTO"
            sWNAIV = assemblyName
            AddHistoryLogEntryStandardValueRule(66989, sWNAIV, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddWin, BomHistoryTargets.Window, "MTO")
        End If

        'Line: 40
        bRuleTrue = WindowInfo.iSeriesID <> Enumerations.Series.luSeriesList_PULLOUTS AndAlso GrilleAppInfo.iGAI = 0
        ' Rule 66990 needs a non-pullout series, iGAI equal to 0 and a true
        ' IsPartInTrackPoint(754). The custom condition is only consulted after the cheaper checks
        ' pass.
        If bRuleTrue Then
            ' Lazy cache pattern used throughout: the condition is evaluated only while its
            ' CFNotSet flag is set. The flag is then cleared, so later groups reuse the stored
            ' result instead of calling CustomCondition again.
            If WindowInfo.CFNotSet_IsPartInTrackPoint754 Then
                WindowInfo.CF_IsPartInTrackPoint754 = CustomCondition("IsPartInTrackPoint(754)", New CustomBOMValueConditionParam(BomLookupRoutineAttributes))
                WindowInfo.CFNotSet_IsPartInTrackPoint754 = False
            End If
            bRuleTrue = WindowInfo.CF_IsPartInTrackPoint754
        End If
        If bRuleTrue Then
            assemblyName = "MTS"
            sWNAIV = assemblyName
            AddHistoryLogEntryStandardValueRule(66990, sWNAIV, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddWin, BomHistoryTargets.Window, "MTS")
        End If

        'Line: 100
        bomRule.SetMainProperties(72309, 0, 755, Nothing, Nothing, Nothing)

        'Line: 120
        bRuleTrue = GrilleAppInfo.iGAI = 0
        ' Rule 72309 is an OR of four alternatives, and each alternative also needs
        ' IsPartInTrackPoint(754). Each "If Not bRuleTrue" block runs only if every earlier
        ' alternative failed, so evaluation stops at the first match.
        If bRuleTrue Then
            If WindowInfo.CFNotSet_IsPartInTrackPoint754 Then
                WindowInfo.CF_IsPartInTrackPoint754 = CustomCondition("IsPartInTrackPoint(754)", New CustomBOMValueConditionParam(BomLookupRoutineAttributes))
                WindowInfo.CFNotSet_IsPartInTrackPoint754 = False
            End If
            bRuleTrue = WindowInfo.CF_IsPartInTrackPoint754
        End If
        If Not bRuleTrue Then
            ' Second alternative: glazing method "Triple - Sealed Unit" plus the track-point
            ' condition. If iGAI is not 0, the first alternative fails and this one is tried.
            bRuleTrue = CSRuleVariableValue(bomRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, WindowInfo.QV2_Glass_GlazingMethodAnswer, RuleSections.[Nothing], "Glass", "Glazing Method")) = "Triple - Sealed Unit"
            If bRuleTrue Then
                If WindowInfo.CFNotSet_IsPartInTrackPoint754 Then
                    WindowInfo.CF_IsPartInTrackPoint754 = CustomCondition("IsPartInTrackPoint(754)", New CustomBOMValueConditionParam(BomLookupRoutineAttributes))
                    WindowInfo.CFNotSet_IsPartInTrackPoint754 = False
                End If
                bRuleTrue = WindowInfo.CF_IsPartInTrackPoint754
            End If
        End If
        If Not bRuleTrue Then
            ' Third and fourth alternatives need the spacer bar answered "No" and iGAI equal to
            ' luGrills_NONE_6 or luGrills_NONE_7. Each still also needs the cached track-point
            ' result.
            bRuleTrue = CSRuleVariableValue(bomRule, New RuleVariable("QV3_ga_SpacerBarIncludedAnswer", RuleVariableTypes.Question, GrilleAppInfo.QV3_ga_SpacerBarIncludedAnswer, RuleSections.[Nothing], "", "Spacer Bar Included")) = "No" AndAlso GrilleAppInfo.iGAI = Enumerations.Grills.luGrills_NONE_6
            If bRuleTrue Then
                If WindowInfo.CFNotSet_IsPartInTrackPoint754 Then
                    WindowInfo.CF_IsPartInTrackPoint754 = CustomCondition("IsPartInTrackPoint(754)", New CustomBOMValueConditionParam(BomLookupRoutineAttributes))
                    WindowInfo.CFNotSet_IsPartInTrackPoint754 = False
                End If
                bRuleTrue = WindowInfo.CF_IsPartInTrackPoint754
            End If
        End If
        If Not bRuleTrue Then
            bRuleTrue = CSRuleVariableValue(bomRule, New RuleVariable("QV3_ga_SpacerBarIncludedAnswer", RuleVariableTypes.Question, GrilleAppInfo.QV3_ga_SpacerBarIncludedAnswer, RuleSections.[Nothing], "", "Spacer Bar Included")) = "No" AndAlso GrilleAppInfo.iGAI = Enumerations.Grills.luGrills_NONE_7
            If bRuleTrue Then
                If WindowInfo.CFNotSet_IsPartInTrackPoint754 Then
                    WindowInfo.CF_IsPartInTrackPoint754 = CustomCondition("IsPartInTrackPoint(754)", New CustomBOMValueConditionParam(BomLookupRoutineAttributes))
                    WindowInfo.CFNotSet_IsPartInTrackPoint754 = False
                End If
                bRuleTrue = WindowInfo.CF_IsPartInTrackPoint754
            End If
        End If
        ' Example: iGAI = 0 on a non-pullout window that is in the track point gives MTO, then MTS
        ' under 66990, then MTS again under 72309. Later groups may still replace it.
        If bRuleTrue Then
            assemblyName = "MTS"
            sWNAIV = assemblyName
            AddHistoryLogEntryStandardValueRule(72309, sWNAIV, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddWin, BomHistoryTargets.Window, "MTS")
        End If

        'Line: 260
        If WindowInfo.iSeriesID = Enumerations.Series.luSeriesList_PULLOUTS OrElse WindowInfo.iSeriesID = Enumerations.Series.luSeriesList_ACCORDION_PANEL Then
            ' Pullout and accordion series defer to helper R72190 and keep its return value. At
            ' this point bomRule still carries the properties set for rule 72309.
            sWNAIV = GetWindowInstructionValue_Case755_R72190(AssemblyID, InstructionID, sWNAIV, bomRule, GrilleAppInfo, WindowInfo, BomLookupRoutineAttributes)
        End If

        'Line: 270
        bomRule.SetMainProperties(90195, 0, Nothing, Nothing, Nothing, Nothing)

        'Line: 280
        bRuleTrue = CSRuleVariableValue(bomRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, WindowInfo.QV2_Glass_GlazingMethodAnswer, RuleSections.[Nothing], "Glass", "Glazing Method")) = "Exterior Set Only, Single"
        ' Rule 90195 fires on any of four glazing-method alternatives tested in order. Two of them
        ' also need an assembly-name row condition, and one needs no custom condition at all.
        If bRuleTrue Then
            If WindowInfo.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                WindowInfo.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(BomLookupRoutineAttributes))
                WindowInfo.CFNotSet_DoesAssemblyNameContainExteriorRow = False
            End If
            bRuleTrue = WindowInfo.CF_DoesAssemblyNameContainExteriorRow
        End If
        If Not bRuleTrue Then
            ' "Single Exterior & Interior" matches by glazing method alone, with no custom
            ' condition.
            bRuleTrue = CSRuleVariableValue(bomRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, WindowInfo.QV2_Glass_GlazingMethodAnswer, RuleSections.[Nothing], "Glass", "Glazing Method")) = "Single Exterior & Interior"
        End If
        If Not bRuleTrue Then
            bRuleTrue = CSRuleVariableValue(bomRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, WindowInfo.QV2_Glass_GlazingMethodAnswer, RuleSections.[Nothing], "Glass", "Glazing Method")) = "Thermo Exterior Single Interior"
            If bRuleTrue Then
                ' The interior-row result is cached here and reused by the next alternative if it
                ' reaches the same check.
                If WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    WindowInfo.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(BomLookupRoutineAttributes))
                    WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bRuleTrue = WindowInfo.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        If Not bRuleTrue Then
            bRuleTrue = CSRuleVariableValue(bomRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, WindowInfo.QV2_Glass_GlazingMethodAnswer, RuleSections.[Nothing], "Glass", "Glazing Method")) = "Interior Set Only, Single"
            If bRuleTrue Then
                If WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    WindowInfo.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(BomLookupRoutineAttributes))
                    WindowInfo.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bRuleTrue = WindowInfo.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        If bRuleTrue Then
            ' Helper R90195 receives the running value and its return value replaces it.
            sWNAIV = GetWindowInstructionValue_Case755_R90195(AssemblyID, InstructionID, sWNAIV, bomRule, GrilleAppInfo, WindowInfo, BomLookupRoutineAttributes)
        End If

        'Line: 330
        bomRule.SetMainProperties(90197, 0, Nothing, Nothing, Nothing, Nothing)

        'Line: 340
        bRuleTrue = CSRuleVariableValue(bomRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, WindowInfo.QV2_Glass_GlazingMethodAnswer, RuleSections.[Nothing], "Glass", "Glazing Method")) <> "Exterior Set Only, Single" AndAlso CSRuleVariableValue(bomRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, WindowInfo.QV2_Glass_GlazingMethodAnswer, RuleSections.[Nothing], "Glass", "Glazing Method")) <> "Single Exterior & Interior" AndAlso CSRuleVariableValue(bomRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, WindowInfo.QV2_Glass_GlazingMethodAnswer, RuleSections.[Nothing], "Glass", "Glazing Method")) <> "Interior Set Only, Single" AndAlso CSRuleVariableValue(bomRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, WindowInfo.QV2_Glass_GlazingMethodAnswer, RuleSections.[Nothing], "Glass", "Glazing Method")) <> "Thermo Exterior Single Interior"
        ' Rule 90197 fires when the glazing method is none of the four single-pane style answers,
        ' or when it is "Thermo Exterior Single Interior" and the assembly name contains the
        ' exterior row. For example, the Thermo answer fails the first test, then passes here only
        ' if DoesAssemblyNameContainExteriorRow is true.
        If Not bRuleTrue Then
            bRuleTrue = CSRuleVariableValue(bomRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, WindowInfo.QV2_Glass_GlazingMethodAnswer, RuleSections.[Nothing], "Glass", "Glazing Method")) = "Thermo Exterior Single Interior"
            If bRuleTrue Then
                If WindowInfo.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                    WindowInfo.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(BomLookupRoutineAttributes))
                    WindowInfo.CFNotSet_DoesAssemblyNameContainExteriorRow = False
                End If
                bRuleTrue = WindowInfo.CF_DoesAssemblyNameContainExteriorRow
            End If
        End If
        If bRuleTrue Then
            ' The exterior-row result used above may already be cached from the 90195 group, in
            ' which case it is not evaluated a second time.
            sWNAIV = GetWindowInstructionValue_Case755_R90197(AssemblyID, InstructionID, sWNAIV, bomRule, GrilleAppInfo, WindowInfo, BomLookupRoutineAttributes)
        End If

        'Line: 400
        bomRule.SetMainProperties(90388, 0, Nothing, Nothing, Nothing, Nothing)

        'Line: 410
        If CSRuleVariableValue(bomRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, WindowInfo.QV2_Glass_GlazingMethodAnswer, RuleSections.[Nothing], "Glass", "Glazing Method")) = "Triple - Sealed Unit" AndAlso CSRuleVariableValue(bomRule, New RuleVariable("QV9_Glass_GlassTypeAnswer", RuleVariableTypes.Question, WindowInfo.QV9_Glass_GlassTypeAnswer, RuleSections.[Nothing], "Glass", "Glass Type")) = "Prime LowE" Then
            ' Triple-sealed units with "Prime LowE" glass go to R90388. The next group takes
            ' triple-sealed units with any other glass type.
            sWNAIV = GetWindowInstructionValue_Case755_R90388(AssemblyID, InstructionID, sWNAIV, bomRule, GrilleAppInfo, WindowInfo, BomLookupRoutineAttributes)
        End If

        'Line: 420
        bomRule.SetMainProperties(90417, 0, Nothing, Nothing, Nothing, Nothing)

        'Line: 430
        If CSRuleVariableValue(bomRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, WindowInfo.QV2_Glass_GlazingMethodAnswer, RuleSections.[Nothing], "Glass", "Glazing Method")) = "Triple - Sealed Unit" AndAlso CSRuleVariableValue(bomRule, New RuleVariable("QV9_Glass_GlassTypeAnswer", RuleVariableTypes.Question, WindowInfo.QV9_Glass_GlassTypeAnswer, RuleSections.[Nothing], "Glass", "Glass Type")) <> "Prime LowE" Then
            ' With the same answers, this test and the one before it are mirror conditions on the
            ' glass type, so at most one of R90388 and R90417 runs for a given window.
            sWNAIV = GetWindowInstructionValue_Case755_R90417(AssemblyID, InstructionID, sWNAIV, bomRule, GrilleAppInfo, WindowInfo, BomLookupRoutineAttributes)
        End If

        'Line: 440
        bomRule.SetMainProperties(80045, 0, 755, Nothing, Nothing, Nothing)

        'Line: 460
        If WindowInfo.iSeriesID <> Enumerations.Series.luSeriesList_PULLOUTS AndAlso WindowInfo.iSeriesID <> Enumerations.Series.luSeriesList_ACCORDION_PANEL AndAlso CSRuleVariableValue(bomRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, WindowInfo.QV2_Glass_GlazingMethodAnswer, RuleSections.[Nothing], "Glass", "Glazing Method")) = "Laminated - Sealed Unit" OrElse WindowInfo.iSeriesID <> Enumerations.Series.luSeriesList_PULLOUTS AndAlso WindowInfo.iSeriesID <> Enumerations.Series.luSeriesList_ACCORDION_PANEL AndAlso CSRuleVariableValue(bomRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", RuleVariableTypes.Question, WindowInfo.QV2_Glass_GlazingMethodAnswer, RuleSections.[Nothing], "Glass", "Glazing Method")) = "Double - Sealed Unit" AndAlso CSRuleVariableValue(bomRule, New RuleVariable("QV9_Glass_GlassTypeAnswer", RuleVariableTypes.Question, WindowInfo.QV9_Glass_GlassTypeAnswer, RuleSections.[Nothing], "Glass", "Glass Type")) = "V-Groove, Low-E/Argon" Then
            ' AndAlso binds tighter than OrElse, so the test reads as (non-pullout, non-accordion
            ' and "Laminated - Sealed Unit") OR (non-pullout, non-accordion, "Double - Sealed
            ' Unit" and "V-Groove, Low-E/Argon"). Either branch replaces any earlier value with
            ' "PTO".
            assemblyName = "PTO"
            sWNAIV = assemblyName
            AddHistoryLogEntryStandardValueRule(80045, sWNAIV, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddWin, BomHistoryTargets.Window, "PTO")
        End If

        'Line: 530
        bomRule.SetMainProperties(84691, 0, 755, Nothing, Nothing, Nothing)

        'Line: 550
        If WindowInfo.iSeriesID <> Enumerations.Series.luSeriesList_PULLOUTS AndAlso WindowInfo.iSeriesID <> Enumerations.Series.luSeriesList_ACCORDION_PANEL AndAlso WindowInfo.DV10_CallWidthAnswer = "Custom" AndAlso CSRuleVariableValue(bomRule, New RuleVariable("QV9_Glass_GlassTypeAnswer", RuleVariableTypes.Question, WindowInfo.QV9_Glass_GlassTypeAnswer, RuleSections.[Nothing], "Glass", "Glass Type")) = "LowE-PLUS" OrElse WindowInfo.iSeriesID <> Enumerations.Series.luSeriesList_PULLOUTS AndAlso WindowInfo.iSeriesID <> Enumerations.Series.luSeriesList_ACCORDION_PANEL AndAlso WindowInfo.DV11_CallHeightAnswer = "Custom" AndAlso CSRuleVariableValue(bomRule, New RuleVariable("QV9_Glass_GlassTypeAnswer", RuleVariableTypes.Question, WindowInfo.QV9_Glass_GlassTypeAnswer, RuleSections.[Nothing], "Glass", "Glass Type")) = "LowE-PLUS" OrElse WindowInfo.iSeriesID <> Enumerations.Series.luSeriesList_PULLOUTS AndAlso WindowInfo.iSeriesID <> Enumerations.Series.luSeriesList_ACCORDION_PANEL AndAlso CSRuleVariableValue(bomRule, New RuleVariable("QV9_Glass_GlassTypeAnswer", RuleVariableTypes.Question, WindowInfo.QV9_Glass_GlassTypeAnswer, RuleSections.[Nothing], "Glass", "Glass Type")) = "Custom" Then
            ' Three OR'd branches, each limited to non-pullout, non-accordion series: custom width
            ' with "LowE-PLUS" glass, custom height with "LowE-PLUS" glass, or glass type
            ' "Custom". Width and height are read directly from WindowInfo rather than through
            ' CSRuleVariableValue.
            assemblyName = "PTO"
            sWNAIV = assemblyName
            AddHistoryLogEntryStandardValueRule(84691, sWNAIV, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddWin, BomHistoryTargets.Window, "PTO")
        End If

        'Line: 613
        bomRule.SetMainProperties(70309, 0, 755, Nothing, Nothing, Nothing)

        'Line: 620
        If CSRuleVariableValue(bomRule, New RuleVariable("QV9_Glass_GlassTypeAnswer", RuleVariableTypes.Question, WindowInfo.QV9_Glass_GlassTypeAnswer, RuleSections.[Nothing], "Glass", "Glass Type")) = "Internal Blinds (Raise/Lower, TIlt)" Then
            ' Matches only the exact answer text shown, capitalisation included, and sets "MTS"
            ' under rule 70309, overriding any earlier "PTO".
            assemblyName = "MTS"
            sWNAIV = assemblyName
            AddHistoryLogEntryStandardValueRule(70309, sWNAIV, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddWin, BomHistoryTargets.Window, "MTS")
        End If

        'Line: 640
        If WindowInfo.iSeriesID = Enumerations.Series.luSeriesList_PULLOUTS OrElse WindowInfo.iSeriesID = Enumerations.Series.luSeriesList_ACCORDION_PANEL Then
            ' Pullout and accordion series call helper R84860 here, so for those series its return
            ' value can override the MTS/PTO assignments above. bomRule still carries rule 70309's
            ' properties at this point.
            sWNAIV = GetWindowInstructionValue_Case755_R84860(AssemblyID, InstructionID, sWNAIV, bomRule, GrilleAppInfo, WindowInfo, BomLookupRoutineAttributes)
        End If

        'Line: 650
        bomRule.SetMainProperties(84893, 0, Nothing, Nothing, Nothing, Nothing)

        'Line: 660
        If WindowInfo.iSeriesID <> Enumerations.Series.luSeriesList_PULLOUTS AndAlso WindowInfo.iSeriesID <> Enumerations.Series.luSeriesList_ACCORDION_PANEL AndAlso CSRuleVariableValue(bomRule, New RuleVariable("QV14_UnitType_ShowAdditionalOptionsInternalOnlyAnswer", RuleVariableTypes.Question, WindowInfo.QV14_UnitType_ShowAdditionalOptionsInternalOnlyAnswer, RuleSections.[Nothing], "Unit Type", "Show Additional Options  (Internal Only)")) = "Yes" Then
            ' R84893 runs only for non-pullout, non-accordion windows whose internal-only "show
            ' additional options" question is answered "Yes". The question text inside the
            ' RuleVariable must stay as written.
            sWNAIV = GetWindowInstructionValue_Case755_R84893(AssemblyID, InstructionID, sWNAIV, bomRule, GrilleAppInfo, WindowInfo, BomLookupRoutineAttributes)
        End If

        'Line: 680
        bomRule.SetMainProperties(86268, 0, Nothing, Nothing, Nothing, Nothing)

        'Line: 690
        If CSRuleVariableValue(bomRule, New RuleVariable("QV9_Glass_GlassTypeAnswer", RuleVariableTypes.Question, WindowInfo.QV9_Glass_GlassTypeAnswer, RuleSections.[Nothing], "Glass", "Glass Type")) = "LowE-PLUS" OrElse CSRuleVariableValue(bomRule, New RuleVariable("QV7_Glass_ExteriorPanelGlassTypeAnswer", RuleVariableTypes.Question, WindowInfo.QV7_Glass_ExteriorPanelGlassTypeAnswer, RuleSections.[Nothing], "Glass", "Exterior Panel Glass Type")) = "LowE-PLUS" OrElse CSRuleVariableValue(bomRule, New RuleVariable("QV8_Glass_InteriorPanelGlassTypeAnswer", RuleVariableTypes.Question, WindowInfo.QV8_Glass_InteriorPanelGlassTypeAnswer, RuleSections.[Nothing], "Glass", "Interior Panel Glass Type")) = "LowE-PLUS" OrElse CSRuleVariableValue(bomRule, New RuleVariable("QV9_Glass_GlassTypeAnswer", RuleVariableTypes.Question, WindowInfo.QV9_Glass_GlassTypeAnswer, RuleSections.[Nothing], "Glass", "Glass Type")) = "Prime LowE" Then
            ' R86268 runs when "LowE-PLUS" appears in the main, exterior-panel or interior-panel
            ' glass type, or when the main glass type is "Prime LowE". As the final group, its
            ' helper has the last say over the returned value.
            sWNAIV = GetWindowInstructionValue_Case755_R86268(AssemblyID, InstructionID, sWNAIV, bomRule, GrilleAppInfo, WindowInfo, BomLookupRoutineAttributes)
        End If

        'End of Translated Code
        Return sWNAIV
    End Function

#End Region

End Class
