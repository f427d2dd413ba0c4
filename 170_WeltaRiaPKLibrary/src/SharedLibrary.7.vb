Option Strict Off
Option Explicit On 

Imports WeltaRia


Imports System.Math

Partial Public Class SharedLibrary
    Inherits VSAPKLibrary
    Partial Public Class CalcComLengthHelpers
        Inherits VSACommon

        ''' <summary>
        ''' Treats the pieces as a closed loop: the piece before index 0 is the last one, and the
        ''' piece after the last is index 0. CompSegment is a value type, since its array elements
        ''' are written without New. Edits go to copies, and CompSegs(RowCt) = CurSeg writes them
        ''' back.
        ''' </summary>
        Public Shared Function CalcCompLengths(ByVal oCompSegs() As CompSegment, ByVal CS As CompSettings) As CompSegment()
            Dim AdjSide, OppSide, HypLen, Dist, Angle, Angle1 As Double
            Dim RowCt, i4 As Integer
            Dim StartX, StartY, EndX, EndY As Single
            Dim LineSegs(1) As LineSegment
            Dim LineSeg As LineSegment
            Dim Pt As Point
            Dim RadSegs(1) As RadiusSegment
            Dim RadSeg As RadiusSegment
            Dim CS12(1) As Single
            Dim CurSeg As CompSegment
            Dim CompSeg As CompSegment
            Dim CompSegs(UBound(oCompSegs)) As CompSegment
            Dim RowIndex As Integer = 0
            Dim MinX, MinY, MaxX, MaxY As Single
            Dim ValidComps As Boolean
            Dim AngleBetween As Double

            'we're going to need a new array (CompSegs) meant to hold the broken out compsegs
            For RowCt = RowIndex To UBound(oCompSegs)
                'transfer the data in the next comseg to the next cell in the new array
                CompSegs(RowCt).Orientation = oCompSegs(RowCt).Orientation

                ' Seg takes precedence over LineSeg and RadSeg. Each element needs at least one of
                ' the three, because the next loop reads Seg on every element.
                If Not oCompSegs(RowCt).Seg Is Nothing Then
                    If oCompSegs(RowCt).Seg.SegmentType = SegmentTypes.Line Then
                        LineSeg = CType(oCompSegs(RowCt).Seg, LineSegment)
                        CompSegs(RowCt).LineSeg = New LineSegment(LineSeg.StartX, LineSeg.StartY, LineSeg.EndX, LineSeg.EndY)
                        CompSegs(RowCt).Seg = CompSegs(RowCt).LineSeg
                        ' The input element's typed field is pointed at its own Seg, so in the
                        ' caller's array Seg and LineSeg agree.
                        oCompSegs(RowCt).LineSeg = CType(oCompSegs(RowCt).Seg, LineSegment)
                    Else
                        RadSeg = CType(oCompSegs(RowCt).Seg, RadiusSegment)
                        CompSegs(RowCt).RadSeg = New RadiusSegment(RadSeg.Radius, RadSeg.CenterX, RadSeg.CenterY, RadSeg.StartAngle, RadSeg.EndAngle)
                        CompSegs(RowCt).Seg = CompSegs(RowCt).RadSeg
                        oCompSegs(RowCt).RadSeg = CType(oCompSegs(RowCt).Seg, RadiusSegment)
                    End If
                ElseIf Not oCompSegs(RowCt).LineSeg Is Nothing Then
                    CompSegs(RowCt).LineSeg = New LineSegment(oCompSegs(RowCt).LineSeg.StartX, oCompSegs(RowCt).LineSeg.StartY,
                                                                  oCompSegs(RowCt).LineSeg.EndX, oCompSegs(RowCt).LineSeg.EndY)
                    CompSegs(RowCt).Seg = CompSegs(RowCt).LineSeg
                    oCompSegs(RowCt).Seg = oCompSegs(RowCt).LineSeg
                ElseIf Not oCompSegs(RowCt).RadSeg Is Nothing Then
                    CompSegs(RowCt).RadSeg = New RadiusSegment(oCompSegs(RowCt).RadSeg.Radius, oCompSegs(RowCt).RadSeg.CenterX,
                                                                   oCompSegs(RowCt).RadSeg.CenterY, oCompSegs(RowCt).RadSeg.StartAngle,
                                                                   oCompSegs(RowCt).RadSeg.EndAngle)
                    CompSegs(RowCt).Seg = CompSegs(RowCt).RadSeg
                    oCompSegs(RowCt).Seg = oCompSegs(RowCt).RadSeg
                End If
            Next

            For RowCt = 0 To UBound(CompSegs)
                ' Both cut angles are set to -1 here, and nothing below assigns them again.
                CompSegs(RowCt).StartCutAngle = -1
                CompSegs(RowCt).EndCutAngle = -1

                If CompSegs(RowCt).Seg.SegmentType = SegmentTypes.Line Then
                    CompSegs(RowCt).LineSeg = CType(CompSegs(RowCt).Seg, LineSegment)
                Else
                    CompSegs(RowCt).RadSeg = CType(CompSegs(RowCt).Seg, RadiusSegment)
                    ' The sign of EndAngle picks which side of the centreline the offsets go. With
                    ' Radius 10, HeadO 1 and HeadT 0.5, a positive EndAngle gives OSRadius 11.5
                    ' and ISRadius 11. A negative one gives 8.5 and 9.
                    If CompSegs(RowCt).RadSeg.EndAngle > 0 Then
                        CompSegs(RowCt).OSRadius = CompSegs(RowCt).RadSeg.Radius + CS.HeadO + CS.HeadT
                        CompSegs(RowCt).ISRadius = CompSegs(RowCt).RadSeg.Radius + CS.HeadO
                    Else
                        CompSegs(RowCt).OSRadius = CompSegs(RowCt).RadSeg.Radius - CS.HeadO - CS.HeadT
                        CompSegs(RowCt).ISRadius = CompSegs(RowCt).RadSeg.Radius - CS.HeadO
                    End If
                End If

                ' Wraps round, so with a single piece it is its own neighbour.
                If RowCt = 0 Then
                    RowIndex = UBound(CompSegs)
                Else
                    RowIndex = RowCt - 1
                End If

                CompSeg = CompSegs(RowIndex)

                If CompSegs(RowCt).Seg.SegmentType = SegmentTypes.Line And CompSeg.Seg.SegmentType = SegmentTypes.Line Then
                    LineSegs(0) = CType(CompSeg.Seg, LineSegment)
                    LineSegs(1) = CompSegs(RowCt).LineSeg

                    ' Law of cosines on the previous line, the current line and the span from the
                    ' previous start to the current end. For (0,0)-(10,0) followed by
                    ' (10,0)-(10,10): Hyp 10, Opp 10, Adj 14.142, so Acos(0) = PI/2. A zero-length
                    ' line makes the divisor zero, and Acos then returns NaN.
                    HypLen = Math.Sqrt((LineSegs(0).StartX - LineSegs(0).EndX) ^ 2 + (LineSegs(0).StartY - LineSegs(0).EndY) ^ 2)
                    OppSide = Math.Sqrt((LineSegs(1).StartX - LineSegs(1).EndX) ^ 2 + (LineSegs(1).StartY - LineSegs(1).EndY) ^ 2)
                    AdjSide = Math.Sqrt((LineSegs(0).StartX - LineSegs(1).EndX) ^ 2 + (LineSegs(0).StartY - LineSegs(1).EndY) ^ 2)

                    'Algo: Angle = the inverse cosine of ([the hypothenous squared + the opposite side squared - the adjacent side squared] / [2 * hypothenous * opposite side]) (thank you pemdas)
                    Angle = Acos((HypLen ^ 2 + OppSide ^ 2 - AdjSide ^ 2) / (2 * HypLen * OppSide))

                    ' One angle is shared by both sides of the joint: the current piece's start
                    ' and the previous piece's end.
                    CompSegs(RowCt).JoineryStartAngle = Angle
                    CompSegs(RowIndex).JoineryEndAngle = Angle

                ElseIf CompSegs(RowCt).Seg.SegmentType = SegmentTypes.Line Or CompSeg.Seg.SegmentType = SegmentTypes.Line Then
                    If CompSegs(RowCt).Seg.SegmentType = SegmentTypes.Radius Then
                        RadSegs(0) = CType(CompSegs(RowCt).Seg, RadiusSegment)
                        LineSegs(0) = CType(CompSeg.Seg, LineSegment)
                    Else
                        RadSegs(0) = CType(CompSeg.Seg, RadiusSegment)
                        LineSegs(0) = CType(CompSegs(RowCt).Seg, LineSegment)
                    End If

                    ' The triangle is the line's two ends plus the arc centre. The angle at the
                    ' joint end is turned by PI/2 to measure against the arc's tangent, which is
                    ' square to the radius. Whether it is added or subtracted depends on which
                    ' side of PI/2 the centre-to-joint direction lies.
                    HypLen = Math.Sqrt((LineSegs(0).StartX - LineSegs(0).EndX) ^ 2 + (LineSegs(0).StartY - LineSegs(0).EndY) ^ 2)
                    If CompSegs(RowCt).Seg.SegmentType = SegmentTypes.Radius Then
                        AdjSide = Math.Sqrt((RadSegs(0).CenterX - LineSegs(0).EndX) ^ 2 + (RadSegs(0).CenterY - LineSegs(0).EndY) ^ 2)
                        OppSide = Math.Sqrt((RadSegs(0).CenterX - LineSegs(0).StartX) ^ 2 + (RadSegs(0).CenterY - LineSegs(0).StartY) ^ 2)

                        'Algo: Angle = the inverse cosine of ([the hypothenous squared + the opposite side squared - the adjacent side squared] / [2 * hypothenous * opposite side]) (thank you pemdas)
                        Angle = Acos((HypLen ^ 2 + OppSide ^ 2 - AdjSide ^ 2) / (2 * HypLen * OppSide))
                        AngleBetween = DrawingHelpers.GetAngle(RadSegs(0).CenterX, RadSegs(0).CenterY, LineSegs(0).EndX, LineSegs(0).EndY)
                        If AngleBetween > PI / 2 Then Angle = PI / 2 + Angle Else Angle = PI / 2 - Angle
                    Else
                        AdjSide = Math.Sqrt((RadSegs(0).CenterX - LineSegs(0).StartX) ^ 2 + (RadSegs(0).CenterY - LineSegs(0).StartY) ^ 2)
                        OppSide = Math.Sqrt((RadSegs(0).CenterX - LineSegs(0).EndX) ^ 2 + (RadSegs(0).CenterY - LineSegs(0).EndY) ^ 2)

                        'Algo: Angle = the inverse cosine of ([the hypothenous squared + the opposite side squared - the adjacent side squared] / [2 * hypothenous * opposite side]) (thank you pemdas)
                        Angle = Acos((HypLen ^ 2 + OppSide ^ 2 - AdjSide ^ 2) / (2 * HypLen * OppSide))

                        AngleBetween = DrawingHelpers.GetAngle(RadSegs(0).CenterX, RadSegs(0).CenterY, LineSegs(0).StartX, LineSegs(0).StartY)
                        If AngleBetween > PI / 2 Then Angle = PI / 2 - Angle Else Angle = PI / 2 + Angle
                    End If

                    CompSegs(RowCt).JoineryStartAngle = Angle
                    CompSegs(RowIndex).JoineryEndAngle = Angle
                End If
            Next

            'for any comps that have a base material thickness reported for the both sides but no base material
            'thickness reported for the left side and the right side, transfer the base material thickness 
            'reported by both side to the left side and right side base material thickness settings
            If CS.SideO <> 0 And CS.LeftSideO = 0 And CS.RightSideO = 0 Then
                CS.LeftSideO = CS.SideO
                CS.RightSideO = CS.SideO
                CS.LeftSideT = CS.SideT
                CS.RightSideT = CS.SideT
            End If

            For RowCt = 0 To UBound(CompSegs)
                CurSeg = CompSegs(RowCt)

                If RowCt = 0 Then
                    RowIndex = UBound(CompSegs)
                Else
                    RowIndex = RowCt - 1
                End If

                CompSeg = CompSegs(RowIndex)

                ' At the start joint the previous piece is the first argument to GetConnectionLoc,
                ' so the two settings are passed in swapped order.
                CS12 = GetSettings(CurSeg, CompSeg, CS, False)
                Pt = GetConnectionLoc(CompSeg, CurSeg, CS12(1), CS12(0))
                CurSeg.StartPoint = Pt

                If CurSeg.Seg.SegmentType = SegmentTypes.Radius Then
                    ' The start point's angle goes into RadiusEndAngle and the end point's into
                    ' RadiusStartAngle. GetSweepAngle and GetArcWidthHeight receive them in that
                    ' arrangement.
                    Angle = DrawingHelpers.GetAngle(CurSeg.RadSeg.CenterX, CurSeg.RadSeg.CenterY, Pt.X, Pt.Y)
                    CurSeg.RadiusEndAngle = Angle
                End If

                If RowCt = UBound(CompSegs) Then
                    RowIndex = 0
                Else
                    RowIndex = RowCt + 1
                End If
                CompSeg = CompSegs(RowIndex)

                CS12 = GetSettings(CurSeg, CompSeg, CS, True)
                Pt = GetConnectionLoc(CurSeg, CompSeg, CS12(0), CS12(1))
                CurSeg.EndPoint = Pt

                If CurSeg.Seg.SegmentType = SegmentTypes.Radius Then
                    Angle = DrawingHelpers.GetAngle(CurSeg.RadSeg.CenterX, CurSeg.RadSeg.CenterY, Pt.X, Pt.Y)
                    CurSeg.RadiusStartAngle = Angle

                    'calculate the radius' analog of the line's sweep angle
                    CurSeg.RadiusSweepAngle = GetSweepAngle(CurSeg.RadSeg.EndAngle, CurSeg.RadiusStartAngle, CurSeg.RadiusEndAngle)
                End If

                ' Projects the start-to-end distance onto the line's own direction. Example: Dist
                ' 10.198 at 0.197 rad off the line gives a length of 10.
                If CurSeg.Seg.SegmentType = SegmentTypes.Line Then
                    'get the angle for the skewed line (THETA)

                    Angle = DrawingHelpers.GetAngle(CurSeg.LineSeg)

                    'get the length of the angle that is HYPOTENOUS to the PERPENDICULAR LINE to the base of the skew
                    Dist = Math.Sqrt((CurSeg.EndPoint.X - CurSeg.StartPoint.X) ^ 2 + (CurSeg.EndPoint.Y - CurSeg.StartPoint.Y) ^ 2)

                    'subtract the angle of the skew from the angle of the HYPOTENOUS includes that of the adjacent side (THETA - PHI)
                    Angle1 = Abs(DrawingHelpers.GetAngle(CurSeg.StartPoint.X, CurSeg.StartPoint.Y, CurSeg.EndPoint.X, CurSeg.EndPoint.Y) - Angle)

                    'multiply the HYPOTENGOUS by the result of the difference between the two angles ([THETA - PHI] * Cos(Hypoteneous))
                    CurSeg.CompLength = Dist * Cos(Angle1)
                Else
                    AngleBetween = CurSeg.RadiusSweepAngle

                    ' Length is the outside radius times the sweep. With OSRadius 11.5 and a sweep
                    ' of PI/2 it is 18.06. It is made negative when the sweep's sign differs from
                    ' EndAngle's, so the piece is dropped below.
                    If (CurSeg.RadSeg.EndAngle < 0 And AngleBetween < 0) Or (CurSeg.RadSeg.EndAngle >= 0 And AngleBetween >= 0) Then
                        CurSeg.CompLength = Abs(CurSeg.OSRadius * AngleBetween)
                    Else
                        CurSeg.CompLength = -Abs(CurSeg.OSRadius * AngleBetween)
                    End If

                    ' The box uses the outside radius, the same one used for the length.
                    CurSeg.RadiusBox = GetArcWidthHeight(CurSeg.RadSeg.CenterX, CurSeg.RadSeg.CenterY, CurSeg.OSRadius,
                                                      CurSeg.RadiusStartAngle, CurSeg.RadiusSweepAngle)


                End If

                'assign the comp back to its holder after manipulations
                CompSegs(RowCt) = CurSeg
            Next

            For i4 = 0 To UBound(CompSegs)
                If CompSegs(i4).Seg.SegmentType = SegmentTypes.Line Then
                    If CompSegs(i4).Orientation = Orientation.Vertical Then
                        ' Only pieces already marked Vertical are reclassified, and only when both
                        ' ends lie within 1/32 of each other in X. Rising Y gives SkewUp.
                        If CompSegs(i4).LineSeg.StartX + 0.03125F > CompSegs(i4).LineSeg.EndX And _
                        CompSegs(i4).LineSeg.StartX - 0.03125F < CompSegs(i4).LineSeg.EndX Then
                            If CompSegs(i4).LineSeg.StartY < CompSegs(i4).LineSeg.EndY Then
                                CompSegs(i4).Orientation = Orientation.SkewUp
                            Else
                                CompSegs(i4).Orientation = Orientation.SkewDown
                            End If
                        End If
                    End If
                End If
            Next

            'reload the temp box coords with the radius box or
            'line box coords depending on the shape of the 
            'segment in the component
            For i4 = 0 To UBound(CompSegs)
                ' Lines keep OSRadius at 0, so this tells arcs from lines. An arc whose offsets
                ' take OSRadius to zero or below is measured by its end points instead.
                If CompSegs(i4).OSRadius > 0 Then
                    'get the X and Y coords of the arc radius box
                    StartX = CompSegs(i4).RadiusBox.StartPoint.X
                    StartY = CompSegs(i4).RadiusBox.StartPoint.Y
                    EndX = CompSegs(i4).RadiusBox.EndPoint.X
                    EndY = CompSegs(i4).RadiusBox.EndPoint.Y
                Else
                    'get the X and Y coords of the line
                    StartX = CompSegs(i4).StartPoint.X
                    StartY = CompSegs(i4).StartPoint.Y
                    EndX = CompSegs(i4).EndPoint.X
                    EndY = CompSegs(i4).EndPoint.Y
                End If

                ' The first piece seeds the extremes. Y grows downward, so MinY is the top.
                If i4 = 0 Then
                    'set the reference numbers to be compared to the others 
                    MinX = StartX
                    MinY = StartY
                    MaxX = EndX
                    MaxY = EndY
                End If

                'get the minimum x value which from left to right is the smallest
                If MinX > StartX Then MinX = StartX
                If MinX > EndX Then MinX = EndX

                'get the maximum y value which from top to bottom is the lowest --graphics coordinate system
                If MaxY < StartY Then MaxY = StartY
                If MaxY < EndY Then MaxY = EndY

                'get the maximum x value which from left to right is the largest
                If MaxX < StartX Then MaxX = StartX
                If MaxX < EndX Then MaxX = EndX

                'get the minimum y value which from top to bottom is the highest --graphics coordinate system
                If MinY > StartY Then MinY = StartY
                If MinY > EndY Then MinY = EndY
            Next

            'set this flag if there is any comp
            ValidComps = False

            For i4 = 0 To UBound(CompSegs)
                ValidComps = True
            Next

            'set the oa width and oa height
            If ValidComps Then
                ' The overall size is stored on the first piece only.
                CompSegs(0).OAWidth = MaxX - MinX
                CompSegs(0).OAHeight = MaxY - MinY
            End If

            ' Starts with one default element. If no piece has a positive length, it keeps just
            ' that one.
            Dim CompSegsa(0) As CompSegment
            RowIndex = 0

            For RowCt = 0 To UBound(CompSegs)
                ' Pieces of zero or negative length are dropped.
                If CompSegs(RowCt).CompLength > 0 Then
                    ReDim Preserve CompSegsa(RowIndex)
                    CompSegsa(RowIndex) = CompSegs(RowCt)
                    RowIndex = RowIndex + 1
                End If
            Next

            ' When pieces were dropped and at least two remain, the whole calculation reruns on
            ' the survivors, so joint angles and connection points are found against their new
            ' neighbours. Each rerun has fewer pieces, so the recursion ends. When one or no piece
            ' is left, the unfiltered array is returned.
            If UBound(CompSegs) <> UBound(CompSegsa) AndAlso UBound(CompSegsa) > 0 Then CompSegs = CalcCompLengths(CompSegsa, CS)

            Return CompSegs
        End Function

        ''' <summary>
        ''' Returns the outer box of an arc: StartPoint holds (MinX, MinY) and EndPoint holds (MaxX,
        ''' MaxY). Angles are in radians, and ArcAngle may be negative.
        ''' </summary>
        Public Shared Function GetArcWidthHeight(ByVal CenterX As Single, ByVal CenterY As Single, ByVal Radius As Single, ByVal StartAngle As Double, ByVal ArcAngle As Double) As RadiusBox

            Dim EndAngle, MinX, MinY, MaxX, MaxY, iAngle, iAngleLs, iAngleL, iAngleU, iAngleUs As Double
            Dim RB As RadiusBox
            Dim P As Point

            ' A negative sweep is turned into the same arc swept forward from its other end. For
            ' example, start 1.0 with sweep -0.5 becomes start 0.5 with sweep 0.5, ending at 1.0.
            If ArcAngle < 0 Then
                'swap the start and end angles before we can proceed
                Dim Temp As Double = StartAngle
                StartAngle += ArcAngle
                'make sure that the arc angle is positive
                ArcAngle = Abs(ArcAngle)
            End If

            EndAngle = StartAngle + ArcAngle

            ' A negative start is shifted up by 2*PI so both ends are non-negative. This is why
            ' the axis checks below also test the angles past 2*PI (5*PI/2, 3*PI and 7*PI/2).
            If StartAngle < 0 Then
                StartAngle += PI * 2
                EndAngle += PI * 2
            End If

            'check for min x value -- left to right -- smallest
            If (StartAngle <= PI And EndAngle >= PI) Or (StartAngle <= PI * 3 And EndAngle >= PI * 3) Then
                MinX = CenterX - Radius
            Else
                iAngleLs = Abs(PI - StartAngle)
                iAngleL = Abs(PI - EndAngle)
                If iAngleLs < iAngleL Then iAngle = iAngleLs Else iAngle = iAngleL
                MinX = CenterX - (Radius * Cos(iAngle))
            End If

            'check for max x value -- left to right -- largest
            If (StartAngle <= PI * 2 And EndAngle >= PI * 2) Then
                MaxX = CenterX + Radius
            Else
                If StartAngle > PI Then iAngleUs = (PI * 2) - StartAngle Else iAngleUs = StartAngle
                If EndAngle > PI Then iAngleU = (PI * 2) - EndAngle Else iAngleU = EndAngle
                If iAngleUs < iAngleU Then iAngle = iAngleUs Else iAngle = iAngleU
                MaxX = CenterX + (Radius * Cos(iAngle))
            End If

            'check for min y value -- top to bottom -- highest
            If (StartAngle < (PI / 2) * 3 And EndAngle > (PI / 2) * 3) Or (StartAngle < (PI / 2) * 7 And EndAngle > (PI / 2) * 7) Then
                MinY = CenterY - Radius
            Else
                If StartAngle < PI / 2 Then iAngleUs = (PI / 2) + StartAngle Else If StartAngle > (PI / 2) * 3 Then iAngleUs = StartAngle - (PI / 2) * 3 Else iAngleUs = (PI * 2) - (StartAngle - PI / 2)
                If EndAngle < PI / 2 Then iAngleU = (PI / 2) + EndAngle Else If EndAngle > (PI / 2) * 3 Then iAngleU = EndAngle - (PI / 2) * 3 Else iAngleU = (PI / 2) * 3 - EndAngle
                If iAngleUs < iAngleU Then iAngle = iAngleUs Else iAngle = iAngleU
                MinY = CenterY - (Radius * Cos(iAngle))
            End If

            'check for max y value -- top to bottom -- lowest
            If (StartAngle <= PI / 2 And EndAngle >= PI / 2) Or (StartAngle <= (PI / 2) * 5 And EndAngle >= (PI / 2) * 5) Then
                MaxY = CenterY + Radius
            Else
                If StartAngle <= PI / 2 Then iAngleL = PI / 2 - StartAngle Else If StartAngle >= (PI / 2) * 3 Then iAngleL = (PI / 2) * 5 - StartAngle Else iAngleL = StartAngle - PI / 2
                If EndAngle <= PI / 2 Then iAngleLs = PI / 2 - EndAngle Else If EndAngle >= (PI / 2) * 3 Then iAngleLs = (PI / 2) * 5 - EndAngle Else iAngleLs = EndAngle - PI / 2
                If iAngleLs < iAngleL Then iAngle = iAngleLs Else iAngle = iAngleL
                MaxY = CenterY + (Radius * Cos(iAngle))
            End If

            P = New Point
            P.X = MinX
            P.Y = MinY
            RB.StartPoint = P

            P = New Point
            P.X = MaxX
            P.Y = MaxY
            RB.EndPoint = P

            Return RB

        End Function

    End Class

End Class
