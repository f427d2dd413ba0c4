' Geometry helpers that join and trim the line and arc segments of a path. Arcs are a center, a
' radius, a start angle and a signed sweep held in EndAngle, so an arc ends at StartAngle +
' EndAngle, in radians. GetConnectionLoc offsets two neighbouring segments and passes them to
' Fillet, which uses GetConnectionPoint for two lines or GetLineRadiusConnection for a line and an
' arc; it then reads the joint from the adjusted segments or, for two arcs, works it out itself.
' TrimSegments walks a closed list of segments. For each line/arc neighbour pair it finds
' candidate points with GetLineRadiusConnectionPoints, filters them with IsPointOnLine and
' IsPointOnArc, then cuts both pieces with TrimRadiusSegment and TrimLineSegment.
Imports System.Math
Imports WeltaRia.CommonLibrary.GlobalVariables

Partial Public Class GP13
    Inherits clsGrillePattern

#Region "   Functions   "
#Region "       Line Tangent To 2 Curves    "

    ''' <summary>
    ''' Returns the point where two segments meet after each is offset by its own distance. The
    ''' parameters are ByRef, so the LineSeg/RadSeg sync below is written back into the caller's
    ''' CompSegment objects.
    ''' </summary>
    Private Function GetConnectionLoc(ByRef oCompSeg1 As CompSegment, ByRef oCompSeg2 As CompSegment, ByVal CompOffset1 As Single, ByVal CompOffset2 As Single) As Point
        Dim oLines(1) As LineSegment
        Dim oPt As New Point
        Dim oRads(1) As RadiusSegment
        Dim oSegments(1) As ISegment

        'Route got twisted up so do connection same
        If oCompSeg1.Seg.SegmentType = SegmentTypes.Line Then
            ' Later branches read the typed fields, so they are refreshed from Seg first;
            ' otherwise a stale LineSeg or RadSeg could be offset instead of the current geometry.
            oCompSeg1.LineSeg = oCompSeg1.Seg
        ElseIf oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Then
            oCompSeg1.RadSeg = oCompSeg1.Seg
        End If
        If oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
            oCompSeg2.LineSeg = oCompSeg2.Seg
        ElseIf oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
            oCompSeg2.RadSeg = oCompSeg2.Seg
        End If

        If oCompSeg1.Seg.SegmentType = SegmentTypes.Line Then
            ' Lines are offset by the negated distance, so they move to the side opposite the one
            ' OffsetLine uses for a positive value.
            oLines(0) = OffsetLine(oCompSeg1.LineSeg, -CompOffset1)
            oSegments(0) = New LineSegment(oLines(0).StartX, oLines(0).StartY, oLines(0).EndX, oLines(0).EndY)
        Else
            ' An arc with positive sweep gets its radius enlarged by the offset; otherwise it is
            ' reduced. For radius 10 and offset 0.5 that gives 10.5 or 9.5.
            If oCompSeg1.RadSeg.EndAngle > 0 Then
                oRads(0) = OffsetRadius(oCompSeg1.RadSeg, -CompOffset1)
            Else
                oRads(0) = OffsetRadius(oCompSeg1.RadSeg, CompOffset1)
            End If
            ' New objects are built from the offset values so that Fillet edits these and not the
            ' caller's segments.
            oSegments(0) = New RadiusSegment(oRads(0).Radius, oRads(0).CenterX, oRads(0).CenterY, oRads(0).StartAngle, oRads(0).EndAngle)
        End If

        If oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
            oLines(1) = OffsetLine(oCompSeg2.LineSeg, -CompOffset2)
            oSegments(1) = New LineSegment(oLines(1).StartX, oLines(1).StartY, oLines(1).EndX, oLines(1).EndY)
        Else
            If oCompSeg2.RadSeg.EndAngle > 0 Then
                oRads(1) = OffsetRadius(oCompSeg2.RadSeg, -CompOffset2)
            Else
                oRads(1) = OffsetRadius(oCompSeg2.RadSeg, CompOffset2)
            End If
            oSegments(1) = New RadiusSegment(oRads(1).Radius, oRads(1).CenterX, oRads(1).CenterY, oRads(1).StartAngle, oRads(1).EndAngle)
        End If
        ' Fillet moves the facing ends of any line in the pair onto the joint but never alters an
        ' arc, and it does nothing for two arcs; that is why the all-arc case below computes the
        ' point itself.
        Fillet(oSegments(0), oSegments(1))

        ' After Fillet the joint sits at the first line's end, or at the second line's start when
        ' only the second is a line.
        If oSegments(0).SegmentType = SegmentTypes.Line Then
            Dim line1 As LineSegment = oSegments(0)
            oPt.X = line1.EndX
            oPt.Y = line1.EndY
        ElseIf oSegments(1).SegmentType = SegmentTypes.Line Then
            Dim line2 As LineSegment = oSegments(1)
            oPt.X = line2.StartX
            oPt.Y = line2.StartY
        ElseIf oRads(0).CenterX = oRads(1).CenterX And oRads(0).CenterY = oRads(1).CenterY Then
            oPt.X = oRads(0).CenterX + (oRads(0).Radius * System.Math.Cos(oRads(0).StartAngle))
            oPt.Y = oRads(0).CenterY + (oRads(0).Radius * System.Math.Sin(oRads(0).StartAngle))
        Else 'All Radii
            'Make sure the radius ends aren't at the same location
            For i As Integer = 0 To 2
                Dim ang0 As Double = oRads(0).StartAngle
                If i = 1 Then ang0 += (Math.PI * 2)
                Dim ang1 As Double = oRads(1).StartAngle
                If i = 2 Then ang1 += (Math.PI * 2)

                ' The first arc ends within 0.03125 rad of where the second starts, so the joint
                ' is the first arc's end point.
                If ((ang0 + oRads(0).EndAngle + 0.03125) > ang1) And ((ang0 + oRads(0).EndAngle - 0.03125) < ang1) Then
                    oPt.X = oRads(0).CenterX + (oRads(0).Radius * System.Math.Cos(oRads(0).StartAngle + oRads(0).EndAngle))
                    oPt.Y = oRads(0).CenterY + (oRads(0).Radius * System.Math.Sin(oRads(0).StartAngle + oRads(0).EndAngle))
                ElseIf ((ang1 + oRads(1).EndAngle + 0.03125) > ang0) And ((ang1 + oRads(1).EndAngle - 0.03125) < ang0) Then
                    oPt.X = oRads(0).CenterX + (oRads(0).Radius * System.Math.Cos(oRads(0).StartAngle))
                    oPt.Y = oRads(0).CenterY + (oRads(0).Radius * System.Math.Sin(oRads(0).StartAngle))
                Else
                    'Make sure radius don't overlap
                    Dim Y As Double = System.Math.Sqrt((oRads(0).CenterX - oRads(1).CenterX) ^ 2 + (oRads(0).CenterY - oRads(1).CenterY) ^ 2)
                    ' Y is the distance between the centers. Past the radius sum the circles miss;
                    ' a gap of up to 0.03125 still yields the point on the first circle facing the
                    ' second center.
                    If Y > oRads(0).Radius + oRads(1).Radius Then
                        If Y <= oRads(0).Radius + oRads(1).Radius + 0.03125F Then
                            Dim Z As Double = GetAngle(oRads(0).CenterX, oRads(0).CenterY, oRads(1).CenterX, oRads(1).CenterY)
                            oPt.X = oRads(0).CenterX + (oRads(0).Radius * System.Math.Cos(Z))
                            oPt.Y = oRads(0).CenterY + (oRads(0).Radius * System.Math.Sin(Z))
                        End If
                    ElseIf Y < System.Math.Abs(oRads(0).Radius - oRads(1).Radius) Then
                        'One circle lies inside the other, no intersection
                    Else
                        ' Standard two-circle crossing: L is the distance from the first center to
                        ' the chord midpoint B0, and K is half the chord. Radii 5 and 5 with
                        ' centers (0,0) and (8,0): Y=8, L=64/16=4, B0=(4,0), K=3.
                        Dim L As Double = (oRads(0).Radius ^ 2 - oRads(1).Radius ^ 2 + Y ^ 2) / (2 * Y)
                        Dim B0 As New Point()
                        B0.X = oRads(0).CenterX + (L * (oRads(1).CenterX - oRads(0).CenterX) / Y)
                        B0.Y = oRads(0).CenterY + (L * (oRads(1).CenterY - oRads(0).CenterY) / Y)
                        Dim K As Double = Math.Sqrt((oRads(0).Radius ^ 2) - (L ^ 2))

                        Dim B1 As New Point()
                        Dim B2 As New Point()
                        ' B1 and B2 lie K either side of B0, perpendicular to the center line; in
                        ' the example they are (4,-3) and (4,3).
                        B1.X = B0.X + ((K * (oRads(1).CenterY - oRads(0).CenterY)) / Y)
                        B1.Y = B0.Y - ((K * (oRads(1).CenterX - oRads(0).CenterX)) / Y)
                        B2.X = B0.X - ((K * (oRads(1).CenterY - oRads(0).CenterY)) / Y)
                        B2.Y = B0.Y + ((K * (oRads(1).CenterX - oRads(0).CenterX)) / Y)
                        Dim TRP As New Point()
                        ' TRP is the first arc's start point. The crossing nearer to it wins, and
                        ' on a tie B2 is taken.
                        TRP.X = oRads(0).CenterX + oRads(0).Radius * System.Math.Cos(oRads(0).StartAngle)
                        TRP.Y = oRads(0).CenterY + oRads(0).Radius * System.Math.Sin(oRads(0).StartAngle)

                        Dim nr1 As Double = System.Math.Sqrt((B1.X - TRP.X) ^ 2 + (B1.Y - TRP.Y) ^ 2)
                        Dim nr2 As Double = System.Math.Sqrt((B2.X - TRP.X) ^ 2 + (B2.Y - TRP.Y) ^ 2)
                        If nr1 < nr2 Then
                            oPt.X = B1.X
                            oPt.Y = B1.Y
                        Else
                            oPt.X = B2.X
                            oPt.Y = B2.Y
                        End If
                    End If
                End If
                ' A pass is only accepted when both coordinates are positive. Otherwise the next
                ' angle pairing is tried, and after the third pass whatever oPt holds is returned.
                If oPt.X > 0 And oPt.Y > 0 Then Exit For
            Next
        End If
        Return oPt
    End Function
    ''' <summary>
    ''' Moves the adjacent ends of two segments onto their common point. Two lines both change, a
    ''' line next to an arc has only its end or start moved, and two arcs or a Nothing segment are
    ''' left alone.
    ''' </summary>
    Private Function Fillet(ByRef ISeg1 As ISegment, ByRef ISeg2 As ISegment, Optional ByVal InDirectionOfLine As Boolean = False) As Boolean
        If Not ISeg1 Is Nothing And Not ISeg2 Is Nothing Then
            If ISeg1.SegmentType = SegmentTypes.Line And ISeg2.SegmentType = SegmentTypes.Line Then
                Dim oLineSeg1 As LineSegment = ISeg1
                Dim oLineSeg2 As LineSegment = ISeg2
                Dim XCoord, YCoord As Double
                If GetConnectionPoint(oLineSeg1, oLineSeg2, XCoord, YCoord) Then
                    oLineSeg1.EndX = XCoord
                    oLineSeg1.EndY = YCoord
                    oLineSeg2.StartX = XCoord
                    oLineSeg2.StartY = YCoord
                End If
            ElseIf ISeg1.SegmentType = SegmentTypes.Line And ISeg2.SegmentType = SegmentTypes.Radius Or ISeg1.SegmentType = SegmentTypes.Radius And ISeg2.SegmentType = SegmentTypes.Line Then
                If ISeg1.SegmentType = SegmentTypes.Line Then
                    GetLineRadiusConnection(CType(ISeg1, LineSegment), CType(ISeg2, RadiusSegment), InDirectionOfLine)
                Else
                    ' For arc-then-line, both are reversed: the line runs end to start, and the
                    ' arc starts at its old end with the sweep negated. This puts the line first,
                    ' so GetLineRadiusConnection can move its end, which is the original line's
                    ' start.
                    Dim oLineSeg2 As LineSegment = ISeg2
                    Dim oLineSeg1 As New LineSegment(oLineSeg2.EndX, oLineSeg2.EndY, oLineSeg2.StartX, oLineSeg2.StartY)
                    Dim oRadseg2 As RadiusSegment = ISeg1
                    Dim oRadSeg1 As New RadiusSegment(oRadseg2.Radius, oRadseg2.CenterX, oRadseg2.CenterY, oRadseg2.StartAngle + oRadseg2.EndAngle, -oRadseg2.EndAngle)
                    GetLineRadiusConnection(oLineSeg1, oRadSeg1, InDirectionOfLine)
                    ' The reversed line is copied back with its ends swapped, so only the original
                    ' start moves; ISeg2 is reassigned so the ByRef caller sees the line.
                    oLineSeg2.StartX = oLineSeg1.EndX
                    oLineSeg2.StartY = oLineSeg1.EndY
                    oLineSeg2.EndX = oLineSeg1.StartX
                    oLineSeg2.EndY = oLineSeg1.StartY
                    ISeg2 = oLineSeg2
                End If
            End If
        End If
    End Function
    ''' <summary>
    ''' Shifts both ends by oDist along (sin a, -cos a), which is perpendicular to the direction
    ''' (cos a, sin a) for the angle a that GetAngle returns. With a = 0 both ends move by (0,
    ''' -oDist). Length and direction are kept.
    ''' </summary>
    Private Function OffsetLine(ByVal oLine As LineSegment, ByVal oDist As Single) As LineSegment
        Dim LineAngle As Double
        Dim oRet As New LineSegment
        LineAngle = GetAngle(oLine)
        oRet.StartX = oLine.StartX + oDist * Sin(LineAngle)
        oRet.StartY = oLine.StartY - oDist * Cos(LineAngle)
        oRet.EndX = oLine.EndX + oDist * Sin(LineAngle)
        oRet.EndY = oLine.EndY - oDist * Cos(LineAngle)
        Return oRet
    End Function
    ''' <summary>
    ''' Keeps the center and angles and subtracts Dist from the radius, so a negative Dist enlarges
    ''' it: radius 10 and Dist -2 gives 12.
    ''' </summary>
    Private Function OffsetRadius(ByVal oRadius As RadiusSegment, ByVal Dist As Single) As RadiusSegment
        Dim Result As New RadiusSegment
        Result.CenterX = oRadius.CenterX
        Result.CenterY = oRadius.CenterY
        Result.EndAngle = oRadius.EndAngle
        Result.Radius = oRadius.Radius - Dist
        Result.StartAngle = oRadius.StartAngle
        Return Result
    End Function
    ''' <summary>
    ''' Intersects the infinite lines through two segments and writes the point to XCoord/YCoord.
    ''' Returns False, with the outputs left as they were, when both lines are vertical or the
    ''' slopes are equal.
    ''' </summary>
    Private Function GetConnectionPoint(ByVal Line1 As LineSegment, ByVal Line2 As LineSegment, ByRef XCoord As Double, ByRef YCoord As Double) As Boolean
        Dim Condition As Boolean
        Dim skip As Boolean

        ' A vertical line has no slope, so X comes from the vertical line and Y is taken along the
        ' other line.
        If Line1.StartX = Line1.EndX Or Line2.StartX = Line2.EndX Then
            If Not (Line1.StartX = Line1.EndX And Line2.StartX = Line2.EndX) Then
                Dim line_with_X As LineSegment
                Dim second_line As LineSegment

                'Find line with no slope
                If Line1.StartX = Line1.EndX Then
                    line_with_X = Line1
                    second_line = Line2
                Else
                    second_line = Line1
                    line_with_X = Line2
                End If
                Dim AngleB As Double = GetAngle(second_line)
                Condition = True
                XCoord = line_with_X.StartX
                ' Y rises by tan of the other line's angle per unit of X from its start.
                YCoord = second_line.StartY + (XCoord - second_line.StartX) * Tan(AngleB)

            End If
        Else
            ' Slope-intercept form: line (0,0)-(2,2) has k=1 and n=0, and line (0,4)-(4,0) has
            ' k=-1 and n=4, so x=(4-0)/(1+1)=2 and y=2.
            Dim kAB As Double = (Line1.EndY - Line1.StartY) / (Line1.EndX - Line1.StartX)
            Dim kCD As Double = (Line2.EndY - Line2.StartY) / (Line2.EndX - Line2.StartX)
            ' Equal slopes mean parallel or coincident lines, which have no single point, so
            ' Condition stays False.
            If kAB <> kCD Then
                Dim nAB As Double = (Line1.EndY - Line1.StartY) / (Line1.EndX - Line1.StartX) * (-Line1.StartX) + Line1.StartY
                Dim nCD As Double = (Line2.EndY - Line2.StartY) / (Line2.EndX - Line2.StartX) * (-Line2.StartX) + Line2.StartY
                If Line1.EndX = Line1.StartX Then
                    XCoord = Line1.StartX
                ElseIf Line2.EndX = Line2.StartX Then
                    XCoord = Line2.StartX
                Else
                    XCoord = (nCD - nAB) / (kAB - kCD)
                End If
                If Line1.EndX = Line1.StartX Then
                    YCoord = kCD * XCoord + nCD
                Else
                    YCoord = kAB * XCoord + nAB
                End If
                Condition = True
            End If
        End If
        If Condition = True Then
            Return True
        Else
            Return skip
        End If
    End Function
    ''' <summary>
    ''' Moves the line's end onto the circle of the arc where the infinite line meets it. On a miss
    ''' the line is unchanged, and the function never assigns its return value.
    ''' </summary>
    Private Function GetLineRadiusConnection(ByRef LineSeg As LineSegment, ByRef RadiusSeg As RadiusSegment, Optional ByVal InDirectionOfLine As Boolean = False) As LineSegment
        ' Coordinates are taken relative to the circle's center in Single precision, so the
        ' line-circle formula can assume a circle at the origin.
        Dim x0 As Single = LineSeg.StartX - RadiusSeg.CenterX
        Dim X1 As Single
        Dim y0 As Single = LineSeg.StartY - RadiusSeg.CenterY
        Dim y1 As Single
        X1 = LineSeg.EndX - RadiusSeg.CenterX
        y1 = LineSeg.EndY - RadiusSeg.CenterY
        Dim Dx, Dy As Double
        Dx = X1 - x0
        Dy = y1 - y0
        Dim Dr As Double = System.Math.Sqrt(Dx ^ 2 + Dy ^ 2)
        ' D is the cross product of the two relative endpoints. The sign of bisq = r²·dr² − D²
        ' tells a miss (negative), a tangent (zero) or a secant (positive).
        Dim D As Double = x0 * y1 - X1 * y0
        Dim R As Single = RadiusSeg.Radius
        Dim ss As Single
        If Dy < 0 Then
            ss = -1
        Else
            ss = 1
        End If

        Dim ResultA As New Point
        Dim ResultB As New Point
        Dim bisq As Double = R ^ 2 * Dr ^ 2 - D ^ 2
        ' A slightly negative discriminant, above -0.75, is treated as a tangent so that rounding
        ' does not turn a touch into a miss.
        If bisq < 0 And bisq > -0.75 Then
            bisq = 0
        End If
        ' For a near-vertical line, a start X within 0.001 of the circle's left or right edge
        ' forces the tangent case, and a start X strictly inside that range forces the secant
        ' case.
        If System.Math.Abs(Dx) <= 0.001 Then
            If System.Math.Abs(LineSeg.StartX - (RadiusSeg.CenterX + RadiusSeg.Radius)) < 0.001 Or System.Math.Abs(LineSeg.StartX - (RadiusSeg.CenterX - RadiusSeg.Radius)) < 0.001 Then
                bisq = 0
            ElseIf LineSeg.StartX < RadiusSeg.CenterX + RadiusSeg.Radius And LineSeg.StartX > RadiusSeg.CenterX - RadiusSeg.Radius Then
                bisq = 1
            End If
        End If
        ' No real crossing: exit without touching the line.
        If bisq < 0 Then
            Exit Function
        ElseIf bisq = 0 Then  ' Tangent
            ' With bisq zero the square-root terms vanish, leaving the foot point (D·Dy,
            ' -D·Dx)/dr².
            ResultA.X = (D * Dy + ss * Dx * System.Math.Sqrt((bisq))) / Dr ^ 2
            ResultA.Y = (-D * Dx + Math.Abs(Dy) * System.Math.Sqrt((bisq))) / Dr ^ 2
            LineSeg.EndX = ResultA.X + RadiusSeg.CenterX
            LineSeg.EndY = ResultA.Y + RadiusSeg.CenterY
        Else  ' Secant
            ' Two crossings. Center (0,0), r=5 and line (-10,3)-(10,3) give Dx=20, Dy=0, dr=20,
            ' D=-60 and bisq=6400, so A=(4,3) and B=(-4,3).
            ResultA.X = (D * Dy + ss * Dx * System.Math.Sqrt(R ^ 2 * Dr ^ 2 - D ^ 2)) / Dr ^ 2
            ResultB.X = (D * Dy - ss * Dx * System.Math.Sqrt(R ^ 2 * Dr ^ 2 - D ^ 2)) / Dr ^ 2
            ResultA.Y = (-D * Dx + System.Math.Abs(Dy) * System.Math.Sqrt(R ^ 2 * Dr ^ 2 - D ^ 2)) / Dr ^ 2
            ResultB.Y = (-D * Dx - System.Math.Abs(Dy) * System.Math.Sqrt(R ^ 2 * Dr ^ 2 - D ^ 2)) / Dr ^ 2
            Dim A1 As Double = GetAngle(LineSeg)
            Dim TRPA1 As Double
            Dim TRPA2 As Double
            Dim K3 As Double
            Dim K4 As Double
            ' By default the crossing nearer the arc's end point (start+sweep) is chosen; with
            ' InDirectionOfLine the crossing nearer the line's current end is chosen instead.
            If InDirectionOfLine = False Then
                K3 = RadiusSeg.Radius * System.Math.Cos(RadiusSeg.StartAngle + RadiusSeg.EndAngle)
                K4 = RadiusSeg.Radius * System.Math.Sin(RadiusSeg.StartAngle + RadiusSeg.EndAngle)
                TRPA1 = System.Math.Sqrt((K3 - ResultA.X) ^ 2 + (K4 - ResultA.Y) ^ 2)
                TRPA2 = System.Math.Sqrt((K3 - ResultB.X) ^ 2 + (K4 - ResultB.Y) ^ 2)
            Else
                TRPA1 = System.Math.Sqrt((((RadiusSeg.CenterX + ResultA.X) - LineSeg.EndX) ^ 2) + (((RadiusSeg.CenterY + ResultA.Y) - LineSeg.EndY) ^ 2))
                TRPA2 = System.Math.Sqrt((((RadiusSeg.CenterX + ResultB.X) - LineSeg.EndX) ^ 2) + (((RadiusSeg.CenterY + ResultB.Y) - LineSeg.EndY) ^ 2))
            End If

            ' The nearer point becomes the new line end, with A winning ties; the center is added
            ' back to return to absolute coordinates.
            If TRPA1 > TRPA2 Then
                LineSeg.EndX = ResultB.X + RadiusSeg.CenterX
                LineSeg.EndY = ResultB.Y + RadiusSeg.CenterY
            Else
                LineSeg.EndX = ResultA.X + RadiusSeg.CenterX
                LineSeg.EndY = ResultA.Y + RadiusSeg.CenterY
            End If
        End If
    End Function
    ''' <summary>
    ''' Same line-circle formula as GetLineRadiusConnection, but returns the crossings in absolute
    ''' coordinates instead of moving the line.
    ''' </summary>
    Private Sub GetLineRadiusConnectionPoints(ByVal lineseg As LineSegment, ByVal RadiusSeg As RadiusSegment, ByRef Point1 As Point, ByRef Point2 As Point)
        Dim x0 As Single = lineseg.StartX - RadiusSeg.CenterX
        Dim X1 As Single
        Dim y0 As Single = lineseg.StartY - RadiusSeg.CenterY
        Dim y1 As Single
        X1 = lineseg.EndX - RadiusSeg.CenterX
        y1 = lineseg.EndY - RadiusSeg.CenterY
        Dim Dx, Dy As Double
        Dx = X1 - x0
        Dy = y1 - y0
        Dim Dr As Double = System.Math.Sqrt(Dx ^ 2 + Dy ^ 2)
        Dim D As Double = x0 * y1 - X1 * y0
        Dim R As Single = RadiusSeg.Radius
        Dim ss As Single
        If Dy < 0 Then
            ss = -1
        Else
            ss = 1
        End If


        Dim bisq As Double = R ^ 2 * Dr ^ 2 - D ^ 2
        If bisq < 0 And bisq > -0.75 Then
            bisq = 0
        End If
        ' On a miss both outputs keep what the caller passed; a tangent fills only Point1, so
        ' Point2 is left as passed.
        If bisq < 0 Then
            Exit Sub
        ElseIf bisq = 0 Then  ' Tangent
            Point1 = New Point
            Point1.X = (D * Dy + ss * Dx * System.Math.Sqrt((bisq))) / (Dr ^ 2)
            Point1.Y = (-D * Dx + Math.Abs(Dy) * System.Math.Sqrt((bisq))) / (Dr ^ 2)
            Point1.X += RadiusSeg.CenterX
            Point1.Y += RadiusSeg.CenterY
        Else  ' Secant
            Point1 = New Point
            Point2 = New Point
            Point1.X = (D * Dy + ss * Dx * System.Math.Sqrt(R ^ 2 * Dr ^ 2 - D ^ 2)) / Dr ^ 2
            Point2.X = (D * Dy - ss * Dx * System.Math.Sqrt(R ^ 2 * Dr ^ 2 - D ^ 2)) / Dr ^ 2
            Point1.Y = (-D * Dx + Math.Abs(Dy) * System.Math.Sqrt(R ^ 2 * Dr ^ 2 - D ^ 2)) / (Dr ^ 2)
            Point2.Y = (-D * Dx - Math.Abs(Dy) * System.Math.Sqrt(R ^ 2 * Dr ^ 2 - D ^ 2)) / (Dr ^ 2)
            Point1.X += RadiusSeg.CenterX
            Point1.Y += RadiusSeg.CenterY
            Point2.X += RadiusSeg.CenterX
            Point2.Y += RadiusSeg.CenterY
        End If
    End Sub
    ''' <summary>
    ''' True when the point lies on the segment itself within 0.0001, not just on its infinite line.
    ''' </summary>
    Private Function IsPointOnLine(ByVal LineSeg As LineSegment, ByVal oPoint As Point) As Boolean
        Dim bResult As Boolean = False
        Dim Dist As Double
        Dim Epsilon As Double = 0.0001
        ' Perpendicular distance to the infinite line, or the X difference when the line is
        ' vertical. Line (0,1)-(2,3) has k=1 and n=1, so the point (1,0) is |0-1-1|/√2 ≈ 1.414
        ' away and is rejected.
        If System.Math.Abs(LineSeg.EndX - LineSeg.StartX) < Epsilon Then
            Dist = System.Math.Abs(LineSeg.EndX - oPoint.X)
        Else
            Dim kAB As Double = (LineSeg.EndY - LineSeg.StartY) / (LineSeg.EndX - LineSeg.StartX)
            Dim nAB As Double = (LineSeg.EndX * LineSeg.StartY - LineSeg.StartX * LineSeg.EndY) / (LineSeg.EndX - LineSeg.StartX)
            Dist = System.Math.Abs((oPoint.Y - kAB * oPoint.X - nAB)) / System.Math.Sqrt(kAB ^ 2 + 1)
        End If
        If Dist < Epsilon Then
            ' A point on the line must also lie on the segment's side of the start, so the
            ' start-to-point angle must match the line's angle, either directly or 2π apart.
            Dim Ang1 As Double = GetAngle(LineSeg)
            Dim ang2 As Double = GetAngle(LineSeg.StartX, LineSeg.StartY, oPoint.X, oPoint.Y)
            If System.Math.Abs(Ang1 - ang2) < Epsilon Or System.Math.Abs(System.Math.Abs(Ang1 - ang2) - 2 * Math.PI) < Epsilon Then
                ' Segment length and start distance are rounded to 5 places; the point counts as
                ' on the segment if it is no farther from the start than the end is.
                Dim MagA As Double = System.Math.Sqrt((LineSeg.StartX - Round(Math.Round(LineSeg.EndX, 6), 5)) ^ 2 + (LineSeg.StartY - Round(Math.Round(LineSeg.EndY, 6), 5)) ^ 2)
                Dim MagB As Double = System.Math.Sqrt((LineSeg.StartX - oPoint.X) ^ 2 + (LineSeg.StartY - oPoint.Y) ^ 2)
                If MagB > -Epsilon Then
                    If Round(Math.Round(MagB, 6), 5) <= Round(Math.Round(MagA, 6), 5) + Epsilon Then
                        bResult = True
                    End If
                End If
            Else
                'Check if beginning / end point
                Dim MagB As Double = System.Math.Sqrt((LineSeg.StartX - oPoint.X) ^ 2 + (LineSeg.StartY - oPoint.Y) ^ 2)
                ' When the direction differs, only a point sitting on the start itself counts as
                ' on the segment.
                If MagB <= Epsilon Then
                    bResult = True
                End If
            End If
        End If
        Return bResult
    End Function
    ''' <summary>
    ''' True when the point is on the arc's circle within 0.0001 after rounding to 5 places and its
    ''' angle from the center falls within the arc's sweep.
    ''' </summary>
    Private Function IsPointOnArc(ByVal RadSeg As RadiusSegment, ByVal oPoint As Point) As Boolean
        Dim bResult As Boolean = False
        Dim Dist As Double
        Dim Epsilon As Double = 0.0001
        Dist = System.Math.Sqrt((RadSeg.CenterX - oPoint.X) ^ 2 + (RadSeg.CenterY - oPoint.Y) ^ 2)
        If System.Math.Abs(Round(Math.Round(Dist, 6), 5) - Round(Math.Round(RadSeg.Radius, 6), 5)) <= Epsilon Then
            Dim Ang1 As Double = GetAngle(RadSeg.CenterX, RadSeg.CenterY, oPoint.X, oPoint.Y)
            Dim Sa As Double = RadSeg.StartAngle
            Dim EA As Double = RadSeg.EndAngle
            ' A negative sweep is turned into an equal positive one ending at the old start: start
            ' 1.0 with sweep -0.5 becomes start 0.5 with sweep 0.5, giving the range [0.5, 1.0].
            If EA < 0 Then
                Sa += EA
                EA = System.Math.Abs(EA)
            End If
            If Sa < 0 Then Sa += (Math.PI * 2)
            If Round(Math.Round(Ang1, 6), 5) >= Round(Math.Round(Sa, 6), 5) - Epsilon Then
                If Round(Math.Round(Ang1, 6), 5) <= Round(Math.Round(Sa + EA, 6), 5) + Epsilon Then
                    bResult = True
                End If
            Else
                ' Retrying one turn later covers arcs that pass 2π: start 5.5 with sweep 1.5 spans
                ' [5.5, 7.0], so a point at angle 0.3 is tested as 6.583 and accepted.
                Ang1 += (Math.PI * 2)
                If Round(Math.Round(Ang1, 6), 5) >= Round(Math.Round(Sa, 6), 5) - Epsilon Then
                    If Round(Math.Round(Ang1, 6), 5) <= Round(Math.Round(Sa + EA, 6), 5) + Epsilon Then
                        bResult = True
                    End If
                End If
            End If
        End If
        Return bResult
    End Function
    ''' <summary>
    ''' Treats the array as a closed loop and, for each line/arc neighbour pair, cuts both pieces
    ''' back to where they cross.
    ''' </summary>
    Private Sub TrimSegments(ByRef oSegs() As CompSegment)
        Dim oSeg As CompSegment
        Dim oPoints(1) As Point
        ' Each element is paired with the next one, and the last with the first. A segment is cut
        ' at both ends over two passes, and the second pass uses the result of the first.
        For i As Integer = 0 To UBound(oSegs)
            If i = UBound(oSegs) Then
                oSeg = oSegs(0)
            Else
                oSeg = oSegs(i + 1)
            End If
            If oSegs(i).Seg.SegmentType = SegmentTypes.Line And oSeg.Seg.SegmentType = SegmentTypes.Radius Or _
            oSegs(i).Seg.SegmentType = SegmentTypes.Radius And oSeg.Seg.SegmentType = SegmentTypes.Line Then
                Dim ISstart As Boolean
                Dim oLine As LineSegment
                Dim oRad As RadiusSegment

                ' ISstart is True when the line comes before the arc. It decides which end of each
                ' piece is replaced.
                If oSegs(i).Seg.SegmentType = SegmentTypes.Line Then
                    ISstart = True
                    oLine = oSegs(i).LineSeg
                    oRad = oSeg.RadSeg
                Else
                    ISstart = False
                    oLine = oSeg.LineSeg
                    oRad = oSegs(i).RadSeg
                End If


                'Define Direction of Line so nothing thrown off badly
                Dim LineAngle As Double = GetAngle(oLine)
                ' ReDim without Preserve resets both entries to Nothing, so crossings from the
                ' previous pair cannot be reused.
                ReDim oPoints(1)
                GetLineRadiusConnectionPoints(oLine, oRad, oPoints(0), oPoints(1))


                Dim bOnLine(1) As Boolean
                Dim bOnRad(1) As Boolean
                Dim ConnectionPoint As Point = Nothing
                ' With two crossings, rounded to 5 places to match the tests, a point must lie on
                ' both pieces. If both lie on the line, exactly one must also lie on the arc, or
                ' none is chosen.
                If Not oPoints(0) Is Nothing And Not oPoints(1) Is Nothing Then
                    'Intersection Points
                    oPoints(0).X = CDbl(Round(Math.Round(oPoints(0).X, 6), 5))
                    oPoints(0).Y = CDbl(Round(Math.Round(oPoints(0).Y, 6), 5))
                    oPoints(1).X = CDbl(Round(Math.Round(oPoints(1).X, 6), 5))
                    oPoints(1).Y = CDbl(Round(Math.Round(oPoints(1).Y, 6), 5))
                    bOnLine(0) = IsPointOnLine(oLine, oPoints(0))
                    bOnLine(1) = IsPointOnLine(oLine, oPoints(1))
                    bOnRad(0) = IsPointOnArc(oRad, oPoints(0))
                    bOnRad(1) = IsPointOnArc(oRad, oPoints(1))

                    If bOnLine(0) = True And bOnLine(1) = True Then
                        If bOnRad(0) = True And Not bOnRad(1) = True Then
                            ConnectionPoint = oPoints(0)
                        ElseIf Not bOnRad(0) = True And bOnRad(1) = True Then
                            ConnectionPoint = oPoints(1)
                        End If
                    ElseIf bOnLine(0) = True And bOnRad(0) = True Then
                        ConnectionPoint = oPoints(0)
                    ElseIf bOnLine(1) = True And bOnRad(1) = True Then
                        ConnectionPoint = oPoints(1)
                    End If
                Else
                    ' A tangent yields only Point1, which is used without the on-segment tests.
                    If Not oPoints(0) Is Nothing Then
                        ConnectionPoint = oPoints(0)
                    ElseIf Not oPoints(1) Is Nothing Then
                        ConnectionPoint = oPoints(1)
                    End If
                End If
                If Not ConnectionPoint Is Nothing Then
                    ' Line then arc: the line's end and the arc's end move to the point. Arc then
                    ' line: the line's start and the arc's start move there.
                    TrimRadiusSegment(oRad, ConnectionPoint, ISstart)
                    TrimLineSegment(oLine, ConnectionPoint, Not ISstart)
                    Dim newangle As Double = GetAngle(oLine)
                    If oSegs(i).Seg.SegmentType = SegmentTypes.Line Then
                        ' A line is stored back only if its direction changed by less than one
                        ' degree; a cut past its start would reverse it. Arcs are always stored.
                        If System.Math.Abs(newangle - LineAngle) < (Math.PI / 180) Then
                            oSegs(i).LineSeg = oLine
                            oSegs(i).Seg = oLine
                        End If
                    Else
                        oSegs(i).RadSeg = oRad
                        oSegs(i).Seg = oRad
                    End If
                    If oSeg.Seg.SegmentType = SegmentTypes.Line Then
                        If System.Math.Abs(newangle - LineAngle) < (Math.PI / 180) Then
                            oSeg.LineSeg = oLine
                            oSeg.Seg = oLine
                        End If
                    Else
                        oSeg.RadSeg = oRad
                        oSeg.Seg = oRad
                    End If
                End If
            End If
            oSegs(i) = oSegs(i)
            ' The neighbour is written back into the array so the next pass, or for the last pair
            ' element 0, sees the trimmed version.
            If i = UBound(oSegs) Then
                oSegs(0) = oSeg
            Else
                oSegs(i + 1) = oSeg
            End If
        Next
    End Sub
    ''' <summary>
    ''' Replaces the start (StartPoint True) or the end with the point, keeping the other end. The
    ''' caller's variable receives a new segment.
    ''' </summary>
    Private Sub TrimLineSegment(ByRef oLine As LineSegment, ByVal oPoint As Point, ByVal StartPoint As Boolean)
        Dim oRet As LineSegment
        If StartPoint = True Then
            oRet = New LineSegment(oPoint.X, oPoint.Y, oLine.EndX, oLine.EndY)
        Else
            oRet = New LineSegment(oLine.StartX, oLine.StartY, oPoint.X, oPoint.Y)
        End If
        oLine = oRet
    End Sub
    ''' <summary>
    ''' With StartPoint True the start is kept and the sweep changed so the arc ends at the point;
    ''' otherwise the end is kept and the arc starts at the point.
    ''' </summary>
    Private Sub TrimRadiusSegment(ByRef oRad As RadiusSegment, ByVal oPoint As Point, ByVal StartPoint As Boolean)
        Dim oNewRad As RadiusSegment
        Dim dblSA, dblEA As Double
        dblSA = oRad.StartAngle
        ' A negative start is moved up one turn so the wrap tests below compare angles in the same
        ' range.
        If dblSA < 0 Then
            dblSA += (Math.PI * 2)
        End If
        dblEA = oRad.EndAngle
        Dim dblAng2 As Double = dblSA + dblEA
        Dim newangle As Double = GetAngle(oRad.CenterX, oRad.CenterY, oPoint.X, oPoint.Y)
        If StartPoint = False Then
            ' With a positive sweep, a point angle beyond the end is taken one turn back: start
            ' 0.2 and sweep 1.0 end at 1.2, so a point at 5.9 becomes -0.383 with sweep 1.583. The
            ' new start may therefore be negative.
            If dblEA > 0 And dblAng2 - (newangle) <= -0.0001 Then
                newangle -= (Math.PI * 2)
            End If
            dblEA = dblAng2 - newangle
            oNewRad = New RadiusSegment(oRad.Radius, oRad.CenterX, oRad.CenterY, newangle, dblEA)
        Else
            ' With a positive sweep, a point angle below the start is taken one turn ahead: start
            ' 5.0 and point 0.2 give 6.483, so the sweep is 1.483.
            If dblEA > 0 And (newangle) - dblSA <= -0.0001 Then
                newangle += (Math.PI * 2)
            End If
            dblEA = newangle - dblSA
            oNewRad = New RadiusSegment(oRad.Radius, oRad.CenterX, oRad.CenterY, dblSA, dblEA)
        End If
        oRad = oNewRad
    End Sub
#End Region
#End Region

End Class
