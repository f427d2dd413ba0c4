' Wraps a library's data-access object and a connection built from it, so callers can run text
' queries into DataSets and fetch attribute-table records filtered for the current client and,
' optionally, for a window or windowset. The constructors copy the IDataAccess reference and
' create an unopened connection. Each query opens that connection, fills or reads through it, and
' closes it again. Attribute lookups load rows through IDataAccess.GetAttributeRecords and keep
' those whose Attr1 is "-" or an active client grouping ID; the window and windowset forms also
' test Attr2 against series, product type, shape, base product and configuration tokens. Results
' are stored in an optional caller-supplied Hashtable under keys built from the group, brand,
' client and window values, and mull filter records are parsed from the filtered lists.
Imports WeltaRia.Data
Imports WeltaRia.PK1Library
Imports System.Text
Imports System.Text.RegularExpressions

Public Class PKDataAccess
    Implements IDisposable

#Region " variables "

    ''' <summary>
    ''' Single connection shared by every query on this instance; it is created once in
    ''' SetConnectionProperties, opened and closed per call, and set to Nothing by Dispose, after
    ''' which ConnectionExists returns False and queries return empty results or Nothing.
    ''' </summary>
    Dim _conn As IDbConnection

#End Region

#Region " properties "

    ''' <summary>
    ''' Besides serving callers, this supplies CurrentBrandID to every cache key built in this
    ''' class, so the same group ID gives different keys for different brands.
    ''' </summary>
    Public ReadOnly Property DataAccess() As IDataAccess
        Get
            Return _dataAccess
        End Get
    End Property
    ''' <summary>
    ''' Backing field set once by SetConnectionProperties; SourceClient, GetClientGroupingIds and
    ''' GetAttributeRecords on it feed the attribute lookups below.
    ''' </summary>
    Private _dataAccess As IDataAccess

#End Region

#Region " public methods "
    ''' <summary>
    ''' Unwraps the AVSAPKLibrary to its LibraryObject, so both constructors end in the same
    ''' SetConnectionProperties path.
    ''' </summary>
    Public Sub New(ByVal oLibrary As AVSAPKLibrary)
        SetConnectionProperties(oLibrary.LibraryObject)
    End Sub
    Public Sub New(ByVal LibraryObject As MIREVELLibrary)
        SetConnectionProperties(LibraryObject)
    End Sub

    ''' <summary>
    ''' Creates the provider-specific connection but does not open it; opening is deferred to each
    ''' query method.
    ''' </summary>
    Private Sub SetConnectionProperties(ByVal oLibrary As MIREVELLibrary)
        _dataAccess = oLibrary.DataAccess

        _conn = _dataAccess.CreateConnectionObject
        ' The connection string is copied as a value here, so a later change to
        ' _dataAccess.ConnectionString is not seen by this instance's connection.
        _conn.ConnectionString = _dataAccess.ConnectionString
    End Sub

    ''' <summary>
    ''' Safe to call more than once: the Nothing check skips the second call. After disposal, query
    ''' methods see no connection and return empty results.
    ''' </summary>
    Public Sub Dispose() Implements System.IDisposable.Dispose
        If Not _conn Is Nothing Then
            _conn.Dispose()
            _conn = Nothing
        End If
    End Sub

#End Region

#Region " obsolete ExecuteReader methods -- don't use these "

    Public Function ExecuteReader(ByVal SQL As String) As IDataReader
        Return ExecuteReader(SQL, Nothing)
    End Function

    ''' <summary>
    ''' The reader is created with CommandBehavior.CloseConnection, so the caller must close the
    ''' returned reader to close _conn; until then, another query on this instance would try to open
    ''' the same connection again.
    ''' </summary>
    Public Function ExecuteReader(ByVal SQL As String, ByVal Parameters As List(Of PKDataAccessParameterInfo)) As IDataReader
        Dim dr As IDataReader

        If ConnectionExists() Then
            _conn.Open()

            Try
                Using cmd As IDbCommand = _conn.CreateCommand
                    cmd.CommandText = SQL
                    AddParameters(cmd, Parameters)
                    dr = cmd.ExecuteReader(CommandBehavior.CloseConnection)
                End Using
            Catch
                ' If command setup or execution throws, the connection opened above is closed
                ' before the exception is rethrown, so a failed call does not leave it open.
                _conn.Close()
                Throw
            End Try
        Else
            ' Returns Nothing rather than throwing when no connection string is set, so callers
            ' must check the result.
            Return Nothing
        End If

        Return dr
    End Function

#End Region

#Region " attribute lookup "

    ''' <summary>
    ''' Executes the given SQL query and loads a dataset
    ''' </summary>
    ''' <param name="command">The SQL Query to be used</param>
    ''' <returns>The filled dataset</returns>
    Public Function ExecuteQuery(ByVal command As String) As DataSet
        ' Passing Nothing for parameters makes AddParameters add none, so the command text runs as
        ' written.
        Return FillDataSet(command, Nothing)
    End Function


    ''' <summary>
    ''' Executes the query with parameters
    ''' </summary>
    ''' <param name="command">The SQL query witht the given parameters</param>
    ''' <returns>Filled dataset</returns>
    Public Function ExecuteQuery(ByVal command As String, ByVal parameters As List(Of PKDataAccessParameterInfo)) As DataSet
        ' Parameter names in the list must match the placeholders in the command text in the form
        ' the underlying provider expects.
        Return FillDataSet(command, parameters)
    End Function

    ''' <summary>
    ''' Returns every row of one attribute group from the Attributes table with its description and
    ''' effective date, wrapped in a DataSet.
    ''' </summary>
    <Obsolete("This method is obsolete. It does not support the new attribute table structure used by lookups. Please use the new IDataAccess method GetAttributeRecords")>
    Public Function LookupAttribute(ByVal GroupID As Integer) As DataSet
        '----------------------------------------------------------------------------------------------
        ' Purpose:	Use LookupAttribute to look up records in the Attributes table (the GroupID 
        '           information).
        '----------------------------------------------------------------------------------------------

        Dim sSQL As New StringBuilder
        sSQL.Append("SELECT Attributes.GroupID, Attributes.Attr1, Attributes.Attr2, Attributes.Attr3, Attributes.AttrValue, Attributes.fldDesc, Attributes.EffectiveDate FROM Attributes")
        ' GroupID is an Integer, so its text can only be digits and an optional minus sign when
        ' joined into the query.
        sSQL.Append(" WHERE Attributes.GroupID = " & GroupID.ToString)

        Return FillDataSet(sSQL.ToString, Nothing)


    End Function

    <Obsolete("This method is obsolete. It does not support the new attribute table structure used by lookups. Please use the new IDataAccess method LookupAttributesByAttr1")>
    Public Function LookupAttribute(ByVal GroupID As Integer, ByVal Attr1 As String) As DataSet
        '----------------------------------------------------------------------------------------------
        ' Purpose:	Use LookupAttribute to look up records in the Attributes table (the GroupID 
        '           information).
        '----------------------------------------------------------------------------------------------

        Dim sSQL As New StringBuilder
        sSQL.Append("SELECT Attributes.GroupID, Attributes.Attr1, Attributes.Attr2, Attributes.Attr3, Attributes.AttrValue, Attributes.fldDesc, Attributes.EffectiveDate FROM Attributes")
        sSQL.Append(" WHERE Attributes.GroupID = " & GroupID.ToString)
        ' Single quotes inside the value are doubled so the value stays within the SQL string
        ' literal; for example, it's becomes 'it''s'.
        sSQL.Append(" AND Attributes.Attr1 = '" & Replace(Attr1, "'", "''") & "'")

        Return FillDataSet(sSQL.ToString, Nothing)

    End Function

    <Obsolete("This method is obsolete. It does not support the new attribute table structure used by lookups. Please use the IDataAccess method LookupAttributesByAttr1 or LookupAttributesByAttr1And2")>
    Public Function LookupAttribute(ByVal GroupID As Integer, ByVal Attr1 As String, ByVal Attr2 As String) As DataSet
        '----------------------------------------------------------------------------------------------
        ' Purpose:	Use LookupAttribute to look up records in the Attributes table (the GroupID 
        '           information).
        '----------------------------------------------------------------------------------------------

        Dim sSQL As New StringBuilder
        sSQL.Append("SELECT Attributes.GroupID, Attributes.Attr1, Attributes.Attr2, Attributes.Attr3, Attributes.AttrValue, Attributes.fldDesc, Attributes.EffectiveDate FROM Attributes")
        sSQL.Append(" WHERE Attributes.GroupID = " & GroupID.ToString)
        sSQL.Append(" AND Attributes.Attr1 = '" & Replace(Attr1, "'", "''") & "'")
        sSQL.Append(" AND Attributes.Attr2 = '" & Replace(Attr2, "'", "''") & "'")

        Return FillDataSet(sSQL.ToString, Nothing)

    End Function

    <Obsolete("This method is obsolete. It does not support the new attribute table structure used by lookups. Please use the IDataAccess method LookupAttribute")>
    Public Function LookupAttribute(ByVal GroupID As Integer, ByVal Attr1 As String, ByVal Attr2 As String, ByVal Attr3 As String) As DataSet
        '----------------------------------------------------------------------------------------------
        ' Purpose:	Use LookupAttribute to look up records in the Attributes table (the GroupID 
        '           information).
        '----------------------------------------------------------------------------------------------

        Dim sSQL As New StringBuilder
        sSQL.Append("SELECT Attributes.GroupID, Attributes.Attr1, Attributes.Attr2, Attributes.Attr3, Attributes.AttrValue, Attributes.fldDesc, Attributes.EffectiveDate FROM Attributes")
        sSQL.Append(" WHERE Attributes.GroupID = " & GroupID.ToString)
        sSQL.Append(" AND Attributes.Attr1 = '" & Replace(Attr1, "'", "''") & "'")
        sSQL.Append(" AND Attributes.Attr2 = '" & Replace(Attr2, "'", "''") & "'")
        sSQL.Append(" AND Attributes.Attr3 = '" & Replace(Attr3, "'", "''") & "'")

        Return FillDataSet(sSQL.ToString, Nothing)

    End Function

    ''' <summary>
    ''' Marked obsolete with the error flag set, so any call to it fails to compile; the body still
    ''' shows how a name was read from Templates.
    ''' </summary>
    <Obsolete("Not needed, series name is now on windowset objects", True)>
    Public Function GetSeriesNameByID(ByVal seriesID As Integer, ByVal nameType As SharedLibrary.NameTypes) As String
        Dim query As New StringBuilder
        Dim ds As DataSet = Nothing
        GetSeriesNameByID = String.Empty

        'build query
        query.Append("SELECT ")
        ' The column is chosen by the enum member's name, so each NameTypes member must match a
        ' column name in Templates.
        query.Append(nameType.ToString)
        query.Append(" FROM Templates WHERE Type = 1 AND ID = ")
        query.Append(seriesID.ToString)

        ds = FillDataSet(query.ToString, Nothing)

        ' Returns the first column of the first row, or String.Empty when the DataSet has no
        ' tables or the table has no rows.
        If Not ds Is Nothing AndAlso ds.Tables.Count > 0 Then
            Dim src As DataTable = ds.Tables(0)
            If src.Rows.Count > 0 Then
                GetSeriesNameByID = (src.Rows(0)(0)).ToString
            End If
        End If

    End Function

#End Region

#Region " private methods and functions "

    ''' <summary>
    ''' Only checks that the connection object exists and has a non-empty connection string; it does
    ''' not test whether the database can be reached or whether the connection is open.
    ''' </summary>
    Private Function ConnectionExists() As Boolean
        '---------------------------------------------------------------------------------------
        ' Purpose:	Use ConnectionExists to determine if there is an active connection to the
        '           database.
        '---------------------------------------------------------------------------------------

        ConnectionExists = True

        If _conn Is Nothing OrElse String.IsNullOrEmpty(_conn.ConnectionString) Then ConnectionExists = False

    End Function

    ''' <summary>
    ''' Returns a DataSet with no tables when there is no connection, so callers can test
    ''' Tables.Count rather than check for Nothing.
    ''' </summary>
    Private Function FillDataSet(ByVal query As String, parameters As List(Of PKDataAccessParameterInfo)) As DataSet
        Dim returnSet As New DataSet

        If ConnectionExists() Then
            ' The connection is opened before the fill, so DbDataAdapter.Fill leaves it open
            ' afterwards, and the Finally block below is what closes it.
            _conn.Open()

            Try
                Using comm As IDbCommand = _conn.CreateCommand
                    comm.CommandType = CommandType.Text
                    comm.CommandText = query

                    AddParameters(comm, parameters)

                    ' The adapter comes from IDataAccess so it matches the provider of _conn; the
                    ' command created from _conn becomes its select command.
                    Using da As Common.DbDataAdapter = _dataAccess.CreateDataAdapterObject()
                        da.SelectCommand = comm
                        da.Fill(returnSet)
                    End Using
                End Using
            Finally
                ' Runs whether or not the fill throws, so the shared connection is closed before
                ' the next query opens it.
                _conn.Close()
            End Try
        End If

        Return returnSet

    End Function

    ''' <summary>
    ''' A Nothing list adds no parameters; otherwise each info object becomes a provider parameter,
    ''' copying its type, value and name.
    ''' </summary>
    Private Sub AddParameters(command As IDbCommand, parameters As List(Of PKDataAccessParameterInfo))
        If Not parameters Is Nothing Then
            For Each parameter In parameters
                Dim dataParam As IDbDataParameter = command.CreateParameter
                dataParam.DbType = parameter.DbType
                dataParam.Value = parameter.ParameterValue
                dataParam.ParameterName = parameter.ParameterName

                ' Parameters are added in list order, which matters for providers that bind by
                ' position rather than by name.
                command.Parameters.Add(dataParam)
            Next
        End If
    End Sub

#Region " attribute records "

    ''' <summary>
    ''' Lightweight copy of one attribute row holding only the group, the three criteria columns and
    ''' the value; these are the items stored in the cache lists below.
    ''' </summary>
    Public Class AttributeRecord
        Public GroupID As Integer
        Public Attr1 As String
        Public Attr2 As String
        Public Attr3 As String
        Public AttrValue As String

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Copies the five matching fields from a FullAttributeRecord, the type returned by
        ''' IDataAccess.GetAttributeRecords.
        ''' </summary>
        Public Sub New(ByVal attributeRecord As FullAttributeRecord)
            Me.New()
            With Me
                .Attr1 = attributeRecord.Attr1
                .Attr2 = attributeRecord.Attr2
                .Attr3 = attributeRecord.Attr3
                .AttrValue = attributeRecord.AttrValue
                .GroupID = attributeRecord.GroupId
            End With
        End Sub

        ''' <summary>
        ''' The argument order is Attr1, Attr2, Attr3, value, then group ID last, which differs from
        ''' the field declaration order.
        ''' </summary>
        Public Sub New(ByVal a1 As String, ByVal a2 As String, ByVal a3 As String, ByVal av As String, ByVal id As Integer)
            Me.New
            With Me
                .Attr1 = a1
                .Attr2 = a2
                .Attr3 = a3
                .AttrValue = av
                .GroupID = id
            End With
        End Sub

        ''' <summary>
        ''' A record no criterion narrows: Attr1 and Attr2 both hold the wildcard "-" (as the client grouping's "-").
        ''' </summary>
        Public ReadOnly Property Invariant As Boolean
            Get
                Return Attr1 = "-" AndAlso Attr2 = "-"
            End Get
        End Property

        ''' <summary>
        ''' Produces text such as A1=-|A2=-|A3=x|AV=5|ID=12, with Nothing fields shown as empty.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return String.Format("A1={0}|A2={1}|A3={2}|AV={3}|ID={4}", Attr1, Attr2, Attr3, AttrValue, GroupID)
        End Function
    End Class

    ''' <summary>
    ''' With a cache, the list returned on a hit is the same instance stored earlier, so changes a
    ''' caller makes to it also change what later callers receive.
    ''' </summary>
    <Obsolete("Please use the IDataAccess.GetAttributeRecords version of this method now")>
    Public Function GetAttributeRecords(ByVal GroupID As Integer, ByVal oCache As Hashtable) As List(Of AttributeRecord)
        Dim oAttributeList As New List(Of AttributeRecord)
        ' For GroupID 12 and brand 3, the key is "AttrTable 12 3".
        Dim sKey As String = GetAttributeCacheKey(GroupID)

        'check the cache for the attribute list
        If Not oCache Is Nothing AndAlso oCache.ContainsKey(sKey) Then
            oAttributeList = CType(oCache(sKey), List(Of AttributeRecord))
        Else
            ' On a miss, or when oCache is Nothing, every row of the group is loaded and converted
            ' with no client or window filtering.
            For Each lookupValue In _dataAccess.GetAttributeRecords(GroupID)
                oAttributeList.Add(New AttributeRecord(lookupValue))
            Next
            CacheAttributeRecordList(oAttributeList, oCache, sKey)
        End If

        Return oAttributeList
    End Function

    ''' <summary>
    ''' Adds the list only when the key is non-empty, the cache exists and the key is not yet
    ''' present, so an existing entry is never replaced.
    ''' </summary>
    Private Sub CacheAttributeRecordList(ByVal oAttributeList As List(Of AttributeRecord), ByVal oCache As Hashtable, ByVal sKey As String)
        If sKey.Length > 0 AndAlso Not oCache Is Nothing AndAlso Not oCache.ContainsKey(sKey) Then
            'add to cache
            oCache.Add(sKey, oAttributeList)
        End If
    End Sub

    Private Function GetAttributeCacheKey(ByVal GroupID As Integer) As String
        Return "AttrTable " & GroupID & " " & DataAccess.CurrentBrandID
    End Function

    ''' <summary>
    ''' Gets the attribute values for the given GroupID that align with the current Client ClientGroupings
    ''' </summary>
    ''' <param name="GroupID">Lookup attribute table ID to find values for</param>
    ''' <remarks>
    ''' We accept a list that has either a ClientGrouping value in Attr1 or a wildcard.
    ''' If the client grouping is a wildcard then the value is returned regardless
    ''' of ClientGrouping set.  If the value is a numeric ClientGrouping then that
    ''' ClientGrouping value must be in the grouping set active for this client,
    ''' in order for the value to be returned.
    ''' </remarks>
    Public Function GetClientGroupedAttributeRecords(ByVal GroupID As Integer, ByVal oCache As Hashtable) As List(Of AttributeRecord)
        Dim al As New List(Of AttributeRecord)
        ' Without a source client, or with GroupID zero or negative, an empty list is returned and
        ' nothing is cached.
        If Not _dataAccess.SourceClient Is Nothing AndAlso GroupID > 0 Then
            ' The key includes brand and both client integration IDs, so different clients of the
            ' same group never share a cached list.
            Dim sKey As String = GetClientGroupedAttributeKey(GroupID, _dataAccess.SourceClient)
            If Not oCache Is Nothing AndAlso oCache.ContainsKey(sKey) Then
                'get from cache
                al = CType(oCache(sKey), List(Of AttributeRecord))
            Else
                'get the groupings
                Dim groupingIds As HashSet(Of Integer) = _dataAccess.GetClientGroupingIds()

                'iterate thru attributes
                For Each av In _dataAccess.GetAttributeRecords(GroupID)
                    'validate Attr1 (ClientGrouping)
                    Dim groupingId As Integer = -1
                    ' A "-" in Attr1 passes for any client; otherwise Attr1 must parse as an
                    ' integer in the client's active grouping set. For example, "7" passes only if
                    ' the set holds 7, and "abc" never passes.
                    If av.Attr1 = "-" OrElse _
                       (Integer.TryParse(av.Attr1, groupingId) AndAlso groupingIds.Contains(groupingId)) Then
                        'add to list
                        al.Add(New AttributeRecord(av))
                    End If
                Next

                'add to cache
                CacheAttributeRecordList(al, oCache, sKey)
            End If
        End If

        ' The list built on a miss is the one placed in the cache, so the caller receives the
        ' cached instance.
        Return al
    End Function

    ''' <summary>
    ''' Gets the unique cache key for the given GroupID and client
    ''' </summary>
    Private Function GetClientGroupedAttributeKey(ByVal GroupID As Integer, ByVal SourceClient As ZALDETIA.CommonLibrary.ClientInfo) As String
        ' For GroupID 12, brand 3 and integration IDs X and Y, this gives "ClientGroupedAttribute
        ' 12 3 X Y".
        Dim sRes As String = "ClientGroupedAttribute " & GroupID.ToString & " " & DataAccess.CurrentBrandID & " "

        ' Without a client, the key ends in the trailing space after the brand.
        If Not SourceClient Is Nothing Then
            sRes = sRes & SourceClient.IntegrationID & " " & SourceClient.IntegrationID2
        End If

        Return sRes
    End Function
    ''' <summary>
    ''' Adds the series and the integer values of the window's enums to the client key, so windows
    ''' that differ in any of these properties get separate cache entries.
    ''' </summary>
    Private Function GetClientGroupedAttributeKey(ByVal GroupID As Integer, ByVal SourceClient As ZALDETIA.CommonLibrary.ClientInfo, ByVal SourceWindow As AWindow) As String
        Dim sRes As String = GetClientGroupedAttributeKey(GroupID, SourceClient) _
            & " " & SourceWindow.SeriesID _
            & " " & CInt(SourceWindow.ProductType) _
            & " " & CInt(SourceWindow.Shape) _
            & " " & CInt(SourceWindow.BaseProductType) _
            & " " & CInt(SourceWindow.ProductConfiguration)

        Return sRes
    End Function
    ''' <summary>
    ''' Builds the windowset key in the same format and order as the window overload.
    ''' </summary>
    Private Function GetClientGroupedAttributeKey(ByVal GroupID As Integer, ByVal SourceClient As ZALDETIA.CommonLibrary.ClientInfo, ByVal SourceWindowset As AWindowset) As String
        Dim sRes As String = GetClientGroupedAttributeKey(GroupID, SourceClient) _
            & " " & SourceWindowset.SeriesID _
            & " " & CInt(SourceWindowset.ProductType) _
            & " " & CInt(SourceWindowset.Shape) _
            & " " & CInt(SourceWindowset.BaseProductType) _
            & " " & CInt(SourceWindowset.ProductConfiguration)

        Return sRes
    End Function

    ''' <summary>
    ''' Same as above except that it filters the full set of values based on the current window type
    ''' </summary>
    ''' <param name="GroupID">Attribute table ID</param>
    ''' <param name="SourceWindow">Window to filter results on</param>
    ''' <param name="oCache">Optional cache value</param>
    ''' <returns>List of attribute record values filtered on both client and window specifity</returns>
    Public Function GetClientGroupedAttributeRecords(ByVal GroupID As Integer, ByVal SourceWindow As AWindow, ByVal oCache As Hashtable) As List(Of AttributeRecord)
        Dim al As New List(Of AttributeRecord)
        ' Also requires a window, since its properties drive both the cache key and the Attr2
        ' match.
        If Not _dataAccess.SourceClient Is Nothing _
            AndAlso Not SourceWindow Is Nothing _
            AndAlso GroupID > 0 Then
            Dim sKey As String = GetClientGroupedAttributeKey(GroupID, _dataAccess.SourceClient, SourceWindow)
            If Not oCache Is Nothing AndAlso oCache.ContainsKey(sKey) Then
                'get from cache
                al = CType(oCache(sKey), List(Of AttributeRecord))
            Else
                'first, build search string compares
                Dim seriesCompareComma As String = String.Format("S:{0},", SourceWindow.SeriesID.ToString)
                ' Each property is formatted twice: with a trailing comma, to match an entry
                ' inside a comma-separated list, and without, to match the last entry through
                ' EndsWith. For SeriesID 14, the two forms are "S:14," and "S:14". The enum values
                ' are formatted with ToString, not as integers.
                Dim seriesCompare As String = String.Format("S:{0}", SourceWindow.SeriesID.ToString)
                Dim productTypeCompareComma As String = String.Format("PT:{0},", SourceWindow.ProductType.ToString)
                Dim productTypeCompare As String = String.Format("PT:{0}", SourceWindow.ProductType.ToString)
                Dim shapeCompareComma As String = String.Format("SH:{0},", SourceWindow.Shape.ToString)
                Dim shapeCompare As String = String.Format("SH:{0}", SourceWindow.Shape.ToString)
                Dim baseProductTypeCompareComma As String = String.Format("BP:{0},", SourceWindow.BaseProductType.ToString)
                Dim baseProductTypeCompare As String = String.Format("BP:{0}", SourceWindow.BaseProductType.ToString)
                Dim productConfigurationCompareComma As String = String.Format("PC:{0},", SourceWindow.ProductConfiguration.ToString)
                Dim productConfigurationCompare As String = String.Format("PC:{0}", SourceWindow.ProductConfiguration.ToString)

                'get the groupings
                Dim groupingIds As HashSet(Of Integer) = _dataAccess.GetClientGroupingIds()

                'iterate thru attributes
                For Each av In _dataAccess.GetAttributeRecords(GroupID)
                    'validate Attr1 (ClientGrouping)
                    Dim groupingId As Integer = -1
                    ' The client-grouping test is the same as in the two-argument overload; only
                    ' rows that pass it get the window test.
                    If av.Attr1 = "-" OrElse _
                       (Integer.TryParse(av.Attr1, groupingId) AndAlso groupingIds.Contains(groupingId)) Then
                        ' Attr2 holds the window criteria string matched below.
                        Dim attr As String = av.Attr2

                        'now see if it matches on the window specifity
                        If AttributeMatchesDefinitions(attr, seriesCompareComma, seriesCompare, productTypeCompareComma, productTypeCompare, shapeCompareComma, shapeCompare, baseProductTypeCompareComma, baseProductTypeCompare, productConfigurationCompareComma, productConfigurationCompare) Then
                            'add to list
                            al.Add(New AttributeRecord(av))
                        End If
                    End If
                Next

                'add to cache
                CacheAttributeRecordList(al, oCache, sKey)
            End If
        End If

        Return al
    End Function

    ''' <summary>
    ''' Same as above except that it filters the full set of values based on the current windowset type
    ''' </summary>
    ''' <param name="GroupID">Attribute table ID</param>
    ''' <param name="SourceWindowset">windowset to filter results on</param>
    ''' <param name="oCache">Optional cache value</param>
    ''' <returns>List of attribute record values filtered on both client and windowset specifity</returns>
    Public Function GetClientGroupedAttributeRecords(ByVal GroupID As Integer, ByVal SourceWindowset As AWindowset, ByVal oCache As Hashtable) As List(Of AttributeRecord)
        Dim al As New List(Of AttributeRecord)
        If Not _dataAccess.SourceClient Is Nothing _
            AndAlso Not SourceWindowset Is Nothing _
            AndAlso GroupID > 0 Then
            ' Rows are filtered exactly as in the window overload, but using the windowset's
            ' properties for both the key and the comparisons.
            Dim sKey As String = GetClientGroupedAttributeKey(GroupID, _dataAccess.SourceClient, SourceWindowset)
            If Not oCache Is Nothing AndAlso oCache.ContainsKey(sKey) Then
                'get from cache
                al = CType(oCache(sKey), List(Of AttributeRecord))
            Else
                'first, build search string compares
                Dim seriesCompareComma As String = String.Format("S:{0},", SourceWindowset.SeriesID.ToString)
                Dim seriesCompare As String = String.Format("S:{0}", SourceWindowset.SeriesID.ToString)
                Dim productTypeCompareComma As String = String.Format("PT:{0},", SourceWindowset.ProductType.ToString)
                Dim productTypeCompare As String = String.Format("PT:{0}", SourceWindowset.ProductType.ToString)
                Dim shapeCompareComma As String = String.Format("SH:{0},", SourceWindowset.Shape.ToString)
                Dim shapeCompare As String = String.Format("SH:{0}", SourceWindowset.Shape.ToString)
                Dim baseProductTypeCompareComma As String = String.Format("BP:{0},", SourceWindowset.BaseProductType.ToString)
                Dim baseProductTypeCompare As String = String.Format("BP:{0}", SourceWindowset.BaseProductType.ToString)
                Dim productConfigurationCompareComma As String = String.Format("PC:{0},", SourceWindowset.ProductConfiguration.ToString)
                Dim productConfigurationCompare As String = String.Format("PC:{0}", SourceWindowset.ProductConfiguration.ToString)

                'get the groupings
                Dim groupingIds As HashSet(Of Integer) = _dataAccess.GetClientGroupingIds()

                'iterate thru attributes
                For Each av In _dataAccess.GetAttributeRecords(GroupID)
                    'validate Attr1 (ClientGrouping)
                    Dim groupingId As Integer = -1
                    If av.Attr1 = "-" OrElse _
                       (Integer.TryParse(av.Attr1, groupingId) AndAlso groupingIds.Contains(groupingId)) Then
                        ' Attr2 is matched against the windowset's series, product type, shape,
                        ' base product and configuration.
                        Dim attr As String = av.Attr2

                        'now see if it matches on the windowset specifity
                        If AttributeMatchesDefinitions(attr, seriesCompareComma, seriesCompare, productTypeCompareComma, productTypeCompare, shapeCompareComma, shapeCompare, baseProductTypeCompareComma, baseProductTypeCompare, productConfigurationCompareComma, productConfigurationCompare) Then
                            'add to list
                            al.Add(New AttributeRecord(av))
                        End If

                    End If
                Next

                'add to cache
                CacheAttributeRecordList(al, oCache, sKey)
            End If
        End If

        Return al
    End Function

    ''' <summary>
    ''' The row passes only if each of the five categories is satisfied, and any category that fails
    ''' rejects the row. A category is satisfied when the trimmed text contains "X:value," or "X:*",
    ''' or ends with "X:value", compared without case. With SeriesID 14, "S:14,PT:*,SH:*,BP:*,PC:*"
    ''' passes, while "S:15,PT:*,SH:*,BP:*,PC:*" fails on series.
    ''' </summary>
    Private Function AttributeMatchesDefinitions(ByVal attribute As String, ByVal seriesCompareComma As String, ByVal seriesCompare As String, ByVal productTypeCompareComma As String, ByVal productTypeCompare As String, ByVal shapeCompareComma As String, ByVal shapeCompare As String, ByVal baseProductTypeCompareComma As String, ByVal baseProductTypeCompare As String, ByVal productConfigurationCompareComma As String, ByVal productConfigurationCompare As String) As Boolean
        'first, trim end no matter what
        attribute = attribute.TrimEnd
        'now see if it matches
        If (attribute.IndexOf(seriesCompareComma, StringComparison.OrdinalIgnoreCase) < 0 AndAlso attribute.IndexOf("S:*", StringComparison.OrdinalIgnoreCase) < 0 AndAlso Not attribute.EndsWith(seriesCompare, StringComparison.OrdinalIgnoreCase) _
           OrElse (attribute.IndexOf(productTypeCompareComma, StringComparison.OrdinalIgnoreCase) < 0 AndAlso attribute.IndexOf("PT:*", StringComparison.OrdinalIgnoreCase) < 0 AndAlso Not attribute.EndsWith(productTypeCompare, StringComparison.OrdinalIgnoreCase)) _
           OrElse (attribute.IndexOf(shapeCompareComma, StringComparison.OrdinalIgnoreCase) < 0 AndAlso attribute.IndexOf("SH:*", StringComparison.OrdinalIgnoreCase) < 0 AndAlso Not attribute.EndsWith(shapeCompare, StringComparison.OrdinalIgnoreCase)) _
           OrElse (attribute.IndexOf(baseProductTypeCompareComma, StringComparison.OrdinalIgnoreCase) < 0 AndAlso attribute.IndexOf("BP:*", StringComparison.OrdinalIgnoreCase) < 0 AndAlso Not attribute.EndsWith(baseProductTypeCompare, StringComparison.OrdinalIgnoreCase)) _
           OrElse (attribute.IndexOf(productConfigurationCompareComma, StringComparison.OrdinalIgnoreCase) < 0 AndAlso attribute.IndexOf("PC:*", StringComparison.OrdinalIgnoreCase) < 0 AndAlso Not attribute.EndsWith(productConfigurationCompare, StringComparison.OrdinalIgnoreCase))) Then

            ' Returning False here keeps the row out of both the result list and the cache.
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Parsed form of one attribute row used as a mull filter: Attr3 gives the filter type and an
    ''' optional orientation letter, Attr2 gives the question-answer conditions, and AttrValue gives
    ''' the filter value.
    ''' </summary>
    Public Class MullFilterRecord
        Public Enum FilterType
            NotValid
            MullValue
            MullOption
            MullQuestion
            MullAnswer
        End Enum

        ''' <summary>
        ''' Anchored at the start: one of four type names, optionally followed by one B, H or V in
        ''' either case. For example, "MullOptionV" gives MullOption with "V", and "MullAnswerX"
        ''' gives MullAnswer with an empty orientation, because the optional group matches nothing.
        ''' </summary>
        Const _filterTypePattern As String = "^(MullValue|MullOption|MullQuestion|MullAnswer)([BbHhVv]?)"

        Public FilteringType As FilterType
        ''' <summary>
        ''' Initialized at declaration, so consumers can enumerate the condition list even for a
        ''' NotValid record.
        ''' </summary>
        Public WindowQuestionConditions As IList(Of Tuple(Of String, String, String)) = New List(Of Tuple(Of String, String, String))
        Public OrientationCondition As String
        Public MullConditions As IList(Of String) = New List(Of String)
        Public WindowQuestionConditionString As String = String.Empty
        Public FilterValue As String

        Public Sub New(tableRecord As AttributeRecord)
            ' Regex.Match throws ArgumentNullException if Attr3 is Nothing, so every row handed in
            ' needs a non-null Attr3.
            Dim typeMatch As Match = Regex.Match(tableRecord.Attr3, _filterTypePattern)

            ' Both the pattern and the enum parse must succeed; group 1 can only capture one of
            ' the four names, and each of those is a FilterType member.
            If typeMatch.Success AndAlso [Enum].TryParse(Of FilterType)(typeMatch.Groups(1).Value, FilteringType) Then
                ' The pattern has two capture groups, so Groups.Count is 3 and this is set on
                ' every successful match, as an empty string when no letter follows.
                If typeMatch.Groups.Count > 2 Then OrientationCondition = typeMatch.Groups(2).Value

                WindowQuestionConditionString = tableRecord.Attr2
                ' Conditions are parsed only when at least one ",QuestionAnswer=" separator is
                ' present. For "X,QuestionAnswer=12:3:4,QuestionAnswer=5:6:7", the pieces are "X",
                ' "12:3:4" and "5:6:7"; the leading piece is tested as well.
                Dim conditionList As String() = tableRecord.Attr2.Split({",QuestionAnswer="}, StringSplitOptions.None)
                If conditionList.Length > 1 Then
                    For Each condition In conditionList
                        Dim parts As String() = condition.Split({":"}, StringSplitOptions.None)
                        ' Only pieces with exactly two colons become tuples, so in the example
                        ' above "X" is skipped and (12,3,4) and (5,6,7) are kept.
                        If parts.Length = 3 Then
                            WindowQuestionConditions.Add(New Tuple(Of String, String, String)(parts(0), parts(1), parts(2)))
                        End If
                    Next
                End If

                FilterValue = tableRecord.AttrValue
            Else
                ' On a failed parse, the other fields keep their defaults: an empty condition
                ' string, an empty list and a Nothing FilterValue.
                FilteringType = FilterType.NotValid
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Always returns a list, which is empty when the client, the windowset or a positive table ID
    ''' is missing, or when a cache entry is of another type.
    ''' </summary>
    Public Function GetMullFilterRecords(mullFilterTableId As Integer, sourceWindowset As AWindowset, cache As Hashtable) As IList(Of MullFilterRecord)
        Dim results As IList(Of MullFilterRecord) = Nothing

        If Not _dataAccess.SourceClient Is Nothing AndAlso Not sourceWindowset Is Nothing AndAlso mullFilterTableId > 0 Then
            ' Renaming the prefix keeps this parsed list from colliding with the AttributeRecord
            ' list cached under the same windowset key.
            Dim cacheKey As String = GetClientGroupedAttributeKey(mullFilterTableId, _dataAccess.SourceClient, sourceWindowset) _
                .Replace("ClientGroupedAttribute", "ClientGroupedMullFilters")

            If Not cache Is Nothing AndAlso cache.ContainsKey(cacheKey) Then
                ' TryCast yields Nothing for an entry of another type, and the check at the end
                ' then replaces it with an empty list.
                results = TryCast(cache.Item(cacheKey), IList(Of MullFilterRecord))
            Else
                results = New List(Of MullFilterRecord)

                ' Passing Nothing as the cache means the intermediate attribute list is not
                ' stored; only the parsed records are cached.
                For Each item In GetClientGroupedAttributeRecords(mullFilterTableId, sourceWindowset, Nothing)
                    results.Add(New MullFilterRecord(item))
                Next

                ' Unlike CacheAttributeRecordList, this assigns through Item, which overwrites an
                ' existing entry instead of skipping it.
                If cacheKey.Length > 0 AndAlso Not cache Is Nothing Then
                    cache.Item(cacheKey) = results
                End If
            End If
        End If

        If results Is Nothing Then
            results = New List(Of MullFilterRecord)
        End If

        Return results
    End Function

#End Region

#End Region

End Class
