Imports System.Math
Imports WeltaRia.RenderControl
Imports WeltaRia.CommonLibrary
Imports WeltaRia.ClassLibrary
Imports AMS.Border

Partial Public Class GP5
    Inherits clsGrillePattern


#Region "Private Functions and Subs for Handling ISegments"

    ''' <summary>
    ''' This function finds the intersection point of two segments that have been offset the given distance.
    ''' This is only using ComponentSegments so the segments needs to be connected.  This is only really used when the 
    ''' band segments change, no radii are trimmed.
    ''' </summary>
    ''' <param name="oCompSeg1">The first component segment.</param>
    ''' <param name="oCompSeg2">The second component segment.</param>
    ''' <param name="CompOffset1">This is the amount that the first segment was offset from the origninal component segment. 
    ''' If CompOffset1 is negative then the segment is offset to the right of the line from the StartX and StartY,
    ''' if postive then the segment is offset to the left of the line.  This offset is assumed to be negative
    ''' in almost all cases.</param>
    ''' <param name="CompOffset2">This is the amount that the second segment was offset from the origninal component segment. 
    ''' If CompOffset2 is negative then the segment is offset to the right of the line from the StartX and StartY,
    ''' if postive then the segment is offset to the left of the line.  This offset is assumed to be negative
    ''' in almost all cases.</param>
    ''' <returns>Returns the intersection point.</returns>
    ''' <remarks>ComponentSegments are the the abstraction of the LineSegments and the RadiusSegments.  They are 
    ''' used in the creation of the grille and in changing the segments in the component.</remarks>
    Private Overloads Function GetConnectionLoc(ByRef oCompSeg1 As CompSegment, ByRef oCompSeg2 As CompSegment, ByVal CompOffset1 As Single, ByVal CompOffset2 As Single) As Point

        Dim oLine(1) As LineSegment
        Dim oPoint As New Point
        Dim oRadSeg(1) As RadiusSegment
        Dim oISeg(1) As ISegment

        ' These fill the typed LineSeg and RadSeg fields that the offset steps below read. The
        ' parameters are ByRef, so the caller's values get them too.
        If oCompSeg1.Seg.SegmentType = SegmentTypes.elsLineSegment Then
            oCompSeg1.LineSeg = CType(oCompSeg1.Seg, LineSegment)
        ElseIf oCompSeg1.Seg.SegmentType = SegmentTypes.elsRadiusSegment Then
            oCompSeg1.RadSeg = CType(oCompSeg1.Seg, RadiusSegment)
        End If

        If oCompSeg2.Seg.SegmentType = SegmentTypes.elsLineSegment Then
            oCompSeg2.LineSeg = CType(oCompSeg2.Seg, LineSegment)
        ElseIf oCompSeg2.Seg.SegmentType = SegmentTypes.elsRadiusSegment Then
            oCompSeg2.RadSeg = CType(oCompSeg2.Seg, RadiusSegment)
        End If

        If oCompSeg1.Seg.SegmentType = SegmentTypes.elsLineSegment Then
            ' Lines take the negated offset, matching the positive-sweep arc case.
            oLine(0) = Me.OffsetLine(oCompSeg1.LineSeg, -CompOffset1)
            oISeg(0) = New LineSegment(oLine(0).StartX, oLine(0).StartY, oLine(0).EndX, oLine(0).EndY)
        Else
            ' For arcs the sign of the offset depends on the sweep direction, and OffsetRadius
            ' subtracts it from the radius. Radius 10 with CompOffset1 = −0.5 becomes 9.5 for
            ' a positive sweep and 10.5 for a zero or negative one.
            If oCompSeg1.RadSeg.EndAngle > 0 Then
                oRadSeg(0) = Me.OffsetRadius(oCompSeg1.RadSeg, -CompOffset1)
            Else
                oRadSeg(0) = Me.OffsetRadius(oCompSeg1.RadSeg, CompOffset1)
            End If
            oISeg(0) = New RadiusSegment(oRadSeg(0).Radius, oRadSeg(0).CenterX, oRadSeg(0).CenterY, oRadSeg(0).StartAngle, oRadSeg(0).EndAngle)
        End If
        If oCompSeg2.Seg.SegmentType = SegmentTypes.elsLineSegment Then
            oLine(1) = Me.OffsetLine(oCompSeg2.LineSeg, -CompOffset2)
            oISeg(1) = New LineSegment(oLine(1).StartX, oLine(1).StartY, oLine(1).EndX, oLine(1).EndY)
        Else
            If oCompSeg2.RadSeg.EndAngle > 0 Then
                oRadSeg(1) = Me.OffsetRadius(oCompSeg2.RadSeg, -CompOffset2)
            Else
                oRadSeg(1) = Me.OffsetRadius(oCompSeg2.RadSeg, CompOffset2)
            End If
            oISeg(1) = New RadiusSegment(oRadSeg(1).Radius, oRadSeg(1).CenterX, oRadSeg(1).CenterY, oRadSeg(1).StartAngle, oRadSeg(1).EndAngle)
        End If

        ' Fillet only moves line ends. When both segments are arcs it does nothing, and the
        ' joint is found from oRadSeg by the circle tests below.
        Me.Fillet(oISeg(0), oISeg(1))

        ' With a line first, the joint is that line's filleted end; otherwise it is the second
        ' line's filleted start. Parallel lines are left as offset by Fillet, so the first
        ' line's unchanged end is returned.
        If oISeg(0).SegmentType = SegmentTypes.elsLineSegment Then
            Dim oLineSeg As LineSegment = CType(oISeg(0), LineSegment)
            oPoint.X = oLineSeg.EndX
            oPoint.Y = oLineSeg.EndY
        ElseIf oISeg(1).SegmentType = SegmentTypes.elsLineSegment Then
            Dim oLineSeg As LineSegment = CType(oISeg(1), LineSegment)
            oPoint.X = oLineSeg.StartX
            oPoint.Y = oLineSeg.StartY
        Else
            ' Arcs with exactly the same centre have no crossing to find, so the start of the
            ' first offset arc is taken.
            If oRadSeg(0).CenterX = oRadSeg(1).CenterX And oRadSeg(0).CenterY = oRadSeg(1).CenterY Then
                oPoint.X = CSng(oRadSeg(0).CenterX + oRadSeg(0).Radius * Cos(oRadSeg(0).StartAngle))
                oPoint.Y = CSng(oRadSeg(0).CenterY + oRadSeg(0).Radius * Sin(oRadSeg(0).StartAngle))
            Else
                ' Three passes try the start angles as given, then the first one turn later,
                ' then the second one turn later, so arcs whose angles sit on different turns
                ' still compare. A pass ends the loop only when the point has X and Y both
                ' above zero; a joint on or below either axis lets later passes overwrite it.
                For i As Integer = 0 To 2 Step 1
                    Dim dSAng1 As Double = oRadSeg(0).StartAngle
                    If i = 1 Then dSAng1 = dSAng1 + 2 * PI
                    Dim dSAng2 As Double = oRadSeg(1).StartAngle
                    If i = 2 Then dSAng2 = dSAng2 + 2 * PI
                    ' 0.03125 rad (1/32, about 1.8°) is the tolerance. If the first arc ends
                    ' where the second starts, the first arc's end point is used.
                    If dSAng1 + oRadSeg(0).EndAngle + 0.03125 > dSAng2 And dSAng1 + oRadSeg(0).EndAngle - 0.03125 < dSAng2 Then
                        oPoint.X = CSng(oRadSeg(0).CenterX + oRadSeg(0).Radius * Cos(oRadSeg(0).StartAngle + oRadSeg(0).EndAngle))
                        oPoint.Y = CSng(oRadSeg(0).CenterY + oRadSeg(0).Radius * Sin(oRadSeg(0).StartAngle + oRadSeg(0).EndAngle))
                    ElseIf dSAng2 + oRadSeg(1).EndAngle + 0.03125 > dSAng1 And dSAng2 + oRadSeg(1).EndAngle - 0.03125 < dSAng1 Then
                        oPoint.X = CSng(oRadSeg(0).CenterX + oRadSeg(0).Radius * Cos(oRadSeg(0).StartAngle))
                        oPoint.Y = CSng(oRadSeg(0).CenterY + oRadSeg(0).Radius * Sin(oRadSeg(0).StartAngle))
                    Else
                        Dim Dist As Double = Sqrt((oRadSeg(0).CenterX - oRadSeg(1).CenterX) ^ 2 + (oRadSeg(0).CenterY - oRadSeg(1).CenterY) ^ 2)
                        ' Circles apart by no more than 0.03125 are treated as touching, at
                        ' the angle GetAngle returns from the first centre to the second. A
                        ' wider gap leaves oPoint unchanged.
                        If Dist > oRadSeg(0).Radius + oRadSeg(1).Radius Then
                            If Dist <= oRadSeg(0).Radius + oRadSeg(1).Radius + 0.03125F Then
                                Dim Ang As Double = GetAngle(oRadSeg(0).CenterX, oRadSeg(0).CenterY, oRadSeg(1).CenterX, oRadSeg(1).CenterY)
                                oPoint.X = CSng(oRadSeg(0).CenterX + oRadSeg(0).Radius * Cos(Ang))
                                oPoint.Y = CSng(oRadSeg(0).CenterY + oRadSeg(0).Radius * Sin(Ang))
                            End If
                        ElseIf Dist < System.Math.Abs(oRadSeg(0).Radius - oRadSeg(1).Radius) Then
                            'One circle lies inside the other, no intersection.
                        Else
                            ' ChordDist is the distance from the first centre, along the line
                            ' of centres, to the chord through both crossings; HalfChord is
                            ' half that chord. Radii 5 and 5 with centres 8 apart give
                            ' ChordDist 4 and HalfChord 3. Dist is never zero here because
                            ' equal centres were taken above.
                            Dim ChordDist As Double = (oRadSeg(0).Radius ^ 2 - oRadSeg(1).Radius ^ 2 + Dist ^ 2) / (2 * Dist)
                            Dim Int As New Point
                            Int.X = CSng(oRadSeg(0).CenterX + ChordDist * (oRadSeg(1).CenterX - oRadSeg(0).CenterX) / Dist)
                            Int.Y = CSng(oRadSeg(0).CenterY + ChordDist * (oRadSeg(1).CenterY - oRadSeg(0).CenterY) / Dist)

                            Dim HalfChord As Double = Sqrt(oRadSeg(0).Radius ^ 2 - ChordDist ^ 2)
                            Dim IntP1 As New Point
                            Dim IntP2 As New Point
                            ' The two crossings lie HalfChord either side of Int,
                            ' perpendicular to the line of centres.
                            IntP1.X = CSng(Int.X + HalfChord * (oRadSeg(1).CenterY - oRadSeg(0).CenterY) / Dist)
                            IntP1.Y = CSng(Int.Y - HalfChord * (oRadSeg(1).CenterX - oRadSeg(0).CenterX) / Dist)
                            IntP2.X = CSng(Int.X - HalfChord * (oRadSeg(1).CenterY - oRadSeg(0).CenterY) / Dist)
                            IntP2.Y = CSng(Int.Y + HalfChord * (oRadSeg(1).CenterX - oRadSeg(0).CenterX) / Dist)

                            ' This is the start point of the first offset arc, and the
                            ' crossing nearer to it is chosen.
                            Dim oCenterPoint As New Point
                            oCenterPoint.X = CSng(oRadSeg(0).CenterX + oRadSeg(0).Radius * Cos(oRadSeg(0).StartAngle))
                            oCenterPoint.Y = CSng(oRadSeg(0).CenterY + oRadSeg(0).Radius * Sin(oRadSeg(0).StartAngle))

                            Dim Dist1 As Double = Sqrt((IntP1.X - oCenterPoint.X) ^ 2 + (IntP1.Y - oCenterPoint.Y) ^ 2)
                            Dim Dist2 As Double = Sqrt((IntP2.X - oCenterPoint.X) ^ 2 + (IntP2.Y - oCenterPoint.Y) ^ 2)
                            If Dist1 < Dist2 Then
                                oPoint.X = IntP1.X
                                oPoint.Y = IntP1.Y
                            Else
                                oPoint.X = IntP2.X
                                oPoint.Y = IntP2.Y
                            End If

                        End If
                    End If
                    If oPoint.X > 0 And oPoint.Y > 0 Then Exit For
                Next
            End If
        End If

        ' If nothing matched (a wide gap, one circle inside the other, or no positive point),
        ' this is the point as created or as last set.
        Return oPoint
    End Function

    ''' <summary>
    ''' This function trims two segments to each other, as the Complex Component Trim II Segments function does.
    ''' </summary>
    ''' <param name="ISeg1">This is the first segment to trim.</param>
    ''' <param name="ISeg2">This is the second segment to trim.</param>
    ''' <param name="InDirectionOfLine">Passed on when a line is trimmed to a radius segment.</param>
    ''' <remarks>See the Trim II function for specific details on how the segments are trimmed.</remarks>
    Private Overloads Function Fillet(ByRef ISeg1 As ISegment, ByRef ISeg2 As ISegment, Optional ByVal InDirectionOfLine As Boolean = False) As Boolean
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'This handles trimming ISegment1 and ISegment2 to each other.  If the two
        'segments do not intersict then they will be extended to intersect.
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        If Not ISeg1 Is Nothing And Not ISeg2 Is Nothing Then
            If ISeg1.SegmentType = SegmentTypes.elsLineSegment And ISeg2.SegmentType = SegmentTypes.elsLineSegment Then
                Dim LineSeg1 As LineSegment = CType(ISeg1, LineSegment)
                Dim LineSeg2 As LineSegment = CType(ISeg2, LineSegment)
                Dim XC, YC As Double
                ' Two lines move to the crossing of their infinite extensions: the first
                ' line's end and the second line's start. Parallel lines, or two vertical
                ' lines, are left as they are.
                Dim bX As Boolean = GetConnectionPoint(LineSeg1, LineSeg2, XC, YC)

                If bX Then
                    LineSeg1.EndX = CSng(XC)
                    LineSeg1.EndY = CSng(YC)
                    LineSeg2.StartX = CSng(XC)
                    LineSeg2.StartY = CSng(YC)
                End If

            ElseIf (ISeg1.SegmentType = SegmentTypes.elsLineSegment And ISeg2.SegmentType = SegmentTypes.elsRadiusSegment) Or (ISeg1.SegmentType = SegmentTypes.elsRadiusSegment And ISeg2.SegmentType = SegmentTypes.elsLineSegment) Then
                Dim LineSeg As LineSegment
                Dim RadSeg As RadiusSegment
                If ISeg1.SegmentType = SegmentTypes.elsLineSegment Then
                    ' LineSeg is the same line object as ISeg1, so GetLineRadiusConnection
                    ' moves ISeg1's end in place.
                    LineSeg = CType(ISeg1, LineSegment)
                    RadSeg = CType(ISeg2, RadiusSegment)
                    Call Me.GetLineRadiusConnection(LineSeg, RadSeg, InDirectionOfLine)
                Else
                    ' An arc followed by a line is solved by reversing both, so the line start
                    ' that meets the arc becomes a line end that GetLineRadiusConnection can
                    ' move. The arc is reversed by starting at its old end and negating the
                    ' sweep: start 0, sweep π/2 becomes start π/2, sweep −π/2, which is the
                    ' same arc traversed backwards.
                    LineSeg = New LineSegment(CType(ISeg2, LineSegment).EndX, CType(ISeg2, LineSegment).EndY, CType(ISeg2, LineSegment).StartX, CType(ISeg2, LineSegment).StartY)
                    RadSeg = New RadiusSegment(CType(ISeg1, RadiusSegment).Radius, CType(ISeg1, RadiusSegment).CenterX, CType(ISeg1, RadiusSegment).CenterY, CType(ISeg1, RadiusSegment).StartAngle + CType(ISeg1, RadiusSegment).EndAngle, -CType(ISeg1, RadiusSegment).EndAngle)
                    Me.GetLineRadiusConnection(LineSeg, RadSeg, InDirectionOfLine)
                    ' The ends are swapped back so ISeg2 keeps its direction with only its
                    ' start moved. Fillet never changes an arc; only a line end moves.
                    CType(ISeg2, LineSegment).StartX = LineSeg.EndX
                    CType(ISeg2, LineSegment).StartY = LineSeg.EndY
                    CType(ISeg2, LineSegment).EndX = LineSeg.StartX
                    CType(ISeg2, LineSegment).EndY = LineSeg.StartY
                    ISeg2 = CType(ISeg2, LineSegment)
                End If
            End If

        End If

    End Function

    ''' <summary>
    ''' This function takes the line segment and offset from the original line the given distance.  If the distance is 
    ''' less than zero then the offset will be on the right side of the line.
    ''' </summary>
    ''' <param name="oLine">The orignal line.</param>
    ''' <param name="oDist">The distance to ofset from the original line.</param>
    ''' <returns>A line segment that has been offset from the original line.</returns>
    Private Function OffsetLine(ByVal oLine As LineSegment, ByVal oDist As Single) As LineSegment
        Dim NewLine As New LineSegment
        Dim Origin As Double = GetAngle(oLine)

        ' Both ends move by the same vector (d·sin θ, −d·cos θ), perpendicular to the
        ' direction θ from GetAngle, so length and angle are kept. A line at θ = 0 with oDist
        ' = 2 has both Y values reduced by 2.
        NewLine.StartX = CSng(oLine.StartX + (oDist * Sin(Origin)))
        NewLine.StartY = CSng(oLine.StartY - (oDist * Cos(Origin)))
        NewLine.EndX = CSng(oLine.EndX + (oDist * Sin(Origin)))
        NewLine.EndY = CSng(oLine.EndY - (oDist * Cos(Origin)))

        Return NewLine
    End Function

    ''' <summary>
    ''' This function returns a radius segment that has been offset from the original radius segment the given distance.
    ''' The Dist can be positive or negative.  If it is positive the segment is offset toward the Center of the radius 
    ''' segment, if it is negative it is offset away from the center.
    ''' </summary>
    ''' <param name="oRadius">The radius segment to offset.</param>
    ''' <param name="Dist">The distance to offset the segment.</param>
    ''' <returns>A  radius scement that has been offset the given distance from the original.</returns>
    Private Function OffsetRadius(ByVal oRadius As RadiusSegment, ByVal Dist As Single) As RadiusSegment
        Dim oRadiusSeg As New RadiusSegment
        oRadiusSeg.CenterX = oRadius.CenterX
        oRadiusSeg.CenterY = oRadius.CenterY
        oRadiusSeg.EndAngle = oRadius.EndAngle
        ' Only the radius changes; centre and angles are copied. The result is not limited:
        ' Dist 12 on radius 10 gives −2.
        oRadiusSeg.Radius = oRadius.Radius - Dist

        oRadiusSeg.StartAngle = oRadius.StartAngle

        Return oRadiusSeg
    End Function


    ''' <summary>
    ''' This function extends the lines from each end of the segements and if they intersect then they connect.
    ''' </summary>
    ''' <param name="Line1">The First Line Segment.</param>
    ''' <param name="Line2">The Second  Line Segment.</param>
    ''' <param name="XCoord">X coordinate of the intersect point.</param>
    ''' <param name="YCoord">Y coordinate of the intersect point.</param>
    ''' <returns>True if the segements intersect, false if not.</returns>
    Private Function GetConnectionPoint(ByVal Line1 As LineSegment, ByVal Line2 As LineSegment, ByRef XCoord As Double, ByRef YCoord As Double) As Boolean


        Dim Slope1, Slope2 As Double
        Dim Int1, Int2 As Double
        Dim Connection As Boolean = False
        Dim OutOfBounds As Boolean = False

        'This is to check if all of the x cords are the same
        If Line1.StartX = Line1.EndX Or Line2.StartX = Line2.EndX Then
            ' Two vertical lines never connect, and False is returned.
            If Not (Line1.StartX = Line1.EndX And Line2.StartX = Line2.EndX) Then

                'one of the lines has a constant x
                Dim cLine, vLine As LineSegment
                If Line1.StartX = Line1.EndX Then
                    vLine = Line1
                    cLine = Line2
                Else
                    cLine = Line1
                    vLine = Line2
                End If
                Dim Ang As Double = Me.GetAngle(cLine)
                Connection = True
                XCoord = vLine.StartX
                ' The crossing is at the vertical line's x, on the other line: y = y0 + (x −
                ' x0)·tan θ. The other line is not vertical, so tan θ is finite.
                YCoord = cLine.StartY + (XCoord - cLine.StartX) * Math.Tan(Ang)
            End If


        Else 'none of the lines are constant x

            Slope1 = (Line1.EndY - Line1.StartY) / (Line1.EndX - Line1.StartX)
            Slope2 = (Line2.EndY - Line2.StartY) / (Line2.EndX - Line2.StartX)

            ' Only exactly equal slopes count as parallel. Nearly parallel lines pass this
            ' test and can meet very far away.
            If Slope1 = Slope2 Then
                Return Connection
            End If


            ' Int1 and Int2 are the y-intercepts, b = y0 − m·x0.
            Int1 = (Line1.EndY - Line1.StartY) / (Line1.EndX - Line1.StartX) * (0 - Line1.StartX) + Line1.StartY
            Int2 = (Line2.EndY - Line2.StartY) / (Line2.EndX - Line2.StartX) * (0 - Line2.StartX) + Line2.StartY

            If Line1.EndX = Line1.StartX Then
                XCoord = Line1.StartX
            ElseIf Line2.EndX = Line2.StartX Then
                XCoord = Line2.StartX
            Else
                ' x = (b2 − b1)/(m1 − m2). For example, y = x and y = −x + 4 meet at x = 2, y
                ' = 2. The crossing need not lie on either segment.
                XCoord = (Int2 - Int1) / (Slope1 - Slope2)
            End If

            If Line1.EndX = Line1.StartX Then
                YCoord = Slope2 * XCoord + Int2
            Else
                YCoord = Slope1 * XCoord + Int1
            End If
            Connection = True

        End If

        If Connection Then
            Return True
        Else
            Return OutOfBounds
        End If

    End Function

    ''' <summary>
    ''' This function trims the end of the line (or extends it) to the radius segment.  A line that crosses the circle
    ''' of the radius segment does so at two points (or touches it at one, or misses it); the end of the line is moved
    ''' to one of these points.
    ''' </summary>
    ''' <param name="LineSeg">The line that is being trimmed to the radius segment. This line needs to have a start X and start Y 
    '''set and an end X and end y.  The end x, y will be the point that is will touch the radius</param>
    ''' <param name="RadiusSeg">This is a radius segment that needs to have a center x, center y, radius, start angle and end angle.</param>
    ''' <param name="InDirectionOfLine">If true the crossing point nearest the end of the line is used, otherwise
    ''' the crossing point nearest the end of the arc.</param>
    ''' <returns>Nothing, the result is returned in LineSeg.</returns>
    Private Function GetLineRadiusConnection(ByRef LineSeg As LineSegment, ByRef RadiusSeg As RadiusSegment, Optional ByVal InDirectionOfLine As Boolean = False) As LineSegment
        Dim dx As Double
        Dim dy As Double
        Dim dr As Double
        Dim Det As Double
        Dim R As Single
        Dim Sign As Single
        Dim Intersect As Double
        Dim IntersectPoint1 As New Point
        Dim IntersectPoint2 As New Point
        Dim oLine As LineSegment

        Dim x1 As Single = LineSeg.StartX - RadiusSeg.CenterX
        Dim x2 As Single = LineSeg.EndX - RadiusSeg.CenterX
        Dim y1 As Single = LineSeg.StartY - RadiusSeg.CenterY
        Dim y2 As Single = LineSeg.EndY - RadiusSeg.CenterY

        dx = x2 - x1
        dy = y2 - y1

        dr = Sqrt(dx ^ 2 + dy ^ 2)

        Det = x1 * y2 - x2 * y1

        R = RadiusSeg.Radius

        ' Sign treats dy = 0 as positive, so a horizontal line still gives two distinct x
        ' values.
        If dy < 0 Then Sign = -1 Else Sign = 1

        ' Intersect is the discriminant R²·dr² − Det²: below zero the infinite line misses the
        ' circle, at zero it touches, and above zero it crosses twice. It scales with dr², so
        ' the −0.75 snap below lets short lines miss by more. For dr = 10 a line counts as
        ' tangent while R² − p² > −0.0075, where p is its distance from the centre.
        Intersect = R ^ 2 * dr ^ 2 - Det ^ 2

        'Leave this here because that segment was not able to connect and might
        'connect, this is the only time this happens and just to make sure.
        If Intersect < 0 And Intersect > -0.75 Then Intersect = 0


        ' For a near-vertical line (dx within 0.001) the discriminant is overridden by
        ' comparing its x with the circle's leftmost and rightmost x. Within 0.001 of either
        ' counts as tangent; strictly between counts as a crossing.
        If Abs(dx) <= 0.001 Then
            If Abs(LineSeg.StartX - (RadiusSeg.CenterX + RadiusSeg.Radius)) < 0.001 Or Abs(LineSeg.StartX - (RadiusSeg.CenterX - RadiusSeg.Radius)) < 0.001 Then
                Intersect = 0
            ElseIf LineSeg.StartX < RadiusSeg.CenterX + RadiusSeg.Radius And LineSeg.StartX > RadiusSeg.CenterX - RadiusSeg.Radius Then
                Intersect = 1
            End If
        End If
        If Intersect < 0 Then
            'No intersection, the line is left unchanged.
        ElseIf Intersect = 0 Then
            ' In the tangent case the square-root term is zero, so this is the foot of the
            ' perpendicular from the centre. Points stay relative to the centre until it is
            ' added back.
            IntersectPoint1.X = CSng((Det * dy + Sign * dx * Sqrt(Intersect)) / (dr ^ 2))
            IntersectPoint1.Y = CSng((-Det * dx + Abs(dy) * Sqrt(Intersect)) / (dr ^ 2))

            LineSeg.EndX = IntersectPoint1.X + RadiusSeg.CenterX
            LineSeg.EndY = IntersectPoint1.Y + RadiusSeg.CenterY

        Else
            IntersectPoint1.X = CSng((Det * dy + Sign * dx * Sqrt(R ^ 2 * dr ^ 2 - Det ^ 2)) / (dr ^ 2))
            IntersectPoint2.X = CSng((Det * dy - Sign * dx * Sqrt(R ^ 2 * dr ^ 2 - Det ^ 2)) / (dr ^ 2))
            IntersectPoint1.Y = CSng((-Det * dx + Abs(dy) * Sqrt(R ^ 2 * dr ^ 2 - Det ^ 2)) / (dr ^ 2))
            IntersectPoint2.Y = CSng((-Det * dx - Abs(dy) * Sqrt(R ^ 2 * dr ^ 2 - Det ^ 2)) / (dr ^ 2))
            Dim LineAngle As Double = GetAngle(LineSeg)
            Dim Dist1 As Double
            Dim Dist2 As Double
            ' Without InDirectionOfLine the crossing nearest the arc's end point (StartAngle +
            ' EndAngle) wins. Both sides of this comparison are centre-relative.
            If Not InDirectionOfLine Then
                Dim Dx1 As Double = RadiusSeg.Radius * Cos(RadiusSeg.StartAngle + RadiusSeg.EndAngle)
                Dim DY1 As Double = RadiusSeg.Radius * Sin(RadiusSeg.StartAngle + RadiusSeg.EndAngle)
                Dist1 = Sqrt((Dx1 - IntersectPoint1.X) ^ 2 + (DY1 - IntersectPoint1.Y) ^ 2)
                Dist2 = Sqrt((Dx1 - IntersectPoint2.X) ^ 2 + (DY1 - IntersectPoint2.Y) ^ 2)
            Else
                ' With InDirectionOfLine the crossing nearest the line's current end wins,
                ' measured in absolute coordinates.
                Dist1 = Sqrt((RadiusSeg.CenterX + IntersectPoint1.X - LineSeg.EndX) ^ 2 + (RadiusSeg.CenterY + IntersectPoint1.Y - LineSeg.EndY) ^ 2)
                Dist2 = Sqrt((RadiusSeg.CenterX + IntersectPoint2.X - LineSeg.EndX) ^ 2 + (RadiusSeg.CenterY + IntersectPoint2.Y - LineSeg.EndY) ^ 2)
            End If

            ' On a tie the first crossing is kept. The crossing may lie outside the arc's
            ' angle range, because only the full circle is used.
            If Dist1 > Dist2 Then
                'Second Intersect Point is closer.
                LineSeg.EndX = IntersectPoint2.X + RadiusSeg.CenterX
                LineSeg.EndY = IntersectPoint2.Y + RadiusSeg.CenterY
            Else
                'First Intersect Point is closer.
                LineSeg.EndX = IntersectPoint1.X + RadiusSeg.CenterX
                LineSeg.EndY = IntersectPoint1.Y + RadiusSeg.CenterY
            End If

        End If

    End Function


    ''' <summary>
    ''' This function determines if the given IntesectPoint is ontheline.
    ''' </summary>
    ''' <param name="LineSeg">The Line Segment to the check against.</param>
    ''' <param name="oPoint">An intersect Point to see if it is on the line.</param>
    ''' <returns>A boolean value true if the point is on the line.  The point
    ''' must be on the segment and not on just the endlesssegment.</returns>
    Private Function IsPointOnLine(ByVal LineSeg As LineSegment, ByVal oPoint As Point) As Boolean
        Dim Intercept, Slope, Dist, AngLS, AngLP As Double
        Dim bIsPoint As Boolean = False
        Dim DeltaBound As Double = 0.0001

        ' A near-vertical line (run below 0.0001) uses the horizontal gap instead of a slope.
        If System.Math.Abs(LineSeg.EndX - LineSeg.StartX) < DeltaBound Then
            Dist = System.Math.Abs(LineSeg.EndX - oPoint.X)
        Else
            Slope = (LineSeg.EndY - LineSeg.StartY) / (LineSeg.EndX - LineSeg.StartX)
            Intercept = (LineSeg.EndX * LineSeg.StartY - LineSeg.StartX * LineSeg.EndY) / (LineSeg.EndX - LineSeg.StartX)
            ' This is the perpendicular distance from the point to the infinite line y = m·x +
            ' b.
            Dist = System.Math.Abs(oPoint.Y - Slope * oPoint.X - Intercept) / System.Math.Sqrt(Slope ^ 2 + 1)

        End If

        If Dist < DeltaBound Then
            AngLS = GetAngle(LineSeg)
            AngLP = GetAngle(LineSeg.StartX, LineSeg.StartY, oPoint.X, oPoint.Y)
            ' The angle test keeps only points ahead of the start in the line's direction. A
            ' point that fails it is accepted below only if it is within 0.0001 of the start.
            If System.Math.Abs(AngLS - AngLP) < DeltaBound Or System.Math.Abs(System.Math.Abs(AngLS - AngLP) - 2 * System.Math.PI) < DeltaBound Then
                'Check between the start and end
                Dim LenLS As Double = System.Math.Sqrt((LineSeg.StartX - System.Math.Round(System.Math.Round(LineSeg.EndX, 6), 5)) ^ 2 + (LineSeg.StartY - System.Math.Round(System.Math.Round(LineSeg.EndY, 6), 5)) ^ 2)
                Dim LenLP As Double = System.Math.Sqrt((LineSeg.StartX - oPoint.X) ^ 2 + (LineSeg.StartY - oPoint.Y) ^ 2)
                If LenLP > -DeltaBound Then
                    ' The point counts if its distance from the start is at most the segment
                    ' length plus 0.0001.
                    If System.Math.Round(System.Math.Round(LenLP, 6), 5) <= System.Math.Round(System.Math.Round(LenLS, 6), 5) + DeltaBound Then bIsPoint = True
                End If
            Else
                'start point in question
                Dim LenLP As Double = System.Math.Sqrt((LineSeg.StartX - oPoint.X) ^ 2 + (LineSeg.StartY - oPoint.Y) ^ 2)
                If LenLP <= DeltaBound Then
                    bIsPoint = True
                End If
            End If
        End If

        Return bIsPoint
    End Function

    ''' <summary>
    ''' This Function determines if the given intersect point is on the arc.
    ''' </summary>
    ''' <param name="RadSeg">The radius segment to see if the point is on the arc.</param>
    ''' <param name="oPoint">The point in question.</param>
    ''' <returns>A boolean value of true if the point is within the arc of the radius segment.</returns>
    Private Function IsPointOnArc(ByVal RadSeg As RadiusSegment, ByVal oPoint As Point) As Boolean

        Dim DeltaBound As Double = 0.0001
        Dim IsPoint As Boolean = False

        Dim LenRP As Double = System.Math.Sqrt((RadSeg.CenterX - oPoint.X) ^ 2 + (RadSeg.CenterY - oPoint.Y) ^ 2)

        ' The point must be within 0.0001 of the radius after the same 5-decimal rounding.
        If System.Math.Abs(System.Math.Round(System.Math.Round(LenRP, 6), 5) - System.Math.Round(System.Math.Round(RadSeg.Radius, 6), 5)) <= DeltaBound Then
            'Check the Angle.
            Dim AngRP As Double = GetAngle(RadSeg.CenterX, RadSeg.CenterY, oPoint.X, oPoint.Y)
            Dim SAng As Double = RadSeg.StartAngle
            Dim EAng As Double = RadSeg.EndAngle

            ' A negative sweep is turned into the same range with a positive sweep: start 1.0,
            ' sweep −0.5 becomes start 0.5, sweep 0.5.
            If EAng < 0 Then
                SAng = SAng + EAng
                EAng = System.Math.Abs(EAng)
            End If
            If SAng < 0 Then SAng = SAng + 2 * System.Math.PI

            If System.Math.Round(System.Math.Round(AngRP, 6), 5) >= System.Math.Round(System.Math.Round(SAng, 6), 5) - DeltaBound Then
                If System.Math.Round(System.Math.Round(AngRP, 6), 5) <= System.Math.Round(System.Math.Round(SAng + EAng, 6), 5) + DeltaBound Then
                    IsPoint = True
                End If
            Else
                ' An angle below the start is retried one turn later, so an arc running past a
                ' full turn (e.g. 5.5 to 7.0) still matches a point at a small angle.
                AngRP = AngRP + 2 * System.Math.PI
                If System.Math.Round(System.Math.Round(AngRP, 6), 5) >= System.Math.Round(System.Math.Round(SAng, 6), 5) - DeltaBound Then
                    If System.Math.Round(System.Math.Round(AngRP, 6), 5) <= System.Math.Round(System.Math.Round(SAng + EAng, 6), 5) + DeltaBound Then
                        IsPoint = True
                    End If
                End If
            End If
        End If

        Return IsPoint
    End Function


    ''' <summary>
    ''' oSegs is treated as a closed loop: each segment is paired with the next, and the last
    ''' with the first. Only line–arc pairs change, and only the arc is trimmed; line–line and
    ''' arc–arc pairs pass through. A single segment pairs with itself and is left alone.
    ''' </summary>
    Private Sub TrimSegments(ByRef oSegs() As CompSegment)
        Dim oSeg2 As CompSegment
        Dim oPoints(1) As Point
        Dim oLineSeg As LineSegment
        Dim oRadSeg As RadiusSegment
        Dim i As Integer
        Dim Ang0, Ang1 As Double
        Dim Start As Boolean
        Dim oPoint As Point

        For i = 0 To UBound(oSegs) Step 1

            If i = UBound(oSegs) Then
                oSeg2 = oSegs(0)
            Else
                oSeg2 = oSegs(i + 1)
            End If


            If (oSegs(i).Seg.SegmentType = SegmentTypes.elsLineSegment And oSeg2.Seg.SegmentType = SegmentTypes.elsRadiusSegment) Or (oSegs(i).Seg.SegmentType = SegmentTypes.elsRadiusSegment And oSeg2.Seg.SegmentType = SegmentTypes.elsLineSegment) Then

                If oSegs(i).Seg.SegmentType = SegmentTypes.elsLineSegment Then
                    'line segement is the first segment.
                    Start = True
                    oLineSeg = oSegs(i).LineSeg
                    oRadSeg = oSeg2.RadSeg
                Else
                    Start = False
                    oLineSeg = oSeg2.LineSeg
                    oRadSeg = oSegs(i).RadSeg
                End If


                Ang0 = GetAngle(oLineSeg)
                ReDim oPoints(1)
                GetLineRadiusConnectionPoints(oLineSeg, oRadSeg, oPoints(0), oPoints(1))

                Dim Pt(1) As Boolean
                Dim Pt2(1) As Boolean
                oPoint = Nothing
                If Not oPoints(0) Is Nothing And Not oPoints(1) Is Nothing Then
                    ' The crossings are rounded to 5 decimals and kept rounded, so the arc is
                    ' trimmed to the rounded point.
                    oPoints(0).X = CSng(System.Math.Round(System.Math.Round(oPoints(0).X, 6), 5))
                    oPoints(0).Y = CSng(System.Math.Round(System.Math.Round(oPoints(0).Y, 6), 5))
                    oPoints(1).X = CSng(System.Math.Round(System.Math.Round(oPoints(1).X, 6), 5))
                    oPoints(1).Y = CSng(System.Math.Round(System.Math.Round(oPoints(1).Y, 6), 5))


                    Pt(0) = IsPointOnLine(oLineSeg, oPoints(0))
                    Pt(1) = IsPointOnLine(oLineSeg, oPoints(1))
                    Pt2(0) = IsPointOnArc(oRadSeg, oPoints(0))
                    Pt2(1) = IsPointOnArc(oRadSeg, oPoints(1))

                    ' When both crossings lie on the line, the one that is also on the arc is
                    ' taken. If both or neither are on the arc, no point is chosen and the
                    ' pair is left unchanged.
                    If Pt(0) And Pt(1) Then
                        If Pt2(0) And Not Pt2(1) Then
                            'use pt zero
                            oPoint = oPoints(0)
                        ElseIf Not Pt2(0) And Pt2(1) Then
                            'use pt 1
                            oPoint = oPoints(1)
                        End If
                    ElseIf Pt(0) And Pt2(0) Then
                        oPoint = oPoints(0)
                    ElseIf Pt(1) And Pt2(1) Then
                        oPoint = oPoints(1)
                    End If
                ElseIf Not oPoints(0) Is Nothing Then
                    oPoint = oPoints(0)
                Else
                    oPoint = oPoints(1)
                End If


                If Not oPoint Is Nothing Then
                    ' Start is True when the line comes before the arc, and it tells
                    ' TrimRadiusSegment which end of the arc to keep.
                    Call Me.TrimRadiusSegment(oRadSeg, oPoint, Start)
                    Ang1 = GetAngle(oLineSeg)


                    If oSegs(i).Seg.SegmentType = SegmentTypes.elsLineSegment Then
                        ' The line is written back only if its direction differs from Ang0 by
                        ' less than one degree (π/180 rad).
                        If Abs(Ang1 - Ang0) < (System.Math.PI / 180) Then
                            oSegs(i).LineSeg = oLineSeg
                            oSegs(i).Seg = oLineSeg
                        End If
                    Else
                        oSegs(i).RadSeg = oRadSeg
                        oSegs(i).Seg = oRadSeg
                    End If

                    If oSeg2.Seg.SegmentType = SegmentTypes.elsLineSegment Then
                        If Abs(Ang1 - Ang0) < (System.Math.PI / 180) Then
                            oSeg2.LineSeg = oLineSeg
                            oSeg2.Seg = oLineSeg
                        End If
                    Else
                        oSeg2.RadSeg = oRadSeg
                        oSeg2.Seg = oRadSeg
                    End If
                End If
            End If


            oSegs(i) = oSegs(i)
            ' Writing oSeg2 back makes its changes reach the array whether CompSegment is a
            ' class or a structure. On the last pass this is oSegs(0), so the first segment
            ' can be trimmed again against the last.
            If i = UBound(oSegs) Then
                oSegs(0) = oSeg2
            Else
                oSegs(i + 1) = oSeg2
            End If


        Next i

    End Sub

    ''' <summary>
    ''' This Function replaces one end of the line with the given point.
    ''' </summary>
    ''' <param name="oLine">The line to trim on one side.</param>
    ''' <param name="oPoint">This is the point that the line will start or end at.</param>
    ''' <param name="StartPoint">If true oPoint becomes the new start point of the line, otherwise the new end point.</param>
    Private Sub TrimLineSegment(ByRef oLine As LineSegment, ByVal oPoint As Point, ByVal StartPoint As Boolean)
        Dim NewLine As LineSegment

        If StartPoint Then
            'oPoint is the new Start Point.
            NewLine = New LineSegment(oPoint.X, oPoint.Y, oLine.EndX, oLine.EndY)
        Else
            'opoint is the new end point for the line.
            NewLine = New LineSegment(oLine.StartX, oLine.StartY, oPoint.X, oPoint.Y)

        End If
        ' oLine is replaced by a new segment; other references to the old line keep the old
        ' ends.
        oLine = NewLine

    End Sub

    ''' <summary>
    ''' This function trims the arc given the trim point and which end of the arc is kept.
    ''' </summary>
    ''' <param name="oRad">The radiusSegment to trim.</param>
    ''' <param name="oPoint">The Point that will be the new start or end point of the arc.</param>
    ''' <param name="StartPoint">If true the start of the arc is kept and oPoint is the new end of the arc,
    ''' if not the end of the arc is kept and oPoint is the new start of the arc.</param>
    ''' <remarks>This functions calulated the angle of the point and uses that as the end or start angle of the 
    ''' radius.  The radius is not changed.</remarks>
    Private Sub TrimRadiusSegment(ByRef oRad As RadiusSegment, ByVal oPoint As Point, ByVal StartPoint As Boolean)
        Dim StartAngle As Double
        Dim IncludeAngle As Double
        Dim EndAngle As Double
        Dim PointAngle As Double
        Dim NewArc As RadiusSegment

        StartAngle = oRad.StartAngle
        ' A negative start gets one turn added, so −π/2 becomes 3π/2. Only one turn is added,
        ' so a start below −2π stays negative.
        If StartAngle < 0 Then
            StartAngle = StartAngle + (2 * System.Math.PI)
        End If
        IncludeAngle = oRad.EndAngle
        EndAngle = StartAngle + IncludeAngle

        PointAngle = GetAngle(oRad.CenterX, oRad.CenterY, oPoint.X, oPoint.Y)
        ' When the end is kept, a point more than 0.0001 past the end of a positive sweep is
        ' moved back one turn, and the sweep is measured from it to the end. Start 0, sweep
        ' π/2 trimmed at π/4 gives start π/4, sweep π/4. A point at 6.0 becomes −0.283, giving
        ' a sweep of about 1.854.
        If Not StartPoint Then
            If IncludeAngle > 0 And (EndAngle - PointAngle <= -0.0001) Then
                PointAngle = PointAngle - (2 * System.Math.PI)
            End If
            IncludeAngle = EndAngle - PointAngle
            NewArc = New RadiusSegment(oRad.Radius, oRad.CenterX, oRad.CenterY, CSng(PointAngle), CSng(IncludeAngle))

        Else
            ' When the start is kept, a point more than 0.0001 before the start of a positive
            ' sweep is moved on one turn. Start 3π/2 with a point at 0.5 uses 0.5 + 2π, so the
            ' sweep is π/2 + 0.5. Negative sweeps get no turn adjustment in either branch.
            If IncludeAngle > 0 And (PointAngle - StartAngle <= -0.0001) Then
                PointAngle = PointAngle + (2 * System.Math.PI)
            End If
            IncludeAngle = PointAngle - StartAngle
            ' The kept start is written in its normalised form, and both angles are narrowed
            ' to Single.
            NewArc = New RadiusSegment(oRad.Radius, oRad.CenterX, oRad.CenterY, CSng(StartAngle), CSng(IncludeAngle))

        End If
        oRad = NewArc


    End Sub


    ''' <summary>
    ''' Returns the crossings of the infinite line with the full circle in absolute coordinates,
    ''' using the same discriminant and −0.75 snap as GetLineRadiusConnection. Neither point is
    ''' tested against the segment or the arc.
    ''' </summary>
    Private Sub GetLineRadiusConnectionPoints(ByVal lineseg As LineSegment, ByVal RadiusSeg As RadiusSegment, ByRef Point1 As Point, ByRef Point2 As Point)
        Dim dx As Double
        Dim dy As Double
        Dim dr As Double
        Dim Det As Double
        Dim R As Single
        Dim Sign As Single
        Dim Intersect As Double

        Dim x1 As Single = lineseg.StartX - RadiusSeg.CenterX
        Dim x2 As Single = lineseg.EndX - RadiusSeg.CenterX
        Dim y1 As Single = lineseg.StartY - RadiusSeg.CenterY
        Dim y2 As Single = lineseg.EndY - RadiusSeg.CenterY

        dx = x2 - x1
        dy = y2 - y1

        dr = Sqrt(dx ^ 2 + dy ^ 2)

        Det = x1 * y2 - x2 * y1

        R = RadiusSeg.Radius

        If dy < 0 Then Sign = -1 Else Sign = 1

        Intersect = R ^ 2 * dr ^ 2 - Det ^ 2

        'Leave this here because that segment was not able to connect and might
        'connect, this is the only time this happens and just to make sure.
        If Intersect < 0 And Intersect > -0.75 Then Intersect = 0

        ' On a miss neither point is assigned, and on a tangent only Point1 is, so callers
        ' must pass both in as Nothing to tell the cases apart.
        If Intersect < 0 Then
            'No intersection, the points are left unchanged.
        ElseIf Intersect = 0 Then
            Point1 = New Point
            Point1.X = CSng((Det * dy + Sign * dx * Sqrt(Intersect)) / (dr ^ 2))
            Point1.Y = CSng((-Det * dx + Abs(dy) * Sqrt(Intersect)) / (dr ^ 2))
            Point1.X += RadiusSeg.CenterX
            Point1.Y += RadiusSeg.CenterY
        Else
            Point1 = New Point
            Point2 = New Point
            Point1.X = CSng((Det * dy + Sign * dx * Sqrt(R ^ 2 * dr ^ 2 - Det ^ 2)) / (dr ^ 2))
            Point2.X = CSng((Det * dy - Sign * dx * Sqrt(R ^ 2 * dr ^ 2 - Det ^ 2)) / (dr ^ 2))
            Point1.Y = CSng((-Det * dx + Abs(dy) * Sqrt(R ^ 2 * dr ^ 2 - Det ^ 2)) / (dr ^ 2))
            Point2.Y = CSng((-Det * dx - Abs(dy) * Sqrt(R ^ 2 * dr ^ 2 - Det ^ 2)) / (dr ^ 2))

            Point1.X += RadiusSeg.CenterX
            Point1.Y += RadiusSeg.CenterY
            Point2.X += RadiusSeg.CenterX
            Point2.Y += RadiusSeg.CenterY
        End If
    End Sub


#End Region

End Class
