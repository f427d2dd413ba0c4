' Hides lock-color answers on a window's hardware question through two rule methods, and logs each
' hidden option to the QA script history when the app configuration allows it. Both methods take
' the same four arguments, but only winProps and the class's ParadigmPlusAppConfig are read. Each
' option follows the same pattern: check that the Q328_Hardware_LockColor question exists, set
' that answer invisible, then write a history entry tagged HiddenOption for winProps.oWindow.
' Neither method makes anything visible again, so the six options they share stay hidden whichever
' rule runs first.
Imports WeltaRia.VB.BaseAPI
Imports WeltaRia.VB.CommonLibrary
Imports WeltaRia.VB.PKLibrary
Imports WeltaRia.VB.SharedLib
Imports WeltaRia.VB.UserLibrary

Partial Public Class GeneratedScript_WindowQuestionFiltering
	Inherits WeltaRia.PKLibrary.NonCS_WindowQuestionFiltering

#Region "Script Region"
#Region "Other Rules"

	''' <summary>
	''' Hides twenty lock-color answers, one per block. Each block logs its own history id, and that
	''' id is not the rule number: the first is 80169, not 80170.
	''' </summary>
	<WeltaRia.JitInPKCachingAttribute> _
	Private Sub WindowQuestionFiltering_R80170(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)

		' The condition is the constant True, so every block below runs on each call and the only
		' real gates are the per-block checks.
		If True Then
			' The null check is repeated in every block. When the window has no lock-color
			' question, all twenty blocks are skipped, and nothing is hidden or logged.
			If winProps.Q328_Hardware_LockColor IsNot Nothing Then
				winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Color Match")
				' History is written only when the configuration allows viewing it. The answer is
				' hidden either way, so this flag changes logging and not the visible result.
				If (Me.ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
					' The arguments are the history id, the section and question labels, the
					' option text, the HiddenOption action, an empty string and the window the
					' entry belongs to.
					SharedLibrary.AddQAScriptHistory(80169, "Hardware", "Lock Color", "Color Match", SharedLibrary.QAHistoryActions.HiddenOption, "", winProps.oWindow)
				End If
			End If

			If winProps.Q328_Hardware_LockColor IsNot Nothing Then
				' Each later block repeats the same existence check. Adding an option means
				' copying the whole block and giving it its own history id.
				winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Brass")
				If (Me.ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
					SharedLibrary.AddQAScriptHistory(80171, "Hardware", "Lock Color", "Brass", SharedLibrary.QAHistoryActions.HiddenOption, "", winProps.oWindow)
				End If
			End If

			If winProps.Q328_Hardware_LockColor IsNot Nothing Then
				winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Brass PVD Finish")
				If (Me.ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
					SharedLibrary.AddQAScriptHistory(80172, "Hardware", "Lock Color", "Brass PVD Finish", SharedLibrary.QAHistoryActions.HiddenOption, "", winProps.oWindow)
				End If
			End If

			If winProps.Q328_Hardware_LockColor IsNot Nothing Then
				winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Custom")
				If (Me.ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
					SharedLibrary.AddQAScriptHistory(80173, "Hardware", "Lock Color", "Custom", SharedLibrary.QAHistoryActions.HiddenOption, "", winProps.oWindow)
				End If
			End If

			If winProps.Q328_Hardware_LockColor IsNot Nothing Then
				' The option text, slash and spaces included, is the only thing that names the
				' answer in SetVisible. It has to stay identical to the answer's own text.
				winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Door Exterior Color / Brass Plated Interior")
				If (Me.ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
					SharedLibrary.AddQAScriptHistory(80175, "Hardware", "Lock Color", "Door Exterior Color / Brass Plated Interior", SharedLibrary.QAHistoryActions.HiddenOption, "", winProps.oWindow)
				End If
			End If

			If winProps.Q328_Hardware_LockColor IsNot Nothing Then
				winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Door Exterior Color / Brushed Chrome Interior")
				If (Me.ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
					SharedLibrary.AddQAScriptHistory(80176, "Hardware", "Lock Color", "Door Exterior Color / Brushed Chrome Interior", SharedLibrary.QAHistoryActions.HiddenOption, "", winProps.oWindow)
				End If
			End If

			If winProps.Q328_Hardware_LockColor IsNot Nothing Then
				winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Oil Rubbed Bronze")
				If (Me.ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
					SharedLibrary.AddQAScriptHistory(80177, "Hardware", "Lock Color", "Oil Rubbed Bronze", SharedLibrary.QAHistoryActions.HiddenOption, "", winProps.oWindow)
				End If
			End If

			If winProps.Q328_Hardware_LockColor IsNot Nothing Then
				' This "Satin Nickel" is a different literal from the "Contemporary Satin Nickle"
				' hidden further down, and each must keep its own spelling.
				winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Satin Nickel")
				If (Me.ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
					SharedLibrary.AddQAScriptHistory(80178, "Hardware", "Lock Color", "Satin Nickel", SharedLibrary.QAHistoryActions.HiddenOption, "", winProps.oWindow)
				End If
			End If

			If winProps.Q328_Hardware_LockColor IsNot Nothing Then
				' From here on the history ids are not in ascending order (81364, 81365, then
				' 89235, 83421, 81366). Code that reads the history should not assume file order
				' matches id order.
				winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Contemporary Black Ext White Int")
				If (Me.ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
					SharedLibrary.AddQAScriptHistory(81364, "Hardware", "Lock Color", "Contemporary Black Ext White Int", SharedLibrary.QAHistoryActions.HiddenOption, "", winProps.oWindow)
				End If
			End If

			If winProps.Q328_Hardware_LockColor IsNot Nothing Then
				winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Contemporary Brown Ext White Int")
				If (Me.ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
					SharedLibrary.AddQAScriptHistory(81365, "Hardware", "Lock Color", "Contemporary Brown Ext White Int", SharedLibrary.QAHistoryActions.HiddenOption, "", winProps.oWindow)
				End If
			End If

			If winProps.Q328_Hardware_LockColor IsNot Nothing Then
				' Uses id 89235, which is out of sequence with its neighbours. Both of this file's
				' black-exterior, black-interior options carry ids in the 8923x range.
				winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Contemporary Black Ext Black Int")
				If (Me.ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
					SharedLibrary.AddQAScriptHistory(89235, "Hardware", "Lock Color", "Contemporary Black Ext Black Int", SharedLibrary.QAHistoryActions.HiddenOption, "", winProps.oWindow)
				End If
			End If

			If winProps.Q328_Hardware_LockColor IsNot Nothing Then
				' This is the only Euro-prefixed option in this method. The other cream option,
				' "Contemporary Cream Ext Cream Int", is logged further down with id 90098.
				winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Euro Cream Ext Cream Int")
				If (Me.ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
					SharedLibrary.AddQAScriptHistory(83421, "Hardware", "Lock Color", "Euro Cream Ext Cream Int", SharedLibrary.QAHistoryActions.HiddenOption, "", winProps.oWindow)
				End If
			End If

			If winProps.Q328_Hardware_LockColor IsNot Nothing Then
				winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Contemporary Oil Rubbed Bronze")
				If (Me.ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
					SharedLibrary.AddQAScriptHistory(81366, "Hardware", "Lock Color", "Contemporary Oil Rubbed Bronze", SharedLibrary.QAHistoryActions.HiddenOption, "", winProps.oWindow)
				End If
			End If

			If winProps.Q328_Hardware_LockColor IsNot Nothing Then
				' "Nickle" is passed exactly as spelled here, and the rule below uses the same
				' literal. Both must change together if the answer's text changes.
				winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Contemporary Satin Nickle")
				If (Me.ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
					SharedLibrary.AddQAScriptHistory(81367, "Hardware", "Lock Color", "Contemporary Satin Nickle", SharedLibrary.QAHistoryActions.HiddenOption, "", winProps.oWindow)
				End If
			End If

			If winProps.Q328_Hardware_LockColor IsNot Nothing Then
				winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Contemporary White Ext White Int")
				If (Me.ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
					SharedLibrary.AddQAScriptHistory(81368, "Hardware", "Lock Color", "Contemporary White Ext White Int", SharedLibrary.QAHistoryActions.HiddenOption, "", winProps.oWindow)
				End If
			End If

			If winProps.Q328_Hardware_LockColor IsNot Nothing Then
				winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Contemporary Cream Ext Cream Int")
				If (Me.ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
					SharedLibrary.AddQAScriptHistory(90098, "Hardware", "Lock Color", "Contemporary Cream Ext Cream Int", SharedLibrary.QAHistoryActions.HiddenOption, "", winProps.oWindow)
				End If
			End If

			If winProps.Q328_Hardware_LockColor IsNot Nothing Then
				' The plain (non-Contemporary) "Ext/Int" variants start here. They are separate
				' answers from their Contemporary counterparts, so hiding one leaves the other's
				' visibility as it was.
				winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Black Ext White Int")
				If (Me.ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
					SharedLibrary.AddQAScriptHistory(81369, "Hardware", "Lock Color", "Black Ext White Int", SharedLibrary.QAHistoryActions.HiddenOption, "", winProps.oWindow)
				End If
			End If

			If winProps.Q328_Hardware_LockColor IsNot Nothing Then
				winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Brown Ext White Int")
				If (Me.ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
					SharedLibrary.AddQAScriptHistory(81370, "Hardware", "Lock Color", "Brown Ext White Int", SharedLibrary.QAHistoryActions.HiddenOption, "", winProps.oWindow)
				End If
			End If

			If winProps.Q328_Hardware_LockColor IsNot Nothing Then
				' Note the lowercase "ext" in this literal, unlike its neighbours. The option text
				' is passed through unchanged both to SetVisible and to the history entry.
				winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "White ext White Int")
				If (Me.ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
					SharedLibrary.AddQAScriptHistory(81371, "Hardware", "Lock Color", "White ext White Int", SharedLibrary.QAHistoryActions.HiddenOption, "", winProps.oWindow)
				End If
			End If

			If winProps.Q328_Hardware_LockColor IsNot Nothing Then
				' Last block of this rule; the method ends without returning anything. The visible
				' answer list is the only effect it leaves on winProps.
				winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Black Ext Black Int")
				If (Me.ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
					SharedLibrary.AddQAScriptHistory(89236, "Hardware", "Lock Color", "Black Ext Black Int", SharedLibrary.QAHistoryActions.HiddenOption, "", winProps.oWindow)
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' Hides six Contemporary lock-color options. Every one of them is also hidden by the rule
	''' above, but here each is logged under a different history id (81896, 81898 to 81901 and
	''' 89237).
	''' </summary>
	<WeltaRia.JitInPKCachingAttribute> _
	Private Sub WindowQuestionFiltering_R81897(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)

		' A constant condition again, so all six blocks run on each call.
		If True Then
			' Same existence gate as in the rule above. Without the question, this rule hides and
			' logs nothing.
			If winProps.Q328_Hardware_LockColor IsNot Nothing Then
				winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Contemporary Black Ext White Int")
				' This id (81896) differs from the 81364 used for the same option above. The
				' history therefore tells apart which rule hid the answer, even though the visible
				' result is the same.
				If (Me.ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
					SharedLibrary.AddQAScriptHistory(81896, "Hardware", "Lock Color", "Contemporary Black Ext White Int", SharedLibrary.QAHistoryActions.HiddenOption, "", winProps.oWindow)
				End If
			End If

			If winProps.Q328_Hardware_LockColor IsNot Nothing Then
				winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Contemporary Brown Ext White Int")
				If (Me.ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
					SharedLibrary.AddQAScriptHistory(81898, "Hardware", "Lock Color", "Contemporary Brown Ext White Int", SharedLibrary.QAHistoryActions.HiddenOption, "", winProps.oWindow)
				End If
			End If

			If winProps.Q328_Hardware_LockColor IsNot Nothing Then
				winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Contemporary Oil Rubbed Bronze")
				If (Me.ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
					' This option is hidden by both rules. Running either one alone is enough to
					' hide it, and running both writes two history entries with different ids.
					SharedLibrary.AddQAScriptHistory(81899, "Hardware", "Lock Color", "Contemporary Oil Rubbed Bronze", SharedLibrary.QAHistoryActions.HiddenOption, "", winProps.oWindow)
				End If
			End If

			If winProps.Q328_Hardware_LockColor IsNot Nothing Then
				winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Contemporary Satin Nickle")
				If (Me.ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
					SharedLibrary.AddQAScriptHistory(81900, "Hardware", "Lock Color", "Contemporary Satin Nickle", SharedLibrary.QAHistoryActions.HiddenOption, "", winProps.oWindow)
				End If
			End If

			If winProps.Q328_Hardware_LockColor IsNot Nothing Then
				winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Contemporary White Ext White Int")
				If (Me.ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
					SharedLibrary.AddQAScriptHistory(81901, "Hardware", "Lock Color", "Contemporary White Ext White Int", SharedLibrary.QAHistoryActions.HiddenOption, "", winProps.oWindow)
				End If
			End If

			If winProps.Q328_Hardware_LockColor IsNot Nothing Then
				winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Contemporary Black Ext Black Int")
				If (Me.ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
					' The last option reuses the 8923x id range, like its twin in the rule above
					' (89235). Both rules write separate entries when the flag is on.
					SharedLibrary.AddQAScriptHistory(89237, "Hardware", "Lock Color", "Contemporary Black Ext Black Int", SharedLibrary.QAHistoryActions.HiddenOption, "", winProps.oWindow)
				End If
			End If
		End If
	End Sub

#End Region


#End Region

End Class
