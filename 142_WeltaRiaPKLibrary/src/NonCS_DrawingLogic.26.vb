' Draws bay/bow head and seat boards and their overall width and height dimension lines, sets the
' skywall elevation flag, and builds the detail-section dimension lines for each unit. Bay/bow
' drawing reads window extents and the offsets from BayBowHeightOffsets, then adds new layers to
' the parent common's prime container. Detail drawing clears the section, copies each visible
' unit's primes, gathers dimension lines recursively through sub-units, and passes them through
' the overridable hooks. It then sorts and numbers the lines, positions them around the unit's
' bounds and draws them into the section's container. Subclasses change results through
' ModifyBayBowBoardDrawingParameters, GetDetailDimensionLines and AfterGetDetailDimensionLines.
Imports WeltaRia.DrawingElevation
Imports PK.ParadigmPlus
Imports System.Math
Imports System.Drawing
Imports WeltaRia.Drawing.DrawingAliases
Imports DorroTo.RenderControl
Imports DorroTo.RenderControl.Primes

Partial Public Class NonCS_DrawingLogic
    Inherits VSAPKLibrary

#Region "BayBow Section"

    ''' <summary>
    ''' Handles the modification of the Bay/Bow dimension line in relation to the BayBowOverallFrameWidth should not be called
    ''' for products configurations that use the DrawMultiWindow code for the top level (for now).
    ''' </summary>
    ''' <param name="oWindowSet">Unit being modified</param>
    ''' <param name="SourceCommon">Parent Common</param>
    ''' <remarks></remarks>
    Private Sub DrawBayBowOverallFrameWidth(ByRef oWindowSet As AWindowset, ByRef SourceCommon As MIREVELCommon)
        ' Side-by-side bay configurations get no overall frame width line from this method.
        If oWindowSet.ProductConfiguration = ProductConfigurations.ProdConfig_SideBySide_Bay Then
            Return
        End If

        ' A default settings object is used when the parent common has no windows, so the colour
        ' read below is never taken from a missing wrapping.
        Dim dimSettings As DimensionDrawingSettings = New DimensionDrawingSettings
        If SourceCommon.Windows.Count > 0 Then dimSettings = GetDimensionDrawingSettings(SourceCommon.Windows(0).ParentWrapping)

        ' minYCoordinate starts at 0, not at Single.MaxValue, so only dimension lines lying below
        ' the zero y axis can lower it; the overall line is added only in that case.
        Dim minYCoordinate As Single = 0
        Dim minXCoordinate As Single = Single.MaxValue
        Dim maxXCoordinate As Single = Single.MinValue

        ' Scans every unit's "Bow Bay Section" layer. Region lines supply the horizontal extent,
        ' and existing dimension lines supply the lowest y.
        For Each oUnit As Window In oWindowSet.Windows
            Dim oLayer As LayerContainer = GetLayerByName(oUnit.oPC.oLayers, "Bow Bay Section")
            If oLayer Is Nothing = False Then
                Dim oRegion As DrawRegion
                For Each oPrime As Object In oLayer.oPrimes
                    oRegion = TryCast(oPrime, DrawRegion)
                    If oRegion Is Nothing = False Then
                        Dim oLine As DrawRegion.RegionLine
                        For Each oItem As DrawRegion.RegionItem In oRegion.RegionItems
                            oLine = TryCast(oItem.oItem, DrawRegion.RegionLine)
                            If oLine Is Nothing = False Then
                                ' Both endpoints are tested because a region line may run in
                                ' either direction.
                                If oLine.X1 < minXCoordinate Then
                                    minXCoordinate = oLine.X1
                                End If

                                If oLine.X2 < minXCoordinate Then
                                    minXCoordinate = oLine.X2
                                End If

                                If oLine.X1 > maxXCoordinate Then
                                    maxXCoordinate = oLine.X1
                                End If

                                If oLine.X2 > maxXCoordinate Then
                                    maxXCoordinate = oLine.X2
                                End If
                            End If
                        Next
                    End If

                    Dim oDimensionLine As DrawDimensionLine
                    oDimensionLine = TryCast(oPrime, DrawDimensionLine)
                    ' A prime that is not a region may still be a dimension line, so this check
                    ' runs for every prime in the layer.
                    If oDimensionLine Is Nothing = False Then
                        If oDimensionLine.Y1 < minYCoordinate Then
                            minYCoordinate = oDimensionLine.Y1
                        End If
                        If oDimensionLine.Y2 < minYCoordinate Then
                            minYCoordinate = oDimensionLine.Y2
                        End If
                    End If
                Next
            End If
        Next

        'Add the Overall Frame Width
        If minYCoordinate < 0 Then
            'Left edge is to the left of the zero y axis. Need to offset the end points of the dimension line.
            Dim oDimensionLine As DrawDimensionLine
            Dim LeftOffset As Single

            ' LeftOffset is the amount by which the drawn extent exceeds the windowset width, for
            ' example minX -3, maxX 60 and Width 60 give 3.
            LeftOffset = maxXCoordinate - minXCoordinate - oWindowSet.Width
            ' The end x reduces to maxXCoordinate, since minX + Width + (maxX - minX - Width) =
            ' maxX; with the numbers above it runs from -3 to 60. The line sits 5 units below the
            ' lowest existing dimension line, but its text is still the windowset width.
            oDimensionLine = New DrawDimensionLine(minXCoordinate, minYCoordinate - 5, minXCoordinate + oWindowSet.Width + LeftOffset, minYCoordinate - 5, 0, oWindowSet.Width.ToString, _
                                                   10, dimSettings.IndividualDetails.Color, "Arial", 0, DimensionOrientation.Horizontal, True)
            ' The line goes into a new "Dimensions" layer on the parent common instead of any
            ' unit's layer.
            Dim oLayer As LayerContainer = New LayerContainer("Dimensions")
            oLayer.AddPrime(oDimensionLine)
            SourceCommon.oPC.oLayers.Add(oLayer)
        End If
    End Sub

    ''' <summary>
    ''' Returns the straight-line length between the line's endpoints, for example (0,0) to (3,4)
    ''' gives 5, and returns 0 when the line is Nothing.
    ''' </summary>
    Private Function Distance(ByRef oBaseLine As DrawRegion.RegionLine) As Single
        Dim distanceInInches As Single = 0

        If oBaseLine Is Nothing = False Then
            distanceInInches = CType(Sqrt((oBaseLine.X1 - oBaseLine.X2) ^ 2 + (oBaseLine.Y1 - oBaseLine.Y2) ^ 2), Single)
        End If

        Return distanceInInches
    End Function

    ''' <summary>
    ''' Returns True if the code associated with the input product configuration should use the code in DrawBayBowDimensionLine2
    ''' vs. the code in DrawBayBowDimensionLine
    ''' </summary>
    ''' <param name="prodConfig"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function UseNewBayBowDimensionLineLogic(ByVal prodConfig As ProductConfigurations) As Boolean
        ' Both listed configurations and every other configuration return False, so callers always
        ' take the branch chosen by a False result.
        Select Case prodConfig
            Case ProductConfigurations.ProdConfig_SideBySide, ProductConfigurations.ProdConfig_TrippleBySide
                Return False

            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Builds one layer holding a head board rectangle above the first window and a seat board
    ''' rectangle below the windowset, both spanning the combined width of all windows.
    ''' </summary>
    Public Sub DrawBayBowHeadAndSeatBoards(ByVal sourceWindowset As AWindowset, ByRef sourceCommon As MIREVELCommon)
        If sourceCommon Is Nothing OrElse sourceWindowset Is Nothing Then Return

        Dim sourceWindowList As WindowList

        sourceWindowList = sourceWindowset.Windows

        ' A single window gets no boards, and a set with no windows returns here as well.
        If sourceWindowList.Count <= 1 Then Return

        Dim baybowHeightOffsets As New BayBowHeightOffsets(sourceWindowset)
        Dim headHeightOffset As Single = baybowHeightOffsets.HeadOffset
        Dim seatHeightOffset As Single = baybowHeightOffsets.SeatOffset

        ' A negative head or seat offset makes the method draw nothing at all, not just the
        ' affected board.
        If headHeightOffset < 0 OrElse seatHeightOffset < 0 Then Return

        'Get the Width
        Dim boardWidth As Single = 0
        Dim tmpMinX As Single
        Dim tmpMaxX As Single
        Dim minX As Single = Single.MaxValue
        Dim maxX As Single = Single.MinValue

        ' The board width is the span from the smallest StartX to the largest EndX, for example
        ' units at 0–30 and 28–60 give 60.
        For Each oUnit As AWindow In sourceWindowList
            tmpMinX = oUnit.StartX
            tmpMaxX = oUnit.EndX
            If tmpMinX < minX Then minX = tmpMinX
            If tmpMaxX > maxX Then maxX = tmpMaxX
        Next
        boardWidth = maxX - minX

        Dim parentLayer As LayerContainer = New LayerContainer("Bay Bow Head and Seat Board")
        Dim boardStartX As Single
        Dim boardEndY As Single
        ' The boards start at the windowset's StartX, while their width comes from the window
        ' extents.
        Dim boardStartY As Single = sourceWindowset.StartY

        'Set Head Board Parameters
        boardStartX = sourceWindowset.StartX
        ' The head board's start y is placed at the top of the first window, StartY + Height, so
        ' that window's height sets the board's vertical position.
        boardEndY = boardStartY + sourceWindowList(0).Height


        Dim headBoardWidth As Single = boardWidth


        Dim seatBoardStartX As Single = boardStartX
        ' The seat board starts seatHeightOffset below the windowset, for example StartY 0 and
        ' offset 2 give -2, and it is passed offset 2 as its height.
        Dim seatBoardStartY As Single = boardStartY - seatHeightOffset
        Dim seatBoardWidth As Single = boardWidth

        ' The hook runs before any segments are built, because it may change the start point and
        ' width by reference. The base version leaves them unchanged, and the board heights are
        ' passed by value so the hook cannot alter them.
        ModifyBayBowBoardDrawingParameters(sourceWindowset, BayBowHeightOffsetTypes.HeadBoardHeightOffset, boardStartX, boardEndY, headBoardWidth, headHeightOffset)
        ModifyBayBowBoardDrawingParameters(sourceWindowset, BayBowHeightOffsetTypes.SeatBoardHeightOffset, seatBoardStartX, seatBoardStartY, seatBoardWidth, seatHeightOffset)

        'Draw Board Prime
        Dim headBoardSegments As SegmentList = DrawRectangleSegments(boardStartX, boardEndY, headBoardWidth, headHeightOffset)

        ' A Nothing segment list skips that board only; the layer is still added with whatever
        ' board was built.
        If headBoardSegments Is Nothing = False Then
            Dim headBoardRegion As New DrawRegion(PrimeFill.None)

            For Each segment As LineSegment In headBoardSegments
                headBoardRegion.AddLine(segment.StartX, segment.StartY, segment.EndX, segment.EndY)
            Next

            parentLayer.AddPrime(headBoardRegion)
        End If

        Dim seatBoardSegments As SegmentList = DrawRectangleSegments(seatBoardStartX, seatBoardStartY, seatBoardWidth, seatHeightOffset)
        If seatBoardSegments Is Nothing = False Then
            Dim seatBoardRegion As New DrawRegion(PrimeFill.None)
            For Each segment As LineSegment In seatBoardSegments
                seatBoardRegion.AddLine(segment.StartX, segment.StartY, segment.EndX, segment.EndY)
            Next
            parentLayer.AddPrime(seatBoardRegion)
        End If

        sourceCommon.oPC.oLayers.Add(parentLayer)
    End Sub

    ''' <summary>
    ''' Adds one overall height dimension, measured from the bottom of the seat board upward by the
    ''' windowset height.
    ''' </summary>
    Protected Sub DrawBayBowOverallFrameHeight(ByVal sourceWindowset As AWindowset, ByVal dimensionLines As List(Of DrawDimensionClass), ByVal heightDimensionLines As List(Of DrawDimensionClass))
        If sourceWindowset Is Nothing Then Return

        Dim parentWrappings As WrappingList = sourceWindowset.ParentWrapping
        If parentWrappings Is Nothing Then Return
        If parentWrappings.Count <= 0 Then Return

        Dim parentWrapping As MIREVELWrapping = parentWrappings(0)
        Dim windowUnits As WindowList = sourceWindowset.Windows
        Dim overallHeight As Single = sourceWindowset.Height

        ' No line is added when the windowset height equals the first window's height, that is,
        ' when boards add nothing to that unit's height.
        If windowUnits.Count <= 0 OrElse overallHeight = windowUnits(0).Height Then Return


        Dim dimensionColor As Color = Color.White
        Dim headHeightOffset As Single
        Dim seatHeightOffset As Single
        Dim baybowHeightOffsets As New BayBowHeightOffsets(sourceWindowset)
        headHeightOffset = baybowHeightOffsets.HeadOffset
        seatHeightOffset = baybowHeightOffsets.SeatOffset

        ' As with the boards, a negative offset cancels the dimension.
        If headHeightOffset < 0 OrElse seatHeightOffset < 0 Then Return

        Dim boardEndPointX As Single = sourceWindowset.StartX - 0.125F * sourceWindowset.Width
        ' The line begins at the bottom of the seat board, for example StartY 0 and seat offset 2
        ' give -2, and with height 70 it ends at 68.
        Dim boardEndPointY As Single = sourceWindowset.StartY - seatHeightOffset
        Dim boardStartPointY As Single = boardEndPointY + overallHeight

        'Overall Frame Length
        Dim displayText As String
        ' A zero or negative overall height adds no line.
        If overallHeight > 0 Then
            Dim settings As DimensionDrawingSettings = GetDimensionDrawingSettings(parentWrapping)

            '5/21/09 defect 2903.  When an odd configuration is created with 3 bays of differing sizes the height
            '   is calculated based off the first bay.  If the first bay has a greater overall height than the calculated
            '   size of the entire configuration (the other windows being smaller) then the height could be negative.
            '   This is added as a short term fix.  It would be nice to know why the overall height is calculated
            '   based off the first bay and not the entire configuration height.
            displayText = ConvertDistanceForDisplay(overallHeight, settings)
            ' The same dimension is passed to both lists, so the overall height appears among the
            ' general lines and the height lines alike.
            AddDrawDimension(dimensionLines, heightDimensionLines, boardEndPointY, boardStartPointY, 200, _
                             displayText, settings.OverallDetails.FontSize, settings.OverallDetails.FontFamily, settings.OverallDetails.Color)
        End If
    End Sub

    ''' <summary>
    ''' Overriden by subclasses to handle the info of the _
    ''' dimension line codes.
    ''' </summary>
    Public Overridable Sub ModifyBayBowBoardDrawingParameters(ByVal sourceWindowset As AWindowset, ByVal headOrSeat As BayBowHeightOffsetTypes, ByRef boardStartX As Single, ByRef boardStartY As Single, _
                                                 ByRef boardWidth As Single, ByVal boardHeight As Single)
    End Sub

#End Region

#Region "Skywall Section"

    ''' <summary>
    ''' Sets only the elevation-view flag, judged from every window in the common. With a Nothing
    ''' common the properties are left as they were.
    ''' </summary>
    Public Overridable Sub GetSkyWallDrawingSettings(ByVal sourceCommon As MIREVELCommon, ByVal skyWallProps As SkywallUnit.BaseProperties)
        If sourceCommon Is Nothing = False Then
            skyWallProps.DrawElevationView = SkywallUnit.ElevationViewValid(sourceCommon.Windows)
        End If
    End Sub

#End Region

#Region "Detail Logic"

    ''' <summary>
    ''' Clears the section, then, for each unit not hidden beneath its parent, copies the unit's
    ''' primes and draws its detail dimension lines into the section's container.
    ''' </summary>
    Protected Sub DrawDimensionDetail(ByVal sourceUnit As AWindow, ByVal drawSection As DrawingSection)
        Dim pc As PrimeContainer = sourceUnit.GetPC(drawSection)
        ClearAllPrimes(sourceUnit, drawSection)

        Dim unitInfo As IList(Of DimensionDetailSectionInfo) = GetDimensionDetailInfo(sourceUnit)
        ' Infos whose Unit is Nothing are skipped. Settings are read per unit and section, so one
        ' unit can suppress its dimensions while others still draw.
        For Each oInfo As DimensionDetailSectionInfo In unitInfo.Where(Function(di) di.IsHiddenUnderneathParent = False)
            If oInfo.Unit Is Nothing Then Continue For
            If oInfo.Unit.oPC.oLayers.Count > 0 Then
                drawSection.CopyPrimesFromUnit(oInfo.Unit, True, True)
            End If
            Dim settings = GetDimensionDrawingSettings(oInfo.Unit.ParentWrapping, drawSection)
            If Not settings.DimensionDetails.Draw Then Continue For

            Dim unitLines = New DetailDimensionSectionLines
            ' Lines from the unit and all its sub-units are collected into this one set before the
            ' sort-and-number hook runs, so the numbering covers the whole subtree.
            GetDetailDimensionLinesAll(oInfo.Unit, unitLines, settings)
            AfterGetDetailDimensionLines(oInfo.Unit, unitLines, settings)
            Dim ptUL As PointF = Nothing, ptLR As PointF = Nothing
            ' The gap helper returns the upper-left and lower-right corners of the unit through
            ' ByRef arguments. Those corners form the initial bounds, and the returned gap value
            ' sets how far the lines are kept from them.
            Dim gapVal = GetDimensionLineGapValue(New WindowList() From {oInfo.Unit}, ptUL, ptLR)
            Dim unitLimits As RectangleF = RectangleF.FromLTRB(ptUL.X, ptUL.Y, ptLR.X, ptLR.Y)
            Dim pcLimits As RectangleF = oInfo.Unit.GetPC(drawSection).Limits
            'If the 0 distance is going to be drawn, we don't want the 0 rectangle in the union.
            If Not pcLimits.Width = 0 Or Not pcLimits.Height = 0 Then unitLimits = RectangleF.Union(unitLimits, pcLimits)

            ' Bounds are widened by the gap on every side before lines are positioned, so the
            ' lines stand clear of the drawing.
            Dim minY As Single = unitLimits.Top - gapVal
            Dim maxY As Single = unitLimits.Bottom + gapVal
            Dim minX As Single = unitLimits.Left - gapVal
            Dim maxX As Single = unitLimits.Right + gapVal
            PositionHorizontalDimensionLines(settings, settings.DimensionDetails, unitLines.Horizontals, gapVal, maxY, minY)
            PositionVerticalDimensionLines(settings, settings.DimensionDetails, unitLines.Verticals, False, gapVal, minX, maxX)
            ' TDL horizontals are positioned on the side opposite the unit's width lines by
            ' flipping the location. It is flipped back right after, so later positioning and
            ' drawing see the original setting.
            settings.DimensionDetails.WidthLocation = OppositeLocation(settings.DimensionDetails.WidthLocation)
            PositionHorizontalDimensionLines(settings, settings.DimensionDetails, unitLines.TdlHorizontals, gapVal, maxY, minY)
            settings.DimensionDetails.WidthLocation = OppositeLocation(settings.DimensionDetails.WidthLocation)

            ' The same flip-and-restore puts TDL verticals opposite the unit's height lines.
            settings.DimensionDetails.HeightLocation = OppositeLocation(settings.DimensionDetails.HeightLocation)
            PositionVerticalDimensionLines(settings, settings.DimensionDetails, unitLines.TdlVerticals, False, gapVal, minX, maxX)
            settings.DimensionDetails.HeightLocation = OppositeLocation(settings.DimensionDetails.HeightLocation)
            ' Unit and TDL lines are merged with Union, which drops duplicate entries before
            ' drawing.
            DrawDimensions(pc, settings, unitLines.Horizontals.Union(unitLines.TdlHorizontals).ToList, unitLines.Verticals.Union(unitLines.TdlVerticals).ToList, New List(Of DrawDimensionClass), False)
        Next
    End Sub

    ''' <summary>
    ''' Depth-first: a unit's lines are added before its sub-units' lines, and every level appends
    ''' to the same set.
    ''' </summary>
    Private Sub GetDetailDimensionLinesAll(ByVal sourceUnit As AWindow, ByVal allLines As DetailDimensionSectionLines, ByVal settings As DimensionDrawingSettings)
        GetDetailDimensionLines(sourceUnit, allLines, settings)
        For Each oSub As AWindow In sourceUnit.SubUnits
            GetDetailDimensionLinesAll(oSub, allLines, settings)
        Next
    End Sub

    ''' <summary>
    ''' Builds default width and height lines from the unit's extents, lets the overridable overload
    ''' replace or suppress them, then sets the text from each line's length.
    ''' </summary>
    Private Sub GetDetailDimensionLines(ByVal sourceUnit As AWindow, ByVal allLines As DetailDimensionSectionLines, ByVal settings As DimensionDrawingSettings)
        Dim drawHeight As Boolean
        Dim drawWidth As Boolean
        drawWidth = settings.DimensionDetails.ShowWidth
        drawHeight = settings.DimensionDetails.ShowHeight

        ' The height line's guides start at the left edge, StartX, and the width line's guides at
        ' StartY. The checks below move them to EndX or EndY when the location is Right or Top.
        Dim heightDimension As DrawDimensionClass = New DrawDimensionClass(settings.DimensionDetails) With {.StartCoordinate = sourceUnit.StartY,
                                                                                                           .EndCoordinate = sourceUnit.EndY,
                                                                                                           .StartPointGuideLength = sourceUnit.StartX,
                                                                                                           .EndPointGuideLength = sourceUnit.StartX}
        Dim widthDimension As DrawDimensionClass = New DrawDimensionClass(settings.DimensionDetails) With {.StartCoordinate = sourceUnit.StartX,
                                                                                                          .EndCoordinate = sourceUnit.EndX,
                                                                                                          .StartPointGuideLength = sourceUnit.StartY,
                                                                                                          .EndPointGuideLength = sourceUnit.StartY}

        If settings.DimensionDetails.HeightLocation = VerticalDimensionLocations.Right Then
            heightDimension.StartPointGuideLength = sourceUnit.EndX
            heightDimension.EndPointGuideLength = heightDimension.StartPointGuideLength
        End If
        If settings.DimensionDetails.WidthLocation = HorizontalDimensionLocations.Top Then
            widthDimension.StartPointGuideLength = sourceUnit.EndY
            widthDimension.EndPointGuideLength = widthDimension.StartPointGuideLength
        End If
        ' This overload receives both flags and both lines by reference and may disable a flag or
        ' swap in a geometry-based line.
        GetDetailDimensionLines(sourceUnit, allLines, settings, drawHeight, drawWidth, heightDimension, widthDimension)
        ' The same list is passed twice, so the line is added only to the horizontals.
        If drawWidth AndAlso widthDimension Is Nothing = False Then
            widthDimension.DisplayText = ConvertDistanceForDisplay(widthDimension.Length, settings)
            AddDrawDimension(allLines.Horizontals, allLines.Horizontals, widthDimension)
        End If

        If drawHeight AndAlso heightDimension Is Nothing = False Then
            heightDimension.DisplayText = ConvertDistanceForDisplay(heightDimension.Length, settings)
            AddDrawDimension(allLines.Verticals, allLines.Verticals, heightDimension)
        End If
    End Sub
    ''' <summary>
    ''' The base version changes lines only for stile-and-rail products; other products keep the
    ''' default lines and flags.
    ''' </summary>
    Protected Overridable Sub GetDetailDimensionLines(ByVal sourceUnit As AWindow, ByVal allLines As DetailDimensionSectionLines, ByVal settings As DimensionDrawingSettings, ByRef drawHeight As Boolean, ByRef drawWidth As Boolean, ByRef verticalDimension As DrawDimensionClass, ByRef horizontalDimension As DrawDimensionClass)
        If sourceUnit.ProductType.IsStileAndRail Then
            GetDetailDimensionLinesStileAndRail(sourceUnit, allLines, settings, drawHeight, drawWidth, verticalDimension, horizontalDimension)
        End If
    End Sub
    Protected Sub GetDetailDimensionLinesStileAndRail(ByVal sourceUnit As AWindow, ByVal allLines As DetailDimensionSectionLines, ByVal settings As DimensionDrawingSettings, ByRef drawHeight As Boolean, ByRef drawWidth As Boolean, ByRef verticalDimension As DrawDimensionClass, ByRef horizontalDimension As DrawDimensionClass)
        ' Sub-unit types not listed keep both default lines.
        Select Case sourceUnit.SubUnitType
            Case SubUnitTypes.SnRNosingSection
                'Do Nothing just a different vertical dimension line.
            Case SubUnitTypes.SnRCustomPanel
                'Draw The Height Of The Panel
                Dim customPanel As SnRConfigurationPanelParametric = TryCast(sourceUnit.ADP, SnRConfigurationPanelParametric)
                ' Square custom panels show neither line; other panels show the width and a height
                ' taken from the panel geometry when one can be found.
                If customPanel IsNot Nothing AndAlso customPanel.AssignedPanelType = SnRConfigurationPanelParametric.SnRPanelTypes.Square Then
                    'If CP's Panel is a Square Disable the Dimension Lines
                    drawWidth = False
                    drawHeight = False
                Else
                    Dim unitHeightDimension = GetHeightDimensionLine(sourceUnit.ADP, settings.DimensionDetails.HeightLocation, settings)
                    If unitHeightDimension IsNot Nothing Then
                        verticalDimension = unitHeightDimension
                    Else
                        drawHeight = False
                    End If
                End If
            Case SubUnitTypes.SnRSupportObject
                'No Dimension Lines
                drawWidth = False
                drawHeight = False
            ' TDL units show no lines of their own; their lite dimensions go to the separate TDL
            ' lists, and only when they have sub-units and pass TdlValidToDimension.
            Case SubUnitTypes.SnRTDL
                drawWidth = False
                drawHeight = False
                If sourceUnit.SubUnits.Count > 0 AndAlso TdlValidToDimension(sourceUnit) Then
                    AddTdlDetails(sourceUnit, allLines, settings)
                End If
            ' Flange sections and spacer blocks keep only their width line.
            Case SubUnitTypes.SnRFlangeSection, SubUnitTypes.SnRSpacerBlock
                drawHeight = False
            ' Posts keep only a height line, taken from their geometry, and lose it when no
            ' measurement points are found.
            Case SubUnitTypes.SnRPostSection, SubUnitTypes.SnRCornerPostSection
                drawWidth = False
                Dim unitHeightDimension = GetHeightDimensionLine(sourceUnit.ADP, settings.DimensionDetails.HeightLocation, settings)
                If unitHeightDimension IsNot Nothing Then
                    verticalDimension = unitHeightDimension
                Else
                    drawHeight = False
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Sorts each of the four lists with CompareByLength and numbers its entries 0, 1, 2… in sorted
    ''' order. Each list is numbered separately, so TDL lines do not continue the unit lines'
    ''' sequence.
    ''' </summary>
    Protected Overridable Sub AfterGetDetailDimensionLines(ByVal sourceUnit As AWindow, ByVal allLines As DetailDimensionSectionLines, ByVal settings As DimensionDrawingSettings)
        allLines.Horizontals.Sort(AddressOf DrawDimensionClass.CompareByLength)
        allLines.Verticals.Sort(AddressOf DrawDimensionClass.CompareByLength)
        allLines.TdlHorizontals.Sort(AddressOf DrawDimensionClass.CompareByLength)
        allLines.TdlVerticals.Sort(AddressOf DrawDimensionClass.CompareByLength)

        For unitCount = 0 To allLines.Verticals.Count - 1
            allLines.Verticals(unitCount).LineCoordindate = unitCount
        Next
        For unitCount = 0 To allLines.Horizontals.Count - 1
            allLines.Horizontals(unitCount).LineCoordindate = unitCount
        Next
        For unitCount = 0 To allLines.TdlHorizontals.Count - 1
            allLines.TdlHorizontals(unitCount).LineCoordindate = unitCount
        Next
        For unitCount = 0 To allLines.TdlVerticals.Count - 1
            allLines.TdlVerticals(unitCount).LineCoordindate = unitCount
        Next
    End Sub

    ''' <summary>
    ''' When no row dictionary can be built, no TDL lines are added. Otherwise the same dictionary
    ''' supplies both the vertical and the horizontal TDL lines.
    ''' </summary>
    Private Sub AddTdlDetails(ByVal sourceUnit As AWindow, ByVal allLines As DetailDimensionSectionLines, ByVal settings As DimensionDrawingSettings)
        Dim tdlLiteDictionary = BuildTdlLitesByRow(sourceUnit, settings)
        If tdlLiteDictionary IsNot Nothing Then
            AddTdlVerticalDetails(tdlLiteDictionary, allLines.TdlVerticals, settings)
            AddTdlHorizontalDetails(tdlLiteDictionary, allLines.TdlHorizontals, settings)
        End If
    End Sub

    ''' <summary>
    ''' Finds the highest and lowest measurement points of a part's shape and returns a height line
    ''' between them, or Nothing when either point cannot be found.
    ''' </summary>
    Protected Function GetHeightDimensionLine(ByVal adp As AAdvacnedDrawingParametric, ByVal lineLocation As VerticalDimensionLocations, ByVal settings As DimensionDrawingSettings) As DrawDimensionClass
        'Get the Height Measurement Point
        Dim highestPoint As PointD = PointD.Empty
        Dim lowestPoint As PointD = PointD.Empty
        Dim shapeFactory As ShapeDefinitionFactory = New ShapeDefinitionFactory()

        Select Case adp.Shape
            Case ExtendedShapes.DoubleTrapezoid, ExtendedShapes.Diamond
                ' For these two shapes, the line components flagged IsCj are ordered by centroid
                ' Y; the second is taken as the high one and the first as the low one.
                Dim verticalLines As List(Of LineComponent) = adp.Components.Where(Function(c) c.IsCj AndAlso TypeOf c Is LineComponent).OrderBy(Function(c) c.Centroid.Y).Select(Function(c) DirectCast(c, LineComponent)).ToList
                ' Any count other than exactly two leaves both points empty, so the function
                ' returns Nothing.
                If verticalLines.Count = 2 Then
                    highestPoint = GetHeightDimensionPoint(New LineComponent() {verticalLines(1)}, New RadiusComponent() {}, lineLocation, DimensionLineMeasurementPointLocation.None)
                    lowestPoint = GetHeightDimensionPoint(New LineComponent() {verticalLines(0)}, New RadiusComponent() {}, lineLocation, DimensionLineMeasurementPointLocation.None)
                End If
            Case Else
                Dim measurementPoint As DimensionLineMeasurementPointLocation = DimensionLineMeasurementPointLocation.None
                Dim topComponents = adp.Components.GetByLocation(ComponentLocations.Top, False)
                Dim topLines As IList(Of LineComponent) = topComponents.LineComponents
                Dim topArcs As IList(Of RadiusComponent) = topComponents.RadiusComponents()

                ' With only lines on top, the first top line picks the point. A horizontal line
                ' with positive slope measures to the lowest point, and anything else to the
                ' highest.
                If topArcs.Count = 0 AndAlso topLines.Count > 0 Then
                    'Set the Measurement Point to the Lowest Vertical Midpoint if the attached component to the top is a line
                    '45 slope line connected horizontally the lowest vertical would be measured otherwise the highest.
                    If topLines(0).GetLineOrientation = LineComponent.LineComponentOrientations.Horizontal AndAlso topLines(0).GetSlopeOrientation = LineComponent.SlopeOrientation.Positive Then
                        measurementPoint = DimensionLineMeasurementPointLocation.Lowest
                    Else
                        measurementPoint = DimensionLineMeasurementPointLocation.Highest
                    End If
                ElseIf topArcs.Count = 3 AndAlso topLines.Count = 0 Then
                    'Remove the ends from the list of arcs
                    topArcs.RemoveAt(2)
                    topArcs.RemoveAt(0)
                End If
                highestPoint = GetHeightDimensionPoint(topLines, topArcs, lineLocation, measurementPoint)

                measurementPoint = DimensionLineMeasurementPointLocation.None
                Dim bottomComponents = adp.Components.GetByLocation(ComponentLocations.Bottom, False)
                Dim bottomLines = bottomComponents.LineComponents
                Dim bottomArcs = bottomComponents.RadiusComponents()
                If bottomArcs.Count = 0 AndAlso bottomLines.Count > 0 Then
                    'Set the Measurement Point to the Highest Vertical Midpoint if the attached component to the bottom is a line
                    '45 slope line connected horizontally the highest vertical would be measured otherwise the lowest.
                    If bottomLines(0).GetLineOrientation = LineComponent.LineComponentOrientations.Horizontal AndAlso bottomLines(0).GetSlopeOrientation = LineComponent.SlopeOrientation.Negative Then
                        measurementPoint = DimensionLineMeasurementPointLocation.Highest
                    Else
                        measurementPoint = DimensionLineMeasurementPointLocation.Lowest
                    End If
                ElseIf bottomArcs.Count = 3 AndAlso bottomLines.Count = 0 Then
                    'Remove the ends from the list of arcs
                    bottomArcs.RemoveAt(2)
                    bottomArcs.RemoveAt(0)
                End If
                lowestPoint = GetHeightDimensionPoint(bottomLines, bottomArcs, lineLocation, measurementPoint)
        End Select

        ' Callers read Nothing as "no height line" and turn drawHeight off.
        If highestPoint.IsEmpty OrElse lowestPoint.IsEmpty Then Return Nothing


        Dim heightDimensionLine As DrawDimensionClass = New DrawDimensionClass(settings.DimensionDetails)
        ' The line runs from the lowest point's Y up to the highest point's Y, and each end's
        ' guide length is that point's own X, so the two guides can differ.
        heightDimensionLine.StartCoordinate = lowestPoint.Y
        heightDimensionLine.EndCoordinate = highestPoint.Y
        heightDimensionLine.StartPointGuideLength = lowestPoint.X
        heightDimensionLine.EndPointGuideLength = highestPoint.X

        Return heightDimensionLine
    End Function
#End Region

End Class
