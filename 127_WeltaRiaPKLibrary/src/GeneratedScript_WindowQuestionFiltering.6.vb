' Hides seven answers from the window's Direct Set Sidelite Options question on the Unit Type
' page, one guarded block per answer. Each block checks that the question exists on the window
' properties, hides one answer by its text, and then logs a filtering entry tied to the window if
' the app config allows QA script history. The blocks share no state beyond the question's answer
' collection, so their order only decides the order of the history entries.
Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

    <JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_R65522(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        ' The condition is constant, so every filter below runs whenever this routine is called.
        If True Then
            'Filter Q34_UnitType_DirectSetSideliteOptions (Single-Answer):
            '    Remove answer: 1/2 Lite
            If winProps.Q34_UnitType_DirectSetSideliteOptions IsNot Nothing Then
                ' Hides the answer whose text is "1/2 Lite". The Nothing check above means a
                ' window without this question is skipped, and no history entry is written for it.
                winProps.Q34_UnitType_DirectSetSideliteOptions.Answers.SetVisible(False, "1/2 Lite")
                ' History is written only when the app config allows viewing QA script history,
                ' and only after the hide has run.
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' The numeric first argument tags the history entry. The page name, question
                    ' name and answer text repeat what was just hidden, and an empty string is
                    ' passed for the remaining text argument.
                    SharedLibrary.AddQAScriptHistory(65519, "Unit Type", "Direct Set Sidelite Options", "1/2 Lite", SharedLibrary.QAHistoryActions.Filtering, "", winProps.oWindow)
                End If
            End If

            'Filter Q34_UnitType_DirectSetSideliteOptions (Single-Answer):
            '    Remove answer: 3/4 Lite
            If winProps.Q34_UnitType_DirectSetSideliteOptions IsNot Nothing Then
                ' Each block tests the question for Nothing on its own, so any block can be
                ' reordered or removed without affecting the others.
                winProps.Q34_UnitType_DirectSetSideliteOptions.Answers.SetVisible(False, "3/4 Lite")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' The following entries use 65523 through 65528, one number per answer, so
                    ' each hidden answer's history entry can be told apart.
                    SharedLibrary.AddQAScriptHistory(65523, "Unit Type", "Direct Set Sidelite Options", "3/4 Lite", SharedLibrary.QAHistoryActions.Filtering, "", winProps.oWindow)
                End If
            End If

            'Filter Q34_UnitType_DirectSetSideliteOptions (Single-Answer):
            '    Remove answer: 53
            If winProps.Q34_UnitType_DirectSetSideliteOptions IsNot Nothing Then
                ' Numeric-looking answers such as this one are still matched as text strings.
                winProps.Q34_UnitType_DirectSetSideliteOptions.Answers.SetVisible(False, "53")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(65524, "Unit Type", "Direct Set Sidelite Options", "53", SharedLibrary.QAHistoryActions.Filtering, "", winProps.oWindow)
                End If
            End If

            'Filter Q34_UnitType_DirectSetSideliteOptions (Single-Answer):
            '    Remove answer: 64
            If winProps.Q34_UnitType_DirectSetSideliteOptions IsNot Nothing Then
                winProps.Q34_UnitType_DirectSetSideliteOptions.Answers.SetVisible(False, "64")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(65525, "Unit Type", "Direct Set Sidelite Options", "64", SharedLibrary.QAHistoryActions.Filtering, "", winProps.oWindow)
                End If
            End If

            'Filter Q34_UnitType_DirectSetSideliteOptions (Single-Answer):
            '    Remove answer: Other
            If winProps.Q34_UnitType_DirectSetSideliteOptions IsNot Nothing Then
                winProps.Q34_UnitType_DirectSetSideliteOptions.Answers.SetVisible(False, "Other")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(65526, "Unit Type", "Direct Set Sidelite Options", "Other", SharedLibrary.QAHistoryActions.Filtering, "", winProps.oWindow)
                End If
            End If

            'Filter Q34_UnitType_DirectSetSideliteOptions (Single-Answer):
            '    Remove answer: Steel Sidelite
            If winProps.Q34_UnitType_DirectSetSideliteOptions IsNot Nothing Then
                winProps.Q34_UnitType_DirectSetSideliteOptions.Answers.SetVisible(False, "Steel Sidelite")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(65527, "Unit Type", "Direct Set Sidelite Options", "Steel Sidelite", SharedLibrary.QAHistoryActions.Filtering, "", winProps.oWindow)
                End If
            End If

            'Filter Q34_UnitType_DirectSetSideliteOptions (Single-Answer):
            '    Remove answer: PVC Direct Set
            If winProps.Q34_UnitType_DirectSetSideliteOptions IsNot Nothing Then
                ' After this last block, all seven listed answers are hidden whenever the question
                ' exists on the window.
                winProps.Q34_UnitType_DirectSetSideliteOptions.Answers.SetVisible(False, "PVC Direct Set")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(65528, "Unit Type", "Direct Set Sidelite Options", "PVC Direct Set", SharedLibrary.QAHistoryActions.Filtering, "", winProps.oWindow)
                End If
            End If

        End If
    End Sub

End Class
