' BEGIN CHANGEREQUEST ZALDETIA3722

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Cases 43 to 49"

#Region "Complete NonCS case 43"
    ' Parameters:
    '         AWindow         SourceWindow
    '         Integer         AssemblyID      
    'Default Return Value:  true
    Private Function CSAssemblyFiltering_Case43(ByVal SourceWindow As WeltaRia.AWindow, _
                                 ByVal AssemblyID As Integer) As Boolean
        ' bFilterResult is the function's answer: True keeps the assembly and False filters it
        ' out. It starts True, so an assembly that matches no rule below is kept. Every rule that
        ' matches only lowers it to False, so once any rule fires the result stays False for the
        ' rest of the call.
        Dim bFilterResult As Boolean
        bFilterResult = True
        ' 382 Source 
        Dim oSource As WeltaRia.AWindow
        ' oSource is a second reference to SourceWindow. The window info object below is built
        ' from it, and every answer tested in this function is read through that object.
        oSource = SourceWindow

        'Begin of Condition Rule definition 
        Dim bConditionEvaluationResult As Boolean

        ' Conditions for Filtering Rule 1
        ' Condition 1
        Dim WindowInfo_WNAE43Obj As New GeneratedScript_BillOfMaterials.WindowInfo_WNAE43(oSource)
        ' Each rule is evaluated on its own: the flag is reassigned rather than combined with the
        ' previous one, and nothing returns early, so several rules can fire in one call and each
        ' writes its own history entry. Here a door glass family of "No Glass" or "Unanswered"
        ' filters the assembly. The "=" tests are whole-string matches that follow the project's
        ' Option Compare setting.
        bConditionEvaluationResult = WindowInfo_WNAE43Obj.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass"
        If Not (bConditionEvaluationResult) Then
            ' Reached only when the first comparison failed, which gives an OR of the two answers.
            bConditionEvaluationResult = WindowInfo_WNAE43Obj.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered"
        End If
        ' Condition 2
        If bConditionEvaluationResult Then
            bFilterResult = False
            ' Logs the firing rule with the already-lowered bFilterResult and the Filtering
            ' action, so the history shows what excluded this assembly. This runs for every
            ' matching rule, not only the first.
            AddHistoryLogEntryFilterRule(6895, bFilterResult, AssemblyID, -1, -1, -1, _
                BomHistoryActions.Filtering, BomHistoryTargets.FilterRule) ' NO GLASS ONLY VENTS AND SPECIALTY GLASS HAS BEEN ADDED
        End If
        ' Condition 3
        bConditionEvaluationResult = WindowInfo_WNAE43Obj.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass"
        ' Condition 4
        If bConditionEvaluationResult Then
            ' "Bore No Glass" also filters, but it is tested as a separate rule from the pair
            ' above, so an assembly can log only one of the two glass-family entries.
            bFilterResult = False
            AddHistoryLogEntryFilterRule(7615, bFilterResult, AssemblyID, -1, -1, -1, _
                BomHistoryActions.Filtering, BomHistoryTargets.FilterRule) ' NO GLASS/SIDELITE NECESSARY ON DOOR UNIT
        End If

        ' Conditions for Filtering Rule 2
        ' Condition 5
        bConditionEvaluationResult = WindowInfo_WNAE43Obj.QV3_DoorPanel_StandardGlazingMethodAnswer = "Clear Vent"
        ' Start of a long OR chain. Each following test runs only while the flag is still False,
        ' so the first match skips the rest, and a single log entry covers the whole chain
        ' whichever test matched.
        If Not (bConditionEvaluationResult) Then
            bConditionEvaluationResult = WindowInfo_WNAE43Obj.QV3_DoorPanel_StandardGlazingMethodAnswer = "Low E/Argon Vent"
        End If
        ' Conditions for Filtering Rule 3
        If Not (bConditionEvaluationResult) Then
            ' IsNullOrEmpty is checked before StartsWith so that a missing answer yields False
            ' instead of raising NullReferenceException. The prefix test ignores case under the
            ' invariant culture, so an answer beginning "q470" matches as well as one beginning
            ' "Q470".
            bConditionEvaluationResult = (Not String.IsNullOrEmpty(WindowInfo_WNAE43Obj.QV4_DoorPanel_NovatechGlassNameAnswer) AndAlso WindowInfo_WNAE43Obj.QV4_DoorPanel_NovatechGlassNameAnswer.StartsWith("Q470", StringComparison.InvariantCultureIgnoreCase))
        End If
        ' Conditions for Filtering Rule 4
        If Not (bConditionEvaluationResult) Then
            bConditionEvaluationResult = (Not String.IsNullOrEmpty(WindowInfo_WNAE43Obj.QV4_DoorPanel_NovatechGlassNameAnswer) AndAlso WindowInfo_WNAE43Obj.QV4_DoorPanel_NovatechGlassNameAnswer.StartsWith("Q550", StringComparison.InvariantCultureIgnoreCase))
        End If
        ' Conditions for Filtering Rule 5
        If Not (bConditionEvaluationResult) Then
            bConditionEvaluationResult = (Not String.IsNullOrEmpty(WindowInfo_WNAE43Obj.QV4_DoorPanel_NovatechGlassNameAnswer) AndAlso WindowInfo_WNAE43Obj.QV4_DoorPanel_NovatechGlassNameAnswer.StartsWith("Elevation", StringComparison.InvariantCultureIgnoreCase))
        End If
        ' Conditions for Filtering Rule 6
        If Not (bConditionEvaluationResult) Then
            ' The specialty-glass answer is tested for a "Venting" prefix. The sidelite answers
            ' after it repeat the door tests, so a match on either the door panel or the sidelite
            ' panel filters the assembly.
            bConditionEvaluationResult = (Not String.IsNullOrEmpty(WindowInfo_WNAE43Obj.QV5_DoorPanel_SpecialtyGlassNameAnswer) AndAlso WindowInfo_WNAE43Obj.QV5_DoorPanel_SpecialtyGlassNameAnswer.StartsWith("Venting", StringComparison.InvariantCultureIgnoreCase))
        End If
        ' Conditions for Filtering Rule 7
        If Not (bConditionEvaluationResult) Then
            bConditionEvaluationResult = (Not String.IsNullOrEmpty(WindowInfo_WNAE43Obj.QV7_SidelitePanel_SideliteNovatechGlassNameAnswer) AndAlso WindowInfo_WNAE43Obj.QV7_SidelitePanel_SideliteNovatechGlassNameAnswer.StartsWith("Q470", StringComparison.InvariantCultureIgnoreCase))
        End If
        ' Conditions for Filtering Rule 8
        If Not (bConditionEvaluationResult) Then
            bConditionEvaluationResult = (Not String.IsNullOrEmpty(WindowInfo_WNAE43Obj.QV7_SidelitePanel_SideliteNovatechGlassNameAnswer) AndAlso WindowInfo_WNAE43Obj.QV7_SidelitePanel_SideliteNovatechGlassNameAnswer.StartsWith("Q550", StringComparison.InvariantCultureIgnoreCase))
        End If
        ' Conditions for Filtering Rule 9
        If Not (bConditionEvaluationResult) Then
            bConditionEvaluationResult = (Not String.IsNullOrEmpty(WindowInfo_WNAE43Obj.QV7_SidelitePanel_SideliteNovatechGlassNameAnswer) AndAlso WindowInfo_WNAE43Obj.QV7_SidelitePanel_SideliteNovatechGlassNameAnswer.StartsWith("Elevation", StringComparison.InvariantCultureIgnoreCase))
        End If
        ' Conditions for Filtering Rule 10
        If Not (bConditionEvaluationResult) Then
            bConditionEvaluationResult = (Not String.IsNullOrEmpty(WindowInfo_WNAE43Obj.QV8_SidelitePanel_SideliteSpecialtyGlassNameAnswer) AndAlso WindowInfo_WNAE43Obj.QV8_SidelitePanel_SideliteSpecialtyGlassNameAnswer.StartsWith("Venting", StringComparison.InvariantCultureIgnoreCase))
        End If
        ' Evaluate Filtering Rule Control Conditions
        If bConditionEvaluationResult Then
            ' Reached if any vent, prefix or specialty test above matched.
            bFilterResult = False
            AddHistoryLogEntryFilterRule(49081, bFilterResult, AssemblyID, -1, -1, -1, _
                BomHistoryActions.Filtering, BomHistoryTargets.FilterRule) ' DO NOT REPORT ANY GLASS 
        End If

        ' Conditions for Filtering Rule 2
        ' Condition 5
        bConditionEvaluationResult = WindowInfo_WNAE43Obj.iPType <> ProductTypes.DoorPanel _
          AndAlso (WindowInfo_WNAE43Obj.QV9_DoorPanel_GlassMouldingAnswer = "No Glass Moulding")
        ' Both moulding tests require the product type to differ from DoorPanel, so for a door
        ' panel neither can fire whatever the moulding answer is. For any other type, "No Glass
        ' Moulding" or "Unanswered" fires this rule.
        If Not bConditionEvaluationResult Then
            bConditionEvaluationResult = WindowInfo_WNAE43Obj.iPType <> ProductTypes.DoorPanel _
                                     AndAlso (WindowInfo_WNAE43Obj.QV9_DoorPanel_GlassMouldingAnswer = "Unanswered")
        End If
        If bConditionEvaluationResult Then
            ' No trailing remark is attached to this log call, but it records the rule the same
            ' way as the others.
            bFilterResult = False
            AddHistoryLogEntryFilterRule(54356, bFilterResult, AssemblyID, -1, -1, -1, _
                BomHistoryActions.Filtering, BomHistoryTargets.FilterRule)
        End If
        ' Condition 6
        bConditionEvaluationResult = WindowInfo_WNAE43Obj.iPType <> ProductTypes.DoorPanel _
            AndAlso (WindowInfo_WNAE43Obj.QV9_DoorPanel_GlassMouldingAnswer = "Craftsman Flushmount (for 3/4"" Glass)")
        ' Carries the same product-type guard as above, here applied to the craftsman flush-mount
        ' answer. The doubled quote inside the literal is VB's escape for one quote character, so
        ' the answer must contain 3/4" with a single quote to match.
        If bConditionEvaluationResult Then
            bFilterResult = False
            AddHistoryLogEntryFilterRule(68917, bFilterResult, AssemblyID, -1, -1, -1, _
                BomHistoryActions.Filtering, BomHistoryTargets.FilterRule)
        End If

        ' Condition 12
        bConditionEvaluationResult = WindowInfo_WNAE43Obj.QV10_DoorPanel_PanelNeededAnswer = "None"
        ' The panel-needed rule filters every listed answer and ignores all others. In this case
        ' the list is None, Panel 1, Panel 2 and Panel 4. An answer of "Panel 3" leaves the flag
        ' False, so this rule does not fire, while "Panel 2" fires it.
        If Not (bConditionEvaluationResult) Then
            bConditionEvaluationResult = WindowInfo_WNAE43Obj.QV10_DoorPanel_PanelNeededAnswer = "Panel 1"
        End If
        If Not (bConditionEvaluationResult) Then
            bConditionEvaluationResult = WindowInfo_WNAE43Obj.QV10_DoorPanel_PanelNeededAnswer = "Panel 2"
        End If
        If Not (bConditionEvaluationResult) Then
            bConditionEvaluationResult = WindowInfo_WNAE43Obj.QV10_DoorPanel_PanelNeededAnswer = "Panel 4"
        End If
        ' Condition 13
        If bConditionEvaluationResult Then
            ' Same log pattern as above. By this point the result may already be False from an
            ' earlier rule, in which case this only adds another entry.
            bFilterResult = False
            AddHistoryLogEntryFilterRule(74057, bFilterResult, AssemblyID, -1, -1, -1, _
                BomHistoryActions.Filtering, BomHistoryTargets.FilterRule) ' DO NOT REPORT ANY SASH -- SEE DEFAULT VALUES !!!
        End If

        ' Condition 15
        bConditionEvaluationResult = WindowInfo_WNAE43Obj.QV12_UnitType_UnitTypeAnswer <> "Complete Unit"
        ' The unit-type rule is an AND of inequalities: it fires for any answer outside Complete
        ' Unit, Slab Only, Glass Only, Glass Moulding Only and Panel Only. "Sweep" passes every
        ' inequality and so filters the assembly here. A Nothing answer also fires, because VB
        ' compares Nothing as an empty string, which differs from all five.
        bConditionEvaluationResult = bConditionEvaluationResult AndAlso (WindowInfo_WNAE43Obj.QV12_UnitType_UnitTypeAnswer <> "Slab Only")
        bConditionEvaluationResult = bConditionEvaluationResult AndAlso (WindowInfo_WNAE43Obj.QV12_UnitType_UnitTypeAnswer <> "Glass Only")
        bConditionEvaluationResult = bConditionEvaluationResult AndAlso (WindowInfo_WNAE43Obj.QV12_UnitType_UnitTypeAnswer <> "Glass Moulding Only")
        bConditionEvaluationResult = bConditionEvaluationResult AndAlso (WindowInfo_WNAE43Obj.QV12_UnitType_UnitTypeAnswer <> "Panel Only")
        ' Condition 16
        If bConditionEvaluationResult Then
            ' As the last rule, this filters an assembly with an unlisted unit type even when
            ' every earlier rule left it kept.
            bFilterResult = False
            AddHistoryLogEntryFilterRule(74196, bFilterResult, AssemblyID, -1, -1, -1, _
                BomHistoryActions.Filtering, BomHistoryTargets.FilterRule) ' DO NOT REPORT ASSEMBLY !!!
        End If
        ' End of Condition Rule definition

        Return bFilterResult
    End Function

#Region "Class Definition for Window Case 43"

#End Region
#End Region
#Region "Complete NonCS case 44"
    ' Parameters:
    '         AWindow         SourceWindow
    '         Integer         AssemblyID      
    'Default Return Value:  true
    Private Function CSAssemblyFiltering_Case44(ByVal SourceWindow As WeltaRia.AWindow, _
                                 ByVal AssemblyID As Integer) As Boolean
        ' Same rule sequence as case 43, with its own log identifiers and a different panel-needed
        ' list below. The result starts True and can only be lowered.
        Dim bFilterResult As Boolean
        bFilterResult = True
        ' 383 Source 
        Dim oSource As WeltaRia.AWindow
        oSource = SourceWindow

        'Begin of Condition Rule definition 
        Dim bConditionEvaluationResult As Boolean

        ' Conditions for Filtering Rule 1
        ' Condition 1
        Dim WindowInfo_WNAE44Obj As New GeneratedScript_BillOfMaterials.WindowInfo_WNAE44(oSource)
        ' A door glass family of "No Glass" or "Unanswered" filters, exactly as in case 43.
        bConditionEvaluationResult = WindowInfo_WNAE44Obj.QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass"
        If Not (bConditionEvaluationResult) Then
            bConditionEvaluationResult = WindowInfo_WNAE44Obj.QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered"
        End If
        ' Condition 2
        If bConditionEvaluationResult Then
            bFilterResult = False
            AddHistoryLogEntryFilterRule(6897, bFilterResult, AssemblyID, -1, -1, -1, _
                BomHistoryActions.Filtering, BomHistoryTargets.FilterRule) ' NO GLASS ONLY VENTS AND SPECIALTY GLASS HAS BEEN ADDED
        End If
        ' Condition 3
        bConditionEvaluationResult = WindowInfo_WNAE44Obj.QV2_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass"
        ' Condition 4
        If bConditionEvaluationResult Then
            bFilterResult = False
            AddHistoryLogEntryFilterRule(7617, bFilterResult, AssemblyID, -1, -1, -1, _
                BomHistoryActions.Filtering, BomHistoryTargets.FilterRule) ' NO GLASS/SIDELITE NECESSARY ON DOOR UNIT
        End If

        ' Conditions for Filtering Rule 2
        ' Condition 5
        bConditionEvaluationResult = WindowInfo_WNAE44Obj.QV3_DoorPanel_StandardGlazingMethodAnswer = "Clear Vent"
        If Not (bConditionEvaluationResult) Then
            bConditionEvaluationResult = WindowInfo_WNAE44Obj.QV3_DoorPanel_StandardGlazingMethodAnswer = "Low E/Argon Vent"
        End If
        ' Conditions for Filtering Rule 3
        If Not (bConditionEvaluationResult) Then
            ' The null-or-empty guard comes before StartsWith for the same reason as in case 43: a
            ' missing answer must evaluate to False rather than throw.
            bConditionEvaluationResult = (Not String.IsNullOrEmpty(WindowInfo_WNAE44Obj.QV4_DoorPanel_NovatechGlassNameAnswer) AndAlso WindowInfo_WNAE44Obj.QV4_DoorPanel_NovatechGlassNameAnswer.StartsWith("Q470", StringComparison.InvariantCultureIgnoreCase))
        End If
        ' Conditions for Filtering Rule 4
        If Not (bConditionEvaluationResult) Then
            bConditionEvaluationResult = (Not String.IsNullOrEmpty(WindowInfo_WNAE44Obj.QV4_DoorPanel_NovatechGlassNameAnswer) AndAlso WindowInfo_WNAE44Obj.QV4_DoorPanel_NovatechGlassNameAnswer.StartsWith("Q550", StringComparison.InvariantCultureIgnoreCase))
        End If
        ' Conditions for Filtering Rule 5
        If Not (bConditionEvaluationResult) Then
            bConditionEvaluationResult = (Not String.IsNullOrEmpty(WindowInfo_WNAE44Obj.QV4_DoorPanel_NovatechGlassNameAnswer) AndAlso WindowInfo_WNAE44Obj.QV4_DoorPanel_NovatechGlassNameAnswer.StartsWith("Elevation", StringComparison.InvariantCultureIgnoreCase))
        End If
        ' Conditions for Filtering Rule 6
        If Not (bConditionEvaluationResult) Then
            bConditionEvaluationResult = (Not String.IsNullOrEmpty(WindowInfo_WNAE44Obj.QV5_DoorPanel_SpecialtyGlassNameAnswer) AndAlso WindowInfo_WNAE44Obj.QV5_DoorPanel_SpecialtyGlassNameAnswer.StartsWith("Venting", StringComparison.InvariantCultureIgnoreCase))
        End If
        ' Conditions for Filtering Rule 7
        If Not (bConditionEvaluationResult) Then
            bConditionEvaluationResult = (Not String.IsNullOrEmpty(WindowInfo_WNAE44Obj.QV7_SidelitePanel_SideliteNovatechGlassNameAnswer) AndAlso WindowInfo_WNAE44Obj.QV7_SidelitePanel_SideliteNovatechGlassNameAnswer.StartsWith("Q470", StringComparison.InvariantCultureIgnoreCase))
        End If
        ' Conditions for Filtering Rule 8
        If Not (bConditionEvaluationResult) Then
            bConditionEvaluationResult = (Not String.IsNullOrEmpty(WindowInfo_WNAE44Obj.QV7_SidelitePanel_SideliteNovatechGlassNameAnswer) AndAlso WindowInfo_WNAE44Obj.QV7_SidelitePanel_SideliteNovatechGlassNameAnswer.StartsWith("Q550", StringComparison.InvariantCultureIgnoreCase))
        End If
        ' Conditions for Filtering Rule 9
        If Not (bConditionEvaluationResult) Then
            bConditionEvaluationResult = (Not String.IsNullOrEmpty(WindowInfo_WNAE44Obj.QV7_SidelitePanel_SideliteNovatechGlassNameAnswer) AndAlso WindowInfo_WNAE44Obj.QV7_SidelitePanel_SideliteNovatechGlassNameAnswer.StartsWith("Elevation", StringComparison.InvariantCultureIgnoreCase))
        End If
        ' Conditions for Filtering Rule 10
        If Not (bConditionEvaluationResult) Then
            bConditionEvaluationResult = (Not String.IsNullOrEmpty(WindowInfo_WNAE44Obj.QV8_SidelitePanel_SideliteSpecialtyGlassNameAnswer) AndAlso WindowInfo_WNAE44Obj.QV8_SidelitePanel_SideliteSpecialtyGlassNameAnswer.StartsWith("Venting", StringComparison.InvariantCultureIgnoreCase))
        End If
        ' Evaluate Filtering Rule Control Conditions
        If bConditionEvaluationResult Then
            bFilterResult = False
            ' One entry is logged for the whole vent-and-prefix chain, whichever test in it
            ' matched.
            AddHistoryLogEntryFilterRule(49091, bFilterResult, AssemblyID, -1, -1, -1, _
                BomHistoryActions.Filtering, BomHistoryTargets.FilterRule) ' DO NOT REPORT ANY GLASS 
        End If

        ' Conditions for Filtering Rule 2
        ' Condition 5
        bConditionEvaluationResult = WindowInfo_WNAE44Obj.iPType <> ProductTypes.DoorPanel _
          AndAlso (WindowInfo_WNAE44Obj.QV9_DoorPanel_GlassMouldingAnswer = "No Glass Moulding")
        If Not bConditionEvaluationResult Then
            bConditionEvaluationResult = WindowInfo_WNAE44Obj.iPType <> ProductTypes.DoorPanel _
                                     AndAlso (WindowInfo_WNAE44Obj.QV9_DoorPanel_GlassMouldingAnswer = "Unanswered")
        End If
        If bConditionEvaluationResult Then
            bFilterResult = False
            AddHistoryLogEntryFilterRule(54358, bFilterResult, AssemblyID, -1, -1, -1, _
                BomHistoryActions.Filtering, BomHistoryTargets.FilterRule)
        End If
        ' Condition 6
        bConditionEvaluationResult = WindowInfo_WNAE44Obj.iPType <> ProductTypes.DoorPanel _
            AndAlso (WindowInfo_WNAE44Obj.QV9_DoorPanel_GlassMouldingAnswer = "Craftsman Flushmount (for 3/4"" Glass)")
        If bConditionEvaluationResult Then
            bFilterResult = False
            AddHistoryLogEntryFilterRule(68918, bFilterResult, AssemblyID, -1, -1, -1, _
                BomHistoryActions.Filtering, BomHistoryTargets.FilterRule)
        End If

        ' Condition 12
        bConditionEvaluationResult = WindowInfo_WNAE44Obj.QV10_DoorPanel_PanelNeededAnswer = "None"
        If Not (bConditionEvaluationResult) Then
            bConditionEvaluationResult = WindowInfo_WNAE44Obj.QV10_DoorPanel_PanelNeededAnswer = "Panel 1"
        End If
        If Not (bConditionEvaluationResult) Then
            bConditionEvaluationResult = WindowInfo_WNAE44Obj.QV10_DoorPanel_PanelNeededAnswer = "Panel 2"
        End If
        If Not (bConditionEvaluationResult) Then
            ' Unlike case 43, this list includes "Panel 3" and omits "Panel 4", so "Panel 4" keeps
            ' the assembly through this rule while "Panel 3" filters it.
            bConditionEvaluationResult = WindowInfo_WNAE44Obj.QV10_DoorPanel_PanelNeededAnswer = "Panel 3"
        End If
        ' Condition 13
        If bConditionEvaluationResult Then
            bFilterResult = False
            AddHistoryLogEntryFilterRule(74058, bFilterResult, AssemblyID, -1, -1, -1, _
                BomHistoryActions.Filtering, BomHistoryTargets.FilterRule) ' DO NOT REPORT ANY SASH -- SEE DEFAULT VALUES !!!
        End If

        ' Condition 15
        bConditionEvaluationResult = WindowInfo_WNAE44Obj.QV12_UnitType_UnitTypeAnswer <> "Complete Unit"
        ' The allowed set is the same as in case 43. "Sweep" is absent from it, so a "Sweep" unit
        ' is filtered here, unlike in cases 30 and 31.
        bConditionEvaluationResult = bConditionEvaluationResult AndAlso (WindowInfo_WNAE44Obj.QV12_UnitType_UnitTypeAnswer <> "Slab Only")
        bConditionEvaluationResult = bConditionEvaluationResult AndAlso (WindowInfo_WNAE44Obj.QV12_UnitType_UnitTypeAnswer <> "Glass Only")
        bConditionEvaluationResult = bConditionEvaluationResult AndAlso (WindowInfo_WNAE44Obj.QV12_UnitType_UnitTypeAnswer <> "Glass Moulding Only")
        bConditionEvaluationResult = bConditionEvaluationResult AndAlso (WindowInfo_WNAE44Obj.QV12_UnitType_UnitTypeAnswer <> "Panel Only")
        ' Condition 16
        If bConditionEvaluationResult Then
            bFilterResult = False
            AddHistoryLogEntryFilterRule(74197, bFilterResult, AssemblyID, -1, -1, -1, _
                BomHistoryActions.Filtering, BomHistoryTargets.FilterRule) ' DO NOT REPORT ASSEMBLY !!!
        End If
        ' End of Condition Rule definition

        Return bFilterResult
    End Function

#Region "Class Definition for Window Case 44"

#End Region
#End Region
#Region "Complete NonCS case 45"
    ' Parameters:
    '         AWindow         SourceWindow
    '         Integer         AssemblyID      
    'Default Return Value:  true
    Private Function CSAssemblyFiltering_Case45(ByVal SourceWindow As WeltaRia.AWindow, _
                                 ByVal AssemblyID As Integer) As Boolean
        ' Case 45 decides from the window's grille app and a custom condition rather than from
        ' panel answers. The result starts True.
        Dim bFilterResult As Boolean
        bFilterResult = True
        ' 384 Source 
        Dim oSourceGrilleApp As WeltaRia.AGrilleApp
        Dim oGrilleAppInfo_WNAE45Obj As GeneratedScript_BillOfMaterials.GrilleAppInfo_WNAE45

        Dim oSource As WeltaRia.AWindow
        oSource = SourceWindow
        ' SourceWindow must not be Nothing, because its Grilleapp property is read directly on the
        ' next step. This Nothing assignment is immediately replaced.
        oSourceGrilleApp = Nothing

        ' The grille app is wrapped once in an info object, and that object's iGAI value is what
        ' both rules below test.
        oSourceGrilleApp = oSource.Grilleapp
        ' Create GrilleAppInfo object
        oGrilleAppInfo_WNAE45Obj = New GeneratedScript_BillOfMaterials.GrilleAppInfo_WNAE45(oSourceGrilleApp)

        'Begin of Condition Rule definition 
        Dim bConditionEvaluationResult As Boolean

        ' Conditions for Filtering Rule 1
        Dim WindowInfo_WNAE45Obj As New GeneratedScript_BillOfMaterials.WindowInfo_WNAE45(oSource)
        ' Condition 2
        bConditionEvaluationResult = oGrilleAppInfo_WNAE45Obj.iGAI = 0
        ' An iGAI of 0 or 10 filters the assembly.
        If Not (bConditionEvaluationResult) Then
            bConditionEvaluationResult = oGrilleAppInfo_WNAE45Obj.iGAI = 10
        End If
        ' Condition 3
        If bConditionEvaluationResult Then
            bFilterResult = False
            ' Logged only when iGAI is 0 or 10. The second rule below is evaluated regardless.
            AddHistoryLogEntryFilterRule(10941, bFilterResult, AssemblyID, -1, -1, -1, _
                BomHistoryActions.Filtering, BomHistoryTargets.FilterRule) ' GA IS INSIDE (DEPRESSED)
        End If

        ' Condition 5
        bConditionEvaluationResult = oGrilleAppInfo_WNAE45Obj.iGAI <> 6
        ' The second rule consults the custom condition only when iGAI is neither 6 nor 7. Values
        ' 0 and 10 also pass this test, so the custom condition runs for them too, and it can log
        ' a second entry. With iGAI 6 the flag is False, the custom condition is skipped, and this
        ' rule does not fire.
        bConditionEvaluationResult = bConditionEvaluationResult AndAlso (oGrilleAppInfo_WNAE45Obj.iGAI <> 7)
        ' Condition 6
        If bConditionEvaluationResult Then
            ' Lazy caching: CustomCondition runs only while the CFNotSet flag is True. Its result
            ' is stored in CF_A36I873Cpto and the flag is cleared. Because the info object is
            ' created inside this call, the cached value lasts only for this call.
            If WindowInfo_WNAE45Obj.CFNotSet_A36I873Cpto Then
                ' CustomCondition receives the condition's key string and the original
                ' SourceWindow wrapped in a parameter object. Its Boolean result alone decides
                ' this rule once iGAI has passed.
                WindowInfo_WNAE45Obj.CF_A36I873Cpto = CustomCondition("A36I873Cpto", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                WindowInfo_WNAE45Obj.CFNotSet_A36I873Cpto = False
            End If
            ' The cached value becomes the rule's outcome. A True result fires the filter below.
            bConditionEvaluationResult = WindowInfo_WNAE45Obj.CF_A36I873Cpto
        End If
        If bConditionEvaluationResult Then
            bFilterResult = False
            AddHistoryLogEntryFilterRule(70591, bFilterResult, AssemblyID, -1, -1, -1, _
                BomHistoryActions.Filtering, BomHistoryTargets.FilterRule)
        End If
        ' End of Condition Rule definition

        Return bFilterResult
    End Function

#Region "Class Definition for GrilleApp Case 45"

#End Region

#Region "Class Definition for Window Case 45"

#End Region

#End Region

#End Region

#Region "Window Cases 27 - 31"

#Region "Complete NonCS case 29"
    ' Parameters:
    '         AWindow         SourceWindow
    '         Integer         AssemblyID      
    'Default Return Value:  true
    Private Function CSAssemblyFiltering_Case29(ByVal SourceWindow As WeltaRia.AWindow, _
                                 ByVal AssemblyID As Integer) As Boolean
        ' In case 29 the order of rules matters, because the second rule can raise the result back
        ' to True.
        Dim bFilterResult As Boolean
        bFilterResult = True
        ' 188 Source 
        Dim oSource As WeltaRia.AWindow
        oSource = SourceWindow

        'Begin of Condition Rule definition 
        Dim bConditionEvaluationResult As Boolean

        ' Conditions for Filtering Rule 1
        Dim WindowInfo_WNAE29Obj As New GeneratedScript_BillOfMaterials.WindowInfo_WNAE29(oSource)
        ' Condition 2
        bConditionEvaluationResult = True
        ' Condition 3
        If bConditionEvaluationResult Then
            ' Condition 2 is the constant True, so this first rule always fires. Every call sets
            ' the result to False and logs this entry before the rules below run.
            bFilterResult = False
            AddHistoryLogEntryFilterRule(495, bFilterResult, AssemblyID, -1, -1, -1, _
                BomHistoryActions.Filtering, BomHistoryTargets.FilterRule) ' NO MULLION MOULD WITH BOX-BOX

        End If

        ' Condition 5
        If WindowInfo_WNAE29Obj.CFNotSet_A11I517C1 Then
            ' Same caching pattern as elsewhere: the custom condition is computed once per call
            ' and kept on the info object.
            WindowInfo_WNAE29Obj.CF_A11I517C1 = CustomCondition("A11I517C1", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
            WindowInfo_WNAE29Obj.CFNotSet_A11I517C1 = False
        End If
        ' Negated, so when the custom condition returns False, the next block restores the result.
        bConditionEvaluationResult = Not (WindowInfo_WNAE29Obj.CF_A11I517C1)
        ' Condition 6
        If bConditionEvaluationResult Then
            ' The only assignment in the document that sets bFilterResult back to True. It is
            ' logged with the NoFiltering action, so the history records that the unconditional
            ' rule above was reversed.
            bFilterResult = True
            AddHistoryLogEntryFilterRule(7145, bFilterResult, AssemblyID, -1, -1, -1, _
                BomHistoryActions.NoFiltering, BomHistoryTargets.FilterRule) ' Box-Box requires Mullion

        End If

        ' Conditions for Filtering Rule 2
        ' Condition 8
        bConditionEvaluationResult = WindowInfo_WNAE29Obj.QV2_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular"
        ' Condition 9
        If bConditionEvaluationResult Then
            ' A separate custom condition, cached with its own flag. It is evaluated only when the
            ' mulling method is "Box to Box - Modular"; for any other answer it is never called.
            If WindowInfo_WNAE29Obj.CFNotSet_A11I706C1 Then
                WindowInfo_WNAE29Obj.CF_A11I706C1 = CustomCondition("A11I706C1", New WeltaRia.PKLibrary.NonCS_BillOfMaterials.CustomWindowBOMExclusionConditionParam(SourceWindow))
                WindowInfo_WNAE29Obj.CFNotSet_A11I706C1 = False
            End If
            ' For a box-to-box answer, the rule fires only if this custom condition returns True.
            bConditionEvaluationResult = WindowInfo_WNAE29Obj.CF_A11I706C1
        End If
        ' Condition 10
        If Not (bConditionEvaluationResult) Then
            ' "Double-Jamb Continuous" fires the rule with no custom condition. This test is
            ' reached whenever the box-to-box test left the flag False, including when box-to-box
            ' matched but its custom condition failed; it cannot match in that case.
            bConditionEvaluationResult = WindowInfo_WNAE29Obj.QV2_UnitType_MullingConstructionMethodAnswer = "Double-Jamb Continuous"
        End If
        ' Evaluate Filtering Rule Control Conditions
        If bConditionEvaluationResult Then
            ' This final rule can lower the result again after the reversal above. Traces: if the
            ' first custom condition is False and the method is "Double-Jamb Continuous", the
            ' result goes False, True, False. If it is False and the method is anything else that
            ' fails box-to-box, the result ends True. If it is True, the result stays False.
            bFilterResult = False
            AddHistoryLogEntryFilterRule(26838, bFilterResult, AssemblyID, -1, -1, -1, _
                BomHistoryActions.Filtering, BomHistoryTargets.FilterRule)
        End If

        ' End of Condition Rule definition

        Return bFilterResult
    End Function

#Region "Class Definition for Window Case 29"

#End Region
#End Region
#Region "Complete NonCS case 30"
    ' Parameters:
    '         AWindow         SourceWindow
    '         Integer         AssemblyID      
    'Default Return Value:  true
    Private Function CSAssemblyFiltering_Case30(ByVal SourceWindow As WeltaRia.AWindow, _
                                 ByVal AssemblyID As Integer) As Boolean
        ' Case 30 applies two independent rules, one on the panel-needed answer and one on the
        ' unit type. The result starts True.
        Dim bFilterResult As Boolean
        bFilterResult = True
        ' 272 Source 
        Dim oSource As WeltaRia.AWindow
        oSource = SourceWindow

        'Begin of Condition Rule definition 
        Dim bConditionEvaluationResult As Boolean

        ' Conditions for Filtering Rule 1
        ' Condition 1
        Dim WindowInfo_WNAE30Obj As New GeneratedScript_BillOfMaterials.WindowInfo_WNAE30(oSource)
        ' This case filters None, Panel 1, Panel 3 and Panel 4, so "Panel 2" is the listed-panel
        ' answer that survives this rule.
        bConditionEvaluationResult = WindowInfo_WNAE30Obj.QV2_DoorPanel_PanelNeededAnswer = "None"
        If Not (bConditionEvaluationResult) Then
            bConditionEvaluationResult = WindowInfo_WNAE30Obj.QV2_DoorPanel_PanelNeededAnswer = "Panel 1"
        End If
        If Not (bConditionEvaluationResult) Then
            bConditionEvaluationResult = WindowInfo_WNAE30Obj.QV2_DoorPanel_PanelNeededAnswer = "Panel 3"
        End If
        If Not (bConditionEvaluationResult) Then
            bConditionEvaluationResult = WindowInfo_WNAE30Obj.QV2_DoorPanel_PanelNeededAnswer = "Panel 4"
        End If
        ' Condition 2
        If bConditionEvaluationResult Then
            ' Logs the panel rule. The unit-type rule below still runs and can add its own entry.
            bFilterResult = False
            AddHistoryLogEntryFilterRule(54201, bFilterResult, AssemblyID, -1, -1, -1, _
                BomHistoryActions.Filtering, BomHistoryTargets.FilterRule) ' DO NOT REPORT ANY SASH -- SEE DEFAULT VALUES !!!

        End If

        ' Condition 4
        bConditionEvaluationResult = WindowInfo_WNAE30Obj.QV4_UnitType_UnitTypeAnswer <> "Complete Unit"
        ' The allowed unit types here include "Sweep" but not "Panel Only", which is the reverse
        ' of cases 43 and 44. A "Panel Only" unit is therefore filtered in this case.
        bConditionEvaluationResult = bConditionEvaluationResult AndAlso (WindowInfo_WNAE30Obj.QV4_UnitType_UnitTypeAnswer <> "Slab Only")
        bConditionEvaluationResult = bConditionEvaluationResult AndAlso (WindowInfo_WNAE30Obj.QV4_UnitType_UnitTypeAnswer <> "Sweep")
        bConditionEvaluationResult = bConditionEvaluationResult AndAlso (WindowInfo_WNAE30Obj.QV4_UnitType_UnitTypeAnswer <> "Glass Only")
        bConditionEvaluationResult = bConditionEvaluationResult AndAlso (WindowInfo_WNAE30Obj.QV4_UnitType_UnitTypeAnswer <> "Glass Moulding Only")
        ' Condition 5
        If bConditionEvaluationResult Then
            bFilterResult = False
            ' Any answer outside the five allowed types, including a Nothing answer compared as an
            ' empty string, reaches this log and filters the assembly.
            AddHistoryLogEntryFilterRule(54393, bFilterResult, AssemblyID, -1, -1, -1, _
                BomHistoryActions.Filtering, BomHistoryTargets.FilterRule) ' DO NOT REPORT ASSEMBLY !!!
        End If
        ' End of Condition Rule definition

        Return bFilterResult
    End Function

#Region "Class Definition for Window Case 30"

#End Region
#End Region
#Region "Complete NonCS case 31"
    ' Parameters:
    '         AWindow         SourceWindow
    '         Integer         AssemblyID      
    'Default Return Value:  true
    Private Function CSAssemblyFiltering_Case31(ByVal SourceWindow As WeltaRia.AWindow, _
                                 ByVal AssemblyID As Integer) As Boolean
        ' Case 31 runs the same two kinds of check as case 30, but in the opposite order. Neither
        ' check reads the other's result, so the order changes only the order of history entries.
        Dim bFilterResult As Boolean
        bFilterResult = True
        ' 276 Source 
        Dim oSource As WeltaRia.AWindow
        oSource = SourceWindow

        'Begin of Condition Rule definition 
        Dim bConditionEvaluationResult As Boolean

        ' Conditions for Filtering Rule 1
        ' Condition 1
        Dim WindowInfo_WNAE31Obj As New GeneratedScript_BillOfMaterials.WindowInfo_WNAE31(oSource)
        ' The allowed set matches case 30: "Sweep" keeps the assembly and "Panel Only" filters it.
        bConditionEvaluationResult = WindowInfo_WNAE31Obj.QV2_UnitType_UnitTypeAnswer <> "Complete Unit"
        bConditionEvaluationResult = bConditionEvaluationResult AndAlso (WindowInfo_WNAE31Obj.QV2_UnitType_UnitTypeAnswer <> "Slab Only")
        bConditionEvaluationResult = bConditionEvaluationResult AndAlso (WindowInfo_WNAE31Obj.QV2_UnitType_UnitTypeAnswer <> "Sweep")
        bConditionEvaluationResult = bConditionEvaluationResult AndAlso (WindowInfo_WNAE31Obj.QV2_UnitType_UnitTypeAnswer <> "Glass Only")
        bConditionEvaluationResult = bConditionEvaluationResult AndAlso (WindowInfo_WNAE31Obj.QV2_UnitType_UnitTypeAnswer <> "Glass Moulding Only")
        ' Condition 2
        If bConditionEvaluationResult Then
            bFilterResult = False
            AddHistoryLogEntryFilterRule(54398, bFilterResult, AssemblyID, -1, -1, -1, _
                BomHistoryActions.Filtering, BomHistoryTargets.FilterRule) ' DO NOT REPORT ASSEMBLY !!!

        End If

        ' Condition 4
        bConditionEvaluationResult = WindowInfo_WNAE31Obj.QV4_DoorPanel_PanelNeededAnswer = "None"
        ' This list is None, Panel 1, Panel 2 and Panel 4, so "Panel 3" keeps the assembly through
        ' this rule, unlike case 30 where "Panel 2" does.
        If Not (bConditionEvaluationResult) Then
            bConditionEvaluationResult = WindowInfo_WNAE31Obj.QV4_DoorPanel_PanelNeededAnswer = "Panel 1"
        End If
        If Not (bConditionEvaluationResult) Then
            bConditionEvaluationResult = WindowInfo_WNAE31Obj.QV4_DoorPanel_PanelNeededAnswer = "Panel 2"
        End If
        If Not (bConditionEvaluationResult) Then
            bConditionEvaluationResult = WindowInfo_WNAE31Obj.QV4_DoorPanel_PanelNeededAnswer = "Panel 4"
        End If
        ' Condition 5
        If bConditionEvaluationResult Then
            ' Logs the panel rule. The result is False if either this rule or the unit-type rule
            ' above fired.
            bFilterResult = False
            AddHistoryLogEntryFilterRule(54208, bFilterResult, AssemblyID, -1, -1, -1, _
                BomHistoryActions.Filtering, BomHistoryTargets.FilterRule) ' DO NOT REPORT ANY SASH -- SEE DEFAULT VALUES !!!
        End If
        ' End of Condition Rule definition

        Return bFilterResult
    End Function

#Region "Class Definition for Window Case 31"

#End Region
#End Region

#End Region

End Class
' END CHANGEREQUEST ZALDETIA3722
