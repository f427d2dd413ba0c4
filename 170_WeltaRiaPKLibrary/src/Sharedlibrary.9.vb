' Computes where offset window-component edges meet and draws a surround band around a glass
' opening. GetConnectionLoc shifts two adjacent line or arc segments by their component offsets
' with OffsetLine and OffsetRadius, then trims them to each other with Fillet. Fillet hands two
' lines to GetConnectionPoint and a line plus an arc to GetLineRadiusConnection, and
' GetConnectionLoc reads the joint off the trimmed copies or, for two arcs, intersects the circles
' itself. GetSweepAngle supplies the direction-aware angle measure that the line-arc code uses to
' rank candidate crossings. DrawSurround runs CalcCompLengths twice, once for an inner and once
' for an outer outline, and fills one region per segment between them, optionally recording the
' inner outline on the glass.
Option Explicit On

Imports DorroTo.RenderControls
Imports DorroTo.RenderControl
Imports DorroTo.RenderControl.Primes

Partial Public Class SharedLibrary : Inherits WeltaRia.VSAPKLibrary
    Partial Public Class CalcComLengthHelpers : Inherits VSACommon
        ''' <summary>
        ''' Returns the joint between two consecutive component segments after each has been moved
        ''' by its own offset. All trimming happens on new offset copies held in OSS, so the Seg
        ''' geometry of the inputs is not moved by Fillet.
        ''' </summary>
        Public Shared Function GetConnectionLoc(ByVal oCompSeg1 As CompSegment, ByVal oCompSeg2 As CompSegment, ByVal CompOffset1 As Single, ByVal CompOffset2 As Single) As WeltaRia.Point
            Dim oLine As LineSegment
            Dim OS(1) As WeltaRia.LineSegment
            Dim oPoint As WeltaRia.Point
            ' OSR keeps the offset arcs so the arc-to-arc branch below can read their centers,
            ' radii and angles; it is filled only for arc segments, and that branch is reached
            ' only when neither copy is a line.
            Dim OSR(1) As WeltaRia.RadiusSegment
            Dim OSS(1) As WeltaRia.ISegment
            oPoint = New WeltaRia.Point
            ' Typed views of the generic segment are needed because OffsetLine and OffsetRadius
            ' take concrete types; a segment that is neither Line nor Radius leaves both views
            ' unset.
            If oCompSeg1.Seg.SegmentType = SegmentTypes.Line Then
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
                OS(0) = OffsetLine(oCompSeg1.LineSeg, -CompOffset1)
                ' A fresh LineSegment is built from the offset line so Fillet, which edits its
                ' ByRef arguments in place, works on a separate object.
                OSS(0) = New WeltaRia.LineSegment(OS(0).StartX, OS(0).StartY, OS(0).EndX, OS(0).EndY)
            Else
                ' EndAngle is used as the arc's signed sweep throughout this file. With a positive
                ' sweep the radius grows by CompOffset1 (OffsetRadius subtracts its distance);
                ' otherwise it shrinks by it.
                If oCompSeg1.RadSeg.EndAngle > 0 Then
                    OSR(0) = OffsetRadius(oCompSeg1.RadSeg, -CompOffset1)
                Else
                    OSR(0) = OffsetRadius(oCompSeg1.RadSeg, CompOffset1)
                End If
                OSS(0) = New WeltaRia.RadiusSegment(OSR(0).Radius, OSR(0).CenterX, OSR(0).CenterY, OSR(0).StartAngle, OSR(0).EndAngle)
            End If
            If oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
                OS(1) = OffsetLine(oCompSeg2.LineSeg, -CompOffset2)
                OSS(1) = New WeltaRia.LineSegment(OS(1).StartX, OS(1).StartY, OS(1).EndX, OS(1).EndY)
            Else
                If oCompSeg2.RadSeg.EndAngle > 0 Then
                    OSR(1) = OffsetRadius(oCompSeg2.RadSeg, -CompOffset2)
                Else
                    OSR(1) = OffsetRadius(oCompSeg2.RadSeg, CompOffset2)
                End If
                OSS(1) = New WeltaRia.RadiusSegment(OSR(1).Radius, OSR(1).CenterX, OSR(1).CenterY, OSR(1).StartAngle, OSR(1).EndAngle)
            End If
            ' Fillet trims the offset copies so they meet: for two lines it moves OSS(0)'s end and
            ' OSS(1)'s start to their intersection, for a line and an arc it moves the line's
            ' touching end, and two arcs are left as they are and handled below.
            Fillet(OSS(0), OSS(1))
            ' Once a line is involved its trimmed endpoint is the joint: the first segment's end
            ' when it is a line, otherwise the second segment's start, which Fillet restores to
            ' the line's own direction after working on a reversed copy.
            If OSS(0).SegmentType = SegmentTypes.Line Then
                oLine = OSS(0)
                oPoint.X = oLine.EndX
                oPoint.Y = oLine.EndY
            ElseIf OSS(1).SegmentType = SegmentTypes.Line Then
                oLine = OSS(1)
                oPoint.X = oLine.StartX
                oPoint.Y = oLine.StartY
            ElseIf OSR(0).CenterX = OSR(1).CenterX And OSR(0).CenterY = OSR(1).CenterY Then
                oPoint.X = OSR(0).CenterX + OSR(0).Radius * Math.Cos(OSR(0).StartAngle)
                oPoint.Y = OSR(0).CenterY + OSR(0).Radius * Math.Sin(OSR(0).StartAngle)
            Else
                Dim k As Integer
                Dim Angle(2) As Double

                ' Each pass compares the first arc's far end (start plus sweep) with the second
                ' arc's start, and the reverse, within 0.03125 radians; passes 1 and 2 add 2π to
                ' one of the two starts so a match across the 0/2π seam is still found.
                For k = 0 To 2
                    Angle(1) = OSR(0).StartAngle
                    If k = 1 Then
                        Angle(1) = Angle(1) + 6.2831853071795862
                    End If
                    Angle(2) = OSR(1).StartAngle
                    If k = 2 Then
                        Angle(2) = Angle(2) + 6.2831853071795862
                    End If
                    ' The first arc ends where the second begins, so the joint is the first arc's
                    ' end point.
                    If Angle(1) + OSR(0).EndAngle + 0.03125 > Angle(2) And Angle(1) + OSR(0).EndAngle - 0.03125 < Angle(2) Then
                        oPoint.X = OSR(0).CenterX + OSR(0).Radius * Math.Cos(OSR(0).StartAngle + OSR(0).EndAngle)
                        oPoint.Y = OSR(0).CenterY + OSR(0).Radius * Math.Sin(OSR(0).StartAngle + OSR(0).EndAngle)
                    ElseIf Angle(2) + OSR(1).EndAngle + 0.03125 > Angle(1) And Angle(2) + OSR(1).EndAngle - 0.03125 < Angle(1) Then
                        ' The second arc ends where the first begins, so the joint is the first
                        ' arc's start point.
                        oPoint.X = OSR(0).CenterX + OSR(0).Radius * Math.Cos(OSR(0).StartAngle)
                        oPoint.Y = OSR(0).CenterY + OSR(0).Radius * Math.Sin(OSR(0).StartAngle)
                    Else
                        Dim CenterLength As Double
                        ' No arc ends line up, so the joint comes from intersecting the two full
                        ' circles, starting from the distance between their centers.
                        CenterLength = Math.Sqrt(Math.Pow(CDbl(OSR(0).CenterX - OSR(1).CenterX), 2) + Math.Pow(CDbl(OSR(0).CenterY - OSR(1).CenterY), 2))
                        If CenterLength > (OSR(0).Radius + OSR(1).Radius) Then
                            ' Circles that miss each other by no more than 0.03125 are treated as
                            ' touching, and the joint is the point on the first circle facing the
                            ' second center; a larger gap, or one circle inside the other, leaves
                            ' oPoint unchanged on this pass.
                            If CenterLength <= (OSR(0).Radius + OSR(1).Radius + 0.03125F) Then
                                Dim OS4PointAngle As Double
                                OS4PointAngle = DrawingHelpers.GetAngle(OSR(0).CenterX, OSR(0).CenterY, OSR(1).CenterX, OSR(1).CenterY)
                                oPoint.X = OSR(0).CenterX + OSR(0).Radius * Math.Cos(OS4PointAngle)
                                oPoint.Y = OSR(0).CenterY + OSR(0).Radius * Math.Sin(OS4PointAngle)
                            End If
                        ElseIf CenterLength >= Math.Abs(OSR(0).Radius - OSR(1).Radius) Then
                            Dim A As Double
                            ' Two-circle intersection: A is the distance from the first center
                            ' along the center line to the common chord, and O2 is half the chord.
                            ' Example: radii 5 and 5, centers (0,0) and (8,0): A = (25 − 25 + 64)
                            ' / 16 = 4, MidPoint = (4,0), O2 = 3, giving dPoint (4,−3) and tPoint2
                            ' (4,3).
                            A = (Math.Pow(OSR(0).Radius, 2) - Math.Pow(OSR(1).Radius, 2) + Math.Pow(CenterLength, 2)) / (2 * CenterLength)
                            Dim MidPoint As New WeltaRia.Point, dPoint As New WeltaRia.Point, tPoint2 As New WeltaRia.Point
                            Dim O2 As Double
                            MidPoint.X = OSR(0).CenterX + A * (OSR(1).CenterX - OSR(0).CenterX) / CenterLength
                            MidPoint.Y = OSR(0).CenterY + A * (OSR(1).CenterY - OSR(0).CenterY) / CenterLength
                            O2 = Math.Sqrt(Math.Pow(OSR(0).Radius, 2) - Math.Pow(A, 2))
                            dPoint.X = MidPoint.X + O2 * (OSR(1).CenterY - OSR(0).CenterY) / CenterLength
                            dPoint.Y = MidPoint.Y - O2 * (OSR(1).CenterX - OSR(0).CenterX) / CenterLength
                            tPoint2.X = MidPoint.X - O2 * (OSR(1).CenterY - OSR(0).CenterY) / CenterLength
                            tPoint2.Y = MidPoint.Y + O2 * (OSR(1).CenterX - OSR(0).CenterX) / CenterLength
                            Dim tPoint As New WeltaRia.Point
                            tPoint.X = OSR(0).CenterX + OSR(0).Radius * Math.Cos(OSR(0).StartAngle)
                            tPoint.Y = OSR(0).CenterY + OSR(0).Radius * Math.Sin(OSR(0).StartAngle)
                            Dim BDist As Double
                            Dim ADist As Double
                            ' Of the two crossings, the one nearer the first arc's start point
                            ' wins; equal distances pick tPoint2.
                            BDist = Math.Sqrt(Math.Pow(dPoint.X - tPoint.X, 2) + Math.Pow(dPoint.Y - tPoint.Y, 2))
                            ADist = Math.Sqrt(Math.Pow(tPoint2.X - tPoint.X, 2) + Math.Pow(tPoint2.Y - tPoint.Y, 2))
                            If BDist < ADist Then
                                oPoint.X = dPoint.X
                                oPoint.Y = dPoint.Y
                            Else
                                oPoint.X = tPoint2.X
                                oPoint.Y = tPoint2.Y
                            End If
                        End If
                    End If
                    ' A result with both coordinates positive ends the search; otherwise the next
                    ' pass retries with a 2π-shifted start, and after the third pass whatever
                    ' oPoint last held is returned.
                    If oPoint.X > 0 And oPoint.Y > 0 Then Exit For
                Next
            End If
            Return oPoint
        End Function
        ''' <summary>
        ''' Makes two consecutive segments meet by editing the line involved; arcs are never
        ''' reshaped here. Two lines go through GetConnectionPoint, a line and an arc through
        ''' GetLineRadiusConnection with InDirectionOfLine False, and any other pairing changes
        ''' nothing.
        ''' </summary>
        Public Shared Function Fillet(ByRef ISeg1 As WeltaRia.ISegment, ByRef ISeg2 As WeltaRia.ISegment) As Boolean
            Dim LineSeg As WeltaRia.LineSegment
            Dim LineSeg2 As WeltaRia.LineSegment
            Dim RadSeg As WeltaRia.RadiusSegment
            Dim RadSeg2 As WeltaRia.RadiusSegment
            Dim P(1) As WeltaRia.RadiusSegment
            Dim X As Double
            Dim Y As Double
            If ISeg1 Is Nothing Or ISeg2 Is Nothing Then Exit Function
            If ISeg1.SegmentType = SegmentTypes.Line And ISeg2.SegmentType = SegmentTypes.Line Then
                LineSeg = ISeg1
                LineSeg2 = ISeg2
                Dim bLine As Boolean
                ' Parallel lines or two vertical lines return False and both segments keep their
                ' endpoints.
                bLine = GetConnectionPoint(LineSeg, LineSeg2, X, Y)
                If bLine Then
                    LineSeg.EndX = X
                    LineSeg.EndY = Y
                    LineSeg2.StartX = X
                    LineSeg2.StartY = Y
                End If
            ElseIf (ISeg1.SegmentType = SegmentTypes.Line And ISeg2.SegmentType = SegmentTypes.Radius) Or (ISeg1.SegmentType = SegmentTypes.Radius And ISeg2.SegmentType = SegmentTypes.Line) Then
                If ISeg1.SegmentType = SegmentTypes.Line Then
                    LineSeg = ISeg1
                    RadSeg = ISeg2
                    GetLineRadiusConnection(LineSeg, RadSeg, False)
                ElseIf ISeg1.SegmentType = SegmentTypes.Radius Then
                    LineSeg2 = ISeg2
                    ' GetLineRadiusConnection only moves a line's end, so for arc-then-line both
                    ' are reversed: the line runs from its end to its start, and the arc starts at
                    ' its old far end with the sweep negated. Trimming the reversed line's end
                    ' therefore moves the real line's start.
                    LineSeg = New WeltaRia.LineSegment(LineSeg2.EndX, LineSeg2.EndY, LineSeg2.StartX, LineSeg2.StartY)
                    RadSeg2 = ISeg1
                    RadSeg = New WeltaRia.RadiusSegment(RadSeg2.Radius, RadSeg2.CenterX, RadSeg2.CenterY, RadSeg2.StartAngle + RadSeg2.EndAngle, -RadSeg2.EndAngle)
                    GetLineRadiusConnection(LineSeg, RadSeg, False)
                    ' The reversed result is swapped back so the caller's line keeps its original
                    ' end and gets the new joint as its start.
                    LineSeg2.StartX = LineSeg.EndX
                    LineSeg2.StartY = LineSeg.EndY
                    LineSeg2.EndX = LineSeg.StartX
                    LineSeg2.EndY = LineSeg.StartY
                    ' Reassigning ISeg2 makes sure the ByRef caller holds the edited line.
                    ISeg2 = LineSeg2
                End If
            End If
        End Function

        ''' <summary>
        ''' Moves a line sideways by oDist, shifting both ends by (oDist·sinθ, −oDist·cosθ) with θ
        ''' taken from DrawingHelpers.GetAngle. Example: if the angle of (0,0)-(10,0) is 0, an oDist
        ''' of 2 gives (0,−2)-(10,−2); a negative distance shifts the other way.
        ''' </summary>
        Public Shared Function OffsetLine(ByVal oLine As LineSegment, ByVal oDist As Single) As LineSegment
            Dim oNewLine As LineSegment
            Dim oAngle As Double
            oNewLine = New LineSegment
            oAngle = DrawingHelpers.GetAngle(oLine)
            oNewLine.StartX = oLine.StartX + oDist * Math.Sin(oAngle)
            oNewLine.StartY = oLine.StartY - oDist * Math.Cos(oAngle)
            oNewLine.EndX = oLine.EndX + oDist * Math.Sin(oAngle)
            oNewLine.EndY = oLine.EndY - oDist * Math.Cos(oAngle)
            Return oNewLine
        End Function
        ''' <summary>
        ''' Offsets an arc by changing only its radius: center and both angles are kept and the
        ''' radius becomes Radius − Dist, so radius 10 with Dist −2 gives 12 and with Dist 2 gives
        ''' 8. A Dist at or above the radius gives zero or a negative radius, passed on as is.
        ''' </summary>
        Public Shared Function OffsetRadius(ByVal oRadius As RadiusSegment, ByVal Dist As Single) As RadiusSegment
            Dim targetRadius As RadiusSegment
            targetRadius = New RadiusSegment
            targetRadius.CenterX = oRadius.CenterX
            targetRadius.CenterY = oRadius.CenterY
            targetRadius.EndAngle = oRadius.EndAngle
            targetRadius.Radius = oRadius.Radius - Dist
            targetRadius.StartAngle = oRadius.StartAngle
            Return targetRadius
        End Function
        ''' <summary>
        ''' Intersects the infinite lines through two segments and writes the point to XCoord and
        ''' YCoord, returning True only when a point was computed; two vertical lines or equal
        ''' slopes return False and leave the outputs untouched.
        ''' </summary>
        Public Shared Function GetConnectionPoint(ByVal Line1 As LineSegment, ByVal Line2 As LineSegment, ByRef XCoord As Double, ByRef YCoord As Double) As Boolean
            Dim YIntercept1 As Double
            Dim YIntercept2 As Double
            Dim bVertical As Boolean
            Dim m1 As Double
            Dim m2 As Double
            'Return value
            Dim bRet As Boolean
            If Line1.StartX = Line1.EndX Or Line2.StartX = Line2.EndX Then
                If Not (Line1.StartX = Line1.EndX And Line2.StartX = Line2.EndX) Then
                    Dim HVLine As LineSegment
                    Dim OtherLine As LineSegment
                    'At least one of the lines is vertical.
                    'Don't want to divide by zero in slope calculation.
                    'If both lines are vertical no work can be done.
                    'OtherLine is the vertical line.
                    'HVLine is the line whose slope we need.
                    If Line1.StartX = Line1.EndX Then
                        OtherLine = Line1
                        HVLine = Line2
                    Else
                        HVLine = Line1
                        OtherLine = Line2
                    End If
                    ' m1 holds the line's angle here, not a slope, which is why Tan turns it into
                    ' rise per unit of X below.
                    m1 = DrawingHelpers.GetAngle(HVLine)
                    bVertical = True
                    'Now calc the intercept of the line.  Since it is not vertical
                    'we use X to find Y and move along the line a segment till the
                    'X value is the same as the vertical line.
                    XCoord = OtherLine.StartX
                    YCoord = HVLine.StartY + (XCoord - HVLine.StartX) * Math.Tan(m1)
                End If
            Else
                ' Neither line is vertical in this branch, so both slopes are finite.
                m1 = (Line1.EndY - Line1.StartY) / (Line1.EndX - Line1.StartX)
                m2 = (Line2.EndY - Line2.StartY) / (Line2.EndX - Line2.StartX)
                ' Only exactly equal slopes count as parallel; nearly equal slopes divide by a
                ' tiny m1 − m2 and can give a very distant point.
                If m1 <> m2 Then
                    'Find points along the line with X = 0. =>
                    'Y = M * 0 + C
                    'Solving for C gives us the Y intercept on the vertical line.
                    YIntercept1 = (Line1.EndY - Line1.StartY) / (Line1.EndX - Line1.StartX) * (-Line1.StartX) + Line1.StartY
                    YIntercept2 = (Line2.EndY - Line2.StartY) / (Line2.EndX - Line2.StartX) * (-Line2.StartX) + Line2.StartY
                    'Now we have two equations
                    'Y = M1*X + C1
                    'Y = M2*X + C2
                    'Solving for Y gives us
                    'M1*X+C1 = M2*X+C2
                    'Moving the M2*X term gives us
                    'M1*X - M2*X + C1 = C2
                    'Moving C1 gives us
                    'M1*X - M2*X = C2 - C1
                    'Factoring out X on the left gives us
                    'X(M1-M2) = C2 - C1
                    'Dividing both sides by M1-M2 gives us
                    'X = (C2-C1) / (M1-M2)

                    If Line1.EndX = Line1.StartX Then
                        XCoord = Line1.StartX
                    ElseIf Line2.EndX = Line2.StartX Then
                        XCoord = Line2.StartX
                    Else
                        ' Example: (0,0)-(1,1) and (0,2)-(2,0) give m1 = 1, m2 = −1 and intercepts
                        ' 0 and 2, so X = (2 − 0) / (1 − (−1)) = 1 and Y = 1.
                        XCoord = (YIntercept2 - YIntercept1) / (m1 - m2)
                    End If

                    If Line1.EndX = Line1.StartX Then
                        YCoord = m2 * XCoord + YIntercept2
                    Else
                        YCoord = m1 * XCoord + YIntercept1
                    End If
                    bVertical = True
                End If
            End If
            If bVertical Then
                bRet = True
            End If
            Return bRet
        End Function

        '     * Sub Name:     GetLineRadiusConnection
        '     * Purpose:      Calculate connection point of a line and circle,
        '     *               calculates both case, connection from circle to line
        '     *               and from line to circle.
        '
        Public Shared Function GetLineRadiusConnection(ByRef LineSeg As WeltaRia.LineSegment, ByRef RadiusSeg As WeltaRia.RadiusSegment, Optional ByVal InDirectionOfLine As Boolean = True) As WeltaRia.LineSegment
            Dim DRadius As Double
            Dim D As Double
            Dim SinP As Single
            Dim LRX As Double
            Dim LRY As Double
            Dim CircleRadius As Single
            Dim SlotPoint() As WeltaRia.Point
            Dim X1, Y1 As Single
            Dim X2, Y2 As Single
            ' Coordinates are taken relative to the circle center so the origin-centred
            ' line-circle formulas apply; results are shifted back by the center when written to
            ' LineSeg.
            X1 = LineSeg.StartX - RadiusSeg.CenterX
            Y1 = LineSeg.StartY - RadiusSeg.CenterY
            X2 = LineSeg.EndX - RadiusSeg.CenterX
            Y2 = LineSeg.EndY - RadiusSeg.CenterY
            ' DRadius and D are the line's dx and dy, LRX its length, and LRY the determinant
            ' X1·Y2 − X2·Y1 used by the intersection formula.
            DRadius = (X2 - X1)
            D = (Y2 - Y1)
            LRX = Math.Sqrt(DRadius ^ 2 + D ^ 2)
            LRY = X1 * Y2 - X2 * Y1
            CircleRadius = RadiusSeg.Radius
            ' SinP is the sign of dy, with zero counted as positive, as the formula requires.
            If D < 0 Then SinP = -1 Else SinP = 1
            ReDim SlotPoint(2)
            SlotPoint(1) = New WeltaRia.Point
            SlotPoint(2) = New WeltaRia.Point
            Dim D1 As Double
            ' D1 is the discriminant r²·len² − det²: negative means no crossing, zero a tangent,
            ' positive two crossings. Values just below zero (above −0.5) are snapped to a tangent
            ' to absorb rounding.
            D1 = CircleRadius ^ 2 * LRX ^ 2 - LRY ^ 2
            If D1 < 0 And D1 > -0.5 Then
                D1 = 0
            End If
            ' With no crossing the function returns at once and LineSeg keeps its end.
            If D1 < 0 Then
                Exit Function
            ElseIf D1 = 0 Then
                ' Tangent example: a circle of radius 5 at the origin and a line from (−10,5) to
                ' (10,5) give dx 20, dy 0, len 20, det −100 and D1 = 25·400 − 10000 = 0, so the
                ' end moves to (0,5).
                SlotPoint(1).X = (LRY * D + SinP * DRadius * Math.Sqrt(D1)) / LRX ^ 2
                SlotPoint(1).Y = (-LRY * DRadius + Math.Abs(D) * Math.Sqrt(D1)) / LRX ^ 2
                LineSeg.EndX = SlotPoint(1).X + RadiusSeg.CenterX
                LineSeg.EndY = SlotPoint(1).Y + RadiusSeg.CenterY
            Else
                ' Two crossings: the ± of the formula gives SlotPoint(1) and SlotPoint(2), still
                ' relative to the center.
                SlotPoint(1).X = (LRY * D + SinP * DRadius * Math.Sqrt(CircleRadius ^ 2 * LRX ^ 2 - LRY ^ 2)) / LRX ^ 2
                SlotPoint(2).X = (LRY * D - SinP * DRadius * Math.Sqrt(CircleRadius ^ 2 * LRX ^ 2 - LRY ^ 2)) / LRX ^ 2
                SlotPoint(1).Y = (-LRY * DRadius + Math.Abs(D) * Math.Sqrt(CircleRadius ^ 2 * LRX ^ 2 - LRY ^ 2)) / LRX ^ 2
                SlotPoint(2).Y = (-LRY * DRadius - Math.Abs(D) * Math.Sqrt(CircleRadius ^ 2 * LRX ^ 2 - LRY ^ 2)) / LRX ^ 2
                Dim TestAngle As Double
                Dim SPAngle() As Double
                Dim BA(2) As Boolean
                Dim SegAngle As Double
                TestAngle = DrawingHelpers.GetAngle(LineSeg)
                ReDim SPAngle(2)
                BA(1) = True
                BA(2) = True
                SegAngle = DrawingHelpers.GetAngle(LineSeg)
                Dim P As Integer
                For P = 1 To 2
                    SPAngle(P) = DrawingHelpers.GetAngle(LineSeg.StartX, LineSeg.StartY, RadiusSeg.CenterX + SlotPoint(P).X, RadiusSeg.CenterY + SlotPoint(P).Y)
                    If Math.Abs(SegAngle - SPAngle(P)) >= 1 * Math.PI / 180 Then
                        BA(P) = False
                    End If
                Next
                Dim Angle1 As Double
                Dim Angle2 As Double
                Dim XCoord As Double
                Dim YCoord As Double
                Dim SPArr(1) As WeltaRia.Point
                ' Angle1 and Angle2 hold the sweep from the arc's start to each crossing, measured
                ' in the arc's own direction by GetSweepAngle.
                Angle1 = DrawingHelpers.GetAngle(0, 0, SlotPoint(1).X, SlotPoint(1).Y)
                Angle1 = GetSweepAngle(RadiusSeg.EndAngle, RadiusSeg.StartAngle, Angle1)
                Angle2 = DrawingHelpers.GetAngle(0, 0, SlotPoint(2).X, SlotPoint(2).Y)
                Angle2 = GetSweepAngle(RadiusSeg.EndAngle, RadiusSeg.StartAngle, Angle2)
                If RadiusSeg.EndAngle > 0 Then
                    If Angle1 > Angle2 Then
                        BA(1) = False
                    Else
                        BA(2) = False
                    End If
                Else
                    If Angle2 > Angle1 Then
                        BA(1) = False
                    Else
                        BA(2) = False
                    End If
                End If
                ' With InDirectionOfLine False each crossing is ranked by its distance to the
                ' arc's far end (start plus sweep); when the two distances are within 1 unit of
                ' each other, distance from the line's start decides instead.
                If InDirectionOfLine = False Then
                    XCoord = (CircleRadius * Math.Cos(RadiusSeg.StartAngle + RadiusSeg.EndAngle))
                    YCoord = (CircleRadius * Math.Sin(RadiusSeg.StartAngle + RadiusSeg.EndAngle))

                    Angle1 = Math.Sqrt(Math.Pow(XCoord - SlotPoint(1).X, 2) + Math.Pow(YCoord - SlotPoint(1).Y, 2))

                    Angle2 = Math.Sqrt(Math.Pow(XCoord - SlotPoint(2).X, 2) + Math.Pow(YCoord - SlotPoint(2).Y, 2))

                    If Math.Abs(Angle1 - Angle2) < 1 Then
                        Angle1 = Math.Sqrt((RadiusSeg.CenterX + SlotPoint(1).X - LineSeg.StartX) ^ 2 + (RadiusSeg.CenterY + SlotPoint(1).Y - LineSeg.StartY) ^ 2)
                        Angle2 = Math.Sqrt((RadiusSeg.CenterX + SlotPoint(2).X - LineSeg.StartX) ^ 2 + (RadiusSeg.CenterY + SlotPoint(2).Y - LineSeg.StartY) ^ 2)
                    End If
                Else
                    ' Otherwise the ranking uses the sweep from the arc's start, computed as
                    ' above.
                    Angle1 = DrawingHelpers.GetAngle(0, 0, SlotPoint(1).X, SlotPoint(1).Y)
                    Angle1 = GetSweepAngle(RadiusSeg.EndAngle, RadiusSeg.StartAngle, Angle1)
                    Angle2 = DrawingHelpers.GetAngle(0, 0, SlotPoint(2).X, SlotPoint(2).Y)
                    Angle2 = GetSweepAngle(RadiusSeg.EndAngle, RadiusSeg.StartAngle, Angle2)
                End If
                ' The smaller measure wins, so the crossing nearer the chosen reference becomes
                ' the line's new end; a tie picks SlotPoint(1).
                If Angle1 > Angle2 Then
                    LineSeg.EndX = SlotPoint(2).X + RadiusSeg.CenterX
                    LineSeg.EndY = SlotPoint(2).Y + RadiusSeg.CenterY
                Else
                    LineSeg.EndX = SlotPoint(1).X + RadiusSeg.CenterX
                    LineSeg.EndY = SlotPoint(1).Y + RadiusSeg.CenterY
                End If
            End If
        End Function
        ''' <summary>
        ''' Measures the angle from StartAngle to EndAngle in the direction given by OrigSweep's
        ''' sign, unwinding by whole turns. A positive direction lowers StartAngle until it is not
        ''' above EndAngle and gives a result of zero or more; zero or negative lowers EndAngle
        ''' until it is not above StartAngle and gives zero or less. Example: positive, start 3π/2,
        ''' end π/2: start becomes −π/2 and the sweep is π.
        ''' </summary>
        Public Shared Function GetSweepAngle(ByVal OrigSweep As Double, ByVal StartAngle As Double, ByVal EndAngle As Double) As Double
            'Get the sweep angle between two angles based on the original sweeping
            'direction.
            Dim SweepAngle As Double
            If OrigSweep > 0 Then
                Do While StartAngle > EndAngle
                    StartAngle = StartAngle - 2 * Math.PI
                Loop
                SweepAngle = EndAngle - StartAngle
            Else
                Do While StartAngle < EndAngle
                    EndAngle = EndAngle - 2 * Math.PI
                Loop
                SweepAngle = EndAngle - StartAngle
            End If
            ' A zero result is reported as a full positive turn, whichever direction was
            ' requested.
            If SweepAngle = 0 Then
                SweepAngle = 2 * Math.PI
            End If
            Return SweepAngle
        End Function
        ''' <summary>
        ''' Fills one closed region per segment between an inner and an outer outline of the opening
        ''' and adds each to oLayer, optionally recording the inner outline on oGlass as its
        ''' daylight opening.
        ''' </summary>
        Public Shared Sub DrawSurround(ByVal oSegs() As CompSegment, _
                    ByRef oLayer As LayerContainer, ByRef oFill As PrimeFill, ByVal SurroundSillOffsetfromDLO As Single, ByVal SurroundSideOffsetfromDLO As Single, ByVal SurroundHeadOffsetfromDLO As Single, ByVal SurroundSillWidth As Single, ByVal SurroundSideWidth As Single, ByVal SurroundHeadWidth As Single _
                        , Optional ByVal oGlass As WeltaRia.Glass = Nothing)
            ' Inner settings are the offsets negated; the outer settings below are width minus
            ' offset, or the width alone on top of the inner outline, so on each side the outer
            ' edge lies one width beyond the inner one.
            Dim CS As New CompSettings
            CS.HeadO = -SurroundHeadOffsetfromDLO
            CS.LeftSideO = -SurroundSideOffsetfromDLO
            CS.RightSideO = -SurroundSideOffsetfromDLO
            CS.SillO = -SurroundSillOffsetfromDLO
            Dim i As Integer
            Dim oISSeg() As CompSegment = Nothing
            Dim oOSSeg() As CompSegment
            Dim ISFillDefine As DrawRegion
            Dim OSOrientation() As CompSegment
            Dim OSStartAngle As Double
            Dim StartAngle As Double
            Dim SweepAngle As Double
            OSOrientation = CalcCompLengths(oSegs, CS)
            ' The inner outline is copied field by field into oISSeg with new point objects, so
            ' its points are independent of OSOrientation's.
            For i = 0 To UBound(OSOrientation)
                ReDim Preserve oISSeg(i)
                oISSeg(i).EndPoint = New WeltaRia.Point
                oISSeg(i).StartPoint = New WeltaRia.Point
                oISSeg(i).JoineryEndAngle = OSOrientation(i).JoineryEndAngle
                oISSeg(i).EndPoint.X = OSOrientation(i).EndPoint.X
                oISSeg(i).EndPoint.Y = OSOrientation(i).EndPoint.Y
                oISSeg(i).ISRadius = OSOrientation(i).ISRadius
                oISSeg(i).Orientation = OSOrientation(i).Orientation
                oISSeg(i).OSRadius = OSOrientation(i).OSRadius
                oISSeg(i).JoineryStartAngle = OSOrientation(i).JoineryStartAngle
                oISSeg(i).StartPoint.X = OSOrientation(i).StartPoint.X
                oISSeg(i).StartPoint.Y = OSOrientation(i).StartPoint.Y
                oISSeg(i).RadiusEndAngle = OSOrientation(i).RadiusEndAngle
                oISSeg(i).RadiusStartAngle = OSOrientation(i).RadiusStartAngle
                oISSeg(i).RadiusSweepAngle = OSOrientation(i).RadiusSweepAngle
                oISSeg(i).LineSeg = OSOrientation(i).LineSeg
                oISSeg(i).RadSeg = OSOrientation(i).RadSeg
            Next
            ' Overall width and height are carried only on the first element, and only that
            ' element's values are read for the glass below.
            oISSeg(0).OAWidth = OSOrientation(0).OAWidth
            oISSeg(0).OAHeight = OSOrientation(0).OAHeight

            ' If the counts differ, the outer edges are built from OSOrientation, which already
            ' holds the offset, so only the width is added; both lists come from the same input and
            ' the loop can index oOSSeg with oISSeg's bounds.
            If UBound(oSegs) = UBound(OSOrientation) Then
                CS.HeadO = SurroundHeadWidth - SurroundHeadOffsetfromDLO
                CS.LeftSideO = SurroundSideWidth - SurroundSideOffsetfromDLO
                CS.RightSideO = SurroundSideWidth - SurroundSideOffsetfromDLO
                CS.SillO = SurroundSillWidth - SurroundSillOffsetfromDLO
            Else
                CS.HeadO = SurroundHeadWidth
                CS.LeftSideO = SurroundSideWidth
                CS.RightSideO = SurroundSideWidth
                CS.SillO = SurroundSillWidth
                oSegs = OSOrientation
            End If

            oOSSeg = CalcCompLengths(oSegs, CS)

            ' The glass's daylight-opening origin and size come from the inner outline's first
            ' segment.
            If Not oGlass Is Nothing Then
                oGlass.DOStartX = oISSeg(0).StartPoint.X
                oGlass.DOStartY = oISSeg(0).StartPoint.Y
                oGlass.DOWidth = oISSeg(0).OAWidth
                oGlass.DOHeight = oISSeg(0).OAHeight
            End If
            For i = 0 To UBound(oISSeg)
                ISFillDefine = New DrawRegion(oFill)
                ' A positive OSRadius on the inner segment marks an arc side; the region is then
                ' the outer arc, a joining line, the inner arc run backwards, and a closing line.
                If oISSeg(i).OSRadius > 0 Then

                    ' Both arc objects get their OSRadius before drawing, so the glass segment
                    ' recorded below carries the inner radius.
                    oOSSeg(i).RadSeg.Radius = oOSSeg(i).OSRadius
                    oISSeg(i).RadSeg.Radius = oISSeg(i).OSRadius
                    StartAngle = oOSSeg(i).RadiusEndAngle
                    OSStartAngle = oOSSeg(i).RadiusStartAngle
                    SweepAngle = oOSSeg(i).RadiusSweepAngle
                    'Handle RADII.  Pass center of RADIUS and OSRadius.
                    'We are now going clockwise around the element.
                    ISFillDefine.AddArc(oOSSeg(i).RadSeg.CenterX, oOSSeg(i).RadSeg.CenterY, oOSSeg(i).OSRadius, _
                                OSStartAngle, SweepAngle)
                    'This is the radius line that switches from outside to inside.
                    ISFillDefine.AddLine(oOSSeg(i).EndPoint.X, oOSSeg(i).EndPoint.Y, oISSeg(i).EndPoint.X, oISSeg(i).EndPoint.Y)

                    'Then add the arc back along the IS.
                    StartAngle = oISSeg(i).RadiusEndAngle
                    ' The inner arc is drawn from its end angle with the sweep negated, so the
                    ' outline runs on from the joining line back toward the inner start.
                    OSStartAngle = oISSeg(i).RadiusStartAngle
                    SweepAngle = oISSeg(i).RadiusSweepAngle
                    'We are still going clockwise, we switched from the OS to the
                    'IS.  Thus we have to specify a negative sweep.
                    ISFillDefine.AddArc(oISSeg(i).RadSeg.CenterX, oISSeg(i).RadSeg.CenterY, oISSeg(i).OSRadius, StartAngle, -SweepAngle)

                    'This is the line from the IS back to the OS
                    ISFillDefine.AddLine(oISSeg(i).StartPoint.X, oISSeg(i).StartPoint.Y, oOSSeg(i).StartPoint.X, oOSSeg(i).StartPoint.Y)
                    ' The glass records the inner arc forward, from RadiusStartAngle with the
                    ' positive sweep, unlike the reversed arc in the fill.
                    If Not oGlass Is Nothing Then
                        oGlass.DOSegments.AddRadiusSegment(oISSeg(i).RadSeg.Radius, oISSeg(i).RadSeg.CenterX, oISSeg(i).RadSeg.CenterY, OSStartAngle, SweepAngle)
                    End If

                Else

                    ' A straight side becomes a quadrilateral traced outer start, outer end, inner
                    ' end, inner start and back, in the same order as the arc case.
                    ISFillDefine.AddLine(oOSSeg(i).StartPoint.X, oOSSeg(i).StartPoint.Y, oOSSeg(i).EndPoint.X, oOSSeg(i).EndPoint.Y)
                    ISFillDefine.AddLine(oOSSeg(i).EndPoint.X, oOSSeg(i).EndPoint.Y, oISSeg(i).EndPoint.X, oISSeg(i).EndPoint.Y)
                    ISFillDefine.AddLine(oISSeg(i).EndPoint.X, oISSeg(i).EndPoint.Y, oISSeg(i).StartPoint.X, oISSeg(i).StartPoint.Y)
                    ISFillDefine.AddLine(oISSeg(i).StartPoint.X, oISSeg(i).StartPoint.Y, oOSSeg(i).StartPoint.X, oOSSeg(i).StartPoint.Y)
                    ' Only the inner edge, from start to end, is added to the glass outline.
                    If Not oGlass Is Nothing Then
                        oGlass.DOSegments.AddLineSegment(oISSeg(i).StartPoint.X, oISSeg(i).StartPoint.Y, oISSeg(i).EndPoint.X, oISSeg(i).EndPoint.Y)
                    End If
                End If

                ' Each segment gets its own region, so the surround is stored as one fill per side
                ' rather than a single ring.
                oLayer.AddPrime(ISFillDefine)

            Next
        End Sub

        ''' <summary>
        ''' Draws the surround straight from a glass by passing its daylight-opening segments and
        ''' shape, with the same offsets and widths, to another DrawSurround overload, returning
        ''' that overload's grille bar list and handing ISSurround through by reference.
        ''' </summary>
        Public Shared Function DrawSurround(ByVal oGlass As WeltaRia.Glass, ByVal SurroundSillOffset As Single, ByVal SurroundSideOffset As Single, ByVal SurroundHeadOffset As Single, ByVal SurroundSillWidth As Single, ByVal SurroundSideWidth As Single, ByVal SurroundHeadWidth As Single, Optional ByRef ISSurround As WeltaRia.SegmentList = Nothing) As WeltaRia.GrilleBarList
            'Routine to draw a surrounding piece of wood around the glass.
            Dim GBar As WeltaRia.GrilleBarList

            GBar = DrawSurround(oGlass.DOSegments, oGlass.GlassShape, SurroundSillOffset, SurroundSideOffset, SurroundHeadOffset, SurroundSillWidth, SurroundSideWidth, SurroundHeadWidth, ISSurround)

            Return GBar
        End Function
    End Class

End Class
