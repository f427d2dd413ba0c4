' Computes the band (the "surround") that runs around a glass daylight opening and turns it into
' drawable output for the GP13 grille pattern. Each DrawSurround overload offsets the glass
' outline twice through CalcCompLengths, once by the negated offset and once by the width minus
' the offset, and then joins the two outlines segment by segment. The Sub version fills one region
' per segment on a render layer and writes the opening back to the Glass. The Function versions
' return one SurroundAOS grille bar per matched pair and can hand back the band's edge as a
' SegmentList. GetCompSegments tags each segment with a side, and GetAngle supplies the direction
' used to pair straight edges.
#Region "Imports"

Imports System.Math
Imports ZALDETIA.DataModel
Imports ZALDETIA.WindowClassLibrary
#End Region

Partial Public Class GP13
    Inherits clsGrillePattern

#Region " Draw Daylight Opening Surrounding Methods "
    ''' <summary>
    ''' Builds the two outlines from oSegs, fills one closed region per segment between them with
    ''' oFill, and adds each region to oLayer. When oGlass is given, it also receives the first-pass
    ''' outline's overall box and its segments. oSegs is ByRef because the second pass can replace
    ''' it with the first-pass outline. The offsets apply per side: sill, one shared value for both
    ''' sides, and head.
    ''' </summary>
    Private Sub DrawSurround(ByRef oSegs() As CompSegment, ByRef oLayer As DorroTo.RenderControl.Primes.LayerContainer, _
ByRef oFill As DorroTo.RenderControl.Primes.PrimeFill, ByVal SurroundSillOffsetfromDLO As Single, ByVal SurroundSideOffsetfromDLO As Single, ByVal SurroundHeadOffsetfromDLO As Single, _
ByVal SurroundSillWidth As Single, ByVal SurroundSideWidth As Single, ByVal SurroundHeadWidth As Single, Optional ByVal oGlass As Glass = Nothing)

        Dim compOffsets As CompSettings
        Dim CompSurroundSegs() As CompSegment
        Dim CompSuroundSegs() As CompSegment
        Dim oRegion As DorroTo.RenderControl.Primes.DrawRegion

        Dim CompDOSegs() As CompSegment
        Dim g As Integer
        Dim EndAngle, StartAngle, SweepAngle As Double
        Dim StartDOBar As Integer
        Dim EndDOBar As Integer

        ' The first pass uses the negated offsets. The resulting outline is both the inner edge of
        ' each drawn region and the opening recorded on oGlass.
        compOffsets.HeadO = -SurroundHeadOffsetfromDLO
        compOffsets.LeftSideO = -SurroundSideOffsetfromDLO
        compOffsets.RightSideO = -SurroundSideOffsetfromDLO
        compOffsets.SillO = -SurroundSillOffsetfromDLO
        CompSurroundSegs = CalcCompLengths(oSegs, compOffsets)

        ' The first-pass result is copied into CompDOSegs field by field. Each entry gets its own
        ' new Point objects, whose coordinates are taken from CompSurroundSegs.
        StartDOBar = 0
        EndDOBar = UBound(CompSurroundSegs)
        For g = StartDOBar To EndDOBar
            ReDim Preserve CompDOSegs(g)
            CompDOSegs(g).EndPoint = New Point
            CompDOSegs(g).StartPoint = New Point

            CompDOSegs(g).JoineryEndAngle = CompSurroundSegs(g).JoineryEndAngle
            CompDOSegs(g).EndPoint.X = CompSurroundSegs(g).EndPoint.X
            CompDOSegs(g).EndPoint.Y = CompSurroundSegs(g).EndPoint.Y
            CompDOSegs(g).ISRadius = CompSurroundSegs(g).ISRadius
            CompDOSegs(g).Orientation = CompSurroundSegs(g).Orientation
            CompDOSegs(g).OSRadius = CompSurroundSegs(g).OSRadius
            CompDOSegs(g).JoineryStartAngle = CompSurroundSegs(g).JoineryStartAngle
            CompDOSegs(g).StartPoint.X = CompSurroundSegs(g).StartPoint.X
            CompDOSegs(g).StartPoint.Y = CompSurroundSegs(g).StartPoint.Y
            CompDOSegs(g).RadiusEndAngle = CompSurroundSegs(g).RadiusEndAngle
            CompDOSegs(g).RadiusStartAngle = CompSurroundSegs(g).RadiusStartAngle
            CompDOSegs(g).RadiusSweepAngle = CompSurroundSegs(g).RadiusSweepAngle
            CompDOSegs(g).LineSeg = CompSurroundSegs(g).LineSeg
            CompDOSegs(g).RadSeg = CompSurroundSegs(g).RadSeg
        Next

        'Calculate and draw the OS of the DO or Surround (The end)
        CompDOSegs(0).OAWidth = CompSurroundSegs(0).OAWidth
        ' Only element 0 carries the overall box, so only that element's OA values are copied. The
        ' oGlass block below reads these four values from element 0 alone.
        CompDOSegs(0).OAHeight = CompSurroundSegs(0).OAHeight
        CompDOSegs(0).OAStartX = CompSurroundSegs(0).OAStartX
        CompDOSegs(0).OAStartY = CompSurroundSegs(0).OAStartY

        ' The Else branch, used when CalcCompLengths changed the segment count, starts the second
        ' pass from the first-pass outline, which already holds the offset, so only the width is
        ' added; because oSegs is ByRef the caller's array is replaced by it.
        If UBound(oSegs) = UBound(CompSurroundSegs) Then
            ' When the segment count is unchanged, the second pass starts again from the original
            ' oSegs. Its offset is therefore width minus offset, which places it one width beyond
            ' the first pass. Example: width 2 and offset 0.5 give 1.5, and the first pass sits at
            ' -0.5.
            compOffsets.HeadO = SurroundHeadWidth - SurroundHeadOffsetfromDLO
            compOffsets.LeftSideO = SurroundSideWidth - SurroundSideOffsetfromDLO
            compOffsets.RightSideO = SurroundSideWidth - SurroundSideOffsetfromDLO
            compOffsets.SillO = SurroundSillWidth - SurroundSillOffsetfromDLO
        Else
            compOffsets.HeadO = SurroundHeadWidth
            compOffsets.LeftSideO = SurroundSideWidth
            compOffsets.RightSideO = SurroundSideWidth
            compOffsets.SillO = SurroundSillWidth

            oSegs = CompSurroundSegs
        End If


        ' CompSuroundSegs, spelled differently from CompSurroundSegs, holds the second-pass
        ' outline. It supplies the outer edge of each region.
        CompSuroundSegs = CalcCompLengths(oSegs, compOffsets)

        ' The opening stored on the glass is the first-pass box, so callers that later read
        ' DOStartX and DOWidth see the offset outline, not the raw segments.
        If Not oGlass Is Nothing Then
            oGlass.DOStartX = CompDOSegs(0).OAStartX
            oGlass.DOStartY = CompDOSegs(0).OAStartY
            oGlass.DOWidth = CompDOSegs(0).OAWidth
            oGlass.DOHeight = CompDOSegs(0).OAHeight
        End If

        'begin draw region section
        For g = 0 To UBound(CompDOSegs)
            ' Region g pairs entry g of both outlines, so drawing happens only when the second
            ' pass has at least as many segments as the first. Otherwise no region is added on any
            ' pass of the loop.
            If Not CompDOSegs Is Nothing And Not CompSuroundSegs Is Nothing AndAlso (CompSuroundSegs.Length > UBound(CompDOSegs) And CompDOSegs.Length > UBound(CompDOSegs)) Then
                oRegion = New DorroTo.RenderControl.Primes.DrawRegion(oFill)
                ' A segment counts as curved only when its OS radius is positive. Zero or negative
                ' radii take the four-line branch.
                If CompDOSegs(g).OSRadius > 0 Then
                    'Draw Arc
                    CompSuroundSegs(g).RadSeg.Radius = CompSuroundSegs(g).OSRadius
                    CompDOSegs(g).RadSeg.Radius = CompDOSegs(g).OSRadius
                    EndAngle = CompSuroundSegs(g).RadiusEndAngle
                    StartAngle = CompSuroundSegs(g).RadiusStartAngle
                    SweepAngle = CompSuroundSegs(g).RadiusSweepAngle
                    ' The boundary is traced as one closed loop: along the second-pass arc
                    ' forward, across to the first-pass end, back along the first-pass arc, then
                    ' across to the start. The fill needs this order to close the shape.
                    oRegion.AddArc(CompSuroundSegs(g).RadSeg.CenterX, CompSuroundSegs(g).RadSeg.CenterY, CompSuroundSegs(g).OSRadius, StartAngle, SweepAngle)
                    oRegion.AddLine(CompSuroundSegs(g).EndPoint.X, CompSuroundSegs(g).EndPoint.Y, CompDOSegs(g).EndPoint.X, CompDOSegs(g).EndPoint.Y)

                    'Add Second Arc
                    EndAngle = CompDOSegs(g).RadiusEndAngle
                    StartAngle = CompDOSegs(g).RadiusStartAngle
                    SweepAngle = CompDOSegs(g).RadiusSweepAngle
                    ' The first-pass arc starts from its end angle with a negated sweep, so it
                    ' runs in the reverse direction of the outer arc and the loop does not cross
                    ' itself.
                    oRegion.AddArc(CompDOSegs(g).RadSeg.CenterX, CompDOSegs(g).RadSeg.CenterY, CompDOSegs(g).OSRadius, EndAngle, -SweepAngle)
                    oRegion.AddLine(CompDOSegs(g).StartPoint.X, CompDOSegs(g).StartPoint.Y, CompSuroundSegs(g).StartPoint.X, CompSuroundSegs(g).StartPoint.Y)

                    If Not oGlass Is Nothing Then
                        ' StartAngle and SweepAngle now hold the first-pass values set just above,
                        ' so the glass records the first-pass arc, not the outer one.
                        oGlass.DOSegments.AddRadiusSegment(CompDOSegs(g).RadSeg.Radius, CompDOSegs(g).RadSeg.CenterX, CompDOSegs(g).RadSeg.CenterY, StartAngle, SweepAngle)
                    End If

                Else
                    If Not CompSuroundSegs Is Nothing Then
                        ' For a straight segment the region is the quadrilateral outer start,
                        ' outer end, inner end, inner start. This is the same loop order as the
                        ' arc case.
                        oRegion.AddLine(CompSuroundSegs(g).StartPoint.X, CompSuroundSegs(g).StartPoint.Y, CompSuroundSegs(g).EndPoint.X, CompSuroundSegs(g).EndPoint.Y)
                        oRegion.AddLine(CompSuroundSegs(g).EndPoint.X, CompSuroundSegs(g).EndPoint.Y, CompDOSegs(g).EndPoint.X, CompDOSegs(g).EndPoint.Y)
                        oRegion.AddLine(CompDOSegs(g).EndPoint.X, CompDOSegs(g).EndPoint.Y, CompDOSegs(g).StartPoint.X, CompDOSegs(g).StartPoint.Y)
                        oRegion.AddLine(CompDOSegs(g).StartPoint.X, CompDOSegs(g).StartPoint.Y, CompSuroundSegs(g).StartPoint.X, CompSuroundSegs(g).StartPoint.Y)

                    End If

                    If Not oGlass Is Nothing Then
                        oGlass.DOSegments.AddLineSegment(CompDOSegs(g).StartPoint.X, CompDOSegs(g).StartPoint.Y, CompDOSegs(g).EndPoint.X, CompDOSegs(g).EndPoint.Y)
                    End If
                End If

                ' Every region that passes the guard is added to the layer, including one whose
                ' two edges coincide.
                oLayer.AddPrime(oRegion)

            End If ' end of drawregion section
        Next

    End Sub

    ''' <summary>
    ''' Chooses which outline of the glass to surround and delegates to the SegmentList overload,
    ''' passing the glass shape so sides can be assigned. The default StartPoint uses the
    ''' daylight-opening segments; any other value uses the full glass segments. ISSurround is
    ''' passed through ByRef, so a caller that supplies a list gets it replaced with the band's
    ''' edge.
    ''' </summary>
    Private Function DrawSurround(ByVal oGlass As Glass, ByVal SurroundSillOffset As Single, _
                                  ByVal SurroundSideOffset As Single, ByVal SurroundHeadOffset As Single, _
                                  ByVal SurroundSillWidth As Single, ByVal SurroundSideWidth As Single, _
                                  ByVal SurroundHeadWidth As Single, _
                                  Optional ByRef ISSurround As SegmentList = Nothing, _
                                  Optional ByVal StartPoint As DivisionStartPointEnum = _
                                  DivisionStartPointEnum.Daylight_Opening) As GrilleBarList

        If StartPoint = GP13.DivisionStartPointEnum.Daylight_Opening Then
            Return DrawSurround(oGlass.DOSegments, oGlass.GlassShape, SurroundSillOffset, SurroundSideOffset, SurroundHeadOffset, SurroundSillWidth, SurroundSideWidth, SurroundHeadWidth, ISSurround)
        Else
            Return DrawSurround(oGlass.GlassSegments, oGlass.GlassShape, SurroundSillOffset, SurroundSideOffset, SurroundHeadOffset, SurroundSillWidth, SurroundSideWidth, SurroundHeadWidth, ISSurround)
        End If

    End Function
    ''' <summary>
    ''' Returns one grille bar for each first-pass segment that finds a partner in the second pass.
    ''' Arcs pair with arcs by matching centres, and lines pair with lines by direction. Unmatched
    ''' segments, and arcs whose radii do not differ, add nothing. An empty list comes back when
    ''' GetCompSegments returns Nothing. ISSurround is written only when the caller passed a
    ''' non-Nothing list.
    ''' </summary>
    Private Function DrawSurround(ByVal oSegList As SegmentList, ByVal Shape As WindowTypes, ByVal SurroundSillOffset As Single, _
                               ByVal SurroundSideOffset As Single, ByVal SurroundHeadOffset As Single, _
                                       ByVal SurroundSillWidth As Single, ByVal SurroundSideWidth As Single, _
                               ByVal SurroundHeadWidth As Single, Optional ByRef ISSurround As SegmentList = Nothing) As GrilleBarList

        Dim CompDOSegs(), CompSurroundSegs() As CompSegment
        Dim i As Integer
        Dim compOffsets As CompSettings
        Dim oGB As GrilleBar
        Dim CompISSegs() As CompSegment
        Dim EndAngle As Double
        Dim StartAngle, SweepAngle, SurroundSegStartAngle, SurroundSegEndAngle, SurroundSegSweepAngle As Double
        Dim SurroundAngle, DOAngle As Double
        Dim match As Integer
        Dim ISSL As SegmentList
        Dim SurRadSeg As RadiusSegment
        Dim oGBList As New GrilleBarList
        Dim CompSurrounds() As CompSegment

        ReDim CompSurroundSegs(oSegList.Count - 1)
        ' Passing 2 as ShapeFacing means the shapes that test ShapeFacing = 0 take their other
        ' branch, which starts with LeftSide.
        CompSurroundSegs = GetCompSegments(oSegList, Shape, 2)

        If Not CompSurroundSegs Is Nothing Then
            ' This overload fills SideO rather than LeftSideO and RightSideO, so both sides take
            ' SurroundSideOffset through that single field.
            compOffsets.HeadO = -SurroundHeadOffset
            compOffsets.SideO = -SurroundSideOffset
            compOffsets.SillO = -SurroundSillOffset
            ' The negated offsets give the first outline, which is held in CompSurrounds and
            ' drives the matching loop below.
            CompISSegs = CalcCompLengths(CompSurroundSegs, compOffsets)

            If Not IsNothing(CompISSegs) Then
                ' Entries are copied one at a time with fresh Points. ReDim Preserve grows
                ' CompSurrounds by one element per pass, so it ends the same length as CompISSegs.
                For i = 0 To UBound(CompISSegs)
                    ReDim Preserve CompSurrounds(i)
                    CompSurrounds(i).EndPoint = New Point
                    CompSurrounds(i).StartPoint = New Point

                    CompSurrounds(i).JoineryEndAngle = CompISSegs(i).JoineryEndAngle
                    CompSurrounds(i).EndPoint.X = CompISSegs(i).EndPoint.X
                    CompSurrounds(i).EndPoint.Y = CompISSegs(i).EndPoint.Y
                    CompSurrounds(i).ISRadius = CompISSegs(i).ISRadius
                    CompSurrounds(i).Orientation = CompISSegs(i).Orientation
                    CompSurrounds(i).OSRadius = CompISSegs(i).OSRadius
                    CompSurrounds(i).JoineryStartAngle = CompISSegs(i).JoineryStartAngle
                    CompSurrounds(i).StartPoint.X = CompISSegs(i).StartPoint.X
                    CompSurrounds(i).StartPoint.Y = CompISSegs(i).StartPoint.Y
                    CompSurrounds(i).RadiusEndAngle = CompISSegs(i).RadiusEndAngle
                    CompSurrounds(i).RadiusStartAngle = CompISSegs(i).RadiusStartAngle
                    CompSurrounds(i).RadiusSweepAngle = CompISSegs(i).RadiusSweepAngle
                    CompSurrounds(i).LineSeg = CompISSegs(i).LineSeg
                    CompSurrounds(i).RadSeg = CompISSegs(i).RadSeg

                Next
            End If

            ' The settings are reset before the second pass so no first-pass value carries over.
            ' Example: width 3 with offset 1 gives 2.
            compOffsets = New CompSettings
            compOffsets.HeadO = SurroundHeadWidth - SurroundHeadOffset
            compOffsets.SideO = SurroundSideWidth - SurroundSideOffset
            compOffsets.SillO = SurroundSillWidth - SurroundSillOffset

            ' The second pass starts from the unoffset segments again, so it lies one width beyond
            ' the first pass.
            CompDOSegs = CalcCompLengths(CompSurroundSegs, compOffsets)

            'now loop and draw the DO segments
            If Not IsNothing(CompSurrounds) Then
                For i = 0 To UBound(CompSurrounds)
                    oGB = New GrilleBar
                    match = -1
                    'Check the CompDOSegs for a Match with the CompSurrounds
                    If CompSurrounds(i).OSRadius > 0 Then
                        ' Only curved DO entries are candidates. The search stops at the first one
                        ' whose centre lies within 0.015625 (1/64) on both axes, so with duplicate
                        ' centres the lowest index wins.
                        For j As Integer = 0 To UBound(CompDOSegs)
                            If CompDOSegs(j).OSRadius > 0 Then
                                ' Centres, not radii, are compared. Concentric arcs from the two
                                ' passes share a centre even though their radii differ.
                                If Abs(CompSurrounds(i).RadSeg.CenterX - CompDOSegs(j).RadSeg.CenterX) <= 0.015625 AndAlso Abs(CompSurrounds(i).RadSeg.CenterY - CompDOSegs(j).RadSeg.CenterY) <= 0.015625 Then
                                    match = j
                                    Exit For
                                End If
                            End If
                        Next
                    Else
                        ' For straight edges the search takes the first straight DO entry whose
                        ' direction, from GetAngle, is close enough. Two parallel edges of a shape
                        ' can therefore both pair with the same DO entry.
                        SurroundAngle = GetAngle(CompSurrounds(i).LineSeg)
                        For j As Integer = 0 To UBound(CompDOSegs)
                            If CompDOSegs(j).OSRadius <= 0 Then
                                DOAngle = GetAngle(CompDOSegs(j).LineSeg)
                                ' Lines are paired by direction within 0.15625 radians, about 9
                                ' degrees. Angles are compared with wrapping, so directions of
                                ' 0.05 and 6.25 match.
                                If Abs(SurroundAngle - DOAngle) <= 0.15625 OrElse Abs(SurroundAngle - DOAngle) >= 2 * Math.PI - 0.15625 Then
                                    match = j
                                    Exit For
                                End If
                            End If
                        Next
                    End If

                    'Find out where we are - Step one 
                    If match >= 0 And match <= UBound(CompDOSegs) Then

                        ' Match Check
                        'Add Check for match to avoid Object Vars not Set. 
                        If Not CompSurrounds(i).RadSeg Is Nothing And Not CompDOSegs(match).RadSeg Is Nothing Then
                            ' Arcs whose OS radii differ by less than 0.0001 produce no segments.
                            ' The Count check further down then drops the bar.
                            If Abs(CompDOSegs(match).OSRadius - CompSurrounds(i).OSRadius) >= 0.0001 Then
                                CompDOSegs(match).RadSeg.Radius = CompDOSegs(match).OSRadius
                                CompSurrounds(i).RadSeg.Radius = CompSurrounds(i).OSRadius
                                EndAngle = CompDOSegs(match).RadiusEndAngle
                                StartAngle = CompDOSegs(match).RadiusStartAngle
                                SweepAngle = CompDOSegs(match).RadiusSweepAngle
                                oGB.CenterX = CompDOSegs(match).RadSeg.CenterX
                                oGB.CenterY = CompDOSegs(match).RadSeg.CenterY
                                ' EndRad takes the DO start angle and StartRad takes its end
                                ' angle, in the reverse of their names. The drawing extents come
                                ' from the first-pass segment's endpoints.
                                oGB.EndRad = StartAngle
                                oGB.Radius = CompDOSegs(match).RadSeg.Radius
                                oGB.StartRad = EndAngle
                                oGB.DrawEndX = CompSurrounds(i).EndPoint.X
                                oGB.DrawEndY = CompSurrounds(i).EndPoint.Y
                                oGB.DrawStartX = CompSurrounds(i).StartPoint.X
                                oGB.DrawStartY = CompSurrounds(i).StartPoint.Y

                                ' A near-full circle is detected when the start angle is within
                                ' one degree of 0 and the sweep is within one degree of 2π. It is
                                ' then drawn as two whole circles at 0 to 6.28144, without the
                                ' connecting lines.
                                If Abs(StartAngle) < (PI / 180) AndAlso Abs(SweepAngle - 2 * PI) < (PI / 180) Then
                                    oGB.GrilleBarSegments.Add(New RadiusSegment(CompDOSegs(match).OSRadius, CompDOSegs(match).RadSeg.CenterX, CompDOSegs(match).RadSeg.CenterY, 0, 6.28144))
                                    oGB.GrilleBarSegments.Add(New RadiusSegment(CompSurrounds(i).ISRadius, CompSurrounds(i).RadSeg.CenterX, CompSurrounds(i).RadSeg.CenterY, 0, 6.28144))
                                End If

                                ' A Count of zero here means the full-circle case did not apply,
                                ' because oGB is new on each pass. The band is then closed with
                                ' two arcs and two lines.
                                If oGB.GrilleBarSegments.Count = 0 Then
                                    'Draw From DO End Point to Surround DO End Point 
                                    oGB.GrilleBarSegments.Add(New RadiusSegment(CompDOSegs(match).OSRadius, CompDOSegs(match).RadSeg.CenterX, CompDOSegs(match).RadSeg.CenterY, StartAngle, SweepAngle))
                                    oGB.GrilleBarSegments.Add(New LineSegment(CompDOSegs(match).EndPoint.X, CompDOSegs(match).EndPoint.Y, CompSurrounds(i).EndPoint.X, CompSurrounds(i).EndPoint.Y))

                                    EndAngle = CompSurrounds(i).RadiusEndAngle
                                    StartAngle = CompSurrounds(i).RadiusStartAngle
                                    SweepAngle = CompSurrounds(i).RadiusSweepAngle
                                    ' The return arc uses the first-pass segment's IS radius, not
                                    ' its OS radius. It runs backwards from that segment's end
                                    ' angle so the four pieces form one loop.
                                    oGB.GrilleBarSegments.Add(New RadiusSegment(CompSurrounds(i).ISRadius, CompSurrounds(i).RadSeg.CenterX, CompSurrounds(i).RadSeg.CenterY, EndAngle, -SweepAngle))
                                    oGB.GrilleBarSegments.Add(New LineSegment(CompSurrounds(i).StartPoint.X, CompSurrounds(i).StartPoint.Y, CompDOSegs(match).StartPoint.X, CompDOSegs(match).StartPoint.Y))
                                End If
                            End If
                        Else
                            ' Line Section Match Check
                            If Not CompSurrounds(i).LineSeg Is Nothing And Not CompDOSegs(match).LineSeg Is Nothing Then
                                ' Segments reach this branch when either RadSeg is Nothing. The
                                ' drawing extents come from the first-pass LineSeg, while the four
                                ' lines use the CompSegment endpoints.
                                oGB.DrawStartX = CompSurrounds(i).LineSeg.StartX
                                oGB.DrawStartY = CompSurrounds(i).LineSeg.StartY
                                oGB.DrawEndX = CompSurrounds(i).LineSeg.EndX
                                oGB.DrawEndY = CompSurrounds(i).LineSeg.EndY
                                ' The quadrilateral is traced DO start to DO end, then across to
                                ' the surround end, back along the surround, and across to close.
                                oGB.GrilleBarSegments.Add(New LineSegment(CompDOSegs(match).StartPoint.X, CompDOSegs(match).StartPoint.Y, CompDOSegs(match).EndPoint.X, CompDOSegs(match).EndPoint.Y))
                                oGB.GrilleBarSegments.Add(New LineSegment(CompDOSegs(match).EndPoint.X, CompDOSegs(match).EndPoint.Y, CompSurrounds(i).EndPoint.X, CompSurrounds(i).EndPoint.Y))
                                oGB.GrilleBarSegments.Add(New LineSegment(CompSurrounds(i).EndPoint.X, CompSurrounds(i).EndPoint.Y, CompSurrounds(i).StartPoint.X, CompSurrounds(i).StartPoint.Y))
                                oGB.GrilleBarSegments.Add(New LineSegment(CompSurrounds(i).StartPoint.X, CompSurrounds(i).StartPoint.Y, CompDOSegs(match).StartPoint.X, CompDOSegs(match).StartPoint.Y))
                            End If
                        End If

                        ' Every bar from this method is typed SurroundAOS. Only bars that received
                        ' segments reach the returned list.
                        oGB.GrilleBarType = GrilleBarTypes.SurroundAOS
                        If oGB.GrilleBarSegments.Count > 0 Then
                            oGBList.Add(oGB)
                        End If

                    End If
                Next
            End If


            ' ISSurround acts as a flag as well as an output. Passing Nothing skips the whole
            ' block, and anything passed in is discarded and replaced by a new list.
            If Not ISSurround Is Nothing Then
                ISSL = New SegmentList
                ' A negative side width selects the second-pass outline, and any other width
                ' selects the first-pass outline.
                If SurroundSideWidth < 0 Then
                    CompSurroundSegs = CompDOSegs
                Else
                    CompSurroundSegs = CompSurrounds
                End If

                If Not IsNothing(CompSurroundSegs) Then
                    For i = 0 To UBound(CompSurroundSegs)
                        If CompSurroundSegs(i).OSRadius > 0 Then
                            SurroundSegStartAngle = CompSurroundSegs(i).RadiusEndAngle
                            SurroundSegEndAngle = CompSurroundSegs(i).RadiusStartAngle
                            SurroundSegSweepAngle = CompSurroundSegs(i).RadiusSweepAngle
                            ' The stored arc starts at RadiusEndAngle minus the sweep and keeps
                            ' the same sweep. Example: end angle π with sweep π/2 gives start π/2.
                            SurRadSeg = New RadiusSegment(CompSurroundSegs(i).OSRadius, CompSurroundSegs(i).RadSeg.CenterX, CompSurroundSegs(i).RadSeg.CenterY, SurroundSegStartAngle - SurroundSegSweepAngle, SurroundSegSweepAngle)

                            ' When the start angle sits within one degree of -2π and EndAngle
                            ' within one degree of 2π, the arc is reset to the 0 to 6.28144 form
                            ' used for whole circles above.
                            If Abs(-SurRadSeg.StartAngle - 2 * PI) < (PI / 180) AndAlso Abs(SurRadSeg.EndAngle - 2 * PI) < (PI / 180) Then
                                SurRadSeg.StartAngle = 0
                                SurRadSeg.EndAngle = 6.28144
                            End If
                            ISSL.Add(SurRadSeg)
                        Else
                            ISSL.Add(New LineSegment(CompSurroundSegs(i).StartPoint.X, CompSurroundSegs(i).StartPoint.Y, _
                                                    CompSurroundSegs(i).EndPoint.X, CompSurroundSegs(i).EndPoint.Y))
                        End If
                    Next
                End If

                ' The caller's list variable now refers to the new list, even when no segments
                ' were added to it.
                ISSurround = ISSL
            End If

        End If
        ' The list is returned even when the surround segments could not be built, in which case
        ' it is empty.
        Return oGBList
    End Function

    ''' <summary>
    ''' Wraps each segment of oSegList in a CompSegment in list order and assigns a side from the
    ''' shape and the segment count. Counts not listed for a shape, and shapes not listed at all,
    ''' leave every Orientation at its default value.
    ''' </summary>
    Private Function GetCompSegments(ByVal oSegList As SegmentList, ByVal SegShape As WindowTypes, ByVal ShapeFacing As FacingTypes) As CompSegment()
        'This function will create CompSegments from the elements of the supplied SegmentList.
        'It will also assign the orientation of each compsegment based upon the shape
        Dim i As Integer
        ' The array is sized to the list count, so an empty list gives a zero-length array and no
        ' index case matches.
        Dim CompSegs(((oSegList.Count) - 1)) As CompSegment
        Dim oSeg As ISegment

        i = 0
        ' Array position follows enumeration order. The index cases below assume the list starts
        ' with the left side or head and ends with the sill.
        For Each oSeg In oSegList
            CompSegs(i).Seg = oSeg
            i += 1
        Next

        ' The index patterns are fixed per shape. For example, a four-segment SquareTop reads left
        ' side, head, right side, sill in that order.
        Select Case SegShape
            Case WindowTypes.SquareTop, WindowTypes.ArchTop, WindowTypes.QuarterCircle, WindowTypes.RoundTop, WindowTypes.HalfRoundSingle, WindowTypes.Octagon1, WindowTypes.Octagon2, WindowTypes.QuarterOval
                'frame square rectangles    
                Select Case UBound(CompSegs)
                    ' Three segments in this group depend on ShapeFacing. A value of 0 puts the
                    ' head first and drops the left side; any other value drops the right side.
                    Case 3
                        'Square rectangles
                        CompSegs(0).Orientation = CSOrientation.LeftSide
                        CompSegs(1).Orientation = CSOrientation.Head
                        CompSegs(2).Orientation = CSOrientation.RightSide
                        CompSegs(3).Orientation = CSOrientation.Sill
                    Case 2
                        If ShapeFacing = 0 Then
                            CompSegs(0).Orientation = CSOrientation.Head
                            CompSegs(1).Orientation = CSOrientation.RightSide
                            CompSegs(2).Orientation = CSOrientation.Sill
                        Else
                            CompSegs(0).Orientation = CSOrientation.LeftSide
                            CompSegs(1).Orientation = CSOrientation.Head
                            CompSegs(2).Orientation = CSOrientation.Sill
                        End If
                    Case 1
                        'Triangle shapes
                        CompSegs(0).Orientation = CSOrientation.Head
                        CompSegs(1).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.Pentagon
                Select Case UBound(CompSegs)
                    Case 4
                        CompSegs(0).Orientation = CSOrientation.LeftSide
                        CompSegs(1).Orientation = CSOrientation.Head
                        CompSegs(2).Orientation = CSOrientation.Head
                        CompSegs(3).Orientation = CSOrientation.RightSide
                        CompSegs(4).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.Hexagon1
                Select Case UBound(CompSegs)
                    Case 5
                        CompSegs(0).Orientation = CSOrientation.LeftSide
                        CompSegs(1).Orientation = CSOrientation.Head
                        CompSegs(2).Orientation = CSOrientation.Head
                        CompSegs(3).Orientation = CSOrientation.Head
                        CompSegs(4).Orientation = CSOrientation.RightSide
                        CompSegs(5).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.Trapezoid1
                Select Case UBound(CompSegs)
                    Case 3
                        CompSegs(0).Orientation = CSOrientation.Head
                        CompSegs(1).Orientation = CSOrientation.Head
                        CompSegs(2).Orientation = CSOrientation.Head
                        CompSegs(3).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.Trapezoid2
                Select Case UBound(CompSegs)
                    Case 5
                        CompSegs(0).Orientation = CSOrientation.LeftSide
                        CompSegs(1).Orientation = CSOrientation.Head
                        CompSegs(2).Orientation = CSOrientation.Head
                        CompSegs(3).Orientation = CSOrientation.Head
                        CompSegs(4).Orientation = CSOrientation.RightSide
                        CompSegs(5).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.TiltTurnSingle
                Select Case UBound(CompSegs)
                    Case 1
                        CompSegs(0).Orientation = CSOrientation.Head
                        CompSegs(1).Orientation = CSOrientation.Sill
                End Select
            ' These shapes take Head on every segment whatever their count. They are the only
            ' cases that do not test the count.
            Case WindowTypes.Rectangle, WindowTypes.Quatrefoil, WindowTypes.HalfCircle, WindowTypes.Round
                Dim SegLen As Integer = UBound(CompSegs)
                For i = 0 To SegLen
                    CompSegs(i).Orientation = CSOrientation.Head
                Next
            Case WindowTypes.Trapezoid3
                Select Case UBound(CompSegs)
                    Case 2
                        CompSegs(0).Orientation = CSOrientation.Head
                        CompSegs(1).Orientation = CSOrientation.Head
                        CompSegs(2).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.Trapezoid4
                Select Case UBound(CompSegs)
                    Case 4
                        CompSegs(0).Orientation = CSOrientation.LeftSide
                        CompSegs(1).Orientation = CSOrientation.Head
                        CompSegs(2).Orientation = CSOrientation.Head
                        CompSegs(3).Orientation = CSOrientation.RightSide
                        CompSegs(4).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.Arch
                Select Case UBound(CompSegs)
                    Case 1
                        CompSegs(0).Orientation = CSOrientation.Head
                        CompSegs(1).Orientation = CSOrientation.Sill
                    Case 3
                        CompSegs(0).Orientation = CSOrientation.LeftSide
                        CompSegs(1).Orientation = CSOrientation.Head
                        CompSegs(2).Orientation = CSOrientation.RightSide
                        CompSegs(3).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.OctagonSpecialOriel
                If UBound(CompSegs) = 2 Then
                    CompSegs(0).Orientation = CSOrientation.Head
                    CompSegs(1).Orientation = CSOrientation.Head
                    CompSegs(2).Orientation = CSOrientation.Sill
                End If
            Case WindowTypes.OctagonSpecialBay
                Select Case UBound(CompSegs)
                    Case 4
                        CompSegs(0).Orientation = CSOrientation.LeftSide
                        CompSegs(1).Orientation = CSOrientation.Head
                        CompSegs(2).Orientation = CSOrientation.Head
                        CompSegs(3).Orientation = CSOrientation.RightSide
                        CompSegs(4).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.BayWindow
                Select Case UBound(CompSegs)
                    Case 3
                        If ShapeFacing = 0 Then
                            CompSegs(0).Orientation = CSOrientation.Head
                            CompSegs(1).Orientation = CSOrientation.Head
                            CompSegs(2).Orientation = CSOrientation.RightSide
                        Else
                            CompSegs(0).Orientation = CSOrientation.LeftSide
                            CompSegs(1).Orientation = CSOrientation.Head
                            CompSegs(2).Orientation = CSOrientation.Head
                        End If
                        CompSegs(3).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.HeptagonSpecialOriel
                Select Case UBound(CompSegs)
                    Case 4
                        CompSegs(0).Orientation = CSOrientation.LeftSide
                        CompSegs(1).Orientation = CSOrientation.Head
                        CompSegs(2).Orientation = CSOrientation.Head
                        CompSegs(3).Orientation = CSOrientation.RightSide
                        CompSegs(4).Orientation = CSOrientation.Sill
                End Select

            ' For ovals the last of three segments is always the sill, and ShapeFacing only
            ' decides which of the first two is Head.
            Case WindowTypes.OvalEye, WindowTypes.Oval
                Select Case UBound(CompSegs)
                    Case 2
                        'oval position 0=right head 1=left head)
                        If ShapeFacing = 0 Then
                            CompSegs(0).Orientation = CSOrientation.Head
                            CompSegs(1).Orientation = CSOrientation.RightSide

                        Else
                            CompSegs(0).Orientation = CSOrientation.LeftSide
                            CompSegs(1).Orientation = CSOrientation.Head

                        End If
                        CompSegs(2).Orientation = CSOrientation.Sill

                End Select
            Case WindowTypes.TripleOctagon
                Select Case UBound(CompSegs)
                    Case 3
                        CompSegs(0).Orientation = CSOrientation.LeftSide
                        CompSegs(1).Orientation = CSOrientation.Head
                        CompSegs(2).Orientation = CSOrientation.RightSide
                        CompSegs(3).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.PalladianSill
                Select Case UBound(CompSegs)
                    Case 2
                        'palladiansill position 0=right head 1=left head 2=sill)
                        If ShapeFacing = 0 Then
                            CompSegs(0).Orientation = CSOrientation.Head
                            CompSegs(1).Orientation = CSOrientation.RightSide
                        Else
                            CompSegs(0).Orientation = CSOrientation.LeftSide
                            CompSegs(1).Orientation = CSOrientation.Head
                        End If
                        CompSegs(2).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.TiltTurnDouble
                'Rectangles
                Select Case UBound(CompSegs)
                    Case 3
                        CompSegs(0).Orientation = CSOrientation.Head
                        CompSegs(1).Orientation = CSOrientation.Head
                        CompSegs(2).Orientation = CSOrientation.Head
                        CompSegs(3).Orientation = CSOrientation.Head
                End Select
        End Select
        ' The caller gets every element back. Orientation is set only where a shape and count
        ' matched.
        Return CompSegs

    End Function

    ''' <summary>
    ''' Computes the box that holds every segment: the smallest X and Y are returned as the start,
    ''' and the width and height as the spans to the largest X and Y. Arcs are measured through the
    ''' box from GetArcWidthHeight. An empty list gives start 0,0 with width and height 0.
    ''' </summary>
    Private Sub GetOAValues(ByVal SegList As SegmentList, ByRef sngStartX As Single, ByRef sngStartY As Single, ByRef sngWidth As Single, ByRef sngHeight As Single)

        'get absolute maxima
        'Set initial ranges
        sngStartX = 0
        ' All four bounds start at zero. The seeding step in the loop keeps zero from acting as a
        ' false minimum or maximum.
        sngStartY = 0
        Dim maxX As Single = 0
        Dim maxY As Single = 0
        Dim startx, starty, x, y As Single
        Dim oLine As LineSegment
        Dim oRad As RadiusSegment
        Dim oRB As RadiusBox

        For Each oSeg As ISegment In SegList
            If oSeg.SegmentType = SegmentTypes.Line Then
                oLine = oSeg
                startx = oLine.StartX
                starty = oLine.StartY
                x = oLine.EndX
                y = oLine.EndY
            Else
                oRad = oSeg
                oRB = GetArcWidthHeight(oRad.CenterX, oRad.CenterY, oRad.Radius, oRad.StartAngle, oRad.EndAngle)
                startx = oRB.StartPoint.X
                starty = oRB.StartPoint.Y
                x = oRB.EndPoint.X
                y = oRB.EndPoint.Y
            End If
            ' The bounds are seeded from a segment while all four are still zero, which happens on
            ' the first segment. Example: a first line (2,3)-(5,1) seeds start (2,3) and max
            ' (5,1). The checks below then give min Y 1 and max Y 3, so the box is width 3 and
            ' height 2.
            If sngStartX = 0 And sngStartY = 0 And maxX = 0 And maxY = 0 Then
                sngStartX = startx
                sngStartY = starty
                maxX = x
                maxY = y
            End If

            ' Both endpoints are tested against each bound because a segment can run in either
            ' direction.
            If sngStartX > startx Then
                sngStartX = startx
            End If
            If sngStartX > x Then
                sngStartX = x
            End If
            If maxY < starty Then
                maxY = starty
            End If
            If maxY < y Then
                maxY = y
            End If
            If maxX < startx Then
                maxX = startx
            End If
            If maxX < x Then
                maxX = x
            End If
            If sngStartY > starty Then
                sngStartY = starty
            End If
            If sngStartY > y Then
                sngStartY = y
            End If
        Next
        ' Width and height are spans from the minimum, not end coordinates.
        sngWidth = maxX - sngStartX
        sngHeight = maxY - sngStartY
    End Sub

    ''' <summary>
    ''' Gives the direction of a line segment from its start to its end in radians, from 0 up to but
    ''' not including 2π. The surround builder uses it to pair straight edges.
    ''' </summary>
    Private Function GetAngle(ByVal oLine As LineSegment) As Double
        Dim TempAngle As Double

        TempAngle = GetAngle(oLine.StartX, oLine.StartY, oLine.EndX, oLine.EndY)
        Return TempAngle
    End Function

    ''' <summary>
    ''' Measures a grille bar's direction from its draw start point to its draw end point, with the
    ''' same range as the line version.
    ''' </summary>
    Private Function GetAngle(ByVal oGB As GrilleBar) As Double
        Dim TempAngle As Double

        TempAngle = GetAngle(oGB.DrawStartX, oGB.DrawStartY, oGB.DrawEndX, oGB.DrawEndY)
        Return TempAngle
    End Function

    ''' <summary>
    ''' Returns the direction from start to end in radians, measured from positive X towards
    ''' positive Y. X values equal to eight decimal places count as vertical: π/2 when Y increases,
    ''' otherwise 3π/2, which includes two identical points.
    ''' </summary>
    Private Function GetAngle(ByVal TempStartX As Double, ByVal TempStartY As Double, ByVal TempEndX As Double, ByVal TempEndY As Double) As Double
        Dim TempAngle As Double

        If Round(TempStartX, 8) = Round(TempEndX, 8) Then
            If TempStartY < TempEndY Then
                TempAngle = PI / 2
            Else
                TempAngle = 3 * PI / 2
            End If
        Else
            ' The base angle uses the absolute slope, so it lies between 0 and π/2. The branches
            ' then place it in the right quadrant. Example: (0,0) to (1,-1) gives π/4, and the
            ' rightward, downward branch turns that into 7π/4.
            TempAngle = Atan(Abs((TempStartY - TempEndY) / (TempStartX - TempEndX)))
            If TempStartX < TempEndX Then
                If TempStartY < TempEndY Then
                    TempAngle = TempAngle
                Else
                    ' A horizontal rightward line has a base angle of 0 and lands here as exactly
                    ' 2π, because its Y values are equal.
                    TempAngle = 2 * PI - TempAngle
                End If
            Else
                If TempStartY < TempEndY Then
                    TempAngle = PI - TempAngle
                Else
                    TempAngle = PI + TempAngle
                End If
            End If
        End If

        ' This loop brings 2π back to 0, so directions always fall in the range 0 to less than 2π.
        ' The wrap-around check in the matching loop relies on that range.
        While TempAngle >= (2 * PI)
            TempAngle -= (2 * PI)
        End While

        Return TempAngle

    End Function

    ''' <summary>
    ''' Widens the Single coordinates to Double and uses the Double version, so both overloads give
    ''' the same result for the same points.
    ''' </summary>
    Private Function GetAngle(ByVal TempStartX As Single, ByVal TempStartY As Single, ByVal TempEndX As Single, ByVal TempEndY As Single) As Double
        Dim TempAngle As Double

        TempAngle = GetAngle(CDbl(TempStartX), CDbl(TempStartY), CDbl(TempEndX), CDbl(TempEndY))

        Return TempAngle
    End Function
#End Region

#Region " Determine Company Calculated and CFD Maximum Values "

    ''' <summary>
    ''' Both outputs are set to -1 whatever glass is passed, and oGlass is not read. Callers always
    ''' receive -1 for NumberWide and NumberHigh.
    ''' </summary>
    Private Sub GetCompanyMaximums(ByVal oGlass As Glass, _
                                         ByRef NumberWide As Integer, ByRef NumberHigh As Integer)
        NumberWide = -1
        NumberHigh = -1
    End Sub

#End Region

End Class
