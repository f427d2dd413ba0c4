''' <summary>
''' A class representing a question/answer pair that is required to qualify the rest of a rating rule
''' </summary>
''' <remarks></remarks>
Public Class RatingRuleRequirement

    ''' <summary>
    ''' Read from RatingRequirementGroupID; ties the requirement to the rule whose group ID the
    ''' query in RatingRule.LoadRatingRuleRequirements filters on.
    ''' </summary>
    Private _iRatingRequirementGroupID As Integer
    Public Property RatingRequirementGroupID() As Integer
        Get
            Return _iRatingRequirementGroupID
        End Get
        Set(ByVal value As Integer)
            _iRatingRequirementGroupID = value
        End Set
    End Property
    Private _sQuestionGroup As String
    Public Property QuestionGroupName() As String
        Get
            Return _sQuestionGroup
        End Get
        Set(ByVal value As String)
            _sQuestionGroup = value
        End Set
    End Property
    Private _sAnswer As String
    Public Property AnswerName() As String
        Get
            Return _sAnswer
        End Get
        Set(ByVal value As String)
            _sAnswer = value
        End Set
    End Property
    Private _sQuestion As String
    Public Property QuestionName() As String
        Get
            Return _sQuestion
        End Get
        Set(ByVal value As String)
            _sQuestion = value
        End Set
    End Property

    ''' <summary>
    ''' Filled neither by the row loader nor by the copy constructor; starts empty on first read.
    ''' </summary>
    Private _alQuestions As QuestionList
    Public Property Questions() As QuestionList
        Get
            If _alQuestions Is Nothing Then
                _alQuestions = New QuestionList()
            End If
            Return _alQuestions
        End Get
        Set(ByVal value As QuestionList)
            _alQuestions = value
        End Set
    End Property

    Public Sub New()

    End Sub
    ''' <summary>
    ''' Copies the four name and ID fields; Questions is not copied, so the copy starts with its own
    ''' empty list.
    ''' </summary>
    Public Sub New(ByVal RatingRuleRequirementToCopy As RatingRuleRequirement)
        Me.AnswerName = RatingRuleRequirementToCopy.AnswerName
        Me.QuestionGroupName = RatingRuleRequirementToCopy.QuestionGroupName
        Me.QuestionName = RatingRuleRequirementToCopy.QuestionName
        Me.RatingRequirementGroupID = RatingRuleRequirementToCopy.RatingRequirementGroupID
    End Sub
    Public Sub New(ByVal oRatingRuleRecord As DataRow)
        LoadDataRow(oRatingRuleRecord)
    End Sub

    ''' <summary>
    ''' Uses RatingRule's shared helpers, so a missing or null column gives 0 or an empty string,
    ''' and names are trimmed. A Nothing row leaves all fields unchanged.
    ''' </summary>
    Public Sub LoadDataRow(ByVal oRatingRuleRecord As DataRow)
        If oRatingRuleRecord Is Nothing = False Then
            _iRatingRequirementGroupID = RatingRule.ConvertToInteger(oRatingRuleRecord, "RatingRequirementGroupID")
            _sQuestionGroup = RatingRule.ConvertToString(oRatingRuleRecord, "QuestionGroupBackendName")
            _sQuestion = RatingRule.ConvertToString(oRatingRuleRecord, "QuestionBackendName")
            _sAnswer = RatingRule.ConvertToString(oRatingRuleRecord, "AnswerBackendName")

        End If
    End Sub

    'Needed to do a FindFirst on the object collection:  This becomes a key value when added to a SortedList.
    Public Overrides Function ToString() As String
        ' Leaves out RatingRequirementGroupID, so requirements from different groups with the same
        ' group, question and answer names give equal strings, whereas the duplicate key built in
        ' FindApplicableRequirements also includes the ID.
        Return String.Format("QG: '{0}' Q: '{1}' A: '{2}'", QuestionGroupName, QuestionName, AnswerName)
    End Function
End Class
