Option Strict Off
Option Explicit On

Imports System.Math

Partial Public Class GP2
    Inherits clsGrillePattern

#Region " Visual Basic Code "


    ''' <summary>
    ''' Returns the point where segment 1, offset by CompOffset1, meets segment 2, offset by
    ''' CompOffset2. Fillet finds it for pairs with a line; two arcs are solved here.
    ''' </summary>
    Private Function GetConnectionLoc(ByRef oCompSeg1 As CompSegment, ByRef oCompSeg2 As CompSegment, _
        ByVal CompOffset1 As Single, ByVal CompOffset2 As Single) As Point
        'This will get the connection lcoation of two segments offset by a certain dist
        Dim oLine() As LineSegment
        Dim oPoint As Point
        Dim oRadiusSeg() As RadiusSegment
        Dim ISeg() As ISegment
        ReDim oLine(1)
        oPoint = New Point
        ReDim oRadiusSeg(1)
        ReDim ISeg(1)

        ' ByRef: the caller's segments get LineSeg or RadSeg filled from Seg. Every later step
        ' reads those typed fields, so Seg must hold the current geometry.
        If oCompSeg1.Seg.SegmentType = SegmentTypes.Linear Then
            oCompSeg1.LineSeg = oCompSeg1.Seg
        ElseIf oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Then
            oCompSeg1.RadSeg = oCompSeg1.Seg
        End If

        If oCompSeg2.Seg.SegmentType = SegmentTypes.Linear Then
            oCompSeg2.LineSeg = oCompSeg2.Seg
        ElseIf oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
            oCompSeg2.RadSeg = oCompSeg2.Seg
        End If

        If oCompSeg1.Seg.SegmentType = SegmentTypes.Linear Then
            'First Offset Segment By Compensated Offset
            oLine(0) = OffsetLine(oCompSeg1.LineSeg, -CompOffset1)
            ISeg(0) = New LineSegment(oLine(0).StartX, oLine(0).StartY, oLine(0).EndX, oLine(0).EndY)
        Else
            ' A negative sweep runs the other way round, so the sign flips to keep the offset on
            ' the same side. OffsetRadius subtracts the distance: with radius 20 and offset 1, a
            ' positive sweep gives 21 and a negative one gives 19.
            If oCompSeg1.RadSeg.EndAngle > 0 Then
                oRadiusSeg(0) = OffsetRadius(oCompSeg1.RadSeg, -CompOffset1)
            Else
                oRadiusSeg(0) = OffsetRadius(oCompSeg1.RadSeg, CompOffset1)
            End If
            ' ISeg gets its own segment for Fillet to move. oRadiusSeg keeps the untrimmed offset
            ' arcs whose angles the arc/arc branches read.
            ISeg(0) = New RadiusSegment(oRadiusSeg(0).Radius, oRadiusSeg(0).CenterX, oRadiusSeg(0).CenterY, oRadiusSeg(0).StartAngle, oRadiusSeg(0).EndAngle)
        End If

        If oCompSeg2.Seg.SegmentType = SegmentTypes.Linear Then
            'Offset Next Segment
            oLine(1) = OffsetLine(oCompSeg2.LineSeg, -CompOffset2)
            ISeg(1) = New LineSegment(oLine(1).StartX, oLine(1).StartY, oLine(1).EndX, oLine(1).EndY)
        Else

            If oCompSeg2.RadSeg.EndAngle > 0 Then
                oRadiusSeg(1) = OffsetRadius(oCompSeg2.RadSeg, -CompOffset2)
            Else
                oRadiusSeg(1) = OffsetRadius(oCompSeg2.RadSeg, CompOffset2)
            End If
            ISeg(1) = New RadiusSegment(oRadiusSeg(1).Radius, oRadiusSeg(1).CenterX, oRadiusSeg(1).CenterY, oRadiusSeg(1).StartAngle, oRadiusSeg(1).EndAngle)
        End If

        'this line should give us the point on the back of segment 1
        Call Fillet(ISeg(0), ISeg(1), False)

        'If segment 1 is still a line, then our point should come from it
        If ISeg(0).SegmentType = SegmentTypes.Linear Then
            ' Fillet moved the end of the offset first line onto the joint.
            oLine(0) = ISeg(0)
            oPoint.X = oLine(0).EndX
            oPoint.Y = oLine(0).EndY

            'if segment 1 is an arc and segment 2 is and line
            'our point is the start of the second line
        ElseIf ISeg(1).SegmentType = SegmentTypes.Linear Then
            ' Fillet wrote the joint into the start of the second line.
            oLine(1) = ISeg(1)
            oPoint.X = oLine(1).StartX
            oPoint.Y = oLine(1).StartY

            'both segments are arcs: if they share a center
            'then our point is just in the direction of the start angle
        ElseIf oRadiusSeg(0).CenterX = oRadiusSeg(1).CenterX And oRadiusSeg(0).CenterY = oRadiusSeg(1).CenterY Then
            'So centers are the same us we just get a point along this arc
            oPoint.X = oRadiusSeg(0).CenterX + oRadiusSeg(0).Radius * Cos(oRadiusSeg(0).StartAngle)
            oPoint.Y = oRadiusSeg(0).CenterY + oRadiusSeg(0).Radius * Sin(oRadiusSeg(0).StartAngle)
        Else

            Dim lngCounter As Integer
            ' There are three tries: the angles as given, then the first start angle one turn
            ' higher, then the second start angle one turn higher. This lets arcs that meet across
            ' the 0/2π seam still count as end to end. Only the two end-to-end tests depend on
            ' lngCounter.
            For lngCounter = 0 To 2

                'if one of the possibilites is true then arcs are connected end to end
                Dim sAng1 As Double
                Dim sAng2 As Double

                sAng1 = oRadiusSeg(0).StartAngle
                sAng2 = oRadiusSeg(1).StartAngle

                Select Case lngCounter
                    Case 0
                    Case 1
                        sAng1 += 2 * PI
                    Case 2
                        sAng2 += 2 * PI
                End Select

                ' When the finish of arc 1 is within 0.03125 rad of the start of arc 2, the joint
                ' is the finish of arc 1.
                If sAng1 + oRadiusSeg(0).EndAngle + 0.03125# > sAng2 And sAng1 + oRadiusSeg(0).EndAngle - 0.03125# < sAng2 Then
                    oPoint.X = oRadiusSeg(0).CenterX + oRadiusSeg(0).Radius * Cos(oRadiusSeg(0).StartAngle + oRadiusSeg(0).EndAngle)
                    oPoint.Y = oRadiusSeg(0).CenterY + oRadiusSeg(0).Radius * Sin(oRadiusSeg(0).StartAngle + oRadiusSeg(0).EndAngle)
                ElseIf sAng2 + oRadiusSeg(1).EndAngle + 0.03125# > sAng1 And sAng2 + oRadiusSeg(1).EndAngle - 0.03125# < sAng1 Then
                    oPoint.X = oRadiusSeg(0).CenterX + oRadiusSeg(0).Radius * Cos(oRadiusSeg(0).StartAngle)
                    oPoint.Y = oRadiusSeg(0).CenterY + oRadiusSeg(0).Radius * Sin(oRadiusSeg(0).StartAngle)
                Else
                    Dim D As Double
                    'since both are radi we must do algebra to determine point of intersection
                    D = Sqrt((oRadiusSeg(0).CenterX - oRadiusSeg(1).CenterX) ^ 2 + (oRadiusSeg(0).CenterY - oRadiusSeg(1).CenterY) ^ 2)
                    ' If D exceeds the sum of the radii by at most 0.03125, the joint is on circle
                    ' 1 at the angle GetAngle gives from centre 1 to centre 2. A wider gap sets no
                    ' point.
                    If D > (oRadiusSeg(0).Radius + oRadiusSeg(1).Radius) Then
                        'if there is just a small gap then we get the point by connecting them
                        If D <= (oRadiusSeg(0).Radius + oRadiusSeg(1).Radius) + 0.03125! Then
                            Dim sAngle As Double
                            sAngle = GetAngle(oRadiusSeg(0).CenterX, oRadiusSeg(0).CenterY, oRadiusSeg(1).CenterX, oRadiusSeg(1).CenterY)
                            oPoint.X = oRadiusSeg(0).CenterX + oRadiusSeg(0).Radius * Cos(sAngle)
                            oPoint.Y = oRadiusSeg(0).CenterY + oRadiusSeg(0).Radius * Sin(sAngle)
                        Else
                            'Since D is somehow greater than the sum of the two radi than there is no point
                            'after checking the gap... just return an empty point
                        End If

                    Else

                        If D < Abs(oRadiusSeg(0).Radius - oRadiusSeg(1).Radius) Then
                            'one circle is entirely within the other and there is no point
                        Else
                            Dim A As Double
                            Dim h As Double
                            Dim Pa As Point
                            Dim P1 As Point
                            Dim P2 As Point
                            Dim dP1 As Double
                            Dim dP2 As Double
                            ' Two-circle intersection. A is the distance from centre 1 along the
                            ' centre line to the common chord, and h is half that chord. For
                            ' centres (0,0) and (6,0) with radii 5 and 5: A = 36/12 = 3, h = 4, Pa
                            ' = (3,0), P1 = (3,-4), P2 = (3,4). D is never 0 here, because equal
                            ' centres went to the concentric branch.
                            A = (oRadiusSeg(0).Radius ^ 2 - oRadiusSeg(1).Radius ^ 2 + D ^ 2) / (2 * D)
                            Pa = New Point
                            Pa.X = oRadiusSeg(0).CenterX + (A * (oRadiusSeg(1).CenterX - oRadiusSeg(0).CenterX)) / D
                            Pa.Y = oRadiusSeg(0).CenterY + (A * (oRadiusSeg(1).CenterY - oRadiusSeg(0).CenterY)) / D
                            h = Sqrt(oRadiusSeg(0).Radius ^ 2 - A ^ 2)
                            P1 = New Point
                            P2 = New Point
                            P1.X = Pa.X + (h * (oRadiusSeg(1).CenterY - oRadiusSeg(0).CenterY)) / D
                            P1.Y = Pa.Y - (h * (oRadiusSeg(1).CenterX - oRadiusSeg(0).CenterX)) / D
                            P2.X = Pa.X - (h * (oRadiusSeg(1).CenterY - oRadiusSeg(0).CenterY)) / D
                            P2.Y = Pa.Y + (h * (oRadiusSeg(1).CenterX - oRadiusSeg(0).CenterX)) / D

                            'just get the closer one....and return the new point
                            Dim Pb As Point
                            Pb = New Point
                            ' Of the two crossings, the one nearer the start of offset arc 1 wins;
                            ' ties go to P2.
                            Pb.X = oRadiusSeg(0).CenterX + oRadiusSeg(0).Radius * Cos(oRadiusSeg(0).StartAngle)
                            Pb.Y = oRadiusSeg(0).CenterY + oRadiusSeg(0).Radius * Sin(oRadiusSeg(0).StartAngle)
                            dP1 = Sqrt((P1.X - Pb.X) ^ 2 + (P1.Y - Pb.Y) ^ 2)
                            dP2 = Sqrt((P2.X - Pb.X) ^ 2 + (P2.Y - Pb.Y) ^ 2)
                            If dP1 < dP2 Then
                                oPoint.X = P1.X
                                oPoint.Y = P1.Y
                            Else
                                oPoint.X = P2.X
                                oPoint.Y = P2.Y
                            End If

                        End If
                    End If
                End If

                ' A result counts only when both coordinates are above zero. A point at or below
                ' zero on either axis sends the loop to the next angle shift. After the third try
                ' the last computed point is returned as it is.
                If oPoint.X > 0 And oPoint.Y > 0 Then
                    Exit For
                End If
            Next
        End If

        Return oPoint

    End Function

    ''' <summary>
    ''' Moves segment ends so the two meet. For two lines, the end of ISeg1 and the start of ISeg2
    ''' go to their crossing. For a line then an arc, only the line's end moves; for an arc then a
    ''' line, only the line's start moves. Two arcs are left alone.
    ''' </summary>
    Private Function Fillet(ByRef ISeg1 As ISegment, ByRef ISeg2 As ISegment, Optional ByVal InDirectionOfLine As Boolean = False) As Boolean
        Dim Found As Boolean
        Dim LineSeg1 As LineSegment
        Dim LineSeg2 As LineSegment
        Dim RadSeg1 As RadiusSegment
        Dim RadSeg2 As RadiusSegment
        Dim ISeg(1) As RadiusSegment
        Dim X As Double
        Dim Y As Double

        ' If either segment is missing, return with both unchanged.
        If ISeg1 Is Nothing Or ISeg2 Is Nothing Then Exit Function

        'the intersection point is found for each segment type
        '1)Two Lines
        '2)A Line and An Arc

        If ISeg1.SegmentType = SegmentTypes.Linear And ISeg2.SegmentType = SegmentTypes.Linear Then
            LineSeg1 = ISeg1
            LineSeg2 = ISeg2
            Found = GetConnectionPoint(LineSeg1, LineSeg2, X, Y)
            ' Parallel or both-vertical lines have no crossing and are left unchanged.
            If Found = True Then
                LineSeg1.EndX = X
                LineSeg1.EndY = Y
                LineSeg2.StartX = X
                LineSeg2.StartY = Y
            End If
        ElseIf (ISeg1.SegmentType = SegmentTypes.Linear And ISeg2.SegmentType = SegmentTypes.Radius) Or _
            (ISeg1.SegmentType = SegmentTypes.Radius And ISeg2.SegmentType = SegmentTypes.Linear) Then
            'Line/Arc Connection
            If ISeg1.SegmentType = SegmentTypes.Linear Then
                GetLineRadiusConnection(ISeg1, ISeg2, InDirectionOfLine)
            Else
                ' For an arc before a line, both are reversed so that GetLineRadiusConnection,
                ' which only moves a line's end, moves what is the real line's start. The arc
                ' restarts at its old finish with the sweep negated: start 0 with sweep π/2
                ' becomes start π/2 with sweep -π/2.
                LineSeg2 = ISeg2
                LineSeg1 = New LineSegment(LineSeg2.EndX, LineSeg2.EndY, LineSeg2.StartX, LineSeg2.StartY)
                RadSeg2 = ISeg1
                RadSeg1 = New RadiusSegment(RadSeg2.Radius, RadSeg2.CenterX, RadSeg2.CenterY, RadSeg2.StartAngle + RadSeg2.EndAngle, -RadSeg2.EndAngle)
                GetLineRadiusConnection(LineSeg1, RadSeg1, InDirectionOfLine)
                ' The reversed line's end is the real line's start. Swap the ends back and assign
                ' ISeg2 so the caller holds the result.
                LineSeg2.StartX = LineSeg1.EndX
                LineSeg2.StartY = LineSeg1.EndY
                LineSeg2.EndX = LineSeg1.StartX
                LineSeg2.EndY = LineSeg1.StartY
                ISeg2 = LineSeg2
            End If
        End If
    End Function

    Private Function OffsetLine(ByVal oLine As LineSegment, ByVal oDist As Single) As LineSegment
        Dim Theta As Double
        OffsetLine = New LineSegment

        Theta = GetAngle(oLine)
        ' Both ends move oDist along (Sin θ, -Cos θ), so length and angle stay the same. When
        ' GetAngle gives 0, an oDist of 2 moves both ends by (0, -2).
        OffsetLine.StartX = oLine.StartX + oDist * Sin(Theta)
        OffsetLine.StartY = oLine.StartY - oDist * Cos(Theta)
        OffsetLine.EndX = oLine.EndX + oDist * Sin(Theta)
        OffsetLine.EndY = oLine.EndY - oDist * Cos(Theta)

        Return OffsetLine

    End Function

    Private Function OffsetRadius(ByVal oRadius As RadiusSegment, ByVal Dist As Single) As RadiusSegment
        Dim NewRadiusSeg As New RadiusSegment
        With NewRadiusSeg
            .CenterX = oRadius.CenterX
            .CenterY = oRadius.CenterY
            .EndAngle = oRadius.EndAngle
            ' Only the radius changes, and a positive Dist shrinks it. No lower bound applies, so
            ' a Dist at or above the radius gives a zero or negative radius.
            .Radius = oRadius.Radius - Dist
            .StartAngle = oRadius.StartAngle
        End With
        Return NewRadiusSeg
    End Function

    ''' <summary>
    ''' Finds the crossing of the two infinite lines; neither segment's extent is checked. For
    ''' parallel or both-vertical lines it returns False and leaves XCoord and YCoord as passed.
    ''' </summary>
    Private Function GetConnectionPoint(ByVal Line1 As LineSegment, ByVal Line2 As LineSegment, _
    ByRef XCoord As Double, ByRef YCoord As Double) As Boolean
        'Check to see if lines connect and if so what is the point

        Dim Int1 As Double
        Dim Int2 As Double
        Dim blnMatch As Boolean
        Dim Slope1 As Double
        Dim Slope2 As Double
        Dim VertLine As LineSegment
        Dim OtherLine As LineSegment
        Dim blnNoMatch As Boolean

        If Line1.StartX = Line1.EndX Or Line2.StartX = Line2.EndX Then
            'at least one line has vertical slope
            'if both are vertical they will not meet at a single point
            If Not (Line1.StartX = Line1.EndX And Line2.StartX = Line2.EndX) Then
                If Line1.StartX = Line1.EndX Then
                    VertLine = Line1
                    OtherLine = Line2
                Else
                    OtherLine = Line1
                    VertLine = Line2
                End If
                'now check to see if the vertical line has an end on the other line
                Slope1 = GetAngle(OtherLine)
                blnMatch = True
                XCoord = VertLine.StartX
                'plug the X-coord into the line eauation gotten from the other line
                YCoord = OtherLine.StartY + (XCoord - OtherLine.StartX) * Tan(Slope1)
            End If
        Else
            'Lines dont have vertical slope - easy to solve then
            Slope1 = (Line1.EndY - Line1.StartY) / (Line1.EndX - Line1.StartX)
            Slope2 = (Line2.EndY - Line2.StartY) / (Line2.EndX - Line2.StartX)
            ' The slope comparison is exact, so nearly parallel lines still pass and give a very
            ' distant crossing.
            If Slope1 <> Slope2 Then 'if slopes are the same then the lines will not meet at a single point
                'first get the y-intercept of each line
                Int1 = (Line1.EndY - Line1.StartY) / (Line1.EndX - Line1.StartX) * (0 - Line1.StartX) + Line1.StartY
                Int2 = (Line2.EndY - Line2.StartY) / (Line2.EndX - Line2.StartX) * (0 - Line2.StartX) + Line2.StartY

                'get the X coordinate of where the lines meet...if line is a vert line then the Xcoord
                'is equal to the defined xcoord of the line
                If Line1.EndX = Line1.StartX Then
                    XCoord = Line1.StartX
                ElseIf Line2.EndX = Line2.StartX Then
                    XCoord = Line2.StartX
                Else
                    ' For y = x (slope 1, intercept 0) and y = -x + 4 (slope -1, intercept 4): X =
                    ' 4 / 2 = 2, and Y = 2.
                    XCoord = (Int2 - Int1) / (Slope1 - Slope2)
                End If
                'plug the X value into the equatio of the line...if the line has vert slope then use the first
                'equation, otherwise use the other equation
                If Line1.EndX = Line1.StartX Then
                    YCoord = Slope2 * XCoord + Int2
                Else
                    YCoord = Slope1 * XCoord + Int1
                End If
                blnMatch = True
            End If
        End If

        If blnMatch = True Then
            Return True
        Else
            Return blnNoMatch
        End If

    End Function

    ''' <summary>
    ''' Moves only the line's end, to where the infinite line crosses the arc's full circle; the
    ''' arc's extent is not checked. A miss leaves the line unchanged.
    ''' </summary>
    Private Function GetLineRadiusConnection(ByRef LineSeg As LineSegment, ByRef RadiusSeg As RadiusSegment, Optional ByVal InDirectionOfLine As Boolean = False) As LineSegment
        'We're only going to solve for one point here and return the new line.

        'create a point.....that just happens to lie along the line
        'which I just happen to know.....is within the radius (since we're autogenerating lines.....
        'and the defaults)

        Dim Point1 As Point
        Dim Point2 As Point
        Dim x1 As Single
        Dim x2 As Single
        Dim y1 As Single
        Dim y2 As Single
        Dim dx As Double
        Dim dy As Double
        Dim Dr As Double
        Dim D As Double
        Dim Radius As Single
        Dim dySign As Single
        Dim Det As Double  'Determinant

        'The following is adapted from an Applied Math 9 class
        x1 = LineSeg.StartX - RadiusSeg.CenterX  'first make start Point 1 on the circle
        y1 = LineSeg.StartY - RadiusSeg.CenterY  'first make start Point 1 on the circle
        x2 = LineSeg.EndX - RadiusSeg.CenterX  'first make start Point 1 on the circle
        y2 = LineSeg.EndY - RadiusSeg.CenterY  'first make start Point 1 on the circle
        dx = x2 - x1
        dy = y2 - y1
        Dr = Sqrt(dx ^ 2 + dy ^ 2)

        D = x1 * y2 - x2 * y1
        Radius = RadiusSeg.Radius
        ' dySign is 1 when dy is zero, so a horizontal line still gives two distinct points.
        If dy < 0 Then
            dySign = -1#
        Else
            dySign = 1
        End If
        'we will always return point 1 which is the 1 The same side as start of line
        'POINT 2 IS THE OTHER nEW POINT CREATED
        Point1 = New Point
        Point2 = New Point
        ' Det below zero means the line misses the circle, zero means a tangent, and above zero
        ' means two crossings. For a circle of radius 5 at the origin and a line from (-10,3) to
        ' (10,3): dx 20, dy 0, Dr 20, D -60, Det = 25*400 - 3600 = 6400. This gives (4,3) and
        ' (-4,3).
        Det = Radius ^ 2 * Dr ^ 2 - D ^ 2   'Determinant

        'Check for rounding error - this problem appears at some scales (probably
        'other scales as well)
        If Det < 0 And Det > -0.75 Then
            Det = 0
        End If

        ' A near-vertical line (dx up to 0.001) is decided by X alone. Within 0.001 of the
        ' circle's leftmost or rightmost X it is a tangent; strictly between them it counts as two
        ' crossings. Otherwise the computed Det stands.
        If Abs(dx) <= 0.001 Then 'possible rounding errors with dx
            If Abs(LineSeg.StartX - (RadiusSeg.CenterX + RadiusSeg.Radius)) < 0.001 _
                Or Abs(LineSeg.StartX - (RadiusSeg.CenterX - RadiusSeg.Radius)) < 0.001 Then
                Det = 0   'If condition is met - then the line intersects at one point
            ElseIf LineSeg.StartX < (RadiusSeg.CenterX + RadiusSeg.Radius) And _
                LineSeg.StartX > (RadiusSeg.CenterX - RadiusSeg.Radius) Then
                Det = 1   'If condition is met - then the line intersects at two points
            End If
        End If

        If Det < 0 Then

        ElseIf Det = 0 Then
            Point1.X = (D * dy + dySign * dx * Sqrt(Det)) / (Dr ^ 2)
            Point1.Y = (-D * dx + Abs(dy) * Sqrt(Det)) / (Dr ^ 2)
            LineSeg.EndX = Point1.X + RadiusSeg.CenterX
            LineSeg.EndY = Point1.Y + RadiusSeg.CenterY
        Else
            Point1.X = (D * dy + dySign * dx * Sqrt(Radius ^ 2 * Dr ^ 2 - D ^ 2)) / (Dr ^ 2)
            Point2.X = (D * dy - dySign * dx * Sqrt(Radius ^ 2 * Dr ^ 2 - D ^ 2)) / (Dr ^ 2)
            Point1.Y = (-D * dx + Abs(dy) * Sqrt(Radius ^ 2 * Dr ^ 2 - D ^ 2)) / (Dr ^ 2)
            Point2.Y = (-D * dx - Abs(dy) * Sqrt(Radius ^ 2 * Dr ^ 2 - D ^ 2)) / (Dr ^ 2)

            'choose the appropriate new point here(Choose the one closest to the end of the segment)
            Dim Dist1 As Double
            Dim Dist2 As Double
            Dim sArcX As Double
            Dim sArcY As Double
            Dim sAngle As Double
            sAngle = GetAngle(LineSeg) 'Get angle of Segment

            'IF we are connecting the radius to the line, then it must be appended to the
            'end of the line
            If InDirectionOfLine = False Then
                sArcX = RadiusSeg.Radius * Cos(RadiusSeg.StartAngle + RadiusSeg.EndAngle)
                sArcY = RadiusSeg.Radius * Sin(RadiusSeg.StartAngle + RadiusSeg.EndAngle)
                Dist1 = Sqrt((sArcX - Point1.X) ^ 2 + (sArcY - Point1.Y) ^ 2)
                Dist2 = Sqrt((sArcX - Point2.X) ^ 2 + (sArcY - Point2.Y) ^ 2)
            Else
                Dist1 = Sqrt((RadiusSeg.CenterX + Point1.X - LineSeg.EndX) ^ 2 + (RadiusSeg.CenterY + Point1.Y - LineSeg.EndY) ^ 2)
                Dist2 = Sqrt((RadiusSeg.CenterX + Point2.X - LineSeg.EndX) ^ 2 + (RadiusSeg.CenterY + Point2.Y - LineSeg.EndY) ^ 2)
            End If

            If Dist1 > Dist2 Then
                LineSeg.EndX = Point2.X + RadiusSeg.CenterX
                LineSeg.EndY = Point2.Y + RadiusSeg.CenterY
            Else
                LineSeg.EndX = Point1.X + RadiusSeg.CenterX
                LineSeg.EndY = Point1.Y + RadiusSeg.CenterY
            End If

        End If

    End Function

    ''' <summary>
    ''' Uses the same crossing math but returns absolute points and changes nothing else. Point1 and
    ''' Point2 are assigned only when found: a miss leaves both as passed, and a tangent sets only
    ''' Point1.
    ''' </summary>
    Private Sub GetLineRadiusConnectionPoints(ByVal lineseg As LineSegment, ByVal RadiusSeg As RadiusSegment, _
        ByRef Point1 As Point, ByRef Point2 As Point)
        'this calulates and compares the connections between the line and the arc

        Dim x1 As Single
        Dim x2 As Single
        Dim y1 As Single
        Dim y2 As Single
        Dim dx As Double
        Dim dy As Double
        Dim Dr As Double
        Dim D As Double
        Dim Radius As Single
        Dim dySign As Single
        Dim Det As Double  'Determinant

        'The following is adapted from an Applied Math 9 class
        x1 = lineseg.StartX - RadiusSeg.CenterX  'first make start Point 1 on the circle
        y1 = lineseg.StartY - RadiusSeg.CenterY  'first make start Point 1 on the circle
        x2 = lineseg.EndX - RadiusSeg.CenterX  'first make start Point 1 on the circle
        y2 = lineseg.EndY - RadiusSeg.CenterY  'first make start Point 1 on the circle
        dx = x2 - x1
        dy = y2 - y1
        Dr = Sqrt(dx ^ 2 + dy ^ 2)

        D = x1 * y2 - x2 * y1
        Radius = RadiusSeg.Radius
        If dy < 0 Then
            dySign = -1#
        Else
            dySign = 1
        End If
        Det = Radius ^ 2 * Dr ^ 2 - D ^ 2   'Determinant

        'Check for rounding error - this problem appears at some scales (probably
        'other scales as well)
        If Det < 0 And Det > -0.75 Then
            Det = 0
        End If

        If Det < 0 Then

        ElseIf Det = 0 Then
            Point1 = New Point
            Point1.X = (D * dy + dySign * dx * Sqrt(Det)) / (Dr ^ 2)
            Point1.Y = (-D * dx + Abs(dy) * Sqrt(Det)) / (Dr ^ 2)
            Point1.X += RadiusSeg.CenterX
            Point1.Y += RadiusSeg.CenterY
        Else
            Point1 = New Point
            Point2 = New Point
            Point1.X = (D * dy + dySign * dx * Sqrt(Radius ^ 2 * Dr ^ 2 - D ^ 2)) / (Dr ^ 2)
            Point2.X = (D * dy - dySign * dx * Sqrt(Radius ^ 2 * Dr ^ 2 - D ^ 2)) / (Dr ^ 2)
            Point1.Y = (-D * dx + Abs(dy) * Sqrt(Radius ^ 2 * Dr ^ 2 - D ^ 2)) / (Dr ^ 2)
            Point2.Y = (-D * dx - Abs(dy) * Sqrt(Radius ^ 2 * Dr ^ 2 - D ^ 2)) / (Dr ^ 2)
            Point1.X += RadiusSeg.CenterX
            Point1.Y += RadiusSeg.CenterY
            Point2.X += RadiusSeg.CenterX
            Point2.Y += RadiusSeg.CenterY
        End If

    End Sub

    ''' <summary>
    ''' True when the point lies on the segment within 0.0001: off the line by less than e, in the
    ''' segment's direction from its start, and no farther from the start than the end is.
    ''' </summary>
    Private Function IsPointOnLine(ByVal LineSeg As LineSegment, ByVal oPoint As Point) As Boolean
        Const e As Double = 0.0001
        Dim sTheta As Double
        Dim sdy As Double
        Dim sDist As Double
        Dim slope As Double
        Dim Int1 As Double


        IsPointOnLine = False

        If Abs(LineSeg.EndX - LineSeg.StartX) < e Then
            'slope is undefined/too large..use just x values
            sdy = Abs(LineSeg.EndX - oPoint.X)
        Else
            'slope is fine
            slope = (LineSeg.EndY - LineSeg.StartY) / (LineSeg.EndX - LineSeg.StartX)
            Int1 = (LineSeg.EndX * LineSeg.StartY - LineSeg.StartX * LineSeg.EndY) / (LineSeg.EndX - LineSeg.StartX)
            ' This is the perpendicular distance to y = slope·x + Int1. For the line (0,0)-(4,4)
            ' and the point (1,2): |2 - 1| / Sqrt(2) ≈ 0.707, so the point is not on the line.
            sdy = Abs(oPoint.Y - slope * oPoint.X - Int1) / Sqrt(slope ^ 2 + 1)
        End If

        If sdy < e Then
            'the offset is not too different
            'Check to see if Angles are close
            sTheta = GetAngle(LineSeg)

            If (Abs(sTheta - GetAngle(LineSeg.StartX, LineSeg.StartY, oPoint.X, oPoint.Y)) < e) Or Abs(Abs(sTheta - GetAngle(LineSeg.StartX, LineSeg.StartY, oPoint.X, oPoint.Y)) - 2 * PI) < e Then
                'Angles of Segment/GrillePoint are the same
                Dim sCheckDist As Double
                ' Lengths are compared after rounding to 6 then 5 places, the same grid
                ' TrimSegments rounds its points to.
                sCheckDist = Sqrt((LineSeg.StartX - Round(Round(LineSeg.EndX, 6), 5)) ^ 2 + (LineSeg.StartY - Round(Round(LineSeg.EndY, 6), 5)) ^ 2)
                sDist = Sqrt((LineSeg.StartX - oPoint.X) ^ 2 + (LineSeg.StartY - oPoint.Y) ^ 2)

                If sDist > -e Then 'Change if necessary

                    If Round(Round(sDist, 6), 5) <= Round(Round(sCheckDist, 6), 5) + e Then
                        IsPointOnLine = True
                    End If
                End If
            Else
                ' When the directions differ, only a point within e of the start counts, which
                ' covers the start point itself.
                sDist = Sqrt((LineSeg.StartX - oPoint.X) ^ 2 + (LineSeg.StartY - oPoint.Y) ^ 2)
                If sDist <= e Then
                    IsPointOnLine = True
                End If
            End If
        End If

        Return IsPointOnLine
    End Function

    Private Function IsPointOnGrilleBar(ByVal oGB As GrilleBar, ByVal oPoint As Point) As Boolean


        ' Tests against the bar's Draw coordinates.
        Return IsPointOnLine(New LineSegment(oGB.DrawStartX, oGB.DrawStartY, oGB.DrawEndX, oGB.DrawEndY), oPoint)
    End Function

    Private Function IsPointOnArc(ByVal RadSeg As RadiusSegment, ByVal oPoint As Point) As Boolean
        Dim sDiffLen As Double
        Dim sArcAngle As Double
        Dim sArcEndAngle As Double
        Dim sPtAngle As Double

        Const e As Double = 0.0001

        IsPointOnArc = False

        'Check to See if Point is the right distance from the center
        sDiffLen = Sqrt((RadSeg.CenterX - oPoint.X) ^ 2 + (RadSeg.CenterY - oPoint.Y) ^ 2)
        ' The distance to the centre must match the radius within 0.0001, with both rounded to 5
        ' places.
        If Abs(Round(Round(sDiffLen, 6), 5) - Round(Round(RadSeg.Radius, 6), 5)) <= e Then
            'point length is same as radius.... Check to see if the point is on the arc
            sPtAngle = GetAngle(RadSeg.CenterX, RadSeg.CenterY, oPoint.X, oPoint.Y)

            sArcAngle = RadSeg.StartAngle

            sArcEndAngle = RadSeg.EndAngle

            'If the arcEndAngle is Negative then arcAngle is the angle at sEndAngle
            'This is intended as the original or default behaviour
            If sArcEndAngle < 0 Then
                sArcAngle += sArcEndAngle
                sArcEndAngle = Abs(sArcEndAngle)
            End If
            If sArcAngle < 0 Then sArcAngle += 2 * PI


            'sArcEndAngle Should always be positive at this point
            'Inbetween
            If Round(Round(sPtAngle, 6), 5) >= Round(Round(sArcAngle, 6), 5) - e Then
                If Round(Round(sPtAngle, 6), 5) <= Round(Round(sArcAngle + sArcEndAngle, 6), 5) + e Then
                    IsPointOnArc = True
                End If
            Else
                ' A point angle below the start is tried one turn higher, which catches arcs that
                ' pass 2π. Start 3π/2, sweep π, point at π/4: the angle becomes 9π/4 and lies
                ' inside. Only one turn is added.
                sPtAngle += 2 * PI
                If Round(Round(sPtAngle, 6), 5) >= Round(Round(sArcAngle, 6), 5) - e AndAlso _
                Round(Round(sPtAngle, 6), 5) <= Round(Round(sArcAngle + sArcEndAngle, 6), 5) + e Then
                    IsPointOnArc = True
                End If
            End If
        End If


        Return IsPointOnArc
    End Function

    ''' <summary>
    ''' Treats oSegs as a closed loop: each segment is paired with the next, and the last with the
    ''' first. Only line/arc pairs change; two lines or two arcs pass untouched. An empty array
    ''' (UBound -1) runs no pass.
    ''' </summary>
    Private Sub TrimSegments(ByRef oSegs() As CompSegment)
        Dim iSeg As Integer
        Dim oNextSeg As CompSegment
        Dim bTrimLine As Boolean
        Dim oLine As LineSegment
        Dim oArc As RadiusSegment
        Dim oPts(1) As Point
        Dim sSAngle As Double
        Dim oPoint As Point
        Dim sEndAngle As Double

        For iSeg = 0 To UBound(oSegs)
            If iSeg = UBound(oSegs) Then
                oNextSeg = oSegs(0)
            Else
                oNextSeg = oSegs(iSeg + 1)
            End If
            'Find out if Segs are crossing
            If (oSegs(iSeg).Seg.SegmentType = SegmentTypes.Linear And oNextSeg.Seg.SegmentType = SegmentTypes.Radius) Or _
           (oSegs(iSeg).Seg.SegmentType = SegmentTypes.Radius And oNextSeg.Seg.SegmentType = SegmentTypes.Linear) Then
                'Trim a Line/Arc combination - If possible
                If oSegs(iSeg).Seg.SegmentType = SegmentTypes.Linear Then
                    bTrimLine = True
                    oLine = oSegs(iSeg).LineSeg
                    oArc = oNextSeg.RadSeg
                Else
                    bTrimLine = False
                    oLine = oNextSeg.LineSeg
                    oArc = oSegs(iSeg).RadSeg
                End If

                'Get Intersection Points for Line/Radius Pair
                sSAngle = GetAngle(oLine)
                ReDim oPts(1)
                Call GetLineRadiusConnectionPoints(oLine, oArc, oPts(0), oPts(1))

                'Determine the intersection point of Line/Arc
                'This section is used to determine the proper intersection point
                'for a line and an arc. In only gets the wrong side of a line
                'that crosses an arc

                Dim bOnLine(1) As Boolean
                Dim bOnArc(1) As Boolean


                'First get the trimmed point using our normally calculated points
                oPoint = Nothing
                ' When both crossings are found, they are rounded to 5 places before the tests,
                ' and the rounded point is the one trimmed to. A crossing on both the line and the
                ' arc wins. If both or neither qualify, oPoint stays Nothing and the pair is left
                ' untrimmed.
                If (Not oPts(0) Is Nothing) And (Not oPts(1) Is Nothing) Then
                    'OK something/everything has been found
                    oPts(0).X = Round(Round(oPts(0).X, 6), 5)
                    oPts(0).Y = Round(Round(oPts(0).Y, 6), 5)
                    oPts(1).X = Round(Round(oPts(1).X, 6), 5)
                    oPts(1).Y = Round(Round(oPts(1).Y, 6), 5)
                    bOnLine(0) = IsPointOnLine(oLine, oPts(0))
                    bOnLine(1) = IsPointOnLine(oLine, oPts(1))
                    bOnArc(0) = IsPointOnArc(oArc, oPts(0))
                    bOnArc(1) = IsPointOnArc(oArc, oPts(1))

                    If bOnLine(0) And bOnLine(1) Then
                        If bOnArc(0) And Not bOnArc(1) Then
                            'Found a solution Pt(0)
                            oPoint = oPts(0)
                        ElseIf Not bOnArc(0) And bOnArc(1) Then
                            'Found a solution Pt(1)
                            oPoint = oPts(1)
                        Else
                            'Fall to original math
                        End If
                    ElseIf bOnLine(0) And bOnArc(0) Then
                        'Found a solution Pt(0)
                        oPoint = oPts(0)
                    ElseIf bOnLine(1) And bOnArc(1) Then
                        oPoint = oPts(1)
                    Else
                        'Fall to original math
                    End If
                Else
                    'One of the points is empty or both are SO just get the existent
                    'one and use it as the point
                    'LineAlgebra- follows original math
                    If Not oPts(0) Is Nothing Then
                        oPoint = oPts(0)
                    ElseIf Not oPts(1) Is Nothing Then
                        oPoint = oPts(1)
                    End If
                End If


                If Not (oPoint Is Nothing) Then
                    'Valid Point
                    Call TrimRadiusSegment(oArc, oPoint, bTrimLine)
                    Call TrimLineSegment(oLine, oPoint, Not bTrimLine)
                    sEndAngle = GetAngle(oLine)
                    If oSegs(iSeg).Seg.SegmentType = SegmentTypes.Linear Then
                        'trim the line here { ..on both broadsides }
                        If Abs(sEndAngle - sSAngle) < 1 * PI / 180 Then
                            oSegs(iSeg).LineSeg = oLine
                            oSegs(iSeg).Seg = oLine
                        End If
                    Else
                        'Trim the Line Here { On both Broadsides }
                        oSegs(iSeg).RadSeg = oArc
                        oSegs(iSeg).Seg = oArc
                    End If
                    If oNextSeg.Seg.SegmentType = SegmentTypes.Linear Then
                        'trim the line here { ..on both broadsides }
                        If Abs(sEndAngle - sSAngle) < 1 * PI / 180 Then
                            oNextSeg.LineSeg = oLine
                            oNextSeg.Seg = oLine
                        End If
                    Else
                        'Trim the Line Here { On both Broadsides }
                        oNextSeg.RadSeg = oArc
                        oNextSeg.Seg = oArc
                    End If
                End If
            End If
            oSegs(iSeg) = oSegs(iSeg)
            ' The next segment is written back, on the last pass into element 0, so its own pass
            ' starts from the trimmed arc. This also keeps the change if CompSegment is a value
            ' type.
            If iSeg = UBound(oSegs) Then
                oSegs(0) = oNextSeg
            Else
                oSegs(iSeg + 1) = oNextSeg
            End If
        Next
    End Sub

    ''' <summary>
    ''' Replaces oLine with a new segment. StartPoint True moves the start to oPoint and False moves
    ''' the end; the other end stays.
    ''' </summary>
    Private Sub TrimLineSegment(ByRef oLine As LineSegment, ByVal oPoint As Point, ByVal StartPoint As Boolean)
        Dim oLine2 As LineSegment
        If StartPoint = True Then
            oLine2 = New LineSegment(oPoint.X, oPoint.Y, oLine.EndX, oLine.EndY)
        Else
            oLine2 = New LineSegment(oLine.StartX, oLine.StartY, oPoint.X, oPoint.Y)
        End If
        oLine = oLine2
    End Sub

    ''' <summary>
    ''' Replaces oRad with a new arc bounded at oPoint's angle. StartPoint True keeps the start and
    ''' moves the finish to the point; False keeps the finish and moves the start.
    ''' </summary>
    Private Sub TrimRadiusSegment(ByRef oRad As RadiusSegment, ByVal oPoint As Point, ByVal StartPoint As Boolean)
        Dim sFinishAngle As Double
        Dim sEndAngle As Double
        Dim sStartAngle As Double
        Dim sPointAngle As Double
        Dim oRad2 As RadiusSegment

        sStartAngle = oRad.StartAngle
        ' A negative start is lifted one turn, and the True branch builds the new arc from this
        ' lifted start.
        If sStartAngle < 0 Then sStartAngle += 2 * PI
        sEndAngle = oRad.EndAngle
        sFinishAngle = sStartAngle + sEndAngle
        sPointAngle = GetAngle(oRad.CenterX, oRad.CenterY, oPoint.X, oPoint.Y)
        If StartPoint = False Then

            ' For a positive sweep with the point more than 0.0001 past the finish, the point
            ' angle drops a turn so the new sweep stays positive. Start 0, sweep π/2, point at
            ' 7π/4: the point becomes -π/4, the new start, with sweep 3π/4.
            If sEndAngle > 0 And (sFinishAngle - sPointAngle) <= -0.0001 Then
                sPointAngle -= 2 * PI
            End If

            sEndAngle = sFinishAngle - sPointAngle
            oRad2 = New RadiusSegment(CType(oRad.Radius, Single), CType(oRad.CenterX, Single), CType(oRad.CenterY, Single), sPointAngle, sEndAngle)
        Else

            ' For a positive sweep with the point before the start, the point angle rises a turn.
            ' Start 3π/2, sweep π, point at π/4: the point becomes 9π/4 and the new sweep is 3π/4.
            ' Negative sweeps get no adjustment.
            If sEndAngle > 0 And (sPointAngle - sStartAngle) <= -0.0001 Then
                sPointAngle += 2 * PI
            End If
            sEndAngle = sPointAngle - sStartAngle
            oRad2 = New RadiusSegment(oRad.Radius, oRad.CenterX, oRad.CenterY, sStartAngle, sEndAngle)
        End If
        oRad = oRad2
    End Sub


#End Region

End Class
