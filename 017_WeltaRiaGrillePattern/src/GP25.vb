' Keeps the grille questions of each glass pane in a window consistent. Initialize prepares every
' pane the first time the pattern is picked, and QuestionChangeLogic reacts to one edited answer.
' Both refresh JoineryI from GetPatternJoineryType and may call ReorderGlass(False) before working
' on the panes and ReorderGlass(True) afterwards, depending on JoineryI.ReorderGlass. Both end by
' running SetVisibility on each pane. An answer edited on the first pane can be copied to the
' other panes, and each copied question runs QuestionChangeLogic again.
Imports WeltaRia
Imports ZALDETIA.DatabaseMethods
Imports ZALDETIA.DAInterface
Imports ZALDETIA.Interface
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.MathFunctions
Imports ZALDETIA.GraphicsMethods
Imports ZALDETIA.Toolkit.UI
Partial Public Class GP25
	Inherits clsGrillePattern

#Region " Public/Private Variables "

	' Used to store whether grille part questions should be updated
	Public VertChanged() As Boolean
	Public HorzChanged() As Boolean
	''' <summary>
	''' Set to the window's glass list just before ReorderGlass(False) runs, in both Initialize and
	''' QuestionChangeLogic.
	''' </summary>
	Public OrigWindowGlassList As GlassList

	''' <summary>
	''' Its ReorderGlass, PatternType, WideHighReference and AllDOsSame values decide the branches
	''' taken in both methods.
	''' </summary>
	Public JoineryI As JoineryInfo

	' Keeps track of whether Validate_Questions ran already, to prevent it from running twice
	Private m_Validate_Questions_Called As Boolean

#End Region


	Public Overrides Sub Initialize()

		'
		'***  This is the routine that gets called the FIRST time the user clicks on the pattern.
		'***  At this point, the window has only one glass pane ([0]) and has the dimensions of the window
		'
		If glass.Count <= 0 Then
			' Must re-draw because the window DimA/B's get reset to 0.0 for patterns

			window.DrawMe()
		End If

		' Redrawing may still leave the window without panes, and nothing below can run without
		' one.
		If glass.Count = 0 Then
			Exit Sub
		End If

		Validate_Questions()

		' If there are two glasses, make one arch, the other rect.
		Dim topGlassIndex As Integer, botGlassIndex As Integer
		If window.glass.Count > 1 Then
			topGlassIndex = 0
			botGlassIndex = 1
			' If one pane's StartY is greater than the other pane's Height, that pane is taken as
			' the bottom one. If neither is, both indexes become -1 and no shape is changed.
			If window.glass(topGlassIndex).StartY > window.glass(botGlassIndex).Height Then
				topGlassIndex = 1
				botGlassIndex = 0
			ElseIf window.glass(botGlassIndex).StartY > window.glass(topGlassIndex).Height Then
			Else
				topGlassIndex = -1
				botGlassIndex = -1
			End If
			If topGlassIndex >= 0 And botGlassIndex >= 0 Then
				window.glass(topGlassIndex).GlassShape = 1
			End If
		End If

		' Set Grille Division Type to 'Typical' so job file will open properly
		Dim q As Question
		For Each gi As Glass In glass
			q = gi.Questions.Item("Grille Division Type")
			q.CurrentAnswer = q.Answers.Item("Typical")

			Call ValidateCurrentAnswers(gi)
		Next

		' Both tracking arrays are resized to a single element at index 0, and any earlier
		' contents are dropped.
		ReDim VertChanged(0)
		ReDim HorzChanged(0)

		If glass.Count > 0 Then
			Me.JoineryI = Me.GetPatternJoineryType(Nothing)
		End If

		OrigWindowGlassList = glass

		If JoineryI.ReorderGlass Then ReorderGlass(False)


		' nStd numbers the panes in list order starting at 0, so the third pane passes 2 to
		' SetStandardNum after its company defaults are applied.
		Dim nStd As Integer = 0
		Dim gl As Glass
		Dim a As Answer
		For Each gl In glass


			' A single pane cannot choose None, while windows with several panes may.
			a = gl.Questions("Grille Division Type").Answers.Item("None")
			If glass.Count = 1 Then
				a.Visible = False
			Else
				a.Visible = True
			End If

			Call SetCompanyDefaults(gl)
			Call Me.SetStandardNum(nStd)
			Me.SetVisibility(gl)
			nStd = nStd + 1

		Next gl


		If JoineryI.ReorderGlass Then ReorderGlass(True)
		For Each gl In glass
			Call Me.SetVisibility(gl)
		Next gl
		If JoineryI.ReorderGlass Then ReorderGlass(True)

	End Sub

	Public Overrides Sub QuestionChangeLogic(ByVal changedquestion As Question, ByVal origquestion As Question)
		Dim i As Integer, NumGlass As Integer
		Dim block As Boolean, allSame As Boolean
		Dim q As Question
		Dim cq As Glass

		If glass.Count = 0 Then
			Exit Sub
		End If

		' A pane without questions gets a clone of the pattern's Questions, and a GlassShape of 0
		' takes the window's WindowType.
		For Each curGlass As Glass In glass
			If curGlass.Questions.Count = 0 Then
				Validate_Questions()
				curGlass.Questions = CType(Questions.Clone(), QuestionList)
				If curGlass.GlassShape = 0 Then curGlass.GlassShape = window.WindowType
			Else
				Validate_Questions()
			End If
		Next


		If glass.Count > 0 Then
			Me.JoineryI = Me.GetPatternJoineryType(Nothing)
		End If

		OrigWindowGlassList = glass

		If JoineryI.ReorderGlass Then ReorderGlass(False)

		' The owning pane is matched by reference. i ends as its index, and block stays True only
		' when the first pane owns the question, because only edits there spread to the other
		' panes.
		block = True
		For Each cq In glass
			If cq.Questions.Item(changedquestion.BackendName) Is changedquestion Then Exit For
			' Don't change changedquestion, since changedquestion was not already changed and does not need to be
			block = False
			i = i + 1
		Next


		Select Case UCase(changedquestion.BackendName)
			Case UCase("Grille Division Type")
				q = cq.Questions("Grille Division Type")
				If InStr(q.CurrentAnswer.BackendName, "Typical") > 0 Then
					SetStandardNum(i)
				End If

				Select Case UCase(q.CurrentStringValue)
					Case UCase("Typical")
					Case UCase("Custom")
				End Select


			Case UCase("Bring Horizontal Bars Through")


			Case UCase("Bring Vertical Bars Through")


			Case UCase("Number Wide"), UCase("Number High")

				If JoineryI.PatternType = GP25.PatternTypes.Rectangle Or JoineryI.PatternType = PatternTypes.Cross Then
					If JoineryI.WideHighReference = GP25.WideHighReference.Daylight_Opening Then
						NumGlass = 1
					Else
						NumGlass = 0
					End If
					' When the reference is the daylight opening, NumGlass is 1. Setting Number
					' Wide to 1 while Number High is also 1 makes Number High "2", so the two
					' counts are never both at the minimum.
					If cq.Questions("Number Wide").CurrentFloatValue = NumGlass And cq.Questions("Number High").CurrentFloatValue = NumGlass Then
						If changedquestion.BackendName = "Number Wide" Then
							cq.Questions("Number High").CurrentAnswer = cq.Questions("Number High").Answers(CStr(NumGlass + 1))
						Else
							cq.Questions("Number Wide").CurrentAnswer = cq.Questions("Number Wide").Answers(CStr(NumGlass + 1))
						End If
					End If

				End If
		End Select

		If changedquestion.BackendName = "Grille Division Type" Or changedquestion.BackendName = "Custom Specify Type" Then
			Call SetSpecifyVisibility(cq)
			Call SetSpecifyValues(cq)
		End If

		If InStr(changedquestion.BackendName, "Horizontal Specify ") > 0 Or InStr(changedquestion.BackendName, "Vertical Specify ") > 0 Then
			' A Specify edit that moves the value by 0.00001 or less is treated as unchanged, so
			' ValidateSpecifyOptions receives Nothing for both questions.
			If Math.Abs(changedquestion.CurrentFloatValue - origquestion.CurrentFloatValue) <= CType(0.00001, Double) Then
				ValidateSpecifyOptions(cq, Nothing, Nothing)
			Else
				ValidateSpecifyOptions(cq, changedquestion, origquestion)
			End If
		Else
			ValidateSpecifyOptions(cq, changedquestion, origquestion)
		End If

		If block Then
			allSame = JoineryI.AllDOsSame
			If allSame Then
				' The first pane is skipped, since block turns False only after it. Each other
				' pane gets the edited value, copied according to the question type.
				For Each cq In glass
					' if same joinery type on all glass or only one glass pane
					If block = False Then
						q = cq.Questions(changedquestion.BackendName)
						Select Case q.QuestionType
							Case QuestionTypes.OptionStringInteger, QuestionTypes.OptionWithValue
								q.CurrentAnswer = q.Answers(changedquestion.CurrentAnswer.BackendName)
							Case QuestionTypes.ValueFloat
								q.CurrentFloatValue = changedquestion.CurrentFloatValue
							Case QuestionTypes.ValueString
								q.CurrentStringValue = changedquestion.CurrentStringValue
						End Select
						If JoineryI.ReorderGlass Then ReorderGlass(True)
						' The copied question belongs to a later pane, so block is False in this
						' nested call and the change does not spread again. Because q is passed as
						' both questions, a Specify value counts as unchanged there.
						Call QuestionChangeLogic(q, q)
						If JoineryI.ReorderGlass Then ReorderGlass(False)
					End If
					block = False
				Next
			Else
				Select Case changedquestion.BackendName
					Case "Grille Division Type", "Number Wide", "Number High", "Horizontal Bar Type"

						' Exit Select only leaves this inner Select, so a None answer is not
						' copied to any other pane.
						If changedquestion.CurrentStringValue = "None" Then
							Exit Select
						End If
						For Each cq In glass
							If block = False Then
								q = cq.Questions(changedquestion.BackendName)
								' Locked questions on other panes keep their answers, except
								' Grille Division Type, which is always copied.
								If Not q.Locked Then
									q.CurrentAnswer = q.Answers(changedquestion.CurrentAnswer.BackendName)
								Else
									If changedquestion.BackendName = "Grille Division Type" Then
										q.CurrentAnswer = q.Answers(changedquestion.CurrentAnswer.BackendName)
									End If
								End If
							End If
							block = False
						Next


					Case "Bring Vertical Bars Through"


					Case "Bring Horizontal Bars Through"


				End Select
			End If
		End If

		' Visibility is recomputed for every pane, not just the edited one, because answers on
		' other panes may have changed above.
		For Each cq In glass
			Call SetVisibility(cq)
		Next

		If JoineryI.ReorderGlass Then ReorderGlass(True)

	End Sub

End Class
