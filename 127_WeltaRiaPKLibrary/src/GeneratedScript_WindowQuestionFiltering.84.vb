Imports System.Collections.Generic
Imports ZALDETIA.DataObjects
Imports ZALDETIA.DataObjectInterfaces
Imports ZALDETIA.Services
Imports ZALDETIA.ServiceInterfaces
Imports WeltaRia.SharedLibrary
Imports WeltaRia.PKLibrary.PKConstants

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits WeltaRia.PKLibrary.NonCS_WindowQuestionFiltering


    ''' <summary>
    ''' Hides the "Yes" answer of Spacer Bar Included for triple glazing on iGAI 6 or 7. The
    ''' number logged to history, 66834, is not the one in the method name.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GrilleAppQuestionFiltering_R66835(ByVal SourceGA As WeltaRia.AGrilleApp, ByVal gaProps As GrilleAppInfo_GAF, ByVal winProps As WindowInfo_GAF)
        ' The sidelite question and the main glass question spell triple glazing differently,
        ' "Triple Sealed Unit" and "Triple - Sealed Unit". Each is compared exactly, so each
        ' spelling must match its own answer text. Either question alone is enough, and iGAI
        ' must be 6 or 7 in both cases.
        If ((((((((winProps.QV21_SidelitePanel_SideliteStandardGlazingMethodAnswer = "Triple Sealed Unit") AndAlso (gaProps.iGAI = 6))) OrElse (((winProps.QV21_SidelitePanel_SideliteStandardGlazingMethodAnswer = "Triple Sealed Unit") AndAlso (gaProps.iGAI = 7)))) OrElse (((winProps.QV23_Glass_GlazingMethodAnswer = "Triple - Sealed Unit") AndAlso (gaProps.iGAI = 7)))) OrElse (((winProps.QV23_Glass_GlazingMethodAnswer = "Triple - Sealed Unit") AndAlso (gaProps.iGAI = 6)))))) Then
            ' The question can be absent for a grille app. Then nothing is hidden and no
            ' history entry is written.
            If gaProps.Q24_ga_SpacerBarIncluded IsNot Nothing Then
                ' Hide the option(s).
                gaProps.Q24_ga_SpacerBarIncluded.Answers.SetVisible(False, "Yes")
                ' History is written only after the option has been changed, and only when the
                ' config allows viewing it. Turning viewing off does not stop the hiding.
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' If interface can display History, add a list entry the QAScriptHistory collection.
                    SharedLibrary.AddQAScriptHistory(66834, "Grilles", "Spacer Bar Included", "Yes", SharedLibrary.QAHistoryActions.HideOption, "", winProps.oWindow)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hides "Yes" on Spacer Bar Included with no condition, and logs the change under 90024.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GrilleAppQuestionFiltering_R90023(ByVal SourceGA As WeltaRia.AGrilleApp, ByVal gaProps As GrilleAppInfo_GAF, ByVal winProps As WindowInfo_GAF)
        ' This condition is always true, so every call hides "Yes" on the spacer bar question
        ' whenever that question exists.
        If True Then
            If gaProps.Q24_ga_SpacerBarIncluded IsNot Nothing Then
                ' Hide the option(s).
                gaProps.Q24_ga_SpacerBarIncluded.Answers.SetVisible(False, "Yes")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' If interface can display History, add a list entry the QAScriptHistory collection.
                    SharedLibrary.AddQAScriptHistory(90024, "Grilles", "Spacer Bar Included", "Yes", SharedLibrary.QAHistoryActions.HideOption, "", winProps.oWindow)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Routes by product type to one of two spacer bar rules.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GrilleAppQuestionFiltering_R90476(ByVal SourceGA As WeltaRia.AGrilleApp, ByVal gaProps As GrilleAppInfo_GAF, ByVal winProps As WindowInfo_GAF)
        ' This test is the exact complement of the one below, so for any iPType exactly one of
        ' R90479 and R90477 runs. If the set 24, 25, 26 changes here but not below, both rules
        ' would run, or neither.
        If ((Not (winProps.iPType = 24) AndAlso (winProps.iPType <> 25)) AndAlso (winProps.iPType <> 26)) Then
            GrilleAppQuestionFiltering_R90479(SourceGA, gaProps, winProps)
        End If
        ' Types 24, 25 and 26 go to R90477, whose grid checks differ from R90479's. For
        ' example, there iGPI 5 hides the spacer bar with no count check at all.
        If (((winProps.iPType = 24) OrElse (winProps.iPType = 26)) OrElse (winProps.iPType = 25)) Then
            GrilleAppQuestionFiltering_R90477(SourceGA, gaProps, winProps)
        End If
    End Sub

    ''' <summary>
    ''' Spacer bar rule for product types other than 24, 25 and 26, logged under 90478.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GrilleAppQuestionFiltering_R90479(ByVal SourceGA As WeltaRia.AGrilleApp, ByVal gaProps As GrilleAppInfo_GAF, ByVal winProps As WindowInfo_GAF)
        ' When iGAI is 7, the spacer bar is hidden in two ways: pattern iGPI 20 with neither
        ' count answer equal to the text "0", or a Custom division with both counts above 1.
        ' The first branch compares answer text and the second compares float values. So a
        ' Custom grid of 1 wide by 1 high keeps "Yes" visible, while iGPI 20 at 1 by 1 hides
        ' it.
        If (((((gaProps.iGAI = 7) AndAlso (winProps.iGPI = 20)) AndAlso (winProps.QV25_GPQA_NumberWideAnswer <> "0")) AndAlso (winProps.QV26_GPQA_NumberHighAnswer <> "0")) OrElse ((((gaProps.iGAI = 7) AndAlso (winProps.QV27_GPQA_GrilleDivisionTypeAnswer = "Custom")) AndAlso (winProps.QV28_GPQA_NumberWideFloatValue > 1)) AndAlso (winProps.QV29_GPQA_NumberHighFloatValue > 1))) Then
            If gaProps.Q24_ga_SpacerBarIncluded IsNot Nothing Then
                ' Hide the option(s).
                gaProps.Q24_ga_SpacerBarIncluded.Answers.SetVisible(False, "Yes")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' If interface can display History, add a list entry the QAScriptHistory collection.
                    SharedLibrary.AddQAScriptHistory(90478, "Grilles", "Spacer Bar Included", "Yes", SharedLibrary.QAHistoryActions.HideOption, "", winProps.oWindow)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Spacer bar rule for product types 24, 25 and 26, logged under 90475.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GrilleAppQuestionFiltering_R90477(ByVal SourceGA As WeltaRia.AGrilleApp, ByVal gaProps As GrilleAppInfo_GAF, ByVal winProps As WindowInfo_GAF)
        ' For iGAI 7 there are three cases. iGPI 5 hides with no count check. iGPI 20 needs
        ' both counts above 1. iGPI 1 also needs a Custom division type. A count of exactly 1
        ' is not above 1, so a 2 wide by 1 high grid keeps "Yes" visible.
        If ((((gaProps.iGAI = 7) AndAlso (winProps.iGPI = 5)) OrElse ((((gaProps.iGAI = 7) AndAlso (winProps.iGPI = 20)) AndAlso (winProps.QV28_GPQA_NumberWideFloatValue > 1)) AndAlso (winProps.QV29_GPQA_NumberHighFloatValue > 1))) OrElse (((((gaProps.iGAI = 7) AndAlso (winProps.iGPI = 1)) AndAlso (winProps.QV27_GPQA_GrilleDivisionTypeAnswer = "Custom")) AndAlso (winProps.QV28_GPQA_NumberWideFloatValue > 1)) AndAlso (winProps.QV29_GPQA_NumberHighFloatValue > 1))) Then
            If gaProps.Q24_ga_SpacerBarIncluded IsNot Nothing Then
                ' Hide the option(s).
                gaProps.Q24_ga_SpacerBarIncluded.Answers.SetVisible(False, "Yes")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' If interface can display History, add a list entry the QAScriptHistory collection.
                    SharedLibrary.AddQAScriptHistory(90475, "Grilles", "Spacer Bar Included", "Yes", SharedLibrary.QAHistoryActions.HideOption, "", winProps.oWindow)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows extra painted colour codes when the internal-only options answer is "Yes". This
    ''' rule only ever shows codes and never hides them, so any other answer leaves these codes
    ''' as other rules set them.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GrilleAppQuestionFiltering_R76924(ByVal SourceGA As WeltaRia.AGrilleApp, ByVal gaProps As GrilleAppInfo_GAF, ByVal winProps As WindowInfo_GAF)
        ' The comparison is exact text, so "yes" or any other answer skips every code below.
        If (winProps.QV30_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") Then
            ' Each code checks the question again on its own, so a single block can be moved
            ' or removed without affecting the others. The list skips ST-04D, which this rule
            ' leaves untouched.
            If gaProps.Q3_ga_PaintedColor IsNot Nothing Then
                ' Show the option(s).
                gaProps.Q3_ga_PaintedColor.Answers.SetVisible(True, "ST-01D")
                ' Each code has its own history number, and the numbers do not follow code
                ' order: ST-01D logs 76929 while ST-03D logs 76923. Look them up per code, not
                ' by sequence.
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' If interface can display History, add a list entry the QAScriptHistory collection.
                    SharedLibrary.AddQAScriptHistory(76929, "Grilles", "Painted Color", "ST-01D", SharedLibrary.QAHistoryActions.ShowOption, "", winProps.oWindow)
                End If
            End If
            If gaProps.Q3_ga_PaintedColor IsNot Nothing Then
                ' Show the option(s).
                gaProps.Q3_ga_PaintedColor.Answers.SetVisible(True, "ST-02D")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' If interface can display History, add a list entry the QAScriptHistory collection.
                    SharedLibrary.AddQAScriptHistory(76928, "Grilles", "Painted Color", "ST-02D", SharedLibrary.QAHistoryActions.ShowOption, "", winProps.oWindow)
                End If
            End If
            If gaProps.Q3_ga_PaintedColor IsNot Nothing Then
                ' Show the option(s).
                gaProps.Q3_ga_PaintedColor.Answers.SetVisible(True, "ST-03D")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' If interface can display History, add a list entry the QAScriptHistory collection.
                    SharedLibrary.AddQAScriptHistory(76923, "Grilles", "Painted Color", "ST-03D", SharedLibrary.QAHistoryActions.ShowOption, "", winProps.oWindow)
                End If
            End If
            If gaProps.Q3_ga_PaintedColor IsNot Nothing Then
                ' Show the option(s).
                gaProps.Q3_ga_PaintedColor.Answers.SetVisible(True, "ST-05D")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' If interface can display History, add a list entry the QAScriptHistory collection.
                    SharedLibrary.AddQAScriptHistory(76925, "Grilles", "Painted Color", "ST-05D", SharedLibrary.QAHistoryActions.ShowOption, "", winProps.oWindow)
                End If
            End If
            If gaProps.Q3_ga_PaintedColor IsNot Nothing Then
                ' Show the option(s).
                gaProps.Q3_ga_PaintedColor.Answers.SetVisible(True, "ST-06D")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' If interface can display History, add a list entry the QAScriptHistory collection.
                    SharedLibrary.AddQAScriptHistory(76926, "Grilles", "Painted Color", "ST-06D", SharedLibrary.QAHistoryActions.ShowOption, "", winProps.oWindow)
                End If
            End If
            If gaProps.Q3_ga_PaintedColor IsNot Nothing Then
                ' Show the option(s).
                gaProps.Q3_ga_PaintedColor.Answers.SetVisible(True, "ST-07D")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' If interface can display History, add a list entry the QAScriptHistory collection.
                    SharedLibrary.AddQAScriptHistory(76927, "Grilles", "Painted Color", "ST-07D", SharedLibrary.QAHistoryActions.ShowOption, "", winProps.oWindow)
                End If
            End If
            If gaProps.Q3_ga_PaintedColor IsNot Nothing Then
                ' Show the option(s).
                gaProps.Q3_ga_PaintedColor.Answers.SetVisible(True, "ST-08D")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' If interface can display History, add a list entry the QAScriptHistory collection.
                    SharedLibrary.AddQAScriptHistory(76930, "Grilles", "Painted Color", "ST-08D", SharedLibrary.QAHistoryActions.ShowOption, "", winProps.oWindow)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the same seven codes as R76924, but for Interior Paint Color. The lists are
    ''' separate, so a code added to one is not added to the others.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GrilleAppQuestionFiltering_R76940(ByVal SourceGA As WeltaRia.AGrilleApp, ByVal gaProps As GrilleAppInfo_GAF, ByVal winProps As WindowInfo_GAF)
        If (winProps.QV30_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") Then
            If gaProps.Q16_ga_InteriorPaintColor IsNot Nothing Then
                ' Show the option(s).
                gaProps.Q16_ga_InteriorPaintColor.Answers.SetVisible(True, "ST-01D")
                ' The history numbers here also do not follow code order, for example 76946
                ' for ST-01D and 76939 for ST-06D.
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' If interface can display History, add a list entry the QAScriptHistory collection.
                    SharedLibrary.AddQAScriptHistory(76946, "Grilles", "Interior Paint Color", "ST-01D", SharedLibrary.QAHistoryActions.ShowOption, "", winProps.oWindow)
                End If
            End If
            If gaProps.Q16_ga_InteriorPaintColor IsNot Nothing Then
                ' Show the option(s).
                gaProps.Q16_ga_InteriorPaintColor.Answers.SetVisible(True, "ST-02D")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' If interface can display History, add a list entry the QAScriptHistory collection.
                    SharedLibrary.AddQAScriptHistory(76945, "Grilles", "Interior Paint Color", "ST-02D", SharedLibrary.QAHistoryActions.ShowOption, "", winProps.oWindow)
                End If
            End If
            If gaProps.Q16_ga_InteriorPaintColor IsNot Nothing Then
                ' Show the option(s).
                gaProps.Q16_ga_InteriorPaintColor.Answers.SetVisible(True, "ST-03D")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' If interface can display History, add a list entry the QAScriptHistory collection.
                    SharedLibrary.AddQAScriptHistory(76943, "Grilles", "Interior Paint Color", "ST-03D", SharedLibrary.QAHistoryActions.ShowOption, "", winProps.oWindow)
                End If
            End If
            If gaProps.Q16_ga_InteriorPaintColor IsNot Nothing Then
                ' Show the option(s).
                gaProps.Q16_ga_InteriorPaintColor.Answers.SetVisible(True, "ST-05D")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' If interface can display History, add a list entry the QAScriptHistory collection.
                    SharedLibrary.AddQAScriptHistory(76944, "Grilles", "Interior Paint Color", "ST-05D", SharedLibrary.QAHistoryActions.ShowOption, "", winProps.oWindow)
                End If
            End If
            If gaProps.Q16_ga_InteriorPaintColor IsNot Nothing Then
                ' Show the option(s).
                gaProps.Q16_ga_InteriorPaintColor.Answers.SetVisible(True, "ST-06D")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' If interface can display History, add a list entry the QAScriptHistory collection.
                    SharedLibrary.AddQAScriptHistory(76939, "Grilles", "Interior Paint Color", "ST-06D", SharedLibrary.QAHistoryActions.ShowOption, "", winProps.oWindow)
                End If
            End If
            If gaProps.Q16_ga_InteriorPaintColor IsNot Nothing Then
                ' Show the option(s).
                gaProps.Q16_ga_InteriorPaintColor.Answers.SetVisible(True, "ST-07D")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' If interface can display History, add a list entry the QAScriptHistory collection.
                    SharedLibrary.AddQAScriptHistory(76941, "Grilles", "Interior Paint Color", "ST-07D", SharedLibrary.QAHistoryActions.ShowOption, "", winProps.oWindow)
                End If
            End If
            If gaProps.Q16_ga_InteriorPaintColor IsNot Nothing Then
                ' Show the option(s).
                gaProps.Q16_ga_InteriorPaintColor.Answers.SetVisible(True, "ST-08D")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' If interface can display History, add a list entry the QAScriptHistory collection.
                    SharedLibrary.AddQAScriptHistory(76942, "Grilles", "Interior Paint Color", "ST-08D", SharedLibrary.QAHistoryActions.ShowOption, "", winProps.oWindow)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shows the same seven codes for Exterior Paint Color. This list is kept separately from
    ''' the painted and interior lists.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GrilleAppQuestionFiltering_R76932(ByVal SourceGA As WeltaRia.AGrilleApp, ByVal gaProps As GrilleAppInfo_GAF, ByVal winProps As WindowInfo_GAF)
        If (winProps.QV30_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") Then
            If gaProps.Q5_ga_ExteriorPaintColor IsNot Nothing Then
                ' Show the option(s).
                gaProps.Q5_ga_ExteriorPaintColor.Answers.SetVisible(True, "ST-01D")
                ' The history numbers again do not follow code order: ST-02D logs 76931, which
                ' is lower than the 76933 for ST-01D.
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' If interface can display History, add a list entry the QAScriptHistory collection.
                    SharedLibrary.AddQAScriptHistory(76933, "Grilles", "Exterior Paint Color", "ST-01D", SharedLibrary.QAHistoryActions.ShowOption, "", winProps.oWindow)
                End If
            End If
            If gaProps.Q5_ga_ExteriorPaintColor IsNot Nothing Then
                ' Show the option(s).
                gaProps.Q5_ga_ExteriorPaintColor.Answers.SetVisible(True, "ST-02D")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' If interface can display History, add a list entry the QAScriptHistory collection.
                    SharedLibrary.AddQAScriptHistory(76931, "Grilles", "Exterior Paint Color", "ST-02D", SharedLibrary.QAHistoryActions.ShowOption, "", winProps.oWindow)
                End If
            End If
            If gaProps.Q5_ga_ExteriorPaintColor IsNot Nothing Then
                ' Show the option(s).
                gaProps.Q5_ga_ExteriorPaintColor.Answers.SetVisible(True, "ST-03D")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' If interface can display History, add a list entry the QAScriptHistory collection.
                    SharedLibrary.AddQAScriptHistory(76934, "Grilles", "Exterior Paint Color", "ST-03D", SharedLibrary.QAHistoryActions.ShowOption, "", winProps.oWindow)
                End If
            End If
            If gaProps.Q5_ga_ExteriorPaintColor IsNot Nothing Then
                ' Show the option(s).
                gaProps.Q5_ga_ExteriorPaintColor.Answers.SetVisible(True, "ST-05D")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' If interface can display History, add a list entry the QAScriptHistory collection.
                    SharedLibrary.AddQAScriptHistory(76935, "Grilles", "Exterior Paint Color", "ST-05D", SharedLibrary.QAHistoryActions.ShowOption, "", winProps.oWindow)
                End If
            End If
            If gaProps.Q5_ga_ExteriorPaintColor IsNot Nothing Then
                ' Show the option(s).
                gaProps.Q5_ga_ExteriorPaintColor.Answers.SetVisible(True, "ST-06D")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' If interface can display History, add a list entry the QAScriptHistory collection.
                    SharedLibrary.AddQAScriptHistory(76936, "Grilles", "Exterior Paint Color", "ST-06D", SharedLibrary.QAHistoryActions.ShowOption, "", winProps.oWindow)
                End If
            End If
            If gaProps.Q5_ga_ExteriorPaintColor IsNot Nothing Then
                ' Show the option(s).
                gaProps.Q5_ga_ExteriorPaintColor.Answers.SetVisible(True, "ST-07D")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' If interface can display History, add a list entry the QAScriptHistory collection.
                    SharedLibrary.AddQAScriptHistory(76937, "Grilles", "Exterior Paint Color", "ST-07D", SharedLibrary.QAHistoryActions.ShowOption, "", winProps.oWindow)
                End If
            End If
            If gaProps.Q5_ga_ExteriorPaintColor IsNot Nothing Then
                ' Show the option(s).
                gaProps.Q5_ga_ExteriorPaintColor.Answers.SetVisible(True, "ST-08D")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' If interface can display History, add a list entry the QAScriptHistory collection.
                    SharedLibrary.AddQAScriptHistory(76938, "Grilles", "Exterior Paint Color", "ST-08D", SharedLibrary.QAHistoryActions.ShowOption, "", winProps.oWindow)
                End If
            End If
        End If
    End Sub
End Class
