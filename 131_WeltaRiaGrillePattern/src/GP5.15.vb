' Works out final cut geometry for a closed ring of line and arc segments, where the neighbour
' before the first segment is the last and the one after the last is the first. The ring is copied
' into fresh segment objects and trimmed, and side pieces that cannot meet a neighbour are
' dropped. Each joint then gets joinery angles, and every segment is re-ended at the offset
' connection points found through GetSettings and GetConnectionLoc. Lengths and arc boxes from
' GetArcWidthHeight follow, and the overall box is stored on the first segment. Segments whose
' length comes out non-positive are removed and the whole calculation reruns on the survivors, so
' the ends next to a removed piece are rejoined.
Imports System.Math
Imports ZALDETIA.ProfileStyleStandard
Imports ZALDETIA.ProfileCommonTypes
Imports ZALDETIA.Maths.Sequence
Imports ZALDETIA.Table
Imports ZALDETIA.TableRow

Partial Public Class GP5
    Inherits clsGrillePattern
#Region "Private Methods"

#Region "clsComponent"

    ''' <summary>
    ''' Returns a new array and never edits the caller's segment objects, though it does write to
    ''' the caller's array and to CS, both of which are ByRef. Each element should carry its
    ''' geometry in Seg, LineSeg or RadSeg; an element with none of them leaves Seg as Nothing in
    ''' the working copy.
    ''' </summary>
    Private Function CalcCompLengths(ByRef oCompSegs() As CompSegment, ByRef CS As CompSettings) As CompSegment()
        Dim JoinLengthA As Double
        Dim bAdd As Boolean
        Dim LengthO As Double
        Dim LengthC As Double
        Dim LengthA As Double
        Dim nIdx As Integer
        Dim JoinAngle As Double
        Dim A As Integer
        Dim B As Integer
        Dim LineSegs(1) As LineSegment
        Dim LineSeg As LineSegment
        Dim InterPt As Point
        Dim RadSegs(1) As RadiusSegment
        Dim nArr() As Integer
        Dim Cnt As Integer
        Dim OAStartX, OEndX As Single
        Dim OAStartY, OEndY As Single
        Dim OAStartX1, OEndX1 As Single
        Dim OAStartY1, OEndY1 As Single
        Dim RadSeg As RadiusSegment
        Dim CompSeg As CompSegment
        Dim CompSegs() As CompSegment
        Dim newCompSeg As CompSegment
        Dim newCompSegs() As CompSegment
        Dim ConnectAngle As Double
        Dim Angle1, Angle2 As Double
        Dim OA() As Single
        Dim bOA As Boolean

        ReDim OA(1)
        ReDim CompSegs(UBound(oCompSegs))

        For A = 0 To UBound(oCompSegs)
            'copy just Orientation so that locations are not modified until last minute
            CompSegs(A).Orientation = oCompSegs(A).Orientation

            ' Seg takes priority over the typed fields. The working copy is rebuilt from
            ' coordinates with New, so later trimming and re-ending act on separate objects. The
            ' caller's typed field is then pointed at its own Seg so the two agree.
            If Not oCompSegs(A).Seg Is Nothing Then
                If oCompSegs(A).Seg.SegmentType = SegmentTypes.Line Then
                    LineSeg = oCompSegs(A).Seg
                    CompSegs(A).LineSeg = New LineSegment( _
                    LineSeg.StartX, LineSeg.StartY, LineSeg.EndX, LineSeg.EndY)
                    CompSegs(A).Seg = CompSegs(A).LineSeg
                    oCompSegs(A).LineSeg = oCompSegs(A).Seg
                Else
                    RadSeg = oCompSegs(A).Seg
                    CompSegs(A).RadSeg = New RadiusSegment( _
                    RadSeg.Radius, RadSeg.CenterX, RadSeg.CenterY, RadSeg.StartAngle, RadSeg.EndAngle)
                    CompSegs(A).Seg = CompSegs(A).RadSeg
                    oCompSegs(A).RadSeg = oCompSegs(A).Seg
                End If
            ElseIf Not oCompSegs(A).LineSeg Is Nothing Then
                CompSegs(A).LineSeg = New LineSegment( _
                oCompSegs(A).LineSeg.StartX, _
                oCompSegs(A).LineSeg.StartY, _
                oCompSegs(A).LineSeg.EndX, oCompSegs(A).LineSeg.EndY)
                CompSegs(A).Seg = CompSegs(A).LineSeg
                oCompSegs(A).Seg = oCompSegs(A).LineSeg
            ElseIf Not oCompSegs(A).RadSeg Is Nothing Then
                CompSegs(A).RadSeg = New RadiusSegment( _
                oCompSegs(A).RadSeg.Radius, _
                oCompSegs(A).RadSeg.CenterX, _
                oCompSegs(A).RadSeg.CenterY, _
                oCompSegs(A).RadSeg.StartAngle, _
                oCompSegs(A).RadSeg.EndAngle)
                CompSegs(A).Seg = CompSegs(A).RadSeg
                oCompSegs(A).Seg = oCompSegs(A).RadSeg
            End If
        Next

        'trim segments if necessary
        TrimSegments(CompSegs)

        'check if any components require one cut
        Cnt = 0
        ' Only side-oriented segments are tested, at both ends, against their wrapped neighbours
        ' with zero offsets. A NaN coordinate from GetConnectionLoc marks a joint it could not
        ' place, and that segment is listed for removal.
        For A = 0 To UBound(CompSegs)
            If CompSegs(A).Orientation = CSOrientation.LeftSide Or _
            CompSegs(A).Orientation = CSOrientation.RightSide Then

                If A > 0 Then
                    InterPt = GetConnectionLoc(CompSegs(A - 1), CompSegs(A), 0, 0)
                Else
                    InterPt = GetConnectionLoc(CompSegs(UBound(CompSegs)), CompSegs(A), 0, 0)
                End If
                ' A Nothing result is not counted as a failed joint; only NaN coordinates add the
                ' index.
                If (Not InterPt Is Nothing) Then
                    If Single.IsNaN(InterPt.X) Or Single.IsNaN(InterPt.Y) Then
                        ReDim Preserve nArr(Cnt)
                        nArr(Cnt) = A
                        Cnt += 1
                    End If
                End If

                If A < UBound(CompSegs) Then
                    InterPt = GetConnectionLoc(CompSegs(A), CompSegs(A + 1), 0, 0)
                Else
                    InterPt = GetConnectionLoc(CompSegs(A), CompSegs(0), 0, 0)
                End If

                If Not InterPt Is Nothing Then
                    If Single.IsNaN(InterPt.X) Or Single.IsNaN(InterPt.Y) Then
                        ' A segment failing at both ends is listed twice, which is harmless
                        ' because the removal loop only tests membership.
                        ReDim Preserve nArr(Cnt)
                        nArr(Cnt) = A
                        Cnt += 1
                    End If
                End If
            End If
        Next


        ReDim newCompSegs(0)

        nIdx = 0
        ' Rebuilds the ring without the listed indices, keeping the original order so that
        ' neighbour relations among the survivors stay as before.
        If Cnt > 0 Then
            For A = 0 To UBound(CompSegs)
                bAdd = True
                For B = 0 To UBound(nArr)
                    If nArr(B) = A Then
                        bAdd = False
                    End If
                Next

                If bAdd = True Then
                    ReDim Preserve newCompSegs(nIdx)
                    newCompSegs(nIdx) = CompSegs(A)

                    nIdx += 1
                End If
            Next

            CompSegs = newCompSegs
        End If

        For A = 0 To UBound(CompSegs)

            CompSegs(A).StartCutAngle = -1
            CompSegs(A).EndCutAngle = -1

            If CompSegs(A).Seg.SegmentType = SegmentTypes.Line Then
                CompSegs(A).LineSeg = CompSegs(A).Seg
            Else
                CompSegs(A).RadSeg = CompSegs(A).Seg
                ' The sign of EndAngle picks the offset direction. For example, radius 10 with
                ' HeadO 1 and HeadT 0.5 gives OSRadius 11.5 and ISRadius 11 when EndAngle is
                ' positive, or 8.5 and 9 otherwise.
                If CompSegs(A).RadSeg.EndAngle > 0 Then
                    CompSegs(A).OSRadius = CompSegs(A).RadSeg.Radius + CS.HeadO + CS.HeadT
                    CompSegs(A).ISRadius = CompSegs(A).RadSeg.Radius + CS.HeadO
                Else
                    CompSegs(A).OSRadius = CompSegs(A).RadSeg.Radius - CS.HeadO - CS.HeadT
                    CompSegs(A).ISRadius = CompSegs(A).RadSeg.Radius - CS.HeadO
                End If
            End If

            'calculate joinery angles
            If A = 0 Then
                B = UBound(CompSegs)
            Else
                B = A - 1
            End If

            newCompSeg = CompSegs(B)
            'two line segments
            If CompSegs(A).Seg.SegmentType = SegmentTypes.Line And _
            newCompSeg.Seg.SegmentType = SegmentTypes.Line Then
                ' Law of cosines on the triangle formed by the previous segment, this segment, and
                ' the span from the previous start to this end. For example, (0,0)-(1,0) followed
                ' by (1,0)-(1,1) gives sides 1, 1 and √2, so Acos(0) = π/2. The angle is stored as
                ' this segment's start and the predecessor's end joinery angle.
                LineSegs(0) = newCompSeg.Seg
                LineSegs(1) = CompSegs(A).LineSeg

                JoinLengthA = Sqrt((LineSegs(0).StartX - LineSegs(0).EndX) ^ 2 + _
                (LineSegs(0).StartY - LineSegs(0).EndY) ^ 2)
                LengthO = Sqrt((LineSegs(1).StartX - LineSegs(1).EndX) ^ 2 + _
                (LineSegs(1).StartY - LineSegs(1).EndY) ^ 2)
                LengthC = Sqrt((LineSegs(0).StartX - LineSegs(1).EndX) ^ 2 + _
                (LineSegs(0).StartY - LineSegs(1).EndY) ^ 2)

                JoinAngle = Acos((JoinLengthA ^ 2 + LengthO ^ 2 - LengthC ^ 2) / _
                (2 * JoinLengthA * LengthO))

                CompSegs(A).JoineryStartAngle = JoinAngle
                CompSegs(B).JoineryEndAngle = JoinAngle

                '1 line segment, 1 radius segment
            ElseIf CompSegs(A).Seg.SegmentType = SegmentTypes.Line Or _
            newCompSeg.Seg.SegmentType = SegmentTypes.Line Then

                If CompSegs(A).Seg.SegmentType = SegmentTypes.Radius Then
                    RadSegs(0) = CompSegs(A).Seg
                    LineSegs(0) = newCompSeg.Seg
                Else
                    RadSegs(0) = newCompSeg.Seg
                    LineSegs(0) = CompSegs(A).Seg
                End If

                LengthA = Sqrt((LineSegs(0).StartX - LineSegs(0).EndX) ^ 2 + _
                (LineSegs(0).StartY - LineSegs(0).EndY) ^ 2)

                ' When the arc follows the line, the joint is at the line's end. The angle found
                ' is between the line and the radius drawn from the arc's centre to that joint.
                If CompSegs(A).Seg.SegmentType = SegmentTypes.Radius Then
                    LengthO = Sqrt((RadSegs(0).CenterX - LineSegs(0).EndX) ^ 2 + _
                    (RadSegs(0).CenterY - LineSegs(0).EndY) ^ 2)
                    LengthC = Sqrt((RadSegs(0).CenterX - LineSegs(0).StartX) ^ 2 + _
                    (RadSegs(0).CenterY - LineSegs(0).StartY) ^ 2)
                    JoinAngle = Acos((LengthA ^ 2 + LengthO ^ 2 - LengthC ^ 2) / (2 * LengthA * LengthO))

                    ConnectAngle = GetAngle(RadSegs(0).CenterX, RadSegs(0).CenterY, _
                    LineSegs(0).EndX, LineSegs(0).EndY)
                    ' The radius-to-line angle is turned into a line-to-tangent angle by adding it
                    ' to or subtracting it from π/2. The side is chosen by whether the joint lies
                    ' past π/2 as seen from the centre.
                    If ConnectAngle > Math.PI / 2 Then
                        JoinAngle = Math.PI / 2 + JoinAngle
                    Else
                        JoinAngle = Math.PI / 2 - JoinAngle
                    End If
                Else
                    ' When the line follows the arc, the joint is the line's start, so the
                    ' distances and the ±π/2 adjustment are mirrored.
                    LengthO = Sqrt((RadSegs(0).CenterX - LineSegs(0).StartX) ^ 2 + _
                    (RadSegs(0).CenterY - LineSegs(0).StartY) ^ 2)
                    LengthC = Sqrt((RadSegs(0).CenterX - LineSegs(0).EndX) ^ 2 + _
                    (RadSegs(0).CenterY - LineSegs(0).EndY) ^ 2)
                    JoinAngle = Acos((LengthA ^ 2 + LengthO ^ 2 - LengthC ^ 2) / (2 * LengthA * LengthO))

                    ConnectAngle = GetAngle(RadSegs(0).CenterX, RadSegs(0).CenterY, _
                    LineSegs(0).StartX, LineSegs(0).StartY)
                    If ConnectAngle > Math.PI / 2 Then
                        JoinAngle = Math.PI / 2 - JoinAngle
                    Else
                        JoinAngle = Math.PI / 2 + JoinAngle
                    End If
                End If

                CompSegs(A).JoineryStartAngle = JoinAngle
                CompSegs(B).JoineryEndAngle = JoinAngle
            End If
        Next

        ' A single side setting is copied to both left and right only when neither has its own
        ' value. Because CS is ByRef, the caller sees this change, and a recursive call finds both
        ' already set.
        If CS.SideO <> 0 And CS.LeftSideO = 0 And CS.RightSideO = 0 Then
            CS.LeftSideO = CS.SideO
            CS.RightSideO = CS.SideO
            CS.LeftSideT = CS.SideT
            CS.RightSideT = CS.SideT
        End If

        'assign cutback settings and calc comp lengths
        For A = 0 To UBound(CompSegs)

            'this next block of code gets the cutback settings
            'and modifies the start/end point accordingly
            CompSeg = CompSegs(A)

            'join the component point with its adjacent neighbor
            If A = 0 Then
                newCompSeg = CompSegs(UBound(CompSegs))
            Else
                newCompSeg = CompSegs(A - 1)
            End If

            ' In both joints OA(0) is passed in the current segment's position and OA(1) in the
            ' neighbour's, with the earlier segment of the pair always given first.
            OA = GetSettings(CompSeg, newCompSeg, CS, False)

            'InterPt returns the connection point for the component segment and the neighbor segment
            InterPt = GetConnectionLoc(newCompSeg, CompSeg, OA(1), OA(0))

            'make this location the new component start point
            CompSeg.StartPoint = InterPt

            'if component is a radius...get its start angle
            If CompSeg.Seg.SegmentType = SegmentTypes.Radius Then
                ' The angle of the new start point, measured from the arc centre, is kept in
                ' RadiusEndAngle, and the end point's angle below in RadiusStartAngle. The sweep
                ' logic relies on this pairing.
                ConnectAngle = GetAngle(CompSeg.RadSeg.CenterX, _
                                        CompSeg.RadSeg.CenterY, _
                                        InterPt.X, InterPt.Y)
                CompSeg.RadiusEndAngle = ConnectAngle
            End If

            'join the comp point with its adjacent neighbor
            If A = UBound(CompSegs) Then
                newCompSeg = CompSegs(0)
            Else
                newCompSeg = CompSegs(A + 1)
            End If

            OA = GetSettings(CompSeg, newCompSeg, CS, True)

            'InterPt returns the connection point for the component segment and the neighbor segment
            InterPt = GetConnectionLoc(CompSeg, newCompSeg, OA(0), OA(1))

            'make this location the new component end point
            CompSeg.EndPoint = InterPt

            If CompSeg.Seg.SegmentType = SegmentTypes.Radius Then
                ConnectAngle = GetAngle(CompSeg.RadSeg.CenterX, _
                                        CompSeg.RadSeg.CenterY, _
                                        InterPt.X, InterPt.Y)
                CompSeg.RadiusStartAngle = ConnectAngle

                'if the start angle is 0, then get the end angle and calc the sweep angle
                'get the difference between the end points
                'add any ratios or increments to it

                Dim dFudgeAngle As Double = System.Math.PI / 180 * 10

                ' These are the cases where the angle order matches the arc's direction sign.
                ' Inside them, an end angle in the fourth quadrant with a start angle in the first
                ' is measured through 0°. For example, end 350° and start 10° gives 20°; otherwise
                ' the sweep is the plain difference.
                If (CompSeg.RadiusEndAngle > CompSeg.RadiusStartAngle And CompSeg.RadSeg.EndAngle > 0) Or _
                (CompSeg.RadiusEndAngle < CompSeg.RadiusStartAngle And CompSeg.RadSeg.EndAngle <= 0) Then
                    If CompSeg.RadiusEndAngle > 3 * System.Math.PI / 2 And _
                    CompSeg.RadiusEndAngle < 2 * System.Math.PI And _
                    CompSeg.RadiusStartAngle > 0 And _
                    CompSeg.RadiusStartAngle < System.Math.PI / 2 Then
                        CompSeg.RadiusSweepAngle = (2 * System.Math.PI - CompSeg.RadiusEndAngle) + _
                        CompSeg.RadiusStartAngle
                    Else
                        CompSeg.RadiusSweepAngle = CompSeg.RadiusEndAngle - CompSeg.RadiusStartAngle
                    End If
                ElseIf CompSeg.RadiusStartAngle >= 3 * System.Math.PI / 2 - dFudgeAngle And _
                CompSeg.RadiusStartAngle <= 2 * System.Math.PI + dFudgeAngle And _
                CompSeg.RadiusEndAngle >= 0 - dFudgeAngle And _
                CompSeg.RadiusEndAngle <= System.Math.PI / 2 + dFudgeAngle Then
                    CompSeg.RadiusSweepAngle = (2 * System.Math.PI - CompSeg.RadiusStartAngle) + _
                    CompSeg.RadiusEndAngle
                ElseIf CompSeg.RadiusEndAngle >= 3 * System.Math.PI / 2 - dFudgeAngle And _
                CompSeg.RadiusEndAngle <= 2 * System.Math.PI + dFudgeAngle And _
                CompSeg.RadiusStartAngle >= 0 - dFudgeAngle And _
                CompSeg.RadiusStartAngle <= System.Math.PI / 2 + dFudgeAngle Then
                    CompSeg.RadiusSweepAngle = (CompSeg.RadiusEndAngle - 2 * System.Math.PI) - _
                    CompSeg.RadiusStartAngle
                ElseIf CompSeg.RadSeg.EndAngle < 0 And CompSeg.RadiusStartAngle < CompSeg.RadiusEndAngle Then
                    CompSeg.RadiusSweepAngle = -(2 * System.Math.PI - (CompSeg.RadiusEndAngle - CompSeg.RadiusStartAngle))
                    'this is the case where a negative arc passes across and end/start angle=0
                Else
                    CompSeg.RadiusSweepAngle = 2 * System.Math.PI - (CompSeg.RadiusStartAngle - CompSeg.RadiusEndAngle)
                End If

                ' Identical end angles mean the joints coincide, and the arc is taken as a full
                ' circle short by a quarter degree.
                If CompSeg.RadiusSweepAngle = 0 Then
                    'couldn't calculate a sweep angle (there is no difference)...circle
                    CompSeg.RadiusSweepAngle = 2 * System.Math.PI - (0.25 * System.Math.PI / 180)
                End If
            End If

            ' The line length is the new start-to-end distance projected onto the original line
            ' direction. For example, a line at 0° re-ended to (0,0)-(5,0) gives 5, while points
            ' reversed against the line give −5, which the filter at the end drops.
            If CompSeg.Seg.SegmentType = SegmentTypes.Line Then
                ConnectAngle = GetAngle(CompSeg.LineSeg)
                LengthA = Sqrt((CompSeg.EndPoint.X - CompSeg.StartPoint.X) ^ 2 + _
                               (CompSeg.EndPoint.Y - CompSeg.StartPoint.Y) ^ 2)
                Angle1 = GetAngle(CompSeg.StartPoint.X, CompSeg.StartPoint.Y, _
                                  CompSeg.EndPoint.X, CompSeg.EndPoint.Y)
                Angle2 = Abs(Angle1 - ConnectAngle)
                CompSeg.CompLength = LengthA * Cos(Angle2)
            Else
                Angle1 = CompSeg.RadiusSweepAngle
                ' The length is positive when the sweep's sign agrees with the arc direction taken
                ' from EndAngle, and negative otherwise. For example, OSRadius 11.5 with sweep 0.5
                ' gives 5.75. The box uses the outer radius.
                If (CompSeg.RadSeg.EndAngle < 0 And Angle1 < 0) Or _
                (CompSeg.RadSeg.EndAngle >= 0 And Angle1 >= 0) Then
                    CompSeg.CompLength = Abs(CompSeg.OSRadius * Angle1)
                Else
                    CompSeg.CompLength = -Abs(CompSeg.OSRadius * Angle1)
                End If

                CompSeg.RadiusBox = GetArcWidthHeight(CompSeg.RadSeg.CenterX, _
                CompSeg.RadSeg.CenterY, CompSeg.OSRadius, CompSeg.RadiusStartAngle, Angle1)
            End If

            CompSegs(A) = CompSeg
        Next

        'after comp lengths have been completed
        'check if the orienation of any straight components 
        '(currently gliflb and provisional head) 
        'has been set to something other than 
        For A = 0 To UBound(CompSegs)
            If CompSegs(A).Seg.SegmentType = SegmentTypes.Line Then
                If CompSegs(A).Orientation = CSOrientation.Head Then
                    ' A Head line whose X ends lie strictly within 0.03125 of each other counts as
                    ' vertical. It becomes a left side when it runs upward (Y increasing) and a
                    ' right side otherwise.
                    If CompSegs(A).LineSeg.StartX + 0.03125 > CompSegs(A).LineSeg.EndX And _
                    CompSegs(A).LineSeg.StartX - 0.03125 < CompSegs(A).LineSeg.EndX Then
                        If CompSegs(A).LineSeg.StartY < CompSegs(A).LineSeg.EndY Then
                            CompSegs(A).Orientation = CSOrientation.LeftSide
                        Else
                            CompSegs(A).Orientation = CSOrientation.RightSide
                        End If
                    End If
                End If
            ElseIf CompSegs(A).Seg.SegmentType = SegmentTypes.Radius Then
                ' Arcs with no orientation default to Head.
                If CompSegs(A).Orientation = CSOrientation.None Then
                    CompSegs(A).Orientation = CSOrientation.Head
                End If
            End If
        Next

        'get overall component bounding box
        For A = 0 To UBound(CompSegs)
            ' Arcs with a positive outer radius contribute their arc box corners. Lines contribute
            ' their re-ended points, since this method never sets OSRadius for them.
            If CompSegs(A).OSRadius > 0 Then
                OEndX = CompSegs(A).RadiusBox.StartPoint.X
                OEndY = CompSegs(A).RadiusBox.StartPoint.Y
                OAStartX = CompSegs(A).RadiusBox.EndPoint.X
                OAStartY = CompSegs(A).RadiusBox.EndPoint.Y
            Else
                OEndX = CompSegs(A).StartPoint.X
                OEndY = CompSegs(A).StartPoint.Y
                OAStartX = CompSegs(A).EndPoint.X
                OAStartY = CompSegs(A).EndPoint.Y
            End If

            ' The first segment seeds the running extremes, which the comparisons below then
            ' widen.
            If A = 0 Then
                OAStartX1 = OEndX
                OAStartY1 = OEndY
                OEndX1 = OAStartX
                OEndY1 = OAStartY
            End If

            ' The names do not follow the axes. OAStartX1 and OAStartY1 track the minimum X and Y,
            ' while OEndX1 and OEndY1 track the maximum, fed by both corners of each segment.
            If OAStartX1 > OEndX Then
                OAStartX1 = OEndX
            End If
            If OAStartX1 > OAStartX Then
                OAStartX1 = OAStartX
            End If
            If OEndY1 < OEndY Then
                OEndY1 = OEndY
            End If
            If OEndY1 < OAStartY Then
                OEndY1 = OAStartY
            End If
            If OEndX1 < OEndX Then
                OEndX1 = OEndX
            End If
            If OEndX1 < OAStartX Then
                OEndX1 = OAStartX
            End If
            If OAStartY1 > OEndY Then
                OAStartY1 = OEndY
            End If
            If OAStartY1 > OAStartY Then
                OAStartY1 = OAStartY
            End If
        Next

        bOA = False
        ' bOA becomes True whenever the array has at least one element, and the result is written
        ' only on element 0.
        For A = 0 To UBound(CompSegs)
            bOA = True
        Next
        If bOA = True Then
            CompSegs(0).OAStartX = OAStartX1
            CompSegs(0).OAStartY = OAStartY1
            CompSegs(0).OAWidth = OEndX1 - OAStartX1
            CompSegs(0).OAHeight = OEndY1 - OAStartY1
        End If

        'remove any components that are zero
        ReDim newCompSegs(0)

        nIdx = 0
        ' Only strictly positive lengths survive, so both zero and negative (reversed) segments
        ' are removed.
        For A = 0 To UBound(CompSegs)
            If CompSegs(A).CompLength > 0 Then
                ReDim Preserve newCompSegs(nIdx)
                newCompSegs(nIdx) = CompSegs(A)

                nIdx += 1
            End If
        Next

        ' When something was removed and at least two segments remain, everything is recomputed
        ' from the survivors so their joints close up again. With one or no survivor, the
        ' unfiltered array is returned as computed.
        If UBound(CompSegs) <> UBound(newCompSegs) Then
            If (UBound(newCompSegs)) > 0 Then
                CompSegs = CalcCompLengths(newCompSegs, CS)
            End If
        End If

        Return CompSegs
    End Function

    ''' <summary>
    ''' Returns the axis-aligned box of an arc given its centre, radius, start angle in radians and
    ''' signed sweep. StartPoint holds the minimum X and Y, and EndPoint holds the maximum.
    ''' </summary>
    Private Function GetArcWidthHeight(ByVal CenterX As Single, ByVal CenterY As Single, _
    ByVal Radius As Single, ByVal StartAngle As Double, ByVal ArcAngle As Double) As RadiusBox
        Dim EndAngle As Double
        Dim StartX, StartY As Double
        Dim EndX, EndY As Double
        Dim StartPoint, EndPoint As Point
        Dim nDiff1, nDiff2 As Double
        Dim n As Double
        Dim rb As RadiusBox

        'if a negative circle arc, get start/end angles that span only the 
        'sweep between start/end points
        If ArcAngle < 0 Then
            StartAngle = StartAngle + ArcAngle
            ArcAngle = Abs(ArcAngle)
        End If

        EndAngle = StartAngle + ArcAngle

        If StartAngle < 0 Then
            StartAngle = 2 * System.Math.PI + StartAngle
        End If

        ' An end angle more than 1° beyond 2π is wrapped, so EndAngle < StartAngle then marks an
        ' arc crossing 0°. An overshoot of up to 1° is clamped to 2π instead, so a near-full
        ' circle does not look wrapped.
        If EndAngle > 2 * System.Math.PI Then
            If EndAngle > 2 * System.Math.PI + (Math.PI / 180 * 1) Then
                EndAngle -= 2 * System.Math.PI
            Else
                EndAngle = 2 * System.Math.PI
            End If
        End If

        'end angle and start angle/arc angle fall on either side of 180 degree mark
        'hence it passes over the left most point (x value)
        If (StartAngle <= System.Math.PI And EndAngle >= System.Math.PI) Or (EndAngle < StartAngle And (StartAngle <= System.Math.PI Or EndAngle >= System.Math.PI)) Then
            StartX = CenterX - Radius
        Else
            ' Otherwise the endpoint closer in angle to 180° is the leftmost. For example, start
            ' 0.1 and end 0.5 gives n = π − 0.5, so StartX = CenterX + Radius·Cos(0.5), the X of
            ' the 0.5 end.
            nDiff1 = Abs(System.Math.PI - StartAngle)
            nDiff2 = Abs(System.Math.PI - EndAngle)

            If nDiff1 < nDiff2 Then
                n = nDiff1
            Else
                n = nDiff2
            End If

            StartX = CenterX - Radius * Cos(n)
        End If

        ' A wrapped arc passes 0°, where X is greatest.
        If (StartAngle >= EndAngle) Then
            EndX = CenterX + Radius
        Else
            ' Each endpoint's angular distance from 0°/360° is measured, and the smaller distance
            ' gives the larger Cos and so the rightmost X.
            If StartAngle > System.Math.PI Then
                nDiff1 = (2 * System.Math.PI - StartAngle)
            Else
                nDiff1 = StartAngle
            End If

            If EndAngle > System.Math.PI Then
                nDiff2 = (2 * System.Math.PI - EndAngle)
            Else
                nDiff2 = EndAngle
            End If

            If nDiff1 < nDiff2 Then
                n = nDiff1
            Else
                n = nDiff2
            End If

            EndX = CenterX + Radius * Cos(n)
        End If

        ' Y is least at 270°, so an arc passing 270°, wrapped past 0° or not, gets CenterY -
        ' Radius.
        If ((StartAngle <= 3 * System.Math.PI / 2) And _
        (EndAngle > 3 * System.Math.PI / 2 Or EndAngle < StartAngle)) Or (EndAngle < StartAngle And EndAngle >= 3 * System.Math.PI / 2) Then

            StartY = CenterY - Radius
        Else
            ' If the arc does not reach 270°, each end's angle is mapped so that a smaller n gives
            ' a lower Y, and the smaller is kept. For example, start 0.2 and end 0.6 gives n = π/2
            ' + 0.2, so StartY = CenterY + Radius·Sin(0.2).
            If StartAngle < System.Math.PI / 2 Then
                nDiff1 = System.Math.PI / 2 + StartAngle
            ElseIf StartAngle > 3 * System.Math.PI / 2 Then
                nDiff1 = StartAngle - (3 * System.Math.PI / 2)
            Else
                nDiff1 = 2 * System.Math.PI - (StartAngle - System.Math.PI / 2)
            End If

            If EndAngle < System.Math.PI / 2 Then
                nDiff2 = System.Math.PI / 2 + EndAngle
            ElseIf EndAngle > 3 * System.Math.PI / 2 Then
                nDiff2 = EndAngle - (3 * System.Math.PI / 2)
            Else
                nDiff2 = 3 * System.Math.PI / 2 - EndAngle
            End If

            If nDiff1 < nDiff2 Then
                n = nDiff1
            Else
                n = nDiff2
            End If

            StartY = CenterY - Radius * Cos(n)
        End If


        ' Y is greatest at 90°. If the arc covers 90°, directly or by wrapping past 0°, the
        ' maximum is CenterY + Radius.
        If ((StartAngle <= System.Math.PI / 2 And EndAngle >= System.Math.PI / 2) Or _
        (StartAngle > EndAngle And (StartAngle <= System.Math.PI / 2 Or EndAngle >= System.Math.PI / 2))) Then
            EndY = CenterY + Radius
        Else
            ' Otherwise n is each end's angular distance from 90°, and the nearer end is the
            ' highest. For example, start 2.0 and end 2.5 gives n ≈ 0.43, so EndY = CenterY +
            ' Radius·Sin(2.0).
            If StartAngle <= System.Math.PI / 2 Then
                nDiff1 = System.Math.PI / 2 - StartAngle
            ElseIf StartAngle >= 3 * System.Math.PI / 2 Then
                nDiff1 = 5 * System.Math.PI / 2 - StartAngle
            Else
                nDiff1 = StartAngle - System.Math.PI / 2
            End If

            If EndAngle <= System.Math.PI / 2 Then
                nDiff2 = System.Math.PI / 2 - EndAngle
            ElseIf EndAngle >= 3 * System.Math.PI / 2 Then
                nDiff2 = 5 * System.Math.PI / 2 - EndAngle
            Else
                nDiff2 = EndAngle - System.Math.PI / 2
            End If

            If nDiff1 < nDiff2 Then
                n = nDiff1
            Else
                n = nDiff2
            End If

            EndY = CenterY + Radius * Cos(n)
        End If

        StartPoint = New Point()
        EndPoint = New Point()

        StartPoint.X = StartX
        StartPoint.Y = StartY

        EndPoint.X = EndX
        EndPoint.Y = EndY

        ' The two corners are consumed by CalcCompLengths only through min/max comparisons.
        rb.StartPoint = StartPoint
        rb.EndPoint = EndPoint

        Return rb

    End Function

#End Region

#End Region
End Class
