' Builds a drawing layer of grille dimensions for one glass pane and attaches it to the window's
' layers if anything was drawn. It first picks a reference rectangle (daylight opening, glass, or
' coped bar ends) and the sides the dimensions sit on. Two nearly mirrored passes follow: one
' collects Y positions of horizontal and radial bars on a vertical edge, the other collects X
' positions of vertical and radial bars on a horizontal edge. Each pass sorts its points and emits
' baseline and/or continuous dimensions through DrawDimension, stacked outward in steps of a scale
' unit taken from the window size. Two further passes add per-bar length dimensions and a radius
' label for concentric radial bars, and every DrawDimension result is drained into the one shared
' layer container.
Imports WeltaRia, DorroTo
Imports ZALDETIA.CommonLibrary
Imports System.Math
Imports SharedLibrary
Imports ZALDETIA.DataLibrary
Partial Public Class BillOfMaterials
  Inherits GeneratedScript_BillOfMaterials


  Private Sub DrawGrilleDimensions(ByVal oWindow As WeltaRia.Window, ByVal oGlass As WeltaRia.Glass, ByVal GBBom() As GrilleBarBom, ByVal gSettings As BillOfMaterials.DrawingDimensionProperties, ByVal gBOMSettings As GrilleBOMSettings)
    ' An empty layer name is replaced with a fixed default before the container is created.
    If Len(gSettings.LayerName) = 0 Then gSettings.LayerName = "Grille Dimensions"
    Dim oPCG As New DorroTo.RenderControl.Primes.LayerContainer(gSettings.LayerName)
    ' The layer starts hidden and is shown only when the window's parent holds exactly one window
    ' and DebugMode is on; with no parent it stays hidden.
    oPCG.Invisible = True
    If oWindow.ParentCommon IsNot Nothing Then
      If oWindow.ParentCommon.Windows.Count = 1 AndAlso DebugMode Then
        oPCG.Invisible = False
      End If
    End If
    Dim DOStartY, DOStartX, DOHeight, DOWid As Single
    ' Chooses the rectangle (start X/Y, width, height) that every dimension point below is
    ' measured against.
    Select Case gSettings.DimensionStartPoint
      Case BillOfMaterials.DrawingDimensionProperties.DimensionStartPointEnum.Daylight_Opening
        DOStartX = oGlass.DOStartX
        DOStartY = oGlass.DOStartY
        DOWid = oGlass.DOWidth
        DOHeight = oGlass.DOHeight
      Case BillOfMaterials.DrawingDimensionProperties.DimensionStartPointEnum.Glass
        DOStartX = oGlass.StartX
        DOStartY = oGlass.StartY
        DOWid = oGlass.Width
        DOHeight = oGlass.Height
      Case BillOfMaterials.DrawingDimensionProperties.DimensionStartPointEnum.End_Of_Bar
        Dim oSegs() As CompSegment
        ' Coped lengths come from the glass segments when the settings are glass based, otherwise
        ' from the daylight opening segments. Only the overall width and height of the first
        ' result are used, and the start X/Y are not assigned in this case.
        If gBOMSettings.Glass_Based Then
          oSegs = CalcComLengthHelpers.GetCompSegments(oGlass.GlassSegments, oGlass.GlassShape, oGlass.GlassFacing)
        Else
          oSegs = CalcComLengthHelpers.GetCompSegments(oGlass.DOSegments, oGlass.GlassShape, oGlass.GlassFacing)
        End If

        Dim cSettings As CompSettings
        ' Coping offsets are passed in negated, one per side.
        cSettings.HeadO = -gBOMSettings.Coping_Offset.Head
        cSettings.LeftSideO = -gBOMSettings.Coping_Offset.LeftSide
        cSettings.RightSideO = -gBOMSettings.Coping_Offset.RightSide
        cSettings.SillO = -gBOMSettings.Coping_Offset.Sill

        Dim cLen() As CompSegment = CalcComLengthHelpers.CalcCompLengths(oSegs, cSettings)
        DOWid = cLen(0).OAWidth
        DOHeight = cLen(0).OAHeight

    End Select
    ' A start coordinate at or below zero becomes 0.0001; in the End_Of_Bar case both starts are
    ' still zero here, so both end up at 0.0001.
    If DOStartY <= 0 Then DOStartY = 0.0001
    If DOStartX <= 0 Then DOStartX = 0.0001

    Dim oHD As BillOfMaterials.HorizontalDimLocations
    Dim oVD As BillOfMaterials.VerticalDimLocations
    ' Decides the side of the vertical chain (left or right) and of the horizontal chain (above or
    ' below). A single pane gets right and below; any pane count other than one or two leaves both
    ' at their enum default.
    Select Case oWindow.glass.Count
      Case 1
        oHD = BillOfMaterials.HorizontalDimLocations.Below
        oVD = BillOfMaterials.VerticalDimLocations.Right
      Case 2
        ' Two panes are stacked when one pane's vertical midpoint lies below the other's start Y.
        ' For example, pane 0 at StartY 0 with height 30 has midpoint 15, below pane 1 at StartY
        ' 32, so pane 0 is the lower one and gets horizontal dimensions below while the upper pane
        ' gets them above.
        If (oWindow.glass(0).StartY + oWindow.glass(0).Height / 2) < oWindow.glass(1).StartY Then
          oVD = BillOfMaterials.VerticalDimLocations.Right
          If oGlass Is oWindow.glass(0) Then
            oHD = BillOfMaterials.HorizontalDimLocations.Below
          Else
            oHD = BillOfMaterials.HorizontalDimLocations.Above
          End If
        ElseIf (oWindow.glass(1).StartY + oWindow.glass(1).Height / 2) < oWindow.glass(0).StartY Then
          oVD = BillOfMaterials.VerticalDimLocations.Right
          If oGlass Is oWindow.glass(1) Then
            oHD = BillOfMaterials.HorizontalDimLocations.Below
          Else
            oHD = BillOfMaterials.HorizontalDimLocations.Above
          End If
        ElseIf (oWindow.glass(0).StartX + oWindow.glass(0).Width / 2) < oWindow.glass(1).StartX Then
          oHD = BillOfMaterials.HorizontalDimLocations.Below
          If oGlass Is oWindow.glass(0) Then
            oVD = BillOfMaterials.VerticalDimLocations.Left
          Else
            oVD = BillOfMaterials.VerticalDimLocations.Right
          End If

        ElseIf (oWindow.glass(1).StartX + oWindow.glass(1).Width / 2) < oWindow.glass(0).StartX Then
          oHD = BillOfMaterials.HorizontalDimLocations.Below
          If oGlass Is oWindow.glass(1) Then
            oVD = BillOfMaterials.VerticalDimLocations.Left
          Else
            oVD = BillOfMaterials.VerticalDimLocations.Right
          End If

        End If
      Case 3
      Case 4
    End Select

    Dim rMax As Single
    ' RMod is the scale unit for offsets and leaders: the larger window side divided by 36, e.g. a
    ' 72 by 48 window gives RMod 2.
    If oWindow.Width > oWindow.Height Then
      rMax = oWindow.Width
    Else
      rMax = oWindow.Height
    End If
    Dim RMod As Single = 1

    Dim LineSw As Boolean
    Dim ShowDim As Boolean
    Dim oPrimes As DorroTo.RenderControl.Primes.LayerContainer
    Dim oPoints() As WeltaRia.Point
    Dim RPrime As Object
    Dim i, j, k As Integer
    Dim stR As WeltaRia.ISegment
    Dim iModify As Single

    RMod = rMax / 36

    ' Vertical pass: every point sits on the chosen side edge with the same X, so only Y differs.
    ' The chain starts at the bottom of the reference rectangle, and the top is appended after the
    ' loop.
    ReDim oPoints(0)
    Dim oP As New WeltaRia.Point
    If oVD = BillOfMaterials.VerticalDimLocations.Left Then
      oP.X = DOStartX
    Else
      oP.X = DOStartX + DOWid
    End If
    oP.Y = DOStartY
    oPoints(0) = oP
    For j = 0 To UBound(GBBom)
      ' Bars of 1/16 or shorter are ignored in every pass.
      If GBBom(j).Length > 0.0625 Then
        Select Case GBBom(j).BarType
          Case WeltaRia.GrilleBarTypes.Horizontal_Bar
            ReDim Preserve oPoints(UBound(oPoints) + 1)
            oP = New WeltaRia.Point
            If oVD = BillOfMaterials.VerticalDimLocations.Left Then
              oP.X = DOStartX
            Else
              oP.X = DOStartX + DOWid
            End If
            ' With Center_Of_Bar the bar's own end Y is used. Otherwise the Y comes from a notch
            ' on another bar that refers to this one, offset from that bar's start. The last
            ' matching notch wins, and if none matches the Y is not set here.
            If gSettings.NotchLocation = BillOfMaterials.DrawingDimensionProperties.NotchLocationEnum.Center_Of_Bar Then
              oP.Y = GBBom(j).EndY
            Else
              For k = 0 To UBound(GBBom)
                If k <> j Then
                  For i = 0 To GBBom(k).Notches.Count - 1
                    If GBBom(k).Notches(i).Length > 0 Then
                      If GBBom(k).Notches(i).GrilleBar Is GBBom(j).GrilleBar Then
                        oP.Y = GBBom(k).StartY + GBBom(k).Notches(i).y
                      End If
                    End If
                  Next
                End If
              Next
            End If
            oPoints(UBound(oPoints)) = oP
          Case WeltaRia.GrilleBarTypes.Radial_Bar
            ' Radial bars add a point only for pie shapes and crowns; other glass shapes add
            ' nothing to the vertical chain.
            Select Case oGlass.GlassShape
              Case WeltaRia.WindowTypes.Pie_Left_Up_Right_Down, WeltaRia.WindowTypes.Pie_Left_Down_Right_Up, WeltaRia.WindowTypes.Pie_Right_Up_Left_Down, WeltaRia.WindowTypes.Pie_Right_Down_Left_Up, WeltaRia.WindowTypes.Pie_Up_Left_Down_Right, WeltaRia.WindowTypes.Pie_Up_Right_Down_Left
                ReDim Preserve oPoints(UBound(oPoints) + 1)
                oP = New WeltaRia.Point
                If oVD = BillOfMaterials.VerticalDimLocations.Left Then
                  oP.X = DOStartX
                Else
                  oP.X = DOStartX + DOWid
                End If
                ' Solves the arc's circle for Y at the right edge (facing in) or left edge (facing
                ' out): y = cy + sqrt(r^2 - dx^2). For example, center (0,0), radius 10 and an
                ' edge 6 away give y = 8.
                If oWindow.Facing = FacingTypes.In Then
                  oP.Y = GBBom(j).CenterY + Sqrt(GBBom(j).GrilleBar.Radius ^ 2 - (GBBom(j).CenterX - (DOStartX + DOWid)) ^ 2)
                Else
                  oP.Y = GBBom(j).CenterY + Sqrt(GBBom(j).GrilleBar.Radius ^ 2 - (GBBom(j).CenterX - DOStartX) ^ 2)
                End If
                oPoints(UBound(oPoints)) = oP
              Case WeltaRia.WindowTypes.Crown
                ' For a crown, a radial bar touching at both ends adds its drawn start height only
                ' when that start lies more than one bar thickness above the opening bottom.
                If GBBom(j).GrilleBar.StartTouch And GBBom(j).GrilleBar.EndTouch Then
                  If GBBom(j).GrilleBar.DrawStartY > oGlass.DOStartY + oWindow.Grilleapp.BarThickness Then 'does not start on the segment
                    ReDim Preserve oPoints(UBound(oPoints) + 1)
                    oP = New WeltaRia.Point
                    If oVD = BillOfMaterials.VerticalDimLocations.Left Then
                      oP.X = DOStartX
                    Else
                      oP.X = DOStartX + DOWid
                    End If
                    oP.Y = GBBom(j).GrilleBar.DrawStartY
                    oPoints(UBound(oPoints)) = oP
                  End If
                End If
            End Select
        End Select
      End If
    Next j

    ReDim Preserve oPoints(UBound(oPoints) + 1)
    oP = New WeltaRia.Point
    If oVD = BillOfMaterials.VerticalDimLocations.Left Then
      oP.X = DOStartX
    Else
      oP.X = DOStartX + DOWid
    End If
    oP.Y = DOStartY + DOHeight
    oPoints(UBound(oPoints)) = oP

    ' After SortPoints, the loops below treat index 0 as the origin of every baseline dimension
    ' and each pair (j-1, j) as one continuous segment.
    oPoints = SortPoints(oPoints, DimOrient.Vertical)
    'going up
    Dim iBase As Single = 2 * RMod
    Dim iConDistance As Single = RMod * 1.75
    Dim iCounter As Single = iBase
    Dim BaseLine As Single = 0
    Dim segLength As Single
    ' BaseLine ends as the shortest gap between consecutive sorted points from index 1 on; the gap
    ' from point 0 to point 1 is not measured.
    For j = 2 To UBound(oPoints)
      segLength = Sqrt((oPoints(j - 1).X - oPoints(j).X) ^ 2 + (oPoints(j - 1).Y - oPoints(j).Y) ^ 2)
      If BaseLine = 0 Or BaseLine > segLength Then BaseLine = segLength
    Next j

    Dim CD As Boolean = False
    ' CD staggers the continuous chain when the shortest gap is under a fifth of the larger window
    ' side. For example, a gap of 12 on a 72-wide window gives 0.167, so CD is set.
    If gSettings.GrilleDimensionType = BillOfMaterials.DrawingDimensionProperties.GrilleDimensionTypes.Continuous_Only _
    Or gSettings.GrilleDimensionType = BillOfMaterials.DrawingDimensionProperties.GrilleDimensionTypes.Continuous_And_Baseline Then
      If oWindow.Width > oWindow.Height Then
        If BaseLine / oWindow.Width < 0.2 Then CD = True
      Else
        If BaseLine / oWindow.Height < 0.2 Then CD = True
      End If
    End If

    For j = 1 To UBound(oPoints)
      ' When staggering, the baseline stack moves out one extra step at the second point to clear
      ' both continuous rows. With RMod 2, baselines land at 4, 11 and 14.5, while continuous
      ' segments alternate between 7.5 and 4.
      If j = 2 And CD Then iBase += iConDistance

      If gSettings.GrilleDimensionType = BillOfMaterials.DrawingDimensionProperties.GrilleDimensionTypes.Baseline_Only _
      Or gSettings.GrilleDimensionType = BillOfMaterials.DrawingDimensionProperties.GrilleDimensionTypes.Continuous_And_Baseline Then
        ' Baseline dimensions all run from point 0 to point j. Because the points share X, the
        ' offset reduces to iBase, negative on the left and positive on the right, and iBase grows
        ' after each one so they stack outward.
        If oVD = BillOfMaterials.VerticalDimLocations.Left Then
          iModify = oPoints(0).X - DOStartX - iBase
        Else
          iModify = DOStartX + DOWid - oPoints(0).X + iBase
        End If
        oPrimes = DrawDimension(oPoints(0).X,
                                oPoints(0).Y,
                                oPoints(j).X,
                                oPoints(j).Y,
                                iModify,
                                DimOrient.Vertical,
                                RMod,
                                LineSw,
                                "",
                                True)
        ' DrawDimension's primes are moved into the shared layer and the temporary list is
        ' emptied; a Nothing result adds nothing. The same step follows every DrawDimension call
        ' below.
        If oPrimes IsNot Nothing Then
          For Each RPrime In oPrimes.oPrimes
            oPCG.AddPrime(RPrime)
          Next RPrime
          oPrimes.oPrimes.Clear()
        End If

        iBase += iConDistance
      End If
      If gSettings.GrilleDimensionType = BillOfMaterials.DrawingDimensionProperties.GrilleDimensionTypes.Continuous_Only _
      Or gSettings.GrilleDimensionType = BillOfMaterials.DrawingDimensionProperties.GrilleDimensionTypes.Continuous_And_Baseline Then
        ' Continuous segments run from point j-1 to point j at the fixed offset iCounter, and j=1
        ' is skipped. With CD, every even j is pushed one step further out, so neighbouring labels
        ' alternate between two rows.
        If j <> 1 Then
          If oVD = BillOfMaterials.VerticalDimLocations.Left Then
            iModify = oPoints(j - 1).X - DOStartX - iCounter
            If CD And j / 2 = CInt(j / 2) Then iModify -= iConDistance
          Else
            iModify = DOStartX + DOWid - oPoints(j - 1).X + iCounter
            If CD And j / 2 = CInt(j / 2) Then iModify += iConDistance
          End If
          oPrimes = DrawDimension(oPoints(j - 1).X,
                                  oPoints(j - 1).Y,
                                  oPoints(j).X,
                                  oPoints(j).Y,
                                  iModify,
                                  DimOrient.Vertical,
                                  RMod,
                                  LineSw,
                                  "",
                                  True)
          If oPrimes IsNot Nothing Then
            For Each RPrime In oPrimes.oPrimes
              oPCG.AddPrime(RPrime)
            Next RPrime
            oPrimes.oPrimes.Clear()
          End If

        End If
      End If
    Next j

    ' Horizontal pass mirrors the vertical one: Y is fixed on the bottom or top edge chosen by
    ' oHD, and the chain runs from the left edge through bar X positions to the right edge.
    ReDim oPoints(0)
    oP = New WeltaRia.Point
    oP.X = DOStartX
    If oHD = BillOfMaterials.HorizontalDimLocations.Below Then
      oP.Y = DOStartY
    Else
      oP.Y = DOStartY + DOHeight
    End If
    oPoints(0) = oP

    For j = 0 To UBound(GBBom)
      If GBBom(j).Length > 0.0625 Then
        Select Case GBBom(j).BarType
          Case WeltaRia.GrilleBarTypes.Vertical_Bar
            ShowDim = True
            ' A vertical bar that does not touch at its start is left out for grille patterns with
            ' GPI 10, 11 or 14. It is also left out for GPI 2 when the window has a Frame Radius
            ' or Frame Minor Radius dimension.
            If Not GBBom(j).GrilleBar.StartTouch Then
              Select Case oWindow.Grillepattern.GPI
                Case 10, 11, 14
                  ShowDim = False
                Case 2
                  If (oWindow.Dimensions("Frame Radius") IsNot Nothing) Or (oWindow.Dimensions("Frame Minor Radius") IsNot Nothing) Then
                    ShowDim = False
                  End If
              End Select
            End If
            If ShowDim Then
              ReDim Preserve oPoints(UBound(oPoints) + 1)
              oP = New WeltaRia.Point
              ' X comes from the bar's start, or from a matching notch on a crossing bar, with the
              ' same last-match rule as the vertical pass.
              If gSettings.NotchLocation = BillOfMaterials.DrawingDimensionProperties.NotchLocationEnum.Center_Of_Bar Then
                oP.X = GBBom(j).StartX
              Else
                For k = 0 To UBound(GBBom)
                  If k <> j Then
                    For i = 0 To GBBom(k).Notches.Count - 1
                      If GBBom(k).Notches(i).Length > 0 Then
                        If GBBom(k).Notches(i).GrilleBar Is GBBom(j).GrilleBar Then
                          oP.X = GBBom(k).StartX + GBBom(k).Notches(i).x
                        End If
                      End If
                    Next
                  End If
                Next
              End If
              If oHD = BillOfMaterials.HorizontalDimLocations.Below Then
                oP.Y = DOStartY
              Else
                oP.Y = DOStartY + DOHeight
              End If
              oPoints(UBound(oPoints)) = oP
            End If
          Case WeltaRia.GrilleBarTypes.Radial_Bar
            ' Radial bars start hidden. Pie shapes show them when the end on the facing side
            ' touches. Gothic and EquilateralArch mark them shown but add no point. Other shapes
            ' need both ends touching with both drawn Ys within 1/16 of the opening bottom, or
            ' either end for a pattern named Gothic.
            ShowDim = False
            Select Case oGlass.GlassShape
              Case WeltaRia.WindowTypes.Pie_Left_Up_Right_Down, WeltaRia.WindowTypes.Pie_Left_Down_Right_Up, WeltaRia.WindowTypes.Pie_Right_Up_Left_Down, WeltaRia.WindowTypes.Pie_Right_Down_Left_Up, WeltaRia.WindowTypes.Pie_Up_Left_Down_Right, WeltaRia.WindowTypes.Pie_Up_Right_Down_Left
                If oWindow.Facing = FacingTypes.In And GBBom(j).GrilleBar.EndTouch Then
                  ShowDim = True
                ElseIf oWindow.Facing = FacingTypes.Out And GBBom(j).GrilleBar.StartTouch Then
                  ShowDim = True
                End If
              Case WeltaRia.WindowTypes.Gothic, WeltaRia.WindowTypes.EquilateralArch
                ShowDim = True
              Case Else
                If GBBom(j).GrilleBar.StartTouch And GBBom(j).GrilleBar.EndTouch Then
                  If Abs(GBBom(j).GrilleBar.DrawStartY - oGlass.DOStartY) < 0.0625 And Abs(GBBom(j).GrilleBar.DrawEndY - oGlass.DOStartY) < 0.0625 Then
                    ShowDim = True
                  ElseIf oWindow.Grillepattern.DisplayName = "Gothic" AndAlso (Abs(GBBom(j).GrilleBar.DrawStartY - oGlass.DOStartY) < 0.0625 Or Abs(GBBom(j).GrilleBar.DrawEndY - oGlass.DOStartY) < 0.0625) Then
                    ShowDim = True
                  End If
                End If
            End Select
            If ShowDim Then
              ' Any exception while computing these intersections is swallowed, so that bar simply
              ' adds no point.
              Try
                Select Case oGlass.GlassShape
                  Case WeltaRia.WindowTypes.Pie_Left_Up_Right_Down, WeltaRia.WindowTypes.Pie_Left_Down_Right_Up, WeltaRia.WindowTypes.Pie_Right_Up_Left_Down, WeltaRia.WindowTypes.Pie_Right_Down_Left_Up, WeltaRia.WindowTypes.Pie_Up_Left_Down_Right, WeltaRia.WindowTypes.Pie_Up_Right_Down_Left
                    ReDim Preserve oPoints(UBound(oPoints) + 1)
                    oP = New WeltaRia.Point
                    If oHD = BillOfMaterials.HorizontalDimLocations.Below Then
                      oP.Y = DOStartY
                    Else
                      oP.Y = DOStartY + DOHeight
                    End If
                    ' Pie shapes add the one intersection of the arc with y = DOStartY, left of
                    ' the center when facing in and right of it when facing out.
                    If oWindow.Facing = FacingTypes.In Then
                      oP.X = GBBom(j).CenterX - Sqrt(GBBom(j).GrilleBar.Radius ^ 2 - (DOStartY - GBBom(j).CenterY) ^ 2)
                    Else
                      oP.X = GBBom(j).CenterX + Sqrt(GBBom(j).GrilleBar.Radius ^ 2 - (DOStartY - GBBom(j).CenterY) ^ 2)
                    End If
                    oPoints(UBound(oPoints)) = oP
                  Case WeltaRia.WindowTypes.Gothic, WeltaRia.WindowTypes.EquilateralArch

                  Case Else
                    ' Other shapes add both intersections x = cx ± sqrt(r^2 - (DOStartY - cy)^2);
                    ' e.g. center X 20, radius 10, 6 off the line gives 12 and 28. Bars with six
                    ' or more segments use their drawn start and end X instead, and each point is
                    ' kept only if strictly inside the glass width.
                    Dim oP1 As New WeltaRia.Point
                    oP1.X = GBBom(j).CenterX - Sqrt(GBBom(j).GrilleBar.Radius ^ 2 - (DOStartY - GBBom(j).CenterY) ^ 2)
                    If GBBom(j).GrilleBar.GrilleBarSegments.Count >= 6 Then oP1.X = GBBom(j).GrilleBar.DrawStartX
                    If oHD = BillOfMaterials.HorizontalDimLocations.Below Then
                      oP1.Y = DOStartY
                    Else
                      oP1.Y = DOStartY + DOHeight
                    End If
                    If oP1.X > oGlass.StartX And oP1.X < oGlass.StartX + oGlass.Width Then
                      ReDim Preserve oPoints(UBound(oPoints) + 1)
                      oPoints(UBound(oPoints)) = oP1
                    End If
                    Dim oP2 As New WeltaRia.Point
                    oP2.X = GBBom(j).CenterX + Sqrt(GBBom(j).GrilleBar.Radius ^ 2 - (DOStartY - GBBom(j).CenterY) ^ 2)
                    If GBBom(j).GrilleBar.GrilleBarSegments.Count >= 6 Then oP2.X = GBBom(j).GrilleBar.DrawEndX
                    If oHD = BillOfMaterials.HorizontalDimLocations.Below Then
                      oP2.Y = DOStartY
                    Else
                      oP2.Y = DOStartY + DOHeight
                    End If
                    If oP2.X > oGlass.StartX And oP2.X < oGlass.StartX + oGlass.Width Then
                      ReDim Preserve oPoints(UBound(oPoints) + 1)
                      oPoints(UBound(oPoints)) = oP2
                    End If

                End Select
              Catch

              End Try

            End If
        End Select
      End If
    Next j

    ReDim Preserve oPoints(UBound(oPoints) + 1)
    oP = New WeltaRia.Point
    oP.X = DOStartX + DOWid
    If oHD = BillOfMaterials.HorizontalDimLocations.Below Then
      oP.Y = DOStartY
    Else
      oP.Y = DOStartY + DOHeight
    End If
    oPoints(UBound(oPoints)) = oP

    oPoints = SortPoints(oPoints, DimOrient.Horizontal)

    ' Scale state is reset so the horizontal chain stacks from 2*RMod again.
    iBase = 2 * RMod
    iCounter = iBase
    BaseLine = 0
    For j = 2 To UBound(oPoints)
      segLength = Sqrt((oPoints(j - 1).X - oPoints(j).X) ^ 2 + (oPoints(j - 1).Y - oPoints(j).Y) ^ 2)
      If BaseLine = 0 Or BaseLine > segLength Then BaseLine = segLength
    Next j

    CD = False
    If gSettings.GrilleDimensionType = BillOfMaterials.DrawingDimensionProperties.GrilleDimensionTypes.Continuous_Only _
    Or gSettings.GrilleDimensionType = BillOfMaterials.DrawingDimensionProperties.GrilleDimensionTypes.Continuous_And_Baseline Then
      If oWindow.Width > oWindow.Height Then
        If BaseLine / oWindow.Width < 0.2 Then CD = True
      Else
        If BaseLine / oWindow.Height < 0.2 Then CD = True
      End If
    End If

    For j = 1 To UBound(oPoints)
      If j = 2 And CD Then iBase += iConDistance

      If gSettings.GrilleDimensionType = BillOfMaterials.DrawingDimensionProperties.GrilleDimensionTypes.Baseline_Only _
      Or gSettings.GrilleDimensionType = BillOfMaterials.DrawingDimensionProperties.GrilleDimensionTypes.Continuous_And_Baseline Then
        ' Same baseline logic as the vertical pass, with the offset signed by oHD: positive below,
        ' negative above.
        If oHD = BillOfMaterials.HorizontalDimLocations.Below Then
          iModify = oPoints(0).Y - DOStartY + iBase
        Else
          iModify = DOStartY + DOHeight - oPoints(0).Y - iBase
        End If
        oPrimes = DrawDimension(oPoints(0).X,
                                oPoints(0).Y,
                                oPoints(j).X,
                                oPoints(j).Y,
                                iModify,
                                DimOrient.Horizontal,
                                RMod,
                                LineSw,
                                "",
                                True)
        If oPrimes IsNot Nothing Then
          For Each RPrime In oPrimes.oPrimes
            oPCG.AddPrime(RPrime)
          Next RPrime
          oPrimes.oPrimes.Clear()
        End If
        iBase += iConDistance
      End If

      If gSettings.GrilleDimensionType = BillOfMaterials.DrawingDimensionProperties.GrilleDimensionTypes.Continuous_Only _
      Or gSettings.GrilleDimensionType = BillOfMaterials.DrawingDimensionProperties.GrilleDimensionTypes.Continuous_And_Baseline Then
        If j <> 1 Then
          If oHD = BillOfMaterials.HorizontalDimLocations.Below Then
            ' Uses point 0's Y, which equals point j-1's Y because every point in this chain lies
            ' on the same edge.
            iModify = oPoints(0).Y - DOStartY + iCounter
            If CD And j / 2 = CInt(j / 2) Then iModify += iConDistance
          Else
            iModify = DOStartY + DOHeight - oPoints(0).Y - iCounter
            If CD And j / 2 = CInt(j / 2) Then iModify -= iConDistance
          End If
          oPrimes = DrawDimension(oPoints(j - 1).X,
                                  oPoints(j - 1).Y,
                                  oPoints(j).X,
                                  oPoints(j).Y,
                                  iModify,
                                  DimOrient.Horizontal,
                                  RMod,
                                  LineSw,
                                  "",
                                  True)
          If oPrimes IsNot Nothing Then
            For Each RPrime In oPrimes.oPrimes
              oPCG.AddPrime(RPrime)
            Next RPrime
            oPrimes.oPrimes.Clear()
          End If


        End If
      End If
    Next j

    ' Third pass: a length dimension for each bar with positive quantity and length over 1/16,
    ' offset one iConDistance from the bar.
    For j = 0 To UBound(GBBom)
      oPrimes = Nothing

      If GBBom(j).Quantity > 0 And GBBom(j).Length > 0.0625 Then
        oPrimes = New DorroTo.RenderControl.Primes.LayerContainer("Grille Dimensions")

        ShowDim = False

        ' A bar touching at both ends is dimensioned only if either end cut angle exceeds one
        ' degree (PI/180, about 0.01745 rad); a bar free at either end always is.
        If GBBom(j).GrilleBar.StartTouch And GBBom(j).GrilleBar.EndTouch Then
          If Abs(GBBom(j).BarCutAngle(0)) > (1 / 180 * PI) _
          Or Abs(GBBom(j).BarCutAngle(1)) > (1 / 180 * PI) Then
            ShowDim = True
          End If
        Else
          ShowDim = True
        End If

        Select Case GBBom(j).BarType
          Case WeltaRia.GrilleBarTypes.Horizontal_Bar
            If ShowDim Then
              ' Ends are swapped so the dimension is always passed left to right.
              If GBBom(j).StartX < GBBom(j).EndX Then
                oPrimes = DrawDimension(GBBom(j).StartX, GBBom(j).StartY, GBBom(j).EndX, GBBom(j).EndY, iConDistance, DimOrient.Horizontal, RMod, LineSw, "", True)
              Else
                oPrimes = DrawDimension(GBBom(j).EndX, GBBom(j).EndY, GBBom(j).StartX, GBBom(j).StartY, iConDistance, DimOrient.Horizontal, RMod, LineSw, "", True)
              End If
            End If
          Case WeltaRia.GrilleBarTypes.Vertical_Bar
            If ShowDim Then
              oPrimes = DrawDimension(GBBom(j).StartX, GBBom(j).StartY, GBBom(j).EndX, GBBom(j).EndY, iConDistance, DimOrient.Vertical, RMod, LineSw, "", True)
              ' In a rectangle window whose glass answers Yes to Lower Rectangle Pattern, a
              ' vertical bar touching only at its start has its primes cleared, so nothing is
              ' added.
              Select Case oWindow.WindowType
                Case Is = WeltaRia.WindowTypes.Rectangle
                  If oGlass.Questions("Lower Rectangle Pattern") IsNot Nothing Then
                    If oGlass.Questions("Lower Rectangle Pattern").CurrentAnswerBackendName = "Yes" Then
                      If GBBom(j).GrilleBar.StartTouch And Not GBBom(j).GrilleBar.EndTouch Then oPrimes.oPrimes.Clear()
                    End If
                  End If
              End Select

            End If
          ' Radial and curved bars get no length dimension; any other bar type gets an aligned one
          ' only when DrawSpokeLengths is set.
          Case WeltaRia.GrilleBarTypes.Radial_Bar, WeltaRia.GrilleBarTypes.Curved_Bar
          Case Else
            If gSettings.DrawSpokeLengths Then
              If GBBom(j).StartX < GBBom(j).EndX Then
                oPrimes = DrawDimension(GBBom(j).StartX, GBBom(j).StartY, GBBom(j).EndX, GBBom(j).EndY, iConDistance, DimOrient.Aligned, RMod, LineSw, "", True)
              Else
                oPrimes = DrawDimension(GBBom(j).EndX, GBBom(j).EndY, GBBom(j).StartX, GBBom(j).StartY, iConDistance, DimOrient.Aligned, RMod, LineSw, "", True)
              End If
            End If
        End Select

        If oPrimes IsNot Nothing Then
          For Each RPrime In oPrimes.oPrimes
            oPCG.AddPrime(RPrime)
          Next RPrime
          oPrimes.oPrimes.Clear()
        End If
      End If
    Next j

    ' Fourth pass: a radius label for each radial bar whose radius segments all share the bar's
    ' center within 1/32; one off-center segment suppresses it.
    For j = 0 To UBound(GBBom)
      If GBBom(j).BarType = WeltaRia.GrilleBarTypes.Radial_Bar Then
        ShowDim = False
        Dim RS As WeltaRia.RadiusSegment
        For Each stR In GBBom(j).GrilleBar.GrilleBarSegments
          If stR.SegmentType = WeltaRia.SegmentTypes.Radius Then
            RS = stR
            If Not (Abs(RS.CenterX - GBBom(j).CenterX) < 0.03125 And Abs(RS.CenterY - GBBom(j).CenterY) < 0.03125) Then
              ShowDim = True
              Exit For
            End If
          End If
        Next
        If Not ShowDim Then
          Dim ang As Single = 0
          For Each stR In GBBom(j).GrilleBar.GrilleBarSegments
            If stR.SegmentType = WeltaRia.SegmentTypes.Radius Then
              RS = stR
              ' The first radius segment at least OSRadius less 0.001 sets the angle, StartAngle
              ' plus a third of EndAngle. If there is no such segment, ang stays 0 and no label is
              ' drawn.
              If RS.Radius >= GBBom(j).OSRadius - 0.001 Then
                ang = RS.StartAngle + RS.EndAngle * 1 / 3
                Exit For
              End If
            End If
          Next
          If ang > 0 And RS IsNot Nothing Then
            Dim xT, yT, xO, yO As Single
            ' The leader runs along that angle from 4*RMod to 1.5*RMod outside the arc. For
            ' example, radius 10 with RMod 2 gives points 18 and 13 from the center, labelled with
            ' the radius rounded to three decimals.
            xO = RS.CenterX + (RS.Radius + 4 * RMod) * Cos(ang)
            yO = RS.CenterY + (RS.Radius + 4 * RMod) * Sin(ang)

            xT = RS.CenterX + (RS.Radius + 1.5 * RMod) * Cos(ang)
            yT = RS.CenterY + (RS.Radius + 1.5 * RMod) * Sin(ang)

            oPrimes = DrawDimension(xO, yO, xT, yT, 0, DimOrient.Aligned, RMod, False, "R" & Round(RS.Radius, 3), False)
            If oPrimes IsNot Nothing Then

              For Each RPrime In oPrimes.oPrimes
                oPCG.AddPrime(RPrime)
              Next RPrime
              oPrimes.oPrimes.Clear()
            End If

          End If
        End If
      End If
    Next j
    ' The layer is attached only if some pass added a prime.
    If oPCG.oPrimes.Count > 0 Then
      oWindow.oPC.oLayers.Add(oPCG)
    End If
  End Sub

End Class
