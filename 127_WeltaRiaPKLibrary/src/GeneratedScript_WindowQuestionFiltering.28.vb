' Hides fixed sets of hardware answers on a window's question list: one routine hides hinge-type
' answers only when the unit's swing orientation is "Outswing", and the other always hides a set
' of bore-requirement answers. Both routines read everything they need from winProps. Every hide
' is guarded by a check that the question exists on that window. Each successful hide may also be
' written to a QA script history, but only when the app configuration allows that history to be
' viewed, so the logging never changes which answers are hidden.
Imports WeltaRia

Partial Public Class GeneratedScript_WindowQuestionFiltering
	Inherits NonCS_WindowQuestionFiltering

		''' <summary>
		''' Acts only when the swing-orientation answer equals the literal "Outswing"; for any other
		''' value, including a question with no answer, nothing is hidden. It never makes an answer
		''' visible, so a window that later stops being Outswing keeps these eight finishes hidden
		''' unless something else restores them.
		''' </summary>
		<JitInPKCachingAttribute()> Private Sub WindowQuestionFiltering_R88369(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
			If winProps.QV51_UnitType_SwingOrientationAnswer = "Outswing" Then
				' The null check is repeated before every hide, so a window without a hinge-type
				' question skips both the SetVisible call and its history entry rather than
				' failing.
				If Not winProps.Q192_Hardware_HingeType Is Nothing Then
					Call winProps.Q192_Hardware_HingeType.Answers.SetVisible(False, "Ball-Bearing - Enamel Black")
					' The history call records a numeric id, the category "Hardware", the question
					' label, the hidden answer text, the value 3, an empty string and the window.
					' It is skipped when viewing QA history is off, but the hide above has already
					' happened.
					If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then Call SharedLibrary.AddQAScriptHistory(75980, "Hardware", "Hinge Type", "Ball-Bearing - Enamel Black", 3, "", winProps.oWindow)
				End If
				' Each remaining block repeats the same guarded hide-then-log pattern with a
				' different answer text and its own history id.
				If Not winProps.Q192_Hardware_HingeType Is Nothing Then
					Call winProps.Q192_Hardware_HingeType.Answers.SetVisible(False, "Satin ball-bearing (US26D)")
					If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then Call SharedLibrary.AddQAScriptHistory(88370, "Hardware", "Hinge Type", "Satin ball-bearing (US26D)", 3, "", winProps.oWindow)
				End If
				If Not winProps.Q192_Hardware_HingeType Is Nothing Then
					Call winProps.Q192_Hardware_HingeType.Answers.SetVisible(False, "Polished Black Chrome ball-bearing (US-17)")
					If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then Call SharedLibrary.AddQAScriptHistory(88371, "Hardware", "Hinge Type", "Polished Black Chrome ball-bearing (US-17)", 3, "", winProps.oWindow)
				End If
				If Not winProps.Q192_Hardware_HingeType Is Nothing Then
					Call winProps.Q192_Hardware_HingeType.Answers.SetVisible(False, "Oil Rubbed Bronze ball-bearing (US10B)")
					If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then Call SharedLibrary.AddQAScriptHistory(88372, "Hardware", "Hinge Type", "Oil Rubbed Bronze ball-bearing (US10B)", 3, "", winProps.oWindow)
				End If
				If Not winProps.Q192_Hardware_HingeType Is Nothing Then
					Call winProps.Q192_Hardware_HingeType.Answers.SetVisible(False, "Antique Nickel ball-bearing")
					If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then Call SharedLibrary.AddQAScriptHistory(88373, "Hardware", "Hinge Type", "Antique Nickel ball-bearing", 3, "", winProps.oWindow)
				End If
				' Hides the brass ball-bearing finish; the answer text is passed exactly as
				' written.
				If Not winProps.Q192_Hardware_HingeType Is Nothing Then
					Call winProps.Q192_Hardware_HingeType.Answers.SetVisible(False, "Brass ball-bearing (US3-4)")
					If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then Call SharedLibrary.AddQAScriptHistory(88374, "Hardware", "Hinge Type", "Brass ball-bearing (US3-4)", 3, "", winProps.oWindow)
				End If
				If Not winProps.Q192_Hardware_HingeType Is Nothing Then
					Call winProps.Q192_Hardware_HingeType.Answers.SetVisible(False, "Brass plated-regular")
					If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then Call SharedLibrary.AddQAScriptHistory(88375, "Hardware", "Hinge Type", "Brass plated-regular", 3, "", winProps.oWindow)
				End If
				' Last hinge-type answer hidden for outswing units; the closing End If below ends
				' the orientation check.
				If Not winProps.Q192_Hardware_HingeType Is Nothing Then
					Call winProps.Q192_Hardware_HingeType.Answers.SetVisible(False, "Silver plated-regular")
					If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then Call SharedLibrary.AddQAScriptHistory(88376, "Hardware", "Hinge Type", "Silver plated-regular", 3, "", winProps.oWindow)
				End If
			End If
		End Sub

		''' <summary>
		''' Hides nine bore-requirement answers on every call, for any window that has this
		''' question, whatever its other answers are.
		''' </summary>
		<JitInPKCachingAttribute()> Private Sub WindowQuestionFiltering_R69757(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
			' The condition is the constant True, so the block runs unconditionally.
			If True Then
				If Not winProps.Q61_Hardware_BoreRequirements Is Nothing Then
					' In a VB string literal a doubled quote stands for one quote character. The
					' text passed is therefore Dead Bolt - 1 1/2" - 3 3/4" CC, with inch marks.
					Call winProps.Q61_Hardware_BoreRequirements.Answers.SetVisible(False, "Dead Bolt - 1 1/2"" - 3 3/4"" CC")
					If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then Call SharedLibrary.AddQAScriptHistory(69756, "Hardware", "Bore Requirements", "Dead Bolt - 1 1/2"" - 3 3/4"" CC", 3, "", winProps.oWindow)
				End If
				If Not winProps.Q61_Hardware_BoreRequirements Is Nothing Then
					' Some texts in this routine use en dashes and "diam", while others use plain
					' hyphens. Each string is passed unchanged, so any edit must keep those
					' characters exactly.
					Call winProps.Q61_Hardware_BoreRequirements.Answers.SetVisible(False, "Dead bolt – 1 1/2"" diam – 4"" CC")
					If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then Call SharedLibrary.AddQAScriptHistory(69758, "Hardware", "Bore Requirements", "Dead bolt – 1 1/2"" diam – 4"" CC", 3, "", winProps.oWindow)
				End If
				If Not winProps.Q61_Hardware_BoreRequirements Is Nothing Then
					Call winProps.Q61_Hardware_BoreRequirements.Answers.SetVisible(False, "Dead bolt – 1 1/2"" diam – 6"" CC")
					If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then Call SharedLibrary.AddQAScriptHistory(69759, "Hardware", "Bore Requirements", "Dead bolt – 1 1/2"" diam – 6"" CC", 3, "", winProps.oWindow)
				End If
				If Not winProps.Q61_Hardware_BoreRequirements Is Nothing Then
					Call winProps.Q61_Hardware_BoreRequirements.Answers.SetVisible(False, "Dead bolt – 1 1/2"" diam – 6 1/4"" CC")
					If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then Call SharedLibrary.AddQAScriptHistory(69760, "Hardware", "Bore Requirements", "Dead bolt – 1 1/2"" diam – 6 1/4"" CC", 3, "", winProps.oWindow)
				End If
				If Not winProps.Q61_Hardware_BoreRequirements Is Nothing Then
					Call winProps.Q61_Hardware_BoreRequirements.Answers.SetVisible(False, "Dead Bolt - 2 1/8"" - 3 3/4"" CC")
					If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then Call SharedLibrary.AddQAScriptHistory(69761, "Hardware", "Bore Requirements", "Dead Bolt - 2 1/8"" - 3 3/4"" CC", 3, "", winProps.oWindow)
				End If
				' The 2 1/8" entries mirror the 1 1/2" entries above, with the same four spacing
				' variants.
				If Not winProps.Q61_Hardware_BoreRequirements Is Nothing Then
					Call winProps.Q61_Hardware_BoreRequirements.Answers.SetVisible(False, "Dead bolt – 2 1/8"" diam – 4"" CC")
					If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then Call SharedLibrary.AddQAScriptHistory(69762, "Hardware", "Bore Requirements", "Dead bolt – 2 1/8"" diam – 4"" CC", 3, "", winProps.oWindow)
				End If
				If Not winProps.Q61_Hardware_BoreRequirements Is Nothing Then
					Call winProps.Q61_Hardware_BoreRequirements.Answers.SetVisible(False, "Dead bolt – 2 1/8"" diam – 6"" CC")
					If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then Call SharedLibrary.AddQAScriptHistory(69763, "Hardware", "Bore Requirements", "Dead bolt – 2 1/8"" diam – 6"" CC", 3, "", winProps.oWindow)
				End If
				If Not winProps.Q61_Hardware_BoreRequirements Is Nothing Then
					Call winProps.Q61_Hardware_BoreRequirements.Answers.SetVisible(False, "Dead bolt – 2 1/8"" diam – 6 1/4"" CC")
					If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then Call SharedLibrary.AddQAScriptHistory(69764, "Hardware", "Bore Requirements", "Dead bolt – 2 1/8"" diam – 6 1/4"" CC", 3, "", winProps.oWindow)
				End If
				' The final entry is the 1 5/8" bore with 3 1/4" spacing; like the others, it is
				' logged only when QA history viewing is enabled.
				If Not winProps.Q61_Hardware_BoreRequirements Is Nothing Then
					Call winProps.Q61_Hardware_BoreRequirements.Answers.SetVisible(False, "Dead Bolt - 1 5/8"" - 3 1/4"" CC")
					If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then Call SharedLibrary.AddQAScriptHistory(69765, "Hardware", "Bore Requirements", "Dead Bolt - 1 5/8"" - 3 1/4"" CC", 3, "", winProps.oWindow)
				End If
			End If
		End Sub

End Class
