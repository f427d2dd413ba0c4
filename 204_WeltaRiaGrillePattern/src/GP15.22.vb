' Builds the band that surrounds a pane of glass in a grille pattern: the opening's edge segments
' are run through CalcCompLengths twice, once to get an outer edge (DO) and once an inner edge
' (IS), and each outer segment is closed against an inner one. The Sub form draws each band as a
' filled DrawRegion into a layer and may record the outer edge on a Glass. The function forms
' return the bands as IS-type GrilleBars and can also return one edge as a SegmentList.
' GetCompSegments tags segments with head, side and sill orientations by window shape before the
' passes, and GetAngle pairs straight edges by direction.
Option Strict Off
Option Explicit On

Imports System.Math
Imports ZALDETIA.ComponentPattern.Interface
Imports ZALDETIA.DrawingTool.DrawingObjects
Imports ZALDETIA.DrawingTool.LineWork
Imports ZALDETIA.Interface
Imports ZALDETIA.Components
Imports ZALDETIA.Components.ZALDETIAComponents
Imports ZALDETIA.Components.ExtruderComponents
Imports ZALDETIA.Components.CopingComponents
Imports ZALDETIA.Components.ExtrudedCladdingComponents
Imports ZALDETIA.Components.GrillePriceComponents
Imports ZALDETIA.Components.JobComponents
Imports ZALDETIA.Components.GrilleComponents
Imports ZALDETIA.DrawingTool
Imports DorroTo.RenderControl.Primes

Partial Public Class GP15
    Inherits clsGrillePattern

#Region " Local Class Methods Defining The Glass Surround Patterns "
    ''' <summary>
    ''' Pairs outer and inner segments strictly by index: oDO comes from the first CalcCompLengths
    ''' pass and oIS from the second, and element lngCnt of each forms one band. Each band is one
    ''' DrawRegion filled with oFill and added to oLayer. When oGlass is given, its DO bounds are
    ''' overwritten and one segment per band is appended to its DOSegments; existing entries are not
    ''' cleared first. oSegs may be replaced on return, as noted below.
    ''' </summary>
    Private Sub DrawSurround(ByRef oSegs() As CompSegment, ByRef oLayer As LayerContainer, ByRef oFill As PrimeFill, ByVal SurroundSillOffsetfromDLO As Single, ByVal SurroundSideOffsetfromDLO As Single, ByVal SurroundHeadOffsetfromDLO As Single, ByVal SurroundSillWidth As Single, ByVal SurroundSideWidth As Single, ByVal SurroundHeadWidth As Single, Optional ByVal oGlass As Glass = Nothing)
        '  INPUT PARAMETERS:
        '   oSegs - The component segments representing the DLO of the glass
        '   oLayer - The layer that will contain all the primes for the surround
        '   oFill - The fill that the surround will be filled in with
        '  OUTPUT PARAMETERS:
        '   oLayer - The current layer object with all the primes for the surround

        Dim dblSweep, dblStart, dblEnd As Double
        Dim lngCnt As Integer
        Dim oSettings1 As CompSettings
        Dim oDO() As CompSegment
        Dim oIS() As CompSegment
        ' Offsets are negated for the first pass, and the second pass uses width minus offset, so
        ' the two edges end up exactly one surround width apart.
        oSettings1.HeadO = -SurroundHeadOffsetfromDLO
        oSettings1.LeftSideO = -SurroundSideOffsetfromDLO
        oSettings1.RightSideO = -SurroundSideOffsetfromDLO
        oSettings1.SillO = -SurroundSillOffsetfromDLO
        ' The array returned here fixes how many bands are drawn, because the drawing loop runs
        ' over oDO, which has the same length.
        Dim oDOSegs() As CompSegment = CalcCompLengths(oSegs, oSettings1)
        'settings to define the surround
        For lngCnt = 0 To UBound(oDOSegs)
            ' The array grows by one element per iteration, so after the loop oDO has exactly as
            ' many entries as oDOSegs.
            ReDim Preserve oDO(0 To lngCnt)
            ' Both points must be created before their X and Y are assigned below; the fresh
            ' CompSegment element holds no point objects yet.
            oDO(lngCnt).EndPoint = New Point
            oDO(lngCnt).StartPoint = New Point
            'copy the right data from the OA to the surround structure
            oDO(lngCnt).JoineryEndAngle = oDOSegs(lngCnt).JoineryEndAngle
            oDO(lngCnt).EndPoint.X = oDOSegs(lngCnt).EndPoint.X
            oDO(lngCnt).EndPoint.Y = oDOSegs(lngCnt).EndPoint.Y
            oDO(lngCnt).ISRadius = oDOSegs(lngCnt).ISRadius
            oDO(lngCnt).Orientation = oDOSegs(lngCnt).Orientation
            oDO(lngCnt).OSRadius = oDOSegs(lngCnt).OSRadius
            oDO(lngCnt).JoineryStartAngle = oDOSegs(lngCnt).JoineryStartAngle
            oDO(lngCnt).StartPoint.X = oDOSegs(lngCnt).StartPoint.X
            oDO(lngCnt).StartPoint.Y = oDOSegs(lngCnt).StartPoint.Y
            oDO(lngCnt).RadiusEndAngle = oDOSegs(lngCnt).RadiusEndAngle
            oDO(lngCnt).RadiusStartAngle = oDOSegs(lngCnt).RadiusStartAngle
            oDO(lngCnt).RadiusSweepAngle = oDOSegs(lngCnt).RadiusSweepAngle
            oDO(lngCnt).LineSeg = oDOSegs(lngCnt).LineSeg
            oDO(lngCnt).RadSeg = oDOSegs(lngCnt).RadSeg
        Next
        ' The overall width, height and start values are copied only into element 0, which is the
        ' only element later read for the glass's DO bounds.
        oDO(0).OAWidth = oDOSegs(0).OAWidth
        oDO(0).OAHeight = oDOSegs(0).OAHeight
        oDO(0).OAStartX = oDOSegs(0).OAStartX
        oDO(0).OAStartY = oDOSegs(0).OAStartY
        ' When the offset pass returned a different number of segments than it was given, oSegs is
        ' replaced by the offset segments. The inner pass then works from them, adding only the
        ' width, and the caller sees the replacement through ByRef.
        If UBound(oSegs) = UBound(oDOSegs) Then
            ' Worked example: a head width of 1.0 with an offset of 0.25 gives -0.25 for the first
            ' pass and 0.75 here, so the head band is 1.0 wide.
            oSettings1.HeadO = SurroundHeadWidth - SurroundHeadOffsetfromDLO
            oSettings1.LeftSideO = SurroundSideWidth - SurroundSideOffsetfromDLO
            oSettings1.RightSideO = SurroundSideWidth - SurroundSideOffsetfromDLO
            oSettings1.SillO = SurroundSillWidth - SurroundSillOffsetfromDLO
        Else
            oSettings1.HeadO = SurroundHeadWidth
            oSettings1.LeftSideO = SurroundSideWidth
            oSettings1.RightSideO = SurroundSideWidth
            oSettings1.SillO = SurroundSillWidth
            oSegs = oDOSegs
        End If
        ' The inner pass reads oSegs, which by now may be the outer segments; in that case the
        ' settings above are plain widths and not width minus offset.
        oIS = CalcCompLengths(oSegs, oSettings1)
        ' The glass's daylight-opening bounds are taken from the outer pass, so they describe the
        ' surround's outer edge, not the original oSegs.
        If oGlass IsNot Nothing Then
            oGlass.DOStartX = oDO(0).OAStartX
            oGlass.DOStartY = oDO(0).OAStartY
            oGlass.DOWidth = oDO(0).OAWidth
            oGlass.DOHeight = oDO(0).OAHeight
        End If
        ' Each outer segment yields at most one DrawRegion; a segment whose guards below fail adds
        ' nothing to oLayer.
        For lngCnt = 0 To UBound(oDO)
            If Not oDO Is Nothing And Not oIS Is Nothing Then
                ' Drawing proceeds only when oIS has at least as many entries as oDO, which keeps
                ' oIS(lngCnt) within range for every lngCnt.
                If oIS.Length > UBound(oDO) And oDO.Length > UBound(oDO) Then
                    'when we draw out the outline of the surround we will use a draw region.  A draw region is just a collection of directions that
                    ' we give the drawing machine.
                    Dim oDraw As New DrawRegion(oFill)
                    ' A positive outside radius marks an arc segment. The band is traced as a
                    ' closed loop: inner arc forward, a line out to the outer end, the outer arc
                    ' backward, and a line back to the inner start.
                    If oDO(lngCnt).OSRadius > 0 Then
                        oIS(lngCnt).RadSeg.Radius = oIS(lngCnt).OSRadius
                        oDO(lngCnt).RadSeg.Radius = oDO(lngCnt).OSRadius
                        'we will travel across the top using an Arc
                        dblEnd = oIS(lngCnt).RadiusEndAngle
                        dblStart = oIS(lngCnt).RadiusStartAngle
                        dblSweep = oIS(lngCnt).RadiusSweepAngle
                        ' The inner arc is drawn with its own start angle and sweep, so the path
                        ' ends at the inner segment's end point, where the next line picks it up.
                        oDraw.AddArc(oIS(lngCnt).RadSeg.CenterX, oIS(lngCnt).RadSeg.CenterY, oIS(lngCnt).OSRadius, dblStart, dblSweep)
                        'now we will go from the DO to the IS using a line
                        oDraw.AddLine(oIS(lngCnt).EndPoint.X, oIS(lngCnt).EndPoint.Y, oDO(lngCnt).EndPoint.X, oDO(lngCnt).EndPoint.Y)
                        dblEnd = oDO(lngCnt).RadiusEndAngle
                        dblStart = oDO(lngCnt).RadiusStartAngle
                        dblSweep = oDO(lngCnt).RadiusSweepAngle
                        ' Starting at the outer end angle with a negative sweep runs the outer arc
                        ' backward, from its end point to its start point, so the region's path
                        ' stays continuous.
                        oDraw.AddArc(oDO(lngCnt).RadSeg.CenterX, oDO(lngCnt).RadSeg.CenterY, oDO(lngCnt).OSRadius, dblEnd, -dblSweep)
                        'each iteration is connected by a line, since RadiusEndAngle starts at the beginning and moves clockwise then StartAngle is used as the stopping point
                        oDraw.AddLine(oDO(lngCnt).StartPoint.X, oDO(lngCnt).StartPoint.Y, oIS(lngCnt).StartPoint.X, oIS(lngCnt).StartPoint.Y)
                        If oGlass IsNot Nothing Then
                            ' At this point dblStart and dblSweep hold the outer segment's angles,
                            ' reassigned just above, so the glass receives the outer arc.
                            oGlass.DOSegments.AddRadiusSegment(oDO(lngCnt).RadSeg.Radius, oDO(lngCnt).RadSeg.CenterX, oDO(lngCnt).RadSeg.CenterY, dblStart, dblSweep)
                        End If
                    Else
                        If Not oIS Is Nothing Then
                            'here we will just create a line from the IS to the DO
                            oDraw.AddLine(oIS(lngCnt).StartPoint.X, oIS(lngCnt).StartPoint.Y, oIS(lngCnt).EndPoint.X, oIS(lngCnt).EndPoint.Y)
                            oDraw.AddLine(oIS(lngCnt).EndPoint.X, oIS(lngCnt).EndPoint.Y, oDO(lngCnt).EndPoint.X, oDO(lngCnt).EndPoint.Y)
                            oDraw.AddLine(oDO(lngCnt).EndPoint.X, oDO(lngCnt).EndPoint.Y, oDO(lngCnt).StartPoint.X, oDO(lngCnt).StartPoint.Y)
                            oDraw.AddLine(oDO(lngCnt).StartPoint.X, oDO(lngCnt).StartPoint.Y, oIS(lngCnt).StartPoint.X, oIS(lngCnt).StartPoint.Y)
                        End If
                        If oGlass IsNot Nothing Then
                            oGlass.DOSegments.AddLineSegment(oDO(lngCnt).StartPoint.X, oDO(lngCnt).StartPoint.Y, oDO(lngCnt).EndPoint.X, oDO(lngCnt).EndPoint.Y)
                        End If
                    End If
                    ' The region is added even when its inner branch drew nothing, because the
                    ' layer call sits outside both branches.
                    oLayer.AddPrime(oDraw)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Chooses which segment list the band is built from: the glass's daylight-opening segments by
    ''' default, or its glass segments for any other start point. Both calls use the glass's shape,
    ''' and ISSurround is passed on ByRef so the caller receives the edge list.
    ''' </summary>
    Private Function DrawSurround(ByVal oGlass As Glass, ByVal SurroundSillOffset As Single,
                                  ByVal SurroundSideOffset As Single, ByVal SurroundHeadOffset As Single, ByVal SurroundSillWidth As Single,
                                  ByVal SurroundSideWidth As Single, ByVal SurroundHeadWidth As Single,
                                  Optional ByRef ISSurround As SegmentList = Nothing, Optional ByVal StartPoint As DivisionStartPointEnum = DivisionStartPointEnum.Daylight_Opening) As GrilleBarList
        If StartPoint = DivisionStartPointEnum.Daylight_Opening Then
            Return DrawSurround(oGlass.DOSegments, oGlass.GlassShape, SurroundSillOffset, SurroundSideOffset, SurroundHeadOffset, SurroundSillWidth, SurroundSideWidth, SurroundHeadWidth, ISSurround)
        Else
            Return DrawSurround(oGlass.GlassSegments, oGlass.GlassShape, SurroundSillOffset, SurroundSideOffset, SurroundHeadOffset, SurroundSillWidth, SurroundSideWidth, SurroundHeadWidth, ISSurround)
        End If
    End Function
    ''' <summary>
    ''' Builds one IS-type GrilleBar per outer segment that finds an inner partner. Segments are
    ''' oriented for the interior view, passed through CalcCompLengths with negated offsets for the
    ''' outer edge and width minus offset for the inner edge, and then paired by geometry rather
    ''' than by index, so the two results need not line up element for element. Bars with no
    ''' segments are dropped. Unlike the Sub form, this one sets one SideO for both sides.
    ''' </summary>
    Private Function DrawSurround(ByVal oSegList As SegmentList, ByVal Shape As WindowTypes, ByVal SurroundSillOffset As Single,
                                  ByVal SurroundSideOffset As Single, ByVal SurroundHeadOffset As Single, ByVal SurroundSillWidth As Single,
                                  ByVal SurroundSideWidth As Single, ByVal SurroundHeadWidth As Single,
                                  Optional ByRef ISSurround As SegmentList = Nothing) As GrilleBarList
        Dim lngCounter, lngCounter1 As Integer, oSettings1 As CompSettings, sngRadStart As Double, sngRadEnd As Double

        Dim oSurrounds As New GrilleBarList
        Dim oCompSegs(oSegList.Count - 1) As CompSegment
        Dim sngSweep As Double
        Dim oDO() As CompSegment
        ' The array sized on the previous line is replaced by this result; interior facing decides
        ' the orientations for the three-segment shapes that differ by facing.
        oCompSegs = GetCompSegments(oSegList, Shape, FacingTypes.Interior)

        ' An empty segment list gives an empty, non-Nothing array, so the passes below still run.
        If oCompSegs IsNot Nothing Then
            ' The first pass pushes each edge outward from the input by its offset; the result,
            ' copied into oDO, is the band's outer edge.
            oSettings1.HeadO = -SurroundHeadOffset
            oSettings1.SideO = -SurroundSideOffset
            oSettings1.SillO = -SurroundSillOffset
            Dim oDOSegs() As CompSegment = CalcCompLengths(oCompSegs, oSettings1)
            If Not IsNothing(oDOSegs) Then
                For lngCounter = 0 To UBound(oDOSegs)
                    ReDim Preserve oDO(0 To lngCounter)
                    oDO(lngCounter).EndPoint = New Point
                    oDO(lngCounter).StartPoint = New Point
                    'copy the right data from the OA to the surround structure
                    oDO(lngCounter).JoineryEndAngle = oDOSegs(lngCounter).JoineryEndAngle
                    oDO(lngCounter).EndPoint.X = oDOSegs(lngCounter).EndPoint.X
                    oDO(lngCounter).EndPoint.Y = oDOSegs(lngCounter).EndPoint.Y
                    oDO(lngCounter).ISRadius = oDOSegs(lngCounter).ISRadius
                    oDO(lngCounter).Orientation = oDOSegs(lngCounter).Orientation
                    oDO(lngCounter).OSRadius = oDOSegs(lngCounter).OSRadius
                    oDO(lngCounter).JoineryStartAngle = oDOSegs(lngCounter).JoineryStartAngle
                    oDO(lngCounter).StartPoint.X = oDOSegs(lngCounter).StartPoint.X
                    oDO(lngCounter).StartPoint.Y = oDOSegs(lngCounter).StartPoint.Y
                    oDO(lngCounter).RadiusEndAngle = oDOSegs(lngCounter).RadiusEndAngle
                    oDO(lngCounter).RadiusStartAngle = oDOSegs(lngCounter).RadiusStartAngle
                    oDO(lngCounter).RadiusSweepAngle = oDOSegs(lngCounter).RadiusSweepAngle
                    oDO(lngCounter).LineSeg = oDOSegs(lngCounter).LineSeg
                    oDO(lngCounter).RadSeg = oDOSegs(lngCounter).RadSeg
                Next
            End If


            ' Assigning Nothing resets every field of the CompSettings structure to its default,
            ' so no value from the first pass carries into the second.
            oSettings1 = Nothing
            oSettings1.HeadO = SurroundHeadWidth - SurroundHeadOffset
            oSettings1.SideO = SurroundSideWidth - SurroundSideOffset
            oSettings1.SillO = SurroundSillWidth - SurroundSillOffset
            ' This second pass runs on the same oCompSegs as the first, so each inner edge lies
            ' exactly one surround width from its outer edge.
            Dim oISSegs() As CompSegment = CalcCompLengths(oCompSegs, oSettings1)
            If Not IsNothing(oDO) Then
                For lngCounter = 0 To UBound(oDO)
                    Dim oNewBar As New GrilleBar
                    Dim MatchingISSegNum As Integer = -1
                    ' Arcs are paired with the first inner arc whose centre lies within 0.015625
                    ' of the outer centre in both X and Y; straight edges are paired by direction
                    ' below.
                    If oDO(lngCounter).OSRadius > 0 Then
                        For lngCounter1 = 0 To UBound(oISSegs)
                            If oISSegs(lngCounter1).OSRadius > 0 Then
                                ' Example: outer centre (10, 20) and inner centre (10.01, 20)
                                ' differ by 0.01 in X, which is within 0.015625, so they pair.
                                If Abs(oDO(lngCounter).RadSeg.CenterX - oISSegs(lngCounter1).RadSeg.CenterX) <= 0.015625 AndAlso
                                   Abs(oDO(lngCounter).RadSeg.CenterY - oISSegs(lngCounter1).RadSeg.CenterY) <= 0.015625 Then
                                    MatchingISSegNum = lngCounter1
                                    Exit For
                                    'without a fine tolerance level I was seeing weird math error and odd outputs, this seems to solve the problem.
                                End If
                            End If
                            'we will now have a matching IS segment to work with.
                        Next


                    Else
                        ' GetAngle returns a direction from 0 up to just under a full turn, which
                        ' is what the wrap-around test below relies on.
                        Dim dblDOAngle As Double = GetAngle(oDO(lngCounter).LineSeg)
                        For lngCounter1 = 0 To UBound(oISSegs)
                            If Not oISSegs(lngCounter1).OSRadius > 0 Then
                                Dim dblISAngle As Double = GetAngle(oISSegs(lngCounter1).LineSeg)
                                ' Offsetting keeps each straight edge parallel, so a DO line is
                                ' paired with the first inner line whose direction is within
                                ' 0.15625 radians (about 9 degrees). Only arcs are skipped here.
                                ' Directions near 0 and near 2π are treated as close.
                                If Abs(dblDOAngle - dblISAngle) <= 0.15625 OrElse Abs(dblDOAngle - dblISAngle) >= 2 * PI - 0.15625 Then
                                    MatchingISSegNum = lngCounter1
                                    Exit For
                                    'without a fine tolerance level I was running into weird math error and odd outputs, this seems to solve the problem.
                                End If
                            End If
                            'we will now have a matching IS segment to work with.
                        Next
                    End If

                    ' An outer segment with no partner produces no bar.
                    If MatchingISSegNum < 0 OrElse MatchingISSegNum > UBound(oISSegs) Then Continue For

                    ' The arc branch needs RadSeg on both segments; otherwise the line branch
                    ' needs LineSeg on both, and if neither holds the bar stays empty and is not
                    ' added.
                    If Not (oDO(lngCounter).RadSeg Is Nothing) And Not (oISSegs(MatchingISSegNum).RadSeg Is Nothing) Then

                        'if the outside radius of the IS segment that we found is different than the one in the DO segment
                        'add a Radius bar from the outside to the inside radius
                        If Not Abs(oISSegs(MatchingISSegNum).OSRadius - oDO(lngCounter).OSRadius) < 0.0001 Then
                            oISSegs(MatchingISSegNum).RadSeg.Radius = oISSegs(MatchingISSegNum).OSRadius
                            oDO(lngCounter).RadSeg.Radius = oDO(lngCounter).OSRadius
                            'grabing the start angles and end angles of the IS(matching segment)
                            sngRadEnd = oISSegs(MatchingISSegNum).RadiusEndAngle
                            sngRadStart = oISSegs(MatchingISSegNum).RadiusStartAngle
                            sngSweep = oISSegs(MatchingISSegNum).RadiusSweepAngle

                            'now assign the values to the grillebar to be returned.
                            oNewBar.CenterX = oISSegs(MatchingISSegNum).RadSeg.CenterX
                            oNewBar.CenterY = oISSegs(MatchingISSegNum).RadSeg.CenterY
                            oNewBar.EndRad = sngRadStart
                            oNewBar.Radius = oISSegs(MatchingISSegNum).RadSeg.Radius
                            oNewBar.StartRad = sngRadEnd
                            ' The bar's draw points come from the outer segment, while its centre
                            ' and radius come from the matching inner arc.
                            oNewBar.DrawEndX = oDO(lngCounter).EndPoint.X
                            oNewBar.DrawEndY = oDO(lngCounter).EndPoint.Y
                            oNewBar.DrawStartX = oDO(lngCounter).StartPoint.X
                            oNewBar.DrawStartY = oDO(lngCounter).StartPoint.Y
                            'a full circle is drawn as two complete rings
                            If Abs(sngRadStart) < utilConst.degree1 AndAlso
                            Abs(sngSweep - utilConst.PI2) < utilConst.degree1 Then
                                ' When the inner arc starts within utilConst.degree1 of zero and
                                ' sweeps within utilConst.degree1 of utilConst.PI2, the band is
                                ' stored as two whole rings instead of an outline.
                                oNewBar.GrilleBarSegments.Add(New RadiusSegment(oISSegs(MatchingISSegNum).OSRadius,
                                oISSegs(MatchingISSegNum).RadSeg.CenterX, oISSegs(MatchingISSegNum).RadSeg.CenterY, 0, 6.28144))
                                oNewBar.GrilleBarSegments.Add(New RadiusSegment(oDO(lngCounter).ISRadius,
                                oDO(lngCounter).RadSeg.CenterX, oDO(lngCounter).RadSeg.CenterY, 0, 6.28144))
                            End If

                            ' Reached only when the ring case above added nothing, so a bar holds
                            ' either two rings or the four-part outline, never both.
                            If oNewBar.GrilleBarSegments.Count = 0 Then
                                'outline the surround: the IS arc, a line to the DO, the DO arc reversed and a line back to the IS
                                oNewBar.GrilleBarSegments.Add(New RadiusSegment(oISSegs(MatchingISSegNum).OSRadius,
                                oISSegs(MatchingISSegNum).RadSeg.CenterX, oISSegs(MatchingISSegNum).RadSeg.CenterY, sngRadStart, sngSweep))
                                oNewBar.GrilleBarSegments.Add(New LineSegment(
                                oISSegs(MatchingISSegNum).EndPoint.X, oISSegs(MatchingISSegNum).EndPoint.Y,
                                oDO(lngCounter).EndPoint.X, oDO(lngCounter).EndPoint.Y
                                ))
                                ' The outer angles replace the inner ones here, so the outer arc
                                ' below uses its own start, end and sweep.
                                sngRadEnd = oDO(lngCounter).RadiusEndAngle
                                sngRadStart = oDO(lngCounter).RadiusStartAngle
                                sngSweep = oDO(lngCounter).RadiusSweepAngle
                                ' Starting at the outer end angle with a negative sweep traverses
                                ' the outer arc backward, which keeps the outline a continuous
                                ' loop.
                                oNewBar.GrilleBarSegments.Add(New RadiusSegment(oDO(lngCounter).ISRadius,
                                oDO(lngCounter).RadSeg.CenterX, oDO(lngCounter).RadSeg.CenterY, sngRadEnd, -sngSweep))
                                oNewBar.GrilleBarSegments.Add(New LineSegment(oDO(lngCounter).StartPoint.X, oDO(lngCounter).StartPoint.Y,
                                oISSegs(MatchingISSegNum).StartPoint.X, oISSegs(MatchingISSegNum).StartPoint.Y
                                ))
                            End If
                        End If
                        'if both the OS and the IS is a line, we add 4 lines to the part.
                    ElseIf (Not oDO(lngCounter).LineSeg Is Nothing) And (Not oISSegs(MatchingISSegNum).LineSeg Is Nothing) Then
                        ' For straight bands the draw points are the outer line's own end points,
                        ' and the four lines form the inner start, inner end, outer end, outer
                        ' start quadrilateral.
                        oNewBar.DrawStartX = oDO(lngCounter).LineSeg.StartX
                        oNewBar.DrawStartY = oDO(lngCounter).LineSeg.StartY
                        oNewBar.DrawEndX = oDO(lngCounter).LineSeg.EndX
                        oNewBar.DrawEndY = oDO(lngCounter).LineSeg.EndY
                        'these are just lines connecting each point of the IS to the corresponding point on the DO
                        oNewBar.GrilleBarSegments.Add(New LineSegment(oISSegs(MatchingISSegNum).StartPoint.X, oISSegs(MatchingISSegNum).StartPoint.Y,
                        oISSegs(MatchingISSegNum).EndPoint.X, oISSegs(MatchingISSegNum).EndPoint.Y))
                        oNewBar.GrilleBarSegments.Add(New LineSegment(oISSegs(MatchingISSegNum).EndPoint.X, oISSegs(MatchingISSegNum).EndPoint.Y,
                        oDO(lngCounter).EndPoint.X, oDO(lngCounter).EndPoint.Y))
                        oNewBar.GrilleBarSegments.Add(New LineSegment(oDO(lngCounter).EndPoint.X, oDO(lngCounter).EndPoint.Y,
                        oDO(lngCounter).StartPoint.X, oDO(lngCounter).StartPoint.Y))
                        oNewBar.GrilleBarSegments.Add(New LineSegment(oDO(lngCounter).StartPoint.X, oDO(lngCounter).StartPoint.Y,
                        oISSegs(MatchingISSegNum).StartPoint.X, oISSegs(MatchingISSegNum).StartPoint.Y))

                    End If
                    ' Every bar built here is typed IS, including ones left empty.
                    oNewBar.GrilleBarType = GrilleBarTypes.IS
                    ' Only bars that received at least one segment are returned, so the list can
                    ' be shorter than oDO.
                    If oNewBar.GrilleBarSegments.Count > 0 Then oSurrounds.Add(oNewBar)
                Next
            End If
            ' The edge list is built only when the caller passed a non-Nothing list, and the
            ' caller's list is replaced by a new one, not added to.
            If Not ISSurround Is Nothing Then
                Dim oSegments As New SegmentList
                Dim oSegs() As CompSegment
                ' A negative side width returns the inner edge; any other value returns the outer
                ' edge.
                If SurroundSideWidth < 0 Then
                    oSegs = oISSegs
                Else
                    oSegs = oDO
                End If
                If Not IsNothing(oSegs) Then
                    For lngCounter = 0 To UBound(oSegs)
                        If oSegs(lngCounter).OSRadius > 0 Then
                            sngRadEnd = oSegs(lngCounter).RadiusEndAngle
                            sngRadStart = oSegs(lngCounter).RadiusStartAngle
                            sngSweep = oSegs(lngCounter).RadiusSweepAngle

                            ' The arc starts at RadiusEndAngle minus the sweep; for example an end
                            ' angle of 3.0 with a sweep of 1.0 gives a start of 2.0 and a sweep of
                            ' 1.0.
                            Dim oRad As New RadiusSegment(oSegs(lngCounter).OSRadius,
                              oSegs(lngCounter).RadSeg.CenterX, oSegs(lngCounter).RadSeg.CenterY,
                              sngRadEnd - sngSweep, sngSweep)
                            ' An arc whose StartAngle is within utilConst.degree1 of minus
                            ' utilConst.PI2 and whose EndAngle is within it of utilConst.PI2 is
                            ' reset to 0 and 6.28144, the same span used for the full-circle rings
                            ' above.
                            If Abs(-oRad.StartAngle - utilConst.PI2) < utilConst.degree1 AndAlso Abs(oRad.EndAngle - utilConst.PI2) < utilConst.degree1 Then
                                oRad.StartAngle = 0
                                oRad.EndAngle = 6.28144
                            End If
                            oSegments.Add(oRad)
                        Else
                            oSegments.Add(New LineSegment(oSegs(lngCounter).StartPoint.X, oSegs(lngCounter).StartPoint.Y,
                                                          oSegs(lngCounter).EndPoint.X, oSegs(lngCounter).EndPoint.Y))
                        End If
                    Next
                End If
                ' If oSegs was Nothing, the caller still receives a new, empty list.
                ISSurround = oSegments
            End If

        End If
        ' The result is an empty list, not Nothing, when the input yields no bars.
        Return oSurrounds
    End Function

    ''' <summary>
    ''' Wraps each segment of the list in a CompSegment, in list order, and then sets Orientation
    ''' from the window shape and the segment count. CalcCompLengths receives these orientations
    ''' alongside settings named for head, sides and sill. A count that a shape does not expect
    ''' leaves every Orientation at its default value. Facing matters only for the three-segment arc
    ''' and trapezoid family, the end gable, the right triangles and the quarter round, where
    ''' exterior and interior tags mirror each other.
    ''' </summary>
    Private Function GetCompSegments(ByVal oSegList As SegmentList, ByVal SegShape As WindowTypes, ByVal ShapeFacing As FacingTypes) As CompSegment()
        Dim i As Integer
        ' The array size is the list count minus one; an empty list gives a zero-length array, and
        ' the function returns it with no orientations set.
        Dim oCompSegs(oSegList.Count - 1) As CompSegment
        Dim oSeg As ISegment
        i = 0
        ' The index i follows the list's enumeration order, so orientation index n refers to the
        ' nth segment of oSegList.
        For Each oSeg In oSegList
            oCompSegs(i).Seg = oSeg
            i += 1
        Next
        Select Case SegShape
            Case WindowTypes.Arc, WindowTypes.ArcLeaner, WindowTypes.EndArc, WindowTypes.EndArcLeaner, WindowTypes.EllipseArc, WindowTypes.EllipseArcLeaner, WindowTypes.Trapezoid, WindowTypes.TrapezoidShaft
                ' UBound is the segment count minus one, so Case 3 is a four-segment outline and
                ' Case 1 a two-segment one; one segment, or more than four, gets no orientation.
                Select Case UBound(oCompSegs)
                    Case 3
                        oCompSegs(0).Orientation = CSOrientation.LeftSide
                        oCompSegs(1).Orientation = CSOrientation.Head
                        oCompSegs(2).Orientation = CSOrientation.RightSide
                        oCompSegs(3).Orientation = CSOrientation.Sill
                    Case 2
                        ' With three segments the exterior view tags head, right side, sill and
                        ' the interior view tags left side, head, sill.
                        If ShapeFacing = FacingTypes.Exterior Then
                            oCompSegs(0).Orientation = CSOrientation.Head
                            oCompSegs(1).Orientation = CSOrientation.RightSide
                            oCompSegs(2).Orientation = CSOrientation.Sill
                        Else
                            oCompSegs(0).Orientation = CSOrientation.LeftSide
                            oCompSegs(1).Orientation = CSOrientation.Head
                            oCompSegs(2).Orientation = CSOrientation.Sill
                        End If
                    Case 1
                        oCompSegs(0).Orientation = CSOrientation.Head
                        oCompSegs(1).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.EyeBrow
                If UBound(oCompSegs) = 4 Then
                    oCompSegs(0).Orientation = CSOrientation.LeftSide
                    oCompSegs(1).Orientation = CSOrientation.Head
                    oCompSegs(2).Orientation = CSOrientation.Head
                    oCompSegs(3).Orientation = CSOrientation.RightSide
                    oCompSegs(4).Orientation = CSOrientation.Sill
                End If
            Case WindowTypes.EyeBrowLeaner
                If UBound(oCompSegs) = 5 Then
                    oCompSegs(0).Orientation = CSOrientation.LeftSide
                    oCompSegs(1).Orientation = CSOrientation.Head
                    oCompSegs(2).Orientation = CSOrientation.Head
                    oCompSegs(3).Orientation = CSOrientation.Head
                    oCompSegs(4).Orientation = CSOrientation.RightSide
                    oCompSegs(5).Orientation = CSOrientation.Sill
                End If
            Case WindowTypes.Triangle
                If UBound(oCompSegs) = 3 Then
                    oCompSegs(0).Orientation = CSOrientation.Head
                    oCompSegs(1).Orientation = CSOrientation.Head
                    oCompSegs(2).Orientation = CSOrientation.Head
                    oCompSegs(3).Orientation = CSOrientation.Sill
                End If
            Case WindowTypes.EndTriangle
                If UBound(oCompSegs) = 5 Then
                    oCompSegs(0).Orientation = CSOrientation.LeftSide
                    oCompSegs(1).Orientation = CSOrientation.Head
                    oCompSegs(2).Orientation = CSOrientation.Head
                    oCompSegs(3).Orientation = CSOrientation.Head
                    oCompSegs(4).Orientation = CSOrientation.RightSide
                    oCompSegs(5).Orientation = CSOrientation.Sill
                End If
            Case WindowTypes.SingleHung
                If UBound(oCompSegs) = 1 Then
                    oCompSegs(0).Orientation = CSOrientation.Head
                    oCompSegs(1).Orientation = CSOrientation.Sill
                End If
            ' These shapes tag every segment as Head, whatever the count.
            Case WindowTypes.Circle, WindowTypes.Diamond, WindowTypes.Octagon, WindowTypes.SquareTurnedDiamond
                For i = 0 To UBound(oCompSegs)
                    oCompSegs(i).Orientation = CSOrientation.Head
                Next
            Case WindowTypes.Deck
                If UBound(oCompSegs) = 2 Then
                    oCompSegs(0).Orientation = CSOrientation.Head
                    oCompSegs(1).Orientation = CSOrientation.Head
                    oCompSegs(2).Orientation = CSOrientation.Sill
                End If
            Case WindowTypes.HalfRound
                If UBound(oCompSegs) = 4 Then
                    oCompSegs(0).Orientation = CSOrientation.LeftSide
                    oCompSegs(1).Orientation = CSOrientation.Head
                    oCompSegs(2).Orientation = CSOrientation.Head
                    oCompSegs(3).Orientation = CSOrientation.RightSide
                    oCompSegs(4).Orientation = CSOrientation.Sill
                End If
            Case WindowTypes.Rectangle
                Select Case UBound(oCompSegs)
                    Case 3
                        oCompSegs(0).Orientation = CSOrientation.LeftSide
                        oCompSegs(1).Orientation = CSOrientation.Head
                        oCompSegs(2).Orientation = CSOrientation.RightSide
                        oCompSegs(3).Orientation = CSOrientation.Sill
                    ' A three-segment rectangle matches this case and gets no orientations.
                    Case 2
                    Case 1
                        oCompSegs(0).Orientation = CSOrientation.Head
                        oCompSegs(1).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.Gable
                If UBound(oCompSegs) = 2 Then
                    oCompSegs(0).Orientation = CSOrientation.Head
                    oCompSegs(1).Orientation = CSOrientation.Head
                    oCompSegs(2).Orientation = CSOrientation.Sill
                End If
            Case WindowTypes.RectangleLeaner, WindowTypes.RectangleMulled
                If UBound(oCompSegs) = 4 Then
                    oCompSegs(0).Orientation = CSOrientation.LeftSide
                    oCompSegs(1).Orientation = CSOrientation.Head
                    oCompSegs(2).Orientation = CSOrientation.Head
                    oCompSegs(3).Orientation = CSOrientation.RightSide
                    oCompSegs(4).Orientation = CSOrientation.Sill
                End If
            Case WindowTypes.EndGable
                If UBound(oCompSegs) = 3 Then
                    If ShapeFacing = FacingTypes.Exterior Then
                        oCompSegs(0).Orientation = CSOrientation.Head
                        oCompSegs(1).Orientation = CSOrientation.Head
                        oCompSegs(2).Orientation = CSOrientation.RightSide
                    Else
                        oCompSegs(0).Orientation = CSOrientation.LeftSide
                        oCompSegs(1).Orientation = CSOrientation.Head
                        oCompSegs(2).Orientation = CSOrientation.Head
                    End If
                    oCompSegs(3).Orientation = CSOrientation.Sill
                End If
            Case WindowTypes.RightTriangle, WindowTypes.RightTriangleLeaner
                If UBound(oCompSegs) = 2 Then
                    If ShapeFacing = FacingTypes.Exterior Then
                        oCompSegs(0).Orientation = CSOrientation.Head
                        oCompSegs(1).Orientation = CSOrientation.RightSide
                    Else
                        oCompSegs(0).Orientation = CSOrientation.LeftSide
                        oCompSegs(1).Orientation = CSOrientation.Head
                    End If
                    oCompSegs(2).Orientation = CSOrientation.Sill
                End If
            Case WindowTypes.StandardTrapezoid
                If UBound(oCompSegs) = 3 Then
                    oCompSegs(0).Orientation = CSOrientation.LeftSide
                    oCompSegs(1).Orientation = CSOrientation.Head
                    oCompSegs(2).Orientation = CSOrientation.RightSide
                    oCompSegs(3).Orientation = CSOrientation.Sill
                End If
            Case WindowTypes.QuarterRound
                If UBound(oCompSegs) = 2 Then
                    If ShapeFacing = FacingTypes.Exterior Then
                        oCompSegs(0).Orientation = CSOrientation.Head
                        oCompSegs(1).Orientation = CSOrientation.RightSide
                    Else
                        oCompSegs(0).Orientation = CSOrientation.LeftSide
                        oCompSegs(1).Orientation = CSOrientation.Head
                    End If
                    oCompSegs(2).Orientation = CSOrientation.Sill
                End If
            ' A four-segment parallelogram is tagged Head throughout, so it has no side or sill
            ' segments.
            Case WindowTypes.Parallelogram
                If UBound(oCompSegs) = 3 Then
                    oCompSegs(0).Orientation = CSOrientation.Head
                    oCompSegs(1).Orientation = CSOrientation.Head
                    oCompSegs(2).Orientation = CSOrientation.Head
                    oCompSegs(3).Orientation = CSOrientation.Head
                End If
        End Select

        Return oCompSegs
    End Function

    ''' <summary>
    ''' Returns the bounding box of a segment list through its ByRef arguments: the smallest X and Y
    ''' as the start, and the spans up to the largest X and Y as width and height. Example: lines
    ''' (1,2)-(5,2) and (5,2)-(5,7) give a start of (1,2), a width of 4 and a height of 5. An empty
    ''' list returns all zeros.
    ''' </summary>
    Private Sub GetOAValues(ByVal SegList As SegmentList, ByRef sngStartX As Single, ByRef sngStartY As Single,
                            ByRef sngWidth As Single, ByRef sngHeight As Single)
        Dim Seg As ISegment
        Dim Line As LineSegment
        Dim Curve As RadiusSegment
        Dim sngBLX, sngBLY As Single, sngBRY, sngBRX As Single
        sngStartX = 0
        sngStartY = 0

        Dim sngMaxX As Single = 0
        Dim sngMaxY As Single = 0
        Dim oArcWidth As RadiusBox

        For Each Seg In SegList
            If Seg.SegmentType = SegmentTypes.Line Then
                Line = DirectCast(Seg, LineSegment)
                sngBLX = Line.StartX
                sngBLY = Line.StartY
                sngBRX = Line.EndX
                sngBRY = Line.EndY
            Else
                Curve = DirectCast(Seg, RadiusSegment)
                ' For arcs, the StartPoint and EndPoint of the RadiusBox returned by
                ' GetArcWidthHeight take the place of the two end points used for lines.
                oArcWidth = GetArcWidthHeight(Curve.CenterX, Curve.CenterY, Curve.Radius, Curve.StartAngle, Curve.EndAngle)
                sngBLX = oArcWidth.StartPoint.X
                sngBLY = oArcWidth.StartPoint.Y
                sngBRX = oArcWidth.EndPoint.X
                sngBRY = oArcWidth.EndPoint.Y
            End If
            ' The first segment seeds all four trackers from its own points; the seed also repeats
            ' for a later segment while all four trackers are still exactly zero.
            If sngStartX = 0 And sngStartY = 0 And sngMaxX = 0 And sngMaxY = 0 Then
                sngStartX = sngBLX
                sngStartY = sngBLY
                sngMaxX = sngBRX
                sngMaxY = sngBRY
            End If
            ' Each end point can lower the start values or raise the maxima, so segment direction
            ' does not matter.
            If sngStartX > sngBLX Then sngStartX = sngBLX
            If sngStartX > sngBRX Then sngStartX = sngBRX
            If sngMaxY < sngBLY Then sngMaxY = sngBLY
            If sngMaxY < sngBRY Then sngMaxY = sngBRY
            If sngMaxX < sngBLX Then sngMaxX = sngBLX
            If sngMaxX < sngBRX Then sngMaxX = sngBRX
            If sngStartY > sngBLY Then sngStartY = sngBLY
            If sngStartY > sngBRY Then sngStartY = sngBRY
        Next

        ' Width and height are the maxima minus the start values, so they are never negative.
        sngWidth = sngMaxX - sngStartX
        sngHeight = sngMaxY - sngStartY
    End Sub
    ''' <summary>
    ''' Gives a line's direction, taken from its start to its end.
    ''' </summary>
    Private Function GetAngle(ByVal oLine As LineSegment) As Double
        'Angle returned is in radians
        Dim sngAngle As Double = GetAngle(oLine.StartX, oLine.StartY, oLine.EndX, oLine.EndY)
        Return sngAngle
    End Function
    ''' <summary>
    ''' Gives a grille bar's direction from its draw start to its draw end.
    ''' </summary>
    Private Function GetAngle(ByVal oGB As GrilleBar) As Double
        'Angle returned is in radians
        Dim sngAngle As Double = GetAngle(oGB.DrawStartX, oGB.DrawStartY, oGB.DrawEndX, oGB.DrawEndY)
        Return sngAngle
    End Function

    ''' <summary>
    ''' Finds the reference angle with Atan of the absolute slope, then places it in the quadrant
    ''' given by the signs of the X and Y steps. Example: (0,0) to (1,1) keeps Atan(1), about 0.785;
    ''' (1,1) to (0,0) gives utilConst.PI plus 0.785. Vertical lines skip the division and get a
    ''' quarter or three quarters of utilConst.PI2.
    ''' </summary>
    Private Function GetAngle(ByVal TempStartX As Double, ByVal TempStartY As Double, ByVal TempEndX As Double, ByVal TempEndY As Double) As Double
        Dim sngAngle As Double
        'angle returned will be in radians
        If Round(TempStartX, 8) = Round(TempEndX, 8) Then
            If TempStartY < TempEndY Then
                sngAngle = utilConst.PI2 / 4
            Else
                sngAngle = 3 * utilConst.PI2 / 4
            End If
        Else
            ' Abs keeps the reference angle between 0 and a quarter turn; the direction is fixed
            ' by the branches below.
            sngAngle = Atan(Abs((TempStartY - TempEndY) / (TempStartX - TempEndX)))
            If TempStartX < TempEndX Then
                If TempStartY < TempEndY Then
                    sngAngle = sngAngle
                Else
                    sngAngle = utilConst.PI2 - sngAngle
                End If
            Else
                If TempStartY < TempEndY Then
                    sngAngle = utilConst.PI - sngAngle
                Else
                    sngAngle = utilConst.PI + sngAngle
                End If
            End If
        End If
        ' Keeps the result below utilConst.PI2. Example: a horizontal line run from left to right
        ' takes the utilConst.PI2 minus 0 branch, and this loop brings it to 0.
        Do While sngAngle >= utilConst.PI2
            sngAngle = sngAngle - utilConst.PI2
        Loop
        Return sngAngle
    End Function
    ''' <summary>
    ''' Widens Single coordinates to Double and hands them to the Double overload, so both give the
    ''' same angle for the same points.
    ''' </summary>
    Private Function GetAngle(ByVal TempStartX As Single, ByVal TempStartY As Single, ByVal TempEndX As Single, ByVal TempEndY As Single) As Double
        Dim sngAngle As Double
        'angle returned will be in radians
        sngAngle = GetAngle(CDbl(TempStartX), CDbl(TempStartY), CDbl(TempEndX), CDbl(TempEndY))
        Return sngAngle
    End Function
#End Region

End Class
