Imports WeltaRia.DataLibrary
Imports ZALDETIA.CommonLibrary
Imports System.Text


''' =======================================================================
''' <summary>
''' This class abstracts database access from PK. Typically PK classes
''' either contain an object dictionary mapping to a database table (which
''' requires direct database access for inserts, updates and deletes), mixed
''' in with a PK specific data access object. In the case of the rating classes
''' which are wrappers for a presentation format, this also isn't possible. To
''' this end, the PKDataAccess object, provides the ability to execute simple
''' SQL statements without using the sometimes handicapping data access of the
''' the WeltaRia.Library. 
''' </summary>
''' =======================================================================
Public Class PKDataAccess
    Implements IDisposable


    'Connection Strings
    Private m_OleDbConnStr As String
    Private m_SQLConnStr As String
    Private m_bRemote As Boolean

    'Connection Objects
    Private m_SQLConn As SqlClient.SqlConnection
    Private m_OleDbConn As OleDb.OleDbConnection

    'Execute dataadapter
    Private m_SQLDA As SqlClient.SqlDataAdapter
    Private m_OleDbDA As OleDb.OleDbDataAdapter
    ''' ------------------------------------------------------------------
    ''' <summary>
    ''' This read-only property works with the constructor arguments, 
    ''' and returns whether the connection  object should execute
    ''' against SQL Server or a non-sql data source.
    ''' </summary>
    ''' ------------------------------------------------------------------
    Public ReadOnly Property RemoteMode() As Boolean
        Get
            Return m_bRemote
        End Get
    End Property

    'Constructor
    ''' ------------------------------------------------------------------
    ''' <summary>
    ''' Overload Constructor that takes in a library object.
    ''' </summary>
    ''' <param name="oLibrary">Paradigm Template Library object</param>
    ''' ------------------------------------------------------------------
    Public Sub New(ByVal oLibrary As WeltaRia.AVSAPKLibrary)
        SetConnectionProperties(oLibrary.LibraryObject)
    End Sub

    ''' ------------------------------------------------------------------
    ''' <summary>
    ''' Overload Constructor, mainly for libraries not derived from the 
    ''' MIREVEL Cart.
    ''' </summary>
    ''' <param name="LibraryObject">Any library object</param>
    ''' ------------------------------------------------------------------
    Public Sub New(ByVal LibraryObject As WeltaRia.MIREVELLibrary)
        SetConnectionProperties(LibraryObject)
    End Sub

    ''' ------------------------------------------------------------------
    ''' <summary>
    ''' Helper routine to configure member variables.
    ''' </summary>
    ''' ------------------------------------------------------------------
    Public Sub SetConnectionProperties(ByVal oLibrary As WeltaRia.MIREVELLibrary)
        ' Only the connection that matches RemoteMode is created. The other connection string and
        ' connection stay Nothing, and ExecuteQuery never routes to them.
        m_bRemote = oLibrary.RemoteMode
        If m_bRemote Then
            m_SQLConnStr = oLibrary.DataAccess.ConnectionString
            m_SQLConn = New SqlClient.SqlConnection(m_SQLConnStr)
        Else
            m_OleDbConnStr = oLibrary.DataAccess.ConnectionString
            m_OleDbConn = New OleDb.OleDbConnection(m_OleDbConnStr)
        End If
    End Sub


    Public Sub Dispose() Implements IDisposable.Dispose

        ' Every field is checked for Nothing and then cleared. Objects belonging to the unused
        ' provider are skipped, and a second call does nothing.
        If m_OleDbDA IsNot Nothing Then
            m_OleDbDA.Dispose()
            m_OleDbDA = Nothing
        End If
        If m_OleDbConn IsNot Nothing Then
            m_OleDbConn.Dispose()
            m_OleDbConn = Nothing
        End If
        If m_SQLDA IsNot Nothing Then
            m_SQLDA.Dispose()
            m_SQLDA = Nothing
        End If
        If m_SQLConn IsNot Nothing Then
            m_SQLConn.Dispose()
            m_SQLConn = Nothing
        End If

    End Sub

    Public Function ExecuteQuery(ByVal Command As String) As DataSet
        ' RemoteMode decides the provider. True uses SqlClient and False uses OleDb. The command
        ' text is passed through unchanged, so it must suit whichever provider is active.
        If m_bRemote Then Return ExecuteSQLQuery(Command)
        Return ExecuteOleDbQuery(Command)
    End Function

    Public Function LookupAttribute(ByVal GroupID As Integer) As DataSet

        Dim sbCommand As New System.Text.StringBuilder

        sbCommand.Append("SELECT Attributes.GroupID, Attributes.Attr1, Attributes.Attr2, Attributes.Attr3, Attributes.AttrValue, Attributes.fldDesc, Attributes.EffectiveDate FROM Attributes")
        sbCommand.Append(" WHERE Attributes.GroupID = " & GroupID.ToString)


        'Retrieve results based on whether we work in disconnected (sql) or connected mode (oledb)
        If m_bRemote Then Return ExecuteSQLQuery(sbCommand.ToString)
        Return ExecuteOleDbQuery(sbCommand.ToString)

    End Function
    Public Function LookupAttribute(ByVal GroupID As Integer, ByVal Attr1 As String) As DataSet

        Dim sbCommand As New System.Text.StringBuilder

        sbCommand.Append("SELECT Attributes.GroupID, Attributes.Attr1, Attributes.Attr2, Attributes.Attr3, Attributes.AttrValue, Attributes.fldDesc, Attributes.EffectiveDate FROM Attributes")
        sbCommand.Append(" WHERE Attributes.GroupID = " & GroupID.ToString)
        ' Single quotes are doubled so a value like 6'0 is sent as '6''0' and stays inside the
        ' literal. GroupID is an Integer and needs no quoting.
        sbCommand.Append(" AND Attributes.Attr1 = '" & Replace(Attr1, "'", "''") & "'")


        'Retrieve results based on whether we work in disconnected (sql) or connected mode (oledb)
        If m_bRemote Then Return ExecuteSQLQuery(sbCommand.ToString)
        Return ExecuteOleDbQuery(sbCommand.ToString)

    End Function
    Public Function LookupAttribute(ByVal GroupID As Integer, ByVal Attr1 As String, ByVal Attr2 As String) As DataSet

        Dim sbCommand As New System.Text.StringBuilder

        sbCommand.Append("SELECT Attributes.GroupID, Attributes.Attr1, Attributes.Attr2, Attributes.Attr3, Attributes.AttrValue, Attributes.fldDesc, Attributes.EffectiveDate FROM Attributes")
        sbCommand.Append(" WHERE Attributes.GroupID = " & GroupID.ToString)
        sbCommand.Append(" AND Attributes.Attr1 = '" & Replace(Attr1, "'", "''") & "'")
        sbCommand.Append(" AND Attributes.Attr2 = '" & Replace(Attr2, "'", "''") & "'")


        'Retrieve results based on whether we work in disconnected (sql) or connected mode (oledb)
        If m_bRemote Then Return ExecuteSQLQuery(sbCommand.ToString)
        Return ExecuteOleDbQuery(sbCommand.ToString)

    End Function
    Public Function LookupAttribute(ByVal GroupID As Integer, ByVal Attr1 As String, ByVal Attr2 As String, Attr3 As String) As DataSet

        Dim sbCommand As New System.Text.StringBuilder

        sbCommand.Append("SELECT Attributes.GroupID, Attributes.Attr1, Attributes.Attr2, Attributes.Attr3, Attributes.AttrValue, Attributes.fldDesc, Attributes.EffectiveDate FROM Attributes")
        sbCommand.Append(" WHERE Attributes.GroupID = " & GroupID.ToString)
        sbCommand.Append(" AND Attributes.Attr1 = '" & Replace(Attr1, "'", "''") & "'")
        sbCommand.Append(" AND Attributes.Attr2 = '" & Replace(Attr2, "'", "''") & "'")
        sbCommand.Append(" AND Attributes.Attr3 = '" & Replace(Attr3, "'", "''") & "'")


        'Retrieve results based on whether we work in disconnected (sql) or connected mode (oledb)
        If m_bRemote Then Return ExecuteSQLQuery(sbCommand.ToString)
        Return ExecuteOleDbQuery(sbCommand.ToString)

    End Function


    Private Function ExecuteSQLQuery(ByVal Command As String) As DataSet

        Dim ds As New DataSet()

        'Create the SQLAdapter
        If m_SQLConnStr.Length > 0 Then
            ' The connection is opened and closed around each query, so it is not held open
            ' between calls. An empty connection string skips the query and returns a DataSet with
            ' no tables.
            m_SQLConn.Open()
            Try
                m_SQLDA = New SqlClient.SqlDataAdapter(Command, m_SQLConn)
                m_SQLDA.Fill(ds)
            Finally
                m_SQLConn.Close()
            End Try

        End If
        Return ds

    End Function


    Private Function ExecuteOleDbQuery(ByVal Command As String) As DataSet

        Dim ds As New DataSet
        ' The same pattern as the SQL path: one open, fill and close per call, and no tables when
        ' the connection string is empty.
        If m_OleDbConnStr.Length > 0 Then
            m_OleDbConn.Open()
            Try
                m_OleDbDA = New OleDb.OleDbDataAdapter(Command, m_OleDbConn)
                m_OleDbDA.Fill(ds)
            Finally
                m_OleDbConn.Close()
            End Try
        End If
        Return ds

    End Function

End Class
''' =======================================================================
''' <summary>
''' This class has a static method that returns an array of RatingRule 
''' objects given a set of criteria set in a RatingRuleLookupSettings
''' object. 
''' </summary>
''' =======================================================================
Public Class RatingHelperRoutines
    ''' ------------------------------------------------------------------
    ''' <summary>
    ''' ''' <para>The first parameter is a window object that corresponds to 
    ''' a base unit. This window contains a subunit (AWindows).</para>
    ''' <para>The second parameter is a question group object in the subunit.
    ''' It is expected that the question group is "Unit Type". The Question
    ''' group must have at least two questions: "DP Rule ID" and the "Rating
    ''' Type" question. </para>
    ''' </summary>
    ''' <param name="SourceWindow">Window object containing "Unit Type" questiongroup.</param>
    ''' <returns>String value corresponding to the "DP Rule ID" question</returns>
    ''' ------------------------------------------------------------------
    Public Shared Function GetRatingGroupName(ByVal SourceWindow As AWindow) As String
        'Purpose: Looks up the rating group from the unit type
        If SourceWindow IsNot Nothing Then
            Dim oUnitTypeGroup As QuestionGroup
            Dim oGroupNameQuestion As Question
            ' The group must be named exactly "Unit Type". A missing window, group or question
            ' falls through to the empty string.
            oUnitTypeGroup = SourceWindow.QuestionGroups("Unit Type")
            If oUnitTypeGroup IsNot Nothing Then
                oGroupNameQuestion = oUnitTypeGroup.Questions("DP Rule ID")
                If oGroupNameQuestion IsNot Nothing Then
                    Return oGroupNameQuestion.CurrentStringValue
                End If
            End If
        End If
        ' An empty string means no rule ID was found. LookupRatingRecords then compares it against
        ' RatingGroupName as an empty name.
        Return ""
    End Function
    Public Shared Function GetRatingType(ByVal SourceWindow As AWindow) As String
        'Purpose: Looks up the rating type from the unit type
        If SourceWindow IsNot Nothing Then
            Dim oUnitTypeGroup As QuestionGroup
            Dim oGroupNameQuestion As Question
            oUnitTypeGroup = SourceWindow.QuestionGroups("Unit Type")
            If oUnitTypeGroup IsNot Nothing Then
                oGroupNameQuestion = oUnitTypeGroup.Questions("Rating Type")
                If oGroupNameQuestion IsNot Nothing Then
                    Return oGroupNameQuestion.CurrentStringValue
                End If
            End If
        End If
        ' Same fallback as GetRatingGroupName: the empty string stands for a missing window, group
        ' or "Rating Type" question.
        Return ""
    End Function

    ''' ------------------------------------------------------------------
    ''' <summary>
    ''' <para>This procedure finds a question that corresponds to the rating
    ''' requirement. The second parameter is a RatingRuleRequirement object
    ''' and exposes a questiongroupname and a questionname, to identify the 
    ''' question to find.</para>
    ''' <para> This procedure is called recursively, calling for any subunits
    ''' of the current unit. This essentially performs a depth-first search
    ''' for the question name, so that considerations are given to sub-objects.</para>
    ''' <para>All questions having a name equal to the questionname value will be 
    ''' returned by this function.</para>
    ''' </summary>
    ''' <param name="SourceWindow">Source unit to search for the question</param>
    ''' <param name="RuleRequirement">Rating Requirement object identifying the question.</param>
    ''' ------------------------------------------------------------------
    Public Shared Function FindRatingRequirementQuestion(ByVal SourceWindow As AWindow, ByVal RuleRequirement As RatingRuleRequirement) As QuestionList
        Dim RequirementQuestions As New QuestionList
        Dim oQuestionGroup As QuestionGroup
        Dim oQuestion As Question
        If SourceWindow IsNot Nothing Then
            ' An empty group or question name skips the lookup on this unit, but the recursion
            ' into subunits still happens. RuleRequirement must not be Nothing.
            If Len(RuleRequirement.QuestionGroupName) > 0 Then
                oQuestionGroup = SourceWindow.QuestionGroups(RuleRequirement.QuestionGroupName)
                If oQuestionGroup IsNot Nothing Then
                    If Len(RuleRequirement.QuestionName) > 0 Then
                        oQuestion = oQuestionGroup.Questions(RuleRequirement.QuestionName)
                        If oQuestion IsNot Nothing Then
                            RequirementQuestions.Add(oQuestion)
                        End If
                    End If
                End If
            End If
            Dim oSubunit As AWindow
            ' The search is depth-first and pre-order. The current unit's match comes before any
            ' subunit's matches, and each unit can add at most one question.
            For Each oSubunit In SourceWindow.SubUnits
                RequirementQuestions.AddRange(FindRatingRequirementQuestion(oSubunit, RuleRequirement))
            Next
        End If
        ' An empty list means no unit in the tree has the question.
        Return RequirementQuestions
    End Function

    ''' ------------------------------------------------------------------
    ''' <summary>
    ''' <para>This method takes the rule requirement and the resulting
    ''' question object, and determines if the requirement is applied.
    ''' In the application of this method, we are determining whether the
    ''' question's answer "matches" the answer of the rule requirement object.</para>
    ''' </summary>
    ''' <param name="SourceWindow">The window object we're checking against.</param>
    ''' <param name="RatingRule">Rating rule that we are running.</param>
    ''' <param name="RuleRequirement">The Rule Requirement that we are testing for.</param>
    ''' <param name="RequiredQuestion">The Question object drived from the
    ''' FindRatingRequirementQuestion procedure.</param>
    ''' <returns>Boolean value. True if the requirement is satisfied.</returns>
    ''' ------------------------------------------------------------------
    Public Shared Function IsRatingRequirementApplied(ByVal SourceWindow As AWindow, ByVal RatingRule As RatingRule, ByVal RuleRequirement As RatingRuleRequirement, ByVal RequiredQuestion As Question) As Boolean
        ' Question types other than DECIMAL, STRING, MULTICHOICE and CHOICECOUNT match no case and
        ' always count as satisfied.
        Dim bApplied As Boolean = True 'set initial value to true, until we find a disqualifier
        Dim sTestAnswer As String = ""
        Dim fTestValue As Single = Nothing
        Select Case RequiredQuestion.QuestionType
            Case QuestionTypes.DECIMAL
                fTestValue = RequiredQuestion.CurrentFloatValue
                ' Decimal answers must be exactly equal, with no tolerance, so 2.5 matches only an
                ' answer that converts to exactly 2.5.
                If fTestValue <> CSng(RuleRequirement.AnswerName) Then
                    bApplied = False
                End If
            Case QuestionTypes.STRING
                sTestAnswer = RequiredQuestion.CurrentStringValue
                If sTestAnswer <> RuleRequirement.AnswerName Then
                    bApplied = False
                End If
            Case QuestionTypes.MULTICHOICE, QuestionTypes.CHOICECOUNT
                'scan and find the answer object
                If RequiredQuestion.CurrentAnswer IsNot Nothing Then
                    ' Choice questions are matched on the answer's BackendName, not on its
                    ' displayed text.
                    If RequiredQuestion.CurrentAnswer.BackendName <> RuleRequirement.AnswerName Then
                        bApplied = False
                    End If
                Else
                    ' A choice question with no current answer always fails the requirement.
                    bApplied = False
                End If
        End Select
        Return bApplied
    End Function

    ''' ------------------------------------------------------------------
    ''' <summary>
    ''' Helper function to determine if the current answer
    ''' on the question reads as a float instead of a string, and returns 
    ''' the value accordingly.
    ''' </summary>
    ''' ------------------------------------------------------------------
    Public Shared Function GetQuestionFloatValue(ByVal SourceWindow As AWindow, ByVal QuestionGroupName As String, ByVal QuestionName As String) As Single
        If SourceWindow IsNot Nothing Then
            Dim oQuestionGroup As QuestionGroup
            Dim oQuestion As Question
            oQuestionGroup = SourceWindow.QuestionGroups(QuestionGroupName)
            If oQuestionGroup IsNot Nothing Then
                oQuestion = oQuestionGroup.Questions(QuestionName)
                If oQuestion IsNot Nothing Then
                    ' MULTICHOICE and DECIMAL questions return CurrentFloatValue directly. Every
                    ' other type is read as text and parsed.
                    Select Case oQuestion.QuestionType
                        Case QuestionTypes.MULTICHOICE, QuestionTypes.DECIMAL
                            Return oQuestion.CurrentFloatValue
                        Case Else
                            'Try parsing the value as numeric.
                            Dim sValue As String
                            sValue = oQuestion.CurrentStringValue
                            If Len(sValue) > 0 Then
                                ' IsNumeric and CSng both follow the current culture, so "12.5"
                                ' gives 12.5 under a culture that uses a dot as its decimal
                                ' separator.
                                If IsNumeric(sValue) Then
                                    Return CSng(sValue)
                                End If
                            End If
                    End Select
                End If
            End If
        End If
        ' -1 is returned when the window, group or question is missing, or when a text answer is
        ' empty or not numeric. Callers cannot tell this from an answer that really is -1.
        Return -1
    End Function
    ''' ------------------------------------------------------------------
    ''' <summary>
    ''' This procedure retrieves rating objects given a rating group and type,
    ''' in addition to minimum positive, negative and overall rating results.
    ''' The returned objects are sorted in order of best to poorest, based upon
    ''' the comparison type designated in the oRatingSettings parameter.
    ''' </summary>
    ''' <param name="CurrentRatingSettings">Object containing various criteria
    ''' for looking up ratings</param>
    ''' <returns>A sorted array of Rating rule objects according to the criteria
    ''' specified in the CurrentRatingSettings object.</returns>
    ''' ------------------------------------------------------------------
    Public Shared Function LookupRatingRecords(ByVal CurrentRatingSettings As RatingRuleLookupSettings) As RatingRuleCollection
        Dim sb As New StringBuilder
        Dim arRatingRule As RatingRuleCollection
        arRatingRule = New RatingRuleCollection
        With CurrentRatingSettings
            'Build sql query joining data between RatingRules, RatingGroups and RatingTypes
            sb.Append("SELECT RatingRules.*, RatingGroups.RatingGroupName, RatingTypes.RatingTypeName, RatingTypes.DimensionType FROM RatingRules, RatingGroups, RatingTypes")
            sb.Append(" WHERE ")
            sb.Append("RatingRules.RatingGroupID = RatingGroups.RatingGroupID")
            sb.Append(" AND ")
            sb.Append("RatingRules.RatingTypeID = RatingTypes.RatingTypeID")
            sb.Append(" AND ")
            ' Apostrophes in the type and group names are doubled so the names stay literal inside
            ' the quoted SQL.
            sb.Append("RatingTypes.RatingTypeName = '" & Replace(.RatingType, "'", "''") & "'")
            sb.Append(" AND ")
            sb.Append("RatingGroups.RatingGroupName = '" & Replace(.RatingGroupName, "'", "''") & "'")
            sb.Append(" AND ")
            ' Each minimum is written in invariant culture format before it reaches the SQL, so
            ' fractional minimums are kept as given. MinimumOverallRating 2.5 filters on >= 2.5.
            sb.Append("RatingTypes.DimensionType = " & CInt(.DimensionType))
            'This criteria determines whether we accept the rule, based on its overall score.
            sb.Append(" AND ")
            sb.Append("RatingRules.OverallRating >= " & .MinimumOverallRating.ToString(System.Globalization.CultureInfo.InvariantCulture))
            'This criteria determines whether we accept the rule based on the its positive score.
            sb.Append(" AND ")
            sb.Append("RatingRules.PositiveValue >= " & .MinimumPositiveRating.ToString(System.Globalization.CultureInfo.InvariantCulture))
            'This criteria determines whether we accept the rule based on the its negative score.
            sb.Append(" AND ")
            ' These score filters run in the database. The size filter below runs in code after
            ' the rows come back, because the unit's width and height are compared against each
            ' rule's range.
            sb.Append("RatingRules.NegativeValue >= " & .MinimumNegativeRating.ToString(System.Globalization.CultureInfo.InvariantCulture))
            'Sort the rules (designed here so that larger negative numbers roll up top).
            'the responsibility 
            'to determine whether to "flag" that negative value as a liability stays with
            'the calling program.)
            sb.Append(" ORDER BY ")
            'Determine the selection and sorting of plans based upon the comparison method,
            'as defined by the RatingComparisonTypes enumerator. 
            Select Case CurrentRatingSettings.RatingComparisonType
                ' DESC on NegativeValue puts values nearer zero first: a rule with NegativeValue
                ' -1 sorts ahead of one with -5. Ties fall through to the next column.
                Case RatingComparisonType.POSITIVE_NEGATIVE
                    'Positive to negative compare method means that the best results float 
                    'to the top based upon where the positive and negative results are closest to
                    'being equal. (sort negative descending, positive descending)
                    sb.Append(" RatingRules.NegativeValue DESC, RatingRules.PositiveValue DESC")
                Case RatingComparisonType.NEGATIVE_POSITIVE
                    'Negative to positive is the opposite. In this case, we prefer plans
                    'with negative values as close to zero as possible. 
                    sb.Append("RatingRules.PositiveValue DESC, RatingRules.NegativeValue  DESC")
                Case RatingComparisonType.OVERALL_NEGATIVE_POSITIVE
                    'This method rolls the rules with best overall weighted score to the top.
                    sb.Append("RatingRules.OverallRating DESC, RatingRules.NegativeValue DESC, RatingRules.PositiveValue DESC")
                Case RatingComparisonType.OVERALL_POSITIVE_NEGATIVE
                    'This method rolls the rules with the best overall weighted score to the top.
                    sb.Append("RatingRules.OverallRating DESC,RatingRules.PositiveValue DESC, RatingRules.NegativeValue  DESC")
                ' Any unrecognised comparison type gets the same ordering as POSITIVE_NEGATIVE.
                Case Else
                    'Default to positive negative
                    sb.Append(" RatingRules.NegativeValue DESC, RatingRules.PositiveValue DESC")
            End Select

            ' Without a source window there is no library to query through, so an empty collection
            ' is returned and no SQL runs.
            If .SourceWindow IsNot Nothing Then
                Dim oDataAccess As New PKDataAccess(.SourceWindow.LibraryObject)
                Dim ds As DataSet
                ds = oDataAccess.ExecuteQuery(sb.ToString)
                oDataAccess.Dispose()
                'Examine the rule results, validating the window against it.
                Dim dt As DataTable
                Dim dr As DataRow
                Dim oRule As RatingRule
                ' An empty connection string yields a DataSet with no tables. That case and a
                ' query with no rows both end with an empty collection.
                If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
                    dt = ds.Tables(0)
                    'Test each rule for the correct width and height.
                    For Each dr In dt.Rows
                        ' Each rule built with a library runs its own requirement and rating type
                        ' lookups. These go through the PropertyBag cache, so rules sharing a
                        ' requirement group or type query the database only once.
                        oRule = New RatingRule(dr, .SourceWindow.LibraryObject)
                        'begin filtering rules that "can" be used for this unit
                        If oRule.MaxWidth >= .UnitWidth AndAlso oRule.MaxHeight >= .UnitHeight AndAlso oRule.MinWidth <= .UnitWidth AndAlso oRule.MinHeight <= .UnitHeight Then
                            ' Rows are added in the order the query returned them, so the ORDER BY
                            ' ranking carries into the collection. The size filter only removes
                            ' entries and never reorders them.
                            arRatingRule.Add(oRule)
                        End If
                    Next
                End If
            End If
        End With
        Return arRatingRule
    End Function

    ''' ------------------------------------------------------------------
    ''' <summary>
    ''' This method returns a collection of rating types based on
    ''' the rule name, supplied by the RuleName parameter.
    ''' </summary>
    ''' <returns>Collection of unique rating types.</returns>
    ''' ------------------------------------------------------------------
    Public Shared Function LookupUniqueRatingTypes(ByVal RuleName As String, ByVal oLibrary As MIREVELLibrary) As RatingTypeCollection
        Dim oDataAccess As New PKDataAccess(oLibrary)
        Dim arRatingTypes As New RatingTypeCollection
        Dim ds As DataSet
        Dim sCommand As String
        ' DISTINCT runs over type ID, type name and group name. With the group name fixed by the
        ' WHERE clause, this gives one row per rating type ID. Two IDs that share a name still
        ' produce two entries.
        sCommand = "SELECT DISTINCT RatingRules.RatingTypeID, RatingTypes.RatingTypeName, RatingGroups.RatingGroupName " & _
            "FROM RatingRules, RatingTypes, RatingGroups " & _
            "WHERE RatingTypes.RatingTypeId = RatingRules.RatingTypeID " & _
            "AND RatingRules.RatingGroupID = RatingGroups.RatingGroupID " & _
            "AND RatingGroups.RatingGroupName = '" & Replace(RuleName, "'", "''") & "'"
        ds = oDataAccess.ExecuteQuery(sCommand)
        oDataAccess.Dispose()
        If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
            Dim dr As DataRow
            For Each dr In ds.Tables(0).Rows
                ' Each row triggers a separate RatingType lookup by its trimmed name. These
                ' lookups are cached per name in the library's PropertyBag.
                arRatingTypes.Add(New RatingType(dr("RatingTypeName").ToString.Trim, oLibrary))
            Next
        End If
        Return arRatingTypes
    End Function
End Class
''' =======================================================================
''' <summary>
''' This class wraps data from the corresponding Rating Types table from 
''' paradigm plus. The class also exposes methods to lookup data based on 
''' certain criterea.
''' </summary>
''' =======================================================================
Public Class RatingType
    Private _sRatingType As String
    Private _eLookupType As RatingLookupType
    Private _eComparisonType As RatingComparisonType
    Private _sRatingTypeDescription As String
    Private _eDimensionType As RatingDimensionType
    ''' ------------------------------------------------------------------
    ''' <summary>
    ''' String value of the rating type.
    ''' </summary>
    ''' ------------------------------------------------------------------
    Public Property RatingType() As String
        Get
            Return _sRatingType
        End Get
        Set(ByVal value As String)
            _sRatingType = value
        End Set
    End Property

    ''' ------------------------------------------------------------------
    ''' <summary>
    ''' This property designates the way related ratings will be looked up
    ''' during a linked rating strategy.
    ''' </summary>
    ''' ------------------------------------------------------------------
    Public Property LookupType() As RatingLookupType
        Get
            Return _eLookupType
        End Get
        Set(ByVal value As RatingLookupType)
            _eLookupType = value
        End Set
    End Property

    ''' ------------------------------------------------------------------
    ''' <summary>
    ''' This property determines how multiple rule results will be compared
    ''' and sorted, and best matches selected from a set.
    ''' </summary>
    ''' ------------------------------------------------------------------
    Public Property ComparisonType() As RatingComparisonType
        Get
            Return _eComparisonType
        End Get
        Set(ByVal value As RatingComparisonType)
            _eComparisonType = value
        End Set
    End Property
    ''' ------------------------------------------------------------------
    ''' <summary>
    ''' This property describes how to measure the given rating rule.
    ''' </summary>
    ''' ------------------------------------------------------------------
    Public Property DimensionType() As RatingDimensionType
        Get
            Return _eDimensionType
        End Get
        Set(ByVal value As RatingDimensionType)
            _eDimensionType = value
        End Set
    End Property

    ''' ------------------------------------------------------------------
    ''' <summary>
    ''' Default constructor
    ''' </summary>
    ''' ------------------------------------------------------------------
    Public Sub New()

    End Sub
    ''' ------------------------------------------------------------------
    ''' <summary>
    ''' Overload constructor taking the rating type (string value) and a
    ''' MIREVEL PK Library object.
    ''' </summary>
    ''' <param name="aRatingType">String literal of the rating type.</param>
    ''' <param name="oLibrary">MIREVEL PK Library Object.</param>
    ''' ------------------------------------------------------------------
    Public Sub New(ByVal aRatingType As String, ByVal oLibrary As AVSAPKLibrary)
        ' An AVSAPKLibrary is unwrapped to its LibraryObject. Both overloads end up caching in the
        ' same MIREVELLibrary PropertyBag.
        LookupRatingTypeData(aRatingType, oLibrary.LibraryObject)
    End Sub
    ''' ------------------------------------------------------------------
    ''' <summary>
    ''' Overload constructor taking the rating type (string value) and a
    ''' Paradigm Plus (MIREVEL PK) Library object.
    ''' </summary>
    ''' <param name="aRatingType">String literal of the rating type.</param>
    ''' <param name="oLibrary">Paradigm Plus or MIREVEL PK Library Object.</param>
    ''' ------------------------------------------------------------------
    Public Sub New(ByVal aRatingType As String, ByVal oLibrary As MIREVELLibrary)
        LookupRatingTypeData(aRatingType, oLibrary)
    End Sub
    ''' ------------------------------------------------------------------
    ''' <summary>
    ''' Overload constructor taking the Rating Type ID (numeric value) and a
    ''' Paradigm Plus (MIREVEL PK) Library object.
    ''' </summary>
    ''' <param name="aRatingTypeID">Numeric Rating Type ID</param>
    ''' <param name="oLibrary">Paradigm Plus or MIREVEL PK Library Object.</param>
    ''' ------------------------------------------------------------------
    Public Sub New(ByVal aRatingTypeID As Integer, ByVal oLibrary As MIREVELLibrary)
        LookupRatingTypeData(aRatingTypeID, oLibrary)
    End Sub
    ''' ------------------------------------------------------------------
    ''' <summary>
    ''' Overload constructor taking a data row object containing rating
    ''' type data.
    ''' </summary>
    ''' <param name="RatingTypeRecord">DataRow containing the rating type
    ''' data.</param>
    ''' ------------------------------------------------------------------
    Public Sub New(ByVal RatingTypeRecord As DataRow)
        LoadRatingTypeData(RatingTypeRecord)
    End Sub

    ''' ------------------------------------------------------------------
    ''' <summary>
    ''' Procedure to look up rating type information based on the rating
    ''' type string value.
    ''' </summary>
    ''' <param name="aRatingType">Rating Type string value</param>
    ''' <param name="oLibrary">MIREVELLibrary Object</param>
    ''' <returns>Boolean value: True on success.</returns>
    ''' ------------------------------------------------------------------
    Public Function LookupRatingTypeData(ByVal aRatingType As String, ByVal oLibrary As MIREVELLibrary) As Boolean

        Dim oDataAccess As New PKDataAccess(oLibrary)
        Dim ds As DataSet
        Dim dt As DataTable = Nothing
        Dim oResult As Object
        ' The query text doubles as the cache key. Lookups by name and by ID therefore cache
        ' separately, even when they hit the same RatingTypes row.
        Dim sCommand As String = "SELECT * FROM RatingTypes WHERE RatingTypeName = '" & Replace(aRatingType, "'", "''") & "'"
        'Check in the global property bag for a predefined datatable with the
        'rating type
        If oLibrary.PropertyBag().ContainsKey(sCommand) Then
            'use the cached copy
            oResult = oLibrary.PropertyBag(sCommand)
            If oResult IsNot Nothing Then dt = CType(oResult, DataTable)
        Else
            'otherwise, execute a normal lookup.
            ds = oDataAccess.ExecuteQuery(sCommand)
            If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
                ' The table is cached before it is known to have rows. An empty result is
                ' therefore remembered too, and later lookups return False without querying again.
                dt = ds.Tables(0)
                'Add the datatable to the dictionary
                oLibrary.PropertyBag.Add(sCommand, dt)
            End If
        End If
        oDataAccess.Dispose()
        'Load the first record found.
        If dt IsNot Nothing Then
            Dim dr As DataRow
            ' Only the first row is loaded and the method then returns True. An empty table
            ' returns False and leaves every field unchanged.
            For Each dr In dt.Rows
                LoadRatingTypeData(dr)
                Return True
            Next
        End If
        Return False
    End Function

    Public Function LookupRatingTypeData(ByVal aRatingType As Integer, ByVal oLibrary As MIREVELLibrary) As Boolean

        Dim oDataAccess As New PKDataAccess(oLibrary)
        Dim ds As DataSet
        Dim dt As DataTable = Nothing
        Dim oResult As Object
        ' The ID is concatenated as a number. Its text is part of the cache key, so ID 7 always
        ' reuses the same entry.
        Dim sCommand As String = "SELECT * FROM RatingTypes WHERE RatingTypeID = " & aRatingType & ""
        'Check in the global property bag for a predefined datatable with the
        'rating type
        If oLibrary.PropertyBag().ContainsKey(sCommand) Then
            'use the cached copy
            oResult = oLibrary.PropertyBag(sCommand)
            If oResult IsNot Nothing Then dt = CType(oResult, DataTable)
        Else
            'otherwise, execute a normal lookup.
            ds = oDataAccess.ExecuteQuery(sCommand)
            If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
                dt = ds.Tables(0)
                'Add the datatable to the dictionary
                oLibrary.PropertyBag.Add(sCommand, dt)
            End If
        End If
        oDataAccess.Dispose()
        'Load the first record found.
        If dt IsNot Nothing Then
            Dim dr As DataRow
            For Each dr In dt.Rows
                LoadRatingTypeData(dr)
                Return True
            Next
        End If
        Return False
    End Function

    ''' ------------------------------------------------------------------
    ''' <summary>
    ''' Method to load current propteries based on a rating type data
    ''' record.
    ''' </summary>
    ''' <param name="RatingTypeRecord">DataRow containing rating type data.</param>
    ''' <returns>Boolean value: True on success.</returns>
    ''' ------------------------------------------------------------------
    Public Function LoadRatingTypeData(ByVal RatingTypeRecord As DataRow) As Boolean
        If RatingTypeRecord IsNot Nothing Then
            _sRatingType = ConvertToString(RatingTypeRecord, "RatingTypeName")
            ' A missing or null column gives 0, which is cast to the enum as its zero member.
            _eLookupType = CType(ConvertToNumber(RatingTypeRecord, "LookupType"), RatingLookupType)
            _eComparisonType = CType(ConvertToNumber(RatingTypeRecord, "RatingComparisonType"), RatingComparisonType)
            _sRatingTypeDescription = ConvertToString(RatingTypeRecord, "RatingDescription")
            _eDimensionType = CType(ConvertToNumber(RatingTypeRecord, "DimensionType"), RatingDimensionType)
            Return True
        End If
        Return False
    End Function

    ''' ------------------------------------------------------------------
    ''' <summary>
    ''' Helper function for converting it to a string value. 
    ''' </summary>
    ''' <param name="dRow">DataRow containing the data.</param>
    ''' <param name="ColName">Column name to access.</param>
    ''' <returns>String value.</returns>
    ''' ------------------------------------------------------------------
    Private Function ConvertToString(ByVal dRow As DataRow, ByVal ColName As String) As String
        ' A missing column and a DBNull both read as an empty string. ConvertToNumber then turns
        ' that into 0.
        If dRow.Table.Columns.Contains(ColName) Then
            If Not IsNothing(dRow(ColName)) AndAlso dRow.Item(ColName) IsNot System.DBNull.Value Then
                ' Values are trimmed, so padded fixed-width text columns compare equal to unpadded
                ' names.
                Return dRow.Item(ColName.ToString).ToString.Trim
            End If
        End If
        Return ""
    End Function

    ''' ------------------------------------------------------------------
    ''' <summary>
    ''' Helper function to convert the data in a named column to a float. 
    ''' </summary>
    ''' <param name="dRow">DataRow containing the data.</param>
    ''' <param name="ColName">Column name to access.</param>
    ''' <returns>Single float value. Returns zero if data can't be converted
    ''' to a numeric value.</returns>
    ''' ------------------------------------------------------------------
    Private Function ConvertToNumber(ByVal dRow As DataRow, ByVal ColName As String) As Single
        Dim sTemp As String
        sTemp = ConvertToString(dRow, ColName)
        ' The column value is converted to text and parsed back with CSng. Both steps use the
        ' current culture, so the round trip keeps its meaning under one culture.
        If Len(sTemp) > 0 Then
            Return CSng(sTemp)
        End If
        Return 0
    End Function
End Class
''' =======================================================================
''' <summary>
''' This class wraps data from the corresponding Rating Rules table from 
''' paradigm plus. The class also exposes methods to lookup data based on 
''' certain criterea.
''' </summary>
''' =======================================================================
Public Class RatingRule
    Private _iRatingGroupID As Integer
    Private _iRatingTypeID As Integer
    Private _oRatingType As RatingType
    Private _fPositiveRatingValue As Single
    Private _fNegativeRatingValue As Single
    Private _fOverallRatingValue As Single
    Private _eDimensionType As RatingDimensionType
    Private _iRatingRequirementGroupID As Integer
    Private _alRatingRuleRequirements As RatingRuleRequirementCollection


    Private _oPKLibrary As MIREVELLibrary
    Public MinWidth As Single
    Public MaxWidth As Single
    Public MinHeight As Single
    Public MaxHeight As Single
    Private _fRequirementWeight As Single
    Private _sDescriptionText As String

    Public Property RatingGroupID() As Integer
        Get
            Return _iRatingGroupID
        End Get
        Set(ByVal value As Integer)
            _iRatingGroupID = value
        End Set
    End Property

    Public Property RatingTypeID() As Integer
        Get
            Return _iRatingTypeID
        End Get
        Set(ByVal value As Integer)
            _iRatingTypeID = value
        End Set
    End Property

    Public Property oRatingType() As RatingType
        Get
            If _oRatingType Is Nothing Then
                ' Needs a rule constructed with a library. The New() and New(DataRow) constructors
                ' leave _oPKLibrary as Nothing.
                _oRatingType = New RatingType(_iRatingTypeID, _oPKLibrary)
            End If
            Return _oRatingType
        End Get
        Set(ByVal value As RatingType)
            _oRatingType = value
        End Set
    End Property

    ''' ------------------------------------------------------------------
    ''' <summary>
    ''' Represents the overall rating value
    ''' </summary>
    ''' ------------------------------------------------------------------
    Property OverallRatingValue() As Single
        Get
            Return _fOverallRatingValue
        End Get
        Set(ByVal value As Single)
            _fOverallRatingValue = value
        End Set
    End Property

    ''' ------------------------------------------------------------------
    ''' <summary>
    ''' Represents the positive rating value
    ''' </summary>
    ''' ------------------------------------------------------------------
    Property PositiveRatingValue() As Single
        Get
            Return _fPositiveRatingValue
        End Get
        Set(ByVal value As Single)
            _fPositiveRatingValue = value
        End Set
    End Property

    ''' ------------------------------------------------------------------
    ''' <summary>
    ''' Represents the negative rating value
    ''' </summary>
    ''' ------------------------------------------------------------------
    Property NegativeRatingValue() As Single
        Get
            Return _fNegativeRatingValue
        End Get
        Set(ByVal value As Single)
            _fNegativeRatingValue = value
        End Set
    End Property

    ''' ------------------------------------------------------------------
    ''' <summary>
    ''' Represents the dimension type used to compare ratings
    ''' </summary>
    ''' ------------------------------------------------------------------
    Property DimensionType() As RatingDimensionType
        Get
            Return _eDimensionType
        End Get
        Set(ByVal value As RatingDimensionType)
            _eDimensionType = value
        End Set
    End Property

    ''' ------------------------------------------------------------------
    ''' <summary>
    ''' Represents the rating requirement group this rule belongs to
    ''' and is used to filter rules based on the underlying requirements
    ''' </summary>
    ''' ------------------------------------------------------------------
    Property RatingRequirementGroupID() As Integer
        Get
            Return _iRatingRequirementGroupID
        End Get
        Set(ByVal value As Integer)
            _iRatingRequirementGroupID = value
        End Set
    End Property

    ''' ------------------------------------------------------------------
    ''' <summary>
    '''  Represents a group of requirements that make up a specific rule 
    ''' </summary>
    ''' ------------------------------------------------------------------
    Property RatingRuleRequirements() As RatingRuleRequirementCollection
        Get
            ' The list is created on first read, so callers never receive Nothing, even before
            ' requirements are loaded.
            If _alRatingRuleRequirements Is Nothing Then
                _alRatingRuleRequirements = New RatingRuleRequirementCollection
            End If
            Return _alRatingRuleRequirements
        End Get
        Set(ByVal value As RatingRuleRequirementCollection)
            _alRatingRuleRequirements = value
        End Set
    End Property

    Property RequirementWeight() As Single
        Get
            Return _fRequirementWeight
        End Get
        Set(ByVal value As Single)
            _fRequirementWeight = value
        End Set
    End Property

    ''' ------------------------------------------------------------------
    ''' <summary>
    ''' DescriptionText returned if this is the best fit for window
    ''' reporting.
    ''' </summary>
    ''' ------------------------------------------------------------------
    Property DescriptionText() As String
        Get
            Return _sDescriptionText
        End Get
        Set(ByVal value As String)
            _sDescriptionText = value
        End Set
    End Property

    Public Sub New()
        'default constructor
    End Sub
    ''' <summary>
    ''' No library is stored here, so requirements are not loaded and oRatingType cannot load lazily
    ''' on this instance.
    ''' </summary>
    Public Sub New(ByVal RatingRuleRecord As DataRow)
        LoadDataRow(RatingRuleRecord)
    End Sub
    Public Sub New(ByVal RatingRuleRecord As DataRow, ByVal oLibrary As AVSAPKLibrary)
        Initialize(RatingRuleRecord, oLibrary.LibraryObject)
    End Sub
    Public Sub New(ByVal RatingRuleRecord As DataRow, ByVal oLibrary As MIREVELLibrary)
        Initialize(RatingRuleRecord, oLibrary)
    End Sub
    Private Sub Initialize(ByVal RatingRuleRecord As DataRow, ByVal oLibrary As MIREVELLibrary)
        LoadDataRow(RatingRuleRecord)
        _oPKLibrary = oLibrary
        'Ignore rating type if requirement group id <= 0
        If _iRatingRequirementGroupID > 0 Then
            ' With a requirement group ID of 0 or less, no requirements load and the rating type
            ' is not fetched here. DimensionType then stays at its default of 0, and oRatingType
            ' loads lazily by ID on first read.
            LoadRatingRuleRequirements(oLibrary)
            _oRatingType = New RatingType(_iRatingTypeID, oLibrary)
            ' This is the only place a rule's DimensionType is set from data. LoadDataRow does not
            ' read the DimensionType column even though the rule query selects it.
            _eDimensionType = _oRatingType.DimensionType
        End If
    End Sub
    ''' ------------------------------------------------------------------
    ''' <summary>
    ''' Loads the initial values from a rating rule datarow.
    ''' </summary>
    ''' ------------------------------------------------------------------
    Public Function LoadDataRow(ByVal oRatingruleRecord As DataRow) As Boolean
        If oRatingruleRecord IsNot Nothing Then
            ' Integer fields take the Single result through implicit conversion, which rounds half
            ' to even. A stored 2.5 becomes 2 and 3.5 becomes 4. A missing or null column gives 0.
            _iRatingGroupID = ConvertToNumber(oRatingruleRecord, "RatingGroupID")
            _iRatingTypeID = ConvertToNumber(oRatingruleRecord, "RatingTypeID")
            _fOverallRatingValue = ConvertToNumber(oRatingruleRecord, "OverallRating")
            _fPositiveRatingValue = ConvertToNumber(oRatingruleRecord, "PositiveValue")
            _fNegativeRatingValue = ConvertToNumber(oRatingruleRecord, "NegativeValue")
            ' A missing size column loads as 0. For MinWidth or MinHeight, 0 means no lower limit
            ' in the size filter.
            MinWidth = ConvertToNumber(oRatingruleRecord, "MinWidth")
            MaxWidth = ConvertToNumber(oRatingruleRecord, "MaxWidth")
            MinHeight = ConvertToNumber(oRatingruleRecord, "MinHeight")
            MaxHeight = ConvertToNumber(oRatingruleRecord, "MaxHeight")
            ' A value of 0 here makes Initialize skip loading requirements and the rating type.
            _iRatingRequirementGroupID = ConvertToNumber(oRatingruleRecord, "RatingRequirementGroupID")
            _sDescriptionText = ConvertToString(oRatingruleRecord, "DescriptionText")
            Return True
        End If
        Return False
    End Function

    ''' ------------------------------------------------------------------
    ''' <summary>
    ''' Overload for PK lib object
    ''' </summary>
    ''' ------------------------------------------------------------------
    Public Sub LoadRatingRuleRequirements(ByVal oLibrary As AVSAPKLibrary)
        LoadRatingRuleRequirements(oLibrary.LibraryObject)
    End Sub
    Public Sub LoadRatingRuleRequirements(ByVal oLibrary As MIREVELLibrary)
        ' With no library there is no way to query, so the requirement list is left untouched.
        If oLibrary Is Nothing Then
            Exit Sub
        End If
        Dim oDataAccess As New PKDataAccess(oLibrary)
        Dim dt As DataTable = Nothing
        Dim oResult As Object
        'Init arraylist
        If _alRatingRuleRequirements Is Nothing Then _alRatingRuleRequirements = New RatingRuleRequirementCollection

        Dim sCommand As String
        ' The SQL text itself is the PropertyBag key. It embeds the group ID, so each requirement
        ' group gets its own cached table, and any caller building the identical string shares it.
        sCommand = "select rr.*, rg.weight from ratingRuleRequirements as rr, RatingRequirementGroups as rg"
        sCommand &= " WHERE rr.ratingRequirementGroupID = rg.ratingRequirementGroupID and rg.RatingRequirementGroupID = " & _
            _iRatingRequirementGroupID & ""

        'Check in the global property bag for a predefined datatable with the
        'rating rules
        If oLibrary.PropertyBag().ContainsKey(sCommand) Then
            'use the cached copy
            oResult = oLibrary.PropertyBag(sCommand)
            ' A key that is present but holds Nothing leaves dt as Nothing, so no requirements
            ' load and no query is retried.
            If oResult IsNot Nothing Then dt = CType(oResult, DataTable)
        Else
            'otherwise, execute a normal lookup.
            Dim ds As DataSet = oDataAccess.ExecuteQuery(sCommand)
            If ds IsNot Nothing AndAlso ds.Tables.Count > 0 Then
                dt = ds.Tables(0)
                'Add the datatable to the globaldatatable dictionary
                oLibrary.PropertyBag.Add(sCommand, dt)
            End If
        End If
        oDataAccess.Dispose()
        If dt IsNot Nothing Then
            For Each dr As DataRow In dt.Rows
                ' Requirements are appended to whatever the list already holds, because the list
                ' is never cleared here. Calling this again for the same rule adds the same
                ' requirements a second time.
                _alRatingRuleRequirements.Add(New RatingRuleRequirement(dr))
                ' The weight is overwritten on every row, so it ends up holding the last row's
                ' Weight. Every row joins to the same requirement group, so the value is the same
                ' on each row. An empty result leaves the previous weight in place (0 on a fresh
                ' rule).
                _fRequirementWeight = ConvertToNumber(dr, "Weight")
            Next
        End If
    End Sub

    ''' ------------------------------------------------------------------
    ''' <summary>
    ''' Helper function for converting it to a string value. 
    ''' </summary>
    ''' <param name="dRow">DataRow containing the data.</param>
    ''' <param name="ColName">Column name to access.</param>
    ''' <returns>String value.</returns>
    ''' ------------------------------------------------------------------
    Private Function ConvertToString(ByVal dRow As DataRow, ByVal ColName As String) As String
        If dRow.Table.Columns.Contains(ColName) Then
            If Not IsNothing(dRow(ColName)) AndAlso dRow.Item(ColName) IsNot System.DBNull.Value Then
                Return dRow.Item(ColName.ToString).ToString.Trim
            End If
        End If
        Return ""
    End Function

    ''' ------------------------------------------------------------------
    ''' <summary>
    ''' Helper function to convert the data in a named column to a float. 
    ''' </summary>
    ''' <param name="dRow">DataRow containing the data.</param>
    ''' <param name="ColName">Column name to access.</param>
    ''' <returns>Single float value. Returns zero if data can't be converted
    ''' to a numeric value.</returns>
    ''' ------------------------------------------------------------------
    Private Function ConvertToNumber(ByVal dRow As DataRow, ByVal ColName As String) As Single
        Dim sTemp As String
        sTemp = ConvertToString(dRow, ColName)
        If Len(sTemp) > 0 Then
            Return CSng(sTemp)
        End If
        Return 0
    End Function
End Class


''' =======================================================================
''' <summary>
''' Wrapper class for RatingGroup collection
''' </summary>
''' =======================================================================
Public Class RatingGroups
    Inherits Dictionary(Of Integer, String)

    Public Sub New()
        'default constructor
    End Sub

    ''' ------------------------------------------------------------------
    ''' <summary>
    ''' Overload constructor.
    ''' </summary>
    ''' <param name="RatingGroupRecords">Array of DataRow objects obtained
    ''' from a call into the Rating Groups table.</param>
    ''' ------------------------------------------------------------------
    Public Sub New(ByVal RatingGroupRecords() As DataRow)
        If RatingGroupRecords IsNot Nothing Then
            Dim dr As DataRow
            For Each dr In RatingGroupRecords
                AddRatingGroup(dr)
            Next
        End If
    End Sub

    ''' ------------------------------------------------------------------
    ''' <summary>
    ''' Method to add a Rating Group to the collection.
    ''' </summary>
    ''' <param name="oRatingGroupRecord">DataRow containing Rating Group
    ''' ID and Rating Group Name</param>
    ''' ------------------------------------------------------------------
    Public Sub AddRatingGroup(ByVal oRatingGroupRecord As DataRow)
        If oRatingGroupRecord IsNot Nothing Then
            ' The row value is converted to text, parsed as Single and then narrowed to Integer.
            Dim iRatingGroupID As Integer = ConvertToNumber(oRatingGroupRecord, "RatingGroupID")
            Dim sRatingGroupName As String = ConvertToString(oRatingGroupRecord, "RatingGroupname")
            ' Dictionary.Add throws on a repeated key, so two records with the same RatingGroupID
            ' make construction fail. Records without an ID column all map to key 0.
            MyBase.Add(iRatingGroupID, sRatingGroupName)
        End If
    End Sub

    ''' ------------------------------------------------------------------
    ''' <summary>
    ''' Helper function for converting it to a string value. 
    ''' </summary>
    ''' <param name="dRow">DataRow containing the data.</param>
    ''' <param name="ColName">Column name to access.</param>
    ''' <returns>String value.</returns>
    ''' ------------------------------------------------------------------
    Private Function ConvertToString(ByVal dRow As DataRow, ByVal ColName As String) As String
        If dRow.Table.Columns.Contains(ColName) Then
            If Not IsNothing(dRow(ColName)) AndAlso dRow.Item(ColName) IsNot System.DBNull.Value Then
                Return dRow.Item(ColName.ToString).ToString.Trim
            End If
        End If
        Return ""
    End Function

    ''' ------------------------------------------------------------------
    ''' <summary>
    ''' Helper function to convert the data in a named column to a float. 
    ''' </summary>
    ''' <param name="dRow">DataRow containing the data.</param>
    ''' <param name="ColName">Column name to access.</param>
    ''' <returns>Single float value. Returns zero if data can't be converted
    ''' to a numeric value.</returns>
    ''' ------------------------------------------------------------------
    Private Function ConvertToNumber(ByVal dRow As DataRow, ByVal ColName As String) As Single
        Dim sTemp As String
        sTemp = ConvertToString(dRow, ColName)
        If Len(sTemp) > 0 Then
            Return CSng(sTemp)
        End If
        Return 0
    End Function
End Class
