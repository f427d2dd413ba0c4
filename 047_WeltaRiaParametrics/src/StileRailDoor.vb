' Builds a layered 2D elevation of a stile-and-rail door slab from named parameters read through
' m_AL, and appends one LayerContainer per part to the caller's list. DrawMeLayers draws the outer
' stiles and rails, with an optional arched top rail. It then lays out rows of panel openings and
' the stiles and rails between them, each as a closed loop of CompSegment edges. CalcCompLengths
' takes per-joint offsets from GetSettings, finds each offset corner with GetConnectionLoc, Fillet
' and the line and arc intersection helpers, and writes corners, angles and lengths back into the
' same array. Panel frames, stiles and bead surrounds are drawn from those corners, the bead bands
' by DrawSurround. GetAngle measures angles counter-clockwise from the positive x axis in 0 to 2π,
' and an arc's EndAngle field holds its sweep, not its end direction.
Imports System.Math
Imports ZALDETIA.Debug
Imports ZALDETIA.WindowClassLibrary
Imports System.Xml.Serialization
Imports WeltaRia.BasicComponents
Imports WeltaRia.BasicComponents.Connectors
Imports WeltaRia.Detailing
Imports WeltaRia.PanelsAndTrim

''' <summary>
''' Holds no fields of its own. Every size, count and choice comes from m_AL entries looked up by
''' their display text, read as a number through .f or as text through .sb. An absent entry yields
''' Nothing, and the code tests for that only where a value is optional.
''' </summary>
Public Class StileRailDoor
    Inherits Parametric

    ''' <summary>
    ''' Appends layers to oALLayers in a fixed order: left stile, right stile, bottom rail, top
    ''' rail, each intermediate rail, each intermediate stile, one panel frame per opening, then one
    ''' bead panel per opening. The returned newColl gets no items here, so callers receive the
    ''' drawing only through the oALLayers list they pass in.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As ArrayList) As ArrayList
        '----------------------------------------------------------------------------
        Dim newColl As New ArrayList
        'Placement Variables
        Dim StartX As Single = m_AL("StartX").f 'Lower Left Floor Point X
        Dim StartY As Single = m_AL("StartY").f 'Lower Left Floor Point Y
        'Overall Dimensions Variables
        Dim SlabWidth As Single = m_AL("Slab Width").f
        ' The slab spans StartX to StartX + SlabWidth and StartY to StartY + SlabHeight, with
        ' higher y meaning higher on the door. Every part below is placed by subtracting stile
        ' widths and rail heights from these edges.
        Dim SlabHeight As Single = m_AL("Slab Height").f
        '
        Dim oFill As DorroTo.RenderControl.Primes.PrimeFill = 3    'Solid
        Dim oColor As System.Drawing.Color = System.Drawing.Color.Black
        ' Gets a fresh container for each part, and only after the previous container has been
        ' added to oALLayers, so every part lands in its own layer.
        Dim Layer As DorroTo.RenderControl.Primes.LayerContainer
        'Left Stile Variables 
        Dim LeftStileWidth As Single = m_AL("Left Stile Width").f
        'Right Stile Variables 
        Dim RightStileWidth As Single = m_AL("Right Stile Width").f
        'Bottom Rail Variables 
        Dim BottomRailHeight As Single = m_AL("Bottom Rail Height").f
        'Top Rail Variables 
        Dim TopRailHeight As Single = m_AL("Top Rail Height").f
        ' Stays Nothing when the entry is absent. The Select Case on it then falls to Case Else
        ' and draws the top rail as a plain rectangle, and the arch tests on TopRailShape in the
        ' opening loop are false.
        Dim TopRailShape As String
        ' Keeps its zero default unless the entry reads exactly Left or Right. The arch code tests
        ' only for FacingTypes.Left, so any other value takes the mirrored Else branches.
        Dim TopRailFacing As FacingTypes
        If m_AL("Top Rail Shape") IsNot Nothing Then
            TopRailShape = m_AL("Top Rail Shape").sb
        End If
        If m_AL("Top Rail Facing") IsNot Nothing Then
            If m_AL("Top Rail Facing").sb = "Left" Then
                TopRailFacing = WeltaRia.FacingTypes.Left
            ElseIf m_AL("Top Rail Facing").sb = "Right" Then
                TopRailFacing = WeltaRia.FacingTypes.Right
            End If
        End If
        'Intermittent Rail Variables
        Dim TotalWidth As Int32
        ' The row count arrives as a Single and is rounded to the nearest integer on assignment to
        ' Int32. All per-row arrays below run from 0 to this count, and rows use indices 1 to
        ' NumberOfRowsHigh with row 1 at the bottom; index 0 stays unused. With a count of 0 the
        ' row loops do nothing.
        Dim NumberOfRowsHigh As Int32 = m_AL("Number of Rows High").f
        Dim HDims() As Single
        ReDim HDims(NumberOfRowsHigh)
        Dim VDims(NumberOfRowsHigh) As Single
        Dim RowPanelWide() As Int32
        ReDim RowPanelWide(NumberOfRowsHigh)
        Dim RowHeight() As Single
        ReDim RowHeight(NumberOfRowsHigh)
        Dim PanelsWide(,) As Single
        ' The second index is the panel number within a row. Only panels 1 to RowPanelWide - 1 get
        ' a width from m_AL; the last panel of each row has no entry because it takes whatever
        ' width is left up to the right stile. Missing width entries stay 0.
        ReDim PanelsWide(NumberOfRowsHigh, 10)
        ReDim HDims(NumberOfRowsHigh)
        ReDim VDims(NumberOfRowsHigh)
        ' Rows are processed bottom to top, and this order matters. The top row's height is
        ' computed from the heights and rail faces of all lower rows, which earlier passes of this
        ' loop have already stored in RowHeight and HDims.
        For I = 1 To NumberOfRowsHigh
            RowPanelWide(I) = m_AL("Row " & I & " Wide").f
            If I <> NumberOfRowsHigh Then
                RowHeight(I) = m_AL("Row " & I & " Height").f
            Else
                ' The top row takes the remaining height. Example: SlabHeight 80, bottom rail 10,
                ' top rail 6, and three rows with rows 1 and 2 at 20 and both horizontal
                ' intermediates at 4 give 80 - 10 - 6 - (20 + 4) - (20 + 4) = 16. No lower bound
                ' is applied, so given rows that overfill the slab yield a negative height.
                RowHeight(I) = SlabHeight - BottomRailHeight - TopRailHeight
                For K = 1 To NumberOfRowsHigh - 1
                    RowHeight(I) -= RowHeight(K)
                    RowHeight(I) -= HDims(K)
                Next
            End If
            ' Reads widths for every panel but the last in the row; with a row one panel wide this
            ' loop runs zero times.
            For J = 1 To (RowPanelWide(I) - 1)
                If m_AL("Row " & I & " Panel " & J & " Width") IsNot Nothing Then
                    PanelsWide(I, J) = m_AL("Row " & I & " Panel " & J & " Width").f
                End If
            Next
            ' The horizontal intermediate rail sitting above row I. The top row gets none because
            ' the top rail closes it.
            If I <> NumberOfRowsHigh Then HDims(I) = m_AL("Horizontal Intermediate " & I & " Face Dimension").f
            ' Vertical intermediate face width for row I, shared by every stile in that row. An
            ' absent entry leaves 0, giving zero-width stiles between that row's panels.
            If m_AL("Vertical Intermediate " & I & " Face Dimension") IsNot Nothing Then
                VDims(I) = m_AL("Vertical Intermediate " & I & " Face Dimension").f
            End If
        Next
        '
        'Left Stile
        '
        Layer = New DorroTo.RenderControl.Primes.LayerContainer("Left Stile")
        ' Both outer stiles run the full slab height; the bottom, top and intermediate rails are
        ' fitted between them rather than across them.
        Layer.AddPrime(DrawRectangleRegen(StartX, StartY, LeftStileWidth, SlabHeight, System.Drawing.Color.Black, 0, 0.0!, oFill))
        oALLayers.Add(Layer)
        '
        'Right Stile
        '
        Layer = New DorroTo.RenderControl.Primes.LayerContainer("Right Stile")
        ' Placed flush with the slab's right edge by backing off its own width from StartX +
        ' SlabWidth.
        Layer.AddPrime(DrawRectangleRegen(StartX + SlabWidth - RightStileWidth, StartY, _
                                      RightStileWidth, SlabHeight, System.Drawing.Color.Black, 0, 0.0!, oFill))
        oALLayers.Add(Layer)
        '
        'Bottom Rail
        '
        Layer = New DorroTo.RenderControl.Primes.LayerContainer("Bottom Rail")
        ' Spans only the clear width between the two stiles, starting at StartX + LeftStileWidth.
        Layer.AddPrime(DrawRectangleRegen(StartX + LeftStileWidth, StartY, SlabWidth - LeftStileWidth - RightStileWidth, _
                                          BottomRailHeight, System.Drawing.Color.Black, 0, 0.0!, oFill))
        oALLayers.Add(Layer)
        '
        'Top Rail
        '
        Dim TopRailInsideRadius As Single
        ' CenterX, CenterY, StartAngle, EndAngle and ArcAngle are method-wide scratch values. The
        ' arch case sets the centre for the opening loop, while the three angle variables are
        ' overwritten again by every later arc computation in this method.
        Dim CenterX, CenterY As Double
        Dim StartAngle, EndAngle, ArcAngle As Double
        Layer = New DorroTo.RenderControl.Primes.LayerContainer("Top Rail")
        Select Case TopRailShape
            ' Arched case: the outer edge of the top rail stays rectangular, but one inside corner
            ' drops TopRailTotalHeight below the slab top and the other TopRailHeight. A circular
            ' arc of radius TopRailInsideRadius joins the two inside corners. The radius must be
            ' at least half the chord between them, or Asin below gets an argument above 1 and
            ' returns NaN.
            Case "Rectangle Out Quarter Arch In"
                Dim TopRailTotalHeight As Single = m_AL("Top Rail Total Height").f
                TopRailInsideRadius = m_AL("Top Rail Inside Radius").f

                Dim LayerRegion As New DorroTo.RenderControl.Primes.DrawRegion(oFill)

                'Inside Top Rail Outline
                If TopRailFacing = FacingTypes.Left Then
                    ' Facing Left drops the left side to the full depth and leaves the right side
                    ' at TopRailHeight; the Else branch mirrors this. The three lines run up the
                    ' deep side, across the slab top and down the shallow side.
                    LayerRegion.AddLine(StartX + LeftStileWidth, StartY + SlabHeight - TopRailTotalHeight, StartX + LeftStileWidth, StartY + SlabHeight)
                    LayerRegion.AddLine(StartX + LeftStileWidth, StartY + SlabHeight, StartX + SlabWidth - RightStileWidth, StartY + SlabHeight)
                    LayerRegion.AddLine(StartX + SlabWidth - RightStileWidth, StartY + SlabHeight, StartX + SlabWidth - RightStileWidth, StartY + SlabHeight - TopRailHeight)
                Else
                    LayerRegion.AddLine(StartX + LeftStileWidth, StartY + SlabHeight - TopRailHeight, StartX + LeftStileWidth, StartY + SlabHeight)
                    LayerRegion.AddLine(StartX + LeftStileWidth, StartY + SlabHeight, StartX + SlabWidth - RightStileWidth, StartY + SlabHeight)
                    LayerRegion.AddLine(StartX + SlabWidth - RightStileWidth, StartY + SlabHeight, StartX + SlabWidth - RightStileWidth, StartY + SlabHeight - TopRailTotalHeight)
                End If

                'Inside Radius Arc
                Dim Alpha, Beta As Double
                ' Alpha is the angle of the chord between the two inside corners, measured from
                ' vertical: clear width over the extra drop TopRailTotalHeight - TopRailHeight.
                ' Example: width 30 and drop 40 give Atan(0.75) ≈ 0.6435.
                Alpha = Atan((SlabWidth - LeftStileWidth - RightStileWidth) / (TopRailTotalHeight - TopRailHeight))
                ' Asin(chord / 2 / R) is half the arc's central angle, so Beta is its complement.
                ' Example: chord Sqrt(30² + 40²) = 50 with R = 50 gives Asin(0.5) = π/6 and Beta =
                ' π/3.
                Beta = PI / 2 - Asin(Sqrt((SlabWidth - LeftStileWidth - RightStileWidth) ^ 2 + (TopRailTotalHeight - TopRailHeight) ^ 2) / 2 / TopRailInsideRadius)
                ' The centre lies R away from the shallow corner along direction Beta - Alpha,
                ' beyond that side's stile and below the corner. Example continued: Beta - Alpha ≈
                ' 0.4037, so CenterX ≈ shallow corner x + 19.64 and CenterY ≈ shallow corner y -
                ' 45.98. The deep corner, 30 across and 40 down, is then also √(49.64² + 5.98²) ≈
                ' 50 from the centre.
                If TopRailFacing = FacingTypes.Left Then
                    CenterX = StartX + SlabWidth - RightStileWidth + TopRailInsideRadius * Sin(Beta - Alpha)
                Else
                    CenterX = StartX + LeftStileWidth - TopRailInsideRadius * Sin(Beta - Alpha)
                End If
                ' Shared by both facings because the shallow corner is at SlabHeight -
                ' TopRailHeight in each.
                CenterY = StartY + SlabHeight - TopRailHeight - TopRailInsideRadius * Cos(Beta - Alpha)
                ' StartAngle points from the centre to the deep corner for Left, π minus the Asin
                ' because that corner is left of the centre. For the Else case it points to the
                ' shallow corner. Example continued: π - Asin(5.98 / 50) ≈ 3.0217.
                If TopRailFacing = FacingTypes.Left Then
                    StartAngle = PI - Asin((StartY + SlabHeight - TopRailTotalHeight - CenterY) / TopRailInsideRadius)
                Else
                    StartAngle = Asin((StartY + SlabHeight - TopRailHeight - CenterY) / TopRailInsideRadius)
                End If
                ' The full central angle, 2·Asin(chord / 2R), which is π/3 in the example. The
                ' negative sweep passed below therefore ends near 3.0217 - 1.0472 = 1.9745, the
                ' direction from the centre to the shallow corner.
                ArcAngle = 2 * (PI / 2 - Beta)
                LayerRegion.AddArc(CenterX, CenterY, TopRailInsideRadius, StartAngle, -ArcAngle)

                Layer.AddPrime(LayerRegion)

            Case Else
                ' Default for an absent or unrecognised shape: a rectangle TopRailHeight deep
                ' between the stiles.
                Layer.AddPrime(DrawRectangleRegen(StartX + LeftStileWidth, StartY + SlabHeight - TopRailHeight, SlabWidth - LeftStileWidth - RightStileWidth, _
                                          TopRailHeight, System.Drawing.Color.Black, 0, 0.0!, oFill))
        End Select

        oALLayers.Add(Layer)
        '
        'Intermediate Rails
        '
        Dim Y As Single = StartY + BottomRailHeight
        ' Holds the horizontal rails between rows at indices 1 to NumberOfRowsHigh - 1, each
        ' placed directly above the row with the same index.
        Dim IRails(NumberOfRowsHigh - 1) As StileRail
        ' Both arrays start with one unused slot 0 and grow row by row. Each InterRails entry is
        ' one panel opening, numbered across all rows by TotalWidth from 1. IStiles holds the
        ' vertical stiles between openings, numbered the same way by J.
        Dim IStiles(0), InterRails(0) As StileRail
        For I = 1 To NumberOfRowsHigh
            ' Grows by RowPanelWide - 1 stiles and RowPanelWide openings per row, and ReDim
            ' Preserve keeps earlier rows' entries. Example: rows of 2 and 3 panels end with
            ' IStiles bounds 0 to 3 and InterRails bounds 0 to 5.
            ReDim Preserve IStiles(UBound(IStiles) + RowPanelWide(I) - 1)
            ReDim Preserve InterRails(UBound(InterRails) + RowPanelWide(I))
            ' Not reset per row: a Visual Basic local declared in a loop body without an
            ' initializer keeps its value between passes. J therefore counts stiles across every
            ' row, matching the cumulative growth of IStiles, and points at the stile placed just
            ' before the current opening.
            Dim J As Int32
            For X As Int32 = 1 To RowPanelWide(I)
                ' Starts at 0 from its declaration and is never reset, so it is the running index
                ' of openings across all rows.
                TotalWidth += 1
                ' The first opening of a row starts at the left stile. Later openings start at the
                ' right face of the stile just placed, IStiles(J).EndX.
                If X = 1 Then
                    InterRails(TotalWidth).StartX = StartX + LeftStileWidth
                Else
                    InterRails(TotalWidth).StartX = IStiles(J).EndX
                End If
                ' Openings in row 1 sit on the bottom rail. Higher rows sit on the top face of the
                ' intermediate rail below, which the previous row's pass built after its X loop.
                If I = 1 Then
                    InterRails(TotalWidth).StartY = StartY + BottomRailHeight
                Else
                    InterRails(TotalWidth).StartY = IRails(I - 1).EndY
                End If
                ' The last opening ends at the right stile and absorbs any width not given to the
                ' other panels, so the stated widths need not add up to the clear width.
                If X = RowPanelWide(I) Then
                    InterRails(TotalWidth).EndX = StartX + SlabWidth - RightStileWidth
                Else
                    InterRails(TotalWidth).EndX = InterRails(TotalWidth).StartX + PanelsWide(I, X)
                End If
                InterRails(TotalWidth).EndY = InterRails(TotalWidth).StartY + RowHeight(I)

                ' Outline of the opening as four edges in loop order: left edge upward, top edge
                ' rightward, right edge downward, bottom edge leftward. CalcCompLengths relies on
                ' this order, with each edge starting where the previous one ends; each index's
                ' predecessor is the previous index, and index 0's predecessor is index 3.
                Dim HTSegs(3) As CompSegment
                ' Only the "Rectangle Out Quarter Arch In" TopRailShape takes the arc outline. It
                ' uses CenterX, CenterY and TopRailInsideRadius left by the top rail step, and
                ' those are set only in that case.
                If I = NumberOfRowsHigh And TopRailShape = "Rectangle Out Quarter Arch In" Then
                    'Calc RadiusBox Connection
                    Dim StartXDelta, EndXDelta As Double
                    ' Vertical distance from the opening's bottom to the upper half of the arch
                    ' circle at the opening's left x: CenterY + Sqrt(R² - dx²) - bottom. It needs
                    ' |CenterX - x| ≤ R; otherwise Sqrt gets a negative argument and returns NaN.
                    StartXDelta = CenterY + Sqrt(TopRailInsideRadius ^ 2 - (CenterX - InterRails(TotalWidth).StartX) ^ 2) - InterRails(TotalWidth).StartY
                    EndXDelta = CenterY + Sqrt(TopRailInsideRadius ^ 2 - (CenterX - InterRails(TotalWidth).EndX) ^ 2) - InterRails(TotalWidth).StartY
                    ' If the opening straddles the centre's x, the circle's highest point CenterY
                    ' + R lies over it and sets the height. Otherwise the larger of the two side
                    ' heights is used.
                    If InterRails(TotalWidth).StartX < CenterX And InterRails(TotalWidth).EndX > CenterX Then
                        InterRails(TotalWidth).Height = CenterY + TopRailInsideRadius - InterRails(TotalWidth).StartY
                    ElseIf StartXDelta > EndXDelta Then
                        InterRails(TotalWidth).Height = StartXDelta
                    Else
                        InterRails(TotalWidth).Height = EndXDelta
                    End If
                    ' Arched outline in the same loop order, with the top edge replaced by index
                    ' 1: an arc on the top rail's inside circle.
                    HTSegs(0).Seg = New LineSegment(InterRails(TotalWidth).StartX, InterRails(TotalWidth).StartY, _
                                                    InterRails(TotalWidth).StartX, InterRails(TotalWidth).StartY + StartXDelta)
                    ' GetAngle returns directions in 0 to 2π, so the unsigned difference is the
                    ' sweep between the two arc ends. The RadiusSegment starts at the right end's
                    ' angle and stores ArcAngle in its EndAngle field, the sweep convention
                    ' GetConnectionLoc and GetSettings read back. Equal angles are taken as a full
                    ' circle.
                    EndAngle = GetAngle(CenterX, CenterY, InterRails(TotalWidth).EndX, InterRails(TotalWidth).StartY + EndXDelta)
                    StartAngle = GetAngle(CenterX, CenterY, InterRails(TotalWidth).StartX, InterRails(TotalWidth).StartY + StartXDelta)
                    If StartAngle > EndAngle Then
                        ArcAngle = StartAngle - EndAngle
                    Else
                        ArcAngle = EndAngle - StartAngle
                    End If
                    If ArcAngle = 0 Then ArcAngle = PI * 2
                    HTSegs(1).Seg = New RadiusSegment(TopRailInsideRadius, CenterX, CenterY, EndAngle, ArcAngle)
                    HTSegs(2).Seg = New LineSegment(InterRails(TotalWidth).EndX, InterRails(TotalWidth).StartY + EndXDelta, _
                                                    InterRails(TotalWidth).EndX, InterRails(TotalWidth).StartY)
                    HTSegs(3).Seg = New LineSegment(InterRails(TotalWidth).EndX, InterRails(TotalWidth).StartY, _
                                                    InterRails(TotalWidth).StartX, InterRails(TotalWidth).StartY)
                Else
                    HTSegs(0).Seg = New LineSegment(InterRails(TotalWidth).StartX, InterRails(TotalWidth).StartY, _
                                                    InterRails(TotalWidth).StartX, InterRails(TotalWidth).EndY)
                    HTSegs(1).Seg = New LineSegment(InterRails(TotalWidth).StartX, InterRails(TotalWidth).EndY, _
                                                    InterRails(TotalWidth).EndX, InterRails(TotalWidth).EndY)
                    HTSegs(2).Seg = New LineSegment(InterRails(TotalWidth).EndX, InterRails(TotalWidth).EndY, _
                                                    InterRails(TotalWidth).EndX, InterRails(TotalWidth).StartY)
                    HTSegs(3).Seg = New LineSegment(InterRails(TotalWidth).EndX, InterRails(TotalWidth).StartY, _
                                                    InterRails(TotalWidth).StartX, InterRails(TotalWidth).StartY)
                End If
                InterRails(TotalWidth).oSegs = HTSegs
                ' A vertical stile follows every opening except the last one in its row.
                If X <> RowPanelWide(I) Then
                    J += 1
                    ' The width comes from the row's vertical face dimension and is recomputed
                    ' from the endpoints further down.
                    IStiles(J).Width = VDims(I)
                    If X = 1 Then
                        ' The stile sits to the right of the opening just laid out. Example:
                        ' StartX 0, left stile 4, panel widths 12 and 12, face 3. Stile 1 spans 16
                        ' to 19, opening 2 spans 19 to 31, stile 2 spans 31 to 34, and the third
                        ' opening runs from 34 to the right stile.
                        IStiles(J).StartX = StartX + LeftStileWidth + PanelsWide(I, X)
                    Else
                        IStiles(J).StartX = IStiles(J - 1).EndX + PanelsWide(I, X)
                    End If
                    ' Stiles start where their row's openings start, so each stile runs the row's
                    ' full height between rails.
                    If I = 1 Then
                        IStiles(J).StartY = StartY + BottomRailHeight
                    Else
                        IStiles(J).StartY = IRails(I - 1).EndY
                    End If
                    IStiles(J).EndX = IStiles(J).StartX + IStiles(J).Width
                    If I = 0 Then
                        IStiles(J).EndY = StartY + BottomRailHeight + RowHeight(I)
                    Else
                        IStiles(J).EndY = IStiles(J).StartY + RowHeight(I)
                    End If
                    ' Recomputed from the endpoints, so Width equals the face dimension and Height
                    ' equals the row height, up to Single rounding.
                    IStiles(J).Width = IStiles(J).EndX - IStiles(J).StartX
                    IStiles(J).Height = IStiles(J).EndY - IStiles(J).StartY

                    Dim STSegs(3) As CompSegment
                    ' Top-row stiles under an arched top rail get the same arc-topped outline as
                    ' the openings, so they end on the arch instead of at the row height.
                    If I = NumberOfRowsHigh And TopRailShape = "Rectangle Out Quarter Arch In" Then
                        'Calc RadiusBox Connection
                        Dim StartXDelta, EndXDelta As Double
                        StartXDelta = CenterY + Sqrt(TopRailInsideRadius ^ 2 - (CenterX - IStiles(J).StartX) ^ 2) - IStiles(J).StartY
                        EndXDelta = CenterY + Sqrt(TopRailInsideRadius ^ 2 - (CenterX - IStiles(J).EndX) ^ 2) - IStiles(J).StartY
                        If IStiles(J).StartX < CenterX And IStiles(J).EndX > CenterX Then
                            IStiles(J).Height = CenterY + TopRailInsideRadius - IStiles(J).StartY
                        ElseIf StartXDelta > EndXDelta Then
                            IStiles(J).Height = StartXDelta
                        Else
                            IStiles(J).Height = EndXDelta
                        End If
                        STSegs(0).Seg = New LineSegment(IStiles(J).StartX, IStiles(J).StartY, _
                                                 IStiles(J).StartX, IStiles(J).StartY + StartXDelta)
                        EndAngle = GetAngle(CenterX, CenterY, IStiles(J).EndX, IStiles(J).StartY + EndXDelta)
                        StartAngle = GetAngle(CenterX, CenterY, IStiles(J).StartX, IStiles(J).StartY + StartXDelta)
                        If StartAngle > EndAngle Then
                            ArcAngle = StartAngle - EndAngle
                        Else
                            ArcAngle = EndAngle - StartAngle
                        End If
                        If ArcAngle = 0 Then ArcAngle = PI * 2
                        STSegs(1).Seg = New RadiusSegment(TopRailInsideRadius, CenterX, CenterY, EndAngle, ArcAngle)
                        STSegs(2).Seg = New LineSegment(IStiles(J).EndX, IStiles(J).StartY + EndXDelta, _
                                                        IStiles(J).EndX, IStiles(J).StartY)
                        STSegs(3).Seg = New LineSegment(IStiles(J).EndX, IStiles(J).StartY, _
                                                        IStiles(J).StartX, IStiles(J).StartY)
                    Else
                        STSegs(0).Seg = New LineSegment(IStiles(J).StartX, IStiles(J).StartY, _
                                                                 IStiles(J).StartX, IStiles(J).EndY)
                        STSegs(1).Seg = New LineSegment(IStiles(J).StartX, IStiles(J).EndY, _
                                                 IStiles(J).EndX, IStiles(J).EndY)
                        STSegs(2).Seg = New LineSegment(IStiles(J).EndX, IStiles(J).EndY, _
                                                 IStiles(J).EndX, IStiles(J).StartY)
                        STSegs(3).Seg = New LineSegment(IStiles(J).EndX, IStiles(J).StartY, _
                                                 IStiles(J).StartX, IStiles(J).StartY)
                    End If
                    IStiles(J).oSegs = STSegs
                End If
            Next
            ' Every row but the top gets an intermediate rail on top of it, spanning the full
            ' clear width between the outer stiles. The next row's openings and stiles read its
            ' EndY.
            If I <> NumberOfRowsHigh Then
                IRails(I).Height = HDims(I)
                IRails(I).StartX = StartX + LeftStileWidth
                ' Rail bottom = bottom of its row + the row height. Row 1 starts on the bottom
                ' rail, later rows on the rail below.
                If I = 1 Then
                    IRails(I).StartY = StartY + BottomRailHeight + RowHeight(I)
                Else
                    IRails(I).StartY = IRails(I - 1).EndY + RowHeight(I)
                End If
                IRails(I).EndX = StartX + SlabWidth - RightStileWidth
                IRails(I).EndY = IRails(I).StartY + IRails(I).Height
                IRails(I).Width = IRails(I).EndX - IRails(I).StartX
                IRails(I).Height = IRails(I).EndY - IRails(I).StartY
            End If
        Next
        ' Rails are drawn as plain rectangles from their stored bounds. UBound(IRails) is
        ' NumberOfRowsHigh - 1, and index 0 is skipped.
        For I = 1 To UBound(IRails)
            Layer = New DorroTo.RenderControl.Primes.LayerContainer("Intermintent Rail " & I)
            Layer.AddPrime(DrawRectangleRegen(IRails(I).StartX, IRails(I).StartY, _
                                              IRails(I).EndX - IRails(I).StartX, IRails(I).EndY - IRails(I).StartY, _
                                              System.Drawing.Color.Black, 0, 0.0!, oFill))
            oALLayers.Add(Layer)
        Next
        'Stiles
        For I = 1 To UBound(IStiles)
            ' Each stile outline passes through CalcCompLengths with a fresh CompSettings, so
            ' every ...O and ...T value is 0 and every construction choice is Miter. The corners
            ' therefore come out on the original edges, and only arcs need the angle work below.
            Layer = New DorroTo.RenderControl.Primes.LayerContainer("Intermintent Stile " & I)
            Dim oArcSegments As CompSegment()
            Dim lSettings As New CompSettings
            ' CalcCompLengths writes into the array it is given and returns that same array, so
            ' IStiles(I).oSegs itself now holds the computed corner points.
            oArcSegments = CalcCompLengths(IStiles(I).oSegs, lSettings)
            Dim ArcDraw As New DorroTo.RenderControl.Primes.DrawRegion(oFill)
            For INumOfComps As Integer = 0 To UBound(oArcSegments)
                ' CalcCompLengths sets OSRadius only for arc segments, so a positive value marks
                ' an arc; lines keep 0.
                If oArcSegments(INumOfComps).OSRadius > 0.0! Then
                    ' The arc is redrawn from the angles of its computed end and start points. It
                    ' starts at the end point's direction and sweeps by the unsigned difference,
                    ' with a zero difference taken as a full circle.
                    EndAngle = GetAngle(oArcSegments(INumOfComps).RadSeg.CenterX, oArcSegments(INumOfComps).RadSeg.CenterY, _
                                     oArcSegments(INumOfComps).EndPoint.X, oArcSegments(INumOfComps).EndPoint.Y)
                    StartAngle = GetAngle(oArcSegments(INumOfComps).RadSeg.CenterX, oArcSegments(INumOfComps).RadSeg.CenterY, _
                                     oArcSegments(INumOfComps).StartPoint.X, oArcSegments(INumOfComps).StartPoint.Y)
                    If StartAngle > EndAngle Then
                        ArcAngle = StartAngle - EndAngle
                    Else
                        ArcAngle = EndAngle - StartAngle
                    End If
                    If ArcAngle = 0 Then ArcAngle = PI * 2
                    ArcDraw.AddArc(oArcSegments(INumOfComps).RadSeg.CenterX, oArcSegments(INumOfComps).RadSeg.CenterY, _
                                   oArcSegments(INumOfComps).OSRadius, EndAngle, ArcAngle)
                Else
                    ArcDraw.AddLine(oArcSegments(INumOfComps).StartPoint.X, oArcSegments(INumOfComps).StartPoint.Y, _
                                oArcSegments(INumOfComps).EndPoint.X, oArcSegments(INumOfComps).EndPoint.Y)
                End If
            Next
            Layer.AddPrime(ArcDraw)
            oALLayers.Add(Layer)
        Next

        '
        'Panel Frame
        '
        Dim PanelPrefit As Single = m_AL("Panel Prefit").f
        Dim PanelDetail1 As Single
        If m_AL("Panel Detail 1") IsNot Nothing Then PanelDetail1 = m_AL("Panel Detail 1").f
        ' Every opening gets one layer of nested outlines: first one inset by Panel Prefit, then
        ' one for each Panel Detail 1, 2, … present, stopping at the first missing number. Panel
        ' Prefit is read above without a Nothing check, so that entry must exist.
        For I = 1 To UBound(InterRails)
            Layer = New DorroTo.RenderControl.Primes.LayerContainer("Panel " & I)
            Dim oArcSegments As CompSegment()
            Dim lSettings As New CompSettings
            ' Cnt 0 selects the prefit and Cnt n the nth Panel Detail. The Do … Loop While form
            ' runs at least once, so the prefit outline is drawn even when no detail entries
            ' exist.
            Dim Cnt As Integer = -1
            Do
                Cnt += 1
                If Cnt = 0 Then
                    ' Offsets are negated because in GetConnectionLoc a negative setting moves
                    ' each edge of this loop inward, shrinking the outline. Only SillO takes
                    ' effect at straight corners: every segment built here keeps Orientation None,
                    ' which GetSettings maps to SillO on both sides. HeadO and SideO are set
                    ' equal, and HeadO feeds the drawn arc radius.
                    lSettings.HeadO = -1 * PanelPrefit
                    lSettings.SideO = -1 * PanelPrefit
                    lSettings.SillO = -1 * PanelPrefit
                Else
                    ' Each detail is measured from the opening's own edges, not from the previous
                    ' outline, because CalcCompLengths rebuilds LineSeg and RadSeg from the
                    ' untouched Seg on every call. Example: prefit 0.125 with details 0.5 and 1
                    ' gives outlines 0.125, 0.5 and 1 inside a straight-sided opening.
                    lSettings.HeadO = -1 * m_AL("Panel Detail " & Cnt).f
                    lSettings.SideO = -1 * m_AL("Panel Detail " & Cnt).f
                    lSettings.SillO = -1 * m_AL("Panel Detail " & Cnt).f
                End If
                ' Runs on InterRails(I).oSegs itself, so each pass overwrites the previous pass's
                ' corners in that array after they have been drawn.
                oArcSegments = CalcCompLengths(InterRails(I).oSegs, lSettings)
                Dim ArcDraw As New DorroTo.RenderControl.Primes.DrawRegion(2)
                For INumOfComps As Integer = 0 To UBound(oArcSegments)
                    If oArcSegments(INumOfComps).OSRadius > 0.0! Then
                        EndAngle = GetAngle(oArcSegments(INumOfComps).RadSeg.CenterX, oArcSegments(INumOfComps).RadSeg.CenterY, _
                                         oArcSegments(INumOfComps).EndPoint.X, oArcSegments(INumOfComps).EndPoint.Y)
                        StartAngle = GetAngle(oArcSegments(INumOfComps).RadSeg.CenterX, oArcSegments(INumOfComps).RadSeg.CenterY, _
                                         oArcSegments(INumOfComps).StartPoint.X, oArcSegments(INumOfComps).StartPoint.Y)
                        If StartAngle > EndAngle Then
                            ArcAngle = StartAngle - EndAngle
                        Else
                            ArcAngle = EndAngle - StartAngle
                        End If
                        If ArcAngle = 0 Then ArcAngle = PI * 2
                        ArcDraw.AddArc(oArcSegments(INumOfComps).RadSeg.CenterX, oArcSegments(INumOfComps).RadSeg.CenterY, _
                                       oArcSegments(INumOfComps).OSRadius, EndAngle, ArcAngle)
                    Else
                        ArcDraw.AddLine(oArcSegments(INumOfComps).StartPoint.X, oArcSegments(INumOfComps).StartPoint.Y, _
                                    oArcSegments(INumOfComps).EndPoint.X, oArcSegments(INumOfComps).EndPoint.Y)
                    End If
                Next
                ' Every outline for this opening goes into the same layer.
                Layer.AddPrime(ArcDraw)
            Loop While m_AL("Panel Detail " & Cnt + 1) IsNot Nothing
            oALLayers.Add(Layer)
        Next
        'Bead Frame
        Dim BeadDist() As Single
        ' Bead Detail 1, 2, … are copied into BeadDist from index 0. With no such entries,
        ' BeadDist keeps a single 0.
        ReDim BeadDist(0)
        Dim Cnt2 As Int32 = 1
        ' The scan ends at the first missing number, so bead entries must be numbered
        ' consecutively from 1.
        Do While m_AL("Bead Detail " & Cnt2) IsNot Nothing
            ReDim Preserve BeadDist(Cnt2 - 1)
            BeadDist(Cnt2 - 1) = m_AL("Bead Detail " & Cnt2).f
            Cnt2 += 1
        Loop
        ' OSS ends as the most negative bead value and BeadGap as the largest positive one. Both
        ' start at 0, so a sign with no entries contributes 0. Example: -0.25, 0.5 and 0.75 give
        ' OSS -0.25 and BeadGap 0.75.
        Dim OSS As Single = 0.0!
        Dim BeadGap As Single = 0.0!
        For K = 0 To UBound(BeadDist)
            If BeadDist(K) < OSS Then OSS = BeadDist(K)
            If BeadDist(K) > BeadGap Then BeadGap = BeadDist(K)
        Next
        For K = 0 To UBound(BeadDist)
            If BeadDist(K) = OSS Then BeadDist(K) = 0.0!
            If BeadDist(K) = BeadGap Then BeadDist(K) = 0.0!
        Next
        ' After Abs, OSS is the size of the most negative entry: 0.25 in the example.
        OSS = Math.Abs(OSS)
        ' Each opening gets a band whose inner edge lies BeadGap inside the opening edge and whose
        ' outer edge lies OSS outside it, a total width of BeadGap + OSS. In the example that is
        ' 0.75 in and 0.25 out, 1.0 wide.
        For I = 1 To UBound(InterRails)
            ' SurroundOutline receives no segments. DrawSurround adds the band's geometry to Layer
            ' itself, and this region is added after it.
            Dim SurroundOutline As New DorroTo.RenderControl.Primes.DrawRegion
            Layer = New DorroTo.RenderControl.Primes.LayerContainer("Bead Panel " & I)
            DrawSurround(InterRails(I).oSegs, Layer, oFill, BeadGap, BeadGap, BeadGap, BeadGap + OSS, BeadGap + OSS, BeadGap + OSS)
            If SurroundOutline IsNot Nothing Then
                Layer.AddPrime(SurroundOutline)
                oALLayers.Add(Layer)
            End If
        Next
        Return newColl
    End Function

    ''' <summary>
    ''' Returns a closed four-line region with (p1x, p1y) as the lower-left corner in this y-up
    ''' layout. The outline runs up the left side, across the top, down the right side and back
    ''' along the bottom, the same loop order used for the openings.
    ''' </summary>
    Private Function DrawRectangleRegen(ByVal p1x As Single, ByVal p1y As Single, _
                                        ByVal pWidth As Single, ByVal pHeight As Single, _
                                        ByVal linecolor As System.Drawing.Color, _
                                        ByVal linestyle As Short, ByVal linewidth As Single, _
                                        ByVal eFill As DorroTo.RenderControl.Primes.PrimeFill) As DorroTo.RenderControl.Primes.DrawRegion
        Dim DrawRegion As New DorroTo.RenderControl.Primes.DrawRegion(eFill)
        DrawRegion.AddLine(p1x, p1y, p1x, p1y + pHeight)
        DrawRegion.AddLine(p1x, p1y + pHeight, p1x + pWidth, p1y + pHeight)
        DrawRegion.AddLine(p1x + pWidth, p1y + pHeight, p1x + pWidth, p1y)
        DrawRegion.AddLine(p1x + pWidth, p1y, p1x, p1y)
        Return DrawRegion
    End Function
    ''' <summary>
    ''' Draws a band around an outline as one filled piece per segment. The outline goes through
    ''' CalcCompLengths twice: once moved inward by the ...OffsetfromDLO values, once moved outward
    ''' by Width - Offset. Each segment's two copies are then joined into one closed region in
    ''' oLayer.
    ''' </summary>
    Private Sub DrawSurround(ByVal oSegs() As CompSegment, _
                            ByRef oLayer As DorroTo.RenderControl.Primes.LayerContainer, _
                            ByRef oFill As DorroTo.RenderControl.Primes.PrimeFill, _
                            ByVal SurroundSillOffsetfromDLO As Single, _
                            ByVal SurroundSideOffsetfromDLO As Single, _
                            ByVal SurroundHeadOffsetfromDLO As Single, _
                            ByVal SurroundSillWidth As Single, _
                            ByVal SurroundSideWidth As Single, _
                            ByVal SurroundHeadWidth As Single)
        ' Negated settings move edges inward, as in the panel frames, producing the inner outline.
        Dim lSettingsSmall As New CompSettings
        lSettingsSmall.HeadO = -1 * SurroundHeadOffsetfromDLO
        lSettingsSmall.SideO = -1 * SurroundSideOffsetfromDLO
        lSettingsSmall.SillO = -1 * SurroundSillOffsetfromDLO
        Dim oArcSegments As CompSegment() = CalcCompLengths(oSegs, lSettingsSmall)
        Dim oArcSegmentsSmall() As CompSegment
        ' CalcCompLengths returns the very array it was given, so the second call below would
        ' overwrite these results in place. Copying the fields into a separate array, with newly
        ' created Points for both ends, keeps the inner outline while the outer one is computed.
        For I = 0 To UBound(oArcSegments)
            ReDim Preserve oArcSegmentsSmall(I)
            oArcSegmentsSmall(I).EndPoint = New Point
            oArcSegmentsSmall(I).StartPoint = New Point
            oArcSegmentsSmall(I).EndAngle = oArcSegments(I).EndAngle
            oArcSegmentsSmall(I).EndPoint.X = oArcSegments(I).EndPoint.X
            oArcSegmentsSmall(I).EndPoint.Y = oArcSegments(I).EndPoint.Y
            oArcSegmentsSmall(I).ISRadius = oArcSegments(I).ISRadius
            oArcSegmentsSmall(I).Orientation = oArcSegments(I).Orientation
            oArcSegmentsSmall(I).OSRadius = oArcSegments(I).OSRadius
            oArcSegmentsSmall(I).StartAngle = oArcSegments(I).StartAngle
            oArcSegmentsSmall(I).StartPoint.X = oArcSegments(I).StartPoint.X
            oArcSegmentsSmall(I).StartPoint.Y = oArcSegments(I).StartPoint.Y
            oArcSegmentsSmall(I).LineSeg = oArcSegments(I).LineSeg
            oArcSegmentsSmall(I).RadSeg = oArcSegments(I).RadSeg
        Next
        ' Positive settings move edges outward by Width - Offset. Example: width 1.0 and offset
        ' 0.75 put the outer edge 0.25 outside the source edge, while the inner one sits 0.75
        ' inside it.
        lSettingsSmall.HeadO = SurroundHeadWidth - SurroundHeadOffsetfromDLO
        lSettingsSmall.SideO = SurroundSideWidth - SurroundSideOffsetfromDLO
        lSettingsSmall.SillO = SurroundSillWidth - SurroundSillOffsetfromDLO
        Dim oArcSegmentsBig() As CompSegment = CalcCompLengths(oSegs, lSettingsSmall)
        ' Both arrays have one entry per source segment in the same order, so entry i of each is
        ' the inner and outer copy of the same edge.
        For INumOfCompsBig As Integer = 0 To UBound(oArcSegmentsSmall)
            Dim SurroundDraw As New DorroTo.RenderControl.Primes.DrawRegion(oFill)
            Dim Angle, IArc, ArcAngle As Double
            ' Arc pieces are built in four steps. The outer arc starts at its end point's
            ' direction with the unsigned sweep, then a line crosses to the inner end point. The
            ' inner arc starts at its start point's direction with a negative sweep, and a line
            ' returns to the outer start.
            If oArcSegmentsSmall(INumOfCompsBig).OSRadius > 0.0! Then
                oArcSegmentsBig(INumOfCompsBig).RadSeg.Radius = oArcSegmentsBig(INumOfCompsBig).OSRadius
                oArcSegmentsSmall(INumOfCompsBig).RadSeg.Radius = oArcSegmentsSmall(INumOfCompsBig).OSRadius
                IArc = GetAngle(oArcSegmentsBig(INumOfCompsBig).RadSeg.CenterX, oArcSegmentsBig(INumOfCompsBig).RadSeg.CenterY, _
                                                oArcSegmentsBig(INumOfCompsBig).StartPoint.X, oArcSegmentsBig(INumOfCompsBig).StartPoint.Y)
                Angle = GetAngle(oArcSegmentsBig(INumOfCompsBig).RadSeg.CenterX, oArcSegmentsBig(INumOfCompsBig).RadSeg.CenterY, _
                                                oArcSegmentsBig(INumOfCompsBig).EndPoint.X, oArcSegmentsBig(INumOfCompsBig).EndPoint.Y)
                If Angle > IArc Then
                    ArcAngle = Angle - IArc
                Else
                    ArcAngle = IArc - Angle
                End If
                If ArcAngle = 0 Then ArcAngle = PI * 2
                SurroundDraw.AddArc(oArcSegmentsBig(INumOfCompsBig).RadSeg.CenterX, oArcSegmentsBig(INumOfCompsBig).RadSeg.CenterY, _
                                       oArcSegmentsBig(INumOfCompsBig).OSRadius, Angle, ArcAngle)
                SurroundDraw.AddLine(oArcSegmentsBig(INumOfCompsBig).EndPoint.X, oArcSegmentsBig(INumOfCompsBig).EndPoint.Y, _
                                oArcSegmentsSmall(INumOfCompsBig).EndPoint.X, oArcSegmentsSmall(INumOfCompsBig).EndPoint.Y)
                IArc = GetAngle(oArcSegmentsSmall(INumOfCompsBig).RadSeg.CenterX, oArcSegmentsSmall(INumOfCompsBig).RadSeg.CenterY, _
                                                oArcSegmentsSmall(INumOfCompsBig).StartPoint.X, oArcSegmentsSmall(INumOfCompsBig).StartPoint.Y)
                Angle = GetAngle(oArcSegmentsSmall(INumOfCompsBig).RadSeg.CenterX, oArcSegmentsSmall(INumOfCompsBig).RadSeg.CenterY, _
                                                oArcSegmentsSmall(INumOfCompsBig).EndPoint.X, oArcSegmentsSmall(INumOfCompsBig).EndPoint.Y)
                If Angle > IArc Then
                    ArcAngle = Angle - IArc
                Else
                    ArcAngle = IArc - Angle
                End If
                If ArcAngle = 0 Then ArcAngle = PI * 2
                SurroundDraw.AddArc(oArcSegmentsSmall(INumOfCompsBig).RadSeg.CenterX, oArcSegmentsSmall(INumOfCompsBig).RadSeg.CenterY, _
                                       oArcSegmentsSmall(INumOfCompsBig).OSRadius, IArc, -ArcAngle)
                SurroundDraw.AddLine(oArcSegmentsSmall(INumOfCompsBig).StartPoint.X, oArcSegmentsSmall(INumOfCompsBig).StartPoint.Y, _
                            oArcSegmentsBig(INumOfCompsBig).StartPoint.X, oArcSegmentsBig(INumOfCompsBig).StartPoint.Y)

            Else
                ' Straight pieces are the quadrilateral outer start, outer end, inner end, inner
                ' start, closed back to the outer start.
                SurroundDraw.AddLine(oArcSegmentsBig(INumOfCompsBig).StartPoint.X, oArcSegmentsBig(INumOfCompsBig).StartPoint.Y, _
                            oArcSegmentsBig(INumOfCompsBig).EndPoint.X, oArcSegmentsBig(INumOfCompsBig).EndPoint.Y)
                SurroundDraw.AddLine(oArcSegmentsBig(INumOfCompsBig).EndPoint.X, oArcSegmentsBig(INumOfCompsBig).EndPoint.Y, _
                                oArcSegmentsSmall(INumOfCompsBig).EndPoint.X, oArcSegmentsSmall(INumOfCompsBig).EndPoint.Y)
                SurroundDraw.AddLine(oArcSegmentsSmall(INumOfCompsBig).EndPoint.X, oArcSegmentsSmall(INumOfCompsBig).EndPoint.Y, _
                                oArcSegmentsSmall(INumOfCompsBig).StartPoint.X, oArcSegmentsSmall(INumOfCompsBig).StartPoint.Y)
                SurroundDraw.AddLine(oArcSegmentsSmall(INumOfCompsBig).StartPoint.X, oArcSegmentsSmall(INumOfCompsBig).StartPoint.Y, _
                            oArcSegmentsBig(INumOfCompsBig).StartPoint.X, oArcSegmentsBig(INumOfCompsBig).StartPoint.Y)
            End If
            ' Each segment becomes a separate region, so a four-sided opening yields four pieces
            ' in the layer.
            oLayer.AddPrime(SurroundDraw)
        Next

    End Sub
    ''' <summary>
    ''' Turns a closed loop of edges into offset members in five passes. Pass one resets cut angles
    ''' and splits Seg into LineSeg or RadSeg. Pass two stores the interior angle at each joint.
    ''' Pass three finds each member's offset corners and length. Pass four reclassifies
    ''' near-vertical Head lines. Pass five stores the overall extent in element 0. The array is
    ''' modified in place and returned.
    ''' </summary>
    Private Function CalcCompLengths(ByVal oSegs() As CompSegment, _
                                              ByVal CS As CompSettings) As CompSegment()
        Dim NextSeg As Integer
        Dim Angle, Width, Height As Double
        Dim CompPoint As Point
        Dim RS(1) As RadiusSegment
        Dim Settings(1) As Single
        For I = 0 To UBound(oSegs)
            ' -1 marks a cut angle as not yet set. GetSettings tests StartCutAngle against 0 to
            ' decide whether to fill the start or the end.
            oSegs(I).StartCutAngle = -1.0!
            oSegs(I).EndCutAngle = -1.0!
            If oSegs(I).Seg.SegmentType = SegmentTypes.Line Then
                ' LineSeg and RadSeg are refreshed from Seg on each call, so repeated calls with
                ' different settings start from the source edges.
                oSegs(I).LineSeg = oSegs(I).Seg
            Else
                oSegs(I).RadSeg = oSegs(I).Seg
                ' OSRadius includes HeadT and ISRadius omits it. Example: radius 50, HeadO -0.125
                ' and HeadT 0 give 49.875 for both.
                oSegs(I).OSRadius = oSegs(I).RadSeg.Radius + CS.HeadO + CS.HeadT
                oSegs(I).ISRadius = oSegs(I).RadSeg.Radius + CS.HeadO
            End If
        Next
        For I = 0 To UBound(oSegs)
            Dim TSeg1 As CompSegment
            ' NextSeg is the previous segment, wrapping from index 0 to the last, so each joint is
            ' handled once, at the start of the segment after it.
            If I = 0 Then NextSeg = UBound(oSegs) Else NextSeg = I - 1
            TSeg1 = oSegs(NextSeg)
            ' Two lines: the interior angle comes from the law of cosines on the triangle from the
            ' previous line's start to the current line's end, which assumes the previous line
            ' ends where this one starts. Example: (0,0)–(0,10) then (0,10)–(20,10) give A = 10, B
            ' = 20, C = √500 and Acos(0) = π/2. A zero-length line makes the divisor 0 and the
            ' angle NaN.
            If oSegs(I).Seg.SegmentType = SegmentTypes.Line And TSeg1.Seg.SegmentType = SegmentTypes.Line Then
                'Calc Settings by using interior angle
                Dim LSeg As LineSegment() = New LineSegment() {TSeg1.Seg, oSegs(I).LineSeg}
                Dim A, B, C As Double
                A = Sqrt((LSeg(0).StartX - LSeg(0).EndX) ^ 2 + (LSeg(0).StartY - LSeg(0).EndY) ^ 2)
                B = Sqrt((LSeg(1).StartX - LSeg(1).EndX) ^ 2 + (LSeg(1).StartY - LSeg(1).EndY) ^ 2)
                C = Sqrt((LSeg(0).StartX - LSeg(1).EndX) ^ 2 + (LSeg(0).StartY - LSeg(1).EndY) ^ 2)
                Angle = Acos(((A ^ 2) + (B ^ 2) - (C ^ 2)) / (2 * A * B))
                ' The same value becomes this segment's StartAngle and the previous segment's
                ' EndAngle, so both sides of a joint agree.
                oSegs(I).StartAngle = Angle
                oSegs(NextSeg).EndAngle = Angle
            ElseIf oSegs(I).Seg.SegmentType = SegmentTypes.Line Or TSeg1.Seg.SegmentType = SegmentTypes.Line Then
                Dim LSeg(0) As LineSegment
                If oSegs(I).Seg.SegmentType = SegmentTypes.Radius Then
                    RS(0) = oSegs(I).Seg
                    LSeg(0) = TSeg1.Seg
                Else
                    RS(0) = TSeg1.Seg
                    LSeg(0) = oSegs(I).Seg
                End If
                Dim A, B, C As Double
                A = Sqrt((LSeg(0).StartX - LSeg(0).EndX) ^ 2 + (LSeg(0).StartY - LSeg(0).EndY) ^ 2)
                If oSegs(I).Seg.SegmentType = SegmentTypes.Radius Then
                    B = Sqrt((RS(0).CenterX - LSeg(0).EndX) ^ 2 + (RS(0).CenterY - LSeg(0).EndY) ^ 2)
                    C = Sqrt((RS(0).CenterX - LSeg(0).StartX) ^ 2 + (RS(0).CenterY - LSeg(0).StartY) ^ 2)
                    Angle = Acos(((A ^ 2) + (B ^ 2) - (C ^ 2)) / (2 * A * B))
                    Dim YCoord As Double
                    YCoord = GetAngle(RS(0).CenterX, RS(0).CenterY, LSeg(0).EndX, LSeg(0).EndY)
                    ' Holds an angle from GetAngle, not a coordinate.
                    If YCoord > PI / 2 Then
                        Angle = PI / 2 + Angle
                    Else
                        Angle = PI / 2 - Angle
                    End If
                Else
                    B = Sqrt((RS(0).CenterX - LSeg(0).StartX) ^ 2 + (RS(0).CenterY - LSeg(0).StartY) ^ 2)
                    C = Sqrt((RS(0).CenterX - LSeg(0).EndX) ^ 2 + (RS(0).CenterY - LSeg(0).EndY) ^ 2)
                    Angle = Acos(((A ^ 2) + (B ^ 2) - (C ^ 2)) / (2 * A * B))
                    Dim YCoord As Double
                    YCoord = GetAngle(RS(0).CenterX, RS(0).CenterY, LSeg(0).StartX, LSeg(0).StartY)
                    If YCoord > PI / 2 Then
                        Angle = PI / 2 - Angle
                    Else
                        Angle = PI / 2 + Angle
                    End If

                End If
                oSegs(I).StartAngle = Angle
                oSegs(NextSeg).EndAngle = Angle
            End If
        Next
        ' Corners: each member starts where its offset edge meets the previous member's offset
        ' edge and ends where it meets the next one's.
        For I = 0 To UBound(oSegs)
            Dim oComp, NextComp As CompSegment
            oComp = oSegs(I)
            If I = 0 Then
                NextComp = oSegs(UBound(oSegs))
            Else
                NextComp = oSegs(I - 1)
            End If
            ' GetSettings returns the offset for its first argument in element 0 and for its
            ' second in element 1. The order is swapped for GetConnectionLoc, which takes the
            ' previous member first. Cut angles written into oComp survive because oComp is stored
            ' back at the end of the pass; those written into the copy NextComp are discarded.
            Settings = GetSettings(oComp, NextComp, CS, False)
            Dim CP As Single() = GetConnectionLoc(NextComp, oComp, Settings(1), Settings(0))
            CompPoint = New Point
            CompPoint.X = CP(0)
            CompPoint.Y = CP(1)
            oComp.StartPoint = CompPoint
            If I = UBound(oSegs) Then
                NextComp = oSegs(0)
            Else
                NextComp = oSegs(I + 1)
            End If
            ' The default True flag marks the joint at oComp's end with the following member.
            Settings = GetSettings(oComp, NextComp, CS)
            CP = GetConnectionLoc(oComp, NextComp, Settings(0), Settings(1))
            CompPoint = New Point
            CompPoint.X = CP(0)
            CompPoint.Y = CP(1)
            oComp.EndPoint = CompPoint
            Dim L, L1, AngleTan As Double
            If oComp.Seg.SegmentType = SegmentTypes.Line Then
                ' Line length is the corner-to-corner distance projected on the source line's
                ' direction, so a skewed pair of corners does not lengthen it. Example: direction
                ' 0 and corners (0,0) and (10,0.5) give L ≈ 10.0125, an angle difference ≈ 0.04996
                ' and a length ≈ 10.0.
                AngleTan = GetAngle(oComp.LineSeg)
                L = Math.Sqrt((oComp.EndPoint.X - oComp.StartPoint.X) ^ 2 + (oComp.EndPoint.Y - oComp.StartPoint.Y) ^ 2)
                L1 = Abs(GetAngle(oComp.StartPoint.X, oComp.StartPoint.Y, oComp.EndPoint.X, oComp.EndPoint.Y) - AngleTan)
                oComp.CompLength = L * Cos(L1)
            Else
                L = Math.Sqrt((oComp.EndPoint.X - oComp.StartPoint.X) ^ 2 + (oComp.EndPoint.Y - oComp.StartPoint.Y) ^ 2)
                ' Arc length from the chord is 2R·Asin(chord / 2R). The chord is clamped to the
                ' diameter so Asin stays in range. Example: R 10 and chord 10 give 20·π/6 ≈ 10.47.
                If (L / 2 > oComp.OSRadius) Then L = oComp.OSRadius * 2
                oComp.CompLength = oComp.OSRadius * 2 * Asin((L / 2 / oComp.OSRadius))
                ' RadSeg.EndAngle is passed as the sweep argument, matching the sweep convention.
                ' The box uses OSRadius around the source arc's centre.
                oComp.RadiusBox = GetArcWidthHeight(oComp.RadSeg.CenterX, oComp.RadSeg.CenterY, oComp.OSRadius, oComp.RadSeg.StartAngle, oComp.RadSeg.EndAngle)
            End If
            oSegs(I) = oComp
        Next
        For I = 0 To UBound(oSegs)
            ' A Head line whose ends differ in x by less than 1/32 is treated as vertical and
            ' becomes LeftSide when it runs upward or RightSide when it runs downward. This
            ' happens after the corners are found, so it affects only later calls on the same
            ' array.
            If oSegs(I).Seg.SegmentType = SegmentTypes.Line AndAlso oSegs(I).Orientation = Parametrics.StileRailDoor.Orientation.Head Then
                If oSegs(I).LineSeg.StartX + 1! / 32 > oSegs(I).LineSeg.EndX And oSegs(I).LineSeg.StartX - 1! / 32 < oSegs(I).LineSeg.EndX Then
                    If oSegs(I).LineSeg.StartY < oSegs(I).LineSeg.EndY Then
                        oSegs(I).Orientation = Parametrics.StileRailDoor.Orientation.LeftSide
                    Else
                        oSegs(I).Orientation = Parametrics.StileRailDoor.Orientation.RightSide
                    End If
                End If
            End If
        Next
        Dim Width2, Height2 As Single
        Dim LBX, LBY, UBX, UBY As Single
        ' Width and Height end as the smallest x and y, and Width2 and Height2 as the largest.
        ' Arcs contribute their RadiusBox corners and lines their offset corner points. Only
        ' element 0 receives OAWidth and OAHeight.
        For I = 0 To UBound(oSegs)
            If oSegs(I).OSRadius > 0.0! Then
                LBX = oSegs(I).RadiusBox.StartPoint.X
                LBY = oSegs(I).RadiusBox.StartPoint.Y
                UBX = oSegs(I).RadiusBox.EndPoint.X
                UBY = oSegs(I).RadiusBox.EndPoint.Y
            Else
                LBX = oSegs(I).StartPoint.X
                LBY = oSegs(I).StartPoint.Y
                UBX = oSegs(I).EndPoint.X
                UBY = oSegs(I).EndPoint.Y
            End If
            If I = 0 Then
                Width = LBX
                Height = LBY
                Width2 = UBX
                Height2 = UBY
            End If
            If Width > LBX Then Width = LBX
            If Width > UBX Then Width = UBX
            If Height2 < LBY Then Height2 = LBY
            If Height2 < UBY Then Height2 = UBY
            If Width2 < LBX Then Width2 = LBX
            If Width2 < UBX Then Width2 = UBX
            If Height > LBY Then Height = LBY
            If Height > UBY Then Height = UBY
        Next
        oSegs(0).OAWidth = Width2 - Width
        oSegs(0).OAHeight = Height2 - Height
        Return oSegs
    End Function

    ''' <summary>
    ''' Bounding box of an arc that starts at StartAngle and sweeps ArcAngle counter-clockwise.
    ''' Angles are brought into 0 to 2π by a single wrap. Each side is Center ± Radius when the arc
    ''' passes the matching direction (π left, 0 right, 3π/2 bottom, π/2 top); otherwise it comes
    ''' from the arc end nearer that direction.
    ''' </summary>
    Private Function GetArcWidthHeight(ByVal CenterX As Single, ByVal CenterY As Single, ByVal Radius As Single, ByVal StartAngle As Double, ByVal ArcAngle As Double) As RadiusBox
        Dim EndAngle As Double = StartAngle + ArcAngle
        If StartAngle < 0.0! Then StartAngle = (2 * PI) + StartAngle
        If EndAngle > (2 * PI) Then EndAngle -= (2 * PI)
        Dim LeftPos, RightPos, BottomPos, TopPos As Double
        ' Example: centre (0,0), radius 10, start π/4 and sweep π/2, so the arc ends at 3π/4. It
        ' misses π, so LeftPos uses the end nearer π, which is π/4 away: -10·Cos(π/4) ≈ -7.07. The
        ' same steps give RightPos ≈ 7.07 and BottomPos ≈ 7.07, and TopPos = 10 because the arc
        ' crosses π/2.
        Dim Angle, SAngle, EAngle As Double
        'Left Point
        If StartAngle <= PI And EndAngle >= PI Then
            LeftPos = CenterX - Radius
        Else
            SAngle = Abs(PI - StartAngle)
            EAngle = Abs(PI - EndAngle)
            If SAngle < EAngle Then
                Angle = SAngle
            Else
                Angle = EAngle
            End If
            LeftPos = CenterX - Radius * Cos(Angle)
        End If
        'Right Point
        If StartAngle >= EndAngle Then
            ' A start not below the end after wrapping means the arc crosses angle 0, so it
            ' reaches the circle's rightmost point.
            RightPos = CenterX + Radius
        Else
            If StartAngle > PI Then
                SAngle = (2 * PI) - StartAngle
            Else
                SAngle = StartAngle
            End If
            If EndAngle > PI Then
                EAngle = (2 * PI) - EndAngle
            Else
                EAngle = EndAngle
            End If
            If SAngle < EAngle Then
                Angle = SAngle
            Else
                Angle = EAngle
            End If
            RightPos = CenterX + Radius * Cos(Angle)
        End If
        'Bottom Point
        If StartAngle <= ((3 * PI) / 2) And (EndAngle > ((3 * PI) / 2) Or EndAngle < StartAngle) Then
            ' Reached when the arc starts at or before 3π/2 and either ends past it or wraps
            ' through 0.
            BottomPos = CenterY - Radius
        Else
            If StartAngle < (PI / 2) Then
                SAngle = ((PI / 2) + StartAngle)
            ElseIf StartAngle > ((3 * PI) / 2) Then
                SAngle = StartAngle - ((3 * PI) / 2)
            Else
                SAngle = ((2 * PI) - (StartAngle - (PI / 2)))
            End If
            If EndAngle < (PI / 2) Then
                EAngle = ((PI / 2) + EndAngle)
            ElseIf EndAngle > ((3 * PI) / 2) Then
                EAngle = EndAngle - ((3 * PI) / 2)
            Else
                EAngle = ((3 * PI) / 2) - EndAngle
            End If
            If SAngle < EAngle Then
                Angle = SAngle
            Else
                Angle = EAngle
            End If
            BottomPos = CenterY - Radius * Cos(Angle)
        End If
        'Top Point
        If (StartAngle <= (PI / 2) Or StartAngle > EndAngle) And EndAngle >= (PI / 2) Then
            ' Reached when the arc ends at or past π/2 and either starts at or before it or wraps
            ' through 0.
            TopPos = CenterY + Radius
        Else
            If StartAngle <= (PI / 2) Then
                SAngle = ((PI / 2) - StartAngle)
            ElseIf StartAngle >= ((3 * PI) / 2) Then
                SAngle = (((5 * PI) / 2) - StartAngle)
            Else
                SAngle = StartAngle - (PI / 2)
            End If
            If EndAngle <= (PI / 2) Then
                EAngle = ((PI / 2) - EndAngle)
            ElseIf EndAngle >= ((3 * PI) / 2) Then
                EAngle = (((5 * PI) / 2) - EndAngle)
            Else
                EAngle = EndAngle - (PI / 2)
            End If
            If SAngle < EAngle Then
                Angle = SAngle
            Else
                Angle = EAngle
            End If
            TopPos = CenterY + Radius * Cos(Angle)
        End If

        Dim LBPoint, UBPoint As New Point
        LBPoint.X = LeftPos
        LBPoint.Y = BottomPos
        Dim RBox As RadiusBox
        RBox.StartPoint = LBPoint
        UBPoint.X = RightPos
        UBPoint.Y = TopPos
        RBox.EndPoint = UBPoint
        Return RBox
    End Function
    ''' <summary>
    ''' Chooses the offsets for the two members meeting at a joint: element 0 of the result is
    ''' oCompSeg1's offset and element 1 is oCompSeg2's. The choice depends on both Orientations,
    ''' the joint angle and, where several builds exist, the ConstructionType stored in CSettings.
    ''' Each value is a ...O alone or with its matching ...T; unhandled pairs leave 0. Cut angles
    ''' are written into both ByRef arguments.
    ''' </summary>
    Private Function GetSettings(ByRef oCompSeg1 As CompSegment, ByRef oCompSeg2 As CompSegment, _
                                    ByVal CSettings As CompSettings, Optional ByVal oCompSeg1First As Boolean = True) As Single()
        Dim CT As ConstructionType
        Dim Angle As Double
        Dim Settings(1) As Single
        ' Finds which end of oCompSeg1 is at this joint. The test point is its line start or its
        ' arc's end (start plus sweep), compared within 1/32 in x and y with oCompSeg2's line end
        ' or arc start. A match selects oCompSeg1.StartAngle, otherwise EndAngle. When both
        ' members are arcs, Angle keeps its initial 0.
        If oCompSeg1.Seg.SegmentType = SegmentTypes.Line Or oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
            Dim X, Y, X1, Y1 As Double
            If oCompSeg1.Seg.SegmentType = SegmentTypes.Line Then
                X = oCompSeg1.LineSeg.StartX
                Y = oCompSeg1.LineSeg.StartY
            Else
                Angle = oCompSeg1.RadSeg.StartAngle + oCompSeg1.RadSeg.EndAngle
                X = oCompSeg1.RadSeg.CenterX + oCompSeg1.RadSeg.Radius * Cos(Angle)
                Y = oCompSeg1.RadSeg.CenterY + oCompSeg1.RadSeg.Radius * Sin(Angle)
            End If
            If oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
                X1 = oCompSeg2.LineSeg.EndX
                Y1 = oCompSeg2.LineSeg.EndY
            Else
                Angle = oCompSeg2.RadSeg.StartAngle
                X1 = oCompSeg2.RadSeg.CenterX + oCompSeg2.RadSeg.Radius * Cos(Angle)
                Y1 = oCompSeg2.RadSeg.CenterY + oCompSeg2.RadSeg.Radius * Sin(Angle)
            End If
            If X + 1 / 32 > X1 And X - 1 / 32 < X1 And Y + 1 / 32 > Y1 And Y - 1 / 32 < Y1 Then
                Angle = oCompSeg1.StartAngle
            Else
                Angle = oCompSeg1.EndAngle
            End If
        ElseIf oCompSeg1.Seg.SegmentType <> SegmentTypes.Line AndAlso oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
        End If
        Select Case oCompSeg1.Orientation
            ' Orientation None, which every outline built in this class carries, gives a Miter
            ' with SillO on both members.
            Case Parametrics.StileRailDoor.Orientation.None
                CT = ConstructionType.Miter
                Settings(0) = CSettings.SillO
                Settings(1) = CSettings.SillO
            Case Parametrics.StileRailDoor.Orientation.Sill
                Select Case oCompSeg2.Orientation
                    Case Parametrics.StileRailDoor.Orientation.Sill
                    Case Parametrics.StileRailDoor.Orientation.LeftSide, Parametrics.StileRailDoor.Orientation.RightSide
                        ' Joint angles within 1/32 of π/2 use the RectSill choice, larger angles
                        ' PolyParaSill and smaller ones PolyPointSill. The same three-way split
                        ' recurs for the side-to-sill joints below.
                        If Angle + 1 / 32 > PI / 2 And Angle - 1 / 32 < PI / 2 Then
                            ' CT is read from CSettings, and a New CompSettings leaves every such
                            ' field at Miter, the enum's first member.
                            CT = CSettings.RectSill
                            Settings(0) = CSettings.SillO
                            Select Case CT
                                Case ConstructionType.LapSideThrough
                                    Settings(1) = CSettings.SideO
                                Case ConstructionType.Miter, ConstructionType.LapSillThrough
                                    Settings(1) = CSettings.SideO + CSettings.SideT
                                Case ConstructionType.LapHeadThrough
                            End Select
                        ElseIf Angle > PI / 2 Then
                            CT = CSettings.PolyParaSill
                            Select Case CT
                                Case ConstructionType.LapSideThrough
                                    Settings(0) = CSettings.SillO
                                    Settings(1) = CSettings.SideO
                                Case ConstructionType.LapSillThrough
                                    Settings(0) = CSettings.SillO
                                    Settings(1) = CSettings.SideO + CSettings.SideT
                                Case ConstructionType.Miter
                                    Settings(0) = CSettings.SillO + CSettings.SillT
                                    Settings(1) = CSettings.SideO + CSettings.SideT
                                Case ConstructionType.LapHeadThrough
                            End Select
                        Else
                            CT = CSettings.PolyPointSill
                            Select Case CT
                                Case ConstructionType.LapSideThrough
                                    Settings(0) = CSettings.SillO + CSettings.SillT
                                    Settings(1) = CSettings.SideO
                                Case ConstructionType.LapSillThrough
                                    Settings(0) = CSettings.SillO + CSettings.SillT
                                    Settings(1) = CSettings.SideO + CSettings.SideT
                                Case ConstructionType.Miter
                                    Settings(0) = CSettings.SillO + CSettings.SillT
                                    Settings(1) = CSettings.SideO + CSettings.SideT
                            End Select
                        End If
                    Case Parametrics.StileRailDoor.Orientation.LeftStepHead 'Do nothing
                    Case Parametrics.StileRailDoor.Orientation.RightStepHead 'Do nothing
                    ' Two lines use the PolyPointSill choice; any arc uses RadEyeSill.
                    Case Parametrics.StileRailDoor.Orientation.Head
                        If (oCompSeg1.Seg.SegmentType = SegmentTypes.Line) And (oCompSeg2.Seg.SegmentType = SegmentTypes.Line) Then
                            CT = CSettings.PolyPointSill
                        Else
                            CT = CSettings.RadEyeSill
                        End If
                        Select Case CT
                            Case ConstructionType.LapHeadThrough
                                Settings(0) = CSettings.SillO + CSettings.SillT
                                Settings(1) = CSettings.HeadO
                            Case ConstructionType.LapSillThrough
                                Settings(0) = CSettings.SillO + CSettings.SillT
                                Settings(1) = CSettings.HeadO + CSettings.HeadT
                            Case ConstructionType.Miter
                                Settings(0) = CSettings.SillO + CSettings.SillT
                                Settings(1) = CSettings.HeadO + CSettings.HeadT
                        End Select
                End Select
            Case Parametrics.StileRailDoor.Orientation.LeftSide, Parametrics.StileRailDoor.Orientation.RightSide
                Select Case oCompSeg2.Orientation
                    Case Parametrics.StileRailDoor.Orientation.Sill
                        If Angle + 1 / 32 > PI / 2 And Angle - 1 / 32 < PI / 2 Then
                            CT = CSettings.RectSill
                            Select Case CT
                                Case ConstructionType.LapSideThrough
                                    Settings(0) = CSettings.SideO
                                    Settings(1) = CSettings.SillO + CSettings.SillT
                                Case ConstructionType.LapSillThrough
                                    Settings(0) = CSettings.SideO + CSettings.SideT
                                    Settings(1) = CSettings.SillO
                                Case ConstructionType.Miter
                                    Settings(0) = CSettings.SideO + CSettings.SideT
                                    Settings(1) = CSettings.SillO + CSettings.SillT
                                Case ConstructionType.LapHeadThrough
                            End Select
                        ElseIf Angle > PI / 2 Then
                            CT = CSettings.PolyParaSill
                            Select Case CT
                                Case ConstructionType.LapSideThrough
                                    Settings(0) = CSettings.SideO
                                    Settings(1) = CSettings.SillO + CSettings.SillT
                                Case ConstructionType.LapSillThrough
                                    Settings(0) = CSettings.SideO
                                    Settings(1) = CSettings.SillO
                                Case ConstructionType.Miter
                                    Settings(0) = CSettings.SideO + CSettings.SideT
                                    Settings(1) = CSettings.SillO + CSettings.SillT
                                Case ConstructionType.LapHeadThrough
                            End Select
                        Else
                            CT = CSettings.PolyPointSill
                            Select Case CT
                                Case ConstructionType.LapSideThrough
                                    Settings(0) = CSettings.SideO + CSettings.SideT
                                    Settings(1) = CSettings.SillO + CSettings.SillT
                                Case ConstructionType.LapSillThrough
                                    Settings(0) = CSettings.SideO + CSettings.SideT
                                    Settings(1) = CSettings.SillO
                                Case ConstructionType.Miter
                                    Settings(0) = CSettings.SideO + CSettings.SideT
                                    Settings(1) = CSettings.SillO + CSettings.SillT
                            End Select
                        End If
                    Case Parametrics.StileRailDoor.Orientation.LeftSide, Parametrics.StileRailDoor.Orientation.RightSide
                    Case Parametrics.StileRailDoor.Orientation.LeftStepHead
                        ' Compared exactly rather than within 1/32. A step head whose line start
                        ' coincides with the side's line end is mitred with the plain offsets;
                        ' otherwise RectHead decides.
                        If oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                            CT = ConstructionType.Miter
                            Settings(0) = CSettings.SideO
                            Settings(1) = CSettings.HeadO
                        Else
                            CT = CSettings.RectHead
                            Select Case CT
                                Case ConstructionType.LapHeadThrough
                                    Settings(0) = CSettings.SideO
                                    Settings(1) = CSettings.HeadO
                                Case ConstructionType.LapSideThrough
                                    Settings(0) = CSettings.SideO + CSettings.SideT
                                    Settings(1) = CSettings.HeadO
                                Case ConstructionType.Miter
                                    Settings(0) = CSettings.SideO + CSettings.SideT
                                    Settings(1) = CSettings.HeadO + CSettings.HeadT
                            End Select
                        End If
                    Case Parametrics.StileRailDoor.Orientation.RightStepHead
                        If oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                            CT = CSettings.RectHead
                            Select Case CT
                                Case ConstructionType.LapHeadThrough
                                    Settings(0) = CSettings.SideO + CSettings.SideT
                                    Settings(1) = CSettings.HeadO
                                Case ConstructionType.LapSideThrough
                                    Settings(0) = CSettings.SideO + CSettings.SideT
                                    Settings(1) = CSettings.HeadO + CSettings.HeadT
                                Case ConstructionType.Miter
                                    Settings(0) = CSettings.SideO + CSettings.SideT
                                    Settings(1) = CSettings.HeadO + CSettings.HeadT
                                Case ConstructionType.LapSillThrough
                            End Select
                        Else
                            CT = ConstructionType.Miter
                            Settings(0) = CSettings.SideO
                            Settings(1) = CSettings.HeadO
                        End If
                    Case Parametrics.StileRailDoor.Orientation.Head
                        ' Near-square joints between two lines use RectHead. Otherwise obtuse
                        ' joints choose between RadExtEyeSide and PolyTrapSSide, and acute ones
                        ' between RadQEyeTSide and PolyTrapTSide, depending on whether either
                        ' member is an arc.
                        If Angle + 1 / 32 > PI / 2 And Angle - 1 / 32 < PI / 2 And oCompSeg1.Seg.SegmentType = SegmentTypes.Line And oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
                            CT = CSettings.RectHead
                            Select Case CT
                                Case ConstructionType.LapHeadThrough
                                    Settings(0) = CSettings.SideO
                                    Settings(1) = CSettings.HeadO
                                Case ConstructionType.LapSideThrough
                                    Settings(0) = CSettings.SideO
                                    Settings(1) = CSettings.HeadO + CSettings.HeadT
                                Case ConstructionType.LapSillThrough
                                Case ConstructionType.Miter
                                    Settings(0) = CSettings.SideO + CSettings.SideT
                                    Settings(1) = CSettings.HeadO + CSettings.HeadT
                            End Select
                        Else
                            If Angle > PI / 2 Then
                                If oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Or oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
                                    CT = CSettings.RadExtEyeSide
                                Else
                                    CT = CSettings.PolyTrapSSide
                                End If
                                ' The radius tests are grouped, so this branch takes a joint where
                                ' either segment is the radius and the angle is within 1/32 of π.
                                If (oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Or oCompSeg2.Seg.SegmentType = SegmentTypes.Radius) And Angle + 1 / 32 > PI And Angle - 1 / 32 < PI Then 'Check if arc connection is 9 or 3
                                    CT = ConstructionType.Miter
                                    Settings(0) = CSettings.HeadO + CSettings.HeadT
                                    Settings(1) = CSettings.HeadO + CSettings.HeadT
                                Else
                                    Select Case CT
                                        Case ConstructionType.LapHeadThrough
                                            Settings(0) = CSettings.SideO
                                            Settings(1) = CSettings.HeadO
                                        Case ConstructionType.LapSideThrough
                                            Settings(0) = CSettings.SideO
                                            Settings(1) = CSettings.HeadO + CSettings.HeadT
                                        Case ConstructionType.LapSillThrough
                                        Case ConstructionType.Miter
                                            Settings(0) = CSettings.SideO + CSettings.SideT
                                            Settings(1) = CSettings.HeadO + CSettings.HeadT
                                    End Select
                                End If
                            Else
                                If oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Or oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
                                    CT = CSettings.RadQEyeTSide
                                Else
                                    CT = CSettings.PolyTrapTSide
                                End If
                                Select Case CT
                                    Case ConstructionType.LapHeadThrough
                                        Settings(0) = CSettings.SideO + CSettings.SideT
                                        Settings(1) = CSettings.HeadO
                                    Case ConstructionType.LapSideThrough
                                        Settings(0) = CSettings.SideO + CSettings.SideT
                                        Settings(1) = CSettings.HeadO + CSettings.HeadT
                                    Case ConstructionType.LapSillThrough
                                    Case ConstructionType.Miter
                                        Settings(0) = CSettings.SideO + CSettings.SideT
                                        Settings(1) = CSettings.HeadO + CSettings.HeadT
                                    Case Else
                                End Select
                            End If
                        End If
                End Select
            Case Parametrics.StileRailDoor.Orientation.Head
                Select Case oCompSeg2.Orientation
                    Case Parametrics.StileRailDoor.Orientation.Sill
                        ' Any arc selects RadEyeSill before the angle is looked at. Two lines take
                        ' RectSill when near square and PolyPointSill otherwise.
                        If oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Or oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
                            CT = CSettings.RadEyeSill
                        ElseIf Angle + 1 / 32 > PI / 2 And Angle - 1 / 32 < PI / 2 Then
                            CT = CSettings.RectSill
                        Else
                            CT = CSettings.PolyPointSill
                        End If
                        Select Case CT
                            Case ConstructionType.LapHeadThrough
                                Settings(0) = CSettings.HeadO + CSettings.HeadT
                                Settings(1) = CSettings.SillO + CSettings.SillT
                            Case ConstructionType.LapSideThrough
                                Settings(0) = CSettings.HeadO + CSettings.HeadT
                                Settings(1) = CSettings.SillO + CSettings.SillT
                            Case ConstructionType.LapSillThrough
                                Settings(0) = CSettings.HeadO + CSettings.HeadT
                                Settings(1) = CSettings.SillO
                            Case ConstructionType.Miter
                                Settings(0) = CSettings.HeadO + CSettings.HeadT
                                Settings(1) = CSettings.SillO + CSettings.SillT
                        End Select
                    Case Parametrics.StileRailDoor.Orientation.LeftSide, Parametrics.StileRailDoor.Orientation.RightSide
                        If Angle + 1 / 32 > PI / 2 And Angle - 1 / 32 < PI / 2 And oCompSeg1.Seg.SegmentType = SegmentTypes.Line And oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
                            CT = CSettings.RectHead
                            Select Case CT
                                Case ConstructionType.LapHeadThrough
                                    Settings(0) = CSettings.HeadO
                                    Settings(1) = CSettings.SideO + CSettings.SideT
                                Case ConstructionType.LapSideThrough
                                    Settings(0) = CSettings.HeadO
                                    Settings(1) = CSettings.SideO
                                Case ConstructionType.LapSillThrough
                                Case ConstructionType.Miter
                                    Settings(0) = CSettings.HeadO + CSettings.HeadT
                                    Settings(1) = CSettings.SideO + CSettings.SideT
                            End Select
                        Else
                            If Angle > PI / 2 Then
                                If oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Or oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
                                    CT = CSettings.RadExtEyeSide
                                Else
                                    CT = CSettings.PolyTrapSSide
                                End If
                                If oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Or oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
                                    Select Case CT
                                        Case ConstructionType.LapHeadThrough
                                            Settings(0) = CSettings.HeadO + CSettings.HeadT
                                            Settings(1) = CSettings.SideO + CSettings.SideT
                                        Case ConstructionType.LapSideThrough
                                            Settings(0) = CSettings.HeadO + CSettings.HeadT
                                            Settings(1) = CSettings.SideO
                                        Case ConstructionType.LapSillThrough
                                        Case ConstructionType.Miter
                                            Settings(0) = CSettings.HeadO + CSettings.HeadT
                                            Settings(1) = CSettings.SideO + CSettings.SideT
                                    End Select
                                    ' Compares with π exactly; the matching side-to-head case
                                    ' above allows 1/32.
                                    If Angle = PI Then 'Check if arc connection is 9 or 3
                                        CT = ConstructionType.Miter
                                        Settings(0) = CSettings.HeadO + CSettings.HeadT
                                        Settings(1) = CSettings.HeadO + CSettings.HeadT
                                    End If
                                Else
                                    Select Case CT
                                        Case ConstructionType.LapHeadThrough
                                            Settings(0) = CSettings.HeadO
                                            Settings(1) = CSettings.SideO + CSettings.SideT
                                        Case ConstructionType.LapSideThrough
                                            Settings(0) = CSettings.HeadO
                                            Settings(1) = CSettings.SideO
                                        Case ConstructionType.LapSillThrough
                                        Case ConstructionType.Miter
                                            Settings(0) = CSettings.HeadO + CSettings.HeadT
                                            Settings(1) = CSettings.SideO + CSettings.SideT
                                    End Select
                                End If
                            Else
                                If oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Or oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
                                    CT = CSettings.RadQEyeTSide
                                Else
                                    CT = CSettings.PolyTrapTSide
                                End If
                                Select Case CT
                                    Case ConstructionType.LapHeadThrough
                                        Settings(0) = CSettings.HeadO + CSettings.HeadT
                                        Settings(1) = CSettings.SideO + CSettings.SideT
                                    Case ConstructionType.LapSideThrough
                                        Settings(0) = CSettings.HeadO + CSettings.HeadT
                                        Settings(1) = CSettings.SideO
                                    Case ConstructionType.LapSillThrough
                                    Case ConstructionType.Miter
                                        Settings(0) = CSettings.HeadO + CSettings.HeadT
                                        Settings(1) = CSettings.SideO + CSettings.SideT
                                    Case Else
                                End Select
                            End If
                        End If
                    Case Parametrics.StileRailDoor.Orientation.LeftStepHead
                        ' A head meeting a step head is mitred. Arcs take HeadO + HeadT on both
                        ' members, lines HeadO alone.
                        CT = ConstructionType.Miter
                        If oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Or oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
                            Settings(0) = CSettings.HeadO + CSettings.HeadT
                            Settings(1) = CSettings.HeadO + CSettings.HeadT
                        Else
                            Settings(0) = CSettings.HeadO
                            Settings(1) = CSettings.HeadO
                        End If
                    Case Parametrics.StileRailDoor.Orientation.RightStepHead
                        CT = ConstructionType.Miter
                        If oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Or oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
                            Settings(0) = CSettings.HeadO + CSettings.HeadT
                            Settings(1) = CSettings.HeadO + CSettings.HeadT
                        Else
                            Settings(0) = CSettings.HeadO
                            Settings(1) = CSettings.HeadO
                        End If
                    Case Parametrics.StileRailDoor.Orientation.Head
                        If oCompSeg1.Seg.SegmentType = SegmentTypes.Radius And oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
                            ' Two arcs that continue one another end to start, compared exactly on
                            ' StartAngle plus sweep, take HeadO + HeadT on both. Otherwise
                            ' RadGothicHead applies, and under LapHeadThrough oCompSeg2 gets HeadO
                            ' alone when its centre x is at least oCompSeg1's.
                            If oCompSeg1.RadSeg.StartAngle = oCompSeg2.RadSeg.StartAngle + oCompSeg2.RadSeg.EndAngle Or oCompSeg1.RadSeg.StartAngle + oCompSeg1.RadSeg.EndAngle = oCompSeg2.RadSeg.StartAngle Then
                                Settings(0) = CSettings.HeadO + CSettings.HeadT
                                Settings(1) = CSettings.HeadO + CSettings.HeadT
                            Else
                                CT = CSettings.RadGothicHead
                                Select Case CT
                                    Case ConstructionType.LapHeadThrough
                                        If oCompSeg1.RadSeg.CenterX > oCompSeg2.RadSeg.CenterX Then
                                            Settings(0) = CSettings.HeadO + CSettings.HeadT
                                            Settings(1) = CSettings.HeadO + CSettings.HeadT
                                        Else
                                            Settings(0) = CSettings.HeadO + CSettings.HeadT
                                            Settings(1) = CSettings.HeadO
                                        End If
                                    Case ConstructionType.Miter
                                        Settings(0) = CSettings.HeadO + CSettings.HeadT
                                        Settings(1) = CSettings.HeadO + CSettings.HeadT
                                End Select
                            End If
                        ElseIf oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Or oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
                            Settings(0) = CSettings.HeadO + CSettings.HeadT
                            Settings(1) = CSettings.HeadO + CSettings.HeadT
                        Else
                            ' A horizontal line on either side, with equal start and end y,
                            ' selects PolyClipHead with HeadO + HeadT on both. Other line pairs
                            ' use PolyPointHead.
                            If oCompSeg1.LineSeg.StartY = oCompSeg1.LineSeg.EndY Or oCompSeg2.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then 'Check for Square Cut
                                CT = CSettings.PolyClipHead
                                Settings(0) = CSettings.HeadO + CSettings.HeadT
                                Settings(1) = CSettings.HeadO + CSettings.HeadT
                            Else
                                CT = CSettings.PolyPointHead
                                Select Case CT
                                    Case ConstructionType.LapHeadThrough
                                        ' Under LapHeadThrough the offsets depend on which line
                                        ' starts further left and on whether oCompSeg1's stored
                                        ' angle at that end reaches π/2.
                                        If oCompSeg1.LineSeg.StartX < oCompSeg2.LineSeg.StartX Then
                                            If oCompSeg1.EndAngle >= PI / 2 Then
                                                Settings(0) = CSettings.HeadO
                                                Settings(1) = CSettings.HeadO + CSettings.HeadT
                                            Else
                                                Settings(0) = CSettings.HeadO + CSettings.HeadT
                                                Settings(1) = CSettings.HeadO + CSettings.HeadT
                                            End If
                                        Else
                                            If oCompSeg1.StartAngle >= PI / 2 Then
                                                Settings(0) = CSettings.HeadO
                                                Settings(1) = CSettings.HeadO
                                            Else
                                                Settings(0) = CSettings.HeadO + CSettings.HeadT
                                                Settings(1) = CSettings.HeadO
                                            End If
                                        End If
                                    Case ConstructionType.LapSideThrough
                                    Case ConstructionType.LapSillThrough
                                    Case ConstructionType.Miter
                                        Settings(0) = CSettings.HeadO + CSettings.HeadT
                                        Settings(1) = CSettings.HeadO + CSettings.HeadT
                                    Case Else
                                End Select
                            End If
                        End If
                End Select
            Case Parametrics.StileRailDoor.Orientation.LeftStepHead
                Select Case oCompSeg2.Orientation
                    Case Parametrics.StileRailDoor.Orientation.Sill  'Do Nothing
                    Case Parametrics.StileRailDoor.Orientation.LeftSide
                        If oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                            CT = CSettings.RectHead
                            Select Case CT
                                Case ConstructionType.LapHeadThrough
                                    Settings(0) = CSettings.HeadO
                                    Settings(1) = CSettings.SideO + CSettings.SideT
                                Case ConstructionType.LapSideThrough
                                    Settings(0) = CSettings.HeadO + CSettings.HeadT
                                    Settings(1) = CSettings.SideO
                                Case ConstructionType.Miter
                                    Settings(0) = CSettings.HeadO + CSettings.HeadT
                                    Settings(1) = CSettings.SideO + CSettings.SideT
                                Case ConstructionType.LapSillThrough
                            End Select
                        Else
                            CT = ConstructionType.Miter
                            Settings(0) = CSettings.HeadO
                            Settings(1) = CSettings.SideO
                        End If
                    Case Parametrics.StileRailDoor.Orientation.RightSide 'Do Nothing
                    Case Parametrics.StileRailDoor.Orientation.LeftStepHead 'Do Nothing
                    Case Parametrics.StileRailDoor.Orientation.RightStepHead 'Do Nothing
                    Case Parametrics.StileRailDoor.Orientation.Head
                        CT = ConstructionType.Miter
                        Settings(0) = CSettings.HeadO
                        Settings(1) = CSettings.HeadO
                End Select
            Case Parametrics.StileRailDoor.Orientation.RightStepHead
                Select Case oCompSeg2.Orientation
                    Case Parametrics.StileRailDoor.Orientation.Sill 'Do Nothing
                    Case Parametrics.StileRailDoor.Orientation.LeftSide 'Do Nothing
                    Case Parametrics.StileRailDoor.Orientation.RightSide
                        If oCompSeg1.LineSeg.StartX = oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY = oCompSeg2.LineSeg.EndY Then
                            CT = ConstructionType.Miter
                            Settings(0) = CSettings.HeadO
                            Settings(1) = CSettings.SideO
                        Else
                            CT = CSettings.RectHead
                            Select Case CT
                                Case ConstructionType.LapHeadThrough
                                    Settings(0) = CSettings.HeadO
                                    Settings(1) = CSettings.SideO + CSettings.SideT
                                Case ConstructionType.LapSideThrough
                                    Settings(0) = CSettings.HeadO
                                    Settings(1) = CSettings.SideO
                                Case ConstructionType.Miter
                                    Settings(0) = CSettings.HeadO + CSettings.HeadT
                                    Settings(1) = CSettings.SideO + CSettings.SideT
                            End Select
                        End If
                    Case Parametrics.StileRailDoor.Orientation.LeftStepHead 'Do Nothing
                    Case Parametrics.StileRailDoor.Orientation.RightStepHead 'Do Nothing
                    Case Parametrics.StileRailDoor.Orientation.Head
                        CT = ConstructionType.Miter
                        Settings(0) = CSettings.HeadO
                        Settings(1) = CSettings.HeadO
                End Select
            ' Octagon head joints are mitred with HeadO + HeadT on both members whatever the
            ' neighbour's orientation.
            Case Parametrics.StileRailDoor.Orientation.OctagonHead
                CT = ConstructionType.Miter
                Settings(0) = CSettings.HeadO + CSettings.HeadT
                Settings(1) = CSettings.HeadO + CSettings.HeadT
        End Select
        ' Cut angles for two lines. A mitre splits the joint at π/2 - Angle/2, so a square corner
        ' gives π/4. Other builds cut by the departure from square, |Angle - π/2|, which is 0 for
        ' a square corner. When oCompSeg1's start meets oCompSeg2's end within 1/32, those two
        ' ends receive the value; otherwise oCompSeg2's start and oCompSeg1's end do.
        If oCompSeg1.Seg.SegmentType = SegmentTypes.Line And oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
            If CT = ConstructionType.Miter Then
                If oCompSeg1.LineSeg.StartX + 1! / 32 > oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartX - 1! / 32 < oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY + 1! / 32 > oCompSeg2.LineSeg.EndY And oCompSeg1.LineSeg.StartY - 1! / 32 < oCompSeg2.LineSeg.EndY Then
                    oCompSeg1.StartCutAngle = PI / 2 - (Angle / 2)
                    oCompSeg2.EndCutAngle = PI / 2 - (Angle / 2)
                Else
                    oCompSeg2.StartCutAngle = PI / 2 - (Angle / 2)
                    oCompSeg1.EndCutAngle = PI / 2 - (Angle / 2)
                End If
            Else
                If oCompSeg1.LineSeg.StartX + 1! / 32 > oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartX - 1! / 32 < oCompSeg2.LineSeg.EndX And oCompSeg1.LineSeg.StartY + 1! / 32 > oCompSeg2.LineSeg.EndY And oCompSeg1.LineSeg.StartY - 1! / 32 < oCompSeg2.LineSeg.EndY Then
                    oCompSeg1.StartCutAngle = System.Math.Abs(Angle - (PI / 2))
                    oCompSeg2.EndCutAngle = System.Math.Abs(Angle - (PI / 2))
                Else
                    oCompSeg2.StartCutAngle = System.Math.Abs(Angle - (PI / 2))
                    oCompSeg1.EndCutAngle = System.Math.Abs(Angle - (PI / 2))
                End If
            End If
        ElseIf oCompSeg1.Seg.SegmentType = SegmentTypes.Radius And oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
            ' Two arcs: a cut angle of 0 goes to whichever end of oCompSeg1 is still unset, judged
            ' by StartCutAngle against the -1 marker.
            If oCompSeg1.StartCutAngle >= 0.0! Then
                oCompSeg1.EndCutAngle = 0.0!
            Else
                oCompSeg1.StartCutAngle = 0.0!
            End If
        Else
            Dim L As Double
            Dim Multiplyer As Int32 = 1
            Dim LS As LineSegment
            Dim oCS, oCS2 As CompSegment
            Dim RS As RadiusSegment
            Dim CP, CP1 As Single()
            ReDim CP(1), CP1(1)
            ' Line meeting an arc: oCS becomes the line and oCS2 the arc. The line is reversed
            ' when oCompSeg1First is False with the line first, or True with the arc first.
            ' Multiplyer becomes -1 then, because OffsetLine shifts relative to a line's
            ' direction, so reversing it would otherwise move the offset to the other side.
            If oCompSeg1.Seg.SegmentType = SegmentTypes.Line Then
                'Orient Line Segment
                oCS = oCompSeg1
                oCS2 = oCompSeg2
                If oCompSeg1First = False Then
                    oCS.Seg = New LineSegment(oCS.LineSeg.EndX, oCS.LineSeg.EndY, oCS.LineSeg.StartX, oCS.LineSeg.StartY)
                    oCS.LineSeg = oCS.Seg
                    Multiplyer = -1
                End If
            Else
                oCS2 = oCompSeg1
                oCS = oCompSeg2
                If oCompSeg1First = True Then
                    oCS.Seg = New LineSegment(oCS.LineSeg.EndX, oCS.LineSeg.EndY, oCS.LineSeg.StartX, oCS.LineSeg.StartY)
                    oCS.LineSeg = oCS.Seg
                    Multiplyer = -1
                End If
            End If
            LS = oCS.LineSeg
            RS = oCS2.RadSeg
            ' Two points on the joint are found, one from the offsets alone and one with the ...T
            ' value added. Their distance L feeds the cut angle below.
            Select Case oCS.Orientation
                Case Parametrics.StileRailDoor.Orientation.LeftSide, Parametrics.StileRailDoor.Orientation.Head, Parametrics.StileRailDoor.Orientation.RightSide
                    Select Case CT
                        Case ConstructionType.LapHeadThrough
                            CP = GetConnectionLoc(oCS, oCS2, Multiplyer * CSettings.SideO, CSettings.HeadO)
                            CP1 = GetConnectionLoc(oCS, oCS2, Multiplyer * (CSettings.SideO + CSettings.SideT), CSettings.HeadO)
                        Case ConstructionType.LapSideThrough
                            CP = GetConnectionLoc(oCS, oCS2, Multiplyer * CSettings.SideO, CSettings.HeadO + CSettings.HeadT)
                            CP1 = GetConnectionLoc(oCS, oCS2, Multiplyer * (CSettings.SideO + CSettings.SideT), CSettings.HeadO + CSettings.HeadT)
                        Case ConstructionType.LapSillThrough
                        Case ConstructionType.Miter
                            ' A straight-through joint, with Angle exactly π, uses fixed points
                            ' (0,0) and (SideT,0), so L equals SideT.
                            If Angle = PI Then
                                CP(0) = 0.0!
                                CP(1) = 0.0!
                                CP1(0) = CSettings.SideT
                                CP1(1) = 0.0!
                            Else
                                'Point 1
                                CP = GetConnectionLoc(oCS, oCS2, Multiplyer * (CSettings.SideO + CSettings.SideT), CSettings.HeadO + CSettings.HeadT)
                                'Point 2
                                CP1 = GetConnectionLoc(oCS, oCS2, Multiplyer * CSettings.SideO, CSettings.HeadO)
                            End If
                    End Select
                ' Step heads use HeadO for the first point and HeadO + HeadT for the second, on
                ' both members.
                Case Parametrics.StileRailDoor.Orientation.LeftStepHead, Parametrics.StileRailDoor.Orientation.RightStepHead
                    CP = GetConnectionLoc(oCS, oCS2, Multiplyer * CSettings.HeadO, CSettings.HeadO)
                    CP1 = GetConnectionLoc(oCS, oCS2, Multiplyer * (CSettings.HeadO + CSettings.HeadT), CSettings.HeadO + CSettings.HeadT)
                Case Parametrics.StileRailDoor.Orientation.Sill
                    Select Case CT
                        Case ConstructionType.LapHeadThrough
                            CP = GetConnectionLoc(oCS, oCS2, Multiplyer * CSettings.SillO, CSettings.HeadO)
                            CP1 = GetConnectionLoc(oCS, oCS2, Multiplyer * (CSettings.SillO + CSettings.SillT), CSettings.HeadO)
                        Case ConstructionType.LapSideThrough
                        Case ConstructionType.LapSillThrough
                            CP = GetConnectionLoc(oCS, oCS2, Multiplyer * CSettings.SillO, CSettings.HeadO + CSettings.HeadT)
                            CP1 = GetConnectionLoc(oCS, oCS2, Multiplyer * (CSettings.SillO + CSettings.SillT), CSettings.HeadO + CSettings.HeadT)
                        Case ConstructionType.Miter
                            CP = GetConnectionLoc(oCS, oCS2, Multiplyer * (CSettings.SillO + CSettings.SillT), CSettings.HeadO + CSettings.HeadT)
                            CP1 = GetConnectionLoc(oCS, oCS2, Multiplyer * CSettings.SillO, CSettings.HeadO)
                        Case Else
                    End Select
            End Select
            ' The cut angle is Acos(T / L), with T the ...T value for oCS's orientation. Example:
            ' T 1.75 and L 2.5 give Acos(0.7) ≈ 0.7954. A T above L makes Acos return NaN, and an
            ' L of 0 gives 0.
            L = Math.Sqrt(((CP(0) - CP1(0)) ^ 2) + ((CP(1) - CP1(1)) ^ 2))
            If L > 0 Then
                Select Case oCS.Orientation
                    Case Parametrics.StileRailDoor.Orientation.Head, Parametrics.StileRailDoor.Orientation.LeftStepHead, Parametrics.StileRailDoor.Orientation.RightStepHead
                        Angle = Acos(CSettings.HeadT / L)
                    Case Parametrics.StileRailDoor.Orientation.LeftSide, Parametrics.StileRailDoor.Orientation.RightSide
                        Angle = Acos(CSettings.SideT / L)
                    Case Parametrics.StileRailDoor.Orientation.Sill
                        Angle = Acos(CSettings.SillT / L)
                End Select
            Else
                Angle = 0.0!
            End If
            ' Fills oCompSeg1's start cut angle unless it is already set, in which case the end
            ' gets the value.
            If oCompSeg1.StartCutAngle >= 0.0! Then
                oCompSeg1.EndCutAngle = Angle
            Else
                oCompSeg1.StartCutAngle = Angle
            End If
        End If
        Return Settings
    End Function
    ''' <summary>
    ''' Offsets both members, lets Fillet trim them to each other, and returns the joint as {x, y}.
    ''' A positive offset moves a line to the left of its direction and enlarges an arc's radius; a
    ''' negative one does the opposite. Two arcs that match none of the tests below leave the result
    ''' at (0, 0).
    ''' </summary>
    Private Function GetConnectionLoc(ByVal oCompSeg1 As CompSegment, ByVal oCompSeg2 As CompSegment, _
                                ByVal CompOffset1 As Single, ByVal CompOffset2 As Single) As Single()
        Dim OL(1) As LineSegment
        Dim ORS(1) As RadiusSegment
        Dim ISS(1) As ISegment
        Dim CL() As Single
        ReDim CL(1)
        ' Fills LineSeg or RadSeg from Seg when only Seg was set, because the offsets below read
        ' the typed fields.
        If oCompSeg1.Seg.SegmentType = SegmentTypes.Line Then
            If oCompSeg1.LineSeg Is Nothing Then oCompSeg1.LineSeg = oCompSeg1.Seg
        ElseIf oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Then
            If oCompSeg1.RadSeg Is Nothing Then oCompSeg1.RadSeg = oCompSeg1.Seg
        End If
        If oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
            If oCompSeg2.LineSeg Is Nothing Then oCompSeg2.LineSeg = oCompSeg2.Seg
        ElseIf oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
            If oCompSeg2.RadSeg Is Nothing Then oCompSeg2.RadSeg = oCompSeg2.Seg
        End If
        If oCompSeg1.Seg.SegmentType = SegmentTypes.Line Then
            OL(0) = OffsetLine(oCompSeg1.LineSeg, -CompOffset1)
            ISS(0) = New LineSegment(OL(0).StartX, OL(0).StartY, OL(0).EndX, OL(0).EndY)
        Else
            ORS(0) = OffsetRadius(oCompSeg1.RadSeg, -CompOffset1)
            ISS(0) = New RadiusSegment(ORS(0).Radius, ORS(0).CenterX, ORS(0).CenterY, ORS(0).StartAngle, ORS(0).EndAngle)
        End If
        If oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
            OL(1) = OffsetLine(oCompSeg2.LineSeg, -CompOffset2)
            ISS(1) = New LineSegment(OL(1).StartX, OL(1).StartY, OL(1).EndX, OL(1).EndY)
        Else
            ORS(1) = OffsetRadius(oCompSeg2.RadSeg, -CompOffset2)
            ISS(1) = New RadiusSegment(ORS(1).Radius, ORS(1).CenterX, ORS(1).CenterY, ORS(1).StartAngle, ORS(1).EndAngle)
        End If
        ' Changes the offset copies in ISS in place: lines are cut or extended to the shared
        ' point, and arcs stay as they are.
        Fillet(ISS(0), ISS(1))
        Dim LS As LineSegment
        ' With a line first, the joint is its new end; with an arc first and a line second, it is
        ' the line's new start. For two arcs: concentric arcs give the first arc's start. If the
        ' first arc's end (start plus sweep) matches the second's start within 1/32 rad, that end
        ' is used. If the second's end matches the first's start, the first's start is used.
        If ISS(0).SegmentType = SegmentTypes.Line Then
            LS = ISS(0)
            CL(0) = LS.EndX
            CL(1) = LS.EndY
        ElseIf ISS(1).SegmentType = SegmentTypes.Line Then
            LS = ISS(1)
            CL(0) = LS.StartX
            CL(1) = LS.StartY
        ElseIf (ORS(0).CenterX = ORS(1).CenterX And ORS(0).CenterY = ORS(1).CenterY) Then
            CL(0) = ORS(0).CenterX + (ORS(0).Radius * Cos(ORS(0).StartAngle))
            CL(1) = ORS(0).CenterY + (ORS(0).Radius * Sin(ORS(0).StartAngle))
        ElseIf ORS(0).StartAngle + ORS(0).EndAngle + 1! / 32 > ORS(1).StartAngle And ORS(0).StartAngle + ORS(0).EndAngle - 1! / 32 < ORS(1).StartAngle Then
            CL(0) = ORS(0).CenterX + (ORS(0).Radius * Cos(ORS(0).StartAngle + ORS(0).EndAngle))
            CL(1) = ORS(0).CenterY + (ORS(0).Radius * Sin(ORS(0).StartAngle + ORS(0).EndAngle))
        ElseIf ORS(1).StartAngle + ORS(1).EndAngle + 1! / 32 > ORS(0).StartAngle And ORS(1).StartAngle + ORS(1).EndAngle - 1! / 32 < ORS(0).StartAngle Then
            CL(0) = ORS(0).CenterX + (ORS(0).Radius * Cos(ORS(0).StartAngle))
            CL(1) = ORS(0).CenterY + (ORS(0).Radius * Sin(ORS(0).StartAngle))
        End If
        Return CL
    End Function
    ''' <summary>
    ''' Makes two offset members meet. Two lines are cut or extended to their intersection, moving
    ''' the first line's end and the second line's start. For a line and an arc, the line's end
    ''' nearer the arc is moved onto the circle. Two arcs are left unchanged.
    ''' </summary>
    Private Function Fillet(ByRef ISeg1 As ISegment, ByRef ISeg2 As ISegment) As Boolean
        Dim FilletSegs(1) As RadiusSegment
        If ISeg1.SegmentType = SegmentTypes.Line And ISeg2.SegmentType = SegmentTypes.Line Then
            Dim Line1, Line2 As LineSegment
            Dim XCoord, YCoord As Double
            Dim CP As Boolean
            Line1 = ISeg1
            Line2 = ISeg2
            ' The lines move only when GetConnectionPoint finds an intersection, so parallel lines
            ' keep their ends.
            CP = GetConnectionPoint(Line1, Line2, XCoord, YCoord)
            If CP = True Then
                Line1.EndX = XCoord
                Line1.EndY = YCoord
                Line2.StartX = XCoord
                Line2.StartY = YCoord
            End If
        ElseIf (ISeg1.SegmentType = SegmentTypes.Line And ISeg2.SegmentType = SegmentTypes.Radius) Or _
                (ISeg1.SegmentType = SegmentTypes.Radius And ISeg2.SegmentType = SegmentTypes.Line) Then
            Dim oRadius As RadiusSegment
            Dim oLine As LineSegment
            If ISeg1.SegmentType = SegmentTypes.Line Then
                oLine = ISeg1
                oRadius = ISeg2
                GetLineRadiusConnection(oLine, oRadius)
            Else
                ' With the arc first, the line is reversed so that GetLineRadiusConnection, which
                ' moves a line's end, moves this line's start. The line is then flipped back and
                ' written to ISeg2.
                Dim oTempLine As LineSegment
                oTempLine = ISeg2
                oLine = New LineSegment
                oLine.StartX = oTempLine.EndX
                oLine.StartY = oTempLine.EndY
                oLine.EndX = oTempLine.StartX
                oLine.EndY = oTempLine.StartY
                oRadius = ISeg1
                GetLineRadiusConnection(oLine, oRadius)
                oTempLine.StartX = oLine.EndX
                oTempLine.StartY = oLine.EndY
                oTempLine.EndX = oLine.StartX
                oTempLine.EndY = oLine.StartY
                ISeg2 = oTempLine
            End If
        Else
            FilletSegs(0) = ISeg1
            FilletSegs(1) = ISeg2
            If FilletSegs(0).StartAngle + FilletSegs(0).EndAngle = FilletSegs(1).StartAngle Then
                'Clockwise and Equal Angles
            Else
                If FilletSegs(1).StartAngle + FilletSegs(1).EndAngle = FilletSegs(0).StartAngle Then
                    'Clockwise and Unequal Angles
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Shifts a line sideways by oDist, positive to the right of its start-to-end direction.
    ''' Example: (0,0)–(0,10) has angle π/2, so oDist 0.5 gives (0.5,0)–(0.5,10).
    ''' </summary>
    Private Function OffsetLine(ByVal oLine As LineSegment, ByVal oDist As Single) As LineSegment
        Dim NewLineSeg As New LineSegment
        Dim Angle As Double
        Angle = GetAngle(oLine)
        NewLineSeg.StartX = oLine.StartX + (oDist * Sin(Angle))
        NewLineSeg.StartY = oLine.StartY - (oDist * Cos(Angle))
        NewLineSeg.EndX = oLine.EndX + (oDist * Sin(Angle))
        NewLineSeg.EndY = oLine.EndY - (oDist * Cos(Angle))
        Return NewLineSeg
    End Function
    ''' <summary>
    ''' Keeps the centre and angles and reduces the radius by Dist, so a negative Dist enlarges it.
    ''' </summary>
    Private Function OffsetRadius(ByVal oRadius As RadiusSegment, ByVal Dist As Single) As RadiusSegment
        Dim NewDrawSegment As New RadiusSegment
        NewDrawSegment.CenterX = oRadius.CenterX
        NewDrawSegment.CenterY = oRadius.CenterY
        NewDrawSegment.EndAngle = oRadius.EndAngle
        NewDrawSegment.Radius = oRadius.Radius - Dist
        NewDrawSegment.StartAngle = oRadius.StartAngle
        Return NewDrawSegment
    End Function
    ''' <summary>
    ''' Intersects the infinite lines through two segments and writes the point to XCoord and
    ''' YCoord. Returns True when a point is found. Two vertical lines or equal slopes find none;
    ''' the result then comes from b, which holds 0 and converts to False.
    ''' </summary>
    Private Function GetConnectionPoint(ByVal Line1 As LineSegment, ByVal Line2 As LineSegment, _
                                        ByRef XCoord As Double, ByRef YCoord As Double) As Boolean
        Dim a, b As Double
        Dim GoodConnectionPoint As Boolean
        If Line1.StartX = Line1.EndX Or Line2.StartX = Line2.EndX Then
            If Line1.StartX = Line1.EndX And Line2.StartX = Line2.EndX Then
            Else
                Dim LineSeg1, LineSeg2 As LineSegment
                ' With one line vertical, x is that line's x and y follows the other line's angle.
                ' Example: a line from (0,0) at π/4 meets x = 5 at y = 5·Tan(π/4) = 5.
                If Line1.StartX = Line1.EndX Then
                    LineSeg2 = Line1
                    LineSeg1 = Line2
                Else
                    LineSeg1 = Line1
                    LineSeg2 = Line2
                End If
                Dim A1 As Double
                A1 = GetAngle(LineSeg1)
                GoodConnectionPoint = True
                XCoord = LineSeg2.StartX
                YCoord = LineSeg1.StartY + ((XCoord - LineSeg1.StartX) * Tan(A1))
            End If
        Else
            Dim A1, A2 As Double
            ' Slopes A1 and A2 and intercepts B1 and B2 give x = (B2 - B1) / (A1 - A2). Example: y
            ' = x and y = -x + 10 meet at x = 10 / 2 = 5, y = 5.
            A1 = (Line1.EndY - Line1.StartY) / (Line1.EndX - Line1.StartX)
            A2 = (Line2.EndY - Line2.StartY) / (Line2.EndX - Line2.StartX)
            If A1 = A2 Then
            Else
                Dim B1, B2 As Double
                B1 = ((Line1.EndY - Line1.StartY) / (Line1.EndX - Line1.StartX) * (-1 * Line1.StartX)) + Line1.StartY
                B2 = ((Line2.EndY - Line2.StartY) / (Line2.EndX - Line2.StartX) * (-1 * Line2.StartX)) + Line2.StartY
                If Line1.EndX = Line1.StartX Then
                    XCoord = Line1.StartX
                ElseIf Line2.EndX = Line2.StartX Then
                    XCoord = Line2.StartX
                Else
                    XCoord = (B2 - B1) / (A1 - A2)
                End If
                If Line1.EndX = Line1.StartX Then
                    YCoord = A2 * XCoord + B2
                Else
                    YCoord = A1 * XCoord + B1
                End If
                GoodConnectionPoint = True
            End If
        End If
        If GoodConnectionPoint = True Then
            Return True
        Else
            Return b
        End If
    End Function
    ''' <summary>
    ''' Moves LineSeg's end onto RadiusSeg's circle, along the infinite line through the segment. In
    ''' the triangle of line start, centre and crossing point, A2 is the angle at the start, L1 the
    ''' start-to-centre distance and R the radius. The law of sines gives the angle at the crossing,
    ''' and the law of cosines its distance L3 from the start. The result comes back through the
    ''' ByRef LineSeg.
    ''' </summary>
    Private Function GetLineRadiusConnection(ByRef LineSeg As LineSegment, ByRef RadiusSeg As RadiusSegment) As LineSegment
        Dim DX0, DY0, DX1, DY1, R1 As Single
        Dim P(1) As Single
        Dim A(1) As Double
        Dim P0(1) As Single
        Dim A0, A1, A2, A3, L1, L2, L3, L4 As Double
        Dim A4 As Double
        ' One degree in radians, a margin that treats lines nearly tangent to the circle as
        ' tangent.
        Dim Deg As Double = PI / 180

        DX0 = LineSeg.StartX
        DY0 = LineSeg.StartY
        A0 = GetAngle(LineSeg)
        DX1 = RadiusSeg.CenterX
        DY1 = RadiusSeg.CenterY
        R1 = RadiusSeg.Radius
        L2 = R1
        L1 = Sqrt(((DX0 - DX1) ^ 2) + ((DY0 - DY1) ^ 2))
        A4 = GetAngle(DX0, DY0, DX1, DY1)
        A2 = Abs(A4 - A0)
        ' Folds the angle between the line and the direction to the centre into 0 to π.
        If A2 > PI Then A2 = (PI * 2) - A2
        ' When the line misses or nearly touches the circle, the angle at the crossing is set to
        ' π/2, the tangent case, instead of taking Asin of a value at or above 1.
        If (((L1 * Sin(A2)) / L2) + Deg) >= 1 Then
            A3 = PI / 2
            A1 = PI - A3 - A2
            L3 = Sqrt(((L1 ^ 2) + (L2 ^ 2)) - (2 * L1 * L2 * Cos(A1)))
        Else
            ' Otherwise both crossings are computed, from A3 and its supplement π - A3, and the
            ' one nearer the line's original end is kept. Example: start (0,0), direction 0,
            ' centre (10,0), radius 4. A2 = 0 gives distances 14 and 6, so an end at (8,0) moves
            ' to (6,0).
            A3 = Asin((L1 * Sin(A2)) / L2)
            A1 = PI - A3 - A2
            L3 = Sqrt(((L1 ^ 2) + (L2 ^ 2)) - (2 * L1 * L2 * Cos(A1)))
            P0(0) = DX0 + (L3 * Cos(A0))
            P0(1) = DY0 + (L3 * Sin(A0))
            A(0) = Sqrt(((P0(0) - LineSeg.EndX) ^ 2) + ((P0(1) - LineSeg.EndY) ^ 2))
            A3 = PI - A3
            A1 = PI - A3 - A2
            L4 = Sqrt(((L1 ^ 2) + (L2 ^ 2)) - (2 * L1 * L2 * Cos(A1)))
            P(0) = DX0 + (L4 * Cos(A0))
            P(1) = DY0 + (L4 * Sin(A0))
            A(1) = Sqrt(((P(0) - LineSeg.EndX) ^ 2) + ((P(1) - LineSeg.EndY) ^ 2))
            If A(1) < A(0) Then L3 = L4
        End If
        P0(0) = DX0 + (L3 * Cos(A0))
        P0(1) = DY0 + (L3 * Sin(A0))
        LineSeg.EndX = P0(0)
        LineSeg.EndY = P0(1)
        Return Nothing
    End Function
    ''' <summary>
    ''' Direction of a line from its start point to its end point.
    ''' </summary>
    Private Function GetAngle(ByVal oLine As LineSegment) As Double
        Dim Angle As Double
        Angle = GetAngle(oLine.StartX, oLine.StartY, oLine.EndX, oLine.EndY)
        Return Angle
    End Function
    ''' <summary>
    ''' Direction from the first point to the second, counter-clockwise from the positive x axis, in
    ''' 0 to 2π. Points whose x values agree to 8 decimals count as vertical: π/2 when the second is
    ''' higher, otherwise 3π/2, which includes identical points. Example: (0,0) to (-1,-1) gives π +
    ''' π/4 = 5π/4.
    ''' </summary>
    Private Function GetAngle(ByVal TempStartX As Single, ByVal TempStartY As Single, ByVal TempEndX As Single, ByVal TempEndY As Single) As Double
        Dim Alpha As Double
        If (Math.Round(TempStartX, 8) = Math.Round(TempEndX, 8)) Then
            If TempStartY < TempEndY Then Alpha = PI / 2 Else Alpha = PI * 3 / 2
            GoTo 1
        End If
        Alpha = System.Math.Atan(Math.Abs((TempStartY - TempEndY) / (TempStartX - TempEndX)))
        If TempStartX < TempEndX Then
            ' A rightward horizontal line yields 2π - 0 = 2π here. The labelled lines below
            ' subtract 2π until the value is below 2π, turning it into 0.
            If TempStartY < TempEndY Then Alpha = Alpha Else Alpha = Math.PI * 2 - Alpha
        Else
            If TempStartY < TempEndY Then Alpha = Math.PI - Alpha Else Alpha = Math.PI + Alpha
        End If
        GoTo 1
0:      Alpha -= Math.PI * 2
1:      If (Alpha >= Math.PI * 2) Then GoTo 0
        Return Alpha
    End Function
#Region "Structures"
    ''' <summary>
    ''' One member of an outline. Seg is the source edge and LineSeg or RadSeg its typed view.
    ''' StartAngle and EndAngle are the interior joint angles from CalcCompLengths, the cut angles
    ''' hold -1 until GetSettings sets them, and StartPoint and EndPoint are the offset corners.
    ''' OSRadius is positive only for arcs, and only element 0 gets OAWidth and OAHeight.
    ''' </summary>
    Structure CompSegment
        Public SegList As SegmentList
        Public Seg As ISegment
        Public Orientation As Orientation
        Public LineSeg As LineSegment
        Public RadSeg As RadiusSegment
        Public StartAngle, EndAngle, StartCutAngle, EndCutAngle As Double
        Public StartPoint, EndPoint As Point
        Public CompLength As Double
        Public OSRadius, ISRadius, OAWidth, OAHeight As Single
        Public RadiusBox As RadiusBox
    End Structure
    ''' <summary>
    ''' Per-call settings for CalcCompLengths. The ...O values are used as offsets, with the
    ''' matching ...T values added where GetSettings calls for it. The ConstructionType fields pick
    ''' the build for each kind of joint and are all Miter in a New CompSettings.
    ''' </summary>
    Structure CompSettings
        Dim SillO As Single
        Dim SideO As Single
        Dim HeadO As Single
        Dim SillT As Single
        Dim SideT As Single
        Dim HeadT As Single
        Dim RectSill, RectHead As ConstructionType
        Dim PolyPointHead, PolyPointSill, PolyTrapSSide, PolyTrapTSide, PolyClipHead As ConstructionType
        Dim PolyParaSill, PolyParaHead As ConstructionType
        Dim RadSill, RadEyeSill, RadQEyeTSide, RadExtEyeSide, RadGothicHead As ConstructionType
    End Structure
    ''' <summary>
    ''' Miter is member 0, the value every unset ConstructionType field holds.
    ''' </summary>
    Enum ConstructionType
        Miter
        LapSillThrough
        LapHeadThrough
        LapSideThrough
    End Enum
    ''' <summary>
    ''' None is member 0, so every CompSegment built in this class carries None. CalcCompLengths
    ''' reclassifies only Head lines, to LeftSide or RightSide.
    ''' </summary>
    Enum Orientation
        None
        Sill
        LeftSide
        Head
        RightSide
        LeftStepHead
        RightStepHead
        OctagonHead
    End Enum
    ''' <summary>
    ''' Axis-aligned box from GetArcWidthHeight: StartPoint is the lower-left corner and EndPoint
    ''' the upper-right.
    ''' </summary>
    Structure RadiusBox
        Public StartPoint, EndPoint As Point
    End Structure
    ''' <summary>
    ''' Bounds of one opening, stile or rail. Openings and stiles also carry their outline in oSegs;
    ''' rails are drawn from the bounds alone and get no outline.
    ''' </summary>
    Structure StileRail
        Public StartX, StartY, EndX, EndY, Width, Height As Single
        Public oSegs() As CompSegment
    End Structure
#End Region
End Class
