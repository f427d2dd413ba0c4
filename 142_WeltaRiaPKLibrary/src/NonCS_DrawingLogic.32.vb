' Builds the dimension annotations for the grille bars of one glass pane and adds them, as one
' layer, to the window's drawing layers. It picks a reference rectangle (drawing origin or
' opening) and decides which sides carry the dimensions. It then collects one point per vertical
' bar (or arc crossing) along a side edge, plus the two edge corners. SortPoints orders those
' points, and DrawGrilleDimensionLine draws individual running dimensions from the first point
' and/or a continuous string between neighbours. The same collect, sort and draw pass runs for
' horizontal bars along the top or bottom edge. Per-bar length dimensions and radius callouts for
' single-centre arcs follow, and every result is merged into one local layer that is attached only
' if it holds at least one prime.
Option Explicit On

Imports WeltaRia
Imports WeltaRia.GrilleLogic
Imports WeltaRia.GrilleInterface
Imports DorroTo
Imports DorroTo.Office
Imports DorroTo.RenderControl.Primes
Imports System.Math
Imports WeltaRia.ExtensionMethods


Partial Public Class NonCS_DrawingLogic
    Inherits WeltaRia.VSAPKLibrary

#Region " Grille Dimensions "

    ''' <summary>
    ''' DrawSettings supplies the layer name, visibility, reference point, notch mode, dimension
    ''' style and spoke flag. GrilleSettings supplies the source glass, its window and the bar list
    ''' (OriginalGrilleBOM). The method reads only these two arguments plus the helpers SortPoints
    ''' and DrawGrilleDimensionLine. Its one output is the layer added to SourceWindow.oPC.oLayers.
    ''' </summary>
    Public Overridable Sub DrawGrilleDimensions(ByVal DrawSettings As GrilleBOMLogic.DrawingDimensionProperties, ByVal GrilleSettings As GrilleBOMLogic.GrilleBOMSettings)
        ' Bars whose Length is at most 1/16 are ignored in every pass. The same value is the
        ' tolerance when an arc's end Y is compared with the glass's drawing-origin start Y.
        Const DimPrecision As Double = 0.0625 '1/16
        ' Origin and size of the reference rectangle. Every edge point and every text offset below
        ' is measured from these four values.
        Dim DimOffsetX As Single, DimOffsetY As Single
        Dim DimWidth As Single, DimHeight As Single
        ' An empty layer name is replaced before the LayerContainer is created, so the container
        ' always gets a non-empty name.
        If Len(DrawSettings.LayerName) = 0 Then DrawSettings.LayerName = "Grille Dimensions"
        ' Collects the primes from every DrawGrilleDimensionLine call in this method. It is handed
        ' to the window only at the very end.
        Dim layGrillePrimes As New LayerContainer(DrawSettings.LayerName)
        ' Hiding the layer does not stop the primes from being built and attached; only its
        ' Invisible flag follows the visibility setting.
        layGrillePrimes.Invisible = Not DrawSettings.GrilleDimensionVisible
        ' If DimensionStartPoint is neither enum value, all four values keep their default of 0.
        ' The clamps below then move the origin to 0.00001, and width and height stay 0.
        If DrawSettings.DimensionStartPoint = GrilleBOMLogic.DrawingDimensionProperties.DimensionStartPointEnum.DrawingOrigin Then
            DimOffsetX = GrilleSettings.SourceGlass.DOStartX
            DimOffsetY = GrilleSettings.SourceGlass.DOStartY
            DimWidth = GrilleSettings.SourceGlass.DOWidth
            DimHeight = GrilleSettings.SourceGlass.DOHeight
        ElseIf DrawSettings.DimensionStartPoint = GrilleBOMLogic.DrawingDimensionProperties.DimensionStartPointEnum.OpeningWindow Then
            DimOffsetX = GrilleSettings.SourceGlass.StartX
            DimOffsetY = GrilleSettings.SourceGlass.StartY
            DimWidth = GrilleSettings.SourceGlass.Width
            DimHeight = GrilleSettings.SourceGlass.Height
        End If
        ' Zero or negative origins are replaced by 0.00001, so every dimension point built from
        ' DimOffsetX/DimOffsetY has strictly positive base coordinates.
        If DimOffsetY <= 0 Then DimOffsetY = 0.00001
        If DimOffsetX <= 0 Then DimOffsetX = 0.00001
        'GLP 778
        'Checks wether the Vertical dimensions will be drawn 
        'on the Left or the Right for the selected glass Like Upper or Lower Rectangle
        Dim DimHorizontalLocation As GrilleBOMLogic.HorizontalDimLocations
        ' Side selection. With one glass, horizontals go to the bottom and verticals to the right.
        ' With two glasses, the layout is tested as stacked first, then side by side. For three,
        ' four or any other count, and for two glasses that pass neither test, both locations keep
        ' their enum default value.
        Dim DimVerticalLocation As GrilleBOMLogic.VerticalDimLocations
        Select Case GrilleSettings.SourceWindow.glass.Count
            Case 1
                DimHorizontalLocation = GrilleBOMLogic.HorizontalDimLocations.Bottom
                DimVerticalLocation = GrilleBOMLogic.VerticalDimLocations.Right
            Case 2
                'GLP 766 on line below.
                If ((GrilleSettings.SourceWindow.glass(0).StartY + (GrilleSettings.SourceWindow.glass(0).Height / 2)) < GrilleSettings.SourceWindow.glass(1).StartY) Then
                    DimVerticalLocation = GrilleBOMLogic.VerticalDimLocations.Right
                    'GLP 778 changes on lines below.
                    If GrilleSettings.SourceGlass Is GrilleSettings.SourceWindow.glass(0) Then
                        DimHorizontalLocation = GrilleBOMLogic.HorizontalDimLocations.Bottom
                    Else
                        DimHorizontalLocation = GrilleBOMLogic.HorizontalDimLocations.Top
                    End If
                ElseIf ((GrilleSettings.SourceWindow.glass(1).StartY + (GrilleSettings.SourceWindow.glass(1).Height / 2)) < GrilleSettings.SourceWindow.glass(0).StartY) Then
                    DimVerticalLocation = GrilleBOMLogic.VerticalDimLocations.Right
                    'GLP 778 changes on lines below.
                    If GrilleSettings.SourceGlass Is GrilleSettings.SourceWindow.glass(1) Then
                        DimHorizontalLocation = GrilleBOMLogic.HorizontalDimLocations.Bottom
                    Else
                        DimHorizontalLocation = GrilleBOMLogic.HorizontalDimLocations.Top
                    End If
                    'GLP 778 
                    'added for checking wether the Horizontal Dimensions are drawn on top or Bottom, 
                ElseIf ((GrilleSettings.SourceWindow.glass(0).StartX + (GrilleSettings.SourceWindow.glass(0).Width / 2)) < GrilleSettings.SourceWindow.glass(1).StartX) Then
                    DimHorizontalLocation = GrilleBOMLogic.HorizontalDimLocations.Bottom
                    If GrilleSettings.SourceGlass Is GrilleSettings.SourceWindow.glass(0) Then
                        DimVerticalLocation = GrilleBOMLogic.VerticalDimLocations.Left
                    Else
                        DimVerticalLocation = GrilleBOMLogic.VerticalDimLocations.Right
                    End If
                ElseIf ((GrilleSettings.SourceWindow.glass(1).StartX + (GrilleSettings.SourceWindow.glass(1).Width / 2)) < GrilleSettings.SourceWindow.glass(0).StartX) Then
                    DimHorizontalLocation = GrilleBOMLogic.HorizontalDimLocations.Bottom
                    If GrilleSettings.SourceGlass Is GrilleSettings.SourceWindow.glass(1) Then
                        DimVerticalLocation = GrilleBOMLogic.VerticalDimLocations.Left
                    Else
                        DimVerticalLocation = GrilleBOMLogic.VerticalDimLocations.Right
                    End If
                End If
            Case 3
            Case 4
        End Select

        ' The larger of the window's width and height drives all text sizing. For example, a 72 x
        ' 48 window gives 72, so DimSettingHeight is 72 / 36 = 2.
        Dim DimOffsetHeight As Single
        If GrilleSettings.SourceWindow.Width > GrilleSettings.SourceWindow.Height Then
            DimOffsetHeight = GrilleSettings.SourceWindow.Width
        Else : DimOffsetHeight = GrilleSettings.SourceWindow.Height
        End If

        ' LayerContainerTP receives each DrawGrilleDimensionLine result. Its primes are copied
        ' into layGrillePrimes and then its list is cleared, so the same primes are never added
        ' twice.
        Dim LayerContainerTP As LayerContainer
        Dim DimGrillePrime As Object
        Dim TempPointArray() As Point
        Dim TempD As Single
        Dim TextOffset As Single
        ' LayerCalculate is reused as a gate twice: first for whether a horizontal bar gets a
        ' point, then for whether an arc bar gets crossing points.
        Dim LayerCalculate As Boolean

        Dim TextY As Single
        Dim TextX As Single
        ' Base text height passed to every DrawGrilleDimensionLine call. It also sets the spacing
        ' of stacked dimension rows (TextY, TextX) and the radius leader lengths.
        Dim DimSettingHeight As Single = DimOffsetHeight / 36
        'GLP 778 
        'for example if Window is UL then Dimension will be drawn on the Left if the user 
        'chooses left or on the Right
        ReDim TempPointArray(0)
        Dim PointC As New Point

        'Fix GLP 778 
        If DimVerticalLocation = GrilleBOMLogic.VerticalDimLocations.Left Then
            PointC.X = DimOffsetX
        Else
            PointC.X = DimOffsetX + DimWidth
        End If

        PointC.Y = DimOffsetY
        TempPointArray(0) = PointC

        ' ctr walks the bar list. ctr2 and notchCtr scan every other bar's notches for one that
        ' points at the current bar.
        Dim ctr As Integer = 0
        Dim ctr2, notchCtr As Integer

        ' Each bar above the length threshold may contribute one point. Any branch that decides
        ' not to add a point jumps to SkipCode so the rest of the loop body is bypassed.
        For ctr = 0 To GrilleSettings.OriginalGrilleBOM.Count - 1
            If GrilleSettings.OriginalGrilleBOM(ctr).Length > DimPrecision Then
                'Checking GrilleBarTypes like Vertical,Horizontal and Radial
                Select Case GrilleSettings.OriginalGrilleBOM(ctr).BarType
                    Case GrilleBarTypes.Vertical
                        ' The array is grown before the point is known. If the notch search below
                        ' fails, the slot is removed again before jumping on, so no default point
                        ' is left behind.
                        ReDim Preserve TempPointArray(UBound(TempPointArray) + 1)
                        Dim Point1 As New Point
                        'GLP 778, These if and else condition is used for checking 
                        'where the user wants to draw the dimension of vertical bars 

                        'Fix for GLP 778
                        If DimVerticalLocation = GrilleBOMLogic.VerticalDimLocations.Left Then
                            Point1.X = DimOffsetX 'this condition is used to drawthe dimension to the left
                        Else
                            Point1.X = DimOffsetX + DimWidth 'this condition is used to draw the dimension to the right
                        End If
                        ' BarEnd mode uses the bar's own EndY. Otherwise the Y comes from the
                        ' notch that another bar cuts for this bar.
                        If DrawSettings.NotchLocation = GrilleBOMLogic.DrawingDimensionProperties.NotchLocationEnum.BarEnd Then
                            Point1.Y = CSng(GrilleSettings.OriginalGrilleBOM(ctr).EndY) 'GLP016: EndY instead of EndX 
                        Else
                            Dim notchFound As Boolean = False
                            ' The loop never exits early, so when several notches reference the
                            ' bar, the last one found sets the Y. The Y is the notching bar's
                            ' StartY plus the notch's local y.
                            For ctr2 = 0 To GrilleSettings.OriginalGrilleBOM.Count - 1
                                If ctr2 <> ctr Then
                                    For notchCtr = 0 To GrilleSettings.OriginalGrilleBOM(ctr2).Notches.Count - 1
                                        ' A notch only counts if its Length is positive and its
                                        ' GrilleBar is the same object as this bar's GrilleBar.
                                        If GrilleSettings.OriginalGrilleBOM(ctr2).Notches(notchCtr).Length > 0 AndAlso GrilleSettings.OriginalGrilleBOM(ctr2).Notches(notchCtr).GrilleBar Is GrilleSettings.OriginalGrilleBOM(ctr).GrilleBar Then
                                            Point1.Y = CSng(GrilleSettings.OriginalGrilleBOM(ctr2).StartY + GrilleSettings.OriginalGrilleBOM(ctr2).Notches(notchCtr).y) 'GLP016: StartY instead of StartX 
                                            notchFound = True
                                        End If
                                    Next
                                End If
                            Next
                            ' A vertical bar that no other bar notches gets no point in Notch
                            ' mode.
                            If Not notchFound Then
                                ReDim Preserve TempPointArray(UBound(TempPointArray) - 1)
                                Goto SkipCode
                            End If
                        End If
                        TempPointArray(UBound(TempPointArray)) = Point1
                        ' Both vertical branches jump here, so the touching-bar block after this
                        ' Select is never reached by vertical bars.
                        Goto SkipCode
                    Case GrilleBarTypes.Arc
                        Select Case GrilleSettings.SourceGlass.GlassShape
                            ' For these curved-edge shapes the point is where the arc bar meets
                            ' the vertical line at one edge: y = CenterY + sqrt(R² − (CenterX −
                            ' edgeX)²). For example, centre (0,0), R 10 and edgeX 6 give y = 8.
                            Case WindowTypes.C2, WindowTypes.C6, WindowTypes.C8, WindowTypes.C10, WindowTypes.C16, WindowTypes.C17
                                '454 use center point of the applicable bar Or radii when gclass has curved edge segment.
                                ReDim Preserve TempPointArray(UBound(TempPointArray) + 1)
                                Dim Point1 As New Point

                                'GLP 778 changes made on the line below and the 117down
                                'GLP 778 because The Y value doesnt depend on the Vertical dimension location
                                If DimVerticalLocation = GrilleBOMLogic.VerticalDimLocations.Left Then '# changes
                                    Point1.X = DimOffsetX
                                Else
                                    Point1.X = DimOffsetX + DimWidth
                                End If

                                ' Facing decides which edge the arc is intersected with: the right
                                ' edge for Left facing, the left edge otherwise. The point's X is
                                ' still placed on the chosen dimension side.
                                If GrilleSettings.SourceWindow.Facing = FacingTypes.Left Then
                                    Point1.Y = CSng(CDbl(GrilleSettings.OriginalGrilleBOM(ctr).CenterY) + System.Math.Sqrt(System.Math.Pow(CDbl(GrilleSettings.OriginalGrilleBOM(ctr).GrilleBar.Radius), 2) - System.Math.Pow(CDbl(GrilleSettings.OriginalGrilleBOM(ctr).CenterX) - (DimOffsetX + DimWidth), 2)))
                                Else
                                    Point1.Y = CSng(CDbl(GrilleSettings.OriginalGrilleBOM(ctr).CenterY) + System.Math.Sqrt(System.Math.Pow(CDbl(GrilleSettings.OriginalGrilleBOM(ctr).GrilleBar.Radius), 2) - System.Math.Pow(CDbl(GrilleSettings.OriginalGrilleBOM(ctr).CenterX) - DimOffsetX, 2)))
                                End If
                                TempPointArray(UBound(TempPointArray)) = Point1
                                Goto SkipCode
                                'GLP 778 Changes done till here
                            Case WindowTypes.C7
                            Case Else
                                Goto SkipCode
                        End Select
                    Case Else
                        Goto SkipCode
                End Select
                ' An arc bar on C7 glass that touches at both ends adds its DrawStartY, but only
                ' when that value sits more than one bar thickness above the glass's
                ' drawing-origin start Y.
                If GrilleSettings.OriginalGrilleBOM(ctr).GrilleBar.StartTouch And GrilleSettings.OriginalGrilleBOM(ctr).GrilleBar.EndTouch AndAlso _
                 (GrilleSettings.OriginalGrilleBOM(ctr).GrilleBar.DrawStartY > (GrilleSettings.SourceGlass.DOStartY + GrilleSettings.SourceWindow.Grilleapp.BarThickness)) Then
                    ReDim Preserve TempPointArray(UBound(TempPointArray) + 1)
                    Dim Point1 As New Point
                    'GLP 778 
                    'for example if Window is UL then Dimension will be drawn on the Left if the user 
                    'chooses left or on the Right
                    If DimVerticalLocation = GrilleBOMLogic.VerticalDimLocations.Left Then
                        Point1.X = DimOffsetX
                    Else
                        Point1.X = DimOffsetX + DimWidth
                    End If

                    Point1.Y = GrilleSettings.OriginalGrilleBOM(ctr).GrilleBar.DrawStartY
                    TempPointArray(UBound(TempPointArray)) = Point1
                End If
            End If
' Jump target for every skipped or finished bar; execution continues with the next bar.
SkipCode:
        Next
        ' Closing corner at the far Y edge. Together with the seed point, it makes the outer
        ' running dimension span the full reference height.
        ReDim Preserve TempPointArray(UBound(TempPointArray) + 1)
        Dim Point2 As New Point
        'GLP 778 checks wether user chose the Left or Right location for dimension of Vertical bars
        If DimVerticalLocation = GrilleBOMLogic.VerticalDimLocations.Left Then
            Point2.X = DimOffsetX
        Else
            Point2.X = DimOffsetX + DimWidth
        End If
        Point2.Y = DimOffsetY + DimHeight
        TempPointArray(UBound(TempPointArray)) = Point2

        'Vertical Line Dimensioinng
        TempPointArray = SortPoints(TempPointArray, GrilleBOMLogic.DimOrient.Vertical)
        'Sort points with the Y values
        TextY = 2 * DimSettingHeight
        TextX = 1.75 * DimSettingHeight

        TempD = TextY

        'GLP 750 to And the overalocking logic
        Dim MinLine, ThisLine As Single
        Dim OverlapTexts As Boolean
        MinLine = 0
        For ctr = 2 To UBound(TempPointArray)
            ThisLine = Sqrt(((TempPointArray(ctr - 1).X - TempPointArray(ctr).X) ^ 2) + ((TempPointArray(ctr - 1).Y - TempPointArray(ctr).Y) ^ 2))
            If MinLine = 0 Or MinLine > ThisLine Then MinLine = ThisLine
        Next
        OverlapTexts = False
        ' Staggering of continuous-string text is only considered when that style is drawn. It
        ' turns on when the shortest gap is under 20% of the larger window side. For example, a
        ' gap of 10 in a 60 x 40 window gives 0.167, so OverlapTexts is set.
        If DrawSettings.GrilleDimensionType = GrilleBOMLogic.DrawingDimensionProperties.GrilleDimensionTypes.ContinuousString Or DrawSettings.GrilleDimensionType = GrilleBOMLogic.DrawingDimensionProperties.GrilleDimensionTypes.Both Then
            If GrilleSettings.SourceWindow.Width > GrilleSettings.SourceWindow.Height Then
                If MinLine / GrilleSettings.SourceWindow.Width < 0.2 Then OverlapTexts = True
            Else
                If MinLine / GrilleSettings.SourceWindow.Height < 0.2 Then OverlapTexts = True
            End If
        End If

        'changing from "1 To" and notice Point... UBound(TempPointArray)
        For ctr = 1 To UBound(TempPointArray)
            'GLP 750
            If (ctr = 2) And OverlapTexts Then
                ' With staggering on, individual rows start one extra step further out, so they
                ' clear the second row used by staggered continuous text.
                TextY += TextX
            End If

            'End GLP 750

            If DrawSettings.GrilleDimensionType = GrilleBOMLogic.DrawingDimensionProperties.GrilleDimensionTypes.IndividualLine Or DrawSettings.GrilleDimensionType = GrilleBOMLogic.DrawingDimensionProperties.GrilleDimensionTypes.Both Then
                'GLP 778 changes start here
                'Condition for drawing the dimensions for vertical bars on the left or right

                'FIX FOR GLP 778, 
                If DimVerticalLocation = GrilleBOMLogic.VerticalDimLocations.Left Then
                    ' The offset reduces to −TextY on the left and +TextY on the right, because
                    ' index 0's X equals the chosen edge. Its sign therefore follows the dimension
                    ' side.
                    TextOffset = TempPointArray(0).X - DimOffsetX - TextY
                Else
                    TextOffset = DimOffsetX + DimWidth - TempPointArray(0).X + TextY
                End If


                '4-25
                LayerContainerTP = DrawGrilleDimensionLine(CSng(TempPointArray(0).X), CSng(TempPointArray(0).Y), CSng(TempPointArray(ctr).X), CSng(TempPointArray(ctr).Y), TextOffset, GrilleBOMLogic.DimOrient.Vertical, DimSettingHeight, False, "", True)
                ' A Nothing result is skipped. Otherwise the primes are moved into the method's
                ' layer and the temporary list is emptied.
                If Not LayerContainerTP Is Nothing Then
                    For Each DimGrillePrime In LayerContainerTP.oPrimes
                        layGrillePrimes.AddPrime(DimGrillePrime)
                    Next
                    LayerContainerTP.oPrimes.Clear()
                End If

                'changes on the line below
                TextY += TextX
            End If
            ' Continuous style draws the gap between each point and its predecessor. ctr = 1 is
            ' skipped in this branch.
            If (DrawSettings.GrilleDimensionType = GrilleBOMLogic.DrawingDimensionProperties.GrilleDimensionTypes.ContinuousString Or DrawSettings.GrilleDimensionType = GrilleBOMLogic.DrawingDimensionProperties.GrilleDimensionTypes.Both) AndAlso (ctr <> 1) Then
                'changes here from TempPointArray(0) to TempPointArray(ctr - 1)
                'Condition for drawing the dimensions for Vertical bars
                If DimVerticalLocation = GrilleBOMLogic.VerticalDimLocations.Left Then
                    ' The string sits at the fixed TempD offset. With staggering, even indexes
                    ' step one TextX further out. For example, ctr 2 and 4 move while ctr 3 stays,
                    ' since CInt(1.5) rounds to 2, not 1.5.
                    TextOffset = TempPointArray(ctr - 1).X - DimOffsetX - TempD
                    If OverlapTexts And ((ctr / 2) = CInt(ctr / 2)) Then TextOffset -= TextX
                Else
                    TextOffset = DimOffsetX + DimWidth - TempPointArray(ctr - 1).X + TempD
                    If OverlapTexts And ((ctr / 2) = CInt(ctr / 2)) Then TextOffset += TextX
                End If
                '4-25
                LayerContainerTP = DrawGrilleDimensionLine(TempPointArray(ctr - 1).X, TempPointArray(ctr - 1).Y, TempPointArray(ctr).X, _
                TempPointArray(ctr).Y, TextOffset, GrilleBOMLogic.DimOrient.Vertical, DimSettingHeight, False, "", True)
                If Not LayerContainerTP Is Nothing Then
                    For Each DimGrillePrime In LayerContainerTP.oPrimes
                        layGrillePrimes.AddPrime(DimGrillePrime)
                    Next
                    LayerContainerTP.oPrimes.Clear()
                End If
            End If
        Next
        ' Horizontal pass. The array is reset to one element and reused with the same seed,
        ' append, close and sort pattern along the top or bottom edge.
        ReDim TempPointArray(0) '3-21
        'Code fix for adding Horizontal dimensions 
        'GLP 778
        'for example if Window is UL then Dimension will be drawn on the Top if the user 
        'chooses Top or on the Bottom
        Dim PointHI As New Point
        ' Start corner at the near X edge, on the top or bottom line chosen earlier.
        PointHI.X = DimOffsetX
        If DimHorizontalLocation = GrilleBOMLogic.HorizontalDimLocations.Top Then
            PointHI.Y = DimOffsetY + DimHeight
        Else
            PointHI.Y = DimOffsetY
        End If

        TempPointArray(0) = PointHI
        ' Horizontal bars add a point and jump to SkipCode2. Arc bars fall through to the crossing
        ' logic below. All other types are skipped.
        For ctr = 0 To GrilleSettings.OriginalGrilleBOM.Count - 1
            If GrilleSettings.OriginalGrilleBOM(ctr).Length > DimPrecision Then

                Select Case GrilleSettings.OriginalGrilleBOM(ctr).BarType
                    Case GrilleBarTypes.Horizontal
                        ' A horizontal bar whose start does not touch is dropped for pattern GPI
                        ' 10, 11 or 14. It is also dropped for GPI 2 when the window has either
                        ' frame radius dimension. Continue For leaves the loop body without adding
                        ' a point.
                        LayerCalculate = True
                        If Not GrilleSettings.OriginalGrilleBOM(ctr).GrilleBar.StartTouch Then
                            Select Case GrilleSettings.SourceWindow.Grillepattern.GPI
                                Case 10, 11, 14
                                    'Gothic, Prairie, European
                                    LayerCalculate = False
                                Case 2
                                    'SDL
                                    If (GrilleSettings.SourceWindow.Dimensions("Frame Radius") IsNot Nothing) Or (GrilleSettings.SourceWindow.Dimensions("Frame Minor Radius") IsNot Nothing) Then
                                        LayerCalculate = False
                                    End If
                                Case Else
                            End Select
                        End If
                        If Not LayerCalculate Then Continue For
                        'changes starts here
                        ReDim Preserve TempPointArray(UBound(TempPointArray) + 1)
                        Dim Point6 As New Point
                        ' Same notch rule as the vertical pass, but on X: BarEnd uses StartX,
                        ' otherwise the notching bar's StartX plus the notch's local x, with the
                        ' last match winning.
                        If DrawSettings.NotchLocation = GrilleBOMLogic.DrawingDimensionProperties.NotchLocationEnum.BarEnd Then
                            Point6.X = CSng(GrilleSettings.OriginalGrilleBOM(ctr).StartX)
                        Else
                            Dim notchFound As Boolean = False
                            For ctr2 = 0 To GrilleSettings.OriginalGrilleBOM.Count - 1
                                If ctr2 <> ctr Then
                                    For notchCtr = 0 To GrilleSettings.OriginalGrilleBOM(ctr2).Notches.Count - 1
                                        If GrilleSettings.OriginalGrilleBOM(ctr2).Notches(notchCtr).Length > 0 AndAlso GrilleSettings.OriginalGrilleBOM(ctr2).Notches(notchCtr).GrilleBar Is GrilleSettings.OriginalGrilleBOM(ctr).GrilleBar Then
                                            Point6.X = CSng(GrilleSettings.OriginalGrilleBOM(ctr2).StartX + GrilleSettings.OriginalGrilleBOM(ctr2).Notches(notchCtr).x)
                                            notchFound = True
                                        End If
                                    Next
                                End If
                            Next
                            ' No notch found: the reserved slot is removed, so the bar contributes
                            ' nothing.
                            If Not notchFound Then
                                ReDim Preserve TempPointArray(UBound(TempPointArray) - 1)
                                Goto SkipCode2
                            End If
                        End If
                        'GLP 778 
                        'If condition is for setting for the horizontal setting Y value, 
                        'for example if Window is UL then Dimension will be drawn on the Top if the user 
                        'chooses Top or on the Bottom
                        If DimHorizontalLocation = GrilleBOMLogic.HorizontalDimLocations.Top Then
                            'for vertical bars right, Top and Bottom
                            Point6.Y = DimOffsetY + DimHeight 'GLP 4-21
                        Else
                            Point6.Y = DimOffsetY
                        End If

                        TempPointArray(UBound(TempPointArray)) = Point6
                        ' Horizontal bars never reach the arc logic after this Select.
                        Goto SkipCode2
                        'Changes ends here 
                    Case GrilleBarTypes.Arc
                    Case Else
                        Goto SkipCode2
                End Select

                ' Arc gate. On curved-edge shapes it passes when the end facing the curve touches.
                ' On A20/A25 it always passes. Otherwise both ends must touch and both draw Y
                ' values must sit within 1/16 of the glass's drawing-origin start Y, or for the
                ' Gothic pattern either end may.
                LayerCalculate = False
                Select Case GrilleSettings.SourceGlass.GlassShape
                    Case WindowTypes.C2, WindowTypes.C6, WindowTypes.C8, WindowTypes.C10, WindowTypes.C16, WindowTypes.C17
                        If GrilleSettings.SourceWindow.Facing = FacingTypes.Left And GrilleSettings.OriginalGrilleBOM(ctr).GrilleBar.EndTouch Then
                            LayerCalculate = True
                        ElseIf GrilleSettings.SourceWindow.Facing = FacingTypes.Right And GrilleSettings.OriginalGrilleBOM(ctr).GrilleBar.StartTouch Then
                            LayerCalculate = True
                        End If
                    Case WindowTypes.A20, WindowTypes.A25
                        LayerCalculate = True
                    Case Else
                        If GrilleSettings.OriginalGrilleBOM(ctr).GrilleBar.StartTouch And GrilleSettings.OriginalGrilleBOM(ctr).GrilleBar.EndTouch Then
                            If (Math.Abs(GrilleSettings.OriginalGrilleBOM(ctr).GrilleBar.DrawStartY - GrilleSettings.SourceGlass.DOStartY) < DimPrecision) And _
                               (Math.Abs(GrilleSettings.OriginalGrilleBOM(ctr).GrilleBar.DrawEndY - GrilleSettings.SourceGlass.DOStartY) < DimPrecision) Then
                                LayerCalculate = True
                            ElseIf GrilleSettings.SourceWindow.Grillepattern.DisplayName = "Gothic" AndAlso ((Math.Abs(GrilleSettings.OriginalGrilleBOM(ctr).GrilleBar.DrawStartY - GrilleSettings.SourceGlass.DOStartY) < DimPrecision) Or _
                               (Math.Abs(GrilleSettings.OriginalGrilleBOM(ctr).GrilleBar.DrawEndY - GrilleSettings.SourceGlass.DOStartY) < DimPrecision)) Then
                                LayerCalculate = True
                            End If
                        End If
                End Select

                If LayerCalculate Then
                    ' Any exception while computing crossing points is swallowed, so one arc bar
                    ' cannot stop the remaining bars or the drawing.
                    Try
                        Select Case GrilleSettings.SourceGlass.GlassShape
                            ' One crossing with the horizontal line y = DimOffsetY: x = CenterX ∓
                            ' sqrt(R² − (DimOffsetY − CenterY)²). Left facing takes the lower-X
                            ' root. For example, centre (10,0), R 5 and DimOffsetY 3 give 6 or 14.
                            ' Only the point's Y moves to the chosen top or bottom line.
                            Case WindowTypes.C2, WindowTypes.C6, WindowTypes.C8, WindowTypes.C10, WindowTypes.C16, WindowTypes.C17
                                ReDim Preserve TempPointArray(UBound(TempPointArray) + 1)
                                Dim PointI2 As New Point
                                'GLP 778, bottom or Top dimensions
                                If DimHorizontalLocation = GrilleBOMLogic.HorizontalDimLocations.Top Then
                                    PointI2.Y = DimOffsetY + DimHeight
                                Else
                                    PointI2.Y = DimOffsetY
                                End If

                                If GrilleSettings.SourceWindow.Facing = FacingTypes.Left Then
                                    PointI2.X = CSng(CDbl(GrilleSettings.OriginalGrilleBOM(ctr).CenterX) - System.Math.Sqrt(System.Math.Pow(CDbl(GrilleSettings.OriginalGrilleBOM(ctr).GrilleBar.Radius), 2) - System.Math.Pow(DimOffsetY - CDbl(GrilleSettings.OriginalGrilleBOM(ctr).CenterY), 2)))
                                Else
                                    PointI2.X = CSng(CDbl(GrilleSettings.OriginalGrilleBOM(ctr).CenterX) + System.Math.Sqrt(System.Math.Pow(CDbl(GrilleSettings.OriginalGrilleBOM(ctr).GrilleBar.Radius), 2) - System.Math.Pow(DimOffsetY - CDbl(GrilleSettings.OriginalGrilleBOM(ctr).CenterY), 2)))
                                End If

                                TempPointArray(UBound(TempPointArray)) = PointI2

                                Goto SkipCode2
                            ' A20/A25 pass the gate but add no crossing point here.
                            Case WindowTypes.A20, WindowTypes.A25
                                Goto SkipCode2
                            Case Else
                                ' Both crossings with y = DimOffsetY are tried. Bars with six or
                                ' more segments use their drawn start and end X instead of the
                                ' circle formula.
                                Dim PointH As New Point
                                PointH.X = CSng(CDbl(GrilleSettings.OriginalGrilleBOM(ctr).CenterX) - System.Math.Sqrt(System.Math.Pow(CDbl(GrilleSettings.OriginalGrilleBOM(ctr).GrilleBar.Radius), 2) - System.Math.Pow(DimOffsetY - CDbl(GrilleSettings.OriginalGrilleBOM(ctr).CenterY), 2)))
                                If GrilleSettings.OriginalGrilleBOM(ctr).GrilleBar.GrilleBarSegments.Count >= 6 Then
                                    PointH.X = GrilleSettings.OriginalGrilleBOM(ctr).GrilleBar.DrawStartX
                                End If
                                If DimHorizontalLocation = GrilleBOMLogic.HorizontalDimLocations.Top Then
                                    PointH.Y = DimOffsetY + DimHeight
                                Else
                                    PointH.Y = DimOffsetY
                                End If

                                ' Each crossing is kept only when strictly inside the opening's X
                                ' range (StartX to StartX + Width), not the drawing-origin range.
                                ' For example, with StartX 0 and Width 20, both 6 and 14 are kept.
                                If PointH.X > GrilleSettings.SourceGlass.StartX And PointH.X < (GrilleSettings.SourceGlass.StartX + GrilleSettings.SourceGlass.Width) Then
                                    'only add point if it's across the glass
                                    ReDim Preserve TempPointArray(UBound(TempPointArray) + 1)
                                    TempPointArray(UBound(TempPointArray)) = PointH
                                End If

                                Dim PointH2 As New Point
                                PointH2.X = CSng(CDbl(GrilleSettings.OriginalGrilleBOM(ctr).CenterX) + System.Math.Sqrt(System.Math.Pow(CDbl(GrilleSettings.OriginalGrilleBOM(ctr).GrilleBar.Radius), 2) - System.Math.Pow(DimOffsetY - CDbl(GrilleSettings.OriginalGrilleBOM(ctr).CenterY), 2)))
                                'FIX
                                If GrilleSettings.OriginalGrilleBOM(ctr).GrilleBar.GrilleBarSegments.Count >= 6 Then
                                    PointH2.X = GrilleSettings.OriginalGrilleBOM(ctr).GrilleBar.DrawEndX
                                End If
                                If DimHorizontalLocation = GrilleBOMLogic.HorizontalDimLocations.Top Then
                                    PointH2.Y = DimOffsetY + DimHeight
                                Else
                                    PointH2.Y = DimOffsetY
                                End If

                                If PointH2.X > GrilleSettings.SourceGlass.StartX And PointH2.X < (GrilleSettings.SourceGlass.StartX + GrilleSettings.SourceGlass.Width) Then
                                    'only add point if it's across the glass
                                    ReDim Preserve TempPointArray(UBound(TempPointArray) + 1)
                                    TempPointArray(UBound(TempPointArray)) = PointH2
                                End If
                        End Select
                    Catch ex As Exception
                    End Try
                End If
' Jump target for skipped or finished bars in the horizontal pass.
SkipCode2:
            End If
        Next

        ' Closing corner at the far X edge, so the outer running dimension spans the full
        ' reference width.
        ReDim Preserve TempPointArray(UBound(TempPointArray) + 1)
        Dim Point5 As New Point
        Point5.X = DimOffsetX + DimWidth

        'GLP 778, Bottom or Top Dimensions
        If DimHorizontalLocation = GrilleBOMLogic.HorizontalDimLocations.Top Then
            Point5.Y = DimOffsetY + DimHeight
        Else
            Point5.Y = DimOffsetY
        End If

        TempPointArray(UBound(TempPointArray)) = Point5

        ' SortPoints returns the array reordered for horizontal dimensioning before the row
        ' offsets are worked out.
        TempPointArray = SortPoints(TempPointArray, GrilleBOMLogic.DimOrient.Horizontal)
        'Sort points with the X values 

        TextY = 2 * DimSettingHeight

        TempD = TextY

        'GLP 750
        MinLine = 0
        ' Same shortest-gap measure as the vertical pass, now between consecutive horizontal
        ' points.
        For ctr = 2 To UBound(TempPointArray)
            ThisLine = Sqrt(((TempPointArray(ctr - 1).X - TempPointArray(ctr).X) ^ 2) + ((TempPointArray(ctr - 1).Y - TempPointArray(ctr).Y) ^ 2))
            If MinLine = 0 Or MinLine > ThisLine Then MinLine = ThisLine
        Next
        ' Staggering for horizontal text uses the same style check and the same 20%-of-larger-side
        ' threshold as the vertical pass.
        OverlapTexts = False
        If DrawSettings.GrilleDimensionType = GrilleBOMLogic.DrawingDimensionProperties.GrilleDimensionTypes.ContinuousString Or DrawSettings.GrilleDimensionType = GrilleBOMLogic.DrawingDimensionProperties.GrilleDimensionTypes.Both Then
            If GrilleSettings.SourceWindow.Width > GrilleSettings.SourceWindow.Height Then
                If MinLine / GrilleSettings.SourceWindow.Width < 0.2 Then OverlapTexts = True
            Else
                If MinLine / GrilleSettings.SourceWindow.Height < 0.2 Then OverlapTexts = True
            End If
        End If
        'changes from "1 to" and notice the UBound(TempPointArray)
        For ctr = 1 To UBound(TempPointArray)
            'GLP 750
            If (ctr = 2) And OverlapTexts Then
                TextY += TextX
            End If
            'End GLP 750

            'FIX
            If DrawSettings.GrilleDimensionType = GrilleBOMLogic.DrawingDimensionProperties.GrilleDimensionTypes.IndividualLine Or DrawSettings.GrilleDimensionType = GrilleBOMLogic.DrawingDimensionProperties.GrilleDimensionTypes.Both Then
                'GLP 778
                'This one is for the dimension of a Horizontal Bar for Top or Bottom locations

                If DimHorizontalLocation = GrilleBOMLogic.HorizontalDimLocations.Bottom Then
                    ' The offset reduces to +TextY for the bottom line and −TextY for the top
                    ' line, because index 0's Y equals the chosen edge. The sign pattern is the
                    ' reverse of the vertical pass's left and right.
                    TextOffset = TempPointArray(0).Y - DimOffsetY + TextY
                Else
                    TextOffset = DimOffsetY + DimHeight - TempPointArray(0).Y - TextY
                End If

                '4-25
                LayerContainerTP = DrawGrilleDimensionLine(TempPointArray(0).X, TempPointArray(0).Y, TempPointArray(ctr).X, _
                TempPointArray(ctr).Y, TextOffset, GrilleBOMLogic.DimOrient.Horizontal, DimSettingHeight, False, "", True)
                If Not LayerContainerTP Is Nothing Then
                    For Each DimGrillePrime In LayerContainerTP.oPrimes
                        layGrillePrimes.AddPrime(DimGrillePrime)
                    Next
                    LayerContainerTP.oPrimes.Clear()
                End If

                TextY += TextX
            End If
            ' Continuous horizontal string between neighbours, with even indexes shifted one TextX
            ' further out when staggering is on.
            If (DrawSettings.GrilleDimensionType = GrilleBOMLogic.DrawingDimensionProperties.GrilleDimensionTypes.ContinuousString Or DrawSettings.GrilleDimensionType = GrilleBOMLogic.DrawingDimensionProperties.GrilleDimensionTypes.Both) AndAlso (ctr <> 1) Then

                'GLP 778
                If DimHorizontalLocation = GrilleBOMLogic.HorizontalDimLocations.Bottom Then
                    TextOffset = TempPointArray(0).Y - DimOffsetY + TempD
                    If OverlapTexts And ((ctr / 2) = CInt(ctr / 2)) Then TextOffset += TextX
                Else
                    TextOffset = DimOffsetY + DimHeight - TempPointArray(0).Y - TempD
                    If OverlapTexts And ((ctr / 2) = CInt(ctr / 2)) Then TextOffset -= TextX
                End If

                '4-25
                LayerContainerTP = DrawGrilleDimensionLine(TempPointArray(ctr - 1).X, TempPointArray(ctr - 1).Y, TempPointArray(ctr).X, _
                TempPointArray(ctr).Y, TextOffset, GrilleBOMLogic.DimOrient.Horizontal, DimSettingHeight, False, "", True)
                If Not LayerContainerTP Is Nothing Then
                    For Each DimGrillePrime In LayerContainerTP.oPrimes
                        layGrillePrimes.AddPrime(DimGrillePrime)
                    Next
                    LayerContainerTP.oPrimes.Clear()
                End If

            End If
        Next
        ' Length pass: each bar with a positive Quantity and a length above 1/16 may get its own
        ' dimension, offset by TextX. The fresh container is replaced by DrawGrilleDimensionLine's
        ' result. For Arc and HorizontalRadial bars it stays empty, so nothing is merged.
        For ctr = 0 To GrilleSettings.OriginalGrilleBOM.Count - 1
            LayerContainerTP = Nothing
            'Checks GrilleBar Type 
            If GrilleSettings.OriginalGrilleBOM(ctr).Quantity > 0 And GrilleSettings.OriginalGrilleBOM(ctr).Length > DimPrecision Then
                LayerContainerTP = New LayerContainer("Grille Dimensions")

                ' A bar touching at both ends is dimensioned only if either end cut angle exceeds
                ' π/180 (one degree in radians). A bar that does not touch at both ends is always
                ' dimensioned.
                Dim calculatedimension As Boolean = False
                If GrilleSettings.OriginalGrilleBOM(ctr).GrilleBar.StartTouch And GrilleSettings.OriginalGrilleBOM(ctr).GrilleBar.EndTouch Then
                    If (Math.Abs(GrilleSettings.OriginalGrilleBOM(ctr).BarCutAngle(0)) > (Math.PI / 180)) Or (Math.Abs(GrilleSettings.OriginalGrilleBOM(ctr).BarCutAngle(1)) > (Math.PI / 180)) Then calculatedimension = True
                Else : calculatedimension = True
                End If

                Select Case GrilleSettings.OriginalGrilleBOM(ctr).BarType
                    Case GrilleBarTypes.Vertical
                        If calculatedimension Then
                            ' Vertical bars are drawn with Horizontal orientation. The endpoint
                            ' with the smaller X is passed first.
                            If GrilleSettings.OriginalGrilleBOM(ctr).StartX < GrilleSettings.OriginalGrilleBOM(ctr).EndX Then
                                LayerContainerTP = DrawGrilleDimensionLine(CSng(GrilleSettings.OriginalGrilleBOM(ctr).StartX), CSng(GrilleSettings.OriginalGrilleBOM(ctr).StartY), CSng(GrilleSettings.OriginalGrilleBOM(ctr).EndX), CSng(GrilleSettings.OriginalGrilleBOM(ctr).EndY), TextX, GrilleBOMLogic.DimOrient.Horizontal, DimSettingHeight, False, "", True)
                            Else
                                'GLP016 for properly dimensioning other direction
                                'GLP 771 for properly dimensioning horizontal bars
                                LayerContainerTP = DrawGrilleDimensionLine(CSng(GrilleSettings.OriginalGrilleBOM(ctr).EndX), CSng(GrilleSettings.OriginalGrilleBOM(ctr).EndY), CSng(GrilleSettings.OriginalGrilleBOM(ctr).StartX), CSng(GrilleSettings.OriginalGrilleBOM(ctr).StartY), TextX, GrilleBOMLogic.DimOrient.Horizontal, DimSettingHeight, False, "", True)
                            End If
                        End If
                        '===========================================================================
                    Case GrilleBarTypes.Horizontal
                        If calculatedimension Then
                            ' Horizontal bars are drawn with Vertical orientation, and the
                            ' endpoints are passed in stored order.
                            LayerContainerTP = DrawGrilleDimensionLine(CSng(GrilleSettings.OriginalGrilleBOM(ctr).StartX), CSng(GrilleSettings.OriginalGrilleBOM(ctr).StartY), CSng(GrilleSettings.OriginalGrilleBOM(ctr).EndX), CSng(GrilleSettings.OriginalGrilleBOM(ctr).EndY), TextX, GrilleBOMLogic.DimOrient.Vertical, DimSettingHeight, False, "", True)
                            ' On A14 windows whose glass answers Yes to Lower Rectangle Pattern, a
                            ' horizontal bar touching only at its start has the dimension just
                            ' drawn discarded by clearing its primes.
                            Select Case GrilleSettings.SourceWindow.WindowType
                                Case WindowTypes.A14
                                    'GLP701 check for lower rectangle pattern set to Yes instead of simply if lower rectangle glass otherwise dimensioned normally
                                    If Not GrilleSettings.SourceGlass.Questions("Lower Rectangle Pattern") Is Nothing AndAlso GrilleSettings.SourceGlass.Questions("Lower Rectangle Pattern").CurrentStringValue = "Yes" Then
                                        'GLP308
                                        If GrilleSettings.OriginalGrilleBOM(ctr).GrilleBar.StartTouch And Not GrilleSettings.OriginalGrilleBOM(ctr).GrilleBar.EndTouch Then
                                            LayerContainerTP.oPrimes.Clear()
                                        End If
                                    End If
                            End Select
                        End If
                    Case GrilleBarTypes.Arc '# changes
                        'GLP 705 & 724
                    Case GrilleBarTypes.HorizontalRadial
                        'GLP 705 & 724
                    Case Else
                        ' Every other bar type gets an angled length dimension only when spoke
                        ' lengths are requested. The endpoint with the smaller X is passed first.
                        If DrawSettings.DrawSpokeLengths Then
                            If GrilleSettings.OriginalGrilleBOM(ctr).StartX < GrilleSettings.OriginalGrilleBOM(ctr).EndX Then
                                LayerContainerTP = DrawGrilleDimensionLine(CSng(GrilleSettings.OriginalGrilleBOM(ctr).StartX), CSng(GrilleSettings.OriginalGrilleBOM(ctr).StartY), CSng(GrilleSettings.OriginalGrilleBOM(ctr).EndX), CSng(GrilleSettings.OriginalGrilleBOM(ctr).EndY), TextX, GrilleBOMLogic.DimOrient.Angle, DimSettingHeight, False, "", True)
                            Else
                                LayerContainerTP = DrawGrilleDimensionLine(CSng(GrilleSettings.OriginalGrilleBOM(ctr).EndX), CSng(GrilleSettings.OriginalGrilleBOM(ctr).EndY), CSng(GrilleSettings.OriginalGrilleBOM(ctr).StartX), CSng(GrilleSettings.OriginalGrilleBOM(ctr).StartY), TextX, GrilleBOMLogic.DimOrient.Angle, DimSettingHeight, False, "", True)
                            End If
                        End If
                End Select

                If Not LayerContainerTP Is Nothing Then
                    For Each DimGrillePrime In LayerContainerTP.oPrimes
                        layGrillePrimes.AddPrime(DimGrillePrime)
                    Next
                    LayerContainerTP.oPrimes.Clear()
                End If
            End If
        Next
        ' Radius pass. ArcSegment and the two far-away points are shared across iterations and
        ' overwritten for each arc bar.
        Dim ArcSegment As RadiusSegment = Nothing
        Dim angSpokeFacing As Single
        Dim xFarAway, yFarAway As Single
        For ctr = 0 To GrilleSettings.OriginalGrilleBOM.Count - 1
            If GrilleSettings.OriginalGrilleBOM(ctr).BarType = GrilleBarTypes.Arc Then
                ' A bar is treated as one circle only if every arc segment's centre lies within
                ' 1/32 of the bar's CenterX/CenterY on both axes. The first mismatch ends the
                ' scan.
                Dim NotSingleArc As Boolean = False
                For Each oSeg As ISegment In GrilleSettings.OriginalGrilleBOM(ctr).GrilleBar.GrilleBarSegments
                    If oSeg.SegmentType = SegmentTypes.Arc Then
                        ArcSegment = CType(oSeg, RadiusSegment)
                        If Not ((Math.Abs(ArcSegment.CenterX - GrilleSettings.OriginalGrilleBOM(ctr).CenterX) < 0.03125) And (Math.Abs(ArcSegment.CenterY - GrilleSettings.OriginalGrilleBOM(ctr).CenterY) < 0.03125)) Then
                            ' Multiple Circles
                            NotSingleArc = True
                            Exit For
                        End If
                    End If
                Next
                If Not NotSingleArc Then
                    angSpokeFacing = 0
                    ' The callout angle comes from the first arc segment whose radius reaches the
                    ' bar's OSRadius, less 0.0001. The expression evaluates as StartAngle +
                    ' EndAngle / 3.
                    For Each oSeg As ISegment In GrilleSettings.OriginalGrilleBOM(ctr).GrilleBar.GrilleBarSegments
                        If oSeg.SegmentType = SegmentTypes.Arc Then
                            ArcSegment = CType(oSeg, RadiusSegment)
                            If ArcSegment.Radius >= GrilleSettings.OriginalGrilleBOM(ctr).OSRadius - 0.0001 Then
                                '=============
                                angSpokeFacing = ArcSegment.StartAngle + ArcSegment.EndAngle * 1 / 3
                                Exit For
                            End If
                        End If
                    Next
                    ' Zero or negative angles, including the case where no segment matched,
                    ' produce no callout.
                    If angSpokeFacing > 0 And ArcSegment IsNot Nothing Then
                        '=============
                        xFarAway = ArcSegment.CenterX + (ArcSegment.Radius + 4 * DimSettingHeight) * Math.Cos(angSpokeFacing)
                        yFarAway = ArcSegment.CenterY + (ArcSegment.Radius + 4 * DimSettingHeight) * Math.Sin(angSpokeFacing)
                        Dim xFarAway2 As Single = ArcSegment.CenterX + (ArcSegment.Radius + 1.5 * DimSettingHeight) * Math.Cos(angSpokeFacing)
                        Dim yFarAway2 As Single = ArcSegment.CenterY + (ArcSegment.Radius + 1.5 * DimSettingHeight) * Math.Sin(angSpokeFacing)
                        ' The text is "R" followed by the segment radius rounded to three
                        ' decimals, drawn with zero offset.
                        LayerContainerTP = DrawGrilleDimensionLine(xFarAway, yFarAway, xFarAway2, yFarAway2, 0, GrilleBOMLogic.DimOrient.Angle, DimSettingHeight, False, "R" & CStr(Math.Round(CDbl(ArcSegment.Radius), 3)), False)
                        If Not LayerContainerTP Is Nothing Then
                            For Each DimGrillePrime In LayerContainerTP.oPrimes
                                layGrillePrimes.AddPrime(DimGrillePrime)
                            Next
                            LayerContainerTP.oPrimes.Clear()
                        End If
                    End If
                End If
            End If
        Next

        ' An empty layer is never added to the window, so a glass with nothing to dimension leaves
        ' oLayers unchanged.
        If layGrillePrimes.oPrimes.Count > 0 Then GrilleSettings.SourceWindow.oPC.oLayers.Add(layGrillePrimes)
    End Sub

#End Region

End Class
