' Builds the surround band that runs around a glass opening, either as filled draw regions on a
' render layer or as a list of grille bars, and holds the shape helpers those routines use. Each
' surround routine asks CalcCompLengths for two offset copies of the opening's edges. The inner
' ring is set by the negated offsets and the outer ring by width minus offset. The routine then
' joins each inner edge with its outer partner into a closed piece. On the bar path,
' GetCompSegments first tags edges with a side, so the offsets can differ per side, and GetAngle
' gives the edge directions used to pair straight edges.
Imports WeltaRia.ParadigmLog
Imports WeltaRia.CheckMethods
Imports WeltaRia.ErrorCheckMethods
Imports WeltaRia.Structures
Imports System.Drawing
Imports WeltaRia.GrillePattern.GP12
Imports WeltaRia.GrillePattern.Calculations

Partial Public Class GP12
    Inherits clsGrillePattern

#Region "Surround Drawing Methods"
    ''' <summary>
    ''' Draws one filled region per edge of the inner ring. When a Glass is given, it also sets the
    ''' Glass's DO bounds and appends the inner ring's edges to its DOSegments. Example with offset
    ''' 0.5 and width 1 on every side: the inner ring is computed with -0.5 and the outer ring with
    ''' 1 - 0.5 = 0.5, so each region is a band 1 wide measured across the original edges.
    ''' </summary>
    Private Sub DrawSurround(ByVal oSegs() As CompSegment, ByRef oLayer As DorroTo.RenderControl.Primes.LayerContainer, ByRef oFill As DorroTo.RenderControl.Primes.PrimeFill, ByVal SurroundSillOffsetfromDLO As Single, ByVal SurroundSideOffsetfromDLO As Single, ByVal SurroundHeadOffsetfromDLO As Single, ByVal SurroundSillWidth As Single, ByVal SurroundSideWidth As Single, ByVal SurroundHeadWidth As Single, Optional ByVal oGlass As Glass = Nothing)
        Dim i As Integer
        Dim dblStartAngle As Double
        Dim CS As CompSettings

        ' The inner ring uses the negated offsets, and both sides share the one side offset.
        CS.HeadO = -SurroundHeadOffsetfromDLO
        CS.LeftSideO = -SurroundSideOffsetfromDLO
        CS.RightSideO = -SurroundSideOffsetfromDLO
        CS.SillO = -SurroundSillOffsetfromDLO
        Dim tmpsync As DorroTo.RenderControl.Primes.DrawRegion
        Dim newsegs() As CompSegment
        Dim dblSweepAngle As Double
        Dim dblEndAng As Double
        Dim TempSeg() As CompSegment
        Dim TempSeg2() As CompSegment
        TempSeg2 = CalcCompLengths(oSegs, CS)
        For i = 0 To UBound(TempSeg2)
            ' ReDim Preserve grows TempSeg by one slot per pass, so it ends with the same length
            ' as TempSeg2 and the same edge order.
            ReDim Preserve TempSeg(i)

            TempSeg(i).EndPoint = New Point
            TempSeg(i).StartPoint = New Point

            TempSeg(i).JoineryEndAngle = TempSeg2(i).JoineryEndAngle
            TempSeg(i).EndPoint.X = TempSeg2(i).EndPoint.X
            TempSeg(i).EndPoint.Y = TempSeg2(i).EndPoint.Y
            TempSeg(i).ISRadius = TempSeg2(i).ISRadius
            TempSeg(i).Orientation = TempSeg2(i).Orientation
            TempSeg(i).OSRadius = TempSeg2(i).OSRadius
            TempSeg(i).JoineryStartAngle = TempSeg2(i).JoineryStartAngle
            TempSeg(i).StartPoint.X = TempSeg2(i).StartPoint.X
            TempSeg(i).StartPoint.Y = TempSeg2(i).StartPoint.Y
            TempSeg(i).RadiusEndAngle = TempSeg2(i).RadiusEndAngle
            TempSeg(i).RadiusStartAngle = TempSeg2(i).RadiusStartAngle
            TempSeg(i).RadiusSweepAngle = TempSeg2(i).RadiusSweepAngle
            TempSeg(i).LineSeg = TempSeg2(i).LineSeg
            TempSeg(i).RadSeg = TempSeg2(i).RadSeg

        Next
        ' Only the first entry carries the overall box values. They are read from index 0 alone
        ' when they are handed to the Glass below.
        TempSeg(0).OAWidth = TempSeg2(0).OAWidth
        TempSeg(0).OAHeight = TempSeg2(0).OAHeight
        TempSeg(0).OAStartX = TempSeg2(0).OAStartX
        TempSeg(0).OAStartY = TempSeg2(0).OAStartY


        ' When CalcCompLengths returned a different segment count, oSegs is replaced here by the
        ' inner ring; the caller's variable keeps its own segments. The outer ring below is then
        ' offset by the width alone from that inner ring rather than from the original segments.
        If UBound(oSegs) = UBound(TempSeg2) Then
            ' With matching counts, the outer ring is measured from the original edges, so width
            ' minus offset puts it exactly one width beyond the inner ring: offset 0.25 and width
            ' 1 give -0.25 and 0.75.
            CS.HeadO = SurroundHeadWidth - SurroundHeadOffsetfromDLO
            CS.LeftSideO = SurroundSideWidth - SurroundSideOffsetfromDLO
            CS.RightSideO = SurroundSideWidth - SurroundSideOffsetfromDLO
            CS.SillO = SurroundSillWidth - SurroundSillOffsetfromDLO
        Else
            CS.HeadO = SurroundHeadWidth
            CS.LeftSideO = SurroundSideWidth
            CS.RightSideO = SurroundSideWidth
            CS.SillO = SurroundSillWidth
            oSegs = TempSeg2

        End If
        ' newsegs is the outer ring. It is paired with TempSeg purely by index, so the two arrays
        ' must list their edges in the same order.
        newsegs = CalcCompLengths(oSegs, CS)
        ' The Glass takes the inner ring's overall box, read from TempSeg(0), as its DO start,
        ' width and height.
        If Not oGlass Is Nothing Then
            oGlass.DOStartX = TempSeg(0).OAStartX
            oGlass.DOStartY = TempSeg(0).OAStartY
            oGlass.DOWidth = TempSeg(0).OAWidth
            oGlass.DOHeight = TempSeg(0).OAHeight
        End If
        For i = 0 To UBound(TempSeg)
            If Not TempSeg Is Nothing And Not newsegs Is Nothing Then
                ' Regions are built only when newsegs has at least as many entries as TempSeg.
                ' With fewer, no region is drawn for any edge; with more, the extra outer edges
                ' are ignored.
                If newsegs.Length > UBound(TempSeg) And TempSeg.Length > UBound(TempSeg) Then
                    ' Each edge gets its own DrawRegion on the shared fill, and that region is
                    ' added to the layer at the end of the pass.
                    tmpsync = New DorroTo.RenderControl.Primes.DrawRegion(oFill)
                    ' For a curved edge, the outline runs along the outer arc forward from its
                    ' start angle and crosses to the inner arc's end. It then goes back along the
                    ' inner arc with a negated sweep and crosses to the outer arc's start, which
                    ' closes the band.
                    If TempSeg(i).OSRadius > 0 Then
                        newsegs(i).RadSeg.Radius = newsegs(i).OSRadius
                        TempSeg(i).RadSeg.Radius = TempSeg(i).OSRadius
                        dblEndAng = newsegs(i).RadiusEndAngle
                        dblStartAngle = newsegs(i).RadiusStartAngle
                        dblSweepAngle = newsegs(i).RadiusSweepAngle
                        tmpsync.AddArc(newsegs(i).RadSeg.CenterX, newsegs(i).RadSeg.CenterY, newsegs(i).OSRadius, CSng(dblStartAngle), CSng(dblSweepAngle))
                        tmpsync.AddLine(newsegs(i).EndPoint.X, newsegs(i).EndPoint.Y, TempSeg(i).EndPoint.X, TempSeg(i).EndPoint.Y)
                        ' These reassignments also feed the Glass call below, so the arc added to
                        ' DOSegments uses the inner edge's start angle and sweep, not the outer
                        ' edge's.
                        dblEndAng = TempSeg(i).RadiusEndAngle
                        dblStartAngle = TempSeg(i).RadiusStartAngle
                        dblSweepAngle = TempSeg(i).RadiusSweepAngle
                        tmpsync.AddArc(TempSeg(i).RadSeg.CenterX, TempSeg(i).RadSeg.CenterY, TempSeg(i).OSRadius, CSng(dblEndAng), CSng(-dblSweepAngle))
                        tmpsync.AddLine(TempSeg(i).StartPoint.X, TempSeg(i).StartPoint.Y, newsegs(i).StartPoint.X, newsegs(i).StartPoint.Y)
                        If Not oGlass Is Nothing Then
                            oGlass.DOSegments.AddRadiusSegment(TempSeg(i).RadSeg.Radius, TempSeg(i).RadSeg.CenterX, TempSeg(i).RadSeg.CenterY, CSng(dblStartAngle), CSng(dblSweepAngle))
                        End If
                    Else
                        If Not newsegs Is Nothing Then
                            ' For a straight edge, four lines trace outer start to outer end,
                            ' across to the inner end, back to the inner start, and across to the
                            ' outer start.
                            tmpsync.AddLine(newsegs(i).StartPoint.X, newsegs(i).StartPoint.Y, newsegs(i).EndPoint.X, newsegs(i).EndPoint.Y)
                            tmpsync.AddLine(newsegs(i).EndPoint.X, newsegs(i).EndPoint.Y, TempSeg(i).EndPoint.X, TempSeg(i).EndPoint.Y)
                            tmpsync.AddLine(TempSeg(i).EndPoint.X, TempSeg(i).EndPoint.Y, TempSeg(i).StartPoint.X, TempSeg(i).StartPoint.Y)
                            tmpsync.AddLine(TempSeg(i).StartPoint.X, TempSeg(i).StartPoint.Y, newsegs(i).StartPoint.X, newsegs(i).StartPoint.Y)
                        End If
                        If Not oGlass Is Nothing Then
                            ' Only the inner edge is appended, so the Glass's DOSegments gain the
                            ' inner ring edge by edge in the same order as the drawn regions.
                            oGlass.DOSegments.AddLineSegment(TempSeg(i).StartPoint.X, TempSeg(i).StartPoint.Y, TempSeg(i).EndPoint.X, TempSeg(i).EndPoint.Y)
                        End If
                    End If
                    oLayer.AddPrime(tmpsync)
                End If
            End If
        Next

    End Sub

    Private Function DrawSurround(ByVal oGlass As Glass, ByVal SurroundSillOffset As Single, ByVal SurroundSideOffset As Single, ByVal SurroundHeadOffset As Single, _
        ByVal SurroundSillWidth As Single, ByVal SurroundSideWidth As Single, ByVal SurroundHeadWidth As Single, Optional ByRef ISSurround As SegmentList = Nothing) As GrilleBarList
        ' Runs the list-based overload on the Glass's DOSegments and GlassShape. ISSurround is
        ' passed on by reference, so a list given by the caller is replaced by the surround ring.
        Return DrawSurround(oGlass.DOSegments, oGlass.GlassShape, SurroundSillOffset, SurroundSideOffset, SurroundHeadOffset, SurroundSillWidth, SurroundSideWidth, SurroundHeadWidth, ISSurround)
    End Function

    ''' <summary>
    ''' Returns one Surround grille bar for each inner edge that finds a partner in the outer ring,
    ''' and fills ISSurround when the caller passes a list. Inner and outer edges are paired by
    ''' geometry rather than by index, so the pairing does not depend on both rings listing edges in
    ''' the same order. Straight edges become four-line quadrilaterals. Curved edges become an outer
    ''' arc, an inner arc and two joining lines, or two whole rings for a full circle.
    ''' </summary>
    Private Function DrawSurround(ByVal oSegList As SegmentList, ByVal Shape As WindowTypes, ByVal SurroundSillOffset As Single, ByVal SurroundSideOffset As Single, ByVal SurroundHeadOffset As Single, _
        ByVal SurroundSillWidth As Single, ByVal SurroundSideWidth As Single, ByVal SurroundHeadWidth As Single, Optional ByRef ISSurround As SegmentList = Nothing) As GrilleBarList
        Dim i As Integer
        Dim oBars As New GrilleBarList
        Dim oCompSegs(oSegList.Count - 1) As CompSegment
        ' FacingTypes.None makes every facing-dependent shape take its non-Left side assignment.
        ' If oCompSegs is Nothing, no work is done, the empty bar list is returned and ISSurround
        ' is left as given.
        oCompSegs = GetCompSegments(oSegList, Shape, FacingTypes.None)
        Dim CS As CompSettings
        Dim dblStartAngle As Double
        Dim ISSegs() As CompSegment
        If Not oCompSegs Is Nothing Then
            ' This overload sets a single SideO for both sides, whereas the Sub above sets
            ' LeftSideO and RightSideO separately.
            CS.HeadO = -SurroundHeadOffset
            CS.SideO = -SurroundSideOffset
            CS.SillO = -SurroundSillOffset
            Dim iMatch As Integer
            Dim OSSegs() As CompSegment
            Dim dblEndAng As Double
            Dim dblSweepAngle As Double
            Dim TempSegs() As CompSegment = CalcCompLengths(oCompSegs, CS)
            Dim j As Integer
            Dim oBar As GrilleBar
            Dim dblOSAngle As Double
            Dim dblISAngle As Double
            Dim oISList As SegmentList
            Dim SourceSegs() As CompSegment
            Dim oRad As RadiusSegment
            ' ISSegs is a field-by-field copy of the inner ring. If CalcCompLengths gave Nothing,
            ' ISSegs stays Nothing and no bars are built.
            If Not IsNothing(TempSegs) Then
                For i = 0 To UBound(TempSegs)
                    ReDim Preserve ISSegs(i)

                    ISSegs(i).EndPoint = New Point
                    ISSegs(i).StartPoint = New Point

                    ISSegs(i).JoineryEndAngle = TempSegs(i).JoineryEndAngle
                    ISSegs(i).EndPoint.X = TempSegs(i).EndPoint.X
                    ISSegs(i).EndPoint.Y = TempSegs(i).EndPoint.Y
                    ISSegs(i).ISRadius = TempSegs(i).ISRadius
                    ISSegs(i).Orientation = TempSegs(i).Orientation
                    ISSegs(i).OSRadius = TempSegs(i).OSRadius
                    ISSegs(i).JoineryStartAngle = TempSegs(i).JoineryStartAngle
                    ISSegs(i).StartPoint.X = TempSegs(i).StartPoint.X
                    ISSegs(i).StartPoint.Y = TempSegs(i).StartPoint.Y
                    ISSegs(i).RadiusEndAngle = TempSegs(i).RadiusEndAngle
                    ISSegs(i).RadiusStartAngle = TempSegs(i).RadiusStartAngle
                    ISSegs(i).RadiusSweepAngle = TempSegs(i).RadiusSweepAngle
                    ISSegs(i).LineSeg = TempSegs(i).LineSeg
                    ISSegs(i).RadSeg = TempSegs(i).RadSeg
                Next
            End If
            ' Starting from a new CompSettings leaves every field other than the three set here at
            ' its default. The outer ring is then computed from the original edges, not from the
            ' inner ring.
            CS = New CompSettings
            CS.HeadO = SurroundHeadWidth - SurroundHeadOffset
            CS.SideO = SurroundSideWidth - SurroundSideOffset
            CS.SillO = SurroundSillWidth - SurroundSillOffset
            ' Worked example: offset 0.5 and width 1.5 give inner settings of -0.5 and outer
            ' settings of 1.0, so the band is 1.5 across.
            OSSegs = CalcCompLengths(oCompSegs, CS)
            If Not IsNothing(ISSegs) Then
                For i = 0 To UBound(ISSegs)
                    oBar = New GrilleBar
                    ' iMatch stays -1 when no partner is found, and such an inner edge produces no
                    ' bar.
                    iMatch = -1
                    If ISSegs(i).OSRadius > 0 Then
                        'Find the outer arc that shares the center of the inner arc
                        For j = 0 To UBound(OSSegs)
                            ' Centers must agree within 0.015625 on each axis, so centers 0.01
                            ' apart still pair while centers 0.02 apart do not. The first outer
                            ' arc that qualifies is taken.
                            If OSSegs(j).OSRadius > 0 AndAlso Math.Abs(ISSegs(i).RadSeg.CenterX - OSSegs(j).RadSeg.CenterX) <= 0.015625 AndAlso Math.Abs(ISSegs(i).RadSeg.CenterY - OSSegs(j).RadSeg.CenterY) <= 0.015625 Then
                                iMatch = j
                                Exit For
                            End If
                        Next
                    Else
                        'Find the outer line that runs at the same angle as the inner line
                        dblISAngle = GetAngle(ISSegs(i).LineSeg)
                        ' The first outer straight edge whose direction is close enough wins, so
                        ' when two outer edges run the same way, the earlier one is used.
                        For j = 0 To UBound(OSSegs)
                            If Not OSSegs(j).OSRadius > 0 Then
                                dblOSAngle = GetAngle(OSSegs(j).LineSeg)
                                ' The tolerance is 0.15625 radians, about 9 degrees. Angles
                                ' wrap around, so 0.05 and 6.25 count as the same direction.
                                ' GetAngle gives direction, so edges running opposite ways never
                                ' match each other.
                                If Math.Abs(dblISAngle - dblOSAngle) <= 0.15625 OrElse Math.Abs(dblISAngle - dblOSAngle) >= 2 * Math.PI - 0.15625 Then
                                    iMatch = j
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                    If iMatch >= 0 And iMatch <= UBound(OSSegs) Then
                        ' An edge is treated as curved when both paired entries have a RadSeg.
                        ' Otherwise it falls to the straight branch, which needs both LineSeg
                        ' objects.
                        If Not ISSegs(i).RadSeg Is Nothing And Not OSSegs(iMatch).RadSeg Is Nothing Then
                            ' Arcs whose outer radius equals the inner one within 0.0001 give no
                            ' band. For example, radius 10 against 10.00005 is skipped, and the
                            ' bar, having no segments, is dropped below.
                            If Not Math.Abs(OSSegs(iMatch).OSRadius - ISSegs(i).OSRadius) < 0.0001 Then
                                OSSegs(iMatch).RadSeg.Radius = OSSegs(iMatch).OSRadius
                                ISSegs(i).RadSeg.Radius = ISSegs(i).OSRadius
                                dblEndAng = OSSegs(iMatch).RadiusEndAngle
                                dblStartAngle = OSSegs(iMatch).RadiusStartAngle
                                dblSweepAngle = OSSegs(iMatch).RadiusSweepAngle
                                ' The bar's center and radius come from the outer arc, with EndRad
                                ' receiving the outer start angle and StartRad the outer end
                                ' angle. DrawStart and DrawEnd come from the inner edge.
                                oBar.CenterX = OSSegs(iMatch).RadSeg.CenterX
                                oBar.CenterY = OSSegs(iMatch).RadSeg.CenterY
                                oBar.EndRad = CSng(dblStartAngle)
                                oBar.Radius = OSSegs(iMatch).RadSeg.Radius
                                oBar.StartRad = CSng(dblEndAng)
                                oBar.DrawEndX = ISSegs(i).EndPoint.X
                                oBar.DrawEndY = ISSegs(i).EndPoint.Y
                                oBar.DrawStartX = ISSegs(i).StartPoint.X
                                oBar.DrawStartY = ISSegs(i).StartPoint.Y
                                'A full circle is drawn as two complete rings
                                If Math.Abs(dblStartAngle) < Math.PI / 180 AndAlso Math.Abs(dblSweepAngle - 2 * Math.PI) < Math.PI / 180 Then
                                    oBar.GrilleBarSegments.Add(New RadiusSegment(OSSegs(iMatch).OSRadius, OSSegs(iMatch).RadSeg.CenterX, OSSegs(iMatch).RadSeg.CenterY, 0.0F, 6.28144F))
                                    oBar.GrilleBarSegments.Add(New RadiusSegment(ISSegs(i).ISRadius, ISSegs(i).RadSeg.CenterX, ISSegs(i).RadSeg.CenterY, 0.0F, 6.28144F))
                                End If
                                ' Any other arc gets the closed outline. It runs along the outer
                                ' arc forward, then a line to the inner end, then the inner arc
                                ' backward from its end angle with the negated sweep, then a line
                                ' back to the outer start.
                                If oBar.GrilleBarSegments.Count = 0 Then
                                    oBar.GrilleBarSegments.Add(New RadiusSegment(OSSegs(iMatch).OSRadius, OSSegs(iMatch).RadSeg.CenterX, OSSegs(iMatch).RadSeg.CenterY, CSng(dblStartAngle), CSng(dblSweepAngle)))
                                    oBar.GrilleBarSegments.Add(New LineSegment(OSSegs(iMatch).EndPoint.X, OSSegs(iMatch).EndPoint.Y, ISSegs(i).EndPoint.X, ISSegs(i).EndPoint.Y))
                                    ' The angle variables are reloaded from the inner edge so the
                                    ' reversed inner arc uses its own angles rather than the outer
                                    ' arc's.
                                    dblEndAng = ISSegs(i).RadiusEndAngle
                                    dblStartAngle = ISSegs(i).RadiusStartAngle
                                    dblSweepAngle = ISSegs(i).RadiusSweepAngle
                                    oBar.GrilleBarSegments.Add(New RadiusSegment(ISSegs(i).ISRadius, ISSegs(i).RadSeg.CenterX, ISSegs(i).RadSeg.CenterY, CSng(dblEndAng), CSng(-dblSweepAngle)))
                                    oBar.GrilleBarSegments.Add(New LineSegment(ISSegs(i).StartPoint.X, ISSegs(i).StartPoint.Y, OSSegs(iMatch).StartPoint.X, OSSegs(iMatch).StartPoint.Y))
                                End If
                            End If
                        ElseIf Not ISSegs(i).LineSeg Is Nothing And Not OSSegs(iMatch).LineSeg Is Nothing Then
                            ' For a straight edge, DrawStart and DrawEnd follow the inner line,
                            ' and four lines trace the quadrilateral through outer start, outer
                            ' end, inner end and inner start.
                            oBar.DrawStartX = ISSegs(i).LineSeg.StartX
                            oBar.DrawStartY = ISSegs(i).LineSeg.StartY
                            oBar.DrawEndX = ISSegs(i).LineSeg.EndX
                            oBar.DrawEndY = ISSegs(i).LineSeg.EndY
                            oBar.GrilleBarSegments.Add(New LineSegment(OSSegs(iMatch).StartPoint.X, OSSegs(iMatch).StartPoint.Y, OSSegs(iMatch).EndPoint.X, OSSegs(iMatch).EndPoint.Y))
                            oBar.GrilleBarSegments.Add(New LineSegment(OSSegs(iMatch).EndPoint.X, OSSegs(iMatch).EndPoint.Y, ISSegs(i).EndPoint.X, ISSegs(i).EndPoint.Y))
                            oBar.GrilleBarSegments.Add(New LineSegment(ISSegs(i).EndPoint.X, ISSegs(i).EndPoint.Y, ISSegs(i).StartPoint.X, ISSegs(i).StartPoint.Y))
                            oBar.GrilleBarSegments.Add(New LineSegment(ISSegs(i).StartPoint.X, ISSegs(i).StartPoint.Y, OSSegs(iMatch).StartPoint.X, OSSegs(iMatch).StartPoint.Y))
                        End If
                        oBar.GrilleBarType = GrilleBarTypes.Surround
                        ' Bars left without segments, such as equal-radius arcs, are not added to
                        ' the result.
                        If oBar.GrilleBarSegments.Count > 0 Then
                            oBars.Add(oBar)
                        End If
                    End If
                Next
            End If
            ' ISSurround is filled only when the caller passes a list; the default Nothing skips
            ' this step. The list passed in is replaced by a new one, not appended to.
            If Not ISSurround Is Nothing Then
                oISList = New SegmentList
                ' The chosen ring is the one with the smaller side setting, because a negative
                ' side width puts the outer ring's setting below the inner ring's. Example: offset
                ' 0.5 and width -1 give -1.5 against -0.5, so OSSegs is used.
                If SurroundSideWidth < 0 Then
                    SourceSegs = OSSegs
                Else
                    SourceSegs = ISSegs
                End If
                If Not IsNothing(SourceSegs) Then
                    For i = 0 To UBound(SourceSegs)
                        If SourceSegs(i).OSRadius > 0 Then
                            dblEndAng = SourceSegs(i).RadiusEndAngle
                            dblStartAngle = SourceSegs(i).RadiusStartAngle
                            dblSweepAngle = SourceSegs(i).RadiusSweepAngle
                            ' Each arc is rebuilt with OSRadius as its radius and a start angle of
                            ' its end angle minus its sweep.
                            oRad = New RadiusSegment(SourceSegs(i).OSRadius, SourceSegs(i).RadSeg.CenterX, SourceSegs(i).RadSeg.CenterY, CSng(dblEndAng - dblSweepAngle), CSng(dblSweepAngle))
                            ' When the stored angles come out within one degree of -2π and 2π,
                            ' they are reset to 0 and 6.28144, the same values used for the full
                            ' rings above.
                            If Math.Abs(-oRad.StartAngle - 2 * Math.PI) < Math.PI / 180 AndAlso Math.Abs(oRad.EndAngle - 2 * Math.PI) < Math.PI / 180 Then
                                oRad.StartAngle = 0.0F
                                oRad.EndAngle = 6.28144F
                            End If
                            oISList.Add(oRad)
                        Else
                            ' Straight edges are copied as plain lines from the start point to the
                            ' end point.
                            oISList.Add(New LineSegment(SourceSegs(i).StartPoint.X, SourceSegs(i).StartPoint.Y, SourceSegs(i).EndPoint.X, SourceSegs(i).EndPoint.Y))
                        End If
                    Next
                End If
                ISSurround = oISList
            End If
        End If
        Return oBars
    End Function

#End Region

#Region "Util Functions"
    ''' <summary>
    ''' Wraps every segment of the list, in order, into a CompSegment and tags it with a side (left,
    ''' head, right or sill) chosen by the shape type and the segment count. Most shapes handle only
    ''' the counts listed under them; any other count leaves the orientations at their default. For
    ''' some shapes, facing Left changes the layout to start with head and use the right side
    ''' instead of the left. An empty list gives an empty array and no tags.
    ''' </summary>
    Private Function GetCompSegments(ByVal oSegList As SegmentList, ByVal SegShape As WindowTypes, ByVal ShapeFacing As FacingTypes) As CompSegment()
        Dim tempSeg As ISegment
        Dim i As Integer
        Dim tempCompSeg() As CompSegment
        ReDim tempCompSeg(oSegList.Count - 1)

        'Convert all of the Segs to CompSegs
        i = 0
        For Each tempSeg In oSegList
            tempCompSeg(i).Seg = tempSeg
            i += 1
        Next
        'Add the Orientation of the SubSegments
        Select Case SegShape
            ' Cases compare UBound, not the count, so Case 3 means four segments, tagged left,
            ' head, right and sill in that order.
            Case 1, 3, 9, 10, 14, 16, 17, 28 'One Sided Shapes
                Select Case UBound(tempCompSeg)
                    Case 3
                        tempCompSeg(0).Orientation = CSOrientation.LeftSide
                        tempCompSeg(1).Orientation = CSOrientation.Head
                        tempCompSeg(2).Orientation = CSOrientation.RightSide
                        tempCompSeg(3).Orientation = CSOrientation.Sill
                    Case 2
                        If ShapeFacing = FacingTypes.Left Then
                            tempCompSeg(0).Orientation = CSOrientation.Head
                            tempCompSeg(1).Orientation = CSOrientation.RightSide
                            tempCompSeg(2).Orientation = CSOrientation.Sill
                        Else
                            tempCompSeg(0).Orientation = CSOrientation.LeftSide
                            tempCompSeg(1).Orientation = CSOrientation.Head
                            tempCompSeg(2).Orientation = CSOrientation.Sill
                        End If
                    Case 1
                        tempCompSeg(0).Orientation = CSOrientation.Head
                        tempCompSeg(1).Orientation = CSOrientation.Sill

                End Select


            Case 6 'Two Headed Shapes
                Select Case UBound(tempCompSeg)
                    Case 4
                        tempCompSeg(0).Orientation = CSOrientation.LeftSide
                        tempCompSeg(1).Orientation = CSOrientation.Head
                        tempCompSeg(2).Orientation = CSOrientation.Head
                        tempCompSeg(3).Orientation = CSOrientation.RightSide
                        tempCompSeg(4).Orientation = CSOrientation.Sill
                End Select

            Case 7 'Three Headed Shapes
                Select Case UBound(tempCompSeg)
                    Case 5
                        tempCompSeg(0).Orientation = CSOrientation.LeftSide
                        tempCompSeg(1).Orientation = CSOrientation.Head
                        tempCompSeg(2).Orientation = CSOrientation.Head
                        tempCompSeg(3).Orientation = CSOrientation.Head
                        tempCompSeg(4).Orientation = CSOrientation.RightSide
                        tempCompSeg(5).Orientation = CSOrientation.Sill
                End Select
            Case 21
                Select Case UBound(tempCompSeg)
                    Case 3
                        tempCompSeg(0).Orientation = CSOrientation.Head
                        tempCompSeg(1).Orientation = CSOrientation.Head
                        tempCompSeg(2).Orientation = CSOrientation.Head
                        tempCompSeg(3).Orientation = CSOrientation.Sill
                End Select
            Case 22
                Select Case UBound(tempCompSeg)
                    Case 5
                        tempCompSeg(0).Orientation = CSOrientation.LeftSide
                        tempCompSeg(1).Orientation = CSOrientation.Head
                        tempCompSeg(2).Orientation = CSOrientation.Head
                        tempCompSeg(3).Orientation = CSOrientation.Head
                        tempCompSeg(4).Orientation = CSOrientation.RightSide
                        tempCompSeg(5).Orientation = CSOrientation.Sill
                End Select

            Case 18
                Select Case UBound(tempCompSeg)
                    Case 1
                        tempCompSeg(0).Orientation = CSOrientation.Head
                        tempCompSeg(1).Orientation = CSOrientation.Sill
                End Select

            ' These shape types mark every edge as head whatever the segment count, so none of
            ' them gets a sill or side offset.
            Case 8, 20, 25, 29 'Three Sided Shapes
                For i = 0 To UBound(tempCompSeg)
                    tempCompSeg(i).Orientation = CSOrientation.Head
                Next
            Case 26
                Select Case UBound(tempCompSeg)
                    Case 2
                        tempCompSeg(0).Orientation = CSOrientation.Head
                        tempCompSeg(1).Orientation = CSOrientation.Head
                        tempCompSeg(2).Orientation = CSOrientation.Sill
                End Select
            Case 27
                Select Case UBound(tempCompSeg)
                    Case 4
                        tempCompSeg(0).Orientation = CSOrientation.LeftSide
                        tempCompSeg(1).Orientation = CSOrientation.Head
                        tempCompSeg(2).Orientation = CSOrientation.Head
                        tempCompSeg(3).Orientation = CSOrientation.RightSide
                        tempCompSeg(4).Orientation = CSOrientation.Sill
                End Select
            Case 12
                Select Case UBound(tempCompSeg)
                    Case 1
                        tempCompSeg(0).Orientation = CSOrientation.Head
                        tempCompSeg(1).Orientation = CSOrientation.Sill
                    Case 3
                        tempCompSeg(0).Orientation = CSOrientation.LeftSide
                        tempCompSeg(1).Orientation = CSOrientation.Head
                        tempCompSeg(2).Orientation = CSOrientation.RightSide
                        tempCompSeg(3).Orientation = CSOrientation.Sill
                    Case 2

                End Select

            Case 11
                Select Case UBound(tempCompSeg)
                    Case 2
                        tempCompSeg(0).Orientation = CSOrientation.Head
                        tempCompSeg(1).Orientation = CSOrientation.Head
                        tempCompSeg(2).Orientation = CSOrientation.Sill
                End Select
            Case 4
                Select Case UBound(tempCompSeg)
                    Case 4
                        tempCompSeg(0).Orientation = CSOrientation.LeftSide
                        tempCompSeg(1).Orientation = CSOrientation.Head
                        tempCompSeg(2).Orientation = CSOrientation.Head
                        tempCompSeg(3).Orientation = CSOrientation.RightSide
                        tempCompSeg(4).Orientation = CSOrientation.Sill
                End Select
            Case 23 'Angle Bay

                Select Case UBound(tempCompSeg)
                    Case 3
                        ' With four edges the last one is always the sill. Facing Left drops the
                        ' left side and puts the right side at index 2 after two heads.
                        If ShapeFacing = FacingTypes.Left Then
                            tempCompSeg(0).Orientation = CSOrientation.Head
                            tempCompSeg(1).Orientation = CSOrientation.Head
                            tempCompSeg(2).Orientation = CSOrientation.RightSide
                        Else
                            tempCompSeg(0).Orientation = CSOrientation.LeftSide
                            tempCompSeg(1).Orientation = CSOrientation.Head
                            tempCompSeg(2).Orientation = CSOrientation.Head
                        End If
                        tempCompSeg(3).Orientation = CSOrientation.Sill
                End Select

            Case 24 'Road Shape
                Select Case UBound(tempCompSeg)
                    Case 4
                        tempCompSeg(0).Orientation = CSOrientation.LeftSide
                        tempCompSeg(1).Orientation = CSOrientation.Head
                        tempCompSeg(2).Orientation = CSOrientation.Head
                        tempCompSeg(3).Orientation = CSOrientation.RightSide
                        tempCompSeg(4).Orientation = CSOrientation.Sill
                End Select

            Case 13, 19
                Select Case UBound(tempCompSeg)
                    Case 2

                        If ShapeFacing = FacingTypes.Left Then
                            tempCompSeg(0).Orientation = CSOrientation.Head
                            tempCompSeg(1).Orientation = CSOrientation.RightSide
                        Else
                            tempCompSeg(0).Orientation = CSOrientation.LeftSide
                            tempCompSeg(1).Orientation = CSOrientation.Head
                        End If
                        tempCompSeg(2).Orientation = CSOrientation.Sill
                End Select
            Case 15
                Select Case UBound(tempCompSeg)
                    Case 3
                        tempCompSeg(0).Orientation = CSOrientation.LeftSide
                        tempCompSeg(1).Orientation = CSOrientation.Head
                        tempCompSeg(2).Orientation = CSOrientation.RightSide
                        tempCompSeg(3).Orientation = CSOrientation.Sill
                End Select
            Case 5 'Gamble
                Select Case UBound(tempCompSeg)
                    Case 2
                        If ShapeFacing = FacingTypes.Left Then
                            tempCompSeg(0).Orientation = CSOrientation.Head
                            tempCompSeg(1).Orientation = CSOrientation.RightSide
                        Else
                            tempCompSeg(0).Orientation = CSOrientation.LeftSide
                            tempCompSeg(1).Orientation = CSOrientation.Head
                        End If
                        tempCompSeg(2).Orientation = CSOrientation.Sill
                End Select

            Case 30 'Track Shape
                Select Case UBound(tempCompSeg)
                    Case 3
                        ' All four edges are tagged head, so this shape gets no sill or side
                        ' settings.
                        tempCompSeg(0).Orientation = CSOrientation.Head
                        tempCompSeg(1).Orientation = CSOrientation.Head
                        tempCompSeg(2).Orientation = CSOrientation.Head
                        tempCompSeg(3).Orientation = CSOrientation.Head
                End Select

        End Select


        Return tempCompSeg
    End Function

    ''' <summary>
    ''' Finds the overall box of the list, writing its lowest X and Y to sngStartX and sngStartY and
    ''' its extent to sngWidth and sngHeight. Lines use their two end points, and arcs use the box
    ''' GetArcWidthHeight returns for their angles. Example: lines (1,2)-(5,2) and (5,2)-(5,8) give
    ''' start (1,2), width 4 and height 6.
    ''' </summary>
    Private Sub GetOAValues(ByVal SegList As SegmentList, ByRef sngStartX As Single, ByRef sngStartY As Single, ByRef sngWidth As Single, ByRef sngHeight As Single)
        Dim tempseg As ISegment
        Dim tempradius As RadiusSegment
        Dim templine As LineSegment
        Dim tmpStartX As Single
        Dim tmpEndX As Single
        Dim tmpStartY As Single
        Dim tmpEndY As Single
        Dim MaxX As Single = Nothing
        Dim MaxY As Single = Nothing
        Dim tempbox As RadiusBox

        sngStartX = 0
        sngStartY = 0
        For Each tempseg In SegList
            If tempseg.SegmentType = SegmentTypes.Line Then
                templine = CType(tempseg, LineSegment)
                tmpStartX = templine.StartX
                tmpStartY = templine.StartY
                tmpEndX = templine.EndX
                tmpEndY = templine.EndY
            Else
                tempradius = CType(tempseg, RadiusSegment)
                tempbox = GetArcWidthHeight(tempradius.CenterX, tempradius.CenterY, tempradius.Radius, tempradius.StartAngle, tempradius.EndAngle)
                tmpStartX = tempbox.StartPoint.X
                tmpStartY = tempbox.StartPoint.Y
                tmpEndX = tempbox.EndPoint.X
                tmpEndY = tempbox.EndPoint.Y
            End If

            ' Seeding happens while the start and maximum values are all still zero, which holds
            ' for the first segment. After that, the minimum and maximum checks below only widen
            ' the box.
            If sngStartX = 0 And sngStartY = 0 And MaxX = 0 And MaxY = 0 Then
                sngStartX = tmpStartX
                sngStartY = tmpStartY
                MaxX = tmpEndX
                MaxY = tmpEndY
            End If

            If sngStartX > tmpStartX Then
                sngStartX = tmpStartX
            End If

            If sngStartX > tmpEndX Then
                sngStartX = tmpEndX
            End If

            If MaxY < tmpStartY Then
                MaxY = tmpStartY
            End If

            If MaxY < tmpEndY Then
                MaxY = tmpEndY
            End If

            If MaxX < tmpStartX Then
                MaxX = tmpStartX
            End If
            If MaxX < tmpEndX Then
                MaxX = tmpEndX
            End If
            If sngStartY > tmpStartY Then
                sngStartY = tmpStartY
            End If

            If sngStartY > tmpEndY Then
                sngStartY = tmpEndY
            End If


        Next

        ' MaxX and MaxY start at zero, so width and height are measured from the lowest start
        ' values to the highest end values found.
        sngWidth = MaxX - sngStartX
        sngHeight = MaxY - sngStartY


    End Sub
    ''' <summary>
    ''' Returns the direction of a line from its start to its end, in radians from 0 up to but not
    ''' including 2π.
    ''' </summary>
    Private Function GetAngle(ByVal oLine As LineSegment) As Double
        Dim dblangle As Double = GetAngle(oLine.StartX, oLine.StartY, oLine.EndX, oLine.EndY)
        Return dblangle
    End Function
    ''' <summary>
    ''' Returns the same direction measure for a grille bar, taken from its DrawStart and DrawEnd
    ''' points.
    ''' </summary>
    Private Function GetAngle(ByVal oGB As GrilleBar) As Double
        Dim dblangle As Double = GetAngle(oGB.DrawStartX, oGB.DrawStartY, oGB.DrawEndX, oGB.DrawEndY)
        Return dblangle
    End Function
    ''' <summary>
    ''' Takes the acute angle as Atan of |dy/dx| and places it in the quadrant given by the signs of
    ''' the X and Y steps. Example: (0,0) to (1,-1) gives Atan(1) = π/4; X grows and Y does not, so
    ''' the result is 2π - π/4 = 7π/4.
    ''' </summary>
    Private Function GetAngle(ByVal TempStartX As Double, ByVal TempStartY As Double, ByVal TempEndX As Double, ByVal TempEndY As Double) As Double
        Dim Angle As Double
        ' Rounding to 8 places treats nearly equal X values as vertical, which also keeps the
        ' division below from dividing by zero. Two identical points land here and get 3π/2,
        ' because StartY is not less than EndY.
        If Math.Round(TempStartX, 8) = Math.Round(TempEndX, 8) Then 'Start and End are vertical

            'It is a vertical line and we need to find out if the start or end is at the bottom
            'If the start is at the bottom then we want to draw from the top of the curve
            'to the bottom of the curve
            If TempStartY < TempEndY Then  'Start is at the top

                Angle = Math.PI / 2 '90 degrees
            Else 'Start is at the bottom
                Angle = Math.PI * 3 / 2
            End If
        Else
            Angle = Math.Atan(Math.Abs((TempStartY - TempEndY) / (TempStartX - TempEndX)))
            If TempStartX < TempEndX Then
                If TempStartY < TempEndY Then
                    Angle = Angle
                Else
                    Angle = (2 * Math.PI) - Angle
                End If
            Else
                If TempStartY < TempEndY Then
                    Angle = (Math.PI) - Angle
                Else
                    Angle = (Math.PI) + Angle
                End If
            End If
        End If

        ' Only exactly 2π can come out of the branches above, from a flat line running toward
        ' larger X: Atan(0) = 0 gives 2π - 0, and the loop turns it into 0.
        Do While Angle >= (2 * Math.PI)
            Angle = Angle - (2 * Math.PI)
        Loop

        GetAngle = Angle
    End Function
    Private Function GetAngle(ByVal TempStartX As Single, ByVal TempStartY As Single, ByVal TempEndX As Single, ByVal TempEndY As Single) As Double
        Dim Angle As Double
        ' Widens the Single coordinates to Double and uses the Double version, so both overloads
        ' give the same result.
        Angle = GetAngle(CDbl(TempStartX), CDbl(TempStartY), CDbl(TempEndX), CDbl(TempEndY))
        Return Angle
    End Function

    Private Sub GetCompanyMaximums(ByVal oGlass As Glass, ByRef NumberWide As Single, ByRef NumberHigh As Single, ByRef NumberOfRadiusBars As Single)
        Exit Sub
    End Sub

    ''' <summary>
    ''' Returns the same joinery info whatever glass is passed, because the glass argument is not
    ''' read: tri-corner construction, with closed hub and custom specify both marked valid.
    ''' </summary>
    Public Function GetJoineryType(ByVal oGlass As Glass) As GP12.JoineryInfo
        Dim tmpJoineryInfo As GP12.JoineryInfo
        tmpJoineryInfo.TriCornerType = TriCornerConstruction.Tri_Corner
        tmpJoineryInfo.ClosedHubValid = True
        tmpJoineryInfo.CustomSpecifyValid = True
        Return tmpJoineryInfo
    End Function

#End Region


End Class
