Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

    <JitInPKCaching()>
    Private Sub WindowQuestionFiltering_R73414(SourceWindow As WeltaRia.AWindow, wrapProps As WrapInfo_WNF, winProps As WindowInfo_WNF, wsProps As WindowSetInfo_WNF)
        ' TestHit is always True, so the only real guard is whether the window has the slab
        ' question.
        Dim TestHit As Boolean = True

        If TestHit Then
            'Sidelite Panel:Sidelite Custom Slab Made To Order
            If Not winProps.Q188_SidelitePanel_SideliteCustomSlabMadeToOrder Is Nothing Then
                ' Only the "Cut Slab" answer is hidden; the question's own visibility is
                ' unchanged, and the history record is written only when the config allows viewing
                ' it.
                winProps.Q188_SidelitePanel_SideliteCustomSlabMadeToOrder.Answers.SetVisible(False, "Cut Slab")
                'Add QAScriptHistory records for three new things: enabling questions; disabling questions like this one; and allowing or disallowing answers like the next ones!
                'The "TRUE" actions provide the questions whose visibility and required statuses were changed because the Script_WindowQuestionFiltering was TRUE
                'The "FALSE" actions provide the answers that were shut off. These will be redundant most of the time.

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(69749, "Sidelite Panel", "Sidelite Custom Slab Made To Order", "Cut Slab", 3, "", winProps.oWindow)
            End If
        End If

    End Sub
End Class
