' Works out where neighbouring profile segments (straight lines and circular arcs) meet, both
' after shifting them sideways by a compensation distance and when trimming a closed chain of
' segments to each other. GetConnectionLoc offsets two CompSegments with OffsetLine or
' OffsetRadius and joins the copies with Fillet. It then reads the junction from the adjusted
' line, or works it out by intersecting the two arcs directly. Fillet sends line pairs to
' GetConnectionPoint and line/arc pairs to GetLineRadiusConnection. TrimSegments walks the chain
' pairwise, gets line/arc intersections from GetLineRadiusConnectionPoints, filters them with
' IsPointOnLine and IsPointOnArc, and cuts the arc with TrimRadiusSegment. Arcs are handled as
' centre, radius, StartAngle and a signed sweep held in EndAngle, so the far end of an arc is
' always StartAngle + EndAngle.
Imports WeltaRia.ClassLib
Imports WeltaRia.CommonLib
Imports WeltaRia.Interface
Imports WeltaRia.Data
Imports System.Windows.Forms

Partial Public Class GP25
   Inherits clsGrillePattern

#Region " Geometry Code "

    ''' <summary>
    ''' CompSegments come in ByRef because their LineSeg or RadSeg field is filled in from Seg here.
    ''' The offset and fillet work is done on new segment objects, so the callers' geometry keeps
    ''' its position. Any point that matches none of the cases below comes back as the freshly
    ''' created oPoint.
    ''' </summary>
    Private Function GetConnectionLoc(ByRef oCompSeg1 As CompSegment, ByRef oCompSeg2 As CompSegment, ByVal CompOffset1 As Single, ByVal CompOffset2 As Single) As Point

        Dim oLines(1) As LineSegment, oLine As LineSegment
        Dim oPoint As New Point
        Dim oRads(1) As RadiusSegment
        Dim oSegs(1) As ISegment

        ' LineSeg and RadSeg are refreshed from Seg before use, because every later branch reads
        ' the typed field and not Seg.
        If oCompSeg1.Seg.SegmentType = SegmentTypes.Line Then
            oCompSeg1.LineSeg = CType(oCompSeg1.Seg, LineSegment)
        ElseIf oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Then
            oCompSeg1.RadSeg = CType(oCompSeg1.Seg, RadiusSegment)
        End If

        If oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
            oCompSeg2.LineSeg = CType(oCompSeg2.Seg, LineSegment)
        ElseIf oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then
            oCompSeg2.RadSeg = CType(oCompSeg2.Seg, RadiusSegment)
        End If

        ' Lines are offset by the negated compensation. Through OffsetLine, a line along +X (angle
        ' 0) with CompOffset1 = 2 moves to Y + 2.
        If oCompSeg1.Seg.SegmentType = SegmentTypes.Line Then
            oLines(0) = OffsetLine(oCompSeg1.LineSeg, -CompOffset1)
            ' A new LineSegment is built from the offset coordinates, and Fillet may then move its
            ' ends in place.
            oSegs(0) = New LineSegment(oLines(0).StartX, oLines(0).StartY, oLines(0).EndX, oLines(0).EndY)
        Else
            ' The arc offset sign follows the sweep direction, because OffsetRadius subtracts Dist
            ' from the radius. With radius 10 and offset 1, a positive sweep gives 11 and a zero
            ' or negative sweep gives 9.
            If oCompSeg1.RadSeg.EndAngle > 0 Then
                oRads(0) = OffsetRadius(oCompSeg1.RadSeg, -CompOffset1)
            Else
                oRads(0) = OffsetRadius(oCompSeg1.RadSeg, CompOffset1)
            End If
            oSegs(0) = New RadiusSegment(oRads(0).Radius, oRads(0).CenterX, oRads(0).CenterY, oRads(0).StartAngle, oRads(0).EndAngle)
        End If

        ' Same offsetting as for the first segment, using CompOffset2.
        If oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
            oLines(1) = OffsetLine(oCompSeg2.LineSeg, -CompOffset2)
            oSegs(1) = New LineSegment(oLines(1).StartX, oLines(1).StartY, oLines(1).EndX, oLines(1).EndY)
        Else
            If oCompSeg2.RadSeg.EndAngle > 0 Then
                oRads(1) = OffsetRadius(oCompSeg2.RadSeg, -CompOffset2)
            Else
                oRads(1) = OffsetRadius(oCompSeg2.RadSeg, CompOffset2)
            End If
            oSegs(1) = New RadiusSegment(oRads(1).Radius, oRads(1).CenterX, oRads(1).CenterY, oRads(1).StartAngle, oRads(1).EndAngle)
        End If

        ' Fillet edits the segments in oSegs so that the first one ends, or the second one starts,
        ' at their common point. The branches below read that point back.
        Fillet(oSegs(0), oSegs(1))

        ' With a line first, its moved end is the junction. With an arc first and a line second,
        ' Fillet has already moved the line's start onto the arc.
        If oSegs(0).SegmentType = SegmentTypes.Line Then
            oLine = CType(oSegs(0), LineSegment)
            oPoint.X = oLine.EndX
            oPoint.Y = oLine.EndY
        ElseIf oSegs(1).SegmentType = SegmentTypes.Line Then
            oLine = CType(oSegs(1), LineSegment)
            oPoint.X = oLine.StartX
            oPoint.Y = oLine.StartY
        ElseIf oRads(0).CenterX = oRads(1).CenterX And oRads(0).CenterY = oRads(1).CenterY Then
            oPoint.X = oRads(0).CenterX + oRads(0).Radius * Math.Cos(oRads(0).StartAngle)
            oPoint.Y = oRads(0).CenterY + oRads(0).Radius * Math.Sin(oRads(0).StartAngle)
        Else
            Dim iIndex As Integer
            Dim oStartAngle1 As Double
            Dim oStartAngle2 As Double

            ' Up to three attempts at matching angles across the 0/2π wrap. Pass 0 uses the raw
            ' start angles, pass 1 adds 2π to the first and pass 2 adds 2π to the second.
            For iIndex = 0 To 2
                oStartAngle1 = oRads(0).StartAngle
                If iIndex = 1 Then
                    oStartAngle1 += 2 * Math.PI
                End If

                oStartAngle2 = oRads(1).StartAngle
                If iIndex = 2 Then
                    oStartAngle2 += 2 * Math.PI
                End If
                ' The tolerance 2^-5 is 0.03125 rad. If the first arc ends where the second
                ' starts, the junction is the end point of the first offset arc.
                If oStartAngle1 + oRads(0).EndAngle + (2 ^ -5) > oStartAngle2 And oStartAngle1 + oRads(0).EndAngle - (2 ^ -5) < oStartAngle2 Then
                    oPoint.X = oRads(0).CenterX + oRads(0).Radius * Math.Cos(oRads(0).StartAngle + oRads(0).EndAngle)
                    oPoint.Y = oRads(0).CenterY + oRads(0).Radius * Math.Sin(oRads(0).StartAngle + oRads(0).EndAngle)
                ElseIf oStartAngle2 + oRads(1).EndAngle + (2 ^ -5) > oStartAngle1 And oStartAngle2 + oRads(1).EndAngle - (2 ^ -5) < oStartAngle1 Then
                    oPoint.X = oRads(0).CenterX + oRads(0).Radius * Math.Cos(oRads(0).StartAngle)
                    oPoint.Y = oRads(0).CenterY + oRads(0).Radius * Math.Sin(oRads(0).StartAngle)
                Else
                    Dim oCenterDist As Double

                    oCenterDist = Math.Sqrt(Math.Pow(oRads(0).CenterX - oRads(1).CenterX, 2) + Math.Pow(oRads(0).CenterY - oRads(1).CenterY, 2))
                    ' The circles lie apart. A gap no wider than 0.03125 counts as touching, and
                    ' the point is taken on the first circle in the direction of the second
                    ' centre. A wider gap leaves oPoint unset.
                    If oCenterDist > (oRads(0).Radius + oRads(1).Radius) Then
                        If oCenterDist <= (oRads(0).Radius + oRads(1).Radius + (2 ^ -5)) Then
                            Dim A As Double

                            A = GetAngle(oRads(0).CenterX, oRads(0).CenterY, oRads(1).CenterX, oRads(1).CenterY)
                            oPoint.X = oRads(0).CenterX + oRads(0).Radius * Math.Cos(A)
                            oPoint.Y = oRads(0).CenterY + oRads(0).Radius * Math.Sin(A)
                        End If
                    ElseIf oCenterDist < Math.Abs(oRads(0).Radius - oRads(1).Radius) Then
                    Else
                        Dim a As Double
                        Dim RadityDiff As Double
                        Dim oCenterInt As New Point
                        Dim oLen1 As Double
                        Dim oLen2 As Double
                        Dim oPoint1 As Point
                        Dim oPoint2 As Point
                        Dim oPointTrim As Point

                        ' Two-circle intersection. a is the distance from the first centre to the
                        ' chord's midpoint along the centre line, and RadityDiff is half the
                        ' chord. For radii 5 and 5 with centres (0,0) and (8,0): d = 8, a = (25 −
                        ' 25 + 64)/16 = 4 and RadityDiff = 3, giving points (4,−3) and (4,3).
                        a = ((oRads(0).Radius ^ 2) - (oRads(1).Radius ^ 2) + (oCenterDist ^ 2)) / (2 * oCenterDist)
                        oCenterInt.X = oRads(0).CenterX + a * (oRads(1).CenterX - oRads(0).CenterX) / oCenterDist
                        oCenterInt.Y = oRads(0).CenterY + a * (oRads(1).CenterY - oRads(0).CenterY) / oCenterDist
                        RadityDiff = Math.Sqrt((oRads(0).Radius ^ 2) - (a ^ 2))


                        oPoint1 = New Point
                        oPoint2 = New Point
                        ' The two crossings lie either side of the centre line, offset along its
                        ' perpendicular by ±RadityDiff.
                        oPoint1.X = oCenterInt.X + RadityDiff * (oRads(1).CenterY - oRads(0).CenterY) / oCenterDist
                        oPoint1.Y = oCenterInt.Y - RadityDiff * (oRads(1).CenterX - oRads(0).CenterX) / oCenterDist
                        oPoint2.X = oCenterInt.X - RadityDiff * (oRads(1).CenterY - oRads(0).CenterY) / oCenterDist
                        oPoint2.Y = oCenterInt.Y + RadityDiff * (oRads(1).CenterX - oRads(0).CenterX) / oCenterDist

                        ' The crossing nearer to the first arc's start point wins, and on a tie
                        ' the second point is used.
                        oPointTrim = New Point
                        oPointTrim.X = oRads(0).CenterX + oRads(0).Radius * Math.Cos(oRads(0).StartAngle)
                        oPointTrim.Y = oRads(0).CenterY + oRads(0).Radius * Math.Sin(oRads(0).StartAngle)
                        oLen1 = Math.Sqrt(Math.Pow(oPoint1.X - oPointTrim.X, 2) + Math.Pow(oPoint1.Y - oPointTrim.Y, 2))
                        oLen2 = Math.Sqrt(Math.Pow(oPoint2.X - oPointTrim.X, 2) + Math.Pow(oPoint2.Y - oPointTrim.Y, 2))

                        If oLen1 < oLen2 Then
                            oPoint.X = oPoint1.X
                            oPoint.Y = oPoint1.Y
                        Else
                            oPoint.X = oPoint2.X
                            oPoint.Y = oPoint2.Y
                        End If
                    End If
                End If

                ' The loop stops only once both coordinates are positive. Otherwise the next wrap
                ' variant is tried, and after pass 2 whatever the last pass left is returned.
                If oPoint.X > 0 And oPoint.Y > 0 Then
                    Exit For
                End If
            Next
        End If

        Return oPoint

    End Function

    ''' <summary>
    ''' Both segments are ByRef so the arc-first branch can hand back its rebuilt line through
    ''' ISeg2. A line pair meets at the crossing of the infinite lines, and nothing changes when
    ''' GetConnectionPoint reports no crossing. InDirectionOfLine is passed through to
    ''' GetLineRadiusConnection. Any other pairing, or a Nothing segment, is left alone.
    ''' </summary>
    Private Function Fillet(ByRef ISeg1 As ISegment, ByRef ISeg2 As ISegment, Optional ByVal InDirectionOfLine As Boolean = False) As Boolean
        Dim oLine1 As LineSegment
        Dim oLine2 As LineSegment
        Dim oRady As RadiusSegment
        Dim oRadx As RadiusSegment
        Dim oRads(1) As RadiusSegment
        Dim Ret As Boolean
        Dim XCoord As Double, YCoord As Double

        If Not ISeg1 Is Nothing And Not ISeg2 Is Nothing Then

            If ISeg1.SegmentType = SegmentTypes.Line And ISeg2.SegmentType = SegmentTypes.Line Then
                oLine1 = CType(ISeg1, LineSegment)
                oLine2 = CType(ISeg2, LineSegment)
                Ret = GetConnectionPoint(oLine1, oLine2, XCoord, YCoord)  ' Checks to see if segments are connected

                ' The end of the first line and the start of the second both move to the shared
                ' point, so the two meet exactly.
                If Ret = True Then
                    oLine1.EndX = XCoord
                    oLine1.EndY = YCoord

                    oLine2.StartX = XCoord
                    oLine2.StartY = YCoord
                End If

            ElseIf ISeg1.SegmentType = SegmentTypes.Line And ISeg2.SegmentType = SegmentTypes.Radius Or ISeg1.SegmentType = SegmentTypes.Radius And ISeg2.SegmentType = SegmentTypes.Line Then

                ' Line first: GetLineRadiusConnection moves the line's end onto the arc.
                If ISeg1.SegmentType = SegmentTypes.Line Then
                    GetLineRadiusConnection(CType(ISeg1, LineSegment), CType(ISeg2, RadiusSegment), InDirectionOfLine)
                Else
                    ' Arc first: the line is reversed and the arc is rebuilt from its far end with
                    ' the sweep negated. For example, start 0 with sweep π/2 becomes start π/2
                    ' with sweep −π/2. This lets the same routine move the reversed line's end,
                    ' which is the original line's start.
                    oLine2 = CType(ISeg2, LineSegment)
                    oLine1 = New LineSegment(oLine2.EndX, oLine2.EndY, oLine2.StartX, oLine2.StartY)
                    oRady = CType(ISeg1, RadiusSegment)
                    oRadx = New RadiusSegment(oRady.Radius, oRady.CenterX, oRady.CenterY, oRady.StartAngle + oRady.EndAngle, -oRady.EndAngle)
                    GetLineRadiusConnection(oLine1, oRadx, InDirectionOfLine)

                    ' The reversed result is copied back the right way round, so only the original
                    ' start moves onto the arc.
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
    ''' Each endpoint moves by oDist·(sin θ, −cos θ), where θ is GetAngle(oLine). This shifts the
    ''' line parallel to itself by |oDist|. For θ = 0 and oDist = −2, X is unchanged and Y rises by
    ''' 2.
    ''' </summary>
    Private Function OffsetLine(ByVal oLine As LineSegment, ByVal oDist As Single) As LineSegment
        Dim oNewLine As New LineSegment
        Dim LineAngle As Double

        LineAngle = GetAngle(oLine)

        oNewLine.StartX = oLine.StartX + oDist * Math.Sin(LineAngle)
        oNewLine.StartY = oLine.StartY - oDist * Math.Cos(LineAngle)

        oNewLine.EndX = oLine.EndX + oDist * Math.Sin(LineAngle)
        oNewLine.EndY = oLine.EndY - oDist * Math.Cos(LineAngle)

        Return oNewLine

    End Function

    ''' <summary>
    ''' The arc keeps its centre and both angles and only its radius changes: a positive Dist
    ''' shrinks it and a negative Dist grows it.
    ''' </summary>
    Private Function OffsetRadius(ByVal oRadius As RadiusSegment, ByVal Dist As Single) As RadiusSegment
        Dim oNewRad As New RadiusSegment

        oNewRad.CenterX = oRadius.CenterX
        oNewRad.CenterY = oRadius.CenterY
        oNewRad.EndAngle = oRadius.EndAngle
        oNewRad.Radius = oRadius.Radius - Dist
        oNewRad.StartAngle = oRadius.StartAngle
        Return oNewRad

    End Function

    ''' <summary>
    ''' Intersects the two lines as if extended without limit, returning the crossing through XCoord
    ''' and YCoord. It returns False, leaving the coordinates untouched, when both lines are
    ''' vertical or their slopes are exactly equal.
    ''' </summary>
    Private Function GetConnectionPoint(ByVal Line1 As LineSegment, ByVal Line2 As LineSegment, ByRef XCoord As Double, ByRef YCoord As Double) As Boolean
        Dim B As Double, D As Double
        Dim Ret As Boolean
        Dim m1 As Double, m2 As Double
        Dim tLine1 As LineSegment, tLine2 As LineSegment

        ' A vertical line has no finite slope. Its X is used directly, and Y comes from the other
        ' line's angle: for x = 3 against a 45° line through (0,1), Y = 1 + 3·tan 45° = 4.
        If Line1.StartX = Line1.EndX Or Line2.StartX = Line2.EndX Then
            ' This is a special case, In this case one of the lines is vertical (constant X, no finite slope)
            If Not (Line1.StartX = Line1.EndX And Line2.StartX = Line2.EndX) Then
                ' tLine1 is always the vertical line and tLine2 the sloped one, whichever order
                ' they came in.
                If Line1.StartX = Line1.EndX Then
                    tLine1 = Line1
                    tLine2 = Line2
                Else
                    tLine2 = Line1
                    tLine1 = Line2
                End If

                m1 = GetAngle(tLine2)
                Ret = True

                ' Calculate point of intersection between two lines
                XCoord = tLine1.StartX
                YCoord = tLine2.StartY + (XCoord - tLine2.StartX) * (Math.Tan(m1))
            End If
        Else
            m1 = (Line1.EndY - Line1.StartY) / (Line1.EndX - Line1.StartX)
            m2 = (Line2.EndY - Line2.StartY) / (Line2.EndX - Line2.StartX)

            ' Slopes are compared exactly, so lines that differ only by rounding still get a
            ' crossing, possibly very far away.
            If m1 <> m2 Then
                ' B and D are the y-intercepts. For y = x through (0,0) and (1,1), and y = −x + 4
                ' through (0,4) and (1,3): B = 0, D = 4, X = (4 − 0)/(1 − (−1)) = 2, Y = 2.
                B = ((Line1.EndY - Line1.StartY) / (Line1.EndX - Line1.StartX)) * -Line1.StartX + Line1.StartY
                D = ((Line2.EndY - Line2.StartY) / (Line2.EndX - Line2.StartX)) * -Line2.StartX + Line2.StartY

                ' Calculate point of intersection between two lines
                If Line1.EndX = Line1.StartX Then
                    XCoord = Line1.StartX
                ElseIf Line2.EndX = Line2.StartX Then
                    XCoord = Line2.StartX
                Else
                    XCoord = (D - B) / (m1 - m2)
                End If

                If Line1.EndX = Line1.StartX Then
                    YCoord = m2 * XCoord + D
                Else
                    YCoord = m1 * XCoord + B
                End If

                Ret = True
            End If
        End If

        If Ret = True Then
            Return True
        Else
            Return Ret
        End If

    End Function

    ''' <summary>
    ''' Moves LineSeg's end onto the circle of RadiusSeg, which is left unchanged. The maths works
    ''' relative to the circle's centre: DX and DY give the direction, CX the length and A the cross
    ''' product of the two endpoints. Root = R²·CX² − A² is the discriminant: below zero there is no
    ''' contact, zero is a tangent and above zero there are two crossings.
    ''' </summary>
    Private Function GetLineRadiusConnection(ByRef LineSeg As LineSegment, ByRef RadiusSeg As RadiusSegment, Optional ByVal InDirectionOfLine As Boolean = False) As LineSegment
        Dim XCoord1 As Single, XCoord2 As Single, XCoord As Single
        Dim YCoord1 As Single, YCoord2 As Single, YCoord As Single
        Dim Root As Double
        Dim A As Double, B As Double, CX As Double, D As Double
        Dim R As Single
        Dim YDir As Single

        Dim RadX1 As Single, RadY1 As Single
        Dim RadX2 As Single, RadY2 As Single
        Dim DX As Double, DY As Double
        Dim XIntPoint As Point, XIntPoint2 As Point

        RadX1 = LineSeg.StartX - RadiusSeg.CenterX
        RadY1 = LineSeg.StartY - RadiusSeg.CenterY
        RadX2 = LineSeg.EndX - RadiusSeg.CenterX
        RadY2 = LineSeg.EndY - RadiusSeg.CenterY

        DX = RadX2 - RadX1
        DY = RadY2 - RadY1
        CX = Math.Sqrt(Math.Pow(DX, 2) + Math.Pow(DY, 2))
        A = (RadX1 * RadY2 - RadX2 * RadY1)

        R = RadiusSeg.Radius
        ' YDir is the sign of DY with zero counted as +1, so a horizontal line still gets a
        ' defined order of its two crossings.
        If DY < 0 Then  '  Sign of DY
            YDir = -1
        Else
            YDir = 1
        End If

        XIntPoint = New Point
        XIntPoint2 = New Point

        ' Example: R = 5 and a line from (−10,3) to (10,3) give DX = 20, DY = 0, CX = 20, A = −60
        ' and Root = 25·400 − 3600 = 6400. The two-crossing branch then yields (4,3) and (−4,3)
        ' relative to the centre.
        Root = ((R ^ 2) * (CX ^ 2)) - (A ^ 2)

        ' Slightly negative values down to −0.75 are treated as tangent. This bound is absolute on
        ' a squared product, so how much slack it gives depends on the size of R and CX.
        If Root < 0 And Root > -0.75 Then   '  Account for rounding errors
            Root = 0
        End If

        ' For an almost vertical line the discriminant is overridden. An X within 0.001 of the
        ' circle's left or right edge counts as a tangent, and an X strictly inside the circle
        ' forces the two-crossing branch. That branch recomputes the square root from R, CX and A
        ' rather than using Root.
        If System.Math.Abs(DX) <= 0.001 Then
            If System.Math.Abs(LineSeg.StartX - (RadiusSeg.CenterX + RadiusSeg.Radius)) < 0.001 Or System.Math.Abs(LineSeg.StartX - (RadiusSeg.CenterX - RadiusSeg.Radius)) < 0.001 Then
                Root = 0
            ElseIf LineSeg.StartX < RadiusSeg.CenterX + RadiusSeg.Radius And LineSeg.StartX > RadiusSeg.CenterX - RadiusSeg.Radius Then
                Root = 1
            End If
        End If

        ' With no contact the line is left untouched.
        If Root < 0 Then
            ' No Connection
        ElseIf Root = 0 Then
            ' One tangential connection
            XIntPoint.X = ((A * DY) + (YDir * DX * Math.Sqrt(Root))) / Math.Pow(CX, 2)
            XIntPoint.Y = ((-A * DX) + (Math.Abs(DY) * Math.Sqrt(Root))) / Math.Pow(CX, 2)
            ' The tangent point is shifted back from centre-relative to absolute coordinates
            ' before it becomes the line's end.
            LineSeg.EndX = XIntPoint.X + RadiusSeg.CenterX
            LineSeg.EndY = XIntPoint.Y + RadiusSeg.CenterY
        Else
            ' Two intersection points
            XIntPoint.X = ((A * DY) + (YDir * DX * Math.Sqrt(((R ^ 2) * (CX ^ 2)) - (A ^ 2)))) / (CX ^ 2)
            XIntPoint2.X = ((A * DY) - (YDir * DX * Math.Sqrt(((R ^ 2) * (CX ^ 2)) - (A ^ 2)))) / (CX ^ 2)

            XIntPoint.Y = ((-A * DX) + (Math.Abs(DY) * Math.Sqrt(((R ^ 2) * (CX ^ 2)) - (A ^ 2)))) / (CX ^ 2)
            XIntPoint2.Y = ((-A * DX) - (Math.Abs(DY) * Math.Sqrt(((R ^ 2) * (CX ^ 2)) - (A ^ 2)))) / (CX ^ 2)

            Dim X As Double, Y As Double
            Dim R2 As Double, R3 As Double
            Dim CX2 As Double, CY2 As Double
            Dim Angle As Double

            Angle = GetAngle(LineSeg)
            ' By default the crossing nearer to the arc's far end is kept. CX2 and CY2 are that
            ' end relative to the centre, matching the centre-relative crossings.
            If Not InDirectionOfLine Then

                '  Compare Distances between the two intPoints on the radius and
                '  the end of the arc to see which is the closer.

                CX2 = RadiusSeg.Radius * Math.Cos(RadiusSeg.StartAngle + RadiusSeg.EndAngle)
                CY2 = RadiusSeg.Radius * Math.Sin(RadiusSeg.StartAngle + RadiusSeg.EndAngle)
                R2 = Math.Sqrt(Math.Pow(CX2 - XIntPoint.X, 2) + Math.Pow(CY2 - XIntPoint.Y, 2))
                R3 = Math.Sqrt(Math.Pow(CX2 - XIntPoint2.X, 2) + Math.Pow(CY2 - XIntPoint2.Y, 2))
            Else

                '  Compare Distances between the two intPoints on the radius and
                '  the end of the tangent line to see which is the closer.

                R2 = Math.Sqrt(Math.Pow(RadiusSeg.CenterX + XIntPoint.X - LineSeg.EndX, 2) + Math.Pow(RadiusSeg.CenterY + XIntPoint.Y - LineSeg.EndY, 2))
                R3 = Math.Sqrt(Math.Pow(RadiusSeg.CenterX + XIntPoint2.X - LineSeg.EndX, 2) + Math.Pow(RadiusSeg.CenterY + XIntPoint2.Y - LineSeg.EndY, 2))

            End If

            ' On equal distances the first crossing is used.
            If R2 > R3 Then
                LineSeg.EndX = XIntPoint2.X + RadiusSeg.CenterX
                LineSeg.EndY = XIntPoint2.Y + RadiusSeg.CenterY
            Else
                LineSeg.EndX = XIntPoint.X + RadiusSeg.CenterX
                LineSeg.EndY = XIntPoint.Y + RadiusSeg.CenterY
            End If
        End If

    End Function

    ''' <summary>
    ''' Same line/circle maths as GetLineRadiusConnection, but nothing is modified and the crossings
    ''' come back in absolute coordinates. With no contact both points are left as passed in, a
    ''' tangent sets only Point1, and two crossings set both. The near-vertical override is not
    ''' applied here.
    ''' </summary>
    Private Sub GetLineRadiusConnectionPoints(ByVal lineseg As LineSegment, ByVal RadiusSeg As RadiusSegment, ByRef Point1 As Point, ByRef Point2 As Point)
        Dim XCoord1 As Single, XCoord2 As Single, XCoord As Single
        Dim YCoord1 As Single, YCoord2 As Single, YCoord As Single
        Dim Root As Double
        Dim A As Double, B As Double, CX As Double, D As Double
        Dim R As Single
        Dim YDir As Single
        Dim RadX1 As Single, RadY1 As Single
        Dim RadX2 As Single, RadY2 As Single
        Dim DX As Double, DY As Double

        RadX1 = lineseg.StartX - RadiusSeg.CenterX
        RadY1 = lineseg.StartY - RadiusSeg.CenterY
        RadX2 = lineseg.EndX - RadiusSeg.CenterX
        RadY2 = lineseg.EndY - RadiusSeg.CenterY

        DX = RadX2 - RadX1
        DY = RadY2 - RadY1
        CX = Math.Sqrt(Math.Pow(DX, 2) + Math.Pow(DY, 2))
        A = (RadX1 * RadY2 - RadX2 * RadY1)
        R = RadiusSeg.Radius
        If DY < 0 Then  '  Sign of DY
            YDir = -1
        Else
            YDir = 1
        End If

        Root = ((R ^ 2) * (CX ^ 2)) - (A ^ 2)
        If Root < 0 And Root > -0.75 Then
            '  Account for rounding errors
            Root = 0
        End If

        If Root < 0 Then
            ' No Connection
        ElseIf Root = 0 Then
            ' One tangential connection
            Point1 = New Point
            ' Root is 0 here, so the square-root terms vanish and the point is the foot of the
            ' perpendicular from the centre.
            Point1.X = ((A * DY) + (YDir * DX * Math.Sqrt(Root))) / (CX ^ 2)
            Point1.Y = ((-A * DX) + (Math.Abs(DY) * Math.Sqrt(Root))) / (CX ^ 2)
            Point1.X += RadiusSeg.CenterX
            Point1.Y += RadiusSeg.CenterY
        Else
            '  Two intersection points
            Point1 = New Point
            Point2 = New Point
            Point1.X = ((A * DY) + (YDir * DX * Math.Sqrt(((R ^ 2) * (CX ^ 2)) - (A ^ 2)))) / (CX ^ 2)
            Point2.X = ((A * DY) - (YDir * DX * Math.Sqrt(((R ^ 2) * (CX ^ 2)) - (A ^ 2)))) / (CX ^ 2)
            Point1.Y = ((-A * DX) + (Math.Abs(DY) * Math.Sqrt(((R ^ 2) * (CX ^ 2)) - (A ^ 2)))) / (CX ^ 2)
            Point2.Y = ((-A * DX) - (Math.Abs(DY) * Math.Sqrt(((R ^ 2) * (CX ^ 2)) - (A ^ 2)))) / (CX ^ 2)
            Point1.X += RadiusSeg.CenterX
            Point1.Y += RadiusSeg.CenterY
            Point2.X += RadiusSeg.CenterX
            Point2.Y += RadiusSeg.CenterY
        End If

    End Sub

    ''' <summary>
    ''' True when the point lies on the segment itself, within 0.0001. First it must sit on the
    ''' infinite line; then it must lie ahead of the start and no farther away than the end. For the
    ''' line (0,0)–(10,0), the point (5,0) passes, while (−5,0) points the opposite way from the
    ''' start and fails.
    ''' </summary>
    Private Function IsPointOnLine(ByVal LineSeg As LineSegment, ByVal oPoint As Point) As Boolean
        Dim Dist As Double, m As Double, B As Double, A As Double
        Dim Ret As Boolean
        Ret = False

        Dim TestVal As Double
        TestVal = 0.0001

        'Check to see if point is on line or extension of line with a certain accuracy TestVal
        If Math.Abs(LineSeg.EndX - LineSeg.StartX) < TestVal Then
            Dist = Math.Abs(LineSeg.EndX - oPoint.X)
        Else
            m = (LineSeg.EndY - LineSeg.StartY) / (LineSeg.EndX - LineSeg.StartX)
            B = (LineSeg.EndX * LineSeg.StartY - LineSeg.StartX * LineSeg.EndY) / (LineSeg.EndX - LineSeg.StartX)
            Dist = Math.Abs(oPoint.Y - m * oPoint.X - B) / Math.Sqrt(m ^ 2 + 1)
        End If

        If Dist < TestVal Then
            Dim LineAngle As Double
            LineAngle = GetAngle(LineSeg)

            Dim PointAngle As Double
            PointAngle = GetAngle(LineSeg.StartX, LineSeg.StartY, oPoint.X, oPoint.Y)

            'The point must lie in the direction of the line from its start point
            If Math.Abs(LineAngle - PointAngle) < TestVal Or Math.Abs(Math.Abs(LineAngle - PointAngle) - 2 * Math.PI) < TestVal Then
                Dim LenX, LenP, DistLineStartToPoint As Double
                ' Lengths are rounded to 6 and then 5 decimals before comparing, so floating-point
                ' noise at the end point does not reject a point that sits exactly on it.
                LenX = Math.Sqrt(Math.Pow(LineSeg.StartX - Math.Round(Math.Round(LineSeg.EndX, 6), 5), 2) + Math.Pow(LineSeg.StartY - Math.Round(Math.Round(LineSeg.EndY, 6), 5), 2))
                DistLineStartToPoint = Math.Sqrt(Math.Pow(LineSeg.StartX - oPoint.X, 2) + Math.Pow(LineSeg.StartY - oPoint.Y, 2))
                LenP = DistLineStartToPoint
                If LenP > -TestVal Then
                    If Math.Round(Math.Round(LenP, 6), 5) <= Math.Round(Math.Round(LenX, 6), 5) + TestVal Then Ret = True 'if LenP is within TestVal of the line length then it is on the end of the line
                End If
            Else
                ' A point that is not ahead of the start is accepted only if it coincides with the
                ' start within 0.0001.
                Dim Dist2 As Double
                Dist2 = Math.Sqrt(Math.Pow(LineSeg.StartX - oPoint.X, 2) + Math.Pow(LineSeg.StartY - oPoint.Y, 2))
                If Dist2 <= TestVal Then Ret = True
            End If
        End If

        Return Ret
    End Function

    ''' <summary>
    ''' True when the point lies on the circle, within 0.0001 after rounding, and its angle from the
    ''' centre falls inside the arc's sweep.
    ''' </summary>
    Private Function IsPointOnArc(ByVal RadSeg As RadiusSegment, ByVal oPoint As Point) As Boolean
        Dim Center2Point As Double
        Dim Ret As Boolean = False

        Dim TestVal As Double
        TestVal = 0.0001

        Center2Point = Math.Sqrt(Math.Pow(RadSeg.CenterX - oPoint.X, 2) + Math.Pow(RadSeg.CenterY - oPoint.Y, 2))
        If Math.Abs(Math.Round(Math.Round(Center2Point, 6), 5) - Math.Round(Math.Round(RadSeg.Radius, 6), 5)) <= TestVal Then
            Dim oAngle As Double, oStartAngle As Double, oAngleSpan As Double
            oAngle = GetAngle(RadSeg.CenterX, RadSeg.CenterY, oPoint.X, oPoint.Y)
            oStartAngle = RadSeg.StartAngle
            oAngleSpan = RadSeg.EndAngle
            ' A negative sweep is turned into a positive one starting from the other end, so every
            ' check below runs counter-clockwise from oStartAngle.
            If oAngleSpan < 0 Then
                oStartAngle += oAngleSpan
                oAngleSpan = Math.Abs(oAngleSpan)
            End If
            ' A negative start is raised by 2π once. For example, −π/2 becomes 3π/2.
            If oStartAngle < 0 Then oStartAngle += 2 * Math.PI

            ' If the point's angle is below the start, it is retried one turn higher. With a start
            ' of 6.109 (350°) and a sweep of 0.349 (20°), a point at 0.087 (5°) becomes 6.370,
            ' which lies within 6.109 to 6.458, so it counts.
            If Math.Round(Math.Round(oAngle, 6), 5) >= Math.Round(Math.Round(oStartAngle, 6), 5) - TestVal Then
                If Math.Round(Math.Round(oAngle, 6), 5) <= Math.Round(Math.Round(oStartAngle + oAngleSpan, 6), 5) + TestVal Then Ret = True
            Else
                oAngle += 2 * Math.PI
                If Math.Round(Math.Round(oAngle, 6), 5) >= Math.Round(Math.Round(oStartAngle, 6), 5) - TestVal AndAlso Math.Round(Math.Round(oAngle, 6), 5) <= Math.Round(Math.Round(oStartAngle + oAngleSpan, 6), 5) + TestVal Then Ret = True
            End If
        End If

        Return Ret
    End Function

    ''' <summary>
    ''' Treats oSegs as a closed loop, pairing each segment with the next one and the last with the
    ''' first. Only line/arc pairs are handled, and each arc is trimmed to the line crossing that
    ''' both segments actually contain. An empty array runs no pass, and a single segment pairs with
    ''' itself and is skipped.
    ''' </summary>
    Private Sub TrimSegments(ByRef oSegs() As CompSegment)
        Dim iIndex As Integer
        Dim oLine As LineSegment
        Dim oRadius As RadiusSegment
        Dim oCompSeg1 As CompSegment, oCompSeg2 As CompSegment
        Dim b As Double
        Dim IsLineSeg1 As Boolean

        Dim oPoints(1) As Point
        Dim oPointToTrimTo As Point
        For iIndex = 0 To UBound(oSegs)
            ' oCompSeg1 is a working copy of the following segment. It is written back at the end
            ' of the pass, so the next pass sees any trimmed arc.
            If iIndex = UBound(oSegs) Then
                oCompSeg1 = oSegs(0)
            Else
                oCompSeg1 = oSegs(iIndex + 1)
            End If

            If Not (oSegs(iIndex).Seg.SegmentType = SegmentTypes.Line And oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Or oSegs(iIndex).Seg.SegmentType = SegmentTypes.Radius And oCompSeg1.Seg.SegmentType = SegmentTypes.Line) Then
                Continue For
            End If


            ' Line and arc are picked out whatever their order. IsLineSeg1 records whether the
            ' line comes first and is passed to TrimRadiusSegment as StartPoint.
            If oSegs(iIndex).Seg.SegmentType = SegmentTypes.Line Then
                IsLineSeg1 = True
                oLine = CType(oSegs(iIndex).LineSeg, LineSegment)
                oRadius = oCompSeg1.RadSeg
            Else
                IsLineSeg1 = False
                oLine = CType(oCompSeg1.LineSeg, LineSegment)
                oRadius = oSegs(iIndex).RadSeg
            End If

            Dim oLineAngle As Double = GetAngle(oLine)
            ' ReDim gives fresh, empty point slots on every pass, so crossings from an earlier
            ' pair cannot leak into this one.
            ReDim oPoints(1)
            GetLineRadiusConnectionPoints(oLine, oRadius, oPoints(0), oPoints(1))

            Dim bOnLine(1) As Boolean
            Dim bOnArc(1) As Boolean
            oPointToTrimTo = Nothing

            ' With two crossings, both are rounded to 5 decimals so the on-line and on-arc tests
            ' are not thrown off by float noise.
            If Not oPoints(0) Is Nothing And Not oPoints(1) Is Nothing Then
                Dim pointx1 As Double, pointy1 As Double
                Dim pointx2 As Double, pointy2 As Double

                pointx1 = Math.Round(Math.Round(oPoints(0).X, 6), 5)
                pointy1 = Math.Round(Math.Round(oPoints(0).Y, 6), 5)
                pointx2 = Math.Round(Math.Round(oPoints(1).X, 6), 5)
                pointy2 = Math.Round(Math.Round(oPoints(1).Y, 6), 5)

                oPoints(0).X = pointx1
                oPoints(0).Y = pointy1
                oPoints(1).X = pointx2
                oPoints(1).Y = pointy2

                bOnLine(0) = IsPointOnLine(oLine, oPoints(0))
                bOnLine(1) = IsPointOnLine(oLine, oPoints(1))

                bOnArc(0) = IsPointOnArc(oRadius, oPoints(0))
                bOnArc(1) = IsPointOnArc(oRadius, oPoints(1))

                ' When both points lie on the line, the one that also lies on the arc is chosen,
                ' but only if exactly one does. An ambiguous pair trims nothing.
                If bOnLine(0) And bOnLine(1) Then
                    If bOnArc(0) And Not bOnArc(1) Then
                        oPointToTrimTo = oPoints(0)
                    ElseIf bOnArc(1) And Not bOnArc(0) Then
                        oPointToTrimTo = oPoints(1)
                    End If
                Else
                    ' Otherwise the first point lying on both the line and the arc is chosen.
                    If bOnLine(0) And bOnArc(0) Then
                        oPointToTrimTo = oPoints(0)
                    ElseIf bOnLine(1) And bOnArc(1) Then
                        oPointToTrimTo = oPoints(1)
                    End If
                End If

            ElseIf Not oPoints(0) Is Nothing Then
                oPointToTrimTo = oPoints(0)
            ElseIf Not oPoints(1) Is Nothing Then
                oPointToTrimTo = oPoints(1)
            End If

            If Not oPointToTrimTo Is Nothing Then
                ' Only the arc is reshaped here: with IsLineSeg1 True its start angle is kept and
                ' its end moves to the point, and with False its end is kept and its start moves
                ' to the point.
                TrimRadiusSegment(oRadius, oPointToTrimTo, IsLineSeg1)

                Dim oLineAngle2 As Double
                oLineAngle2 = GetAngle(oLine)

                ' The trimmed arc is stored back into whichever CompSegment holds the arc. A line
                ' is stored back only if its direction changed by less than 1° (π/180 rad).
                If oSegs(iIndex).Seg.SegmentType = SegmentTypes.Line Then
                    If Math.Abs(oLineAngle2 - oLineAngle) < 1 / 180 * Math.PI Then
                        oSegs(iIndex).LineSeg = oLine
                        oSegs(iIndex).Seg = oLine
                    End If
                Else
                    oSegs(iIndex).RadSeg = oRadius
                    oSegs(iIndex).Seg = oRadius
                End If

                If oCompSeg1.Seg.SegmentType = SegmentTypes.Line Then
                    If Math.Abs(oLineAngle2 - oLineAngle) < 1 / 180 * Math.PI Then
                        oCompSeg1.LineSeg = oLine
                        oCompSeg1.Seg = oLine
                    End If
                Else
                    oCompSeg1.RadSeg = oRadius
                    oCompSeg1.Seg = oRadius
                End If
            End If

            oSegs(iIndex) = oSegs(iIndex)
            ' On the last pass the partner is segment 0, so segment 0 can be rewritten after it
            ' was first processed.
            If iIndex = UBound(oSegs) Then
                oSegs(0) = oCompSeg1
            Else
                oSegs(iIndex + 1) = oCompSeg1
            End If
        Next

    End Sub

    ''' <summary>
    ''' Replaces oLine with a new segment, either from oPoint to the old end (StartPoint True) or
    ''' from the old start to oPoint.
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
    ''' Rebuilds the arc so one end lands on the angle of oPoint from the centre. The point is not
    ''' checked against the radius. StartPoint True keeps the start angle and recomputes the sweep;
    ''' False keeps the far end and moves the start.
    ''' </summary>
    Private Sub TrimRadiusSegment(ByRef oRad As RadiusSegment, ByVal oPoint As Point, ByVal StartPoint As Boolean)
        Dim CurrSA As Double, CurrEA As Double, oEndAngle As Double
        Dim oNewRad As RadiusSegment
        CurrSA = oRad.StartAngle
        ' A negative start is raised by 2π so that it and oEndAngle are measured in the same turn
        ' as GetAngle's result.
        If CurrSA < 0 Then
            CurrSA += 2 * Math.PI
        End If
        CurrEA = oRad.EndAngle
        oEndAngle = CurrSA + CurrEA

        Dim Angle As Double
        Angle = GetAngle(oRad.CenterX, oRad.CenterY, oPoint.X, oPoint.Y)

        If StartPoint = False Then
            ' For a counter-clockwise arc whose new start angle lies past the end, one turn is
            ' subtracted so the sweep stays positive. Start 0 with sweep π/2 trimmed at π/4 gives
            ' start π/4 with sweep π/4.
            If CurrEA > 0 And (oEndAngle - Angle) <= -0.0001 Then
                Angle -= 2 * Math.PI
            End If
            CurrEA = oEndAngle - Angle
            oNewRad = New RadiusSegment(oRad.Radius, oRad.CenterX, oRad.CenterY, Angle, CurrEA)
        Else
            ' For a counter-clockwise arc whose new end angle lies before the start, one turn is
            ' added. Start 3π/2 with sweep π trimmed at π/4 gives π/4 + 2π − 3π/2 = 3π/4.
            If CurrEA > 0 And (Angle - CurrSA) <= -0.0001 Then
                Angle += 2 * Math.PI
            End If
            CurrEA = Angle - CurrSA
            oNewRad = New RadiusSegment(oRad.Radius, oRad.CenterX, oRad.CenterY, CurrSA, CurrEA)
        End If

        ' The ByRef argument is replaced with the new segment, so the caller's variable points to
        ' the trimmed arc.
        oRad = oNewRad
    End Sub
#End Region

End Class
