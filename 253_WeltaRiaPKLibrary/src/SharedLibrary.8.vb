' Helpers for a question-and-answer window model. They compare, copy, look up and validate answers
' held by questions and dimensions on windows, windowsets, window groups and grille objects, and a
' typed list wrapper forwards its indexer, removal and non-generic enumeration to an inner list.
' Most overloads are layered: a window or group overload first checks that the named group or
' dimension exists, then calls the overload one level down, which ends at a null check on the
' final object. Lookup misses log a warning through StatusLogging and then return a neutral value
' (False, Nothing, an empty string or -1) instead of throwing. The copy helpers mark every value
' they write as answered by the user.
Imports ZALDETIA.Compare
Imports ZALDETIA.DataManagement
Imports ZALDETIA.DataAccessInterface
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.AnswerXMLLibrary
Imports ZALDETIA.IniFileManagement
Imports ZALDETIA.Component1
Imports WeltaRia.DataLink
Imports WeltaRia.WindowClassLibrary

Partial Public Class SharedLibrary
    Inherits VSAPKLibrary

    Partial Public Class LimitationMetaDataList
        Implements IList(Of LimitationMetaData)

        ''' <summary>
        ''' The typed indexer reads and writes the shared inner list. A read casts the stored
        ''' element with CType, so an element that is not a LimitationMetaData fails at the read
        ''' rather than when it was stored.
        ''' </summary>
        Default Public Property Item(ByVal index As Integer) As LimitationMetaData Implements IList(Of LimitationMetaData).Item
            Get
                Return CType(InnerList(index), LimitationMetaData)
            End Get
            Set(ByVal value As LimitationMetaData)
                InnerList(index) = value
            End Set
        End Property

        ''' <summary>
        ''' Removes by position in the inner list, so every later element moves down by one index.
        ''' </summary>
        Public Sub RemoveAt(ByVal index As Integer) Implements IList(Of LimitationMetaData).RemoveAt
            InnerList.RemoveAt(index)
        End Sub

        ''' <summary>
        ''' Supplies the non-generic IEnumerable enumerator straight from the inner list, so For
        ''' Each over an untyped reference sees the same elements in the same order as the typed
        ''' indexer.
        ''' </summary>
        Public Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return InnerList.GetEnumerator()
        End Function

    End Class

    Partial Public Class QnAHelpers

        ''' <summary>
        ''' The comparison is chosen by the new question's type only; the old question is assumed to
        ''' be of the same type. Numeric values use exact Single equality, string values use ordinal
        ''' string comparison, and list and boolean questions compare backend names of the current
        ''' answers. Any other question type reports no change.
        ''' </summary>
        Public Shared Function AnswerChanged(ByVal newQuestion As Question, ByVal oldQuestion As Question) As Boolean

            Select Case newQuestion.QuestionType
                Case QuestionTypes.NumericQuestionType
                    Return (newQuestion.CurrentFloatValue <> oldQuestion.CurrentFloatValue)
                Case QuestionTypes.StringQuestionType
                    Return (newQuestion.CurrentStringValue <> oldQuestion.CurrentStringValue)
                Case QuestionTypes.ListQuestionType, QuestionTypes.BooleanQuestionType
                    Return (newQuestion.CurrentAnswerBackendName <> oldQuestion.CurrentAnswerBackendName)
                Case Else
                    Return (False)
            End Select

        End Function

        ''' <summary>
        ''' Maps a property label to the matching member of the display-properties object. A label
        ''' that matches none of the five cases is ignored silently, and the comparison is
        ''' case-sensitive.
        ''' </summary>
        Public Shared Sub SetOverriddenAnswerDisplayProperty(ByVal OverriddenAnswerDisplayProperty As OverriddenAnswerDisplayProperties, ByVal Prop As String, ByVal Value As String)

            Select Case Prop
                Case "Image File Name"
                    OverriddenAnswerDisplayProperty.HelpImage = Value
                Case "Info Link Icon"
                    OverriddenAnswerDisplayProperty.InfoLinkIconURL = Value
                Case "Info Link Tooltip Message"
                    OverriddenAnswerDisplayProperty.InfoLinkToolTipMessage = Value
                Case "Info Link URL"
                    OverriddenAnswerDisplayProperty.InfoLinkURL = Value
                Case "Help Description"
                    OverriddenAnswerDisplayProperty.HelpDescription = Value
            End Select

        End Sub

        ''' <summary>
        ''' Selects the call-size answer that matches oSize.Value. For example, with visible answers
        ''' 24, 36 and 48 and a size of 36, the 36 answer becomes current and True is returned. If
        ''' the current answer is already 36, False is returned and nothing is touched. With a size
        ''' of 40 and no match, the method falls back to the "Custom" answer.
        ''' </summary>
        Public Shared Function SyncSizeToCallSize(ByVal window As AWindow, ByVal oSize As Dimension, ByVal oCallSize As Dimension) As Boolean

            ' This short-circuit means a True result signals that the call size was actually
            ' written during this call, not merely that it agrees with the size.
            If oCallSize.CurrentAnswer IsNot Nothing Then
                If oCallSize.CurrentAnswer.FloatValue = oSize.Value Then
                    Return False
                End If
            End If

            Dim SyncSuccessful As Boolean = False

            ' Only visible answers are candidates, and equality is exact on Single values. The
            ' first visible match in list order wins.
            For Each oAnswer As Answer In oCallSize.Answers

                If oAnswer.Visible Then
                    If oAnswer.FloatValue = oSize.Value Then
                        oCallSize.SetCurrentAnswerAndAnsweredBy(oAnswer, AnsweredBy.User)
                        SyncSuccessful = True
                        Exit For
                    End If
                End If

            Next

            ' The fallback only runs when the call size's own Value is not negative. Otherwise the
            ' method returns False and leaves the dimension unchanged.
            If SyncSuccessful = False Then
                If oCallSize.Value >= 0 Then
                    oCallSize.SetCurrentAnswerAndAnsweredBy(oCallSize.Answers("Custom"), AnsweredBy.User)

                    ' If the "Custom" lookup produced no current answer, the raw value -99 is
                    ' written instead. Either way the sync is reported as successful.
                    If oCallSize.CurrentAnswer Is Nothing Then
                        oCallSize.SetValueAndAnsweredBy(-99, AnsweredBy.User)
                    End If

                    SyncSuccessful = True
                End If
            End If

            Return SyncSuccessful

        End Function

        ''' <summary>
        ''' The windowset counts as using call sizes only when it has an "Overall Call Width"
        ''' dimension with at least one visible answer. A Nothing windowset or a missing dimension
        ''' both give False.
        ''' </summary>
        Public Shared Function UsingWindowsetCallSizes(ByVal windowset As AWindowset) As Boolean

            Dim bUsingCallSizes As Boolean = False
            If windowset IsNot Nothing Then
                Dim OverallWidthCallSize As Dimension = windowset.Dimensions("Overall Call Width")
                If OverallWidthCallSize IsNot Nothing Then
                    If OverallWidthCallSize.Answers.VisibleAnswerCount() > 0 Then
                        bUsingCallSizes = True
                    End If
                End If
            End If
            Return bUsingCallSizes

        End Function

        ''' <summary>
        ''' Copies one question's answer between two windows. An empty or Nothing group name
        ''' searches every group on each window with FindQuestion; a named group restricts both
        ''' lookups to that group. A missing source or target question returns False without any
        ''' change.
        ''' </summary>
        Public Shared Function CopyQuestionAnswer(ByVal FromWindow As AWindow, ByVal ToWindow As AWindow, ByVal QuestionGroupName As String, ByVal QuestionName As String) As Boolean

            Dim bCopiedSuccessfully As Boolean = False
            Dim FromQuestion As Question = Nothing
            If QuestionGroupName Is Nothing OrElse QuestionGroupName.Length = 0 Then
                FromQuestion = FromWindow.QuestionGroups.FindQuestion(QuestionName)
            Else
                Dim fromQG As QuestionGroup = FromWindow.QuestionGroups(QuestionGroupName)
                If fromQG IsNot Nothing Then
                    FromQuestion = fromQG.Questions(QuestionName)
                End If
            End If
            If FromQuestion IsNot Nothing Then
                Dim ToQuestion As Question = Nothing
                If QuestionGroupName Is Nothing OrElse QuestionGroupName.Length = 0 Then
                    ToQuestion = ToWindow.QuestionGroups.FindQuestion(QuestionName)
                Else
                    Dim toQG As QuestionGroup = ToWindow.QuestionGroups(QuestionGroupName)
                    If toQG IsNot Nothing Then
                        ToQuestion = toQG.Questions(QuestionName)
                    End If
                End If
                If ToQuestion IsNot Nothing Then
                    ' The write is chosen by the target's type, while the value is read from the
                    ' source with the matching accessor, so both questions are expected to share a
                    ' type.
                    Select Case ToQuestion.QuestionType
                        Case QuestionTypes.NumericQuestionType
                            ToQuestion.SetCurrentFloatValueAndAnsweredBy(FromQuestion.CurrentFloatValue, AnsweredBy.User)
                            bCopiedSuccessfully = True
                        Case QuestionTypes.StringQuestionType
                            ToQuestion.SetCurrentStringValueAndAnsweredBy(FromQuestion.CurrentStringValue, AnsweredBy.User)
                            bCopiedSuccessfully = True
                        Case QuestionTypes.ListQuestionType, QuestionTypes.BooleanQuestionType
                            ' A list or boolean source with no current answer is skipped and the
                            ' result stays False. For example, an unanswered source leaves the
                            ' target's existing answer in place.
                            If FromQuestion.CurrentAnswer IsNot Nothing Then
                                bCopiedSuccessfully = True
                                'Flaot value is covered in CurrentAnswer
                                ToQuestion.SetCurrentAnswerByAnswerNameAndAnsweredBy(FromQuestion.CurrentAnswer.BackendName, AnsweredBy.User)
                            End If
                    End Select
                End If
            End If
            Return bCopiedSuccessfully

        End Function

        ''' <summary>
        ''' Copies answers question by question for every group that exists on both windows, pairing
        ''' groups and questions by backend name. Anything absent from the target is skipped
        ''' silently. lExceptions must be a list, though it may be empty, because Contains is called
        ''' on it for every source question.
        ''' </summary>
        Public Shared Sub CopyQuestionAnswers(ByVal CopyFrom As AWindow, ByVal CopyTo As AWindow, ByVal lExceptions As List(Of String))

            Dim fromQuestionGroup As QuestionGroup
            Dim toQuestionGroup As QuestionGroup
            Dim FromQuestion As Question
            Dim ToQuestion As Question

            For Each fromQuestionGroup In CopyFrom.QuestionGroups
                toQuestionGroup = CopyTo.QuestionGroups(fromQuestionGroup.BackendName)
                If toQuestionGroup IsNot Nothing Then
                    For Each FromQuestion In fromQuestionGroup.Questions
                        ' Exclusions are matched against the question's backend name only, so the
                        ' same name is excluded in every group.
                        If Not lExceptions.Contains(FromQuestion.BackendName) Then
                            ToQuestion = toQuestionGroup.Questions(FromQuestion.BackendName)
                            If ToQuestion IsNot Nothing Then
                                Select Case ToQuestion.QuestionType
                                    Case QuestionTypes.NumericQuestionType
                                        ToQuestion.SetCurrentFloatValueAndAnsweredBy(FromQuestion.CurrentFloatValue, AnsweredBy.User)
                                    Case QuestionTypes.StringQuestionType
                                        ToQuestion.SetCurrentStringValueAndAnsweredBy(FromQuestion.CurrentStringValue, AnsweredBy.User)
                                    Case QuestionTypes.ListQuestionType, QuestionTypes.BooleanQuestionType
                                        ' Unanswered list and boolean sources leave the target as
                                        ' it was, in the same way as in CopyQuestionAnswer. Unlike
                                        ' that method, this one reports nothing back to the
                                        ' caller.
                                        If FromQuestion.CurrentAnswer IsNot Nothing Then
                                            'Flaot value is covered in CurrentAnswer
                                            ToQuestion.SetCurrentAnswerByAnswerNameAndAnsweredBy(FromQuestion.CurrentAnswer.BackendName, AnsweredBy.User)
                                        End If
                                End Select
                            End If
                        End If
                    Next
                End If
            Next

        End Sub

        ''' <summary>
        ''' Copies the applied-image flag, image and path from one window to the other.
        ''' </summary>
        Public Shared Sub CopyAppliedImageValues(ByVal CopyFrom As AWindow, ByVal CopyTo As AWindow)

            CopyTo.ApplyImageQuestionVisible = CopyFrom.ApplyImageQuestionVisible

            If CopyFrom.AppliedImage IsNot Nothing Then
                ' The image is cloned so that each window holds its own Image instance, and
                ' disposing one window's image does not invalidate the other's.
                CopyTo.AppliedImage = CType(CopyFrom.AppliedImage.Clone(), System.Drawing.Image)
            End If
            CopyTo.AppliedImagePath = CopyFrom.AppliedImagePath

        End Sub

        '-------------------------------------
        'Start of Object Exists functions
        '-------------------------------------
        Public Shared Function AnswerExists(ByVal SourceAnswer As Answer) As Boolean
            ' Base null check that every other AnswerExists overload ends in.
            If Not (IsNothing(SourceAnswer)) Then
                Return True
            End If
            Return (False)
        End Function

        Public Shared Function AnswerExists(ByVal SourceQuestion As Question, ByVal AnswerName As String) As Boolean
            ' Looks the answer up through the question's answer-list indexer by name, then reuses
            ' the null check above. SourceQuestion itself must not be Nothing.
            Return (AnswerExists(SourceQuestion.Answers(AnswerName)))
        End Function

        Public Shared Function AnswerExists(ByVal SourceDimension As Dimension, ByVal AnswerName As String) As Boolean
            Return (AnswerExists(SourceDimension.Answers(AnswerName)))
        End Function

        ''' <summary>
        ''' Matches by exact Single equality and includes hidden answers, unlike the
        ''' visibility-aware lookups further down.
        ''' </summary>
        Public Shared Function AnswerExists(ByVal SourceDimension As Dimension, ByVal AnswerValue As Single) As Boolean
            For Each oAnswer As Answer In SourceDimension.Answers
                If oAnswer.FloatValue = AnswerValue Then Return True
            Next
            Return False
        End Function

        Public Shared Function QuestionExists(ByVal SourceQuestion As Question) As Boolean
            ' Base null check for questions. The container overloads below test the indexer result
            ' directly instead of calling it.
            If Not (IsNothing(SourceQuestion)) Then
                Return True
            End If
            Return (False)
        End Function

        Public Shared Function QuestionExists(ByVal SourceQuestionGroup As QuestionGroup, ByVal QuestionName As String) As Boolean

            ' SourceQuestionGroup must not be Nothing, because its Questions indexer is read with
            ' no guard.
            If Not (IsNothing(SourceQuestionGroup.Questions(QuestionName))) Then
                Return True
            Else
                Return (False)
            End If

        End Function

        Public Shared Function QuestionExists(ByVal SourceWindow As AWindow, ByVal QuestionGroupName As String, ByVal QuestionName As String) As Boolean

            ' The group is looked up once for the guard and again for the delegated call. Both
            ' lookups must return the same group for the result to be consistent.
            If IsNothing(SourceWindow.QuestionGroups(QuestionGroupName)) Then Return (False)

            Return (QuestionExists(SourceWindow.QuestionGroups(QuestionGroupName), QuestionName))

        End Function

        ''' <summary>
        ''' Same two-step check as the window overload, applied to a wrapping's question groups.
        ''' </summary>
        Public Shared Function QuestionExists(ByVal SourceWrapping As VSAWrapping, ByVal QuestionGroupName As String, ByVal QuestionName As String) As Boolean

            If IsNothing(SourceWrapping.QuestionGroups(QuestionGroupName)) Then Return (False)

            Return (QuestionExists(SourceWrapping.QuestionGroups(QuestionGroupName), QuestionName))

        End Function

        ''' <summary>
        ''' Grille apps hold their questions directly rather than in groups, so a single name lookup
        ''' is enough.
        ''' </summary>
        Public Shared Function QuestionExists(ByVal SourceGrilleApp As AGrilleApp, ByVal QuestionName As String) As Boolean

            If Not (IsNothing(SourceGrilleApp.Questions(QuestionName))) Then
                Return True
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' Same direct lookup as the grille-app overload, applied to a grille pattern's question
        ''' list.
        ''' </summary>
        Public Shared Function QuestionExists(ByVal SourceGrillePattern As AGrillePattern, ByVal QuestionName As String) As Boolean

            If Not (IsNothing(SourceGrillePattern.Questions(QuestionName))) Then
                Return True
            Else
                Return False
            End If

        End Function

        ''' <summary>
        ''' Base null check that the window overload below ends in.
        ''' </summary>
        Public Shared Function QuestionGroupExists(ByVal SourceQuestionGroup As QuestionGroup) As Boolean

            If Not (IsNothing(SourceQuestionGroup)) Then
                Return (True)
            Else
                Return (False)
            End If

        End Function

        Public Shared Function QuestionGroupExists(ByVal SourceWindow As AWindow, ByVal QuestionGroupName As String) As Boolean

            ' Passes the indexer result straight to the null check. SourceWindow must not be
            ' Nothing.
            Return (QuestionGroupExists(SourceWindow.QuestionGroups(QuestionGroupName)))

        End Function

        ''' <summary>
        ''' Base null check for dimensions, shared by the window, windowset and window-group
        ''' overloads.
        ''' </summary>
        Public Shared Function DimensionExists(ByVal SourceDimension As Dimension) As Boolean

            If Not (IsNothing(SourceDimension)) Then
                Return (True)
            Else
                Return (False)
            End If

        End Function

        Public Shared Function DimensionExists(ByVal SourceWindow As AWindow, ByVal DimensionName As String) As Boolean

            ' Each container overload only differs in where Dimensions is read from. The container
            ' argument itself must not be Nothing.
            If (DimensionExists(SourceWindow.Dimensions(DimensionName))) Then
                Return (True)
            Else
                Return (False)
            End If

        End Function

        Public Shared Function DimensionExists(ByVal SourceWindowset As AWindowset, ByVal DimensionName As String) As Boolean

            ' Same null check as the window overload, applied to the windowset's own dimensions
            ' rather than any window's.
            If (DimensionExists(SourceWindowset.Dimensions(DimensionName))) Then
                Return (True)
            Else
                Return (False)
            End If

        End Function

        Public Shared Function DimensionExists(ByVal SourceWindowGroup As AWindowGroup, ByVal DimensionName As String) As Boolean

            ' Same null check again, applied to the window group's dimensions.
            If (DimensionExists(SourceWindowGroup.Dimensions(DimensionName))) Then
                Return (True)
            Else
                Return (False)
            End If

        End Function

        '------------------------------------
        'End of Object Exists functions
        '------------------------------------

        '-------------------------------------
        'Start of Visibility functions
        '-------------------------------------
        Public Shared Function IsQuestionVisible(ByVal SourceQuestion As Question, ByVal IncludeCommonVisibility As Boolean) As Boolean

            ' When common visibility is included, a question whose common logic value is
            ' ValueForced counts as visible even if its own Visible flag is False. For example, a
            ' hidden question with ValueForced gives True with the flag set and False without it.
            Dim IsVisible As Boolean = False

            If (IncludeCommonVisibility) Then
                If ((SourceQuestion.CommonLogicValue = CommonLogicValues.ValueForced) Or (SourceQuestion.Visible)) Then
                    IsVisible = True
                End If
            Else
                IsVisible = SourceQuestion.Visible
            End If

            Return (IsVisible)

        End Function

        Public Shared Function IsQuestionVisible(ByVal SourceQuestionGroup As QuestionGroup, ByVal QuestionName As String, ByVal IncludeCommonVisibility As Boolean) As Boolean

            ' A missing question logs a warning naming both the question and its group, then
            ' reports not visible. Callers therefore cannot tell "hidden" from "absent" by the
            ' return value alone.
            If (QuestionExists(SourceQuestionGroup, QuestionName)) Then
                Return (IsQuestionVisible(SourceQuestionGroup.Questions(QuestionName), IncludeCommonVisibility))
            Else
                StatusLogging.WriteSimpleLogMessage("<IsQuestionVisible> Question """ & QuestionName & """ does not exist in """ & SourceQuestionGroup.Name & """", "", StatusErrorLevels.Warning)
                Return False
            End If

        End Function

        Public Shared Function IsQuestionVisible(ByVal SourceWindow As AWindow, ByVal QuestionGroupName As String, ByVal QuestionName As String, ByVal IncludeCommonVisibility As Boolean) As Boolean

            ' Checks the group before delegating, so a missing group is logged at this level and
            ' the question-level warning is never reached.
            If (QuestionGroupExists(SourceWindow, QuestionGroupName)) Then
                Return (IsQuestionVisible(SourceWindow.QuestionGroups(QuestionGroupName), QuestionName, IncludeCommonVisibility))
            Else
                StatusLogging.WriteSimpleLogMessage("<IsQuestionVisible> Question Group """ & QuestionGroupName & """ does not exist in window.", "", StatusErrorLevels.Warning)
                Return (False)
            End If

        End Function

        ''' <summary>
        ''' Uses the same rule as the question overload: with common visibility included,
        ''' ValueForced makes the dimension count as visible regardless of its Visible flag.
        ''' </summary>
        Public Shared Function IsDimensionVisible(ByVal SourceDimension As Dimension, ByVal IncludeCommonVisibility As Boolean) As Boolean

            Dim IsVisible As Boolean = False

            If (IncludeCommonVisibility) Then
                If ((SourceDimension.CommonLogicValue = CommonLogicValues.ValueForced) Or (SourceDimension.Visible)) Then
                    IsVisible = True
                End If
            Else
                IsVisible = SourceDimension.Visible
            End If

            Return (IsVisible)

        End Function

        Public Shared Function IsDimensionVisible(ByVal SourceWindow As AWindow, ByVal DimensionName As String, ByVal IncludeCommonVisibility As Boolean) As Boolean

            ' A missing dimension is logged as a warning and treated as not visible.
            If (DimensionExists(SourceWindow, DimensionName)) Then
                Return (IsDimensionVisible(SourceWindow.Dimensions(DimensionName), IncludeCommonVisibility))
            Else
                StatusLogging.WriteSimpleLogMessage("<IsDimensionVisible> Dimension """ & DimensionName & """ does not exist in window.", "", StatusErrorLevels.Warning)
                Return (False)
            End If

        End Function

        '------------------------------------
        'End of Visibility functions
        '------------------------------------

        '------------------------------------
        'Start of Get Visible Answer Functions
        '------------------------------------
        Public Shared Function GetFirstVisibleAnswer(ByVal SourceAnswerList As AnswerList, ByVal AnswerName As String, ByVal NameType As NameTypes) As Answer

            ' Scans in list order and skips hidden answers even when their name matches. For
            ' example, if a hidden "A" comes before a visible "A", the visible one is returned. A
            ' NameType other than the two handled values never matches, so the result is Nothing.
            For Each oAnswer As Answer In SourceAnswerList
                If (oAnswer.Visible) Then
                    Select Case NameType
                        Case NameTypes.BackendName
                            If (oAnswer.BackendName = AnswerName) Then
                                Return oAnswer
                            End If
                        Case NameTypes.DisplayName
                            If (oAnswer.DisplayName = AnswerName) Then
                                Return oAnswer
                            End If
                    End Select
                End If
            Next

            Return Nothing

        End Function

        Public Shared Function GetFirstVisibleAnswer(ByVal SourceDimension As Dimension, ByVal AnswerName As String, ByVal NameType As NameTypes) As Answer
            ' Convenience overload over the dimension's answer list. SourceDimension must not be
            ' Nothing.
            Return (GetFirstVisibleAnswer(SourceDimension.Answers, AnswerName, NameType))
        End Function

        Public Shared Function GetFirstVisibleAnswer(ByVal SourceWindow As AWindow, ByVal DimensionName As String, ByVal AnswerName As String, ByVal NameType As NameTypes) As Answer
            ' Unlike the visibility and name helpers, a missing dimension here returns Nothing
            ' without logging.
            If (DimensionExists(SourceWindow, DimensionName)) Then
                Return (GetFirstVisibleAnswer(SourceWindow.Dimensions(DimensionName), AnswerName, NameType))
            Else
                Return Nothing
            End If
        End Function

        '------------------------------------
        'End of Get Visible Answer Functions
        '------------------------------------

        '------------------------------------
        'Start of Get Answer Functions
        '------------------------------------
        Public Shared Function GetAnswer(ByVal SourceAnswerList As AnswerList, ByVal AnswerName As String, ByVal NameType As NameTypes) As Answer

            ' Same scan as GetFirstVisibleAnswer but hidden answers are included, so the first
            ' name match in list order is returned whatever its visibility.
            For Each oAnswer As Answer In SourceAnswerList
                Select Case NameType
                    Case NameTypes.BackendName
                        If (oAnswer.BackendName = AnswerName) Then
                            Return oAnswer
                        End If
                    Case NameTypes.DisplayName
                        If (oAnswer.DisplayName = AnswerName) Then
                            Return oAnswer
                        End If
                End Select
            Next

            Return Nothing

        End Function

        Public Shared Function GetAnswer(ByVal SourceDimension As Dimension, ByVal AnswerName As String, ByVal NameType As NameTypes) As Answer
            ' Convenience overload over the dimension's answer list. SourceDimension must not be
            ' Nothing.
            Return (GetAnswer(SourceDimension.Answers, AnswerName, NameType))
        End Function

        Public Shared Function GetAnswer(ByVal SourceWindow As AWindow, ByVal DimensionName As String, ByVal AnswerName As String, ByVal NameType As NameTypes) As Answer
            ' A missing dimension returns Nothing without logging, so callers must check the
            ' result.
            If (DimensionExists(SourceWindow, DimensionName)) Then
                Return (GetAnswer(SourceWindow.Dimensions(DimensionName), AnswerName, NameType))
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Returns the first answer in list order whose FloatValue equals AnswerValue exactly,
        ''' visible or not.
        ''' </summary>
        Public Shared Function GetAnswer(ByVal SourceAnswerList As AnswerList, ByVal AnswerValue As Single) As Answer
            For Each oAnswer As Answer In SourceAnswerList
                If oAnswer.FloatValue = AnswerValue Then Return oAnswer
            Next
            Return Nothing
        End Function

        Public Shared Function GetDimensionAnswer(ByVal SourceDimension As Dimension, ByVal AnswerName As String, ByVal NameType As NameTypes) As Answer
            ' Same as the dimension overload of GetAnswer, kept under a dimension-specific name.
            Return (GetAnswer(SourceDimension.Answers, AnswerName, NameType))
        End Function

        Public Shared Function GetDimensionAnswer(ByVal SourceDimension As Dimension, ByVal AnswerValue As Single) As Answer
            ' Value-based lookup on the dimension's answers, with exact Single comparison.
            Return (GetAnswer(SourceDimension.Answers, AnswerValue))
        End Function

        Public Shared Function GetDimensionAnswer(ByVal SourceWindow As AWindow, ByVal DimensionName As String, ByVal AnswerValue As Single) As Answer
            ' A missing dimension yields Nothing silently, the same as a dimension that has no
            ' answer with that value.
            If (DimensionExists(SourceWindow, DimensionName)) Then
                Return (GetDimensionAnswer(SourceWindow.Dimensions(DimensionName), AnswerValue))
            Else
                Return Nothing
            End If
        End Function

        '----------------------------------------
        'End of Get Answer functions
        '----------------------------------------

        '----------------------------------------
        'Start of Get Current Answer Name functions
        '----------------------------------------
        Public Shared Function GetCurrentAnswersName(ByVal SourceQuestion As Question, ByVal NameType As NameTypes) As String

            ' Starts empty, so both an unassigned answer and an unhandled NameType give "". Only
            ' the unassigned case is logged.
            Dim ReturnString As String = ""

            If (AnswerExists(SourceQuestion.CurrentAnswer)) Then
                Select Case NameType
                    Case NameTypes.BackendName
                        ReturnString = SourceQuestion.CurrentAnswer.BackendName
                    Case NameTypes.DisplayName
                        ReturnString = SourceQuestion.CurrentAnswer.DisplayName
                End Select
            Else
                ' Logged as a warning rather than thrown, so a blank result is a normal outcome
                ' that callers need to handle.
                StatusLogging.WriteSimpleLogMessage("<GetCurrentAnswersName> No answer currently assigned for question """ & SourceQuestion.BackendName & """", "", StatusErrorLevels.Warning)
            End If

            Return (ReturnString)

        End Function

        Public Shared Function GetCurrentAnswersName(ByVal SourceDimension As Dimension, ByVal NameType As NameTypes) As String

            ' Same pattern as the question overload: the result is "" when no current answer
            ' exists or the NameType is not handled.
            Dim ReturnString As String = ""

            If (AnswerExists(SourceDimension.CurrentAnswer)) Then
                Select Case NameType
                    Case NameTypes.BackendName
                        ReturnString = SourceDimension.CurrentAnswer.BackendName
                    Case NameTypes.DisplayName
                        ReturnString = SourceDimension.CurrentAnswer.DisplayName
                End Select
            Else
                ' The warning names the dimension's backend name, so it is logged even when the
                ' caller asked for display names.
                StatusLogging.WriteSimpleLogMessage("<GetCurrentAnswersName> No answer currently assigned for dimension """ & SourceDimension.BackendName & """", "", StatusErrorLevels.Warning)
            End If

            Return (ReturnString)

        End Function

        Public Shared Function GetCurrentAnswersName(ByVal SourceQuestionGroup As QuestionGroup, ByVal QuestionName As String, ByVal NameType As NameTypes) As String

            ' Checks the question before delegating, so a missing question and an unanswered one
            ' both produce "", each with its own warning.
            If (QuestionExists(SourceQuestionGroup, QuestionName)) Then
                Return (GetCurrentAnswersName(SourceQuestionGroup.Questions(QuestionName), NameType))
            Else
                StatusLogging.WriteSimpleLogMessage("<GetCurrentAnswersName> Question """ & QuestionName & """ does not exist in """ & SourceQuestionGroup.Name & """", "", StatusErrorLevels.Warning)
                Return ("")
            End If

        End Function

        Public Shared Function GetCurrentAnswersName(ByVal SourceWindow As AWindow, ByVal QuestionGroupName As String, ByVal QuestionName As String, ByVal NameType As NameTypes) As String

            ' Group check first. A missing group returns "" at this level with a group-level
            ' warning.
            If (QuestionGroupExists(SourceWindow, QuestionGroupName)) Then
                Return (GetCurrentAnswersName(SourceWindow.QuestionGroups(QuestionGroupName), QuestionName, NameType))
            Else
                StatusLogging.WriteSimpleLogMessage("<GetCurrentAnswersName> Question Group """ & QuestionGroupName & """ does not exist in window.", "", StatusErrorLevels.Warning)
                Return ("")
            End If

        End Function

        Public Shared Function GetCurrentAnswersName(ByVal SourceWindow As AWindow, ByVal DimensionName As String, ByVal NameType As NameTypes) As String

            ' Dimension name lookup on the window's own dimensions. A miss logs and returns "".
            If (DimensionExists(SourceWindow, DimensionName)) Then
                Return (GetCurrentAnswersName(SourceWindow.Dimensions(DimensionName), NameType))
            Else
                StatusLogging.WriteSimpleLogMessage("<GetCurrentAnswersName> Dimension """ & DimensionName & """ does not exist in window.", "", StatusErrorLevels.Warning)
                Return ("")
            End If

        End Function

        Public Shared Function GetCurrentAnswersName(ByVal SourceWindowset As AWindowset, ByVal DimensionName As String, ByVal NameType As NameTypes) As String

            ' Same as the window overload but reads the windowset's dimensions, and the warning
            ' text says windowset.
            If (DimensionExists(SourceWindowset, DimensionName)) Then
                Return (GetCurrentAnswersName(SourceWindowset.Dimensions(DimensionName), NameType))
            Else
                StatusLogging.WriteSimpleLogMessage("<GetCurrentAnswersName> Dimension """ & DimensionName & """ does not exist in windowset.", "", StatusErrorLevels.Warning)
                Return ("")
            End If

        End Function

        Public Shared Function GetCurrentAnswersName(ByVal SourceWindowGroup As AWindowGroup, ByVal DimensionName As String, ByVal NameType As NameTypes) As String

            ' Same as the window overload but reads the window group's dimensions.
            If (DimensionExists(SourceWindowGroup, DimensionName)) Then
                Return (GetCurrentAnswersName(SourceWindowGroup.Dimensions(DimensionName), NameType))
            Else
                StatusLogging.WriteSimpleLogMessage("<GetCurrentAnswersName> Dimension """ & DimensionName & """ does not exist in window group.", "", StatusErrorLevels.Warning)
                Return ("")
            End If

        End Function

        '----------------------------------------
        'End of Get Current Answer Name functions
        '----------------------------------------

        '----------------------------------------
        'Start of Get Answer Value functions
        '----------------------------------------
        Public Shared Function GetAnswerFloatValue(ByVal SourceAnswer As Answer) As Single

            ' -1 stands for a missing answer. A caller cannot tell that result from a real answer
            ' whose FloatValue is -1.
            If Not (IsNothing(SourceAnswer)) Then
                Return (SourceAnswer.FloatValue)
            Else
                Return (-1)
            End If

        End Function

        Public Shared Function GetAnswerFloatValue(ByVal SourceAnswerList As AnswerList, ByVal AnswerName As String) As Single

            ' Uses the answer list's name indexer. Its result, possibly Nothing, is passed to the
            ' null-safe overload above.
            Return (GetAnswerFloatValue(SourceAnswerList(AnswerName)))

        End Function

        Public Shared Function GetAnswerFloatValue(ByVal SourceDimension As Dimension, ByVal AnswerName As String) As Single

            ' Reads the dimension's answers. SourceDimension must not be Nothing.
            Return (GetAnswerFloatValue(SourceDimension.Answers, AnswerName))

        End Function

        Public Shared Function GetAnswerFloatValue(ByVal SourceQuestion As Question, ByVal AnswerName As String) As Single

            ' Reads the question's answers. SourceQuestion must not be Nothing.
            Return (GetAnswerFloatValue(SourceQuestion.Answers, AnswerName))

        End Function

        Public Shared Function GetAnswerFloatValue(ByVal SourceQuestionGroup As QuestionGroup, ByVal QuestionName As String, ByVal AnswerName As String) As Single

            ' A missing question gives -1 directly, without a log message, in the same way as a
            ' missing answer.
            If (QuestionExists(SourceQuestionGroup, QuestionName)) Then
                Return (GetAnswerFloatValue(SourceQuestionGroup.Questions(QuestionName), AnswerName))
            Else
                Return (-1)
            End If

        End Function

        Public Shared Function GetAnswerFloatValue(ByVal SourceWindow As AWindow, ByVal DimensionName As String, ByVal AnswerName As String) As Single

            ' A missing dimension also gives -1. This -1 is independent of the dimension's current
            ' answer: it is the value of the named answer.
            If (DimensionExists(SourceWindow, DimensionName)) Then
                Return (GetAnswerFloatValue(SourceWindow.Dimensions(DimensionName), AnswerName))
            Else
                Return (-1)
            End If

        End Function

        Public Shared Function GetAnswerFloatValue(ByVal SourceWindow As AWindow, ByVal QuestionGroupName As String, ByVal QuestionName As String, ByVal AnswerName As String) As Single

            ' Group, then question, then answer are each resolved in turn. A miss at any level
            ' collapses to -1 with no warning.
            If (QuestionGroupExists(SourceWindow, QuestionGroupName)) Then
                Return (GetAnswerFloatValue(SourceWindow.QuestionGroups(QuestionGroupName), QuestionName, AnswerName))
            Else
                Return (-1)
            End If

        End Function

        '----------------------------------------
        'End of Get Answer Value functions
        '----------------------------------------

#Region "Validation Routines"

        ''' <summary>
        ''' Validates Quesiton
        ''' </summary>
        ''' <param name="sourceWindow">Required.  A reference to the window containing the sourceQuestion</param>
        ''' <param name="sourceQuestion">Required.  A reference to the Question to be validated</param>
        ''' <returns>Boolean indicating whether all final answers are valid after the command executes.</returns>
        ''' <remarks>The Window must be registered with QA script engine for this function to work correctly.</remarks>
        <Obsolete("Use ValidateCurrentAnswerShared(ByVal qa As ICommonQAndA2)")> _
        Public Shared Function ValidateQuestion(ByVal sourceWindow As AWindow, ByVal sourceQuestion As Question) As Boolean

            ' Passes only the question and the window's nomenclature-brand flag on. The window
            ' serves only as the source of that flag.
            Return ValidateCurrentAnswerShared(sourceQuestion, sourceWindow.DataAccess.IsNomenclatureBrand)

        End Function


        ''' <summary>
        ''' Validates Quesiton
        ''' </summary>
        ''' <param name="sourceWindowset">Required.  A reference to the windowset containing the sourceQuesiton.</param>
        ''' <param name="sourceQuestion">Required.  A reference to the Question to be validated</param>
        ''' <returns>Boolean indicating whether all final answers are valid after the command executes.</returns>
        ''' <remarks>The Windowset must be registered with QA script engine for this function to work correctly.  The Windowset 
        ''' Overload is used when a Question is not contained by any specific window.</remarks> 
        <Obsolete("Use ValidateCurrentAnswerShared(ByVal qa As ICommonQAndA2)")> _
        Public Shared Function ValidateQuestion(ByVal sourceWindowset As AWindowset, ByVal sourceQuestion As Question) As Boolean

            ' Same delegation as the window overload, with the brand flag read from the
            ' windowset's data access.
            Return ValidateCurrentAnswerShared(sourceQuestion, sourceWindowset.DataAccess.IsNomenclatureBrand)

        End Function

        ''' <summary>
        ''' Validates all visible Questions contained by a QuestionList
        ''' </summary>
        ''' <param name="sourceWindow">Required.  A reference to the window containing the QuestionGroup</param>
        ''' <param name="questionList">Required.  A reference to the QuestionList containing the questions to be validated</param>
        ''' <returns>Boolean indicating whether all final answers are valid after the command executes.</returns>
        ''' <remarks>The Window must be registered with QA script engine for this function to work correctly.</remarks>
        <Obsolete("This overload does not support the QA script history feature. Use ValidateAllQuestions(ByVal sourceWindow As WeltaRia.AWindow) or ValidateAllQuestions(ByVal sourceWindow As WeltaRia.AWindow, ByVal questionGroupList As WeltaRia.QuestionGroupList)", False)> _
        Public Shared Function ValidateAllQuestions(ByVal sourceWindow As AWindow, ByVal questionList As QuestionList) As Boolean

            Dim ValidateCommandSuccessful As Boolean = False
            ' The brand flag is read once before the loop and reused for every question.
            Dim isNomenclatureBrand As Boolean = sourceWindow.DataAccess.IsNomenclatureBrand
            ' OfType skips any list entries that are not Question instances, and hidden questions
            ' are never validated. The query runs lazily when the loop below enumerates it.
            Dim questions = From q In questionList.OfType(Of Question)() Where q.Visible Select q

            For Each sq As Question In questions

                ' Each visible question is validated in list order with the same brand flag.
                Dim isAnswerValid As Boolean = ValidateCurrentAnswerShared(sq, isNomenclatureBrand)
                ValidateCommandSuccessful = ValidateCommandSuccessful OrElse isAnswerValid

            Next
            Return ValidateCommandSuccessful

        End Function

#End Region

    End Class
End Class
