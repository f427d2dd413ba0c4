' Answers yes/no questions about the windows in a VSACommon order, looks up fiberglass slab codes
' and their options in the attributes table, reads client profile values with fallbacks, and
' builds the stacking connection points for a window set. The order checks walk every Windowset
' and every Window and compare backend answer names against fixed uppercase strings. The slab
' helpers build SQL text from question answers, run it through PKDataAccess and read the first
' column of each returned row; any exception is swallowed and the default result is returned.
' CreateWindowSetStackPoints rebuilds SourceWindowSet.StackingConnectionPoints from nothing on
' each call, working left to right over the windows, their right mulls, their grille bars and the
' gaps between their glass pieces.
Imports WeltaRia.PK_Library_Common
Imports System.Math

Imports WeltaRia
Partial Public Class BrickmouldDimensionCalculator
    Inherits GeneratedScript_TransformLogic

#Region " Custom Script Library Items "

    ''' <summary>
    ''' Scans every window of every window set and reports True when any window's transom or
    ''' sidelite frame material answer is exactly "WELDED PVC"; a Nothing order gives False.
    ''' </summary>
    Public Function hasweldedpvcunits(ByVal oc As VSACommon) As Boolean
        hasweldedpvcunits = False
        ' The loop does not stop at the first match, and an exception part way through is
        ' swallowed, so the result is whatever had been found before the failure.
        Try
            If Not oc Is Nothing Then
                For Each ow As Windowset In oc.WindowSets
                    For Each w As Window In ow.Windows
                        If GetAnswerBackendName(w, qgFRAME, qFRAME__TRANSOM_FRAME_MATERIAL) = "WELDED PVC" Then
                            hasweldedpvcunits = True
                        End If
                        If GetAnswerBackendName(w, qgFRAME, qFRAME__SIDELITE_FRAME_MATERIAL) = "WELDED PVC" Then
                            hasweldedpvcunits = True
                        End If
                    Next
                Next
            End If
        Catch ex As System.Exception
        End Try
    End Function


    ''' <summary>
    ''' Returns True as soon as one window's steel slab answer matches one of four fixed slab names,
    ''' and False otherwise or when oc is Nothing.
    ''' </summary>
    Public Function HasNovatechDesignCollectionSlab(ByVal oc As VSACommon) As Boolean
        HasNovatechDesignCollectionSlab = False

        Dim slab As String
        Try
            If Not oc Is Nothing Then
                For Each ow As Windowset In oc.WindowSets
                    For Each w As Window In ow.Windows

                        ' Nothing entries in a window set are skipped rather than raising, so one
                        ' empty slot does not end the scan.
                        If Not w Is Nothing Then

                            slab = GetAnswerBackendName(w, qgDOORPANEL, qDOORPANELSTEELSLAB)
                            'Return True or False depending on whether its  Novatech Design Collection Slab
                            Select Case slab
                                ' The case labels are uppercased, so a backend name only matches
                                ' when it is stored in uppercase; for example "Oso Slab" as stored
                                ' would not match "OSO SLAB".
                                Case "5-Panel Linea".ToUpper
                                    HasNovatechDesignCollectionSlab = True
                                Case "Mundo Slab".ToUpper
                                    HasNovatechDesignCollectionSlab = True
                                Case "Oso Slab".ToUpper
                                    HasNovatechDesignCollectionSlab = True
                                Case "Urbano".ToUpper
                                    HasNovatechDesignCollectionSlab = True
                                Case Else
                                    HasNovatechDesignCollectionSlab = False
                            End Select
                            ' Leaving here on the first match keeps a later non-matching window
                            ' from resetting the result to False through Case Else.
                            If HasNovatechDesignCollectionSlab Then Return True

                        End If

                    Next
                Next
            End If

        Catch ex As System.Exception
        End Try
    End Function


    ''' <summary>
    ''' Builds the fiberglass slab code for one window from its slab style, manufacturer, texture
    ''' and door size, returning "" when any of these is blank, the question group is Nothing, or
    ''' the lookup fails.
    ''' </summary>
    Public Function GetFiberglassSlabCode(ByRef ow As Window) As String

        Dim _result As String = ""
        Dim isSidelite As Boolean = False
        Dim answergroup As QuestionGroup
        Dim SlabManufacturerQuestionName As String = ""
        Dim SlabStyleQuestionName As String = ""
        Dim SlabTextureQuestionName As String = ""
        Dim DoorSize As String = ""
        Dim SlabManufacturerText As String = ""
        Dim SlabStyleText As String = ""
        Dim SlabTextureText As String = ""

        ' Double egress, swing, all-glass and sidelite product types read their slab answers from
        ' the sidelite panel group; every other type reads the door panel group with the matching
        ' door panel question names.
        If (ow.ProductTypeID = ProductTypes.EMERGENCYEXITDOUBLEEGRESS) Or _
        (ow.ProductTypeID = ProductTypes.SWINGLEFTRIGHT) Or _
        (ow.ProductTypeID = ProductTypes.ALLGLASSDOOR) Or _
        (ow.ProductTypeID = ProductTypes.DBRIGHTSWINGALLGLASSDOOR) Or _
        (ow.ProductTypeID = ProductTypes.SIDELITE) Then
            answergroup = ow.QuestionGroups(qgSIDELITEPANEL)
            isSidelite = True
            SlabManufacturerQuestionName = qSIDELITEFIBERGLASSSLABMANUFACTURER
            SlabStyleQuestionName = qSIDELITEFIBERGLASSSLAB
            SlabTextureQuestionName = qSIDELITEFIBERGLASSSLABTEXTURE
        Else
            answergroup = ow.QuestionGroups(qgDOORPANEL)
            SlabManufacturerQuestionName = qDOORPANELFIBERGLASSSLABMANUFACTURER
            SlabStyleQuestionName = qDOORPANELFIBERGLASSSLAB
            SlabTextureQuestionName = qDOORPANELFIBERGLASSSLABTEXTURE
        End If

        SlabTextureText = ""
        SlabStyleText = ""
        SlabManufacturerText = ""
        DoorSize = ""

        ' The door size is one of the four lookup keys, so an empty size from GetDoorSize makes
        ' the whole method return "".
        DoorSize = GetDoorSize(ow, False)

        If Not answergroup Is Nothing Then
            ' Each answer is read only when both the question and its current answer exist; a
            ' missing one leaves its text as "", which later blocks the query.
            If Not answergroup.Questions(SlabStyleQuestionName) Is Nothing Then
                If Not answergroup.Questions(SlabStyleQuestionName).CurrentAnswer Is Nothing Then
                    SlabStyleText = answergroup.Questions(SlabStyleQuestionName).CurrentAnswer.BackendName
                End If
            End If

            If Not answergroup.Questions(SlabManufacturerQuestionName) Is Nothing Then
                If Not answergroup.Questions(SlabManufacturerQuestionName).CurrentAnswer Is Nothing Then
                    SlabManufacturerText = answergroup.Questions(SlabManufacturerQuestionName).CurrentAnswer.BackendName
                End If
            End If

            If Not answergroup.Questions(SlabTextureQuestionName) Is Nothing Then
                If Not answergroup.Questions(SlabTextureQuestionName).CurrentAnswer Is Nothing Then
                    SlabTextureText = answergroup.Questions(SlabTextureQuestionName).CurrentAnswer.BackendName
                End If
            End If


            ' All four values must be non-empty; the query is never sent with a partial key.
            If SlabTextureText <> "" And DoorSize <> "" And SlabManufacturerText <> "" And SlabStyleText <> "" Then

                Dim _query As String = ""
                ' Single quotes in each answer are doubled before being placed in the SQL text, so
                ' a value such as O'Brien becomes O''Brien inside the literal.
                _query = "Select attrvalue from attributes where groupid = 446 and attr2 = '" & DoorSize.Replace("'", "''") & _
                         "' and attr1 = '" & SlabStyleText.Replace("'", "''") & _
                          "' and attr3 = '" & SlabTextureText.Replace("'", "''") & _
                           "' and flddesc = '" & SlabManufacturerText.Replace("'", "''") & "'"
                Try
                    ' PKDataAccess is created with this script object, and ExecuteQuery may return
                    ' Nothing or a DataSet with no tables; both cases leave DA_dt as Nothing and
                    ' the result as "".
                    Dim _dbq As PKDataAccess = New PKDataAccess(Me)
                    Dim DA_dt As DataTable = Nothing
                    Dim DA_ds As DataSet = _dbq.ExecuteQuery(_query)
                    If Not DA_ds Is Nothing Then
                        If DA_ds.Tables.Count > 0 Then
                            DA_dt = DA_ds.Tables(0)
                        End If
                    End If
                    If Not DA_dt Is Nothing Then
                        ' When several rows match, each overwrites the previous one, so the code
                        ' from the last returned row is the one used.
                        For Each dr As DataRow In DA_dt.Rows
                            _result = dr(0).ToString
                        Next
                    End If

                Catch ex As System.Exception
                End Try


            End If

        End If

        ' Database errors are swallowed above, so callers see "" both for no match and for a
        ' failed query.
        Return _result
    End Function


    ''' <summary>
    ''' Looks up SlabCode in attribute group 458 and returns True when any matching row has "Y" in
    ''' attr2, compared case-insensitively by uppercasing.
    ''' </summary>
    Private Function IsFiberglassSlabMultipointAvailable(ByVal SlabCode As String) As Boolean
        Dim _query As String
        Dim _result As Boolean = False
        Dim _attr2 As String = ""
        _query = ""
        ' SlabCode is quoted with single quotes doubled; a Nothing SlabCode throws here, outside
        ' the Try, rather than returning False.
        _query = "Select attr2 from attributes where groupid = 458 and attr1 = '" & SlabCode.Replace("'", "''") & "'"

        Try
            Dim _dbq As PKDataAccess = New PKDataAccess(Me)
            Dim DA_dt As DataTable = Nothing
            Dim DA_ds As DataSet = _dbq.ExecuteQuery(_query)
            If Not DA_ds Is Nothing Then
                If DA_ds.Tables.Count > 0 Then
                    DA_dt = DA_ds.Tables(0)
                End If
            End If
            If Not DA_dt Is Nothing Then
                ' Any single "Y" row is enough; later rows with other values do not turn the
                ' result back to False.
                For Each dr As DataRow In DA_dt.Rows
                    _attr2 = dr(0).ToString.ToUpper

                    If _attr2 = "Y" Then
                        _result = True
                    End If

                Next
            End If

        Catch ex As System.Exception
        End Try
        ' No rows, no tables or a failed query all give False.
        Return _result
    End Function

    ''' <summary>
    ''' Same lookup as IsFiberglassSlabMultipointAvailable against attribute group 458, but reads
    ''' attr3 and returns True when any matching row holds "Y" in any case.
    ''' </summary>
    Private Function IsFiberglassSlabReinforcementAvailable(ByVal SlabCode As String) As Boolean
        Dim _query As String
        Dim _result As Boolean = False
        Dim _attr3 As String = ""
        _query = ""
        ' A Nothing SlabCode fails on Replace here, before the Try block, so the exception reaches
        ' the caller.
        _query = "Select attr3 from attributes where groupid = 458 and attr1 = '" & SlabCode.Replace("'", "''") & "'"

        Try
            Dim _dbq As PKDataAccess = New PKDataAccess(Me)
            Dim DA_dt As DataTable = Nothing
            Dim DA_ds As DataSet = _dbq.ExecuteQuery(_query)
            If Not DA_ds Is Nothing Then
                If DA_ds.Tables.Count > 0 Then
                    DA_dt = DA_ds.Tables(0)
                End If
            End If
            If Not DA_dt Is Nothing Then
                For Each dr As DataRow In DA_dt.Rows
                    _attr3 = dr(0).ToString.ToUpper
                    If _attr3 = "Y" Then
                        _result = True
                    End If

                Next
            End If

        Catch ex As System.Exception
        End Try
        ' Returns False when the slab code has no rows, the query fails, or no row has "Y".
        Return _result
    End Function

    ''' <summary>
    ''' Returns the client's integration ID, or "" when the order, its client info or the ID itself
    ''' is Nothing.
    ''' </summary>
    Private Function GetClientIntegrationID(ByVal oC As VSACommon) As String
        GetClientIntegrationID = ""
        If Not oC Is Nothing Then
            If Not oC.clientInfo Is Nothing Then
                If Not oC.clientInfo.IntegrationID Is Nothing Then
                    GetClientIntegrationID = oC.clientInfo.IntegrationID
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Reads the price book setting from the client profile extra fields of this script object, not
    ''' from oc, and returns it uppercased.
    ''' </summary>
    Private Function GetClientPricebookSetting(ByVal oc As VSACommon)
        Dim _pricebookSetting As String = ""
        If Not Me.clientInfo Is Nothing Then
            ' Len of Nothing is 0 in Visual Basic, so an unset extra field falls through and the
            ' method returns "".
            Dim iExtraField As String = Me.clientInfo.ExtraField(clientProfileExtraFields.clientPriceBookSetting)
            If Len(iExtraField) > 0 Then
                _pricebookSetting = iExtraField
            End If
        End If
        Return _pricebookSetting.ToUpper
    End Function


    ''' <summary>
    ''' Finds a client region by trying the database shipping state, then the shipping state, then
    ''' the clientRegion extra field, and returns the first non-blank value in uppercase.
    ''' </summary>
    Private Function GetClientRegion_OLD(ByVal oc As VSACommon, ByVal clientID As String) As String
        GetClientRegion_OLD = ""
        If Not oc Is Nothing Then
            If Not oc.clientInfo Is Nothing Then
                If Not oc.clientInfo.DatabaseShippingInfo Is Nothing Then
                    If Not oc.clientInfo.DatabaseShippingInfo.State Is Nothing Then
                        GetClientRegion_OLD = oc.clientInfo.DatabaseShippingInfo.State
                    End If
                End If
            End If
        End If
        ' A value made only of spaces counts as empty here, so a state of "  " moves on to the
        ' next source instead of being returned.
        If GetClientRegion_OLD.Replace(" ", "") = "" Then
            If Not oc Is Nothing Then
                If Not oc.clientInfo Is Nothing Then
                    If Not oc.clientInfo.ShippingInfo Is Nothing Then
                        If Not oc.clientInfo.ShippingInfo.State Is Nothing Then
                            GetClientRegion_OLD = oc.clientInfo.ShippingInfo.State
                        End If
                    End If
                End If
            End If
        End If


        ' The extra field lookup sits in its own Try, so a failure reading it leaves the region as
        ' the blank value found so far.
        If GetClientRegion_OLD.Replace(" ", "") = "" Then
            If Not oc Is Nothing Then
                If Not oc.clientInfo Is Nothing Then
                    Try
                        If Not oc.clientInfo.ExtraField(clientProfileExtraFields.clientRegion) Is Nothing Then
                            GetClientRegion_OLD = oc.clientInfo.ExtraField(clientProfileExtraFields.clientRegion).ToString
                        End If
                    Catch ex As System.Exception
                    End Try


                End If
            End If
        End If
        ' Every source is uppercased on the way out, for example "on" becomes "ON"; when all three
        ' are blank or missing the result is blank.
        Return GetClientRegion_OLD.ToUpper
    End Function


    ''' <summary>
    ''' Create Universal.CAD stacking points
    ''' </summary>
    Public Overrides Sub CreateWindowSetStackPoints(ByVal SourceGrilleEngine As AGrilleEngine, ByVal SourceWindowSet As Windowset)
        ' Stacking points all sit on the window set's bottom edge (EndY), except grille bar and
        ' glass gap points, which use other heights set below.
        Dim Y As Single = SourceWindowSet.EndY
        Dim LastX As Single = System.Single.MinValue
        Dim Pt As Point
        Dim _leftSlab As Single
        Dim _rightSlab As Single

        ' Clearing first means each call rebuilds the list; without it points from an earlier call
        ' would stay in the list next to the new ones.
        SourceWindowSet.StackingConnectionPoints.Clear()


        ' A set with no windows ends with an empty list, and the return also protects the
        ' Windows(0) lookup below.
        If SourceWindowSet.Windows.Count = 0 Then Return

        Dim LastWindowX2 As Single = SourceWindowSet.Windows(0).StartX
        Dim LastWindowY2 As Single = Y

        ' The first point is the left edge of the first window; every window after that adds only
        ' interior, right edge and mull points, so edges between units are not listed twice.
        Pt = New Point(LastWindowX2, LastWindowY2, ClassLibraryResource.PKLibraryStrings.Unit & " " & SourceWindowSet.Windows(0).VisualIndicator & " " & ClassLibraryResource.PKLibraryStrings.LeftEdge)
        SourceWindowSet.StackingConnectionPoints.Add(Pt)

        Dim _leftOfCenter As Single = 0.0F
        Dim _rightOfCenter As Single = 0.0F

        Dim _unitType As String

        Dim _tempDim As Single
        Dim _tempValue As Single
        Dim _ftInches As Double
        Dim _TempStr As String

        ' These labels are reset for each sash-by-sash window and switched to French only when
        ' TranslateToFrench succeeds and returns True.
        Dim _centerText As String = "Equally divided to the frame"
        Dim _middleOfSash As String = "Middle of the sash"

        ' Windows are visited in list order, and the points are appended in that order.
        For Each ow As Window In SourceWindowSet.Windows

            _unitType = ""
            _TempStr = ""

            Select Case ow.ProductType

                'Sashxsash sidexside
                Case ProductTypes.SLIDERSASHSASHSIDESIDE

                    ' The operating panel answer is read here but the offsets in this case depend
                    ' only on the series and the call width.
                    _unitType = GetAnswerBackendName(ow, qgUNITTYPE, "Operating Panel (Exterior View)").ToUpper

                    ' The slab offset is one third of the window width, rounded down to a 1/16
                    ' step; Mod binds looser than /, so the test is _tempDim Mod 0.0625.
                    _tempDim = ow.Width / 3.0F

                    'get fraction piece from _tempDim 
                    If _tempDim Mod 1 / 16 <> 0 Then
                        ' For a width of 50, one third is 16.6667, its remainder against 0.0625 is
                        ' 0.0417, and the offset becomes 16.625.
                        _tempDim = _tempDim - (_tempDim Mod 1 / 16)
                    End If

                    ' By default the two sash points sit 0.4375 inside the one-third marks: StartX
                    ' + third + 0.4375 and EndX - third - 0.4375.
                    _leftOfCenter = 0.4375

                    _rightOfCenter = -0.4375

                    Select Case ow.SeriesID
                        Case 1

                            If Not ow.Dimensions("Call Width") Is Nothing Then
                                If Not ow.Dimensions("Call Width").CurrentAnswer Is Nothing Then
                                    If ow.Dimensions("Call Width").CurrentAnswer.FloatValue >= 0 Then
                                        ' Takes the first character of the call width display name
                                        ' after removing quotes, feet and inch marks and spaces,
                                        ' so "8' 0"" gives "8".
                                        _TempStr = Left(ow.Dimensions("Call Width").CurrentAnswer.DisplayName.Replace("'", "").Replace(ControlChars.Quote, "").ToUpper.Replace(" ", ""), 1)

                                        If _TempStr = "8" Then
                                            ' With a third of 16.625 and a call width of 40.375,
                                            ' (40.375 - 32.375) / 2 is 4, so the right offset is
                                            ' 12.625 and the left is -12.625; the points land at
                                            ' StartX + 4 and EndX - 4.
                                            _rightOfCenter = _tempDim - (ow.Dimensions("Call Width").CurrentAnswer.FloatValue - 32.375) / 2.0
                                            _leftOfCenter = -_rightOfCenter
                                        End If
                                    End If
                                End If
                            End If

                        ' These series keep the default 0.4375 offsets set above.
                        Case 2, 23      '2- Slider ( reverse sash)

                        Case 4, 22      '4- Sashside (reverse sash)

                        Case 5, 21      '5- Sideside (reverse Side)

                        Case 6          '6 - Double Operator

                    End Select

                    ' The two sash points are measured from each frame edge by the rounded third,
                    ' then shifted by the offsets worked out above.
                    _leftSlab = ow.StartX + _tempDim
                    _rightSlab = ow.EndX - _tempDim
                    'add centerSlab point stacking
                    _centerText = "Equally divided to the frame"
                    _middleOfSash = "Middle of the sash"

                    ' If the translation check throws, the English labels set just above are kept.
                    Try
                        If TranslateToFrench(ow.ParentCommon) Then
                            _centerText = "Divisé également sur le cadre"
                            _middleOfSash = "Centre du volet"
                        End If

                    Catch ex As Exception

                    End Try

                    ' Both sash points share the same label, told apart only by their X position.
                    Pt = New Point(_leftSlab + _leftOfCenter, Y, ClassLibraryResource.PKLibraryStrings.Unit & " " & ow.VisualIndicator & " " & _middleOfSash)
                    SourceWindowSet.StackingConnectionPoints.Add(Pt)

                    Pt = New Point(_rightSlab + _rightOfCenter, Y, ClassLibraryResource.PKLibraryStrings.Unit & " " & ow.VisualIndicator & " " & _middleOfSash)
                    SourceWindowSet.StackingConnectionPoints.Add(Pt)

                    Pt = New Point(ow.EndX, Y, ClassLibraryResource.PKLibraryStrings.Unit & " " & ow.VisualIndicator & " " & ClassLibraryResource.PKLibraryStrings.RightEdge)
                    SourceWindowSet.StackingConnectionPoints.Add(Pt)


                    ' Mull points are added only when the right mull belongs to this window set
                    ' and has a positive width, giving its center and its right edge.
                    If Not ow.RightMull Is Nothing Then
                        'add mull stacking point
                        'ASC-259 Removing HG unit mulls
                        'We should not add 1/2 and 1/4 frame for hung units. Only the center location should be added
                        If SourceWindowSet.mulls.Contains(ow.RightMull) Then
                            If ow.RightMull.Width > 0 Then

                                Pt = New Point(ow.RightMull.StartX + (ow.RightMull.Width / 2), Y, ClassLibraryResource.PKLibraryStrings.Mull & " " & ow.RightMull.VisualIndicator & " " & ClassLibraryResource.PKLibraryStrings.Center)
                                SourceWindowSet.StackingConnectionPoints.Add(Pt)

                                Pt = New Point(ow.RightMull.EndX, Y, ClassLibraryResource.PKLibraryStrings.Mull & " " & ow.RightMull.VisualIndicator & " " & ClassLibraryResource.PKLibraryStrings.RightEdge)
                                SourceWindowSet.StackingConnectionPoints.Add(Pt)
                            End If
                        End If
                    End If

                    'bifold doors
                Case ProductTypes.HSBIFOLDDOOR

                    ' Bifold doors get points at the one-quarter and three-quarter widths, each
                    ' moved toward the center by a per-series amount.
                    _ftInches = ow.Width / 4.0F

                    ' Series 1, 18 and any series not listed keep a zero shift, so their points
                    ' fall exactly on the quarter marks.
                    _tempValue = 0.0

                    Select Case ow.SeriesID
                        Case 1  '1 - Fixed
                            '2 - Slider
                        Case 2, 23  '2- Slider ( reverse sash)
                            _tempValue = 0.625
                            '4 - Sashside
                        Case 4, 22  '4- Sashside (reverse sash)
                            _tempValue = 0.1875
                            '5 - Sideside
                        Case 5, 21  '5- Sideside (reverse Side)
                            _tempValue = 0.1875
                            '6 - Double Operator
                        Case 6          '6 - Double Operator
                            _tempValue = 0.625
                            '11 - QUATAVEL Alum Lift Slide Door
                        Case 18         '11 - QUATAVEL Alum Lift Slide Door
                            '9 - Lift Slide
                        Case 19, 24
                            _tempValue = 0.625
                    End Select

                    ' For a width of 96 and series 2 the quarter is 24, so the points are StartX +
                    ' 24.625 and StartX + 71.375.
                    Pt = New Point(ow.StartX + _ftInches + _tempValue, Y, ClassLibraryResource.PKLibraryStrings.Unit & " " & ow.VisualIndicator & " " & ClassLibraryResource.PKLibraryStrings.Center)
                    SourceWindowSet.StackingConnectionPoints.Add(Pt)

                    Pt = New Point(ow.StartX + (3.0 * _ftInches) - _tempValue, Y, ClassLibraryResource.PKLibraryStrings.Unit & " " & ow.VisualIndicator & " " & ClassLibraryResource.PKLibraryStrings.Center)
                    SourceWindowSet.StackingConnectionPoints.Add(Pt)

                    Pt = New Point(ow.EndX, Y, ClassLibraryResource.PKLibraryStrings.Unit & " " & ow.VisualIndicator & " " & ClassLibraryResource.PKLibraryStrings.RightEdge)
                    SourceWindowSet.StackingConnectionPoints.Add(Pt)

                    ' The same mull rule as the sash case: center and right edge, only for a mull
                    ' of this set with positive width.
                    If Not ow.RightMull Is Nothing Then
                        'add mull stacking point
                        'ASC-259 Removing HG unit mulls
                        'We should not add 1/2 and 1/4 frame for hung units. Only the center location should be added
                        If SourceWindowSet.mulls.Contains(ow.RightMull) Then
                            If ow.RightMull.Width > 0 Then

                                Pt = New Point(ow.RightMull.StartX + (ow.RightMull.Width / 2), Y, ClassLibraryResource.PKLibraryStrings.Mull & " " & ow.RightMull.VisualIndicator & " " & ClassLibraryResource.PKLibraryStrings.Center)
                                SourceWindowSet.StackingConnectionPoints.Add(Pt)

                                Pt = New Point(ow.RightMull.EndX, Y, ClassLibraryResource.PKLibraryStrings.Mull & " " & ow.RightMull.VisualIndicator & " " & ClassLibraryResource.PKLibraryStrings.RightEdge)
                                SourceWindowSet.StackingConnectionPoints.Add(Pt)
                            End If
                        End If
                    End If

                ' All other product types get one center point, then a right edge point and the
                ' mull points.
                Case Else
                    ' The backend name of the operating panel answer is uppercased so the LEFT and
                    ' RIGHT checks below are case-insensitive.
                    _unitType = GetAnswerBackendName(ow, qgUNITTYPE, "Operating Panel (Exterior View)").ToUpper

                    'only add center X, if Hinged or Top Hinged and Operator is NONE
                    'and if its an awning or side hinged unit
                    If ow.SeriesID = 4 Or ow.SeriesID = 22 Then
                        ' Series 22 moves the center by 0.375 and series 4 by 0.4375, toward the
                        ' right for a LEFT panel and toward the left for a RIGHT panel; a panel
                        ' naming neither stays at the true center.
                        _tempDim = 0.0F

                        If ow.SeriesID = 22 Then
                            If _unitType.Contains("LEFT") Then
                                _tempDim = 0.375
                            ElseIf _unitType.Contains("RIGHT") Then
                                _tempDim = -0.375
                            End If
                        Else
                            If _unitType.Contains("LEFT") Then
                                _tempDim = 0.4375
                            ElseIf _unitType.Contains("RIGHT") Then
                                _tempDim = -0.4375
                            End If

                        End If
                        ' For a series 4 LEFT unit 36 wide starting at 0, the point is at 18.4375.
                        Pt = New Point(ow.StartX + (ow.Width / 2.0F) + _tempDim, Y, ClassLibraryResource.PKLibraryStrings.Unit & " " & ow.VisualIndicator & " " & ClassLibraryResource.PKLibraryStrings.Center)
                        SourceWindowSet.StackingConnectionPoints.Add(Pt)
                    Else
                        ' Every other series uses the exact middle of the window.
                        Pt = New Point(ow.StartX + (ow.Width / 2.0F), Y, ClassLibraryResource.PKLibraryStrings.Unit & " " & ow.VisualIndicator & " " & ClassLibraryResource.PKLibraryStrings.Center)
                        SourceWindowSet.StackingConnectionPoints.Add(Pt)
                    End If

                    Pt = New Point(ow.EndX, Y, ClassLibraryResource.PKLibraryStrings.Unit & " " & ow.VisualIndicator & " " & ClassLibraryResource.PKLibraryStrings.RightEdge)
                    SourceWindowSet.StackingConnectionPoints.Add(Pt)

                    ' Mulls not in this set's mull list, or with zero width, add no points.
                    If Not ow.RightMull Is Nothing Then
                        'add mull stacking point
                        'ASC-259 Removing HG unit mulls
                        'We should not add 1/2 and 1/4 frame for hung units. Only the center location should be added
                        If SourceWindowSet.mulls.Contains(ow.RightMull) Then

                            If ow.RightMull.Width > 0 Then
                                Pt = New Point(ow.RightMull.StartX + (ow.RightMull.Width / 2), Y, ClassLibraryResource.PKLibraryStrings.Mull & " " & ow.RightMull.VisualIndicator & " " & ClassLibraryResource.PKLibraryStrings.Center)
                                SourceWindowSet.StackingConnectionPoints.Add(Pt)

                                Pt = New Point(ow.RightMull.EndX, Y, ClassLibraryResource.PKLibraryStrings.Mull & " " & ow.RightMull.VisualIndicator & " " & ClassLibraryResource.PKLibraryStrings.RightEdge)
                                SourceWindowSet.StackingConnectionPoints.Add(Pt)
                            End If
                        End If
                    End If
            End Select

            'verify that all GrilleBars are identified (All light patterns may not be calculated)
            Dim i As Integer = 1
            ' Grille bar numbering restarts at 1 for each window, and only Standard bars are
            ' listed; a missing pattern or bar list adds nothing.
            If Not IsNothing(ow.Grillepattern) AndAlso Not IsNothing(ow.Grillepattern.GrilleBars) Then
                For Each gb As GrilleBar In ow.Grillepattern.GrilleBars
                    If gb.GrilleBarType = GrilleBarTypes.Standard Then
                        ' Grille bar points use the bar's drawing start X and the window's Height
                        ' as Y, not the set's EndY.
                        Pt = New Point(gb.DrawStartX, ow.Height _
                            , ClassLibraryResource.PKLibraryStrings.GrilleBar & " " & i.ToString)
                        SourceWindowSet.StackingConnectionPoints.Add(Pt)

                        i += 1
                    End If
                Next
            End If

            'verify that all GrilleBars segments (DLOs) are identified (the light pattern may not be calculated)
            Dim j As Integer = 1
            Dim dloX As Single

            ' A window with one or no glass pieces has no gaps and adds no DLO points.
            If ow.glass.Count > 1 Then
                For idx As Integer = 0 To ow.glass.Count - 2
                    ' A point is added only where the next glass piece starts past the end of the
                    ' current one; touching or overlapping pieces are skipped.
                    If ow.glass(idx + 1).StartX > ow.glass(idx).StartX + ow.glass(idx).Width Then
                        ' With a piece from 10 to 30 and the next starting at 32, the gap is 2,
                        ' half of it is 1, and the point is placed at 31.
                        dloX = (ow.glass(idx + 1).StartX - (ow.glass(idx).StartX + ow.glass(idx).Width)) / 2  'divide by two to get to the middle of the break between two glass segments
                        dloX += ow.glass(idx).StartX + ow.glass(idx).Width
                        ' DLO points take the whole set's Height as Y, and their numbering, like
                        ' the grille bars', restarts for each window.
                        Pt = New Point(dloX, SourceWindowSet.Height _
                             , ClassLibraryResource.PKLibraryStrings.DLO & " " & j.ToString)
                        SourceWindowSet.StackingConnectionPoints.Add(Pt)

                        j += 1
                    End If
                Next
            End If
        Next

    End Sub

#End Region

End Class
