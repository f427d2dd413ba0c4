' Lays out and renders dimension lines for panel drawings, and reads stile-and-rail panel offsets
' back into calculation specifications. Dimension lines are first collected into lists through the
' AddDrawDimension overloads, which drop zero-length or reversed spans and duplicates.
' SetDimensionLineCoordinates then stacks them into rows spaced by a gap, and DrawDimensions turns
' the horizontal, vertical and radius lists into render primes on layers. On the offset side,
' GFWOffsets picks the specifications for glass or wood panels and hands them to
' GetOffsetsStileRailPanel. That method reads prefit, beading detail and raised detail offsets by
' name, overwrites the stored ones only where they differ, and reports whether anything changed.
Option Strict On
Option Explicit On
Imports ZALDETIA.CommonLibrary
Imports WeltaRia.VBClassMigrationFunctions
Imports System.Windows.Media
Imports PK3
Imports WeltaRia.SharedLibrary
Imports ZALDETIA.CommonLibrary.GeneralEnums
Imports ZALDETIA.CommonLibrary.SharedLibrary
Imports ZALDETIA.COMMTUtilities
Imports PKLib = WeltaRia.PKLibrary
Imports DorroTo.RenderControl.Primes
Imports DorroTo.RenderControl
Imports MathHelpers = WeltaRia.PKLibrary.SharedLibrary.MathHelpers
Imports ZALDETIA.MFCUtilities
Imports WeltaRia

Partial Public Class NonCS_DrawingLogic
    Inherits VSAPKLibrary

#Region "Member Variables"

#End Region

#Region "Properties"

#End Region

#Region "Methods"

    '''<Summary>
    ''' This function applies layering based on locations of other sets of lines.
    ''' It returns the size of the next FirstLineCoord.
    '''</Summary>
    Protected Function SetDimensionLineCoordinates(ByVal lines As List(Of DrawDimensionClass), ByVal firstLineCoord As Single,
                                                   ByVal gap As Single, ByVal tolerance As Single) As Single
        ' With no lines there are no rows to place, so the caller's next set of lines starts at
        ' the same coordinate it passed in.
        If lines.Count = 0 Then
            Return firstLineCoord
        End If
        ' lineCoordinates becomes a sorted list of the distinct coordinates, built by scanning
        ' from the end for the insertion point. For inputs 5, 3, 5, 8: 5 gives [5]; 3 finds
        ' nothing smaller and goes to the front, giving [3,5]; the second 5 matches and is
        ' skipped; 8 goes after 5, giving [3,5,8]. Duplicates are detected by exact equality, not
        ' by tolerance.
        Dim lineCoordinates As New List(Of Single)(lines.Count)
        Dim lineGroups As List(Of List(Of DrawDimensionClass))
        'gather a list of coordinates
        For Each line As DrawDimensionClass In lines
            ' Stays 0 when no stored value is smaller than the new one, which puts the new
            ' coordinate at the front. A value of -1 marks an exact duplicate.
            Dim insertIndex As Integer = 0
            If lineCoordinates.Count > 0 Then
                For i As Integer = lineCoordinates.Count - 1 To 0 Step -1
                    If lineCoordinates(i) = line.LineCoordindate Then
                        insertIndex = -1
                        Exit For
                    ElseIf lineCoordinates(i) < line.LineCoordindate Then
                        insertIndex = i + 1
                        Exit For
                    End If
                Next
            End If
            If insertIndex >= 0 Then
                lineCoordinates.Insert(insertIndex, line.LineCoordindate)
            End If
        Next
        'create a list of lines at common coords
        lineGroups = New List(Of List(Of DrawDimensionClass))(lineCoordinates.Count)
        ' Creates one group per distinct coordinate, at the same index as that coordinate, so the
        ' groups are in ascending coordinate order.
        For i As Integer = 0 To lineCoordinates.Count - 1
            lineGroups.Add(New List(Of DrawDimensionClass)(lines.Count))
        Next
        For Each line As DrawDimensionClass In lines
            ' IndexOf uses the same exact comparison as the loop above, so every line finds its
            ' group.
            Dim index As Integer = lineCoordinates.IndexOf(line.LineCoordindate)
            lineGroups(index).Add(line)
        Next
        'look for overlapping line groups
        If lineGroups.Count > 1 Then
            ' Greedy merge. Each non-empty group i absorbs every later group j in which no line
            ' overlaps any line already in i, as judged by RangesOverlap with the given tolerance.
            ' Lines absorbed earlier count in later checks. For example, with A spanning 0-10, B
            ' spanning 20-30 and C spanning 5-25, B joins A, while C overlaps A's 0-10 span and
            ' keeps its own row. The absorbed group is emptied rather than removed, so the indices
            ' stay valid.
            For i As Integer = 0 To lineGroups.Count - 2
                If lineGroups(i).Count <> 0 Then
                    For j As Integer = i + 1 To lineGroups.Count - 1
                        If lineGroups(j).Count <> 0 Then
                            Dim overlaps As Boolean = False
                            For Each line1 As DrawDimensionClass In lineGroups(i)
                                For Each line2 As DrawDimensionClass In lineGroups(j)
                                    If RangesOverlap(line1.StartCoordinate, line1.EndCoordinate,
                                                     line2.StartCoordinate, line2.EndCoordinate, tolerance) Then
                                        overlaps = True
                                        Exit For
                                    End If
                                Next
                                If overlaps Then
                                    Exit For
                                End If
                            Next
                            ' The AddRange happens only after both For Each loops over group i
                            ' have finished, so group i is never changed while it is being
                            ' enumerated.
                            If Not overlaps Then
                                lineGroups(i).AddRange(lineGroups(j))
                                lineGroups(j).Clear()
                            End If
                        End If
                    Next
                End If
            Next
        End If
        'assign coordinates
        Dim currentCordinate As Single = firstLineCoord
        ' Guides are pulled back by a quarter of the gap from the row, so a gap of 2 gives a
        ' displacement of 0.5.
        Dim guideDisplacement As Single = gap * 0.25F
        Dim existingGuideStarts As New HashSet(Of Single)
        ' Each non-empty group gets one row at currentCordinate, and then the coordinate advances
        ' by gap. Groups emptied by merging take no row. With firstLineCoord 10, gap 2 and three
        ' non-empty groups, the rows are at 10, 12 and 14, and the function returns 16.
        For i As Integer = 0 To lineGroups.Count - 1
            If lineGroups(i).Count <> 0 Then
                For Each dimension As DrawDimensionClass In lineGroups(i)
                    dimension.LineCoordindate = currentCordinate
                    ' Places the text half a gap from the line, midway toward the next row.
                    dimension.TextOffset = gap / 2
                    'Guides
                    If dimension.StartPointGuideLength <> 0 Then
                        If ContainsWithinTolerance(existingGuideStarts, dimension.StartCoordinate, 0.001) Then
                            dimension.StartPointGuideLength = 0
                        Else
                            dimension.StartPointGuideLength -= dimension.LineCoordindate - guideDisplacement
                            existingGuideStarts.Add(dimension.StartCoordinate)
                        End If
                    End If
                    ' The end guide follows the same rule as the start guide, in the same shared
                    ' set, so an end coordinate equal to an earlier start coordinate also loses
                    ' its guide.
                    If dimension.EndPointGuideLength <> 0 Then
                        If ContainsWithinTolerance(existingGuideStarts, dimension.EndCoordinate, 0.001) Then
                            dimension.EndPointGuideLength = 0
                        Else
                            dimension.EndPointGuideLength -= dimension.LineCoordindate - guideDisplacement
                            existingGuideStarts.Add(dimension.EndCoordinate)
                        End If
                    End If
                Next
                currentCordinate += gap
            End If
        Next
        ' The returned value is one gap beyond the last row used, so the caller can pass it as
        ' firstLineCoord for the next set of lines.
        Return currentCordinate
    End Function

    ''' <summary>
    ''' Returns <code>true</code> if <paramref name="source"/> contains a value that is
    ''' within <paramref name="tolerance"/> <paramref name="testValue"/>.
    ''' </summary>
    Private Function ContainsWithinTolerance(ByVal source As HashSet(Of Single), ByVal testValue As Single,
                                             ByVal tolerance As Single) As Boolean
        'First optimize for the fast case if possible
        If source.Contains(testValue) Then
            ' An exact hash lookup settles the common case without scanning.
            Return True
        End If
        ' Falls back to a linear scan that compares each stored value with EqualWithinTolerance,
        ' so the cost grows with the size of the set.
        For Each sourceValue As Single In source
            If EqualWithinTolerance(sourceValue, testValue, tolerance) Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' This function takes in a distance and returns the text to display for it.
    ''' </summary>
    Protected Function ConvertDistanceForDisplay(ByVal Distance As Single,
                                                 ByVal settings As DimensionDrawingSettings) As String
        Dim result As String = String.Empty

        ' When the user's measurement type is respected, DoFrontEndConversion does the work. It is
        ' told whether the backend and user units differ and gets the rounding tolerance; the
        ' other branch ignores the unit types entirely.
        If settings.RespectUserMeasurementType Then
            Dim needsConversion As Boolean = DataAccess.BackendMeasurementType <> DataAccess.UserMeasurementType
            result = DoFrontEndConversion(needsConversion, DataAccess.BackendMeasurementType,
                DataAccess.UserMeasurementType, True, settings.RoundingTolerance, Distance)
        Else
            'this may have been based on the user's fractional choice,
            'but the legacy results were the same
            If settings.DisplayType = DimensionDisplayTypes.FractionalDisplay Then
                ' Fractional display rounds to the nearest fraction within RoundingTolerance and
                ' returns text. The decimal branch converts the rounded number with CStr.
                result = ConvertDecimalToFraction(Distance, settings.RoundingTolerance, GeneralMath.RoundDirection.Nearest)
            Else
                'For, basically, mistakes made 17 years ago, the old RoundToFraction mechanism is an approximation
                'that will give less accurate results for really large numbers.
                result = CStr(MathHelpers.RoundToFraction(Distance, settings.RoundingTolerance))
            End If
        End If

        ' The suffix is appended only to non-empty text, so an empty conversion result stays empty
        ' instead of becoming a bare suffix.
        If Not String.IsNullOrEmpty(result) Then
            If Not String.IsNullOrEmpty(settings.TextSuffix) Then
                result &= settings.TextSuffix
            End If
        End If

        Return result
    End Function

    Protected Sub AddDrawDimension(ByVal DuplicateCheckList As List(Of DrawDimensionClass),
                                   ByVal AddToList As List(Of DrawDimensionClass), ByVal StartCoord As Single,
                                   ByVal EndCoord As Single, ByVal LineCoord As Single, ByVal DisplayText As String,
                                   ByVal FontSize As Integer, ByVal FontFamily As String, ByVal Color As System.Drawing.Color)
        ' Rejects spans whose start is not below their end, so zero-length and reversed dimensions
        ' are never built.
        If GreaterThanOrEqualWithinFiveDecimals(StartCoord, EndCoord) Then Return
        ' Builds the dimension from the loose values and passes it to the overload that picks a
        ' comparer tolerance.
        AddDrawDimension(DuplicateCheckList, AddToList, New DrawDimensionClass() With
                         {.StartCoordinate = StartCoord, .EndCoordinate = EndCoord, .DisplayText = DisplayText,
                          .LineCoordindate = LineCoord, .FontSize = FontSize, .FontFamily = FontFamily, .Color = Color})
    End Sub

    Protected Sub AddDrawDimension(ByVal DuplicateCheckList As List(Of DrawDimensionClass),
                                   ByVal AddToList As List(Of DrawDimensionClass), ByVal drawDimension As DrawDimensionClass)
        ' Repeats the span check because this overload can also be called directly with a prebuilt
        ' dimension.
        If GreaterThanOrEqualWithinFiveDecimals(drawDimension.StartCoordinate, drawDimension.EndCoordinate) Then Return
        ' The duplicate tolerance is 0.00001 by default and 0.01 when the backend measures in
        ' centimeters.
        Dim tolerance As Single = 0.00001F
        If DataAccess.BackendMeasurementType = ManufacturerMeasurementTypes.MetricCentimeter Then
            tolerance = 0.01F
        End If
        AddDrawDimension(DuplicateCheckList, AddToList, drawDimension,
                         New DrawDimensionClass.EqualityComparer(tolerance))
    End Sub

    Protected Sub AddDrawDimension(ByVal DuplicateCheckList As List(Of DrawDimensionClass),
                               ByVal AddToList As List(Of DrawDimensionClass), ByVal drawDimension As DrawDimensionClass,
                               comparer As DrawDimensionClass.EqualityComparer)
        ' Repeats the span check because callers can reach this overload directly with their own
        ' comparer.
        If GreaterThanOrEqualWithinFiveDecimals(drawDimension.StartCoordinate, drawDimension.EndCoordinate) Then Return
        ' This is a linear scan with the given comparer, so a dimension is added only when no
        ' equal one is already in the check list.
        If Not DuplicateCheckList.Contains(drawDimension, comparer) Then
            AddToList.Add(drawDimension)
            'Experiment proved this was very important
            'to avoid against exponential growth of the checklist
            'which occurs when both change as a result of objects added
            'to both.
            If AddToList IsNot DuplicateCheckList Then
                DuplicateCheckList.Add(drawDimension)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds a line as AddDrawDimension does, except that a line with a start guide is merged into
    ''' any equal existing lines by adjusting their guide lengths instead of being added again.
    ''' </summary>
    Protected Sub AddDrawDimensionShortestGuides(ByVal DuplicateCheckList As List(Of DrawDimensionClass),
                                   ByVal AddToList As List(Of DrawDimensionClass), ByVal lineToAdd As DrawDimensionClass,
                                   comparer As DrawDimensionClass.EqualityComparer, ByVal guideDirection As Short)
        ' Only lines with a non-zero start guide take the merging path; all others go through the
        ' plain duplicate check at the end.
        If lineToAdd.StartPointGuideLength <> 0 Then
            'Must add this package of guides into the list first
            'as the current line needs to be attached to the current list.
            'This allows combineByCoordinate to carry the lines over.
            If GreaterThanOrEqualWithinFiveDecimals(lineToAdd.StartCoordinate, lineToAdd.EndCoordinate) Then Return
            Dim lineIsUnique As Boolean = True
            For Each line As DrawDimensionClass In DuplicateCheckList
                If comparer.Equals(line, lineToAdd) Then
                    'This may seem like a lot of a new code, but in principle is quite simple
                    'In these three blocks avoid the possibility of duplicates increasing overly
                    'in some unusual circumstances that need to be thought through to be understand.
                    'if guideDirection is negative, the lower (in value not visually) start point of the guide
                    ' will eventually be brought down
                    If guideDirection > 0 Then
                        If lineToAdd.StartPointGuideLength > line.StartPointGuideLength Then
                            line.StartPointGuideLength = lineToAdd.StartPointGuideLength
                            line.EndPointGuideLength = lineToAdd.EndPointGuideLength
                        End If
                    ElseIf guideDirection < 0 Then
                        If lineToAdd.StartPointGuideLength < line.StartPointGuideLength Then
                            line.StartPointGuideLength = lineToAdd.StartPointGuideLength
                            line.EndPointGuideLength = lineToAdd.EndPointGuideLength
                        End If
                    End If
                    lineIsUnique = False
                End If
            Next
            If lineIsUnique Then
                AddToList.Add(lineToAdd)
            End If
            'Experiment proved this was very important
            'to avoid against exponential growth of the checklist
            'which occurs when both change as a result of objects added
            'to both.
            If AddToList IsNot DuplicateCheckList Then
                DuplicateCheckList.Add(lineToAdd)
            End If
        Else
            AddDrawDimension(DuplicateCheckList, AddToList, lineToAdd, comparer)
        End If
    End Sub

    ''' <summary>
    ''' Call the subclasses for draw ext Windows, Doors or Sashs if you need it.
    ''' This function cannot be called for the Sash or DoorSashSingle as the window
    ''' needed to create the dimension is not passed in.
    ''' </summary>
    ''' <remarks>This function for building drawing offsets is not in DoorDrawingLogic
    ''' or SashDrawingLogic because one would need to have two overloads where each
    ''' has an arrayOfOffsetNames. This is a public function (DrawWindowDimensionLines)
    ''' which is called many times from other drawing logic classes. That is why the
    ''' sub classes cannot overload the function.
    ''' </remarks>
    Public Sub DrawStandardWindowDimensions(ByVal SourceWrap As MIREVELWrapping)
        ' Passes Nothing and True to DrawWindowDimensionLines for the standard set of window
        ' dimensions.
        DrawWindowDimensionLines(SourceWrap, Nothing, True)
    End Sub

    Private Sub DrawDimensions(ByVal drawIntoPC As PrimeContainer, ByVal drawingSettings As DimensionDrawingSettings,
                               ByVal allHorizontalLines As List(Of DrawDimensionClass),
                               ByVal allVerticalLines As List(Of DrawDimensionClass),
                               ByVal allRadiusLines As List(Of DrawDimensionClass),
                               ByVal hideLayers As Boolean)
        ' The plain dimension primes and the visible parts of components all go into one layer.
        ' The component layer is created only when the first component is drawn, so it stays
        ' Nothing when UseDimensionComponents is off or there are no horizontal or vertical lines.
        Dim dimensionLayer As New LayerContainer("Dimensions")
        Dim componentLayer As LayerContainer = Nothing

        For Each line As DrawDimensionClass In allHorizontalLines
            If drawingSettings.UseDimensionComponents Then
                If componentLayer Is Nothing Then componentLayer = New LayerContainer("Dimensions")
                DrawDimensionComponent(line.GenerateComponent(DimensionOrientation.Horizontal), dimensionLayer, componentLayer)
            Else
                ' For a horizontal dimension, x runs from start to end, and y is fixed at the row
                ' coordinate on both ends.
                Dim newDimension As New DrawDimensionLine(line.StartCoordinate, line.LineCoordindate,
                    line.EndCoordinate, line.LineCoordindate, 0, line.DisplayText, CSng(line.FontSize), line.Color,
                    line.FontFamily, 0, Global.DorroTo.RenderControl.Primes.DimensionOrientation.Horizontal)
                newDimension.TextOffset = line.TextOffset
                ' G1 and G2 take the guide lengths that SetDimensionLineCoordinates may have
                ' shortened or set to zero.
                newDimension.G1 = line.StartPointGuideLength
                newDimension.G2 = line.EndPointGuideLength
                dimensionLayer.AddPrime(newDimension)
            End If
        Next
        For Each line As DrawDimensionClass In allVerticalLines
            If drawingSettings.UseDimensionComponents Then
                If componentLayer Is Nothing Then componentLayer = New LayerContainer("Dimensions")
                DrawDimensionComponent(line.GenerateComponent(DimensionOrientation.Vertical), dimensionLayer, componentLayer)
            Else
                ' For a vertical dimension the axes are swapped: x is fixed at the row coordinate,
                ' and y runs from start to end.
                Dim newDimension As New DrawDimensionLine(line.LineCoordindate, line.StartCoordinate,
                    line.LineCoordindate, line.EndCoordinate, 0, line.DisplayText, CSng(line.FontSize), line.Color,
                    line.FontFamily, 0, Global.DorroTo.RenderControl.Primes.DimensionOrientation.Vertical)
                newDimension.TextOffset = line.TextOffset
                newDimension.G1 = line.StartPointGuideLength
                newDimension.G2 = line.EndPointGuideLength
                dimensionLayer.AddPrime(newDimension)
            End If
        Next
        ' Radius lines never use components. They are drawn as horizontal dimensions with
        ' ShowLines off, so only their text appears.
        For Each line As DrawDimensionClass In allRadiusLines
            Dim newRadiusDimension As New DrawDimensionLine(line.StartCoordinate, line.LineCoordindate,
                line.EndCoordinate, line.LineCoordindate, 0, line.DisplayText, CSng(line.FontSize), line.Color,
                line.FontFamily, 0, Global.DorroTo.RenderControl.Primes.DimensionOrientation.Horizontal)
            newRadiusDimension.ShowLines = False
            dimensionLayer.AddPrime(newRadiusDimension)
        Next
        ' The component layer is added before the dimension layer. hideLayers marks both layers
        ' invisible rather than leaving them out.
        If componentLayer IsNot Nothing Then
            If hideLayers Then
                componentLayer.Invisible = True
            End If
            drawIntoPC.AddLayer(componentLayer)
        End If
        If hideLayers Then
            dimensionLayer.Invisible = True
        End If
        drawIntoPC.AddLayer(dimensionLayer)
    End Sub

    Private Sub DrawDimensionComponent(ByVal dimension As IDimensionComponent,
                                       ByVal targetLayer As LayerContainer, ByVal hiddenLayer As LayerContainer)
        ' Items returned by DrawMe go onto the target layer. If DrawMe leaves componentItems set,
        ' those extra items go onto the hidden layer.
        Dim componentItems As ADrawItems() = Nothing
        For Each item As ADrawItems In dimension.DrawMe(componentItems)
            targetLayer.AddPrime(item)
        Next
        If componentItems IsNot Nothing Then
            For Each item As ADrawItems In componentItems
                ' Each extra item must be a DrawLine, or DirectCast throws an
                ' InvalidCastException; each one is recolored black.
                DirectCast(item, DrawLine).LineColor = System.Drawing.Color.Black
                hiddenLayer.AddPrime(item)
            Next
        End If
    End Sub

#Region "GFW Offsets"
    Public Overridable Function GFWOffsets(ByVal ADP As AAdvacnedDrawingParametric, ByVal window As WeltaRia.AWindow) As Boolean
        ' Returns True only if GetOffsetsStileRailPanel changed stored offsets. Sub-unit types
        ' other than glass and wood panels fall through and return False.
        Dim changedOffsets As Boolean = False
        Select Case window.SubUnitType
            Case SubUnitTypes.GlassPanel
                Dim snrglassPanel As SnRGlassPanelParametric = TryCast(ADP, SnRGlassPanelParametric)
                If snrglassPanel IsNot Nothing Then
                    Dim specs As StileAndRailGlassPanelCalculationSpecifications = snrglassPanel.CalculationSpecifications()
                    ' Runs first so that the beading detail count checked below reflects the
                    ' offsets just read.
                    changedOffsets = Me.GetOffsetsStileRailPanel(window, specs)

                    'if user did not select a beading detail the dlo beading detail offsets will 
                    'be pushed to the dlo.offsettings and the beading detail offset types will be set to manual. 
                    'If user picks a beading detail later we will change the offset status option to "calculated
                    'and don't push the dlo offsets, et al. to the beading detail offsets.
                    If specs.BeadingDetailOffsets.Count = 0 Then
                        ' Both branches zero all four DLO offsets; only the offsetting type
                        ' depends on whether any beading detail offsets exist. These DLO changes
                        ' do not affect the returned flag.
                        specs.DLOOffsettingType = StileAndRailGlassPanelCalculationSpecifications.DLOOffsettingTypes.Manual
                        specs.DLOOffsets.BottomOffset = 0
                        specs.DLOOffsets.TopOffset = 0
                        specs.DLOOffsets.LeftSideOffset = 0
                        specs.DLOOffsets.RightSideOffset = 0
                    Else
                        specs.DLOOffsettingType = StileAndRailGlassPanelCalculationSpecifications.DLOOffsettingTypes.Automated
                        specs.DLOOffsets.BottomOffset = 0
                        specs.DLOOffsets.TopOffset = 0
                        specs.DLOOffsets.LeftSideOffset = 0
                        specs.DLOOffsets.RightSideOffset = 0
                    End If
                End If
            Case SubUnitTypes.WoodPanel
                ' A wood panel is either a stile-and-rail wood panel or, failing that, a special
                ' configuration. Of the special types, only WoodInsertPanel reads offsets, using
                ' the wood panel specifications inside the circle insert's calculation
                ' specifications.
                Dim snwoodPanel As SnRWoodPanelParametric = TryCast(ADP, SnRWoodPanelParametric)
                If snwoodPanel IsNot Nothing Then
                    changedOffsets = Me.GetOffsetsStileRailPanel(window, snwoodPanel.CalculationSpecifications)
                Else
                    Dim specialPanel As SpecialConfigurationParametric = TryCast(ADP, SpecialConfigurationParametric)
                    If specialPanel IsNot Nothing Then
                        Select Case specialPanel.StandardSpecialPanelType
                            Case SpecialConfigurationParametric.StandardSpecialTypes.WoodInsertPanel
                                Dim circlePanel As CircleInsertConfigurationParametric = TryCast(ADP, CircleInsertConfigurationParametric)
                                ' This call's result is assigned, so changedOffsets reports
                                ' any change on this path.
                                changedOffsets = Me.GetOffsetsStileRailPanel(window, circlePanel.CalculationSpecifications.WoodPanelSpecifications())
                        End Select
                    End If
                End If
        End Select
        Return changedOffsets
    End Function

    Protected Function GetOffsetsStileRailPanel(ByVal panel As AWindow, ByVal specs As AStileAndRailPanelCalculationSpecification) As Boolean
        Dim changedOffsets As Boolean = False
        ' The list starts as Nothing and is passed ByRef to each reader in turn, so whatever a
        ' reader leaves in it is seen by the readers that follow.
        Dim offsetList As WeltaRia.DrawingOffsetList = Nothing

        'add the prefit offsets
        Dim prefitOffsets As OffsetSettings = Me.GetOffsetsStileRailPanelPrefit(panel, offsetList)
        ' The prefit values are copied into the existing PanelPrefitOffsets object rather than
        ' replacing it.
        If prefitOffsets.Equals(specs.PanelPrefitOffsets) = False Then
            specs.PanelPrefitOffsets.CopyFromExisting(prefitOffsets)
            changedOffsets = True
        End If

        'add the beading detail offsets
        Dim beadingDetails As Dictionary(Of Integer, OffsetSettings) = Me.GetOffsetsStileRailBeadingDetails(panel, offsetList)
        Dim beadingDetailsOK As Boolean = False
        ' The stored and read dictionaries match only if they have the same count and every stored
        ' key has an equal read value. Checking the count first catches added details. For
        ' example, stored keys {1,2} against read keys {1,2,3} fail at once, and the stored
        ' dictionary is replaced.
        If beadingDetails.Count = specs.BeadingDetailOffsets.Count Then
            beadingDetailsOK = True
            For Each pair As KeyValuePair(Of Integer, OffsetSettings) In specs.BeadingDetailOffsets
                If beadingDetails.ContainsKey(pair.Key) = False OrElse beadingDetails(pair.Key).Equals(pair.Value) = False Then
                    beadingDetailsOK = False
                    Exit For
                End If
            Next
        End If
        If beadingDetailsOK = False Then
            ' Replaces the stored dictionary with the newly read object instead of editing it.
            specs.BeadingDetailOffsets = beadingDetails
            changedOffsets = True
        End If

        'add the raised details
        If panel.SubUnitType = SubUnitTypes.WoodPanel Then
            Dim woodSpecs As StileAndRailWoodPanelCalculationSpecifications = TryCast(specs, StileAndRailWoodPanelCalculationSpecifications)
            If woodSpecs IsNot Nothing Then
                Dim raisedDetails As Dictionary(Of Integer, OffsetSettings) = Me.GetOffsetsStileRailRaisedDetails(panel, offsetList)
                Dim raisedDetailsOK As Boolean = False
                If raisedDetails.Count = woodSpecs.RaisedPanelOffsets.Count Then
                    raisedDetailsOK = True
                    For Each pair As KeyValuePair(Of Integer, OffsetSettings) In woodSpecs.RaisedPanelOffsets
                        If raisedDetails.ContainsKey(pair.Key) = False OrElse raisedDetails(pair.Key).Equals(pair.Value) = False Then
                            raisedDetailsOK = False
                            Exit For
                        End If
                    Next
                End If
                If raisedDetailsOK = False Then
                    woodSpecs.RaisedPanelOffsets = raisedDetails
                    woodSpecs.RaisedPanelOffsettingType = StileAndRailWoodPanelCalculationSpecifications.RaisedPanelOffsettingTypes.OffsetFromDefault
                    changedOffsets = True
                End If
            End If
        End If

        'return answer
        Return changedOffsets
    End Function

    Protected Overridable Function GetOffsetsStileRailBeadingDetails(ByVal panel As AWindow, ByRef lOffsets As DrawingOffsetList) As Dictionary(Of Integer, OffsetSettings)
        ' Reads details 1, 2, 3 and so on, stopping at the first one that is missing. The keys are
        ' therefore always contiguous from 1, and the dictionary is empty when detail 1 is
        ' missing. The capacity of 5 is only an initial size.
        Dim details As New Dictionary(Of Integer, OffsetSettings)(5)
        Dim stickingOptionName As String = Me.GetOffsetBeadingDetailName(panel)

        Dim detailNumber As Integer = 1
        Dim detailOffset As OffsetSettings = Me.GetOffsetsStileRailBeadingDetail(panel, lOffsets, stickingOptionName, detailNumber)
        Do While detailOffset IsNot Nothing
            details.Add(detailNumber, detailOffset)
            detailNumber += 1
            detailOffset = Me.GetOffsetsStileRailBeadingDetail(panel, lOffsets, stickingOptionName, detailNumber)
        Loop

        Return details
    End Function

    Protected Overridable Function GetOffsetsStileRailBeadingDetail(ByVal panel As AWindow, ByRef lOffsets As WeltaRia.DrawingOffsetList,
                                                                    ByVal StickingOptionName As String, ByVal DetailNumber As Integer) As OffsetSettings
        ' Builds the offset name suffix. Detail 2 with sticking option N on a glass panel gives
        ' names such as GlassBottomBeadingDetail2:N. Without a sticking option the colon and name
        ' are left off.
        Dim beadingDetailsTag As String = "BeadingDetail" & DetailNumber.ToString
        If StickingOptionName IsNot Nothing AndAlso StickingOptionName.Length <> 0 Then
            beadingDetailsTag = beadingDetailsTag & ":" & StickingOptionName
        End If

        'bottom
        Dim beadTag As String = "Glass"
        If panel.SubUnitType = SubUnitTypes.WoodPanel Then
            beadTag = "Wood"
        End If
        ' -99 is passed as the default and then tested, so a missing offset returns the default.
        ' If any of bottom, top or side is missing, the detail is treated as absent.
        Dim Bottom As Single = SharedLibrary.DrawingHelpers.GetDrawingOffset(panel, beadTag & "Bottom" & beadingDetailsTag, -99, lOffsets, m_OffsetCache)
        If Bottom = -99 Then Return Nothing

        'top
        Dim Top As Single = SharedLibrary.DrawingHelpers.GetDrawingOffset(panel, beadTag & "Top" & beadingDetailsTag, -99, lOffsets, m_OffsetCache)
        If Top = -99 Then Return Nothing

        'side
        Dim Side As Single = SharedLibrary.DrawingHelpers.GetDrawingOffset(panel, beadTag & "Side" & beadingDetailsTag, -99, lOffsets, m_OffsetCache)
        If Side = -99 Then Return Nothing

        'package them up
        Return New OffsetSettings(CDbl(Side), CDbl(Side), CDbl(Top), CDbl(Bottom))
    End Function

    Protected Overridable Function GetOffsetsStileRailPanelPrefit(ByVal panelWindow As AWindow, ByRef lOffsets As WeltaRia.DrawingOffsetList) As OffsetSettings
        'get the values
        Dim beadTag As String = "Glass"
        If panelWindow.SubUnitType = SubUnitTypes.WoodPanel Then
            beadTag = "Wood"
        End If
        ' Each prefit offset defaults to 0.125 when absent, so this method always returns
        ' settings, unlike the detail readers. The names are GlassBottomPrefit, WoodTopPrefit and
        ' so on.
        Dim Bottom As Single = SharedLibrary.DrawingHelpers.GetDrawingOffset(panelWindow, beadTag & "BottomPrefit", 0.125, lOffsets, m_OffsetCache)
        Dim Top As Single = SharedLibrary.DrawingHelpers.GetDrawingOffset(panelWindow, beadTag & "TopPrefit", 0.125, lOffsets, m_OffsetCache)
        Dim Side As Single = SharedLibrary.DrawingHelpers.GetDrawingOffset(panelWindow, beadTag & "SidePrefit", 0.125, lOffsets, m_OffsetCache)

        'package them up
        Return New OffsetSettings(CDbl(Side), CDbl(Side), CDbl(Top), CDbl(Bottom))
    End Function

    Protected Overridable Function GetOffsetsStileRailRaisedDetails(ByVal panel As AWindow, ByRef lOffsets As DrawingOffsetList) As Dictionary(Of Integer, OffsetSettings)
        ' Reads raised details in the same contiguous order as the beading details, keyed by the
        ' panel type name instead of the sticking option.
        Dim details As New Dictionary(Of Integer, OffsetSettings)(5)
        Dim panelTypeName As String = Me.GetOffsetRaisedDetailName(panel)
        Dim detailNumber As Integer = 1
        Dim detailOffset As OffsetSettings = Me.GetOffsetsStileRailRaisedDetail(panel, lOffsets, panelTypeName, detailNumber)
        Do While detailOffset IsNot Nothing
            details.Add(detailNumber, detailOffset)
            detailNumber += 1
            detailOffset = Me.GetOffsetsStileRailRaisedDetail(panel, lOffsets, panelTypeName, detailNumber)
        Loop
        Return details
    End Function

    Protected Overridable Function GetOffsetsStileRailRaisedDetail(ByVal panel As AWindow, ByRef lOffsets As DrawingOffsetList,
                                                                   ByVal PanelTypeName As String, ByVal DetailNumber As Integer) As OffsetSettings
        ' Gives names such as WoodTopRaisedDetail1:N, or names without the colon part when the
        ' panel type name is Nothing or empty.
        Dim raisedDetailsTag As String = "RaisedDetail" & DetailNumber.ToString
        If PanelTypeName IsNot Nothing AndAlso PanelTypeName.Length <> 0 Then
            raisedDetailsTag = raisedDetailsTag & ":" & PanelTypeName
        End If

        'bottom
        Dim beadTag As String = "Glass"
        If panel.SubUnitType = SubUnitTypes.WoodPanel Then
            beadTag = "Wood"
        End If
        ' Uses the same -99 missing-value test as the beading detail reader; any missing value
        ' ends the sequence.
        Dim Bottom As Single = SharedLibrary.DrawingHelpers.GetDrawingOffset(panel, beadTag & "Bottom" & raisedDetailsTag, -99, lOffsets, m_OffsetCache)
        If Bottom = -99 Then Return Nothing

        'top
        Dim Top As Single = SharedLibrary.DrawingHelpers.GetDrawingOffset(panel, beadTag & "Top" & raisedDetailsTag, -99, lOffsets, m_OffsetCache)
        If Top = -99 Then Return Nothing

        'side
        Dim Side As Single = SharedLibrary.DrawingHelpers.GetDrawingOffset(panel, beadTag & "Side" & raisedDetailsTag, -99, lOffsets, m_OffsetCache)
        If Side = -99 Then Return Nothing

        'package them up
        Return New OffsetSettings(CDbl(Side), CDbl(Side), CDbl(Top), CDbl(Bottom))
    End Function

    Protected Overridable Function GetOffsetRaisedDetailName(ByVal panel As AWindow) As String
        Dim PanelTypeName As String = Nothing
        ' Looks for Wood Panel Type on the panel itself. Failing that, it asks only the immediate
        ' parent, and asks it for Panel Type instead.
        Dim panelTypeQuestion As Question = panel.QuestionGroups.FindQuestion("Wood Panel Type")

        If panelTypeQuestion Is Nothing And panel.ParentWindow IsNot Nothing Then
            Dim qg As QuestionGroup = Nothing
            panel.ParentWindow.FindQuestion(Nothing, "Panel Type", qg, panelTypeQuestion)
        End If
        If panelTypeQuestion IsNot Nothing Then
            PanelTypeName = panelTypeQuestion.CurrentAnswerBackendName
        End If
        ' Returns Nothing when neither question is found, which leaves the raised detail names
        ' without a panel type suffix.
        Return PanelTypeName
    End Function

    Protected Overridable Function GetOffsetBeadingDetailName(ByVal panel As AWindow) As String
        Dim stickingOptionName As String = Nothing
        Dim win As AWindow = panel
        ' Walks up the ParentWindow chain until a Sticking Option question is found or the top
        ' window is reached, so the nearest window that has the question supplies the answer.
        Dim stickingOptionQuestion As Question = win.QuestionGroups.FindQuestion("Sticking Option")
        Do Until stickingOptionQuestion IsNot Nothing Or win.ParentWindow Is Nothing
            win = win.ParentWindow
            stickingOptionQuestion = win.QuestionGroups.FindQuestion("Sticking Option")
        Loop
        If stickingOptionQuestion IsNot Nothing Then
            stickingOptionName = stickingOptionQuestion.CurrentAnswerBackendName
        End If
        ' Returns Nothing when no window in the chain has the question, which leaves the beading
        ' detail names without a sticking option suffix.
        Return stickingOptionName
    End Function
#End Region

#End Region

End Class
