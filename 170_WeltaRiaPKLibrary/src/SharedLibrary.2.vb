Imports ZALDETIA.DataLayer.VSADataAccess
Imports ZALDETIA.CommonLibrary
Imports WeltaRia.PKLibrary.SharedLibrary.StatusReportingHelpers
Imports System.Drawing.Drawing2D

Partial Public Class SharedLibrary
    Inherits VSAPKLibrary

    Partial Public Class QnAHelpers
        ''' Copy question answers from CopyFrom window into CopyTo window
        ''' <param name="CopyFrom">Source window to be retrieving answers from</param>
        ''' <param name="CopyTo">Destination window to receive answers acquired from copyfrom window</param>
        ''' <param name="lExceptions">List of items that should be omitted from the answer list</param>
        ''' <remarks>This will only copy input questions and question groups that exist in both windows.
        ''' </remarks>
        Public Shared Sub CopyQuestionAnswers(ByVal CopyFrom As AWindow, _
                                       ByVal CopyTo As AWindow, _
                                       ByVal lExceptions As List(Of String))
            ' Only groups present in CopyFrom are visited, matched to CopyTo by BackendName.
            ' Groups that exist only in CopyTo keep their answers untouched.
            For Each cQstnGrpFrom As QuestionGroup In CopyFrom.QuestionGroups
                ' The result is tested for Nothing below, and a group absent from CopyTo is
                ' skipped as a whole.
                Dim cQuestionGroupTo As QuestionGroup = _
                        CopyTo.QuestionGroups().Item(cQstnGrpFrom.BackendName)
                If Not cQuestionGroupTo Is Nothing Then
                    Dim cQstnFrom As Question
                    Dim cQstnTo As Question
                    For Each cQstnFrom In cQstnGrpFrom.Questions()
                        ' lExceptions must not be Nothing; pass an empty list to copy everything.
                        ' List.Contains uses default string equality, which is case-sensitive.
                        ' Only the question BackendName is tested, so an exception name is skipped
                        ' in every group that has it.
                        If Not lExceptions.Contains(cQstnFrom.BackendName) Then
                            ' Questions are paired by BackendName inside the matching group only.
                            ' The same question name under a differently named group is not
                            ' paired.
                            cQstnTo = cQuestionGroupTo.Questions().Item(cQstnFrom.BackendName)
                            ' Question exists, so copy the answer, so long as it is appropriate to do so
                            If Not cQstnTo Is Nothing Then
                                ' The destination's QuestionType decides what is copied, and the
                                ' source question's type is never checked. Any type other than the
                                ' three handled below leaves the destination unchanged.
                                Select Case cQstnTo.QuestionType
                                    Case QuestionTypes.integer_question
                                        ' Integer questions hold their value in CurrentFloatValue,
                                        ' so the float value is copied rather than an answer.
                                        cQstnTo.CurrentFloatValue = cQstnFrom.CurrentFloatValue
                                    Case QuestionTypes.note_question
                                        cQstnTo.CurrentStringValue = cQstnFrom.CurrentStringValue
                                    Case QuestionTypes.boolean_question, QuestionTypes.single_listed_question
                                        ' A source question with no current answer leaves the
                                        ' destination's answer as it was instead of clearing it,
                                        ' so stale destination answers can survive a copy.
                                        If Not cQstnFrom.CurrentAnswer Is Nothing Then
                                            ' Only the BackendName is passed, so the destination
                                            ' question needs an answer with that same BackendName
                                            ' for the copy to take effect.
                                            cQstnTo.SetCurrentAnswer(cQstnFrom.CurrentAnswer.BackendName)
                                        End If
                                End Select
                            End If ' available in both windows
                        End If ' not on the exception list

                    Next ' each question
                End If ' both windows contain the question group
            Next ' each question group
        End Sub

#Region " Quick Check Functions "
        ''' <summary>
        ''' Quick check for the existance of a given answer
        ''' </summary>
        ''' <param name="SourceAnswer">The answer object to be checked.</param>
        ''' <returns>True if the answer exists; else, false is returned.</returns>
        ''' <remarks></remarks>
        Public Shared Function AnswerExists(ByVal SourceAnswer As WeltaRia.Answer) As Boolean

            ' True exactly when SourceAnswer is not Nothing. The name overloads use this to turn a
            ' lookup result into a Boolean.
            If Not IsNothing(SourceAnswer) Then
                Return True
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' Quick check for the existance of a given answer within the context of a question.
        ''' </summary>
        ''' <param name="SourceQuestion">The question object to be checked.</param>
        ''' <param name="AnswerName">The answer element name to be checked.</param>
        ''' <returns>True if the question contains an answer of specified name; else, false is returned.</returns>
        ''' <remarks></remarks>
        Public Shared Function AnswerExists(ByVal SourceQuestion As WeltaRia.Question, _
                                            ByVal AnswerName As String) As Boolean

            ' SourceQuestion must not be Nothing. The answer is found through Item(AnswerName),
            ' and hidden answers count as existing.
            Return AnswerExists(SourceQuestion.Answers().Item(AnswerName))

        End Function
        ''' <summary>
        ''' Quick check for the existance of a given answer within the context of a dimension.
        ''' </summary>
        ''' <param name="SourceDimension">The dimension object to be checked.</param>
        ''' <param name="AnswerName">The answer element name to be checked.</param>
        ''' <returns>True if the dimension contains an answer of specified name; else, false is returned.</returns>
        ''' <remarks></remarks>
        Public Shared Function AnswerExists(ByVal SourceDimension As WeltaRia.Dimension, _
                                            ByVal AnswerName As String) As Boolean

            ' SourceDimension must not be Nothing. The lookup is by Item(AnswerName), and hidden
            ' answers count.
            Return AnswerExists(SourceDimension.Answers().Item(AnswerName))

        End Function

        ''' <summary>
        ''' Quick check for the existance of a given answer within the context of a dimension by answer float value.
        ''' </summary>
        ''' <param name="SourceDimension">The dimension object to be checked.</param>
        ''' <param name="AnswerValue">The answer float value to be checked.</param>
        ''' <returns>True if the dimension contains an answer of specified value; else, false is returned.</returns>
        ''' <remarks></remarks>
        Public Shared Function AnswerExists(ByVal SourceDimension As WeltaRia.Dimension, _
                                            ByVal AnswerValue As Single) As Boolean
            ' Single values are compared with exact equality, so a value that went through
            ' arithmetic or a Double conversion may differ in its last bits and fail to match. An
            ' empty answer list gives False. Hidden answers count as existing.
            For Each cAns As Answer In SourceDimension.Answers
                If cAns.FloatValue = AnswerValue Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Quick check for the existance of a given question
        ''' </summary>
        ''' <param name="SourceQuestion">The question object to be checked.</param>
        ''' <returns>True if the question exists; else, false is returned.</returns>
        ''' <remarks></remarks>
        Public Shared Function QuestionExists(ByVal SourceQuestion As WeltaRia.Question) As Boolean

            If Not IsNothing(SourceQuestion) Then
                Return True
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' Quick check for the existance of a given question within the context of a question group
        ''' </summary>
        ''' <param name="SourceQuestionGroup">The question group to be checked.</param>
        ''' <param name="QuestionName">The question element name to be checked.</param>
        ''' <returns>True if the question group contains a question of specified name; else, false is returned.</returns>
        ''' <remarks></remarks>
        Public Shared Function QuestionExists(ByVal SourceQuestionGroup As QuestionGroup, _
                                              ByVal QuestionName As String) As Boolean

            ' SourceQuestionGroup must not be Nothing. Hidden questions count as existing.
            If Not IsNothing(SourceQuestionGroup.Questions().Item(QuestionName)) Then
                Return True
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' Quick check for the existance of a given question within the context of a window (question group).
        ''' </summary>
        ''' <param name="SourceWindow">The window to be checked.</param>
        ''' <param name="QuestionGroupName">The question group element name to be checked.</param>
        ''' <param name="QuestionName">The question element name to be checked.</param>
        ''' <returns>True if the window's question group contains a question of specified name; else, false is returned.</returns>
        ''' <remarks></remarks>
        Public Shared Function QuestionExists(ByVal SourceWindow As AWindow, _
                                              ByVal QuestionGroupName As String, _
                                              ByVal QuestionName As String) As Boolean

            ' A missing group returns False without logging. The group is looked up a second time
            ' below when it exists.
            If IsNothing(SourceWindow.QuestionGroups().Item(QuestionGroupName)) Then
                Return False
            Else
                Return QuestionExists(SourceWindow.QuestionGroups().Item(QuestionGroupName), QuestionName)
            End If

        End Function

        ''' <summary>
        ''' Quick check for the existance of a given question within the context of a VSAWrapping
        ''' </summary>
        ''' <param name="SourceWrapping">The wrapping to be checked.</param>
        ''' <param name="QuestionGroupName">The question group element name to be checked.</param>
        ''' <param name="QuestionName">The question element name to be checked.</param>
        ''' <returns>True if the wrapping's question group contains a question of specified name; else, false is returned.</returns>
        ''' <remarks></remarks>
        Public Shared Function QuestionExists(ByVal SourceWrapping As VSAWrapping, _
                                              ByVal QuestionGroupName As String, _
                                              ByVal QuestionName As String) As Boolean

            ' Same rules as the window overload: a missing group returns False silently, otherwise
            ' the group overload decides.
            If IsNothing(SourceWrapping.QuestionGroups().Item(QuestionGroupName)) Then
                Return False
            Else
                Return QuestionExists(SourceWrapping.QuestionGroups().Item(QuestionGroupName), QuestionName)
            End If

        End Function

        ''' <summary>
        ''' Quick check for the existance of a given question within a grille app context
        ''' </summary>
        ''' <param name="SourceGrilleApp">The grille app to be checked.</param>
        ''' <param name="QuestionName">The question group element name to be checked.</param>
        ''' <returns>True if the grille app's question group contains a question of specified name; else, false is returned.</returns>
        ''' <remarks></remarks>
        Public Shared Function QuestionExists(ByVal SourceGrilleApp As AGrilleApp, _
                                              ByVal QuestionName As String) As Boolean

            ' The lookup goes straight to the grille app's Questions(), not through any question
            ' group.
            If Not IsNothing(SourceGrilleApp.Questions().Item(QuestionName)) Then
                Return True
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' Quick check for the existance of a given question with a grille pattern context
        ''' </summary>
        ''' <param name="SourceGrillePattern">The grille pattern to be checked.</param>
        ''' <param name="QuestionName">The question group element name to be checked.</param>
        ''' <returns>True if the grille pattern's question group contains a question of specified name; else, false is returned.</returns>
        ''' <remarks></remarks>
        Public Shared Function QuestionExists(ByVal SourceGrillePattern As AGrillePattern, _
                                              ByVal QuestionName As String) As Boolean

            ' The lookup goes straight to the grille pattern's Questions(), not through any
            ' question group.
            If Not IsNothing(SourceGrillePattern.Questions().Item(QuestionName)) Then
                Return True
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' Quick check for the existance of a given question group
        ''' </summary>
        ''' <param name="SourceQuestionGroup">The question group to be checked.</param>
        ''' <returns>True if the question group exists; else, false is returned.</returns>
        ''' <remarks></remarks>
        Public Shared Function QuestionGroupExists(ByVal SourceQuestionGroup As QuestionGroup) As Boolean

            If Not IsNothing(SourceQuestionGroup) Then
                Return True
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' Quick check for the existance of a given question group within the context of a window
        ''' </summary>
        ''' <param name="SourceWindow">The window to be checked for the given question group.</param>
        ''' <param name="QuestionGroupName">The question group element name to be checked.</param>
        ''' <returns>True if the window contains the named question group; else, false is returned.</returns>
        ''' <remarks></remarks>
        Public Shared Function QuestionGroupExists(ByVal SourceWindow As AWindow, _
                                                   ByVal QuestionGroupName As String) As Boolean

            ' SourceWindow must not be Nothing. A missing group gives False without logging.
            Return QuestionGroupExists(SourceWindow.QuestionGroups().Item(QuestionGroupName))

        End Function

        ''' <summary>
        ''' Quick check for the existance of a given dimension
        ''' </summary>
        ''' <param name="SourceDimension">The dimension object to be checked for its existance.</param>
        ''' <returns>True if the dimension exists; else, false is returned.</returns>
        ''' <remarks></remarks>
        Public Shared Function DimensionExists(ByVal SourceDimension As WeltaRia.Dimension) As Boolean

            If Not IsNothing(SourceDimension) Then
                Return True
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' Quick check for the existance of a given dimension within the context of a window
        ''' </summary>
        ''' <param name="SourceWindow">The window to be checked for the given dimension.</param>
        ''' <param name="DimensionName">The dimension element name to be checked.</param>
        ''' <returns>True if the window contains the named dimension; else, false is returned.</returns>
        ''' <remarks></remarks>
        Public Shared Function DimensionExists(ByVal SourceWindow As AWindow, _
                                               ByVal DimensionName As String) As Boolean

            ' Only the window's own Dimensions() is searched. SourceWindow must not be Nothing.
            If DimensionExists(SourceWindow.Dimensions().Item(DimensionName)) Then
                Return True
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' Quick check for the existance of a given dimension within the context of a windowset
        ''' </summary>
        ''' <param name="SourceWindowset">The windowset to be checked for the given dimension.</param>
        ''' <param name="DimensionName">The dimension element name to be checked.</param>
        ''' <returns>True if the windowset contains the named dimension; else, false is returned.</returns>
        ''' <remarks></remarks>
        Public Shared Function DimensionExists(ByVal SourceWindowset As AWindowset, _
                                               ByVal DimensionName As String) As Boolean

            ' Only the windowset's own Dimensions() is searched.
            If DimensionExists(SourceWindowset.Dimensions().Item(DimensionName)) Then
                Return True
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' Quick check for the existance of a given dimension within the context of a window group
        ''' </summary>
        ''' <param name="SourceWindowGroup">The window group to be checked for the given dimension.</param>
        ''' <param name="DimensionName">The dimension element name to be checked.</param>
        ''' <returns>True if the window group contains the named dimension; else, false is returned.</returns>
        ''' <remarks></remarks>
        Public Shared Function DimensionExists(ByVal SourceWindowGroup As AWindowGroup, _
                                              ByVal DimensionName As String) As Boolean
            ' Only the window group's own Dimensions() is searched.
            If DimensionExists(SourceWindowGroup.Dimensions().Item(DimensionName)) Then
                Return True
            Else
                Return False
            End If

        End Function
#End Region

#Region " Visibility Functions "
        ''' <summary>
        ''' Determines if a given question is visible.
        ''' </summary>
        ''' <param name="SourceQuestion">The question properties to be checked for visibility.</param>
        ''' <param name="IncludeCommonVisibility">TRUE = stipulates that both the Visible and Common Visible properties of the 
        ''' question are to be checked; FALSE = stipulates that the question's Visible property is checked only.</param>
        ''' <returns>True if the question is deemed 'visible'; else, false is returned.</returns>
        ''' <remarks></remarks>
        Public Shared Function IsQuestionVisible(ByVal SourceQuestion As WeltaRia.Question, _
                                                 ByVal IncludeCommonVisibility As Boolean) As Boolean
            Dim bToReturn As Boolean = False

            ' With IncludeCommonVisibility, a question whose CommonLogicValue is
            ' common_logic_all_objects counts as visible even when Visible is False. Any other
            ' CommonLogicValue falls back to Visible. Without the flag, only Visible decides.
            If IncludeCommonVisibility Then
                If _
                (SourceQuestion.CommonLogicValue = CommonLogicValues.common_logic_all_objects) Or _
                (SourceQuestion.Visible) Then
                    bToReturn = True
                End If
            Else
                bToReturn = SourceQuestion.Visible
            End If

            Return bToReturn

        End Function

        ''' <summary>
        ''' Determines if a given question is visible within the context of a question group.
        ''' </summary>
        ''' <param name="SourceQuestionGroup">The question group being tested for question visibility.</param>
        ''' <param name="QuestionName">The qiestion name string to be tested.</param>
        ''' <param name="IncludeCommonVisibility">TRUE = stipulates that both the Visible and Common Visible properties of the 
        ''' question are to be checked; FALSE = stipulates that the question's Visible property is checked only.</param>
        ''' <returns>True if the question is deemed 'visible'; else, false is returned.</returns>
        ''' <remarks></remarks>
        Public Shared Function IsQuestionVisible(ByVal SourceQuestionGroup As QuestionGroup, _
                                                 ByVal QuestionName As String, _
                                                 ByVal IncludeCommonVisibility As Boolean) As Boolean

            ' A missing question gives False plus a warning naming the group's Name. A False
            ' result alone therefore does not tell a hidden question from a missing one.
            If QuestionExists(SourceQuestionGroup, QuestionName) Then
                Return IsQuestionVisible(SourceQuestionGroup.Questions().Item(QuestionName), IncludeCommonVisibility)
            Else
                StatusLogging.WriteSimpleLogMessage( _
                    "<IsQuestionVisible>  Question """ & QuestionName & """ does not exist in """ & _
                    SourceQuestionGroup.Name & """", "", StatusErrorLevels.Warning)
                Return False
            End If

        End Function

        ''' <summary>
        ''' Determines if a given question is visible within the context of a window.
        ''' </summary>
        ''' <param name="SourceWindow">The window to be checked for visibility.</param>
        ''' <param name="QuestionGroupName">The question group name to be used to narrow the visibility check.</param>
        ''' <param name="QuestionName">The question name to be used to narrow the visibility check.</param>
        ''' <param name="IncludeCommonVisibility">TRUE = stipulates that both the Visible and Common Visible properties of the 
        ''' window the question are to be checked; FALSE = stipulates that the window question's Visible property is checked 
        ''' only.</param>
        ''' <returns>True if the question within window paramters is deemed 'visible'; else, false is returned.</returns>
        ''' <remarks></remarks>
        Public Shared Function IsQuestionVisible(ByVal SourceWindow As AWindow, _
                                                 ByVal QuestionGroupName As String, _
                                                 ByVal QuestionName As String, _
                                                 ByVal IncludeCommonVisibility As Boolean) As Boolean

            ' A missing group gives False and a warning. The question is then looked up through
            ' the group overload, which logs separately if the question is missing.
            If QuestionGroupExists(SourceWindow, QuestionGroupName) Then
                Return IsQuestionVisible(SourceWindow.QuestionGroups().Item(QuestionGroupName), QuestionName, IncludeCommonVisibility)
            Else
                StatusLogging.WriteSimpleLogMessage("<IsQuestionVisible>  Question Group """ & QuestionGroupName & """ does not exist in window.", "", StatusErrorLevels.Warning)
                Return False
            End If

        End Function

        ''' <summary>
        ''' Determines if a given dimension is visible.
        ''' </summary>
        ''' <param name="SourceDimension">The dimension to be checked for visibility.</param>
        ''' <param name="IncludeCommonVisibility">TRUE = stipulates that both the Visible and Common Visible properties of the 
        ''' dimension are to be checked; FALSE = stipulates that the dimension's Visible property is checked only.</param>
        ''' <returns>True if the dimension is deemed 'visible'; else, false is returned.</returns>
        ''' <remarks></remarks>
        Public Shared Function IsDimensionVisible(ByVal SourceDimension As WeltaRia.Dimension, _
                                                  ByVal IncludeCommonVisibility As Boolean) As Boolean

            Dim bToReturn As Boolean = False

            ' Same rule as for questions: common_logic_all_objects makes the dimension count as
            ' visible regardless of Visible, but only when IncludeCommonVisibility is True.
            If IncludeCommonVisibility Then
                If _
                (SourceDimension.CommonLogicValue = CommonLogicValues.common_logic_all_objects) Or _
                (SourceDimension.Visible) Then
                    bToReturn = True
                End If
            Else
                bToReturn = SourceDimension.Visible
            End If

            Return bToReturn

        End Function

        ''' <summary>
        ''' Determines if a given dimension is visible within the context of a window.
        ''' </summary>
        ''' <param name="SourceWindow">The window to be checked for dimension visibility.</param>
        ''' <param name="DimensionName">The dimension name to be tested.</param>
        ''' <param name="IncludeCommonVisibility">TRUE = stipulates that both the Visible and Common Visible properties of the 
        ''' the dimension are to be checked; FALSE = stipulates that the dimension's Visible property is checked only.</param>
        ''' <returns>True if the dimension within window paramters is deemed 'visible'; else, false is returned.</returns>
        ''' <remarks></remarks>
        Public Shared Function IsDimensionVisible(ByVal SourceWindow As AWindow, _
                                                  ByVal DimensionName As String, _
                                                  ByVal IncludeCommonVisibility As Boolean) As Boolean

            ' A missing dimension gives False and a warning, so False alone does not tell a hidden
            ' dimension from a missing one.
            If DimensionExists(SourceWindow, DimensionName) Then
                Return IsDimensionVisible(SourceWindow.Dimensions().Item(DimensionName), IncludeCommonVisibility)
            Else

                StatusLogging.WriteSimpleLogMessage( _
                "<IsDimensionVisible>  Dimension """ & DimensionName & """ does not exist in window.", _
                "", StatusErrorLevels.Warning)

                Return False
            End If

        End Function

#End Region

#Region " Getter Functions "

        ''' <summary>
        ''' Retrieves the first visible answer that matches the given criteria from the given list of answers.
        ''' </summary>
        ''' <param name="SourceAnswerList">The answer list from which to retrieve the visible answer and criteria.</param>
        ''' <param name="AnswerName">The answer name criteria string</param>
        ''' <param name="NameType">The type of name being specified as part of the criteria.</param>
        ''' <returns>The first visible answer that matches the criteria, else NOTHING is returned.</returns>
        ''' <remarks></remarks>
        Public Shared Function GetFirstVisibleAnswer(ByVal SourceAnswerList As AnswerList, _
                                                     ByVal AnswerName As String, _
                                                     ByVal NameType As NameTypes) As Answer
            ' Hidden answers are passed over before the name test, and the search continues, so
            ' the first visible match in list order wins. A NameType other than BackendName or
            ' DisplayName matches nothing and gives Nothing, as does an empty list.
            For Each cAnswer As WeltaRia.Answer In SourceAnswerList
                If cAnswer.Visible Then
                    Select Case NameType
                        Case NameTypes.BackendName
                            If cAnswer.BackendName = AnswerName Then
                                Return cAnswer
                            End If
                        Case NameTypes.DisplayName
                            If cAnswer.DisplayName = AnswerName Then
                                Return cAnswer
                            End If
                    End Select
                End If
            Next

            Return Nothing

        End Function

        ''' <summary>
        ''' Retrieves the first visible answer that matches the given criteria from the given list of answers within 
        ''' the context of a given dimension.
        ''' </summary>
        ''' <param name="SourceDimension">The dimension from which to retrieve the visible answer and criteria.</param>
        ''' <param name="AnswerName">The answer name criteria string</param>
        ''' <param name="NameType">The type of name being specified as part of the criteria.</param>
        ''' <returns>The first visible answer that matches the criteria, else NOTHING is returned.</returns>
        ''' <remarks></remarks>
        Public Shared Function GetFirstVisibleAnswer(ByVal SourceDimension As Dimension, _
                                                     ByVal AnswerName As String, _
                                                     ByVal NameType As NameTypes) As Answer

            Return GetFirstVisibleAnswer(SourceDimension.Answers(), AnswerName, NameType)

        End Function

        ''' <summary>
        ''' Retrieves the first visible answer that matches the given criteria from the given list of answers within 
        ''' the context of a given window.
        ''' </summary>
        ''' <param name="SourceWindow">The window from which to retrieve the visible answer and criteria.</param>
        ''' <param name="DimensionName">The name of the dimension the answers are associated with.</param>
        ''' <param name="AnswerName">The answer name criteria string</param>
        ''' <param name="NameType">The type of name being specified as part of the criteria.</param>
        ''' <returns>The first visible answer that matches the criteria, else NOTHING is returned.</returns>
        ''' <remarks></remarks>
        Public Shared Function GetFirstVisibleAnswer(ByVal SourceWindow As AWindow, _
                                                     ByVal DimensionName As String, _
                                                     ByVal AnswerName As String, _
                                                     ByVal NameType As NameTypes) As Answer

            ' A missing dimension returns Nothing without logging, unlike the current-answer name
            ' readers.
            If DimensionExists(SourceWindow, DimensionName) Then
                Return GetFirstVisibleAnswer(SourceWindow.Dimensions().Item(DimensionName), AnswerName, NameType)
            Else
                Return Nothing
            End If

        End Function

        ''' <summary>
        ''' Retrieves the answer that matches the given criteria from the given list of answers.
        ''' </summary>
        ''' <param name="SourceAnswerList">The answer list from which to retrieve the answer and criteria.</param>
        ''' <param name="AnswerName">The answer name criteria string</param>
        ''' <param name="NameType">The type of name being specified as part of the criteria.</param>
        ''' <returns>The first answer that matches the criteria, else NOTHING is returned.</returns>
        ''' <remarks></remarks>
        Public Shared Function GetAnswer(ByVal SourceAnswerList As WeltaRia.AnswerList, _
                                         ByVal AnswerName As String, _
                                         ByVal NameType As NameTypes) As Answer
            ' Same search as GetFirstVisibleAnswer, but hidden answers are included. The first
            ' match in enumeration order is returned, and later answers with the same name are
            ' never reached. An unrecognised NameType returns Nothing.
            For Each cAnswer As WeltaRia.Answer In SourceAnswerList
                Select Case NameType
                    Case NameTypes.BackendName
                        If cAnswer.BackendName = AnswerName Then
                            Return cAnswer
                        End If
                    Case NameTypes.DisplayName
                        If cAnswer.DisplayName = AnswerName Then
                            Return cAnswer
                        End If
                End Select
            Next

            Return Nothing

        End Function

        ''' <summary>
        ''' Retrieves the answer that matches the given name from the dimension.
        ''' </summary>
        ''' <param name="SourceDimension">The answer list dimension from which to retrieve the answer and criteria.</param>
        ''' <param name="AnswerName">The answer name criteria string</param>
        ''' <param name="NameType">The type of name being specified as part of the criteria.</param>
        ''' <returns>The first answer that matches the criteria, else NOTHING is returned.</returns>
        ''' <remarks></remarks>
        Public Shared Function GetAnswer(ByVal SourceDimension As Dimension, _
                                         ByVal AnswerName As String, _
                                         ByVal NameType As NameTypes) As Answer

            Return GetAnswer(SourceDimension.Answers(), AnswerName, NameType)

        End Function

        ''' <summary>
        ''' Retrieves the answer that matches the given name from the dimension
        ''' </summary>
        ''' <param name="SourceWindow">The answer list window from which to retrieve the answer and criteria.</param>
        ''' <param name="DimensionName">The name of the dimension the answers are associated with.</param>
        ''' <param name="AnswerName">The answer name criteria string</param>
        ''' <param name="NameType">The type of name being specified as part of the criteria.</param>
        ''' <returns>The first answer that matches the criteria, else NOTHING is returned.</returns>
        ''' <remarks></remarks>
        Public Shared Function GetAnswer(ByVal SourceWindow As AWindow, _
                                         ByVal DimensionName As String, _
                                         ByVal AnswerName As String, _
                                         ByVal NameType As NameTypes) As Answer

            ' A missing dimension returns Nothing without logging. Hidden answers are included,
            ' unlike GetFirstVisibleAnswer.
            If DimensionExists(SourceWindow, DimensionName) Then
                Return GetAnswer(SourceWindow.Dimensions().Item(DimensionName), AnswerName, NameType)
            Else
                Return Nothing
            End If

        End Function

        ''' <summary>
        ''' Retrieves the answer that matches the given value from the given list of answers.
        ''' </summary>
        ''' <param name="SourceAnswerList">The answer list from which to retrieve the answer and criteria.</param>
        ''' <param name="AnswerValue">The answer value criteria</param>
        ''' <returns>The first answer that matches the criteria, else NOTHING is returned.</returns>
        ''' <remarks></remarks>
        Public Shared Function GetAnswer(ByVal SourceAnswerList As AnswerList, _
                                         ByVal AnswerValue As Single) As Answer
            ' Exact Single equality, first match in enumeration order, hidden answers included.
            ' With answer values 1, 2, 2, a search for 2 returns the first of the two answers
            ' valued 2 and never the second.
            For Each cAnswer As WeltaRia.Answer In SourceAnswerList
                If cAnswer.FloatValue = AnswerValue Then
                    Return cAnswer
                End If
            Next

            Return Nothing

        End Function

        ''' <summary>
        ''' Retrieves the answer that matches the given name from the dimension
        ''' </summary>
        ''' <param name="SourceDimension">The answer list dimension from which to retrieve the answer and criteria.</param>
        ''' <param name="AnswerName">The answer name criteria string</param>
        ''' <param name="NameType">The type of name being specified as part of the criteria.</param>
        ''' <returns>The first answer that matches the criteria, else NOTHING is returned.</returns>
        ''' <remarks></remarks>
        Public Shared Function GetDimensionAnswer(ByVal SourceDimension As Dimension, _
                                                  ByVal AnswerName As String, _
                                                  ByVal NameType As NameTypes) As Answer

            ' Same lookup as GetAnswer(Dimension, ...): a linear scan with hidden answers
            ' included.
            Return GetAnswer(SourceDimension.Answers(), AnswerName, NameType)

        End Function

        ''' <summary>
        ''' Retrieves the answer that matches the given value from the dimension
        ''' </summary>
        ''' <param name="SourceDimension">The answer list dimension from which to retrieve the answer.</param>
        ''' <param name="AnswerValue">The answer value criteria</param>
        ''' <returns>The first answer that matches the criteria, else NOTHING is returned.</returns>
        ''' <remarks></remarks>
        Public Shared Function GetDimensionAnswer(ByVal SourceDimension As Dimension, _
                                                  ByVal AnswerValue As Single) As Answer

            ' Exact Single equality, as in GetAnswer(AnswerList, Single).
            Return GetAnswer(SourceDimension.Answers(), AnswerValue)

        End Function

        ''' <summary>
        ''' Retrieves the answer that matches the given value from the dimension
        ''' </summary>
        ''' <param name="SourceWindow">The answer list window from which to retrieve the answer and criteria.</param>
        ''' <param name="DimensionName">The name of the dimension the answers are associated with.</param>
        ''' <param name="AnswerValue">The answer value criteria</param>
        ''' <returns>The first answer that matches the criteria, else NOTHING is returned.</returns>
        ''' <remarks></remarks>
        Public Shared Function GetDimensionAnswer(ByVal SourceWindow As AWindow, _
                                                  ByVal DimensionName As String, _
                                                  ByVal AnswerValue As Single) As Answer

            ' A missing dimension returns Nothing without logging.
            If DimensionExists(SourceWindow, DimensionName) Then
                Return GetDimensionAnswer(SourceWindow.Dimensions().Item(DimensionName), AnswerValue)
            Else
                Return Nothing
            End If

        End Function


#End Region

#Region " Answer Reporting "

        '''<summary>
        ''' Returns the Current Answer selected for a given question or dimension in the window..
        '''</summary>
        '''<param name="SourceQuestion">The question object value from a window.</param>
        '''<param name="NameType">The type of name to return by the function.</param>
        '''<remarks></remarks>
        Public Shared Function GetCurrentAnswersName(ByVal SourceQuestion As WeltaRia.Question, _
                                                      ByVal NameType As NameTypes) As String
            ' Returns "" with a warning when there is no current answer. It also returns ""
            ' without a warning when NameType is neither BackendName nor DisplayName.
            ' SourceQuestion itself must not be Nothing, since its BackendName is read for the
            ' warning.
            Dim sToReturn As String = ""

            If AnswerExists(SourceQuestion.CurrentAnswer) Then
                Select Case NameType
                    Case NameTypes.BackendName
                        sToReturn = SourceQuestion.CurrentAnswer.BackendName
                    Case NameTypes.DisplayName
                        sToReturn = SourceQuestion.CurrentAnswer.DisplayName
                End Select
            Else
                StatusLogging.WriteSimpleLogMessage("<GetCurrentAnswersName>  No answer currently assigned for question """ & SourceQuestion.BackendName & """", "", StatusErrorLevels.Warning)
            End If

            Return sToReturn

        End Function

        '''<summary>
        ''' Returns the Current Answer selected for a given question or dimension in the window..
        '''</summary>
        '''<param name="SourceDimension">The dimension object value from a window.</param>
        '''<param name="NameType">The type of name to return by the function.</param>
        '''<remarks></remarks>
        Public Shared Function GetCurrentAnswersName(ByVal SourceDimension As WeltaRia.Dimension, _
                                                      ByVal NameType As NameTypes) As String
            ' Same rules as the question overload: "" with a warning when no answer is current,
            ' and "" without a warning for an unrecognised NameType. SourceDimension must not be
            ' Nothing.
            Dim sToReturn As String = ""

            If AnswerExists(SourceDimension.CurrentAnswer) Then
                Select Case NameType
                    Case NameTypes.BackendName
                        sToReturn = SourceDimension.CurrentAnswer.BackendName
                    Case NameTypes.DisplayName
                        sToReturn = SourceDimension.CurrentAnswer.DisplayName
                End Select
            Else
                StatusLogging.WriteSimpleLogMessage("<GetCurrentAnswersName>  No answer currently assigned for dimension """ & SourceDimension.BackendName & """", "", StatusErrorLevels.Warning)
            End If

            Return sToReturn

        End Function

        '''<summary>
        ''' Returns the Current Answer selected for a given question.
        '''</summary>
        '''<param name="SourceQuestionGroup">The question group object from where the given question resides.</param>
        '''<param name="QuestionName">The question name from which to retrieve the current answer.</param>
        '''<param name="NameType">The type of name to return by the function.</param>
        '''<remarks></remarks>
        Public Shared Function GetCurrentAnswersName(ByVal SourceQuestionGroup As QuestionGroup, _
                                                     ByVal QuestionName As String, _
                                                     ByVal NameType As SharedLibrary.NameTypes) As String

            ' Each layer logs its own warning and returns "". A missing question logs here, while
            ' a present question with no current answer logs from the question overload. Either
            ' way the caller sees only "".
            If QuestionExists(SourceQuestionGroup, QuestionName) Then
                Return GetCurrentAnswersName(SourceQuestionGroup.Questions().Item(QuestionName), NameType)
            Else
                StatusLogging.WriteSimpleLogMessage("<GetCurrentAnswersName>  Question """ & _
                QuestionName & """ does not exist in """ & _
                SourceQuestionGroup.Name & """", "", StatusErrorLevels.Warning)
                Return ""
            End If

        End Function

        '''<summary>
        ''' Returns the Current Answer selected for a given question.
        '''</summary>
        '''<param name="SourceWindow">The window object from where the given question resides.</param>
        '''<param name="QuestionGroupName">The question group name from where the given question resides.</param>
        '''<param name="QuestionName">The question name from which to retrieve the current answer.</param>
        '''<param name="NameType">The type of name to return by the function.</param>
        '''<remarks></remarks>
        Public Shared Function GetCurrentAnswersName(ByVal SourceWindow As AWindow, _
                                                     ByVal QuestionGroupName As String, _
                                                     ByVal QuestionName As String, _
                                                     ByVal NameType As NameTypes) As String

            ' A missing group gives "" and a warning naming only the group. The question check
            ' then happens in the group overload.
            If QuestionGroupExists(SourceWindow, QuestionGroupName) Then
                Return GetCurrentAnswersName(SourceWindow.QuestionGroups().Item(QuestionGroupName), QuestionName, NameType)
            Else
                StatusLogging.WriteSimpleLogMessage("<GetCurrentAnswersName>  Question Group """ & _
                QuestionGroupName & """ does not exist in window.", "", StatusErrorLevels.Warning)
                Return ""
            End If

        End Function

        '''<summary>
        ''' Returns the Current Answer selected for a given dimension .
        '''</summary>
        '''<param name="SourceWindow">The window object from where the dimension answer resides.</param>
        '''<param name="DimensionName">The dimension name from where the answer resides.</param>
        '''<param name="NameType">The type of name to return by the function.</param>
        '''<remarks></remarks>
        Public Shared Function GetCurrentAnswersName(ByVal SourceWindow As AWindow, _
                                                     ByVal DimensionName As String, _
                                                     ByVal NameType As NameTypes) As String

            ' A missing dimension gives "" and a warning. A present dimension with no current
            ' answer logs from the dimension overload instead.
            If DimensionExists(SourceWindow, DimensionName) Then
                Return GetCurrentAnswersName(SourceWindow.Dimensions().Item(DimensionName), NameType)
            Else
                StatusLogging.WriteSimpleLogMessage("<GetCurrentAnswersName>  Dimension """ & _
                DimensionName & """ does not exist in window.", "", StatusErrorLevels.Warning)
                Return ""
            End If

        End Function

        '''<summary>
        ''' Returns the Current Answer selected for a given dimension .
        '''</summary>
        '''<param name="SourceWindowset">The windowset object from where the dimension answer resides.</param>
        '''<param name="DimensionName">The dimension name from where the answer resides.</param>
        '''<param name="NameType">The type of name to return by the function.</param>
        '''<remarks></remarks>
        Public Shared Function GetCurrentAnswersName(ByVal SourceWindowset As AWindowset, _
                                                     ByVal DimensionName As String, _
                                                     ByVal NameType As NameTypes) As String

            ' Same as the window overload, but the dimension is looked up in the windowset's own
            ' Dimensions().
            If DimensionExists(SourceWindowset, DimensionName) Then
                Return GetCurrentAnswersName(SourceWindowset.Dimensions().Item(DimensionName), NameType)
            Else
                StatusLogging.WriteSimpleLogMessage("<GetCurrentAnswersName>  Dimension """ & _
                DimensionName & """ does not exist in windowset.", "", StatusErrorLevels.Warning)
                Return ""
            End If

        End Function

        '''<summary>
        ''' Returns the Current Answer selected for a given dimension .
        '''</summary>
        '''<param name="SourceWindowGroup">The window group object from where the dimension answer resides.</param>
        '''<param name="DimensionName">The dimension name from where the answer resides.</param>
        '''<param name="NameType">The type of name to return by the function.</param>
        '''<remarks></remarks>
        Public Shared Function GetCurrentAnswersName(ByVal SourceWindowGroup As AWindowGroup, _
                                                     ByVal DimensionName As String, _
                                                     ByVal NameType As NameTypes) As String

            ' Same as the window overload, but the dimension is looked up in the window group's
            ' own Dimensions().
            If DimensionExists(SourceWindowGroup, DimensionName) Then
                Return GetCurrentAnswersName(SourceWindowGroup.Dimensions().Item(DimensionName), NameType)
            Else
                StatusLogging.WriteSimpleLogMessage("<GetCurrentAnswersName>  Dimension """ & _
                DimensionName & """ does not exist in window group.", "", StatusErrorLevels.Warning)
                Return ""
            End If

        End Function

#End Region

#Region " Answer Float Values "

        ''' <summary>
        ''' Retrieves the float value for the answer in question.
        ''' </summary>
        ''' <param name="SourceAnswer">The answer object being used for the value check.</param>
        ''' <returns>The float value of the answer; or -1 if there was an error.</returns>
        ''' <remarks></remarks>
        Public Shared Function GetAnswerFloatValue(ByVal SourceAnswer As WeltaRia.Answer) As Single
            ' -1 stands for "no answer". An answer whose FloatValue really is -1 gives the same
            ' result, so test AnswerExists first where the two must be told apart. None of the
            ' float value overloads log anything, unlike the name readers.
            If Not IsNothing(SourceAnswer) Then
                Return SourceAnswer.FloatValue
            Else
                Return -1
            End If
        End Function

        ''' <summary>
        ''' Retrieves the float value for the answer in question within it's answer list context.
        ''' </summary>
        ''' <param name="SourceAnswerList">The answer list where the given answer resides.</param>
        ''' <param name="AnswerName">The BackendName of the answer object being used for the value check.</param>
        ''' <returns>The float value of the answer; or -1 if there was an error.</returns>
        ''' <remarks></remarks>
        Public Shared Function GetAnswerFloatValue(ByVal SourceAnswerList As AnswerList, _
                                                   ByVal AnswerName As String) As Single
            ' SourceAnswerList must not be Nothing. The answer is found through Item(AnswerName),
            ' and hidden answers are included.
            Return GetAnswerFloatValue(SourceAnswerList.Item(AnswerName))
        End Function

        ''' <summary>
        ''' Retrieves the float value for the answer in question within a dimension context.
        ''' </summary>
        ''' <param name="SourceDimension">The dimension object where the given answer resides.</param>
        ''' <param name="AnswerName">The BackendName of the answer object being used for the value check.</param>
        ''' <returns>The float value of the answer; or -1 if there was an error.</returns>
        ''' <remarks></remarks>
        Public Shared Function GetAnswerFloatValue(ByVal SourceDimension As Dimension, _
                                                   ByVal AnswerName As String) As Single
            Return GetAnswerFloatValue(SourceDimension.Answers(), AnswerName)
        End Function

        ''' <summary>
        ''' Retrieves the float value for the answer in question within a question context.
        ''' </summary>
        ''' <param name="SourceQuestion">The question object where the given answer resides.</param>
        ''' <param name="AnswerName">The BackendName of the answer object being used for the value check.</param>
        ''' <returns>The float value of the answer; or -1 if there was an error.</returns>
        ''' <remarks></remarks>
        Public Shared Function GetAnswerFloatValue(ByVal SourceQuestion As WeltaRia.Question, _
                                                   ByVal AnswerName As String) As Single
            Return GetAnswerFloatValue(SourceQuestion.Answers(), AnswerName)
        End Function

        ''' <summary>
        ''' Retrieves the float value for the answer in question within the context of a given question 
        ''' group.
        ''' </summary>
        ''' <param name="SourceQuestionGroup">The question group object.</param>
        ''' <param name="QuestionName">The question object BackendName where the given answer resides.</param>
        ''' <param name="AnswerName">The BackendName of the answer object being used for the value check.</param>
        ''' <returns>The float value of the answer; or -1 if there was an error.</returns>
        ''' <remarks></remarks>
        Public Shared Function GetAnswerFloatValue(ByVal SourceQuestionGroup As QuestionGroup, _
                                                   ByVal QuestionName As String, _
                                                   ByVal AnswerName As String) As Single

            ' A missing question also yields -1, the same as a missing answer or an answer valued
            ' -1.
            If QuestionExists(SourceQuestionGroup, QuestionName) Then
                Return GetAnswerFloatValue(SourceQuestionGroup.Questions().Item(QuestionName), AnswerName)
            Else
                Return -1
            End If

        End Function

        ''' <summary>
        ''' Retrieves the float value for the answer in question within a dimension context.
        ''' </summary>
        ''' <param name="SourceWindow">The window object.</param>
        ''' <param name="DimensionName">The dimension object BackendName where the given answer resides.</param>
        ''' <param name="AnswerName">The BackendName of the answer object being used for the value check.</param>
        ''' <returns>The float value of the answer; or -1 if there was an error.</returns>
        ''' <remarks></remarks>
        Public Shared Function GetAnswerFloatValue(ByVal SourceWindow As AWindow, _
                                                   ByVal DimensionName As String, _
                                                   ByVal AnswerName As String) As Single

            ' A missing dimension also yields -1.
            If DimensionExists(SourceWindow, DimensionName) Then
                Return GetAnswerFloatValue(SourceWindow.Dimensions().Item(DimensionName), AnswerName)
            Else
                Return -1
            End If

        End Function

        ''' <summary>
        ''' Retrieves the float value for the answer in question within the context of a given question 
        ''' group.
        ''' </summary>
        ''' <param name="SourceWindow">The window object.</param>
        ''' <param name="QuestionGroupName">The question group object name where the given question resides.</param>
        ''' <param name="QuestionName">The question object BackendName where the given answer resides.</param>
        ''' <param name="AnswerName">The BackendName of the answer object being used for the value check.</param>
        ''' <returns>The float value of the answer; or -1 if there was an error.</returns>
        ''' <remarks></remarks>
        Public Shared Function GetAnswerFloatValue(ByVal SourceWindow As AWindow, _
                                                   ByVal QuestionGroupName As String, _
                                                   ByVal QuestionName As String, _
                                                   ByVal AnswerName As String) As Single

            ' A missing group yields -1. A missing question or answer further down yields -1 as
            ' well, and no path logs which link was missing.
            If QuestionGroupExists(SourceWindow, QuestionGroupName) Then
                Return GetAnswerFloatValue(SourceWindow.QuestionGroups().Item(QuestionGroupName), _
                                           QuestionName, AnswerName)
            Else
                Return -1
            End If

        End Function

#End Region

#Region " Question Validation "

        '''<summary>
        ''' If the current answer of the Question in the Question object is not visible, then 
        ''' the first valid answer will be chosen and set to the current answer for that Question.
        '''</summary>
        '''<param name="SourceWindow">The window being used for reference.</param>
        '''<param name="SourceQuestion">The question to be checked.</param>
        '''<returns>TRUE once complete</returns>
        '''<remarks>
        ''' <para>Generally, if an answer is not selected for an unvisible question (e.g., it was made visible 
        ''' by the menu code, but not assigned an answer), the tool will not know what value to assign to the 
        ''' question when setting input values, determining utility, searching the window, etc.  Therefore, the 
        ''' tool will automatically assign the first visible answer to the question as determined by the Display 
        ''' Order of the answers on the question.</para>
        ''' <para>This routine is an alteration of the function in BSharedLibrary, but supports 
        ''' multi-window paradigms.</para></remarks>
        ''' 
        Public Shared Function ValidateQuestion(ByVal SourceWindow As AWindow, ByVal SourceQuestion As Question) _
            As Boolean

            ' Returns True when the current answer is already visible, when a visible replacement
            ' was set, or when the question is not a boolean or single listed question. It returns
            ' False only when the answer was missing or hidden and no answer in Answers() is
            ' visible. The question's own visibility is not tested, so hidden questions are
            ' repaired too, and AnsweredBy is left as it was.
            Dim bToReturn As Boolean = False
            Select Case SourceQuestion.QuestionType
                Case QuestionTypes.boolean_question, QuestionTypes.single_listed_question
                    Dim bOKToGo As Boolean = True
                    ' A missing current answer and a hidden one are handled the same way: both
                    ' send the question to the replacement search.
                    If IsNothing(SourceQuestion.CurrentAnswer) Then
                        bOKToGo = False
                    Else
                        If Not SourceQuestion.CurrentAnswer.Visible Then
                            bOKToGo = False
                        End If
                    End If

                    If Not bOKToGo Then
                        ' Clearing first means a question that has no visible answer at all ends
                        ' with no current answer rather than keeping the hidden one, and the
                        ' function then returns False. ValidateAllQuestions does not clear first,
                        ' so the two differ in exactly that case.
                        SourceQuestion.CurrentAnswer = Nothing
                        ' The first visible answer in the order Answers() enumerates is chosen.
                        ' Exit For stops after one, so each repaired question logs one warning.
                        For Each cAns As WeltaRia.Answer In SourceQuestion.Answers()
                            If cAns.Visible Then
                                ' The warning carries the chosen answer's details and is written
                                ' before that answer is assigned.
                                StatusLogging.WriteSimpleLogMessage("<ValidateQuestion>  Question """ & SourceQuestion.BackendName & """ was required to be validated.  " & _
                                "Selected the first available answer.", _
                                GenerateDetailedAnswerReport(cAns), _
                                StatusErrorLevels.Warning)
                                SourceQuestion.CurrentAnswer = cAns
                                bToReturn = True
                                Exit For
                            End If
                        Next
                    Else
                        bToReturn = True
                    End If
                Case Else
                    bToReturn = True
            End Select

            Return bToReturn

        End Function

        '''<summary>
        ''' If the current answer of the Question in the Question object is not visible, then 
        ''' the first valid answer will be chosen and set to the current answer for that Question.
        '''</summary>
        '''<param name="SourceWindowset">The windowset being used for reference.</param>
        '''<param name="SourceQuestion">The question to be checked.</param>
        '''<returns>TRUE once complete</returns>
        '''<remarks>
        ''' <para>Generally, if an answer is not selected for an unvisible question (e.g., it was made visible 
        ''' by the menu code, but not assigned an answer), the tool will not know what value to assign to the 
        ''' question when setting input values, determining utility, searching the window, etc.  Therefore, the 
        ''' tool will automatically assign the first visible answer to the question as determined by the Display 
        ''' Order of the answers on the question.</para>
        ''' <para>This routine is an alteration of the function in BSharedLibrary, but supports 
        ''' multi-window paradigms.</para></remarks>
        ''' 
        Public Shared Function ValidateQuestion(ByVal SourceWindowset As AWindowset, ByVal SourceQuestion As Question) _
            As Boolean

            ' Same rules as the window overload: True unless the current answer was missing or
            ' hidden and no visible answer exists. AnsweredBy is not touched.
            Dim bToReturn As Boolean = False
            Select Case SourceQuestion.QuestionType
                Case QuestionTypes.boolean_question, QuestionTypes.single_listed_question
                    Dim bOKToGo As Boolean = True
                    If IsNothing(SourceQuestion.CurrentAnswer) Then
                        bOKToGo = False
                    Else
                        If Not SourceQuestion.CurrentAnswer.Visible Then
                            bOKToGo = False
                        End If
                    End If

                    If Not bOKToGo Then
                        ' Clearing first leaves the question with no current answer when none of
                        ' its answers is visible, and the function then returns False.
                        SourceQuestion.CurrentAnswer = Nothing
                        For Each cAns As WeltaRia.Answer In SourceQuestion.Answers()
                            If cAns.Visible Then
                                StatusLogging.WriteSimpleLogMessage("<ValidateQuestion>  Question """ & SourceQuestion.BackendName & """ was required to be validated.  " & _
                                "Selected the first available answer.", _
                                GenerateDetailedAnswerReport(cAns), _
                                StatusErrorLevels.Warning)
                                SourceQuestion.CurrentAnswer = cAns
                                bToReturn = True
                                Exit For
                            End If
                        Next
                    Else
                        bToReturn = True
                    End If
                Case Else
                    bToReturn = True
            End Select

            Return bToReturn

        End Function

        ''' <summary>
        ''' Ensures that all questions with the window have current answers.
        ''' </summary>
        ''' <param name="SourceWindow">The window object to validate</param>
        ''' <param name="QuestionList">The list of questions from which to validate the answers.</param>
        ''' <returns>Boolean True if a validation was required, else false is returned</returns>
        ''' <remarks>Supports multiwindow paradigms.</remarks>
        Public Shared Function ValidateAllQuestions( _
                                ByVal SourceWindow As AWindow, _
                                ByVal QuestionList As QuestionList) As Boolean

            ' Returns True only if at least one question received a replacement answer, so False
            ' means nothing was changed. This is the opposite sense from ValidateQuestion, where
            ' True means the question is in a usable state.
            Dim bToReturn As Boolean = False

            ' A question counts as visible here if Visible is True or its CommonLogicValue is
            ' common_logic_all_objects. Questions failing that test keep whatever answer they
            ' have, hidden or not.
            For Each cQstn As Question In QuestionList
                ' Test visibility of question
                If QnAHelpers.IsQuestionVisible(cQstn, True) Then

                    Select Case cQstn.QuestionType
                        Case QuestionTypes.boolean_question, QuestionTypes.single_listed_question
                            Dim bOKToGo As Boolean = True
                            If IsNothing(cQstn.CurrentAnswer) Then
                                bOKToGo = False
                            Else
                                If Not cQstn.CurrentAnswer.Visible Then
                                    bOKToGo = False
                                End If
                            End If

                            ' Unlike ValidateQuestion, the current answer is not cleared before
                            ' the search. When no answer is visible, a hidden current answer stays
                            ' in place, nothing is logged, and this question does not change the
                            ' return value.
                            If Not bOKToGo Then
                                ' The first visible answer in enumeration order wins, and Exit For
                                ' keeps it to one warning and one assignment per question.
                                For Each cAns As Answer In cQstn.Answers()
                                    If cAns.Visible Then

                                        StatusLogging.WriteSimpleLogMessage( _
                                        "<ValidateAllQuestions>  Question """ & cQstn.BackendName & _
                                            """ was required to be validated.  Selected the first available answer.", _
                                        GenerateDetailedAnswerReport(cAns), _
                                        StatusErrorLevels.Warning)
                                        cQstn.CurrentAnswer = cAns
                                        ' Only the ValidateAllQuestions overloads set AnsweredBy
                                        ' when they pick a replacement. ValidateQuestion assigns
                                        ' the answer but leaves AnsweredBy unchanged.
                                        cQstn.AnsweredBy = AnsweredBy.zaldetia_default_answer
                                        bToReturn = True
                                        Exit For

                                    End If
                                Next

                            End If
                    End Select

                End If
            Next

            Return bToReturn

        End Function

        ''' <summary>
        ''' Same rules as the AWindow overload: only questions passing IsQuestionVisible with common
        ''' visibility are checked. The current answer is not cleared, AnsweredBy is set on
        ''' replacement, and True means at least one question was changed.
        ''' </summary>
        Public Shared Function ValidateAllQuestions( _
            ByVal SourceWrapping As MIREVELWrapping, _
            ByVal QuestionList As QuestionList) As Boolean

            Dim bToReturn As Boolean = False

            For Each cQstn As Question In QuestionList
                ' Test visibility of question
                If QnAHelpers.IsQuestionVisible(cQstn, True) Then

                    Select Case cQstn.QuestionType
                        Case QuestionTypes.boolean_question, QuestionTypes.single_listed_question
                            Dim bOKToGo As Boolean = True
                            If IsNothing(cQstn.CurrentAnswer) Then
                                bOKToGo = False
                            Else
                                If Not cQstn.CurrentAnswer.Visible Then
                                    bOKToGo = False
                                End If
                            End If

                            If Not bOKToGo Then
                                ' The first visible answer in enumeration order is chosen. When
                                ' none is visible, the existing hidden answer is kept.
                                For Each cAns As Answer In cQstn.Answers()
                                    If cAns.Visible Then

                                        StatusLogging.WriteSimpleLogMessage( _
                                        "<ValidateAllQuestions>  Question """ & cQstn.BackendName & _
                                            """ was required to be validated.  Selected the first available answer.", _
                                        GenerateDetailedAnswerReport(cAns), _
                                        StatusErrorLevels.Warning)
                                        cQstn.CurrentAnswer = cAns
                                        cQstn.AnsweredBy = AnsweredBy.zaldetia_default_answer
                                        bToReturn = True
                                        Exit For

                                    End If
                                Next

                            End If
                    End Select

                End If
            Next

            Return bToReturn

        End Function

        ''' <summary>
        ''' Same rules as the AWindow overload: only visible questions are checked, the answer is
        ''' not cleared first, AnsweredBy is set on replacement, and True means something changed.
        ''' </summary>
        Public Shared Function ValidateAllQuestions( _
            ByVal SourceGrilleApp As AGrilleApp, _
            ByVal QuestionList As QuestionList) As Boolean

            Dim bToReturn As Boolean = False

            For Each cQstn As Question In QuestionList
                ' Test visibility of question
                If QnAHelpers.IsQuestionVisible(cQstn, True) Then

                    Select Case cQstn.QuestionType
                        Case QuestionTypes.boolean_question, QuestionTypes.single_listed_question
                            Dim bOKToGo As Boolean = True
                            If IsNothing(cQstn.CurrentAnswer) Then
                                bOKToGo = False
                            Else
                                If Not cQstn.CurrentAnswer.Visible Then
                                    bOKToGo = False
                                End If
                            End If

                            If Not bOKToGo Then
                                ' The first visible answer in enumeration order is chosen. When
                                ' none is visible, the existing hidden answer is kept.
                                For Each cAns As Answer In cQstn.Answers()
                                    If cAns.Visible Then

                                        StatusLogging.WriteSimpleLogMessage( _
                                        "<ValidateAllQuestions>  Question """ & cQstn.BackendName & _
                                            """ was required to be validated.  Selected the first available answer.", _
                                        GenerateDetailedAnswerReport(cAns), _
                                        StatusErrorLevels.Warning)
                                        cQstn.CurrentAnswer = cAns
                                        cQstn.AnsweredBy = AnsweredBy.zaldetia_default_answer
                                        bToReturn = True
                                        Exit For

                                    End If
                                Next

                            End If
                    End Select

                End If
            Next

            Return bToReturn

        End Function

#End Region

    End Class

End Class
