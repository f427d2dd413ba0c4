' Geometry helpers for a closed outline made of line and arc segments, where an arc keeps a
' centre, a radius, a start angle and a signed sweep (held in EndAngle, in radians).
' GetConnectionLoc offsets two neighbouring segments and finds where they meet. For line-line and
' line-arc pairs it relies on Fillet, which calls GetConnectionPoint or GetLineRadiusConnection to
' move line endpoints onto the meeting point. For arc-arc pairs it intersects the two circles
' itself. TrimSegments walks the ring of segments and shortens each arc at the point where it
' crosses its neighbouring line, using GetLineRadiusConnectionPoints, IsPointOnLine, IsPointOnArc
' and TrimRadiusSegment.
Option Strict Off
Option Explicit On

Imports System.Math
Imports WeltaRia.ParadigmObjects.ClassLibrary
Imports WeltaRia.ParadigmObjects.clsCrystal
Imports WeltaRia.ParadigmObjects.clsCardinalPoint
Partial Public Class GP12
    Inherits clsGrillePattern

    ''' <summary>
    ''' Returns the corner where the two segments meet once each is moved inward by its own offset.
    ''' Both segments are copied before offsetting, so the segments passed in are not moved, though
    ''' their LineSeg or RadSeg field is filled from Seg. When no meeting point is found, the result
    ''' keeps whatever values a new Point starts with.
    ''' </summary>
    Private Function GetConnectionLoc(ByRef oCompSeg1 As CompSegment, ByRef oCompSeg2 As CompSegment, ByVal CompOffset1 As Single, ByVal CompOffset2 As Single) As Point
        Dim TempLine(1) As LineSegment
        Dim ConnectionLoc As New Point
        Dim oTempRad(1) As RadiusSegment
        Dim TempSeg(1) As ISegment

        ' Sets the typed field to match Seg so the offset code below can read the line or arc
        ' fields directly.
        If oCompSeg1.Seg.SegmentType = SegmentTypes.Line Then

            oCompSeg1.LineSeg = oCompSeg1.Seg
        ElseIf oCompSeg1.Seg.SegmentType = SegmentTypes.Circle Then
            oCompSeg1.RadSeg = oCompSeg1.Seg
        End If
        If oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
            oCompSeg2.LineSeg = oCompSeg2.Seg
        ElseIf oCompSeg2.Seg.SegmentType = SegmentTypes.Circle Then
            oCompSeg2.RadSeg = oCompSeg2.Seg
        End If

        If oCompSeg1.Seg.SegmentType = SegmentTypes.Line Then ' Offset the Component 
            TempLine(0) = OffsetLine(oCompSeg1.LineSeg, -CompOffset1)

            TempSeg(0) = New LineSegment(TempLine(0).StartX, TempLine(0).StartY, TempLine(0).EndX, TempLine(0).EndY)

        Else
            ' The sign of the sweep picks the offset direction. A positive sweep passes the offset
            ' negated, so OffsetRadius makes the radius larger. A negative sweep makes it smaller
            ' by the same amount.
            If oCompSeg1.RadSeg.EndAngle > 0 Then
                oTempRad(0) = OffsetRadius(oCompSeg1.RadSeg, -CompOffset1)
            Else
                oTempRad(0) = OffsetRadius(oCompSeg1.RadSeg, CompOffset1)
            End If

            TempSeg(0) = New RadiusSegment(oTempRad(0).Radius, oTempRad(0).CenterX, oTempRad(0).CenterY, oTempRad(0).StartAngle, oTempRad(0).EndAngle)
        End If

        If oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
            TempLine(1) = OffsetLine(oCompSeg2.LineSeg, -CompOffset2)
            TempSeg(1) = New LineSegment(TempLine(1).StartX, TempLine(1).StartY, TempLine(1).EndX, TempLine(1).EndY)
        Else
            If oCompSeg2.RadSeg.EndAngle > 0 Then
                oTempRad(1) = OffsetRadius(oCompSeg2.RadSeg, -CompOffset2)
            Else
                oTempRad(1) = OffsetRadius(oCompSeg2.RadSeg, CompOffset2)
            End If
            TempSeg(1) = New RadiusSegment(oTempRad(1).Radius, oTempRad(1).CenterX, oTempRad(1).CenterY, oTempRad(1).StartAngle, oTempRad(1).EndAngle)
        End If
        ' Fillet changes the temporary copies in place. A line's end, or the second line's start,
        ' is moved to the meeting point. Two arcs are left as they are and are handled in the
        ' branch further down.
        Fillet(TempSeg(0), TempSeg(1))
        ' With a line first, Fillet has moved that line's end onto the joint. Otherwise, with a
        ' line second, it has moved that line's start onto the joint.
        If TempSeg(0).SegmentType = SegmentTypes.Line Then
            Dim oLine As LineSegment = TempSeg(0)
            ConnectionLoc.X = oLine.EndX
            ConnectionLoc.Y = oLine.EndY
        ElseIf TempSeg(1).SegmentType = SegmentTypes.Line Then
            Dim oLine As LineSegment = TempSeg(1)
            ConnectionLoc.X = oLine.StartX
            ConnectionLoc.Y = oLine.StartY
        Else
            ' Concentric arcs have no crossing to compute, so the start of the first arc is taken
            ' as the joint.
            If oTempRad(0).CenterX = oTempRad(1).CenterX And oTempRad(0).CenterY = oTempRad(1).CenterY Then
                ConnectionLoc.X = oTempRad(0).CenterX + oTempRad(0).Radius * Cos(oTempRad(0).StartAngle)
                ConnectionLoc.Y = oTempRad(0).CenterY + oTempRad(0).Radius * Sin(oTempRad(0).StartAngle)
            Else
                Dim I As Integer


                ' Pass 0 compares the start angles as stored. Pass 1 adds 2π to the first arc's
                ' start and pass 2 adds 2π to the second arc's start, so ends and starts that sit
                ' on opposite sides of the 0/2π seam can still match.
                For I = 0 To 2
                    Dim rad0sa As Double = oTempRad(0).StartAngle
                    If I = 1 Then
                        rad0sa = rad0sa + 2 * PI
                    End If
                    Dim rad1sa As Double = oTempRad(1).StartAngle
                    If I = 2 Then
                        rad1sa = rad1sa + 2 * PI
                    End If

                    ' When the first arc ends within 1/32 radian of where the second begins, the
                    ' first arc's end point is the joint. The next test checks the reverse order
                    ' and takes the first arc's start.
                    If rad0sa + oTempRad(0).EndAngle + 1 / 32 > rad1sa And rad0sa + oTempRad(0).EndAngle - 1 / 32 < rad1sa Then
                        ConnectionLoc.X = oTempRad(0).CenterX + oTempRad(0).Radius * Cos(oTempRad(0).StartAngle + oTempRad(0).EndAngle)
                        ConnectionLoc.Y = oTempRad(0).CenterY + oTempRad(0).Radius * Sin(oTempRad(0).StartAngle + oTempRad(0).EndAngle)

                    ElseIf rad1sa + oTempRad(1).EndAngle + 1 / 32 > rad0sa And rad1sa + oTempRad(1).EndAngle - 1 / 32 < rad0sa Then
                        ConnectionLoc.X = oTempRad(0).CenterX + oTempRad(0).Radius * Cos(oTempRad(0).StartAngle)
                        ConnectionLoc.Y = oTempRad(0).CenterY + oTempRad(0).Radius * Sin(oTempRad(0).StartAngle)
                    Else
                        Dim dist As Double = System.Math.Sqrt(System.Math.Pow(oTempRad(0).CenterX - oTempRad(1).CenterX, 2) + Math.Pow(oTempRad(0).CenterY - oTempRad(1).CenterY, 2))
                        ' Circles that miss each other by no more than 1/32 still connect at the
                        ' point on the first circle facing the second centre. When the gap is
                        ' larger, this pass sets nothing.
                        If dist > oTempRad(0).Radius + oTempRad(1).Radius Then
                            If dist <= oTempRad(0).Radius + oTempRad(1).Radius + 1 / 32 Then
                                Dim angle As Double = GetAngle(oTempRad(0).CenterX, oTempRad(0).CenterY, oTempRad(1).CenterX, oTempRad(1).CenterY)
                                ConnectionLoc.X = oTempRad(0).CenterX + oTempRad(0).Radius * Cos(angle)
                                ConnectionLoc.Y = oTempRad(0).CenterY + oTempRad(0).Radius * Sin(angle)
                            End If
                        ElseIf dist < Abs(oTempRad(0).Radius - oTempRad(1).Radius) Then
                            'no connection
                        Else
                            ' Standard circle-circle intersection. A is the distance from centre 0
                            ' along the centre line to the chord, and B is the half-chord length.
                            ' Example: r0 = r1 = 5 with centres (0,0) and (6,0) gives dist 6, A 3,
                            ' base point (3,0), B 4, and candidates (3,-4) and (3,4).
                            Dim A As Double = (Pow(oTempRad(0).Radius, 2) - Pow(oTempRad(1).Radius, 2) + Pow(dist, 2)) / (2 * dist)
                            Dim connectionPt As New Point
                            connectionPt.X = oTempRad(0).CenterX + A * (oTempRad(1).CenterX - oTempRad(0).CenterX) / dist
                            connectionPt.Y = oTempRad(0).CenterY + A * (oTempRad(1).CenterY - oTempRad(0).CenterY) / dist
                            Dim B As Double = Sqrt(Pow(oTempRad(0).Radius, 2) - Pow(A, 2))
                            Dim Point1 As New Point, Point2 As New Point
                            Point1.X = connectionPt.X + B * (oTempRad(1).CenterY - oTempRad(0).CenterY) / dist
                            Point1.Y = connectionPt.Y - B * (oTempRad(1).CenterX - oTempRad(0).CenterX) / dist
                            Point2.X = connectionPt.X - B * (oTempRad(1).CenterY - oTempRad(0).CenterY) / dist
                            Point2.Y = connectionPt.Y + B * (oTempRad(1).CenterX - oTempRad(0).CenterX) / dist
                            ' P is the first arc's start point. Of the two crossings, the one
                            ' nearer P is kept as the joint.
                            Dim P As New Point
                            P.X = oTempRad(0).CenterX + oTempRad(0).Radius * Cos(oTempRad(0).StartAngle)
                            P.Y = oTempRad(0).CenterY + oTempRad(0).Radius * Sin(oTempRad(0).StartAngle)
                            Dim dist1, dist2 As Double
                            dist1 = Sqrt(Pow(Point1.X - P.X, 2) + Pow(Point1.Y - P.Y, 2))
                            dist2 = Sqrt(Pow(Point2.X - P.X, 2) + Pow(Point2.Y - P.Y, 2))
                            If dist1 < dist2 Then
                                ConnectionLoc.X = Point1.X
                                ConnectionLoc.Y = Point1.Y
                            Else
                                ConnectionLoc.X = Point2.X
                                ConnectionLoc.Y = Point2.Y

                            End If
                        End If
                    End If

                    ' The loop stops as soon as both coordinates are positive. Any other result
                    ' lets the next angle wrap be tried.
                    If ConnectionLoc.X > 0 And ConnectionLoc.Y > 0 Then
                        Exit For
                    End If
                Next

            End If
        End If
        Return ConnectionLoc
    End Function
    ''' <summary>
    ''' Moves line endpoints so adjacent segments meet: a line's end for line-line pairs and for a
    ''' line followed by an arc, and the line's start for an arc followed by a line. Arcs are never
    ''' changed here. Nothing happens when either segment is Nothing or both are arcs.
    ''' </summary>
    Private Function Fillet(ByRef ISeg1 As ISegment, ByRef ISeg2 As ISegment) As Boolean
        Dim oLine1 As LineSegment
        Dim oLine2 As LineSegment
        Dim oRadius1 As RadiusSegment
        Dim oRadius2 As RadiusSegment
        Dim oRadius(1) As RadiusSegment
        Dim CordLoc As Double
        Dim CordCenter As Double
        Dim ConnectionFound As Boolean
        ConnectionFound = False
        If Not ISeg1 Is Nothing Then
            If Not ISeg2 Is Nothing Then
                If ISeg1.SegmentType = SegmentTypes.Line And ISeg2.SegmentType = SegmentTypes.Line Then
                    oLine1 = ISeg1
                    oLine2 = ISeg2
                    ' The infinite lines are intersected, so the first line may be lengthened or
                    ' shortened. CordLoc receives X and CordCenter receives Y.
                    ConnectionFound = GetConnectionPoint(oLine1, oLine2, CordLoc, CordCenter)
                    If ConnectionFound Then
                        oLine1.EndX = CordLoc
                        oLine1.EndY = CordCenter
                        oLine2.StartX = CordLoc
                        oLine2.StartY = CordCenter
                    End If
                ElseIf (ISeg1.SegmentType = SegmentTypes.Line And ISeg2.SegmentType = SegmentTypes.Circle) Or (ISeg1.SegmentType = SegmentTypes.Circle And ISeg2.SegmentType = SegmentTypes.Line) Then
                    If ISeg1.SegmentType = SegmentTypes.Line Then
                        GetLineRadiusConnection(ISeg1, ISeg2)
                    Else
                        ' GetLineRadiusConnection only moves a line's end. The line is therefore
                        ' reversed, and the arc is reversed by starting at its old end and
                        ' negating its sweep, so the line's start becomes the end that gets moved.
                        oLine2 = ISeg2
                        oLine1 = New LineSegment(oLine2.EndX, oLine2.EndY, oLine2.StartX, oLine2.StartY)
                        oRadius2 = ISeg1
                        oRadius1 = New RadiusSegment(oRadius2.Radius, oRadius2.CenterX, oRadius2.CenterY, oRadius2.StartAngle + oRadius2.EndAngle, oRadius2.EndAngle * -1)

                        GetLineRadiusConnection(oLine1, oRadius1)
                        ' Copies the reversed result back in the original direction. The
                        ' intersection becomes the line's start and the original end is kept.
                        oLine2.StartX = oLine1.EndX
                        oLine2.StartY = oLine1.EndY
                        oLine2.EndX = oLine1.StartX
                        oLine2.EndY = oLine1.StartY
                        ISeg2 = oLine2

                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Both endpoints are shifted by the same vector oDist·(sin a, −cos a), where a is the angle
    ''' GetAngle reports for the line. The offset line therefore stays parallel. Example: for a = 0
    ''' and oDist = 2, Y drops by 2 at both ends.
    ''' </summary>
    Private Function OffsetLine(ByVal oLine As LineSegment, ByVal oDist As Single) As LineSegment
        Dim angle As Double
        Dim oNewLine As New LineSegment
        angle = GetAngle(oLine)
        oNewLine.StartX = oLine.StartX + oDist * Sin(angle)
        oNewLine.StartY = oLine.StartY - oDist * Cos(angle)
        oNewLine.EndX = oLine.EndX + oDist * Sin(angle)
        oNewLine.EndY = oLine.EndY - oDist * Cos(angle)
        Return oNewLine
    End Function

    ''' <summary>
    ''' Keeps the centre and both angles and subtracts Dist from the radius. Example: radius 10 with
    ''' Dist −0.5 gives 10.5.
    ''' </summary>
    Private Function OffsetRadius(ByVal oRadius As RadiusSegment, ByVal Dist As Single) As RadiusSegment
        Dim oNewRadius As New RadiusSegment
        oNewRadius.CenterX = oRadius.CenterX
        oNewRadius.CenterY = oRadius.CenterY
        oNewRadius.EndAngle = oRadius.EndAngle
        oNewRadius.Radius = oRadius.Radius - Dist
        oNewRadius.StartAngle = oRadius.StartAngle
        Return oNewRadius
    End Function

    ''' <summary>
    ''' Intersects the two lines as infinite lines and returns True with the point in XCoord and
    ''' YCoord. If the lines are parallel, both vertical or have equal slopes, it reports no
    ''' intersection and the ByRef outputs are left unchanged.
    ''' </summary>
    Private Function GetConnectionPoint(ByVal Line1 As LineSegment, ByVal Line2 As LineSegment, ByRef XCoord As Double, ByRef YCoord As Double) As Boolean
        Dim Intercept1, Intercept2 As Double
        Dim Found As Boolean
        Dim m1, m2 As Double
        If Line1.StartX = Line1.EndX Or Line2.StartX = Line2.EndX Then
            If Not (Line1.StartX = Line1.EndX And Line2.StartX = Line2.EndX) Then
                Dim oLine, oVertLine As LineSegment
                If Line1.StartX = Line1.EndX Then
                    oVertLine = Line1
                    oLine = Line2
                Else
                    oLine = Line1
                    oVertLine = Line2
                End If
                ' One line is vertical, so X is that line's X. Y follows from the other line's
                ' angle through its tangent.
                m1 = GetAngle(oLine)
                Found = True
                XCoord = oVertLine.StartX
                YCoord = oLine.StartY + (XCoord - oLine.StartX) * Tan(m1)
            End If
        Else
            ' Slope-intercept form, with intercepts taken at x = 0. Example: (0,0)-(1,1) and
            ' (0,2)-(2,0) give m1 = 1, m2 = −1, b1 = 0, b2 = 2, so X = (2−0)/(1+1) = 1 and Y = 1.
            m1 = (Line1.EndY - Line1.StartY) / (Line1.EndX - Line1.StartX)
            m2 = (Line2.EndY - Line2.StartY) / (Line2.EndX - Line2.StartX)
            If m1 <> m2 Then
                Intercept1 = (Line1.EndY - Line1.StartY) / (Line1.EndX - Line1.StartX) * (0 - Line1.StartX) + Line1.StartY
                Intercept2 = (Line2.EndY - Line2.StartY) / (Line2.EndX - Line2.StartX) * (0 - Line2.StartX) + Line2.StartY
                If Line1.EndX = Line1.StartX Then
                    XCoord = Line1.StartX
                ElseIf Line2.EndX = Line2.StartX Then
                    XCoord = Line2.StartX
                Else
                    XCoord = (Intercept2 - Intercept1) / (m1 - m2)
                End If
                If Line1.EndX = Line1.StartX Then
                    YCoord = m2 * XCoord + Intercept2
                Else
                    YCoord = m1 * XCoord + Intercept1
                End If
                Found = True
            End If
        End If
        If Found Then
            Return True
        End If
    End Function

    ''' <summary>
    ''' Moves the line's end onto where the infinite line crosses the arc's full circle. The arc's
    ''' sweep is ignored except to choose between the two crossings. When the circle is missed, the
    ''' line is left unchanged.
    ''' </summary>
    Private Function GetLineRadiusConnection(ByRef LineSeg As LineSegment, ByRef RadiusSeg As RadiusSegment, Optional ByVal InDirectionOfLine As Boolean = False) As LineSegment
        Dim X1 As Single
        Dim Y1 As Single
        Dim X2 As Single
        Dim Y2 As Single
        Dim dx As Double
        Dim dy As Double
        Dim dr As Double
        Dim D As Double
        Dim radius As Single
        Dim cardinal As Single
        Dim cardinalPoint, cardinalPoint2 As Point
        Dim disc As Double
        ' Coordinates are shifted so the circle's centre is the origin. X1 through Y2 are Single,
        ' so the shifted values lose precision compared with the Double inputs.
        X1 = LineSeg.StartX - RadiusSeg.CenterX
        Y1 = LineSeg.StartY - RadiusSeg.CenterY
        X2 = LineSeg.EndX - RadiusSeg.CenterX
        Y2 = LineSeg.EndY - RadiusSeg.CenterY
        dx = X2 - X1
        dy = Y2 - Y1
        dr = Sqrt(Pow(dx, 2) + Pow(dy, 2))
        ' D is the cross product of the shifted endpoints. disc = r²·dr² − D² is positive for two
        ' crossings, zero for a tangent and negative for a miss.
        D = X1 * Y2 - X2 * Y1
        radius = RadiusSeg.Radius
        ' The sign of dy, with 0 counted as positive, pairs each X root with its matching Y root
        ' in the formulas below.
        If dy < 0 Then
            cardinal = -1
        Else
            cardinal = 1
        End If
        cardinalPoint = New Point
        cardinalPoint2 = New Point

        disc = Pow(radius, 2) * Pow(dr, 2) - Pow(D, 2)
        ' Small negative discriminants down to −0.75 are treated as tangent. The margin is
        ' absolute, while disc grows with r²·dr².
        If disc < 0 And disc > -3 / 4 Then
            disc = 0
        End If
        ' Near-vertical lines are classified by X alone. A line touching the left or right extreme
        ' of the circle is a tangent, and a line strictly between them is forced into the
        ' two-crossing branch.
        If Abs(dx) <= 0.001 Then
            If Abs(LineSeg.StartX - (RadiusSeg.CenterX + RadiusSeg.Radius)) < 0.001 Or Abs(LineSeg.StartX - (RadiusSeg.CenterX - RadiusSeg.Radius)) < 0.001 Then
                disc = 0
            ElseIf LineSeg.StartX < (RadiusSeg.CenterX + RadiusSeg.Radius) And LineSeg.StartX > (RadiusSeg.CenterX - RadiusSeg.Radius) Then
                disc = 1
            End If
        End If
        If disc < 0 Then
        ElseIf disc = 0 Then
            'Means the line is tangent to the radius
            cardinalPoint.X = (D * dy + cardinal * dx * Sqrt(disc)) / Pow(dr, 2)
            cardinalPoint.Y = (-D * dx + Abs(dy) * Sqrt(disc)) / Pow(dr, 2)


            LineSeg.EndX = cardinalPoint.X + RadiusSeg.CenterX
            LineSeg.EndY = cardinalPoint.Y + RadiusSeg.CenterY

        Else

            ' Example with radius 5 and a line from (−10,3) to (10,3): dx 20, dy 0, dr 20, D −60,
            ' √(disc) 80. The crossings are (4,3) and (−4,3).
            cardinalPoint.X = (D * dy + cardinal * dx * Sqrt(Pow(radius, 2) * Pow(dr, 2) - Pow(D, 2))) / Pow(dr, 2)
            cardinalPoint2.X = (D * dy - cardinal * dx * Sqrt(Pow(radius, 2) * Pow(dr, 2) - Pow(D, 2))) / Pow(dr, 2)
            cardinalPoint.Y = (-D * dx + Abs(dy) * Sqrt(Pow(radius, 2) * Pow(dr, 2) - Pow(D, 2))) / Pow(dr, 2)
            cardinalPoint2.Y = (-D * dx - Abs(dy) * Sqrt(Pow(radius, 2) * Pow(dr, 2) - Pow(D, 2))) / Pow(dr, 2)
            Dim dist1, dist2, arcEndX, arcEndY As Double
            Dim arcAngle As Double = GetAngle(LineSeg)
            ' By default the crossing nearer the arc's end point, at start plus sweep, wins. With
            ' InDirectionOfLine set, the crossing nearer the line's current end wins instead.
            If InDirectionOfLine = False Then

                arcEndX = RadiusSeg.Radius * Cos(RadiusSeg.StartAngle + RadiusSeg.EndAngle)
                arcEndY = RadiusSeg.Radius * Sin(RadiusSeg.StartAngle + RadiusSeg.EndAngle)
                dist1 = Math.Sqrt(System.Math.Pow(arcEndX - cardinalPoint.X, 2) + Math.Pow(arcEndY - cardinalPoint.Y, 2))
                dist2 = Math.Sqrt(System.Math.Pow(arcEndX - cardinalPoint2.X, 2) + Math.Pow(arcEndY - cardinalPoint2.Y, 2))
            Else
                dist1 = Math.Sqrt(System.Math.Pow(RadiusSeg.CenterX + cardinalPoint.X - LineSeg.EndX, 2) + Math.Pow(RadiusSeg.CenterY + cardinalPoint.Y - LineSeg.EndY, 2))
                dist2 = Math.Sqrt(System.Math.Pow(RadiusSeg.CenterX + cardinalPoint2.X - LineSeg.EndX, 2) + Math.Pow(RadiusSeg.CenterY + cardinalPoint2.Y - LineSeg.EndY, 2))

            End If
            If dist1 > dist2 Then
                LineSeg.EndX = cardinalPoint2.X + RadiusSeg.CenterX
                LineSeg.EndY = cardinalPoint2.Y + RadiusSeg.CenterY
            Else
                LineSeg.EndX = cardinalPoint.X + RadiusSeg.CenterX
                LineSeg.EndY = cardinalPoint.Y + RadiusSeg.CenterY
            End If
        End If
    End Function
    ''' <summary>
    ''' Same line-circle formulas as GetLineRadiusConnection, but it returns the crossings in world
    ''' coordinates instead of moving the line. A tangent sets only Point1, and a miss sets neither,
    ''' so callers detect those cases by checking for Nothing. There is no near-vertical special
    ''' case here.
    ''' </summary>
    Private Sub GetLineRadiusConnectionPoints(ByVal lineseg As LineSegment, ByVal RadiusSeg As RadiusSegment, ByRef Point1 As Point, ByRef Point2 As Point)
        Dim X1 As Single
        Dim Y1 As Single
        Dim X2 As Single
        Dim Y2 As Single
        Dim dx As Double
        Dim dy As Double
        Dim dr As Double
        Dim D As Double
        Dim radius As Single
        Dim cardinal As Single
        Dim disc As Double
        X1 = lineseg.StartX - RadiusSeg.CenterX
        Y1 = lineseg.StartY - RadiusSeg.CenterY
        X2 = lineseg.EndX - RadiusSeg.CenterX
        Y2 = lineseg.EndY - RadiusSeg.CenterY
        dx = X2 - X1
        dy = Y2 - Y1
        dr = Sqrt(Pow(dx, 2) + Pow(dy, 2))
        D = X1 * Y2 - X2 * Y1
        radius = RadiusSeg.Radius
        If dy < 0 Then
            cardinal = -1
        Else
            cardinal = 1
        End If
        disc = Pow(radius, 2) * Pow(dr, 2) - Pow(D, 2)
        If disc < 0 And disc > -3 / 4 Then
            disc = 0
        End If
        If disc < 0 Then
        ElseIf disc = 0 Then
            'means the line is tangent to the radius
            Point1 = New Point
            Point1.X = (D * dy + cardinal * dx * Sqrt(disc)) / Pow(dr, 2)
            Point1.Y = (-D * dx + Abs(dy) * Sqrt(disc)) / Pow(dr, 2)

            Point1.X += RadiusSeg.CenterX
            Point1.Y += RadiusSeg.CenterY

        Else
            Point1 = New Point
            Point2 = New Point
            Point1.X = (D * dy + cardinal * dx * Sqrt(Pow(radius, 2) * Pow(dr, 2) - Pow(D, 2))) / Pow(dr, 2)
            Point2.X = (D * dy - cardinal * dx * Sqrt(Pow(radius, 2) * Pow(dr, 2) - Pow(D, 2))) / Pow(dr, 2)
            Point1.Y = (-D * dx + Abs(dy) * Sqrt(Pow(radius, 2) * Pow(dr, 2) - Pow(D, 2))) / Pow(dr, 2)
            Point2.Y = (-D * dx - Abs(dy) * Sqrt(Pow(radius, 2) * Pow(dr, 2) - Pow(D, 2))) / Pow(dr, 2)

            Point1.X += RadiusSeg.CenterX
            Point1.Y += RadiusSeg.CenterY
            Point2.X += RadiusSeg.CenterX
            Point2.Y += RadiusSeg.CenterY
        End If
    End Sub

    ''' <summary>
    ''' Uses a tolerance of 1e-4. It first checks the perpendicular distance to the infinite line,
    ''' then that the point lies from the start in the line's own direction and no farther than the
    ''' line's length. A point in any other direction is accepted only when it sits within the
    ''' tolerance of the start.
    ''' </summary>
    Private Function IsPointOnLine(ByVal LineSeg As LineSegment, ByVal oPoint As Point) As Boolean
        Dim Slope As Double
        Dim YIntercept As Double
        Dim dist As Double
        Dim rtn As Boolean = False
        Dim tolerance As Double = 1 / 10000

        If Abs(LineSeg.EndX - LineSeg.StartX) < tolerance Then
            dist = Abs(LineSeg.EndX - oPoint.X)
        Else
            Slope = (LineSeg.EndY - LineSeg.StartY) / (LineSeg.EndX - LineSeg.StartX)
            YIntercept = (LineSeg.EndX * LineSeg.StartY - LineSeg.StartX * LineSeg.EndY) / (LineSeg.EndX - LineSeg.StartX)
            dist = Abs(oPoint.Y - Slope * oPoint.X - YIntercept) / Math.Sqrt(Math.Pow(Slope, 2) + 1)
        End If

        If dist < tolerance Then
            Dim dist1 As Double
            Dim lineAngle As Double = GetAngle(LineSeg)
            Dim pointAngle As Double = GetAngle(LineSeg.StartX, LineSeg.StartY, oPoint.X, oPoint.Y)
            If Abs(lineAngle - pointAngle) < tolerance Or Abs(Abs(lineAngle - pointAngle) - 2 * Math.PI) < tolerance Then
                ' Lengths are rounded to 6 and then 5 decimals on both sides, so they compare at
                ' the same precision as the intersection points that TrimSegments rounds.
                Dim lineDist As Double = Math.Sqrt(Math.Pow(LineSeg.StartX - Math.Round(Math.Round(LineSeg.EndX, 6), 5), 2) + Math.Pow(LineSeg.StartY - Math.Round(Math.Round(LineSeg.EndY, 6), 5), 2))
                dist1 = Math.Sqrt(Math.Pow(LineSeg.StartX - oPoint.X, 2) + Math.Pow(LineSeg.StartY - oPoint.Y, 2))
                If dist1 > -tolerance Then
                    If Math.Round(Math.Round(dist1, 6), 5) <= Math.Round(Math.Round(lineDist, 6), 5) + tolerance Then
                        rtn = True
                    End If

                End If
            Else
                dist1 = Math.Sqrt(Math.Pow(LineSeg.StartX - oPoint.X, 2) + Math.Pow(LineSeg.StartY - oPoint.Y, 2))
                If dist1 <= tolerance Then
                    rtn = True
                End If

            End If

        End If
        Return rtn

    End Function
    ''' <summary>
    ''' A point counts as on the arc when its rounded distance from the centre matches the rounded
    ''' radius within 1e-4 and its angle falls within the arc's swept range.
    ''' </summary>
    Private Function IsPointOnArc(ByVal RadSeg As RadiusSegment, ByVal oPoint As Point) As Boolean
        Dim dist As Double
        Dim rtn As Boolean = False
        Dim tolerance As Double = 1 / 10000
        dist = Math.Sqrt(Math.Pow(RadSeg.CenterX - oPoint.X, 2) + Math.Pow(RadSeg.CenterY - oPoint.Y, 2))

        If Math.Abs(Math.Round(Math.Round(dist, 6), 5) - Math.Round(Math.Round(RadSeg.Radius, 6), 5)) <= tolerance Then

            Dim angle As Double = GetAngle(RadSeg.CenterX, RadSeg.CenterY, oPoint.X, oPoint.Y)
            Dim startAngle As Double = RadSeg.StartAngle
            Dim sweepAngle As Double = RadSeg.EndAngle
            ' A negative sweep is turned into the same range running forward from its other end,
            ' so the range test can always check ascending bounds.
            If sweepAngle < 0 Then
                startAngle += sweepAngle
                sweepAngle = Math.Abs(sweepAngle)
            End If
            If startAngle < 0 Then startAngle += 2 * Math.PI
            If Math.Round(Math.Round(angle, 6), 5) >= Math.Round(Math.Round(startAngle, 6), 5) - tolerance Then
                If Math.Round(Math.Round(angle, 6), 5) <= Math.Round(Math.Round(startAngle + sweepAngle, 6), 5) + tolerance Then
                    rtn = True
                End If
            Else
                angle += 2 * Math.PI
                If Math.Round(Math.Round(angle, 6), 5) >= Math.Round(Math.Round(startAngle, 6), 5) - tolerance Then
                    If Math.Round(Math.Round(angle, 6), 5) <= Math.Round(Math.Round(startAngle + sweepAngle, 6), 5) + tolerance Then
                        rtn = True
                    End If

                End If
            End If

        End If
        Return rtn

    End Function
    ''' <summary>
    ''' Treats the array as a closed ring, pairing each segment with the next and the last with the
    ''' first. Wherever a line meets an arc, the arc is cut at their crossing. Each entry's LineSeg
    ''' or RadSeg must already match its Seg. A trimmed arc written to the next slot is what the
    ''' following iteration reads.
    ''' </summary>
    Private Sub TrimSegments(ByRef oSegs() As CompSegment)
        Dim oLine As LineSegment
        Dim oRad As RadiusSegment
        Dim index As Integer
        Dim oCompSeg As CompSegment
        Dim lineCellIsFirst As Boolean
        Dim angle1 As Double
        Dim angle2 As Double

        Dim oPoint(1) As Point
        For index = 0 To oSegs.GetUpperBound(0)
            If index = oSegs.GetUpperBound(0) Then
                oCompSeg = oSegs(0)
            Else
                oCompSeg = oSegs(index + 1)
            End If
            If oSegs(index).Seg.SegmentType = SegmentTypes.Line And oCompSeg.Seg.SegmentType = SegmentTypes.Circle Or oSegs(index).Seg.SegmentType = SegmentTypes.Circle And oCompSeg.Seg.SegmentType = SegmentTypes.Line Then
                If oSegs(index).Seg.SegmentType = SegmentTypes.Line Then
                    lineCellIsFirst = True
                    oLine = oSegs(index).LineSeg
                    oRad = oCompSeg.RadSeg
                Else
                    lineCellIsFirst = False
                    oLine = oCompSeg.LineSeg
                    oRad = oSegs(index).RadSeg
                End If
                angle1 = GetAngle(oLine)

                ' Resets both points to Nothing, because GetLineRadiusConnectionPoints leaves
                ' unset points untouched and the tests below rely on Nothing to mean no crossing.
                ReDim oPoint(1)
                GetLineRadiusConnectionPoints(oLine, oRad, oPoint(0), oPoint(1))
                'the following corrects rounding errors with the point values
                Dim pointOnLine(1) As Boolean
                Dim pointOnArc(1) As Boolean
                Dim oIntersectionPoint As Point = Nothing

                ' With two crossings, the one on both the line segment and the arc is kept. When
                ' both or neither qualify, no trim happens. A single tangent point is used without
                ' testing.
                If Not oPoint(0) Is Nothing And Not oPoint(1) Is Nothing Then
                    oPoint(0).X = Math.Round(Math.Round(oPoint(0).X, 6), 5)
                    oPoint(0).Y = Math.Round(Math.Round(oPoint(0).Y, 6), 5)
                    oPoint(1).X = Math.Round(Math.Round(oPoint(1).X, 6), 5)
                    oPoint(1).Y = Math.Round(Math.Round(oPoint(1).Y, 6), 5)

                    pointOnLine(0) = IsPointOnLine(oLine, oPoint(0))
                    pointOnLine(1) = IsPointOnLine(oLine, oPoint(1))

                    pointOnArc(0) = IsPointOnArc(oRad, oPoint(0))
                    pointOnArc(1) = IsPointOnArc(oRad, oPoint(1))

                    If pointOnLine(0) And pointOnLine(1) Then
                        If pointOnArc(0) And Not pointOnArc(1) Then
                            oIntersectionPoint = oPoint(0)
                        ElseIf Not pointOnArc(0) And pointOnArc(1) Then
                            oIntersectionPoint = oPoint(1)
                        End If
                        'this configuration should not occur (that the line is within the bounds of the arc
                        'but the points are outside.  Therefore the following assumes it is the correct point
                    ElseIf pointOnLine(0) And pointOnArc(0) Then
                        oIntersectionPoint = oPoint(0)
                    ElseIf pointOnLine(1) And pointOnArc(1) Then
                        oIntersectionPoint = oPoint(1)
                    End If
                ElseIf Not oPoint(0) Is Nothing Then
                    oIntersectionPoint = oPoint(0)
                ElseIf Not oPoint(1) Is Nothing Then
                    oIntersectionPoint = oPoint(1)
                End If

                If Not oIntersectionPoint Is Nothing Then
                    ' lineCellIsFirst is passed as StartPoint. With the line first, the arc keeps
                    ' its start angle and ends at the crossing. With the arc first, it keeps its
                    ' end and begins at the crossing.
                    TrimRadiusSegment(oRad, oIntersectionPoint, lineCellIsFirst)
                    angle2 = GetAngle(oLine)
                    ' The line is stored back only if its angle moved by less than one degree
                    ' (π/180). Seg and the typed field are always updated together so later code
                    ' sees the same segment.
                    If oSegs(index).Seg.SegmentType = SegmentTypes.Line Then
                        If Math.Abs(angle2 - angle1) < PI / 180 Then
                            oSegs(index).LineSeg = oLine
                            oSegs(index).Seg = oLine
                        End If

                    Else
                        oSegs(index).RadSeg = oRad
                        oSegs(index).Seg = oRad

                    End If
                    If oCompSeg.Seg.SegmentType = SegmentTypes.Line Then
                        If Math.Abs(angle2 - angle1) < PI / 180 Then
                            oCompSeg.LineSeg = oLine
                            oCompSeg.Seg = oLine
                        End If
                    Else
                        oCompSeg.RadSeg = oRad
                        oCompSeg.Seg = oRad
                    End If
                End If

            End If

            oSegs(index) = oSegs(index)
            ' oCompSeg is a local copy taken from the next slot, so it is written back there,
            ' wrapping to slot 0 for the last entry.
            If index = oSegs.GetUpperBound(0) Then
                oSegs(0) = oCompSeg
            Else
                oSegs(index + 1) = oCompSeg
            End If


        Next
    End Sub

    ''' <summary>
    ''' Returns through oLine a new line that starts at oPoint when StartPoint is True, or ends at
    ''' oPoint when it is False. The other endpoint is kept.
    ''' </summary>
    Private Sub TrimLineSegment(ByRef oLine As LineSegment, ByVal oPoint As Point, ByVal StartPoint As Boolean)
        Dim oTempLine As LineSegment

        If StartPoint Then
            'points are returned in the order of the arc
            oTempLine = New LineSegment(oPoint.X, oPoint.Y, oLine.EndX, oLine.EndY)
        Else
            oTempLine = New LineSegment(oLine.StartX, oLine.StartY, oPoint.X, oPoint.Y)
        End If
        oLine = oTempLine


    End Sub
    ''' <summary>
    ''' Builds a new arc on the same circle. StartPoint True keeps the start angle and ends the arc
    ''' at oPoint. StartPoint False keeps the end angle and begins the arc at oPoint. A negative
    ''' start angle is first raised by 2π.
    ''' </summary>
    Private Sub TrimRadiusSegment(ByRef oRad As RadiusSegment, ByVal oPoint As Point, ByVal StartPoint As Boolean)
        Dim startAngle As Double
        Dim endAngle As Double
        Dim sweepAngle As Double
        Dim pointAngle As Double
        Dim oTempRad As RadiusSegment
        startAngle = oRad.StartAngle
        If startAngle < 0 Then
            startAngle += 2 * Math.PI
        End If
        sweepAngle = oRad.EndAngle
        endAngle = startAngle + sweepAngle
        pointAngle = GetAngle(oRad.CenterX, oRad.CenterY, oPoint.X, oPoint.Y)
        If Not StartPoint Then
            ' For a positive sweep, a point angle beyond the end is moved one turn lower so the
            ' new start comes before the end. Example: start 0.5 and sweep 1.0 give end 1.5, and a
            ' point at 6.0 becomes −0.283, giving sweep 1.783.
            If sweepAngle > 0 And endAngle - pointAngle <= -0.0001 Then
                pointAngle = pointAngle - 2 * Math.PI
            End If
            sweepAngle = endAngle - pointAngle

            oTempRad = New RadiusSegment(oRad.Radius, oRad.CenterX, oRad.CenterY, pointAngle, sweepAngle)
        Else
            ' For a positive sweep, a point angle below the start is moved one turn higher.
            ' Example: start 5.5 with a point at 0.1 becomes 6.383, giving sweep 0.883.
            If sweepAngle > 0 And pointAngle - startAngle <= -0.0001 Then
                pointAngle = pointAngle + 2 * Math.PI
            End If
            sweepAngle = pointAngle - startAngle

            oTempRad = New RadiusSegment(oRad.Radius, oRad.CenterX, oRad.CenterY, startAngle, sweepAngle)
        End If
        oRad = oTempRad
    End Sub

End Class
