' Helpers that check and change the answers, values, visibility and lock state of questions and
' dimensions held by windows, windowsets, window groups, wrappings and grille objects. Most
' overloads find a container or item by name, check that it exists and pass the work to an
' overload that acts on one Question, Dimension or Answer. Validation repairs a radio-button or
' check-box item whose current answer is missing or hidden by selecting its first visible answer.
' Standard filtering hides items that have no visible answers and locks items that have exactly
' one. Both read Answer.Visible when they are called, so they only reflect visibility set
' beforehand, for example through the SetVisibility overloads.
Imports WeltaRia
Imports ZALDETIA.CommonLibrary

Partial Public Class SharedLibrary
    Inherits VSAPKLibrary

    Partial Public Class QnAHelpers

        ''' <summary>
        ''' This function validates all of the Questions within a QuestionList.  This should be used with caution
        ''' as it potentially changes the AnsweredBy value of every Question that doesn't have a current answer
        ''' to paBackendLogicAnsweredBy in order to validate it.
        ''' </summary>
        Public Overloads Shared Function ValidateAllQuestions(ByVal SourceGrillePattern As AGrillePattern, ByVal QuestionList As QuestionList) As Boolean
            ' ReturnValue reports whether any question was changed, not whether every question
            ' ends up valid. It stays False when all questions were already valid, and also when
            ' an invalid question had no visible answer to pick.
            Dim ReturnValue As Boolean = False
            With QuestionList
                For Each SourceQuestion As Question In QuestionList
                    ' Questions that IsQuestionVisible rejects are skipped entirely, so a missing
                    ' or hidden answer on such a question is left as it is.
                    If IsQuestionVisible(SourceQuestion, True) Then
                        Select Case SourceQuestion.QuestionType
                            ' Only radio-button and check-box questions are repaired. Every other
                            ' question type falls through the Select and is never changed by this
                            ' method.
                            Case QuestionTypes.RadioButton, QuestionTypes.CheckBox
                                Dim IsValid As Boolean = True
                                ' A question is invalid when it has no current answer, or when its
                                ' current answer has since been hidden, for example by filtering
                                ' that ran after the answer was chosen.
                                If IsNothing(SourceQuestion.CurrentAnswer) Then
                                    IsValid = False
                                ElseIf SourceQuestion.CurrentAnswer.Visible = False Then
                                    IsValid = False
                                End If
                                If Not IsValid Then
                                    ' The first visible answer in list order wins. For answers [A
                                    ' hidden, B visible, C visible], B is chosen. If no answer is
                                    ' visible, the old current answer is not cleared (unlike
                                    ' ValidateDimension), so a hidden answer or Nothing remains.
                                    For Each SourceAnswer As Answer In SourceQuestion.Answers
                                        If SourceAnswer.Visible Then
                                            StatusLogging.WriteSimpleLogMessage("<ValidateAllQuestions>  Question """ & SourceQuestion.BackendName & """ was required to be validated.  Selected the first available answer.", _
                                                                                StatusReportingHelpers.GenerateDetailedAnswerReport(SourceAnswer), StatusErrorLevels.Warning)
                                            SourceQuestion.CurrentAnswer = SourceAnswer
                                            ' This is the AnsweredBy change the summary warns
                                            ' about. It marks the answer as chosen by backend
                                            ' logic rather than by the user, even on a question
                                            ' that previously had a user answer that became
                                            ' hidden.
                                            SourceQuestion.AnsweredBy = AnsweredBy.paBackendLogicAnsweredBy
                                            ReturnValue = True
                                            ' Leaving the loop here makes sure only one answer is
                                            ' assigned and only one warning is logged per repaired
                                            ' question.
                                            Exit For
                                        End If
                                    Next
                                End If
                        End Select
                    End If
                Next
            End With
            Return ReturnValue
        End Function

        ''' <summary>
        ''' This function validates all of the Questions within a Window based upon on visibility information
        ''' </summary>
        Public Overloads Shared Function ValidateAllQuestions(ByVal SourceWindow As AWindow, ByVal QuestionGroupList As QuestionGroupList) As Boolean
            ' True when the questions of at least one group were changed. An empty group list
            ' returns False.
            Dim ReturnValue As Boolean = False
            Dim SourceQuestionGroup As QuestionGroup
            For Each SourceQuestionGroup In QuestionGroupList
                ' Or, unlike OrElse, always evaluates both sides. Every group is therefore
                ' validated even after an earlier group returned True. Rewriting this with OrElse
                ' and ReturnValue first would skip the remaining groups once one group changed.
                ReturnValue = ValidateAllQuestions(SourceWindow, SourceQuestionGroup.Questions) Or ReturnValue
            Next
            Return ReturnValue
        End Function

        Public Overloads Shared Function ValidateAllQuestions(ByVal wrapping As MIREVELWrapping, ByVal QuestionGroupList As QuestionGroupList) As Boolean
            ' Same pattern as the AWindow group overload, but with a wrapping as the owner passed
            ' down for each group's questions.
            Dim ReturnValue As Boolean = False
            Dim SourceQuestionGroup As QuestionGroup
            For Each SourceQuestionGroup In QuestionGroupList
                ' The non-short-circuit Or keeps every group validated even after an earlier one
                ' reported a change.
                ReturnValue = ValidateAllQuestions(wrapping, SourceQuestionGroup.Questions) Or ReturnValue
            Next
            Return ReturnValue
        End Function

        ''' <summary>
        ''' Validates only this window's own question groups. Sub-units are ignored; use the
        ''' CheckSubUnits overload to include them.
        ''' </summary>
        Public Overloads Shared Function ValidateAllQuestions(ByVal SourceWindow As AWindow) As Boolean
            Return ValidateAllQuestions(SourceWindow, SourceWindow.QuestionGroups)
        End Function

        Public Overloads Shared Function ValidateAllQuestions(ByVal SourceWindow As AWindow, ByVal CheckSubUnits As Boolean) As Boolean

            ' The parent window is validated before its sub-units.
            Dim returnvalue As Boolean = ValidateAllQuestions(SourceWindow, SourceWindow.QuestionGroups)
            Dim SourceUnit As AWindow

            ' When CheckSubUnits is True, the flag is passed on, so the whole tree of sub-units is
            ' walked depth-first. The result is True if any window in the tree had a question
            ' changed.
            If CheckSubUnits Then
                For Each SourceUnit In SourceWindow.SubUnits
                    ' The recursive call comes before Or, so each sub-unit is processed whatever
                    ' the running result already is.
                    returnvalue = ValidateAllQuestions(SourceUnit, CheckSubUnits) Or returnvalue
                Next
            End If
            Return returnvalue

        End Function

        ''' <summary>
        ''' Uses the wrapping's own question groups as the list to validate.
        ''' </summary>
        Public Overloads Shared Function ValidateAllQuestions(ByVal wrapping As MIREVELWrapping) As Boolean
            Return ValidateAllQuestions(wrapping, wrapping.QuestionGroups)
        End Function

        ''' <summary>
        ''' Validates the grille app's flat question list, which has no groups.
        ''' </summary>
        Public Overloads Shared Function ValidateAllQuestions(ByVal grilleapp As AGrilleApp) As Boolean
            Return ValidateAllQuestions(grilleapp, grilleapp.Questions)
        End Function

        ''' <summary>
        ''' Validates the grille pattern's flat question list, with the pattern passed as the owner.
        ''' </summary>
        Public Overloads Shared Function ValidateAllQuestions(ByVal grillepattern As AGrillePattern) As Boolean
            Return ValidateAllQuestions(grillepattern, grillepattern.Questions)
        End Function

        ''' <summary>
        ''' This function validates all of the Dimensions within a Window based upon on visibility information.
        ''' </summary>
        Public Overloads Shared Sub ValidateAllDimensions(ByVal SourceWindow As AWindow)
            ' The Boolean that ValidateDimension returns is discarded. A caller of this Sub
            ' therefore cannot tell whether a dimension still has no usable answer afterwards.
            Dim SourceDimension As Dimension
            For Each SourceDimension In SourceWindow.Dimensions
                ValidateDimension(SourceWindow, SourceDimension)
            Next
        End Sub

        Public Overloads Shared Sub ValidateAllDimensions(ByVal SourceWindow As AWindow, ByVal CheckSubUnits As Boolean)
            ' The window's own dimensions are validated first. Its sub-units follow only when
            ' CheckSubUnits is True.
            ValidateAllDimensions(SourceWindow)
            Dim SourceUnit As AWindow
            If CheckSubUnits Then
                For Each SourceUnit In SourceWindow.SubUnits
                    ' Passing CheckSubUnits on makes the recursion reach every nested sub-unit,
                    ' not just direct children.
                    ValidateAllDimensions(SourceUnit, CheckSubUnits)
                Next
            End If
        End Sub

        Public Overloads Shared Sub ValidateAllDimensions(ByVal SourceWindowset As AWindowset)
            Dim SourceDimension As Dimension
            For Each SourceDimension In SourceWindowset.Dimensions
                ' Same walk as the AWindow version, over the windowset's dimension list, with the
                ' results discarded.
                ValidateDimension(SourceWindowset, SourceDimension)
            Next
        End Sub

        ''' <summary>
        ''' This function validates a Dimension within a Window based upon on visibility information.
        ''' This function should not be used to indiscriminately validate all dimensions because only
        ''' the first visible answer is selected.  This function should be used to validate specific
        ''' dimensions in the context of filtering, such as being called by ProcessQuestionGroupAnswersChange()
        ''' when a trigger question is set.
        ''' </summary>
        Public Overloads Shared Function ValidateDimension(ByVal SourceWindow As AWindow, ByVal SourceDimension As Dimension) As Boolean

            ' Unlike ValidateAllQuestions, ReturnValue here means the dimension ends in a valid
            ' state. A visible current answer gives True. A hidden current answer with a later
            ' visible answer gives True after repair. No visible answers gives False with no
            ' answer set. FormulaBox gives False. Any other type gives True untouched.
            Dim ReturnValue As Boolean = False
            With SourceDimension
                Select Case SourceDimension.QuestionType
                    Case QuestionTypes.RadioButton, QuestionTypes.CheckBox
                        Dim IsValid As Boolean = True
                        ' A choice dimension is invalid when it has no current answer or when its
                        ' current answer is no longer visible.
                        If IsNothing(.CurrentAnswer) Then
                            IsValid = False
                        ElseIf .CurrentAnswer.Visible = False Then
                            IsValid = False
                        End If
                        If Not IsValid Then
                            ' Clearing first means that a dimension with no visible answers ends
                            ' with no answer at all, rather than keeping a hidden one.
                            .CurrentAnswer = Nothing
                            For Each SourceAnswer As Answer In .Answers
                                If SourceAnswer.Visible Then
                                    StatusLogging.WriteSimpleLogMessage("<ValidateDimension>  Dimension """ & SourceDimension.BackendName & """ was required to be validated.  Selected the first available answer.", _
                                                                        StatusReportingHelpers.GenerateDetailedAnswerReport(SourceAnswer), StatusErrorLevels.Warning)
                                    ' Unlike the question version, no AnsweredBy flag is set here.
                                    ' Only the current answer changes.
                                    SourceDimension.CurrentAnswer = SourceAnswer
                                    ReturnValue = True
                                    Exit For
                                End If
                            Next
                        Else
                            ' An already valid answer is kept even if an earlier answer in the
                            ' list is visible. The first visible answer is only chosen when a
                            ' repair is needed.
                            ReturnValue = True
                        End If
                    Case QuestionTypes.FormulaBox
                        ' This question type cannot be validated because there are no answers...
                    Case Else
                        ReturnValue = True
                End Select
            End With
            Return ReturnValue

        End Function

        ''' <summary>
        ''' Same rules and return meaning as the AWindow overload, applied to a dimension of a
        ''' windowset. The three ValidateDimension overloads repeat the same body, so a change to
        ''' the validation rules has to be made in each of them.
        ''' </summary>
        Public Overloads Shared Function ValidateDimension(ByVal SourceWindowset As AWindowset, ByVal SourceDimension As Dimension) As Boolean
            Dim ReturnValue As Boolean = False
            With SourceDimension
                Select Case SourceDimension.QuestionType
                    Case QuestionTypes.RadioButton, QuestionTypes.CheckBox
                        Dim IsValid As Boolean = True
                        If IsNothing(.CurrentAnswer) Then
                            IsValid = False
                        ElseIf .CurrentAnswer.Visible = False Then
                            IsValid = False
                        End If
                        If Not IsValid Then
                            ' As in the window version, this clears the hidden answer so that a
                            ' dimension with no visible answer is left empty.
                            .CurrentAnswer = Nothing
                            For Each SourceAnswer As Answer In .Answers
                                If SourceAnswer.Visible Then
                                    StatusLogging.WriteSimpleLogMessage("<ValidateDimension>  Dimension """ & SourceDimension.BackendName & """ was required to be validated.  Selected the first available answer.", _
                                                                        StatusReportingHelpers.GenerateDetailedAnswerReport(SourceAnswer), StatusErrorLevels.Warning)
                                    SourceDimension.CurrentAnswer = SourceAnswer
                                    ReturnValue = True
                                    Exit For
                                End If
                            Next
                        Else
                            ReturnValue = True
                        End If
                    Case QuestionTypes.FormulaBox
                        ' This question type cannot be validated because there are no answers...
                    Case Else
                        ReturnValue = True
                End Select
            End With
            Return ReturnValue
        End Function


        ''' <summary>
        ''' Same rules and return meaning as the AWindow overload, applied to a dimension of a
        ''' window group.
        ''' </summary>
        Public Overloads Shared Function ValidateDimension(ByVal SourceWindowGroup As AWindowGroup, ByVal SourceDimension As Dimension) As Boolean
            Dim ReturnValue As Boolean = False
            With SourceDimension
                Select Case SourceDimension.QuestionType
                    Case QuestionTypes.RadioButton, QuestionTypes.CheckBox
                        Dim IsValid As Boolean = True
                        If IsNothing(.CurrentAnswer) Then
                            IsValid = False
                        ElseIf .CurrentAnswer.Visible = False Then
                            IsValid = False
                        End If
                        If Not IsValid Then
                            ' Clears the invalid answer before searching, so a failed search
                            ' leaves Nothing rather than a hidden answer.
                            .CurrentAnswer = Nothing
                            For Each SourceAnswer As Answer In .Answers
                                If SourceAnswer.Visible Then
                                    StatusLogging.WriteSimpleLogMessage("<ValidateDimension>  Dimension """ & SourceDimension.BackendName & """ was required to be validated.  Selected the first available answer.", _
                                                                        StatusReportingHelpers.GenerateDetailedAnswerReport(SourceAnswer), StatusErrorLevels.Warning)
                                    SourceDimension.CurrentAnswer = SourceAnswer
                                    ReturnValue = True
                                    Exit For
                                End If
                            Next
                        Else
                            ReturnValue = True
                        End If
                    Case QuestionTypes.FormulaBox
                        ' This question type cannot be validated because there are no answers...
                    Case Else
                        ReturnValue = True
                End Select
            End With
            Return ReturnValue
        End Function

        Public Overloads Shared Function SetDimensionCurrentAnswer(ByVal SourceDimension As Dimension, ByVal SourceAnswer As Answer) As Boolean
            ' The Contains check rejects an answer object that belongs to a different dimension
            ' and returns False. Visibility is not checked, so a hidden answer can be set this
            ' way.
            If SourceDimension.Answers.Contains(SourceAnswer) Then
                SourceDimension.CurrentAnswer = SourceAnswer
                Return True
            Else
                Return False
            End If
        End Function

        Public Overloads Shared Function SetDimensionCurrentAnswer(ByVal SourceDimension As Dimension, ByVal AnswerName As String) As Boolean
            ' Guards against an answer name with no match before forwarding. When the name is not
            ' found, no Return runs, so the function gives False, the default value of Boolean.
            If Not IsNothing(SourceDimension.Answers(AnswerName)) Then
                Return SetDimensionCurrentAnswer(SourceDimension, SourceDimension.Answers(AnswerName))
            End If
        End Function

        Public Overloads Shared Function SetDimensionCurrentAnswer(ByVal SourceDimension As Dimension, ByVal AnswerValue As Single) As Boolean
            Dim SourceAnswer As Answer
            For Each SourceAnswer In SourceDimension.Answers
                ' This compares Single values for exact equality, and the first matching answer in
                ' list order is used. A value such as 0.1 produced by a different calculation may
                ' not compare equal and then gives False.
                If SourceAnswer.FloatValue = AnswerValue Then
                    Return SetDimensionCurrentAnswer(SourceDimension, SourceAnswer)
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' This function sets the CurrentAnswer of a Question to a pre-determined answer.  The answer may not be visible
        ''' or be logically true, so this function should be used with care.
        ''' </summary>
        Public Overloads Shared Function SetQuestionCurrentAnswer(ByVal SourceQuestion As Question, ByVal SourceAnswer As Answer) As Boolean
            ' Membership is the only check. As the summary notes, the answer may be hidden, and
            ' AnsweredBy is left unchanged.
            If SourceQuestion.Answers.Contains(SourceAnswer) Then
                SourceQuestion.CurrentAnswer = SourceAnswer
                Return True
            Else
                Return False
            End If
        End Function

        Public Overloads Shared Function SetQuestionCurrentAnswer(ByVal SourceQuestion As Question, ByVal AnswerName As String) As Boolean
            ' An unknown answer name skips the assignment, and the function returns the Boolean
            ' default, False.
            If Not IsNothing(SourceQuestion.Answers(AnswerName)) Then
                Return SetQuestionCurrentAnswer(SourceQuestion, SourceQuestion.Answers(AnswerName))
            End If
        End Function

        Public Overloads Shared Function SetQuestionCurrentAnswer(ByVal SourceGrilleApp As AGrilleApp, ByVal QuestionName As String, ByVal AnswerName As String) As Boolean
            ' When the grille app has no question of that name, nothing is set and the result is
            ' False.
            If QuestionExists(SourceGrilleApp, QuestionName) Then
                Return SetQuestionCurrentAnswer(SourceGrilleApp.Questions(QuestionName), AnswerName)
            End If
        End Function

        Public Overloads Shared Function SetQuestionCurrentAnswer(ByVal SourceGrillePattern As AGrillePattern, ByVal QuestionName As String, ByVal AnswerName As String) As Boolean
            ' When the grille pattern has no question of that name, nothing is set and the result
            ' is False.
            If QuestionExists(SourceGrillePattern, QuestionName) Then
                Return SetQuestionCurrentAnswer(SourceGrillePattern.Questions(QuestionName), AnswerName)
            End If
        End Function

        Public Overloads Shared Function SetQuestionCurrentAnswer(ByVal SourceQuestionGroup As QuestionGroup, ByVal QuestionName As String, ByVal AnswerName As String) As Boolean
            ' The question name is looked up only within this group.
            If QuestionExists(SourceQuestionGroup, QuestionName) Then
                Return SetQuestionCurrentAnswer(SourceQuestionGroup.Questions(QuestionName), AnswerName)
            End If
        End Function

        Public Overloads Shared Function SetQuestionCurrentAnswer(ByVal SourceWindow As Window, ByVal QuestionGroupName As String, ByVal QuestionName As String, ByVal AnswerName As String) As Boolean
            ' The group is found by name first. A missing group or a missing question both end
            ' with a False result and no change.
            If QuestionGroupExists(SourceWindow, QuestionGroupName) Then
                Return SetQuestionCurrentAnswer(SourceWindow.QuestionGroups(QuestionGroupName), QuestionName, AnswerName)
            End If
        End Function

        ' AnswerValue based functions
        Public Overloads Shared Function SetQuestionCurrentAnswer(ByVal SourceQuestion As Question, ByVal AnswerValue As Single) As Boolean
            Dim SourceAnswer As Answer
            ' The first answer whose FloatValue exactly equals AnswerValue is used. If none
            ' matches, the loop ends without a Return and the function yields False.
            For Each SourceAnswer In SourceQuestion.Answers
                If SourceAnswer.FloatValue = AnswerValue Then
                    Return SetQuestionCurrentAnswer(SourceQuestion, SourceAnswer)
                End If
            Next
        End Function

        Public Overloads Shared Function SetQuestionCurrentAnswer(ByVal SourceGrilleApp As AGrilleApp, ByVal QuestionName As String, ByVal AnswerValue As Single) As Boolean
            ' Forwards to the value-based Question overload once the grille app is known to hold
            ' the named question.
            If QuestionExists(SourceGrilleApp, QuestionName) Then
                Return SetQuestionCurrentAnswer(SourceGrilleApp.Questions(QuestionName), AnswerValue)
            End If
        End Function

        Public Overloads Shared Function SetQuestionCurrentAnswer(ByVal SourceGrillePattern As AGrillePattern, ByVal QuestionName As String, ByVal AnswerValue As Single) As Boolean
            ' Forwards to the value-based Question overload once the grille pattern is known to
            ' hold the named question.
            If QuestionExists(SourceGrillePattern, QuestionName) Then
                Return SetQuestionCurrentAnswer(SourceGrillePattern.Questions(QuestionName), AnswerValue)
            End If
        End Function


        Public Overloads Shared Function SetQuestionCurrentAnswer(ByVal SourceQuestionGroup As QuestionGroup, ByVal QuestionName As String, ByVal AnswerValue As Single) As Boolean
            ' The question is looked up by name within the group, then its answer is found by
            ' value.
            If QuestionExists(SourceQuestionGroup, QuestionName) Then
                Return SetQuestionCurrentAnswer(SourceQuestionGroup.Questions(QuestionName), AnswerValue)
            End If
        End Function

        Public Overloads Shared Function SetQuestionCurrentAnswer(ByVal SourceWindow As Window, ByVal QuestionGroupName As String, ByVal QuestionName As String, ByVal AnswerValue As Single) As Boolean
            ' Resolves group, then question by name, then answer by value. A failure at any step
            ' gives False.
            If QuestionGroupExists(SourceWindow, QuestionGroupName) Then
                Return SetQuestionCurrentAnswer(SourceWindow.QuestionGroups(QuestionGroupName), QuestionName, AnswerValue)
            End If
        End Function


        ''' <summary>
        ''' This function applies standard filtering to an individual question.  (Questions with no visible answers are hidden.
        ''' Questions with only 1 visible answer are locked.)
        ''' </summary>
        Public Overloads Shared Sub ApplyStandardFiltering(ByVal SourceQuestion As Question)
            ' Filtering only ever hides or locks. It never unhides or unlocks, so an item with two
            ' or more visible answers keeps whatever state earlier passes gave it. For example, 0
            ' visible answers hides the question, 1 locks it, and 3 leaves it as it was.
            With SourceQuestion
                Select Case SourceQuestion.QuestionType
                    Case QuestionTypes.RadioButton, QuestionTypes.CheckBox
                        ' VisibleAnswerCount depends on the answer visibility set before this
                        ' call, so visibility filtering has to run first for the count to be
                        ' meaningful.
                        If SourceQuestion.Answers.VisibleAnswerCount = 0 Then
                            StatusLogging.WriteSimpleLogMessage("<ApplyStandardFiltering>  Question """ & .BackendName & """ was hidden due to no answers being available.", _
                                                                StatusReportingHelpers.GenerateDetailedQuestionReport(SourceQuestion), StatusErrorLevels.Warning)
                            ' The CommonLogicValue marker and the Visible flag are both set, so
                            ' the hide is recorded in both places.
                            .CommonLogicValue = CommonLogicValues.paCommonHide
                            .Visible = False
                        ElseIf SourceQuestion.Answers.VisibleAnswerCount = 1 Then
                            StatusLogging.WriteSimpleLogMessage("<ApplyStandardFiltering>  Question """ & .BackendName & """ was locked due to only one answer being available.", _
                                StatusReportingHelpers.GenerateDetailedQuestionReport(SourceQuestion), StatusErrorLevels.Warning)
                            ' The CommonLocked marker and the Locked flag are both set. The single
                            ' visible answer is not selected here; ValidateAllQuestions or
                            ' SetQuestionCurrentAnswer has to do that.
                            .CommonLocked = CommonLock.paCommonLock
                            .Locked = True
                        End If
                End Select
            End With
        End Sub

        ''' <summary>
        ''' This function applies standard filtering to an individual dimension.  (Dimensions with no visible answers are hidden.
        ''' Dimensions with only 1 visible answer are locked.)
        ''' </summary>
        Public Overloads Shared Sub ApplyStandardFiltering(ByVal SourceDimension As Dimension)
            ' Same 0-hide, 1-lock rule as the Question overload, applied to a dimension and logged
            ' with a dimension report. Non-choice dimensions are not touched.
            With SourceDimension
                Select Case SourceDimension.QuestionType
                    Case QuestionTypes.RadioButton, QuestionTypes.CheckBox
                        If SourceDimension.Answers.VisibleAnswerCount = 0 Then
                            StatusLogging.WriteSimpleLogMessage("<ApplyStandardFiltering>  Dimension """ & .BackendName & """ was hidden due to no answers being available.", _
                                                                StatusReportingHelpers.GenerateDetailedDimensionReport(SourceDimension), StatusErrorLevels.Warning)
                            ' Hiding a dimension does not clear its current answer.
                            ' ValidateDimension handles that separately.
                            .CommonLogicValue = CommonLogicValues.paCommonHide
                            .Visible = False
                        ElseIf SourceDimension.Answers.VisibleAnswerCount = 1 Then
                            StatusLogging.WriteSimpleLogMessage("<ApplyStandardFiltering>  Dimension """ & .BackendName & """ was locked due to only one answer being available.", _
                                                                StatusReportingHelpers.GenerateDetailedDimensionReport(SourceDimension), StatusErrorLevels.Warning)
                            ' As with questions, locking does not choose the one visible answer.
                            .CommonLocked = CommonLock.paCommonLock
                            .Locked = True
                        End If
                End Select
            End With
        End Sub

        ''' <summary>
        ''' This subroutine performs standard filtering on all of the Questions in a QuestionList.
        ''' </summary>
        Public Overloads Shared Sub ApplyStandardFilteringToAllQuestions(ByVal SourceQuestions As QuestionList)
            Dim SourceQuestion As Question
            ' Each question is filtered on its own. Order does not matter, because no question's
            ' result depends on another's.
            For Each SourceQuestion In SourceQuestions
                ApplyStandardFiltering(SourceQuestion)
            Next
        End Sub

        ''' <summary>
        ''' This subroutine performs standard filtering on all of the Questions in a QuestionGroupList.
        ''' </summary>
        Public Overloads Shared Sub ApplyStandardFilteringToAllQuestions(ByVal SourceQuestionGroups As QuestionGroupList)
            Dim SourceQuestionGroup As QuestionGroup
            ' Walks every group and filters each group's flat question list.
            For Each SourceQuestionGroup In SourceQuestionGroups
                ApplyStandardFilteringToAllQuestions(SourceQuestionGroup.Questions)
            Next
        End Sub

        ''' <summary>
        ''' This subroutine performs standard filtering on all of the Questions in a Window.
        ''' </summary>
        Public Overloads Shared Sub ApplyStandardFilteringToAllQuestions(ByVal SourceWindow As AWindow)
            ' Covers only this window's own groups. Sub-units are included only by the
            ' CheckSubUnits overload.
            ApplyStandardFilteringToAllQuestions(SourceWindow.QuestionGroups)
        End Sub

        Public Overloads Shared Sub ApplyStandardFilteringToAllQuestions(ByVal SourceWindow As AWindow, ByVal CheckSubUnits As Boolean)
            ApplyStandardFilteringToAllQuestions(SourceWindow.QuestionGroups)
            Dim SourceUnit As AWindow
            If CheckSubUnits Then
                ' When CheckSubUnits is True, the flag is passed down, so every nested sub-unit is
                ' filtered after its parent.
                For Each SourceUnit In SourceWindow.SubUnits
                    ApplyStandardFilteringToAllQuestions(SourceUnit, CheckSubUnits)
                Next
            End If
        End Sub

        ''' <summary>
        ''' This subroutine performs standard filtering on all of the Questions in a GrilleApp.
        ''' </summary>
        Public Overloads Shared Sub ApplyStandardFilteringToAllQuestions(ByVal SourceGrilleApp As AGrilleApp)
            ' A grille app holds a flat question list, so it is filtered directly without a group
            ' walk.
            ApplyStandardFilteringToAllQuestions(SourceGrilleApp.Questions)
        End Sub

        ''' <summary>
        ''' This subroutine performs standard filtering on all of the Questions in a Wrapping.
        ''' </summary>
        Public Overloads Shared Sub ApplyStandardFilteringToAllQuestions(ByVal SourceWrapping As MIREVELWrapping)
            ' Filters every question in every group of the wrapping.
            ApplyStandardFilteringToAllQuestions(SourceWrapping.QuestionGroups)
        End Sub

        ''' <summary>
        ''' This subroutine performs standard filtering on all of the Dimensions in a DimensionList.
        ''' </summary>
        Public Overloads Shared Sub ApplyStandardFilteringToAllDimensions(ByVal SourceDimensions As DimensionList)
            Dim SourceDimension As Dimension
            ' Each dimension is filtered independently by the Dimension overload.
            For Each SourceDimension In SourceDimensions
                ApplyStandardFiltering(SourceDimension)
            Next
        End Sub

        ''' <summary>
        ''' This subroutine performs standard filtering on all of the Dimensions in a Window.
        ''' </summary>
        Public Overloads Shared Sub ApplyStandardFilteringToAllDimensions(ByVal SourceWindow As AWindow)
            ' Only this window's own dimensions are filtered.
            ApplyStandardFilteringToAllDimensions(SourceWindow.Dimensions)
        End Sub

        Public Overloads Shared Sub ApplyStandardFilteringToAllDimensions(ByVal SourceWindow As AWindow, ByVal CheckSubUnits As Boolean)
            ApplyStandardFilteringToAllDimensions(SourceWindow.Dimensions)
            Dim SourceUnit As AWindow
            If CheckSubUnits Then
                ' The recursion carries CheckSubUnits down, so the whole sub-unit tree is filtered
                ' depth-first.
                For Each SourceUnit In SourceWindow.SubUnits
                    ApplyStandardFilteringToAllDimensions(SourceUnit, CheckSubUnits)
                Next
            End If
        End Sub

        ''' <summary>
        ''' This function sets the Dimension Value of a Dimension.
        ''' </summary>
        Public Overloads Shared Function SetDimensionValue(ByVal SourceDimension As Dimension, ByVal Value As Single) As Boolean
            ' The value is stored without any range check, and the result is always True.
            SourceDimension.Value = Value
            Return True
        End Function

        ''' <summary>
        ''' This function sets the Dimension Value of a Dimension within a Window.
        ''' </summary>
        Public Overloads Shared Function SetDimensionValue(ByVal SourceWindow As AWindow, ByVal DimensionName As String, ByVal Value As Single) As Boolean
            ' For an unknown dimension name, nothing is set and the function returns the Boolean
            ' default, False.
            If DimensionExists(SourceWindow, DimensionName) Then
                Return SetDimensionValue(SourceWindow.Dimensions(DimensionName), Value)
            End If
        End Function

        ''' <summary>
        ''' This function sets the Dimension Value of a Dimension within a Windowset.
        ''' </summary>
        Public Overloads Shared Function SetDimensionValue(ByVal SourceWindowset As AWindowset, ByVal DimensionName As String, ByVal Value As Single) As Boolean
            ' Same as the window version, but the lookup is in the windowset's dimension list.
            If DimensionExists(SourceWindowset, DimensionName) Then
                Return SetDimensionValue(SourceWindowset.Dimensions(DimensionName), Value)
            End If
        End Function

        ''' <summary>
        ''' This subroutine sets the Visibility property of a Question.
        ''' </summary>
        Public Overloads Shared Sub SetVisibility(ByVal SourceQuestion As Question, ByVal Visible As Boolean)
            ' Changes only the Visible flag, not CommonLogicValue, unlike the hide done by
            ' ApplyStandardFiltering.
            SourceQuestion.Visible = Visible
        End Sub

        ''' <summary>
        ''' This subroutine sets the Visibility property of a Dimension.
        ''' </summary>
        Public Overloads Shared Sub SetVisibility(ByVal SourceDimension As Dimension, ByVal Visible As Boolean)
            SourceDimension.Visible = Visible
        End Sub

        ''' <summary>
        ''' This subroutine sets the Visibility property of an Answer.
        ''' </summary>
        Public Overloads Shared Sub SetVisibility(ByVal SourceAnswer As Answer, ByVal Visible As Boolean)
            ' Answer visibility is what validation and filtering read, so it has to be set before
            ' they run.
            SourceAnswer.Visible = Visible
        End Sub

        ''' <summary>
        ''' This subroutine sets the Visibility property of a Dimension within a Window.
        ''' </summary>
        Public Overloads Shared Sub SetVisibility(ByVal SourceWindow As AWindow, ByVal DimensionName As String, ByVal Visible As Boolean)
            ' An unknown dimension name is ignored silently. The Sub gives no sign that nothing
            ' changed.
            If DimensionExists(SourceWindow, DimensionName) Then
                SetVisibility(SourceWindow.Dimensions(DimensionName), Visible)
            End If
        End Sub

        ''' <summary>
        ''' This subroutine sets the Visibility property of a Question within a QuestionGroup.
        ''' </summary>
        Public Overloads Shared Sub SetVisibility(ByVal SourceQuestionGroup As QuestionGroup, ByVal QuestionName As String, ByVal Visible As Boolean)
            ' A missing question name is ignored without error.
            If QuestionExists(SourceQuestionGroup, QuestionName) Then
                SetVisibility(SourceQuestionGroup.Questions(QuestionName), Visible)
            End If
        End Sub

        ''' <summary>
        ''' This subroutine sets the Visibility property of an Answer within a Question.
        ''' </summary>
        Public Overloads Shared Sub SetVisibility(ByVal SourceQuestion As Question, ByVal AnswerName As String, ByVal Visible As Boolean)
            ' Only an existing answer is changed. An unknown answer name leaves the question as it
            ' was.
            If AnswerExists(SourceQuestion, AnswerName) Then
                SetVisibility(SourceQuestion.Answers(AnswerName), Visible)
            End If
        End Sub

        ''' <summary>
        ''' This subroutine sets the Visibility property of an Answer within a Dimension.
        ''' </summary>
        Public Overloads Shared Sub SetVisibility(ByVal SourceDimension As Dimension, ByVal AnswerName As String, ByVal Visible As Boolean)
            ' Only an existing answer is changed. An unknown answer name leaves the dimension as
            ' it was.
            If AnswerExists(SourceDimension, AnswerName) Then
                SetVisibility(SourceDimension.Answers(AnswerName), Visible)
            End If
        End Sub

        ''' <summary>
        ''' This subroutine sets the Visibility property of a Question within a QuestionGroup within a Window.
        ''' </summary>
        Public Overloads Shared Sub SetVisibility(ByVal SourceWindow As AWindow, ByVal QuestionGroupName As String, ByVal QuestionName As String, ByVal Visible As Boolean)
            ' The group is resolved by name first, then the question by name within it. A miss at
            ' either step does nothing.
            If QuestionGroupExists(SourceWindow, QuestionGroupName) Then
                SetVisibility(SourceWindow.QuestionGroups(QuestionGroupName), QuestionName, Visible)
            End If
        End Sub

        ''' <summary>
        ''' This subroutine sets the Visibility property of an Answer within a Dimension within a Windowset.
        ''' </summary>
        Public Overloads Shared Sub SetVisibility(ByVal SourceWindowset As AWindowset, ByVal DimensionName As String, ByVal AnswerName As String, ByVal Visible As Boolean)
            ' Resolves the windowset's dimension by name, then the answer by name. Either miss
            ' leaves everything unchanged.
            If DimensionExists(SourceWindowset, DimensionName) Then
                SetVisibility(SourceWindowset.Dimensions(DimensionName), AnswerName, Visible)
            End If
        End Sub

        ''' <summary>
        ''' This subroutine sets the Visibility property of an Answer within a Question within a QuestionGroup.
        ''' </summary>
        Public Overloads Shared Sub SetVisibility(ByVal SourceQuestionGroup As QuestionGroup, ByVal QuestionName As String, ByVal AnswerName As String, ByVal Visible As Boolean)
            ' Resolves the question within the group, then forwards to the answer-level overload
            ' for that question.
            If QuestionExists(SourceQuestionGroup, QuestionName) Then
                SetVisibility(SourceQuestionGroup.Questions(QuestionName), AnswerName, Visible)
            End If
        End Sub

        ''' <summary>
        ''' This subroutine sets the Visibility property of an Answer within a Question within a QuestionGroup within a Window.
        ''' </summary>
        Public Overloads Shared Sub SetVisibility(ByVal SourceWindow As AWindow, ByVal QuestionGroupName As String, ByVal QuestionName As String, ByVal AnswerName As String, ByVal Visible As Boolean)
            If QuestionGroupExists(SourceWindow.QuestionGroups(QuestionGroupName)) Then
                ' Forwards to the QuestionGroup overload, which in turn checks the question name
                ' and then the answer name before changing anything.
                SetVisibility(SourceWindow.QuestionGroups(QuestionGroupName), QuestionName, AnswerName, Visible)
            End If
        End Sub

        ''' <summary>
        ''' This subroutine sets the Visibility property of an Answer within a Dimension within a WindowGroup.
        ''' </summary>
        Public Overloads Shared Sub SetVisibility(ByVal SourceWindowGroup As AWindowGroup, ByVal DimensionName As String, ByVal AnswerName As String, ByVal Visible As Boolean)
            ' Resolves the window group's dimension by name and then changes the named answer's
            ' visibility. An unknown name at either level does nothing.
            If DimensionExists(SourceWindowGroup, DimensionName) Then
                SetVisibility(SourceWindowGroup.Dimensions(DimensionName), AnswerName, Visible)
            End If
        End Sub
    End Class

End Class
