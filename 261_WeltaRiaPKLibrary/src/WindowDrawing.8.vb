' Works out grille-bar geometry for window drawings: where one bar meets another, the cut angles
' at a bar's two ends, and the direction angle of a line. GetConnectionLoc first normalises the
' pair by swapping a diagonal bar into first place and reclassifying rectangle bars. It then
' branches on the pair of bar types and returns an (x, y) array in which -999 marks "no usable
' connection". The arc-to-arc case uses the coordinate overload of GetAngle to test whether a
' candidate point lies within an arc's sweep. GetCutAngle takes the two edge segments from
' GetParallelLines and turns their offsets into end angles.
Imports System.Math
Imports WeltaRia
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing

Partial Public Class WindowDrawing : Inherits GeneratedScript_Drawing
#Region "WindowLevel dll Module"

    ''' <summary>
    ''' Returns {x, y}, the point where GrilleBar1 meets GrilleBar2, or -999 in a coordinate when no
    ''' point is found. GrilleT is used as a matching tolerance and for the final end-of-bar
    ''' rejection. StemT and RStemT shift the point by half a stem width, and RStemT also enlarges
    ''' or shrinks the arc radius in the arc branches.
    ''' </summary>
    Private Function GetConnectionLoc(ByVal GrilleBar1 As GrilleBar, ByVal GrilleBar2 As GrilleBar, ByVal GrilleT As Single, Optional ByVal StemT As Single = 0, Optional ByVal RStemT As Single = 0) As Single()
        Dim TempPoint(1) As Single
        Dim iGBT As GrilleBarTypes
        Dim dDist As Double
        Dim dV1 As Double
        Dim TempStartX As Double
        Dim TempStartY As Double

        ' -999 is the "not found" sentinel. Every branch that finds nothing leaves it in place,
        ' and the arc-to-arc branch tests for it to tell whether a first point exists yet.
        TempPoint(0) = -999
        TempPoint(1) = -999

        ' A diagonal paired with a horizontal or vertical bar is swapped so the diagonal is
        ' handled as GrilleBar1 by the diagonal branch below. The swap uses clones. A diagonal
        ' paired with a radius bar is not swapped.
        If GrilleBar2.GrilleBarType = GrilleBarTypes.gbtDiagLine And _
            (GrilleBar1.GrilleBarType = GrilleBarTypes.gbtHorizLine Or GrilleBar1.GrilleBarType = GrilleBarTypes.gbtVertLine) Then
            Dim tempBar As GrilleBar = GrilleBar1.CloneMe
            GrilleBar1 = GrilleBar2.CloneMe
            GrilleBar2 = tempBar.CloneMe
        End If
        'convert gtbRect to other types
        If GrilleBar1.GrilleBarType = GrilleBarTypes.gbtRect Then
            If GrilleBar1.Radius > 0 Then
                iGBT = GrilleBarTypes.gbtRadius
            ElseIf Math.Round(GrilleBar1.DrawStartX, 4) = Math.Round(GrilleBar1.DrawEndX, 4) Then
                iGBT = GrilleBarTypes.gbtVertLine
            ElseIf Math.Round(GrilleBar1.DrawStartY, 4) = Math.Round(GrilleBar1.DrawEndY, 4) Then
                iGBT = GrilleBarTypes.gbtHorizLine
            Else
                iGBT = GrilleBarTypes.gbtDiagLine
            End If
        Else
            iGBT = GrilleBar1.GrilleBarType
        End If

        ' A bar typed as diagonal whose X ends match to 4 decimals is also handled here as
        ' vertical, and its X is taken as the connection X straight away.
        If iGBT = GrilleBarTypes.gbtVertLine Or (Math.Round(GrilleBar1.DrawStartX, 4) = Math.Round(GrilleBar1.DrawEndX, 4) And iGBT = GrilleBarTypes.gbtDiagLine) Then
            TempPoint(0) = GrilleBar1.DrawStartX
            If GrilleBar2.GrilleBarType = GrilleBarTypes.gbtHorizLine Then

                ' The vertical bar's X must fall inside the horizontal bar's X span, widened by
                ' GrilleT on each side.
                If (GrilleBar1.DrawStartX + GrilleT > GrilleBar2.DrawStartX) And (GrilleBar1.DrawStartX - GrilleT < GrilleBar2.DrawEndX) Then
                    'if out grille bar is within one grille thickness of the center of the rectangular bar
                    If (GrilleBar1.DrawStartY < GrilleBar2.DrawStartY - (GrilleT / 4)) And (GrilleBar1.DrawEndY > GrilleBar2.DrawStartY + (GrilleT / 4)) Then
                        TempPoint(1) = GrilleBar2.DrawStartY - StemT / 2  'grille bar is running through the center of the stile
                    ElseIf (GrilleBar1.DrawStartY > GrilleBar2.DrawStartY - GrilleT) And (GrilleBar1.DrawEndY < GrilleBar2.DrawStartY + GrilleT) Then
                        TempPoint(1) = GrilleBar2.DrawStartY + StemT / 2
                    End If
                End If
            ElseIf GrilleBar2.GrilleBarType = GrilleBarTypes.gbtDiagLine Then
            ElseIf GrilleBar2.GrilleBarType = GrilleBarTypes.gbtRadius Then
                ' A vertical bar meeting an arc must have its X strictly inside the circle's
                ' horizontal extent, CenterX ± Radius.
                If GrilleBar1.DrawStartX > GrilleBar2.CenterX - GrilleBar2.Radius And GrilleBar1.DrawStartX < GrilleBar2.CenterX + GrilleBar2.Radius Then
                    Dim C As Single

                    ' C is the stem width signed by the vertical bar's direction. It both shrinks
                    ' the radius and shifts the horizontal offset by C/2.
                    If GrilleBar1.DrawStartY < GrilleBar1.DrawEndY Then
                        C = StemT
                    Else
                        C = -StemT
                    End If

                    ' Takes the larger-Y root of the circle of radius R - C/2 at horizontal offset
                    ' |dx| + C/2. For example, R = 10, C = 0 and dx = 6 give Sqrt(100 - 36) = 8,
                    ' so Y = CenterY + 8. A negative argument gives NaN, and the comparisons that
                    ' follow then fail, so no point is set.
                    TempStartY = GrilleBar2.CenterY + Sqrt((GrilleBar2.Radius - C / 2) ^ 2 - (Abs(GrilleBar2.CenterX - GrilleBar1.DrawStartX) + C / 2) ^ 2)
                    If GrilleBar1.DrawStartY < TempStartY And GrilleBar1.DrawEndY > TempStartY Then
                        Dim RB2 As RadiusBox
                        Dim EndAngle As Single

                        ' The sweep is EndRad - StartRad, and zero is read as a full circle. The
                        ' point is kept only when it lies inside the box spanned by the StartPoint
                        ' and EndPoint that GetArcWidthHeight returns.
                        EndAngle = GrilleBar2.EndRad - GrilleBar2.StartRad
                        If EndAngle = 0 Then EndAngle = 2 * PI  'in case it is a full circle
                        RB2 = GetArcWidthHeight(GrilleBar2.CenterX, GrilleBar2.CenterY, GrilleBar2.Radius, GrilleBar2.StartRad, EndAngle)
                        If GrilleBar1.DrawStartX >= RB2.StartPoint.X AndAlso GrilleBar1.DrawStartX <= RB2.EndPoint.X Then
                            If TempStartY >= RB2.StartPoint.Y AndAlso TempStartY <= RB2.EndPoint.Y Then
                                TempPoint(0) = GrilleBar1.DrawStartX
                                TempPoint(1) = TempStartY
                            End If
                        End If
                    End If
                End If
            End If
        ElseIf iGBT = GrilleBarTypes.gbtHorizLine Or (Math.Round(GrilleBar1.DrawStartY, 4) = Math.Round(GrilleBar1.DrawEndY, 4) And iGBT = GrilleBarTypes.gbtDiagLine) Then
            ' The horizontal branch mirrors the vertical one with X and Y exchanged. Y is fixed at
            ' the horizontal bar's Y and X is sought.
            TempPoint(1) = GrilleBar1.DrawStartY
            If Not GrilleBar2 Is Nothing Then
                If GrilleBar2.GrilleBarType = GrilleBarTypes.gbtVertLine Then
                    'if either grille bar's are perpendicular of horizontal or vertical, only need the start or end

                    If (GrilleBar1.DrawStartY + GrilleT > GrilleBar2.DrawStartY) And (GrilleBar1.DrawStartY - GrilleT < GrilleBar2.DrawEndY) Then
                        'if out grille bar is within one grille thickness of the center of the rectangular bar
                        If (GrilleBar1.DrawStartX < GrilleBar2.DrawStartX - GrilleT / 2) And (GrilleBar1.DrawEndX > GrilleBar2.DrawStartX + (GrilleT / 2)) Then
                            TempPoint(0) = GrilleBar2.DrawStartX - StemT / 2
                        ElseIf (GrilleBar1.DrawStartX > GrilleBar2.DrawStartX - GrilleT) And (GrilleBar1.DrawEndX < GrilleBar2.DrawStartX + GrilleT) Then
                            TempPoint(0) = GrilleBar2.DrawStartX + StemT / 2
                        End If
                    End If
                ElseIf GrilleBar2.GrilleBarType = GrilleBarTypes.gbtDiagLine Then
                ElseIf GrilleBar2.GrilleBarType = GrilleBarTypes.gbtRadius Then
                    ' The bar's Y must lie between the arc's draw start Y and the bottom of its
                    ' circle, CenterY + Radius. X is then always the left root, CenterX - Sqrt(R²
                    ' - dy²). For example, centre (50, 50), R = 10 and Y = 56 give Sqrt(64) = 8,
                    ' so X = 42.
                    Dim GrilleStartY2 As Single
                    Dim GrilleEndY2 As Single

                    GrilleStartY2 = GrilleBar2.DrawStartY
                    GrilleEndY2 = GrilleBar2.CenterY + GrilleBar2.Radius
                    If GrilleBar1.DrawStartY > GrilleStartY2 And GrilleBar1.DrawStartY < GrilleEndY2 Then
                        TempPoint(1) = GrilleBar1.DrawStartY
                        TempPoint(0) = CSng(GrilleBar2.CenterX - (Sqrt(GrilleBar2.Radius ^ 2 - (TempPoint(1) - GrilleBar2.CenterY) ^ 2)))
                    End If
                End If
            End If
        ElseIf iGBT = GrilleBarTypes.gbtDiagLine Then

            ' dV1 is the diagonal's angle from horizontal, taken as a magnitude between 0 and π/2.
            ' The radius sub-branch below uses it to step along the bar.
            dV1 = Math.Atan(Math.Abs((GrilleBar1.DrawStartY - GrilleBar1.DrawEndY) / (GrilleBar1.DrawStartX - GrilleBar1.DrawEndX)))  'angle
            If GrilleBar2.GrilleBarType = GrilleBarTypes.gbtVertLine Or GrilleBar2.GrilleBarType = GrilleBarTypes.gbtHorizLine Or GrilleBar2.GrilleBarType = GrilleBarTypes.gbtDiagLine Then

                'calculate the point where the two grille bar lines intersect
                'then check to see if this intersect is within either grille bar extents
                Dim v1 As Double
                Dim v2 As Double
                ' Slopes are rise over run. A run under 0.05625 is flagged with -99 as vertical,
                ' so the slope formula never divides by a near-zero run.
                If Math.Abs(GrilleBar1.DrawStartX - GrilleBar1.DrawEndX) < 0.05625 Then
                    v1 = -99
                Else
                    v1 = (GrilleBar1.DrawStartY - GrilleBar1.DrawEndY) / (GrilleBar1.DrawStartX - GrilleBar1.DrawEndX)
                End If
                If Math.Abs(GrilleBar2.DrawStartX - GrilleBar2.DrawEndX) < 0.05625 Then
                    v2 = -99
                Else
                    v2 = (GrilleBar2.DrawStartY - GrilleBar2.DrawEndY) / (GrilleBar2.DrawStartX - GrilleBar2.DrawEndX)
                End If

                ' Slopes differing by less than 0.05625 are treated as parallel, so no
                ' intersection is sought and both coordinates stay -999.
                If Math.Abs(v1 - v2) < 0.05625 Then
                    'these grillebars are parallel, don't include them
                Else
                    If v1 = -99 Or v2 = -99 Then
                        'one of the lines is vertical
                        If v1 = -99 Then
                            ' If GrilleBar1 is vertical, X is its X and Y comes from GrilleBar2's
                            ' line, y = b2 + v2·x.
                            TempPoint(0) = GrilleBar1.DrawStartX
                            Dim b2 As Double
                            b2 = GrilleBar2.DrawStartY - (v2 * GrilleBar2.DrawStartX)
                            TempPoint(1) = b2 + (v2 * TempPoint(0))
                        ElseIf v2 = -99 Then
                            ' If GrilleBar2 is vertical, Y comes from GrilleBar1's line at
                            ' GrilleBar2's X. The point is then dropped if it lies past
                            ' GrilleBar2's DrawEndY.
                            TempPoint(0) = GrilleBar2.DrawStartX
                            Dim b1 As Double
                            b1 = GrilleBar1.DrawStartY - (v1 * GrilleBar1.DrawStartX)
                            TempPoint(1) = b1 + (v1 * TempPoint(0))
                            If GrilleBar2.DrawEndY < TempPoint(1) Then
                                'then point is not on bar1
                                TempPoint(1) = -999
                            End If
                        End If
                    Else
                        ' Solves v1·x + b1 = v2·x + b2. For example, v1 = 1, b1 = 0, v2 = -1 and
                        ' b2 = 10 give x = (0 - 10)/(-2) = 5 and y = (0 - 10)/(-2) = 5.
                        Dim b1 As Double
                        Dim b2 As Double
                        b1 = GrilleBar1.DrawStartY - (v1 * GrilleBar1.DrawStartX)
                        b2 = GrilleBar2.DrawStartY - (v2 * GrilleBar2.DrawStartX)
                        Dim PT As New Point
                        PT.X = (b1 - b2) / (v2 - v1)
                        PT.Y = ((b1 * v2) - (v1 * b2)) / (v2 - v1)
                        TempPoint(0) = PT.X
                        TempPoint(1) = PT.Y
                    End If
                    ' The on-bar check runs only when both coordinates are positive. The point
                    ' survives only if IsPointOnBar accepts it for both bars, with -1 passed as
                    ' the last argument.
                    If TempPoint(0) > 0 And TempPoint(1) > 0 Then
                        'then the point was good... but is it on the grille bar?
                        Dim goodPoint As Boolean = True

                        Dim tempLen1 As Double = CalcLength(GrilleBar1.DrawStartX, GrilleBar1.DrawStartY, TempPoint(0), TempPoint(1))
                        If IsPointOnBar(TempPoint(0), TempPoint(1), GrilleBar1, -1) And _
                            IsPointOnBar(TempPoint(0), TempPoint(1), GrilleBar2, -1) Then
                        Else
                            TempPoint(0) = -999
                            TempPoint(1) = -999
                        End If
                    End If
                End If

            ElseIf GrilleBar2.GrilleBarType = GrilleBarTypes.gbtRadius Then
                'check to see if the start end of the GrilleBar1 is on or within the radius.  If both ends are, then???
                Dim D1 As Double
                Dim D2 As Double

                ' D1 and D2 are the distances of the diagonal's two ends from the arc centre. A
                ' point is computed only when the start end is inside the radius and the other end
                ' is outside it.
                D1 = Sqrt((GrilleBar2.CenterX - GrilleBar1.DrawStartX) ^ 2 + (GrilleBar2.CenterY - GrilleBar1.DrawStartY) ^ 2)
                D2 = Sqrt((GrilleBar2.CenterX - GrilleBar1.DrawEndX) ^ 2 + (GrilleBar2.CenterY - GrilleBar1.DrawEndY) ^ 2)
                'does one end point lie w/i the radius and the other not?
                If D1 < GrilleBar2.Radius And D2 > GrilleBar2.Radius Then
                    ' dDist is the offset from the centre to where the bar's line crosses the
                    ' vertical through the centre. D1 = dDist·cos is the perpendicular distance
                    ' from the centre to the line.
                    dDist = Math.Abs(GrilleBar2.CenterX - GrilleBar1.DrawStartX) * Tan(dV1) - (GrilleBar1.DrawStartY - GrilleBar2.CenterY)
                    D1 = dDist * Cos(dV1)
                    If D1 > 0 Then
                        ' D2 is measured along the bar from that crossing to the circle of radius
                        ' R - StemT/2. It combines the half-chord Sqrt(r² - D1²) with the
                        ' crossing-to-foot distance Sqrt(dDist² - D1²), which is added or
                        ' subtracted by the sign of D1.
                        D2 = Sqrt((GrilleBar2.Radius - StemT / 2) ^ 2 - D1 ^ 2) + Sqrt(dDist ^ 2 - D1 ^ 2)
                    Else
                        D2 = Sqrt((GrilleBar2.Radius - StemT / 2) ^ 2 - D1 ^ 2) - Sqrt(dDist ^ 2 - D1 ^ 2)
                    End If

                    ' The bar's midpoint decides whether the intersection is stepped to the left
                    ' or the right of the centre.
                    If GrilleBar1.DrawStartX + ((GrilleBar1.DrawEndX - GrilleBar1.DrawStartX) / 2) < GrilleBar2.CenterX Then
                        TempPoint(0) = GrilleBar2.CenterX - D2 * Cos(dV1)
                    Else
                        TempPoint(0) = GrilleBar2.CenterX + D2 * Cos(dV1)
                    End If
                    TempPoint(1) = GrilleBar2.CenterY - dDist + D2 * Sin(dV1)
                ElseIf D1 > GrilleBar2.Radius And D2 > GrilleBar2.Radius Then
                End If
            End If
        ElseIf GrilleBar2.GrilleBarType = GrilleBarTypes.gbtVertLine Or Math.Round(GrilleBar2.DrawStartX, 4) = Math.Round(GrilleBar2.DrawEndX, 4) Then
            If GrilleBar2.DrawStartX > GrilleBar1.CenterX - GrilleBar1.Radius And GrilleBar2.DrawStartX < GrilleBar1.CenterX + GrilleBar1.Radius Then
                TempStartY = GrilleBar1.CenterY + Sqrt((GrilleBar1.Radius + RStemT / 2) ^ 2 - ((GrilleBar1.CenterX - (GrilleBar2.DrawStartX + RStemT / 2)) ^ 2))
                If GrilleBar2.DrawStartY > GrilleBar2.DrawEndY Then
                End If
                ' If the vertical bar runs downward through Y (within GrilleT), X is offset by
                ' +StemT/2. If it runs upward, X is offset by -StemT/2.
                If GrilleBar2.DrawStartY - GrilleT < TempStartY And GrilleBar2.DrawEndY + GrilleT > TempStartY Then
                    TempPoint(0) = GrilleBar2.DrawStartX + StemT / 2
                    TempPoint(1) = TempStartY
                ElseIf GrilleBar2.DrawStartY + GrilleT > TempStartY And GrilleBar2.DrawEndY - GrilleT < TempStartY Then
                    TempPoint(0) = GrilleBar2.DrawStartX - StemT / 2
                    TempPoint(1) = TempStartY
                End If
            End If
        ElseIf GrilleBar2.GrilleBarType = GrilleBarTypes.gbtHorizLine Or AreSinglesEqual(GrilleBar2.DrawStartY, GrilleBar2.DrawEndY, 0.0001) Then
            Dim GrilleStartY2 As Single
            Dim GrilleEndY2 As Single

            GrilleStartY2 = GrilleBar1.DrawStartY
            GrilleEndY2 = GrilleBar1.CenterY + GrilleBar1.Radius
            If GrilleBar2.DrawStartY > GrilleStartY2 And GrilleBar2.DrawStartY < GrilleEndY2 Then
                TempPoint(1) = GrilleBar2.DrawStartY
                TempPoint(0) = CSng(GrilleBar1.CenterX - (Sqrt(GrilleBar1.Radius ^ 2 - (TempPoint(1) - GrilleBar1.CenterY) ^ 2)))
            End If

        ElseIf GrilleBar2.GrilleBarType = GrilleBarTypes.gbtHorizLine Or _
            AreSinglesEqual(GrilleBar2.DrawStartY, GrilleBar2.DrawEndY, 0.0001) Or _
            GrilleBar2.GrilleBarType = GrilleBarTypes.gbtDiagLine Then

            Dim D1 As Double
            Dim D2 As Double
            Dim TempEndX As Double
            Dim TempEndY As Double

            'find out how far the intersect length is from either end of the bar

            D1 = Sqrt((GrilleBar1.CenterX - GrilleBar2.DrawStartX) ^ 2 + (GrilleBar1.CenterY - GrilleBar2.DrawStartY) ^ 2)
            D2 = Sqrt((GrilleBar1.CenterX - GrilleBar2.DrawEndX) ^ 2 + (GrilleBar1.CenterY - GrilleBar2.DrawEndY) ^ 2)

            dV1 = Math.Atan(Math.Abs((GrilleBar2.DrawStartY - GrilleBar2.DrawEndY) / (GrilleBar2.DrawStartX - GrilleBar2.DrawEndX)))
            ' The branch proceeds only when the diagonal starts within R + 3·GrilleT/4 of the
            ' centre and ends outside R.
            If D1 <= GrilleBar1.Radius + 3 * GrilleT / 4 And D2 > GrilleBar1.Radius Then
                'point beveing drawn short
                If GrilleBar2.DrawStartY < GrilleBar2.DrawEndY Then
                    TempStartX = GrilleBar2.DrawStartX + ((StemT / 2) * Sin(dV1))
                    TempEndX = GrilleBar2.DrawEndX + ((StemT / 2) * Sin(dV1))
                Else
                    TempStartX = GrilleBar2.DrawStartX - ((StemT / 2) * Sin(dV1))
                    TempEndX = GrilleBar2.DrawEndX - ((StemT / 2) * Sin(dV1))
                End If
                If GrilleBar2.DrawStartX > GrilleBar2.DrawEndX Then
                    TempStartY = GrilleBar2.DrawStartY + ((StemT / 2) * Cos(dV1))
                    TempEndY = GrilleBar2.DrawEndY + ((StemT / 2) * Cos(dV1))
                Else
                    TempStartY = GrilleBar2.DrawStartY - ((StemT / 2) * Cos(dV1))
                    TempEndY = GrilleBar2.DrawEndY - ((StemT / 2) * Cos(dV1))
                End If

                ' This uses the same chord construction as the diagonal-to-arc case, but on the
                ' circle of radius R + RStemT/2 and with |dy|. When dDist ≤ 0 the second term
                ' becomes -D1·tan(dV1) instead of a square root.
                dDist = Abs(GrilleBar1.CenterX - TempStartX) * Tan(dV1) - Abs(TempStartY - GrilleBar1.CenterY)
                D1 = Abs(dDist) * Cos(dV1)
                If dDist > 0 Then
                    D2 = Sqrt((GrilleBar1.Radius + RStemT / 2) ^ 2 - D1 ^ 2) + Sqrt(dDist ^ 2 - D1 ^ 2)
                Else
                    D2 = Sqrt((GrilleBar1.Radius + RStemT / 2) ^ 2 - D1 ^ 2) - (D1 * Sin(dV1)) / Cos(dV1)
                End If

                If GrilleBar2.DrawStartX < GrilleBar1.CenterX Then
                    TempPoint(0) = GrilleBar1.CenterX - D2 * Cos(dV1)
                Else
                    TempPoint(0) = GrilleBar1.CenterX + D2 * Cos(dV1)
                End If

                ' Y is stepped downward when the bar starts below the centre, or level with it
                ' (rounded to whole units) and running right to left. Otherwise it is stepped
                ' upward.
                If GrilleBar2.DrawStartY > GrilleBar1.CenterY Or (Math.Round(GrilleBar2.DrawStartY) = Math.Round(GrilleBar1.CenterY) And GrilleBar2.DrawStartX > GrilleBar2.DrawEndX) Then
                    TempPoint(1) = GrilleBar1.CenterY - dDist + D2 * Sin(dV1)
                Else
                    TempPoint(1) = GrilleBar1.CenterY + dDist - D2 * Sin(dV1)
                End If
            End If
        Else

            ' Arc-to-arc case. Each loop keeps the first radius segment whose centre is within
            ' 1/64 of the bar's centre and whose radius is not more than 1/64 short of the bar's
            ' radius. Exit For skips the reset, so a bar without such a segment leaves its segment
            ' at Nothing and the branch is skipped.
            Dim RS1 As RadiusSegment
            Dim RS2 As RadiusSegment
            For Each tSeg As ISegment In GrilleBar1.GrilleBarSegments
                If tSeg.SegmentType = SegmentTypes.stRadius Then
                    RS1 = CType(tSeg, RadiusSegment).CloneMe
                    If Math.Abs(RS1.CenterX - GrilleBar1.CenterX) < 0.015625 And Math.Abs(RS1.CenterY - GrilleBar1.CenterY) < 0.015625 Then
                        'this is the segment but has it been modified?
                        If RS1.Radius + 0.015625 > GrilleBar1.Radius Then Exit For
                    End If
                End If
                RS1 = Nothing
            Next

            For Each tS As ISegment In GrilleBar2.GrilleBarSegments
                If tS.SegmentType = SegmentTypes.stRadius Then
                    RS2 = CType(tS, RadiusSegment).CloneMe
                    If Math.Abs(RS2.CenterX - GrilleBar2.CenterX) < 0.015625 And Math.Abs(RS2.CenterY - GrilleBar2.CenterY) < 0.015625 Then
                        'this is the segment but has it been modified?
                        If RS2.Radius + 0.015625 > GrilleBar2.Radius Then Exit For
                    End If
                End If
                RS2 = Nothing
            Next


            If Not RS1 Is Nothing AndAlso Not RS2 Is Nothing Then
                Dim JP(1) As Single
                Dim P1 As Point
                Dim P2 As Point
                Dim JoinAngle As Double
                Dim JA As Single
                Dim MinA As Single
                Dim MaxA As Single

                'now go through each of the radiussegments to search for a segment on each GrilleBar
                ''Now go through each combination of radisu segments and find the intersection points of the arcs
                RS1.Radius = RS1.Radius
                ' Pass 0 moves GrilleBar2's clone radius in by GrilleT/2 and out by RStemT/2. Pass
                ' 1 shrinks it further by RStemT, and the change accumulates. For example, R = 20,
                ' GrilleT = 1 and RStemT = 0.5 give 19.75 and then 19.25.
                For j As Integer = 0 To 1
                    If j = 0 Then
                        RS2.Radius = RS2.Radius - (GrilleT / 2) + (RStemT / 2)
                    Else
                        RS2.Radius = RS2.Radius - RStemT

                    End If
                    ' Of the two candidate points, P1 is preferred when it lies on RS1's arc, P2
                    ' is used otherwise, and neither is kept if neither lies on the arc.
                    GetAllRadiusRadiusConnectionPoints(RS1, RS2, P1, P2)
                    If Not P1 Is Nothing AndAlso IsPointOnArc(RS1, P1) Then
                    ElseIf Not P2 Is Nothing AndAlso IsPointOnArc(RS1, P2) Then
                        P1 = P2
                    Else
                        P1 = Nothing
                    End If
                    JP(0) = -999
                    JP(1) = -999

                    ' A point with a zero coordinate is ignored. The sweep range runs from
                    ' StartAngle across the signed EndAngle. Testing the angle, the angle + 2π and
                    ' the angle - 2π handles wrap-around. For example, a range of 5.5 to 7.0
                    ' rejects 0.3 but accepts 0.3 + 2π ≈ 6.58.
                    If Not P1 Is Nothing AndAlso (P1.X <> 0 And P1.Y <> 0) Then
                        JoinAngle = GetAngle(RS1.CenterX, RS1.CenterY, P1.X, P1.Y)
                        If RS1.EndAngle > 0 Then
                            MinA = RS1.StartAngle
                            MaxA = RS1.StartAngle + RS1.EndAngle
                        Else
                            MinA = RS1.StartAngle + RS1.EndAngle
                            MaxA = RS1.StartAngle
                        End If
                        For i As Integer = 0 To 2
                            If i = 0 Then
                                JA = JoinAngle
                            End If
                            If i = 1 Then
                                JA = JoinAngle + (2 * PI)
                            End If
                            If i = 2 Then
                                JA = JoinAngle - (2 * PI)
                            End If
                            If JA >= MinA And JA <= MaxA Then
                                JP(0) = P1.X
                                JP(1) = P1.Y
                            End If
                        Next

                    End If

                    ' The first valid pass sets the result. A later valid point replaces it only
                    ' if it lies closer to RS1's arc start point.
                    If TempPoint(0) = -999 Or TempPoint(1) = -999 Then
                        'then this is the first point found
                        TempPoint(0) = JP(0)
                        TempPoint(1) = JP(1)
                    Else
                        If JP(0) = -999 Or JP(1) = -999 Then GoTo DoneWithArc

                        Dim ArcStartX As Single = RS1.CenterX + RS1.Radius * Cos(RS1.StartAngle)
                        Dim ArcStartY As Single = RS1.CenterY + RS1.Radius * Sin(RS1.StartAngle)
                        If CalcLength(TempPoint(0), TempPoint(1), ArcStartX, ArcStartY) > CalcLength(JP(0), JP(1), ArcStartX, ArcStartY) Then
                            TempPoint(0) = JP(0)
                            TempPoint(1) = JP(1)
                        End If
                    End If
DoneWithArc:
                Next
            End If
        End If

        Dim TempL(1) As Double
        ' Distances from GrilleBar1's ends to the result point, where GrilleBar1 is the diagonal
        ' if a swap happened. A -999 point is far from both ends, so it passes through this check
        ' unchanged.
        TempL(0) = Sqrt((GrilleBar1.DrawStartX - TempPoint(0)) ^ 2 + (GrilleBar1.DrawStartY - TempPoint(1)) ^ 2)
        TempL(1) = Sqrt((GrilleBar1.DrawEndX - TempPoint(0)) ^ 2 + (GrilleBar1.DrawEndY - TempPoint(1)) ^ 2)
        If TempL(0) < GrilleT / 4 Or TempL(1) < GrilleT / 4 Then
            'if the bars connect very close to one or the other ends, then
            'ignore the bar... don't adjust for it
            TempPoint(0) = -999
            TempPoint(1) = -999
        End If

        Return TempPoint
    End Function

    ''' <summary>
    ''' Returns the cut angles at the bar's start and end, in radians. GetParallelLines supplies the
    ''' two edge segments, and the width it reports replaces BarT when positive. Anything other than
    ''' two lines or two arcs yields {0, 0}.
    ''' </summary>
    Public Function GetCutAngle(ByVal oGB As GrilleBar, ByVal BarT As Single) As Single()
        Dim dV(1) As Single
        Dim GB1 As Single
        Dim dDist As Double
        Dim TempStartY1 As Double
        Dim TempStartY2 As Double
        Dim LS(1) As LineSegment
        Dim RS(1) As RadiusSegment

        Dim tmpSegList As SegmentList
        tmpSegList = GetParallelLines(oGB, GB1)
        If GB1 > 0 Then BarT = GB1

        If tmpSegList.Count = 2 Then
            If tmpSegList.Item(0).SegmentType = SegmentTypes.stRadius And tmpSegList.Item(1).SegmentType = SegmentTypes.stRadius Then
                RS(0) = tmpSegList.Item(0)
                RS(1) = tmpSegList.Item(1)
                Dim aRS As RadiusSegment
                ' Orders the pair so RS(0) is the outer, larger-radius arc.
                If RS(0).Radius < RS(1).Radius Then
                    aRS = RS(0)
                    RS(0) = RS(1)
                    RS(1) = aRS
                End If

                ' Uses the law of cosines to get the distance between the two arcs' start points,
                ' then the law of sines to get the angle opposite the inner radius. Start angles
                ' that are equal give sin 0 = 0, so the cut is square.
                TempStartY1 = RS(1).StartAngle - RS(0).StartAngle
                dDist = Sqrt((RS(0).Radius ^ 2 + RS(1).Radius ^ 2 - 2 * RS(0).Radius * RS(1).Radius * Cos(TempStartY1)))
                'dDist and TempStartY1 refer to the distance and angle between the start of the two string lines
                dV(0) = Asin(RS(1).Radius * Sin(TempStartY1) / dDist)
                TempStartY2 = (RS(1).StartAngle + RS(1).EndAngle) - (RS(0).StartAngle + RS(0).EndAngle)
                dDist = Sqrt((RS(0).Radius ^ 2 + RS(1).Radius ^ 2 - 2 * RS(0).Radius * RS(1).Radius * Cos(TempStartY2)))
                dV(1) = Asin(RS(1).Radius * Sin(TempStartY2) / dDist)
            ElseIf tmpSegList.Item(0).SegmentType = SegmentTypes.stLine And tmpSegList.Item(1).SegmentType = SegmentTypes.stLine Then
                LS(0) = tmpSegList.Item(0)
                LS(1) = tmpSegList.Item(1)
                ' When the edges' start points are d apart, the cut angle is Acos(BarT/d). For
                ' example, BarT = 1 and d ≈ 1.4142 give π/4. A d below BarT would make Acos
                ' undefined, so it gives a square cut.
                dDist = Sqrt(((LS(1).StartX - LS(0).StartX) ^ 2 + (LS(1).StartY - LS(0).StartY) ^ 2))
                If dDist < BarT Then
                    dV(0) = 0
                Else
                    dV(0) = Acos(BarT / dDist)
                End If
                dDist = Sqrt(((LS(1).EndX - LS(0).EndX) ^ 2 + (LS(1).EndY - LS(0).EndY) ^ 2))
                If dDist < BarT Then
                    dV(1) = 0
                Else
                    dV(1) = Acos(BarT / dDist)
                End If
            End If
        End If

        Dim i As Integer
        For i = 0 To 1
            ' Both ends are snapped to a square cut when the angle is under one degree in either
            ' direction.
            If Math.Abs(dV(i)) < 0.017453292519943295 Then 'less than 1 degree
                dV(i) = 0
            End If
        Next

        Return dV
    End Function

    Private Function GetAngle(ByVal oLine As LineSegment) As Double
        GetAngle = GetAngle(oLine.StartX, oLine.StartY, oLine.EndX, oLine.EndY)
    End Function


    Private Function GetAngle(ByVal oGB As GrilleBar) As Double
        GetAngle = GetAngle(oGB.DrawStartX, oGB.DrawStartY, oGB.DrawEndX, oGB.DrawEndY)
    End Function
    ''' <summary>
    ''' Returns the direction from start to end in [0, 2π), with the quadrant chosen from the signs
    ''' of dx and dy. For example, (0, 0) to (-1, 1) gives Atan(1) = π/4, and π - π/4 = 3π/4. X
    ''' values equal to 8 decimals give π/2 when Y increases and 3π/2 otherwise, including for
    ''' identical points.
    ''' </summary>
    Private Function GetAngle(ByVal TempStartX As Single, ByVal TempStartY As Single, ByVal TempEndX As Single, ByVal TempEndY As Single) As Double
        Dim TempAngle As Double
        If Math.Round(TempStartX, 8) = Math.Round(TempEndX, 8) Then
            If TempStartY < TempEndY Then
                TempAngle = PI / 2
            Else
                TempAngle = 3 * PI / 2
            End If
        Else
            TempAngle = Atan(Abs((TempStartY - TempEndY) / (TempStartX - TempEndX)))
            If TempStartX < TempEndX Then
                If TempStartY < TempEndY Then
                    'Math.Atan is by default in the first quadrant
                    TempAngle = TempAngle
                Else
                    TempAngle = 2 * PI - TempAngle
                End If
            Else
                If TempStartY < TempEndY Then
                    TempAngle = PI - TempAngle
                Else
                    TempAngle = PI + TempAngle
                End If
            End If
        End If
        ' Only a horizontal line running left to right reaches 2π here, as 2π - 0, and it is
        ' folded back to 0.
        Do While TempAngle >= 2 * PI
            TempAngle = TempAngle - 2 * PI
        Loop
        GetAngle = TempAngle
    End Function


#End Region 'WindowLevel dll Module

End Class 'WindowDrawing
