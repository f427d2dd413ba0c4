' Applies one answer-filtering rule to a window's door panel glass size question: it runs a named
' custom action on the source window, then shows the "22 x 36" answer, logging a QA script history
' entry when configuration allows.
Imports WeltaRia.CommonLibrary

Imports WeltaRia.DataAccessInterface

Imports WeltaRia.[Interface]

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering


#Region "Window Wrapper Classes - C# Scripts can use these properties to easily access objects in the window."

#Region " Processing Script "

#End Region

#End Region


    <JitInPKCachingAttribute()>
    Private Sub WindowQuestionFiltering_R71900(ByVal SourceWindow As WeltaRia.AWindow, _
        ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        ' The condition is constant, so the body runs on every call.
        If True Then
            ' Runs first so the visibility change below is applied last.
            CustomAction("HideAllAnswersGlassSize", New CustomWindowQuestionFilterActionParam(SourceWindow))
            ' Skipped when the window lacks this question.
            If winProps.Q57_DoorPanel_GlassSize IsNot Nothing Then
                winProps.Q57_DoorPanel_GlassSize.Answers.SetVisible(True, "22 x 36")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' Recorded as an automatic check against this window.
                    SharedLibrary.AddQAScriptHistory(71899, "Door Panel", "Glass Size", "22 x 36", SharedLibrary.QAHistoryActions.AutoCheck, "", winProps.oWindow)
                End If
            End If
        End If
    End Sub

End Class 'GeneratedScript_WindowQuestionFiltering
