'this class is intended to hold all custom window question filtering methods
Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering
	''' <summary>
	''' Hides every listed answer on the window's Bore Height and Bore Requirements questions, in
	''' order. For each hide, it writes a QA script history entry with its own numeric ID when the
	''' app config allows it. Only winProps is read here.
	''' </summary>
	<JitInPKCachingAttribute()> _
	Private Sub WindowQuestionFiltering_R85312(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
		' The flag is set True just before the check, so the filtering block runs on every call.
		Dim boolScriptDataFound As Boolean = True

		If boolScriptDataFound = True Then
			' The question can be Nothing for this window. The check skips both the hide and its
			' history entry, so no history is written for an answer that was not hidden.
			If winProps.Q196_Hardware_BoreHeight IsNot Nothing Then
				winProps.Q196_Hardware_BoreHeight.Answers.SetVisible(False, "Standard Height Narrow 47 1/8")
				' History logging depends only on CanViewQAScriptHistory. The arguments are the
				' ID, the section, the question, the answer text, the Hide action, an empty string
				' and the window.
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(85267, "Hardware", "Bore Height", "Standard Height Narrow 47 1/8", SharedLibrary.QAHistoryActions.QAHistory_Hide, "", winProps.oWindow)
			End If
			' This repeats the hide of the same answer, so a second history entry with ID 85313 is
			' recorded.
			If winProps.Q196_Hardware_BoreHeight IsNot Nothing Then
				winProps.Q196_Hardware_BoreHeight.Answers.SetVisible(False, "Standard Height Narrow 47 1/8")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(85313, "Hardware", "Bore Height", "Standard Height Narrow 47 1/8", SharedLibrary.QAHistoryActions.QAHistory_Hide, "", winProps.oWindow)
			End If
			If winProps.Q196_Hardware_BoreHeight IsNot Nothing Then
				winProps.Q196_Hardware_BoreHeight.Answers.SetVisible(False, "Standard Height")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(85310, "Hardware", "Bore Height", "Standard Height", SharedLibrary.QAHistoryActions.QAHistory_Hide, "", winProps.oWindow)
			End If
			If winProps.Q196_Hardware_BoreHeight IsNot Nothing Then
				winProps.Q196_Hardware_BoreHeight.Answers.SetVisible(False, "Custom Height")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(85315, "Hardware", "Bore Height", "Custom Height", SharedLibrary.QAHistoryActions.QAHistory_Hide, "", winProps.oWindow)
			End If
			If winProps.Q196_Hardware_BoreHeight IsNot Nothing Then
				winProps.Q196_Hardware_BoreHeight.Answers.SetVisible(False, "Standard Height From Bottom")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(85316, "Hardware", "Bore Height", "Standard Height From Bottom", SharedLibrary.QAHistoryActions.QAHistory_Hide, "", winProps.oWindow)
			End If
			' Bore Requirements is checked for Nothing on its own, apart from Bore Height.
			If winProps.Q61_Hardware_BoreRequirements IsNot Nothing Then
				winProps.Q61_Hardware_BoreRequirements.Answers.SetVisible(False, "Custom")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(85265, "Hardware", "Bore Requirements", "Custom", SharedLibrary.QAHistoryActions.QAHistory_Hide, "", winProps.oWindow)
			End If
			If winProps.Q61_Hardware_BoreRequirements IsNot Nothing Then
				' The doubled quote in the VB literal becomes one quote character, so the matched
				' text reads 2 1/8" exactly.
				winProps.Q61_Hardware_BoreRequirements.Answers.SetVisible(False, "1 hole 2 1/8"" - No deadbolt")
				If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(85266, "Hardware", "Bore Requirements", "1 hole 2 1/8"" - No deadbolt", SharedLibrary.QAHistoryActions.QAHistory_Hide, "", winProps.oWindow)
			End If
		End If

	End Sub

End Class
