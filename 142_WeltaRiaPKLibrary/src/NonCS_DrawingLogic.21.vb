Imports System.Drawing
Imports System.Data.SqlClient
Imports ZALDETIA.BusinessLogic.UserBusinessLogic
Imports System.Math
Imports WeltaRia
Imports ZALDETIA.BuildingBlocks.DwgBase
Imports DorroTo.RenderControl.Primes

Partial Public Class NonCS_DrawingLogic
    Inherits VSAPKLibrary

#Region "DrawDimension stuff"

    ''' <summary>
    ''' Collects every requested dimension into a per-kind list and, through AddDrawDimension, into
    ''' the shared width, height or radius list. It then stacks the per-kind lists into levels
    ''' around the drawing and draws the shared lists into the chosen PrimeContainer. Nothing is
    ''' added when the wrap has no windows.
    ''' </summary>
    Protected Sub DrawWindowDimensionLinesMain(ByVal SourceWrap As MIREVELWrapping, ByVal SectionToDraw As DrawingSection, ByVal ClearPrimes As Boolean, Optional ByVal bForWindowPC As Boolean = False)
        '4874 No horizontal dimension lines on EW24GatNASide elevation 
        Dim bEliminateHorizontalLines As Boolean = False

        'If the Dimensions info is empty - then load all of the defaults.
        Dim DimensionSettings As DimensionDrawingSettings = GetDimensionDrawingSettings(SourceWrap, SectionToDraw)

        'Create  PrimeContainer
        Dim PC As PrimeContainer
        ' Keeps PC non-null on the window path when there are no windows. Nothing is drawn into it
        ' then, because the method does nothing without windows.
        PC = New PrimeContainer()

        'Set when a corner unit is found
        Dim elim As Boolean = False

        'Get the PC that we want.
        If Not bForWindowPC Then
            PC = SourceWrap.GetPC(SectionToDraw)
            ' Only the wrap's container is cleared. The first window's container is drawn into as
            ' it stands.
            If ClearPrimes Then PC.ClearPrimes()
        ElseIf SourceWrap.Windows.Count > 0 Then
            PC = SourceWrap.Windows.Item(0).GetPC(SectionToDraw)
        End If

        'Now on to the Dimensions.
        Dim TempWindow As AWindow

        Dim DisplayedText As String
        Dim NumLevels As Integer

        If SourceWrap.Windows.Count <> 0 Then
            ' Leaves before any dimension is collected. If ClearPrimes was set, the wrap's
            ' container stays empty.
            If SourceWrap.Windows.Item(0).UnableToDrawMe() = True Then Exit Sub

            ' Only a capacity hint: window count times the first window's glass count, for example
            ' 3 windows with 2 pieces gives 6. The lists still grow when other windows hold more
            ' glass.
            Dim MaxNumDims As Integer = SourceWrap.Windows.Count * SourceWrap.Windows.Item(0).glass.Count

            'The collection that holds user requested info.
            Dim col_GlassWidthDimensions As New List(Of DrawDimensionClass)(MaxNumDims)
            Dim col_GlassHeightDimensions As New List(Of DrawDimensionClass)(MaxNumDims)
            Dim col_IndividualWidthDimensions As New List(Of DrawDimensionClass)(SourceWrap.Windows.Count)
            Dim col_IndividualHeightDimensions As New List(Of DrawDimensionClass)(SourceWrap.Windows.Count)
            'collection for the individual short side dimensions
            Dim col_ShortSideDimensions As New List(Of DrawDimensionClass)(SourceWrap.Windows.Count)

            Dim col_OverallWidthDimensions As New List(Of DrawDimensionClass)(1)
            Dim col_OverallHeightDimensions As New List(Of DrawDimensionClass)(1)
            'collection for the overall short side dimensions
            Dim col_OverallShortSideDimensions As New List(Of DrawDimensionClass)(SourceWrap.WindowSets.Count * 2)

            'complete collection of width dimension classes
            Dim col_AllWidthLevels As New List(Of DrawDimensionClass)(col_OverallWidthDimensions.Capacity + col_IndividualWidthDimensions.Capacity)
            'complete collection of height dimension classes
            Dim col_AllHeightLevels As New List(Of DrawDimensionClass)(col_OverallHeightDimensions.Capacity + col_IndividualHeightDimensions.Capacity + col_OverallShortSideDimensions.Capacity + col_ShortSideDimensions.Capacity)

            'collection for the radius dimensions
            Dim col_AllDims As New List(Of DrawDimensionClass)(SourceWrap.WindowSets.Count * 2)

            Dim col_Window_MISC As New List(Of DrawDimensionClass)(MaxNumDims)
            Dim col_Window_MISC_Vertical As New List(Of DrawDimensionClass)(MaxNumDims)
            Dim col_TipToTip_Window_MISC As New List(Of DrawDimensionClass)(1)
            Dim col_TipToTip_Window_MISC_Vertical As New List(Of DrawDimensionClass)(1)
            Dim col_ADPWidthDimensions As New List(Of DrawDimensionClass)(1)
            Dim col_ADPHeightDimension As New List(Of DrawDimensionClass)(1)

            'Shifting/Flush, number of short sides found on each side
            Dim nShortSideNorth As Integer = 0
            Dim nShortSideSouth As Integer = 0

            Dim MainDimensionBox As RectangleF
            Dim StartPoint As New PointF()
            Dim EndPoint As New PointF()

            Dim DimensionLineGap As Single
            '4987  Don't manipulate shared drawing logic (ShowOverAllWidth)
            DimensionLineGap = SharedLibrary.GetDimensionLineGapValue(SourceWrap.Windows, StartPoint, EndPoint)

            Dim DeltaX As Single = EndPoint.X - StartPoint.X
            Dim DeltaY As Single = EndPoint.Y - StartPoint.Y

            '5020
            If DimensionSettings.OverallDetails.Draw Then

                If DimensionSettings.OverallDetails.ShowWidth Then
                    '5278

                    ' Only show overall width dimension for bay/bow cornerunit
                    Dim iWindSetIndex As Integer = 0

                    ' elim is only set while overall width is drawn. With ShowWidth off, a corner
                    ' panel does not clear the top edge further down.
                    For b As Integer = 0 To SourceWrap.WindowSets.Count - 1
                        If SourceWrap.WindowSets(b).ProductConfiguration = ProductConfigurations.MultiPanelCornerPanel Then
                            iWindSetIndex = b
                            elim = True
                            Exit For
                        End If
                    Next

                    If Not elim Then
                        '6261
                        Dim dTotalWidth As Single = DeltaX
                        Dim sFrames As New List(Of Single)(SourceWrap.WindowSets.Count)
                        Dim bIsBayBow As Boolean = False
                        For Each sourceWindowset As AWindowset In SourceWrap.WindowSets
                            If SharedLibraryExtensions.IsBayBow(sourceWindowset.ProductConfiguration) Then
                                bIsBayBow = True
                                Dim dsrc As Dimension = sourceWindowset.Dimensions.Item("Opening Width")
                                'Checking if the dimension source value and the dimension is added or not
                                If Not dsrc Is Nothing AndAlso dsrc.Value > 0 Then
                                    ' Window sets sharing a StartX adjust the total only once. For
                                    ' example, with DeltaX 100, opening width 110 and set width
                                    ' 104, the total becomes 106.
                                    If Not sFrames.Contains(sourceWindowset.StartX) Then
                                        sFrames.Add(sourceWindowset.StartX)
                                        'Adjust total width by the amount that Overall width was adjusted
                                        dTotalWidth = dTotalWidth + dsrc.Value - sourceWindowset.Width
                                    End If
                                End If
                            End If
                        Next
                        ' If any set is bay/bow, the overall width is drawn only when
                        ' IsShowOverAllWidthForBayBow allows it.
                        If Not bIsBayBow OrElse IsShowOverAllWidthForBayBow() Then
                            DisplayedText = ConvertDistanceForDisplay(dTotalWidth, DimensionSettings)
                            AddDrawDimension(col_AllWidthLevels, col_OverallWidthDimensions, StartPoint.X, EndPoint.X, Single.MaxValue, DisplayedText, DimensionSettings.OverallDetails.FontSize, DimensionSettings.OverallDetails.FontFamily, DimensionSettings.OverallDetails.Color)
                        End If
                    Else
                        ' Corner panels get their overall width from a dedicated routine instead
                        ' of the running total.
                        DrawDimensionLinesMain_CornerUnit(SourceWrap, "", DimensionSettings, col_AllWidthLevels, col_OverallWidthDimensions)
                    End If
                End If

                If DimensionSettings.OverallDetails.ShowHeight Then
                    '5401 - PC WDs are limited to only show overall height for outer most frame.
                    Dim runningHeight As Single = DeltaY
                    Dim frameCount As New List(Of Single)(SourceWrap.WindowSets.Count)

                    For Each r As AWindowset In SourceWrap.WindowSets
                        Select Case r.ProductConfiguration
                            Case ProductConfigurations.Multiplewindowscombinedhighlowside
                                ' Frames sharing a StartY count once. The frame height beyond the
                                ' combined window height is added. For example, with DeltaY 80,
                                ' frame height 90 and window height 85, the result is 85.
                                If Not frameCount.Contains(r.StartY) Then
                                    frameCount.Add(r.StartY)
                                    runningHeight += r.Height - SharedLibrary.GetOAValues(r.Windows).Height
                                End If
                            Case ProductConfigurations.Bay, ProductConfigurations.Bow
                                DrawBayBowOverallFrameHeight(r, col_AllHeightLevels, col_OverallHeightDimensions)
                        End Select
                    Next

                    DisplayedText = ConvertDistanceForDisplay(runningHeight, DimensionSettings)
                    ' Added even when bay/bow frames added their own heights above.
                    AddDrawDimension(col_AllHeightLevels, col_OverallHeightDimensions, StartPoint.Y, EndPoint.Y, 100.0F, DisplayedText, DimensionSettings.OverallDetails.FontSize, DimensionSettings.OverallDetails.FontFamily, DimensionSettings.OverallDetails.Color)
                End If
            End If
            ''following loop only limited to wd set level
            For Each WindowSet As AWindowset In SourceWrap.WindowSets
                'For the radius primes of this window set
                Dim col_AllHeightPrimes As New List(Of DrawDimensionClass)(2)
                ' Sentinels. Until a row with a window lowers or raises them, the test before the
                ' radius stretch fails.
                Dim r_EvenHeightLimit As Single = Single.MaxValue
                Dim r_OddHeightLimit As Single = Single.MinValue

                '******************************************************************************
                'now we will start gathering height information
                '******************************************************************************
                For NumLevels = 0 To WindowSet.NumberHigh - 1
                    'set these nothing when they are null or before you loop again.  Why? Because if they are 'set' 
                    'previously then it will use the value from the 1st time through which is wrong if this window 
                    'isnt in the level. If you clear the value, then it is fixed.
                    Dim TempWindowFirst As AWindow = Nothing
                    Dim TempWindowLast As AWindow = Nothing

                    'We will store this top most window and bottom most window.  Placing these here will reset 
                    'them for every level we loop thru
                    Dim r_WindowHeightTop As Single = Single.MaxValue
                    Dim r_WindowHeightBottom As Single = Single.MinValue

                    'Limits for the top/bottom glass positions

                    Dim r_GlassHeightTop As Single = Single.MaxValue
                    Dim r_GlassHeightBottom As Single = Single.MinValue

                    '***************************************************************************
                    'Create the Individual Window Width PRIMEs.
                    '***************************************************************************
                    For Each TempWindow In WindowSet.Windows
                        'Using SourceWrap.Windows here.  WindowSet.windows will include all windows at all levels in this 
                        'wdset. SourceWrap will limit it to only selected level
                        If TempWindow.GridPositions.HasRow(NumLevels) AndAlso SourceWrap.Windows.Contains(TempWindow) Then

                            '***************CREATE INDIVIDUAL WIDTH DIMENSION LINES***************************
                            'Creates the individual window width dimension. Frame width dimension
                            If DimensionSettings.IndividualDetails.Draw Then
                                If DimensionSettings.IndividualDetails.ShowWidth Then

                                    DisplayedText = ConvertDistanceForDisplay(TempWindow.Width, DimensionSettings)

                                    AddDrawDimension(col_AllWidthLevels, col_IndividualWidthDimensions, TempWindow.StartX, TempWindow.EndX, TempWindow.StartY, DisplayedText, DimensionSettings.IndividualDetails.FontSize, DimensionSettings.IndividualDetails.FontFamily, GetColorForWindowDimension(DimensionSettings.IndividualDetails.Color, TempWindow, MeasurementTypes.Width, SectionToDraw))

                                    ' Left and right panel widths are drawn only when both
                                    ' dimensions exist. Left runs from StartX and right ends at
                                    ' EndX. For example, with StartX 0, EndX 120, left 30 and
                                    ' right 40, they span 0 to 30 and 80 to 120.
                                    If TempWindow.ProductType = ProductTypes.MultiPanelParametricWindow Then
                                        Dim leftdimension As Dimension = TempWindow.Dimensions.Item("Left Panel Width")
                                        Dim rightdimension As Dimension = TempWindow.Dimensions.Item("Right Panel Width")

                                        'Left Panel width
                                        If Not leftdimension Is Nothing AndAlso Not rightdimension Is Nothing Then
                                            DisplayedText = ConvertDistanceForDisplay(leftdimension.Value, DimensionSettings)
                                            AddDrawDimension(col_AllWidthLevels, col_IndividualWidthDimensions, TempWindow.StartX, TempWindow.StartX + leftdimension.Value, TempWindow.StartY, DisplayedText, DimensionSettings.IndividualDetails.FontSize, DimensionSettings.IndividualDetails.FontFamily, GetColorForWindowDimension(DimensionSettings.IndividualDetails.Color, TempWindow, MeasurementTypes.Width, SectionToDraw))

                                            'Right panel width
                                            DisplayedText = ConvertDistanceForDisplay(rightdimension.Value, DimensionSettings)
                                            AddDrawDimension(col_AllWidthLevels, col_IndividualWidthDimensions, TempWindow.EndX - rightdimension.Value, TempWindow.EndX, TempWindow.StartY, DisplayedText, DimensionSettings.IndividualDetails.FontSize, DimensionSettings.IndividualDetails.FontFamily, GetColorForWindowDimension(DimensionSettings.IndividualDetails.Color, TempWindow, MeasurementTypes.Width, SectionToDraw))
                                        End If
                                    End If
                                End If
                            End If

                            'Creates glass width/height dimension
                            If DimensionSettings.GlassDetails.Draw Then
                                If DimensionSettings.GlassDetails.ShowWidth Then
                                    'We are going to draw dimensions between glass sections now.
                                    For Each GlassPiece As Glass In TempWindow.glass
                                        'Create the dimensions from the individual glass pieces.
                                        DisplayedText = ConvertDistanceForDisplay(GlassPiece.Width, DimensionSettings)

                                        AddDrawDimension(col_AllWidthLevels, col_GlassWidthDimensions, GlassPiece.StartX, GlassPiece.StartX + GlassPiece.Width, GlassPiece.StartY, DisplayedText, DimensionSettings.GlassDetails.FontSize, DimensionSettings.GlassDetails.FontFamily, GetColorForWindowDimension(DimensionSettings.GlassDetails.Color, TempWindow, MeasurementTypes.Width, SectionToDraw))
                                    Next
                                End If

                                If DimensionSettings.GlassDetails.ShowHeight Then
                                    For Each GlassPiece As Glass In TempWindow.glass
                                        ' Only insulated pieces get a per-piece height here. The
                                        ' row glass span below uses only non-insulated pieces, so
                                        ' the two never measure the same glass.
                                        If GlassPiece.GlassShape = WindowTypes.Insulated Then

                                            'Create the dimension from the glass pieces
                                            DisplayedText = ConvertDistanceForDisplay(GlassPiece.Height, DimensionSettings)
                                            AddDrawDimension(col_AllHeightLevels, col_GlassHeightDimensions, GlassPiece.StartY, GlassPiece.StartY + GlassPiece.Height, GlassPiece.StartX, DisplayedText, DimensionSettings.GlassDetails.FontSize, DimensionSettings.GlassDetails.FontFamily, GetColorForWindowDimension(DimensionSettings.GlassDetails.Color, TempWindow, MeasurementTypes.Height, SectionToDraw))
                                        End If
                                    Next
                                End If

                            End If

                            If DimensionSettings.IndividualDetails.Draw Then

                                If DimensionSettings.IndividualDetails.ShowRadius Then
                                    ' A positive frame radius is shown alone. Otherwise the minor
                                    ' and major radii are shown, each only when positive.
                                    Dim RadiusDimension As Dimension = TempWindow.Dimensions.Item("Frame Radius")

                                    If Not RadiusDimension Is Nothing AndAlso RadiusDimension.Value > 0 Then

                                        DisplayedText = ConvertDistanceForDisplay(RadiusDimension.Value, DimensionSettings)

                                        DisplayedText = (RadiusDimension.DisplayName & " = " & DisplayedText)

                                        ' Radius primes go to the per-set list only and reach
                                        ' drawing through the stretch after the row loop.
                                        AddDrawDimension(col_AllHeightPrimes, col_AllHeightPrimes, WindowSet.StartX, WindowSet.EndX, EndPoint.Y + DimensionLineGap, DisplayedText, DimensionSettings.IndividualDetails.FontSize, DimensionSettings.IndividualDetails.FontFamily, GetColorForWindowDimension(DimensionSettings.IndividualDetails.Color, TempWindow, MeasurementTypes.Radius, SectionToDraw))
                                    Else
                                        If DimensionSettings.IndividualDetails.ShowFrameMinorRadius Then
                                            ' Now show Frame Minor Radius (if it exists)
                                            RadiusDimension = TempWindow.Dimensions.Item("Frame Minor Radius")

                                            If Not RadiusDimension Is Nothing Then
                                                If RadiusDimension.Value > 0 Then

                                                    DisplayedText = ConvertDistanceForDisplay(RadiusDimension.Value, DimensionSettings)

                                                    DisplayedText = (RadiusDimension.DisplayName & " = " & DisplayedText)

                                                    AddDrawDimension(col_AllHeightPrimes, col_AllHeightPrimes, WindowSet.StartX, WindowSet.EndX, EndPoint.Y + DimensionLineGap, DisplayedText, DimensionSettings.IndividualDetails.FontSize, DimensionSettings.IndividualDetails.FontFamily, GetColorForWindowDimension(DimensionSettings.IndividualDetails.Color, TempWindow, MeasurementTypes.MinorRadius, SectionToDraw))
                                                End If
                                            End If
                                        End If

                                        If DimensionSettings.IndividualDetails.ShowFrameMajorRadius Then
                                            RadiusDimension = TempWindow.Dimensions.Item("Frame Major Radius")

                                            If Not RadiusDimension Is Nothing Then
                                                If RadiusDimension.Value > 0 Then

                                                    DisplayedText = ConvertDistanceForDisplay(RadiusDimension.Value, DimensionSettings)

                                                    DisplayedText = (RadiusDimension.DisplayName & " = " & DisplayedText)

                                                    ' Two gaps below the box, so the major radius never
                                                    ' overlaps the minor one, which is drawn one gap
                                                    ' below.
                                                    AddDrawDimension(col_AllHeightPrimes, col_AllHeightPrimes, WindowSet.StartX, WindowSet.EndX, EndPoint.Y + DimensionLineGap + DimensionLineGap, DisplayedText, DimensionSettings.IndividualDetails.FontSize, DimensionSettings.IndividualDetails.FontFamily, GetColorForWindowDimension(DimensionSettings.IndividualDetails.Color, TempWindow, MeasurementTypes.MajorRadius, SectionToDraw))
                                                End If
                                            End If
                                        End If
                                    End If
                                End If

                            End If

                            'this is so we only get the very first of every individual window line
                            If TempWindowFirst Is Nothing Then TempWindowFirst = TempWindow

                            '***************COLLECT THE MAXIUMUM WINDOW HEIGHT AT AGIVEN LEVEL*********
                            'this is so we always have last or very most bottom point of this row
                            TempWindowLast = TempWindow

                            'this is so we always have last or very most bottom point of this row
                            If TempWindow.GridPositions.GetMaxRow = NumLevels Then
                                'Find the LOWEST POINT of the ROW
                                If TempWindow.EndY > r_WindowHeightBottom Then
                                    r_WindowHeightBottom = TempWindow.EndY
                                End If

                                'get the bottom most point of the glass in the window - RO bottom most                       
                                'need to do the glass height to give me the bottom most glass point  
                                For Each GPTemp As Glass In TempWindow.glass
                                    If (GPTemp.GlassShape <> WindowTypes.Insulated) Then

                                        '4277 change glass height so that it corresponds with 3d wireframe view
                                        'To get the bottom most point of all the glasses instead of only the first glass
                                        Dim ObtainedEndY As Single = GPTemp.StartY + GPTemp.Height
                                        If ObtainedEndY > r_GlassHeightBottom Then
                                            r_GlassHeightBottom = ObtainedEndY
                                        End If
                                    End If
                                Next
                            End If

                            'get the top most point of the glass in the window - RO top most 
                            If TempWindow.GridPositions.GetFirstRow() = NumLevels Then
                                If TempWindow.StartY < r_WindowHeightTop Then
                                    r_WindowHeightTop = TempWindow.StartY
                                End If

                                'need to do the glass height to give me the top most                                    
                                For Each GPTemp As Glass In TempWindow.glass

                                    '4277 change glass height so that it corresponds with 3d wireframe view
                                    If GPTemp.GlassShape <> WindowTypes.Insulated AndAlso GPTemp.StartY < r_GlassHeightTop Then
                                        r_GlassHeightTop = GPTemp.StartY
                                    End If
                                Next
                            End If
                        End If
                    Next

                    'Shifting/Flush
                    If Not TempWindowLast Is Nothing AndAlso TempWindowLast.EndX > r_OddHeightLimit Then
                        'this square box needs to remember the very last postion.
                        r_OddHeightLimit = TempWindowLast.EndX
                    End If

                    If Not TempWindowFirst Is Nothing AndAlso TempWindowFirst.StartX < r_EvenHeightLimit Then
                        'this square box needs to remember the very first postion.
                        r_EvenHeightLimit = TempWindowFirst.StartX
                    End If

                    'Shifting/Flush, we will always dim the height of the 1st column of windows in the windowset for the individual height
                    'dimension.

                    '*******************************************************************************
                    'CREATE INDIVIDUAL HEIGHT and GLASS height dimension lines.
                    If DimensionSettings.IndividualDetails.Draw Then
                        If DimensionSettings.IndividualDetails.ShowHeight Then
                            ' Both limits must have left their sentinels. That also guarantees
                            ' TempWindowFirst is set, because a window passed the row test.
                            If r_WindowHeightTop < Single.MaxValue And r_WindowHeightBottom > Single.MinValue Then
                                DisplayedText = ConvertDistanceForDisplay(r_WindowHeightBottom - r_WindowHeightTop, DimensionSettings)
                                AddDrawDimension(col_AllHeightLevels, col_IndividualHeightDimensions, r_WindowHeightTop, r_WindowHeightBottom, TempWindowFirst.StartX, DisplayedText, DimensionSettings.IndividualDetails.FontSize, DimensionSettings.IndividualDetails.FontFamily, GetColorForWindowsetDimension(DimensionSettings.IndividualDetails.Color, WindowSet, MeasurementTypes.Height, SectionToDraw))
                            End If
                        End If
                    End If

                    'GLASS HEIGHT dimension 
                    If DimensionSettings.GlassDetails.Draw Then
                        'Shifting/Flush, we will always dim the height of the 1st column of windows in the windowset for the glass height
                        'dimension.
                        If DimensionSettings.GlassDetails.ShowHeight Then
                            ' As with the window height, both sentinels must be replaced.
                            ' Otherwise no non-insulated glass started or ended in this row.
                            If (r_GlassHeightTop < Single.MaxValue) And (r_GlassHeightBottom > Single.MinValue) Then
                                DisplayedText = ConvertDistanceForDisplay(r_GlassHeightBottom - r_GlassHeightTop, DimensionSettings)
                                AddDrawDimension(col_AllHeightLevels, col_GlassHeightDimensions, r_GlassHeightTop, r_GlassHeightBottom, TempWindowFirst.StartX, DisplayedText, DimensionSettings.GlassDetails.FontSize, DimensionSettings.GlassDetails.FontFamily, GetColorForWindowsetDimension(DimensionSettings.GlassDetails.Color, WindowSet, MeasurementTypes.Height, SectionToDraw))
                            End If
                        End If
                    End If

                    '*******************************************************
                    If (Not TempWindowFirst Is Nothing) AndAlso (WindowSet.Facing <> FacingTypes.FacingSouth) AndAlso (TempWindowFirst.Facing <> FacingTypes.FacingSouth) Then
                        'SHORT SIDE 
                        'Shifting/Flush
                        Dim [dim] As Dimension = TempWindowFirst.Dimensions.Item("Frame Short Side")
                        If Not [dim] Is Nothing AndAlso [dim].Value > 0 Then
                            ' Measured down from the first window's top. For example, with
                            ' StartPoint.Y 0, window StartY 10 and a short side of 25, the
                            ' individual line runs from 10 to 35 and the overall line shows 35.
                            Dim ShortSideNorthY As Single = TempWindowFirst.StartY + [dim].Value

                            If DimensionSettings.IndividualDetails.Draw And DimensionSettings.IndividualDetails.ShowShortSide Then
                                DisplayedText = ConvertDistanceForDisplay([dim].Value, DimensionSettings)
                                'This displays a line at the start of TempWindowFirst
                                AddDrawDimension(col_AllHeightLevels, col_ShortSideDimensions, TempWindowFirst.StartY, ShortSideNorthY, TempWindowFirst.StartX, DisplayedText, DimensionSettings.IndividualDetails.FontSize, DimensionSettings.IndividualDetails.FontFamily, GetColorForWindowsetDimension(DimensionSettings.IndividualDetails.Color, WindowSet, MeasurementTypes.Angle, SectionToDraw))
                            End If

                            If DimensionSettings.OverallDetails.Draw And DimensionSettings.OverallDetails.ShowShortSide Then
                                Dim ShortSideTotalHeight As Single = ShortSideNorthY - StartPoint.Y
                                DisplayedText = ConvertDistanceForDisplay(ShortSideTotalHeight, DimensionSettings)
                                'This displays a line at the start of TempWindowFirst
                                AddDrawDimension(col_AllHeightLevels, col_OverallShortSideDimensions, StartPoint.Y, ShortSideNorthY, TempWindowFirst.StartX, DisplayedText, DimensionSettings.OverallDetails.FontSize, DimensionSettings.OverallDetails.FontFamily, GetColorForWindowsetDimension(DimensionSettings.OverallDetails.Color, WindowSet, MeasurementTypes.Angle, SectionToDraw))
                            End If

                            ' The count rises whenever a positive short side exists, even if
                            ' neither setting draws it. It only decides which side the short sides
                            ' are stacked on.
                            nShortSideNorth += 1
                        End If
                    End If

                    ' Mirrors the north side using the last window in collection order, with the
                    ' line at its EndX. It is skipped when the set or that window faces north.
                    If (Not TempWindowLast Is Nothing) AndAlso (WindowSet.Facing <> FacingTypes.FacingNorth) AndAlso (TempWindowLast.Facing <> FacingTypes.FacingNorth) Then
                        'SHORT SIDE 
                        'Shifting/Flush
                        Dim [dim] As Dimension = TempWindowLast.Dimensions.Item("Frame Short Side")
                        If Not [dim] Is Nothing AndAlso [dim].Value > 0 Then
                            Dim ShortSideSouthY As Single = TempWindowLast.StartY + [dim].Value

                            If DimensionSettings.IndividualDetails.Draw And DimensionSettings.IndividualDetails.ShowShortSide Then
                                DisplayedText = ConvertDistanceForDisplay([dim].Value, DimensionSettings)
                                'This displays a line at the end of TempWindowLast
                                AddDrawDimension(col_AllHeightLevels, col_ShortSideDimensions, TempWindowLast.StartY, TempWindowLast.StartY + [dim].Value, TempWindowLast.EndX, DisplayedText, DimensionSettings.IndividualDetails.FontSize, DimensionSettings.IndividualDetails.FontFamily, GetColorForWindowsetDimension(DimensionSettings.IndividualDetails.Color, WindowSet, MeasurementTypes.Angle, SectionToDraw))
                            End If

                            If DimensionSettings.OverallDetails.Draw And DimensionSettings.OverallDetails.ShowShortSide Then
                                Dim ShortSideTotalHeight As Single = ShortSideSouthY - StartPoint.Y
                                DisplayedText = ConvertDistanceForDisplay(ShortSideTotalHeight, DimensionSettings)
                                'This displays a line at the end of TempWindowLast
                                AddDrawDimension(col_AllHeightLevels, col_OverallShortSideDimensions, StartPoint.Y, ShortSideSouthY, TempWindowLast.EndX, DisplayedText, DimensionSettings.OverallDetails.FontSize, DimensionSettings.OverallDetails.FontFamily, GetColorForWindowsetDimension(DimensionSettings.OverallDetails.Color, WindowSet, MeasurementTypes.Angle, SectionToDraw))
                            End If

                            nShortSideSouth += 1
                        End If
                    End If
                Next

                ' The radius primes are redrawn across the smallest StartX to the largest EndX
                ' found over all rows of this set, keeping their original line coordinate. If no
                ' window matched any row, the limits keep their sentinels, this test fails and no
                ' radius is drawn.
                If r_EvenHeightLimit < r_OddHeightLimit Then

                    'Loop thru the collection and stretch each prime over the whole window set.
                    For Each dimHeight As DrawDimensionClass In col_AllHeightPrimes

                        AddDrawDimension(col_AllDims, col_AllDims, r_EvenHeightLimit, r_OddHeightLimit, dimHeight.LineCoordindate, dimHeight.DisplayText, dimHeight.FontSize, dimHeight.FontFamily, dimHeight.Color)

                    Next
                End If
            Next
            ' EndLoop
            '******************************************************************************
            'Adp Direct Dimensions *******************************************************
            DrawAdpDimensionLines(SourceWrap, SectionToDraw, DimensionSettings, col_ADPWidthDimensions, col_ADPHeightDimension, col_AllHeightLevels, col_AllWidthLevels)

            DrawMiscWindowDimensionLines(SourceWrap, SectionToDraw, DimensionSettings, col_Window_MISC, col_Window_MISC_Vertical, col_AllHeightLevels, col_AllWidthLevels)

            DrawTipToTipDimensionLines(SourceWrap, SectionToDraw, DimensionSettings, col_TipToTip_Window_MISC, col_TipToTip_Window_MISC_Vertical, col_AllHeightLevels, col_AllWidthLevels)

            '*******************************************************
            'Now its time to handle the outer most corners and overall dimensions. In this case we are going use the 
            'SourceWrap and the collection of all the AWindows collection combined
            MainDimensionBox = RectangleF.FromLTRB(StartPoint.X, StartPoint.Y, EndPoint.X, EndPoint.Y)
            If SourceWrap.Windows.Count <> 0 Then
                Dim ParentCommon As MIREVELCommon = SourceWrap.Windows.Item(0).ParentCommon
                Dim TempRectangle As RectangleF

                TempRectangle = SourceWrap.GetPC(SectionToDraw).Limits
                If (TempRectangle.Width <> 0) Or (TempRectangle.Height <> 0) Then
                    MainDimensionBox = RectangleF.Union(MainDimensionBox, TempRectangle)
                End If

                'This IS what we want.
                TempRectangle = ParentCommon.GetPC(SectionToDraw).Limits
                If (TempRectangle.Width <> 0) Or (TempRectangle.Height <> 0) Then
                    MainDimensionBox = RectangleF.Union(MainDimensionBox, TempRectangle)
                End If

                'Get all of the Windows in the wrapper.  
                For Each TempAWindow As AWindow In SourceWrap.Windows
                    TempRectangle = TempAWindow.GetPC(SectionToDraw).Limits
                    If (TempRectangle.Width <> 0) Or (TempRectangle.Height <> 0) Then
                        MainDimensionBox = RectangleF.Union(MainDimensionBox, TempRectangle)
                    End If
                Next
            End If

            'We only want the Limits of something, not the X/Y location in this case.
            Dim l_Left As Single = MainDimensionBox.Left
            Dim r_Right As Single = MainDimensionBox.Right
            Dim b_Top As Single = MainDimensionBox.Top
            Dim t_Bottom As Single = MainDimensionBox.Bottom

            If bEliminateHorizontalLines Or elim Then
                ' With a corner panel, the top edge is forced to 0, so the top width level starts
                ' one gap above 0.
                b_Top = 0
            End If

            'Adjust Glass related measurements by Pocket Length for Multipanelparametric
            If IsUsingMultiPanelParametric(SourceWrap) Then
                If SourceWrap.WindowSets.Count > 0 Then
                    Dim wsSet As AWindowset = SourceWrap.WindowSets.Item(0)
                    Dim dimPocketLength As Single = wsSet.Dimensions.GetDimensionValue("Pocket Length", 0.0F)
                    If dimPocketLength > 0 AndAlso wsSet.Windows.Count > 0 Then
                        Dim windowGroup As Question = wsSet.Windows.Item(0).QuestionGroups.FindQuestion("Pocket Location")
                        If Not windowGroup Is Nothing AndAlso Not windowGroup.CurrentAnswer Is Nothing Then
                            Select Case windowGroup.CurrentAnswerBackendName
                                Case "Left", "Both"
                                    For Each dimclass As DrawDimensionClass In col_GlassWidthDimensions
                                        dimclass.StartCoordinate += dimPocketLength
                                        dimclass.EndCoordinate += dimPocketLength
                                    Next
                            End Select
                        End If
                    End If
                End If
            End If

            'Base our starting points on the limits offset by the distance from the Dimension line
            'as our initial level value for ovr dims (OA/PA/RA/RO).
            Dim r_TopWidthLevel As Single = b_Top - DimensionLineGap
            Dim r_OverallWidthLevel As Single = t_Bottom + DimensionLineGap
            Dim r_OverallHeightLevel As Single = l_Left - DimensionLineGap
            Dim r_RightHeightLevel As Single = r_Right + DimensionLineGap

            ' Sorting any of the inidividual/glass dimensions based on Facing.
            Dim bCritereionMetH As Boolean = (nShortSideNorth > nShortSideSouth)
            '*****************************************************************
            'INITIALIZES LEVELs For width dimensions: Glass, Individual, ADP, Overall, Misc, Tip to tip
            PositionHorizontalDimensionLines(DimensionSettings, DimensionSettings.GlassDetails, col_GlassWidthDimensions, DimensionLineGap, r_OverallWidthLevel, r_TopWidthLevel)
            PositionHorizontalDimensionLinesForIndividualDetails(DimensionSettings, DimensionSettings.IndividualDetails, col_IndividualWidthDimensions, DimensionLineGap, r_OverallWidthLevel, r_TopWidthLevel)
            PositionHorizontalDimensionLines(DimensionSettings, DimensionSettings.AdpDetails, col_ADPWidthDimensions, DimensionLineGap, r_OverallWidthLevel, r_TopWidthLevel)
            PositionHorizontalDimensionLines(DimensionSettings, DimensionSettings.OverallDetails, col_OverallWidthDimensions, DimensionLineGap, r_OverallWidthLevel, r_TopWidthLevel)
            PositionHorizontalDimensionLines(DimensionSettings, DimensionSettings.MiscDetails, col_Window_MISC, DimensionLineGap, r_OverallWidthLevel, r_TopWidthLevel)
            PositionHorizontalDimensionLines(DimensionSettings, DimensionSettings.TipToTipDetails, col_TipToTip_Window_MISC, DimensionLineGap, r_OverallWidthLevel, r_TopWidthLevel)


            '*****************************************************************
            'INITIALIZES LEVELs For height dimensions
            PositionVerticalDimensionLines(DimensionSettings, DimensionSettings.GlassDetails, col_GlassHeightDimensions, bCritereionMetH, DimensionLineGap, r_OverallHeightLevel, r_RightHeightLevel)
            PositionVerticalDimensionLines(DimensionSettings, DimensionSettings.IndividualDetails, col_IndividualHeightDimensions, bCritereionMetH, DimensionLineGap, r_OverallHeightLevel, r_RightHeightLevel)
            PositionVerticalDimensionLines(DimensionSettings, DimensionSettings.AdpDetails, col_ADPHeightDimension, bCritereionMetH, DimensionLineGap, r_OverallHeightLevel, r_RightHeightLevel)
            PositionVerticalDimensionLines(DimensionSettings, DimensionSettings.OverallDetails, col_OverallHeightDimensions, bCritereionMetH, DimensionLineGap, r_OverallHeightLevel, r_RightHeightLevel)
            PositionVerticalDimensionLines(DimensionSettings, DimensionSettings.MiscDetails, col_Window_MISC_Vertical, bCritereionMetH, DimensionLineGap, r_OverallHeightLevel, r_RightHeightLevel)
            PositionVerticalDimensionLines(DimensionSettings, DimensionSettings.TipToTipDetails, col_TipToTip_Window_MISC_Vertical, bCritereionMetH, DimensionLineGap, r_OverallHeightLevel, r_RightHeightLevel)

            '*****************************************************************************************************************************
            'Do not add anything below this point.  Lower right dimension will not work correctly at the end but in the beginning.
            If Not bCritereionMetH Then
                'Shifting/Flush
                r_RightHeightLevel = SetDimensionLineCoordinates(col_ShortSideDimensions, r_RightHeightLevel, DimensionLineGap)
                r_RightHeightLevel = SetDimensionLineCoordinates(col_OverallShortSideDimensions, r_RightHeightLevel, DimensionLineGap)
            Else
                'Shifting/Flush
                r_OverallHeightLevel = SetDimensionLineCoordinates(col_ShortSideDimensions, r_OverallHeightLevel, -DimensionLineGap)
                r_OverallHeightLevel = SetDimensionLineCoordinates(col_OverallShortSideDimensions, r_OverallHeightLevel, -DimensionLineGap)
            End If

            '4871. Add DL increment when window selective.
            r_OverallWidthLevel += DimensionLineGap

            '4881 put radius after all the other dimensions are moved down.
            r_OverallWidthLevel = SetDimensionLineCoordinates(col_AllDims, r_OverallWidthLevel, DimensionLineGap)
            PositionRadiusDimensionLines(col_AllDims, DimensionLineGap)

            'Now lets attempt to draw the dimensions with all of the correct areas.
            DrawDimensions(PC, DimensionSettings, col_AllWidthLevels, col_AllHeightLevels, col_AllDims, bForWindowPC)
        End If
    End Sub

#End Region

End Class
