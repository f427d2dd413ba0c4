''' <summary>
''' A class that represents a question or group of questions (sub-tree) that link to a particular group of ratingRules and Requirements.
''' </summary>
''' <remarks></remarks>
Public Class RatingQuestionFilter
    ''' <summary>
    ''' The question name is also the Key, so filters for the same question merge in
    ''' RatingQuestionFilterCollection.
    ''' </summary>
    Private _sQuestionName As String
    Public ReadOnly Property Key() As String
        Get
            Return _sQuestionName
        End Get
    End Property
    Public Property QuestionName() As String
        Get
            Return _sQuestionName
        End Get
        Set(ByVal value As String)
            _sQuestionName = value
        End Set
    End Property
    Private _alRelatedRules As RatingRuleCollection
    Public Property RelatedRules() As RatingRuleCollection
        Get
            If _alRelatedRules Is Nothing Then _alRelatedRules = New RatingRuleCollection
            Return _alRelatedRules
        End Get
        Set(ByVal value As RatingRuleCollection)
            _alRelatedRules = value
        End Set
    End Property
    Private _alRelatedRequirements As RatingRuleRequirementCollection
    Public Property RelatedRequirements() As RatingRuleRequirementCollection
        Get
            If _alRelatedRequirements Is Nothing Then _alRelatedRequirements = New RatingRuleRequirementCollection
            Return _alRelatedRequirements
        End Get
        Set(ByVal value As RatingRuleRequirementCollection)
            _alRelatedRequirements = value
        End Set
    End Property
    Private _fQuestionOrder As Single
    Private _bCalculatedOrder As Boolean
    ''' <summary>
    ''' Computed on first read. If no source question group is found, the flag stays False and
    ''' every read searches again, returning the previous or assigned value. A value set before
    ''' a successful calculation is replaced by it.
    ''' </summary>
    Public Property QuestionOrder() As Single
        Get
            If _bCalculatedOrder = False Then CalculateQuestionOrder()
            Return _fQuestionOrder
        End Get
        Set(ByVal value As Single)
            _fQuestionOrder = value
        End Set
    End Property
    Private _alquestions As QuestionList
    Public Property Questions() As QuestionList
        Get
            If _alquestions Is Nothing Then
                _alquestions = New QuestionList
            End If
            Return _alquestions
        End Get
        Set(ByVal value As QuestionList)
            _alquestions = value
        End Set
    End Property

    Private _alSourceWindows As WindowList
    Public Property SourceWindows() As WindowList
        Get
            If _alSourceWindows Is Nothing Then
                _alSourceWindows = New WindowList
            End If
            Return _alSourceWindows
        End Get
        Set(ByVal value As WindowList)
            _alSourceWindows = value
        End Set
    End Property

    ''' <summary>
    ''' Keeps only the requirement and its window. No questions or rules are added.
    ''' </summary>
    Public Sub New(ByVal SourceWindow As AWindow, ByVal RuleRequirement As RatingRuleRequirement)
        _sQuestionName = RuleRequirement.QuestionName
        RelatedRequirements.Add(RuleRequirement)
        SourceWindows.Add(SourceWindow)
    End Sub
    Public Sub New(ByVal SourceWindow As AWindow, ByVal alQuestionList As QuestionList, ByVal ParentRatingRule As RatingRule, ByVal RuleRequirement As RatingRuleRequirement)
        _sQuestionName = RuleRequirement.QuestionName
        AddQuestions(alQuestionList)
        RelatedRequirements.Add(RuleRequirement)
        SourceWindows.Add(SourceWindow)
        RelatedRules.Add(ParentRatingRule)
    End Sub
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Accepts only questions whose backend name equals this filter's question name, and skips
    ''' ones already held. Nothing is ignored but still returns True. Resetting the flag makes
    ''' the next QuestionOrder read recalculate.
    ''' </summary>
    Private Function AddQuestion(ByVal oQuestion As Question) As Boolean
        _bCalculatedOrder = False
        If oQuestion Is Nothing = False Then
            If Me.Questions.Contains(oQuestion) Or Not oQuestion.BackendName = _sQuestionName Then
                Return False
            Else
                Questions.Add(oQuestion)
            End If
        End If
        Return True
    End Function
    Public Sub AddQuestions(ByVal SourceWindow As AWindow, ByVal alQuestionList As QuestionList, ByVal RuleRequirement As RatingRuleRequirement)
        AddQuestions(alQuestionList)
        RelatedRequirements.Add(RuleRequirement)
        SourceWindows.Add(SourceWindow)
        _bCalculatedOrder = False
    End Sub
    Public Function AddQuestions(ByVal alQuestionList As QuestionList) As Boolean
        _bCalculatedOrder = False
        If Not alQuestionList Is Nothing Then
            For Each oQuestion As Question In alQuestionList
                AddQuestion(oQuestion)
            Next
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' The first question with a group in any source window decides the order. Order is
    ''' question order plus group order times 100, so group 3 and question 7 give 307. Groups
    ''' stay apart only while question orders are under 100.
    ''' </summary>
    Private Sub CalculateQuestionOrder()
        'Try to find a source questiongroup last found window is assumed to represent the rulezone, so it will
        'be most likely to have the topmost parent questiongroup
        Dim ParentGroup As QuestionGroup = Nothing
        For Each oQuestion As Question In Questions
            For Each oWindow As AWindow In SourceWindows
                ParentGroup = FindSourceQuestionGroup(oWindow, oQuestion)
                If ParentGroup IsNot Nothing Then
                    Exit For
                End If
            Next
            If ParentGroup IsNot Nothing Then
                _fQuestionOrder = oQuestion.QuestionOrder + ParentGroup.GroupOrder * 100
                _bCalculatedOrder = True
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Depth-first search. Groups directly on the window are checked before any sub-unit, and
    ''' the first match wins.
    ''' </summary>
    Private Function FindSourceQuestionGroup(ByVal SourceWindow As AWindow, ByVal oQuestion As Question) As QuestionGroup
        If SourceWindow Is Nothing = False AndAlso oQuestion Is Nothing = False Then
            'The question could be directly in this window
            For Each oGroup As QuestionGroup In SourceWindow.QuestionGroups
                If oGroup.Questions.Contains(oQuestion) Then
                    Return oGroup
                End If
            Next
            For Each SubWindow As AWindow In SourceWindow.SubUnits
                Dim FoundGroup As QuestionGroup = FindSourceQuestionGroup(SubWindow, oQuestion)
                If FoundGroup IsNot Nothing Then
                    Return FoundGroup
                End If
            Next
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the requirements of every related rule that agrees with the answers already
    ''' given. Duplicates are dropped by group, question and answer names plus group ID. With no
    ''' previous questions, or no agreeing rule, all related requirements are returned.
    ''' </summary>
    Public Function FindApplicableRequirements(ByVal SourceWindow As AWindow, ByVal PreviousQuestions As QuestionList) As RatingRuleRequirementCollection
        Dim alRequirements As New RatingRuleRequirementCollection
        Dim alAdden As New Dictionary(Of String, Object)
        If Not PreviousQuestions Is Nothing Then
            If PreviousQuestions.Count > 0 Then
                'First find all the rules that match
                For Each PotentialRule As RatingRule In RelatedRules
                    Dim bValidRule As Boolean = True
                    'Now examine each of the question in that rule
                    For Each Question As Question In PreviousQuestions
                        For Each Requirement As RatingRuleRequirement In PotentialRule.RatingRuleRequirements
                            'It might be more efficient to just reduce the count of the requirements gotten, but that would have to be reset once the rule was no longer valid
                            'So it should be more straight-forward to just make sure all the values are kosher
                            If Question.BackendName = Requirement.QuestionName AndAlso Not Requirement.QuestionName = QuestionName Then
                                ' Question types not listed here never disqualify a rule.
                                Select Case Question.QuestionType
                                    Case ParadigmPlus.QuestionTypes.eFloatEntryQuestion, ParadigmPlus.QuestionTypes.eIntegerEntryQuestion
                                        ' Numeric answers are matched as invariant text. The
                                        ' stored answer must read "2.5", not "2,5", and "2.50"
                                        ' would not match.
                                        If Not Requirement.AnswerName = Question.CurrentFloatValue.ToString(System.Globalization.CultureInfo.InvariantCulture) Then
                                            bValidRule = False
                                            ' Exit For leaves only the requirement loop. The
                                            ' check below leaves the question loop.
                                            Exit For
                                        End If
                                    Case ParadigmPlus.QuestionTypes.eRefCheckQuestion, ParadigmPlus.QuestionTypes.eRadioButtonQuestion
                                        If Not Requirement.AnswerName = Question.CurrentAnswerBackendName Then
                                            bValidRule = False
                                            Exit For
                                        End If
                                End Select
                            End If
                        Next
                        'if the rule that's being checked is no longer valid
                        If bValidRule = False Then
                            Exit For
                        End If
                    Next
                    'For each requirement, see if a valid rule exists.
                    If bValidRule Then
                        For Each Requirement As RatingRuleRequirement In PotentialRule.RatingRuleRequirements
                            Dim sKey As String = Requirement.QuestionGroupName & "|" & Requirement.QuestionName & "|" & Requirement.AnswerName & "|" & Requirement.RatingRequirementGroupID.ToString
                            If alAdden.ContainsKey(sKey) Then
                                ' do nothing
                            Else
                                alRequirements.Add(Requirement)
                                alAdden(sKey) = Nothing
                            End If
                        Next
                    End If
                Next
            End If
        End If
        If alRequirements.Count = 0 Then 'nothing found yet, throw in all the possible requirements:
            alRequirements = RelatedRequirements
        End If
        Return alRequirements
    End Function
    Public Function FindRequirementanswers(ByVal SourceWindow As AWindow, ByVal RequiredQuestion As Question, ByVal Requirement As RatingRuleRequirement) As AnswerList
        Dim alRag As New AnswerList

        ' Returns the one required answer only when the requirement names this question and
        ' the question has that answer. Otherwise the list is empty.
        If Requirement.QuestionName = RequiredQuestion.BackendName AndAlso RequiredQuestion.Answers(Requirement.AnswerName) Is Nothing = False Then
            'Good, nothing further needed
            alRag.Add(RequiredQuestion.Answers(Requirement.AnswerName))
        Else
            'This is a funky situation where the question that's required to calculate the rating requirement is either 
            'not answered or not in same unitgroup as the rating requirement, meaning that the storage date for the required
            'question will be in a card that's not applicable, the qualifier information must be stored on the same unitgroup
            'where the requirements are to calculate a valid ratingRequirement.
        End If

        Return alRag
    End Function
End Class

Public Class RatingQuestionFilterList
    Inherits List(Of RatingQuestionFilter)

    Public Sub New()
    End Sub

End Class

Public Class RatingQuestionFilterCollection
    Inherits Dictionary(Of String, RatingQuestionFilter)

    Public Sub New()
    End Sub

    ''' <summary>
    ''' A Nothing key makes the dictionary throw ArgumentNullException. An existing entry takes
    ''' the incoming rules and requirements as they are, so repeats are kept, while questions
    ''' pass through AddQuestion's name and duplicate checks. Always returns True.
    ''' </summary>
    Public Function AddQuestionFilter(ByVal QuestionFilter As RatingQuestionFilter) As Boolean

        If Me.ContainsKey(QuestionFilter.Key) Then
            Me(QuestionFilter.Key).RelatedRules.AddRange(QuestionFilter.RelatedRules)
            Me(QuestionFilter.Key).AddQuestions(QuestionFilter.Questions)
            Me(QuestionFilter.Key).RelatedRequirements.AddRange(QuestionFilter.RelatedRequirements)
            Me(QuestionFilter.Key).SourceWindows.AddRange(QuestionFilter.SourceWindows)
            Return True
        Else
            Me.Add(QuestionFilter.Key, QuestionFilter)
            Return True
        End If

    End Function

    ''' <summary>
    ''' The list follows the dictionary's enumeration order, not QuestionOrder, so sort it if
    ''' order matters.
    ''' </summary>
    Public Function BuildQuestionFilterList() As RatingQuestionFilterList
        Dim alFilterList As New RatingQuestionFilterList
        For Each QuestionFilter As RatingQuestionFilter In Me.Values
            alFilterList.Add(QuestionFilter)
        Next
        Return alFilterList
    End Function
End Class
