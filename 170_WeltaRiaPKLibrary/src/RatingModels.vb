''' <summary>
''' Holds the data model for matching rating rules against questions. Each RatingRuleRequirement is
''' read from a data row and names a question group, a question and an answer. A
''' RatingQuestionFilter gathers, for one question backend name, the matching questions, the
''' requirements and rules that refer to that name, and the windows they came from.
''' RatingQuestionFilterCollection merges filters that share a name, and BuildQuestionFilterList
''' turns the result into a list that SortQuestionFilterByOrder can sort by a lazily computed order.
''' FindApplicableRequirements narrows a filter's rules using the answers to earlier questions, and
''' the rule comparers order RatingRule objects by weight or by their rating values.
''' </summary>
Public Class RatingRuleRequirement
    ''' <summary>
    ''' Set from the RatingRequirementGroupID column, or 0 when that column is missing or blank.
    ''' Together with the three names it forms the value identity that AddRequirements uses to drop
    ''' duplicates.
    ''' </summary>
    Private _iRatingRequirementGroupID As Integer
    Private _sQuestionGroup As String
    Private _sQuestion As String
    Private _sAnswer As String
    ''' <summary>
    ''' Created empty on first read. Nothing in this class fills it.
    ''' </summary>
    Private _alQuestions As WeltaRia.QuestionList
    Public Property RatingRequirementGroupID() As Integer
        Get
            Return _iRatingRequirementGroupID
        End Get
        Set(ByVal value As Integer)
            _iRatingRequirementGroupID = value
        End Set
    End Property
    ''' <summary>
    ''' The property names differ from the column names LoadDataRow reads: QuestionGroupName comes
    ''' from QuestionGroupBackendName, QuestionName from QuestionBackendName and AnswerName from
    ''' AnswerBackendName.
    ''' </summary>
    Public Property QuestionGroupName() As String
        Get
            Return _sQuestionGroup
        End Get
        Set(ByVal Value As String)
            _sQuestionGroup = Value
        End Set
    End Property
    Public Property AnswerName() As String
        Get
            Return _sAnswer
        End Get
        Set(ByVal Value As String)
            _sAnswer = Value
        End Set
    End Property
    Public Property QuestionName() As String
        Get
            Return _sQuestion
        End Get
        Set(ByVal Value As String)
            _sQuestion = Value
        End Set
    End Property
    Public Property Questions() As WeltaRia.QuestionList
        Get
            ' The getter never returns Nothing. If the setter stores Nothing, the next read
            ' replaces it with a new empty list.
            If _alQuestions Is Nothing Then
                _alQuestions = New WeltaRia.QuestionList
            End If
            Return _alQuestions
        End Get
        Set(ByVal Value As WeltaRia.QuestionList)
            _alQuestions = Value
        End Set
    End Property

    Public Sub New()
    End Sub
    ''' <summary>
    ''' A Nothing row leaves every field at its default: ID 0 and names Nothing.
    ''' </summary>
    Public Sub New(ByVal oRatingRuleRecord As System.Data.DataRow)
        Me.LoadDataRow(oRatingRuleRecord)
    End Sub
    ''' <summary>
    ''' Each name is trimmed, and a missing column or a DBNull cell becomes an empty string, so
    ''' names read from a row are never Nothing. A Nothing row changes no field.
    ''' </summary>
    Public Function LoadDataRow(ByVal oRatingRuleRecord As System.Data.DataRow) As Boolean
        If oRatingRuleRecord Is Nothing = False Then
            ' The ID is parsed as Double and then rounded by CInt. A non-numeric value throws
            ' InvalidCastException.
            Dim sGroupID As String = Me.ConvertToString(oRatingRuleRecord, "RatingRequirementGroupID")
            If Len(sGroupID) > 0 Then
                ' For example "12.5" becomes 12 and "13.5" becomes 14, because CInt rounds halves
                ' to the even integer.
                _iRatingRequirementGroupID = CInt(CType(sGroupID, Double))
            Else
                _iRatingRequirementGroupID = 0
            End If
            _sQuestionGroup = Me.ConvertToString(oRatingRuleRecord, "QuestionGroupBackendName")
            _sQuestion = Me.ConvertToString(oRatingRuleRecord, "QuestionBackendName")
            _sAnswer = Me.ConvertToString(oRatingRuleRecord, "AnswerBackendName")
        End If
    End Function
    ''' <summary>
    ''' The column is checked by name before the cell is indexed, so an absent column gives ""
    ''' instead of the ArgumentException DataRow raises for an unknown column name. The result is
    ''' never Nothing.
    ''' </summary>
    Private Function ConvertToString(ByVal dRow As System.Data.DataRow, ByVal ColName As String) As String
        If dRow.Table.Columns.Contains(ColName) Then
            ' DataRow returns DBNull.Value for a database null, so that comparison is the test
            ' that decides whether the cell has data.
            If IsNothing(dRow(ColName)) = False AndAlso _
               dRow(ColName) IsNot System.DBNull.Value Then
                Return dRow(ColName.ToString).ToString.Trim
            End If
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Blank or missing values give 0. Any other text is converted with CType to Single, so
    ''' non-numeric text throws InvalidCastException.
    ''' </summary>
    Private Function ConvertToNumber(ByVal dRow As System.Data.DataRow, ByVal ColName As String) As Single
        Dim sValue As String = Me.ConvertToString(dRow, ColName)
        If Len(sValue) > 0 Then
            Return CType(sValue, Single)
        End If
        Return 0
    End Function
End Class
''' <summary>
''' A plain bag of public fields with no behaviour. Any field not assigned keeps its type default:
''' Nothing for strings and references, 0 for numbers and enums.
''' </summary>
Public Class RatingRuleLookupSettings
    Public RatingGroupName As String
    Public RatingType As String
    Public DimensionType As WeltaRia.RatingDimensionType
    Public RatingLookupType As WeltaRia.RatingLookupType
    Public RatingComparisonType As WeltaRia.RatingComparisonType
    Public UnitWidth As Single
    Public UnitHeight As Single
    Public MinimumOverallRating As Single
    Public MinimumPositiveRating As Single
    Public MinimumNegativeRating As Single
    Public SourceWindow As WeltaRia.AWindow
End Class
''' <summary>
''' Represents one question backend name. QuestionName is also the dictionary key, and AddQuestion
''' accepts only questions with that backend name.
''' </summary>
Public Class RatingQuestionFilter
    Private _sQuestionName As String
    Private _alRelatedRules As RatingRuleCollection
    Private _alRelatedRequirements As RatingRuleRequirementCollection
    ''' <summary>
    ''' Cached result of CalculateQuestionOrder. The value is valid only while _bCalculatedOrder is
    ''' True.
    ''' </summary>
    Private _fQuestionOrder As Single
    Private _alquestions As WeltaRia.QuestionList
    Private _alSourceWindows As WeltaRia.WindowList
    ''' <summary>
    ''' Set back to False by every add method, even when nothing is actually added, so the next
    ''' QuestionOrder read searches the windows again.
    ''' </summary>
    Private _bCalculatedOrder As Boolean
    ''' <summary>
    ''' RatingQuestionFilterCollection stores this value when the filter is added. Change
    ''' QuestionName only before adding, or the stored key and the filter will disagree.
    ''' </summary>
    Public ReadOnly Property Key() As String
        Get
            Return _sQuestionName
        End Get
    End Property
    Public Property QuestionName() As String
        Get
            Return _sQuestionName
        End Get
        Set(ByVal Value As String)
            _sQuestionName = Value
        End Set
    End Property
    ''' <summary>
    ''' Created on first read. AddQuestionFilter appends the rules of merged filters here without
    ''' removing duplicates, and FindApplicableRequirements walks this list.
    ''' </summary>
    Public Property RelatedRules() As RatingRuleCollection
        Get
            If _alRelatedRules Is Nothing Then
                _alRelatedRules = New RatingRuleCollection()
            End If
            Return _alRelatedRules
        End Get
        Set(ByVal Value As RatingRuleCollection)
            _alRelatedRules = Value
        End Set
    End Property
    Public Property RelatedRequirements() As RatingRuleRequirementCollection
        Get
            If _alRelatedRequirements Is Nothing Then
                _alRelatedRequirements = New RatingRuleRequirementCollection
            End If
            Return _alRelatedRequirements
        End Get
        Set(ByVal Value As RatingRuleRequirementCollection)
            _alRelatedRequirements = Value
        End Set
    End Property
    ''' <summary>
    ''' Reading computes the order on demand. The setter does not mark the order as calculated, so a
    ''' later read still runs CalculateQuestionOrder, and that replaces the stored value if a group
    ''' is found.
    ''' </summary>
    Public Property QuestionOrder() As Single
        Get
            If _bCalculatedOrder = False Then
                Me.CalculateQuestionOrder()
            End If
            Return _fQuestionOrder
        End Get
        Set(ByVal Value As Single)
            _fQuestionOrder = Value
        End Set
    End Property
    Public Property Questions() As WeltaRia.QuestionList
        Get
            If _alquestions Is Nothing Then
                _alquestions = New WeltaRia.QuestionList
            End If
            Return _alquestions
        End Get
        Set(ByVal Value As WeltaRia.QuestionList)
            _alquestions = Value
        End Set
    End Property
    ''' <summary>
    ''' Order matters: CalculateQuestionOrder takes the first window whose group tree holds the
    ''' question.
    ''' </summary>
    Public Property SourceWindows() As WeltaRia.WindowList
        Get
            If _alSourceWindows Is Nothing Then
                _alSourceWindows = New WeltaRia.WindowList()
            End If
            Return _alSourceWindows
        End Get
        Set(ByVal Value As WeltaRia.WindowList)
            _alSourceWindows = Value
        End Set
    End Property
    ''' <summary>
    ''' Takes the name from the requirement, so a Nothing requirement throws NullReferenceException.
    ''' No questions or rules are added.
    ''' </summary>
    Public Sub New(ByVal SourceWindow As WeltaRia.AWindow, ByVal RuleRequirement As RatingRuleRequirement)
        _sQuestionName = RuleRequirement.QuestionName
        Me.RelatedRequirements.Add(RuleRequirement)
        Me.SourceWindows.Add(SourceWindow)
    End Sub
    ''' <summary>
    ''' The name must be set before AddQuestions runs, because AddQuestion rejects any question
    ''' whose BackendName differs from _sQuestionName. Running them the other way round would drop
    ''' every question with a non-empty backend name.
    ''' </summary>
    Public Sub New(ByVal SourceWindow As WeltaRia.AWindow, ByVal alQuestionList As WeltaRia.QuestionList, ByVal ParentRatingRule As RatingRule, ByVal RuleRequirement As RatingRuleRequirement)
        _sQuestionName = RuleRequirement.QuestionName
        AddQuestions(alQuestionList)
        Me.RelatedRequirements.Add(RuleRequirement)
        Me.SourceWindows.Add(SourceWindow)
        Me.RelatedRules.Add(ParentRatingRule)
    End Sub
    Public Sub New()
    End Sub
    ''' <summary>
    ''' Adds the question through the single-argument overload, and records the requirement even
    ''' when that question is rejected.
    ''' </summary>
    Private Function AddQuestion(ByVal SourceWindow As WeltaRia.AWindow, ByVal oQuestion As WeltaRia.Question, ByVal RuleRequirement As RatingRuleRequirement) As Boolean
        Me.AddQuestion(oQuestion)
        Me.RelatedRequirements.Add(RuleRequirement)
        _bCalculatedOrder = False
    End Function
    ''' <summary>
    ''' Returns False for a question the list already contains or one with another backend name.
    ''' Returns True for an added question and also for Nothing, which adds nothing.
    ''' </summary>
    Private Function AddQuestion(ByVal oQuestion As WeltaRia.Question) As Boolean
        _bCalculatedOrder = False
        If Not oQuestion Is Nothing Then
            ' Or evaluates both sides, which is harmless here because oQuestion is known to be
            ' non-Nothing. For example, a filter named "Width" given a question "Height" returns
            ' False.
            If Me.Questions.Contains(oQuestion) Or Not oQuestion.BackendName = _sQuestionName Then
                Return False
            End If
            Me.Questions.Add(oQuestion)
        End If
        Return True
    End Function
    ''' <summary>
    ''' The requirement and the window are appended even when alQuestionList is Nothing. Windows are
    ''' not checked for duplicates.
    ''' </summary>
    Public Function AddQuestions(ByVal SourceWindow As WeltaRia.AWindow, ByVal alQuestionList As WeltaRia.QuestionList, ByVal RuleRequirement As RatingRuleRequirement) As Boolean
        Me.AddQuestions(alQuestionList)
        Me.RelatedRequirements.Add(RuleRequirement)
        Me.SourceWindows.Add(SourceWindow)
        _bCalculatedOrder = False
    End Function
    ''' <summary>
    ''' Returns False only for a Nothing list, and True otherwise, even if AddQuestion rejected
    ''' every entry.
    ''' </summary>
    Public Function AddQuestions(ByVal alQuestionList As WeltaRia.QuestionList) As Boolean
        _bCalculatedOrder = False
        Dim oConnectionQuestion As WeltaRia.Question
        If Not alQuestionList Is Nothing Then
            For Each oConnectionQuestion In alQuestionList
                Me.AddQuestion(oConnectionQuestion)
            Next
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Walks the questions in list order. The first question found in any source window's group
    ''' tree sets the order to question order plus group order times 100. Example: question order 3
    ''' in group order 2 gives 203, so the group decides the order as long as question orders stay
    ''' below 100. If nothing is found, the flag stays False, the old value is kept, and every read
    ''' repeats the search.
    ''' </summary>
    Private Sub CalculateQuestionOrder()
        Dim oSourceQuestionGroup As WeltaRia.QuestionGroup = Nothing
        For Each oFilterQuestion As WeltaRia.Question In Me.Questions
            For Each oSourceWindow As WeltaRia.AWindow In Me.SourceWindows
                oSourceQuestionGroup = Me.FindSourceQuestionGroup(oSourceWindow, oFilterQuestion)
                If Not oSourceQuestionGroup Is Nothing Then
                    Exit For
                End If
            Next
            If Not oSourceQuestionGroup Is Nothing Then
                _fQuestionOrder = oFilterQuestion.QuestionOrder + (oSourceQuestionGroup.GroupOrder * 100)
                _bCalculatedOrder = True
                Exit For
            End If
        Next
    End Sub
    ''' <summary>
    ''' Searches depth-first: the window's own groups first, then each SubUnit recursively in order.
    ''' The first group containing the question wins. Returns Nothing for Nothing arguments or when
    ''' no group matches.
    ''' </summary>
    Private Function FindSourceQuestionGroup(ByVal SourceWindow As WeltaRia.AWindow, ByVal oQuestion As WeltaRia.Question) As WeltaRia.QuestionGroup
        Dim oQuestionGroup As WeltaRia.QuestionGroup
        If Not SourceWindow Is Nothing AndAlso Not oQuestion Is Nothing Then
            For Each oQuestionGroup In SourceWindow.QuestionGroups
                If oQuestionGroup.Questions.Contains(oQuestion) = True Then
                    Return oQuestionGroup
                End If
            Next
            For Each oUnderlyingWindow As WeltaRia.AWindow In SourceWindow.SubUnits
                oQuestionGroup = FindSourceQuestionGroup(oUnderlyingWindow, oQuestion)
                If Not oQuestionGroup Is Nothing Then
                    Return oQuestionGroup
                End If
            Next
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Keeps a related rule only if every one of its requirements aimed at a previously answered
    ''' question, other than this filter's own question, matches that question's current answer.
    ''' Surviving rules' requirements are merged without duplicates. With no previous questions, or
    ''' when no rule survives, the method returns this filter's own RelatedRequirements object
    ''' rather than a copy, so a caller that changes the result also changes the filter.
    ''' </summary>
    Public Function FindApplicableRequirements(ByVal SourceWindow As WeltaRia.AWindow, ByVal PreviousQuestions As WeltaRia.QuestionList) As RatingRuleRequirementCollection
        Dim alRequirements As New RatingRuleRequirementCollection
        If (Not PreviousQuestions Is Nothing) AndAlso (PreviousQuestions.Count > 0) Then
            For Each oRatingRule As RatingRule In Me.RelatedRules
                Dim okToAdd As Boolean = True
                For Each oQuestion As WeltaRia.Question In PreviousQuestions
                    ' Example: a rule requires Color=Red and Size=10. If the previous question
                    ' Color currently holds Blue, the rule is skipped. Size is not checked against
                    ' this filter when the filter itself is Size.
                    For Each oQuestionRequirment As RatingRuleRequirement In oRatingRule.RatingRuleRequirements
                        If (oQuestion.BackendName = oQuestionRequirment.QuestionName) Then
                            If (oQuestionRequirment.QuestionName <> Me.QuestionName) Then
                                ' Only the four listed question types are compared. Requirements
                                ' on questions of any other type never exclude a rule.
                                Select Case oQuestion.QuestionType
                                    Case QuestionTypes.NumberList, QuestionTypes.NumberRange
                                        ' AnswerName is parsed as Double, so an empty or
                                        ' non-numeric answer name throws InvalidCastException
                                        ' here.
                                        If CType(oQuestionRequirment.AnswerName, Double) <> oQuestion.CurrentFloatValue Then
                                            okToAdd = False
                                            Exit For
                                        End If
                                    Case QuestionTypes.TextboxList, QuestionTypes.TextLookupTable
                                        If oQuestionRequirment.AnswerName <> oQuestion.CurrentAnswerBackendName Then
                                            okToAdd = False
                                            Exit For
                                        End If
                                End Select
                            End If
                        End If
                    Next
                    If okToAdd = False Then
                        ' One failed requirement is enough, so the method stops checking further
                        ' previous questions for this rule.
                        Exit For
                    End If
                Next
                If okToAdd = True Then
                    ' AddRequirements compares by value, so two rules that share a requirement add
                    ' it once.
                    alRequirements.AddRequirements(oRatingRule.RatingRuleRequirements)
                End If
            Next
        End If
        If alRequirements.Count = 0 Then
            alRequirements = Me.RelatedRequirements
        End If
        Return alRequirements
    End Function
    ''' <summary>
    ''' Returns a list with at most one answer: the requirement's answer looked up by name among the
    ''' question's answers. The list holds that answer only when the requirement targets this
    ''' question and the lookup is not Nothing, and is empty otherwise.
    ''' </summary>
    Public Function FindRequirementanswers(ByVal SourceWindow As WeltaRia.AWindow, ByVal RequiredQuestion As WeltaRia.Question, ByVal Requirement As RatingRuleRequirement) As WeltaRia.AnswerList
        Dim oAnswerList As New WeltaRia.AnswerList()
        If Requirement.QuestionName = RequiredQuestion.BackendName Then
            If Not RequiredQuestion.Answers(Requirement.AnswerName) Is Nothing Then
                oAnswerList.Add(RequiredQuestion.Answers(Requirement.AnswerName))
            End If
        End If
        Return oAnswerList
    End Function
End Class
''' <summary>
''' Typed list of filters, produced by BuildQuestionFilterList and sortable with
''' SortQuestionFilterByOrder.
''' </summary>
Public Class RatingQuestionFilterList
    Inherits System.Collections.Generic.List(Of RatingQuestionFilter)
    Public Sub New()
        MyBase.New()
    End Sub
End Class
''' <summary>
''' Keyed by question name, so each name has one filter, and later filters with the same name are
''' merged into it.
''' </summary>
Public Class RatingQuestionFilterCollection
    Inherits System.Collections.Generic.Dictionary(Of String, RatingQuestionFilter)

    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' An existing key absorbs the incoming filter and the incoming object is dropped. Rules and
    ''' requirements are appended without removing duplicates. Questions go through AddQuestions, so
    ''' duplicates and other names are skipped and the order is recalculated. SourceWindows are
    ''' appended too. Always returns True.
    ''' </summary>
    Public Function AddQuestionFilter(ByVal QuestionFilter As RatingQuestionFilter) As Object
        ' Dictionary keys cannot be Nothing, so a filter built with the parameterless constructor
        ' and no QuestionName throws ArgumentNullException here.
        If Me.ContainsKey(QuestionFilter.Key) Then
            Me.Item(QuestionFilter.Key).RelatedRules.AddRange(QuestionFilter.RelatedRules)
            Me.Item(QuestionFilter.Key).AddQuestions(QuestionFilter.Questions)
            Me.Item(QuestionFilter.Key).RelatedRequirements.AddRange(QuestionFilter.RelatedRequirements)
            Me.Item(QuestionFilter.Key).SourceWindows.AddRange(QuestionFilter.SourceWindows)
            Return True
        Else
            Me.Add(QuestionFilter.Key, QuestionFilter)
            Return True
        End If
    End Function
    ''' <summary>
    ''' Copies the filters into a new list in the dictionary's enumeration order. The list shares
    ''' the filter objects with the dictionary, so sorting it leaves the dictionary unchanged.
    ''' </summary>
    Public Function BuildQuestionFilterList() As RatingQuestionFilterList
        Dim alQuestionFilterList As New RatingQuestionFilterList()
        For Each oQuestionFilter As RatingQuestionFilter In Me.Values
            alQuestionFilterList.Add(oQuestionFilter)
        Next
        Return alQuestionFilterList
    End Function
End Class
Public Class RatingRuleCollection
    Inherits System.Collections.Generic.List(Of RatingRule)
    Public Sub New()
        MyBase.New()
    End Sub
End Class
Public Class RatingRuleRequirementCollection
    Inherits System.Collections.Generic.List(Of RatingRuleRequirement)
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Skips a requirement when one already in this collection has the same group name, question
    ''' name, answer name and group ID, compared by value, not by reference. Items added earlier in
    ''' the same call count too, so duplicates inside RequirementList also collapse. Example: adding
    ''' [A, A, B] to [B] leaves [B, A].
    ''' </summary>
    Public Overloads Sub AddRequirements(ByVal RequirementList As RatingRuleRequirementCollection)
        For Each oRequirementToAdd As RatingRuleRequirement In RequirementList
            Dim addThisRequirement As Boolean = True
            For Each oAlreadyAddedRequirement As RatingRuleRequirement In Me
                If oRequirementToAdd.QuestionGroupName = oAlreadyAddedRequirement.QuestionGroupName AndAlso _
                   oRequirementToAdd.QuestionName = oAlreadyAddedRequirement.QuestionName AndAlso _
                   oRequirementToAdd.AnswerName = oAlreadyAddedRequirement.AnswerName AndAlso _
                   oRequirementToAdd.RatingRequirementGroupID = oAlreadyAddedRequirement.RatingRequirementGroupID Then
                    addThisRequirement = False
                    Exit For
                End If
            Next
            If addThisRequirement = True Then
                Me.Add(oRequirementToAdd)
            End If
        Next
    End Sub
End Class
''' <summary>
''' Typed list of RatingType with no extra behaviour.
''' </summary>
Public Class RatingTypeCollection
    Inherits System.Collections.Generic.List(Of RatingType)
    Public Sub New()
        MyBase.New()
    End Sub
End Class

''' <summary>
''' Reading QuestionOrder inside Compare triggers the lazy order calculation on each filter. Equal
''' orders return 0, and List.Sort is not stable, so filters with equal orders may come out in any
''' order.
''' </summary>
Public Class SortQuestionFilterByOrder
    Implements System.Collections.Generic.IComparer(Of RatingQuestionFilter)
    Private _RatingSortOrder As WeltaRia.PKLibrary.RatingSortOrder
    Public Sub New(ByVal SortOrder As RatingSortOrder)
        _RatingSortOrder = SortOrder
    End Sub
    Public Function Compare(ByVal x As RatingQuestionFilter, ByVal y As RatingQuestionFilter) As Integer Implements System.Collections.Generic.IComparer(Of RatingQuestionFilter).Compare
        If x.QuestionOrder = y.QuestionOrder Then
            Return 0
        Else
            ' A sort order other than Ascending or Descending matches no case, and the function
            ' returns its default 0, treating the pair as equal.
            Select Case _RatingSortOrder
                Case RatingSortOrder.Ascending
                    If x.QuestionOrder < y.QuestionOrder Then
                        Return -1
                    Else
                        Return 1
                    End If
                Case RatingSortOrder.Descending
                    If x.QuestionOrder < y.QuestionOrder Then
                        Return 1
                    Else
                        Return -1
                    End If
            End Select
        End If
    End Function
End Class
''' <summary>
''' Same pattern as SortQuestionFilterByOrder, keyed on RequirementWeight: equal weights tie,
''' Ascending puts the smaller weight first and Descending puts it last.
''' </summary>
Public Class SortRatingRuleByWeight
    Implements System.Collections.Generic.IComparer(Of RatingRule)
    Private _RatingSortOrder As WeltaRia.PKLibrary.RatingSortOrder
    Public Sub New(ByVal SortOrder As RatingSortOrder)
        _RatingSortOrder = SortOrder
    End Sub
    Public Function Compare(ByVal x As RatingRule, ByVal y As RatingRule) As Integer Implements System.Collections.Generic.IComparer(Of RatingRule).Compare
        If x.RequirementWeight = y.RequirementWeight Then
            Return 0
        Else
            Select Case _RatingSortOrder
                Case RatingSortOrder.Ascending
                    If x.RequirementWeight < y.RequirementWeight Then
                        Return -1
                    Else
                        Return 1
                    End If
                Case RatingSortOrder.Descending
                    If x.RequirementWeight < y.RequirementWeight Then
                        Return 1
                    Else
                        Return -1
                    End If
            End Select
        End If
    End Function
End Class
''' <summary>
''' Orders rules by several rating keys, chosen by the comparison type. Negative compares
''' NegativeRatingValue, then PositiveRatingValue. Positive compares the reverse. Both compares
''' Overall, then Negative, then Positive. PositiveOverNegative compares Overall, then Positive,
''' then Negative. The one sort direction applies to every key.
''' </summary>
Public Class SortRatingRuleByComparisonType
    Implements System.Collections.Generic.IComparer(Of RatingRule)
    Private _RatingSortOrder As WeltaRia.PKLibrary.RatingSortOrder
    Private _ecomparisonOrder As RatingComparisonType

    ''' <summary>
    ''' The sort order keeps the default value of RatingSortOrder. In Compare any value other than
    ''' Ascending sorts descending.
    ''' </summary>
    Public Sub New(ByVal ComparisonOrder As RatingComparisonType)
        _ecomparisonOrder = ComparisonOrder
    End Sub
    Public Sub New(ByVal ComparisonOrder As RatingComparisonType, ByVal SortOrder As RatingSortOrder)
        _ecomparisonOrder = ComparisonOrder
        _RatingSortOrder = SortOrder
    End Sub
    Public Function Compare(ByVal x As RatingRule, ByVal y As RatingRule) As Integer Implements System.Collections.Generic.IComparer(Of RatingRule).Compare
        ' A comparison type outside the four cases returns the function's default 0, so every pair
        ' counts as equal.
        Select Case _ecomparisonOrder
            Case ParadigmPlus.RatingComparisonType.Negative
                ' Example, ascending: x has Negative 2 and Positive 5, y has Negative 2 and
                ' Positive 3. The negatives tie, and 5 > 3 returns 1, so y sorts first.
                If x.NegativeRatingValue = y.NegativeRatingValue Then
                    If x.PositiveRatingValue = y.PositiveRatingValue Then
                        Return 0
                    Else
                        Select Case _RatingSortOrder
                            Case RatingSortOrder.Ascending
                                If x.PositiveRatingValue < y.PositiveRatingValue Then
                                    Return -1
                                Else
                                    Return 1
                                End If
                            ' Unlike the other comparers, this one treats every non-Ascending
                            ' order as descending instead of matching Descending explicitly.
                            Case Else
                                If x.PositiveRatingValue < y.PositiveRatingValue Then
                                    Return 1
                                Else
                                    Return -1
                                End If
                        End Select
                    End If
                ElseIf x.NegativeRatingValue > y.NegativeRatingValue Then
                    Select Case _RatingSortOrder
                        Case RatingSortOrder.Ascending
                            Return 1
                        Case Else
                            Return -1
                    End Select
                ElseIf x.NegativeRatingValue < y.NegativeRatingValue Then
                    Select Case _RatingSortOrder
                        Case RatingSortOrder.Ascending
                            Return -1
                        Case Else
                            Return 1
                    End Select
                End If
            Case ParadigmPlus.RatingComparisonType.Positive
                If x.PositiveRatingValue = y.PositiveRatingValue Then
                    If x.NegativeRatingValue = y.NegativeRatingValue Then
                        Return 0
                    Else
                        Select Case _RatingSortOrder
                            Case RatingSortOrder.Ascending
                                If x.NegativeRatingValue < y.NegativeRatingValue Then
                                    Return -1
                                Else
                                    Return 1
                                End If
                            Case Else
                                If x.NegativeRatingValue < y.NegativeRatingValue Then
                                    Return 1
                                Else
                                    Return -1
                                End If
                        End Select
                    End If
                ElseIf x.PositiveRatingValue > y.PositiveRatingValue Then
                    Select Case _RatingSortOrder
                        Case RatingSortOrder.Ascending
                            Return 1
                        Case Else
                            Return -1
                    End Select
                ElseIf x.PositiveRatingValue < y.PositiveRatingValue Then
                    Select Case _RatingSortOrder
                        Case RatingSortOrder.Ascending
                            Return -1
                        Case Else
                            Return 1
                    End Select
                End If
            Case ParadigmPlus.RatingComparisonType.Both
                ' Example, descending: x has Overall 7 and y has Overall 9. The overall values
                ' differ, and 7 < 9 returns 1, so y sorts first and the Negative and Positive
                ' values are never compared.
                If x.OverallRatingValue = y.OverallRatingValue Then
                    If x.NegativeRatingValue = y.NegativeRatingValue Then
                        If x.PositiveRatingValue = y.PositiveRatingValue Then
                            Return 0
                        Else
                            Select Case _RatingSortOrder
                                Case RatingSortOrder.Ascending
                                    If x.PositiveRatingValue < y.PositiveRatingValue Then
                                        Return -1
                                    Else
                                        Return 1
                                    End If
                                Case Else
                                    If x.PositiveRatingValue < y.PositiveRatingValue Then
                                        Return 1
                                    Else
                                        Return -1
                                    End If
                            End Select
                        End If
                    ElseIf x.NegativeRatingValue > y.NegativeRatingValue Then
                        Select Case _RatingSortOrder
                            Case RatingSortOrder.Ascending
                                Return 1
                            Case Else
                                Return -1
                        End Select
                    ElseIf x.NegativeRatingValue < y.NegativeRatingValue Then
                        Select Case _RatingSortOrder
                            Case RatingSortOrder.Ascending
                                Return -1
                            Case Else
                                Return 1
                        End Select
                    End If
                ElseIf x.OverallRatingValue > y.OverallRatingValue Then
                    Select Case _RatingSortOrder
                        Case RatingSortOrder.Ascending
                            Return 1
                        Case Else
                            Return -1
                    End Select
                ElseIf x.OverallRatingValue < y.OverallRatingValue Then
                    Select Case _RatingSortOrder
                        Case RatingSortOrder.Ascending
                            Return -1
                        Case Else
                            Return 1
                    End Select
                End If
            ' Uses the same overall key as Both, but breaks ties on PositiveRatingValue before
            ' NegativeRatingValue. Example, ascending: equal overall values, x Positive 4 and y
            ' Positive 6 return -1, so x sorts first whatever the negatives are.
            Case ParadigmPlus.RatingComparisonType.PositiveOverNegative
                If x.OverallRatingValue = y.OverallRatingValue Then
                    If x.PositiveRatingValue = y.PositiveRatingValue Then
                        If x.NegativeRatingValue = y.NegativeRatingValue Then
                            Return 0
                        Else
                            Select Case _RatingSortOrder
                                Case RatingSortOrder.Ascending
                                    If x.NegativeRatingValue < y.NegativeRatingValue Then
                                        Return -1
                                    Else
                                        Return 1
                                    End If
                                Case Else
                                    If x.NegativeRatingValue < y.NegativeRatingValue Then
                                        Return 1
                                    Else
                                        Return -1
                                    End If
                            End Select
                        End If
                    ElseIf x.PositiveRatingValue > y.PositiveRatingValue Then
                        Select Case _RatingSortOrder
                            Case RatingSortOrder.Ascending
                                Return 1
                            Case Else
                                Return -1
                        End Select
                    ElseIf x.PositiveRatingValue < y.PositiveRatingValue Then
                        Select Case _RatingSortOrder
                            Case RatingSortOrder.Ascending
                                Return -1
                            Case Else
                                Return 1
                        End Select
                    End If
                ElseIf x.OverallRatingValue > y.OverallRatingValue Then
                    Select Case _RatingSortOrder
                        Case RatingSortOrder.Ascending
                            Return 1
                        Case Else
                            Return -1
                    End Select
                ElseIf x.OverallRatingValue < y.OverallRatingValue Then
                    Select Case _RatingSortOrder
                        Case RatingSortOrder.Ascending
                            Return -1
                        Case Else
                            Return 1
                    End Select
                End If
        End Select
    End Function
End Class
