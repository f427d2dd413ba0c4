Imports Microsoft.VisualBasic
Imports System.Collections.Generic
Imports ZALDETIA.CommonLibrary
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text
Imports System.Math

''' <summary>
''' Helper class used to load and lookup RatingRule records
''' </summary>
Public Class RatingHelperRoutines

    ''' <summary>
    ''' A function to get the value of a Question that is related to a rating requirement.
    ''' 
    ''' This function always returns a float value.
    ''' </summary>
    ''' <param name="SourceWindow"></param>
    ''' <param name="QuestionGroupName"></param>
    ''' <param name="QuestionName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    <Obsolete("Replaced by SharedLibrary.QnAHelpers.GetQuestionFloatValue.")> _
    Public Shared Function GetQuestionFloatValue(ByVal SourceWindow As AWindow, ByVal QuestionGroupName As String, ByVal QuestionName As String) As Single
        ' This only forwards to the shared helper; all of its behaviour lives there.
        Return SharedLibrary.QnAHelpers.GetQuestionFloatValue(SourceWindow, QuestionGroupName, QuestionName)
    End Function

    ''' <summary>
    ''' Function looks at the values passed for the passed RatingRuleLookupSettings instance and returns an array of all
    ''' RatingRule records that match that criteria. The results are cached in the library's property bag.
    ''' </summary>
    ''' <param name="CurrentRatingSettings"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function LookupRatingRecords(ByVal CurrentRatingSettings As RatingRuleLookupSettings) As RatingRuleCollection

        Dim oRatingRuleCollection As RatingRuleCollection = Nothing

        'This proc uses a bunch of local variables because it loops thru and creates output.
        With CurrentRatingSettings

            ' With no SourceWindow the method returns Nothing rather than an empty collection.
            ' When LibraryObject is Nothing the query still runs, but nothing is cached.
            If Not .SourceWindow Is Nothing Then

                'Cache Name and Dictionary
                Dim sCacheName As String = "LookupRatingRecordsCache"
                Dim dCache As Dictionary(Of RatingRuleLookupSettings, RatingRuleCollection) = Nothing

                'Check for cache store, create if not found
                If Not .SourceWindow.LibraryObject Is Nothing Then
                    Dim oCacheObj As Object = SharedLibrary.GetPropertyBagItem(.SourceWindow.LibraryObject.PropertyBag, sCacheName)
                    If Not oCacheObj Is Nothing Then
                        ' If the property bag holds something under this name that is not this
                        ' dictionary type, TryCast gives Nothing and the entry is replaced below.
                        dCache = TryCast(oCacheObj, Dictionary(Of RatingRuleLookupSettings, RatingRuleCollection))
                    End If
                    If dCache Is Nothing Then
                        ' Cache keys are compared with RatingRuleLookupSettingComparer, so
                        ' settings that compare equal share one cached collection. Every such
                        ' caller gets the same collection instance back, not a copy.
                        dCache = New Dictionary(Of RatingRuleLookupSettings, RatingRuleCollection)(New RatingRuleLookupSettingComparer)
                        SharedLibrary.SetPropertyBagItem(.SourceWindow.LibraryObject.PropertyBag, sCacheName, dCache)
                    End If
                End If

                'Attempt to lookup cached rating rule collection
                If dCache Is Nothing OrElse Not dCache.TryGetValue(CurrentRatingSettings, oRatingRuleCollection) Then

                    'Create and begin populating the output
                    oRatingRuleCollection = New RatingRuleCollection()

                    Dim oPKDA As PKDataAccess = New PKDataAccess(.SourceWindow.LibraryObject)
                    Dim oRow As IDataReader
                    Dim oValue As Object
                    Dim iTemp As Integer
                    Dim fTemp As Single
                    Dim sTemp As String

                    'First, build lookup table of rating types for faster access.
                    'Begin with unique rating types (0= RatingTypeID; 1= LookupType; 2= RatingComparisonType)
                    Dim dRatingTypeLookup As Dictionary(Of Integer, RatingType) = New Dictionary(Of Integer, RatingType)
                    ' Several RatingTypeIDs may share one name and dimension; all of them are
                    ' collected. Columns are read by ordinal 0, 1 and 2, so keep this SELECT
                    ' order.
                    oRow = oPKDA.ExecuteReader("SELECT RatingTypeID,LookupType,RatingComparisonType FROM RatingTypes WHERE RatingTypeName = '" & SQLHelper.MakeSQLStatementSafeQuotesAllowed(.RatingType) & "' AND DimensionType = " & CInt(.DimensionType).ToString)
                    Try
                        If Not oRow Is Nothing Then
                            While oRow.Read
                                Dim oRatingType As New RatingType
                                'Copy the RatingType name into RatingType object
                                oRatingType.RatingType = .RatingType
                                oRatingType.DimensionType = .DimensionType

                                'Load up the LookupType and RatingComparisonType
                                oValue = oRow.Item(1)
                                ' A NULL LookupType or RatingComparisonType becomes the enum
                                ' member with value 0.
                                iTemp = 0
                                If oValue IsNot DBNull.Value Then
                                    iTemp = Convert.ToInt32(oValue)
                                End If
                                oRatingType.LookupType = CType(iTemp, RatingLookupType)

                                oValue = oRow.Item(2)
                                iTemp = 0
                                If oValue IsNot DBNull.Value Then
                                    iTemp = Convert.ToInt32(oValue)
                                End If
                                oRatingType.ComparisonType = CType(iTemp, RatingComparisonType)

                                'Save off the rating type
                                dRatingTypeLookup(Convert.ToInt32(oRow.Item(0))) = oRatingType
                            End While
                        End If
                    Finally
                        If Not oRow Is Nothing Then
                            oRow.Dispose()
                        End If
                    End Try

                    'Only continue if we found some rating types for this dimension/name
                    If dRatingTypeLookup.Count > 0 Then

                        'Use different table to store RequirementGroupID by RatingRule for later lookup
                        Dim dRatingRuleRequirementGroupID As New Dictionary(Of Integer, List(Of RatingRule))

                        'Identify all ratingrules, and get base data for each
                        Dim oTextBuff As StringBuilder
                        'Data fields:
                        '  - RatingGroupID
                        '  - RatingTypeID
                        '  - Max/MinWidth
                        '  - Max/MinHeight
                        '  - OverallRatingValue
                        '  - PositiveRatingValue
                        '  - NegativeRatingValue
                        '  - DescriptionText
                        '  - RatingRequirementGroupID
                        '  - OverallRatingMetric
                        '  - PositiveValueMetric
                        '  - NegativeValueMetric
                        '  - ExtraField
                        oTextBuff = New StringBuilder
                        ' Rows are read by ordinal 0 to 14 below, so the column order in this
                        ' SELECT must stay in step with the Item indexes.
                        oTextBuff.Append("SELECT RatingGroupID,RatingTypeID,MaxWidth,MaxHeight,MinWidth,MinHeight,OverallRating,PositiveValue,NegativeValue,DescriptionText,RatingRequirementGroupID")
                        oTextBuff.Append(", OverallRatingMetric, PositiveValueMetric, NegativeValueMetric, ExtraField")
                        oTextBuff.Append(" FROM RatingRules rr WHERE ")

                        oTextBuff.Append("RatingTypeID IN (")
                        'Make parameter value safe by converting to value (int)
                        Dim bAddComma As Boolean = False
                        ' The IDs are integers, so they go into the IN list without quoting. The
                        ' list is never empty because this block only runs when Count > 0.
                        For Each iTemp In dRatingTypeLookup.Keys
                            If bAddComma Then
                                oTextBuff.Append(",")
                            Else
                                bAddComma = True
                            End If
                            oTextBuff.Append(iTemp.ToString)
                        Next
                        ' Rules from every group with this name are included, since the subquery
                        ' can return more than one RatingGroupID.
                        oTextBuff.Append(") AND rr.RatingGroupID IN (SELECT rg.RatingGroupID FROM RatingGroups rg WHERE rg.RatingGroupName = '")

                        'Add in the RatingGroupName; making it SQL-safe
                        oTextBuff.Append(SQLHelper.MakeSQLStatementSafeQuotesAllowed(.RatingGroupName))
                        oTextBuff.Append("') AND OverallRating >= ")

                        'Make parameter value safe by converting to value (number, invariant culture)
                        oTextBuff.Append(.MinimumOverallRating.ToString(System.Globalization.CultureInfo.InvariantCulture))
                        oTextBuff.Append(" AND PositiveValue >= ")

                        'Make parameter value safe by converting to value (number, invariant culture)
                        oTextBuff.Append(.MinimumPositiveRating.ToString(System.Globalization.CultureInfo.InvariantCulture))
                        oTextBuff.Append(" AND NegativeValue >= ")

                        'Make parameter value safe by converting to value (number, invariant culture)
                        oTextBuff.Append(.MinimumNegativeRating.ToString(System.Globalization.CultureInfo.InvariantCulture))

                        Dim oParameters As List(Of PKDataAccessParameterInfo) = New List(Of PKDataAccessParameterInfo)

                        'Handle comparing and cleaning the Width and Height parameters
                        fTemp = Math.Max(.UnitWidth, 0F)
                        oTextBuff.Append(" AND (MaxWidth >= @UnitWidth - @SizeTolerance")
                        If fTemp = 0 Then
                            oTextBuff.Append(" OR MaxWidth IS NULL")
                        End If
                        oTextBuff.Append(") AND (MinWidth <= @UnitWidth + @SizeTolerance")
                        If fTemp > 0 Then
                            'The width must be >= 0, but not NULL, otherwise NULL is valid value
                            oTextBuff.Append(" OR MinWidth IS NULL")
                        End If
                        oParameters.Add(New PKDataAccessParameterInfo(DbType.Double, "@UnitWidth", fTemp))
                        ' @SizeTolerance is added only once and is shared by the height clauses
                        ' below. Adding it again with the height parameters would register the
                        ' same parameter name twice.
                        oParameters.Add(New PKDataAccessParameterInfo(DbType.Double, "@SizeTolerance", 0.001))

                        fTemp = Math.Max(.UnitHeight, 0F)
                        oTextBuff.Append(") AND (MaxHeight >= @UnitHeight - @SizeTolerance")
                        If fTemp = 0 Then
                            oTextBuff.Append(" OR MaxHeight IS NULL")
                        End If
                        oTextBuff.Append(") AND (MinHeight <= @UnitHeight + @SizeTolerance")
                        If fTemp > 0 Then
                            'The height must be >= 0, but not NULL, otherwise NULL is valid value
                            oTextBuff.Append(" OR MinHeight IS NULL")
                        End If
                        oTextBuff.Append(")")
                        oParameters.Add(New PKDataAccessParameterInfo(DbType.Double, "@UnitHeight", fTemp))

                        'Add in the sort direction
                        oTextBuff.Append(" ORDER BY ")

                        'Add in the ratingtype ordering
                        Select Case CurrentRatingSettings.RatingComparisonType
                            Case RatingComparisonType.NegativeFirst
                                oTextBuff.Append("NegativeValue DESC, PositiveValue DESC")

                            Case RatingComparisonType.PositiveFirst
                                oTextBuff.Append("PositiveValue DESC, NegativeValue DESC")

                            Case RatingComparisonType.OverallNegativePositive
                                oTextBuff.Append("OverallRating DESC, NegativeValue DESC, PositiveValue DESC")

                            Case RatingComparisonType.OverallPositiveNegative
                                oTextBuff.Append("OverallRating DESC, PositiveValue DESC, NegativeValue DESC")

                            Case Else
                                'By default, assume negative value is more important
                                oTextBuff.Append("NegativeValue DESC, PositiveValue DESC")

                        End Select

                        Dim oRatingRule As RatingRule
                        Dim oRatingType As RatingType

                        oRow = oPKDA.ExecuteReader(oTextBuff.ToString, oParameters)

                        Try
                            'Build up the rating rules that match this record set
                            If Not oRow Is Nothing Then
                                While oRow.Read
                                    oRatingRule = New RatingRule

                                    'Begin populating RatingRule with data.
                                    fTemp = 0F
                                    ' NULL size and rating columns are loaded as 0. A rule with no
                                    ' limit cannot be told apart from one whose limit is really 0
                                    ' once loaded.
                                    oValue = oRow.Item(2)
                                    If oValue IsNot DBNull.Value Then
                                        fTemp = Convert.ToSingle(oValue)
                                    End If
                                    oRatingRule.MaxWidth = fTemp

                                    fTemp = 0F
                                    oValue = oRow.Item(3)
                                    If oValue IsNot DBNull.Value Then
                                        fTemp = Convert.ToSingle(oValue)
                                    End If
                                    oRatingRule.MaxHeight = fTemp

                                    fTemp = 0F
                                    oValue = oRow.Item(4)
                                    If oValue IsNot DBNull.Value Then
                                        fTemp = Convert.ToSingle(oValue)
                                    End If
                                    oRatingRule.MinWidth = fTemp

                                    fTemp = 0F
                                    oValue = oRow.Item(5)
                                    If oValue IsNot DBNull.Value Then
                                        fTemp = Convert.ToSingle(oValue)
                                    End If
                                    oRatingRule.MinHeight = fTemp

                                    oRatingRule.RatingGroupID = Convert.ToInt32(oRow.Item(0))

                                    iTemp = Convert.ToInt32(oRow.Item(1))
                                    oRatingRule.RatingTypeID = iTemp

                                    'Set RatingType object from master list created above.
                                    oRatingType = New RatingType(dRatingTypeLookup(iTemp))
                                    oRatingRule.oRatingType = oRatingType

                                    'Copy the rating dimension into the rating rule object:
                                    oRatingRule.DimensionType = oRatingType.DimensionType

                                    fTemp = 0F
                                    oValue = oRow.Item(6)
                                    If oValue IsNot DBNull.Value Then
                                        fTemp = Convert.ToSingle(oValue)
                                    End If
                                    oRatingRule.OverallRatingValue = fTemp

                                    fTemp = 0F
                                    oValue = oRow.Item(7)
                                    If oValue IsNot DBNull.Value Then
                                        fTemp = Convert.ToSingle(oValue)
                                    End If
                                    oRatingRule.PositiveRatingValue = fTemp

                                    fTemp = 0F
                                    oValue = oRow.Item(8)
                                    If oValue IsNot DBNull.Value Then
                                        fTemp = Convert.ToSingle(oValue)
                                    End If
                                    oRatingRule.NegativeRatingValue = fTemp

                                    sTemp = String.Empty
                                    oValue = oRow.Item(9)
                                    If oValue IsNot DBNull.Value Then
                                        sTemp = oValue.ToString.Trim
                                    End If
                                    oRatingRule.DescriptionText = sTemp

                                    ' A NULL RatingRequirementGroupID is stored as 0, and the rule
                                    ' is not registered for the group lookups below. Such a rule
                                    ' therefore gets no RequirementWeight and no requirements from
                                    ' this method.
                                    iTemp = 0
                                    oValue = oRow.Item(10)
                                    If oValue IsNot DBNull.Value Then
                                        iTemp = Convert.ToInt32(oValue)

                                        'Save requirement by RatingRule for later lookup
                                        Dim oRuleList As List(Of RatingRule) = Nothing
                                        If dRatingRuleRequirementGroupID.TryGetValue(iTemp, oRuleList) = False Then
                                            oRuleList = New List(Of RatingRule)
                                            dRatingRuleRequirementGroupID(iTemp) = oRuleList
                                        End If
                                        oRuleList.Add(oRatingRule)
                                    End If

                                    oRatingRule.RatingRequirementGroupID = iTemp

                                    fTemp = 0F
                                    oValue = oRow.Item(11)
                                    If oValue IsNot DBNull.Value Then
                                        fTemp = Convert.ToSingle(oValue)
                                    End If
                                    oRatingRule.MetricOverallRatingValue = fTemp

                                    fTemp = 0F
                                    oValue = oRow.Item(12)
                                    If oValue IsNot DBNull.Value Then
                                        fTemp = Convert.ToSingle(oValue)
                                    End If
                                    oRatingRule.MetricPositiveRatingValue = fTemp

                                    fTemp = 0F
                                    oValue = oRow.Item(13)
                                    If oValue IsNot DBNull.Value Then
                                        fTemp = Convert.ToSingle(oValue)
                                    End If
                                    oRatingRule.MetricNegativeRatingValue = fTemp

                                    sTemp = String.Empty
                                    oValue = oRow.Item(14)
                                    If oValue IsNot DBNull.Value Then
                                        sTemp = oValue.ToString.Trim
                                    End If
                                    oRatingRule.ExtrField = sTemp

                                    'Save the rating rule
                                    oRatingRuleCollection.Add(oRatingRule)
                                End While
                            End If
                        Finally
                            If Not oRow Is Nothing Then
                                oRow.Dispose()
                            End If
                        End Try

                        'Assign RequirementWeights
                        If dRatingRuleRequirementGroupID.Count > 0 Then
                            ' This builds a comma-separated list of requirement group IDs. It is
                            ' never empty here, and the weight and requirement queries both reuse
                            ' it.
                            oTextBuff = New StringBuilder
                            bAddComma = False
                            For Each iTemp In dRatingRuleRequirementGroupID.Keys
                                If bAddComma Then
                                    oTextBuff.Append(",")
                                Else
                                    bAddComma = True
                                End If
                                oTextBuff.Append(iTemp.ToString)
                            Next

                            'Use string containing ids for next lookups
                            Dim sRuleGroupIDCSV As String = oTextBuff.ToString

                            'Build up the lookup buffer
                            oTextBuff = New StringBuilder

                            'Data fields:
                            '  - RequirementGroupID
                            '  - RequirementWeight
                            oTextBuff.Append("SELECT rrg.RatingRequirementGroupID,rrg.Weight ")
                            oTextBuff.Append("FROM RatingRequirementGroups rrg ")
                            oTextBuff.Append("WHERE rrg.RatingRequirementGroupID IN (")
                            oTextBuff.Append(sRuleGroupIDCSV)
                            oTextBuff.Append(")")
                            Using oWeightReader As IDataReader = oPKDA.ExecuteReader(oTextBuff.ToString)
                                Dim fWeight As Single
                                If Not oWeightReader Is Nothing Then
                                    While oWeightReader.Read
                                        'Retrieve RequirementGroupID and weight to apply
                                        fWeight = 0F
                                        oValue = oWeightReader.Item(1)
                                        If oValue IsNot DBNull.Value Then
                                            fWeight = Convert.ToSingle(oValue)
                                        End If

                                        'Apply weight to all rules for this group; note that this will ignore requirements with no group
                                        For Each oRatingRule In dRatingRuleRequirementGroupID(Convert.ToInt32(oWeightReader.Item(0)))
                                            oRatingRule.RequirementWeight = fWeight
                                        Next
                                    End While
                                End If
                            End Using

                            'Retrieve the requirements for all matching records at once, then
                            'assign to the appropriate rating rule
                            oTextBuff = New StringBuilder
                            'Data fields:
                            '  - RequirementGroupID
                            '  - QuestionGroupBackendName
                            '  - QuestionBackendName
                            '  - AnswerBackendName
                            oTextBuff.Append("SELECT rrr.RatingRequirementGroupID,rrr.QuestionGroupBackendName,rrr.QuestionBackendName,rrr.AnswerBackendName ")
                            oTextBuff.Append("FROM RatingRuleRequirements rrr ")
                            oTextBuff.Append("WHERE rrr.RatingRequirementGroupID IN (")
                            oTextBuff.Append(sRuleGroupIDCSV)
                            oTextBuff.Append(")")
                            Dim oRatingRuleRequirement As RatingRuleRequirement
                            Using oRequirementReader As IDataReader = oPKDA.ExecuteReader(oTextBuff.ToString)
                                If Not oRequirementReader Is Nothing Then
                                    While oRequirementReader.Read
                                        'Create requirement, copy data to requirement
                                        oRatingRuleRequirement = New RatingRuleRequirement

                                        sTemp = String.Empty
                                        oValue = oRequirementReader.Item(1)
                                        If oValue IsNot DBNull.Value Then
                                            sTemp = oValue.ToString.Trim
                                        End If
                                        oRatingRuleRequirement.QuestionGroupName = sTemp

                                        sTemp = String.Empty
                                        oValue = oRequirementReader.Item(2)
                                        If oValue IsNot DBNull.Value Then
                                            sTemp = oValue.ToString.Trim
                                        End If
                                        oRatingRuleRequirement.QuestionName = sTemp

                                        sTemp = String.Empty
                                        oValue = oRequirementReader.Item(3)
                                        If oValue IsNot DBNull.Value Then
                                            sTemp = oValue.ToString.Trim
                                        End If
                                        oRatingRuleRequirement.AnswerName = sTemp

                                        'Retrieve the RatingRequirementGroupID to identify the collection back 
                                        'to the owning rule
                                        iTemp = Convert.ToInt32(oRequirementReader.Item(0))
                                        oRatingRuleRequirement.RatingRequirementGroupID = iTemp

                                        'Apply the requirement to all matching rules 
                                        For Each oRatingRule In dRatingRuleRequirementGroupID(iTemp)
                                            ' Every rule in the group gets its own copy of the
                                            ' requirement, so rules never share a requirement
                                            ' object.
                                            oRatingRule.RatingRuleRequirements.Add(New RatingRuleRequirement(oRatingRuleRequirement))
                                        Next
                                    End While
                                End If
                            End Using
                        End If
                    End If
                    oPKDA.Dispose()


                    'Save off to the Cache for performance        
                    If Not dCache Is Nothing Then
                        ' TryGetValue already missed for these settings in this call, so the
                        ' ContainsKey check only guards Add, which throws on a duplicate key. The
                        ' settings instance itself becomes the cache key.
                        If Not dCache.ContainsKey(CurrentRatingSettings) Then
                            dCache.Add(CurrentRatingSettings, oRatingRuleCollection)
                        End If
                    End If
                End If
            End If
        End With

        Return oRatingRuleCollection
    End Function

    ''' <summary>
    ''' This function is used access the rating Rule on current SourceWindow
    ''' </summary>
    ''' <param name="SourceWindow">SourceWindow</param>
    ''' <returns>Returns the string of RuleName of current window or "" if not found</returns>
    ''' <remarks></remarks>
    Public Shared Function GetRatingGroupName(ByVal SourceWindow As AWindow) As String
        If SourceWindow IsNot Nothing Then
            ' Both lookups read fixed questions in the "Unit Type" group. An empty string is
            ' returned when the window, the group or the question is Nothing.
            Dim oQuestionGroup As QuestionGroup = SourceWindow.QuestionGroups.Item("Unit Type")
            If oQuestionGroup IsNot Nothing Then
                Dim oQuestion As Question = oQuestionGroup.Questions.Item("DP Rule ID")
                If oQuestion IsNot Nothing Then
                    Return oQuestion.CurrentStringValue
                End If
            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' This function is used access the rating Type on current SourceWindow
    ''' </summary>
    ''' <param name="SourceWindow">AW</param>
    ''' <returns>Returns the string of RuleName of current window or "" if not found</returns>
    ''' <remarks></remarks>
    Public Shared Function GetRatingType(ByVal SourceWindow As AWindow) As String
        If SourceWindow IsNot Nothing Then
            ' An empty string is returned when the window, the group or the question is Nothing.
            Dim oQuestionGroup As QuestionGroup = SourceWindow.QuestionGroups.Item("Unit Type")
            If oQuestionGroup IsNot Nothing Then
                Dim oQuestion As Question = oQuestionGroup.Questions.Item("Rating Type")
                If oQuestion IsNot Nothing Then
                    Return oQuestion.CurrentStringValue
                End If
            End If
        End If
        Return ""
    End Function

    ''' <summary>
    ''' Function searches all units from the top on down to try to find a list of questions that correspond to a given rating requirement.
    ''' </summary>
    ''' <param name="SourceWindow"></param>
    ''' <param name="RuleRequirement"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function FindRatingRequirementQuestion(ByVal SourceWindow As AWindow, ByVal RuleRequirement As RatingRuleRequirement) As QuestionList
        Dim oTempGroup As QuestionGroup
        Dim oTempQuestion As Question

        'start with the top unit and find all the occurances of the given question.
        Dim oTempQuestionList As New QuestionList
        If SourceWindow IsNot Nothing Then
            ' RuleRequirement must not be Nothing. An empty group or question name skips this
            ' unit's own questions, but its sub-units are still searched.
            If Len(RuleRequirement.QuestionGroupName) > 0 Then
                'okay, now we know that we have a question group. Check to see if it exists.
                oTempGroup = SourceWindow.QuestionGroups.Item(RuleRequirement.QuestionGroupName)
                If oTempGroup IsNot Nothing Then
                    'first check if the rule requirement has a question name.
                    If Len(RuleRequirement.QuestionName) > 0 Then
                        'check if there is a question with this name.
                        oTempQuestion = oTempGroup.Questions.Item(RuleRequirement.QuestionName)
                        If oTempQuestion IsNot Nothing Then
                            'there is a question by this name.
                            oTempQuestionList.Add(oTempQuestion)
                        End If
                    End If
                End If
            End If

            'now we look at all the subunits.
            Dim objSubUnitTemp As AWindow
            ' The search is depth-first: a unit's own match comes before those of its sub-units,
            ' in SubUnits order. Each unit adds at most one question.
            For Each objSubUnitTemp In SourceWindow.SubUnits
                'now we have to get all the questions for each objSubUnitTemp
                oTempQuestionList.AddRange(FindRatingRequirementQuestion(objSubUnitTemp, RuleRequirement))
            Next
        End If
        Return oTempQuestionList
    End Function

    ''' <summary>
    ''' Function takes in a rating rule, rating requirement and a question that correspond to that rating requirement.
    ''' The function then indicates whether the requirement is applied or not.
    ''' </summary>
    ''' <param name="RatingRule"></param>
    ''' <param name="RuleRequirement"></param>
    ''' <param name="RequiredQuestion"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsRatingRequirementApplied(ByVal SourceWindow As AWindow, ByVal RatingRule As RatingRule, ByVal RuleRequirement As RatingRuleRequirement, ByVal RequiredQuestion As Question) As Boolean
        'build up the criteria for how to determine whether a requirement would be applied or not.
        Dim bApplyRequirement As Boolean = True

        ' The requirement starts out as applied, so question types not listed below always count
        ' as met. RequiredQuestion must not be Nothing.
        Select Case RequiredQuestion.QuestionType
            Case WeltaRia.QuestionTypes.qtFloat
                'here we are going to take the current float value and convert it into a string.
                If RequiredQuestion.CurrentFloatValue.ToString(System.Globalization.CultureInfo.InvariantCulture) <> RuleRequirement.AnswerName Then
                    bApplyRequirement = False
                End If

            Case WeltaRia.QuestionTypes.qtInteger
                'here the answer lookup is a straight string compare.
                If RequiredQuestion.CurrentStringValue <> RuleRequirement.AnswerName Then
                    bApplyRequirement = False
                End If

            Case WeltaRia.QuestionTypes.qtStaticList, WeltaRia.QuestionTypes.qtDynamicList
                'here we need to take the back end name of the question and compare it with the back end name of the answer.
                If RequiredQuestion.CurrentAnswer IsNot Nothing Then
                    If RequiredQuestion.CurrentAnswer.BackendName <> RuleRequirement.AnswerName Then
                        bApplyRequirement = False
                    End If
                Else
                    bApplyRequirement = False
                End If

            Case Else
                'currently we do not know how to respond to any other types of requirement questions loaded up.

        End Select

        'bApplyRequirement indicates that the rule is applied.
        Return bApplyRequirement
    End Function


    ''' <summary>
    ''' This Function returns a collection of the unique rating Types associated with a given rating rule.
    ''' </summary>
    ''' <param name="RuleName"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function LookupUniqueRatingTypes(ByVal RuleName As String, ByVal oLibrary As MIREVELLibrary) As RatingTypeCollection
        ' oLibrary must not be Nothing, because its PropertyBag is read without a check.
        Dim oTempRatingTypeCollection As RatingTypeCollection

        Dim sSQLQuery As String
        sSQLQuery = "SELECT DISTINCT rt.RatingTypeName FROM (RatingTypes rt INNER JOIN RatingRules rr ON rr.RatingTypeID = rt.RatingTypeID) INNER JOIN RatingGroups rg ON rr.RatingGroupID = rg.RatingGroupID WHERE rg.RatingGroupName = '" & SQLHelper.MakeSQLStatementSafeQuotesAllowed(RuleName) & "'"

        oTempRatingTypeCollection = New RatingTypeCollection

        'using the library property bag we cache off the records for this query.
        Dim oDataTable As DataTable = Nothing
        ' The cache key is the full SQL text, so each group name gets its own cached DataTable,
        ' shared by all later callers. A key that exists with a Nothing value yields an empty
        ' collection without querying.
        If oLibrary.PropertyBag.ContainsKey(sSQLQuery) Then
            Dim oTemp As Object = oLibrary.PropertyBag(sSQLQuery)
            If Not (oTemp Is Nothing) Then
                oDataTable = DirectCast(oTemp, DataTable)
            End If
        Else
            Dim oDataAccess As PKDataAccess = New PKDataAccess(oLibrary)
            Dim oDataSet As DataSet = oDataAccess.ExecuteQuery(sSQLQuery)
            oDataAccess.Dispose()
            If (Not (oDataSet Is Nothing)) AndAlso (oDataSet.Tables.Count > 0) Then
                oDataTable = oDataSet.Tables(0)
                oLibrary.PropertyBag.Add(sSQLQuery, oDataTable)
            End If
        End If

        If Not oDataTable Is Nothing Then
            Dim oRow As DataRow
            For Each oRow In oDataTable.Rows
                'process each individual record to create a rating type object in the library.
                oTempRatingTypeCollection.Add(New RatingType(oRow(0).ToString.Trim, oLibrary))
            Next
        End If

        'return the rating type collection that was generated.
        Return oTempRatingTypeCollection
    End Function
End Class

''' <summary>
''' Holds a rating type's name together with its lookup, comparison and dimension settings. It is
''' loaded from the RatingTypes table or copied from another instance.
''' </summary>
Public Class RatingType

    Private _sRatingType As String
    Private _eLookupType As RatingLookupType
    Private _eComparisonType As RatingComparisonType
    Private _eDimensionType As RatingDimensionType

    ''' <summary>
    ''' Gets/Sets the Rating Type of this rating type.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RatingType() As String
        Get
            Return _sRatingType
        End Get
        Set(ByVal value As String)
            _sRatingType = value
        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets the Lookup Type of this rating type.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LookupType() As RatingLookupType
        Get
            Return _eLookupType
        End Get
        Set(ByVal value As RatingLookupType)
            _eLookupType = value
        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets the Comparison Method for this rating type.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ComparisonType() As RatingComparisonType
        Get
            Return _eComparisonType
        End Get
        Set(ByVal value As RatingComparisonType)
            _eComparisonType = value
        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets the Dimension for this rating type.
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property DimensionType() As RatingDimensionType
        Get
            Return _eDimensionType
        End Get
        Set(ByVal value As RatingDimensionType)
            _eDimensionType = value
        End Set
    End Property

    ''' <summary>
    ''' Creates a new, empty Rating Type object
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Creates a new Rating Type object that is a clone of the passed Rating Type
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New(ByVal RatingTypeToCopy As RatingType)
        ' RatingTypeToCopy must not be Nothing. All four values are copied, so the copy stays
        ' separate from later changes to the source.
        ComparisonType = RatingTypeToCopy.ComparisonType
        DimensionType = RatingTypeToCopy.DimensionType
        LookupType = RatingTypeToCopy.LookupType
        RatingType = RatingTypeToCopy.RatingType
    End Sub

    ''' <summary>
    ''' New constructor which allows you to initialize a rating type based on a rating type name.
    ''' </summary>
    ''' <param name="aRatingType"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal aRatingType As String, ByVal oLibrary As AVSAPKLibrary)
        ' This reads the name through the library's LibraryObject, so it runs the same cached
        ' lookup as the MIREVELLibrary overload.
        LookupRatingTypeData(aRatingType, oLibrary.LibraryObject)
    End Sub

    ''' <summary>
    ''' New constructor which allows you to initialize a rating type based on a rating type name.
    ''' </summary>
    ''' <param name="aRatingType"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal aRatingType As String, ByVal oLibrary As MIREVELLibrary)
        LookupRatingTypeData(aRatingType, oLibrary)
    End Sub

    ''' <summary>
    ''' New constructor which allows you to initialize a rating type based on a rating type ID.
    ''' </summary>
    ''' <param name="aRatingTypeID"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal aRatingTypeID As Integer, ByVal oLibrary As MIREVELLibrary)
        LookupRatingTypeData(aRatingTypeID, oLibrary)
    End Sub

    ''' <summary>
    ''' New constructor which allows you to initialize a RatingType based on a RatingType SQL Data Record.
    ''' </summary>
    ''' <param name="RatingTypeRecord"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal RatingTypeRecord As DataRow)
        LoadRatingTypeData(RatingTypeRecord)
    End Sub

    ''' <summary>
    ''' Function takes as input a string containing a rating type name and
    ''' returns the information about that rating type in the properties of this class.
    ''' </summary>
    ''' <param name="aRatingType"></param>
    ''' <remarks></remarks>
    Public Function LookupRatingTypeData(ByVal aRatingType As String, ByVal oLibrary As MIREVELLibrary) As Boolean
        'Return false when finding error.
        If oLibrary Is Nothing Then
            Return False
        End If

        'Get the result set for this rating type.
        Dim oDataAccess As New WeltaRia.PKLibrary.PKDataAccess(oLibrary)
        Dim oDataTable As DataTable = Nothing
        Dim sSQLQuery As String = "SELECT * FROM RatingTypes WHERE RatingTypeName = '" + SQLHelper.MakeSQLStatementSafeQuotesAllowed(aRatingType) + "'"
        ' The result table is cached in the property bag under the SQL text. A cached table with
        ' no rows makes this return False without querying again.
        If oLibrary.PropertyBag.ContainsKey(sSQLQuery) Then
            Dim oTemp As Object = oLibrary.PropertyBag(sSQLQuery)
            If Not (oTemp Is Nothing) Then
                oDataTable = DirectCast(oTemp, DataTable)
            End If
        Else
            Dim oDataSet As DataSet = oDataAccess.ExecuteQuery(sSQLQuery)
            If (Not (oDataSet Is Nothing)) AndAlso (oDataSet.Tables.Count > 0) Then
                oDataTable = oDataSet.Tables(0)
                oLibrary.PropertyBag.Add(sSQLQuery, oDataTable)
            End If
        End If

        If Not oDataTable Is Nothing Then
            Dim oRow As DataRow
            ' Only the first row is loaded. True means a row was found, and False leaves the
            ' properties as they were.
            For Each oRow In oDataTable.Rows
                LoadRatingTypeData(oRow)
                Return True
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' Function takes as input an integer containing the back end unique ID of a RatingType and
    ''' loads information about that rating type in the properties of this class.
    ''' </summary>
    ''' <param name="aRatingType"></param>
    ''' <remarks></remarks>
    Public Function LookupRatingTypeData(ByVal aRatingType As Integer, ByVal oLibrary As MIREVELLibrary) As Boolean
        'Return false when finding error.
        If oLibrary Is Nothing Then
            Return False
        End If

        'Get the result set for this rating type.
        Dim oDataAccess As New WeltaRia.PKLibrary.PKDataAccess(oLibrary)

        Dim oDataTable As DataTable = Nothing
        ' The ID is an Integer, so plain concatenation needs no quoting.
        Dim sSQLQuery As String = "SELECT * FROM RatingTypes WHERE RatingTypeID = " & aRatingType & ""
        If oLibrary.PropertyBag.ContainsKey(sSQLQuery) Then
            Dim oTemp As Object = oLibrary.PropertyBag(sSQLQuery)
            If Not (oTemp Is Nothing) Then
                oDataTable = DirectCast(oTemp, DataTable)
            End If
        Else
            Dim oDataSet As DataSet = oDataAccess.ExecuteQuery(sSQLQuery)
            If (Not (oDataSet Is Nothing)) AndAlso (oDataSet.Tables.Count > 0) Then
                oDataTable = oDataSet.Tables(0)
                oLibrary.PropertyBag.Add(sSQLQuery, oDataTable)
            End If
        End If

        If Not oDataTable Is Nothing Then
            Dim oRow As DataRow
            ' Only the first row is loaded. True means a row was found, and False leaves the
            ' properties as they were.
            For Each oRow In oDataTable.Rows
                LoadRatingTypeData(oRow)
                Return True
            Next
        End If
        Return False
    End Function

    ''' <summary>
    ''' Function takes as input a SQL DataRecord containing rating type information and
    ''' returns the information about that rating type in the properties of this class.
    ''' </summary>
    ''' <param name="RatingTypeRecord"></param>
    ''' <remarks></remarks>
    Public Sub LoadRatingTypeData(ByVal RatingTypeRecord As DataRow)
        'Check to make sure that we have a valid record to work on.
        If RatingTypeRecord IsNot Nothing Then
            ' A Nothing record leaves every property unchanged.
            _sRatingType = RatingRule.ConvertToString(RatingTypeRecord, "RatingTypeName")
            _eLookupType = CType(RatingRule.ConvertToInteger(RatingTypeRecord, "LookupType"), RatingLookupType)
            _eComparisonType = CType(RatingRule.ConvertToInteger(RatingTypeRecord, "RatingComparisonType"), RatingComparisonType)
            _eDimensionType = CType(RatingRule.ConvertToInteger(RatingTypeRecord, "DimensionType"), RatingDimensionType)
        End If
    End Sub

End Class

''' <summary>
''' Maps each RatingGroupID to its group name.
''' </summary>
Public Class RatingGroups
    Inherits Dictionary(Of Int32, String)

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal RatingGroupRecords As DataRow())
        MyBase.New()
        If RatingGroupRecords IsNot Nothing Then
            For Each DataRecord As DataRow In RatingGroupRecords
                AddRatingGroup(DataRecord)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Method adds in a RatingGroup name and if it isn't there already, creates a rating group ID for it.
    ''' </summary>
    ''' <param name="oRatingGroupRecord"></param>
    ''' <remarks></remarks>
    Public Sub AddRatingGroup(ByVal oRatingGroupRecord As DataRow)
        If oRatingGroupRecord IsNot Nothing Then
            Dim iRatingGroupId As Int32 = RatingRule.ConvertToInteger(oRatingGroupRecord, "RatingGroupID")
            Dim sRatingGroupName As String = RatingRule.ConvertToString(oRatingGroupRecord, "RatingGroupname")
            ' Dictionary.Add throws an ArgumentException if the same RatingGroupID appears twice,
            ' for example in the records passed to the constructor.
            Add(iRatingGroupId, sRatingGroupName)
        End If
    End Sub

End Class
