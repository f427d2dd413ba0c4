' Finds where neighbouring line and arc segments of an outline meet, and trims line and arc pairs
' to a shared point. GetConnectionLoc offsets two CompSegments and joins them through Fillet,
' which calls GetConnectionPoint for two lines and GetLineRadiusConnection for a line and an arc;
' it then reads the joint from the adjusted ends, and uses its own circle-circle math for two
' arcs. TrimSegments walks the segment array as a closed loop and gets candidate points from
' GetLineRadiusConnectionPoints. It filters them with IsPointOnLine and IsPointOnArc, then cuts
' both segments with TrimLineSegment and TrimRadiusSegment. Angles are radians, and an arc is a
' start angle plus a signed sweep held in EndAngle.
Option Strict Off
Option Explicit On

Imports WeltaRia.ParadigmPlusTypes
Imports WeltaRia.Advanced


Partial Public Class GP15
    Inherits clsGrillePattern


    ''' <summary>
    ''' Returns the point where two neighbouring segments meet after each is offset by its own
    ''' distance. Lines move sideways by the negated offset. An arc's radius grows by the offset
    ''' when its sweep is positive, and shrinks by it when the sweep is zero or negative. As a side
    ''' effect it fills the LineSeg or RadSeg field of both CompSegments from Seg.
    ''' </summary>
    Private Function GetConnectionLoc(ByRef oCompSeg1 As CompSegment, ByRef oCompSeg2 As CompSegment, ByVal CompOffset1 As Single, _
                                      ByVal CompOffset2 As Single) As Point
        Dim oLines(1) As LineSegment
        Dim oConnectionPoint As Point
        Dim oArcs(1) As RadiusSegment
        Dim oISegments(1) As ISegment
        oConnectionPoint = New Point
        'get the segments
        Select Case oCompSeg1.Seg.SegmentType
            ' Option Strict Off lets Seg convert implicitly to the typed field. A type other than
            ' Line or Radius leaves both fields as they were, and the offset code below then
            ' treats it as an arc.
            Case SegmentTypes.Line
                oCompSeg1.LineSeg = oCompSeg1.Seg
            Case SegmentTypes.Radius
                oCompSeg1.RadSeg = oCompSeg1.Seg
        End Select
        Select Case oCompSeg2.Seg.SegmentType
            Case SegmentTypes.Line
                oCompSeg2.LineSeg = oCompSeg2.Seg
            Case SegmentTypes.Radius
                oCompSeg2.RadSeg = oCompSeg2.Seg
        End Select

        'offset the first segment
        If oCompSeg1.Seg.SegmentType = SegmentTypes.Line Then
            oLines(0) = OffsetLine(oCompSeg1.LineSeg, -CompOffset1)
            oISegments(0) = New LineSegment(oLines(0).StartX, oLines(0).StartY, _
                                               oLines(0).EndX, oLines(0).EndY)
        Else 'Segment is an arc
            If oCompSeg1.RadSeg.EndAngle > 0 Then
                ' OffsetRadius subtracts its distance from the radius, so with an offset of 0.5 a
                ' radius of 10 becomes 10.5 for a positive sweep and 9.5 for a negative one.
                oArcs(0) = OffsetRadius(oCompSeg1.RadSeg, -CompOffset1)
            Else
                oArcs(0) = OffsetRadius(oCompSeg1.RadSeg, CompOffset1)
            End If
            oISegments(0) = New RadiusSegment(oArcs(0).Radius, oArcs(0).CenterX, oArcs(0).CenterY, _
                                    oArcs(0).StartAngle, oArcs(0).EndAngle)
        End If

        'offset the connecting segment
        If oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
            oLines(1) = OffsetLine(oCompSeg2.LineSeg, -CompOffset2)
            oISegments(1) = New LineSegment(oLines(1).StartX, oLines(1).StartY, _
                                               oLines(1).EndX, oLines(1).EndY)
        Else 'Segment is an arc
            If oCompSeg2.RadSeg.EndAngle > 0 Then
                oArcs(1) = OffsetRadius(oCompSeg2.RadSeg, -CompOffset2)
            Else
                oArcs(1) = OffsetRadius(oCompSeg2.RadSeg, CompOffset2)
            End If

            oISegments(1) = New RadiusSegment(oArcs(1).Radius, oArcs(1).CenterX, oArcs(1).CenterY, _
                                    oArcs(1).StartAngle, oArcs(1).EndAngle)
        End If


        ' The Boolean result is not read here; the joint is taken from the segment ends Fillet
        ' moved. Fillet leaves two arcs untouched, so the arc branch below does its own
        ' intersection on oArcs.
        Fillet(oISegments(0), oISegments(1), False)
        'now get the new intersection point
        If oISegments(0).SegmentType = SegmentTypes.Line Then
            ' When the first segment is a line, Fillet has moved its end to the meeting point,
            ' whether the second segment is a line or an arc.
            oLines(0) = oISegments(0)
            oConnectionPoint.X = oLines(0).EndX
            oConnectionPoint.Y = oLines(0).EndY
        ElseIf oISegments(1).SegmentType = SegmentTypes.Line Then
            ' Arc followed by line: Fillet moved the line's start onto the arc's circle.
            oLines(1) = oISegments(1)
            oConnectionPoint.X = oLines(1).StartX
            oConnectionPoint.Y = oLines(1).StartY
        Else
            ' Concentric arcs have no single crossing, so the first arc's start point is taken.
            If oArcs(0).CenterX = oArcs(1).CenterX And oArcs(0).CenterY = oArcs(1).CenterY Then
                oConnectionPoint.X = oArcs(0).CenterX + (oArcs(0).Radius * Math.Cos(oArcs(0).StartAngle))
                oConnectionPoint.Y = oArcs(0).CenterY + (oArcs(0).Radius * Math.Sin(oArcs(0).StartAngle))
            Else
                ' There are three passes: first as given, then with the first arc's start shifted
                ' by 2π, then with the second arc's start shifted, so an end-to-start match is
                ' found across the 0/2π seam. The loop stops at the first pass that leaves a point
                ' with X and Y both above zero. Otherwise the point set by the latest pass that
                ' set one is returned.
                For iCtr As Integer = 0 To 2
                    Dim dStart1 As Double = oArcs(0).StartAngle
                    If iCtr = 1 Then dStart1 += 2 * Math.PI
                    Dim dStart2 As Double = oArcs(1).StartAngle
                    If iCtr = 2 Then dStart2 += 2 * Math.PI

                    ' If the first arc ends within 0.03125 rad of where the second starts, the
                    ' joint is the first arc's end point, at angle StartAngle + EndAngle.
                    If dStart1 + oArcs(0).EndAngle + 0.03125 > dStart2 And _
                            dStart1 + oArcs(0).EndAngle - 0.03125 < dStart2 Then
                        oConnectionPoint.X = oArcs(0).CenterX + (oArcs(0).Radius * _
                                                                Math.Cos(oArcs(0).StartAngle + _
                                                                        oArcs(0).EndAngle))
                        oConnectionPoint.Y = oArcs(0).CenterY + (oArcs(0).Radius * _
                                                            Math.Sin(oArcs(0).StartAngle + _
                                                                    oArcs(0).EndAngle))
                    ElseIf dStart2 + oArcs(1).EndAngle + 0.03125 > dStart1 And _
                            dStart2 + oArcs(1).EndAngle - 0.03125 < dStart1 Then
                        ' The second arc ends within 0.03125 rad of the first arc's start, so the
                        ' joint is the first arc's start point.
                        oConnectionPoint.X = oArcs(0).CenterX + (oArcs(0).Radius * _
                                                                Math.Cos(oArcs(0).StartAngle))
                        oConnectionPoint.Y = oArcs(0).CenterY + (oArcs(0).Radius * _
                                                                Math.Sin(oArcs(0).StartAngle))
                    Else
                        'check for intersection between the two arcs
                        Dim dDist, dOffset As Double
                        ' The distance between the circle centres decides the case. Just beyond
                        ' the sum of the radii counts as touching; between |r1 - r2| and r1 + r2
                        ' the circles cross at two points.
                        dDist = Math.Sqrt(Math.Pow(oArcs(0).CenterX - oArcs(1).CenterX, 2) _
                                    + Math.Pow(oArcs(0).CenterY - oArcs(1).CenterY, 2))
                        If dDist > (oArcs(0).Radius + oArcs(1).Radius) Then
                            ' Circles that are apart by at most 0.03125 beyond touching give the
                            ' point on the first circle facing the second centre. Circles farther
                            ' apart leave the point unset for this pass.
                            If dDist <= (oArcs(0).Radius + oArcs(1).Radius + 0.03125F) Then
                                'get the intersectionn point
                                Dim dAngle As Double
                                dAngle = GetAngle(oArcs(0).CenterX, oArcs(0).CenterY, _
                                                oArcs(1).CenterX, oArcs(1).CenterY)
                                oConnectionPoint.X = oArcs(0).CenterX + _
                                                (oArcs(0).Radius * Math.Cos(dAngle))
                                oConnectionPoint.Y = oArcs(0).CenterY + _
                                            (oArcs(0).Radius * Math.Sin(dAngle))
                            End If
                        Else
                            ' One circle lying inside the other has no crossing and leaves the
                            ' point unset. Example: centres (0,0) and (8,0) with both radii 5 give
                            ' d = 8 and a = (25 - 25 + 64) / 16 = 4. The chord centre is then
                            ' (4,0) and the height is h = sqrt(25 - 16) = 3, so the candidates are
                            ' (4,-3) and (4,3).
                            If dDist >= Math.Abs(oArcs(0).Radius - oArcs(1).Radius) Then
                                'r1^2-a^2=r2^2-(d-a)^2
                                dOffset = (Math.Pow(oArcs(0).Radius, 2) - _
                                            Math.Pow(oArcs(1).Radius, 2) + _
                                            Math.Pow(dDist, 2)) / (2 * dDist)
                                'get the intersection points
                                Dim oCenterChord As Point
                                oCenterChord = New Point
                                'get the center of the chord
                                oCenterChord.X = oArcs(0).CenterX + ((dOffset * _
                                                (oArcs(1).CenterX - oArcs(0).CenterX)) / dDist)
                                oCenterChord.Y = oArcs(0).CenterY + ((dOffset * _
                                                (oArcs(1).CenterY - oArcs(0).CenterY)) / dDist)
                                'done with the chord center
                                Dim dHeigth As Double
                                Dim oConnection1 As Point
                                Dim oConnection2 As Point
                                dHeigth = Math.Sqrt(Math.Pow(oArcs(0).Radius, 2) - Math.Pow(dOffset, 2))
                                oConnection1 = New Point
                                oConnection2 = New Point
                                ' The two crossings lie h either side of the chord centre, along
                                ' the perpendicular to the line joining the centres.
                                oConnection1.X = oCenterChord.X + ((dHeigth * _
                                        (oArcs(1).CenterY - oArcs(0).CenterY)) / dDist)
                                oConnection1.Y = oCenterChord.Y - ((dHeigth * _
                                        (oArcs(1).CenterX - oArcs(0).CenterX)) / dDist)
                                oConnection2.X = oCenterChord.X - ((dHeigth * _
                                        (oArcs(1).CenterY - oArcs(0).CenterY)) / dDist)
                                oConnection2.Y = oCenterChord.Y + ((dHeigth * _
                                        (oArcs(1).CenterX - oArcs(0).CenterX)) / dDist)


                                'now decide which point to keep
                                Dim oArcStart As Point
                                oArcStart = New Point
                                ' Of the two crossings, the one nearer the first arc's start point
                                ' is kept; equal distances choose the second.
                                oArcStart.X = oArcs(0).CenterX + (oArcs(0).Radius * _
                                                            Math.Cos(oArcs(0).StartAngle))
                                oArcStart.Y = oArcs(0).CenterY + (oArcs(0).Radius * _
                                                        Math.Sin(oArcs(0).StartAngle))

                                Dim dDist1, dDist2 As Double
                                dDist1 = Math.Sqrt(Math.Pow(oConnection1.X - oArcStart.X, 2) + _
                                                Math.Pow(oConnection1.Y - oArcStart.Y, 2))
                                dDist2 = Math.Sqrt(Math.Pow(oConnection2.X - oArcStart.X, 2) + _
                                                Math.Pow(oConnection2.Y - oArcStart.Y, 2))
                                If dDist1 < dDist2 Then
                                    oConnectionPoint.X = oConnection1.X
                                    oConnectionPoint.Y = oConnection1.Y
                                Else
                                    oConnectionPoint.X = oConnection2.X
                                    oConnectionPoint.Y = oConnection2.Y
                                End If
                            End If
                        End If
                    End If
                    ' A joint with X or Y at or below zero is treated as not found, and the next
                    ' pass is tried.
                    If oConnectionPoint.X > 0 And oConnectionPoint.Y > 0 Then Exit For
                Next
            End If
        End If

        Return oConnectionPoint

    End Function

    ''' <summary>
    ''' Moves segment ends so that two adjacent segments meet. Two lines meet at their extended
    ''' crossing, and a line and an arc meet where the line crosses the arc's full circle. Two arcs,
    ''' or a missing segment, are left alone. Only line endpoints change; the arc itself is never
    ''' modified.
    ''' </summary>
    Private Function Fillet(ByRef ISeg1 As ISegment, ByRef ISeg2 As ISegment, _
            Optional ByVal InDirectionOfLine As Boolean = False) As Boolean
        'This function makes a connection at the intersection of the segments
        'if a true intersection is not possible, returns false and segments are not changed
        'otherwise an intersection point is calculated

        Dim oLine1 As LineSegment
        Dim oLine2 As LineSegment
        Dim oArc1 As RadiusSegment
        Dim oArc2 As RadiusSegment

        Dim bConnection As Boolean
        Dim oISeg(1) As RadiusSegment
        Dim dXCoord As Double
        Dim dYCoord As Double
        Dim bError As Boolean

        'check the segments
        If Not ISeg1 Is Nothing And Not ISeg2 Is Nothing Then
            'check the combo of segments
            If ISeg1.SegmentType = SegmentTypes.Line And _
                    ISeg2.SegmentType = SegmentTypes.Line Then
                oLine1 = ISeg1
                oLine2 = ISeg2
                ' Parallel lines and two vertical lines give no crossing, and both lines then stay
                ' as they were.
                bConnection = GetConnectionPoint(oLine1, oLine2, dXCoord, dYCoord)
                If bConnection Then
                    oLine1.EndX = dXCoord
                    oLine1.EndY = dYCoord
                    oLine2.StartX = dXCoord
                    oLine2.StartY = dYCoord
                End If
            ElseIf (ISeg1.SegmentType = SegmentTypes.Line And _
                    ISeg2.SegmentType = SegmentTypes.Radius) _
                    Or (ISeg1.SegmentType = SegmentTypes.Radius And _
                    ISeg2.SegmentType = SegmentTypes.Line) Then
                If ISeg1.SegmentType = SegmentTypes.Line Then
                    oLine1 = ISeg1
                    oArc1 = ISeg2
                    ' Line then arc: the line's end moves onto the circle, and InDirectionOfLine
                    ' picks which crossing.
                    GetLineRadiusConnection(oLine1, oArc1, InDirectionOfLine)
                Else
                    oLine2 = ISeg2
                    ' Arc then line: GetLineRadiusConnection only moves a line's end, so the line
                    ' is reversed to put its start last. The arc is reversed to start at its old
                    ' end with the opposite sweep (start s + e, sweep -e). StartAngle + EndAngle
                    ' of the reversed arc is then the original start s, the point
                    ' GetLineRadiusConnection measures against when InDirectionOfLine is False.
                    oLine1 = New LineSegment(oLine2.EndX, oLine2.EndY, _
                            oLine2.StartX, oLine2.StartY)
                    oArc1 = ISeg1
                    oArc2 = New RadiusSegment(oArc1.Radius, oArc1.CenterX, oArc1.CenterY,
                            oArc1.StartAngle + oArc1.EndAngle, -oArc1.EndAngle)
                    Call GetLineRadiusConnection(oLine1, oArc2, InDirectionOfLine)
                    ' The result is reversed back, so only the line's original start has moved,
                    ' and the line is handed back through ISeg2.
                    oLine2.StartX = oLine1.EndX
                    oLine2.StartY = oLine1.EndY
                    oLine2.EndX = oLine1.StartX
                    oLine2.EndY = oLine1.StartY
                    ISeg2 = oLine2
                End If
            End If

        End If


    End Function

    ''' <summary>
    ''' Shifts both endpoints by oDist along (sin a, -cos a), which is perpendicular to the
    ''' direction a that GetAngle reports, so length and direction are kept. If GetAngle gives 0 for
    ''' (0,0)-(10,0), an oDist of 2 yields (0,-2)-(10,-2). GetConnectionLoc passes a negated offset,
    ''' so its lines move the other way.
    ''' </summary>
    Private Function OffsetLine(ByVal oLine As LineSegment, ByVal oDist As Single) As LineSegment
        Dim oNewLine As LineSegment
        Dim dAngle As Double
        oNewLine = New LineSegment
        dAngle = GetAngle(oLine)
        oNewLine.StartX = oLine.StartX + (oDist * Math.Sin(dAngle))
        oNewLine.StartY = oLine.StartY - (oDist * Math.Cos(dAngle))
        oNewLine.EndX = oLine.EndX + (oDist * Math.Sin(dAngle))
        oNewLine.EndY = oLine.EndY - (oDist * Math.Cos(dAngle))

        Return oNewLine
    End Function

    ''' <summary>
    ''' Returns a concentric copy whose radius is reduced by Dist, so a negative Dist enlarges it.
    ''' The start angle and sweep are copied unchanged, so the angular span stays the same.
    ''' </summary>
    Private Function OffsetRadius(ByVal oRadius As RadiusSegment, ByVal Dist As Single) As RadiusSegment
        Dim oNewRad As RadiusSegment
        oNewRad = New RadiusSegment
        oNewRad.CenterX = oRadius.CenterX
        oNewRad.CenterY = oRadius.CenterY
        oNewRad.EndAngle = oRadius.EndAngle
        oNewRad.Radius = oRadius.Radius - Dist
        oNewRad.StartAngle = oRadius.StartAngle

        Return oNewRad

    End Function

    ''' <summary>
    ''' Intersects the infinite lines through two segments, writes the crossing to XCoord and
    ''' YCoord, and returns True. Parallel non-vertical lines, and two vertical lines, return False
    ''' without touching the outputs.
    ''' </summary>
    Private Function GetConnectionPoint(ByVal Line1 As LineSegment, ByVal Line2 As LineSegment, ByRef XCoord As Double, ByRef YCoord As Double) As Boolean
        'finds the point at which the two provided segments connect assuming they are 'extended'
        'if an intersection is not possible, returns false and XCoord and YCoord are not changed
        Dim dIntercept, dIntercept2 As Double
        Dim bConnect As Boolean
        Dim bError As Boolean
        Dim dSlope2 As Double
        Dim dSlope As Double

        If Line1.StartX <> Line1.EndX And Line2.StartX <> Line2.EndX Then
            ' For a non-vertical pair the lines are put in the form y = m x + b, with b = y0 - m
            ' x0. For (0,0)-(1,1) and (0,2)-(1,1) this gives m = 1, b = 0 and m = -1, b = 2, so X
            ' = (2 - 0) / (1 + 1) = 1 and Y = 1.
            dSlope = (Line1.EndY - Line1.StartY) / (Line1.EndX - Line1.StartX)
            dSlope2 = (Line2.EndY - Line2.StartY) / (Line2.EndX - Line2.StartX)
            ' The slopes are compared exactly, so slopes that differ by any amount count as
            ' crossing, and near-parallel lines can give a very distant point.
            If dSlope <> dSlope2 Then
                'they aren't parallel, now find the point at which they connect
                dIntercept = (Line1.EndY - Line1.StartY) / (Line1.EndX - Line1.StartX) * -Line1.StartX + Line1.StartY
                dIntercept2 = (Line2.EndY - Line2.StartY) / (Line2.EndX - Line2.StartX) * -Line2.StartX + Line2.StartY
                If Line1.EndX = Line1.StartX Then
                    XCoord = Line1.StartX
                ElseIf Line2.EndX = Line2.StartX Then
                    XCoord = Line2.StartX
                Else
                    XCoord = (dIntercept2 - dIntercept) / (dSlope - dSlope2)
                End If

                If Line1.EndX = Line1.StartX Then
                    YCoord = (dSlope2 * XCoord) + dIntercept2
                Else
                    YCoord = (dSlope * XCoord) + dIntercept
                End If

                bConnect = True
            End If
        ElseIf Line1.StartX <> Line1.EndX Or Line2.StartX <> Line2.EndX Then
            ' When exactly one line is vertical, X is taken from the vertical line. Y follows
            ' along the other line from its start, using the tangent of that line's angle.
            Dim oVertLine As LineSegment
            Dim oNonVertLine As LineSegment
            If Line1.StartX = Line1.EndX Then
                oVertLine = Line1
                oNonVertLine = Line2
            Else
                oNonVertLine = Line1
                oVertLine = Line2
            End If
            ' dSlope holds an angle here, not a slope; its tangent gives the rise per unit of X.
            dSlope = GetAngle(oNonVertLine)
            bConnect = True
            XCoord = oVertLine.StartX
            YCoord = oNonVertLine.StartY + ((XCoord - oNonVertLine.StartX) * Math.Tan(dSlope))
        End If


        If bConnect Then
            Return True
        End If
        Return False
    End Function


    ''' <summary>
    ''' Moves LineSeg's end to where its infinite line meets the full circle of RadiusSeg. It works
    ''' in coordinates relative to the circle centre with the standard line-circle formula. dx, dy
    ''' and dr are the line's direction and length, and D is the cross product of its endpoints. The
    ''' value r² dr² - D² decides between a miss, a tangent and two crossings. A miss leaves the
    ''' line unchanged, and the arc is never changed.
    ''' </summary>
    Private Function GetLineRadiusConnection(ByRef LineSeg As LineSegment, ByRef RadiusSeg As RadiusSegment, Optional ByVal InDirectionOfLine As Boolean = False) As LineSegment

        'This function modifies the line segment passed to find the intersection or tangency with the
        'circle

        Dim dObjectX As Single
        Dim dObjectY As Single
        Dim dCenterX As Single
        Dim dCenterY As Single
        Dim dLineDeltaX As Double
        Dim dLineDeltaY As Double
        Dim dLineD1 As Double
        Dim dLineDR As Double
        Dim sSignDY As Single
        Dim dRadius As Double
        Dim dLineD As Double
        Dim oPoint1 As Point
        Dim oPoint2 As Point

        ' Endpoint coordinates relative to the centre are stored as Single, so they carry single
        ' precision into the Double formula below.
        dObjectX = LineSeg.StartX - RadiusSeg.CenterX
        dObjectY = LineSeg.StartY - RadiusSeg.CenterY

        dCenterX = LineSeg.EndX - RadiusSeg.CenterX
        dCenterY = LineSeg.EndY - RadiusSeg.CenterY

        dLineDeltaX = dCenterX - dObjectX
        dLineDeltaY = dCenterY - dObjectY

        dLineDR = Math.Sqrt(Math.Pow(dLineDeltaX, 2) + Math.Pow(dLineDeltaY, 2))
        dLineD1 = (dObjectX * dCenterY) - (dCenterX * dObjectY)
        dRadius = RadiusSeg.Radius
        ' This is sgn(dy) with zero counted as positive, as the formula needs so that two
        ' crossings come out distinct.
        If dLineDeltaY < 0 Then
            'this is to have the correct sign of DY (either + or -)
            sSignDY = -1
        Else
            sSignDY = 1
        End If

        oPoint1 = New Point
        oPoint2 = New Point
        ' Example: centre (0,0), radius 5 and line (-10,3)-(10,3) give dx = 20, dy = 0, dr = 20
        ' and D = -30 - 30 = -60. The discriminant is 25 * 400 - 3600 = 6400, with square root 80.
        ' The crossings are then x = ±20 * 80 / 400 = ±4 and y = 60 * 20 / 400 = 3.
        dLineD = (Math.Pow(dRadius, 2) * Math.Pow(dLineDR, 2)) - Math.Pow(dLineD1, 2)

        ' Values between -0.75 and 0 are treated as a tangent, so rounding error does not report a
        ' miss for a line that touches the circle.
        If dLineD < 0 And dLineD > -0.75 Then
            'it is slightly less than zero and it should equal zero
            dLineD = 0
        End If

        ' A nearly vertical line (|dx| at most 0.001) is judged by its start X alone. Within 0.001
        ' of the circle's left or right edge it counts as a tangent. Strictly between the edges it
        ' is forced into the two-crossing branch, which recomputes its square root from the raw
        ' values rather than using this 1.
        If Math.Abs(dLineDeltaX) <= 0.001 Then
            If Math.Abs(LineSeg.StartX - (RadiusSeg.CenterX + RadiusSeg.Radius)) < 0.001 Or Math.Abs(LineSeg.StartX - (RadiusSeg.CenterX - RadiusSeg.Radius)) < 0.001 Then
                dLineD = 0
            ElseIf LineSeg.StartX < (RadiusSeg.CenterX + RadiusSeg.Radius) And LineSeg.StartX > (RadiusSeg.CenterX - RadiusSeg.Radius) Then
                dLineD = 1
            End If
        End If

        If dLineD < 0 Then
            'The line is outside the radius
        ElseIf dLineD = 0 Then
            'the line is tangent to the radius
            oPoint1.X = ((dLineD1 * dLineDeltaY) + (sSignDY * dLineDeltaX * Math.Sqrt(dLineD))) / (Math.Pow(dLineDR, 2))
            ' With the discriminant at zero, both formulas collapse to the single foot point (D dy
            ' / dr², -D dx / dr²).
            oPoint1.Y = ((-dLineD1 * dLineDeltaX) + (Math.Abs(dLineDeltaY) * Math.Sqrt(dLineD))) / (Math.Pow(dLineDR, 2))
            ' Join point for tangencies
            LineSeg.EndX = oPoint1.X + RadiusSeg.CenterX
            LineSeg.EndY = oPoint1.Y + RadiusSeg.CenterY

        Else
            'Find both points where they intersect
            oPoint1.X = ((dLineD1 * dLineDeltaY) + (sSignDY * dLineDeltaX * Math.Sqrt((Math.Pow(dRadius, 2) * Math.Pow(dLineDR, 2)) - Math.Pow(dLineD1, 2)))) / (Math.Pow(dLineDR, 2))
            oPoint2.X = ((dLineD1 * dLineDeltaY) - (sSignDY * dLineDeltaX * Math.Sqrt((Math.Pow(dRadius, 2) * Math.Pow(dLineDR, 2)) - Math.Pow(dLineD1, 2)))) / (Math.Pow(dLineDR, 2))
            oPoint1.Y = ((-dLineD1 * dLineDeltaX) + (Math.Abs(dLineDeltaY) * Math.Sqrt((Math.Pow(dRadius, 2) * Math.Pow(dLineDR, 2)) - Math.Pow(dLineD1, 2)))) / (Math.Pow(dLineDR, 2))
            oPoint2.Y = ((-dLineD1 * dLineDeltaX) - (Math.Abs(dLineDeltaY) * Math.Sqrt((Math.Pow(dRadius, 2) * Math.Pow(dLineDR, 2)) - Math.Pow(dLineD1, 2)))) / (Math.Pow(dLineDR, 2))

            'set connecting point 
            Dim dAngLine As Double
            dAngLine = GetAngle(LineSeg)
            Dim dDist1, dDist2 As Double
            Dim dArcStartX, dArcStartY As Double
            ' When InDirectionOfLine is False, the crossing nearer the arc's point at StartAngle +
            ' EndAngle (both taken relative to the centre) is kept. When it is True, the crossing
            ' nearer the line's current end is kept. Ties keep the first crossing.
            If InDirectionOfLine = False Then
                dArcStartX = RadiusSeg.Radius * Math.Cos(RadiusSeg.StartAngle + RadiusSeg.EndAngle)
                dArcStartY = RadiusSeg.Radius * Math.Sin(RadiusSeg.StartAngle + RadiusSeg.EndAngle)
                dDist1 = Math.Sqrt(Math.Pow(dArcStartX - oPoint1.X, 2) + Math.Pow(dArcStartY - oPoint1.Y, 2))
                dDist2 = Math.Sqrt(Math.Pow(dArcStartX - oPoint2.X, 2) + Math.Pow(dArcStartY - oPoint2.Y, 2))
            Else
                dDist1 = Math.Sqrt(Math.Pow(RadiusSeg.CenterX + oPoint1.X - LineSeg.EndX, 2) + Math.Pow(RadiusSeg.CenterY + oPoint1.Y - LineSeg.EndY, 2))
                dDist2 = Math.Sqrt(Math.Pow(RadiusSeg.CenterX + oPoint2.X - LineSeg.EndX, 2) + Math.Pow(RadiusSeg.CenterY + oPoint2.Y - LineSeg.EndY, 2))
            End If

            If dDist1 > dDist2 Then
                LineSeg.EndX = oPoint2.X + RadiusSeg.CenterX
                LineSeg.EndY = oPoint2.Y + RadiusSeg.CenterY
            Else
                LineSeg.EndX = oPoint1.X + RadiusSeg.CenterX
                LineSeg.EndY = oPoint1.Y + RadiusSeg.CenterY
            End If
        End If
    End Function

    ''' <summary>
    ''' Uses the same line-circle math as GetLineRadiusConnection, but without the near-vertical
    ''' override, and returns absolute points instead of moving the line. Two crossings set both
    ''' outputs; a tangent sets only Point1 and leaves Point2 as passed; a miss sets neither.
    ''' TrimSegments relies on the outputs starting as Nothing to tell these cases apart.
    ''' </summary>
    Private Sub GetLineRadiusConnectionPoints(ByVal lineseg As LineSegment, ByVal RadiusSeg As RadiusSegment, ByRef Point1 As Point, ByRef Point2 As Point)
        'same as above, found P1 - intersection point 1 and P2 - potential intersection point 2

        Dim dObjectX As Single
        Dim dObjectY As Single
        Dim dCenterX As Single
        Dim dCenterY As Single
        Dim dLineDeltaX As Double
        Dim dLineDeltaY As Double
        Dim dLineD1 As Double
        Dim dLineDR As Double
        Dim sSignDY As Single
        Dim dRadius As Double
        Dim dLineD As Double

        dObjectX = lineseg.StartX - RadiusSeg.CenterX
        dObjectY = lineseg.StartY - RadiusSeg.CenterY

        dCenterX = lineseg.EndX - RadiusSeg.CenterX
        dCenterY = lineseg.EndY - RadiusSeg.CenterY

        dLineDeltaX = dCenterX - dObjectX
        dLineDeltaY = dCenterY - dObjectY

        dLineDR = Math.Sqrt(dLineDeltaX ^ 2 + dLineDeltaY ^ 2)
        dLineD1 = (dObjectX * dCenterY) - (dCenterX * dObjectY)
        dRadius = RadiusSeg.Radius
        If dLineDeltaY < 0 Then
            'this is to have the correct sign of DY (either + or -)
            sSignDY = -1
        Else
            sSignDY = 1
        End If

        dLineD = (Math.Pow(dRadius, 2) * Math.Pow(dLineDR, 2)) - Math.Pow(dLineD1, 2)

        If dLineD < 0 And dLineD > -0.75 Then
            'it is slightly less than zero and it should equal zero
            dLineD = 0
        End If

        If dLineD < 0 Then
            'The line is outside the radius
        ElseIf dLineD = 0 Then
            'the line is tangent to the radius
            Point1 = New Point
            Point1.X = ((dLineD1 * dLineDeltaY) + (sSignDY * dLineDeltaX * Math.Sqrt(dLineD))) / (Math.Pow(dLineDR, 2))
            Point1.Y = ((-dLineD1 * dLineDeltaX) + (Math.Abs(dLineDeltaY) * Math.Sqrt(dLineD))) / (Math.Pow(dLineDR, 2))
            ' Join point for tangencies
            Point1.X += RadiusSeg.CenterX
            Point1.Y += RadiusSeg.CenterY
        Else
            'Find both points where they intersect
            Point1 = New Point
            Point2 = New Point
            Point1.X = ((dLineD1 * dLineDeltaY) + (sSignDY * dLineDeltaX * Math.Sqrt((Math.Pow(dRadius, 2) * Math.Pow(dLineDR, 2)) - Math.Pow(dLineD1, 2)))) / (Math.Pow(dLineDR, 2))
            Point2.X = ((dLineD1 * dLineDeltaY) - (sSignDY * dLineDeltaX * Math.Sqrt((Math.Pow(dRadius, 2) * Math.Pow(dLineDR, 2)) - Math.Pow(dLineD1, 2)))) / (Math.Pow(dLineDR, 2))
            Point1.Y = ((-dLineD1 * dLineDeltaX) + (Math.Abs(dLineDeltaY) * Math.Sqrt((Math.Pow(dRadius, 2) * Math.Pow(dLineDR, 2)) - Math.Pow(dLineD1, 2)))) / (Math.Pow(dLineDR, 2))
            Point2.Y = ((-dLineD1 * dLineDeltaX) - (Math.Abs(dLineDeltaY) * Math.Sqrt((Math.Pow(dRadius, 2) * Math.Pow(dLineDR, 2)) - Math.Pow(dLineD1, 2)))) / (Math.Pow(dLineDR, 2))
            Point1.X += RadiusSeg.CenterX
            Point1.Y += RadiusSeg.CenterY
            Point2.X += RadiusSeg.CenterX
            Point2.Y += RadiusSeg.CenterY
        End If

    End Sub
    ''' <summary>
    ''' Tests whether a point lies on the segment within 0.0001. It checks the perpendicular
    ''' distance to the infinite line, then that the point lies ahead of the start in the line's
    ''' direction, then that it is no farther from the start than the end is. For (0,0)-(10,0), the
    ''' point (5,0) passes. The point (-5,0) lies on the line but behind the start, so the direction
    ''' check rejects it.
    ''' </summary>
    Private Function IsPointOnLine(ByVal LineSeg As LineSegment, ByVal oPoint As Point) As Boolean
        'Returns true if the point value falls on the line segment.  False if not
        'The values can be equal if needed by modifing the return value.  

        'First check the consistency of the x values between the point in question and the line
        'If the x value of the points is not correct then there is no need to check the y values

        Dim bOut As Boolean = False
        Dim dDistance As Double
        Const dTestValue As Double = 0.0001
        ' A near-vertical line uses the X difference, because its slope would blow up.
        If Math.Abs(LineSeg.EndX - LineSeg.StartX) < dTestValue Then
            dDistance = Math.Abs(LineSeg.EndX - oPoint.X)
        Else
            Dim dSlope As Double
            Dim dIntersect As Double
            dSlope = (LineSeg.EndY - LineSeg.StartY) / (LineSeg.EndX - LineSeg.StartX)
            ' c is the intercept in y = m x + c, and the distance is |y - m x - c| / sqrt(m² + 1).
            dIntersect = ((LineSeg.EndX * LineSeg.StartY) - (LineSeg.StartX * LineSeg.EndY)) / (LineSeg.EndX - LineSeg.StartX)
            dDistance = Math.Abs(oPoint.Y - (dSlope * oPoint.X) - dIntersect) / Math.Sqrt(Math.Pow(dSlope, 2) + 1)
        End If
        If dDistance < dTestValue Then
            'now check to see if the angle direction is right
            Dim dLineAngle As Double
            Dim dPointAngle As Double
            dLineAngle = GetAngle(LineSeg)
            dPointAngle = GetAngle(LineSeg.StartX, LineSeg.StartY, oPoint.X, oPoint.Y)
            ' Directions that differ by almost exactly 2π are the same direction reported at
            ' opposite ends of the angle range.
            If Math.Abs(dLineAngle - dPointAngle) < dTestValue Or Math.Abs(Math.Abs(dLineAngle - dPointAngle) - 2 * Math.PI) < dTestValue Then
                Dim dLineLength As Double
                ' Both lengths are rounded to 6 and then 5 decimals before comparing, so noise
                ' beyond the fifth decimal does not push an end point off the line.
                dLineLength = Math.Sqrt(Math.Pow((LineSeg.StartX - Math.Round(Math.Round(LineSeg.EndX, 6), 5)), 2) + 
                                       Math.Pow((LineSeg.StartY - Math.Round(Math.Round(LineSeg.EndY, 6), 5)), 2))
                Dim dDist As Double
                dDist = Math.Sqrt(Math.Pow((LineSeg.StartX - oPoint.X), 2) + Math.Pow((LineSeg.StartY - oPoint.Y), 2))
                If dDist > -dTestValue Then
                    If Math.Round(Math.Round(dDist, 6), 5) <= Math.Round(Math.Round(dLineLength, 6), 5) + dTestValue Then
                        'point is on the line
                        bOut = True
                    End If
                End If
            Else
                'line angle is off by more than is acceptable and the point is not on the line
                'but this causes problems if only a small amount.

                'we should be checking if this point is at the start of the line
                'so we should calculate the distance between oPoint and LineSeg.start point
                Dim dDist As Double
                ' A point at the start has no defined direction, so it is accepted when it lies
                ' within 0.0001 of the start.
                dDist = Math.Sqrt(Math.Pow((LineSeg.StartX - oPoint.X), 2) + Math.Pow((LineSeg.StartY - oPoint.Y), 2))
                If dDist <= dTestValue Then
                    'point IS on the line
                    bOut = True
                End If
            End If
        End If
        Return bOut
    End Function

    ''' <summary>
    ''' Tests whether a point lies on the arc. Its distance from the centre must equal the radius
    ''' within 0.0001 after rounding to 5 decimals, and its angle must fall within the arc's span.
    ''' </summary>
    Private Function IsPointOnArc(ByVal RadSeg As RadiusSegment, ByVal oPoint As Point) As Boolean
        Dim bOut As Boolean = False
        Dim dDistance As Double
        Const dTestValue As Double = 0.0001
        dDistance = Math.Sqrt(Math.Pow((RadSeg.CenterX - oPoint.X), 2) + Math.Pow((RadSeg.CenterY - oPoint.Y), 2))
        If Math.Abs(Math.Round(Math.Round(dDistance, 6), 5) - Math.Round(Math.Round(RadSeg.Radius, 6), 5)) <= dTestValue Then
            Dim dAngle As Double
            Dim dStart As Double
            Dim dEnd As Double
            dAngle = GetAngle(RadSeg.CenterX, RadSeg.CenterY, oPoint.X, oPoint.Y)
            dStart = RadSeg.StartAngle
            dEnd = RadSeg.EndAngle
            ' A negative sweep is rewritten to run counterclockwise from its other end: start 1.0
            ' with sweep -0.5 becomes start 0.5 with sweep 0.5, covering 0.5 to 1.0.
            If dEnd < 0 Then
                dStart += dEnd
                dEnd = Math.Abs(dEnd)
            End If
            If dStart < 0 Then dStart += 2 * Math.PI
            If Math.Round(Math.Round(dAngle, 6), 5) >= Math.Round(Math.Round(dStart, 6), 5) - dTestValue Then
                If Math.Round(Math.Round(dAngle, 6), 5) <= Math.Round(Math.Round(dStart + dEnd, 6), 5) + dTestValue Then
                    bOut = True
                End If
            Else
                ' The test is retried one turn later for arcs that cross the 2π seam. Start 6.109
                ' (350°) with sweep 0.349 covers up to 6.458. A point at 0.087 (5°) fails the
                ' first test, but 0.087 + 2π = 6.370 passes.
                dAngle += 2 * Math.PI
                If Math.Round(Math.Round(dAngle, 6), 5) >= Math.Round(Math.Round(dStart, 6), 5) - dTestValue Then
                    If Math.Round(Math.Round(dAngle, 6), 5) <= Math.Round(Math.Round(dStart + dEnd, 6), 5) + dTestValue Then
                        bOut = True
                    End If
                End If
            End If
        End If
        Return bOut
    End Function

    ''' <summary>
    ''' Walks the segments as a closed loop, pairing the last with the first. Each adjacent line-arc
    ''' or arc-line pair is trimmed to a shared point where the line crosses the arc's circle.
    ''' Line-line and arc-arc pairs are skipped. It reads LineSeg and RadSeg rather than Seg, so
    ''' those fields must already match Seg's type.
    ''' </summary>
    Private Sub TrimSegments(ByRef oSegs() As CompSegment)
        Dim iCtr As Integer
        Dim oNextSeg As CompSegment
        Dim dAngle As Double
        For iCtr = 0 To oSegs.GetUpperBound(0)
            If iCtr = oSegs.GetUpperBound(0) Then
                oNextSeg = oSegs(0)
            Else
                oNextSeg = oSegs(iCtr + 1)
            End If
            'check for situation where two adjacent segments are on a plane
            'one is a line and the second is an arc.
            'if these two conditions are present then there is no need to adjust those segments becasue
            'connecting these two segments does not require adjustment
            If (oSegs(iCtr).Seg.SegmentType = SegmentTypes.Line And oNextSeg.Seg.SegmentType = SegmentTypes.Radius) Or (oSegs(iCtr).Seg.SegmentType = SegmentTypes.Radius And oNextSeg.Seg.SegmentType = SegmentTypes.Line) Then
                ' Here is where a connection must be made between the line and the arc
                ' There are two possible intersection points and one must be chosen
                ' The plane is a line and an arc connection in a continuous plane
                Dim bStartPoint As Boolean
                Dim oLine As LineSegment
                Dim oArc As RadiusSegment
                Dim oConnectionPoints(1) As Point
                ' bStartPoint is True when the line comes first.
                If oSegs(iCtr).Seg.SegmentType = SegmentTypes.Line Then
                    bStartPoint = True
                    oLine = oSegs(iCtr).LineSeg
                    oArc = oNextSeg.RadSeg
                Else
                    bStartPoint = False
                    oLine = oNextSeg.LineSeg
                    oArc = oSegs(iCtr).RadSeg
                End If
                Dim dLineAngleBeforeTrim As Double
                dLineAngleBeforeTrim = GetAngle(oLine)
                ' Both candidates are taken on the full infinite line and the full circle; the
                ' tests below decide which lie on the actual segments.
                GetLineRadiusConnectionPoints(oLine, oArc, oConnectionPoints(0), oConnectionPoints(1))
                Dim bPointIsOnLine(1) As Boolean
                Dim bPointIsOnArc(1) As Boolean
                Dim oConnectionPoint As Point = Nothing
                ' With two crossings, the values are rounded to 5 decimals so the on-segment tests
                ' see the same numbers the trim will use.
                If Not oConnectionPoints(0) Is Nothing And Not oConnectionPoints(1) Is Nothing Then
                    'remove 6th and 7 digits after decimal if any exist
                    oConnectionPoints(0).X = Math.Round(Math.Round(oConnectionPoints(0).X, 6), 5)
                    oConnectionPoints(0).Y = Math.Round(Math.Round(oConnectionPoints(0).Y, 6), 5)
                    oConnectionPoints(1).X = Math.Round(Math.Round(oConnectionPoints(1).X, 6), 5)
                    oConnectionPoints(1).Y = Math.Round(Math.Round(oConnectionPoints(1).Y, 6), 5)
                    bPointIsOnLine(0) = IsPointOnLine(oLine, oConnectionPoints(0))
                    bPointIsOnLine(1) = IsPointOnLine(oLine, oConnectionPoints(1))
                    bPointIsOnArc(0) = IsPointOnArc(oArc, oConnectionPoints(0))
                    bPointIsOnArc(1) = IsPointOnArc(oArc, oConnectionPoints(1))

                    ' When both points lie on the line, the one that alone lies on the arc is
                    ' taken; if both or neither lie on it, none is chosen. Otherwise the first
                    ' point lying on both line and arc is taken. No match leaves the pair
                    ' untrimmed.
                    If bPointIsOnLine(0) = True And bPointIsOnLine(1) = True Then
                        'both points fall on the line
                        'find out which point is on the arc
                        If bPointIsOnArc(0) = True And bPointIsOnArc(1) = False Then
                            oConnectionPoint = oConnectionPoints(0)
                        ElseIf bPointIsOnArc(0) = False And bPointIsOnArc(1) = True Then
                            oConnectionPoint = oConnectionPoints(1)
                        End If

                    ElseIf bPointIsOnLine(0) = True And bPointIsOnArc(0) = True Then
                        oConnectionPoint = oConnectionPoints(0)
                    ElseIf bPointIsOnLine(1) = True And bPointIsOnArc(1) = True Then
                        oConnectionPoint = oConnectionPoints(1)
                    End If
                ElseIf Not oConnectionPoints(0) Is Nothing Then
                    ' A single candidate is a tangent point and is used without the on-segment
                    ' tests.
                    oConnectionPoint = oConnectionPoints(0)
                ElseIf Not oConnectionPoints(1) Is Nothing Then
                    oConnectionPoint = oConnectionPoints(1)
                End If

                If Not oConnectionPoint Is Nothing Then
                    ' With the line first, the arc keeps its start and its end moves to the point,
                    ' and the line keeps its start and its end moves too. With the arc first, the
                    ' arc's start moves and the line's start is replaced.
                    Call TrimRadiusSegment(oArc, oConnectionPoint, bStartPoint)
                    Call TrimLineSegment(oLine, oConnectionPoint, Not bStartPoint)
                    dAngle = GetAngle(oLine)
                    If oSegs(iCtr).Seg.SegmentType = SegmentTypes.Line Then
                        ' A trimmed line is stored only if its direction changed by less than one
                        ' degree. A point behind the line's start would flip its direction; in
                        ' that case the line keeps its old geometry while the arc is still
                        ' trimmed.
                        If Math.Abs(dAngle - dLineAngleBeforeTrim) < (Math.PI / 180) Then
                            oSegs(iCtr).LineSeg = oLine
                            oSegs(iCtr).Seg = oLine

                        End If
                    Else
                        oSegs(iCtr).RadSeg = oArc
                        oSegs(iCtr).Seg = oArc
                    End If
                    ' The same segment-type test updates the next segment, so whichever member of
                    ' the pair is the line or the arc gets its trimmed shape.
                    If oNextSeg.Seg.SegmentType = SegmentTypes.Line Then
                        If Math.Abs(dAngle - dLineAngleBeforeTrim) < (Math.PI / 180) Then
                            oNextSeg.LineSeg = oLine
                            oNextSeg.Seg = oLine
                        End If
                    Else
                        oNextSeg.RadSeg = oArc
                        oNextSeg.Seg = oArc
                    End If

                End If
            End If
            ' oNextSeg is stored back into its slot. On the last pass that slot is 0, so the first
            ' segment also receives the trim from the closing pair.
            If iCtr = oSegs.GetUpperBound(0) Then
                oSegs(0) = oNextSeg
            Else
                oSegs(iCtr + 1) = oNextSeg
            End If
        Next
    End Sub

    ''' <summary>
    ''' When StartPoint is True the point replaces the line's start; when False it replaces the end.
    ''' A new segment is built and returned through oLine.
    ''' </summary>
    Private Sub TrimLineSegment(ByRef oLine As LineSegment, ByVal oPoint As Point, ByVal StartPoint As Boolean)
        Dim oNewLine As LineSegment
        If StartPoint = True Then
            oNewLine = New LineSegment(oPoint.X, oPoint.Y, oLine.EndX, oLine.EndY)
        Else
            oNewLine = New LineSegment(oLine.StartX, oLine.StartY, oPoint.X, oPoint.Y)
        End If
        oLine = oNewLine
    End Sub

    ''' <summary>
    ''' Cuts an arc at a point on its circle. A negative start is first raised by 2π. StartPoint
    ''' True keeps the start angle and makes the point the new end. StartPoint False keeps the end
    ''' angle (start + sweep) and makes the point the new start.
    ''' </summary>
    Private Sub TrimRadiusSegment(ByRef oRad As RadiusSegment, ByVal oPoint As Point, ByVal StartPoint As Boolean)
        Dim dStartAngle As Double
        Dim dEndAngle As Double
        Dim oNewRadiusSeg As RadiusSegment
        dStartAngle = oRad.StartAngle
        If dStartAngle < 0 Then dStartAngle += (2 * Math.PI)
        dEndAngle = oRad.EndAngle
        Dim dActualEndAngle As Double
        dActualEndAngle = dStartAngle + dEndAngle
        Dim dCurrentAngle As Double
        dCurrentAngle = GetAngle(oRad.CenterX, oRad.CenterY, oPoint.X, oPoint.Y)
        If StartPoint = True Then
            ' For a positive sweep, a point angle behind the start is moved one turn on so the new
            ' sweep stays positive. With start 5.5, a point at 0.5 becomes 0.5 + 2π ≈ 6.783,
            ' giving a sweep of ≈ 1.283.
            If dEndAngle > 0 And (dCurrentAngle - dStartAngle) <= -0.0001 Then
                dCurrentAngle += (2 * Math.PI)
            End If
            dEndAngle = dCurrentAngle - dStartAngle
            oNewRadiusSeg = New RadiusSegment(oRad.Radius, oRad.CenterX, oRad.CenterY, dStartAngle, dEndAngle)
        Else
            ' A point past the end is likewise moved back one turn. Start 0.2 with sweep 1.0 ends
            ' at 1.2, and a point at 0.5 gives start 0.5 and sweep 0.7. Negative sweeps skip both
            ' adjustments.
            If dEndAngle > 0 And (dActualEndAngle - dCurrentAngle) <= -0.0001 Then
                dCurrentAngle -= (2 * Math.PI)
            End If
            dEndAngle = dActualEndAngle - dCurrentAngle
            oNewRadiusSeg = New RadiusSegment(oRad.Radius, oRad.CenterX, oRad.CenterY, dCurrentAngle, dEndAngle)
        End If
        oRad = oNewRadiusSeg
    End Sub

End Class
