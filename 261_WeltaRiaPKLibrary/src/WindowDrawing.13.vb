Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Math
Imports PK1
Imports PK2
Imports WeltaRia.Interface.DataAccessInterface
Imports WeltaRia.Interface.Interface
Imports WeltaRia.PKInterface.PKDrawing
Imports PK0
Imports PK150
Imports PK3

Partial Public Class WindowDrawing
    Inherits GeneratedScript_Drawing

#Region "Component Connection Methods"
    ''' <summary>
    ''' Returns the point where the two component paths meet after each segment is offset by
    ''' CompOffset1 or CompOffset2. When no branch sets a point, the result stays as created by New
    ''' Point. Both CompSegments are ByRef because their LineSeg or RadSeg member is filled in here.
    ''' </summary>
    Private Function GetConnectionLoc(ByRef oCompSeg1 As CompSegment, ByRef oCompSeg2 As CompSegment, ByVal CompOffset1 As Single, ByVal CompOffset2 As Single) As Point
        ' Function to find the intersection of two ComponentSegments (objects that have both a segment and the associated component)
        'This function offsets each segment (line or arc), then fillets them (same as section fillet), then gets the intersection
        ' point and returns this point

        Dim oSegmentsLine(1) As LineSegment
        Dim oCompLoc As Point
        Dim oSegmentsRadius(1) As RadiusSegment
        Dim oSegments(1) As ISegment
        oCompLoc = New Point

        'Set member LineSegments and RadiusSegments of the ComponentSegments used in this function
        If oCompSeg1.Seg.SegmentType = SegmentTypes.Line Then
            oCompSeg1.LineSeg = oCompSeg1.Seg
        ElseIf oCompSeg1.Seg.SegmentType = SegmentTypes.Arc Then
            oCompSeg1.RadSeg = oCompSeg1.Seg
        End If
        If oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
            oCompSeg2.LineSeg = oCompSeg2.Seg
        ElseIf oCompSeg2.Seg.SegmentType = SegmentTypes.Arc Then
            oCompSeg2.RadSeg = oCompSeg2.Seg
        End If

        'Offset the two line segments or the single  radius segment representing the components
        If oCompSeg1.Seg.SegmentType = SegmentTypes.Line Then
            oSegmentsLine(0) = OffsetLine(oCompSeg1.LineSeg, -CompOffset1)
            oSegments(0) = New LineSegment(oSegmentsLine(0).StartX, oSegmentsLine(0).StartY, oSegmentsLine(0).EndX,
                                           oSegmentsLine(0).EndY)

        Else
            ' EndAngle acts as the signed sweep (the arc ends at StartAngle + EndAngle), so the
            ' offset sign follows the sweep direction. A positive sweep grows the radius by
            ' CompOffset1 and a negative sweep shrinks it.
            If oCompSeg1.RadSeg.EndAngle > 0 Then
                oSegmentsRadius(0) = OffsetRadius(oCompSeg1.RadSeg, -CompOffset1)
            Else
                oSegmentsRadius(0) = OffsetRadius(oCompSeg1.RadSeg, CompOffset1)
            End If
            ' The arc-arc branches below read oSegmentsRadius, not oSegments, and only the copies
            ' in oSegments are handed to Fillet.
            oSegments(0) = New RadiusSegment(oSegmentsRadius(0).Radius, oSegmentsRadius(0).CenterX,
                                             oSegmentsRadius(0).CenterY, oSegmentsRadius(0).StartAngle,
                                             oSegmentsRadius(0).EndAngle)
        End If


        If oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
            oSegmentsLine(1) = OffsetLine(oCompSeg2.LineSeg, -CompOffset2)
            oSegments(1) = New LineSegment(oSegmentsLine(1).StartX, oSegmentsLine(1).StartY, oSegmentsLine(1).EndX,
                                           oSegmentsLine(1).EndY)
        Else
            If oCompSeg2.RadSeg.EndAngle > 0 Then
                oSegmentsRadius(1) = OffsetRadius(oCompSeg2.RadSeg, -CompOffset2)
            Else
                oSegmentsRadius(1) = OffsetRadius(oCompSeg2.RadSeg, CompOffset2)
            End If

            oSegments(1) = New RadiusSegment(oSegmentsRadius(1).Radius, oSegmentsRadius(1).CenterX,
                                             oSegmentsRadius(1).CenterY, oSegmentsRadius(1).StartAngle,
                                             oSegmentsRadius(1).EndAngle)
        End If
        'Get Connection Point
        Fillet(oSegments(0), oSegments(1))

        ' When a joint is found, Fillet moves a first line's end onto it, so for line-line and
        ' line-arc pairs that end is the connection point.
        If oSegments(0).SegmentType = SegmentTypes.Line Then
            Dim oLine As LineSegment
            oLine = oSegments(0)
            oCompLoc.X = oLine.EndX
            oCompLoc.Y = oLine.EndY
        ElseIf oSegments(1).SegmentType = SegmentTypes.Line Then
            Dim oLine As LineSegment
            oLine = oSegments(1)
            oCompLoc.X = oLine.StartX
            oCompLoc.Y = oLine.StartY
        ElseIf oSegmentsRadius(0).CenterX = oSegmentsRadius(1).CenterX And
               oSegmentsRadius(0).CenterY = oSegmentsRadius(1).CenterY Then
            ' For concentric arcs, the start of the first offset arc is used.
            oCompLoc.X = oSegmentsRadius(0).CenterX +
                         oSegmentsRadius(0).Radius *
                         Cos(oSegmentsRadius(0).StartAngle)
            oCompLoc.Y = oSegmentsRadius(0).CenterY +
                         oSegmentsRadius(0).Radius *
                         Sin(oSegmentsRadius(0).StartAngle)
        Else
            Dim dShift As Double
            Dim i As Integer
            ' The three passes compare arc ends with start angles with no shift, then with the
            ' first start shifted by 2*pi, then with the second start shifted by 2*pi, so a joint
            ' across the 0/2*pi wrap still matches. Example: start 5.5 with sweep 1.0 ends at 6.5,
            ' and a second start of 0.22 becomes 6.503 in the third pass, within the 1/32 radian
            ' tolerance.
            For i = 0 To 2
                dShift = oSegmentsRadius(0).StartAngle
                If i = 1 Then dShift = dShift + (pi * 2)
                Dim dShift1 As Double
                dShift1 = oSegmentsRadius(1).StartAngle
                If i = 2 Then dShift1 = dShift1 + (pi * 2)

                If dShift + oSegmentsRadius(0).EndAngle + 1 / 32 > dShift1 _
                        And dShift + oSegmentsRadius(0).EndAngle - 1 / 32 < dShift1 Then
                    oCompLoc.X =
                        oSegmentsRadius(0).CenterX +
                        oSegmentsRadius(0).Radius *
                        Cos(oSegmentsRadius(0).StartAngle +
                            oSegmentsRadius(0).EndAngle)
                    oCompLoc.Y =
                        oSegmentsRadius(0).CenterY +
                        oSegmentsRadius(0).Radius *
                        Sin(oSegmentsRadius(0).StartAngle +
                            oSegmentsRadius(0).EndAngle)
                ElseIf dShift1 + oSegmentsRadius(1).EndAngle + 1 / 32 > dShift _
                        And dShift1 + oSegmentsRadius(1).EndAngle - 1 / 32 < dShift Then
                    oCompLoc.X = oSegmentsRadius(0).CenterX +
                                 oSegmentsRadius(0).Radius *
                                 Cos(oSegmentsRadius(0).StartAngle)
                    oCompLoc.Y = oSegmentsRadius(0).CenterY +
                                 oSegmentsRadius(0).Radius *
                                 Sin(oSegmentsRadius(0).StartAngle)
                Else
                    Dim HyDist As Double
                    HyDist = Sqrt((oSegmentsRadius(0).CenterX - oSegmentsRadius(1).CenterX) ^ 2 +
                                  (oSegmentsRadius(0).CenterY - oSegmentsRadius(1).CenterY) ^ 2)
                    ' HyDist is never zero inside this loop, because exactly equal centers were
                    ' handled before it.
                    If HyDist > oSegmentsRadius(0).Radius + oSegmentsRadius(1).Radius Then
                        ' Circles that are no more than 1/32 apart beyond touching count as
                        ' touching, and the point is taken on the first circle facing the second
                        ' center. Farther apart, this pass sets nothing.
                        If Not HyDist > oSegmentsRadius(0).Radius + oSegmentsRadius(1).Radius + 1.0F / 32 Then
                            Dim dang As Double
                            dang = GetAngle(oSegmentsRadius(0).CenterX, oSegmentsRadius(0).CenterY,
                                            oSegmentsRadius(1).CenterX, oSegmentsRadius(1).CenterY)
                            oCompLoc.X = oSegmentsRadius(0).CenterX + oSegmentsRadius(0).Radius * Cos(dang)
                            oCompLoc.Y = oSegmentsRadius(0).CenterY + oSegmentsRadius(0).Radius * Sin(dang)
                        End If
                    Else
                        ' When one circle lies inside the other (HyDist below the radius
                        ' difference), this pass gives no point.
                        If Not HyDist < Abs(oSegmentsRadius(0).Radius - oSegmentsRadius(1).Radius) Then
                            Dim F1 As Double
                            ' F1 is the distance from the first center to the chord joining the
                            ' two crossings, and F3 is half that chord. Example: radii 5 and 5
                            ' with centers (0,0) and (6,0) give F1 = 3, F3 = 4, oPInt (3,0), OP2
                            ' (3,-4) and OP12 (3,4).
                            F1 = (oSegmentsRadius(0).Radius ^ 2 - oSegmentsRadius(1).Radius ^ 2 + HyDist ^ 2) / (2 * HyDist)
                            Dim F3 As Double
                            Dim OP2, oPInt As Point

                            oPInt = New Point
                            oPInt.X = oSegmentsRadius(0).CenterX + F1 * (oSegmentsRadius(1).CenterX - oSegmentsRadius(0).CenterX) / HyDist
                            oPInt.Y = oSegmentsRadius(0).CenterY + F1 * (oSegmentsRadius(1).CenterY - oSegmentsRadius(0).CenterY) / HyDist
                            F3 = Sqrt(oSegmentsRadius(0).Radius ^ 2 - F1 ^ 2)
                            OP2 = New Point
                            Dim OP12 As Point
                            OP12 = New Point
                            OP2.X = oPInt.X + F3 * (oSegmentsRadius(1).CenterY - oSegmentsRadius(0).CenterY) / HyDist
                            OP2.Y = oPInt.Y - F3 * (oSegmentsRadius(1).CenterX - oSegmentsRadius(0).CenterX) / HyDist
                            OP12.X = oPInt.X - F3 * (oSegmentsRadius(1).CenterY - oSegmentsRadius(0).CenterY) / HyDist
                            OP12.Y = oPInt.Y + F3 * (oSegmentsRadius(1).CenterX - oSegmentsRadius(0).CenterX) / HyDist
                            Dim oBegPoint As Point
                            oBegPoint = New Point
                            oBegPoint.X = oSegmentsRadius(0).CenterX + oSegmentsRadius(0).Radius * Cos(oSegmentsRadius(0).StartAngle)
                            oBegPoint.Y = oSegmentsRadius(0).CenterY + oSegmentsRadius(0).Radius * Sin(oSegmentsRadius(0).StartAngle)

                            Dim HyDist1 As Double
                            Dim HyDist2 As Double
                            HyDist1 = Sqrt((OP2.X - oBegPoint.X) ^ 2 + (OP2.Y - oBegPoint.Y) ^ 2)
                            HyDist2 = Sqrt((OP12.X - oBegPoint.X) ^ 2 + (OP12.Y - oBegPoint.Y) ^ 2)

                            ' Of the two crossings, the one nearer the first arc's start point is
                            ' kept.
                            If HyDist1 < HyDist2 Then
                                oCompLoc.X = OP2.X
                                oCompLoc.Y = OP2.Y
                            Else
                                oCompLoc.X = OP12.X
                                oCompLoc.Y = OP12.Y
                            End If
                        End If
                    End If
                End If
                ' A point counts as found only when both coordinates are positive. Otherwise the
                ' next pass runs and may overwrite it.
                If oCompLoc.X > 0 And oCompLoc.Y > 0 Then Exit For
            Next i
        End If
        Return oCompLoc

    End Function


    Private Function Fillet(ByRef ISeg1 As ISegment, ByRef ISeg2 As ISegment) As Boolean
        Dim bSucceeded, bReturn As Boolean
        Dim oLineSegment1, oLineSegment2, oTempLine As LineSegment
        Dim oRSeg1, oRSeg2, oTempSeg As RadiusSegment
        Dim oRSeg(1) As RadiusSegment

        ' Two arcs, or either segment being Nothing, leave both segments unchanged;
        ' GetConnectionLoc handles arc pairs itself.
        If Not ISeg1 Is Nothing And Not ISeg2 Is Nothing Then
            If ISeg1.SegmentType = SegmentTypes.Line And ISeg2.SegmentType = SegmentTypes.Line Then
                oLineSegment1 = ISeg1
                oLineSegment2 = ISeg2
                Dim dX, dY As Double
                bSucceeded = GetConnectionPoint(oLineSegment1, oLineSegment2, dX, dY)
                If bSucceeded Then
                    ' The first line now ends at the intersection and the second starts there, so
                    ' they meet at one corner. Parallel or doubly vertical lines leave both
                    ' unchanged.
                    oLineSegment1.EndX = dX
                    oLineSegment1.EndY = dY
                    oLineSegment2.StartX = dX
                    oLineSegment2.StartY = dY
                End If
            ElseIf (ISeg1.SegmentType = SegmentTypes.Line And ISeg2.SegmentType = SegmentTypes.Arc) Or
                   (ISeg1.SegmentType = SegmentTypes.Arc And ISeg2.SegmentType = SegmentTypes.Line) Then
                If ISeg1.SegmentType = SegmentTypes.Line Then
                    GetLineRadiusConnection(ISeg1, ISeg2)
                Else
                    oLineSegment2 = ISeg2
                    ' An arc followed by a line is turned into a line followed by an arc by
                    ' reversing both, since GetLineRadiusConnection only moves a line's end.
                    oLineSegment1 = New LineSegment(oLineSegment2.EndX, oLineSegment2.EndY, oLineSegment2.StartX,
                                                    oLineSegment2.StartY)
                    oRSeg2 = ISeg1
                    ' Reversing moves the arc's start to its old end and negates the sweep. For
                    ' example, start 1.0 with sweep 0.5 becomes start 1.5 with sweep -0.5.
                    oRSeg1 = New RadiusSegment(oRSeg2.Radius, oRSeg2.CenterX, oRSeg2.CenterY, oRSeg2.StartAngle + oRSeg2.EndAngle, -oRSeg2.EndAngle)
                    GetLineRadiusConnection(oLineSegment1, oRSeg1)
                    ' The reversed line's moved end becomes the original line's start, which is
                    ' the corner shared with the arc.
                    oLineSegment2.StartX = oLineSegment1.EndX
                    oLineSegment2.StartY = oLineSegment1.EndY
                    oLineSegment2.EndX = oLineSegment1.StartX
                    oLineSegment2.EndY = oLineSegment1.StartY
                    ISeg2 = oLineSegment2

                End If
            End If
        End If
        Return bReturn
    End Function

    Private Function OffsetLine(ByVal oLine As LineSegment, ByVal oDist As Single) As LineSegment
        Dim oNewLine As LineSegment
        Dim dAng As Double
        oNewLine = New LineSegment
        dAng = GetAngle(oLine)
        ' Both endpoints move by the same vector (oDist*Sin, -oDist*Cos), whose length is
        ' Abs(oDist), so the line keeps its length and direction. Example: if GetAngle returns 0
        ' and oDist is 2, both ends shift by (0, -2).
        oNewLine.StartX = oLine.StartX + oDist * Sin(dAng)
        oNewLine.StartY = oLine.StartY - oDist * Cos(dAng)
        oNewLine.EndX = oLine.EndX + oDist * Sin(dAng)
        oNewLine.EndY = oLine.EndY - oDist * Cos(dAng)
        Return oNewLine
    End Function

    Private Function OffsetRadius(ByVal oRadius As RadiusSegment, ByVal Dist As Single) As RadiusSegment
        Dim oNewRad As RadiusSegment

        oNewRad = New RadiusSegment
        oNewRad.CenterX = oRadius.CenterX
        oNewRad.CenterY = oRadius.CenterY
        oNewRad.EndAngle = oRadius.EndAngle
        ' A positive Dist shrinks the radius and a negative one grows it, while the center and
        ' angles are kept. Example: radius 10 with Dist 2 gives 8.
        oNewRad.Radius = oRadius.Radius - Dist
        oNewRad.StartAngle = oRadius.StartAngle

        Return oNewRad
    End Function

    ''' <summary>
    ''' Finds the intersection of the two infinite lines through the segments, not of the segments
    ''' themselves. Returns True only when a point was written.
    ''' </summary>
    Private Function GetConnectionPoint(ByVal Line1 As LineSegment, ByVal Line2 As LineSegment, _
                                        ByRef XCoord As Double, ByRef YCoord As Double) As Boolean
        Dim A As Double
        Dim B As Double
        Dim bSucceeded, bReturnVal As Boolean
        Dim dSlope1, dslope2 As Double
        ' A vertical line has no finite slope, so X comes from the vertical line and Y from the
        ' other line's angle. If both lines are vertical, False is returned and XCoord and YCoord
        ' are untouched.
        If Line1.StartX = Line1.EndX Or Line2.StartX = Line2.EndX Then
            If (Line1.StartX = Line1.EndX) And (Line2.StartX = Line2.EndX) Then
                'the procedure cannot handle the special case where both are vertical
            Else
                Dim oVLine, oLine2 As LineSegment
                If Line1.StartX = Line1.EndX Then
                    oVLine = Line1
                    oLine2 = Line2
                Else
                    oLine2 = Line1
                    oVLine = Line2
                End If

                Dim dang As Double
                dang = GetAngle(oLine2)
                bSucceeded = True
                XCoord = oVLine.StartX
                YCoord = oLine2.StartY + (XCoord - oLine2.StartX) * Tan(dang)
            End If
        Else

            dSlope1 = (Line1.EndY - Line1.StartY) / (Line1.EndX - Line1.StartX)
            dslope2 = (Line2.EndY - Line2.StartY) / (Line2.EndX - Line2.StartX)
            ' Equal slopes mean parallel or coincident lines, so no point is set and False is
            ' returned.
            If dSlope1 <> dslope2 Then
                ' A and B are the Y intercepts at x = 0. Example: (0,0)-(2,2) has slope 1 and A =
                ' 0, and (0,4)-(4,0) has slope -1 and B = 4, giving X = (4 - 0) / (1 + 1) = 2 and
                ' Y = 2.
                A = (Line1.EndY - Line1.StartY) /
                    (Line1.EndX - Line1.StartX) *
                    (-Line1.StartX) + Line1.StartY
                B = (Line2.EndY - Line2.StartY) /
                    (Line2.EndX - Line2.StartX) *
                    (-Line2.StartX) + Line2.StartY
                If Line1.EndX = Line1.StartX Then
                    XCoord = Line1.StartX
                ElseIf Line2.EndX = Line2.StartX Then
                    XCoord = Line2.StartX
                Else
                    XCoord = (B - A) / (dSlope1 - dslope2)
                End If
                If Line1.EndX = Line1.StartX Then
                    YCoord = dslope2 * XCoord + B
                Else
                    YCoord = dSlope1 * XCoord + A
                End If

                bSucceeded = True
            End If
        End If
        If bSucceeded Then Return True Else Return bReturnVal
    End Function

    ''' <summary>
    ''' Moves LineSeg's end onto the circle of RadiusSeg; its start is never changed. Only the full
    ''' circle is tested, not whether the point lies within the arc's sweep.
    ''' </summary>
    Private Function GetLineRadiusConnection(ByRef LineSeg As LineSegment,
                                             ByRef RadiusSeg As RadiusSegment, _
                                             Optional ByVal InDirectionOfLine As Boolean = False) As LineSegment
        'added some new code to account for situations where the line's start is in or is tangent
        'to the radius. The original code was only looking at where the line intersected the radius.

        ' StartX
        ' StartY  1,2
        ' EndX
        ' EndY    3,4
        Dim H, h1, h2, rr, sn, ss, sss, Y3 As Double
        ' These relative coordinates are Single, so they are rounded to single precision before
        ' the Double arithmetic.
        Dim X1, X2, Y1, Y2 As Single
        Dim LineSegReturn As LineSegment
        Dim Point1, Point2 As Point
        Dim sgn, Radius As Single

        ' Coordinates are taken relative to the arc center, so the formulas below work with a
        ' circle centred at the origin.
        X2 = LineSeg.StartX - RadiusSeg.CenterX
        Y2 = LineSeg.StartY - RadiusSeg.CenterY

        X1 = LineSeg.EndX - RadiusSeg.CenterX
        Y1 = LineSeg.EndY - RadiusSeg.CenterY

        h1 = X1 - X2
        h2 = Y1 - Y2
        ' sss is the line's length, and every point formula divides by its square, so the line
        ' must have nonzero length.
        sss = Sqrt(Pow(h1, 2) + Pow(h2, 2))

        ' ss is the cross product of the start and end points relative to the center, so Abs(ss) /
        ' sss is the distance from the center to the line.
        ss = X2 * Y1 - X1 * Y2

        Radius = RadiusSeg.Radius

        ' sgn carries the sign of h2 into the X term, while the Y term uses Abs(h2), so the X and
        ' Y roots pair up into real crossings. A horizontal line (h2 = 0) counts as positive.
        If h2 < 0 Then
            sgn = -1
        Else
            sgn = 1
        End If

        Point1 = New Point
        Point2 = New Point

        ' Example: a circle of radius 5 and a line from (-10, 3) to (10, 3) relative to the center
        ' give h1 = 20, h2 = 0, sss = 20, ss = -60 and rr = 25*400 - 3600 = 6400. The root 80
        ' yields Point1 (4, 3) and Point2 (-4, 3).
        rr = Pow(Radius, 2) * Pow(sss, 2) - Pow(ss, 2)

        ' this mess of a conditional statement below was added later to take into account the special case
        ' where the line segment's start point lies in or on the radius, a case which the old code could not handle.
        ' cases that alter the value of rr are the following:
        ' 1) rr was set to 0 If the line's start X lies on the radius center + the radius or the
        ' radius center - the radius
        If rr < 0 And rr > -0.75 Then
            ' The -0.75 tolerance applies to rr itself, which grows with the fourth power of the
            ' coordinates, so it is not a fixed distance.
            rr = 0
        End If
        ' 2) rr was set to 1 If the line's start X lies between the radius center + the radius and
        ' the radius center - the radius. This case only applies if the line is vertical, because
        ' otherwise we could have the case where X2 lies on the circle
        If Abs(h1) <= 0.001 Then
            If Abs(LineSeg.StartX - (RadiusSeg.CenterX + RadiusSeg.Radius)) < 0.001 _
                Or Abs(LineSeg.StartX - (RadiusSeg.CenterX - RadiusSeg.Radius)) < 0.001 Then
                rr = 0
            ElseIf LineSeg.StartX < RadiusSeg.CenterX + RadiusSeg.Radius _
                And LineSeg.StartX > RadiusSeg.CenterX - RadiusSeg.Radius Then
                ' rr = 1 only routes a vertical line whose start lies strictly inside the circle's
                ' X span to the two-point branch. That branch recomputes the root from Radius, sss
                ' and ss rather than using rr.
                rr = 1
            End If
        End If

        ' rr is the discriminant of the line-circle intersection. Negative means the infinite line
        ' misses the circle and LineSeg is left unchanged, zero means tangent, and positive means
        ' two crossings.
        If rr < 0 Then
        ElseIf rr = 0 Then
            ' With Sqrt(rr) = 0 this is the foot of the perpendicular from the center, (ss*h2,
            ' -ss*h1) / sss^2. It lies slightly off the circle when rr was clamped up from a
            ' negative value.
            Point1.X = (ss * h2 + sgn * h1 * Sqrt(rr)) / Pow(sss, 2)
            Point1.Y = (-ss * h1 + Abs(h2) * Sqrt(rr)) / Pow(sss, 2)

            LineSeg.EndX = Point1.X + RadiusSeg.CenterX
            LineSeg.EndY = Point1.Y + RadiusSeg.CenterY
        Else
            Point1.X = (ss * h2 + sgn * h1 *
                        Sqrt(Pow(Radius, 2) * Pow(sss, 2) -
                             Pow(ss, 2))) /
                       Pow(sss, 2)
            Point2.X = (ss * h2 - sgn * h1 * Sqrt(
                        Pow(Radius, 2) * Pow(sss, 2) -
                        Pow(ss, 2))) /
                       Pow(sss, 2)
            Point1.Y = (-ss * h1 +
                        Abs(h2) * Sqrt(
                            Pow(Radius, 2) * Pow(sss, 2) - Pow(ss, 2))) /
                       Pow(sss, 2)
            Point2.Y = (-ss * h1 - Abs(h2) * Sqrt(
                        Pow(Radius, 2) * Pow(sss, 2) -
                        Pow(ss, 2))) /
                       Pow(sss, 2)

            Dim dist1, dist2 As Double
            Dim dRadEndX, dRadEndY As Double
            Dim dIntvbAng As Double
            dIntvbAng = GetAngle(LineSeg)
            'We have a line that overlaps part of a radius and need to find out which
            'intersection point to cut the line at. Point 1 and Point 2 are relative to the radius center.
            'If not going in the direction of the line, the known point is the end of the radius;
            'otherwise it is the end of the line. The intersection point closer to the known point is used.
            If Not InDirectionOfLine Then
                dRadEndX = RadiusSeg.Radius * Cos(RadiusSeg.StartAngle + RadiusSeg.EndAngle)
                dRadEndY = RadiusSeg.Radius * Sin(RadiusSeg.StartAngle + RadiusSeg.EndAngle)
                dist1 = Sqrt(Pow((dRadEndX - Point1.X), 2) + Pow((dRadEndY - Point1.Y), 2))
                dist2 = Sqrt(Pow((dRadEndX - Point2.X), 2) + Pow((dRadEndY - Point2.Y), 2))
            Else
                dist1 = Sqrt(Pow(
                    (RadiusSeg.CenterX + Point1.X - LineSeg.EndX),
                    2) +
                             Pow((RadiusSeg.CenterY + Point1.Y - LineSeg.EndY),
                                 2))
                dist2 = Sqrt(Pow(
                    (RadiusSeg.CenterX + Point2.X - LineSeg.EndX),
                    2) +
                             Pow(
                                 (RadiusSeg.CenterY + Point2.Y - LineSeg.EndY),
                                 2))
            End If
            ' Equal distances keep Point1.
            If dist1 > dist2 Then
                LineSeg.EndX = Point2.X + RadiusSeg.CenterX
                LineSeg.EndY = Point2.Y + RadiusSeg.CenterY
            Else
                LineSeg.EndX = Point1.X + RadiusSeg.CenterX
                LineSeg.EndY = Point1.Y + RadiusSeg.CenterY
            End If
        End If
        Return LineSegReturn
    End Function

    ''' <summary>
    ''' Uses the same intersection math as GetLineRadiusConnection but leaves the line alone and
    ''' returns absolute points. When rr &lt; 0 neither point is assigned, and when rr = 0 only
    ''' Point1 is, so callers keep what they passed in for the rest. Vertical lines get no special
    ''' handling here.
    ''' </summary>
    Private Sub GetLineRadiusConnectionPoints(ByVal lineseg As LineSegment, ByVal RadiusSeg As RadiusSegment, _
                                              ByRef Point1 As Point, ByRef Point2 As Point)
        Dim H, h1, h2, rr, sn, ss, sss, Y3 As Double
        Dim X1, X2, Y1, Y2 As Single
        Dim sgn, Radius As Single

        X2 = lineseg.StartX - RadiusSeg.CenterX
        Y2 = lineseg.StartY - RadiusSeg.CenterY

        X1 = lineseg.EndX - RadiusSeg.CenterX
        Y1 = lineseg.EndY - RadiusSeg.CenterY

        h1 = X1 - X2
        h2 = Y1 - Y2
        sss = Sqrt(Pow(h1, 2) + Pow(h2, 2))

        ss = X2 * Y1 - X1 * Y2

        Radius = RadiusSeg.Radius

        If h2 < 0 Then
            sgn = -1
        Else
            sgn = 1
        End If

        rr = Pow(Radius, 2) * Pow(sss, 2) - Pow(ss, 2)

        ' rr is set to 0 if it is only slightly negative, so that a line which nearly touches
        ' the radius is treated as tangent to it
        If rr < 0 And rr > -0.75 Then
            rr = 0
        End If

        If rr < 0 Then

        ElseIf rr = 0 Then
            Point1 = New Point
            Point1.X = (ss * h2 + sgn * h1 * Sqrt(rr)) / Pow(sss, 2)
            Point1.Y = (-ss * h1 + Abs(h2) * Sqrt(rr)) / Pow(sss, 2)
            Point1.X += RadiusSeg.CenterX
            Point1.Y += RadiusSeg.CenterY
        Else
            Point1 = New Point
            Point2 = New Point
            Point1.X = (ss * h2 + sgn * h1 _
            * Sqrt(Pow(Radius, 2) * Pow(sss, 2) - Pow(ss, 2))) / Pow(sss, 2)
            Point2.X = (ss * h2 - sgn * h1 _
            * Sqrt(Pow(Radius, 2) * Pow(sss, 2) - Pow(ss, 2))) / Pow(sss, 2)
            Point1.Y = ( _
            -ss * h1 + Abs(h2) _
            * Sqrt(Pow(Radius, 2) * Pow(sss, 2) - Pow(ss, 2))) / Pow(sss, 2)
            Point2.Y = ( _
            -ss * h1 - Abs(h2) _
            * Sqrt(Pow(Radius, 2) * Pow(sss, 2) - Pow(ss, 2))) / Pow(sss, 2)
            Point1.X += RadiusSeg.CenterX
            Point1.Y += RadiusSeg.CenterY
            Point2.X += RadiusSeg.CenterX
            Point2.Y += RadiusSeg.CenterY
        End If
    End Sub

    ''' <summary>
    ''' Performs the same arc-arc search as GetConnectionLoc, on arcs the caller has already offset.
    ''' Only oPoint is ever assigned; oPoint2 keeps the caller's value.
    ''' </summary>
    Private Sub GetRadiusRadiusConnectionPoints(ByVal oRSeg0 As RadiusSegment, ByVal oRSeg1 As RadiusSegment, _
                                                ByRef oPoint As Point, ByRef oPoint2 As Point)
        oPoint = New Point
        'if the 2 centroids are the same then the tangent points for both
        'begin and end are the same, so we just get one tangent point.
        If oRSeg0.CenterX = oRSeg1.CenterX And oRSeg0.CenterY = oRSeg1.CenterY Then
            oPoint.X = oRSeg0.CenterX + oRSeg0.Radius * Cos(oRSeg0.StartAngle)
            oPoint.Y = oRSeg0.CenterY + oRSeg0.Radius * Sin(oRSeg0.StartAngle)
        Else
            Dim i As Integer
            Dim dShift1, dShift2 As Double
            'this is for storing the shifted angles
            For i = 0 To 2
                dShift1 = oRSeg0.StartAngle
                If i = 1 Then dShift1 = dShift1 + (pi * 2) 'if looping the first time - shift
                ' the first radius start angle by 360
                dShift2 = oRSeg1.StartAngle
                If i = 2 Then dShift2 = dShift2 + (pi * 2) 'if looping the second time then shift
                'second radius start angle by 360
                'this first set of if statements is to handle two special cases where it is possible to get an 
                'error in the next else which finds the intersection point between circles
                If dShift1 + oRSeg0.EndAngle + 1 / 32 > dShift2 _
                   And dShift1 + oRSeg0.EndAngle - 1 / 32 < dShift2 Then
                    'if  end angle equals start angle of other then use radius at that angle
                    oPoint.X = oRSeg0.CenterX + oRSeg0.Radius * Cos(oRSeg0.StartAngle + oRSeg0.EndAngle)
                    oPoint.Y = oRSeg0.CenterY + oRSeg0.Radius * Sin(oRSeg0.StartAngle + oRSeg0.EndAngle)
                ElseIf dShift2 + oRSeg1.EndAngle + 1 / 32 > dShift1 _
                   And dShift2 + oRSeg1.EndAngle - 1 / 32 < dShift1 Then
                    'if  end angle equals start angle of other then use radius at that angle
                    oPoint.X = oRSeg0.CenterX + oRSeg0.Radius * Cos(oRSeg0.StartAngle)
                    oPoint.Y = oRSeg0.CenterY + oRSeg0.Radius * Sin(oRSeg0.StartAngle)

                Else
                    Dim HyDist As Double
                    HyDist = Sqrt((oRSeg0.CenterX - oRSeg1.CenterX) ^ 2 + (oRSeg0.CenterY - oRSeg1.CenterY) ^ 2)
                    'get the distance between the radiuses
                    If HyDist > oRSeg0.Radius + oRSeg1.Radius Then
                        'if distance is greater than the sume of the radiuses then no intersection
                        If Not HyDist > oRSeg0.Radius + oRSeg1.Radius + 1.0F / 32 Then
                            Dim dang As Double
                            dang = GetAngle(oRSeg0.CenterX, oRSeg0.CenterY, oRSeg1.CenterX, oRSeg1.CenterY)
                            oPoint.X = oRSeg0.CenterX + oRSeg0.Radius * Cos(dang)
                            oPoint.Y = oRSeg0.CenterY + oRSeg0.Radius * Sin(dang)
                        End If
                    Else
                        If Not HyDist < Abs(oRSeg0.Radius - oRSeg1.Radius) Then
                            Dim F1 As Double
                            F1 = (oRSeg0.Radius ^ 2 - oRSeg1.Radius ^ 2 + HyDist ^ 2) / (2 * HyDist)
                            'find distance from circle0 center to the line passing thru the intersection points perpendicularly
                            Dim F3 As Double
                            Dim OP2, oPInt As Point

                            oPInt = New Point
                            oPInt.X = oRSeg0.CenterX + F1 * (oRSeg1.CenterX - oRSeg0.CenterX) / HyDist
                            oPInt.Y = oRSeg0.CenterY + F1 * (oRSeg1.CenterY - oRSeg0.CenterY) / HyDist
                            F3 = Sqrt(oRSeg0.Radius ^ 2 - F1 ^ 2)
                            'F3 is the distance from the intersection of the two radiuses to the first intersection point
                            OP2 = New Point
                            Dim OP12 As Point
                            OP12 = New Point
                            OP2.X = oPInt.X + F3 * (oRSeg1.CenterY - oRSeg0.CenterY) / HyDist
                            'get the X coord
                            OP2.Y = oPInt.Y - F3 * (oRSeg1.CenterX - oRSeg0.CenterX) / HyDist
                            'get the Y coord
                            OP12.X = oPInt.X - F3 * (oRSeg1.CenterY - oRSeg0.CenterY) / HyDist
                            'get the second X coord
                            OP12.Y = oPInt.Y + F3 * (oRSeg1.CenterX - oRSeg0.CenterX) / HyDist
                            'get the second Y coord
                            Dim oBegPoint As Point
                            oBegPoint = New Point
                            oBegPoint.X = oRSeg0.CenterX + oRSeg0.Radius * Cos(oRSeg0.StartAngle)
                            oBegPoint.Y = oRSeg0.CenterY + oRSeg0.Radius * Sin(oRSeg0.StartAngle)

                            Dim HyDist1 As Double
                            Dim HyDist2 As Double
                            HyDist1 = Sqrt((OP2.X - oBegPoint.X) ^ 2 + (OP2.Y - oBegPoint.Y) ^ 2)
                            HyDist2 = Sqrt((OP12.X - oBegPoint.X) ^ 2 + (OP12.Y - oBegPoint.Y) ^ 2)

                            If HyDist1 < HyDist2 Then
                                oPoint.X = OP2.X
                                oPoint.Y = OP2.Y
                            Else
                                oPoint.X = OP12.X
                                oPoint.Y = OP12.Y
                            End If
                        End If
                    End If
                End If
                ' Only a point with both coordinates positive ends the search.
                If oPoint.X > 0 And oPoint.Y > 0 Then Exit For
            Next

        End If

    End Sub
    ''' <summary>
    ''' Unlike GetRadiusRadiusConnectionPoints, both crossings are returned in oPoint and oPoint2
    ''' without picking the one nearer the start. oPoint2 is set only in that two-crossing branch.
    ''' </summary>
    Private Sub GetAllRadiusRadiusConnectionPoints(ByVal oRSeg0 As RadiusSegment, ByVal oRSeg1 As RadiusSegment, _
                                                   ByRef oPoint As Point, ByRef oPoint2 As Point)
        oPoint = New Point
        'Get the connection points between two radiuses (up to two), if they exist

        'If the two circles have the same origin AND the same radius then ALL points of the circle connect;
        'in that case a single point at the start angle is returned.

        If oRSeg0.CenterX = oRSeg1.CenterX And oRSeg0.CenterY = oRSeg1.CenterY Then
            ' Concentric circles whose radii differ by less than 1/32 count as the same circle.
            ' Concentric circles with different radii never meet, so oPoint is set to Nothing.
            If Abs(oRSeg0.Radius - oRSeg1.Radius) < 1 / 32 Then
                oPoint.X = oRSeg0.CenterX + oRSeg0.Radius * Cos(oRSeg0.StartAngle)
                oPoint.Y = oRSeg0.CenterY + oRSeg0.Radius * Sin(oRSeg0.StartAngle)
            Else
                oPoint = Nothing
            End If
        Else
            Dim i As Integer
            Dim dShift1, dShift2 As Double
            'this is for storing the shifted angles
            'this loop will break once an intersection point is found. Each pass shifts one of the
            'start angles by 2pi (none on the first pass).
            For i = 0 To 2
                dShift1 = oRSeg0.StartAngle
                If i = 1 Then dShift1 = dShift1 + (pi * 2) 'if looping the first time - shift
                ' the first radius start angle by 360
                dShift2 = oRSeg1.StartAngle
                If i = 2 Then dShift2 = dShift2 + (pi * 2) 'if looping the second time then shift
                'second radius start angle by 360
                'this first set of if statements is to handle two special cases where it is possible to get an 
                'error in the next else which finds the intersection point between circles
                If dShift1 + oRSeg0.EndAngle + 1 / 32 > dShift2 _
                   And dShift1 + oRSeg0.EndAngle - 1 / 32 < dShift2 Then
                    'if  end angle equals start angle of other then use radius at that angle
                    oPoint.X = oRSeg0.CenterX + oRSeg0.Radius * Cos(oRSeg0.StartAngle + oRSeg0.EndAngle)
                    oPoint.Y = oRSeg0.CenterY + oRSeg0.Radius * Sin(oRSeg0.StartAngle + oRSeg0.EndAngle)
                ElseIf dShift2 + oRSeg1.EndAngle + 1 / 32 > dShift1 _
                       And dShift2 + oRSeg1.EndAngle - 1 / 32 < dShift1 Then
                    'if  end angle equals start angle of other then use radius at that angle
                    oPoint.X = oRSeg0.CenterX + oRSeg0.Radius * Cos(oRSeg0.StartAngle)
                    oPoint.Y = oRSeg0.CenterY + oRSeg0.Radius * Sin(oRSeg0.StartAngle)

                Else
                    Dim HyDist As Double
                    HyDist = Sqrt((oRSeg0.CenterX - oRSeg1.CenterX) ^ 2 + (oRSeg0.CenterY - oRSeg1.CenterY) ^ 2)
                    'get the distance between the radiuses
                    If HyDist > oRSeg0.Radius + oRSeg1.Radius Then
                        'if distance is greater than the sume of the radiuses then no intersection
                        If Not HyDist > oRSeg0.Radius + oRSeg1.Radius + 1.0F / 32 Then
                            Dim dang As Double
                            dang = GetAngle(oRSeg0.CenterX, oRSeg0.CenterY, oRSeg1.CenterX, oRSeg1.CenterY)
                            oPoint.X = oRSeg0.CenterX + oRSeg0.Radius * Cos(dang)
                            oPoint.Y = oRSeg0.CenterY + oRSeg0.Radius * Sin(dang)
                        End If
                    Else
                        If Not HyDist < Abs(oRSeg0.Radius - oRSeg1.Radius) Then
                            Dim F1 As Double
                            F1 = (oRSeg0.Radius ^ 2 - oRSeg1.Radius ^ 2 + HyDist ^ 2) / (2 * HyDist)
                            'find distance from circle0 center to the line passing thru the intersection points perpendicularly
                            Dim F3 As Double
                            Dim OP2, oPInt As Point

                            oPInt = New Point
                            oPInt.X = oRSeg0.CenterX + F1 * (oRSeg1.CenterX - oRSeg0.CenterX) / HyDist
                            oPInt.Y = oRSeg0.CenterY + F1 * (oRSeg1.CenterY - oRSeg0.CenterY) / HyDist
                            F3 = Sqrt(oRSeg0.Radius ^ 2 - F1 ^ 2)
                            'F3 is the distance from the intersection of the two radiuses to the first intersection point
                            OP2 = New Point
                            Dim OP12 As Point
                            OP12 = New Point
                            OP2.X = oPInt.X + F3 * (oRSeg1.CenterY - oRSeg0.CenterY) / HyDist
                            'get the X coord
                            OP2.Y = oPInt.Y - F3 * (oRSeg1.CenterX - oRSeg0.CenterX) / HyDist
                            'get the Y coord
                            OP12.X = oPInt.X - F3 * (oRSeg1.CenterY - oRSeg0.CenterY) / HyDist
                            'get the second X coord
                            OP12.Y = oPInt.Y + F3 * (oRSeg1.CenterX - oRSeg0.CenterX) / HyDist
                            'get the second Y coord
                            oPoint = OP2
                            ' When the circles just touch, F3 is 0 and both points coincide.
                            oPoint2 = OP12
                        End If
                    End If
                End If
                'If opoint.X and y > 0 then an intersection has been found. 
                If oPoint.X > 0 And oPoint.Y > 0 Then Exit For
            Next

        End If
    End Sub
#End Region

End Class
