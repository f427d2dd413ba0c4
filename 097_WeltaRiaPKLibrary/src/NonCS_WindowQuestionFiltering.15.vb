' Filters tables of answer combinations and supplies hooks and helper types for window, wrapping
' and grille-app question logic, in a partial class built on VSAPKLibrary. BuildAnswerStructure
' turns per-question column lists into rows. The FilterCombinationQuestions overloads then drop
' rows whose value in one column is not an acceptable answer, hiding the question's answers and
' re-showing those the rows use. GetStepsForConfigurationRules passes every window of a group to
' the overridable GetStepsForWindow, with one shared results object. The remaining nested classes
' are parameter wrappers for custom code, a window comparer by performance ratings, and a comparer
' that orders question columns by source and then order.
Imports WeltaRia
Imports ZALDETIA.CommonLibrary

Partial Public Class NonCS_WindowQuestionFiltering
    Inherits WeltaRia.VSAPKLibrary

    ''' <summary>
    ''' This should no longer be used. Performance enhancements to QuestionCombinationFiltering don't use this function.
    ''' </summary>
    ''' <param name="lsAnswers"></param>
    ''' <param name="oQuestion"></param>
    ''' <param name="iColIndex"></param>
    ''' <remarks></remarks>
    <Obsolete("This should no longer be used. Performance enhancements to QuestionCombinationFiltering don't use this function.")>
    Public Sub FilterCombinationQuestions(ByRef lsAnswers As List(Of List(Of String)), ByRef oQuestion As WeltaRia.Question, ByVal iColIndex As Integer)
        'This code will remove invalid combinations from the datasource
        'Test the combinations of the Answer Key Question first (GetValidQuestionValues and BuildAnswerStructure) By Column Index

        Dim lsRemove As New List(Of List(Of String))
        ' Null or empty input leaves both the rows and the question untouched; the answers are not
        ' even hidden in that case. Otherwise lsAnswers is edited in place, which is why it is
        ' passed ByRef, although the list object itself is never replaced.
        If Not lsAnswers Is Nothing AndAlso lsAnswers.Count > 0 AndAlso Not oQuestion Is Nothing Then
            Dim oAnswer As Answer
            Dim bFound As Boolean
            ' Every answer except the blank one starts hidden, and the loop below makes each
            ' answer visible again when at least one row holds its backend name in column
            ' iColIndex. Answers that no row uses stay hidden.
            oQuestion.Answers.HideAllAnswersExceptBlank()
            'We are going to assume that all answers are invalid in the key question.
            For Each lsRow As List(Of String) In lsAnswers
                '99.9% of the answers will be setting this to false
                bFound = False
                ' Each row's cell in iColIndex is compared against each answer's BackendName, so
                ' iColIndex must be a valid index into every row. A row whose cell matches no
                ' answer is queued for removal after this loop.
                For Each oAnswer In oQuestion.Answers
                    If lsRow(iColIndex) = oAnswer.BackendName Then
                        'The answer is valid.  Fire the logic as normal.
                        bFound = True
                        ' The answer is shown even when its row is then removed below, because the
                        ' row being dropped does not make the answer itself invalid.
                        oQuestion.Answers.SetVisible(True, oAnswer.BackendName)
                        ' A matching row is kept only while the question is unanswered or already
                        ' holds this answer. Example: with current answer "A" and rows holding "A"
                        ' and "B", both A and B become visible, the "A" row is kept and the "B"
                        ' row is queued for removal.
                        If oQuestion.IsNotAnswered(True) OrElse oQuestion.CurrentAnswerBackendName = oAnswer.BackendName Then
                            'If the answer is invalid or if the answer is already the correct answer, we don't have to do anything
                            'and don't have to remove the bad combination
                            Exit For
                        End If
                        '##FromHere we are removing Bad columns
                        'Bad combination found - remove offending answers from Answer Structure and fire AnswerValueChange
                        lsRemove.Add(lsRow)
                        ' Stops at the first matching answer, so each row is queued at most once
                        ' by this branch. The bFound check below cannot queue it again, since
                        ' bFound is True.
                        Exit For
                    End If
                Next
                '##FromHere - in this block, we are setting and remove bad rows accordingly
                If bFound = False Then
                    'Remove from the AnswerStructure
                    lsRemove.Add(lsRow)
                End If
            Next
            ' Removal happens in a second pass because changing lsAnswers inside the For Each
            ' above would make the enumerator throw. List.Remove on List(Of String) items matches
            ' by reference, so the exact queued row instances are the ones removed.
            For Each lsRow As List(Of String) In lsRemove
                lsAnswers.Remove(lsRow)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Separate, private overload. Allows us to handle the filtering using a double ended list instead of copies of the answer key
    ''' and then removing the offenders.
    ''' </summary>
    ''' <param name="validRows"></param>
    ''' <param name="filterQuestion"></param>
    ''' <param name="colIndex"></param>
    ''' <remarks></remarks>
    Private Sub FilterCombinationQuestions(ByVal validRows As LinkedList(Of String()), ByVal filterQuestion As WeltaRia.Question, ByVal colIndex As Integer)
        ' Same filtering on a linked list of string arrays. Rejected nodes are unlinked in place
        ' in a single forward walk, so nothing is copied and there is no second removal pass.
        If Not validRows Is Nothing AndAlso validRows.Count > 0 AndAlso Not filterQuestion Is Nothing Then
            Dim node As LinkedListNode(Of String()) = validRows.First
            Dim nestedNode As LinkedListNode(Of String())
            Dim currentAnswer As String = Nothing
            Dim validAnswers As New HashSet(Of String)
            Dim alreadyProcessedAnswers As New HashSet(Of String)

            'Always expose the unanswered/locked options as "received" responses from the function.
            Dim unAnswered As Answer = SharedLibrary.QnAHelpers.GetUnansweredAnswer(filterQuestion)
            ' Hidden before the visible set is rebuilt from the rows below, so only values that
            ' actually appear in the column end up shown.
            filterQuestion.Answers.HideAllAnswersExceptBlank()
            ' When the question has no unanswered answer, the set is still empty here, so the Add
            ' below always succeeds and the set ends up holding only the current answer.
            If (Not unAnswered Is Nothing) Then
                validAnswers.Add(unAnswered.BackendName)
            End If

            'Add the current answer to the hashset. If we succeed, we don't need to bother going through the valid answers since
            'the currently saved value is used for filters on the same question. If the answer is different, their filter will
            'immediately trigger and push the value back into the circle.
            'Otherwise, we have to create the list of results ourselves.
            If Not validAnswers.Add(filterQuestion.CurrentAnswerBackendName) Then
                ' Reached only when the current backend name equals the unanswered answer's name,
                ' meaning the question is effectively unanswered; every answer then becomes
                ' acceptable. Example: with answers A, B and C, the set is {unanswered, A} when A
                ' is current, but {unanswered, A, B, C} when nothing is chosen.
                For Each answer As Answer In filterQuestion.Answers
                    validAnswers.Add(answer.BackendName)
                Next
            End If


            'The node variable has to always be set to the next value to avoid weirdness in the loop.
            While Not node Is Nothing
                ' nestedNode marks the node to delete. It is cleared below when the row is
                ' acceptable, so a non-Nothing value after the check means the node must be
                ' removed.
                nestedNode = node
                ' Each row array must have more than colIndex elements.
                currentAnswer = node.Value(colIndex)

                'Show answers in real time while we remove their rows
                If alreadyProcessedAnswers.Add(currentAnswer) Then
                    filterQuestion.Answers.SetVisible(True, currentAnswer)
                End If

                ' An acceptable value keeps the row by clearing the deletion marker.
                If validAnswers.Contains(currentAnswer) Then
                    nestedNode = Nothing
                End If
                ' The walk advances before removing, because LinkedList.Remove detaches the node
                ' and its Next then returns Nothing, which would end the loop early.
                node = node.Next

                ' Unlinking a known node is constant time, so the whole filter is one linear pass
                ' over the rows.
                If Not nestedNode Is Nothing Then validRows.Remove(nestedNode)
            End While
        End If
    End Sub
    ''' <summary>
    ''' Transposes columns into rows: each pair's value list is one question's column, and row i
    ''' collects item i from every column in oQAList order. Example: columns [W, B] and [N, Y]
    ''' produce rows [W, N] and [B, Y].
    ''' </summary>
    Public Sub BuildAnswerStructure(ByVal oQAList As List(Of KeyValuePair(Of CombinationQuestionInfo, List(Of String))), ByRef lsAnswers As List(Of List(Of String)))
        'Populate the AnswerStructure
        If Not oQAList Is Nothing AndAlso Not lsAnswers Is Nothing Then
            ' New rows are appended after whatever lsAnswers already holds; the list is never
            ' cleared here.
            Dim lsAnswer As List(Of String)
            Dim kvp As KeyValuePair(Of CombinationQuestionInfo, List(Of String))
            ' The row count comes from the first column only. oQAList must therefore hold at least
            ' one pair, and every other column needs at least as many items, or the indexing below
            ' throws.
            For iColIndex As Integer = 0 To oQAList(0).Value.Count - 1
                'loop through each column
                lsAnswer = New List(Of String)
                ' Column order in each row follows oQAList order, so a column index used later in
                ' filtering refers to the position in this list.
                For Each kvp In oQAList
                    'Get the value for each column index
                    lsAnswer.Add(kvp.Value(iColIndex))
                Next
                'Add the completed row
                lsAnswers.Add(lsAnswer)
            Next
        End If
    End Sub

#Region "Age 1"
    ''' <summary>
    ''' Each of these five display-property override hooks only writes its own name as a log marker.
    ''' Derived classes override them to change how the answers of that element type are displayed.
    ''' </summary>
    Public Overridable Sub OverrideAnswerDisplayPropertiesTreeNodeAnswer(ByVal param As OverrideAnswerDisplayPropertiesTreeNodeAnswerParam)
        StatusLogging.WriteSimpleLogMessage("<OverrideAnswerDisplayPropertiesTreeNodeAnswer>")
    End Sub
    Public Overridable Sub OverrideAnswerDisplayPropertiesWindowAnswer(ByVal param As OverrideAnswerDisplayPropertiesWindowAnswerParam)
        StatusLogging.WriteSimpleLogMessage("<OverrideAnswerDisplayPropertiesWindowAnswer>")
    End Sub
    Public Overridable Sub OverrideAnswerDisplayPropertiesWrappingAnswer(ByVal param As OverrideAnswerDisplayPropertiesWrappingAnswerParam)
        StatusLogging.WriteSimpleLogMessage("<OverrideAnswerDisplayPropertiesWrappingAnswer>")
    End Sub
    Public Overridable Sub OverrideAnswerDisplayPropertiesGrilleAppPattern(ByVal param As OverrideAnswerDisplayPropertiesGrilleAppPatternParam)
        StatusLogging.WriteSimpleLogMessage("<OverrideAnswerDisplayPropertiesGrilleAppPattern>")
    End Sub
    Public Overridable Sub OverrideAnswerDisplayPropertiesGrilleAppAnswer(ByVal param As OverrideAnswerDisplayPropertiesGrilleAppAnswerParam)
        StatusLogging.WriteSimpleLogMessage("<OverrideAnswerDisplayPropertiesGrilleAppAnswer>")
    End Sub

    ''' <summary>
    ''' Locks the question named "Mull Angle Type" on the given mull. A Nothing mull, or a lookup
    ''' that yields no question, leaves everything unchanged.
    ''' </summary>
    Private Sub LockMullAngleType(ByVal SourceMull As Mull)
        ' added on 8/8/2016 as a bug fix for TFS 4280
        If SourceMull IsNot Nothing Then
            ' The question is looked up by its exact display name through the mull's Questions
            ' indexer.
            Dim mullAngleType As ExtensibleMullQuestion = SourceMull.Questions("Mull Angle Type")
            If mullAngleType IsNot Nothing Then
                mullAngleType.Locked = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs GetStepsForWindow once per window across all window sets of the group, and every call
    ''' receives the same results object to add to. A missing group or set list, a Nothing set, or a
    ''' set with no window list is skipped, and the results are still returned.
    ''' </summary>
    Public Overridable Function GetStepsForConfigurationRules(ByVal Params As GetStepsForConfigurationParams) As GetStepsForConfigurationResults
        ' One results instance is created up front and shared by every per-window call below, so
        ' their effects accumulate in it.
        Dim results As New GetStepsForConfigurationResults(Nothing)
        If Not Params.WindowGroup Is Nothing AndAlso Not Params.WindowGroup.WindowSets Is Nothing Then
            For Each set1 As AWindowset In Params.WindowGroup.WindowSets
                If Not set1 Is Nothing AndAlso Not set1.Windows Is Nothing Then
                    For Each window As AWindow In set1.Windows
                        GetStepsForWindow(Params, results, window)
                    Next
                End If
            Next

        End If
        ' Returned unchanged when the group had no windows to visit.
        Return results
    End Function
    ''' <summary>
    ''' Does nothing by default. Overrides receive each window together with the shared results
    ''' object from GetStepsForConfigurationRules.
    ''' </summary>
    Public Overridable Sub GetStepsForWindow(ByVal Params As GetStepsForConfigurationParams, ByVal Results As GetStepsForConfigurationResults, ByVal SourceWindow As AWindow)
        ' Put custom code here that will override ExcludeSteps at configuration time
        ' You should not place any logic here.  This step should only be used for
        ' marking a step as excluded, not for any other purposes.
    End Sub

    ''' <summary>
    ''' Like every nested *Param class below, this is an immutable holder: the constructor stores
    ''' one source object and a read-only property returns it. The condition and action variants for
    ''' each element type have identical shapes but are distinct types.
    ''' </summary>
    Protected Class CustomWindowQuestionFilterConditionParam
        Private m_Window As AWindow
        Public Sub New(ByVal SourceWindow As AWindow)
            m_Window = SourceWindow
        End Sub
        Public ReadOnly Property Window() As AWindow
            Get
                Return m_Window
            End Get
        End Property
    End Class
    Protected Class CustomWindowQuestionFilterActionParam
        Private m_Window As AWindow
        Public Sub New(ByVal SourceWindow As AWindow)
            m_Window = SourceWindow
        End Sub
        Public ReadOnly Property Window() As AWindow
            Get
                Return m_Window
            End Get
        End Property
    End Class
    Protected Class CustomGrilleFilterConditionParam
        Private m_Window As AWindow
        Public Sub New(ByVal SourceWindow As AWindow)
            m_Window = SourceWindow
        End Sub
        Public ReadOnly Property Window() As AWindow
            Get
                Return m_Window
            End Get
        End Property
    End Class
    Protected Class CustomGrilleFilterActionParam
        Private m_Window As AWindow
        Public Sub New(ByVal SourceWindow As AWindow)
            m_Window = SourceWindow
        End Sub
        Public ReadOnly Property Window() As AWindow
            Get
                Return m_Window
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Wrapping-based counterpart of the window holders; it stores the MIREVELWrapping reference as
    ''' given.
    ''' </summary>
    Protected Class CustomWrappingQuestionFilterConditionParam
        Private m_Wrapping As MIREVELWrapping
        Public Sub New(ByVal SourceWrapping As MIREVELWrapping)
            m_Wrapping = SourceWrapping
        End Sub
        Public ReadOnly Property Wrapping() As MIREVELWrapping
            Get
                Return m_Wrapping
            End Get
        End Property
    End Class
    Protected Class CustomWrappingQuestionFilterActionParam
        Private m_Wrapping As MIREVELWrapping
        Public Sub New(ByVal SourceWrapping As MIREVELWrapping)
            m_Wrapping = SourceWrapping
        End Sub
        Public ReadOnly Property Wrapping() As MIREVELWrapping
            Get
                Return m_Wrapping
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Grille-app counterpart; the field m_GA holds the AGrilleApp reference passed in.
    ''' </summary>
    Protected Class CustomGrilleAppQuestionFilterConditionParam
        Private m_GA As AGrilleApp
        Public Sub New(ByVal SourceGrilleApp As AGrilleApp)
            m_GA = SourceGrilleApp
        End Sub
        Public ReadOnly Property GrilleApp() As AGrilleApp
            Get
                Return m_GA
            End Get
        End Property
    End Class
    Protected Class CustomGrilleAppQuestionFilterActionParam
        Private m_GA As AGrilleApp
        Public Sub New(ByVal SourceGrilleApp As AGrilleApp)
            m_GA = SourceGrilleApp
        End Sub
        Public ReadOnly Property GrilleApp() As AGrilleApp
            Get
                Return m_GA
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Window holder for question-setting conditions; it has the same shape as the filter holders
    ''' but is a separate type.
    ''' </summary>
    Protected Class CustomWindowQuestionSettingConditionParam
        Private m_Window As AWindow
        Public Sub New(ByVal SourceWindow As AWindow)
            m_Window = SourceWindow
        End Sub
        Public ReadOnly Property Window() As AWindow
            Get
                Return m_Window
            End Get
        End Property
    End Class
    ''' <summary>
    ''' Window holder for step conditions, with the same single stored reference and read-only
    ''' getter.
    ''' </summary>
    Protected Class CustomWindowStepsConditionParam
        Private m_Window As AWindow

        Public Sub New(ByVal SourceWindow As AWindow)
            m_Window = SourceWindow
        End Sub

        Public ReadOnly Property Window() As AWindow
            Get
                Return m_Window
            End Get
        End Property
    End Class

    ''' <summary>
    ''' This holder and the ones following it wrap an Override...Param object, such as those passed
    ''' to the display-property hooks above, rather than a window, wrapping or grille app.
    ''' </summary>
    Protected Class CustomTreeNodeAnswersDisplayPropertyOverridesConditionParam
        Private m_OverrideAnswerDisplayPropertiesTreeNodeAnswerParam As OverrideAnswerDisplayPropertiesTreeNodeAnswerParam
        Public Sub New(ByVal OverrideAnswerDisplayPropertiesTreeNodeAnswerParam As OverrideAnswerDisplayPropertiesTreeNodeAnswerParam)
            m_OverrideAnswerDisplayPropertiesTreeNodeAnswerParam = OverrideAnswerDisplayPropertiesTreeNodeAnswerParam
        End Sub
        Public ReadOnly Property Param() As OverrideAnswerDisplayPropertiesTreeNodeAnswerParam
            Get
                Return m_OverrideAnswerDisplayPropertiesTreeNodeAnswerParam
            End Get
        End Property
    End Class
    Protected Class CustomWindowAnswersDisplayPropertyOverridesConditionParam
        Private m_OverrideAnswerDisplayPropertiesWindowAnswerParam As OverrideAnswerDisplayPropertiesWindowAnswerParam
        Public Sub New(ByVal OverrideAnswerDisplayPropertiesWindowAnswerParam As OverrideAnswerDisplayPropertiesWindowAnswerParam)
            m_OverrideAnswerDisplayPropertiesWindowAnswerParam = OverrideAnswerDisplayPropertiesWindowAnswerParam
        End Sub
        Public ReadOnly Property Param() As OverrideAnswerDisplayPropertiesWindowAnswerParam
            Get
                Return m_OverrideAnswerDisplayPropertiesWindowAnswerParam
            End Get
        End Property
    End Class
    Protected Class CustomWindowAnswersDisplayPropertyOverridesActionParam
        Private m_OverrideAnswerDisplayPropertiesWindowAnswerParam As OverrideAnswerDisplayPropertiesWindowAnswerParam
        Public Sub New(ByVal OverrideAnswerDisplayPropertiesWindowAnswerParam As OverrideAnswerDisplayPropertiesWindowAnswerParam)
            m_OverrideAnswerDisplayPropertiesWindowAnswerParam = OverrideAnswerDisplayPropertiesWindowAnswerParam
        End Sub
        Public ReadOnly Property Param() As OverrideAnswerDisplayPropertiesWindowAnswerParam
            Get
                Return m_OverrideAnswerDisplayPropertiesWindowAnswerParam
            End Get
        End Property
    End Class
    Protected Class CustomWrappingAnswersDisplayPropertyOverridesConditionParam
        Private m_OverrideAnswerDisplayPropertiesWrappingAnswerParam As OverrideAnswerDisplayPropertiesWrappingAnswerParam
        Public Sub New(ByVal OverrideAnswerDisplayPropertiesWrappingAnswerParam As OverrideAnswerDisplayPropertiesWrappingAnswerParam)
            m_OverrideAnswerDisplayPropertiesWrappingAnswerParam = OverrideAnswerDisplayPropertiesWrappingAnswerParam
        End Sub
        Public ReadOnly Property Param() As OverrideAnswerDisplayPropertiesWrappingAnswerParam
            Get
                Return m_OverrideAnswerDisplayPropertiesWrappingAnswerParam
            End Get
        End Property
    End Class
    Protected Class CustomWrappingAnswersDisplayPropertyOverridesActionParam
        Private m_OverrideAnswerDisplayPropertiesWrappingAnswerParam As OverrideAnswerDisplayPropertiesWrappingAnswerParam
        Public Sub New(ByVal OverrideAnswerDisplayPropertiesWrappingAnswerParam As OverrideAnswerDisplayPropertiesWrappingAnswerParam)
            m_OverrideAnswerDisplayPropertiesWrappingAnswerParam = OverrideAnswerDisplayPropertiesWrappingAnswerParam
        End Sub
        Public ReadOnly Property Param() As OverrideAnswerDisplayPropertiesWrappingAnswerParam
            Get
                Return m_OverrideAnswerDisplayPropertiesWrappingAnswerParam
            End Get
        End Property
    End Class
    Protected Class CustomGrilleAppPatternDisplayPropertyOverridesConditionParam
        Private m_OverrideAnswerDisplayPropertiesGrilleAppPatternParam As OverrideAnswerDisplayPropertiesGrilleAppPatternParam
        Public Sub New(ByVal OverrideAnswerDisplayPropertiesGrilleAppPatternParam As OverrideAnswerDisplayPropertiesGrilleAppPatternParam)
            m_OverrideAnswerDisplayPropertiesGrilleAppPatternParam = OverrideAnswerDisplayPropertiesGrilleAppPatternParam
        End Sub
        Public ReadOnly Property Param() As OverrideAnswerDisplayPropertiesGrilleAppPatternParam
            Get
                Return m_OverrideAnswerDisplayPropertiesGrilleAppPatternParam
            End Get
        End Property
    End Class
    Protected Class CustomGrilleAppPatternDisplayPropertyOverridesActionParam
        Private m_OverrideAnswerDisplayPropertiesGrilleAppPatternParam As OverrideAnswerDisplayPropertiesGrilleAppPatternParam
        Public Sub New(ByVal OverrideAnswerDisplayPropertiesGrilleAppPatternParam As OverrideAnswerDisplayPropertiesGrilleAppPatternParam)
            m_OverrideAnswerDisplayPropertiesGrilleAppPatternParam = OverrideAnswerDisplayPropertiesGrilleAppPatternParam
        End Sub
        Public ReadOnly Property Param() As OverrideAnswerDisplayPropertiesGrilleAppPatternParam
            Get
                Return m_OverrideAnswerDisplayPropertiesGrilleAppPatternParam
            End Get
        End Property
    End Class
    Protected Class CustomGrilleAppAnswersDisplayPropertyOverridesConditionParam
        Private m_OverrideAnswerDisplayPropertiesGrilleAppAnswerParam As OverrideAnswerDisplayPropertiesGrilleAppAnswerParam
        Public Sub New(ByVal OverrideAnswerDisplayPropertiesGrilleAppAnswerParam As OverrideAnswerDisplayPropertiesGrilleAppAnswerParam)
            m_OverrideAnswerDisplayPropertiesGrilleAppAnswerParam = OverrideAnswerDisplayPropertiesGrilleAppAnswerParam
        End Sub
        Public ReadOnly Property Param() As OverrideAnswerDisplayPropertiesGrilleAppAnswerParam
            Get
                Return m_OverrideAnswerDisplayPropertiesGrilleAppAnswerParam
            End Get
        End Property
    End Class
    Protected Class CustomGrilleAppAnswersDisplayPropertyOverridesActionParam
        Private m_OverrideAnswerDisplayPropertiesGrilleAppAnswerParam As OverrideAnswerDisplayPropertiesGrilleAppAnswerParam
        Public Sub New(ByVal OverrideAnswerDisplayPropertiesGrilleAppAnswerParam As OverrideAnswerDisplayPropertiesGrilleAppAnswerParam)
            m_OverrideAnswerDisplayPropertiesGrilleAppAnswerParam = OverrideAnswerDisplayPropertiesGrilleAppAnswerParam
        End Sub
        Public ReadOnly Property Param() As OverrideAnswerDisplayPropertiesGrilleAppAnswerParam
            Get
                Return m_OverrideAnswerDisplayPropertiesGrilleAppAnswerParam
            End Get
        End Property
    End Class

    ''' <summary>
    ''' The question-setting holders for window, wrapping and grille app follow, each storing its
    ''' source reference read-only.
    ''' </summary>
    Protected Class CustomWindowQuestionSettingActionParam
        Private m_Window As AWindow
        Public Sub New(ByVal SourceWindow As AWindow)
            m_Window = SourceWindow
        End Sub
        Public ReadOnly Property Window() As AWindow
            Get
                Return m_Window
            End Get
        End Property
    End Class
    Protected Class CustomWrappingQuestionSettingConditionParam
        Private m_Wrapping As MIREVELWrapping
        Public Sub New(ByVal SourceWrapping As MIREVELWrapping)
            m_Wrapping = SourceWrapping
        End Sub
        Public ReadOnly Property Wrapping() As MIREVELWrapping
            Get
                Return m_Wrapping
            End Get
        End Property
    End Class
    Protected Class CustomWrappingQuestionSettingActionParam
        Private m_Wrapping As MIREVELWrapping
        Public Sub New(ByVal SourceWrapping As MIREVELWrapping)
            m_Wrapping = SourceWrapping
        End Sub
        Public ReadOnly Property Wrapping() As MIREVELWrapping
            Get
                Return m_Wrapping
            End Get
        End Property
    End Class
    Protected Class CustomGrilleAppQuestionSettingConditionParam
        Private m_GA As AGrilleApp
        Public Sub New(ByVal SourceGrilleApp As AGrilleApp)
            m_GA = SourceGrilleApp
        End Sub

        Public ReadOnly Property GrilleApp() As AGrilleApp
            Get
                Return m_GA
            End Get
        End Property

    End Class
    Protected Class CustomGrilleAppQuestionSettingActionParam
        Private m_GA As AGrilleApp
        Public Sub New(ByVal SourceGrilleApp As AGrilleApp)
            m_GA = SourceGrilleApp
        End Sub
        Public ReadOnly Property GrilleApp() As AGrilleApp
            Get
                Return m_GA
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Class that compares NFRC windows based on their NFRC rating values.
    ''' Rankings: U, SHGC, VT, CR, CPD.
    ''' </summary>
    ''' <remarks></remarks>
    Public Class NfrcUnitRatingComparer
        Implements IComparer

        ''' <summary>
        ''' Non-generic IComparer for sorting windows such as in Array.Sort or ArrayList.Sort. Both
        ''' objects must be AWindow instances, or the CType conversions throw.
        ''' </summary>
        Public Function Compare(ByVal obj1 As Object, ByVal obj2 As Object) As Integer Implements IComparer.Compare
            Dim window1 As AWindow = CType(obj1, AWindow)
            Dim window2 As AWindow = CType(obj2, AWindow)
            Dim returnValue As Integer = 0

            ' Ratings are indexed by name ("CPD", "U-Value", "SHGC", "VT", "CR"), so each of these
            ' entries is expected to exist in both lists.
            Dim windowRatings As PerformanceRatingValueList = window1.PerformanceRatingValues
            Dim compareToRatings As PerformanceRatingValueList = window2.PerformanceRatingValues


            ' The same instance, or either window having no ratings at all, counts as equal, so
            ' such windows keep no defined order relative to the others.
            If window1 Is window2 _
                OrElse windowRatings.Count = 0 _
                OrElse compareToRatings.Count = 0 Then
                Return 0
            End If


            '----------------------------------------------------
            'Make rating decisions
            '----------------------------------------------------

            'Bail out early if a nfrc window doesn't have a cpd
            If windowRatings("CPD").NotSet Then
                ' A window without a CPD sorts before one that has it. When both lack a CPD, the
                ' two compare equal.
                If compareToRatings("CPD").NotSet Then Return 0
                Return -1
            ElseIf compareToRatings("CPD").NotSet Then
                ' Mirror of the case above: a window that has a CPD sorts after one that lacks it.
                Return 1
            End If

            Dim uValue1 As Single
            Dim uValue2 As Single
            Dim shgc1 As Single
            Dim shgc2 As Single
            Dim vt1 As Single
            Dim vt2 As Single
            Dim cr1 As Single
            Dim cr2 As Single
            Dim cpd1 As String
            Dim cpd2 As String



            '----------------------------------------------------
            'Rank NFRC values in following order: U, SHGC, VT, CR, CPD
            '----------------------------------------------------


            uValue1 = windowRatings("U-Value").DisplayTextValue
            ' Both U values are read as Single before comparing, so the order is numeric.
            uValue2 = compareToRatings("U-Value").DisplayTextValue

            ' Negating the result sorts U descending. Example: 0.30 against 0.28 gives CompareTo
            ' 1, and the function returns -1, so the 0.30 window comes first.
            returnValue = uValue1.CompareTo(uValue2)
            If returnValue <> 0 Then
                Return -returnValue 'opposite sort condition
            End If


            shgc1 = windowRatings("SHGC").DisplayTextValue
            shgc2 = compareToRatings("SHGC").DisplayTextValue

            ' Both branches return the negated result, so SHGC always sorts descending whether or
            ' not the second window's SHGC is set. It is checked only when the U values tie.
            returnValue = shgc1.CompareTo(shgc2)
            If returnValue <> 0 Then
                If compareToRatings("SHGC").NotSet Then
                    Return -returnValue
                Else
                    Return -returnValue
                End If
            End If


            vt1 = windowRatings("VT").DisplayTextValue
            vt2 = compareToRatings("VT").DisplayTextValue

            ' VT also sorts descending in both branches, and is checked only when U and SHGC tie.
            returnValue = vt1.CompareTo(vt2)
            If returnValue <> 0 Then
                If compareToRatings("VT").NotSet Then
                    Return -returnValue
                Else
                    Return -returnValue
                End If
            End If


            cr1 = windowRatings("CR").DisplayTextValue
            cr2 = compareToRatings("CR").DisplayTextValue

            ' CR sorts ascending when the second window's CR is set, and descending when it is
            ' NotSet. Example: 50 against a set 60 gives -1, so the lower-CR window comes first.
            returnValue = cr1.CompareTo(cr2)
            If returnValue <> 0 Then
                If compareToRatings("CR").NotSet Then
                    Return -returnValue
                Else
                    Return returnValue
                End If
            End If


            cpd1 = windowRatings("CPD").DisplayTextValue
            cpd2 = compareToRatings("CPD").DisplayTextValue

            ' As the last tie-breaker, the CPD strings are compared with String.CompareTo, which
            ' is culture-sensitive text ordering, and the result is negated for a descending
            ' order.
            returnValue = cpd1.CompareTo(cpd2)
            Return -returnValue

        End Function
    End Class

    ''' <summary>
    ''' Carries the window, wrapping, group id and question columns for a combination filter. The
    ''' parameterless constructor fills every field with a new empty object, so the properties are
    ''' not Nothing until a caller sets them.
    ''' </summary>
    Public Class QACombinationFilterParams
        Private m_oWindow As AWindow
        Private m_oWrapping As MIREVELWrapping
        Private m_iGroupID As Integer
        Private m_lQuestions As List(Of CombinationQuestionInfo)
        Public Sub New()
            m_oWindow = New WeltaRia.Window
            m_oWrapping = New VSAWrapping
            m_iGroupID = 0
            m_lQuestions = New List(Of CombinationQuestionInfo)
        End Sub
        ''' <summary>
        ''' TableID is stored as GroupID. The window, wrapping and list references are kept as
        ''' given, so later changes to the caller's question list show up here.
        ''' </summary>
        Public Sub New(ByVal SourceWindow As AWindow, ByVal SourceWrapping As MIREVELWrapping, ByVal TableID As Integer, ByVal Questions As List(Of CombinationQuestionInfo))
            m_oWindow = SourceWindow
            m_oWrapping = SourceWrapping
            m_iGroupID = TableID
            m_lQuestions = Questions
        End Sub
        Public Property Window() As AWindow
            Get
                Return m_oWindow
            End Get
            Set(ByVal Value As AWindow)
                m_oWindow = Value
            End Set
        End Property
        Public Property Wrapping() As MIREVELWrapping
            Get
                Return m_oWrapping
            End Get
            Set(ByVal Value As MIREVELWrapping)
                m_oWrapping = Value
            End Set
        End Property
        Public Property GroupID() As Integer
            Get
                Return m_iGroupID
            End Get
            Set(ByVal Value As Integer)
                m_iGroupID = Value
            End Set
        End Property
        Public Property Questions() As List(Of CombinationQuestionInfo)
            Get
                Return m_lQuestions
            End Get
            Set(ByVal Value As List(Of CombinationQuestionInfo))
                m_lQuestions = Value
            End Set
        End Property
    End Class
    ''' <summary>
    ''' Used for the question/answer filtering logic to track the datasource columns
    ''' </summary>
    Public Class CombinationQuestionInfo
        ''' <summary>
        ''' The three fields keep their default values, with the name Nothing, until Initialize or
        ''' Clear sets them.
        ''' </summary>
        Private m_iQuestionSource As QAFilteringType
        Private m_sQuestionName As String
        Private m_iQuestionOrder As Integer
        Public Property QuestionSource() As QAFilteringType
            Get
                Return m_iQuestionSource
            End Get
            Set(ByVal Value As QAFilteringType)
                m_iQuestionSource = Value
            End Set
        End Property
        Public Property QuestionName() As String
            Get
                Return m_sQuestionName
            End Get
            Set(ByVal Value As String)
                m_sQuestionName = Value
            End Set
        End Property
        Public Property QuestionOrder() As Integer
            Get
                Return m_iQuestionOrder
            End Get
            Set(ByVal Value As Integer)
                m_iQuestionOrder = Value
            End Set
        End Property

        ''' <summary>
        ''' A new Tuple is built on each read. Tuple compares by value, so two infos with the same
        ''' source and name give equal keys even when their QuestionOrder differs.
        ''' </summary>
        Public ReadOnly Property Key As Tuple(Of QAFilteringType, String)
            Get
                Return New Tuple(Of QAFilteringType, String)(QuestionSource, QuestionName)
            End Get
        End Property

        Public Sub New()
        End Sub

        ''' <summary>
        ''' Resets to NotSet, an empty name and order 0. After Clear the name is String.Empty, not
        ''' Nothing.
        ''' </summary>
        Public Sub Clear()
            m_iQuestionSource = QAFilteringType.NotSet
            m_sQuestionName = String.Empty
            m_iQuestionOrder = 0
        End Sub

        ''' <summary>
        ''' Sets all three fields at once and does no validation.
        ''' </summary>
        Public Sub Initialize(ByVal iQuestionSource As QAFilteringType, ByVal sQuestionName As String, ByVal iQuestionOrder As Integer)
            m_iQuestionSource = iQuestionSource
            m_sQuestionName = sQuestionName
            m_iQuestionOrder = iQuestionOrder
        End Sub

    End Class

    ''' <summary>
    ''' Orders question columns first by QuestionSource, using the enum's underlying values, then by
    ''' QuestionOrder; only the key is compared, never the value list.
    ''' </summary>
    Public Class QAListComparer
        Implements IComparer(Of KeyValuePair(Of CombinationQuestionInfo, List(Of String)))
        Public Function Compare(ByVal p1 As KeyValuePair(Of CombinationQuestionInfo, List(Of String)), ByVal p2 As KeyValuePair(Of CombinationQuestionInfo, List(Of String))) As Integer Implements System.Collections.Generic.IComparer(Of System.Collections.Generic.KeyValuePair(Of CombinationQuestionInfo, System.Collections.Generic.List(Of String))).Compare
            Dim iReturnValue As Integer
            'CommonLibrary Sort Override Rule
            '-1 -> wxQuestion1 comes before wxQuestion2
            iReturnValue = p1.Key.QuestionSource.CompareTo(p2.Key.QuestionSource)
            ' QuestionOrder breaks ties only within the same source. Example: source 1 with order
            ' 5 against source 1 with order 2 gives 1, so the order-2 column sorts first. Equal
            ' source and order return 0.
            If iReturnValue = 0 Then
                iReturnValue = p1.Key.QuestionOrder.CompareTo(p2.Key.QuestionOrder)
            End If
            Return iReturnValue
        End Function
    End Class
#End Region

    Partial Friend Class GuidListHolder
        ''' <summary>
        ''' A public field that stays Nothing until a caller assigns a list.
        ''' </summary>
        Public Guids As List(Of Guid)
    End Class

End Class
