' Holds one rating rule read from a database row: group and type ids, positive, negative and
' overall values with metric counterparts, width and height bounds, a description and an extra
' text field. The constructors that take a library go through Initialize, which copies the row's
' cells into fields and then, for a positive requirement group id, loads that group's requirements
' and builds the RatingType to copy its dimension type. Requirement queries are cached in the
' library's PropertyBag, keyed by the SQL text. The shared converters turn absent or null cells
' into 0 or an empty string. ToString renders an indented multi-line summary.
Imports System.Text

''' <summary>
''' A class representing a rule in a rating algorithm
''' </summary>
''' <remarks>
''' </remarks>
Public Class RatingRule
    Private _iRatingGroupID As Integer
    Public Property RatingGroupID() As Integer
        Get
            Return _iRatingGroupID
        End Get
        Set(ByVal value As Integer)
            _iRatingGroupID = value
        End Set
    End Property
    Private _iRatingTypeID As Integer
    Public Property RatingTypeID() As Integer
        Get
            Return _iRatingTypeID
        End Get
        Set(ByVal value As Integer)
            _iRatingTypeID = value
        End Set
    End Property
    Private _oRatingType As RatingType
    Public Property oRatingType() As RatingType
        Get
            ' Lazily built from the stored type id and _oPKLibrary. That library is set only by
            ' Initialize, so a rule made with the parameterless or DataRow-only constructor passes
            ' Nothing here.
            If _oRatingType Is Nothing Then _oRatingType = New RatingType(_iRatingTypeID, _oPKLibrary)
            Return _oRatingType
        End Get
        Set(ByVal value As RatingType)
            _oRatingType = value
        End Set
    End Property
    Private _fPositiveRatingValue As Single
    Private _fNegativeRatingValue As Single
    Private _fOverallRatingValue As Single
    Private _fMetricPositiveRatingValue As Single
    Private _fMetricNegativeRatingValue As Single
    Private _fMetricOverallRatingValue As Single
    ''' <summary>
    ''' Filled from the rating type in Initialize only when the requirement group id is positive;
    ''' otherwise it keeps its default unless assigned.
    ''' </summary>
    Private _eDimensionType As RatingDimensionType
    Private _iRatingRequirementGroupID As Integer
    Private _alRatingRuleRequirements As RatingRuleRequirementCollection
    Private _oPKLibrary As MIREVELLibrary

    Public Property OverallRatingValue() As Single
        Get
            Return _fOverallRatingValue
        End Get
        Set(ByVal value As Single)
            _fOverallRatingValue = value
        End Set
    End Property

    Public Property PositiveRatingValue() As Single
        Get
            Return _fPositiveRatingValue
        End Get
        Set(ByVal value As Single)
            _fPositiveRatingValue = value
        End Set
    End Property
    Public Property NegativeRatingValue() As Single
        Get
            Return _fNegativeRatingValue
        End Get
        Set(ByVal value As Single)
            _fNegativeRatingValue = value
        End Set
    End Property
    Public Property MetricOverallRatingValue() As Single
        Get
            Return _fMetricOverallRatingValue
        End Get
        Set(ByVal value As Single)
            _fMetricOverallRatingValue = value
        End Set
    End Property
    Public Property MetricPositiveRatingValue() As Single
        Get
            Return _fMetricPositiveRatingValue
        End Get
        Set(ByVal value As Single)
            _fMetricPositiveRatingValue = value
        End Set
    End Property
    Public Property MetricNegativeRatingValue() As Single
        Get
            Return _fMetricNegativeRatingValue
        End Get
        Set(ByVal value As Single)
            _fMetricNegativeRatingValue = value
        End Set
    End Property
    Public Property DimensionType() As RatingDimensionType
        Get
            Return _eDimensionType
        End Get
        Set(ByVal value As RatingDimensionType)
            _eDimensionType = value
        End Set
    End Property
    Public Property RatingRequirementGroupID() As Integer
        Get

            Return _iRatingRequirementGroupID
        End Get
        Set(ByVal value As Integer)
            _iRatingRequirementGroupID = value
        End Set
    End Property
    Public Property RatingRuleRequirements() As RatingRuleRequirementCollection
        Get
            ' Creates an empty collection on first read so callers and ToString can enumerate
            ' without a null check.
            If _alRatingRuleRequirements Is Nothing Then _alRatingRuleRequirements = New RatingRuleRequirementCollection
            Return _alRatingRuleRequirements
        End Get
        Set(ByVal value As RatingRuleRequirementCollection)
            _alRatingRuleRequirements = value
        End Set
    End Property
    ' Can define multiple rating values for different ranges of width and height

    Public MinWidth As Single
    ''' <summary>
    ''' Loaded from the row with the other bounds; a missing or null cell leaves a bound at 0.
    ''' </summary>
    Public MaxWidth As Single
    Public MinHeight As Single
    Public MaxHeight As Single
    ''' <summary>
    ''' Overwritten by each requirement row's Weight in LoadRatingRuleRequirements, so it ends with
    ''' the last row's value, or stays 0 when no rows were read.
    ''' </summary>
    Private _fRequirementWeight As Single
    Public Property RequirementWeight() As Single
        Get
            Return _fRequirementWeight
        End Get
        Set(ByVal value As Single)
            _fRequirementWeight = value
        End Set
    End Property

    Private _sDescriptionText As String
    Public Property DescriptionText() As String
        Get
            Return _sDescriptionText
        End Get
        Set(ByVal value As String)
            _sDescriptionText = value
        End Set
    End Property

    Private _ExtraField As String
    Public Property ExtrField() As String
        Get
            Return _ExtraField
        End Get
        Set(ByVal value As String)
            _ExtraField = value
        End Set
    End Property

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Only copies row fields; no library is stored and no requirements or rating type are loaded.
    ''' </summary>
    Public Sub New(ByVal RatingRuleRecord As DataRow)
        LoadDataRow(RatingRuleRecord)
    End Sub
    Public Sub New(ByVal RatingRuleRecord As DataRow, ByVal oLibrary As AVSAPKLibrary)
        ' Unwraps the wrapper's LibraryObject so both library forms share one initialization path.
        Initialize(RatingRuleRecord, oLibrary.LibraryObject)
    End Sub
    Public Sub New(ByVal RatingRuleRecord As DataRow, ByVal oLibrary As MIREVELLibrary)
        Initialize(RatingRuleRecord, oLibrary)
    End Sub
    ''' <summary>
    ''' LoadDataRow must run first because the type id and requirement group id tested below come
    ''' from the row. A missing group id converts to 0, which skips requirement loading.
    ''' </summary>
    Private Sub Initialize(ByVal RatingRuleRecord As DataRow, ByVal oLibrary As MIREVELLibrary)
        LoadDataRow(RatingRuleRecord)
        _oPKLibrary = oLibrary
        If _iRatingRequirementGroupID > 0 Then
            LoadRatingRuleRequirements(oLibrary)
            _oRatingType = New RatingType(_iRatingTypeID, oLibrary)
            _eDimensionType = _oRatingType.DimensionType
        End If
    End Sub

    Public Function LoadDataRow(ByVal oRatingruleRecord As DataRow) As Boolean
        ' A Nothing row returns False and leaves every field as it was.
        If oRatingruleRecord Is Nothing = False Then
            ' Absent columns do not fail here; the converters yield 0 or an empty string, so a
            ' partial row still loads.
            _iRatingGroupID = ConvertToInteger(oRatingruleRecord, "RatingGroupID")
            _iRatingTypeID = ConvertToInteger(oRatingruleRecord, "RatingTypeID")
            _fOverallRatingValue = ConvertToNumber(oRatingruleRecord, "OverallRating")
            _fPositiveRatingValue = ConvertToNumber(oRatingruleRecord, "PositiveValue")
            _fNegativeRatingValue = ConvertToNumber(oRatingruleRecord, "NegativeValue")
            MinWidth = ConvertToNumber(oRatingruleRecord, "MinWidth")
            MaxWidth = ConvertToNumber(oRatingruleRecord, "MaxWidth")
            MinHeight = ConvertToNumber(oRatingruleRecord, "MinHeight")
            MaxHeight = ConvertToNumber(oRatingruleRecord, "MaxHeight")
            _iRatingRequirementGroupID = ConvertToInteger(oRatingruleRecord, "RatingRequirementGroupID")
            _sDescriptionText = ConvertToString(oRatingruleRecord, "DescriptionText")
            _fMetricOverallRatingValue = ConvertToNumber(oRatingruleRecord, "OverallRatingMetric")
            _fMetricPositiveRatingValue = ConvertToNumber(oRatingruleRecord, "PositiveValueMetric")
            _fMetricNegativeRatingValue = ConvertToNumber(oRatingruleRecord, "NegativeValueMetric")
            _ExtraField = ConvertToString(oRatingruleRecord, "ExtraField")
            Return True
        Else
            Return False
        End If
    End Function
    Public Sub LoadRatingRuleRequirements(ByVal oLibrary As AVSAPKLibrary)
        LoadRatingRuleRequirements(oLibrary.LibraryObject)
    End Sub
    Public Sub LoadRatingRuleRequirements(ByVal oLibrary As MIREVELLibrary)
        ' With no library nothing is queried and the collection is not created.
        If oLibrary Is Nothing = False Then
            Dim oAccess As New PKDataAccess(oLibrary)
            Dim oTable As DataTable = Nothing
            If _alRatingRuleRequirements Is Nothing Then
                _alRatingRuleRequirements = New RatingRuleRequirementCollection
            End If
            Dim sSQL As String = "select rr.*, rg.weight from ratingRuleRequirements as rr, RatingRequirementGroups as rg"
            ' The group id is an Integer, so it is appended as plain digits.
            sSQL &= " WHERE rr.ratingRequirementGroupID = rg.ratingRequirementGroupID and rg.RatingRequirementGroupID = " & _iRatingRequirementGroupID & ""
            ' The full SQL text is the cache key, so rules sharing a requirement group on the same
            ' library run the query once.
            If oLibrary.PropertyBag.ContainsKey(sSQL) Then
                Dim oDT As Object = oLibrary.PropertyBag.Item(sSQL)
                If oDT Is Nothing = False Then
                    oTable = oDT
                End If
            Else
                Dim oData As DataSet = oAccess.ExecuteQuery(sSQL)
                If oData Is Nothing = False AndAlso oData.Tables.Count > 0 Then
                    oTable = oData.Tables(0)
                    ' A table is cached only when the query returned one, so a failed or empty
                    ' result is queried again on the next call.
                    oLibrary.PropertyBag.Add(sSQL, oTable)
                End If
            End If
            ' The rows are read afterwards from the in-memory DataTable, which stays usable after
            ' the data access object is disposed.
            oAccess.Dispose()
            If oTable Is Nothing = False Then
                ' The collection is not cleared first, so each call appends the group's rows
                ' again.
                For Each oRow As DataRow In oTable.Rows
                    _alRatingRuleRequirements.Add(New RatingRuleRequirement(oRow))
                    _fRequirementWeight = ConvertToNumber(oRow, "Weight")
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' The column check keeps rows from other queries from raising on absent columns, and the
    ''' DBNull check treats database nulls as no value.
    ''' </summary>
    Friend Shared Function CellHasValue(ByVal row As DataRow, ByVal colName As String) As Boolean
        If row.Table.Columns.Contains(colName) Then
            If Not row.Item(colName) Is Nothing AndAlso row.Item(colName) IsNot DBNull.Value Then
                Return True
            End If
        End If
        Return False
    End Function
    Friend Shared Function ConvertToString(ByVal row As DataRow, ByVal colName As String) As String
        If CellHasValue(row, colName) Then
            ' Trimmed, so a padded value like "  abc " becomes "abc".
            Return row.Item(colName).ToString.Trim
        End If
        Return String.Empty
    End Function
    Friend Shared Function ConvertToNumber(ByVal row As DataRow, ByVal colName As String) As Single
        If CellHasValue(row, colName) Then
            ' Convert.ToSingle accepts numeric cells or numeric strings; a non-numeric string
            ' raises a FormatException here.
            Return Convert.ToSingle(row.Item(colName))
        End If
        Return 0
    End Function
    Friend Shared Function ConvertToInteger(ByVal row As DataRow, ByVal colName As String) As Integer
        If CellHasValue(row, colName) Then
            Return Convert.ToInt32(row.Item(colName))
        End If
        ' Nothing for an Integer is 0, so absent and null cells both give 0.
        Return Nothing
    End Function

    Public Overrides Function ToString() As String
        Dim sb As New StringBuilder

        sb.AppendFormat("{0}GroupID: '{1}'", vbTab, RatingGroupID).AppendLine()
        sb.AppendFormat("{0}TypeID: '{1}'", vbTab, RatingTypeID).AppendLine()
        ' Reading oRatingType builds the RatingType on demand if none was loaded.
        sb.AppendFormat("{0}TypeName: '{1}'", vbTab, oRatingType.RatingType).AppendLine()
        ' Each value line is written only when above zero, so a NegativeRatingValue of -2 or 0
        ' produces no line.
        If OverallRatingValue > 0.0F Then
            sb.AppendFormat("{0}Overall: '{1}'", vbTab, OverallRatingValue).AppendLine()
        End If
        If PositiveRatingValue > 0.0F Then
            sb.AppendFormat("{0}Positive: '{1}'", vbTab, PositiveRatingValue).AppendLine()
        End If
        If NegativeRatingValue > 0.0F Then
            sb.AppendFormat("{0}Negative: '{1}'", vbTab, NegativeRatingValue).AppendLine()
        End If
        If MetricOverallRatingValue > 0.0F Then
            sb.AppendFormat("{0}MetricOverall: '{1}'", vbTab, MetricOverallRatingValue).AppendLine()
        End If
        If MetricPositiveRatingValue > 0.0F Then
            sb.AppendFormat("{0}MetricPositive: '{1}'", vbTab, MetricPositiveRatingValue).AppendLine()
        End If
        If MetricNegativeRatingValue > 0.0F Then
            sb.AppendFormat("{0}MetricNegative: '{1}'", vbTab, MetricNegativeRatingValue).AppendLine()
        End If
        ' Writes the enum's number and its name joined by a hyphen.
        sb.AppendFormat("{0}DimensionType: '{1}-{2}'", vbTab, CInt(DimensionType), DimensionType.ToString).AppendLine()
        sb.AppendFormat("{0}RequirementGroupID: '{1}'", vbTab, RatingRequirementGroupID).AppendLine()
        ' Goes through the property, which supplies an empty collection when none was loaded, so
        ' no requirement lines appear then.
        For Each oRequirement As RatingRuleRequirement In RatingRuleRequirements
            sb.AppendFormat("{0}Requirement: {1}", vbTab, oRequirement.ToString).AppendLine()
        Next
        If String.IsNullOrWhiteSpace(DescriptionText) = False Then
            sb.AppendFormat("{0}Description: '{1}'", vbTab, DescriptionText).AppendLine()
        End If
        If String.IsNullOrWhiteSpace(ExtrField) = False Then
            ' The last line gets no AppendLine, so the text ends without a newline when ExtrField
            ' is set.
            sb.AppendFormat("{0}ExtrField: '{1}'", vbTab, ExtrField)
        End If
        Return sb.ToString
    End Function
End Class
