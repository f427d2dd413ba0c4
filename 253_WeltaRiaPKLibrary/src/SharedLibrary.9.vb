#Region "Imports"

Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.DataAccessInterface
Imports ZALDETIA.Framework.Utils
Imports ZALDETIA.Interface
Imports WeltaRia.ParadigmPlusAppConfig

#End Region

Partial Public Class SharedLibrary
    Inherits VSAPKLibrary

#Region " QnA Helpers "

    Partial Public Class QnAHelpers

#Region "Validation Functions"

#Region "Question Validation Functions"

        ''' <summary>
        ''' Goes through the provided questions and validates their current answer. Iterates answers to populate current answer if needed.
        ''' </summary>
        ''' <param name="sourceWrapping">Wrapping the Questions belong to.</param>
        ''' <param name="questionList">Dimensions to validate.</param>
        ''' <returns>Returns true if current answer changed, otherwise false.</returns>
        ''' <remarks></remarks>
        <Obsolete("This overload does not support the QA script history feature. Use ValidateAllQuestions(ByVal sourceWrapping As WeltaRia.MIREVELWrapping) or ValidateAllQuestions(ByVal sourceWrapping As WeltaRia.MIREVELWrapping, ByVal questionGroupList As WeltaRia.QuestionGroupList)", False)>
        Public Shared Function ValidateAllQuestions(ByVal sourceWrapping As MIREVELWrapping, ByVal questionList As QuestionList) As Boolean
            Dim returnValue As Boolean = False
            Dim isNomenclatureBrand As Boolean = sourceWrapping.DataAccess.IsNomenclatureBrand

            ' OfType drops entries that are not Question. This overload writes no history.
            For Each currentQuestion As Question In questionList.OfType(Of Question).Where(Function(q) q.Visible AndAlso q.IsMultiChoice).Select(Function(myQuestion) myQuestion)
                If ValidateCurrentAnswerShared(currentQuestion, isNomenclatureBrand) Then
                    returnValue = True
                End If
            Next

            Return returnValue
        End Function

        ''' <summary>
        ''' Goes through the provided questions and validates their current answer. Iterates answers to populate current answer if needed.
        ''' NOTE: Intentionally not marked obsolete. This overload supports the QA script history feature.
        ''' </summary>
        ''' <param name="sourceGrilleApp">GrilleApp the Questions belong to.</param>
        ''' <param name="questionList">Dimensions to validate.</param>
        ''' <returns>Returns true if current answer changed, otherwise false.</returns>
        ''' <remarks></remarks>
        Public Shared Function ValidateAllQuestions(ByVal sourceGrilleApp As AGrilleApp, ByVal questionList As QuestionList) As Boolean
            Dim returnValue As Boolean = False
            Dim isNomenclatureBrand As Boolean = sourceGrilleApp.DataAccess.IsNomenclatureBrand
            ' History needs a window to attach to. Without one, answers are still defaulted but
            ' not recorded.
            Dim historyCanBeTracked As Boolean = sourceGrilleApp.ParadigmPlusAppConfigTyped.CanViewQAScriptHistory AndAlso
                                                  sourceGrilleApp.window IsNot Nothing

            For Each myQuestion As Question In questionList
                If myQuestion.Visible = True AndAlso myQuestion.IsMultiChoice = True Then
                    If ValidateCurrentAnswerShared(myQuestion, isNomenclatureBrand) Then
                        returnValue = True
                        If historyCanBeTracked Then
                            ' Grille questions have no question group here, so "Grilles" is
                            ' recorded as the group name. The entry is written after validation,
                            ' so it records the answer just chosen.
                            AddQAScriptHistory(Nothing, "Grilles", myQuestion.BackendName,
                                              myQuestion.CurrentAnswerBackendName, QAHistoryActions.InitialSet,
                                              String.Empty, sourceGrilleApp.window)
                        End If
                    End If
                End If
            Next

            Return returnValue
        End Function

        ''' <summary>
        ''' Goes through the provided questions and validates their current answer. Iterates answers to populate current answer if needed.
        ''' </summary>
        ''' <param name="SourceGrillePattern">GrillePattern the Questions belong to.</param>
        ''' <param name="QuestionList">Dimensions to validate.</param>
        ''' <returns>Returns true if current answer changed, otherwise false.</returns>
        ''' <remarks></remarks>
        Public Shared Function ValidateAllQuestions(ByVal SourceGrillePattern As AGrillePattern, ByVal QuestionList As QuestionList) As Boolean
            Dim ReturnValue As Boolean = False
            Dim isNomenclatureBrand As Boolean = SourceGrillePattern.DataAccess.IsNomenclatureBrand

            ' Only Visible is filtered here; types other than SingleChoice and Custom are still
            ' rejected inside ValidateCurrentAnswerShared.
            For Each myQuestion As Question In QuestionList.OfType(Of Question).Where(Function(q) q.Visible).Select(Function(q) q)
                If ValidateCurrentAnswerShared(myQuestion, isNomenclatureBrand) Then ReturnValue = True
            Next
            Return ReturnValue
        End Function

        ''' <summary>
        ''' Goes through the provided questions and validates their current answer. Iterates answers to populate current answer if needed.
        ''' </summary>
        ''' <param name="sourceWindow">Window the Questions belong to.</param>
        ''' <param name="questionGroupList">Dimensions to validate.</param>
        ''' <returns>Returns true if current answer changed, otherwise false.</returns>
        ''' <remarks></remarks>
        Public Shared Function ValidateAllQuestions(ByVal sourceWindow As AWindow, ByVal questionGroupList As QuestionGroupList) As Boolean
            Dim returnValue As Boolean = False
            Dim isNomenclatureBrand As Boolean = sourceWindow.DataAccess.IsNomenclatureBrand
            Dim historyCanBeTracked As Boolean = sourceWindow.ParadigmPlusAppConfig.CanViewQAScriptHistory

            For Each myQuestiongroup As QuestionGroup In questionGroupList
                For Each myQuestion As Question In myQuestiongroup.Questions
                    ' Every question is processed even after one changes; the result only reports
                    ' whether any did.
                    If myQuestion.Visible AndAlso myQuestion.IsMultiChoice Then
                        If ValidateCurrentAnswerShared(myQuestion, isNomenclatureBrand) Then
                            returnValue = True
                            If historyCanBeTracked Then
                                AddQAScriptHistory(Nothing, myQuestiongroup.BackendName, myQuestion.BackendName,
                                                  myQuestion.CurrentAnswerBackendName, QAHistoryActions.InitialSet,
                                                  String.Empty, sourceWindow)
                            End If
                        End If
                    End If
                Next
            Next

            Return returnValue
        End Function

        ''' <summary>
        ''' Goes through the provided questions and validates their current answer. Iterates answers to populate current answer if needed.
        ''' </summary>
        ''' <param name="wrapping">Wrapping the Questions belong to.</param>
        ''' <param name="questionGroupList">Dimensions to validate.</param>
        ''' <returns>Returns true if current answer changed, otherwise false.</returns>
        Public Shared Function ValidateAllQuestions(ByVal wrapping As MIREVELWrapping, ByVal questionGroupList As QuestionGroupList) _
            As Boolean
            Dim returnValue As Boolean = False
            Dim isNomenclatureBrand As Boolean = wrapping.DataAccess.IsNomenclatureBrand
            Dim historyCanBeTracked As Boolean = wrapping.ParadigmPlusAppConfigTyped.CanViewQAScriptHistory

            For Each myQuestiongroup As QuestionGroup In questionGroupList
                For Each myQuestion As Question In myQuestiongroup.Questions
                    If myQuestion.Visible AndAlso myQuestion.IsMultiChoice Then
                        If ValidateCurrentAnswerShared(myQuestion, isNomenclatureBrand) Then
                            returnValue = True
                            If historyCanBeTracked Then
                                AddQAScriptHistory(Nothing, myQuestiongroup.BackendName, myQuestion.BackendName,
                                                  myQuestion.CurrentAnswerBackendName, QAHistoryActions.InitialSet,
                                                  String.Empty, wrapping)
                            End If
                        End If
                    End If
                Next
            Next

            Return returnValue
        End Function

        ''' <summary>
        ''' Goes through the window's visible questions and validates their current answer.
        ''' </summary>
        ''' <param name="sourceWindow">Window to process.</param>
        ''' <returns>Returns true if current answer changed, otherwise false.</returns>
        Public Shared Function ValidateAllQuestions(ByVal sourceWindow As AWindow) As Boolean
            Return ValidateAllQuestions(sourceWindow, sourceWindow.QuestionGroups)
        End Function

        ''' <summary>
        ''' Goes through the window's visible questions and validates their current answer.
        ''' </summary>
        ''' <param name="sourceWindow">Window to process.</param>
        ''' <param name="checkSubUnits">check Sub Units.</param>
        ''' <returns>Returns true if current answer changed, otherwise false.</returns>
        ''' <remarks></remarks>
        Public Shared Function ValidateAllQuestions(ByVal sourceWindow As AWindow, ByVal checkSubUnits As Boolean) As Boolean
            ' Assigning to the function name sets the return value, which is read back below as
            ' the running result.
            ValidateAllQuestions = ValidateAllQuestions(sourceWindow, sourceWindow.QuestionGroups)
            If checkSubUnits Then
                For Each subUnit As AWindow In sourceWindow.SubUnits
                    ' Or evaluates both sides and the recursive call is on the left, so every sub
                    ' unit is validated even after an earlier change has already set the result
                    ' True. Sub units recurse with checkSubUnits, so the whole tree is covered.
                    ValidateAllQuestions = ValidateAllQuestions(subUnit, checkSubUnits) Or ValidateAllQuestions
                Next
            End If
        End Function

        ''' <summary>
        ''' Goes through the wrapping's visible questions and validates their current answer.
        ''' </summary>
        ''' <param name="wrapping">wrapping to process.</param>
        ''' <returns>Returns true if current answer changed, otherwise false.</returns>
        Public Shared Function ValidateAllQuestions(ByVal wrapping As MIREVELWrapping) As Boolean
            Return ValidateAllQuestions(wrapping, wrapping.QuestionGroups)
        End Function

        ''' <summary>
        ''' Goes through the grilleapp's visible questions and validates their current answer.
        ''' </summary>
        ''' <param name="grilleapp">grilleapp to process.</param>
        ''' <returns>Returns true if current answer changed, otherwise false.</returns>
        Public Shared Function ValidateAllQuestions(ByVal grilleapp As AGrilleApp) As Boolean
            Return ValidateAllQuestions(grilleapp, grilleapp.Questions)
        End Function

        ''' <summary>
        ''' Goes through the grillepattern's visible questions and validates their current answer.
        ''' </summary>
        ''' <param name="grillepattern">grillepattern to process.</param>
        ''' <returns>Returns true if current answer changed, otherwise false.</returns>
        Public Shared Function ValidateAllQuestions(ByVal grillepattern As AGrillePattern) As Boolean
            Return ValidateAllQuestions(grillepattern, grillepattern.Questions)
        End Function

#End Region

#Region "Dimension Validation Functions"

        ''' <summary>
        ''' Goes through the window's visible dimensions and validates their current answer.
        ''' </summary>
        ''' <param name="sourceWindow">Window to process.</param>
        ''' <remarks></remarks>
        Public Shared Sub ValidateAllDimensions(ByVal sourceWindow As AWindow)
            Dim isNomenclatureBrand As Boolean = sourceWindow.DataAccess.IsNomenclatureBrand
            Dim currentAnswerChanged As Boolean
            ' Every dimension is passed, hidden ones included, because ValidateCurrentAnswerShared
            ' does not check the dimension's own Visible flag.
            For Each myDimension As Dimension In sourceWindow.Dimensions
                currentAnswerChanged = ValidateCurrentAnswerShared(myDimension, isNomenclatureBrand)
                ' The sync runs only when validation has just picked a new answer, so an answer
                ' already held is not pushed across the set here. The sync result is ignored; a
                ' failed sync leaves the other windows as they were.
                If currentAnswerChanged AndAlso myDimension.RequireAllUnitsInWindowSetSelected AndAlso
                   myDimension.BackendName = "Call Height" Then
                    SyncDimensionAcrossWindowSet(sourceWindow, sourceWindow.ParentWindowset, myDimension)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Validate the dimension using ValidateDimension() and, if current answer changed and the dimension is a visible, mandatory dimension,
        ''' go through each window and set the answer to the same Answer as the one we just set. If any window is missing the answer or doesn't
        ''' have the answer visible, then do nothing.
        ''' </summary>
        ''' <param name="SourceWindow"></param>
        ''' <param name="SourceWindowSet"></param>
        ''' <param name="SourceDimension"></param>
        ''' <returns></returns>
        Public Shared Function SyncDimensionAcrossWindowSet(ByVal SourceWindow As AWindow, ByVal SourceWindowSet As AWindowset,
                                                            ByVal SourceDimension As Dimension) As Boolean
            ' Copies the source dimension's current answer, matched by answer ID, to the Call
            ' Height dimension of every other window in the set. It is all or nothing: a window
            ' with no visible Call Height, no matching answer, or an invisible match blocks the
            ' copy for all windows, and the function returns False.
            Dim CurrentAnswer As Answer = SourceDimension.CurrentAnswer
            Dim AnswerInvisible As Boolean = False
            Dim AttemptSync As Boolean = False
            Dim AllAnswersVisible As Boolean = False

            'Only operate on single choice and custom dimensions.
            If Not SourceDimension.QuestionType = QuestionTypes.SingleChoice And Not SourceDimension.QuestionType = QuestionTypes.Custom _
                Then Return False

            'Don't operate on blank answers.
            If CurrentAnswer.IsBlankAnswer Then Return False

            'Shared object to operate on so we can do the AllAnswersVisible=true check and apply the answer at once after the for loop..
            Dim MatchingDimensions As New List(Of Tuple(Of AWindow, Dimension, Answer))

            'Cycle through each window in the window set. If the window isn't the source window or the current dimension is missing the answer we're looking
            'for or if it is missing and the answer isn't visible, then don't set the Call Height.
            For Each myWindow As AWindow In SourceWindowSet.Windows
                ' The source window already holds the answer, which is why the count check below
                ' expects Windows.Count - 1 matches.
                If Not myWindow Is SourceWindow Then
                    ' The target is looked up by the fixed name "Call Height", whatever
                    ' SourceDimension is named.
                    Dim myDimension As Dimension = myWindow.Dimensions("Call Height")
                    ' A window without a visible Call Height dimension adds no entry, and that
                    ' alone makes the count check fail.
                    If Not myDimension Is Nothing AndAlso myDimension.Visible Then
                        For Each myAnswer As Answer In myDimension.Answers
                            ' Answers are matched by ID, not by reference or name.
                            If myAnswer.ID = CurrentAnswer.ID Then
                                If myAnswer.Visible Then
                                    MatchingDimensions.Add(New Tuple(Of AWindow, Dimension, Answer)(myWindow, myDimension, myAnswer))
                                    Exit For
                                Else
                                    ' One invisible match rules out the whole sync, so the outer
                                    ' loop stops below instead of scanning the remaining windows.
                                    AnswerInvisible = True
                                End If
                                Exit For
                            End If
                        Next
                    End If
                End If
                If AnswerInvisible Then Exit For
            Next

            ' For example, five windows need four matches; three matches leave every window
            ' unchanged. A set holding only the source window needs zero matches and returns True
            ' with nothing applied. This count rule holds only if SourceWindow is one of
            ' SourceWindowSet.Windows.
            If MatchingDimensions.Count = SourceWindowSet.Windows.Count - 1 Then
                AllAnswersVisible = True
                For Each dimensionAnswerTuple As Tuple(Of AWindow, Dimension, Answer) In MatchingDimensions
                    Dim myDimension As Dimension = dimensionAnswerTuple.Item2
                    Dim myAnswer As Answer = dimensionAnswerTuple.Item3
                    ' Answers are applied only after every window has matched, so a partial match
                    ' changes nothing. Copied answers are recorded as AnsweredBy.User.
                    myDimension.SetCurrentAnswerAndAnsweredBy(myAnswer, AnsweredBy.User)
                Next
            End If

            Return AllAnswersVisible
        End Function

        ''' <summary>
        ''' Goes through the window's visible dimensions and its subunits and validates their current answer.
        ''' </summary>
        ''' <param name="sourceWindow">Window to process.</param>
        ''' <param name="checkSubUnits">checkSubUnits.</param>
        ''' <remarks></remarks>
        Public Shared Sub ValidateAllDimensions(ByVal sourceWindow As AWindow, ByVal checkSubUnits As Boolean)
            ' The window's own dimensions are validated before its sub units, and each sub unit
            ' recurses into its own.
            ValidateAllDimensions(sourceWindow)
            If checkSubUnits Then
                For Each subUnit As AWindow In sourceWindow.SubUnits
                    ValidateAllDimensions(subUnit, checkSubUnits)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Goes through the window's visible dimensions and its subunits and validates their current answer.
        ''' </summary>
        ''' <param name="sourceWindowset">WindowSet to process.</param>
        ''' <remarks></remarks>
        Public Shared Sub ValidateAllDimensions(ByVal sourceWindowset As AWindowset)
            Dim isNomenclatureBrand As Boolean = sourceWindowset.DataAccess.IsNomenclatureBrand
            ' Only dimensions held directly by the set are validated, and no Call Height sync runs
            ' at this level.
            For Each myDimension As Dimension In sourceWindowset.Dimensions
                ValidateCurrentAnswerShared(myDimension, isNomenclatureBrand)
            Next
        End Sub

        ''' <summary>
        ''' Goes through the provided dimension and validates it's current answer.
        ''' </summary>
        ''' <param name="sourceDimension">Dimension to validate.</param>
        ''' <returns>Returns true if current answer changed, otherwise false.</returns>
        ''' <remarks></remarks>
        <Obsolete("Use ValidateCurrentAnswerShared(ByVal qa As ICommonQAndA2)")>
        Public Shared Function ValidateDimension(ByVal sourceDimension As Dimension) As Boolean
            ' Passing True treats the brand as nomenclature, so the two-visible-answer rule never
            ' applies and a blank first answer can be picked.
            Return ValidateCurrentAnswerShared(sourceDimension, True)
        End Function

        ''' <summary>
        ''' Goes through the provided dimension and validates it's current answer.
        ''' </summary>
        ''' <param name="sourceWindow">Window the Dimension belongs to.</param>
        ''' <param name="sourceDimension">Dimension to validate.</param>
        ''' <returns>Returns true if current answer changed, otherwise false.</returns>
        ''' <remarks></remarks>
        <Obsolete("Use ValidateCurrentAnswerShared(ByVal qa As ICommonQAndA2)")>
        Public Shared Function ValidateDimension(ByVal sourceWindow As AWindow, ByVal sourceDimension As Dimension) As Boolean
            Return ValidateCurrentAnswerShared(sourceDimension, sourceWindow.DataAccess.IsNomenclatureBrand)
        End Function

        ''' <summary>
        ''' Goes through the provided dimension and validates it's current answer.
        ''' </summary>
        ''' <param name="sourceWindowset">Windowset the Dimension belongs to.</param>
        ''' <param name="sourceDimension">Dimension to validate.</param>
        ''' <returns>Returns true if current answer changed, otherwise false.</returns>
        ''' <remarks></remarks>
        <Obsolete("Use ValidateCurrentAnswerShared(ByVal qa As ICommonQAndA2)")>
        Public Shared Function ValidateDimension(ByVal sourceWindowset As AWindowset, ByVal sourceDimension As Dimension) As Boolean
            Return ValidateCurrentAnswerShared(sourceDimension, sourceWindowset.DataAccess.IsNomenclatureBrand)
        End Function

        ''' <summary>
        ''' Goes through the provided dimension and validates it's current answer.
        ''' </summary>
        ''' <param name="sourceWindowGroup">Windowgroup the Dimension belongs to.</param>
        ''' <param name="sourceDimension">Dimension to validate.</param>
        ''' <returns>Returns true if current answer changed, otherwise false.</returns>
        ''' <remarks></remarks>
        <Obsolete("Use ValidateCurrentAnswerShared(ByVal qa As ICommonQAndA2)")>
        Public Shared Function ValidateDimension(ByVal sourceWindowGroup As AWindowGroup, ByVal sourceDimension As Dimension) As Boolean
            Return ValidateCurrentAnswerShared(sourceDimension, sourceWindowGroup.DataAccess.IsNomenclatureBrand)
        End Function

#End Region

        Public Shared Function ValidateCurrentAnswerShared(ByVal qa As ICommonQAndA2, ByVal isNomenclatureBrand As Boolean) As Boolean
            ' OrElse stops on Nothing before the type comparisons run, so And is safe here. Only
            ' SingleChoice and Custom items are ever defaulted; every other type returns False
            ' untouched.
            If qa Is Nothing _
                OrElse (Not qa.QuestionType = QuestionTypes.SingleChoice _
                    And Not qa.QuestionType = QuestionTypes.Custom) Then
                Return False
            End If

            'If an Answer is already selected then check if it's valid
            Dim currentAnswer As Answer
            currentAnswer = qa.CurrentAnswer

            ' A visible, non-blank current answer is left as is. An invisible answer, a blank one,
            ' or none falls through to defaulting.
            If currentAnswer IsNot Nothing AndAlso currentAnswer.Visible _
                AndAlso Not currentAnswer.IsBlankAnswer Then
                'currentAnswer was never set to Nothing. No need to bother with CurrentAnswer/DefaultAnswer.
                Return False
            End If

            'If no Answer is selected then determine a default Answer from the available Answers
            Dim defaultAnswer As Answer = Nothing
            Dim firstAvailableAnswer As Answer = Nothing

            'If a CurrentAnswer is specified then it is the defaultAnswer
            If defaultAnswer Is Nothing Then
                'Check if the first visible Answer is a Blank, Please Select . . . Answer
                Dim isFirstVisibleValid As Boolean = True 'assume valid until proven otherwise
                ' Nomenclature brands skip the count, so isFirstVisibleValid stays True and the
                ' first visible answer may be a blank one.
                If Not isNomenclatureBrand Then
                    Dim numVisible As Integer = 0
                    For Each myAnswer As Answer In qa.Answers
                        If myAnswer.Visible Then
                            numVisible += 1
                            ' Counting stops past two because only the exact value 2 matters here;
                            ' three or more behaves the same as zero or one.
                            If numVisible > 2 Then Exit For
                        End If
                    Next

                    ' With exactly two visible answers on a non-nomenclature brand, the pair is
                    ' treated as a blank prompt plus one real choice, so the blank is skipped
                    ' below. For example, Blank and White visible picks White. Blank, White and
                    ' Tan visible leaves isFirstVisibleValid True, and then the first visible
                    ' answer is chosen even if it is blank.
                    If numVisible = 2 Then isFirstVisibleValid = False
                End If
                ' Reaching here with a visible current answer means that answer is blank, because
                ' a visible non-blank answer already returned above. Outside the two-visible case
                ' that blank answer is kept and nothing changes.
                If isFirstVisibleValid AndAlso currentAnswer IsNot Nothing AndAlso currentAnswer.Visible Then
                    'We can't pick a blank answer.
                    'Even if CurrentAnswer was set to a blank answer it shouldn't be the current one if isFirstVisibleValid.
                    Return False
                End If

                'Cycle through the Answers and grab the first visible one
                For Each myAnswer As Answer In qa.Answers
                    If myAnswer.Visible Then
                        ' When isFirstVisibleValid is False, every visible blank answer is passed
                        ' over. If both visible answers are blank, no default is found and the
                        ' function returns False.
                        If (isFirstVisibleValid OrElse Not myAnswer.IsBlankAnswer) Then
                            defaultAnswer = myAnswer

                            Exit For
                        End If
                    End If
                Next
                'Set the DefaultAnswer based on whether we've specified CurrentAnswer or the first available Answer
            Else
                defaultAnswer = firstAvailableAnswer
            End If

            'If we've got a DefaultAnswer then make it the current and return True
            If defaultAnswer IsNot Nothing Then
                ' The log report is built from qa.CurrentAnswer, so it must follow the assignment
                ' to show the newly chosen answer.
                qa.CurrentAnswer = defaultAnswer
                qa.AnsweredBy = AnsweredBy.EngineValidation
                StatusLogging.WriteSimpleLogMessage(
                    "<ValidateQuestion/Dimension> Question or Dimension """ & qa.BackendName &
                    """ was required to be validated. Selected the first available answer.",
                    StatusReportingHelpers.GenerateDetailedAnswerReport(qa.CurrentAnswer), StatusErrorLevels.Warning)
                Return True
            End If

            ' With no visible answer to pick, the current answer stays as it was, even if
            ' invisible, and False is returned.
            Return False
        End Function

#Region "Dimension CurrentAnswer Functions"

        ''' <summary>
        ''' Sets the CurrentAnswer based on the provided answer and returns True if successful
        ''' </summary>
        ''' <param name="SourceDimension">Source Dimension.</param>
        ''' <param name="SourceAnswer">Source Answer.</param>
        ''' <returns>Boolean</returns>
        Public Shared Function SetDimensionCurrentAnswer(ByVal SourceDimension As Dimension, ByVal SourceAnswer As Answer) As Boolean
            ' An answer not in this dimension's own collection is refused and False is returned.
            ' Accepted answers are recorded as AnsweredBy.User.
            If SourceDimension.Answers.Contains(SourceAnswer) Then
                SourceDimension.SetCurrentAnswerAndAnsweredBy(SourceAnswer, AnsweredBy.User)
                Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Sets the CurrentAnswer based on the provided answer string and returns True if successful
        ''' </summary>
        ''' <param name="SourceDimension">Source Dimension</param>
        ''' <param name="AnswerName">AnswerName.</param>
        ''' <returns>Boolean</returns>
        Public Shared Function SetDimensionCurrentAnswer(ByVal SourceDimension As Dimension, ByVal AnswerName As String) As Boolean
            ' The indexer is read twice. AndAlso skips the second read when the name gives
            ' Nothing, and then False is returned.
            Return Not IsNothing(SourceDimension.Answers(AnswerName)) AndAlso
                   SetDimensionCurrentAnswer(SourceDimension, SourceDimension.Answers(AnswerName))
        End Function

        ''' <summary>
        ''' Sets the CurrentAnswer based on the provided float Value and returns True if successful, returns false otherwise.
        ''' </summary>
        ''' <param name="SourceDimension">Source Dimension</param>
        ''' <param name="AnswerValue">AnswerValue.</param>
        ''' <returns>Boolean</returns>
        Public Shared Function SetDimensionCurrentAnswer(ByVal SourceDimension As Dimension, ByVal AnswerValue As Single) _
            As Boolean
            Dim firstInvisibleMatchingAnswer As Answer = Nothing

            For Each myAnswer As Answer In SourceDimension.Answers
                ' Single comparison is exact; 35.5 matches only an answer whose FloatValue is
                ' exactly 35.5 as a Single.
                If myAnswer.FloatValue = AnswerValue Then
                    If myAnswer.Visible = True Then
                        ' A visible match wins at once, even if an invisible match came earlier.
                        Return SetDimensionCurrentAnswer(SourceDimension, myAnswer)
                    ElseIf firstInvisibleMatchingAnswer Is Nothing Then
                        firstInvisibleMatchingAnswer = myAnswer
                    End If
                End If
            Next

            ' The first invisible match is used only when no visible answer matches, so this call
            ' can set a hidden answer.
            If firstInvisibleMatchingAnswer IsNot Nothing Then
                Return SetDimensionCurrentAnswer(SourceDimension, firstInvisibleMatchingAnswer)
            Else
                Return False
            End If
        End Function

#End Region

#Region "Question CurrentAnswer Functions"


        ''' <summary>
        ''' Sets the CurrentAnswer based on the provided answer and returns True if successful
        ''' </summary>
        ''' <param name="SourceQuestion">Source Dimension.</param>
        ''' <param name="SourceAnswer">Source Answer.</param>
        ''' <returns></returns>
        Public Shared Function SetQuestionCurrentAnswer(ByVal SourceQuestion As Question, ByVal SourceAnswer As Answer) As Boolean
            If SourceQuestion.Answers.Contains(SourceAnswer) Then
                SourceQuestion.SetCurrentAnswerAndAnsweredBy(SourceAnswer, AnsweredBy.User)
                Return True
            End If
            Return False
        End Function


        ''' <summary>
        ''' Sets the CurrentAnswer based on the provided answer string and returns True if successful
        ''' </summary>
        ''' <param name="SourceQuestion">Source Dimension.</param>
        ''' <param name="AnswerName">AnswerName.</param>
        ''' <returns></returns>
        Public Shared Function SetQuestionCurrentAnswer(ByVal SourceQuestion As Question, ByVal AnswerName As String) As Boolean
            Return Not IsNothing(SourceQuestion.Answers(AnswerName)) AndAlso
                   SetQuestionCurrentAnswer(SourceQuestion, SourceQuestion.Answers(AnswerName))
        End Function

        ''' <summary>
        ''' Sets the CurrentAnswer based on the provided answer string and returns True if successful
        ''' </summary>
        ''' <param name="SourceGrilleApp">Source GrilleApp</param>
        ''' <param name="QuestionName">Name of the Question.</param>
        ''' <param name="AnswerName">AnswerName.</param>
        ''' <returns></returns>
        Public Shared Function SetQuestionCurrentAnswer(ByVal SourceGrilleApp As AGrilleApp, ByVal QuestionName As String,
                                                        ByVal AnswerName As String) As Boolean
            ' QuestionExists is checked first so Item is reached only for a name it accepts;
            ' otherwise False is returned.
            Return _
                QuestionExists(SourceGrilleApp, QuestionName) _
                AndAlso SetQuestionCurrentAnswer(SourceGrilleApp.Questions.Item(QuestionName), AnswerName)
        End Function

        ''' <summary>
        ''' Sets the CurrentAnswer based on the provided answer string and returns True if successful
        ''' </summary>
        ''' <param name="SourceGrillePattern">Source GrillePattern</param>
        ''' <param name="QuestionName">Name of the Question.</param>
        ''' <param name="AnswerName">AnswerName.</param>
        ''' <returns></returns>
        Public Shared Function SetQuestionCurrentAnswer(ByVal SourceGrillePattern As AGrillePattern, ByVal QuestionName As String,
                                                        ByVal AnswerName As String) As Boolean
            Return _
                QuestionExists(SourceGrillePattern, QuestionName) _
                AndAlso SetQuestionCurrentAnswer(SourceGrillePattern.Questions.Item(QuestionName), AnswerName)
        End Function

        ''' <summary>
        ''' Sets the CurrentAnswer based on the provided answer string and returns True if successful
        ''' </summary>
        ''' <param name="SourceQuestionGroup">Source QuestionGroup</param>
        ''' <param name="QuestionName">Name of the Question.</param>
        ''' <param name="AnswerName">AnswerName.</param>
        ''' <returns></returns>
        Public Shared Function SetQuestionCurrentAnswer(ByVal SourceQuestionGroup As QuestionGroup, ByVal QuestionName As String,
                                                        ByVal AnswerName As String) As Boolean
            Return _
                QuestionExists(SourceQuestionGroup, QuestionName) _
                AndAlso SetQuestionCurrentAnswer(SourceQuestionGroup.Questions.Item(QuestionName), AnswerName)
        End Function

        ''' <summary>
        ''' Sets the CurrentAnswer based on the provided answer string and returns True if successful
        ''' </summary>
        ''' <param name="SourceWindow">Source Window</param>
        ''' <param name="QuestionGroupName">Name of the Question.</param>
        ''' <param name="QuestionName">Name of the Question.</param>
        ''' <param name="AnswerName">AnswerName.</param>
        ''' <returns></returns>
        Public Shared Function SetQuestionCurrentAnswer(ByVal SourceWindow As Window, ByVal QuestionGroupName As String,
                                                        ByVal QuestionName As String, ByVal AnswerName As String) As Boolean
            ' The group is read through Item only after QuestionGroupExists accepts its name;
            ' otherwise False is returned.
            Return _
                QuestionGroupExists(SourceWindow, QuestionGroupName) _
                AndAlso SetQuestionCurrentAnswer(SourceWindow.QuestionGroups.Item(QuestionGroupName), QuestionName, AnswerName)
        End Function

        ''' <summary>
        ''' Sets the CurrentAnswer based on the provided float Value and returns True if successful
        ''' </summary>
        ''' <param name="SourceQuestion">Source Dimension</param>
        ''' <param name="AnswerValue">AnswerValue.</param>
        ''' <returns>Boolean</returns>
        Public Shared Function SetQuestionCurrentAnswer(ByVal SourceQuestion As Question, ByVal AnswerValue As Single) As Boolean
            For Each myAnswer As Answer In SourceQuestion.Answers
                ' Unlike the dimension overload, the first match is taken whether it is visible or
                ' not.
                If myAnswer.FloatValue = AnswerValue Then Return SetQuestionCurrentAnswer(SourceQuestion, myAnswer)
            Next

            Return False
        End Function

        ''' <summary>
        ''' Sets the CurrentAnswer based on the provided float Value and returns True if successful
        ''' </summary>
        ''' <param name="SourceGrilleApp">Source GrilleApp</param>
        ''' <param name="QuestionName">Name of the Question.</param>
        ''' <param name="AnswerValue">AnswerValue.</param>
        ''' <returns>Boolean</returns>
        Public Shared Function SetQuestionCurrentAnswer(ByVal SourceGrilleApp As AGrilleApp, ByVal QuestionName As String,
                                                        ByVal AnswerValue As Single) As Boolean
            Return _
                QuestionExists(SourceGrilleApp, QuestionName) _
                AndAlso SetQuestionCurrentAnswer(SourceGrilleApp.Questions.Item(QuestionName), AnswerValue)
        End Function

        ''' <summary>
        ''' Sets the CurrentAnswer based on the provided float Value and returns True if successful
        ''' </summary>
        ''' <param name="SourceGrillePattern">Source GrillePattern</param>
        ''' <param name="QuestionName">Name of the Question.</param>
        ''' <param name="AnswerValue">AnswerValue.</param>
        ''' <returns>Boolean</returns>
        Public Shared Function SetQuestionCurrentAnswer(ByVal SourceGrillePattern As AGrillePattern, ByVal QuestionName As String,
                                                        ByVal AnswerValue As Single) As Boolean
            Return _
                QuestionExists(SourceGrillePattern, QuestionName) _
                AndAlso SetQuestionCurrentAnswer(SourceGrillePattern.Questions.Item(QuestionName), AnswerValue)
        End Function

        ''' <summary>
        ''' Sets the CurrentAnswer based on the provided float Value and returns True if successful
        ''' </summary>
        ''' <param name="SourceQuestionGroup">Source QuestionGroup</param>
        ''' <param name="QuestionName">Name of the Question.</param>
        ''' <param name="AnswerValue">AnswerValue.</param>
        ''' <returns>Boolean</returns>
        Public Shared Function SetQuestionCurrentAnswer(ByVal SourceQuestionGroup As QuestionGroup, ByVal QuestionName As String,
                                                        ByVal AnswerValue As Single) As Boolean
            Return _
                QuestionExists(SourceQuestionGroup, QuestionName) _
                AndAlso SetQuestionCurrentAnswer(SourceQuestionGroup.Questions.Item(QuestionName), AnswerValue)
        End Function

        ''' <summary>
        ''' Sets the CurrentAnswer based on the provided float Value and returns True if successful
        ''' </summary>
        ''' <param name="SourceWindow">Source Window</param>
        ''' <param name="QuestionGroupName">Name of the Question.</param>
        ''' <param name="QuestionName">Name of the Question.</param>
        ''' <param name="AnswerValue">AnswerValue.</param>
        ''' <returns>Boolean</returns>
        Public Shared Function SetQuestionCurrentAnswer(ByVal SourceWindow As Window, ByVal QuestionGroupName As String,
                                                        ByVal QuestionName As String, ByVal AnswerValue As Single) As Boolean
            Return _
                QuestionGroupExists(SourceWindow, QuestionGroupName) _
                AndAlso _
                SetQuestionCurrentAnswer(SourceWindow.QuestionGroups.Item(QuestionGroupName), QuestionName, AnswerValue)
        End Function

#End Region

#End Region

        ''' <summary>
        ''' Hides or locks a single-choice or custom item whose visible answers are too few to be a
        ''' real choice. Zero visible answers hide it. One visible answer locks it, or hides it when
        ''' that answer is the blank current answer. Two visible answers with a blank among them
        ''' lock it, unless the current answer is that blank or the brand uses nomenclature. Three
        ''' or more leave it as it is.
        ''' </summary>
        Private Shared Sub ApplyStandardFilteringShared(ByVal QuestionOrDimension As ICommonQAndA2, ByVal IsDimension As Boolean,
                                                        ByVal sourceWindow As AWindow)
            'Change Locked value and set Filtered to True
            QuestionOrDimension.CommonLocked = CommonLock.Filtered

            Select Case QuestionOrDimension.QuestionType
                Case QuestionTypes.SingleChoice, QuestionTypes.Custom
                    'Keep track of number of visible Answers
                    Dim numVisible As Integer = 0
                    For Each myAnswer As Answer In QuestionOrDimension.Answers
                        If myAnswer.Visible Then
                            numVisible += 1
                            ' Exiting here also skips the logging; three visible answers means a
                            ' real choice remains.
                            If numVisible = 3 Then Exit Sub
                        End If
                    Next


                    'Used for logging
                    Dim logMessage As String = Nothing
                    Dim isDimensionValue As String

                    'No Answer visible so hide Question
                    If numVisible = 0 Then
                        logMessage =
                            """" & QuestionOrDimension.BackendName & """ was hidden due to no answers being available."
                        QuestionOrDimension.CommonLogicValue = CommonLogicValues.FALSE_HIDE
                        QuestionOrDimension.Visible = False
                        'If there is one Answer visible and it is empty then we should UnMap a Dimension
                    ElseIf numVisible = 1 Then
                        ' With exactly one visible answer, a visible blank current answer must be
                        ' that single answer.
                        If QuestionOrDimension.CurrentAnswer IsNot Nothing _
                            AndAlso QuestionOrDimension.CurrentAnswer.Visible _
                            AndAlso QuestionOrDimension.CurrentAnswer.IsBlankAnswer Then
                            Dim CurrentWorkFlow As DimensionWorkflowSettingsTS =
                                    DimensionWorkflowSettingsTS.GetSettings(sourceWindow)
                            ' A dimension in the Call Height workflow keeps its lone blank answer
                            ' visible, while questions are hidden whatever the workflow.
                            ' GetSettings is called for questions as well.
                            If Not CurrentWorkFlow.CurrentWorkFlow =
                                   DimensionWorkflowSettingsTS.WorkflowTypes.CallHeight _
                                OrElse Not IsDimension Then
                                logMessage = """" & QuestionOrDimension.BackendName & """ was hidden due to only " &
                                             QuestionOrDimension.CurrentAnswer.BackendName & " answer being available."
                                QuestionOrDimension.CommonLogicValue = CommonLogicValues.FALSE_HIDE
                                QuestionOrDimension.Visible = False
                            End If
                        Else
                            ' This branch also runs when the current answer is Nothing or is not
                            ' the single visible answer; locking keeps that answer shown rather
                            ' than hiding the item.
                            logMessage = """" & QuestionOrDimension.BackendName & """ was locked due to only one answer being available."
                            QuestionOrDimension.Locked = True
                        End If
                        'Handle Answer: Blank, Please Slect . . .
                    ElseIf numVisible = 2 Then
                        Dim blankAnswer As Answer = Nothing
                        For Each myAnswer As Answer In QuestionOrDimension.Answers
                            If myAnswer.Visible AndAlso myAnswer.IsBlankAnswer Then
                                blankAnswer = myAnswer
                                Exit For
                            End If
                        Next

                        ' Nothing is locked while the blank is still the current answer, so an
                        ' item showing the prompt stays editable.
                        If blankAnswer IsNot Nothing AndAlso
                           QuestionOrDimension.CurrentAnswer IsNot blankAnswer Then
                            'Don't do the single answer visible hack for nomenclature brand. We don't want to disable windows
                            'that have some mapping errors: PDT-299
                            Dim isNomenclatureBrand As Boolean = sourceWindow IsNot Nothing AndAlso
                                                                 sourceWindow.DataAccess.IsNomenclatureBrand
                            If Not isNomenclatureBrand Then
                                logMessage = """" & QuestionOrDimension.BackendName & """ was locked due to only one answer other than " &
                                             blankAnswer.BackendName & " being available."
                                QuestionOrDimension.Locked = True
                            End If
                        End If
                    End If

                    ' A Call Height dimension kept visible leaves logMessage Nothing, so that case
                    ' is not logged.
                    If logMessage IsNot Nothing Then
                        If IsDimension Then
                            ' The CType calls rely on IsDimension matching the real type of
                            ' QuestionOrDimension; a mismatch throws InvalidCastException.
                            isDimensionValue =
                                SharedLibrary.StatusReportingHelpers.GenerateDetailedDimensionReport(
                                    CType(QuestionOrDimension, Dimension))
                        Else
                            isDimensionValue =
                                SharedLibrary.StatusReportingHelpers.GenerateDetailedQuestionReport(
                                    CType(QuestionOrDimension, Question))
                        End If
                        StatusLogging.WriteSimpleLogMessage(
                            "<ApplyStandardFiltering> " & IIf(IsDimension, "Dimension", "Question").ToString() & " " &
                            logMessage, isDimensionValue, StatusErrorLevels.Warning)
                    End If
            End Select
        End Sub
    End Class

#End Region
End Class
