' Builds a surround, a band that follows a window outline at a set offset and width, from the
' outline's segments. CalcCompLengths runs twice: once with the negated offsets, and once more to
' add the width. Each segment of the first result is then joined to its counterpart in the second
' to form a closed region. The Sub draws those regions as filled primes on a render layer, and can
' also rewrite a Glass's daylight-opening extent and segments. The Function overloads return the
' regions as surround grille bars instead, and can hand back one boundary as a segment list.
' GetCompSegments tags the outline with head, side or sill per window shape before those passes,
' and GetAngle gives a line's direction in [0, 2π) for pairing straight segments.
#Region " Imports "

Imports ZALDETIA.DrawingTools
Imports DorroTo.RenderControl.Primes
Imports ZALDETIA.RenderingSupport
Imports System.Runtime.InteropServices
Imports System.Drawing.Drawing2D

#End Region

Partial Public Class GP5
    Inherits clsGrillePattern

    ''' <summary>
    ''' Draws one filled region per outline segment onto oLayer, each spanning from the offset
    ''' boundary to the width boundary. Segments of the two passes are paired by index. When a Glass
    ''' is given, its daylight-opening extent is rewritten and the offset boundary is appended to
    ''' its DOSegments. Because oSegs is ByRef, the caller's array may be replaced.
    ''' </summary>
    Private Sub DrawSurround(ByRef oSegs() As CompSegment, ByRef oLayer As DorroTo.RenderControl.Primes.LayerContainer, ByRef oFill As PrimeFill, _
                               ByVal SurroundSillOffsetfromDLO As Single, ByVal SurroundSideOffsetfromDLO As Single, ByVal SurroundHeadOffsetfromDLO As Single, _
                               ByVal SurroundSillWidth As Single, ByVal SurroundSideWidth As Single, ByVal SurroundHeadWidth As Single, Optional ByVal oGlass As Glass = Nothing)

        Dim dArcSweep As Double

        Dim startAngleOS As Double        'radians
        Dim endAngleOS As Double

        Dim clCurrentSettings As CompSettings 'Holds CompSegment settings for distance from DLO
        Dim oOuterSegs() As CompSegment  'outer surround segments
        Dim oInnerSegs() As CompSegment  'inner surround segments
        Dim i As Integer            'looper
        Dim oDrawRegion As DorroTo.RenderControl.Primes.DrawRegion        'draw object


        ' The first pass moves each side by the negated offset, so a head offset of 0.5 gives
        ' HeadO = -0.5. Left and right both take the single side offset.
        clCurrentSettings.HeadO = -SurroundHeadOffsetfromDLO
        clCurrentSettings.LeftSideO = -SurroundSideOffsetfromDLO
        clCurrentSettings.RightSideO = -SurroundSideOffsetfromDLO
        clCurrentSettings.SillO = -SurroundSillOffsetfromDLO

        'Calc the inner surrounds' outer points
        oOuterSegs = CalcCompLengths(oSegs, clCurrentSettings)

        'Save indivdual segment boundaries
        For i = 0 To UBound(oOuterSegs)
            ' ReDim Preserve grows the array by one element per pass, so it ends with exactly as
            ' many elements as the first pass returned. The first-pass result is kept here because
            ' oOuterSegs is reassigned by the second CalcCompLengths call below.
            ReDim Preserve oInnerSegs(i)
            ' Each element gets its own new start and end points, whose X and Y are then filled
            ' from the first-pass values.
            oInnerSegs(i).EndPoint = New Point
            oInnerSegs(i).StartPoint = New Point

            oInnerSegs(i).JoineryEndAngle = oOuterSegs(i).JoineryEndAngle

            oInnerSegs(i).EndPoint.X = oOuterSegs(i).EndPoint.X
            oInnerSegs(i).EndPoint.Y = oOuterSegs(i).EndPoint.Y

            oInnerSegs(i).ISRadius = oOuterSegs(i).ISRadius

            oInnerSegs(i).Orientation = oOuterSegs(i).Orientation

            oInnerSegs(i).OSRadius = oOuterSegs(i).OSRadius

            oInnerSegs(i).JoineryStartAngle = oOuterSegs(i).JoineryStartAngle

            oInnerSegs(i).StartPoint.X = oOuterSegs(i).StartPoint.X
            oInnerSegs(i).StartPoint.Y = oOuterSegs(i).StartPoint.Y

            oInnerSegs(i).RadiusEndAngle = oOuterSegs(i).RadiusEndAngle
            oInnerSegs(i).RadiusStartAngle = oOuterSegs(i).RadiusStartAngle
            oInnerSegs(i).RadiusSweepAngle = oOuterSegs(i).RadiusSweepAngle
            ' LineSeg and RadSeg are references assigned as they are, so the Radius set on them
            ' while drawing also reaches the objects held by the first-pass result.
            oInnerSegs(i).LineSeg = oOuterSegs(i).LineSeg
            oInnerSegs(i).RadSeg = oOuterSegs(i).RadSeg

        Next

        ' The overall extent is copied from element 0 only; the glass update below reads it from
        ' there.
        oInnerSegs(0).OAWidth = oOuterSegs(0).OAWidth
        oInnerSegs(0).OAHeight = oOuterSegs(0).OAHeight
        oInnerSegs(0).OAStartX = oOuterSegs(0).OAStartX
        oInnerSegs(0).OAStartY = oOuterSegs(0).OAStartY

        ' Only when the first pass changed the segment count is oSegs replaced by the offset result,
        ' so the second pass starts from it and adds only the width. oSegs is ByRef, so the caller's
        ' array is replaced too.
        If UBound(oSegs) = UBound(oOuterSegs) Then
            ' With an unchanged count, the second pass starts again from the original outline, so
            ' it uses width minus offset measured from the DLO. With offset 0.5 and width 2, the
            ' passes sit at -0.5 and 1.5, exactly 2 apart.
            clCurrentSettings.HeadO = SurroundHeadWidth - SurroundHeadOffsetfromDLO
            clCurrentSettings.LeftSideO = SurroundSideWidth - SurroundSideOffsetfromDLO
            clCurrentSettings.RightSideO = SurroundSideWidth - SurroundSideOffsetfromDLO
            clCurrentSettings.SillO = SurroundSillWidth - SurroundSillOffsetfromDLO
        Else
            ' Here the second pass starts from the first-pass result, which already carries the
            ' offset, so only the width is applied. With width 2, the boundary again lands 2
            ' beyond the first pass.
            clCurrentSettings.HeadO = SurroundHeadWidth
            clCurrentSettings.LeftSideO = SurroundSideWidth
            clCurrentSettings.RightSideO = SurroundSideWidth
            clCurrentSettings.SillO = SurroundSillWidth
            oSegs = oOuterSegs
        End If

        ' From here on, oOuterSegs holds the width boundary and oInnerSegs the offset boundary.
        oOuterSegs = CalcCompLengths(oSegs, clCurrentSettings)

        'Redefine input window collection boundaries
        If Not oGlass Is Nothing Then
            ' The glass's daylight-opening origin and size become the extent of the offset
            ' boundary, so later work on this glass sees the opening moved by the surround offset.
            With oGlass
                .DOStartX = oInnerSegs(0).OAStartX
                .DOStartY = oInnerSegs(0).OAStartY
                .DOWidth = oInnerSegs(0).OAWidth
                .DOHeight = oInnerSegs(0).OAHeight
            End With
        End If


        'Draw the inner surrounds' sections
        For i = 0 To UBound(oInnerSegs)
            ' The length test skips all drawing when the second pass returned fewer segments than
            ' the first, which keeps every oOuterSegs(i) read in range.
            If Not (oInnerSegs Is Nothing) And Not (oOuterSegs Is Nothing) Then
                If oOuterSegs.Length > UBound(oInnerSegs) And oInnerSegs.Length > UBound(oInnerSegs) Then
                    ' A new region per segment, filled with oFill and added to the layer at the
                    ' end of the iteration.
                    oDrawRegion = New DorroTo.RenderControl.Primes.DrawRegion(oFill)
                    ' A positive OSRadius marks an arc segment; zero or negative is drawn as four
                    ' straight lines.
                    If oInnerSegs(i).OSRadius > 0 Then
                        oOuterSegs(i).RadSeg.Radius = oOuterSegs(i).OSRadius
                        ' RadSeg.Radius is set to OSRadius because the glass segment added below
                        ' reads RadSeg.Radius, not OSRadius.
                        oInnerSegs(i).RadSeg.Radius = oInnerSegs(i).OSRadius

                        endAngleOS = (oOuterSegs(i).RadiusEndAngle)
                        startAngleOS = (oOuterSegs(i).RadiusStartAngle)
                        dArcSweep = (oOuterSegs(i).RadiusSweepAngle)
                        ' The closed band runs as follows: width arc forward from its start angle,
                        ' a line across to the offset boundary's end, the offset arc back, then a
                        ' line from offset start to width start, which closes the shape.
                        oDrawRegion.AddArc(oOuterSegs(i).RadSeg.CenterX, oOuterSegs(i).RadSeg.CenterY, oOuterSegs(i).OSRadius, startAngleOS, dArcSweep)
                        oDrawRegion.AddLine(oOuterSegs(i).EndPoint.X, oOuterSegs(i).EndPoint.Y, oInnerSegs(i).EndPoint.X, oInnerSegs(i).EndPoint.Y)

                        endAngleOS = (oInnerSegs(i).RadiusEndAngle)
                        startAngleOS = (oInnerSegs(i).RadiusStartAngle)
                        dArcSweep = (oInnerSegs(i).RadiusSweepAngle)
                        ' Starting at the end angle with a negated sweep walks the offset arc from
                        ' end to start, so the path continues from where the connecting line
                        ' ended.
                        oDrawRegion.AddArc(oInnerSegs(i).RadSeg.CenterX, oInnerSegs(i).RadSeg.CenterY, oInnerSegs(i).OSRadius, endAngleOS, -dArcSweep)
                        oDrawRegion.AddLine(oInnerSegs(i).StartPoint.X, oInnerSegs(i).StartPoint.Y, oOuterSegs(i).StartPoint.X, oOuterSegs(i).StartPoint.Y)
                        If Not oGlass Is Nothing Then
                            ' startAngleOS and dArcSweep still hold the offset arc's start angle
                            ' and sweep from the lines above, so the glass receives the offset arc
                            ' in its forward direction.
                            oGlass.DOSegments.AddRadiusSegment(oInnerSegs(i).RadSeg.Radius, oInnerSegs(i).RadSeg.CenterX, oInnerSegs(i).RadSeg.CenterY, startAngleOS, dArcSweep)
                        End If
                    Else
                        If Not oOuterSegs Is Nothing Then
                            ' Four lines in order: width start to end, across to offset end, along
                            ' the offset line back to its start, then across to width start,
                            ' giving a closed quadrilateral.
                            oDrawRegion.AddLine(oOuterSegs(i).StartPoint.X, oOuterSegs(i).StartPoint.Y, oOuterSegs(i).EndPoint.X, oOuterSegs(i).EndPoint.Y)
                            oDrawRegion.AddLine(oOuterSegs(i).EndPoint.X, oOuterSegs(i).EndPoint.Y, oInnerSegs(i).EndPoint.X, oInnerSegs(i).EndPoint.Y)
                            oDrawRegion.AddLine(oInnerSegs(i).EndPoint.X, oInnerSegs(i).EndPoint.Y, oInnerSegs(i).StartPoint.X, oInnerSegs(i).StartPoint.Y)
                            oDrawRegion.AddLine(oInnerSegs(i).StartPoint.X, oInnerSegs(i).StartPoint.Y, oOuterSegs(i).StartPoint.X, oOuterSegs(i).StartPoint.Y)
                        End If
                        If Not oGlass Is Nothing Then
                            ' The glass receives the offset boundary's line, start to end.
                            oGlass.DOSegments.AddLineSegment(oInnerSegs(i).StartPoint.X, oInnerSegs(i).StartPoint.Y, oInnerSegs(i).EndPoint.X, oInnerSegs(i).EndPoint.Y)
                        End If
                    End If
                    oLayer.AddPrime(oDrawRegion)
                End If
            End If
        Next


    End Sub

    ''' <summary>
    ''' Uses the glass's daylight-opening segments when StartPoint is Daylight_Opening, and its
    ''' glass segments for any other value, then delegates with the glass shape. ISSurround is
    ''' passed on by reference, so a list given by the caller is replaced by the one built there.
    ''' </summary>
    Private Function DrawSurround(ByVal oGlass As Glass, _
                    ByVal SurroundSillOffset As Single, ByVal SurroundSideOffset As Single, ByVal SurroundHeadOffset As Single, _
                    ByVal SurroundSillWidth As Single, ByVal SurroundSideWidth As Single, ByVal SurroundHeadWidth As Single, _
                      Optional ByRef ISSurround As SegmentList = Nothing, _
                      Optional ByVal StartPoint As DivisionStartPointEnum = DivisionStartPointEnum.Daylight_Opening) As GrilleBarList

        Dim oGBList As GrilleBarList
        If StartPoint = DivisionStartPointEnum.Daylight_Opening Then
            oGBList = DrawSurround(oGlass.DOSegments, oGlass.GlassShape, SurroundSillOffset, SurroundSideOffset, SurroundHeadOffset, _
                                   SurroundSillWidth, SurroundSideWidth, SurroundHeadWidth, ISSurround)
        Else
            oGBList = DrawSurround(oGlass.GlassSegments, oGlass.GlassShape, SurroundSillOffset, SurroundSideOffset, SurroundHeadOffset, _
                                   SurroundSillWidth, SurroundSideWidth, SurroundHeadWidth, ISSurround)
        End If
        Return oGBList
    End Function

    ''' <summary>
    ''' Builds one surround grille bar for each first-pass segment that finds a partner in the
    ''' second pass. Each bar holds the closed outline of the band between the pair. When ISSurround
    ''' comes in not Nothing, it is replaced with one boundary chosen by the sign of the side width.
    ''' </summary>
    Private Function DrawSurround(ByVal oSegList As SegmentList, ByVal Shape As WindowTypes, _
                       ByVal SurroundSillOffset As Single, ByVal SurroundSideOffset As Single, ByVal SurroundHeadOffset As Single, _
                       ByVal SurroundSillWidth As Single, ByVal SurroundSideWidth As Single, ByVal SurroundHeadWidth As Single, _
                       Optional ByRef ISSurround As SegmentList = Nothing) As GrilleBarList
        Dim oOSSegs() As CompSegment
        Dim oISSegs() As CompSegment
        Dim clCurrentSettings As CompSettings
        Dim i As Integer
        Dim oOSGB As GrilleBar
        Dim ISsegIndex As Integer
        Dim LowernghtOfIndex As Integer
        Dim ISStartRad As Double
        Dim ISEndRad As Double
        Dim sngISRadAngle As Double
        Dim dblOSAngle As Double
        Dim dblISAngle As Double
        Dim IsegSUrround As SegmentList
        ' Created up front so the function returns an empty list, not Nothing, when no bars are
        ' made.
        Dim oGBList As New GrilleBarList
        Dim segLIst() As CompSegment
        ReDim segLIst(oSegList.Count - 1)

        ' Each outline segment is wrapped and tagged with an orientation for this shape, seen
        ' facing in.
        segLIst = GetCompSegments(oSegList, Shape, FacingTypes.In)

        If Not segLIst Is Nothing Then
            'Get outer surround segments
            clCurrentSettings.HeadO = -SurroundHeadOffset
            ' A single SideO carries the side offset here, instead of separate left and right
            ' values.
            clCurrentSettings.SideO = -SurroundSideOffset
            clCurrentSettings.SillO = -SurroundSillOffset

            ' First pass: the offset boundary, with each side moved by its negated offset.
            oOSSegs = CalcCompLengths(segLIst, clCurrentSettings)
            If Not IsNothing(oOSSegs) Then
                'set value here equal to DLO offset of 0
                For i = 0 To UBound(oOSSegs)
                    ReDim Preserve oISSegs(i)
                    oISSegs(i).EndPoint = New Point
                    oISSegs(i).StartPoint = New Point

                    oISSegs(i).JoineryEndAngle = oOSSegs(i).JoineryEndAngle
                    oISSegs(i).EndPoint.X = oOSSegs(i).EndPoint.X
                    oISSegs(i).EndPoint.Y = oOSSegs(i).EndPoint.Y


                    oISSegs(i).ISRadius = oOSSegs(i).ISRadius

                    oISSegs(i).Orientation = oOSSegs(i).Orientation

                    oISSegs(i).OSRadius = oOSSegs(i).OSRadius

                    oISSegs(i).JoineryStartAngle = oOSSegs(i).JoineryStartAngle


                    oISSegs(i).StartPoint.X = oOSSegs(i).StartPoint.X
                    oISSegs(i).StartPoint.Y = oOSSegs(i).StartPoint.Y

                    oISSegs(i).RadiusEndAngle = oOSSegs(i).RadiusEndAngle
                    oISSegs(i).RadiusStartAngle = oOSSegs(i).RadiusStartAngle
                    oISSegs(i).RadiusSweepAngle = oOSSegs(i).RadiusSweepAngle
                    oISSegs(i).LineSeg = oOSSegs(i).LineSeg
                    oISSegs(i).RadSeg = oOSSegs(i).RadSeg
                Next
            End If
            'Get inner surround segments
            clCurrentSettings = Nothing
            ' Both passes start from the same outline, so the width pass uses width minus offset.
            ' For offset 0.25 and width 1.5, the passes sit at -0.25 and 1.25, 1.5 apart.
            clCurrentSettings.HeadO = SurroundHeadWidth - SurroundHeadOffset
            clCurrentSettings.SideO = SurroundSideWidth - SurroundSideOffset
            clCurrentSettings.SillO = SurroundSillWidth - SurroundSillOffset
            oISSegs = CalcCompLengths(segLIst, clCurrentSettings)

            'set value here equal to SurroundWidth
            If Not IsNothing(oOSSegs) Then
                For i = 0 To UBound(oOSSegs)
                    oOSGB = New GrilleBar
                    ' A value of -1 means no partner was found; such a segment produces no bar.
                    ISsegIndex = -1 'initialize index in case there are no matching radius or lines

                    If oOSSegs(i).OSRadius > 0 Then
                        For LowernghtOfIndex = 0 To UBound(oISSegs)
                            If oISSegs(LowernghtOfIndex).OSRadius > 0 Then
                                ' An arc is paired with the first second-pass arc whose center
                                ' lies within 0.015625 of its own in both X and Y. The search
                                ' stops at that first hit.
                                If Math.Abs(oOSSegs(i).RadSeg.CenterX - oISSegs(LowernghtOfIndex).RadSeg.CenterX) <= 0.015625 Then
                                    If Math.Abs(oOSSegs(i).RadSeg.CenterY - oISSegs(LowernghtOfIndex).RadSeg.CenterY) <= 0.015625 Then
                                        ISsegIndex = LowernghtOfIndex
                                        Exit For
                                    End If
                                End If
                            End If
                        Next
                    Else
                        ' A straight segment is paired by direction, compared as GetAngle values
                        ' in [0, 2π).
                        dblOSAngle = GetAngle(oOSSegs(i).LineSeg)
                        For LowernghtOfIndex = 0 To UBound(oISSegs)
                            If oISSegs(LowernghtOfIndex).OSRadius <= 0 Then
                                dblISAngle = GetAngle(oISSegs(LowernghtOfIndex).LineSeg)
                                ' Angles within 0.15625 radians count as the same direction, and
                                ' the second test catches a pair straddling the 0/2π seam. For
                                ' example, 0.05 and 6.25 differ by 6.20, which is at least 2π −
                                ' 0.15625 ≈ 6.127, so they match.
                                If Math.Abs(dblOSAngle - dblISAngle) <= 0.15625 OrElse Math.Abs(dblOSAngle - dblISAngle) >= 2 * Math.PI - 0.15625 Then
                                    ISsegIndex = LowernghtOfIndex
                                    Exit For
                                End If
                            End If
                        Next
                    End If

                    ' An index in range means a partner was found in the search above.
                    If ISsegIndex >= 0 And ISsegIndex <= UBound(oISSegs) Then
                        ' When both segments carry a RadSeg, the pair takes the arc path even if
                        ' the radii prove equal; the line path is tried only when one RadSeg is
                        ' missing.
                        If Not oOSSegs(i).RadSeg Is Nothing And Not oISSegs(ISsegIndex).RadSeg Is Nothing Then
                            ' Radii closer than 0.0001 add no segments, and the empty bar is then
                            ' dropped at the count check below.
                            If Math.Abs((oISSegs(ISsegIndex).OSRadius) - (oOSSegs(i).OSRadius)) >= 0.0001 Then
                                oISSegs(ISsegIndex).RadSeg.Radius = (oISSegs(ISsegIndex).OSRadius)
                                oOSSegs(i).RadSeg.Radius = (oOSSegs(i).OSRadius)
                                ISEndRad = (oISSegs(ISsegIndex).RadiusEndAngle)
                                ISStartRad = (oISSegs(ISsegIndex).RadiusStartAngle)
                                sngISRadAngle = (oISSegs(ISsegIndex).RadiusSweepAngle)

                                oOSGB.CenterX = oISSegs(ISsegIndex).RadSeg.CenterX
                                oOSGB.CenterY = oISSegs(ISsegIndex).RadSeg.CenterY
                                ' The bar's StartRad takes the partner's end angle and its EndRad
                                ' the start angle. Its draw points come from the first-pass
                                ' segment.
                                oOSGB.EndRad = ISStartRad
                                oOSGB.Radius = oISSegs(ISsegIndex).RadSeg.Radius
                                oOSGB.StartRad = ISEndRad
                                oOSGB.DrawEndX = oOSSegs(i).EndPoint.X
                                oOSGB.DrawEndY = oOSSegs(i).EndPoint.Y
                                oOSGB.DrawStartX = oOSSegs(i).StartPoint.X
                                oOSGB.DrawStartY = oOSSegs(i).StartPoint.Y

                                'handle circles (the only sweep angle is 360 degrees or 2*pi)
                                If ((Math.Abs(ISStartRad) < Math.PI / 180) AndAlso (Math.Abs(sngISRadAngle - 2 * Math.PI) < Math.PI / 180)) Then
                                    ' A start within a degree of 0 and a sweep within a degree of
                                    ' 2π are treated as a full circle. Two whole rings are added:
                                    ' the partner's at its OSRadius and the first-pass one at its
                                    ' ISRadius, each with sweep 6.28144, just under 2π (about
                                    ' 6.28319).
                                    oOSGB.GrilleBarSegments.Add(New RadiusSegment(oISSegs(ISsegIndex).OSRadius, oISSegs(ISsegIndex).RadSeg.CenterX, oISSegs(ISsegIndex).RadSeg.CenterY, 0, 6.28144F))
                                    oOSGB.GrilleBarSegments.Add(New RadiusSegment(oOSSegs(i).ISRadius, oOSSegs(i).RadSeg.CenterX, oOSSegs(i).RadSeg.CenterY, 0, 6.28144F))
                                End If

                                ' An empty segment list here means the arc was not a full circle,
                                ' so the band is built from four pieces instead.
                                If oOSGB.GrilleBarSegments.Count = 0 Then
                                    'Add missing IS inner radius to OS outer radius - handle arcs of less than 360 degrees

                                    oOSGB.GrilleBarSegments.Add(New RadiusSegment(oISSegs(ISsegIndex).OSRadius, oISSegs(ISsegIndex).RadSeg.CenterX, oISSegs(ISsegIndex).RadSeg.CenterY, ISStartRad, sngISRadAngle))
                                    'Add missing IS side perpendicular to OS side

                                    oOSGB.GrilleBarSegments.Add(New LineSegment(oISSegs(ISsegIndex).EndPoint.X, oISSegs(ISsegIndex).EndPoint.Y, oOSSegs(i).EndPoint.X, oOSSegs(i).EndPoint.Y))
                                    'Add missing OS inner radius to IS inner radius

                                    ISEndRad = (oOSSegs(i).RadiusEndAngle)
                                    ISStartRad = (oOSSegs(i).RadiusStartAngle)
                                    sngISRadAngle = (oOSSegs(i).RadiusSweepAngle)

                                    ' The angle variables now hold the first-pass arc's values.
                                    ' Its arc is added from the end angle with a negated sweep, so
                                    ' the four pieces run in sequence around the band.
                                    oOSGB.GrilleBarSegments.Add(New RadiusSegment(oOSSegs(i).ISRadius, oOSSegs(i).RadSeg.CenterX, oOSSegs(i).RadSeg.CenterY, ISEndRad, -sngISRadAngle))
                                    'Add missing OS side perpendicular to IS side

                                    oOSGB.GrilleBarSegments.Add(New LineSegment(oOSSegs(i).StartPoint.X, oOSSegs(i).StartPoint.Y, oISSegs(ISsegIndex).StartPoint.X, oISSegs(ISsegIndex).StartPoint.Y))
                                End If
                            End If

                        ElseIf Not oOSSegs(i).LineSeg Is Nothing And Not oISSegs(ISsegIndex).LineSeg Is Nothing Then
                            ' For a straight pair, the bar's draw points are the first-pass line's
                            ' own ends.
                            oOSGB.DrawStartX = oOSSegs(i).LineSeg.StartX
                            oOSGB.DrawStartY = oOSSegs(i).LineSeg.StartY
                            oOSGB.DrawEndX = oOSSegs(i).LineSeg.EndX
                            oOSGB.DrawEndY = oOSSegs(i).LineSeg.EndY

                            ' Four lines: partner start to end, across to first-pass end, back
                            ' along the first-pass line, and across to the partner start, closing
                            ' the quadrilateral.
                            oOSGB.GrilleBarSegments.Add(New LineSegment(oISSegs(ISsegIndex).StartPoint.X, oISSegs(ISsegIndex).StartPoint.Y, oISSegs(ISsegIndex).EndPoint.X, oISSegs(ISsegIndex).EndPoint.Y))
                            oOSGB.GrilleBarSegments.Add(New LineSegment(oISSegs(ISsegIndex).EndPoint.X, oISSegs(ISsegIndex).EndPoint.Y, oOSSegs(i).EndPoint.X, oOSSegs(i).EndPoint.Y))
                            oOSGB.GrilleBarSegments.Add(New LineSegment(oOSSegs(i).EndPoint.X, oOSSegs(i).EndPoint.Y, oOSSegs(i).StartPoint.X, oOSSegs(i).StartPoint.Y))
                            oOSGB.GrilleBarSegments.Add(New LineSegment(oOSSegs(i).StartPoint.X, oOSSegs(i).StartPoint.Y, oISSegs(ISsegIndex).StartPoint.X, oISSegs(ISsegIndex).StartPoint.Y))
                        End If
                        oOSGB.GrilleBarType = GrilleBarTypes.SurroundGrilleBar
                        ' Only bars that received at least one segment are kept, whatever branch
                        ' ran.
                        If oOSGB.GrilleBarSegments.Count > 0 Then
                            oGBList.Add(oOSGB)
                        End If


                    End If
                Next

            End If

            If Not ISSurround Is Nothing Then
                IsegSUrround = New SegmentList
                Dim segIS() As CompSegment
                ' A negative side width selects the second-pass boundary; zero or positive selects
                ' the first-pass one. Only the side width decides this, not head or sill.
                If SurroundSideWidth < 0 Then
                    segIS = oISSegs
                Else
                    segIS = oOSSegs
                End If
                If Not IsNothing(segIS) Then
                    For i = 0 To UBound(segIS)
                        If segIS(i).OSRadius > 0 Then
                            ISEndRad = (segIS(i).RadiusEndAngle)
                            ISStartRad = (segIS(i).RadiusStartAngle)
                            sngISRadAngle = (segIS(i).RadiusSweepAngle)
                            ' The arc is rebuilt with its start at end angle minus sweep; for
                            ' example, end angle 0 with a full 2π sweep gives a start of −2π.
                            Dim segRad As New RadiusSegment(segIS(i).OSRadius, segIS(i).RadSeg.CenterX, segIS(i).RadSeg.CenterY, ISEndRad - sngISRadAngle, sngISRadAngle)

                            'handle circles
                            If ((Math.Abs(-segRad.StartAngle - 2 * Math.PI) < Math.PI / 180) AndAlso (Math.Abs(segRad.EndAngle - 2 * Math.PI) < Math.PI / 180)) Then
                                ' When the stored start is within a degree of −2π and the end
                                ' within a degree of 2π, the arc is reset to start at 0 and end at
                                ' 6.28144.
                                segRad.StartAngle = 0
                                segRad.EndAngle = 6.28144F
                            End If

                            IsegSUrround.Add(segRad)

                        Else
                            ' Straight segments become plain line segments from start to end.
                            IsegSUrround.Add(New LineSegment(segIS(i).StartPoint.X, segIS(i).StartPoint.Y, segIS(i).EndPoint.X, segIS(i).EndPoint.Y))
                        End If
                    Next
                End If
                ' The caller's list is replaced by the new one, not appended to.
                ISSurround = IsegSUrround
            End If
        End If
        Return oGBList


    End Function
    ''' <summary>
    ''' Copies the list's segments into a CompSegment array in list order, then sets each
    ''' Orientation from the window shape, the segment count and, for a few shapes, the facing. A
    ''' count a shape does not list leaves every Orientation at its default, and an empty list
    ''' yields an empty array.
    ''' </summary>
    Private Function GetCompSegments(ByVal oSegList As SegmentList, ByVal SegShape As WindowTypes, ByVal ShapeFacing As FacingTypes) As CompSegment()
        Dim segA(oSegList.Count - 1) As CompSegment
        Dim idx As Integer

        idx = 0
        For Each seg As ISegment In oSegList
            segA(idx).Seg = seg
            idx += 1
        Next

        Select Case SegShape
            Case WindowTypes.ARCH, WindowTypes.FIXED_RND_LEFT, WindowTypes.FIXED_RND_RIGHT, WindowTypes.GARDENWINDOW, WindowTypes.ARCHOVERLAP, WindowTypes.PSMR, WindowTypes.ROUND, WindowTypes.ROUNDOVERLAP
                ' Cases test UBound, one less than the segment count, so Case 3 means four
                ' segments.
                Select Case UBound(segA)
                    Case 3
                        'left, head & right side arc
                        segA(0).Orientation = CSOrientation.LeftSide
                        segA(1).Orientation = CSOrientation.Head
                        segA(2).Orientation = CSOrientation.RightSide
                        segA(3).Orientation = CSOrientation.Sill
                    Case 2
                        ' With three segments, facing decides the order: out gives head, right
                        ' side, sill; in gives left side, head, sill.
                        If ShapeFacing = FacingTypes.Out Then
                            'Head arc on outside
                            segA(0).Orientation = CSOrientation.Head
                            segA(1).Orientation = CSOrientation.RightSide
                            segA(2).Orientation = CSOrientation.Sill
                        Else
                            'Sill arc on outside
                            segA(0).Orientation = CSOrientation.LeftSide
                            segA(1).Orientation = CSOrientation.Head
                            segA(2).Orientation = CSOrientation.Sill
                        End If
                    Case 1  'Possible rounded/arc rectangle
                        segA(0).Orientation = CSOrientation.Head
                        segA(1).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.ACHPQ     'Head each side
                Select Case UBound(segA)
                    Case 4
                        segA(0).Orientation = CSOrientation.LeftSide
                        segA(1).Orientation = CSOrientation.Head
                        segA(2).Orientation = CSOrientation.Head
                        segA(3).Orientation = CSOrientation.RightSide
                        segA(4).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.ACHPQTRAPEZOID    'Head,left,sill,right
                Select Case UBound(segA)
                    Case 5
                        segA(0).Orientation = CSOrientation.LeftSide
                        segA(1).Orientation = CSOrientation.Head
                        segA(2).Orientation = CSOrientation.Head
                        segA(3).Orientation = CSOrientation.Head
                        segA(4).Orientation = CSOrientation.RightSide
                        segA(5).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.BAY   'trapezoid face+left face+right face
                Select Case UBound(segA)
                    Case 3
                        segA(0).Orientation = CSOrientation.Head
                        segA(1).Orientation = CSOrientation.Head
                        segA(2).Orientation = CSOrientation.Head
                        segA(3).Orientation = CSOrientation.Sill
                End Select

            Case WindowTypes.BOW 'trapezoid to top
                Select Case UBound(segA)
                    Case 5
                        segA(0).Orientation = CSOrientation.LeftSide
                        segA(1).Orientation = CSOrientation.Head
                        segA(2).Orientation = CSOrientation.Head
                        segA(3).Orientation = CSOrientation.Head
                        segA(4).Orientation = CSOrientation.RightSide
                        segA(5).Orientation = CSOrientation.Sill
                End Select

            Case WindowTypes.BUMPOUT
                Select Case UBound(segA)
                    Case 1
                        segA(0).Orientation = CSOrientation.Head
                        segA(1).Orientation = CSOrientation.Sill
                End Select

            Case WindowTypes.Rectangle, WindowTypes.PICWINDOW, WindowTypes.TWOPIECE, WindowTypes.VULCMR
                ' This family gets Head on every segment, whatever the count.
                For i As Integer = 0 To UBound(segA)
                    segA(i).Orientation = CSOrientation.Head
                Next
            Case WindowTypes.DOUBLESTACK 'head to sill segments
                Select Case UBound(segA)
                    Case 2
                        segA(0).Orientation = CSOrientation.Head
                        segA(1).Orientation = CSOrientation.Head
                        segA(2).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.DOUBLESTACKTRAPEZOID
                Select Case UBound(segA)
                    Case 4
                        segA(0).Orientation = CSOrientation.LeftSide
                        segA(1).Orientation = CSOrientation.Head
                        segA(2).Orientation = CSOrientation.Head
                        segA(3).Orientation = CSOrientation.RightSide
                        segA(4).Orientation = CSOrientation.Sill
                End Select

            Case WindowTypes.CIRCLE
                Select Case UBound(segA)
                    Case 1
                        segA(0).Orientation = CSOrientation.Head
                        segA(1).Orientation = CSOrientation.Sill
                    Case 3
                        segA(0).Orientation = CSOrientation.LeftSide
                        segA(1).Orientation = CSOrientation.Head
                        segA(2).Orientation = CSOrientation.RightSide
                        segA(3).Orientation = CSOrientation.Sill
                End Select

            Case WindowTypes.CORNER
                Select Case UBound(segA)
                    Case 2
                        segA(0).Orientation = CSOrientation.Head
                        segA(1).Orientation = CSOrientation.Head
                        segA(2).Orientation = CSOrientation.Sill
                End Select

            Case WindowTypes.PENTAGON
                Select Case UBound(segA)
                    Case 4
                        segA(0).Orientation = CSOrientation.LeftSide
                        segA(1).Orientation = CSOrientation.Head
                        segA(2).Orientation = CSOrientation.Head
                        segA(3).Orientation = CSOrientation.RightSide
                        segA(4).Orientation = CSOrientation.Sill
                End Select

            Case WindowTypes.DELTA    'trappezoid to head + left face + right face
                Select Case UBound(segA)
                    Case 3
                        ' Facing out gives two heads then a right side; facing in gives a left
                        ' side then two heads. The sill stays last either way.
                        If ShapeFacing = FacingTypes.Out Then
                            segA(0).Orientation = CSOrientation.Head
                            segA(1).Orientation = CSOrientation.Head
                            segA(2).Orientation = CSOrientation.RightSide
                        Else
                            segA(0).Orientation = CSOrientation.LeftSide
                            segA(1).Orientation = CSOrientation.Head
                            segA(2).Orientation = CSOrientation.Head
                        End If
                        segA(3).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.POLYGONE
                Select Case UBound(segA)
                    Case 4
                        segA(0).Orientation = CSOrientation.LeftSide
                        segA(1).Orientation = CSOrientation.Head
                        segA(2).Orientation = CSOrientation.Head
                        segA(3).Orientation = CSOrientation.RightSide
                        segA(4).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.SHAPEDDBLSTACK, WindowTypes.ROUNDEDBOW   'trappezoid to head + left face/right face
                Select Case UBound(segA)
                    Case 2
                        If ShapeFacing = FacingTypes.Out Then
                            segA(0).Orientation = CSOrientation.Head
                            segA(1).Orientation = CSOrientation.RightSide
                        Else
                            segA(0).Orientation = CSOrientation.LeftSide
                            segA(1).Orientation = CSOrientation.Head
                        End If
                        segA(2).Orientation = CSOrientation.Sill
                End Select
            Case WindowTypes.TRAPEZOID   'head top face+left side+right side
                Select Case UBound(segA)
                    Case 3
                        segA(0).Orientation = CSOrientation.LeftSide
                        segA(1).Orientation = CSOrientation.Head
                        segA(2).Orientation = CSOrientation.RightSide
                        segA(3).Orientation = CSOrientation.Sill
                End Select

            Case WindowTypes.TRIANGLE  'trappezoid head to left face/right face sill
                Select Case UBound(segA)
                    Case 2
                        If ShapeFacing = FacingTypes.Out Then
                            segA(0).Orientation = CSOrientation.Head
                            segA(1).Orientation = CSOrientation.RightSide
                        Else
                            segA(0).Orientation = CSOrientation.LeftSide
                            segA(1).Orientation = CSOrientation.Head
                        End If
                        segA(2).Orientation = CSOrientation.Sill
                End Select

            Case WindowTypes.QUADRILATERAL
                Select Case UBound(segA)
                    Case 3
                        segA(0).Orientation = CSOrientation.Head
                        segA(1).Orientation = CSOrientation.Head
                        segA(2).Orientation = CSOrientation.Head
                        segA(3).Orientation = CSOrientation.Head
                End Select
        End Select

        Return segA

    End Function


    ''' <summary>
    ''' Computes the bounding box of a segment list: smallest X and Y go into the start values, and
    ''' width and height are largest minus smallest. Line segments contribute their end points; any
    ''' other segment is cast to RadiusSegment and contributes the box from GetArcWidthHeight. An
    ''' empty list leaves all four outputs at zero.
    ''' </summary>
    Private Sub GetOAValues(ByVal SegList As SegmentList, ByRef sngStartX As Single, ByRef sngStartY As Single, ByRef sngWidth As Single, ByRef sngHeight As Single)
        Dim oSegment As ISegment
        Dim oLineSeg As LineSegment
        Dim oRadSeg As RadiusSegment
        Dim x1, y1, x2, y2 As Single
        Dim sngEndX As Single      'Ending X point - used for Width calculation
        Dim sngEndY As Single      'Ending Y point - used for Height calculation
        Dim RadBox As RadiusBox


        'Initialize starting locations
        sngStartX = 0
        ' The all-zero state doubles as "nothing seen yet": while all four values stay zero, the
        ' next segment's points seed the box directly.
        sngStartY = 0

        sngEndX = 0
        sngEndY = 0

        '3) Locate the smallest X, Y; largest X, Y values
        For Each oSegment In SegList
            Select Case oSegment.SegmentType
                Case SegmentTypes.Line
                    oLineSeg = CType(oSegment, LineSegment)
                    x1 = oLineSeg.StartX
                    y1 = oLineSeg.StartY
                    x2 = oLineSeg.EndX
                    y2 = oLineSeg.EndY

                Case Else
                    ' Every segment type other than Line is cast to RadiusSegment here.
                    oRadSeg = CType(oSegment, RadiusSegment)
                    RadBox = GetArcWidthHeight(oRadSeg.CenterX, oRadSeg.CenterY, oRadSeg.Radius, _
                                        oRadSeg.StartAngle, oRadSeg.EndAngle)

                    x1 = RadBox.StartPoint.X
                    y1 = RadBox.StartPoint.Y
                    x2 = RadBox.EndPoint.X
                    y2 = RadBox.EndPoint.Y

            End Select

            ' Worked example with lines (1,2)-(5,2) then (5,2)-(5,7). The first seeds start (1,2)
            ' and end (5,2); the second raises EndY to 7. That gives width 4 and height 5.
            If sngStartX = 0 And sngStartY = 0 And sngEndX = 0 And sngEndY = 0 Then
                sngStartX = x1
                sngStartY = y1
                sngEndX = x2
                sngEndY = y2
            End If
            'Find left most X (smallest value)
            If sngStartX > x1 Then
                sngStartX = x1
            End If
            If sngStartX > x2 Then
                sngStartX = x2
            End If

            'Find upper most Y (largest value)
            If sngEndY < y1 Then
                sngEndY = y1
            End If
            If sngEndY < y2 Then
                sngEndY = y2
            End If

            'Find right most X (largest value)
            If sngEndX < x1 Then
                sngEndX = x1
            End If
            If sngEndX < x2 Then
                sngEndX = x2
            End If

            'Find lower most Y (smallest value)
            If sngStartY > y1 Then
                sngStartY = y1
            End If
            If sngStartY > y2 Then
                sngStartY = y2
            End If

        Next

        'Calculate the Width from the rightmost X minus the left most X
        sngWidth = sngEndX - sngStartX

        'Calculate the Height form the uppermost Y minus the lowest Y
        sngHeight = sngEndY - sngStartY
    End Sub
    ''' <summary>
    ''' Direction from the line's start to its end, in [0, 2π).
    ''' </summary>
    Private Function GetAngle(ByVal oLine As LineSegment) As Double
        Dim anAngle As Double

        anAngle = GetAngle(oLine.StartX, oLine.StartY, oLine.EndX, oLine.EndY)

        Return anAngle
    End Function
    ''' <summary>
    ''' Direction from the bar's draw start to its draw end, in [0, 2π).
    ''' </summary>
    Private Function GetAngle(ByVal oGB As GrilleBar) As Double
        Dim anAngle As Double

        anAngle = GetAngle(oGB.DrawStartX, oGB.DrawStartY, oGB.DrawEndX, oGB.DrawEndY)

        Return anAngle
    End Function

    ''' <summary>
    ''' Returns the direction from start to end in [0, 2π). It tests for a vertical line first, then
    ''' takes the reference angle atan(|dy|/|dx|), places it by quadrant, and finally wraps it.
    ''' </summary>
    Private Function GetAngle(ByVal TempStartX As Double, ByVal TempStartY As Double, ByVal TempEndX As Double, ByVal TempEndY As Double) As Double
        Dim anAngle As Double

        'There are 4 angles 0-pi/2 (North-East 0-90 degrees)
        'pi/2-pi (North-West 90-180 degrees)

        'first check for 90 degrees lines (vertical lines)
        If Math.Round(TempStartX, 8) = Math.Round(TempEndX, 8) Then
            'if they are vertical, then figure out if they are north or south facing
            If TempStartY < TempEndY Then
                'if the StartY < EndY than the line is north-facing and pi/2
                anAngle = Math.PI / 2
            Else
                '3*pi/2, otherwise.  NOTE: this condition assumes delta y > 0 b/c it never = 0
                anAngle = 3 * Math.PI / 2
            End If

        Else
            'If the lines are not vertical (>0 or <pi) then figure out which
            'quadrant of the circle they are in
            'Use the polar coordinate angle formula (TAN-1(y/x)).
            anAngle = Math.Atan(Math.Abs(TempStartY - TempEndY) / Math.Abs(TempStartX - TempEndX))

            ' Reached only when X differs after rounding to 8 places; the raw X values then decide
            ' east or west.
            If TempStartX < TempEndX Then
                ' Equal Y values fall to the else branch, so an eastward horizontal line gets 2π −
                ' 0 there.
                If TempStartY < TempEndY Then

                    'Then this is the first quadrant, no need to change the angle
                    anAngle = anAngle
                Else
                    'This is the fourth quadrant where x1<x2 and y1>=y2
                    'so need to flip the angle to be the inverse
                    'specifically, subtract the angle from 2PI (i.e. 8PI/4-0PI/4=8PI/4)
                    anAngle = 2 * Math.PI - anAngle
                End If

            Else
                'if StartX > EndX, then the line is pointing in the west section of the circle
                If TempStartY < TempEndY Then


                    ' Second quadrant: from (0,0) to (−1,1) the reference angle is atan(1/1) =
                    ' π/4, so the result is π − π/4 = 3π/4.
                    anAngle = Math.PI - anAngle
                Else
                    'this is the third quadrant

                    anAngle = Math.PI + anAngle


                End If

            End If


        End If

        'if the angle is too big (>= 2 Pi), subtract 2 Pi to get a smaller angle.
        Do While anAngle >= 2 * Math.PI
            ' This matters for eastward horizontal lines: from (0,0) to (1,0), atan(0) = 0, the
            ' fourth-quadrant branch returns 2π, and the loop reduces it to 0.
            anAngle = anAngle - 2 * Math.PI
        Loop

        Return anAngle
    End Function

    ''' <summary>
    ''' Widens Single coordinates to Double and delegates to the Double overload.
    ''' </summary>
    Private Function GetAngle(ByVal TempStartX As Single, ByVal TempStartY As Single, ByVal TempEndX As Single, ByVal TempEndY As Single) As Double
        Dim anAngle As Double
        anAngle = GetAngle(CDbl(TempStartX), CDbl(TempStartY), CDbl(TempEndX), CDbl(TempEndY))
        Return anAngle
    End Function
End Class
