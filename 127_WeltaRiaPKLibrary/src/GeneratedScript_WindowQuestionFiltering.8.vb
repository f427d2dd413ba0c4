' Hides a fixed set of answer choices on the unit type questions of a window, changing the
' question objects held by the window properties passed in. Its single method walks a flat run of
' blocks. Each block checks that its question exists and hides one answer by its display label.
' When the application configuration allows viewing QA script history, the block also records that
' hide with a numeric id, the question group and question names, the answer label, an action and
' the window. The blocks share no state, so their order only decides the order of history entries.
Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

    ''' <summary>
    ''' Hides seven labels on the Q50 configuration question and ten labels on the Q49 operation
    ''' question. Only winProps is read from the arguments, and a Nothing winProps would throw at
    ''' the first property access because the checks test its questions, not winProps itself.
    ''' </summary>
    <JitInPKCaching()> Private Sub WindowQuestionFiltering_R65857(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)

        ' The condition is constant, so every block below runs on each call; hiding these answers
        ' does not depend on any earlier answer or window state.
        If True Then
            ' Each block checks the question for Nothing again, so a window whose properties lack
            ' this question skips both the hide and its history entry instead of failing. Because
            ' the check is per block, deleting or reordering one block leaves the others working.
            If Not winProps.Q50_UnitType_ConfigurationOperationVenting Is Nothing Then
				winProps.Q50_UnitType_ConfigurationOperationVenting.Answers.SetVisible(False, "Semi Operational Sidelite / Right Hinged")
				' The history entry is written only when this configuration flag is set, while the
				' hide above always happens. The arguments are the entry id (60289 here), group
				' name, question name, answer label, the Hid action, an empty string and the
				' window object from winProps.
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(60289, "Unit Type", "Configuration Operation / Venting", "Semi Operational Sidelite / Right Hinged", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
				End If
			End If
			If Not winProps.Q50_UnitType_ConfigurationOperationVenting Is Nothing Then
				winProps.Q50_UnitType_ConfigurationOperationVenting.Answers.SetVisible(False, "Semi Oper SL / Right Hinged / Direct Set Sidelite")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(60290, "Unit Type", "Configuration Operation / Venting", "Semi Oper SL / Right Hinged / Direct Set Sidelite", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
				End If
			End If
			If Not winProps.Q50_UnitType_ConfigurationOperationVenting Is Nothing Then
				winProps.Q50_UnitType_ConfigurationOperationVenting.Answers.SetVisible(False, "Semi Oper SL / Right Hinged / Fixed Sidelite")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(60291, "Unit Type", "Configuration Operation / Venting", "Semi Oper SL / Right Hinged / Fixed Sidelite", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
				End If
			End If
			' The same label is hidden again further down under id 60295, so with history enabled
			' one call produces two history entries for this answer.
			If Not winProps.Q50_UnitType_ConfigurationOperationVenting Is Nothing Then
				winProps.Q50_UnitType_ConfigurationOperationVenting.Answers.SetVisible(False, "Direct Set Sidelite / Left Hinged / Semi Oper SL")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(60292, "Unit Type", "Configuration Operation / Venting", "Direct Set Sidelite / Left Hinged / Semi Oper SL", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
				End If
			End If
			' The labels use both the long form "Semi Operational Sidelite" and the short "Semi
			' Oper SL". Each form is a separate string, so each is hidden through its own call.
			If Not winProps.Q50_UnitType_ConfigurationOperationVenting Is Nothing Then
				winProps.Q50_UnitType_ConfigurationOperationVenting.Answers.SetVisible(False, "Left Hinged / Semi Operational Sidelite")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(60293, "Unit Type", "Configuration Operation / Venting", "Left Hinged / Semi Operational Sidelite", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
				End If
			End If
			If Not winProps.Q50_UnitType_ConfigurationOperationVenting Is Nothing Then
				winProps.Q50_UnitType_ConfigurationOperationVenting.Answers.SetVisible(False, "Fixed Sidelite / Left Hinged / Semi Oper SL")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(60294, "Unit Type", "Configuration Operation / Venting", "Fixed Sidelite / Left Hinged / Semi Oper SL", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
				End If
			End If
			If Not winProps.Q50_UnitType_ConfigurationOperationVenting Is Nothing Then
				winProps.Q50_UnitType_ConfigurationOperationVenting.Answers.SetVisible(False, "Direct Set Sidelite / Left Hinged / Semi Oper SL")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(60295, "Unit Type", "Configuration Operation / Venting", "Direct Set Sidelite / Left Hinged / Semi Oper SL", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
				End If
			End If
			' From here the blocks target Q49, which has its own Nothing check. If Q50 is missing
			' these blocks still run, and the reverse also holds. The ids run from 66637 to 66648,
			' twelve values for ten blocks, with 66638 and 66643 not used, so an id is not a count
			' of blocks.
			If Not winProps.Q49_UnitType_OperationVenting Is Nothing Then
				winProps.Q49_UnitType_OperationVenting.Answers.SetVisible(False, "Active / Passive / Fixed")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(66637, "Unit Type", "Operation / Venting", "Active / Passive / Fixed", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
				End If
			End If
			If Not winProps.Q49_UnitType_OperationVenting Is Nothing Then
				winProps.Q49_UnitType_OperationVenting.Answers.SetVisible(False, "Fixed / Active / Passive")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(66639, "Unit Type", "Operation / Venting", "Fixed / Active / Passive", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
				End If
			End If
			If Not winProps.Q49_UnitType_OperationVenting Is Nothing Then
				winProps.Q49_UnitType_OperationVenting.Answers.SetVisible(False, "Fixed / Passive / Active")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(66640, "Unit Type", "Operation / Venting", "Fixed / Passive / Active", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
				End If
			End If
			If Not winProps.Q49_UnitType_OperationVenting Is Nothing Then
				winProps.Q49_UnitType_OperationVenting.Answers.SetVisible(False, "Passive / Active / Fixed")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(66641, "Unit Type", "Operation / Venting", "Passive / Active / Fixed", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
				End If
			End If
			' Four-segment orders start here. "Active / Passive / Fixed" and "Active / Passive /
			' Fixed / Fixed" are distinct labels, so hiding one does not hide the other, and each
			' needs its own block.
			If Not winProps.Q49_UnitType_OperationVenting Is Nothing Then
				winProps.Q49_UnitType_OperationVenting.Answers.SetVisible(False, "Active / Passive / Fixed / Fixed")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(66642, "Unit Type", "Operation / Venting", "Active / Passive / Fixed / Fixed", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
				End If
			End If
			If Not winProps.Q49_UnitType_OperationVenting Is Nothing Then
				winProps.Q49_UnitType_OperationVenting.Answers.SetVisible(False, "Fixed / Active / Passive / Fixed")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(66644, "Unit Type", "Operation / Venting", "Fixed / Active / Passive / Fixed", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
				End If
			End If
			If Not winProps.Q49_UnitType_OperationVenting Is Nothing Then
				winProps.Q49_UnitType_OperationVenting.Answers.SetVisible(False, "Fixed / Fixed / Active / Passive")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(66645, "Unit Type", "Operation / Venting", "Fixed / Fixed / Active / Passive", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
				End If
			End If
			If Not winProps.Q49_UnitType_OperationVenting Is Nothing Then
				winProps.Q49_UnitType_OperationVenting.Answers.SetVisible(False, "Fixed / Fixed / Passive / Active")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(66646, "Unit Type", "Operation / Venting", "Fixed / Fixed / Passive / Active", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
				End If
			End If
			If Not winProps.Q49_UnitType_OperationVenting Is Nothing Then
				winProps.Q49_UnitType_OperationVenting.Answers.SetVisible(False, "Fixed / Passive / Active / Fixed")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(66647, "Unit Type", "Operation / Venting", "Fixed / Passive / Active / Fixed", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
				End If
			End If
			' This is the last block. After it the method returns without changing any answer not
			' named above, so every other answer keeps the visibility it had before the call.
			If Not winProps.Q49_UnitType_OperationVenting Is Nothing Then
				winProps.Q49_UnitType_OperationVenting.Answers.SetVisible(False, "Passive / Active / Fixed / Fixed")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
					SharedLibrary.AddQAScriptHistory(66648, "Unit Type", "Operation / Venting", "Passive / Active / Fixed / Fixed", SharedLibrary.QAHistoryActions.Hid, "", winProps.oWindow)
				End If
			End If
		End If

    End Sub

End Class
