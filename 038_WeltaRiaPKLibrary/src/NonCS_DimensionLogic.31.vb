' Works out the offset values used to place glass inside a window drawing, and adds a few small
' helpers. GetGlassOffsetValue, GetSashOffsetValue and GetDaylightOpeningOffsetValue each turn an
' OffsetLocations value into a named key, ask GetDrawingOffset for that key with a fixed default,
' and pass the shared lOffsetList along. The glass and daylight-opening versions fall back from a
' left or right side key to the general side key when the default comes back. The sash version can
' then replace the offset-list value with a numeric parameter from drawing information fetched
' through a library call, using the name table in DetermineLocationMapping. The rest filters
' design pressure records by description, checks a DataSet for rows, keeps obsolete design
' pressure members that return empty results, and disposes the offset cache.
Imports System
Imports System.Data
Imports ZALDETIA.MovableProduct.Functions
Partial Public Class NonCS_DimensionLogic
    Inherits VSAPKLibrary



    ''' -----------------------------------------------------------------------------
    ''' Function	: LookupDPFilterByDesc
    ''' Description	: Returns the DPFilter record contained in the 
    '''                   oDPFilterList that has a GlassIdentifier value that equals
    '''                   the passed in DPDesc.
    ''' -----------------------------------------------------------------------------
    Public Function LookupDPFilterByDesc(ByVal oDPFilterList As DPFilterRecordList, ByVal sDPDesc As String) As DPFilterRecordList


        ' A new list is built on every call, so callers can add to or clear the result without
        ' touching oDPFilterList. With no match, an empty list is returned, never Nothing.
        Dim lDPFilterRecordList As New DPFilterRecordList

        ' A Nothing or empty source list skips the scan and returns the empty result list.
        If Not IsNothing(oDPFilterList) AndAlso (oDPFilterList.Count > 0) Then

            ' A Nothing or zero-length description matches nothing, so records whose
            ' GlassIdentifier is empty can never be returned through this method.
            If Not IsNothing(sDPDesc) AndAlso (sDPDesc.Length > 0) Then

                For Each sDPFilterRecord As DPFilterRecord In oDPFilterList

                    ' This uses the VB = string operator, so whether case matters depends on the
                    ' project's Option Compare setting. It is a whole-value comparison, not a
                    ' prefix or substring test.
                    If (sDPFilterRecord.GlassIdentifier = sDPDesc) Then

                        ' Every matching record is added in source order, so duplicates in the
                        ' source list show up as duplicates in the result. For example, three
                        ' records whose identifiers are "A", "B", "A" give two records for "A".
                        lDPFilterRecordList.Add(sDPFilterRecord)

                    End If

                Next 'sDPFilterRecord

            End If 'IsNothing(sDPDesc)

        End If 'IsNothing(oDPFilterList)

        ' The returned list holds the same record objects as the source list, so changes to a
        ' returned record are seen through oDPFilterList too.
        Return lDPFilterRecordList

    End Function


    ''' <summary>
    ''' The design pressure routines in library 15 have been removed.
    ''' They already did not function because GetAttributeTable and
    ''' GetAllDPFilterRecordsFromAttributeTable were not Overridable
    ''' and thus never loaded any records.
    ''' </summary>
    <Obsolete("The design pressure routines in library 15 have been removed. They already did not function because GetAttributeTable and GetAllDPFilterRecordsFromAttributeTable were not Overridable and thus never loaded any records.", True)> _
    Public Function LookupDPFilterRecord(ByVal window As AWindow, _
                                         ByVal sDPDesc As String, _
                                         ByVal SourceSeries As String, _
                                         ByVal RequiredPositiveDP As Double, _
                                         ByVal RequiredNegativeDP As Double) As DPFilterRecordList
        ' Because the Obsolete attribute is marked as an error, any call to this method fails to
        ' compile. The body only satisfies the signature, returning an empty list without reading
        ' window or the pressure arguments.
        Return New DPFilterRecordList
    End Function


    ''' <summary>
    ''' The design pressure routines in library 15 have been removed.
    ''' They already did not function because GetAttributeTable and
    ''' GetAllDPFilterRecordsFromAttributeTable were not Overridable
    ''' and thus never loaded any records.
    ''' </summary>
    <Obsolete("The design pressure routines in library 15 have been removed. They already did not function because GetAttributeTable and GetAllDPFilterRecordsFromAttributeTable were not Overridable and thus never loaded any records.", True)> _
    Public Function GetAllDPFilterRecordsFromAttributeTable(ByVal window As AWindow, ByVal SourceSeries As String) As DPFilterRecordList
        ' The same compile-time block applies here, and the result is always a new empty list
        ' whatever series is passed.
        Return New DPFilterRecordList
    End Function

    ''' <summary>
    ''' The design pressure routines in library 15 have been removed.
    ''' They already did not function because GetAttributeTable and
    ''' GetAllDPFilterRecordsFromAttributeTable were not Overridable
    ''' and thus never loaded any records.
    ''' </summary>
    <Obsolete("The design pressure routines in library 15 have been removed. They already did not function because GetAttributeTable and GetAllDPFilterRecordsFromAttributeTable were not Overridable and thus never loaded any records.", True)> _
    Public Function GetAttributeTable(ByVal SourceWindow As WeltaRia.AWindow) As Integer
        ' Zero is returned for any window. Since the Obsolete flag makes a call a compile error,
        ' no caller can depend on this value.
        Return 0
    End Function

    ''' <summary>
    ''' Reports whether a DataSet holds data, judged only by its first table. For example, a DataSet
    ''' whose first table has 0 rows and whose second has 5 rows returns False.
    ''' </summary>
    Public Function DataSetHasRecords(ByVal SourceDataSet As System.Data.DataSet) As Boolean

        If Not IsNothing(SourceDataSet) Then

            ' AndAlso short-circuits, so Tables(0) is only indexed once at least one table is
            ' known to exist, which avoids an index error on a DataSet with no tables.
            If (SourceDataSet.Tables.Count > 0) AndAlso (SourceDataSet.Tables(0).Rows.Count > 0) Then

                Return True

            End If

        End If
        ' This is reached for a Nothing DataSet, a DataSet with no tables, and a first table with
        ' no rows alike; the caller cannot tell these cases apart.
        Return False
    End Function


    ''' <summary>
    ''' The design pressure routines in library 15 have been removed.
    ''' They already did not function because GetAttributeTable and
    ''' GetAllDPFilterRecordsFromAttributeTable were not Overridable
    ''' and thus never loaded any records.
    ''' </summary>
    <Obsolete("The design pressure routines in library 15 have been removed. They already did not function because GetAttributeTable and GetAllDPFilterRecordsFromAttributeTable were not Overridable and thus never loaded any records.", True)> _
    Public Sub DesignPressureFiltering(ByVal sourceWindow As AWindow)
    End Sub


    ''' <summary>
    ''' The design pressure routines in library 15 have been removed.
    ''' They already did not function because GetAttributeTable and
    ''' GetAllDPFilterRecordsFromAttributeTable were not Overridable
    ''' and thus never loaded any records.
    ''' </summary>
    <Obsolete("The design pressure routines in library 15 have been removed. They already did not function because GetAttributeTable and GetAllDPFilterRecordsFromAttributeTable were not Overridable and thus never loaded any records.", True)> _
    Public Function GetFilteringDPRecord(ByVal SourceWindow As AWindow) As DPFilterRecord
        ' A fresh DPFilterRecord with default field values is returned, and no window data is
        ' read.
        Return New DPFilterRecord
    End Function


    ''' <summary>
    ''' Extends the base class cleanup. The base DisposeScript runs first, and then the offset cache
    ''' field owned by this class is released.
    ''' </summary>
    Protected Overrides Sub DisposeScript()
        MyBase.DisposeScript()

        ' m_OffsetCache is disposed unconditionally here, so it must have been created before
        ' DisposeScript runs, or this line fails on a null reference.
        m_OffsetCache.Dispose()

    End Sub

    ''' <summary>
    ''' Maps a glass location to a named drawing offset, with 1.0 as the default for each key.
    ''' lOffsetList is passed ByRef and handed unchanged into the recursive fallback call, so both
    ''' lookups read from the same offset list.
    ''' </summary>
    Public Overridable Function GetGlassOffsetValue(ByVal window As AWindow, ByVal ProductType As ProductTypes, ByVal OffsetLocation As OffsetLocations, ByRef lOffsetList As DrawingOffsetList) As Single

        ' Locations not listed in the Select, such as the left and right side variants of Upper or
        ' Lower glass, skip GetDrawingOffset entirely and return this 1.0.
        Dim sngValue As Single = 1.0

        Select Case OffsetLocation

            Case OffsetLocations.Glass
                sngValue = GetDrawingOffset(window, "GlassSideOffset", 1.0, lOffsetList)

            Case OffsetLocations.GlassLeftSide
                sngValue = GetDrawingOffset(window, "GlassLeftSideOffset", 1.0, lOffsetList)
                ' The fallback is chosen by testing whether the returned value equals the 1.0
                ' default. A stored left side offset of exactly 1.0 cannot be told apart from a
                ' missing one, so it also falls through to the general side key.
                If sngValue = 1.0 Then
                    ' The recursive call uses OffsetLocations.Glass, which has no fallback of its
                    ' own, so recursion stops after one level. For example, if GlassLeftSideOffset
                    ' comes back as 1.0 and GlassSideOffset as 0.625, the method returns 0.625.
                    sngValue = GetGlassOffsetValue(window, ProductType, OffsetLocations.Glass, lOffsetList)
                End If

            Case OffsetLocations.GlassRightSide
                sngValue = GetDrawingOffset(window, "GlassRightSideOffset", 1.0, lOffsetList)
                If sngValue = 1.0 Then
                    sngValue = GetGlassOffsetValue(window, ProductType, OffsetLocations.Glass, lOffsetList)
                End If

            ' Head and sill keys have no fallback; when the key is absent the default 1.0 is
            ' returned as is.
            Case OffsetLocations.GlassHead
                sngValue = GetDrawingOffset(window, "GlassHeadOffset", 1.0, lOffsetList)

            Case OffsetLocations.GlassSill
                sngValue = GetDrawingOffset(window, "GlassSillOffset", 1.0, lOffsetList)

            Case OffsetLocations.UpperGlass
                sngValue = GetDrawingOffset(window, "UpperGlassSideOffset", 1.0, lOffsetList)

            Case OffsetLocations.UpperGlassHead
                sngValue = GetDrawingOffset(window, "UpperGlassHeadOffset", 1.0, lOffsetList)

            Case OffsetLocations.UpperGlassSill
                sngValue = GetDrawingOffset(window, "UpperGlassSillOffset", 1.0, lOffsetList)

            Case OffsetLocations.LowerGlass
                sngValue = GetDrawingOffset(window, "LowerGlassSideOffset", 1.0, lOffsetList)

            Case OffsetLocations.LowerGlassHead
                sngValue = GetDrawingOffset(window, "LowerGlassHeadOffset", 1.0, lOffsetList)

            Case OffsetLocations.LowerGlassSill
                sngValue = GetDrawingOffset(window, "LowerGlassSillOffset", 1.0, lOffsetList)

            Case OffsetLocations.OpGlass
                sngValue = GetDrawingOffset(window, "OpGlassSideOffset", 1.0, lOffsetList)

            Case OffsetLocations.OpGlassHead
                sngValue = GetDrawingOffset(window, "OpGlassHeadOffset", 1.0, lOffsetList)

            Case OffsetLocations.OpGlassSill
                sngValue = GetDrawingOffset(window, "OpGlassSillOffset", 1.0, lOffsetList)

            Case OffsetLocations.FixedGlass
                sngValue = GetDrawingOffset(window, "FixedGlassSideOffset", 1.0, lOffsetList)

            Case OffsetLocations.FixedGlassHead
                sngValue = GetDrawingOffset(window, "FixedGlassHeadOffset", 1.0, lOffsetList)

            Case OffsetLocations.FixedGlassSill
                sngValue = GetDrawingOffset(window, "FixedGlassSillOffset", 1.0, lOffsetList)

            Case OffsetLocations.LeftGlassSide
                sngValue = GetDrawingOffset(window, "LeftGlassSideOffset", 1.0, lOffsetList)

            Case OffsetLocations.LeftGlassHead
                sngValue = GetDrawingOffset(window, "LeftGlassHeadOffset", 1.0, lOffsetList)

            Case OffsetLocations.LeftGlassSill
                sngValue = GetDrawingOffset(window, "LeftGlassSillOffset", 1.0, lOffsetList)

            Case OffsetLocations.CenterGlassHead
                sngValue = GetDrawingOffset(window, "CenterGlassHeadOffset", 1.0, lOffsetList)

            Case OffsetLocations.CenterGlassSill
                sngValue = GetDrawingOffset(window, "CenterGlassSillOffset", 1.0, lOffsetList)

            Case OffsetLocations.RightGlassSide
                sngValue = GetDrawingOffset(window, "RightGlassSideOffset", 1.0, lOffsetList)

            Case OffsetLocations.RightGlassHead
                sngValue = GetDrawingOffset(window, "RightGlassHeadOffset", 1.0, lOffsetList)

            Case OffsetLocations.RightGlassSill
                sngValue = GetDrawingOffset(window, "RightGlassSillOffset", 1.0, lOffsetList)

            Case OffsetLocations.FixedGlassInterlock
                sngValue = GetDrawingOffset(window, "FixedGlassInterlockOffset", 1.0, lOffsetList)

            Case OffsetLocations.OpGlassInterlock
                sngValue = GetDrawingOffset(window, "OpGlassInterlockOffset", 1.0, lOffsetList)

            Case OffsetLocations.DOAstragalLength
                ' DOAstragalLength reads a distance key here, while the daylight-opening method
                ' maps the same location to DOAstragalOffset. The enum value means different keys
                ' depending on which method is asked.
                sngValue = GetDrawingOffset(window, "DistBetweenLeftCenterAndRightCenterGlass", 1.0, lOffsetList)

            Case OffsetLocations.DistanceBetweenGlass
                sngValue = GetDrawingOffset(window, "DistanceBetweenGlass", 1.0, lOffsetList)

            Case OffsetLocations.DistanceBetweenLeftGlass
                sngValue = GetDrawingOffset(window, "DistBetweenLeftGlass", 1.0, lOffsetList)

            Case OffsetLocations.DistanceBetweenRightGlass
                sngValue = GetDrawingOffset(window, "DistBetweenRightGlass", 1.0, lOffsetList)

            Case OffsetLocations.LeftCenterGlassHead
                sngValue = GetDrawingOffset(window, "LeftCenterGlassHeadOffset", 1.0, lOffsetList)

            Case OffsetLocations.LeftCenterGlassSill
                sngValue = GetDrawingOffset(window, "LeftCenterGlassSillOffset", 1.0, lOffsetList)

            Case OffsetLocations.RightCenterGlassHead
                sngValue = GetDrawingOffset(window, "RightCenterGlassHeadOffset", 1.0, lOffsetList)

            Case OffsetLocations.RightCenterGlassSill
                sngValue = GetDrawingOffset(window, "RightCenterGlassSillOffset", 1.0, lOffsetList)

        End Select

        ' The result is either a value GetDrawingOffset returned for the chosen key or the 1.0
        ' default; no scaling or conversion is applied in this method.
        Return sngValue

    End Function


    ''' <summary>
    ''' Gets a glass-to-sash offset in two stages. First the location is turned into a key for
    ''' GetDrawingOffset with default 1.0. Then, when drawing information carries a numeric
    ''' parameter under the matching display name from DetermineLocationMapping, that parameter
    ''' replaces the first value. There is no side fallback like the glass version has, and the
    ''' plain Glass location has no case here.
    ''' </summary>
    Public Overridable Function GetSashOffsetValue(ByVal window As AWindow, ByVal ProductType As ProductTypes, ByVal OffsetLocation As OffsetLocations, ByRef lOffsetList As DrawingOffsetList) As Single

        ' The key names in this Select must stay in step with the display names in
        ' DetermineLocationMapping. Both switch on the same locations, and a location added to
        ' only one of them gets an offset-list key without a parameter override, or the other way
        ' round.
        Dim sOffsetName As String = String.Empty

        Select Case OffsetLocation

            Case OffsetLocations.GlassLeftSide
                sOffsetName = "GlasstoSashLeftSideOffset"
            Case OffsetLocations.GlassRightSide
                sOffsetName = "GlasstoSashRightSideOffset"
            Case OffsetLocations.GlassHead
                sOffsetName = "GlasstoSashHeadOffset"
            Case OffsetLocations.GlassSill
                sOffsetName = "GlasstoSashSillOffset"
            Case OffsetLocations.UpperGlassLeftSide
                sOffsetName = "UpperGlasstoSashLeftSideOffset"
            Case OffsetLocations.UpperGlassRightSide
                sOffsetName = "UpperGlasstoSashRightSideOffset"
            Case OffsetLocations.UpperGlass
                sOffsetName = "UpperGlasstoSashSideOffset"
            Case OffsetLocations.UpperGlassHead
                sOffsetName = "UpperGlasstoSashHeadOffset"
            Case OffsetLocations.UpperGlassSill
                sOffsetName = "UpperGlasstoSashSillOffset"
            Case OffsetLocations.LowerGlassLeftSide
                sOffsetName = "LowerGlasstoSashLeftSideOffset"
            Case OffsetLocations.LowerGlassRightSide
                sOffsetName = "LowerGlasstoSashRightSideOffset"
            Case OffsetLocations.LowerGlass
                sOffsetName = "LowerGlasstoSashSideOffset"
            Case OffsetLocations.LowerGlassHead
                sOffsetName = "LowerGlasstoSashHeadOffset"
            Case OffsetLocations.LowerGlassSill
                sOffsetName = "LowerGlasstoSashSillOffset"
            Case OffsetLocations.OpGlass
                sOffsetName = "OpGlasstoSashSideOffset"
            Case OffsetLocations.OpGlassHead
                sOffsetName = "OpGlasstoSashHeadOffset"
            Case OffsetLocations.OpGlassSill
                sOffsetName = "OpGlasstoSashSillOffset"
            Case OffsetLocations.FixedGlass
                sOffsetName = "FixedGlasstoSashSideOffset"
            Case OffsetLocations.FixedGlassHead
                sOffsetName = "FixedGlasstoSashHeadOffset"
            Case OffsetLocations.FixedGlassSill
                sOffsetName = "FixedGlasstoSashSillOffset"
            Case OffsetLocations.LeftGlassSide
                sOffsetName = "LeftGlasstoSashSideOffset"
            Case OffsetLocations.LeftGlassHead
                sOffsetName = "LeftGlasstoSashHeadOffset"
            Case OffsetLocations.LeftGlassSill
                sOffsetName = "LeftGlasstoSashSillOffset"
            Case OffsetLocations.CenterGlassHead
                sOffsetName = "CenterGlasstoSashHeadOffset"
            Case OffsetLocations.CenterGlassSill
                sOffsetName = "CenterGlasstoSashSillOffset"
            Case OffsetLocations.CenterGlassLeftSide
                sOffsetName = "CenterGlasstoSashLeftSideOffset"
            Case OffsetLocations.CenterGlassRightSide
                sOffsetName = "CenterGlasstoSashRightSideOffset"
            Case OffsetLocations.RightGlassSide
                sOffsetName = "RightGlasstoSashSideOffset"
            Case OffsetLocations.RightGlassHead
                sOffsetName = "RightGlasstoSashHeadOffset"
            Case OffsetLocations.RightGlassSill
                sOffsetName = "RightGlasstoSashSillOffset"
            Case OffsetLocations.FixedGlassInterlock
                sOffsetName = "FixedGlasstoSashInterlockOffset"
            Case OffsetLocations.OpGlassInterlock
                sOffsetName = "OpGlasstoSashInterlockOffset"
                'Adding support to Glass to Sash offsets for New Center Glass
            Case OffsetLocations.LeftCenterGlassHead
                sOffsetName = "LeftCenterGlasstoSashHeadOffset"
            Case OffsetLocations.LeftCenterGlassSill
                sOffsetName = "LeftCenterGlasstoSashSillOffset"
            Case OffsetLocations.LeftCenterGlassLeftSide
                sOffsetName = "LeftCenterGlasstoSashLeftSideOffset"
            Case OffsetLocations.LeftCenterGlassRightSide
                sOffsetName = "LeftCenterGlasstoSashRightSideOffset"
            Case OffsetLocations.RightCenterGlassHead
                sOffsetName = "RightCenterGlasstoSashHeadOffset"
            Case OffsetLocations.RightCenterGlassSill
                sOffsetName = "RightCenterGlasstoSashSillOffset"
            Case OffsetLocations.RightCenterGlassLeftSide
                sOffsetName = "RightCenterGlasstoSashLeftSideOffset"
            Case OffsetLocations.RightCenterGlassRightSide
                sOffsetName = "RightCenterGlasstoSashRightSideOffset"

        End Select


        Dim sngValue As Single

        ' This value is only provisional; the drawing-parameter block below may overwrite it.
        sngValue = GetDrawingOffset(window, sOffsetName, 1.0, lOffsetList)

        'If a Center Glass check to see what the Drawing height and width is to determine of the parameter is a Percent of
        'height or width and convert as necessary.  Only applys to Paradigm Windows.
        'Reason being to fix issue with when center glass width were greater than 50%.  In affect meaning that the glass
        'to sash percentage parameter was plowing into the interior center glass vertical when greater than 50%.
        Dim drawingInformation As New DrawingInformation
        ' The product type and shape are taken from the window itself, not from the ProductType
        ' argument, so the drawing information lookup depends only on the window.
        drawingInformation.ProductType = window.ProductType
        drawingInformation.Shape = window.Shape

        ' The arguments go in as an object array so the library routine can put its result back
        ' into the array. Element 1 has to be the DrawingInformation because that is the slot read
        ' after the call.
        Dim drawingArguments As Object() = New Object() {window, drawingInformation}
        ' The library, class and function are chosen by the number 220 and the two name strings,
        ' so renaming WindowDrawing or GetDrawingInformation on the target side breaks this call
        ' at run time rather than at compile time.
        LibraryObject.RunPKLibraryClassFunction(220, "WindowDrawing", "GetDrawingInformation", drawingArguments)
        ' The object is read back from the array instead of reusing the local variable, so a
        ' replacement DrawingInformation placed in the slot by the callee is picked up. If the
        ' callee leaves something other than a DrawingInformation there, CType throws.
        drawingInformation = CType(drawingArguments(1), DrawingInformation)

        'make sure drawing offset and drawing information is available
        If Not drawingInformation.Parameters Is Nothing AndAlso drawingInformation.Parameters.Count > 0 Then

            Dim parametricParameter As ParametricParameter
            ' The parameter collection is keyed by spaced display names, not by the compact
            ' offset-list key used above. For example, GlassHead gives the key
            ' "GlasstoSashHeadOffset" for the offset list but "Glass to Sash Head Offset" for the
            ' parameter lookup.
            Dim offsetParameterName As String = DetermineLocationMapping(OffsetLocation)

            ' The named lookup result is tested for Nothing on the next line before it is used,
            ' and a Nothing result keeps the offset-list value.
            parametricParameter = drawingInformation.Parameters(offsetParameterName)

            'make sure offset parameter is available in drawing information.
            If Not parametricParameter Is Nothing Then
                ' Only a value that IsNumeric accepts replaces the offset-list value. For example,
                ' a parameter value of "0.4" makes the method return 0.4 even if
                ' GlasstoSashHeadOffset gave 0.75, while a value of "abc" leaves the 0.75 in
                ' place.
                If IsNumeric(parametricParameter.Value) = True Then
                    'get Glass to sash percentage.
                    sngValue = CSng(drawingInformation.Parameters(offsetParameterName).Value)

                End If
            End If
        End If
        ' The result is the drawing parameter when it was present and numeric; otherwise it is
        ' whatever GetDrawingOffset returned.
        Return sngValue

    End Function

    ''' <summary>
    ''' Converts a location into the spaced parameter name used as the key in
    ''' DrawingInformation.Parameters. It covers the same locations as the Select in
    ''' GetSashOffsetValue and is only called from there.
    ''' </summary>
    Private Function DetermineLocationMapping(ByVal Offsetlocation As OffsetLocations) As String

        ' A location with no case keeps this initial value, and that value is then used as the
        ' parameter key by the caller.
        Dim offsetParameterName As String = String.Empty

        Select Case Offsetlocation
            Case OffsetLocations.GlassLeftSide
                offsetParameterName = "Glass to Sash Left Side Offset"
            Case OffsetLocations.GlassRightSide
                offsetParameterName = "Glass to Sash Right Side Offset"
            Case OffsetLocations.GlassHead
                offsetParameterName = "Glass to Sash Head Offset"
            Case OffsetLocations.GlassSill
                offsetParameterName = "Glass to Sash Sill Offset"
            Case OffsetLocations.UpperGlassLeftSide
                offsetParameterName = "Upper Glass to Sash Left Side Offset"
            Case OffsetLocations.UpperGlassRightSide
                offsetParameterName = "Upper Glass to Sash Right Side Offset"
            Case OffsetLocations.UpperGlass
                offsetParameterName = "Upper Glass to Sash Side Offset"
            Case OffsetLocations.UpperGlassHead
                offsetParameterName = "Upper Glass to Sash Head Offset"
            Case OffsetLocations.UpperGlassSill
                offsetParameterName = "Upper Glass to Sash Sill Offset"
            Case OffsetLocations.LowerGlassLeftSide
                offsetParameterName = "Lower Glass to Sash Left Side Offset"
            Case OffsetLocations.LowerGlassRightSide
                offsetParameterName = "Lower Glass to Sash Right Side Offset"
            Case OffsetLocations.LowerGlass
                offsetParameterName = "Lower Glass to Sash Side Offset"
            Case OffsetLocations.LowerGlassHead
                offsetParameterName = "Lower Glass to Sash Head Offset"
            Case OffsetLocations.LowerGlassSill
                offsetParameterName = "Lower Glass to Sash Sill Offset"
            Case OffsetLocations.OpGlass
                offsetParameterName = "Op Glass to Sash Side Offset"
            Case OffsetLocations.OpGlassHead
                offsetParameterName = "Op Glass to Sash Head Offset"
            Case OffsetLocations.OpGlassSill
                offsetParameterName = "Op Glass to Sash Sill Offset"
            Case OffsetLocations.FixedGlass
                offsetParameterName = "Fixed Glass to Sash Side Offset"
            Case OffsetLocations.FixedGlassHead
                offsetParameterName = "Fixed Glass to Sash Head Offset"
            Case OffsetLocations.FixedGlassSill
                offsetParameterName = "Fixed Glass to Sash Sill Offset"
            Case OffsetLocations.LeftGlassSide
                offsetParameterName = "Left Glass to Sash Side Offset"
            Case OffsetLocations.LeftGlassHead
                offsetParameterName = "Left Glass to Sash Head Offset"
            Case OffsetLocations.LeftGlassSill
                offsetParameterName = "Left Glass to Sash Sill Offset"
            Case OffsetLocations.CenterGlassHead
                offsetParameterName = "Center Glass to Sash Head Offset"
            Case OffsetLocations.CenterGlassSill
                offsetParameterName = "Center Glass to Sash Sill Offset"
            Case OffsetLocations.CenterGlassLeftSide
                offsetParameterName = "Center Glass to Sash Left Side Offset"
            Case OffsetLocations.CenterGlassRightSide
                offsetParameterName = "Center Glass to Sash Right Side Offset"
            Case OffsetLocations.RightGlassSide
                offsetParameterName = "Right Glass to Sash Side Offset"
            Case OffsetLocations.RightGlassHead
                offsetParameterName = "Right Glass to Sash Head Offset"
            Case OffsetLocations.RightGlassSill
                offsetParameterName = "Right Glass to Sash Sill Offset"
            Case OffsetLocations.FixedGlassInterlock
                offsetParameterName = "Fixed Glass to Sash Interlock Offset"
            Case OffsetLocations.OpGlassInterlock
                offsetParameterName = "Op Glass to Sash Interlock Offset"
                'Adding support to Glass to Sash offsets for New Center Glass
            Case OffsetLocations.LeftCenterGlassHead
                offsetParameterName = "Left Center Glass to Sash Head Offset"
            Case OffsetLocations.LeftCenterGlassSill
                offsetParameterName = "Left Center Glass to Sash Sill Offset"
            Case OffsetLocations.LeftCenterGlassLeftSide
                offsetParameterName = "Left Center Glass to Sash Left Side Offset"
            Case OffsetLocations.LeftCenterGlassRightSide
                offsetParameterName = "Left Center Glass to Sash Right Side Offset"
            Case OffsetLocations.RightCenterGlassHead
                offsetParameterName = "Right Center Glass to Sash Head Offset"
            Case OffsetLocations.RightCenterGlassSill
                offsetParameterName = "Right Center Glass to Sash Sill Offset"
            Case OffsetLocations.RightCenterGlassLeftSide
                offsetParameterName = "Right Center Glass to Sash Left Side Offset"
            Case OffsetLocations.RightCenterGlassRightSide
                offsetParameterName = "Right Center Glass to Sash Right Side Offset"

        End Select

        ' The returned name is used only as a lookup key; the parameter value is not checked here.
        Return offsetParameterName

    End Function


    ''' <summary>
    ''' Same pattern as GetGlassOffsetValue, but for daylight opening keys with 0.5 as both the
    ''' default and the fallback sentinel. The left and right side locations fall back to the
    ''' general daylight opening side key.
    ''' </summary>
    Public Overridable Function GetDaylightOpeningOffsetValue(ByVal window As AWindow, ByVal ProductType As ProductTypes, ByVal OffsetLocation As OffsetLocations, ByRef lOffsetList As DrawingOffsetList) As Single

        ' Any location without a case below, such as the Upper or Lower left and right side
        ' variants, returns 0.5 without any offset lookup.
        Dim sngValue As Single = 0.5

        Select Case OffsetLocation

            Case OffsetLocations.Glass
                sngValue = GetDrawingOffset(window, "DaylightOpeningSideOffset", 0.5, lOffsetList)

            Case OffsetLocations.GlassLeftSide
                sngValue = GetDrawingOffset(window, "DOLeftSideOffset", 0.5, lOffsetList)
                ' As in the glass method, a stored value of exactly 0.5 counts as missing and
                ' triggers the fallback.
                If sngValue = 0.5 Then
                    ' The Glass case has no fallback, so this recursion ends after one level. For
                    ' example, DOLeftSideOffset returning 0.5 and DaylightOpeningSideOffset
                    ' returning 0.3125 gives 0.3125.
                    sngValue = GetDaylightOpeningOffsetValue(window, ProductType, OffsetLocations.Glass, lOffsetList)
                End If

            Case OffsetLocations.GlassRightSide
                sngValue = GetDrawingOffset(window, "DORightSideOffset", 0.5, lOffsetList)
                If sngValue = 0.5 Then
                    sngValue = GetDaylightOpeningOffsetValue(window, ProductType, OffsetLocations.Glass, lOffsetList)
                End If

            Case OffsetLocations.GlassHead
                sngValue = GetDrawingOffset(window, "DaylightOpeningHeadOffset", 0.5, lOffsetList)

            Case OffsetLocations.GlassSill
                sngValue = GetDrawingOffset(window, "DaylightOpeningSillOffset", 0.5, lOffsetList)

            Case OffsetLocations.UpperGlass
                sngValue = GetDrawingOffset(window, "UpperDOSideOffset", 0.5, lOffsetList)

            Case OffsetLocations.UpperGlassHead
                sngValue = GetDrawingOffset(window, "UpperDOHeadOffset", 0.5, lOffsetList)

            Case OffsetLocations.UpperGlassSill
                sngValue = GetDrawingOffset(window, "UpperDOSillOffset", 0.5, lOffsetList)

            Case OffsetLocations.LowerGlass
                sngValue = GetDrawingOffset(window, "LowerDOSideOffset", 0.5, lOffsetList)

            Case OffsetLocations.LowerGlassHead
                sngValue = GetDrawingOffset(window, "LowerDOHeadOffset", 0.5, lOffsetList)

            Case OffsetLocations.LowerGlassSill
                sngValue = GetDrawingOffset(window, "LowerDOSillOffset", 0.5, lOffsetList)

            Case OffsetLocations.OpGlass
                sngValue = GetDrawingOffset(window, "OpDOSideOffset", 0.5, lOffsetList)

            Case OffsetLocations.OpGlassHead
                sngValue = GetDrawingOffset(window, "OpDOHeadOffset", 0.5, lOffsetList)

            Case OffsetLocations.OpGlassSill
                sngValue = GetDrawingOffset(window, "OpDOSillOffset", 0.5, lOffsetList)

            Case OffsetLocations.FixedGlass
                sngValue = GetDrawingOffset(window, "FixedDOSideOffset", 0.5, lOffsetList)

            Case OffsetLocations.FixedGlassHead
                sngValue = GetDrawingOffset(window, "FixedDOHeadOffset", 0.5, lOffsetList)

            Case OffsetLocations.FixedGlassSill
                sngValue = GetDrawingOffset(window, "FixedDOSillOffset", 0.5, lOffsetList)

            Case OffsetLocations.LeftGlassSide
                sngValue = GetDrawingOffset(window, "LeftDOSideOffset", 0.5, lOffsetList)

            Case OffsetLocations.LeftGlassHead
                sngValue = GetDrawingOffset(window, "LeftDOHeadOffset", 0.5, lOffsetList)

            Case OffsetLocations.LeftGlassSill
                sngValue = GetDrawingOffset(window, "LeftDOSillOffset", 0.5, lOffsetList)

            Case OffsetLocations.CenterGlassHead
                sngValue = GetDrawingOffset(window, "CenterDOHeadOffset", 0.5, lOffsetList)

            Case OffsetLocations.CenterGlassSill
                sngValue = GetDrawingOffset(window, "CenterDOSillOffset", 0.5, lOffsetList)

            Case OffsetLocations.RightGlassSide
                sngValue = GetDrawingOffset(window, "RightDOSideOffset", 0.5, lOffsetList)

            Case OffsetLocations.RightGlassHead
                sngValue = GetDrawingOffset(window, "RightDOHeadOffset", 0.5, lOffsetList)

            Case OffsetLocations.RightGlassSill
                sngValue = GetDrawingOffset(window, "RightDOSillOffset", 0.5, lOffsetList)

            Case OffsetLocations.FixedGlassInterlock
                sngValue = GetDrawingOffset(window, "FixedInterlockOffset", 0.5, lOffsetList)

            Case OffsetLocations.OpGlassInterlock
                sngValue = GetDrawingOffset(window, "OpInterlockOffset", 0.5, lOffsetList)

            Case OffsetLocations.DOAstragalLength
                ' DOAstragalLength has its own key here, unlike the glass method, which maps the
                ' same location to a distance key.
                sngValue = GetDrawingOffset(window, "DOAstragalOffset", 0.5, lOffsetList)

                'Adding support for Interlock Offsets for Separator argument
            Case OffsetLocations.LeftCenterGlassLeftInterlock
                ' These interlock locations exist only in this method; neither the glass nor the
                ' sash method has a case for them, so there they give their defaults or a blank
                ' key.
                sngValue = GetDrawingOffset(window, "LeftDOInterlockOffset", 0.5, lOffsetList)
            Case OffsetLocations.RightCenterGlassRightInterlock
                sngValue = GetDrawingOffset(window, "RightDOInterlockOffset", 0.5, lOffsetList)
            Case OffsetLocations.CenterGlassLeftInterlock
                sngValue = GetDrawingOffset(window, "CenterDOInterlockLeftOffset", 0.5, lOffsetList)
            Case OffsetLocations.CenterGlassRightInterlock
                sngValue = GetDrawingOffset(window, "CenterDOInterlockRightOffset", 0.5, lOffsetList)
                'Adding support for DO values that are unique to Interlock Offsets when 
                'there's a left center and a right center added.
            Case OffsetLocations.LeftCenterGlassLeftSide
                ' The left and right side locations of the two centre glasses read interlock-named
                ' keys here, whereas in GetSashOffsetValue the same locations read side keys.
                ' Callers need to expect different key families per method.
                sngValue = GetDrawingOffset(window, "LeftCenterDOInterlockLeftOffset", 0.5, lOffsetList)
            Case OffsetLocations.LeftCenterGlassRightSide
                sngValue = GetDrawingOffset(window, "LeftCenterDOInterlockRightOffset", 0.5, lOffsetList)
            Case OffsetLocations.RightCenterGlassLeftSide
                sngValue = GetDrawingOffset(window, "RightCenterDOInterlockLeftOffset", 0.5, lOffsetList)
            Case OffsetLocations.RightCenterGlassRightSide
                sngValue = GetDrawingOffset(window, "RightCenterDOInterlockRightOffset", 0.5, lOffsetList)

                'Adding Offset support for Center Glass.  New Center Glass supports Head and Sill Offsets
            Case OffsetLocations.LeftCenterGlassHead
                ' The head and sill keys for the left and right centre glass follow the same
                ' naming as the other daylight opening head and sill keys, with no fallback to a
                ' general key.
                sngValue = GetDrawingOffset(window, "LeftCenterDOHeadOffset", 0.5, lOffsetList)
            Case OffsetLocations.LeftCenterGlassSill
                sngValue = GetDrawingOffset(window, "LeftCenterDOSillOffset", 0.5, lOffsetList)
            Case OffsetLocations.RightCenterGlassHead
                sngValue = GetDrawingOffset(window, "RightCenterDOHeadOffset", 0.5, lOffsetList)
            Case OffsetLocations.RightCenterGlassSill
                sngValue = GetDrawingOffset(window, "RightCenterDOSillOffset", 0.5, lOffsetList)
        End Select

        ' The result is either the value GetDrawingOffset returned for the chosen key, the
        ' fallback side value, or the 0.5 default for unlisted locations.
        Return sngValue

    End Function


End Class
