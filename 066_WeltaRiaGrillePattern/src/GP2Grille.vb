' Builds the surround band of a grille, a strip that follows the window outline at a set offset
' from it and with a set width at the sill, sides and head. Each variant runs CalcCompLengths
' twice over the same outline: once with the offsets negated and once with width minus offset, so
' the two resulting boundaries sit one width apart on every side. Each pair of matching boundary
' segments becomes a closed piece: trace one edge forward, cross to the other boundary, trace that
' edge backwards, then cross back. The Sub draws these pieces as filled regions on a render layer.
' The functions collect them as surround grille bars, pairing arcs by centre and lines by the
' angle from GetAngle, and can return the outline through ISSurround. GetCompSegments first labels
' each outline segment as left side, head, right side or sill according to the window shape and
' segment count.
Option Strict Off
Option Explicit On

Imports WeltaRia._Interface
Imports DorroTo.RenderControl.Primes

Partial Public Class GP2
    Inherits clsGrillePattern



#Region "Surround Function"

    ''' <summary>
    ''' Draws the surround as one filled region per outline segment onto oLayer. When a glass is
    ''' given, it also records the negated-offset boundary as that glass's opening size and
    ''' segments. oSegs is ByRef and is replaced when the first pass changes the number of segments,
    ''' so the caller's array may differ after the call. Pieces are paired purely by index, so each
    ''' element of one boundary is drawn with the element at the same position in the other.
    ''' </summary>
    Private Sub DrawSurround(ByRef oSegs() As CompSegment, _
                      ByRef oLayer As LayerContainer, _
                      ByRef oFill As PrimeFill, _
                      ByVal SurroundSillOffsetfromDLO As Single, _
                      ByVal SurroundSideOffsetfromDLO As Single, _
                      ByVal SurroundHeadOffsetfromDLO As Single, _
                      ByVal SurroundSillWidth As Single, _
                      ByVal SurroundSideWidth As Single, _
                      ByVal SurroundHeadWidth As Single, _
                      Optional ByVal oGlass As Glass = Nothing)

        Dim oCS1 As New CompSettings
        Dim strBar As Integer
        Dim OutSegs() As CompSegment
        Dim ISegs() As CompSegment
        Dim sngStartRad As Double
        Dim sngEndRad As Double
        Dim sngSweepRad As Double
        Dim oDR As DrawRegion
        Dim ISSegs() As CompSegment

        ' Negating the offsets gives the first boundary. With an offset of 0.5 and a width of
        ' 1.25, this pass uses -0.5 and the second pass uses 0.75, a difference of exactly the
        ' width.
        oCS1.HeadO = -SurroundHeadOffsetfromDLO
        oCS1.LeftSideO = -SurroundSideOffsetfromDLO
        oCS1.RightSideO = -SurroundSideOffsetfromDLO
        oCS1.SillO = -SurroundSillOffsetfromDLO

        ' CalcCompLengths returns the shifted boundary, and its element count can differ from
        ' oSegs, which the If below checks before the second pass.
        ISSegs = CalcCompLengths(oSegs, oCS1)

        ' Copies each first-pass segment into OutSegs with fresh start and end Point objects;
        ' ReDim Preserve grows the array by one element per pass, so OutSegs ends with as many
        ' elements as ISSegs.
        For strBar = 0 To UBound(ISSegs)
            ReDim Preserve OutSegs(strBar)
            OutSegs(strBar).EndPoint = New Point
            OutSegs(strBar).StartPoint = New Point
            OutSegs(strBar).JoineryEndAngle = ISSegs(strBar).JoineryEndAngle
            OutSegs(strBar).EndPoint.X = ISSegs(strBar).EndPoint.X
            OutSegs(strBar).EndPoint.Y = ISSegs(strBar).EndPoint.Y
            OutSegs(strBar).ISRadius = ISSegs(strBar).ISRadius
            OutSegs(strBar).Orientation = ISSegs(strBar).Orientation
            OutSegs(strBar).OSRadius = ISSegs(strBar).OSRadius
            OutSegs(strBar).JoineryStartAngle = ISSegs(strBar).JoineryStartAngle
            OutSegs(strBar).StartPoint.X = ISSegs(strBar).StartPoint.X
            OutSegs(strBar).StartPoint.Y = ISSegs(strBar).StartPoint.Y
            OutSegs(strBar).RadiusEndAngle = ISSegs(strBar).RadiusEndAngle
            OutSegs(strBar).RadiusStartAngle = ISSegs(strBar).RadiusStartAngle
            OutSegs(strBar).RadiusSweepAngle = ISSegs(strBar).RadiusSweepAngle
            OutSegs(strBar).LineSeg = ISSegs(strBar).LineSeg
            OutSegs(strBar).RadSeg = ISSegs(strBar).RadSeg
        Next
        ' The overall width, height and start point are copied only for element 0, the only
        ' element whose values are later written to the glass.
        OutSegs(0).OAWidth = ISSegs(0).OAWidth
        OutSegs(0).OAHeight = ISSegs(0).OAHeight
        OutSegs(0).OAStartX = ISSegs(0).OAStartX
        OutSegs(0).OAStartY = ISSegs(0).OAStartY

        ' When the first offset changed the segment count, the caller's oSegs is replaced by ISSegs,
        ' which already holds the offset, so only the width is added to it.
        If UBound(oSegs) = UBound(ISSegs) Then
            'offset for DO
            oCS1.HeadO = SurroundHeadWidth - SurroundHeadOffsetfromDLO
            ' Left and right sides share one width and one offset, so the band is the same on both
            ' sides.
            oCS1.LeftSideO = SurroundSideWidth - SurroundSideOffsetfromDLO
            oCS1.RightSideO = SurroundSideWidth - SurroundSideOffsetfromDLO
            oCS1.SillO = SurroundSillWidth - SurroundSillOffsetfromDLO
        Else
            'just remove retangle from equation
            oCS1.HeadO = SurroundHeadWidth
            ' With the example values, offset 0.5 and width 1.25, this branch applies 1.25 on top
            ' of the -0.5 already in ISSegs, the same 0.75 total that the other branch applies in
            ' one step.
            oCS1.LeftSideO = SurroundSideWidth
            oCS1.RightSideO = SurroundSideWidth
            oCS1.SillO = SurroundSillWidth
            ' Because oSegs is ByRef, this assignment also hands ISSegs back to the caller's
            ' array.
            oSegs = ISSegs
        End If

        ' The second boundary is computed from oSegs, so in either branch its edges lie one width
        ' from the first boundary.
        ISegs = CalcCompLengths(oSegs, oCS1)

        'IS & OS boundaries are created with the midline segments originating at IS boundaries
        'IS are the midline segments, OS are the outboard segments

        If Not (oGlass Is Nothing) Then
            ' The glass takes the first-pass boundary's overall box from element 0 only.
            oGlass.DOStartX = OutSegs(0).OAStartX
            oGlass.DOStartY = OutSegs(0).OAStartY
            oGlass.DOWidth = OutSegs(0).OAWidth
            oGlass.DOHeight = OutSegs(0).OAHeight
        End If

        For strBar = 0 To UBound(OutSegs)
            ' These checks keep the loop from indexing past the shorter array when the second pass
            ' returned fewer segments than the first; such extra pieces are skipped rather than
            ' drawn.
            If Not OutSegs Is Nothing And Not ISegs Is Nothing Then
                If ISegs.Length > strBar And OutSegs.Length > strBar Then

                    ' Each segment gets its own region, so the band is made of separate filled
                    ' pieces rather than one path.
                    oDR = New DrawRegion(oFill)

                    'arc segments
                    If OutSegs(strBar).OSRadius > 0.0# Then

                        ' Setting RadSeg.Radius from OSRadius on both boundaries makes the arc
                        ' objects agree with the radius passed to the AddArc calls below.
                        With ISegs(strBar)
                            .RadSeg.Radius = .OSRadius
                        End With
                        With OutSegs(strBar)
                            .RadSeg.Radius = .OSRadius
                        End With

                        With ISegs(strBar)
                            sngEndRad = .RadiusEndAngle
                            sngStartRad = .RadiusStartAngle
                            sngSweepRad = .RadiusSweepAngle
                        End With
                        ' The first edge runs forward from the start angle through the full sweep,
                        ' ending at that segment's end point, where the connecting line picks up.
                        oDR.AddArc(ISegs(strBar).RadSeg.CenterX, ISegs(strBar).RadSeg.CenterY, ISegs(strBar).OSRadius, CSng(sngStartRad), CSng(sngSweepRad))
                        oDR.AddLine(ISegs(strBar).EndPoint.X, ISegs(strBar).EndPoint.Y, OutSegs(strBar).EndPoint.X, OutSegs(strBar).EndPoint.Y)

                        'trace over the os arc...backwards
                        With OutSegs(strBar)
                            sngEndRad = .RadiusEndAngle
                            sngStartRad = .RadiusStartAngle
                            sngSweepRad = .RadiusSweepAngle
                        End With
                        ' Starting at the end angle with a negated sweep runs this arc back toward
                        ' its start, so the four pieces form one closed outline that can be
                        ' filled. For an end angle of pi/2 and a sweep of pi/2, the arc runs from
                        ' pi/2 back down to 0.
                        oDR.AddArc(OutSegs(strBar).RadSeg.CenterX, OutSegs(strBar).RadSeg.CenterY, OutSegs(strBar).OSRadius, CSng(sngEndRad), CSng(-sngSweepRad))

                        ' The closing line returns to the start of the first arc.
                        oDR.AddLine(OutSegs(strBar).StartPoint.X, OutSegs(strBar).StartPoint.Y, ISegs(strBar).StartPoint.X, ISegs(strBar).StartPoint.Y)

                        If Not oGlass Is Nothing Then
                            ' At this point the angle variables hold the OutSegs values, so the
                            ' glass receives the first-pass arc in its forward direction even
                            ' though the region traced it backwards.
                            oGlass.DOSegments.AddRadiusSegment(OutSegs(strBar).RadSeg.Radius, OutSegs(strBar).RadSeg.CenterX, OutSegs(strBar).RadSeg.CenterY, CSng(sngStartRad), CSng(sngSweepRad))
                        End If


                    Else ' Linear Segment


                        If Not ISegs Is Nothing Then
                            'outer segment first in order to not cross the midline in drawing procedure
                            oDR.AddLine(ISegs(strBar).StartPoint.X, ISegs(strBar).StartPoint.Y, ISegs(strBar).EndPoint.X, ISegs(strBar).EndPoint.Y)
                            ' The path goes start to end on the ISegs edge, across to the OutSegs
                            ' end, back along OutSegs to its start and across again, so each
                            ' corner joins the next without the path crossing itself.
                            oDR.AddLine(ISegs(strBar).EndPoint.X, ISegs(strBar).EndPoint.Y, OutSegs(strBar).EndPoint.X, OutSegs(strBar).EndPoint.Y)

                            oDR.AddLine(OutSegs(strBar).EndPoint.X, OutSegs(strBar).EndPoint.Y, OutSegs(strBar).StartPoint.X, OutSegs(strBar).StartPoint.Y)
                            oDR.AddLine(OutSegs(strBar).StartPoint.X, OutSegs(strBar).StartPoint.Y, ISegs(strBar).StartPoint.X, ISegs(strBar).StartPoint.Y)

                        End If
                        ' Only the OutSegs edge goes to the glass, so the glass keeps the
                        ' first-pass boundary as its outline.
                        If Not oGlass Is Nothing Then
                            oGlass.DOSegments.AddLineSegment(OutSegs(strBar).StartPoint.X, OutSegs(strBar).StartPoint.Y, OutSegs(strBar).EndPoint.X, OutSegs(strBar).EndPoint.Y)
                        End If
                    End If

                    ' Every piece that passed the length guard is added to the layer, one region
                    ' per segment.
                    oLayer.AddPrime(oDR)

                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Picks the outline to follow: the daylight opening segments by default, or the glass segments
    ''' for any other start point. It passes the glass shape so segments receive the right
    ''' orientation. ISSurround is forwarded ByRef, so an outline built by the inner call reaches
    ''' this caller too.
    ''' </summary>
    Private Function DrawSurround(ByVal oGlass As Glass, _
     ByVal SurroundSillOffset As Single, _
    ByVal SurroundSideOffset As Single, _
    ByVal SurroundHeadOffset As Single, _
    ByVal SurroundSillWidth As Single, _
    ByVal SurroundSideWidth As Single, _
    ByVal SurroundHeadWidth As Single, _
    Optional ByRef ISSurround As SegmentList = Nothing, _
    Optional ByVal StartPoint As DivisionStartPointEnum = DivisionStartPointEnum.Based_From_DaylightOpening) As GrilleBarList

        Dim retVal As GrilleBarList
        If StartPoint = DivisionStartPointEnum.Based_From_DaylightOpening Then
            retVal = DrawSurround(oGlass.DOSegments, oGlass.GlassShape, SurroundSillOffset, SurroundSideOffset, SurroundHeadOffset, SurroundSillWidth, SurroundSideWidth, SurroundHeadWidth, ISSurround)
        Else
            retVal = DrawSurround(oGlass.GlassSegments, oGlass.GlassShape, SurroundSillOffset, SurroundSideOffset, SurroundHeadOffset, SurroundSillWidth, SurroundSideWidth, SurroundHeadWidth, ISSurround)
        End If
        Return retVal
    End Function
    ''' <summary>
    ''' Builds surround grille bars from an outline without drawing them. Unlike the Sub, it pairs
    ''' pieces from the two boundaries by geometry rather than by index, so they still pair up when
    ''' the two passes differ in segment count. A first-pass segment with no match yields no bar.
    ''' </summary>
    Private Function DrawSurround(ByVal oSegList As SegmentList, ByVal Shape As WindowTypes, ByVal SurroundSillOffset As Single, _
    ByVal SurroundSideOffset As Single, _
    ByVal SurroundHeadOffset As Single, _
    ByVal SurroundSillWidth As Single, _
    ByVal SurroundSideWidth As Single, _
    ByVal SurroundHeadWidth As Single, _
    Optional ByRef ISSurround As SegmentList = Nothing) As GrilleBarList

        Dim oGBL As New GrilleBarList
        Dim oCS1 As New CompSettings
        Dim strBar As Integer
        Dim ISegs() As CompSegment
        Dim OSegs() As CompSegment
        Dim iOSBar As Integer
        Dim iISBar As Integer
        Dim oGB As GrilleBar
        Dim sngISStartRad As Double
        Dim sngISEndRad As Double
        Dim sngISSweepRad As Double
        Dim sngOSStartRad As Double
        Dim sngOSEndRad As Double
        Dim sngOSSweepRad As Double
        Dim sngOSAngle As Double
        Dim sngISAngle As Double
        Dim arcStartAngle As Double
        Dim arcMidAngle As Double
        Dim arcSweepAngle As Double

        ReDim ISegs(oSegList.Count - 1)
        ' Passing Direction_Unknown makes the facing-dependent shapes in GetCompSegments take
        ' their non-left labelling.
        ISegs = GetCompSegments(oSegList, Shape, FacingTypes.Direction_Unknown)
        If Not ISegs Is Nothing Then
            ' This overload sets SideO rather than the separate LeftSideO and RightSideO used by
            ' the Sub.
            oCS1.HeadO = -SurroundHeadOffset
            oCS1.SideO = -SurroundSideOffset
            oCS1.SillO = -SurroundSillOffset

            Dim ISSegs() As CompSegment
            ' The negated-offset pass produces OSegs, the boundary from which the bars' draw
            ' coordinates and, for a non-negative side width, the ISSurround outline are taken.
            ISSegs = CalcCompLengths(ISegs, oCS1)
            If Not IsNothing(ISSegs) Then
                ' As in the Sub, each result is copied with fresh start and end points; if
                ' CalcCompLengths returns Nothing, OSegs stays Nothing and no bars are built.
                For strBar = 0 To UBound(ISSegs)
                    ReDim Preserve OSegs(strBar)
                    OSegs(strBar).EndPoint = New Point
                    OSegs(strBar).StartPoint = New Point
                    OSegs(strBar).JoineryEndAngle = ISSegs(strBar).JoineryEndAngle
                    OSegs(strBar).EndPoint.X = ISSegs(strBar).EndPoint.X
                    OSegs(strBar).EndPoint.Y = ISSegs(strBar).EndPoint.Y
                    OSegs(strBar).ISRadius = ISSegs(strBar).ISRadius
                    OSegs(strBar).Orientation = ISSegs(strBar).Orientation
                    OSegs(strBar).OSRadius = ISSegs(strBar).OSRadius
                    OSegs(strBar).JoineryStartAngle = ISSegs(strBar).JoineryStartAngle
                    OSegs(strBar).StartPoint.X = ISSegs(strBar).StartPoint.X
                    OSegs(strBar).StartPoint.Y = ISSegs(strBar).StartPoint.Y
                    OSegs(strBar).RadiusEndAngle = ISSegs(strBar).RadiusEndAngle
                    OSegs(strBar).RadiusStartAngle = ISSegs(strBar).RadiusStartAngle
                    OSegs(strBar).RadiusSweepAngle = ISSegs(strBar).RadiusSweepAngle
                    OSegs(strBar).LineSeg = ISSegs(strBar).LineSeg
                    OSegs(strBar).RadSeg = ISSegs(strBar).RadSeg
                Next
            End If

            ' A fresh settings object starts the second pass from default values rather than from
            ' the first pass's settings.
            oCS1 = New CompSettings
            'offset for DO
            oCS1.HeadO = SurroundHeadWidth - SurroundHeadOffset
            ' With offset 0.5 and width 1.25 this gives 0.75, one width beyond the -0.5 used for
            ' OSegs.
            oCS1.SideO = SurroundSideWidth - SurroundSideOffset
            oCS1.SillO = SurroundSillWidth - SurroundSillOffset


            'IS & OS boundaries are created with the midline segments originating at IS boundaries
            'IS are the midline segments, OS are the outboard segments
            ISegs = CalcCompLengths(ISegs, oCS1)
            ' Each first-pass segment is paired with a second-pass one by geometry: iOSBar holds
            ' the matched index into ISegs and iISBar the index into OSegs.
            If Not IsNothing(OSegs) Then
                For iISBar = 0 To UBound(OSegs)
                    oGB = New GrilleBar
                    ' -1 marks no match yet; it survives when no candidate passes the tests, and
                    ' such a segment produces no bar.
                    iOSBar = -1
                    If OSegs(iISBar).OSRadius > 0.0# Then
                        'If the segment is an arc, we need to match it to the proper IS segment
                        'We start out by rough matching the center points of the arc and finish the match by comparing measured angles
                        'and the individual segment data

                        For Index As Integer = 0 To UBound(ISegs)
                            ' Only arcs are candidates for an arc, and the first one whose centre
                            ' lies within 1/64 of it in both X and Y wins, since a concentric
                            ' offset leaves the centre in place.
                            If ISegs(Index).OSRadius > 0.0# Then
                                If Math.Abs(OSegs(iISBar).RadSeg.CenterX - ISegs(Index).RadSeg.CenterX) <= 1 / 64 Then
                                    If Math.Abs(OSegs(iISBar).RadSeg.CenterY - ISegs(Index).RadSeg.CenterY) <= 1 / 64 Then
                                        iOSBar = Index
                                        Exit For
                                    End If
                                End If
                            End If
                        Next
                    Else
                        'If the segment is linear, we need to compare the angle to figure out what the isegment index should be
                        'The tolerance is determined by a line segment that is 60 inches long and offset by 1/64"

                        sngOSAngle = GetAngle(OSegs(iISBar).LineSeg)
                        ' Only lines are candidates for a line, and the first one whose direction
                        ' from GetAngle is within 10/64 = 0.15625 radians, about 9 degrees, wins.
                        For Index As Integer = 0 To UBound(ISegs)
                            If Not (ISegs(Index).OSRadius > 0.0#) Then
                                sngISAngle = GetAngle(ISegs(Index).LineSeg)
                                ' The second test handles wraparound at zero: angles of 0.05 and
                                ' 6.25 differ by 6.2, which is at least 2*pi - 0.15625, about
                                ' 6.127, so they match.
                                If Math.Abs(sngOSAngle - sngISAngle) <= 1 / 64 * 10 OrElse Math.Abs(sngOSAngle - sngISAngle) >= 2 * Math.PI - 1 / 64 * 10 Then
                                    iOSBar = Index
                                    Exit For
                                End If
                            End If
                        Next
                    End If

                    ' The range check also rejects -1, so an unmatched segment is skipped
                    ' entirely, including setting the bar type.
                    If iOSBar >= 0 And iOSBar <= UBound(ISegs) Then
                        ' If both segments carry an arc object, the arc path runs; if either lacks
                        ' one, the line path in the Else runs.
                        If Not OSegs(iISBar).RadSeg Is Nothing And Not ISegs(iOSBar).RadSeg Is Nothing Then
                            ' When the two radii agree within 0.0001, the arcs coincide and the
                            ' piece has no thickness, so no segments are added and the count check
                            ' below drops the bar.
                            If Not (Math.Abs(ISegs(iOSBar).OSRadius - OSegs(iISBar).OSRadius) < 0.0001) Then
                                With ISegs(iOSBar)
                                    .RadSeg.Radius = .OSRadius
                                End With
                                With OSegs(iISBar)
                                    .RadSeg.Radius = .OSRadius
                                End With

                                ' StartRad receives RadiusEndAngle and EndRad receives
                                ' RadiusStartAngle, while the arc segments below start from the
                                ' value stored in sngOSEndRad, which is RadiusStartAngle.
                                With ISegs(iOSBar)
                                    sngOSStartRad = .RadiusEndAngle
                                    sngOSEndRad = .RadiusStartAngle
                                    sngOSSweepRad = .RadiusSweepAngle
                                End With

                                ' The bar keeps the ISegs arc's centre and radius, while its draw
                                ' start and end come from the OSegs end points.
                                oGB.CenterX = ISegs(iOSBar).RadSeg.CenterX
                                oGB.CenterY = ISegs(iOSBar).RadSeg.CenterY
                                oGB.EndRad = CSng(sngOSEndRad)
                                oGB.Radius = ISegs(iOSBar).RadSeg.Radius
                                oGB.StartRad = CSng(sngOSStartRad)
                                oGB.DrawEndX = OSegs(iISBar).EndPoint.X
                                oGB.DrawEndY = OSegs(iISBar).EndPoint.Y
                                oGB.DrawStartX = OSegs(iISBar).StartPoint.X
                                oGB.DrawStartY = OSegs(iISBar).StartPoint.Y
                                'arc segments
                                'IS arc segment...this is the reverse direction that nums look at coming in the front of the house.
                                'first see if we are making a circle
                                'need to add a slight offset for the comparision...the use of 0.0 only works functionally.  For display accuracy
                                'a more exact number is needed

                                If (Math.Abs(sngOSEndRad) < 0.017453292519943295) AndAlso (Math.Abs(sngOSSweepRad - (Math.PI * 2)) < 0.017453292519943295) Then
                                    'full circle..just add both segments
                                    oGB.GrilleBarSegments.Add(New RadiusSegment(ISegs(iOSBar).OSRadius, _
                                         ISegs(iOSBar).RadSeg.CenterX, ISegs(iOSBar).RadSeg.CenterY, 0.0F, 6.28144F))
                                    ' Circles use a sweep of 6.28144, just under 2*pi (about
                                    ' 6.28319), and the second circle takes the OSegs ISRadius;
                                    ' with both added, the count check below skips the open-arc
                                    ' path.
                                    oGB.GrilleBarSegments.Add(New RadiusSegment(OSegs(iISBar).ISRadius, _
                                         OSegs(iISBar).RadSeg.CenterX, OSegs(iISBar).RadSeg.CenterY, 0.0F, 6.28144F))

                                End If

                                ' An empty list means the full-circle test failed: either the
                                ' start angle is more than one degree (pi/180 radians) from zero,
                                ' or the sweep is more than one degree from 2*pi. The piece is
                                ' then built as an open arc band.
                                If oGB.GrilleBarSegments.Count = 0 Then
                                    ' The first edge runs forward on the ISegs arc from
                                    ' RadiusStartAngle through the sweep, with OSRadius as its
                                    ' radius.
                                    oGB.GrilleBarSegments.Add(New RadiusSegment(ISegs(iOSBar).OSRadius, _
                                         ISegs(iOSBar).RadSeg.CenterX, ISegs(iOSBar).RadSeg.CenterY, CSng(sngOSEndRad), CSng(sngOSSweepRad)))
                                    ' Connects the end of the ISegs arc to the end of the OSegs
                                    ' arc, so the path continues onto the other boundary.
                                    oGB.GrilleBarSegments.Add(New LineSegment(ISegs(iOSBar).EndPoint.X, _
                                        ISegs(iOSBar).EndPoint.Y, OSegs(iISBar).EndPoint.X, OSegs(iISBar).EndPoint.Y))

                                    'now trace over the OS radius going backwards so the path is continuous
                                    With OSegs(iISBar)
                                        ' For the OSegs arc the angles swap again: it starts at
                                        ' RadiusEndAngle, and the negated sweep below runs it back
                                        ' toward RadiusStartAngle.
                                        sngISStartRad = .RadiusEndAngle
                                        sngISEndRad = .RadiusStartAngle
                                        sngISSweepRad = .RadiusSweepAngle
                                    End With
                                    ' The backward arc uses the OSegs ISRadius as its radius, as
                                    ' the full-circle case does.
                                    oGB.GrilleBarSegments.Add(New RadiusSegment(OSegs(iISBar).ISRadius, _
                                         OSegs(iISBar).RadSeg.CenterX, OSegs(iISBar).RadSeg.CenterY, CSng(sngISStartRad), CSng(-sngISSweepRad)))

                                    'now just trace back over the line that was previously draw to close off the bar segment
                                    oGB.GrilleBarSegments.Add(New LineSegment(OSegs(iISBar).StartPoint.X, _
                                        OSegs(iISBar).StartPoint.Y, ISegs(iOSBar).StartPoint.X, ISegs(iOSBar).StartPoint.Y))
                                End If

                            End If
                        Else
                            ' Line pieces need both LineSeg objects; if either is missing, nothing
                            ' is added and the bar is dropped.
                            If Not OSegs(iISBar).LineSeg Is Nothing And Not ISegs(iOSBar).LineSeg Is Nothing Then
                                ' Draw coordinates come from the OSegs line, so GetAngle on this
                                ' bar gives the first-pass direction.
                                oGB.DrawStartX = OSegs(iISBar).LineSeg.StartX
                                oGB.DrawStartY = OSegs(iISBar).LineSeg.StartY
                                oGB.DrawEndX = OSegs(iISBar).LineSeg.EndX
                                oGB.DrawEndY = OSegs(iISBar).LineSeg.EndY

                                ' The four lines form a closed quadrilateral in the same order as
                                ' the Sub: ISegs start to end, across to the OSegs end, back along
                                ' OSegs, and across to the ISegs start.
                                oGB.GrilleBarSegments.Add(New LineSegment(ISegs(iOSBar).StartPoint.X, _
                                ISegs(iOSBar).StartPoint.Y, ISegs(iOSBar).EndPoint.X, ISegs(iOSBar).EndPoint.Y))

                                oGB.GrilleBarSegments.Add(New LineSegment(ISegs(iOSBar).EndPoint.X, _
                                    ISegs(iOSBar).EndPoint.Y, OSegs(iISBar).EndPoint.X, OSegs(iISBar).EndPoint.Y))
                                oGB.GrilleBarSegments.Add(New LineSegment(OSegs(iISBar).EndPoint.X, _
                                        OSegs(iISBar).EndPoint.Y, OSegs(iISBar).StartPoint.X, OSegs(iISBar).StartPoint.Y))

                                oGB.GrilleBarSegments.Add(New LineSegment(OSegs(iISBar).StartPoint.X, OSegs(iISBar).StartPoint.Y, ISegs(iOSBar).StartPoint.X, ISegs(iOSBar).StartPoint.Y))
                            End If
                        End If
                        oGB.GrilleBarType = GrilleBarTypes.Surround
                        ' Every matched bar is typed as a surround, but only bars with segments
                        ' reach the list.
                        If oGB.GrilleBarSegments.Count > 0 Then
                            oGBL.Add(oGB)
                        End If
                    End If
                Next
            End If

            ' The outline is built only when the caller supplied a list; that list is not filled
            ' but replaced with a new one at the end.
            If Not ISSurround Is Nothing Then
                Dim bldObj As New SegmentList

                'work with the island segments versus the daylight opening segments
                'this avoids projection glazing issues in multiproj gliders...
                Dim OS_TheSegs() As CompSegment

                ' A negative side width makes the second-pass boundary the outline instead of the
                ' first-pass one.
                If SurroundSideWidth < 0.0 Then
                    OS_TheSegs = ISegs
                Else
                    OS_TheSegs = OSegs
                End If

                If Not IsNothing(OS_TheSegs) Then
                    For strBar = 0 To UBound(OS_TheSegs)
                        ' Arcs become radius segments and lines become line segments, giving the
                        ' outline one segment per segment of the chosen boundary.
                        If OS_TheSegs(strBar).OSRadius > 0.0# Then
                            ' The angles are read from OSegs at the same index whichever array was
                            ' chosen, while radius and centre come from the chosen array.
                            arcStartAngle = OSegs(strBar).RadiusEndAngle
                            arcMidAngle = OSegs(strBar).RadiusStartAngle
                            arcSweepAngle = OSegs(strBar).RadiusSweepAngle

                            ' The start is RadiusEndAngle minus the sweep, so the arc runs forward
                            ' across the sweep and finishes at RadiusEndAngle; RadiusEndAngle
                            ' 3*pi/2 with sweep pi/2 gives a start of pi.
                            Dim RS As New RadiusSegment(OS_TheSegs(strBar).OSRadius, OS_TheSegs(strBar).RadSeg.CenterX, OS_TheSegs(strBar).RadSeg.CenterY, _
                            CSng(arcStartAngle - arcSweepAngle), CSng(arcSweepAngle))

                            'checking to ensure subtraction didn't set it back to 360 degrees.  If it did, then force it to zero.  The percision
                            'of the objects are forcing the subtraction to round up when it should not at this level of percision
                            If Math.Abs(-RS.StartAngle - (Math.PI * 2)) < 0.017453292519943295 AndAlso Math.Abs(RS.EndAngle - (Math.PI * 2)) < 0.017453292519943295 Then
                                'full circle
                                RS.StartAngle = 0
                                ' A start near -2*pi with a 2*pi sweep, as from RadiusEndAngle 0
                                ' with sweep 2*pi, is reset to start at 0 with EndAngle 6.28144,
                                ' the value used for full-circle bars.
                                RS.EndAngle = 6.28144F
                            End If
                            bldObj.Add(RS)
                        Else
                            bldObj.Add(New LineSegment(OS_TheSegs(strBar).StartPoint.X, OS_TheSegs(strBar).StartPoint.Y, OS_TheSegs(strBar).EndPoint.X, OS_TheSegs(strBar).EndPoint.Y))
                        End If
                    Next
                End If
                ' The caller's ByRef variable now refers to the new outline, which is empty when
                ' OS_TheSegs is Nothing.
                ISSurround = bldObj
            End If
        End If
        ' Bars appear in OSegs order, with unmatched or empty pieces left out.
        Return oGBL

    End Function

    ''' <summary>
    ''' Wraps each segment of the list into a CompSegment and labels it LeftSide, Head, RightSide or
    ''' Sill, in list order, from the window shape and segment count. Shape and count combinations
    ''' not listed, such as a GothicArch with four segments, leave Orientation at its default value.
    ''' </summary>
    Private Function GetCompSegments(ByVal oSegList As SegmentList, ByVal SegShape As WindowTypes, ByVal ShapeFacing As FacingTypes) As CompSegment()
        Dim iSeg As Integer
        Dim oSeg As ISegment
        Dim oCompSegs(oSegList.Count - 1) As CompSegment

        iSeg = 0
        For Each oSeg In oSegList
            oCompSegs(iSeg).Seg = oSeg
            iSeg = iSeg + 1
        Next

        ' Labels follow list order: where present, the left side comes first, then the head
        ' pieces, then the right side, and the sill is last in every case that has one.
        Select Case SegShape
            Case WindowTypes.Rectangle, WindowTypes.Arch, WindowTypes.Eyebrow, WindowTypes.EyebrowWithLegs, _
                 WindowTypes.Trapezoid, WindowTypes.Transom, WindowTypes.SegmentArch, WindowTypes.CustomShape
                ' Four segments get all four labels, three drop one side depending on facing, and
                ' two get a head and a sill.
                Select Case UBound(oCompSegs)
                    Case 3
                        oCompSegs(0).Orientation = CSOrientation.LeftSide
                        oCompSegs(1).Orientation = CSOrientation.Head
                        oCompSegs(2).Orientation = CSOrientation.RightSide
                        oCompSegs(3).Orientation = CSOrientation.Sill
                    Case 2
                        ' Left facing drops the left side, so the sequence starts at the head; any
                        ' other facing, including Direction_Unknown, drops the right side.
                        If ShapeFacing = FacingTypes.Direction_Left Then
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
            Case WindowTypes.GothicArch
                Select Case UBound(oCompSegs)
                    Case 4
                        oCompSegs(0).Orientation = CSOrientation.LeftSide
                        oCompSegs(1).Orientation = CSOrientation.Head
                        oCompSegs(2).Orientation = CSOrientation.Head
                        oCompSegs(3).Orientation = CSOrientation.RightSide
                        oCompSegs(4).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.Hexagon
                Select Case UBound(oCompSegs)
                    Case 5
                        oCompSegs(0).Orientation = CSOrientation.LeftSide
                        oCompSegs(1).Orientation = CSOrientation.Head
                        oCompSegs(2).Orientation = CSOrientation.Head
                        oCompSegs(3).Orientation = CSOrientation.Head
                        oCompSegs(4).Orientation = CSOrientation.RightSide
                        oCompSegs(5).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.HalfHexagon
                Select Case UBound(oCompSegs)
                    Case 3
                        oCompSegs(0).Orientation = CSOrientation.Head
                        oCompSegs(1).Orientation = CSOrientation.Head
                        oCompSegs(2).Orientation = CSOrientation.Head
                        oCompSegs(3).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.ElongatedHexagon
                Select Case UBound(oCompSegs)
                    Case 5
                        oCompSegs(0).Orientation = CSOrientation.LeftSide
                        oCompSegs(1).Orientation = CSOrientation.Head
                        oCompSegs(2).Orientation = CSOrientation.Head
                        oCompSegs(3).Orientation = CSOrientation.Head
                        oCompSegs(4).Orientation = CSOrientation.RightSide
                        oCompSegs(5).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.HalfRound
                Select Case UBound(oCompSegs)
                    Case 1
                        oCompSegs(0).Orientation = CSOrientation.Head
                        oCompSegs(1).Orientation = CSOrientation.Sill
                End Select
            ' These shapes label every segment as Head whatever the count, so they have no side or
            ' sill pieces.
            Case WindowTypes.Circle, WindowTypes.Oval, WindowTypes.Ellipse, WindowTypes.Octagon
                For iSeg = 0 To UBound(oCompSegs)
                    oCompSegs(iSeg).Orientation = CSOrientation.Head
                Next
            Case WindowTypes.IsoscelesTriangle
                Select Case UBound(oCompSegs)
                    Case 2
                        oCompSegs(0).Orientation = CSOrientation.Head
                        oCompSegs(1).Orientation = CSOrientation.Head
                        oCompSegs(2).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.ExtendedGothic
                Select Case UBound(oCompSegs)
                    Case 4
                        oCompSegs(0).Orientation = CSOrientation.LeftSide
                        oCompSegs(1).Orientation = CSOrientation.Head
                        oCompSegs(2).Orientation = CSOrientation.Head
                        oCompSegs(3).Orientation = CSOrientation.RightSide
                        oCompSegs(4).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.HalfRoundWithLegs
                Select Case UBound(oCompSegs)
                    Case 1
                        oCompSegs(0).Orientation = CSOrientation.Head
                        oCompSegs(1).Orientation = CSOrientation.Sill
                    Case 3
                        oCompSegs(0).Orientation = CSOrientation.LeftSide
                        oCompSegs(1).Orientation = CSOrientation.Head
                        oCompSegs(2).Orientation = CSOrientation.RightSide
                        oCompSegs(3).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.Triangle
                Select Case UBound(oCompSegs)
                    Case 2
                        oCompSegs(0).Orientation = CSOrientation.Head
                        oCompSegs(1).Orientation = CSOrientation.Head
                        oCompSegs(2).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.Peak
                Select Case UBound(oCompSegs)
                    Case 4
                        oCompSegs(0).Orientation = CSOrientation.LeftSide
                        oCompSegs(1).Orientation = CSOrientation.Head
                        oCompSegs(2).Orientation = CSOrientation.Head
                        oCompSegs(3).Orientation = CSOrientation.RightSide
                        oCompSegs(4).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.Angled
                Select Case UBound(oCompSegs)
                    Case 3
                        ' Angled shapes lose one side according to facing but keep two head
                        ' segments and the sill.
                        If ShapeFacing = FacingTypes.Direction_Left Then
                            oCompSegs(0).Orientation = CSOrientation.Head
                            oCompSegs(1).Orientation = CSOrientation.Head
                            oCompSegs(2).Orientation = CSOrientation.RightSide
                        Else
                            oCompSegs(0).Orientation = CSOrientation.LeftSide
                            oCompSegs(1).Orientation = CSOrientation.Head
                            oCompSegs(2).Orientation = CSOrientation.Head
                        End If
                        oCompSegs(3).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.Pentagon
                Select Case UBound(oCompSegs)
                    Case 4
                        oCompSegs(0).Orientation = CSOrientation.LeftSide
                        oCompSegs(1).Orientation = CSOrientation.Head
                        oCompSegs(2).Orientation = CSOrientation.Head
                        oCompSegs(3).Orientation = CSOrientation.RightSide
                        oCompSegs(4).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.RightTriangle, WindowTypes.QuarterRound
                Select Case UBound(oCompSegs)
                    Case 2
                        If ShapeFacing = FacingTypes.Direction_Left Then
                            oCompSegs(0).Orientation = CSOrientation.Head
                            oCompSegs(1).Orientation = CSOrientation.RightSide
                        Else
                            oCompSegs(0).Orientation = CSOrientation.LeftSide
                            oCompSegs(1).Orientation = CSOrientation.Head
                        End If
                        oCompSegs(2).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.RoundTop
                Select Case UBound(oCompSegs)
                    Case 3
                        oCompSegs(0).Orientation = CSOrientation.LeftSide
                        oCompSegs(1).Orientation = CSOrientation.Head
                        oCompSegs(2).Orientation = CSOrientation.RightSide
                        oCompSegs(3).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.QuarterArch
                Select Case UBound(oCompSegs)
                    Case 2
                        If ShapeFacing = FacingTypes.Direction_Left Then
                            oCompSegs(0).Orientation = CSOrientation.Head
                            oCompSegs(1).Orientation = CSOrientation.RightSide
                        Else
                            oCompSegs(0).Orientation = CSOrientation.LeftSide
                            oCompSegs(1).Orientation = CSOrientation.Head
                        End If
                        oCompSegs(2).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.Diamond
                Select Case UBound(oCompSegs)
                    Case 3
                        oCompSegs(0).Orientation = CSOrientation.Head
                        oCompSegs(1).Orientation = CSOrientation.Head
                        oCompSegs(2).Orientation = CSOrientation.Head
                        oCompSegs(3).Orientation = CSOrientation.Head
                End Select
        End Select

        ' The array has one element per list segment, labelled or not.
        Return oCompSegs
    End Function

    ''' <summary>
    ''' Finds the bounding box of the segment list and returns it as a start point plus width and
    ''' height. The box spans the smallest X and Y to the largest X and Y over line end points and
    ''' over the start and end points of the box GetArcWidthHeight returns for each arc.
    ''' </summary>
    Private Sub GetOAValues(ByVal SegList As SegmentList, ByRef sngStartX As Single, ByRef sngStartY As Single, ByRef sngWidth As Single, ByRef sngHeight As Single)
        Dim lineSeg As LineSegment
        Dim radiusSeg As RadiusSegment
        Dim sngEndX As Single
        Dim sngEndY As Single
        Dim tempSngStartX As Single
        Dim tempSngStartY As Single
        Dim oRB As RadiusBox

        ' sngStartX and sngStartY track the minimum and the two temp end values track the maximum;
        ' all four begin at zero.
        sngStartX = 0.0#
        sngStartY = 0.0#
        Dim sngTempEndX As Single = 0.0#
        Dim sngTempEndY As Single = 0.0#

        For Each Seg As ISegment In SegList
            If Seg.SegmentType = SegmentTypes.Line Then
                lineSeg = Seg
                tempSngStartX = lineSeg.StartX
                tempSngStartY = lineSeg.StartY
                sngEndX = lineSeg.EndX
                sngEndY = lineSeg.EndY
            Else
                radiusSeg = Seg
                oRB = GetArcWidthHeight(radiusSeg.CenterX, radiusSeg.CenterY, radiusSeg.Radius, radiusSeg.StartAngle, radiusSeg.EndAngle)
                tempSngStartX = oRB.StartPoint.X
                tempSngStartY = oRB.StartPoint.Y
                sngEndX = oRB.EndPoint.X
                sngEndY = oRB.EndPoint.Y
            End If
            ' All four accumulators at zero marks the first segment, whose points seed the box so
            ' the zero starting values do not act as a bound; a box from (2, 3) to (12, 23) would
            ' otherwise be stretched to include (0, 0).
            If sngStartX = 0.0# And sngStartY = 0.0# And sngTempEndX = 0.0# And sngTempEndY = 0.0# Then
                sngStartX = tempSngStartX
                sngStartY = tempSngStartY
                sngTempEndX = sngEndX
                sngTempEndY = sngEndY
            End If
            ' Both the start and the end of each segment are tested on each axis, so every point
            ' can widen the box.
            If sngStartX > tempSngStartX Then
                sngStartX = tempSngStartX
            End If
            If sngStartX > sngEndX Then
                sngStartX = sngEndX
            End If
            If sngTempEndY < tempSngStartY Then
                sngTempEndY = tempSngStartY
            End If
            If sngTempEndY < sngEndY Then
                sngTempEndY = sngEndY
            End If
            If sngTempEndX < tempSngStartX Then
                sngTempEndX = tempSngStartX
            End If
            If sngTempEndX < sngEndX Then
                sngTempEndX = sngEndX
            End If
            If sngStartY > tempSngStartY Then
                sngStartY = tempSngStartY
            End If
            If sngStartY > sngEndY Then
                sngStartY = sngEndY
            End If
        Next

        ' With corners (2, 3) and (12, 23), this gives a width of 10 and a height of 20.
        sngWidth = sngTempEndX - sngStartX
        sngHeight = sngTempEndY - sngStartY
    End Sub

#End Region


    ''' <summary>
    ''' Direction of a line segment from its start to its end, in radians from 0 up to but not
    ''' including 2*pi.
    ''' </summary>
    Private Function GetAngle(ByVal oLine As LineSegment) As Double
        Dim retVal As Double
        retVal = GetAngle(oLine.StartX, _
                       oLine.StartY, _
                       oLine.EndX, _
                       oLine.EndY)
        Return retVal
    End Function
    ''' <summary>
    ''' Direction of a grille bar from its draw start to its draw end.
    ''' </summary>
    Private Function GetAngle(ByVal oGB As GrilleBar) As Double
        Dim retVal As Double
        retVal = GetAngle(oGB.DrawStartX, _
                       oGB.DrawStartY, _
                       oGB.DrawEndX, _
                       oGB.DrawEndY)
        Return retVal
    End Function

    ''' <summary>
    ''' Returns the direction from start to end, measured counterclockwise from the positive X axis
    ''' with Y increasing upward. For example, (0,0) to (1,1) gives pi/4, (0,1) to (1,0) gives
    ''' 7*pi/4, (1,0) to (0,1) gives 3*pi/4 and (1,1) to (0,0) gives 5*pi/4.
    ''' </summary>
    Private Function GetAngle(ByVal TempStartX As Double, _
                               ByVal TempStartY As Double, _
                               ByVal TempEndX As Double, _
                               ByVal TempEndY As Double) As Double

        Const oPI As Double = System.Math.PI
        Dim retVal As Double
        'determine the angle of the line
        'this method uses the math unit circle
        'with 0 degrees located on the postive x-axis and the angles
        'increasing in a ccw direction

        'first, look for 90 and 270 deg lines which
        'cause the tan-1 equation to fail w/ div by 0 errors

        If System.Math.Round(TempStartX, 8) = System.Math.Round(TempEndX, 8) Then
            ' X values equal to eight decimals count as vertical; identical start and end points
            ' also land here and, with StartY not below EndY, give 3*pi/2.
            If TempStartY < TempEndY Then
                'angle is 90 degrees
                retVal = oPI / 2
            Else
                'angle is 270 degrees
                retVal = (3 * oPI) / 2
            End If
        Else
            'line is not vertical
            'first get the angle's acute angle to the x-axis
            retVal = System.Math.Atan(System.Math.Abs((TempStartY - TempEndY) / _
                        (TempStartX - TempEndX)))
            'now convert or leave this acute angle to determine the
            'true angle based on the location of the unit circle for
            'the x and y coord values of the starting and ending points
            'for example, if the x-values of the coordinates are less then
            'the x-values of the ending coordinates then the angle of this
            'line lives in the unit circle quadrant either I or IV
            'if y-coordinate of starting points is greater then y-coordinates
            'of the ending coordinates then the line lives in quadrant IV.
            'directionality is important when looking at coordiante points
            'when determining an angle between the unit circle.
            If TempStartX < TempEndX Then
                ' A horizontal line drawn left to right has StartY equal to EndY, so it takes the
                ' Else branch below and gets 2*pi - 0 = 2*pi, which the loop at the end reduces to
                ' 0.
                If TempStartY < TempEndY Then
                    'quadrant IV
                    'remains the same as the unit circle value
                    retVal = retVal
                Else
                    'quadrant I
                    'only fixed to retVal angles in degree...
                    'sample...retVal angle = 45 degrees
                    'true angle based on unit circle is
                    '360 - 45 = 315
                    retVal = (2 * oPI) - retVal
                End If
            Else
                ' A horizontal line drawn right to left takes the Else branch here and gets pi + 0
                ' = pi.
                If TempStartY < (TempEndY) Then
                    'line lies in quadrant III of the unit circle
                    retVal = oPI - retVal
                Else
                    'line lies in quadrant II of the unit circle
                    retVal = oPI + retVal
                End If
            End If
        End If
        ' The branches above give values below 2*pi except when 2*pi minus a zero arctangent
        ' yields exactly 2*pi, as for a left-to-right horizontal line; the loop maps that to 0, so
        ' one direction has one value.
        Do
            'force all angles to be less then 360 degrees
            'done so all angles regardless of location on
            'unit circle can be checked for True/within bounds
            'of the unit circle
            'this allows for in/out beyond a cycle of 360 degrees 
            'with a constant and ability to compare and have a truth
            'return if within the bounds of the unit circle between angles
            'of +/- 360 degrees
            If retVal < (2 * System.Math.PI) Then Exit Do
            retVal = retVal - (2 * System.Math.PI)
        Loop
        Return retVal

    End Function

    ''' <summary>
    ''' Widens Single coordinates to Double before computing the angle.
    ''' </summary>
    Private Function GetAngle(ByVal TempStartX As Single, _
                               ByVal TempStartY As Single, _
                               ByVal TempEndX As Single, _
                               ByVal TempEndY As Single) As Double

        Dim retVal As Double
        retVal = GetAngle(CDbl(TempStartX), _
                       CDbl(TempStartY), _
                       CDbl(TempEndX), _
                       CDbl(TempEndY))
        Return retVal

    End Function

    ''' <summary>
    ''' Returns True when the two values differ by strictly less than the tolerance, 0.0001 unless
    ''' given; a difference exactly equal to the tolerance counts as unequal.
    ''' </summary>
    Private Function AreSinglesEqual(ByVal sVal1 As Single, ByVal sVal2 As Single, Optional ByVal sTol As Single = 0.0001) As Boolean

        'to do the comparison, first take the differnce, then take the absolute value, then do the comparison
        If Math.Abs(sVal1 - sVal2) < sTol Then
            Return True
        End If
        Return False

    End Function


End Class
'END OF GrilleP attern
'END OF NAMESPACE
