' Holds shared helpers for an object model of windows, question groups, questions, dimensions and
' answers: angle conversion, reading a dimension's current answer, and repairing current answers
' on multi-choice questions and dimensions. ValidateQuestions walks every group and question of a
' window and passes each to ValidateQuestion, which, like ValidateDimension, replaces a missing or
' hidden current answer with a visible one. The nested HelperClass offers shared name-based
' lookups in which the Existence functions guard the Visibility and Name functions, so those act
' only when every level of the name path resolves. No state is kept here beyond the objects passed
' in and the paradigmPerformanceList member used for timing.
Imports System
Imports ZALDETIA.CommonLibrary

Partial Public Class Library
	Inherits VSALibrary

#Region " Library Functions "
	''' <summary>
	''' Multiplies Projection by the sine of the deflection angle after converting degrees to
	''' radians. For example, AngleOfDeflection 30 and Projection 10 give sin(0.5236) * 10 = 5. The
	''' radians and the result are both rounded to Single, so small rounding differences can appear.
	''' </summary>
	Public Function GetFrameWidthFromProjection(ByVal AngleOfDeflection As Single, ByVal Projection As Single) As Single
		Return CSng(Math.Sin(DegreesToRadians(AngleOfDeflection)) * Projection)
	End Function

	''' <summary>
	''' Returns the BackendName of the named dimension's current answer, or Nothing when the window
	''' has no dimension of that name or that dimension has no current answer. AndAlso
	''' short-circuits, so CurrentAnswer is never read on a missing dimension.
	''' </summary>
	Public Overloads Function GetDimensionCurrentAnswer(ByVal Window As AWindow, ByVal DimensionName As String) As String
		If Not IsNothing(Window.Dimensions(DimensionName)) AndAlso Not IsNothing(Window.Dimensions(DimensionName).CurrentAnswer) Then
			Return Window.Dimensions(DimensionName).CurrentAnswer.BackendName
		Else
			Return Nothing
		End If
	End Function

#Region " Validation Functions "
	''' <summary>
	''' ValidateQuestions: Validates the answers for a specified window, question group Or question.
	''' </summary>
	''' <param name="window">The window to be validated.</param>
	Public Overloads Sub ValidateQuestions(ByVal window As AWindow)
		' Timing is optional: a counter is created and started only when paradigmPerformanceList
		' is set, and every exit path below must stop it if it exists.
		Dim performance As ZALDETIA.CommonLibrary.ParadigmPerformance = Nothing

		If Not IsNothing(paradigmPerformanceList) Then
			performance = paradigmPerformanceList.AddCounter("ValidateQuestions", "Non Company Specific")
			performance.Start()
		End If

		' A window without question groups ends early, but the counter is still stopped first so
		' the timing is not left running.
		If window.QuestionGroups Is Nothing Then
			If Not IsNothing(performance) Then
				performance.Stop()
			End If
			Exit Sub
		End If

		Dim oQ As Question
		Dim oQg As QuestionGroup

		' Each question of each group is validated with no NewAnswer, so ValidateQuestion can only
		' fall back to the first visible answer in that question's list.
		For Each oQg In window.QuestionGroups
			For Each oQ In oQg.Questions
				ValidateQuestion(oQ)
			Next oQ
		Next oQg
		If Not IsNothing(performance) Then
			performance.Stop()
		End If
	End Sub

	''' <summary>
	''' Ensures a multi-choice question has a visible current answer. A visible NewAnswer is
	''' preferred; otherwise the first visible entry in Answers is taken. If no answer is visible,
	''' CurrentAnswer keeps its old value, even if that value is Nothing or hidden.
	''' </summary>
	Public Overloads Sub ValidateQuestion(ByVal oQ As Question, Optional ByVal NewAnswer As Answer = Nothing)
		Dim oA As Answer
		Dim blnMakeVisible As Boolean = False

		If Not IsNothing(oQ) Then
			' Only multi-choice text and numeric questions are repaired; questions of any other
			' type keep whatever current answer they have.
			If oQ.QuestionType = QuestionTypes.MultiChoiceText Or oQ.QuestionType = QuestionTypes.MultiChoiceNumeric Then
				If IsNothing(oQ.CurrentAnswer) Then
					blnMakeVisible = True
				ElseIf oQ.CurrentAnswer.Visible = False Then
					blnMakeVisible = True
				End If
			End If
			' A NewAnswer that is itself hidden is ignored, so the scan below still runs.
			If blnMakeVisible AndAlso Not IsNothing(NewAnswer) Then
				If NewAnswer.Visible Then
					oQ.CurrentAnswer = NewAnswer
					blnMakeVisible = False
				End If
			End If
			' Example: answers A (hidden), B (visible) and C (visible), with current answer A and
			' no NewAnswer. The loop skips A, sets B and exits, so C is never considered.
			If blnMakeVisible Then
				For Each oA In oQ.Answers
					If oA.Visible Then
						oQ.CurrentAnswer = oA
						Exit Sub
					End If
				Next oA

			End If
		End If
	End Sub

	''' <summary>
	''' Applies the same rule as ValidateQuestion to a Dimension's CurrentAnswer and Answers.
	''' Changes to one of these methods should normally be made to both.
	''' </summary>
	Public Overloads Sub ValidateDimension(ByVal oDimension As Dimension, Optional ByVal NewAnswer As Answer = Nothing)
		Dim oA As Answer
		Dim blnMakeVisible As Boolean = False

		If Not IsNothing(oDimension) Then
			If oDimension.QuestionType = QuestionTypes.MultiChoiceText Or oDimension.QuestionType = QuestionTypes.MultiChoiceNumeric Then
				If IsNothing(oDimension.CurrentAnswer) Then
					blnMakeVisible = True
				ElseIf oDimension.CurrentAnswer.Visible = False Then
					blnMakeVisible = True
				End If
			End If
			If blnMakeVisible AndAlso Not IsNothing(NewAnswer) Then
				If NewAnswer.Visible Then
					oDimension.CurrentAnswer = NewAnswer
					blnMakeVisible = False
				End If
			End If
			If blnMakeVisible Then
				For Each oA In oDimension.Answers
					If oA.Visible Then
						oDimension.CurrentAnswer = oA
						Exit Sub
					End If
				Next oA

			End If
		End If
	End Sub
#End Region

	''' <summary>
	''' Searches through the windows in the windowset for Operating interaction.  
	''' </summary>
	''' <param name="windowset">The AWindowset to be searched.</param>
	''' <returns>Returns true if operating is found.</returns>
	Public Function WSIDHasOperator(ByVal windowset As AWindowset) As Boolean
		' The flag is never reset to False, and the loop does not stop early. The result is True
		' if Operating returns True for any window, and False for a windowset with no windows.
		Dim hasOperator As Boolean = False
		' Because the loop variable is typed Window, each element of windowset.Windows is
		' converted to Window as it is iterated, and an element that cannot be converted raises
		' InvalidCastException.
		Dim oWindow As Window
		For Each oWindow In windowset.Windows
			If Operating(oWindow) Then
				hasOperator = True
			End If
		Next
		Return hasOperator
	End Function

	''' <summary>
	''' Converts radians in double to degrees in single
	''' </summary>
	Private Function RadiansToDegrees(ByVal Angle As Double) As Single
		' Example: Math.PI gives 180. The Double result is narrowed to Single.
		Return CSng(Angle * 180 / Math.PI)
	End Function

	''' <summary>
	''' Converts degrees in single to radians in double
	''' </summary>
	Private Function DegreesToRadians(ByVal Angle As Double) As Single
		' Takes a Double and returns a Single, for example 180 gives 3.1415927.
		' GetFrameWidthFromProjection widens its Single angle to call this.
		Return CSng(Angle * Math.PI / 180)
	End Function
#End Region

	''' <summary>
	''' This class holds common functions that are unique to ParadigmPlus
	''' </summary>
	''' <remarks>
	''' Functions in this class should be class-level to ensure that access to them is streamlined 
	''' </remarks>
	Public Class HelperClass

#Region " Visibility Functions "
		''' <summary>
		''' The name-based overloads skip any group or question name that does not resolve, without
		''' raising an error. When no names are passed, the ParamArray is empty, UBound returns -1
		''' and the loop does not run.
		''' </summary>
		Public Shared Sub SetQuestionVisibility(ByVal Visible As Boolean, ByVal window As AWindow, ByVal QuestionGroupName As String, ByVal ParamArray QuestionName() As String)
			Dim oQuestion As Question = Nothing
			Dim i As Integer
			For i = 0 To UBound(QuestionName, 1)
				If QuestionExists(window, QuestionGroupName, QuestionName(i), oQuestion) Then
					' Reads again the same question that QuestionExists already stored in
					' oQuestion by reference, so either value can be used.
					oQuestion = window.QuestionGroups(QuestionGroupName).Questions(QuestionName(i))
					oQuestion.Visible = Visible
				End If
			Next
		End Sub

		Public Shared Sub SetQuestionVisibility(ByVal Visible As Boolean, ByVal QuestionGroup As QuestionGroup, ByVal ParamArray QuestionName() As String)
			Dim oQuestion As Question = Nothing
			Dim i As Integer
			For i = 0 To UBound(QuestionName, 1)
				If QuestionExists(QuestionGroup, QuestionName(i), oQuestion) Then
					oQuestion = QuestionGroup.Questions(QuestionName(i))
					oQuestion.Visible = Visible
				End If
			Next
		End Sub

		''' <summary>
		''' The array overloads have no existence checks, so each element must be non-Nothing or
		''' setting Visible fails.
		''' </summary>
		Public Shared Sub SetQuestionVisibility(ByVal Visible As Boolean, ByVal Question() As Question)
			Dim i As Integer
			For i = 0 To UBound(Question, 1)
				Question(i).Visible = Visible
			Next
		End Sub

		''' <summary>
		''' A group's visibility is applied through ShowAllQuestions or HideAllQuestions, so it
		''' changes the group's questions rather than a flag on the group itself.
		''' </summary>
		Public Shared Sub SetQuestionGroupVisibility(ByVal Visible As Boolean, ByVal window As AWindow, ByVal ParamArray QuestionGroupName() As String)
			Dim oQuestionGroup As QuestionGroup = Nothing
			Dim i As Integer
			For i = 0 To UBound(QuestionGroupName, 1)
				If QuestionGroupExists(window, QuestionGroupName(i), oQuestionGroup) Then
					oQuestionGroup = window.QuestionGroups(QuestionGroupName(i))
					If Visible Then
						oQuestionGroup.ShowAllQuestions()
					Else
						oQuestionGroup.HideAllQuestions()
					End If
				End If
			Next
		End Sub

		''' <summary>
		''' Works like the name-based overload but with no lookup, so every group passed must be
		''' non-Nothing.
		''' </summary>
		Public Shared Sub SetQuestionGroupVisibility(ByVal Visible As Boolean, ByVal ParamArray QuestionGroup() As QuestionGroup)
			Dim i As Integer
			For i = 0 To UBound(QuestionGroup, 1)
				If Visible Then
					QuestionGroup(i).ShowAllQuestions()
				Else
					QuestionGroup(i).HideAllQuestions()
				End If
			Next
		End Sub

		''' <summary>
		''' Each answer name is resolved along the path window, group, question, answer. A missing
		''' level for one name skips only that name, and the remaining names are still processed.
		''' </summary>
		Public Shared Sub SetQuestionAnswerVisibility(ByVal Visible As Boolean, ByVal window As AWindow, ByVal QuestionGroupName As String, ByVal QuestionName As String, ByVal ParamArray AnswerName() As String)
			Dim oAnswer As Answer = Nothing
			Dim i As Integer
			For i = 0 To UBound(AnswerName, 1)
				If AnswerExists(window, QuestionGroupName, QuestionName, AnswerName(i), oAnswer) Then
					oAnswer = window.QuestionGroups(QuestionGroupName).Questions(QuestionName).Answers(AnswerName(i))
					oAnswer.Visible = Visible
				End If
			Next
		End Sub

		Public Shared Sub SetQuestionAnswerVisibility(ByVal Visible As Boolean, ByVal QuestionGroup As QuestionGroup, ByVal QuestionName As String, ByVal ParamArray AnswerName() As String)
			Dim oAnswer As Answer = Nothing
			Dim i As Integer
			For i = 0 To UBound(AnswerName, 1)
				If AnswerExists(QuestionGroup, QuestionName, AnswerName(i), oAnswer) Then
					oAnswer = QuestionGroup.Questions(QuestionName).Answers(AnswerName(i))
					oAnswer.Visible = Visible
				End If
			Next
		End Sub

		''' <summary>
		''' This overload checks the Answers indexer for Nothing directly instead of calling
		''' AnswerExists; it relies on that indexer returning Nothing for an unknown name, and
		''' Question must be non-Nothing.
		''' </summary>
		Public Shared Sub SetQuestionAnswerVisibility(ByVal Visible As Boolean, ByVal Question As Question, ByVal ParamArray AnswerName() As String)
			Dim oAnswer As Answer
			Dim i As Integer
			For i = 0 To UBound(AnswerName, 1)
				oAnswer = Question.Answers(AnswerName(i))
				If Not IsNothing(oAnswer) Then
					oAnswer.Visible = Visible
				End If
			Next
		End Sub

		''' <summary>
		''' Resolves each answer through window.Dimensions instead of question groups; a missing
		''' dimension or answer name is skipped.
		''' </summary>
		Public Shared Sub SetDimensionAnswerVisibility(ByVal Visible As Boolean, ByVal window As AWindow, ByVal DimensionName As String, ByVal ParamArray AnswerName() As String)
			Dim oAnswer As Answer = Nothing
			Dim i As Integer
			For i = 0 To UBound(AnswerName, 1)
				If AnswerExists(window, DimensionName, AnswerName(i), oAnswer) Then
					oAnswer = window.Dimensions(DimensionName).Answers(AnswerName(i))
					oAnswer.Visible = Visible
				End If
			Next
		End Sub

		Public Shared Sub SetDimensionAnswerVisibility(ByVal Visible As Boolean, ByVal Dimension As Dimension, ByVal ParamArray AnswerName() As String)
			Dim oAnswer As Answer = Nothing
			Dim i As Integer
			For i = 0 To UBound(AnswerName, 1)
				If AnswerExists(Dimension, AnswerName(i), oAnswer) Then
					oAnswer = Dimension.Answers(AnswerName(i))
					oAnswer.Visible = Visible
				End If
			Next
		End Sub

		''' <summary>
		''' Sets Visible directly on each answer passed, with no lookup, so a Nothing element fails.
		''' </summary>
		Public Shared Sub SetAnswerVisibility(ByVal Visible As Boolean, ByVal ParamArray Answer() As Answer)
			Dim i As Integer
			For i = 0 To UBound(Answer, 1)
				Answer(i).Visible = Visible
			Next
		End Sub
#End Region

#Region " Name Functions "
		''' <summary>
		''' Returns Nothing when the group is missing or NameTypeLookup is neither enum value. For
		''' groups, DisplayName reads the group's Name property.
		''' </summary>
		Public Shared Function GetQuestionGroupName(ByVal window As AWindow, ByVal QuestionGroupName As String, Optional ByVal NameTypeLookup As NameType = NameType.BackendName) As String
			If QuestionGroupExists(window, QuestionGroupName) Then
				Select Case NameTypeLookup
					Case NameType.BackendName
						Return window.QuestionGroups(QuestionGroupName).BackendName
					Case NameType.DisplayName
						Return window.QuestionGroups(QuestionGroupName).Name
				End Select
			End If
			Return Nothing
		End Function

		''' <summary>
		''' There is no existence check here, so QuestionGroup must be non-Nothing; an unknown
		''' NameTypeLookup value returns Nothing.
		''' </summary>
		Public Shared Function GetQuestionGroupName(ByVal QuestionGroup As QuestionGroup, Optional ByVal NameTypeLookup As NameType = NameType.BackendName) As String
			Select Case NameTypeLookup
				Case NameType.BackendName
					Return QuestionGroup.BackendName
				Case NameType.DisplayName
					Return QuestionGroup.Name
				Case Else
					Return Nothing
			End Select
		End Function

		''' <summary>
		''' QuestionExists checks the group first and then the question, so the repeated indexing
		''' inside the Select only runs on a path that resolves.
		''' </summary>
		Public Shared Function GetQuestionName(ByVal window As AWindow, ByVal QuestionGroupName As String, ByVal QuestionName As String, Optional ByVal NameTypeLookup As NameType = NameType.BackendName) As String
			If QuestionExists(window, QuestionGroupName, QuestionName) Then
				Select Case NameTypeLookup
					Case NameType.BackendName
						Return window.QuestionGroups(QuestionGroupName).Questions(QuestionName).BackendName
					Case NameType.DisplayName
						Return window.QuestionGroups(QuestionGroupName).Questions(QuestionName).DisplayName
				End Select
			End If
			Return Nothing
		End Function

		Public Shared Function GetQuestionName(ByVal QuestionGroup As QuestionGroup, ByVal QuestionName As String, Optional ByVal NameTypeLookup As NameType = NameType.BackendName) As String
			If QuestionExists(QuestionGroup, QuestionName) Then
				Select Case NameTypeLookup
					Case NameType.BackendName
						Return QuestionGroup.Questions(QuestionName).BackendName
					Case NameType.DisplayName
						Return QuestionGroup.Questions(QuestionName).DisplayName
				End Select
			End If
			Return Nothing
		End Function

		Public Shared Function GetQuestionName(ByVal Question As Question, Optional ByVal NameTypeLookup As NameType = NameType.BackendName) As String
			Select Case NameTypeLookup
				Case NameType.BackendName
					Return Question.BackendName
				Case NameType.DisplayName
					Return Question.DisplayName
				Case Else
					Return Nothing
			End Select
		End Function

		''' <summary>
		''' Returns Nothing unless the group, the question and the answer all resolve in the window.
		''' </summary>
		Public Shared Function GetAnswerName(ByVal window As AWindow, ByVal QuestionGroupName As String, ByVal QuestionName As String, ByVal AnswerName As String, Optional ByVal NameTypeLookup As NameType = NameType.BackendName) As String
			If AnswerExists(window, QuestionGroupName, QuestionName, AnswerName) Then
				Select Case NameTypeLookup
					Case NameType.BackendName
						Return window.QuestionGroups(QuestionGroupName).Questions(QuestionName).Answers(AnswerName).BackendName
					Case NameType.DisplayName
						Return window.QuestionGroups(QuestionGroupName).Questions(QuestionName).Answers(AnswerName).DisplayName
				End Select
			End If
			Return Nothing
		End Function

		Public Shared Function GetAnswerName(ByVal QuestionGroup As QuestionGroup, ByVal QuestionName As String, ByVal AnswerName As String, Optional ByVal NameTypeLookup As NameType = NameType.BackendName) As String
			If AnswerExists(QuestionGroup, QuestionName, AnswerName) Then
				Select Case NameTypeLookup
					Case NameType.BackendName
						Return QuestionGroup.Questions(QuestionName).Answers(AnswerName).BackendName
					Case NameType.DisplayName
						Return QuestionGroup.Questions(QuestionName).Answers(AnswerName).DisplayName
				End Select
			End If
			Return Nothing
		End Function

		Public Shared Function GetAnswerName(ByVal Question As Question, ByVal AnswerName As String, Optional ByVal NameTypeLookup As NameType = NameType.BackendName) As String
			If AnswerExists(Question, AnswerName) Then
				Select Case NameTypeLookup
					Case NameType.BackendName
						Return Question.Answers(AnswerName).BackendName
					Case NameType.DisplayName
						Return Question.Answers(AnswerName).DisplayName
				End Select
			End If
			Return Nothing
		End Function

		''' <summary>
		''' This overload reads through the dimension path: window.Dimensions, then the dimension's
		''' Answers.
		''' </summary>
		Public Shared Function GetAnswerName(ByVal window As AWindow, ByVal DimensionName As String, ByVal AnswerName As String, Optional ByVal NameTypeLookup As NameType = NameType.BackendName) As String
			If AnswerExists(window, DimensionName, AnswerName) Then
				Select Case NameTypeLookup
					Case NameType.BackendName
						Return window.Dimensions(DimensionName).Answers(AnswerName).BackendName
					Case NameType.DisplayName
						Return window.Dimensions(DimensionName).Answers(AnswerName).DisplayName
				End Select
			End If
			Return Nothing
		End Function

		Public Shared Function GetAnswerName(ByVal Dimension As Dimension, ByVal AnswerName As String, Optional ByVal NameTypeLookup As NameType = NameType.BackendName) As String
			If AnswerExists(Dimension, AnswerName) Then
				Select Case NameTypeLookup
					Case NameType.BackendName
						Return Dimension.Answers(AnswerName).BackendName
					Case NameType.DisplayName
						Return Dimension.Answers(AnswerName).DisplayName
				End Select
			End If
			Return Nothing
		End Function

		Public Shared Function GetAnswerName(ByVal Answer As Answer, Optional ByVal NameTypeLookup As NameType = NameType.BackendName) As String
			Select Case NameTypeLookup
				Case NameType.BackendName
					Return Answer.BackendName
				Case NameType.DisplayName
					Return Answer.DisplayName
				Case Else
					Return Nothing
			End Select
		End Function

		''' <summary>
		''' CurrentAnswerExists checks the group, the question and a non-Nothing CurrentAnswer, so
		''' the property reads below cannot hit a missing level.
		''' </summary>
		Public Shared Function GetCurrentAnswerName(ByVal window As AWindow, ByVal QuestionGroupName As String, ByVal QuestionName As String, Optional ByVal NameTypeLookup As NameType = NameType.BackendName) As String
			If CurrentAnswerExists(window, QuestionGroupName, QuestionName) Then
				Select Case NameTypeLookup
					Case NameType.BackendName
						Return window.QuestionGroups(QuestionGroupName).Questions(QuestionName).CurrentAnswer.BackendName
					Case NameType.DisplayName
						Return window.QuestionGroups(QuestionGroupName).Questions(QuestionName).CurrentAnswer.DisplayName
				End Select
			End If
			Return Nothing
		End Function

		Public Shared Function GetCurrentAnswerName(ByVal QuestionGroup As QuestionGroup, ByVal QuestionName As String, Optional ByVal NameTypeLookup As NameType = NameType.BackendName) As String
			If CurrentAnswerExists(QuestionGroup, QuestionName) Then
				Select Case NameTypeLookup
					Case NameType.BackendName
						Return QuestionGroup.Questions(QuestionName).CurrentAnswer.BackendName
					Case NameType.DisplayName
						Return QuestionGroup.Questions(QuestionName).CurrentAnswer.DisplayName
				End Select
			End If
			Return Nothing
		End Function

		Public Shared Function GetCurrentAnswerName(ByVal Question As Question, Optional ByVal NameTypeLookup As NameType = NameType.BackendName) As String
			If CurrentAnswerExists(Question) Then
				Select Case NameTypeLookup
					Case NameType.BackendName
						Return Question.CurrentAnswer.BackendName
					Case NameType.DisplayName
						Return Question.CurrentAnswer.DisplayName
				End Select
			End If
			Return Nothing
		End Function

		''' <summary>
		''' Only the dimension's presence is tested here, so callers need a dimension whose
		''' CurrentAnswer is set before asking for its name.
		''' </summary>
		Public Shared Function GetCurrentAnswerName(ByVal window As AWindow, ByVal DimensionName As String, Optional ByVal NameTypeLookup As NameType = NameType.BackendName) As String
			If DimensionExists(window, DimensionName) Then
				Select Case NameTypeLookup
					Case NameType.BackendName
						Return window.Dimensions(DimensionName).CurrentAnswer.BackendName
					Case NameType.DisplayName
						Return window.Dimensions(DimensionName).CurrentAnswer.DisplayName
				End Select
			End If
			Return Nothing
		End Function

		''' <summary>
		''' Reads Dimension.CurrentAnswer without checks, so both the dimension and its current
		''' answer must be non-Nothing.
		''' </summary>
		Public Shared Function GetCurrentAnswerName(ByVal Dimension As Dimension, Optional ByVal NameTypeLookup As NameType = NameType.BackendName) As String
			Select Case NameTypeLookup
				Case NameType.BackendName
					Return Dimension.CurrentAnswer.BackendName
				Case NameType.DisplayName
					Return Dimension.CurrentAnswer.DisplayName
				Case Else
					Return Nothing
			End Select
		End Function
#End Region

#Region " Existence Functions "
		''' <summary>
		''' Relies on the QuestionGroups indexer returning Nothing for an unknown name; the window
		''' itself must be non-Nothing.
		''' </summary>
		Public Shared Function QuestionGroupExists(ByVal window As AWindow, ByVal QuestionGroupName As String) As Boolean
			If Not IsNothing(window.QuestionGroups(QuestionGroupName)) Then
				Return True
			End If
			Return False
		End Function

		''' <summary>
		''' The ByRef argument is assigned only when the result is True; on False the caller's
		''' variable keeps its previous value. The other ByRef overloads below follow the same rule.
		''' </summary>
		Public Shared Function QuestionGroupExists(ByVal window As AWindow, ByVal QuestionGroupName As String, ByRef oQuestionGroup As QuestionGroup) As Boolean
			If QuestionGroupExists(window, QuestionGroupName) Then
				oQuestionGroup = window.QuestionGroups(QuestionGroupName)
				Return True
			End If
			Return False
		End Function

		Public Shared Function QuestionExists(ByVal window As AWindow, ByVal QuestionGroupName As String, ByVal QuestionName As String) As Boolean
			If QuestionGroupExists(window, QuestionGroupName) AndAlso Not IsNothing(window.QuestionGroups(QuestionGroupName).Questions(QuestionName)) Then
				Return True
			End If
			Return False
		End Function

		Public Shared Function QuestionExists(ByVal QuestionGroup As QuestionGroup, ByVal QuestionName As String) As Boolean
			If Not IsNothing(QuestionGroup.Questions(QuestionName)) Then
				Return True
			End If
			Return False
		End Function

		Public Shared Function QuestionExists(ByVal window As AWindow, ByVal QuestionGroupName As String, ByVal QuestionName As String, ByRef oQuestion As Question) As Boolean
			If QuestionExists(window, QuestionGroupName, QuestionName) Then
				oQuestion = window.QuestionGroups(QuestionGroupName).Questions(QuestionName)
				Return True
			End If
			Return False
		End Function

		Public Shared Function QuestionExists(ByVal QuestionGroup As QuestionGroup, ByVal QuestionName As String, ByRef oQuestion As Question) As Boolean
			If QuestionExists(QuestionGroup, QuestionName) Then
				oQuestion = QuestionGroup.Questions(QuestionName)
				Return True
			End If
			Return False
		End Function

		Public Shared Function AnswerExists(ByVal window As AWindow, ByVal QuestionGroupName As String, ByVal QuestionName As String, ByVal AnswerName As String) As Boolean
			' The group test is repeated inside QuestionExists. AndAlso makes each deeper index
			' run only after the outer level has resolved, so a missing group or question returns
			' False instead of failing.
			If QuestionGroupExists(window, QuestionGroupName) AndAlso QuestionExists(window, QuestionGroupName, QuestionName) AndAlso Not IsNothing(window.QuestionGroups(QuestionGroupName).Questions(QuestionName).Answers(AnswerName)) Then
				Return True
			End If
			Return False
		End Function

		Public Shared Function AnswerExists(ByVal QuestionGroup As QuestionGroup, ByVal QuestionName As String, ByVal AnswerName As String) As Boolean
			If QuestionExists(QuestionGroup, QuestionName) AndAlso Not IsNothing(QuestionGroup.Questions(QuestionName).Answers(AnswerName)) Then
				Return True
			End If
			Return False
		End Function

		Public Shared Function AnswerExists(ByVal Question As Question, ByVal AnswerName As String) As Boolean
			If Not IsNothing(Question.Answers(AnswerName)) Then
				Return True
			End If
			Return False
		End Function

		''' <summary>
		''' Short-circuits on a missing dimension before indexing its Answers.
		''' </summary>
		Public Shared Function AnswerExists(ByVal window As AWindow, ByVal DimensionName As String, ByVal AnswerName As String) As Boolean
			If DimensionExists(window, DimensionName) AndAlso Not IsNothing(window.Dimensions(DimensionName).Answers(AnswerName)) Then
				Return True
			End If
			Return False
		End Function

		Public Shared Function AnswerExists(ByVal Dimension As Dimension, ByVal AnswerName As String) As Boolean
			If Not IsNothing(Dimension.Answers(AnswerName)) Then
				Return True
			End If
			Return False
		End Function

		Public Shared Function AnswerExists(ByVal window As AWindow, ByVal QuestionGroupName As String, ByVal QuestionName As String, ByVal AnswerName As String, ByRef oAnswer As Answer) As Boolean
			If AnswerExists(window, QuestionGroupName, QuestionName, AnswerName) Then
				oAnswer = window.QuestionGroups(QuestionGroupName).Questions(QuestionName).Answers(AnswerName)
				Return True
			End If
			Return False
		End Function

		Public Shared Function AnswerExists(ByVal QuestionGroup As QuestionGroup, ByVal QuestionName As String, ByVal AnswerName As String, ByRef oAnswer As Answer) As Boolean
			If AnswerExists(QuestionGroup, QuestionName, AnswerName) Then
				oAnswer = QuestionGroup.Questions(QuestionName).Answers(AnswerName)
				Return True
			End If
			Return False
		End Function

		Public Shared Function AnswerExists(ByVal Question As Question, ByVal AnswerName As String, ByRef oAnswer As Answer) As Boolean
			If AnswerExists(Question, AnswerName) Then
				oAnswer = Question.Answers(AnswerName)
				Return True
			End If
			Return False
		End Function

		Public Shared Function AnswerExists(ByVal window As AWindow, ByVal DimensionName As String, ByVal AnswerName As String, ByRef oAnswer As Answer) As Boolean
			If AnswerExists(window, DimensionName, AnswerName) Then
				oAnswer = window.Dimensions(DimensionName).Answers(AnswerName)
				Return True
			End If
			Return False
		End Function

		Public Shared Function AnswerExists(ByVal Dimension As Dimension, ByVal AnswerName As String, ByRef oAnswer As Answer) As Boolean
			If AnswerExists(Dimension, AnswerName) Then
				oAnswer = Dimension.Answers(AnswerName)
				Return True
			End If
			Return False
		End Function

		''' <summary>
		''' True only when the group, the question and that question's CurrentAnswer all exist.
		''' </summary>
		Public Shared Function CurrentAnswerExists(ByVal window As AWindow, ByVal QuestionGroupName As String, ByVal QuestionName As String) As Boolean
			If QuestionExists(window, QuestionGroupName, QuestionName) AndAlso Not IsNothing(window.QuestionGroups(QuestionGroupName).Questions(QuestionName).CurrentAnswer) Then
				Return True
			End If
			Return False
		End Function

		Public Shared Function CurrentAnswerExists(ByVal QuestionGroup As QuestionGroup, ByVal QuestionName As String) As Boolean
			If QuestionExists(QuestionGroup, QuestionName) AndAlso Not IsNothing(QuestionGroup.Questions(QuestionName).CurrentAnswer) Then
				Return True
			End If
			Return False
		End Function

		Public Shared Function CurrentAnswerExists(ByVal Question As Question) As Boolean
			If Not IsNothing(Question.CurrentAnswer) Then
				Return True
			End If
			Return False
		End Function

		''' <summary>
		''' Relies on the Dimensions indexer returning Nothing for an unknown name.
		''' </summary>
		Public Shared Function DimensionExists(ByVal window As AWindow, ByVal DimensionName As String) As Boolean
			If Not IsNothing(window.Dimensions(DimensionName)) Then
				Return True
			End If
			Return False
		End Function

		Public Shared Function DimensionExists(ByVal window As AWindow, ByVal DimensionName As String, ByRef oDimension As Dimension) As Boolean
			If DimensionExists(window, DimensionName) Then
				oDimension = window.Dimensions(DimensionName)
				Return True
			End If
			Return False
		End Function

		''' <summary>
		''' Relies on the SystemSettings indexer returning Nothing for an unknown name.
		''' </summary>
		Public Shared Function SystemSettingExists(ByVal window As AWindow, ByVal SystemSettingName As String) As Boolean
			If Not IsNothing(window.SystemSettings(SystemSettingName)) Then
				Return True
			End If
			Return False
		End Function

		Public Shared Function SystemSettingExists(ByVal window As AWindow, ByVal SystemSettingName As String, ByVal oSystemSetting As SystemSetting) As Boolean
			If SystemSettingExists(window, SystemSettingName) Then
				oSystemSetting = window.SystemSettings(SystemSettingName)
				Return True
			End If
			Return False
		End Function
#End Region

		Public Shared Function GetProductType(ByVal SourceWindow As AWindow) As ProductTypes
			Dim productType As ProductTypes
			Return productType
		End Function

		Public Shared Function GetSeries(ByVal SourceWindow As AWindow) As ProductSeries
			Dim series As ProductSeries
			Return series
		End Function

		''' <summary>
		''' Selects which name property the Name Functions read. BackendName is the default for
		''' every getter. DisplayName reads DisplayName on questions and answers but Name on
		''' question groups, and any other value makes the getters return Nothing.
		''' </summary>
		Public Enum NameType As Integer
			BackendName = 0
			DisplayName = 1
		End Enum

		''' <summary>
		''' Values are explicit consecutive integers from 0, so the numbers stored or compared stay
		''' fixed even if members are reordered.
		''' </summary>
		Public Enum ProductSeries As Integer
			HurricaneGuard4200 = 0
			HurricaneGuard6200 = 1
			HurricaneGuard7700 = 2
			HurricaneGuard8700 = 3
			HurricaneGuard9200 = 4
			HurricaneGuardSculptura = 5
			HurricaneGuardLaporte = 6
			HurricaneGuard3200_3300 = 7
			Welsatec4000 = 8
			Welsatec410_430 = 9
			Welsatec6000 = 10
			Welsatec7500_7600 = 11
			Welsatec8600 = 12
			Welsatec8500 = 13
			Welsatec9000 = 14
			WelsatecSculptura = 15
			Welsatec3000_3100 = 16
		End Enum

		Public Enum ProductTypes As Integer
			DirectSet = 0
			SashSet = 1
			Casement = 2
			Awning = 3
			Hopper = 4
			SingleHung = 5
			DoubleHung = 6
			TripleHung = 7
			SlidingGlassDoor = 8
			SingleSlider = 9
			DoubleSlider = 10
			TripleSlider = 11
			QuadSlider = 12
			Sculptura = 13
			PocketDoor = 14
			PatioDoor = 15
			TriplePatioDoor = 16
			QuadPatioDoor = 17
			DoubleSlidingDoor = 18
			TripleSlidingDoor = 19
			QuadSlidingDoor = 20
			SinglePocketDoor = 21
			DoublePocketDoor = 22
			TriplePocketDoor = 23
			QuadPocketDoor = 24
			SingleFrenchDoor = 25
			DoubleFrenchDoor = 26
		End Enum

	End Class

	''' <summary>
	''' Declared directly in Library rather than in HelperClass, so it is referenced as
	''' Library.Location.
	''' </summary>
	Public Enum Location As Integer
		Full = 0
		Left = 1
		Right = 2
		Center = 3
		Left_Center = 4
		Right_Center = 5
		Top = 6
		Bottom = 7
	End Enum

End Class
