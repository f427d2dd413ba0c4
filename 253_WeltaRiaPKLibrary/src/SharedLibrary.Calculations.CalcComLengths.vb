Imports System.Math

Partial Public Class SharedLibrary
    Inherits VSAPKLibrary

    Partial Public Class CalcComLengthHelpers
        Inherits WeltaRia.VSACommon

#Region "Constants Variable Declarations"

#End Region

#Region "Calculate Component Lengths"
        ''' <summary>
        ''' Calculates the intersecting point between two component segments, given their offsets.
        ''' </summary>
        ''' <param name="oCompSeg1"></param>
        ''' <param name="oCompSeg2"></param>
        ''' <param name="CompOffset1"></param>
        ''' <param name="CompOffset2"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetConnectionLoc(ByVal oCompSeg1 As CompSegment, ByVal oCompSeg2 As CompSegment, _
                                                     ByVal CompOffset1 As Single, ByVal CompOffset2 As Single) As Point

            'Return the intersecting point between these two segments.
            Dim tmpPoint As New Point
            Dim tmpLine(1) As LineSegment
            Dim tmpRadius(1) As RadiusSegment
            Dim tmpISeg(1) As ISegment
            Dim tmpLineSeg As LineSegment

            ' This copies Seg into the typed field that matches its SegmentType. Only LineSeg or
            ' RadSeg is read below.
            If oCompSeg1.Seg.SegmentType = SegmentTypes.Line Then oCompSeg1.LineSeg = oCompSeg1.Seg
            If oCompSeg1.Seg.SegmentType = SegmentTypes.Radius Then oCompSeg1.RadSeg = oCompSeg1.Seg
            If oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then oCompSeg2.LineSeg = oCompSeg2.Seg
            If oCompSeg2.Seg.SegmentType = SegmentTypes.Radius Then oCompSeg2.RadSeg = oCompSeg2.Seg

            If oCompSeg1.Seg.SegmentType = SegmentTypes.Line Then
                ' The offset is negated before it is passed on. Example: the line (0,0)-(10,0)
                ' with offset 2 becomes (0,2)-(10,2).
                tmpLine(0) = OffsetLine(oCompSeg1.LineSeg, (-CompOffset1))
                tmpISeg(0) = New LineSegment(tmpLine(0).StartX, tmpLine(0).StartY, tmpLine(0).EndX, tmpLine(0).EndY)
            Else
                ' Arcs with a positive sweep grow by the offset and others shrink. Example: radius
                ' 10 with offset 2 becomes 12 for a positive sweep and 8 otherwise.
                If oCompSeg1.RadSeg.EndAngle > 0 Then
                    tmpRadius(0) = OffsetRadius(oCompSeg1.RadSeg, (-CompOffset1))
                Else
                    tmpRadius(0) = OffsetRadius(oCompSeg1.RadSeg, CompOffset1)
                End If
                ' Fillet changes the copies held in tmpISeg. tmpRadius keeps the offset arcs for
                ' the arc-arc code below.
                tmpISeg(0) = New RadiusSegment(tmpRadius(0).Radius, tmpRadius(0).CenterX, tmpRadius(0).CenterY, tmpRadius(0).StartAngle, tmpRadius(0).EndAngle)
            End If

            If oCompSeg2.Seg.SegmentType = SegmentTypes.Line Then
                tmpLine(1) = OffsetLine(oCompSeg2.LineSeg, -CompOffset2)
                tmpISeg(1) = New LineSegment(tmpLine(1).StartX, tmpLine(1).StartY, tmpLine(1).EndX, tmpLine(1).EndY)
            Else
                If oCompSeg2.RadSeg.EndAngle > 0 Then
                    tmpRadius(1) = OffsetRadius(oCompSeg2.RadSeg, (-CompOffset2))
                Else
                    tmpRadius(1) = OffsetRadius(oCompSeg2.RadSeg, CompOffset2)
                End If
                tmpISeg(1) = New RadiusSegment(tmpRadius(1).Radius, tmpRadius(1).CenterX, tmpRadius(1).CenterY, tmpRadius(1).StartAngle, tmpRadius(1).EndAngle)
            End If

            ' Fillet handles only line-line and line-arc pairs. It moves the first segment's end
            ' and/or the second's start to their meeting point. Two arcs come back unchanged.
            Fillet(tmpISeg(0), tmpISeg(1))

            ' If the lines are parallel, Fillet leaves them as they are, so the end of the first
            ' offset line is returned.
            If tmpISeg(0).SegmentType = SegmentTypes.Line Then
                tmpLineSeg = tmpISeg(0)
                tmpPoint.X = tmpLineSeg.EndX
                tmpPoint.Y = tmpLineSeg.EndY
                Return tmpPoint
            ElseIf tmpISeg(1).SegmentType = SegmentTypes.Line Then
                tmpLineSeg = tmpISeg(1)
                tmpPoint.X = tmpLineSeg.StartX
                tmpPoint.Y = tmpLineSeg.StartY
                Return tmpPoint
            End If

            ' Circles with a shared center give no crossing to solve for, so the start of the
            ' first offset arc is used.
            If tmpRadius(0).CenterX = tmpRadius(1).CenterX And tmpRadius(0).CenterY = tmpRadius(1).CenterY Then 'concentric circles
                tmpPoint.X = tmpRadius(0).CenterX + (tmpRadius(0).Radius * System.Math.Cos(tmpRadius(0).StartAngle))
                tmpPoint.Y = tmpRadius(0).CenterY + (tmpRadius(0).Radius * System.Math.Sin(tmpRadius(0).StartAngle))
                Return tmpPoint
            End If

            Dim i As Integer
            ' There are three passes: the angles as stored, then the first start angle plus 2π,
            ' then the second start angle plus 2π. This lets an arc end near 2π still match a
            ' start angle near 0.
            For i = 0 To 2

                Dim tmpAngleOne As Double = tmpRadius(0).StartAngle : Dim tmpAngleTwo As Double = tmpRadius(1).StartAngle
                If i = 1 Then tmpAngleOne += (Math.PI * 2)
                If i = 2 Then tmpAngleTwo += (Math.PI * 2)

                'If RadSeg1's start/end angles are within threshold of tmpLine start angle, return RadSeg1
                If tmpAngleOne + tmpRadius(0).EndAngle + ThirtySecondAngle > tmpAngleTwo And _
                    tmpAngleOne + tmpRadius(0).EndAngle - ThirtySecondAngle < tmpAngleTwo Then
                    ' The end of arc 1 (start plus sweep) lies within ThirtySecondAngle of the
                    ' start of arc 2. The arcs already meet there.
                    tmpPoint.X = tmpRadius(0).CenterX + (tmpRadius(0).Radius * System.Math.Cos(tmpRadius(0).StartAngle + tmpRadius(0).EndAngle))
                    tmpPoint.Y = tmpRadius(0).CenterY + (tmpRadius(0).Radius * System.Math.Sin(tmpRadius(0).StartAngle _
                                                     + tmpRadius(0).EndAngle))
                ElseIf tmpAngleTwo + tmpRadius(1).EndAngle + ThirtySecondAngle > tmpAngleOne And _
                    tmpAngleTwo + tmpRadius(1).EndAngle - ThirtySecondAngle < tmpAngleOne Then

                    ' The end of arc 2 meets the start of arc 1, so that start point is used.
                    tmpPoint.X = tmpRadius(0).CenterX + (tmpRadius(0).Radius * System.Math.Cos(tmpRadius(0).StartAngle))
                    tmpPoint.Y = tmpRadius(0).CenterY + (tmpRadius(0).Radius * System.Math.Sin(tmpRadius(0).StartAngle))

                Else

                    Dim tmpCenter As Double = Sqrt(System.Math.Pow((tmpRadius(0).CenterX - tmpRadius(1).CenterX), 2) + _
                                       System.Math.Pow((tmpRadius(0).CenterY - tmpRadius(1).CenterY), 2))

                    ' Separate circles whose gap is within ThirtySecondLine are treated as
                    ' touching, on circle 1 facing circle 2's center. A wider gap, or one circle
                    ' inside the other, leaves tmpPoint as it was.
                    If tmpCenter > tmpRadius(0).Radius + tmpRadius(1).Radius Then
                        If tmpCenter <= tmpRadius(0).Radius + tmpRadius(1).Radius + ThirtySecondLine Then
                            Dim tmpAngle As Double = DrawingHelpers.GetAngle(tmpRadius(0).CenterX, tmpRadius(0).CenterY, tmpRadius(1).CenterX, tmpRadius(1).CenterY)
                            tmpPoint.X = tmpRadius(0).CenterX + (tmpRadius(0).Radius * Math.Cos(tmpAngle))
                            tmpPoint.Y = tmpRadius(0).CenterY + (tmpRadius(0).Radius * Math.Sin(tmpAngle))
                        End If

                    ElseIf Not tmpCenter < Math.Abs(tmpRadius(0).Radius - tmpRadius(1).Radius) Then
                        'Two segments intersect
                        Dim tmpValue As Double = (Math.Pow(tmpRadius(0).Radius, 2) - Math.Pow(tmpRadius(1).Radius, 2) + Math.Pow(tmpCenter, 2)) / _
                                                  (2 * tmpCenter)
                        ' tmpValue is the distance from center 1 to the chord midpoint along the
                        ' line of centers. Example: radii 5 and 5 with centers (0,0) and (8,0)
                        ' give tmpValue 4, tmpHypotenuse 3 and crossings (4,-3) and (4,3).
                        Dim tmpPt1 As New Point : Dim tmpInterSec As New Point                      'point at angle of line Point of Intersection
                        tmpPt1.X = tmpRadius(0).CenterX + (tmpValue * (tmpRadius(1).CenterX - tmpRadius(0).CenterX) / tmpCenter) 'P1 = T
                        tmpPt1.Y = tmpRadius(0).CenterY + (tmpValue * (tmpRadius(1).CenterY - tmpRadius(0).CenterY) / tmpCenter)

                        Dim tmpHypotenuse As Double = Math.Sqrt(Math.Pow(tmpRadius(0).Radius, 2) - Math.Pow(tmpValue, 2))
                        Dim tmpPt2 As New Point : Dim tmpPt3 As New Point                           'Two Points of Intersection
                        tmpPt2.X = tmpPt1.X + (tmpHypotenuse * (tmpRadius(1).CenterY - tmpRadius(0).CenterY) / tmpCenter)
                        tmpPt2.Y = tmpPt1.Y - (tmpHypotenuse * (tmpRadius(1).CenterX - tmpRadius(0).CenterX) / tmpCenter)
                        tmpPt3.X = tmpPt1.X - (tmpHypotenuse * (tmpRadius(1).CenterY - tmpRadius(0).CenterY) / tmpCenter)
                        tmpPt3.Y = tmpPt1.Y + (tmpHypotenuse * (tmpRadius(1).CenterX - tmpRadius(0).CenterX) / tmpCenter)

                        tmpInterSec.X = tmpRadius(0).CenterX + (tmpRadius(0).Radius * Math.Cos(tmpRadius(0).StartAngle))
                        tmpInterSec.Y = tmpRadius(0).CenterY + (tmpRadius(0).Radius * Math.Sin(tmpRadius(0).StartAngle))

                        ' These hold straight distances from each crossing to the start of the
                        ' first offset arc. The nearer crossing is used, and a tie within 0.0001
                        ' takes tmpPt3.
                        Dim tmpBeginAngleOnCircle1 As Double                                        'compare the two points of intersection
                        tmpBeginAngleOnCircle1 = Math.Sqrt(Math.Pow((tmpPt2.X - tmpInterSec.X), 2) + Math.Pow((tmpPt2.Y - tmpInterSec.Y), 2))
                        Dim tmpBeginAngleOnCircle2 As Double
                        tmpBeginAngleOnCircle2 = Math.Sqrt(Math.Pow((tmpPt3.X - tmpInterSec.X), 2) + Math.Pow((tmpPt3.Y - tmpInterSec.Y), 2))

                        If Math.Abs(tmpBeginAngleOnCircle1 - tmpBeginAngleOnCircle2) > 0.0001F Then
                            If tmpBeginAngleOnCircle1 < tmpBeginAngleOnCircle2 Then
                                tmpPoint.X = tmpPt2.X : tmpPoint.Y = tmpPt2.Y
                            Else
                                tmpPoint.X = tmpPt3.X : tmpPoint.Y = tmpPt3.Y
                            End If
                        Else
                            tmpPoint.X = tmpPt3.X : tmpPoint.Y = tmpPt3.Y
                        End If

                    End If

                End If

                ' A result with X or Y at or below zero counts as no result, so the next pass
                ' runs. After the third pass, tmpPoint returns whatever it last held, which may be
                ' a point from an earlier pass or the default Point.
                If tmpPoint.X > 0 And tmpPoint.Y > 0 Then Exit For
            Next i
            Return tmpPoint
        End Function
        ''' <summary>
        ''' Extends and/or trims two Intersecting line segments.  If two lines are parrallel,
        '''no fillet is necessary.  If a true connection point is calculated one or both lines
        '''will be extended along their current line path to the fillet point.
        ''' </summary>
        ''' <param name="ISeg1"></param>
        ''' <param name="ISeg2"></param>
        ''' <remarks></remarks>
        Public Shared Sub Fillet(ByRef ISeg1 As ISegment, ByRef ISeg2 As ISegment)
            'PURPOSE: To fillet or intersect two line or radius Segments
            If Not ISeg1 Is Nothing And Not ISeg2 Is Nothing Then 'check to make sure there are two segments to extend
                ' The lines are treated as infinite, so the point can lie beyond either segment.
                ' Line1's end and Line2's start both move to it.
                If ISeg1.SegmentType = SegmentTypes.Line And ISeg2.SegmentType = SegmentTypes.Line Then
                    Dim Line1 As LineSegment : Dim Line2 As LineSegment
                    Dim XCoord As Double : Dim YCoord As Double
                    Dim bIntersect As Boolean
                    Line1 = ISeg1
                    Line2 = ISeg2
                    bIntersect = GetConnectionPoint(Line1, Line2, XCoord, YCoord)
                    If bIntersect = True Then 'if there is an intersection point, extend lines
                        Line1.EndX = CSng(XCoord)
                        Line1.EndY = CSng(YCoord)
                        Line2.StartX = CSng(XCoord)
                        Line2.StartY = CSng(YCoord)
                    End If
                ElseIf ISeg1.SegmentType = SegmentTypes.Line And ISeg2.SegmentType = SegmentTypes.Radius Or _
                    ISeg1.SegmentType = SegmentTypes.Radius And ISeg2.SegmentType = SegmentTypes.Line Then
                    Dim Line As LineSegment
                    If ISeg1.SegmentType = SegmentTypes.Line Then 'define Line and Radius variables
                        Line = ISeg1
                        Dim Rad As RadiusSegment
                        Rad = ISeg2
                        GetLineRadiusConnection(Line, Rad, False) 'if there is an intersection point, extend lines
                    Else
                        Line = ISeg2
                        Dim NewLine As New LineSegment(Line.EndX, Line.EndY, Line.StartX, Line.StartY)
                        Dim Rad As RadiusSegment : Rad = ISeg1
                        ' The arc comes first here, so the line and the arc are both reversed. The
                        ' line's start then becomes the end point that GetLineRadiusConnection
                        ' moves. The arc starts at its old end with its sweep negated; for
                        ' example, start 0 with sweep π/2 becomes start π/2 with sweep -π/2. The
                        ' line is flipped back and stored in ISeg2.
                        Dim NewRad As New RadiusSegment(Rad.Radius, Rad.CenterX, Rad.CenterY, Rad.StartAngle + Rad.EndAngle, -Rad.EndAngle)
                        GetLineRadiusConnection(NewLine, NewRad, False)
                        Line.StartX = NewLine.EndX : Line.StartY = NewLine.EndY : Line.EndX = NewLine.StartX : Line.EndY = NewLine.StartY : ISeg2 = Line
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' Linearly translates a line along it's slope in the direction of its normal 
        ''' vector by a specified distance.
        ''' </summary>
        ''' <param name="oLine"></param>
        ''' <param name="oDist"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function OffsetLine(ByVal oLine As LineSegment, ByVal oDist As Single) As LineSegment

            Dim tmpLine As New LineSegment

            Dim tmpAngle As Double = DrawingHelpers.GetAngle(oLine)
            ' Both ends shift by the same vector (d·sin a, -d·cos a), so the length and direction
            ' are kept.
            tmpLine.StartX = oLine.StartX + (oDist * Math.Sin(tmpAngle))
            tmpLine.StartY = oLine.StartY - (oDist * Math.Cos(tmpAngle))
            tmpLine.EndX = oLine.EndX + (oDist * Math.Sin(tmpAngle))
            tmpLine.EndY = oLine.EndY - (oDist * Math.Cos(tmpAngle))

            Return tmpLine
        End Function
        ''' <summary>
        ''' Expands or contracts the current radius of a radius segment by a specified distance.
        ''' </summary>
        ''' <param name="oRadius"></param>
        ''' <param name="Dist"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function OffsetRadius(ByVal oRadius As RadiusSegment, ByVal Dist As Single) As RadiusSegment

            Dim tmpRadius As New RadiusSegment
            tmpRadius.CenterX = oRadius.CenterX
            tmpRadius.CenterY = oRadius.CenterY
            tmpRadius.EndAngle = oRadius.EndAngle
            ' Only the radius changes, and no lower bound is applied. Example: radius 10 with Dist
            ' 2 gives 8, and with Dist -2 gives 12.
            tmpRadius.Radius = oRadius.Radius - Dist
            tmpRadius.StartAngle = oRadius.StartAngle
            Return tmpRadius
        End Function
        ''' <summary>
        ''' Finds the intersection point between two lines.
        ''' </summary>
        ''' <param name="Line1"></param>
        ''' <param name="Line2"></param>
        ''' <param name="XCoord"></param>
        ''' <param name="YCoord"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetConnectionPoint(ByVal Line1 As LineSegment, ByVal Line2 As LineSegment, _
        ByRef XCoord As Double, ByRef YCoord As Double) As Boolean

            Dim CL1 As Double : Dim CL2 As Double : Dim SlopeL1 As Double : Dim SlopeL2 As Double
            Dim bIntersect As Boolean  'findpoint of intersection of lines

            ' Two vertical lines return False even when they coincide.
            If Line1.StartX = Line1.EndX Or Line2.StartX = Line2.EndX Then 'if one line is vertical
                If Line1.StartX = Line1.EndX And Line2.StartX = Line2.EndX Then 'if both lines are vertical
                Else
                    Dim VLine As LineSegment : Dim HLine As LineSegment
                    If Line1.StartX = Line1.EndX Then
                        VLine = Line1 : HLine = Line2
                    Else
                        HLine = Line1 : VLine = Line2
                    End If
                    ' The X value comes from the vertical line and the Y value from the other
                    ' line's angle. Example: the line (0,0)-(4,2) against x = 2 gives tan a = 0.5
                    ' and Y = 1.
                    SlopeL1 = DrawingHelpers.GetAngle(HLine)
                    bIntersect = True
                    XCoord = VLine.StartX
                    YCoord = HLine.StartY + ((XCoord - HLine.StartX) * Math.Tan(SlopeL1))
                End If

            Else

                SlopeL1 = (Line1.EndY - Line1.StartY) / (Line1.EndX - Line1.StartX)
                SlopeL2 = (Line2.EndY - Line2.StartY) / (Line2.EndX - Line2.StartX)
                ' Equal slopes, compared exactly, return False. Example: y = x and y = -x + 2 give
                ' CL1 0, CL2 2, X = 2/2 = 1 and Y = 1.
                If SlopeL1 <> SlopeL2 Then
                    CL1 = ((Line1.EndY - Line1.StartY) / (Line1.EndX - Line1.StartX)) * -Line1.StartX + Line1.StartY
                    CL2 = ((Line2.EndY - Line2.StartY) / (Line2.EndX - Line2.StartX)) * -Line2.StartX + Line2.StartY
                    If Line1.EndX = Line1.StartX Then
                        XCoord = Line1.StartX
                    ElseIf Line2.EndX = Line2.StartX Then
                        XCoord = Line2.StartX
                    Else
                        XCoord = (CL2 - CL1) / (SlopeL1 - SlopeL2)
                    End If
                    If Line1.EndX = Line1.StartX Then
                        YCoord = (SlopeL2 * XCoord) + CL2
                    Else
                        YCoord = (SlopeL1 * XCoord) + CL1
                    End If
                    bIntersect = True
                End If
            End If
            If bIntersect = True Then Return True
            Return False
        End Function
        ''' <summary>
        ''' Extends line to intersect with the infinite radius line.  It tests for coexistence
        '''of the circle and line, if there are two possible points of intersection
        '''the point chosen depends on the InDirectionOfLine argument.
        ''' </summary>
        ''' <param name="LineSeg"></param>
        ''' <param name="RadiusSeg"></param>
        ''' <param name="InDirectionOfLine"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetLineRadiusConnection(ByRef LineSeg As LineSegment, ByRef RadiusSeg As RadiusSegment, _
            Optional ByVal InDirectionOfLine As Boolean = True) As LineSegment

            'Purpose: Intersect a line segment with an Radius Segment.
            Dim tmpStartX As Single = LineSeg.StartX - RadiusSeg.CenterX
            Dim tmpStartY As Single = LineSeg.StartY - RadiusSeg.CenterY
            Dim tmpEndX As Single = LineSeg.EndX - RadiusSeg.CenterX
            Dim tmpEndY As Single = LineSeg.EndY - RadiusSeg.CenterY
            Dim DX As Double = tmpEndX - tmpStartX
            Dim DY As Double = tmpEndY - tmpStartY
            Dim DR As Double = Math.Sqrt(Math.Pow(DX, 2) + Math.Pow(DY, 2))
            Dim D As Double = (tmpStartX * tmpEndY) - (tmpEndX * tmpStartY)
            Dim Radius As Single = RadiusSeg.Radius
            Dim SignOfDY As Single
            If DY < 0 Then
                SignOfDY = -1
            Else
                SignOfDY = 1
            End If
            Dim IntersectionPoint(2) As Point : IntersectionPoint(1) = New Point : IntersectionPoint(2) = New Point
            ' This is the line-circle test with the circle moved to the origin. Example: r = 5 and
            ' a line from (-10,3) to (10,3) give DR = 20, D = -60 and a discriminant of 25·400 -
            ' 3600 = 6400. That yields crossings at (4,3) and (-4,3).
            Dim Discriminant As Double = (Radius ^ 2) * Math.Pow(DR, 2) - Math.Pow(D, 2)
            ' Values just below zero count as tangent. The tolerance applies to r²·DR² - D², so
            ' its effect grows with the line length and the radius.
            If Discriminant < 0 And Discriminant > -0.5 Then Discriminant = 0

            ' When the line misses the circle, LineSeg is left unchanged. Every path returns
            ' Nothing; the only result is the moved LineSeg end point.
            If Discriminant < 0 Then
                Return Nothing
            End If

            If Discriminant = 0 Then
                IntersectionPoint(1).X = ((D * DY) + (SignOfDY * DX * Math.Sqrt(Discriminant))) / Math.Pow(DR, 2)
                IntersectionPoint(1).Y = ((-D * DX) + (Math.Abs(DY) * Math.Sqrt(Discriminant))) / Math.Pow(DR, 2)
                LineSeg.EndX = IntersectionPoint(1).X + RadiusSeg.CenterX
                LineSeg.EndY = IntersectionPoint(1).Y + RadiusSeg.CenterY
                Return Nothing
            Else

                IntersectionPoint(1).X = ((D * DY) + (SignOfDY * DX * Math.Sqrt(Math.Pow(Radius, 2) * Math.Pow(DR, 2) - (Math.Pow(D, 2))))) / Math.Pow(DR, 2)
                IntersectionPoint(2).X = ((D * DY) - (SignOfDY * DX * Math.Sqrt(Math.Pow(Radius, 2) * Math.Pow(DR, 2) - (Math.Pow(D, 2))))) / Math.Pow(DR, 2)

                IntersectionPoint(1).Y = ((-D * DX) + (Math.Abs(DY) * Math.Sqrt(Math.Pow(Radius, 2) * Math.Pow(DR, 2) - Math.Pow(D, 2)))) / Math.Pow(DR, 2)
                IntersectionPoint(2).Y = ((-D * DX) - (Math.Abs(DY) * Math.Sqrt(Math.Pow(Radius, 2) * Math.Pow(DR, 2) - Math.Pow(D, 2)))) / Math.Pow(DR, 2)

                'The conditional code below determines the point of intersect to use for the
                'connection location based on the InDirectionOfLine argument

                Dim tmpLineAngle As Double : Dim tmpPointAngle As Double(), tmpIsAngleValid(2) As Boolean
                tmpIsAngleValid(1) = True : tmpIsAngleValid(2) = True
                tmpLineAngle = DrawingHelpers.GetAngle(LineSeg) : ReDim tmpPointAngle(2)


                For i As Integer = 1 To 2
                    tmpPointAngle(i) = DrawingHelpers.GetAngle(CSng(LineSeg.StartX), CSng(LineSeg.StartY), (RadiusSeg.CenterX + IntersectionPoint(i).X), (RadiusSeg.CenterY + IntersectionPoint(i).Y))
                    If Not Math.Abs(tmpLineAngle - tmpPointAngle(i)) < (Math.PI / 180) Then
                        tmpIsAngleValid(i) = False
                    End If
                Next

                Dim tmpPoints(1) As Point
                Dim DistToOne As Double
                Dim DistToTwo As Double

                DistToOne = DrawingHelpers.GetAngle(0, 0, IntersectionPoint(1).X, IntersectionPoint(1).Y)
                DistToOne = GetSweepAngle(RadiusSeg.EndAngle, RadiusSeg.StartAngle, DistToOne)
                DistToTwo = DrawingHelpers.GetAngle(0, 0, IntersectionPoint(2).X, IntersectionPoint(2).Y)
                DistToTwo = GetSweepAngle(RadiusSeg.EndAngle, RadiusSeg.StartAngle, DistToTwo)

                If (RadiusSeg.EndAngle > 0) Then
                    If (DistToOne > DistToTwo) Then
                        tmpIsAngleValid(1) = False
                    Else
                        tmpIsAngleValid(2) = False
                    End If
                Else
                    If (DistToTwo > DistToOne) Then
                        tmpIsAngleValid(1) = False
                    Else
                        tmpIsAngleValid(2) = False
                    End If
                End If

                'Figure out the two points reletive to the center of the radius

                If (Not (InDirectionOfLine)) Then
                    Dim EndPointX As Double = (RadiusSeg.Radius * Math.Cos(RadiusSeg.StartAngle + RadiusSeg.EndAngle))
                    Dim EndPointY As Double = (RadiusSeg.Radius * Math.Sin(RadiusSeg.StartAngle + RadiusSeg.EndAngle))

                    DistToOne = Math.Sqrt(Math.Pow(EndPointX - IntersectionPoint(1).X, 2) + Math.Pow(EndPointY - IntersectionPoint(1).Y, 2))
                    DistToTwo = Math.Sqrt(Math.Pow(EndPointX - IntersectionPoint(2).X, 2) + Math.Pow(EndPointY - IntersectionPoint(2).Y, 2))

                    If Math.Abs(DistToOne - DistToTwo) < 1 Then 'if the intersection points are nearly equal

                        DistToOne = Math.Sqrt(Math.Pow((RadiusSeg.CenterX + IntersectionPoint(1).X) - (LineSeg.StartX), 2) + Math.Pow((RadiusSeg.CenterY + IntersectionPoint(1).Y) - LineSeg.StartY, 2))
                        DistToTwo = Math.Sqrt(Math.Pow((RadiusSeg.CenterX + IntersectionPoint(2).X) - (LineSeg.StartX), 2) + Math.Pow((RadiusSeg.CenterY + IntersectionPoint(2).Y) - LineSeg.StartY, 2))

                    End If
                Else
                    ' This branch measures the sweep from the arc's start to each crossing in the
                    ' arc's own direction. The crossing reached first along the arc wins.
                    DistToOne = DrawingHelpers.GetAngle(0, 0, IntersectionPoint(1).X, IntersectionPoint(1).Y)
                    DistToOne = GetSweepAngle(RadiusSeg.EndAngle, RadiusSeg.StartAngle, DistToOne)
                    DistToTwo = DrawingHelpers.GetAngle(0, 0, IntersectionPoint(2).X, IntersectionPoint(2).Y)
                    DistToTwo = GetSweepAngle(RadiusSeg.EndAngle, RadiusSeg.StartAngle, DistToTwo)
                End If

                'Select the appropriate intesection point

                If ZALDETIA.CommonLibrary.GeneralMath.LessThanOrEqualWithinFiveDecimals(DistToOne, DistToTwo) Then
                    LineSeg.EndX = IntersectionPoint(1).X + RadiusSeg.CenterX
                    LineSeg.EndY = IntersectionPoint(1).Y + RadiusSeg.CenterY
                Else
                    LineSeg.EndX = IntersectionPoint(2).X + RadiusSeg.CenterX
                    LineSeg.EndY = IntersectionPoint(2).Y + RadiusSeg.CenterY
                End If
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' Calculates/Returns the Sweep Angle.
        ''' </summary>
        ''' <param name="OrigSweep"></param>
        ''' <param name="StartAngle"></param>
        ''' <param name="EndAngle"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function GetSweepAngle(ByVal OrigSweep As Double, ByVal StartAngle As Double, ByVal EndAngle As Double) As Double
            Dim tmpSweep As Double

            ' A positive sweep moves the start back by 2π steps, giving a result in [0, 2π).
            ' Example: start 5.5 and end 0.5 give about 1.283. A zero or negative sweep moves the
            ' end back, giving a result in (-2π, 0].
            If OrigSweep > 0 Then
                Do While StartAngle > EndAngle
                    StartAngle -= (2 * PI)
                Loop
                tmpSweep = EndAngle - StartAngle
            Else
                Do While StartAngle < EndAngle
                    EndAngle -= (2 * PI)
                Loop
                tmpSweep = EndAngle - StartAngle
            End If


            ' A zero result becomes a full positive turn, whatever the sign of OrigSweep.
            If tmpSweep = 0 Then tmpSweep = (2 * PI)

            Return tmpSweep

        End Function
        ''' <summary>
        ''' Draws the Surround, if the Surround is a component/section member, the calling 
        ''' section member will check to make sure a surround is defined
        ''' </summary>
        ''' <param name="oSegs">
        ''' In this case these are CompSegments, but any segments will work,
        ''' these segments are currently the bounding box of the surround.
        ''' </param>
        ''' <param name="oLayer"></param>
        ''' <param name="oFill"></param>
        ''' <param name="SurroundSillOffsetfromDLO"></param>
        ''' <param name="SurroundSideOffsetfromDLO"></param>
        ''' <param name="SurroundHeadOffsetfromDLO"></param>
        ''' <param name="SurroundSillWidth"></param>
        ''' <param name="SurroundSideWidth"></param>
        ''' <param name="SurroundHeadWidth"></param>
        ''' <param name="oGlass">
        ''' Used by reference if the passed in Glass Segment!
        ''' </param>
        ''' <remarks></remarks>
        Public Shared Sub DrawSurround(ByVal oSegs() As CompSegment, ByRef oLayer As DorroTo.RenderControl.Primes.LayerContainer, _
        ByRef oFill As DorroTo.RenderControl.Primes.PrimeFill, ByVal SurroundSillOffsetfromDLO As Single, _
        ByVal SurroundSideOffsetfromDLO As Single, ByVal SurroundHeadOffsetfromDLO As Single, _
        ByVal SurroundSillWidth As Single, ByVal SurroundSideWidth As Single, ByVal SurroundHeadWidth As Single, _
        Optional ByVal oGlass As WeltaRia.Glass = Nothing)

            'Code that draws component/section member surrounds should be in the pk library
            'because this code actually determines where and how the surround is drawn.  The oSegs is the outline
            'of a passed in object, and this function should draw a surround based on that outline.  The object
            'suplying the oSegs does not have to be a section member, it could be a glass or any otherobject.

            Dim oCompSettings As CompSettings

            ' The inner edge uses the negated offsets, and the outer edge below uses width minus
            ' offset. When both are built from oSegs, each band is exactly its width across.
            ' Example: head offset 0.5 and width 3 give HeadO -0.5 here and 2.5 below, a
            ' difference of 3.
            oCompSettings.HeadO = -SurroundHeadOffsetfromDLO
            oCompSettings.LeftSideO = -SurroundSideOffsetfromDLO
            oCompSettings.RightSideO = -SurroundSideOffsetfromDLO
            oCompSettings.SillO = -SurroundSillOffsetfromDLO

            Dim i As Integer
            Dim oInnerSegs() As CompSegment = Nothing
            Dim oDrawRegion As DorroTo.RenderControl.Primes.DrawRegion
            Dim oOuterSegs() As CompSegment

            Dim RadiusStartAngle As Double
            Dim RadiusEndAngle As Double
            Dim RadiusSweepAngle As Double

            Dim oTempSegs() As CompSegment = CalcCompLengths(oSegs, oCompSettings)

            For i = 0 To UBound(oTempSegs)

                ReDim Preserve oInnerSegs(i)

                oInnerSegs(i).EndPoint = New Point
                oInnerSegs(i).StartPoint = New Point
                oInnerSegs(i).JoineryEndAngle = oTempSegs(i).JoineryEndAngle
                oInnerSegs(i).EndPoint.X = oTempSegs(i).EndPoint.X
                oInnerSegs(i).EndPoint.Y = oTempSegs(i).EndPoint.Y
                oInnerSegs(i).ISRadius = oTempSegs(i).ISRadius
                oInnerSegs(i).Orientation = oTempSegs(i).Orientation
                oInnerSegs(i).OSRadius = oTempSegs(i).OSRadius
                oInnerSegs(i).JoineryStartAngle = oTempSegs(i).JoineryStartAngle
                oInnerSegs(i).StartPoint.X = oTempSegs(i).StartPoint.X
                oInnerSegs(i).StartPoint.Y = oTempSegs(i).StartPoint.Y
                oInnerSegs(i).RadiusEndAngle = oTempSegs(i).RadiusEndAngle
                oInnerSegs(i).RadiusStartAngle = oTempSegs(i).RadiusStartAngle
                oInnerSegs(i).RadiusSweepAngle = oTempSegs(i).RadiusSweepAngle
                oInnerSegs(i).LineSeg = oTempSegs(i).LineSeg
                oInnerSegs(i).RadSeg = oTempSegs(i).RadSeg

            Next

            ' Only element 0 carries OAWidth and OAHeight, because only element 0 is read for the
            ' glass size below.
            oInnerSegs(0).OAWidth = oTempSegs(0).OAWidth
            oInnerSegs(0).OAHeight = oTempSegs(0).OAHeight

            ' Each branch sets the outer offsets for the outline it builds from. When
            ' CalcCompLengths returned a different segment count, the outer edge is built from the
            ' inner outline instead of oSegs. This keeps oOuterSegs(i) and oInnerSegs(i) in the loop
            ' below drawn from outlines with the same number of segments.
            If UBound(oSegs) = UBound(oTempSegs) Then
                oCompSettings.HeadO = SurroundHeadWidth - SurroundHeadOffsetfromDLO
                oCompSettings.LeftSideO = SurroundSideWidth - SurroundSideOffsetfromDLO
                oCompSettings.RightSideO = SurroundSideWidth - SurroundSideOffsetfromDLO
                oCompSettings.SillO = SurroundSillWidth - SurroundSillOffsetfromDLO
            Else
                oCompSettings.HeadO = SurroundHeadWidth
                oCompSettings.LeftSideO = SurroundSideWidth
                oCompSettings.RightSideO = SurroundSideWidth
                oCompSettings.SillO = SurroundSillWidth

                oSegs = oTempSegs
            End If

            oOuterSegs = CalcCompLengths(oSegs, oCompSettings)

            ' The opening origin and size come from the first inner segment. DOSegments is only
            ' appended to below and never cleared.
            If Not oGlass Is Nothing Then
                oGlass.DOStartX = oInnerSegs(0).StartPoint.X
                oGlass.DOStartY = oInnerSegs(0).StartPoint.Y
                oGlass.DOWidth = oInnerSegs(0).OAWidth
                oGlass.DOHeight = oInnerSegs(0).OAHeight
            End If

            For i = 0 To UBound(oInnerSegs)

                oDrawRegion = New DorroTo.RenderControl.Primes.DrawRegion(oFill)

                ' A positive OSRadius marks an arc segment. The band is traced as the outer arc
                ' forward, a line across, the inner arc backward from its end angle, and a line
                ' back, closing the region.
                If oInnerSegs(i).OSRadius > 0 Then
                    oOuterSegs(i).RadSeg.Radius = oOuterSegs(i).OSRadius
                    oInnerSegs(i).RadSeg.Radius = oInnerSegs(i).OSRadius

                    RadiusEndAngle = oOuterSegs(i).RadiusEndAngle
                    RadiusStartAngle = oOuterSegs(i).RadiusStartAngle
                    RadiusSweepAngle = oOuterSegs(i).RadiusSweepAngle
                    oDrawRegion.AddArc(oOuterSegs(i).RadSeg.CenterX, oOuterSegs(i).RadSeg.CenterY, oOuterSegs(i).OSRadius, RadiusStartAngle, RadiusSweepAngle)

                    oDrawRegion.AddLine(oOuterSegs(i).EndPoint.X, oOuterSegs(i).EndPoint.Y, oInnerSegs(i).EndPoint.X, oInnerSegs(i).EndPoint.Y)

                    RadiusEndAngle = oInnerSegs(i).RadiusEndAngle
                    RadiusStartAngle = oInnerSegs(i).RadiusStartAngle
                    RadiusSweepAngle = oInnerSegs(i).RadiusSweepAngle
                    oDrawRegion.AddArc(oInnerSegs(i).RadSeg.CenterX, oInnerSegs(i).RadSeg.CenterY, oInnerSegs(i).OSRadius, RadiusEndAngle, -RadiusSweepAngle)

                    oDrawRegion.AddLine(oInnerSegs(i).StartPoint.X, oInnerSegs(i).StartPoint.Y, oOuterSegs(i).StartPoint.X, oOuterSegs(i).StartPoint.Y)
                    If Not oGlass Is Nothing Then
                        ' At this point the start and sweep hold the inner segment's values, set
                        ' just above.
                        oGlass.DOSegments.AddRadiusSegment(oInnerSegs(i).RadSeg.Radius, oInnerSegs(i).RadSeg.CenterX, oInnerSegs(i).RadSeg.CenterY, RadiusStartAngle, RadiusSweepAngle)
                    End If
                Else
                    oDrawRegion.AddLine(oOuterSegs(i).StartPoint.X, oOuterSegs(i).StartPoint.Y, oOuterSegs(i).EndPoint.X, oOuterSegs(i).EndPoint.Y)
                    oDrawRegion.AddLine(oOuterSegs(i).EndPoint.X, oOuterSegs(i).EndPoint.Y, oInnerSegs(i).EndPoint.X, oInnerSegs(i).EndPoint.Y)
                    oDrawRegion.AddLine(oInnerSegs(i).EndPoint.X, oInnerSegs(i).EndPoint.Y, oInnerSegs(i).StartPoint.X, oInnerSegs(i).StartPoint.Y)
                    oDrawRegion.AddLine(oInnerSegs(i).StartPoint.X, oInnerSegs(i).StartPoint.Y, oOuterSegs(i).StartPoint.X, oOuterSegs(i).StartPoint.Y)
                    If Not oGlass Is Nothing Then
                        oGlass.DOSegments.AddLineSegment(oInnerSegs(i).StartPoint.X, oInnerSegs(i).StartPoint.Y, oInnerSegs(i).EndPoint.X, oInnerSegs(i).EndPoint.Y)
                    End If
                End If

                ' Each segment gets its own region, all with the same fill.
                oLayer.AddPrime(oDrawRegion)

            Next

        End Sub

        ''' <summary>
        ''' Draws the Surround, if the Surround is a component/section member, the calling 
        ''' section member will check to make sure a surround is defined
        ''' </summary>
        ''' <param name="oGlass">
        ''' This parameter will be modified by this function.  Upon successful completion of this
        ''' function, the oGlass.DOSegments list will be upated to support a new surrounds inner
        ''' perimeter.
        ''' </param>
        ''' <param name="SurroundSillOffset"></param>
        ''' <param name="SurroundSideOffset"></param>
        ''' <param name="SurroundHeadOffset"></param>
        ''' <param name="SurroundSillWidth"></param>
        ''' <param name="SurroundSideWidth"></param>
        ''' <param name="SurroundHeadWidth"></param>
        ''' <remarks></remarks>
        ''' <returns>When an InSightDoor is present in the SDL file at PK2, that graphic information is returned for PK3.</returns>
        Public Shared Function DrawSurround(ByVal oGlass As WeltaRia.Glass, _
            ByVal SurroundSillOffset As Single, _
            ByVal SurroundSideOffset As Single, _
            ByVal SurroundHeadOffset As Single, _
            ByVal SurroundSillWidth As Single, _
            ByVal SurroundSideWidth As Single, _
            ByVal SurroundHeadWidth As Single, _
            Optional ByRef ISSurround As SegmentList = Nothing) As GrilleBarList

            ' ISSurround is passed on by reference, so a list assigned by the called overload
            ' reaches the caller.
            Dim tmpSurroundGBL As WeltaRia.GrilleBarList = DrawSurround(oGlass.DOSegments, oGlass.GlassShape, SurroundSillOffset, SurroundSideOffset, SurroundHeadOffset, _
                         SurroundSillWidth, SurroundSideWidth, SurroundHeadWidth, ISSurround)

            Return tmpSurroundGBL

        End Function

#End Region

    End Class
End Class
