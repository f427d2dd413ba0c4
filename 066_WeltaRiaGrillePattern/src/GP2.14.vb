' Computes cut lengths, joint angles, offset end points and an overall bounding box for a closed
' loop of line and arc segments, where each segment's neighbours wrap around the ends of the
' array. CalcCompLengths works on fresh copies of the input segments. It trims them and drops side
' segments that do not meet a neighbour. It then derives offset radii and joinery angles for each
' neighbouring pair, gets offset start and end points from GetSettings and GetConnectionLoc, and
' turns them into signed lengths. GetArcWidthHeight supplies each arc's extent box, which feeds
' the overall box stored on the first segment. Segments with non-positive length are removed and
' the rest recalculated, because every neighbour-based value changes when the loop changes.
Imports System.Math
Imports System.Drawing.Drawing2D
Imports Microsoft.VisualBasic
Imports ZALDETIA.Foundation.Logging
Imports ZALDETIA.Foundation.CloudServicesBridge
Imports ZALDETIA.TimeTrak.Common.Utilities
Imports ZALDETIA.ProcLogic2.Common.Script


Partial Public Class GP2
    Inherits clsGrillePattern


#Region "Component Methods"
    ''' <summary>
    ''' Returns a new array of segments with lengths, points and angles filled in. The caller's
    ''' array only gets its Seg/LineSeg/RadSeg fields synchronised. CS is ByRef, so the side-offset
    ''' defaulting below is visible to the caller. The method calls itself with the surviving
    ''' segments whenever some come out with zero or negative length.
    ''' </summary>
    Private Function CalcCompLengths(ByRef oCompSegs As CompSegment(), _
                                                    ByRef CS As CompSettings) As CompSegment()
        Dim SideA, SideB, SideC As Double
        Dim SegUBnd As Integer
        Dim i, x, U As Integer
        Dim MiddlePoint As Point
        Dim TopLeft As System.Drawing.PointF
        Dim BottomRight As System.Drawing.PointF
        ' Same size as the input, so index i in both arrays refers to the same segment until
        ' segments are removed.
        Dim CompSegs(UBound(oCompSegs)) As CompSegment
        Dim CompSeg As CompSegment
        Dim NewCompSegs() As CompSegment
        Dim NewCompSeg As CompSegment
        Dim TempCompSeg As CompSegment
        Dim TempCompSegs() As CompSegment

        Dim RDAngle As Double
        Dim NC As Boolean
        Dim NCBnds() As Integer

        Dim LineSegs(1) As LineSegment
        Dim TempLineSeg As LineSegment
        Dim RadiusSegs(1) As RadiusSegment
        Dim TempRadiusSeg As RadiusSegment
        Dim tempLineLength, tempRadLength, tempTotalDist As Double
        Dim tempStartAngle, tempLineAngle, tempSweepAngle As Double

        Dim sAngle, eAngle As Double
        Dim PtrnCA() As Single

        ' GetSettings results are read as two values: index 0 and index 1 are passed to
        ' GetConnectionLoc in an order that depends on which end is being joined.
        ReDim PtrnCA(1)

        ' Seg takes priority over the typed fields, and each copy gets newly constructed segment
        ' objects, so trimming and later edits work on the copies and not on the caller's
        ' geometry.
        For i = 0 To UBound(oCompSegs)
            CompSegs(i).Orientation = oCompSegs(i).Orientation
            If oCompSegs(i).Seg IsNot Nothing Then
                If oCompSegs(i).Seg.SegmentType = SegmentTypes.Line Then
                    TempLineSeg = oCompSegs(i).Seg
                    CompSegs(i).LineSeg = New LineSegment(TempLineSeg.StartX, TempLineSeg.StartY, TempLineSeg.EndX, TempLineSeg.EndY)
                    CompSegs(i).Seg = CompSegs(i).LineSeg
                    ' Writes back into the caller's element so its typed field and Seg point at
                    ' the same object.
                    oCompSegs(i).LineSeg = oCompSegs(i).Seg
                Else
                    TempRadiusSeg = oCompSegs(i).Seg
                    CompSegs(i).RadSeg = New RadiusSegment(TempRadiusSeg.Radius, TempRadiusSeg.CenterX, TempRadiusSeg.CenterY, _
                                                                    TempRadiusSeg.StartAngle, TempRadiusSeg.EndAngle)
                    CompSegs(i).Seg = CompSegs(i).RadSeg
                    oCompSegs(i).RadSeg = oCompSegs(i).Seg
                End If
            ElseIf oCompSegs(i).LineSeg IsNot Nothing Then
                TempLineSeg = oCompSegs(i).LineSeg
                CompSegs(i).LineSeg = New LineSegment(TempLineSeg.StartX, TempLineSeg.StartY, TempLineSeg.EndX, TempLineSeg.EndY)
                CompSegs(i).Seg = CompSegs(i).LineSeg
                oCompSegs(i).Seg = oCompSegs(i).LineSeg
            ElseIf oCompSegs(i).RadSeg IsNot Nothing Then
                TempRadiusSeg = oCompSegs(i).RadSeg
                CompSegs(i).RadSeg = New RadiusSegment(TempRadiusSeg.Radius, TempRadiusSeg.CenterX, TempRadiusSeg.CenterY, _
                                                                TempRadiusSeg.StartAngle, TempRadiusSeg.EndAngle)
                CompSegs(i).Seg = CompSegs(i).RadSeg
                oCompSegs(i).Seg = oCompSegs(i).RadSeg
            End If
        Next

        ' Trimming runs on the copies before any connection test, so the tests below see trimmed
        ' geometry.
        TrimSegments(CompSegs)

        ' SegUBnd counts entries in NCBnds, the indices of side segments whose join with a
        ' neighbour could not be located.
        SegUBnd = 0
        For i = 0 To UBound(CompSegs)
            ' Only left and right side segments are tested; head and unoriented segments are never
            ' removed here.
            If (CompSegs(i).Orientation = CSOrientation.LeftSide) Or _
               (CompSegs(i).Orientation = CSOrientation.RightSide) Then
                If i > 0 Then
                    ' Element 0 is paired with the last element, so the segments are treated as a
                    ' closed loop.
                    MiddlePoint = GetConnectionLoc(CompSegs(i - 1), CompSegs(i), 0, 0)
                Else
                    MiddlePoint = GetConnectionLoc(CompSegs(UBound(CompSegs)), CompSegs(i), 0, 0)
                End If
                ' A NaN coordinate from GetConnectionLoc marks a failed join. An index can be
                ' recorded twice (once per neighbour), which is harmless because NCBnds is only
                ' used for membership tests.
                If MiddlePoint IsNot Nothing Then
                    If (Single.IsNaN(MiddlePoint.X)) Or _
                       (Single.IsNaN(MiddlePoint.Y)) Then
                        ReDim Preserve NCBnds(SegUBnd)
                        NCBnds(SegUBnd) = i
                        SegUBnd = SegUBnd + 1
                    End If
                End If

                If i < UBound(CompSegs) Then
                    MiddlePoint = GetConnectionLoc(CompSegs(i), CompSegs(i + 1), 0, 0)
                Else
                    MiddlePoint = GetConnectionLoc(CompSegs(i), CompSegs(0), 0, 0)
                End If
                If MiddlePoint IsNot Nothing Then
                    If (Single.IsNaN(MiddlePoint.X)) Or _
                       (Single.IsNaN(MiddlePoint.Y)) Then
                        ReDim Preserve NCBnds(SegUBnd)
                        NCBnds(SegUBnd) = i
                        SegUBnd = SegUBnd + 1
                    End If
                End If
            End If
        Next

        ' Rebuilds the array without the indices listed in NCBnds; when none were found the array
        ' is left as it is.
        ReDim TempCompSegs(0)
        x = 0
        If SegUBnd > 0 Then
            For i = 0 To UBound(CompSegs)
                NC = True
                For U = 0 To UBound(NCBnds)
                    If NCBnds(U) = i Then NC = False
                Next
                If NC Then
                    ReDim Preserve TempCompSegs(x)
                    TempCompSegs(x) = CompSegs(i)
                    x = x + 1
                End If
            Next

            CompSegs = TempCompSegs
        End If

        For i = 0 To UBound(CompSegs)
            ' -1 leaves the cut angles marked as not yet set.
            CompSegs(i).StartCutAngle = -1
            CompSegs(i).EndCutAngle = -1
            If CompSegs(i).Seg.SegmentType = SegmentTypes.Line Then
                CompSegs(i).LineSeg = CompSegs(i).Seg
            Else
                CompSegs(i).RadSeg = CompSegs(i).Seg
                ' The sign of EndAngle picks the direction of the offset. Example: Radius 10,
                ' HeadO 1, HeadT 2 gives OSRadius 13 and ISRadius 11 when EndAngle > 0, otherwise
                ' 7 and 9.
                If CompSegs(i).RadSeg.EndAngle > 0 Then
                    CompSegs(i).OSRadius = CompSegs(i).RadSeg.Radius + CS.HeadO + CS.HeadT
                    CompSegs(i).ISRadius = CompSegs(i).RadSeg.Radius + CS.HeadO
                Else
                    CompSegs(i).OSRadius = CompSegs(i).RadSeg.Radius - CS.HeadO - CS.HeadT
                    CompSegs(i).ISRadius = CompSegs(i).RadSeg.Radius - CS.HeadO
                End If
            End If


            If i = 0 Then
                x = UBound(CompSegs)
            Else
                x = i - 1
            End If

            ' x is the previous segment, wrapping to the last one for i = 0.
            CompSeg = CompSegs(x)

            ' For two lines, the law of cosines uses the previous length (A), the current length
            ' (B) and the distance from the previous start to the current end (C). Example:
            ' (0,0)-(10,0) then (10,0)-(10,10) gives A=10, B=10, C=√200, so cos = 0 and the angle
            ' is PI/2.
            If (CompSegs(i).Seg.SegmentType = SegmentTypes.Line) And _
               (CompSeg.Seg.SegmentType = SegmentTypes.Line) Then
                LineSegs(0) = CompSeg.Seg    'Line Segment
                LineSegs(1) = CompSegs(i).LineSeg    'Line Segment
                SideA = Sqrt((LineSegs(0).StartX - LineSegs(0).EndX) ^ 2 + _
                                                (LineSegs(0).StartY - LineSegs(0).EndY) ^ 2)
                SideB = Sqrt((LineSegs(1).StartX - LineSegs(1).EndX) ^ 2 + _
                                                (LineSegs(1).StartY - LineSegs(1).EndY) ^ 2)
                SideC = Sqrt((LineSegs(0).StartX - LineSegs(1).EndX) ^ 2 + _
                                                (LineSegs(0).StartY - LineSegs(1).EndY) ^ 2)

                RDAngle = Acos(((SideA ^ 2) + (SideB ^ 2) - (SideC ^ 2)) / _
                                                (2 * SideA * SideB))
                ' The same angle is shared by both sides of the joint: the start of the current
                ' segment and the end of the previous one.
                CompSegs(i).JoineryStartAngle = RDAngle
                CompSegs(x).JoineryEndAngle = RDAngle
            ElseIf (CompSegs(i).Seg.SegmentType = SegmentTypes.Line) Or _
                (CompSeg.Seg.SegmentType = SegmentTypes.Line) Then
                ' For a line and an arc, the triangle is the line plus the arc's centre. The Acos
                ' result is then shifted by PI/2 according to the direction from the centre to the
                ' line end that touches the arc.
                If CompSegs(i).Seg.SegmentType = SegmentTypes.Radius Then
                    RadiusSegs(0) = CompSegs(i).Seg 'Radius Segment
                    LineSegs(0) = CompSeg.Seg    'Line Segment
                Else
                    RadiusSegs(0) = CompSeg.Seg 'Radius Segment
                    LineSegs(0) = CompSegs(i).Seg    'Line Segment
                End If

                SideA = Sqrt((LineSegs(0).StartX - LineSegs(0).EndX) ^ 2 + _
                                            (LineSegs(0).StartY - LineSegs(0).EndY) ^ 2)

                If CompSegs(i).Seg.SegmentType = SegmentTypes.Radius Then
                    SideB = Sqrt((RadiusSegs(0).CenterX - LineSegs(0).EndX) ^ 2 + _
                                                    (RadiusSegs(0).CenterY - LineSegs(0).EndY) ^ 2)
                    SideC = Sqrt((RadiusSegs(0).CenterX - LineSegs(0).StartX) ^ 2 + _
                                                    (RadiusSegs(0).CenterY - LineSegs(0).StartY) ^ 2)
                    RDAngle = Acos(((SideA ^ 2) + (SideB ^ 2) - (SideC ^ 2)) / _
                                    (2 * SideA * SideB))
                    tempLineAngle = GetAngle(RadiusSegs(0).CenterX, RadiusSegs(0).CenterY, LineSegs(0).EndX, LineSegs(0).EndY)

                    ' Which way the shift goes depends on whether the centre-to-endpoint angle is
                    ' past PI/2, and the two orders (arc after line, line after arc) use opposite
                    ' signs.
                    If tempLineAngle > PI / 2 Then
                        RDAngle = PI / 2 + RDAngle
                    Else
                        RDAngle = PI / 2 - RDAngle
                    End If
                Else
                    SideB = Sqrt((RadiusSegs(0).CenterX - LineSegs(0).StartX) ^ 2 + _
                                                    (RadiusSegs(0).CenterY - LineSegs(0).StartY) ^ 2)
                    SideC = Sqrt((RadiusSegs(0).CenterX - LineSegs(0).EndX) ^ 2 + _
                                                    (RadiusSegs(0).CenterY - LineSegs(0).EndY) ^ 2)
                    RDAngle = Acos(((SideA ^ 2) + (SideB ^ 2) - (SideC ^ 2)) / _
                                    (2 * SideA * SideB))
                    tempLineAngle = GetAngle(RadiusSegs(0).CenterX, RadiusSegs(0).CenterY, LineSegs(0).StartX, LineSegs(0).StartY)

                    If tempLineAngle > PI / 2 Then
                        RDAngle = PI / 2 - RDAngle
                    Else
                        RDAngle = PI / 2 + RDAngle
                    End If
                End If
                ' When both neighbours are arcs, neither branch runs and the joinery angles keep
                ' the defaults of the new copies.
                CompSegs(i).JoineryStartAngle = RDAngle
                CompSegs(x).JoineryEndAngle = RDAngle
            End If
        Next


        ' A single side offset and thickness are copied to both sides only when neither side has
        ' its own offset.
        If (CS.SideO) <> 0 And (CS.LeftSideO = 0) And _
           (CS.RightSideO = 0) Then
            CS.LeftSideO = CS.SideO
            CS.RightSideO = CS.SideO
            CS.LeftSideT = CS.SideT
            CS.RightSideT = CS.SideT
        End If

        For i = 0 To UBound(CompSegs)
            CompSeg = CompSegs(i)
            If i = 0 Then
                TempCompSeg = CompSegs(UBound(CompSegs))
            Else
                TempCompSeg = CompSegs(i - 1)
            End If
            ' The previous segment and the "start" flag (False) select the settings for this
            ' segment's start join. The two values are passed to GetConnectionLoc in swapped order
            ' compared with the end join below.
            PtrnCA = GetSettings(CompSeg, TempCompSeg, CS, False)
            MiddlePoint = GetConnectionLoc(TempCompSeg, CompSeg, PtrnCA(1), PtrnCA(0))

            CompSeg.StartPoint = MiddlePoint

            If CompSeg.Seg.SegmentType = SegmentTypes.Radius Then
                ' The centre angle at the start point is stored in RadiusEndAngle, and the angle
                ' at the end point in RadiusStartAngle; the sweep logic below depends on this
                ' pairing.
                eAngle = GetAngle(CompSeg.RadSeg.CenterX, CompSeg.RadSeg.CenterY, MiddlePoint.X, MiddlePoint.Y)
                CompSeg.RadiusEndAngle = eAngle
            End If
            If i = UBound(CompSegs) Then
                TempCompSeg = CompSegs(0)
            Else
                TempCompSeg = CompSegs(i + 1)
            End If
            ' The next segment, wrapping to element 0 after the last, gives the end join.
            PtrnCA = GetSettings(CompSeg, TempCompSeg, CS, True)
            MiddlePoint = GetConnectionLoc(CompSeg, TempCompSeg, PtrnCA(0), PtrnCA(1))
            CompSeg.EndPoint = MiddlePoint

            If CompSeg.Seg.SegmentType = SegmentTypes.Radius Then
                sAngle = GetAngle(CompSeg.RadSeg.CenterX, CompSeg.RadSeg.CenterY, MiddlePoint.X, MiddlePoint.Y)
                CompSeg.RadiusStartAngle = sAngle

                ' A tolerance of PI/18 (10 degrees) widens the quadrant tests below, which detect
                ' arcs crossing the zero angle.
                tempSweepAngle = 0.17453292519943295
                ' Case one: the angle order matches the arc's direction sign. A plain difference
                ' is used unless the end lies in (3PI/2, 2PI) and the start in (0, PI/2). Example:
                ' RadiusEndAngle 5.5 and RadiusStartAngle 0.5 give 2PI-5.5+0.5 ≈ 1.283.
                If ((CompSeg.RadiusEndAngle > CompSeg.RadiusStartAngle) And _
                    (CompSeg.RadSeg.EndAngle > 0)) Or _
                   ((CompSeg.RadiusEndAngle < CompSeg.RadiusStartAngle) And _
                    (CompSeg.RadSeg.EndAngle <= 0)) Then
                    If (CompSeg.RadiusEndAngle > 4.71238898038469) And _
                       (CompSeg.RadiusEndAngle < 2 * PI) And _
                       (CompSeg.RadiusStartAngle > 0) And _
                       (CompSeg.RadiusStartAngle < PI / 2) Then
                        CompSeg.RadiusSweepAngle = 2 * PI - CompSeg.RadiusEndAngle + CompSeg.RadiusStartAngle
                    Else
                        CompSeg.RadiusSweepAngle = CompSeg.RadiusEndAngle - CompSeg.RadiusStartAngle
                    End If
                ElseIf (CompSeg.RadiusStartAngle >= (4.71238898038469 - tempSweepAngle)) And _
                       (CompSeg.RadiusStartAngle <= (2 * PI + tempSweepAngle)) And _
                       (CompSeg.RadiusEndAngle >= (0 - tempSweepAngle)) And _
                       (CompSeg.RadiusEndAngle <= (PI / 2 + tempSweepAngle)) Then
                    ' Case two, start near the fourth quadrant and end near the first: wraps
                    ' forward. Example: start 5.0, end 0.5 gives 2PI-5.0+0.5 ≈ 1.783.
                    CompSeg.RadiusSweepAngle = 2 * PI - CompSeg.RadiusStartAngle + CompSeg.RadiusEndAngle
                ElseIf (CompSeg.RadiusEndAngle >= (4.71238898038469 - tempSweepAngle)) And _
                       (CompSeg.RadiusEndAngle <= (2 * PI + tempSweepAngle)) And _
                       (CompSeg.RadiusStartAngle >= (0 - tempSweepAngle)) And _
                       (CompSeg.RadiusStartAngle <= (PI / 2 + tempSweepAngle)) Then
                    ' Case three, the mirror of case two, gives a negative sweep. Example: end
                    ' 5.0, start 0.5 gives 5.0-2PI-0.5 ≈ -1.783.
                    CompSeg.RadiusSweepAngle = CompSeg.RadiusEndAngle - 2 * PI - CompSeg.RadiusStartAngle
                ElseIf (CompSeg.RadSeg.EndAngle < 0) And _
                       (CompSeg.RadiusStartAngle < CompSeg.RadiusEndAngle) Then
                    ' A negative-direction arc whose angles increase takes the long way round, as
                    ' a negative sweep.
                    CompSeg.RadiusSweepAngle = -(2 * PI - (CompSeg.RadiusEndAngle - CompSeg.RadiusStartAngle))
                Else
                    ' Any remaining combination takes the positive long-way sweep.
                    CompSeg.RadiusSweepAngle = 2 * PI - (CompSeg.RadiusStartAngle - CompSeg.RadiusEndAngle)
                End If

                ' A zero sweep means the two joins coincide, so it is treated as a near-full
                ' circle just below 2PI.
                If CompSeg.RadiusSweepAngle = 0 Then CompSeg.RadiusSweepAngle = 6.278821984049601
            End If

            If CompSeg.Seg.SegmentType = SegmentTypes.Line Then
                ' A line's length is the start-to-end distance projected onto the original line
                ' direction. Example: a distance of 10 at 0 radians off gives 10; if the points
                ' are reversed (PI off) it gives -10, which the later filter removes.
                tempStartAngle = GetAngle(CompSeg.LineSeg)
                tempTotalDist = Sqrt((CompSeg.EndPoint.X - CompSeg.StartPoint.X) ^ 2 + _
                                                (CompSeg.EndPoint.Y - CompSeg.StartPoint.Y) ^ 2)
                tempLineAngle = Abs(GetAngle(CompSeg.StartPoint.X, CompSeg.StartPoint.Y, _
                                                        CompSeg.EndPoint.X, CompSeg.EndPoint.Y) - tempStartAngle)
                CompSeg.CompLength = tempTotalDist * Cos(tempLineAngle)
            Else
                tempSweepAngle = CompSeg.RadiusSweepAngle
                ' An arc's length is measured on the outside radius. It is positive when the sweep
                ' sign agrees with the arc's EndAngle sign and negative otherwise. Example:
                ' OSRadius 13 and sweep 1.5 with EndAngle > 0 give 19.5.
                If (CompSeg.RadSeg.EndAngle < 0 And tempSweepAngle < 0) Or _
                    (CompSeg.RadSeg.EndAngle >= 0 And tempSweepAngle >= 0) Then
                    CompSeg.CompLength = Abs(CompSeg.OSRadius * tempSweepAngle)
                Else
                    CompSeg.CompLength = -Abs(CompSeg.OSRadius * tempSweepAngle)
                End If
                ' The arc's extent box uses the outside radius and the already-signed sweep;
                ' GetArcWidthHeight normalises a negative sweep itself.
                CompSeg.RadiusBox = GetArcWidthHeight(CompSeg.RadSeg.CenterX, CompSeg.RadSeg.CenterY, CompSeg.OSRadius, CompSeg.RadiusStartAngle, tempSweepAngle)
            End If

            ' The loop edits the local CompSeg, so it has to be stored back into the array.
            CompSegs(i) = CompSeg
        Next

        ' Reclassifies orientations: a head line that is nearly vertical becomes a side, chosen by
        ' the direction of Y, and an arc with no orientation becomes a head.
        For i = 0 To UBound(CompSegs)
            If (CompSegs(i).Seg.SegmentType = SegmentTypes.Line) Then
                If (CompSegs(i).Orientation = CSOrientation.Head) Then
                    ' Lines whose X ends differ by less than 1/32 count as vertical.
                    If (CompSegs(i).LineSeg.StartX + 0.03125F > CompSegs(i).LineSeg.EndX And _
                     CompSegs(i).LineSeg.StartX - 0.03125F < CompSegs(i).LineSeg.EndX) Then
                        If CompSegs(i).LineSeg.StartY < CompSegs(i).LineSeg.EndY Then
                            CompSegs(i).Orientation = CSOrientation.LeftSide
                        Else
                            CompSegs(i).Orientation = CSOrientation.RightSide
                        End If
                    End If
                End If
            ElseIf (CompSegs(i).Seg.SegmentType = SegmentTypes.Radius) Then
                If (CompSegs(i).Orientation = CSOrientation.None) Then CompSegs(i).Orientation = CSOrientation.Head
            End If
        Next

        Dim XAA, YAA As Single
        Dim XAB, YAB As Single

        ' Builds the overall box. Segments with a positive outside radius contribute their arc box
        ' corners; all others contribute their computed start and end points.
        For i = 0 To UBound(CompSegs)
            If CompSegs(i).OSRadius > 0 Then
                XAA = CompSegs(i).RadiusBox.StartPoint.X
                YAA = CompSegs(i).RadiusBox.StartPoint.Y
                XAB = CompSegs(i).RadiusBox.EndPoint.X
                YAB = CompSegs(i).RadiusBox.EndPoint.Y
            Else
                XAA = CompSegs(i).StartPoint.X
                YAA = CompSegs(i).StartPoint.Y
                XAB = CompSegs(i).EndPoint.X
                YAB = CompSegs(i).EndPoint.Y
            End If
            ' The first segment seeds both corners, so the comparisons below only ever widen the
            ' box.
            If i = 0 Then
                TopLeft.X = XAA
                TopLeft.Y = YAA
                BottomRight.X = XAB
                BottomRight.Y = YAB
            End If
            If TopLeft.X > XAA Then TopLeft.X = XAA
            If TopLeft.X > XAB Then TopLeft.X = XAB
            If BottomRight.Y < YAA Then BottomRight.Y = YAA
            If BottomRight.Y < YAB Then BottomRight.Y = YAB
            If BottomRight.X < XAA Then BottomRight.X = XAA
            If BottomRight.X < XAB Then BottomRight.X = XAB
            If TopLeft.Y > YAA Then TopLeft.Y = YAA
            If TopLeft.Y > YAB Then TopLeft.Y = YAB
        Next

        Dim tempFound As Boolean

        tempFound = False
        ' tempFound becomes True whenever the array has at least one element.
        For i = 0 To UBound(CompSegs)
            tempFound = True
        Next
        If tempFound Then
            ' The overall box is kept only on the first segment, as origin plus width and height.
            CompSegs(0).OAStartX = TopLeft.X
            CompSegs(0).OAStartY = TopLeft.Y
            CompSegs(0).OAWidth = BottomRight.X - TopLeft.X
            CompSegs(0).OAHeight = BottomRight.Y - TopLeft.Y
        End If

        ' Keeps only segments with a positive length. If none qualify, TempCompSegs still holds
        ' one default element.
        ReDim TempCompSegs(0)
        x = 0
        For i = 0 To UBound(CompSegs)
            If CompSegs(i).CompLength > 0 Then
                ReDim Preserve TempCompSegs(x)
                TempCompSegs(x) = CompSegs(i)
                x = x + 1
            End If
        Next

        ' A count change means at least one segment was dropped. Recursion needs at least two
        ' survivors, and each pass strictly shrinks the set, so it ends. Otherwise the current
        ' CompSegs is returned unchanged, including any non-positive segments.
        If UBound(CompSegs) <> UBound(TempCompSegs) Then
            If UBound(TempCompSegs) > 0 Then
                CompSegs = CalcCompLengths(TempCompSegs, CS)
            End If
        End If

        CalcCompLengths = CompSegs

    End Function

    ''' <summary>
    ''' Returns the axis-aligned box of an arc as the smallest X/Y (StartPoint) and largest X/Y
    ''' (EndPoint). Each extreme is either centre ± radius, when the arc crosses the matching axis
    ''' angle, or the nearer arc endpoint's coordinate, found through the cosine of its angular
    ''' distance.
    ''' </summary>
    Private Function GetArcWidthHeight(ByVal CenterX As Single, ByVal CenterY As Single, ByVal Radius As Single, _
                                                    ByVal StartAngle As Double, ByVal ArcAngle As Double) As RadiusBox
        Dim i As Integer
        Dim EndAngle As Double
        Dim StartPointX, StartPointY As Double
        Dim EndPointX, EndPointY As Double
        Dim OtherAngle, tempAngle, tempAngle2 As Double
        Dim tempSAngle, tempEAngle As Double
        Dim RadBox As RadiusBox
        Dim tempPoint As Point

        ' A negative sweep is turned into the same arc drawn forward. Example: start 1.0 and arc
        ' -0.5 become start 0.5 and arc 0.5, so the end is 1.0.
        If ArcAngle < 0 Then
            StartAngle = StartAngle + ArcAngle
            ArcAngle = Abs(ArcAngle)
        End If

        EndAngle = StartAngle + ArcAngle

        ' Angles are brought into the 0 to 2PI range.
        If StartAngle < 0 Then StartAngle = 2 * PI + StartAngle

        ' An end up to 1 degree past 2PI is clamped to 2PI. A larger one wraps, leaving EndAngle <
        ' StartAngle, which the tests below read as the arc crossing angle zero.
        If EndAngle > 2 * PI Then
            If EndAngle > 6.300638599699529 Then
                EndAngle = EndAngle - 2 * PI
            Else
                EndAngle = 2 * PI
            End If
        End If

        ' Smallest X: if the arc reaches angle PI (directly, or by wrapping past zero), it is
        ' CenterX - Radius.
        If ((StartAngle <= PI) And (EndAngle >= PI)) Or _
           ((EndAngle < StartAngle) And ((StartAngle <= PI) Or (EndAngle >= PI))) Then
            StartPointX = CenterX - Radius
        Else
            ' Otherwise the endpoint closest to PI decides. Example: start 0.5, end 1.0, radius 10
            ' give offsets 2.64 and 2.14, so X = CenterX - 10·cos(2.14) ≈ CenterX + 5.40.
            tempSAngle = Abs(PI - StartAngle)
            tempEAngle = Abs(PI - EndAngle)
            If tempSAngle < tempEAngle Then
                OtherAngle = tempSAngle
            Else
                OtherAngle = tempEAngle
            End If
            StartPointX = CenterX - Radius * Cos(OtherAngle)
        End If

        ' Largest X: a wrapping arc crosses angle zero, so it is CenterX + Radius.
        If (StartAngle >= EndAngle) Then
            EndPointX = CenterX + Radius
        Else
            ' Otherwise each endpoint's distance from angle zero, measured either way round, is
            ' used. Example: start 0.5, end 1.0 keep 0.5, giving CenterX + 10·cos(0.5) ≈ CenterX +
            ' 8.78.
            If StartAngle > PI Then
                tempSAngle = 2 * PI - StartAngle
            Else
                tempSAngle = StartAngle
            End If
            If EndAngle > PI Then
                tempEAngle = 2 * PI - EndAngle
            Else
                tempEAngle = EndAngle
            End If
            If tempSAngle < tempEAngle Then
                OtherAngle = tempSAngle
            Else
                OtherAngle = tempEAngle
            End If
            EndPointX = CenterX + Radius * Cos(OtherAngle)
        End If

        ' If the arc passes 3*PI/2, the minimum Y is centre minus radius.
        If ((StartAngle <= 4.71238898038469) And _
            ((EndAngle > 4.71238898038469) Or (EndAngle < StartAngle))) Or _
           ((EndAngle < StartAngle) And (EndAngle >= 4.71238898038469)) Then
            StartPointY = CenterY - Radius
        Else
            ' Each endpoint angle is mapped to an offset by the branch for its range, and the
            ' smaller offset is kept. Example: start 0.5, end 1.0 give offsets 2.07 and 2.57, so Y
            ' = CenterY - 10·cos(2.07) ≈ CenterY + 4.79.
            If StartAngle < PI / 2 Then
                tempSAngle = PI / 2 + StartAngle
            ElseIf StartAngle > 4.71238898038469 Then
                tempSAngle = StartAngle - 4.71238898038469
            Else
                tempSAngle = 2 * PI - (StartAngle - PI / 2)
            End If
            If EndAngle < PI / 2 Then
                tempEAngle = PI / 2 + EndAngle
            ElseIf EndAngle > 4.71238898038469 Then
                tempEAngle = EndAngle - 4.71238898038469
            Else
                tempEAngle = 4.71238898038469 - EndAngle
            End If
            If tempSAngle < tempEAngle Then
                OtherAngle = tempSAngle
            Else
                OtherAngle = tempEAngle
            End If
            StartPointY = CenterY - Radius * Cos(OtherAngle)
        End If

        ' Largest Y: an arc reaching PI/2, directly or by wrapping, gives CenterY + Radius.
        If ((StartAngle <= PI / 2) And (EndAngle >= PI / 2)) Or _
           ((StartAngle > EndAngle) And ((StartAngle <= PI / 2) Or (EndAngle >= PI / 2))) Then
            EndPointY = CenterY + Radius
        Else
            ' Otherwise the offsets from PI/2 are used, with 5PI/2 - angle for the last quadrant.
            ' Example: start 0.5, end 1.0 give 1.07 and 0.57, so Y = CenterY + 10·cos(0.57) ≈
            ' CenterY + 8.41.
            If StartAngle <= PI / 2 Then
                tempSAngle = PI / 2 - StartAngle
            ElseIf StartAngle >= 4.71238898038469 Then
                tempSAngle = 7.853981633974483 - StartAngle
            Else
                tempSAngle = StartAngle - PI / 2
            End If
            If EndAngle <= PI / 2 Then
                tempEAngle = PI / 2 - EndAngle
            ElseIf EndAngle >= 4.71238898038469 Then
                tempEAngle = 7.853981633974483 - EndAngle
            Else
                tempEAngle = EndAngle - PI / 2
            End If
            If tempSAngle < tempEAngle Then
                OtherAngle = tempSAngle
            Else
                OtherAngle = tempEAngle
            End If
            EndPointY = CenterY + Radius * Cos(OtherAngle)
        End If

        ' StartPoint holds the minimum corner and EndPoint the maximum corner, matching how
        ' CalcCompLengths reads the box.
        tempPoint = New Point
        tempPoint.X = StartPointX
        tempPoint.Y = StartPointY
        RadBox.StartPoint = tempPoint

        tempPoint = New Point
        tempPoint.X = EndPointX
        tempPoint.Y = EndPointY
        RadBox.EndPoint = tempPoint

        GetArcWidthHeight = RadBox
    End Function


#End Region

End Class
