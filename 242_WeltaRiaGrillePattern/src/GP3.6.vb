' Computes where adjacent outline segments meet and trims them to those junctions. The segments
' are straight lines and circular arcs, held in CompSegment wrappers. GetConnectionLoc offsets two
' CompSegments and lets Fillet extend any line to the meeting point. It then reads the junction
' off the moved endpoints or, for two arcs, off the arc ends or a circle–circle intersection.
' TrimSegments walks a closed ring of CompSegments pair by pair: it intersects each line/arc pair
' with GetLineRadiusConnectionPoints, filters the candidates with IsPointOnLine and IsPointOnArc,
' and cuts both pieces with TrimLineSegment and TrimRadiusSegment. Arcs are a centre, a radius, a
' StartAngle and a signed sweep in EndAngle, so the far end of an arc lies at StartAngle +
' EndAngle.
Option Strict Off
Option Explicit On


Imports WeltaRia.Framework
Imports WeltaRia.CommonLibrary
Imports WeltaRia.WindowClassLibrary
Imports WeltaRia.ClassLibrary

Partial Public Class GP3
    Inherits clsGrillePattern




#Region "Private Methods"
    ''' <summary>
    ''' Returns the point where the two segments meet after each is offset by its own distance. Both
    ''' CompSegments are ByRef and get their LineSeg or RadSeg field filled from Seg as a side
    ''' effect. Fillet does the work when a line is involved. For two arcs the point is found here
    ''' from their angles or from their circles.
    ''' </summary>
    Private Function GetConnectionLoc(ByRef oCompSeg1 As CompSegment, ByRef oCompSeg2 As CompSegment, ByVal CompOffset1 As Single, ByVal CompOffset2 As Single) As Point
        Dim oLineSeg As LineSegment
        Dim aLineSeg(1) As LineSegment
        Dim oPoint As Point
        Dim aRadSeg(1) As RadiusSegment
        Dim aSeg(1) As ISegment

        ' If no branch below assigns a coordinate, the caller gets this fresh Point back
        ' unchanged. The loop further down also tests its coordinates to decide whether a try
        ' succeeded.
        oPoint = New Point

        ' Fills the typed views from Seg so later code, including TrimSegments, can read LineSeg
        ' or RadSeg directly without casting again.
        If oCompSeg1.Seg.SegmentType = SegmentTypes.Arc Then
            oCompSeg1.RadSeg = CType(oCompSeg1.Seg, RadiusSegment)
        ElseIf oCompSeg1.Seg.SegmentType = SegmentTypes.Line Then
            oCompSeg1.LineSeg = CType(oCompSeg1.Seg, LineSegment)
        End If
        If oCompSeg2.Seg.SegmentType = SegmentTypes.Arc Then
            oCompSeg2.RadSeg = CType(oCompSeg2.Seg, RadiusSegment)
        ElseIf oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
            oCompSeg2.LineSeg = CType(oCompSeg2.Seg, LineSegment)
        End If

        'create objects of clicked Segment
        If oCompSeg1.Seg.SegmentType = SegmentTypes.Line Then
            ' A line is offset by the negated distance. OffsetLine moves both endpoints by the
            ' same vector, so the offset copy stays parallel to the original.
            aLineSeg(0) = OffsetLine(oCompSeg1.LineSeg, -CompOffset1)
            aSeg(0) = New LineSegment(aLineSeg(0).StartX, aLineSeg(0).StartY, aLineSeg(0).EndX, aLineSeg(0).EndY)
        Else
            ' The sign of the radius change follows the sweep direction. With offset 0.5 and
            ' radius 10, a positive sweep gives OffsetRadius(…, -0.5) and radius 10.5, while a
            ' zero or negative sweep gives radius 9.5.
            If oCompSeg1.RadSeg.EndAngle > 0 Then
                aRadSeg(0) = OffsetRadius(oCompSeg1.RadSeg, -CompOffset1)
            Else
                aRadSeg(0) = OffsetRadius(oCompSeg1.RadSeg, CompOffset1)
            End If
            aSeg(0) = New RadiusSegment(aRadSeg(0).Radius, aRadSeg(0).CenterX, aRadSeg(0).CenterY, aRadSeg(0).StartAngle, aRadSeg(0).EndAngle)
        End If


        If oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
            aLineSeg(1) = OffsetLine(oCompSeg2.LineSeg, -CompOffset2)
            aSeg(1) = New LineSegment(aLineSeg(1).StartX, aLineSeg(1).StartY, aLineSeg(1).EndX, aLineSeg(1).EndY)
        Else
            If oCompSeg2.RadSeg.EndAngle > 0 Then
                aRadSeg(1) = OffsetRadius(oCompSeg2.RadSeg, -CompOffset2)
            Else
                aRadSeg(1) = OffsetRadius(oCompSeg2.RadSeg, CompOffset2)
            End If
            aSeg(1) = New RadiusSegment(aRadSeg(1).Radius, aRadSeg(1).CenterX, aRadSeg(1).CenterY, aRadSeg(1).StartAngle, aRadSeg(1).EndAngle)
        End If

        ' Fillet only changes the pieces when at least one is a line; two arcs pass through
        ' untouched and are handled by the arc-arc code below.
        Fillet(aSeg(0), aSeg(1))

        ' After Fillet the first line's end has been moved to the junction, so that end is the
        ' answer.
        If aSeg(0).SegmentType = SegmentTypes.Line Then
            oLineSeg = CType(aSeg(0), LineSegment)
            oPoint.X = oLineSeg.EndX
            oPoint.Y = oLineSeg.EndY
        ElseIf aSeg(1).SegmentType = SegmentTypes.Line Then
            oLineSeg = CType(aSeg(1), LineSegment)
            oPoint.X = oLineSeg.StartX
            oPoint.Y = oLineSeg.StartY
        Else
            ' Check if they are concentric circles
            If aRadSeg(0).CenterX = aRadSeg(1).CenterX And aRadSeg(0).CenterY = aRadSeg(1).CenterY Then
                ' Concentric circles have no usable intersection, so the start point of the first
                ' arc is returned.
                oPoint.X = aRadSeg(0).CenterX + (aRadSeg(0).Radius * System.Math.Cos(aRadSeg(0).StartAngle))
                oPoint.Y = aRadSeg(0).CenterY + (aRadSeg(0).Radius * System.Math.Sin(aRadSeg(0).StartAngle))

            Else ' Go on if not concentric circles
                ' Try 0 compares the raw start angles. Try 1 adds 2π to the first arc's start and
                ' try 2 adds 2π to the second arc's start, so two ends that straddle the 0/2π seam
                ' can still match.
                For i As Integer = 0 To 2 '3 possibilites tried

                    Dim dRadSeg1Angle As Double = aRadSeg(0).StartAngle
                    If i = 1 Then dRadSeg1Angle = dRadSeg1Angle + (2 * System.Math.PI)

                    Dim dRadSeg2Angle As Double = aRadSeg(1).StartAngle
                    If i = 2 Then dRadSeg2Angle = dRadSeg2Angle + (2 * System.Math.PI)


                    ' Check if winkel2 = 0 is included in winkel1
                    If (dRadSeg1Angle + aRadSeg(0).EndAngle + CDbl(1 / 32)) > dRadSeg2Angle And _
                        (dRadSeg1Angle + aRadSeg(0).EndAngle - CDbl(1 / 32)) < dRadSeg2Angle Then
                        ' The first arc's end (start + sweep) lies within 1/32 radian of the
                        ' second arc's start. For example, start 0 and sweep 1.5 against a second
                        ' start of 1.52 qualifies, and the first arc's end point is taken.
                        oPoint.X = aRadSeg(0).CenterX + (aRadSeg(0).Radius * System.Math.Cos(aRadSeg(0).StartAngle + aRadSeg(0).EndAngle))
                        oPoint.Y = aRadSeg(0).CenterY + (aRadSeg(0).Radius * System.Math.Sin(aRadSeg(0).StartAngle + aRadSeg(0).EndAngle))


                        ' Other check
                    ElseIf (dRadSeg2Angle + aRadSeg(1).EndAngle + CDbl(1 / 32)) > dRadSeg1Angle And _
                        (dRadSeg2Angle + aRadSeg(1).EndAngle - CDbl(1 / 32)) < dRadSeg1Angle Then
                        ' The second arc ends where the first begins, so the junction is the first
                        ' arc's start point.
                        oPoint.X = aRadSeg(0).CenterX + (aRadSeg(0).Radius * System.Math.Cos(aRadSeg(0).StartAngle))
                        oPoint.Y = aRadSeg(0).CenterY + (aRadSeg(0).Radius * System.Math.Sin(aRadSeg(0).StartAngle))

                    Else

                        ' Find Distance between the centers
                        Dim dCDistance As Double = Math.Sqrt((aRadSeg(0).CenterX - aRadSeg(1).CenterX) ^ 2 + _
                                                    (aRadSeg(0).CenterY - aRadSeg(1).CenterY) ^ 2)


                        ' Test if CircleRect(0) and CircleRect(1) are disjoint
                        ' in this case return no connection point
                        If dCDistance > (aRadSeg(0).Radius + aRadSeg(1).Radius) Then
                            ' Test if they are touching
                            If dCDistance <= (aRadSeg(0).Radius + aRadSeg(1).Radius + CDbl(1 / 32)) Then
                                ' The circles lie apart but within 1/32 of touching, so the point
                                ' is placed on the first circle along the line joining the
                                ' centres.
                                Dim dConAngle As Double = GetAngle(aRadSeg(0).CenterX, aRadSeg(0).CenterY, _
                                                                    aRadSeg(1).CenterX, aRadSeg(1).CenterY)
                                oPoint.X = aRadSeg(0).CenterX + aRadSeg(0).Radius * System.Math.Cos(dConAngle)
                                oPoint.Y = aRadSeg(0).CenterY + aRadSeg(0).Radius * System.Math.Sin(dConAngle)
                            End If

                            ' Test if one circle is contained in another one -> no connection point
                        ElseIf dCDistance < System.Math.Abs(aRadSeg(0).Radius - aRadSeg(1).Radius) Then

                            ' This means that they are overlapping

                            ' Calculate connection point
                        Else
                            ' Distance d to the Point2(x2,y2) where the 
                            ' triangle with height = PointX -> Point2 hits y = 0
                            Dim dD As Double = (aRadSeg(0).Radius ^ 2 - aRadSeg(1).Radius ^ 2 + dCDistance ^ 2) / (2 * dCDistance)

                            ' Point A
                            Dim PointA As Point
                            ' Standard circle–circle intersection. Take r0 = 5 at (0,0) and r1 = 5
                            ' at (8,0): the distance is 8 and dD = (25−25+64)/16 = 4, so PointA =
                            ' (4,0). dH = √(25−16) = 3, so p1 = (4,−3) and p2 = (4,3).
                            PointA = New Point
                            PointA.X = aRadSeg(0).CenterX + ((dD * (aRadSeg(1).CenterX - aRadSeg(0).CenterX)) / dCDistance)
                            PointA.Y = aRadSeg(0).CenterY + ((dD * (aRadSeg(1).CenterY - aRadSeg(0).CenterY)) / dCDistance)

                            Dim dH As Double = Math.Sqrt(aRadSeg(0).Radius ^ 2 - dD ^ 2)

                            Dim p1, p2 As Point
                            p1 = New Point
                            p2 = New Point
                            ' p1 and p2 sit dH either side of PointA, perpendicular to the line
                            ' joining the centres.
                            p1.X = PointA.X + (dH * (aRadSeg(1).CenterY - aRadSeg(0).CenterY)) / dCDistance
                            p1.Y = PointA.Y - (dH * (aRadSeg(1).CenterX - aRadSeg(0).CenterX)) / dCDistance
                            p2.X = PointA.X - (dH * (aRadSeg(1).CenterY - aRadSeg(0).CenterY)) / dCDistance
                            p2.Y = PointA.Y + (dH * (aRadSeg(1).CenterX - aRadSeg(0).CenterX)) / dCDistance

                            ' Check which of the two connection points lies nearer

                            ' Get point p on circle1 where x1 = x0 + r1
                            Dim Point As Point
                            ' The first arc's start point is the reference. Whichever intersection
                            ' lies closer to it becomes the junction, and a tie picks p2.
                            Point = New Point
                            Point.X = aRadSeg(0).CenterX + (aRadSeg(0).Radius * System.Math.Cos(aRadSeg(0).StartAngle))
                            Point.Y = aRadSeg(0).CenterY + (aRadSeg(0).Radius * System.Math.Sin(aRadSeg(0).StartAngle))

                            ' Distance to connection point 1
                            Dim dDistance1 As Double = Math.Sqrt((p1.X - Point.X) ^ 2 + (p1.Y - Point.Y) ^ 2)
                            Dim dDistance2 As Double = Math.Sqrt((p2.X - Point.X) ^ 2 + (p2.Y - Point.Y) ^ 2)

                            If dDistance1 < dDistance2 Then
                                oPoint.X = p1.X
                                oPoint.Y = p1.Y
                            Else
                                oPoint.X = p2.X
                                oPoint.Y = p2.Y
                            End If
                        End If
                    End If

                    ' A try counts as done only when both coordinates are positive. Otherwise the
                    ' next try runs, and after try 2 whatever oPoint holds is returned, which may
                    ' be the default or an earlier try's value.
                    If oPoint.X > 0 And oPoint.Y > 0 Then Exit For


                Next
            End If

        End If


        Return oPoint
    End Function
    ''' <summary>
    ''' Extends or cuts line pieces so that consecutive segments share an endpoint. Two lines meet
    ''' at their intersection, and a line next to an arc meets it where it crosses the circle. The
    ''' changes are made in place on the segments passed in; two arcs are left as they are.
    ''' </summary>
    Private Function Fillet(ByRef ISeg1 As ISegment, ByRef ISeg2 As ISegment) As Boolean
        Dim oLineSeg1, oLineSeg2 As LineSegment
        Dim oRadSeg1, oRadSeg2 As RadiusSegment
        Dim aRadSeg(1) As RadiusSegment

        Dim XCoord, YCoord As Double
        Dim bFilletExists As Boolean

        ' Either segment being Nothing skips all work.
        If Not ISeg1 Is Nothing And Not ISeg2 Is Nothing Then
            If ISeg1.SegmentType = SegmentTypes.Line And ISeg2.SegmentType = SegmentTypes.Line Then

                oLineSeg1 = CType(ISeg1, LineSegment)
                oLineSeg2 = CType(ISeg2, LineSegment)

                'extend them
                bFilletExists = GetConnectionPoint(oLineSeg1, oLineSeg2, XCoord, YCoord)

                ' When the lines are parallel or both vertical, GetConnectionPoint returns False
                ' and the endpoints stay where they were.
                If bFilletExists = True Then
                    oLineSeg1.EndX = XCoord
                    oLineSeg1.EndY = YCoord
                    oLineSeg2.StartX = XCoord
                    oLineSeg2.StartY = YCoord
                End If
            ElseIf (ISeg1.SegmentType = SegmentTypes.Line And ISeg2.SegmentType = SegmentTypes.Arc) Or _
                         (ISeg1.SegmentType = SegmentTypes.Arc And ISeg2.SegmentType = SegmentTypes.Line) Then
                ' Line first and arc second: GetLineRadiusConnection moves the line's end onto the
                ' circle, which is the end that touches the arc.
                If ISeg1.SegmentType = SegmentTypes.Line Then
                    oLineSeg1 = CType(ISeg1, LineSegment)
                    oRadSeg2 = CType(ISeg2, RadiusSegment)
                    Me.GetLineRadiusConnection(oLineSeg1, oRadSeg2)

                Else
                    'in this case, ISeg1 is radius and ISeg2 is the Line
                    oLineSeg2 = CType(ISeg2, LineSegment)
                    'switch lines to compensate for gosub code
                    oLineSeg1 = New LineSegment(oLineSeg2.EndX, oLineSeg2.EndY, oLineSeg2.StartX, oLineSeg2.StartY)

                    ' GetLineRadiusConnection only moves a line's end. The line is therefore
                    ' reversed so its original start becomes the end that gets moved. The arc is
                    ' rebuilt with StartAngle + EndAngle as its start and the negated sweep, which
                    ' swaps its start and end points while keeping the same arc.
                    oRadSeg1 = CType(ISeg1, RadiusSegment)
                    'switch radii to compensate for gosub code
                    oRadSeg2 = New RadiusSegment(oRadSeg1.Radius, oRadSeg1.CenterX, oRadSeg1.CenterY, (oRadSeg1.StartAngle + oRadSeg1.EndAngle), -oRadSeg1.EndAngle)

                    ' Changes only the reversed copy oLineSeg1; the reversed arc is discarded
                    ' afterwards.
                    GetLineRadiusConnection(oLineSeg1, oRadSeg2)

                    'just copy back
                    oLineSeg2.StartX = oLineSeg1.EndX
                    ' Writes the reversed copy back, so the moved end becomes oLineSeg2's start.
                    ' The line is then stored in ISeg2 so the caller's array sees it.
                    oLineSeg2.StartY = oLineSeg1.EndY
                    oLineSeg2.EndX = oLineSeg1.StartX
                    oLineSeg2.EndY = oLineSeg1.StartY
                    ISeg2 = oLineSeg2
                End If
            End If
        End If

    End Function


    ''' <summary>
    ''' Returns a new line with both endpoints moved by (oDist·sin a, −oDist·cos a), where a is
    ''' GetAngle of the line. That vector always has length |oDist|. With a = 0 and oDist = 2,
    ''' (0,0)-(10,0) becomes (0,−2)-(10,−2).
    ''' </summary>
    Private Function OffsetLine(ByVal oLine As LineSegment, ByVal oDist As Single) As LineSegment
        Dim oRetLine As LineSegment
        Dim dAngle As Double

        oRetLine = New LineSegment
        dAngle = GetAngle(oLine)

        oRetLine.StartX = oLine.StartX + oDist * System.Math.Sin(dAngle)
        oRetLine.StartY = oLine.StartY - oDist * System.Math.Cos(dAngle)
        oRetLine.EndX = oLine.EndX + oDist * System.Math.Sin(dAngle)
        oRetLine.EndY = oLine.EndY - oDist * System.Math.Cos(dAngle)

        Return oRetLine
    End Function
    ''' <summary>
    ''' Returns a copy with the radius reduced by Dist, keeping centre and angles. Radius 10 with
    ''' Dist −2 gives 12, and with Dist 2 gives 8. Nothing stops the result from reaching zero or
    ''' going negative.
    ''' </summary>
    Private Function OffsetRadius(ByVal oRadius As RadiusSegment, ByVal Dist As Single) As RadiusSegment
        Dim oRetRad As RadiusSegment

        oRetRad = New RadiusSegment
        oRetRad.CenterX = oRadius.CenterX
        oRetRad.CenterY = oRadius.CenterY
        oRetRad.EndAngle = oRadius.EndAngle
        oRetRad.Radius = oRadius.Radius - Dist
        oRetRad.StartAngle = oRadius.StartAngle

        Return oRetRad
    End Function
    ''' <summary>
    ''' Intersects the two infinite lines through the segments. It writes the point to XCoord/YCoord
    ''' and returns True; the result is set through the function name, so paths that never assign it
    ''' return False.
    ''' </summary>
    Private Function GetConnectionPoint(ByVal Line1 As LineSegment, ByVal Line2 As LineSegment, ByRef XCoord As Double, ByRef YCoord As Double) As Boolean
        Const C200 As Boolean = True
        Dim XCoord1, XCoord2, YCoord1, YCoord2 As Double
        Dim Slope1, Slope2 As Double


        If (Line1.StartX = Line1.EndX Or Line2.StartX = Line2.EndX) Then
            If (Line1.StartX = Line1.EndX And Line2.StartX = Line2.EndX) Then
                ' Two vertical lines are parallel. The function returns False and leaves
                ' XCoord/YCoord untouched.
                Exit Function
                'one line is vertical
            Else
                Dim LineA, LineB As LineSegment
                If (Line1.StartX = Line1.EndX) Then
                    LineA = Line1 'Vertical segment
                    LineB = Line2 'Sloped segment
                Else
                    LineA = Line2 'Vertical segment
                    LineB = Line1 'Sloped segment
                End If

                'Get Segment Angle between vertical points

                Slope1 = GetAngle(LineB) 'slope of sloped segment

                ' One line is vertical, so x is fixed at its X. y is then read off the sloped line
                ' using the tangent of its angle from GetAngle.
                GetConnectionPoint = C200
                XCoord = LineA.StartX
                YCoord = LineB.StartY + (XCoord - LineB.StartX) * Math.Tan(Slope1)
            End If
        Else
            ' Both lines are non-vertical here, so these divisions are by non-zero amounts.
            Slope1 = (Line1.EndY - Line1.StartY) / (Line1.EndX - Line1.StartX)
            Slope2 = (Line2.EndY - Line2.StartY) / (Line2.EndX - Line2.StartX)

            ' Equal slopes mean parallel or identical lines, which have no single meeting point;
            ' the function returns False.
            If Slope1 <> Slope2 Then
                ' Despite their names, XCoord1 and XCoord2 hold each line's y-intercept, y0 −
                ' m·x0.
                XCoord1 = (Line1.EndY - Line1.StartY) / (Line1.EndX - Line1.StartX) * (-Line1.StartX) + Line1.StartY
                XCoord2 = (Line2.EndY - Line2.StartY) / (Line2.EndX - Line2.StartX) * (-Line2.StartX) + Line2.StartY
                If (Line1.EndX = Line1.StartX) Then
                    XCoord = Line1.StartX
                    'Get intersecting point
                ElseIf (Line2.EndX = Line2.StartX) Then
                    XCoord = Line2.StartX
                Else
                    ' Take Line1 (0,0)-(2,2), slope 1 and intercept 0, and Line2 (0,4)-(4,0),
                    ' slope −1 and intercept 4. Then x = (4−0)/(1−(−1)) = 2, and below y = 1·2 + 0
                    ' = 2.
                    XCoord = (XCoord2 - XCoord1) / (Slope1 - Slope2)
                End If

                If (Line1.EndX = Line1.StartX) Then
                    YCoord = Slope2 * XCoord + XCoord2
                Else
                    YCoord = Slope1 * XCoord + XCoord1
                End If

                GetConnectionPoint = C200
            End If
        End If
    End Function
    ''' <summary>
    ''' Moves LineSeg's end to where the infinite line through it crosses RadiusSeg's circle; the
    ''' start is never touched. When there are two crossings, InDirectionOfLine picks the rule: by
    ''' default the one nearer the arc's far end, otherwise the one nearer the current line end.
    ''' With no crossing the line is left as it was.
    ''' </summary>
    Private Function GetLineRadiusConnection(ByRef LineSeg As LineSegment, ByRef RadiusSeg As RadiusSegment, Optional ByVal InDirectionOfLine As Boolean = False) As LineSegment

        'Calculation was checked against the formula in Computer Graphics, 2nd ed,

        Dim dx, dy, dr, d As Double
        Dim Radius, sgn As Single
        Dim XCenter, YCenter, XEnd, YEnd As Single
        Dim Point1, Point2 As Point
        Dim TempDouble As Double

        Dim PointPX, PointPY As Double
        Dim Distance1, Distance2 As Double

        ' Coordinates are shifted so the circle centre is the origin, which the intersection
        ' formula below assumes.
        XCenter = LineSeg.StartX - RadiusSeg.CenterX 'Center
        YCenter = LineSeg.StartY - RadiusSeg.CenterY 'Center
        XEnd = LineSeg.EndX - RadiusSeg.CenterX 'LineEnd
        YEnd = LineSeg.EndY - RadiusSeg.CenterY 'LineEnd

        dx = XEnd - XCenter
        dy = YEnd - YCenter
        dr = System.Math.Sqrt(dx ^ 2 + dy ^ 2)
        d = XCenter * YEnd - XEnd * YCenter

        Radius = RadiusSeg.Radius


        ' sgn is −1 only for a negative dy; dy = 0 counts as +1, which the formula needs so that
        ' horizontal lines still yield two x values.
        If dy < 0 Then
            sgn = -1
        Else
            sgn = 1
        End If

        Point1 = New Point
        Point2 = New Point

        ' The discriminant r²·dr² − d² decides the number of crossings. A slightly negative value
        ' above −0.75 is treated as a tangent, so near-misses from rounding still connect.
        TempDouble = Radius ^ 2 * dr ^ 2 - d ^ 2
        'If the line and the arc touch in one point
        If TempDouble < 0 And TempDouble > -0.75 Then
            'truncate them
            TempDouble = 0
        End If

        'deal with the vertical line which should have a weird slope

        If Math.Abs(dx) <= 0.001 Then
            ' For near-vertical lines the x offset from the centre decides directly. Within 0.001
            ' of centre ± radius counts as a tangent; strictly between those bounds counts as two
            ' crossings.
            If Math.Abs(LineSeg.StartX - (RadiusSeg.CenterX + RadiusSeg.Radius)) < 0.001 Or _
                Math.Abs(LineSeg.StartX - (RadiusSeg.CenterX - RadiusSeg.Radius)) < 0.001 Then
                TempDouble = 0
            ElseIf LineSeg.StartX < RadiusSeg.CenterX + RadiusSeg.Radius And _
            LineSeg.StartX > RadiusSeg.CenterX - RadiusSeg.Radius Then
                ' Setting 1 only selects the two-point branch; that branch recomputes the square
                ' root from the geometry instead of using TempDouble.
                TempDouble = 1
            End If
        End If

        'Handle the situations where there are no solutions
        If TempDouble < 0 Then
            'For these cases, there are no points of intersection
            Exit Function
        ElseIf TempDouble = 0 Then 'One point of intersection
            ' With a zero discriminant both roots coincide, so one point is placed and shifted
            ' back from centre-relative to drawing coordinates.
            Point1.X = (d * dy + sgn * dx * System.Math.Sqrt(TempDouble)) / (dr ^ 2)
            Point1.Y = (-d * dx + Math.Abs(dy) * System.Math.Sqrt(TempDouble)) / (dr ^ 2)
            LineSeg.EndX = Point1.X + RadiusSeg.CenterX
            LineSeg.EndY = Point1.Y + RadiusSeg.CenterY
        Else 'two points of intersection

            ' Take radius 5 at (0,0) and a line from (−10,3) to (10,3). Then dx = 20, dy = 0, dr =
            ' 20, d = −60, the root is √(25·400−3600) = 80 and sgn = 1, so the points are (4,3)
            ' and (−4,3).
            Point1.X = (d * dy + sgn * dx * System.Math.Sqrt(dr ^ 2 * Radius ^ 2 - d ^ 2)) / (dr ^ 2)
            Point2.X = (d * dy - sgn * dx * System.Math.Sqrt(dr ^ 2 * Radius ^ 2 - d ^ 2)) / (dr ^ 2)

            Point1.Y = (-d * dx + Math.Abs(dy) * System.Math.Sqrt(dr ^ 2 * Radius ^ 2 - d ^ 2)) / (dr ^ 2)
            Point2.Y = (-d * dx - Math.Abs(dy) * System.Math.Sqrt(dr ^ 2 * Radius ^ 2 - d ^ 2)) / (dr ^ 2)

            Dim RadAngle As Double = GetAngle(LineSeg)

            If Not InDirectionOfLine Then

                ' Get Point PointP auf Kreis 1

                ' Bestimmen welche Antwort bei den beiden rauskommt, unter Voraussetzung das
                ' Kreis Linia und Linia Kreis durchgeht
                PointPX = RadiusSeg.Radius * System.Math.Cos(RadiusSeg.StartAngle + RadiusSeg.EndAngle)
                ' The arc's far end (StartAngle + EndAngle) is also centre-relative, so it
                ' compares directly with Point1 and Point2.
                PointPY = RadiusSeg.Radius * System.Math.Sin(RadiusSeg.StartAngle + RadiusSeg.EndAngle)
                'available points as variables easier to handle
                Distance1 = System.Math.Sqrt((PointPX - Point1.X) ^ 2 + (PointPY - Point1.Y) ^ 2)
                Distance2 = System.Math.Sqrt((PointPX - Point2.X) ^ 2 + (PointPY - Point2.Y) ^ 2)

            Else
                ' The candidates are shifted back to drawing coordinates and measured against the
                ' line's current end.
                Distance1 = System.Math.Sqrt((RadiusSeg.CenterX + Point1.X - LineSeg.EndX) ^ 2 + _
                             (RadiusSeg.CenterY + Point1.Y - LineSeg.EndY) ^ 2)
                Distance2 = System.Math.Sqrt((RadiusSeg.CenterX + Point2.X - LineSeg.EndX) ^ 2 + _
                             (RadiusSeg.CenterY + Point2.Y - LineSeg.EndY) ^ 2)
            End If

            ' A tie keeps Point1.
            If Distance1 > Distance2 Then
                LineSeg.EndX = Point2.X + RadiusSeg.CenterX
                LineSeg.EndY = Point2.Y + RadiusSeg.CenterY
            Else
                LineSeg.EndX = Point1.X + RadiusSeg.CenterX
                LineSeg.EndY = Point1.Y + RadiusSeg.CenterY
            End If

        End If
    End Function
    ''' <summary>
    ''' Same line–circle intersection as GetLineRadiusConnection, but it returns the crossings in
    ''' drawing coordinates instead of moving the line. There is no vertical-line special case, and
    ''' the discriminant tolerance is the same −0.75.
    ''' </summary>
    Private Sub GetLineRadiusConnectionPoints(ByVal lineseg As LineSegment, ByVal RadiusSeg As RadiusSegment, ByRef Point1 As Point, ByRef Point2 As Point)
        Dim dx, dy, dr, d As Double
        Dim Radius, sgn As Single
        Dim XCenter, YCenter, XEnd, YEnd As Single

        XCenter = lineseg.StartX - RadiusSeg.CenterX 'Center
        YCenter = lineseg.StartY - RadiusSeg.CenterY 'Center
        XEnd = lineseg.EndX - RadiusSeg.CenterX 'LineEnd
        YEnd = lineseg.EndY - RadiusSeg.CenterY 'LineEnd

        dx = XEnd - XCenter
        dy = YEnd - YCenter
        dr = System.Math.Sqrt(dx ^ 2 + dy ^ 2)
        d = XCenter * YEnd - XEnd * YCenter

        Radius = RadiusSeg.Radius

        If dy < 0 Then
            sgn = -1
        Else
            sgn = 1
        End If

        'Handle the situations where there are no solutions
        Dim TempLong As Double
        TempLong = dr ^ 2 * Radius ^ 2 - d ^ 2
        If TempLong < 0 And TempLong > -0.75 Then
            'truncate them
            TempLong = 0
        End If

        ' No crossing: both ByRef points keep whatever the caller passed in. TrimSegments resets
        ' them to Nothing first so it can tell.
        If TempLong < 0 Then
            'For these cases, there are no points of intersection
        ElseIf TempLong = 0 Then 'One point of intersection

            ' Tangent: only Point1 is created; Point2 is left as the caller passed it.
            Point1 = New Point
            Point1.X = (d * dy + sgn * dx * System.Math.Sqrt(TempLong)) / (dr ^ 2)
            Point1.Y = (-d * dx + Math.Abs(dy) * System.Math.Sqrt(TempLong)) / (dr ^ 2)
            Point1.X += RadiusSeg.CenterX
            Point1.Y += RadiusSeg.CenterY
        Else 'two points of intersection
            Point1 = New Point
            Point2 = New Point
            Point1.X = (d * dy + sgn * dx * System.Math.Sqrt(dr ^ 2 * Radius ^ 2 - d ^ 2)) / (dr ^ 2)
            Point2.X = (d * dy - sgn * dx * System.Math.Sqrt(dr ^ 2 * Radius ^ 2 - d ^ 2)) / (dr ^ 2)

            Point1.Y = (-d * dx + Math.Abs(dy) * System.Math.Sqrt(dr ^ 2 * Radius ^ 2 - d ^ 2)) / (dr ^ 2)
            Point2.Y = (-d * dx - Math.Abs(dy) * System.Math.Sqrt(dr ^ 2 * Radius ^ 2 - d ^ 2)) / (dr ^ 2)
            Point1.X += RadiusSeg.CenterX
            Point1.Y += RadiusSeg.CenterY
            Point2.X += RadiusSeg.CenterX
            Point2.Y += RadiusSeg.CenterY
        End If
    End Sub

    ''' <summary>
    ''' True when the point lies on the segment within 0.0001. It is first tested against the
    ''' infinite line, then for lying between the endpoints. For (0,0)-(10,0), (5,0) passes, while
    ''' (−5,0) fails because its direction from the start is opposite.
    ''' </summary>
    Private Function IsPointOnLine(ByVal LineSeg As LineSegment, ByVal oPoint As Point) As Boolean
        Dim dSlope, dYIntercept, dDistance As Double
        Dim bRet As Boolean = False
        Dim dTolerance As Double = 0.0001
        ' Test if Point is on the LineSeg
        Dim dAngle1, dAngle2 As Double

        ' A near-vertical segment has no usable slope, so the horizontal gap to its X is the
        ' distance.
        If Math.Abs(LineSeg.EndX - LineSeg.StartX) < dTolerance Then
            dDistance = Math.Abs(LineSeg.EndX - oPoint.X)
        Else
            dSlope = (LineSeg.EndY - LineSeg.StartY) / (LineSeg.EndX - LineSeg.StartX)
            dYIntercept = (LineSeg.EndX * LineSeg.StartY - LineSeg.StartX * LineSeg.EndY) / _
                          (LineSeg.EndX - LineSeg.StartX)

            ' Perpendicular distance from the point to y = m·x + b, scaled by √(m²+1).
            dDistance = Math.Abs(oPoint.Y - dSlope * oPoint.X - dYIntercept) / _
                          Math.Sqrt(dSlope ^ 2 + 1)
        End If

        If dDistance < dTolerance Then
            ' Test if Point lies between start and end points
            dAngle1 = GetAngle(LineSeg)
            dAngle2 = GetAngle(LineSeg.StartX, LineSeg.StartY, oPoint.X, oPoint.Y)

            ' The point must lie in the segment's direction from its start. A difference of 2π
            ' counts as the same angle, so angles on either side of the 0/2π seam still match.
            If Math.Abs(dAngle1 - dAngle2) < dTolerance Or Math.Abs(Math.Abs(dAngle1 - dAngle2) - 2 * Math.PI) < dTolerance Then
                Dim dLength, dLength2 As Double
                dLength = Math.Sqrt((LineSeg.StartX - LineSeg.EndX) ^ 2 + _
                                    (LineSeg.StartY - LineSeg.EndY) ^ 2)
                dLength2 = Math.Sqrt((LineSeg.StartX - oPoint.X) ^ 2 + _
                                    (LineSeg.StartY - oPoint.Y) ^ 2)
                If dLength2 > -dTolerance Then
                    If dLength2 <= dLength + dTolerance Then
                        bRet = True
                    End If
                End If
            Else
                ' A point in any other direction is accepted only when it coincides with the start
                ' point.
                Dim dLength As Double = Math.Sqrt((LineSeg.StartX - oPoint.X) ^ 2 + _
                                    (LineSeg.StartY - oPoint.Y) ^ 2)
                If dLength <= dTolerance Then
                    bRet = True
                End If
            End If
        End If

        Return bRet

    End Function
    ''' <summary>
    ''' True when the point lies on the circle within 0.0001 and its angle from the centre falls
    ''' inside the arc's sweep.
    ''' </summary>
    Private Function IsPointOnArc(ByVal RadSeg As RadiusSegment, ByVal oPoint As Point) As Boolean
        Dim bRet As Boolean = False
        Dim dTolerance As Double = 0.0001
        Dim dDistance As Double
        dDistance = Math.Sqrt((RadSeg.CenterX - oPoint.X) ^ 2 + (RadSeg.CenterY - oPoint.Y) ^ 2)
        Dim dAngle As Double

        If Math.Abs(dDistance - RadSeg.Radius) <= dTolerance Then
            dAngle = GetAngle(RadSeg.CenterX, RadSeg.CenterY, oPoint.X, oPoint.Y)


            Dim dRadSegAngle1 As Double = RadSeg.StartAngle
            Dim dRadSegAngle2 As Double = RadSeg.EndAngle

            ' A negative sweep is turned into the equivalent positive one: start moves back by the
            ' sweep, and the sweep becomes its absolute value.
            If dRadSegAngle2 < 0 Then
                dRadSegAngle1 = dRadSegAngle1 + dRadSegAngle2
                dRadSegAngle2 = Math.Abs(dRadSegAngle2)
            End If
            ' A negative start is moved into [0, 2π). For example, start −π/2 with sweep π becomes
            ' the range 3π/2 to 5π/2.
            If dRadSegAngle1 < 0 Then dRadSegAngle1 += 2 * System.Math.PI

            ' Test if point lies within angle 2
            If dAngle >= dRadSegAngle1 - dTolerance Then
                If dAngle <= dRadSegAngle1 + dRadSegAngle2 + dTolerance Then
                    bRet = True
                End If
            Else
                ' An angle below the start is retried one turn later. In the example above, a
                ' point whose angle is 0 becomes 2π, which lies inside the range.
                dAngle += (2 * System.Math.PI)
                If dAngle >= dRadSegAngle1 - dTolerance AndAlso _
                    dAngle <= dRadSegAngle1 + dRadSegAngle2 + dTolerance Then _
                    bRet = True
            End If
        End If

        Return bRet

    End Function
    ''' <summary>
    ''' Trims a closed ring of segments in order. Each one is paired with the next, and the last
    ''' wraps to the first. Only line/arc pairs are cut, and they are cut at their shared crossing.
    ''' LineSeg and RadSeg must already match Seg, because they are read directly.
    ''' </summary>
    Private Sub TrimSegments(ByRef oSegs() As CompSegment)
        Dim oLine As LineSegment
        Dim oRad As RadiusSegment
        Dim i As Integer
        Dim aPoints(1) As Point
        Dim bLine As Boolean
        Dim o2ndSeg As CompSegment
        Dim dLineAngle As Double


        Dim dAngle As Double


        ' Order matters: oSegs(i) may already have been cut at one end as the previous pair's
        ' second member. The final pair's trim of oSegs(0) lands after oSegs(0) was used as the
        ' first member.
        For i = 0 To UBound(oSegs)
            If i = UBound(oSegs) Then
                o2ndSeg = oSegs(0)
            Else
                o2ndSeg = oSegs(i + 1)
            End If

            ' Line–line and arc–arc pairs are skipped and keep their endpoints.
            If ( _
                        (oSegs(i).Seg.SegmentType = SegmentTypes.Line And o2ndSeg.Seg.SegmentType = SegmentTypes.Arc) Or (oSegs(i).Seg.SegmentType = SegmentTypes.Arc And o2ndSeg.Seg.SegmentType = SegmentTypes.Line) _
                    ) Then

                If oSegs(i).Seg.SegmentType = SegmentTypes.Line Then
                    bLine = True
                    oLine = oSegs(i).LineSeg
                    oRad = o2ndSeg.RadSeg
                Else
                    bLine = False
                    oLine = o2ndSeg.LineSeg
                    oRad = oSegs(i).RadSeg
                End If

                dLineAngle = GetAngle(oLine)

                ' Resets both slots to Nothing so the Nothing tests below mean that no crossing
                ' was found.
                ReDim aPoints(1)
                GetLineRadiusConnectionPoints(oLine, oRad, aPoints(0), aPoints(1))
                Dim bOnLine(1) As Boolean
                Dim bOnRad(1) As Boolean
                Dim oPoint As Point = Nothing

                If Not aPoints(0) Is Nothing And Not aPoints(1) Is Nothing Then
                    bOnLine(0) = IsPointOnLine(oLine, aPoints(0))
                    bOnLine(1) = IsPointOnLine(oLine, aPoints(1))
                    bOnRad(0) = IsPointOnArc(oRad, aPoints(0))
                    bOnRad(1) = IsPointOnArc(oRad, aPoints(1))

                    ' When both crossings lie on the line, only a single one also lying on the arc
                    ' is accepted. If both or neither do, no point is chosen and the pair stays
                    ' uncut.
                    If bOnLine(0) And bOnLine(1) Then
                        ' Both points are on the line, choose the one which is on teh arc
                        If bOnRad(0) And Not bOnRad(1) Then
                            oPoint = aPoints(0)
                        ElseIf Not bOnRad(0) And bOnRad(1) Then
                            oPoint = aPoints(1)
                        End If

                    ElseIf bOnLine(0) And bOnRad(0) Then
                        oPoint = aPoints(0)
                    ElseIf bOnLine(1) And bOnRad(1) Then
                        oPoint = aPoints(1)
                    End If
                ElseIf Not aPoints(0) Is Nothing Then
                    oPoint = aPoints(0)
                ElseIf Not aPoints(1) Is Nothing Then
                    oPoint = aPoints(1)
                End If

                ' The arc is cut at its start when the line comes first (bLine), and at its end
                ' otherwise. The line is cut at its end when it comes first, and at its start
                ' otherwise.
                If Not oPoint Is Nothing Then

                    TrimRadiusSegment(oRad, oPoint, bLine)
                    TrimLineSegment(oLine, oPoint, Not bLine)

                    dAngle = GetAngle(oLine)
                    If oSegs(i).Seg.SegmentType = SegmentTypes.Line Then
                        ' The trimmed line is stored back only if its direction changed by under
                        ' 0.06 degrees. A trim point behind the kept end would flip the direction
                        ' by about π, and such a result is discarded. The arc is always stored.
                        If Math.Abs(dAngle - dLineAngle) < 0.06 * System.Math.PI / 180 Then
                            oSegs(i).LineSeg = oLine
                            oSegs(i).Seg = oLine
                        End If
                    Else
                        oSegs(i).RadSeg = oRad
                        oSegs(i).Seg = oRad
                    End If

                    If o2ndSeg.Seg.SegmentType = SegmentTypes.Line Then
                        If Math.Abs(dAngle - dLineAngle) < 0.06 * System.Math.PI / 180 Then
                            o2ndSeg.LineSeg = oLine
                            o2ndSeg.Seg = oLine
                        End If
                    Else
                        o2ndSeg.RadSeg = oRad
                        o2ndSeg.Seg = oRad
                    End If
                End If

            End If

            oSegs(i) = oSegs(i)

            ' o2ndSeg is a separate local, so its trimmed form is written back to its slot, which
            ' is slot 0 on the final pass.
            If i = UBound(oSegs) Then
                oSegs(0) = o2ndSeg
            Else
                oSegs(i + 1) = o2ndSeg
            End If
        Next
    End Sub

    ''' <summary>
    ''' Replaces the caller's line with a new segment that has one end moved to oPoint: the start
    ''' when StartPoint is True, otherwise the end.
    ''' </summary>
    Private Sub TrimLineSegment(ByRef oLine As LineSegment, ByVal oPoint As Point, ByVal StartPoint As Boolean)
        Dim oRetLine As LineSegment

        'Trims a LineSegment and sets the new endpoints
        If StartPoint Then
            'its the starpoint that has to be changed
            oRetLine = New LineSegment(oPoint.X, oPoint.Y, oLine.EndX, oLine.EndY)
        Else
            oRetLine = New LineSegment(oLine.StartX, oLine.StartY, oPoint.X, oPoint.Y)
        End If
        oLine = oRetLine


    End Sub


    ''' <summary>
    ''' Replaces the caller's arc with one that is cut at oPoint's angle from the centre. The new
    ''' start and sweep are narrowed to Single.
    ''' </summary>
    Private Sub TrimRadiusSegment(ByRef oRad As RadiusSegment, ByVal oPoint As Point, ByVal StartPoint As Boolean)

        ' Trims a Radius Segment where the Point to trim at MUST be on the segment
        Dim dStartAngle, dEndAngle, dOldAngle, dAngle2 As Double
        Dim oRetRad As RadiusSegment

        ' Get start- & end Angle and the Angle on which the Point lies
        ' These angles will be the final angles
        dStartAngle = oRad.StartAngle
        ' The start is normalised to a non-negative angle, so the end is the start plus the signed
        ' sweep.
        If dStartAngle < 0 Then dStartAngle = dStartAngle + 2 * System.Math.PI
        dAngle2 = oRad.EndAngle
        dEndAngle = dStartAngle + dAngle2
        ' Get the Angle that has to be changed (start or end Angle)
        dOldAngle = GetAngle(oRad.CenterX, oRad.CenterY, oPoint.X, oPoint.Y)

        If Not StartPoint Then ' the Point is the new EndPoint
            ' For a positive sweep, a point angle more than 0.0001 past the end is moved back one
            ' turn so it sits before the end.
            If dAngle2 > 0 And (dEndAngle - dOldAngle <= -0.0001) Then
                dOldAngle = dOldAngle - 2 * System.Math.PI
            End If

            ' In this branch the arc keeps its end and the point's angle becomes the new
            ' StartAngle. Take start 0 and sweep π with the point at π/4: the result is start π/4
            ' with sweep 3π/4.
            dAngle2 = dEndAngle - dOldAngle

            ' copy circle to the actual radsegment
            ' Neu:erstelltes Circle-Objekt in seine Ursprungsform konvertieren

            'New circle richtig aufspannen
            oRetRad = New RadiusSegment(oRad.Radius, oRad.CenterX, oRad.CenterY, CSng(dOldAngle), CSng(dAngle2))
        Else ' Point is the new Startpoint
            ' For a positive sweep, a point angle more than 0.0001 before the start is moved
            ' forward one turn. With start 3π/2 and the point at 0.2, it becomes about 6.483.
            If dAngle2 > 0 And (dOldAngle - dStartAngle <= -0.0001) Then
                dOldAngle = dOldAngle + 2 * System.Math.PI
            End If

            ' Here the start is kept and the sweep ends at the point. The example above gives a
            ' sweep of 6.483 − 4.712, about 1.771, and with start 0 and the point at π/4 the sweep
            ' is π/4.
            dAngle2 = dOldAngle - dStartAngle

            ' copy circle to the actual radsegment
            ' Neu:erstelltes Circle-Objekt in seine Ursprungsform konvertieren

            'New circle richtig aufspannen
            oRetRad = New RadiusSegment(oRad.Radius, oRad.CenterX, oRad.CenterY, CSng(dStartAngle), CSng(dAngle2))
        End If

        oRad = oRetRad
    End Sub


#End Region

End Class
