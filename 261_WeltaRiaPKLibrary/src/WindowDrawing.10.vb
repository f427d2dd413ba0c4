' Builds the grille dimension layer for one lite of a window: it picks a reference rectangle,
' collects the positions where grille bars meet the chosen vertical and horizontal edge, and draws
' baseline and/or continuous chains along each edge. It then adds length dimensions for bars that
' are cut or do not reach the frame, and a radius label for concentric radius bars. Every
' dimension comes back from DrawDimension as a LayerContainer; its primes are moved into one
' shared layer, tLayer, and that container's list is cleared. The order is fixed: the vertical
' chain first, then the horizontal chain (both reuse tempDimPts and the offset counters), then bar
' lengths, then radius labels. The layer is attached to the window's drawing only if it received
' at least one prime.
Imports DorroTo.RenderControl.Primes
Imports WeltaRia.PKLibrary.WindowDrawing

Partial Public Class WindowDrawing
    Inherits GeneratedScript_Drawing
    ''' <summary>
    ''' Reads GBBom in index order; each entry's bar type, touch flags, notches and centre drive
    ''' which points are collected. gSettings picks the reference rectangle, notch mode and chain
    ''' style. gBOMSettings supplies the coping offsets and the glass-or-opening basis used only by
    ''' the End_Of_Bar start point.
    ''' </summary>
    Private Sub DrawGrilleDimensions(ByVal oWindow As Window, ByVal oGlass As Glass, ByVal GBBom() As GrilleBarBom, ByVal gSettings As DrawingDimensionProperties, ByVal gBOMSettings As GrilleSettings)
        ' Passed as the break flag to every chain and bar-length dimension; only the radius label
        ' passes False instead.
        Dim bBreak As Boolean = True
        Dim Width As Single
        Dim Height As Single
        Dim StartX As Single
        Dim StartY As Single
        Dim HorzLoc As HorizontalDimLocations
        Dim VertLoc As VerticalDimLocations
        Dim bDraw As Boolean
        Dim bGDraw As Boolean
        ' Base spacing for every dimension in this method, equal to the larger window side divided
        ' by 36; all other offsets are multiples of it.
        Dim dimOffset As Single
        Dim tempDimPts() As Point
        Dim ptIndex As Integer
        Dim tphIndex As Integer
        Dim NotchIndex As Integer
        Dim rSeg As RadiusSegment
        ' Filled only for the End_Of_Bar start point, where its first element gives the overall
        ' extents of the extended segments.
        Dim CompSpots() As CompSegment
        Dim CompSettings As CompSettings
        Dim iRow As Integer
        Dim odim As Single
        ' Running offset of the baseline dimensions. Each baseline drawn pushes it out by
        ' odimOffset, so successive baselines stack further from the edge.
        Dim dimOffSize As Single
        Dim lDimOffset As Single
        Dim tDimOffset As Single
        Dim startDimAngle As Single
        Dim EndDimX As Single
        Dim EndDimY As Single
        Dim EndSpokeDimX As Single
        Dim EndSpokeDimY As Single
        Dim tLayer As LayerContainer
        Dim sDim As LayerContainer
        Dim oPrime As Object
        Dim tempPt As Point
        Dim MaxLength As Single
        Dim TempLength As Single
        Dim sF As Boolean
        ' True when the continuous chain should be staggered, which the code chooses when the
        ' shortest gap between collected points is under a fifth of the larger window side.
        Dim VertMult As Boolean
        Dim odimOffset As Single

        '-------------------------------------------------------------------------------
        ' Draw the Figure Wise/Continuous dimensions and Casement Dimensions
        '-------------------------------------------------------------------------------
        If Len(gSettings.LayerName) = 0 Then
            ' An empty layer name falls back to this fixed name, and the name is also written back
            ' into gSettings.
            gSettings.LayerName = "Grille Dimensions"
        End If

        'Create Layers
        tLayer = New LayerContainer(gSettings.LayerName)
        ' The layer starts hidden. It is shown only when debug mode is on and the window belongs
        ' to a parent holding exactly one window; with no parent it stays hidden.
        tLayer.Invisible = True
        If oWindow.ParentCommon IsNot Nothing Then
            If oWindow.ParentCommon.Windows.Count = 1 Then
                If CType(Me, VSAPKLibrary).DebugMode Then
                    tLayer.Invisible = False
                End If
            End If
        End If

        ' Determine the starting location and length relative to the overall window.
        Select Case gSettings.DimensionStartPoint
            ' Every later point and offset is measured from StartX, StartY, Width and Height, so
            ' this choice shifts all dimensions at once.
            Case DrawingDimensionProperties.DimensionStartPointEnum.Daylight_Opening
                StartX = oGlass.DOStartX
                StartY = oGlass.DOStartY
                Width = oGlass.DOWidth
                Height = oGlass.DOHeight
            Case DrawingDimensionProperties.DimensionStartPointEnum.Glass
                StartX = oGlass.StartX
                StartY = oGlass.StartY
                Width = oGlass.Width
                Height = oGlass.Height
            Case DrawingDimensionProperties.DimensionStartPointEnum.End_Of_Bar
                'Profile Shapes
                Dim tempSegs() As CompSegment
                ' Glass_Based chooses whether the segments are the glass outline or the
                ' daylight-opening outline before they are extended.
                If gBOMSettings.Glass_Based = True Then
                    tempSegs = GetCompSegments(oGlass.GlassSegments, oGlass.GlassShape, oGlass.GlassFacing)
                Else
                    tempSegs = GetCompSegments(oGlass.DOSegments, oGlass.GlassShape, oGlass.GlassFacing)
                End If
                'Negative values indicate that the segment needs to be extended.
                CompSettings.HeadO = -gBOMSettings.Coping_Offset.Head
                ' The coping offsets are negated so that CalcCompLengths lengthens, rather than
                ' shortens, each side by that amount, as the comment above states.
                CompSettings.LeftSideO = -gBOMSettings.Coping_Offset.LeftSide
                CompSettings.RightSideO = -gBOMSettings.Coping_Offset.RightSide
                CompSettings.SillO = -gBOMSettings.Coping_Offset.Sill
                CompSpots = CalcCompLengths(tempSegs, CompSettings)
                ' Only the overall start and size of the first computed segment are used as the
                ' reference rectangle.
                StartX = CompSpots(0).OAStartX
                StartY = CompSpots(0).OAStartY
                Width = CompSpots(0).OAWidth
                Height = CompSpots(0).OAHeight
        End Select

        'Make sure the Y value is not 0.
        If StartY <= 0 Then StartY = 0.0001
        ' A start coordinate of zero or below is moved to 0.0001, so later tests and offsets never
        ' work from an exact zero origin.
        If StartX <= 0 Then StartX = 0.0001

        ' Determine the dimension line locations.
        Select Case oWindow.glass.Count
            ' A single lite always gets its horizontal chain below and its vertical chain on the
            ' right.
            Case 1
                HorzLoc = HorizontalDimLocations.Below
                VertLoc = VerticalDimLocations.Right
            ' Two lites are told apart by comparing one lite's midpoint with the other's start.
            ' Example: glass 0 with StartY 0 and Height 30 has midpoint 15, which is under glass
            ' 1's StartY of 30, so the first branch runs and only glass 0 gets its horizontal
            ' chain below. If none of the four tests passes, HorzLoc and VertLoc keep their
            ' default values.
            Case 2
                'If there are 2 lites sort to determine the lites' locations to determine the locations of the dimensions.
                If (oWindow.glass(0).StartY + (oWindow.glass(0).Height / 2)) < oWindow.glass(1).StartY Then
                    'Glass 1 is lower and to the left.
                    VertLoc = VerticalDimLocations.Right
                    If oGlass Is oWindow.glass(0) Then
                        HorzLoc = HorizontalDimLocations.Below
                    Else
                        HorzLoc = HorizontalDimLocations.Above
                    End If
                ElseIf (oWindow.glass(1).StartY + (oWindow.glass(1).Height / 2)) < oWindow.glass(0).StartY Then
                    'Glass 2 is lower and to the left.
                    VertLoc = VerticalDimLocations.Right
                    If oGlass Is oWindow.glass(1) Then
                        HorzLoc = HorizontalDimLocations.Below
                    Else
                        HorzLoc = HorizontalDimLocations.Above
                    End If
                ElseIf (oWindow.glass(0).StartX + (oWindow.glass(0).Width / 2)) < oWindow.glass(1).StartX Then
                    'Glass 1 is more to the left.
                    HorzLoc = HorizontalDimLocations.Below
                    If oGlass Is oWindow.glass(0) Then
                        VertLoc = VerticalDimLocations.Left
                    Else
                        VertLoc = VerticalDimLocations.Right
                    End If
                ElseIf (oWindow.glass(1).StartX + (oWindow.glass(1).Width / 2)) < oWindow.glass(0).StartX Then
                    'Glass 2 is more to the left.
                    HorzLoc = HorizontalDimLocations.Below
                    If oGlass Is oWindow.glass(1) Then
                        VertLoc = VerticalDimLocations.Left
                    Else
                        VertLoc = VerticalDimLocations.Right
                    End If
                End If
            ' For three or four lites, and any other count, no location is assigned, so HorzLoc
            ' and VertLoc keep the enum's default value.
            Case 3
            Case 4
        End Select

        'Determine the dimension offset.
        If oWindow.Width > oWindow.Height Then
            ' Example: a window 72 wide and 48 high gives odim 72 and dimOffset 2. The baseline
            ' offset then starts at 4, the stagger step is 3.5, and the radius leader runs from
            ' radius plus 3 to radius plus 8.
            odim = oWindow.Width
        Else
            odim = oWindow.Height
        End If
        dimOffset = odim / 36

        '-------------------------------------------------------------------------------
        ' Determine the points for the vertical dimensions.
        '-------------------------------------------------------------------------------
        ReDim tempDimPts(0)

        ' The vertical chain always starts at StartY and ends at StartY + Height on the chosen
        ' side, so bar positions are measured between the two ends of the reference rectangle.
        tempPt = New Point()
        If VertLoc = VerticalDimLocations.Left Then
            tempPt.X = StartX
        Else
            tempPt.X = StartX + Width
        End If
        tempPt.Y = StartY
        tempDimPts(0) = tempPt

        For ptIndex = 0 To UBound(GBBom)
            ' Straight bars add their Y position to the vertical chain. Radius bars add a point
            ' only for the listed polygon and circle shapes or for Elliptical_Top_Bottom, and
            ' other bar types add none.
            If GBBom(ptIndex).Length > 1 / 16 Then  ' If Bar Length is less than 1/16 then do not draw.
                Select Case GBBom(ptIndex).BarType
                    Case GrilleBarTypes.Straight
                        ReDim Preserve tempDimPts(UBound(tempDimPts) + 1)
                        tempPt = New Point()
                        If VertLoc = VerticalDimLocations.Left Then
                            tempPt.X = StartX
                        Else
                            tempPt.X = StartX + Width
                        End If

                        ' In Center_Of_Bar mode the bar's EndY is used directly. Otherwise the Y
                        ' is taken from the other bars' notches that point at this bar's
                        ' GrilleBar, measured from the notching bar's StartY. Only notches with a
                        ' positive length count, and when several match, the last one scanned
                        ' wins.
                        If gSettings.NotchLocation = DrawingDimensionProperties.NotchLocationEnum.Center_Of_Bar Then
                            tempPt.Y = GBBom(ptIndex).EndY
                        Else
                            For tphIndex = 0 To UBound(GBBom)
                                If tphIndex <> ptIndex Then
                                    For NotchIndex = 0 To UBound(GBBom(tphIndex).Notches)
                                        If GBBom(tphIndex).Notches(NotchIndex).Length > 0 Then
                                            If GBBom(tphIndex).Notches(NotchIndex).GrilleBar Is GBBom(ptIndex).GrilleBar Then
                                                tempPt.Y = GBBom(tphIndex).StartY + GBBom(tphIndex).Notches(NotchIndex).y
                                            End If
                                        End If
                                    Next
                                End If
                            Next
                        End If
                        tempDimPts(UBound(tempDimPts)) = tempPt
                    ' For the listed shapes the point is where the bar's circle crosses the
                    ' vertical line on the side opposite the facing. Example: centre (10, 0),
                    ' radius 13 and line x = 15 give Y = 0 + sqrt(169 - 25) = 12.
                    Case GrilleBarTypes.Radius
                        Select Case oGlass.GlassShape
                            Case WindowTypes.Circle, WindowTypes.Pentagon, WindowTypes.Circle_Top_Bottom, WindowTypes.Heptagon, WindowTypes.Octagon, WindowTypes.Hexagon
                                ReDim Preserve tempDimPts(UBound(tempDimPts) + 1)
                                tempPt = New Point()
                                If VertLoc = VerticalDimLocations.Left Then
                                    tempPt.X = StartX
                                Else
                                    tempPt.X = StartX + Width
                                End If
                                If oWindow.Facing = FacingTypes.Left Then
                                    tempPt.Y = GBBom(ptIndex).CenterY + System.Math.Sqrt(Math.Pow(GBBom(ptIndex).GrilleBar.Radius, 2) - Math.Pow(GBBom(ptIndex).CenterX - (StartX + Width), 2))
                                Else
                                    tempPt.Y = GBBom(ptIndex).CenterY + System.Math.Sqrt(Math.Pow(GBBom(ptIndex).GrilleBar.Radius, 2) - Math.Pow(GBBom(ptIndex).CenterX - (StartX), 2))
                                End If
                                tempDimPts(UBound(tempDimPts)) = tempPt
                            ' For Elliptical_Top_Bottom a bar counts only if both of its ends
                            ' touch the frame and its drawn start lies higher than the opening's
                            ' start plus one bar thickness. Its drawn start Y is then used as the
                            ' point.
                            Case WindowTypes.Elliptical_Top_Bottom
                                'Only do vertical dimensions for grilleBarbom structures that actuallly start and end on the frame.
                                If GBBom(ptIndex).GrilleBar.StartTouch = True And GBBom(ptIndex).GrilleBar.EndTouch = True Then
                                    If GBBom(ptIndex).GrilleBar.DrawStartY > oGlass.DOStartY + oWindow.Grilleapp.BarThickness Then
                                        ReDim Preserve tempDimPts(UBound(tempDimPts) + 1)
                                        tempPt = New Point()
                                        If VertLoc = VerticalDimLocations.Left Then
                                            tempPt.X = StartX
                                        Else
                                            tempPt.X = StartX + Width
                                        End If
                                        tempPt.Y = GBBom(ptIndex).GrilleBar.DrawStartY
                                        tempDimPts(UBound(tempDimPts)) = tempPt
                                    End If
                                End If
                        End Select
                End Select
            End If
        Next

        ' The closing point at the far end of the rectangle is added after all bars, so the chain
        ' always has at least two points even when no bar qualifies.
        ReDim Preserve tempDimPts(UBound(tempDimPts) + 1)
        tempPt = New Point()
        If VertLoc = VerticalDimLocations.Left Then
            tempPt.X = StartX
        Else
            tempPt.X = StartX + Width
        End If
        tempPt.Y = StartY + Height
        tempDimPts(UBound(tempDimPts)) = tempPt

        '-------------------------------------------------------------------------------
        ' Sort the points from top to bottom.
        '-------------------------------------------------------------------------------
        tempDimPts = SortPoints(tempDimPts, DimOrient.Vertical)

        '-------------------------------------------------------------------------------
        ' Find the shortest segment in order to put in the continuous chain.
        '-------------------------------------------------------------------------------
        dimOffSize = 2 * dimOffset
        ' odimOffset, 1.75 times the base spacing, is both the stagger step and the increment
        ' between stacked baselines.
        odimOffset = 1.75 * dimOffset
        tDimOffset = dimOffSize
        TempLength = 0
        ' The scan starts at row 2, so the gap between the first and second sorted points is left
        ' out of the shortest-gap search. TempLength = 0 means nothing has been recorded yet.
        For iRow = 2 To UBound(tempDimPts)
            MaxLength = System.Math.Sqrt((System.Math.Pow(tempDimPts(iRow - 1).X - tempDimPts(iRow).X, 2) + System.Math.Pow(tempDimPts(iRow - 1).Y - tempDimPts(iRow).Y, 2)))
            If TempLength = 0 Or TempLength > MaxLength Then
                TempLength = MaxLength
            End If
        Next iRow

        'Determine if this is going to be a contined dimension from the center of the arch.
        VertMult = False
        ' Staggering applies only to the continuous styles. Example: a window 60 wide and 40 high
        ' with a shortest gap of 10 gives 10 / 60 ≈ 0.167, which is under 0.2, so VertMult becomes
        ' True.
        If gSettings.GrilleDimensionType = DrawingDimensionProperties.GrilleDimensionTypes.Continuous_Only Or gSettings.GrilleDimensionType = DrawingDimensionProperties.GrilleDimensionTypes.Continuous_And_Baseline Then
            If oWindow.Width > oWindow.Height Then
                If TempLength / oWindow.Width < 0.2 Then
                    VertMult = True
                End If
            Else
                If TempLength / oWindow.Height < 0.2 Then
                    VertMult = True
                End If
            End If
        End If

        ' Row 0 is the common origin. Each later row gets a baseline from row 0 and, from row 2
        ' on, a continuous link from the previous row. Row 1's continuous link is skipped, since
        ' that span is the same as its baseline.
        For iRow = 1 To UBound(tempDimPts)
            ' Offset the continous dimension if it is going to follow the curve.
            If iRow = 2 And VertMult Then dimOffSize = dimOffSize + odimOffset

            '-------------------------------------------------------------------------------
            ' Draw baseline dimension from the start point to each point.
            '-------------------------------------------------------------------------------
            If gSettings.GrilleDimensionType = DrawingDimensionProperties.GrilleDimensionTypes.Baseline_Only Or gSettings.GrilleDimensionType = DrawingDimensionProperties.GrilleDimensionTypes.Continuous_And_Baseline Then
                ' This will be the baseline dimension.
                If VertLoc = VerticalDimLocations.Left Then
                    ' All vertical points share one X, so this works out to minus dimOffSize on
                    ' the left and plus dimOffSize on the right. The sign alone decides which side
                    ' of the edge the dimension line falls on.
                    lDimOffset = tempDimPts(0).X - StartX - dimOffSize
                Else
                    lDimOffset = (StartX + Width) - tempDimPts(0).X + dimOffSize
                End If
                sDim = DrawDimension(tempDimPts(0).X, tempDimPts(0).Y, tempDimPts(iRow).X, tempDimPts(iRow).Y, lDimOffset, DimOrient.Vertical, dimOffset, bBreak, "", True)
                If sDim IsNot Nothing Then
                    For Each oPrime In sDim.oPrimes
                        tLayer.AddPrime(oPrime)
                    Next
                    sDim.oPrimes.Clear()
                End If
                ' Growing dimOffSize after each baseline keeps the next one clear. Example: with
                ' dimOffset 2, the baselines sit at 4, 7.5, 11 and so on. When VertMult is on, row
                ' 2 adds one extra step first, to clear the staggered continuous row.
                dimOffSize = dimOffSize + odimOffset
            End If


            '-------------------------------------------------------------------------------
            ' Draw continuous dimension from each consective point.
            '-------------------------------------------------------------------------------
            If gSettings.GrilleDimensionType = DrawingDimensionProperties.GrilleDimensionTypes.Continuous_Only Or gSettings.GrilleDimensionType = DrawingDimensionProperties.GrilleDimensionTypes.Continuous_And_Baseline Then
                'Skip this if the dimension type is not going to contain the first dimension.
                If iRow <> 1 Then
                    ' Continuous links stay at the fixed tDimOffset, which is twice dimOffset, so
                    ' they form one line nearest the edge. With VertMult, even rows are pushed one
                    ' step further out, so short neighbouring links alternate between two lines
                    ' instead of overlapping.
                    If VertLoc = VerticalDimLocations.Left Then
                        lDimOffset = (tempDimPts(iRow - 1).X - StartX) - tDimOffset
                        If VertMult = True And iRow / 2 = CInt(iRow / 2) Then
                            lDimOffset = lDimOffset - odimOffset
                        End If
                    Else
                        lDimOffset = (StartX + Width - tempDimPts(iRow - 1).X) + tDimOffset
                        If VertMult = True And iRow / 2 = CInt(iRow / 2) Then
                            lDimOffset = lDimOffset + odimOffset
                        End If
                    End If
                    ' Each link spans the previous and current sorted points. The returned primes
                    ' are moved into tLayer and the source list is cleared, as with every other
                    ' dimension here.
                    sDim = DrawDimension(tempDimPts(iRow - 1).X, tempDimPts(iRow - 1).Y, tempDimPts(iRow).X, tempDimPts(iRow).Y, lDimOffset, DimOrient.Vertical, dimOffset, bBreak, "", True)
                    If sDim IsNot Nothing Then
                        For Each oPrime In sDim.oPrimes
                            tLayer.AddPrime(oPrime)
                        Next
                        sDim.oPrimes.Clear()
                    End If
                End If
            End If
        Next iRow

        '-------------------------------------------------------------------------------
        ' Determine the points for the horizontal dimensions.
        '-------------------------------------------------------------------------------
        ReDim tempDimPts(0)

        ' The horizontal chain runs from StartX to StartX + Width along the bottom (StartY) or the
        ' top (StartY + Height), depending on HorzLoc.
        tempPt = New Point()
        tempPt.X = StartX
        If HorzLoc = HorizontalDimLocations.Below Then
            tempPt.Y = StartY
        Else
            tempPt.Y = StartY + Height
        End If
        tempDimPts(0) = tempPt

        For ptIndex = 0 To UBound(GBBom)
            If GBBom(ptIndex).Length > 1 / 16 Then ' If Bar Length is less than 1/16 then do not draw.
                Select Case GBBom(ptIndex).BarType
                    Case GrilleBarTypes.Vertical
                        ' Vertical bars are dimensioned by default. Only a bar whose start does
                        ' not touch the frame can be dropped, and only for grille pattern GPI
                        ' values 2, 10, 11 and 14.
                        bGDraw = True
                        If GBBom(ptIndex).GrilleBar.StartTouch = False Then
                            Select Case oWindow.Grillepattern.GPI
                                ' For GPI 2 the bar is dropped only when the window has a Frame
                                ' Radius or Frame Minor Radius dimension.
                                Case 2
                                    'If the name of the frame Is a Frame/Box then no dimensions for fat bars.
                                    ' if there is a Frame radius or a Minor Frame radius then no dimensions for Fat Bars
                                    If Not oWindow.Dimensions.Item("Frame Radius") Is Nothing Or Not oWindow.Dimensions.Item("Frame Minor Radius") Is Nothing Then
                                        bGDraw = False
                                    End If
                                Case 10, 11
                                    'no dimensions for bars that start inside of the frame in gothic
                                    bGDraw = False
                                Case 14
                                    'No dimensions for p2p arch and fan
                                    bGDraw = False
                            End Select
                        End If
                        ' The X is found the same way as the vertical chain's Y: the bar's StartX
                        ' in Center_Of_Bar mode, otherwise the last matching notch offset added to
                        ' the notching bar's StartX.
                        If bGDraw = True Then
                            ReDim Preserve tempDimPts(UBound(tempDimPts) + 1)
                            tempPt = New Point()
                            If gSettings.NotchLocation = DrawingDimensionProperties.NotchLocationEnum.Center_Of_Bar Then
                                tempPt.X = GBBom(ptIndex).StartX
                            Else
                                For tphIndex = 0 To UBound(GBBom)
                                    If tphIndex <> ptIndex Then
                                        For NotchIndex = 0 To UBound(GBBom(tphIndex).Notches)
                                            If GBBom(tphIndex).Notches(NotchIndex).Length > 0 Then
                                                If GBBom(tphIndex).Notches(NotchIndex).GrilleBar Is GBBom(ptIndex).GrilleBar Then
                                                    tempPt.X = GBBom(tphIndex).StartX + GBBom(tphIndex).Notches(NotchIndex).x
                                                End If
                                            End If
                                        Next
                                    End If
                                Next
                            End If

                            If HorzLoc = HorizontalDimLocations.Below Then
                                tempPt.Y = StartY
                            Else
                                tempPt.Y = StartY + Height
                            End If
                            tempDimPts(UBound(tempDimPts)) = tempPt
                        End If
                    Case GrilleBarTypes.Radius
                        ' Radius bars are dropped by default and switched on per shape below.
                        bGDraw = False
                        Select Case oGlass.GlassShape
                            ' For the listed shapes only one end is considered: the end touch for
                            ' left-facing windows and the start touch for right-facing ones. Other
                            ' facings never draw.
                            Case WindowTypes.Circle, WindowTypes.Pentagon, WindowTypes.Circle_Top_Bottom, WindowTypes.Heptagon, WindowTypes.Octagon, WindowTypes.Hexagon
                                'if the bar starts and ends on the frame, the when the bar is picked for the appropriate side, then draw a dimension for it.
                                If (oWindow.Facing = FacingTypes.Left And GBBom(ptIndex).GrilleBar.EndTouch = True) Then
                                    bGDraw = True
                                ElseIf (oWindow.Facing = FacingTypes.Right And GBBom(ptIndex).GrilleBar.StartTouch = True) Then
                                    bGDraw = True
                                End If
                            Case WindowTypes.A_Frame, WindowTypes.Radius_Top_Bottom
                                bGDraw = True
                            ' For other shapes a bar must touch the frame at both ends. It is kept
                            ' when both drawn ends lie within 1/16 of the opening's start Y; for
                            ' the Gothic pattern, either end lying within 1/16 is enough.
                            Case Else
                                'Test to see if the bar starts and ends on the inside part of the frame and is not at the shoulder of a catheral window. Then draw a dimensions for it.
                                If GBBom(ptIndex).GrilleBar.StartTouch = True And GBBom(ptIndex).GrilleBar.EndTouch = True Then
                                    If System.Math.Abs(GBBom(ptIndex).GrilleBar.DrawStartY - (oGlass.DOStartY)) < 1 / 16 And System.Math.Abs(GBBom(ptIndex).GrilleBar.DrawEndY - (oGlass.DOStartY)) < 1 / 16 Then
                                        bGDraw = True
                                    ElseIf oWindow.Grillepattern.DisplayName = "Gothic" Then
                                        If System.Math.Abs(GBBom(ptIndex).GrilleBar.DrawStartY - (oGlass.DOStartY)) < 1 / 16 Or System.Math.Abs(GBBom(ptIndex).GrilleBar.DrawEndY - (oGlass.DOStartY)) < 1 / 16 Then
                                            bGDraw = True
                                        End If
                                    End If
                                End If
                        End Select

                        'If draw the dimension then continue.
                        If bGDraw = True Then
                            ' Any exception raised while computing these points is caught and
                            ' ignored, so that bar contributes only the points already added
                            ' before the failure.
                            Try
                                Select Case oGlass.GlassShape
                                    Case WindowTypes.Circle, WindowTypes.Pentagon, WindowTypes.Circle_Top_Bottom, WindowTypes.Heptagon, WindowTypes.Octagon, WindowTypes.Hexagon
                                        ReDim Preserve tempDimPts(UBound(tempDimPts) + 1)
                                        tempPt = New Point()
                                        If HorzLoc = HorizontalDimLocations.Below Then
                                            tempPt.Y = StartY
                                        Else
                                            tempPt.Y = StartY + Height
                                        End If
                                        If oWindow.Facing = FacingTypes.Left Then
                                            ' X is where the bar's circle crosses the horizontal
                                            ' line at StartY. Left facing takes the left root and
                                            ' other facings the right root. The line is at StartY
                                            ' even when the chain is drawn at the top.
                                            tempPt.X = GBBom(ptIndex).CenterX - System.Math.Sqrt(Math.Pow(GBBom(ptIndex).GrilleBar.Radius, 2) - Math.Pow(StartY - GBBom(ptIndex).CenterY, 2))
                                        Else
                                            tempPt.X = GBBom(ptIndex).CenterX + System.Math.Sqrt(Math.Pow(GBBom(ptIndex).GrilleBar.Radius, 2) - Math.Pow(StartY - GBBom(ptIndex).CenterY, 2))
                                        End If
                                        tempDimPts(UBound(tempDimPts)) = tempPt
                                    Case WindowTypes.A_Frame, WindowTypes.Radius_Top_Bottom
                                    Case Else
                                        ' Both crossings of the circle with StartY are tried.
                                        ' Example: centre (20, 5) and radius 13 at StartY 0 give
                                        ' 20 ± 12, so X is 8 and 32.
                                        tempPt = New Point()
                                        tempPt.X = GBBom(ptIndex).CenterX - System.Math.Sqrt(Math.Pow(GBBom(ptIndex).GrilleBar.Radius, 2) - Math.Pow(StartY - GBBom(ptIndex).CenterY, 2))
                                        ' Bars with six or more segments use their drawn start and
                                        ' end X instead of the circle crossings.
                                        If GBBom(ptIndex).GrilleBar.GrilleBarSegments.Count >= 6 Then
                                            tempPt.X = GBBom(ptIndex).GrilleBar.DrawStartX
                                        End If

                                        If HorzLoc = HorizontalDimLocations.Below Then
                                            tempPt.Y = StartY
                                        Else
                                            tempPt.Y = StartY + Height
                                        End If

                                        ' Each crossing is kept only if it lies strictly inside
                                        ' the glass's X range, so a crossing on or outside the
                                        ' glass edge adds no point.
                                        If tempPt.X > oGlass.StartX And tempPt.X < (oGlass.StartX + oGlass.Width) Then
                                            ReDim Preserve tempDimPts(UBound(tempDimPts) + 1)
                                            tempDimPts(UBound(tempDimPts)) = tempPt
                                        End If

                                        tempPt = New Point()
                                        tempPt.X = GBBom(ptIndex).CenterX + System.Math.Sqrt(Math.Pow(GBBom(ptIndex).GrilleBar.Radius, 2) - Math.Pow(StartY - GBBom(ptIndex).CenterY, 2))
                                        If GBBom(ptIndex).GrilleBar.GrilleBarSegments.Count >= 6 Then
                                            tempPt.X = GBBom(ptIndex).GrilleBar.DrawEndX
                                        End If
                                        If HorzLoc = HorizontalDimLocations.Below Then
                                            tempPt.Y = StartY
                                        Else
                                            tempPt.Y = StartY + Height
                                        End If

                                        If tempPt.X > oGlass.StartX And tempPt.X < (oGlass.StartX + oGlass.Width) Then
                                            ReDim Preserve tempDimPts(UBound(tempDimPts) + 1)
                                            tempDimPts(UBound(tempDimPts)) = tempPt
                                        End If
                                End Select
                            Catch
                            End Try
                        End If
                End Select
            End If
        Next

        ' The closing point at StartX + Width ends the horizontal chain, in the same way as the
        ' vertical one.
        ReDim Preserve tempDimPts(UBound(tempDimPts) + 1)
        tempPt = New Point()
        tempPt.X = StartX + Width
        If HorzLoc = HorizontalDimLocations.Below Then
            tempPt.Y = StartY
        Else
            tempPt.Y = StartY + Height
        End If
        tempDimPts(UBound(tempDimPts)) = tempPt

        '-------------------------------------------------------------------------------
        ' Sort the points from right to left.
        '-------------------------------------------------------------------------------
        tempDimPts = SortPoints(tempDimPts, DimOrient.Horizontal)

        '-------------------------------------------------------------------------------
        ' Find the shortest segment in order to put in the continuous chain.
        '-------------------------------------------------------------------------------
        dimOffSize = 2 * dimOffset
        ' dimOffSize is reset for the horizontal chain, but odimOffset keeps its earlier value.
        tDimOffset = dimOffSize

        TempLength = 0  'Initialize the length to the shortest point.
        For iRow = 2 To UBound(tempDimPts)
            'Calc the max for the current pair.
            MaxLength = System.Math.Sqrt((System.Math.Pow(tempDimPts(iRow - 1).X - tempDimPts(iRow).X, 2) + System.Math.Pow(tempDimPts(iRow - 1).Y - tempDimPts(iRow).Y, 2)))
            If TempLength = 0 Or TempLength > MaxLength Then
                TempLength = MaxLength
            End If
        Next iRow

        'Determine if this is going to be a contined dimension from the center of the arch.
        VertMult = False
        ' This is the same stagger test as for the vertical chain, now using the horizontal gaps.
        If gSettings.GrilleDimensionType = DrawingDimensionProperties.GrilleDimensionTypes.Continuous_Only Or gSettings.GrilleDimensionType = DrawingDimensionProperties.GrilleDimensionTypes.Continuous_And_Baseline Then
            If oWindow.Width > oWindow.Height Then
                If TempLength / oWindow.Width < 0.2 Then
                    VertMult = True
                End If
            Else
                If TempLength / oWindow.Height < 0.2 Then
                    VertMult = True
                End If
            End If
        End If

        ' This loop mirrors the vertical one. Baselines run from the first sorted point, and
        ' continuous links start at row 2.
        For iRow = 1 To UBound(tempDimPts)
            ' Offset the continous dimension if it is going to fall on the center of the arch.
            If iRow = 2 And VertMult Then dimOffSize = dimOffSize + odimOffset

            '-------------------------------------------------------------------------------
            ' Draw baseline dimension from the start point to each point.
            '-------------------------------------------------------------------------------
            If gSettings.GrilleDimensionType = DrawingDimensionProperties.GrilleDimensionTypes.Baseline_Only Or gSettings.GrilleDimensionType = DrawingDimensionProperties.GrilleDimensionTypes.Continuous_And_Baseline Then
                'This will be the baseline dimension.
                If HorzLoc = HorizontalDimLocations.Below Then
                    ' All horizontal points share one Y, so this gives plus dimOffSize below and
                    ' minus dimOffSize above, which places the line outside the chosen edge.
                    lDimOffset = (tempDimPts(0).Y - StartY) + dimOffSize
                Else
                    lDimOffset = (StartY + Height) - tempDimPts(0).Y - dimOffSize
                End If
                sDim = DrawDimension(tempDimPts(0).X, tempDimPts(0).Y, tempDimPts(iRow).X, tempDimPts(iRow).Y, lDimOffset, DimOrient.Horizontal, dimOffset, bBreak, "", True)
                If sDim IsNot Nothing Then
                    For Each oPrime In sDim.oPrimes
                        tLayer.AddPrime(oPrime)
                    Next
                    sDim.oPrimes.Clear()
                End If
                dimOffSize = dimOffSize + odimOffset
            End If


            '-------------------------------------------------------------------------------
            ' Draw continuous dimension from each consective point.
            '-------------------------------------------------------------------------------
            If gSettings.GrilleDimensionType = DrawingDimensionProperties.GrilleDimensionTypes.Continuous_Only Or gSettings.GrilleDimensionType = DrawingDimensionProperties.GrilleDimensionTypes.Continuous_And_Baseline Then
                'Skip this if the dimension type is not going to contain the first dimension.
                If iRow <> 1 Then
                    If HorzLoc = HorizontalDimLocations.Below Then
                        ' Even rows move one odimOffset further out when VertMult is set: away
                        ' from the bottom edge when below, and away from the top edge when above.
                        lDimOffset = (tempDimPts(0).Y - StartY) + tDimOffset
                        If VertMult = True And iRow / 2 = CInt(iRow / 2) Then
                            lDimOffset = lDimOffset + odimOffset
                        End If
                    Else
                        lDimOffset = (StartY + Height) - tempDimPts(0).Y - tDimOffset
                        If VertMult = True And iRow / 2 = CInt(iRow / 2) Then
                            lDimOffset = lDimOffset - odimOffset
                        End If
                    End If
                    ' After drawing, the link's primes are moved into tLayer and the returned
                    ' container is cleared.
                    sDim = DrawDimension(tempDimPts(iRow - 1).X, tempDimPts(iRow - 1).Y, tempDimPts(iRow).X, tempDimPts(iRow).Y, lDimOffset, DimOrient.Horizontal, dimOffset, bBreak, "", True)
                    If sDim IsNot Nothing Then
                        For Each oPrime In sDim.oPrimes
                            tLayer.AddPrime(oPrime)
                        Next
                        sDim.oPrimes.Clear()
                    End If
                End If
            End If
        Next iRow

        '_____________________________________________________________________________________________________________________________________
        'special case for bars that were cut and do not have end blocking.

        For ptIndex = 0 To UBound(GBBom)
            'Make sure the bom has Bars and Spaces.
            sDim = Nothing
            ' sDim is reset for each bar, so a bar that qualifies but draws nothing leaves an
            ' empty container and adds no primes. Bars with zero quantity are skipped here, unlike
            ' in the chains.
            If GBBom(ptIndex).Quantity > 0 And GBBom(ptIndex).Length > 1 / 16 Then ' If Bar Length is less than 1/16 then do not draw.
                sDim = New LayerContainer("Grille Dimensions")
                ' A bar's own length is drawn when it does not touch the frame at both ends. If it
                ' does touch at both ends, it is drawn only when either bar cut angle has a
                ' magnitude above the fixed threshold.
                bDraw = False
                'Only bother if the bar Is cut.
                If GBBom(ptIndex).GrilleBar.StartTouch = True And GBBom(ptIndex).GrilleBar.EndTouch = True Then
                    If Math.Abs(GBBom(ptIndex).BarCutAngle(0)) > 0.017453292519943295 Or Math.Abs(GBBom(ptIndex).BarCutAngle(1)) > 0.017453292519943295 Then
                        bDraw = True
                    End If
                Else
                    bDraw = True
                End If
                Select Case GBBom(ptIndex).BarType
                    Case GrilleBarTypes.Straight
                        If bDraw Then
                            ' The leftmost end is passed first, so the horizontal dimension always
                            ' reads from left to right, whichever way the bar was stored.
                            If GBBom(ptIndex).StartX < GBBom(ptIndex).EndX Then
                                'Go From Start to End.
                                sDim = DrawDimension(GBBom(ptIndex).StartX, GBBom(ptIndex).StartY, GBBom(ptIndex).EndX, GBBom(ptIndex).EndY, odimOffset, DimOrient.Horizontal, dimOffset, bBreak, "", True)
                            Else
                                'Go from End to Start.
                                sDim = DrawDimension(GBBom(ptIndex).EndX, GBBom(ptIndex).EndY, GBBom(ptIndex).StartX, GBBom(ptIndex).StartY, odimOffset, DimOrient.Horizontal, dimOffset, bBreak, "", True)
                            End If
                        End If
                    Case GrilleBarTypes.Vertical
                        If bDraw Then
                            ' Vertical bars are dimensioned from start to end as stored. All
                            ' bar-length dimensions use odimOffset as their offset.
                            sDim = DrawDimension(GBBom(ptIndex).StartX, GBBom(ptIndex).StartY, GBBom(ptIndex).EndX, GBBom(ptIndex).EndY, odimOffset, DimOrient.Vertical, dimOffset, bBreak, "", True)
                            Select Case oWindow.WindowType
                                Case WindowTypes.Glynn_Johnson_30
                                    ' For this window type, when the Lower Rectangle Pattern
                                    ' answer is Yes and the bar starts on the frame but does not
                                    ' end on it, the drawn primes are cleared so the bar gets no
                                    ' length dimension.
                                    If oGlass.Questions("Lower Rectangle Pattern") IsNot Nothing Then
                                        If oGlass.Questions("Lower Rectangle Pattern").CurrentAnswerBackendName = "Yes" Then
                                            If GBBom(ptIndex).GrilleBar.StartTouch = True And GBBom(ptIndex).GrilleBar.EndTouch = False Then
                                                sDim.oPrimes.Clear()
                                            End If
                                        End If
                                    End If
                            End Select
                        End If
                    Case GrilleBarTypes.Curved
                    Case GrilleBarTypes.Radius
                    Case Else
                        ' Curved and radius bars get no length here. Every other bar type gets an
                        ' aligned dimension along the bar, but only when DrawSpokeLengths is on,
                        ' and it is ordered left to right like straight bars.
                        If gSettings.DrawSpokeLengths Then
                            If GBBom(ptIndex).StartX < GBBom(ptIndex).EndX Then
                                'Go From Start to End.
                                sDim = DrawDimension(GBBom(ptIndex).StartX, GBBom(ptIndex).StartY, GBBom(ptIndex).EndX, GBBom(ptIndex).EndY, odimOffset, DimOrient.Aligned, dimOffset, bBreak, "", True)
                            Else
                                'Go from End to Start.
                                sDim = DrawDimension(GBBom(ptIndex).EndX, GBBom(ptIndex).EndY, GBBom(ptIndex).StartX, GBBom(ptIndex).StartY, odimOffset, DimOrient.Aligned, dimOffset, bBreak, "", True)
                            End If
                        End If
                End Select
                ' This runs for every qualifying bar. An empty container simply adds nothing.
                If sDim IsNot Nothing Then
                    For Each oPrime In sDim.oPrimes
                        tLayer.AddPrime(oPrime)
                    Next
                    sDim.oPrimes.Clear()
                End If
            End If
        Next

        '----------------------------------------------------------------------------------
        ' Draw a radius dimension for radius bars whose arcs are centered on the bar's
        ' center point.
        '----------------------------------------------------------------------------------
        For ptIndex = 0 To UBound(GBBom)
            ' A radius label is drawn only when every arc segment of the bar shares the bar's
            ' centre to within 1/32 in both X and Y. A single offset arc sets sF and stops the
            ' check.
            If GBBom(ptIndex).BarType = GrilleBarTypes.Radius Then
                sF = False
                ' Only arc segments are tested. A bar with no arc segments passes the check but
                ' then finds no arc below, so startDimAngle stays 0.
                For Each oSeg As WeltaRia.ISegment In GBBom(ptIndex).GrilleBar.GrilleBarSegments
                    If oSeg.SegmentType = SegmentTypes.Arc Then
                        rSeg = oSeg
                        If Math.Abs(rSeg.CenterX - GBBom(ptIndex).CenterX) < (1 / 32) And Math.Abs(rSeg.CenterY - GBBom(ptIndex).CenterY) < (1 / 32) Then
                        Else
                            sF = True
                            Exit For
                        End If
                    End If
                Next
                If sF = False Then
                    'Find an Arch with a radius over the bars radius.
                    startDimAngle = 0
                    For Each oSeg As WeltaRia.ISegment In GBBom(ptIndex).GrilleBar.GrilleBarSegments
                        If oSeg.SegmentType = SegmentTypes.Arc Then
                            rSeg = oSeg
                            ' The first arc whose radius reaches the bar's OSRadius, less 1/10000,
                            ' supplies the label. The label angle is its start angle plus a third
                            ' of its end angle. Example: a start of 0.5 and an end of 1.5 give
                            ' 1.0.
                            If rSeg.Radius >= (GBBom(ptIndex).OSRadius - 1 / 10000) Then
                                'Determine the start degree. 
                                startDimAngle = rSeg.StartAngle + (rSeg.EndAngle * 1 / 3)
                                ' The first qualifying arc ends the search, so later arcs are
                                ' never used.
                                Exit For
                            End If
                        End If
                    Next
                    'Draw a radial dimension.
                    If startDimAngle > 0 And Not rSeg Is Nothing Then
                        ' An angle of zero or less draws no label. The leader runs outward along
                        ' that angle, from radius + 4 × dimOffset to radius + 1.5 × dimOffset.
                        EndDimX = rSeg.CenterX + (rSeg.Radius + (4 * dimOffset)) * System.Math.Cos(startDimAngle)
                        EndDimY = rSeg.CenterY + (rSeg.Radius + (4 * dimOffset)) * System.Math.Sin(startDimAngle)
                        EndSpokeDimX = rSeg.CenterX + (rSeg.Radius + (1 + (1 / 2)) * dimOffset) * System.Math.Cos(startDimAngle)
                        EndSpokeDimY = rSeg.CenterY + (rSeg.Radius + (1 + (1 / 2)) * dimOffset) * System.Math.Sin(startDimAngle)
                        ' This dimension has zero offset, no break, and its own text of "R" plus
                        ' the radius rounded to three decimals. Example: 12.34567 becomes R12.346.
                        sDim = DrawDimension(EndDimX, EndDimY, EndSpokeDimX, EndSpokeDimY, 0, DimOrient.Aligned, dimOffset, False, "R" & System.Math.Round(CDbl(rSeg.Radius), 3), False)
                        If sDim IsNot Nothing Then
                            For Each oPrime In sDim.oPrimes
                                tLayer.AddPrime(oPrime)
                            Next
                            sDim.oPrimes.Clear()
                        End If
                    End If
                End If
            End If
        Next

        '-------------------------------------------------------------------------------
        ' Add the Layer to the WindowDrawing object.
        '-------------------------------------------------------------------------------
        If tLayer.oPrimes.Count > 0 Then
            ' The layer is added only when it holds primes, so a lite with no dimensioned bars
            ' adds no empty layer to the window's drawing.
            oWindow.oPC.oLayers.Add(tLayer)
        End If
    End Sub
End Class
