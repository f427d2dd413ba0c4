' Hides the answer "White #141" on seventeen Color / Finish questions of a window. The single
' method reads each question from the WindowInfo_WNF argument and acts only on those that are
' present. When the app configuration allows QA script history to be viewed, it also records one
' Filtered history entry per hidden answer against winProps.oWindow. Nothing is returned and no
' state is kept between calls, so a second run repeats the same hides and history calls.
Option Strict Off
Option Explicit On

Imports WeltaRia.Interface

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

    ''' <summary>
    ''' Each question block has its own guard and is independent of the others. A block can be
    ''' removed or reordered without changing the rest; the only effect of order is the sequence in
    ''' which history calls are made.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub WindowQuestionFiltering_R88325(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        ' The condition is constant, so the custom pre-filter block inside always runs.
        If True Then
            'Start custom code block "CustomPreFilterCode"
            If winProps.Q331_ColorFinish_PaintColor IsNot Nothing Then
                ' Passes False with the answer text "White #141", so that answer is turned off for
                ' this question. The other answers of the question are not touched.
                winProps.Q331_ColorFinish_PaintColor.Answers.SetVisible(False, "White #141")
                ' The configuration flag is checked inside every block. With the flag off, the
                ' answers are still hidden, but no history call is made for any question.
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' The arguments are a numeric entry id, the group caption, the question
                    ' caption, the answer text, the Filtered action, an empty string and the
                    ' window. Ids are fixed per question: this one is 88324, and the remaining
                    ' blocks use 88326 through 88341 in order.
                    SharedLibrary.AddQAScriptHistory(88324, "Color / Finish", "Paint Color", "White #141", SharedLibrary.QAHistoryActions.Filtered, "", winProps.oWindow)
                End If
            End If
            ' The exterior questions follow from here, from the overall exterior color down to the
            ' kick panel. Each uses the same guard, hide and log pattern with its own id and
            ' caption.
            If winProps.Q329_ColorFinish_ExteriorColor IsNot Nothing Then
                winProps.Q329_ColorFinish_ExteriorColor.Answers.SetVisible(False, "White #141")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' The caption strings here must stay in step with the question being filtered,
                    ' because the history entry is identified only by these literals and the id.
                    SharedLibrary.AddQAScriptHistory(88326, "Color / Finish", "Exterior Color", "White #141", SharedLibrary.QAHistoryActions.Filtered, "", winProps.oWindow)
                End If
            End If
            If winProps.Q377_ColorFinish_ExteriorFrameStopperColor IsNot Nothing Then
                winProps.Q377_ColorFinish_ExteriorFrameStopperColor.Answers.SetVisible(False, "White #141")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(88327, "Color / Finish", "Exterior Frame Stopper Color", "White #141", SharedLibrary.QAHistoryActions.Filtered, "", winProps.oWindow)
                End If
            End If
            ' The Paint Colors questions (frame, glass moulding, brickmould) are filtered with the
            ' same answer text as the plain Color questions. So "White #141" disappears from both
            ' kinds of list.
            If winProps.Q376_ColorFinish_ExteriorFramePaintColors IsNot Nothing Then
                winProps.Q376_ColorFinish_ExteriorFramePaintColors.Answers.SetVisible(False, "White #141")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(88328, "Color / Finish", "Exterior Frame Paint Colors", "White #141", SharedLibrary.QAHistoryActions.Filtered, "", winProps.oWindow)
                End If
            End If
            If winProps.Q386_ColorFinish_ExteriorSlabStandardColor IsNot Nothing Then
                winProps.Q386_ColorFinish_ExteriorSlabStandardColor.Answers.SetVisible(False, "White #141")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(88329, "Color / Finish", "Exterior Slab Standard Color", "White #141", SharedLibrary.QAHistoryActions.Filtered, "", winProps.oWindow)
                End If
            End If
            If winProps.Q250_ColorFinish_ExteriorGlassMouldingPaintColors IsNot Nothing Then
                winProps.Q250_ColorFinish_ExteriorGlassMouldingPaintColors.Answers.SetVisible(False, "White #141")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(88330, "Color / Finish", "Exterior Glass Moulding Paint Colors", "White #141", SharedLibrary.QAHistoryActions.Filtered, "", winProps.oWindow)
                End If
            End If
            If winProps.Q247_ColorFinish_ExteriorPostColor IsNot Nothing Then
                winProps.Q247_ColorFinish_ExteriorPostColor.Answers.SetVisible(False, "White #141")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(88331, "Color / Finish", "Exterior Post Color", "White #141", SharedLibrary.QAHistoryActions.Filtered, "", winProps.oWindow)
                End If
            End If
            If winProps.Q366_ColorFinish_ExteriorKickPanelColor IsNot Nothing Then
                winProps.Q366_ColorFinish_ExteriorKickPanelColor.Answers.SetVisible(False, "White #141")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(88332, "Color / Finish", "Exterior Kick Panel Color", "White #141", SharedLibrary.QAHistoryActions.Filtered, "", winProps.oWindow)
                End If
            End If
            ' The screen color sits between the exterior and interior groups. It is still filtered
            ' and logged under the "Color / Finish" group caption.
            If winProps.Q395_ColorFinish_ScreenColor IsNot Nothing Then
                winProps.Q395_ColorFinish_ScreenColor.Answers.SetVisible(False, "White #141")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(88333, "Color / Finish", "Screen Color", "White #141", SharedLibrary.QAHistoryActions.Filtered, "", winProps.oWindow)
                End If
            End If
            ' The interior questions mirror the exterior set: color, frame paint, slab, glass
            ' moulding, post and kick panel. Each has its own property and its own id, so hiding
            ' an exterior answer has no effect on the matching interior one.
            If winProps.Q330_ColorFinish_InteriorColor IsNot Nothing Then
                winProps.Q330_ColorFinish_InteriorColor.Answers.SetVisible(False, "White #141")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(88334, "Color / Finish", "Interior Color", "White #141", SharedLibrary.QAHistoryActions.Filtered, "", winProps.oWindow)
                End If
            End If
            If winProps.Q374_ColorFinish_InteriorFramePaintColors IsNot Nothing Then
                winProps.Q374_ColorFinish_InteriorFramePaintColors.Answers.SetVisible(False, "White #141")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(88335, "Color / Finish", "Interior Frame Paint Colors", "White #141", SharedLibrary.QAHistoryActions.Filtered, "", winProps.oWindow)
                End If
            End If
            ' The interior slab question is Q389 with the caption "Interior Slab Color". The
            ' exterior counterpart is the separately named "Exterior Slab Standard Color"
            ' question, Q386.
            If winProps.Q389_ColorFinish_InteriorSlabColor IsNot Nothing Then
                winProps.Q389_ColorFinish_InteriorSlabColor.Answers.SetVisible(False, "White #141")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(88336, "Color / Finish", "Interior Slab Color", "White #141", SharedLibrary.QAHistoryActions.Filtered, "", winProps.oWindow)
                End If
            End If
            If winProps.Q391_ColorFinish_InteriorGlassMouldingPaintColors IsNot Nothing Then
                winProps.Q391_ColorFinish_InteriorGlassMouldingPaintColors.Answers.SetVisible(False, "White #141")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(88337, "Color / Finish", "Interior Glass Moulding Paint Colors", "White #141", SharedLibrary.QAHistoryActions.Filtered, "", winProps.oWindow)
                End If
            End If
            If winProps.Q249_ColorFinish_InteriorPostColor IsNot Nothing Then
                winProps.Q249_ColorFinish_InteriorPostColor.Answers.SetVisible(False, "White #141")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(88338, "Color / Finish", "Interior Post Color", "White #141", SharedLibrary.QAHistoryActions.Filtered, "", winProps.oWindow)
                End If
            End If
            If winProps.Q370_ColorFinish_InteriorKickPanelColor IsNot Nothing Then
                winProps.Q370_ColorFinish_InteriorKickPanelColor.Answers.SetVisible(False, "White #141")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(88339, "Color / Finish", "Interior Kick Panel Color", "White #141", SharedLibrary.QAHistoryActions.Filtered, "", winProps.oWindow)
                End If
            End If
            ' The brickmould and security bar questions close the list. Like the others, they run
            ' only if present and log only when the history flag is set.
            If winProps.Q251_ColorFinish_BrickmouldPaintColors IsNot Nothing Then
                winProps.Q251_ColorFinish_BrickmouldPaintColors.Answers.SetVisible(False, "White #141")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(88340, "Color / Finish", "Brickmould Paint Colors", "White #141", SharedLibrary.QAHistoryActions.Filtered, "", winProps.oWindow)
                End If
            End If
            If winProps.Q350_ColorFinish_SecurityBarColor IsNot Nothing Then
                ' This is the last block, with id 88341. After it, the method ends without any
                ' further checks.
                winProps.Q350_ColorFinish_SecurityBarColor.Answers.SetVisible(False, "White #141")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(88341, "Color / Finish", "Security Bar Color", "White #141", SharedLibrary.QAHistoryActions.Filtered, "", winProps.oWindow)
                End If
            End If
            'End custom code block "CustomPreFilterCode"
        End If
    End Sub

End Class
