' Computes grille-bar and component-segment geometry for gothic-point grille patterns.
' GetGothicGrilleBar asks the main glass for a list of bars, overlays segment sets from the
' surround, spacer and exterior-grille glass onto the same bars by index, and then derives each
' bar's start angle and sweep. CalcCompLengths copies a closed loop of component segments and
' trims the copies. It drops side segments that cannot join their neighbours, then works out
' joinery angles, offset start and end points, arc sweeps, lengths and an overall bounding box,
' recursing while non-positive lengths are removed. GetArcWidthHeight supplies the axis-aligned
' box of each arc to CalcCompLengths.
Imports System.Math

Imports solrirex.Configurator.ProductModels
Imports ZALDETIA.Constants
Imports solrirex.Configurator.Geometry
Imports solrirex.Configurator

Partial Public Class GP25
    Inherits clsGrillePattern

#Region "Gothic Point Grillebars"

#Region "Public Functions"

    ''' <summary>
    ''' The result is the bar list from oGlass at barThickness, with further segment sets attached
    ''' to its bars. Each merge pairs bars by index, so lists from different glasses must come back
    ''' in the same order; when two lists differ in count that merge is skipped and the bars keep
    ''' their earlier data. JoineryType is only read here, even though it is passed ByRef.
    ''' </summary>
    Public Function GetGothicGrilleBar(ByVal pointX As Single, ByVal pointY As Single, ByVal centerX As Single, ByVal centerY As Single, ByVal barThickness As Single, ByVal dDirection As Glass.Direction, ByVal gType As Glass.Gothic, ByVal sprLineBar As LineSegment, ByVal oGlass As GLass, ByVal oSurroundGlass As GLass, ByVal oSpacerGlass As GLass, ByRef JoineryType As GP25.JoineryInfo) As GrilleBarList


        Dim nIndex As Integer
        Dim gbDownSeg As GrilleBar
        Dim oGrilleBarListWith As GrilleBarList         'Contains the GrilleBarSegments list
        Dim oGrilleBarListBelow As GrilleBarList
        Dim dBaseAngle, dEndAngle As Double

        ' With a positive internal thickness, the same glass is asked again at that thickness, and
        ' each non-empty result becomes the matching bar's GrilleBarSegmentsInternal. Bars whose
        ' internal list is empty keep whatever internal segments they already had.
        If JoineryType.InternalGrilles.BarThickness > 0 Then
            oGrilleBarListWith = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, dDirection, gType, sprLineBar)
            oGrilleBarListBelow = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.InternalGrilles.BarThickness, dDirection, gType, sprLineBar)

            If oGrilleBarListWith.Count = oGrilleBarListBelow.Count Then
                For nIndex = 0 To oGrilleBarListBelow.Count - 1
                    If oGrilleBarListBelow(nIndex).GrilleBarSegments.Count > 0 Then
                        oGrilleBarListWith(nIndex).GrilleBarSegmentsInternal = oGrilleBarListBelow(nIndex).GrilleBarSegments
                    End If
                Next
            End If
        Else
            oGrilleBarListWith = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, dDirection, gType, sprLineBar)
        End If

        'Now merge grille bar segments with upper glass
        If Not oSurroundGlass Is Nothing Then
            ' Segments from the surround glass replace the visible segments and all four draw
            ' endpoints, using the main bar thickness. Because the endpoints are replaced here,
            ' the angles computed at the end follow the surround glass whenever it supplied
            ' segments for that bar.
            oGrilleBarListBelow = oSurroundGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, dDirection, gType, sprLineBar)

            If oGrilleBarListWith.Count = oGrilleBarListBelow.Count Then
                For nIndex = 0 To oGrilleBarListBelow.Count - 1

                    If oGrilleBarListBelow(nIndex).GrilleBarSegments.Count > 0 Then
                        oGrilleBarListWith(nIndex).GrilleBarSegments = oGrilleBarListBelow(nIndex).GrilleBarSegments
                        oGrilleBarListWith(nIndex).DrawStartY = oGrilleBarListBelow(nIndex).DrawStartY
                        oGrilleBarListWith(nIndex).DrawEndY = oGrilleBarListBelow(nIndex).DrawEndY
                        oGrilleBarListWith(nIndex).DrawStartX = oGrilleBarListBelow(nIndex).DrawStartX
                        oGrilleBarListWith(nIndex).DrawEndX = oGrilleBarListBelow(nIndex).DrawEndX
                    End If
                Next
            End If
        End If

        ' When internal bars are drawn to cut length and a spacer glass exists, its segments
        ' overwrite the internal segments set in the first block. The overwrite is per bar and
        ' happens only where the spacer list is non-empty.
        If JoineryType.InternalGrilles.BarThickness > 0 And JoineryType.InternalGrilles.DrawToCutLength = True And Not oSpacerGlass Is Nothing Then
            oGrilleBarListBelow = oSpacerGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.InternalGrilles.BarThickness, dDirection, gType, sprLineBar)

            If oGrilleBarListWith.Count = oGrilleBarListBelow.Count Then
                For nIndex = 0 To oGrilleBarListBelow.Count - 1

                    If oGrilleBarListBelow(nIndex).GrilleBarSegments.Count > 0 Then
                        oGrilleBarListWith(nIndex).GrilleBarSegmentsInternal = oGrilleBarListBelow(nIndex).GrilleBarSegments
                    End If
                Next
            End If
        End If

        If JoineryType.ExteriorGrilles.DrawGrilleBars = True Then
            ' The exterior bars are cut against the exterior glass only when drawing to cut length
            ' and that glass is given; otherwise the main glass is used at the exterior thickness.
            ' The result is stored as the air-space segments.
            If JoineryType.ExteriorGrilles.DrawToCutLength = True And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                oGrilleBarListBelow = JoineryType.ExteriorGrilles.Glass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.ExteriorGrilles.BarThickness, dDirection, gType, sprLineBar)
            Else
                oGrilleBarListBelow = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.ExteriorGrilles.BarThickness, dDirection, gType, sprLineBar)
            End If

            If oGrilleBarListWith.Count = oGrilleBarListBelow.Count Then
                For nIndex = 0 To oGrilleBarListBelow.Count - 1

                    If oGrilleBarListBelow(nIndex).GrilleBarSegments.Count > 0 Then
                        oGrilleBarListWith(nIndex).GrilleBarSegmentsAirSpace = oGrilleBarListBelow(nIndex).GrilleBarSegments
                    End If
                Next
            End If
        End If

        ' StartRad is the angle from the bar centre to its draw start as GetAngle measures it, and
        ' EndRad is the sweep rather than an absolute angle. For example, a start at 0.5 rad and
        ' an end at 2.0 rad give StartRad 0.5 and EndRad 1.5.
        For Each gbDownSeg In oGrilleBarListWith
            dBaseAngle = GetAngle(gbDownSeg.CenterX, gbDownSeg.CenterY, gbDownSeg.DrawStartX, gbDownSeg.DrawStartY)
            dEndAngle = GetAngle(gbDownSeg.CenterX, gbDownSeg.CenterY, gbDownSeg.DrawEndX, gbDownSeg.DrawEndY)

            gbDownSeg.StartRad = dBaseAngle
            gbDownSeg.EndRad = dEndAngle - dBaseAngle
        Next

        Return oGrilleBarListWith

    End Function

#End Region

#Region "Private Functions"
    ''' <summary>
    ''' Returns a new array built from copies of the input. oCompSegs is changed only in that its
    ''' Seg field and its LineSeg or RadSeg field are made to refer to the same object. CS is ByRef,
    ''' so the side offsets filled in below stay set for the caller. The array is treated as a
    ''' closed loop: index 0 is joined to the last index.
    ''' </summary>
    Private Function CalcCompLengths(ByRef oCompSegs() As CompSegment, ByRef CS As CompSettings) As CompSegment()

        Dim oAdjLineSeg(1) As LineSegment
        Dim oAdjRadSeg(1) As RadiusSegment
        Dim dCompAngle, dLen1, dLen2, dLen3 As Double
        Dim nCompIndex, nLowerIndex As Integer
        Dim ptPoint As Point
        Dim sBarSettings(1) As Single
        Dim clsCompSegmentA As CompSegment

        Dim lLineSeg As LineSegment
        Dim lRadSeg As RadiusSegment

        Dim OffsetAngle As Double

        Dim NullCompCtr As Integer
        Dim ctr As Integer
        Dim NullCompList() As Integer

        Dim xMin, yMin As Single
        Dim xMax, yMax As Single
        Dim yStart, yEnd As Single
        Dim xStart, xEnd As Single

        Dim bLegendOK As Boolean
        Dim dAngle As Double
        Dim oAirSpaceCompSegments As CompSegment()

        Dim PriorStartAngle As Double
        Dim NextStartAngle As Double

        Dim clsCompSegmentB As CompSegment

        ' The air-space array has one slot per input segment. CompSegment elements are values, so
        ' each slot can be filled without New.
        ReDim oAirSpaceCompSegments(UBound(oCompSegs))

        'Rotep array into air space array.  Split radsegs and lineseg pointers
        'need to be different from the line and rad pointers so we dont clutter up the point values
        'when setting start and end points for the split comp segments
        For nCompIndex = 0 To UBound(oCompSegs)
            oAirSpaceCompSegments(nCompIndex).Orientation = oCompSegs(nCompIndex).Orientation

            ' Seg takes priority over LineSeg and RadSeg, and its SegmentType chooses which kind
            ' of copy is built. In every branch the copy gets freshly constructed segment objects,
            ' while the input element only has its own fields aliased to one another.
            If Not oCompSegs(nCompIndex).Seg Is Nothing Then
                If oCompSegs(nCompIndex).Seg.SegmentType = SegmentTypes.ltLine Then

                    lLineSeg = oCompSegs(nCompIndex).Seg

                    oAirSpaceCompSegments(nCompIndex).LineSeg = New LineSegment(lLineSeg.StartX, lLineSeg.StartY, lLineSeg.EndX, lLineSeg.EndY)
                    oAirSpaceCompSegments(nCompIndex).Seg = oAirSpaceCompSegments(nCompIndex).LineSeg
                    oCompSegs(nCompIndex).LineSeg = oCompSegs(nCompIndex).Seg
                Else
                    lRadSeg = oCompSegs(nCompIndex).Seg
                    oAirSpaceCompSegments(nCompIndex).RadSeg = New RadiusSegment(lRadSeg.Radius, lRadSeg.centerX, lRadSeg.centerY, lRadSeg.StartAngle, lRadSeg.EndAngle)
                    oAirSpaceCompSegments(nCompIndex).Seg = oAirSpaceCompSegments(nCompIndex).RadSeg
                    oCompSegs(nCompIndex).RadSeg = oCompSegs(nCompIndex).Seg
                End If

            ElseIf Not oCompSegs(nCompIndex).LineSeg Is Nothing Then

                oAirSpaceCompSegments(nCompIndex).LineSeg = New LineSegment(oCompSegs(nCompIndex).LineSeg.StartX, oCompSegs(nCompIndex).LineSeg.StartY, oCompSegs(nCompIndex).LineSeg.EndX, oCompSegs(nCompIndex).LineSeg.EndY)
                oAirSpaceCompSegments(nCompIndex).Seg = oAirSpaceCompSegments(nCompIndex).LineSeg
                oCompSegs(nCompIndex).Seg = oCompSegs(nCompIndex).LineSeg

            ElseIf Not oCompSegs(nCompIndex).RadSeg Is Nothing Then
                oAirSpaceCompSegments(nCompIndex).RadSeg = New RadiusSegment(oCompSegs(nCompIndex).RadSeg.Radius, oCompSegs(nCompIndex).RadSeg.centerX, oCompSegs(nCompIndex).RadSeg.centerY, oCompSegs(nCompIndex).RadSeg.StartAngle, oCompSegs(nCompIndex).RadSeg.EndAngle)
                oAirSpaceCompSegments(nCompIndex).Seg = oAirSpaceCompSegments(nCompIndex).RadSeg
                oCompSegs(nCompIndex).Seg = oCompSegs(nCompIndex).RadSeg

            End If
        Next

        ' TrimSegments works on the copies, so any changes it makes to their points do not reach
        ' the caller's segment objects.
        TrimSegments(oAirSpaceCompSegments)

        NullCompCtr = 0

        For nCompIndex = 0 To UBound(oAirSpaceCompSegments)
            ' Only left and right sides are tested. Each side's join with its previous and next
            ' neighbour is computed at zero offset, wrapping around the ends of the array. A NaN
            ' coordinate marks the side as unable to meet that neighbour. A side can be recorded
            ' twice, which is harmless because the filter below only tests membership.
            If oAirSpaceCompSegments(nCompIndex).Orientation = CSOrientation.LeftSide Or oAirSpaceCompSegments(nCompIndex).Orientation = CSOrientation.RightSide Then

                If nCompIndex > 0 Then
                    ptPoint = GetConnectionLoc(oAirSpaceCompSegments(nCompIndex - 1), oAirSpaceCompSegments(nCompIndex), 0, 0)
                Else
                    ptPoint = GetConnectionLoc(oAirSpaceCompSegments(UBound(oAirSpaceCompSegments)), oAirSpaceCompSegments(nCompIndex), 0, 0)
                End If

                If Not ptPoint Is Nothing AndAlso (Single.IsNaN(ptPoint.X) Or Single.IsNaN(ptPoint.Y)) Then
                    ReDim Preserve NullCompList(NullCompCtr)
                    NullCompList(NullCompCtr) = nCompIndex
                    NullCompCtr = NullCompCtr + 1
                End If

                If nCompIndex < UBound(oAirSpaceCompSegments) Then
                    ptPoint = GetConnectionLoc(oAirSpaceCompSegments(nCompIndex), oAirSpaceCompSegments(nCompIndex + 1), 0, 0)
                Else
                    ptPoint = GetConnectionLoc(oAirSpaceCompSegments(nCompIndex), oAirSpaceCompSegments(0), 0, 0)
                End If

                If Not ptPoint Is Nothing AndAlso (Single.IsNaN(ptPoint.X) Or Single.IsNaN(ptPoint.Y)) Then
                    ReDim Preserve NullCompList(NullCompCtr)
                    NullCompList(NullCompCtr) = nCompIndex
                    NullCompCtr = NullCompCtr + 1
                End If
            End If
        Next

        Dim ArraySeg() As CompSegment


        ReDim ArraySeg(0)

        Dim nString As Integer
        Dim success As Boolean

        ctr = 0
        ' When any side was flagged, the array is rebuilt from the unflagged segments in their
        ' original order. Otherwise it is left untouched.
        If NullCompCtr > 0 Then
            For nCompIndex = 0 To UBound(oAirSpaceCompSegments)

                success = True

                For nString = 0 To UBound(NullCompList)
                    If NullCompList(nString) = nCompIndex Then
                        success = False
                    End If
                Next

                If success = True Then
                    ReDim Preserve ArraySeg(ctr)
                    ArraySeg(ctr) = oAirSpaceCompSegments(nCompIndex)
                    ctr = ctr + 1
                End If
            Next

            oAirSpaceCompSegments = ArraySeg
        End If

        For nCompIndex = 0 To UBound(oAirSpaceCompSegments)

            ' Cut angles are reset to -1 on every pass, including recursive ones.
            oAirSpaceCompSegments(nCompIndex).StartCutAngle = -1
            oAirSpaceCompSegments(nCompIndex).EndCutAngle = -1
            If oAirSpaceCompSegments(nCompIndex).Seg.SegmentType = SegmentTypes.ltLine Then
                oAirSpaceCompSegments(nCompIndex).LineSeg = oAirSpaceCompSegments(nCompIndex).Seg
            Else
                oAirSpaceCompSegments(nCompIndex).RadSeg = oAirSpaceCompSegments(nCompIndex).Seg

                ' The sign of the arc's EndAngle chooses whether the offsets grow or shrink the
                ' radius. For example, radius 20 with HeadO 0.5 and HeadT 0.75 gives OSRadius
                ' 21.25 and ISRadius 20.5, or 18.75 and 19.5 when EndAngle is not positive. Lines
                ' never get an OSRadius here, and the bounding-box loop relies on that.
                If oAirSpaceCompSegments(nCompIndex).RadSeg.EndAngle > 0 Then
                    oAirSpaceCompSegments(nCompIndex).OSRadius = oAirSpaceCompSegments(nCompIndex).RadSeg.Radius + CS.HeadO + CS.HeadT
                    oAirSpaceCompSegments(nCompIndex).ISRadius = oAirSpaceCompSegments(nCompIndex).RadSeg.Radius + CS.HeadO
                Else
                    oAirSpaceCompSegments(nCompIndex).OSRadius = oAirSpaceCompSegments(nCompIndex).RadSeg.Radius - CS.HeadO - CS.HeadT
                    oAirSpaceCompSegments(nCompIndex).ISRadius = oAirSpaceCompSegments(nCompIndex).RadSeg.Radius - CS.HeadO
                End If
            End If

            ' The previous neighbour of index 0 is the last segment, which closes the loop.
            If nCompIndex = 0 Then
                nLowerIndex = UBound(oAirSpaceCompSegments)
            Else
                nLowerIndex = nCompIndex - 1
            End If

            clsCompSegmentA = oAirSpaceCompSegments(nLowerIndex)

            ' For two lines, the law of cosines is applied to the triangle formed by the previous
            ' line's start, the shared joint and the current line's end; this assumes the previous
            ' line ends where the current one starts. For example, (0,0)-(3,0) followed by
            ' (3,0)-(3,4) gives lengths 3, 4 and 5, a cosine of 0, and an angle of PI/2. The angle
            ' is stored as the current segment's start angle and the previous segment's end angle.
            If oAirSpaceCompSegments(nCompIndex).Seg.SegmentType = SegmentTypes.ltLine And _
            clsCompSegmentA.Seg.SegmentType = SegmentTypes.ltLine Then
                oAdjLineSeg(0) = clsCompSegmentA.Seg
                oAdjLineSeg(1) = oAirSpaceCompSegments(nCompIndex).LineSeg

                'Lengths
                dLen1 = Math.Sqrt((oAdjLineSeg(0).StartX - oAdjLineSeg(0).EndX) ^ 2 + _
                (oAdjLineSeg(0).StartY - oAdjLineSeg(0).EndY) ^ 2)
                dLen2 = Math.Sqrt((oAdjLineSeg(1).StartX - oAdjLineSeg(1).EndX) ^ 2 + _
                (oAdjLineSeg(1).StartY - oAdjLineSeg(1).EndY) ^ 2)
                dLen3 = Math.Sqrt((oAdjLineSeg(0).StartX - oAdjLineSeg(1).EndX) ^ 2 + _
                (oAdjLineSeg(0).StartY - oAdjLineSeg(1).EndY) ^ 2)

                dCompAngle = Math.Acos((dLen1 ^ 2 + dLen2 ^ 2 - dLen3 ^ 2) / (2 * dLen1 * dLen2))

                oAirSpaceCompSegments(nCompIndex).JoineryStartAngle = dCompAngle
                oAirSpaceCompSegments(nLowerIndex).JoineryEndAngle = dCompAngle

            ElseIf oAirSpaceCompSegments(nCompIndex).Seg.SegmentType = SegmentTypes.ltLine Or clsCompSegmentA.Seg.SegmentType = SegmentTypes.ltLine Then


                If oAirSpaceCompSegments(nCompIndex).Seg.SegmentType = SegmentTypes.ltArc Then
                    oAdjRadSeg(0) = oAirSpaceCompSegments(nCompIndex).Seg
                    oAdjLineSeg(0) = clsCompSegmentA.Seg
                Else
                    oAdjRadSeg(0) = clsCompSegmentA.Seg
                    oAdjLineSeg(0) = oAirSpaceCompSegments(nCompIndex).Seg
                End If

                dLen1 = Math.Sqrt((oAdjLineSeg(0).StartX - oAdjLineSeg(0).EndX) ^ 2 + _
                (oAdjLineSeg(0).StartY - oAdjLineSeg(0).EndY) ^ 2)

                ' When the arc comes second, the joint is the line's end, so dLen2 runs from the
                ' centre to the line's end. In the other case the joint is the line's start, and
                ' the PI/2 adjustment is mirrored.
                If oAirSpaceCompSegments(nCompIndex).Seg.SegmentType = SegmentTypes.ltArc Then
                    dLen2 = Math.Sqrt((oAdjRadSeg(0).centerX - oAdjLineSeg(0).EndX) ^ 2 + _
                    (oAdjRadSeg(0).centerY - oAdjLineSeg(0).EndY) ^ 2)
                    dLen3 = Math.Sqrt((oAdjRadSeg(0).centerX - oAdjLineSeg(0).StartX) ^ 2 + _
                    (oAdjRadSeg(0).centerY - oAdjLineSeg(0).StartY) ^ 2)

                    dCompAngle = Math.Acos((dLen1 ^ 2 + dLen2 ^ 2 - dLen3 ^ 2) / (2 * dLen1 * dLen2))

                    dAngle = GetAngle(oAdjRadSeg(0).centerX, oAdjRadSeg(0).centerY, oAdjLineSeg(0).EndX, oAdjLineSeg(0).EndY)
                    If dAngle > PI / 2 Then
                        dCompAngle = PI / 2 + dCompAngle
                    Else
                        dCompAngle = PI / 2 - dCompAngle
                    End If

                Else
                    dLen2 = Math.Sqrt((oAdjRadSeg(0).centerX - oAdjLineSeg(0).StartX) ^ 2 + _
                    (oAdjRadSeg(0).centerY - oAdjLineSeg(0).StartY) ^ 2)
                    dLen3 = Math.Sqrt((oAdjRadSeg(0).centerX - oAdjLineSeg(0).EndX) ^ 2 + _
                    (oAdjRadSeg(0).centerY - oAdjLineSeg(0).EndY) ^ 2)

                    dCompAngle = Math.Acos((dLen1 ^ 2 + dLen2 ^ 2 - dLen3 ^ 2) / (2 * dLen1 * dLen2))

                    dAngle = GetAngle(oAdjRadSeg(0).centerX, oAdjRadSeg(0).centerY, oAdjLineSeg(0).StartX, oAdjLineSeg(0).StartY)
                    If dAngle > PI / 2 Then
                        dCompAngle = PI / 2 - dCompAngle
                    Else
                        dCompAngle = PI / 2 + dCompAngle
                    End If

                End If

                oAirSpaceCompSegments(nCompIndex).JoineryStartAngle = dCompAngle
                oAirSpaceCompSegments(nLowerIndex).JoineryEndAngle = dCompAngle


            End If

        Next

        ' A single generic side offset and thickness is copied to both left and right sides, but
        ' only when neither side has its own offset.
        If CS.SideO <> 0 And CS.LeftSideO = 0 And CS.RightSideO = 0 Then
            CS.LeftSideO = CS.SideO
            CS.RightSideO = CS.SideO
            CS.LeftSideT = CS.SideT
            CS.RightSideT = CS.SideT
        End If

        For nCompIndex = 0 To UBound(oAirSpaceCompSegments)


            clsCompSegmentB = oAirSpaceCompSegments(nCompIndex)


            If nCompIndex = 0 Then
                clsCompSegmentA = oAirSpaceCompSegments(UBound(oAirSpaceCompSegments))
            Else
                clsCompSegmentA = oAirSpaceCompSegments(nCompIndex - 1)
            End If

            ' The two settings are passed in swapped order at the start and end joins. This is
            ' because the current segment is the second argument of GetConnectionLoc at the start
            ' join and the first argument at the end join.
            sBarSettings = GetSettings(clsCompSegmentB, clsCompSegmentA, CS, False)
            ptPoint = GetConnectionLoc(clsCompSegmentA, clsCompSegmentB, sBarSettings(1), sBarSettings(0))
            clsCompSegmentB.StartPoint = ptPoint

            ' For arcs, the start point's angle about the centre is stored in RadiusEndAngle, and
            ' the end point's angle is stored in RadiusStartAngle below.
            If clsCompSegmentB.Seg.SegmentType = SegmentTypes.ltArc Then
                PriorStartAngle = GetAngle(clsCompSegmentB.RadSeg.centerX, clsCompSegmentB.RadSeg.centerY, ptPoint.X, ptPoint.Y)
                clsCompSegmentB.RadiusEndAngle = PriorStartAngle
            End If

            If nCompIndex = UBound(oAirSpaceCompSegments) Then
                clsCompSegmentA = oAirSpaceCompSegments(0)
            Else
                clsCompSegmentA = oAirSpaceCompSegments(nCompIndex + 1)
            End If

            sBarSettings = GetSettings(clsCompSegmentB, clsCompSegmentA, CS, True)
            ptPoint = GetConnectionLoc(clsCompSegmentB, clsCompSegmentA, sBarSettings(0), sBarSettings(1))
            clsCompSegmentB.EndPoint = ptPoint

            If clsCompSegmentB.Seg.SegmentType = SegmentTypes.ltArc Then
                NextStartAngle = GetAngle(clsCompSegmentB.RadSeg.centerX, clsCompSegmentB.RadSeg.centerY, ptPoint.X, ptPoint.Y)
                clsCompSegmentB.RadiusStartAngle = NextStartAngle

                ' A 10-degree tolerance widens the quadrant tests around 0, 2*PI, PI/2 and 3*PI/2.
                OffsetAngle = 10.0 / 180 * PI

                ' When the angle order agrees with the arc's direction, the sweep is normally the
                ' plain difference. If RadiusEndAngle is in the fourth quadrant and
                ' RadiusStartAngle in the first, the arc crosses zero instead. For example, 5.8
                ' and 0.3 give 2*PI - 5.8 + 0.3, about 0.78.
                If (clsCompSegmentB.RadiusEndAngle > clsCompSegmentB.RadiusStartAngle And clsCompSegmentB.RadSeg.EndAngle > 0) Or _
                   (clsCompSegmentB.RadiusEndAngle < clsCompSegmentB.RadiusStartAngle And clsCompSegmentB.RadSeg.EndAngle <= 0) Then
                    If clsCompSegmentB.RadiusEndAngle > PI * 3 / 2 And clsCompSegmentB.RadiusEndAngle < 2 * PI And _
                        clsCompSegmentB.RadiusStartAngle > 0 And clsCompSegmentB.RadiusStartAngle < PI / 2 Then
                        clsCompSegmentB.RadiusSweepAngle = 2 * PI - clsCompSegmentB.RadiusEndAngle + clsCompSegmentB.RadiusStartAngle
                    Else
                        clsCompSegmentB.RadiusSweepAngle = clsCompSegmentB.RadiusEndAngle - clsCompSegmentB.RadiusStartAngle
                    End If
                Else
                    ' When the order disagrees with the direction, each wrap case is handled
                    ' separately. For example, a start of 6.0 with an end of 0.2 gives about 0.48.
                    ' The mirrored wrap gives a negative sweep. A negative arc whose start is
                    ' below its end gets the negative complement, and any other case gets the
                    ' positive complement.
                    If clsCompSegmentB.RadiusStartAngle >= (3 * PI / 2 - OffsetAngle) And clsCompSegmentB.RadiusStartAngle <= (2 * PI + OffsetAngle) And _
                        clsCompSegmentB.RadiusEndAngle >= (0 - OffsetAngle) And clsCompSegmentB.RadiusEndAngle <= (PI / 2 + OffsetAngle) Then

                        clsCompSegmentB.RadiusSweepAngle = 2 * PI - clsCompSegmentB.RadiusStartAngle + clsCompSegmentB.RadiusEndAngle
                    ElseIf clsCompSegmentB.RadiusEndAngle >= (3 * PI / 2 - OffsetAngle) And clsCompSegmentB.RadiusEndAngle <= (2 * PI + OffsetAngle) And _
                        clsCompSegmentB.RadiusStartAngle >= (0 - OffsetAngle) And clsCompSegmentB.RadiusStartAngle <= (PI / 2 + OffsetAngle) Then

                        clsCompSegmentB.RadiusSweepAngle = clsCompSegmentB.RadiusEndAngle - (2 * PI) - clsCompSegmentB.RadiusStartAngle
                    ElseIf clsCompSegmentB.RadSeg.EndAngle < 0 And clsCompSegmentB.RadiusStartAngle < clsCompSegmentB.RadiusEndAngle Then

                        clsCompSegmentB.RadiusSweepAngle = -(2 * PI - (clsCompSegmentB.RadiusEndAngle - clsCompSegmentB.RadiusStartAngle))
                    Else
                        clsCompSegmentB.RadiusSweepAngle = 2 * PI - (clsCompSegmentB.RadiusStartAngle - clsCompSegmentB.RadiusEndAngle)
                    End If
                End If

                ' A zero sweep is replaced by 359.75 degrees, so the arc gets a near-full-circle
                ' length instead of a zero length that the CompLength > 0 filter would drop.
                If clsCompSegmentB.RadiusSweepAngle = 0 Then
                    clsCompSegmentB.RadiusSweepAngle = 2 * PI - 0.25 / 180 * PI 'set to 359.75 degrees
                End If
            End If

            If clsCompSegmentB.Seg.SegmentType = SegmentTypes.ltLine Then
                ' A line's length is the distance between its offset start and end points,
                ' projected onto the original line's direction. For example, points 10 apart whose
                ' direction differs from the line by 0.1 rad give 10 * cos(0.1), about 9.95.
                dCompAngle = GetAngle(clsCompSegmentB.LineSeg)

                dLen1 = Math.Sqrt((clsCompSegmentB.EndPoint.X - clsCompSegmentB.StartPoint.X) ^ 2 + _
                    (clsCompSegmentB.EndPoint.Y - clsCompSegmentB.StartPoint.Y) ^ 2)

                dAngle = Math.Abs(GetAngle(clsCompSegmentB.StartPoint.X, clsCompSegmentB.StartPoint.Y, clsCompSegmentB.EndPoint.X, clsCompSegmentB.EndPoint.Y) - dCompAngle)
                clsCompSegmentB.CompLength = dLen1 * Math.Cos(dAngle)
            Else
                Dim sweepAngle As Double = clsCompSegmentB.RadiusSweepAngle

                ' An arc's length is |OSRadius * sweep|. It is positive when the sweep's sign
                ' agrees with the arc's EndAngle and negative otherwise, so disagreeing arcs are
                ' removed by the later filter. For example, OSRadius 21.25 with a sweep of 1.0
                ' gives 21.25.
                If (clsCompSegmentB.RadSeg.EndAngle < 0 And sweepAngle < 0) Or (clsCompSegmentB.RadSeg.EndAngle >= 0 And sweepAngle >= 0) Then
                    clsCompSegmentB.CompLength = Math.Abs(clsCompSegmentB.OSRadius * sweepAngle)
                Else
                    clsCompSegmentB.CompLength = -Math.Abs(clsCompSegmentB.OSRadius * sweepAngle)
                End If

                clsCompSegmentB.RadiusBox = GetArcWidthHeight(clsCompSegmentB.RadSeg.centerX, clsCompSegmentB.RadSeg.centerY, clsCompSegmentB.OSRadius, clsCompSegmentB.RadiusStartAngle, sweepAngle)
            End If

            ' clsCompSegmentB is a value copy, so the updated element must be written back into
            ' the array.
            oAirSpaceCompSegments(nCompIndex) = clsCompSegmentB

        Next

        'Checks and sets line segments to a head cut or side cut rectangular shape
        For nCompIndex = 0 To UBound(oAirSpaceCompSegments)
            ' A Head line whose X ends lie within 1/32 of each other is treated as vertical. It
            ' becomes LeftSide when Y increases from start to end and RightSide otherwise. Arcs
            ' with no orientation become Head. This runs after the lengths are computed, so it
            ' only changes the orientation that is returned.
            If oAirSpaceCompSegments(nCompIndex).Seg.SegmentType = SegmentTypes.ltLine Then
                If oAirSpaceCompSegments(nCompIndex).Orientation = CSOrientation.Head Then
                    If oAirSpaceCompSegments(nCompIndex).LineSeg.StartX + 0.03125F > oAirSpaceCompSegments(nCompIndex).LineSeg.EndX And _
                    oAirSpaceCompSegments(nCompIndex).LineSeg.StartX - 0.03125F < oAirSpaceCompSegments(nCompIndex).LineSeg.EndX Then
                        If oAirSpaceCompSegments(nCompIndex).LineSeg.StartY < oAirSpaceCompSegments(nCompIndex).LineSeg.EndY Then
                            oAirSpaceCompSegments(nCompIndex).Orientation = CSOrientation.LeftSide
                        Else
                            oAirSpaceCompSegments(nCompIndex).Orientation = CSOrientation.RightSide
                        End If
                    End If
                End If
            ElseIf oAirSpaceCompSegments(nCompIndex).Seg.SegmentType = SegmentTypes.ltArc Then
                If oAirSpaceCompSegments(nCompIndex).Orientation = CSOrientation.None Then
                    oAirSpaceCompSegments(nCompIndex).Orientation = CSOrientation.Head
                End If
            End If
        Next


        For nCompIndex = 0 To UBound(oAirSpaceCompSegments)

            ' Segments with a positive OSRadius contribute their arc box, and all other segments
            ' contribute their offset start and end points. Index 0 seeds the running extremes,
            ' and every segment then widens them.
            If oAirSpaceCompSegments(nCompIndex).OSRadius > 0 Then
                xMin = oAirSpaceCompSegments(nCompIndex).RadiusBox.StartPoint.X
                yMin = oAirSpaceCompSegments(nCompIndex).RadiusBox.StartPoint.Y

                xMax = oAirSpaceCompSegments(nCompIndex).RadiusBox.EndPoint.X
                yMax = oAirSpaceCompSegments(nCompIndex).RadiusBox.EndPoint.Y
            Else
                xMin = oAirSpaceCompSegments(nCompIndex).StartPoint.X
                yMin = oAirSpaceCompSegments(nCompIndex).StartPoint.Y

                xMax = oAirSpaceCompSegments(nCompIndex).EndPoint.X
                yMax = oAirSpaceCompSegments(nCompIndex).EndPoint.Y

            End If

            If (nCompIndex = 0) Then
                xStart = xMin
                yStart = yMin
                xEnd = xMax
                yEnd = yMax
            End If
            If xStart > xMin Then
                xStart = xMin
            End If
            If xStart > xMax Then
                xStart = xMax
            End If
            If yEnd < yMin Then
                yEnd = yMin
            End If
            If yEnd < yMax Then
                yEnd = yMax
            End If
            If xEnd < xMin Then
                xEnd = xMin
            End If
            If xEnd < xMax Then
                xEnd = xMax
            End If
            If yStart > yMin Then
                yStart = yMin
            End If
            If yStart > yMax Then
                yStart = yMax
            End If

        Next

        bLegendOK = False
        ' The flag becomes True only when the array holds at least one segment.
        For nCompIndex = 0 To UBound(oAirSpaceCompSegments)

            bLegendOK = True
        Next

        ' The overall box is stored only on the first element. For example, X extremes of 2 and 38
        ' give OAStartX 2 and OAWidth 36.
        If bLegendOK = True Then
            oAirSpaceCompSegments(0).OAStartX = xStart
            oAirSpaceCompSegments(0).OAStartY = yStart
            oAirSpaceCompSegments(0).OAWidth = (xEnd - xStart)
            oAirSpaceCompSegments(0).OAHeight = (yEnd - yStart)
        End If

        ' Only segments with a strictly positive length are kept. Zero and negative lengths,
        ' including arcs whose sweep disagrees with their direction, are dropped.
        ReDim ArraySeg(0)

        ctr = 0
        For nCompIndex = 0 To UBound(oAirSpaceCompSegments)
            If oAirSpaceCompSegments(nCompIndex).CompLength > 0 Then
                ReDim Preserve ArraySeg(ctr)
                ArraySeg(ctr) = oAirSpaceCompSegments(nCompIndex)
                ctr = ctr + 1
            End If
        Next

        ' When some segments were dropped and at least two remain, the whole calculation runs
        ' again on the survivors. The survivors are copied, trimmed and rejoined with their new
        ' neighbours. When one or none remain, the unfiltered array from this pass is returned
        ' instead.
        If UBound(oAirSpaceCompSegments) <> UBound(ArraySeg) AndAlso UBound(ArraySeg) > 0 Then
            oAirSpaceCompSegments = CalcCompLengths(ArraySeg, CS)
        End If

        Return oAirSpaceCompSegments

    End Function

#End Region

#Region "Gothic 2 Line Additional functions"

    'replicates function used when calculating a rectangular point shape bar.
    Private Function GetArcWidthHeight(ByVal CenterX As Single, ByVal CenterY As Single, ByVal Radius As Single, ByVal StartAngle As Double, ByVal ArcAngle As Double) As RadiusBox

        ' Returns the arc's bounding box: StartPoint holds the minimum X and Y, and EndPoint holds
        ' the maximum X and Y. Each extreme is the full radius when the arc passes the matching
        ' axis angle. Otherwise it is found from the cosine of the angular distance between the
        ' nearest arc end and that axis angle.
        Dim xMin As Double
        Dim yMin As Double
        Dim xMax As Double
        Dim yMax As Double
        Dim EndAngle As Double
        Dim thisAngle As Double
        Dim thisAngle1 As Double
        Dim minAngle As Double

        Dim ptPoint As Point

        Dim ArcBox As RadiusBox

        'mathematical equations, 
        'Determines the direction ot sweep angle if positive then go CCW
        'otherwise if negative then go CW as specified from the geometry class.
        If ArcAngle < 0 Then
            ' A negative sweep is turned into a positive one by moving the start back. For
            ' example, a start of 1.0 with a sweep of -0.5 becomes a start of 0.5 with a sweep of
            ' 0.5, ending at 1.0.
            StartAngle = StartAngle + ArcAngle
            ArcAngle = Math.Abs(ArcAngle)

        End If

        EndAngle = StartAngle + ArcAngle

        ' The start is brought into the range 0 to 2*PI. An end more than one degree past 2*PI is
        ' wrapped, which leaves it below the start and marks the arc as crossing zero; a smaller
        ' overshoot is clamped to 2*PI. For example, a start of 5.5 with a sweep of 1.5 gives an
        ' end of about 0.72.
        If StartAngle < 0 Then
            StartAngle = 2 * PI + StartAngle
        End If
        If EndAngle > 2 * PI Then
            If EndAngle > 2 * PI + PI / 180 Then
                EndAngle -= 2 * PI
            Else
                EndAngle = 2 * PI
            End If
        End If

        ' An arc through PI, also a wrapped one, reaches CenterX - Radius. Otherwise the leftmost
        ' point is the end nearer to PI.
        If (StartAngle <= PI And EndAngle >= PI) Or (EndAngle < StartAngle And (StartAngle <= PI Or EndAngle >= PI)) Then
            xMin = CenterX - Radius
        Else
            ' For example, with the centre at X 0, radius 10, start 0.2 and end 1.0, the end is
            ' nearer to PI (2.14 away) and xMin = -10 * cos(2.14), about 5.40, which is 10 *
            ' cos(1.0).
            thisAngle1 = Math.Abs(PI - StartAngle)
            thisAngle = Math.Abs(PI - EndAngle)
            If thisAngle1 < thisAngle Then
                minAngle = thisAngle1
            Else
                minAngle = thisAngle
            End If
            xMin = CenterX - Radius * Math.Cos(minAngle)
        End If


        ' A wrapped arc passes angle zero and reaches CenterX + Radius.
        If StartAngle >= EndAngle Then
            xMax = CenterX + Radius
        Else
            ' Angles above PI are folded to their distance from 2*PI, so each value is the end's
            ' distance from angle zero. For the same 0.2 to 1.0 arc, xMax = 10 * cos(0.2), about
            ' 9.80.
            If StartAngle > PI Then
                thisAngle1 = (2 * PI) - StartAngle
            Else
                thisAngle1 = StartAngle
            End If
            If EndAngle > PI Then
                thisAngle = (2 * PI) - EndAngle
            Else
                thisAngle = EndAngle
            End If
            If thisAngle1 < thisAngle Then
                minAngle = thisAngle1
            Else
                minAngle = thisAngle
            End If
            xMax = CenterX + Radius * Math.Cos(minAngle)
        End If

        ' The arc reaches CenterY - Radius when it passes 3*PI/2, including wrapped arcs. For the
        ' 0.2 to 1.0 arc, the distances are 1.77 and 2.57, giving yMin = -10 * cos(1.77), about
        ' 1.99, which is 10 * sin(0.2).
        If (StartAngle <= (PI * 3 / 2) And (EndAngle > (PI * 3 / 2) Or EndAngle < StartAngle)) Or (EndAngle < StartAngle And EndAngle >= (PI * 3 / 2)) Then
            yMin = CenterY - Radius
        Else
            If StartAngle < PI / 2 Then
                thisAngle1 = PI / 2 + StartAngle
            ElseIf StartAngle > (PI * 3 / 2) Then
                thisAngle1 = StartAngle - (PI * 3 / 2)
            Else
                thisAngle1 = 2 * PI - (StartAngle - PI / 2)
            End If
            If EndAngle < PI / 2 Then
                thisAngle = PI / 2 + EndAngle
            ElseIf EndAngle > (PI * 3 / 2) Then
                thisAngle = EndAngle - (PI * 3 / 2)
            Else
                thisAngle = (PI * 3 / 2) - EndAngle
            End If
            If thisAngle1 < thisAngle Then
                minAngle = thisAngle1
            Else
                minAngle = thisAngle
            End If
            yMin = CenterY - Radius * Math.Cos(minAngle)
        End If

        ' The arc reaches CenterY + Radius when it passes PI/2, including wrapped arcs. For the
        ' 0.2 to 1.0 arc, the end's distance of 0.57 is the smaller, giving yMax = 10 * cos(0.57),
        ' about 8.41.
        If (StartAngle <= PI / 2 And EndAngle >= PI / 2) Or (StartAngle > EndAngle And (StartAngle <= PI / 2 Or EndAngle >= PI / 2)) Then
            yMax = CenterY + Radius
        Else
            If StartAngle <= PI / 2 Then
                thisAngle1 = PI / 2 - StartAngle
            ElseIf StartAngle >= (PI * 3 / 2) Then
                thisAngle1 = 2 * PI + (PI / 2) - StartAngle
            Else
                thisAngle1 = StartAngle - PI / 2
            End If
            If EndAngle <= PI / 2 Then
                thisAngle = PI / 2 - EndAngle
            ElseIf EndAngle >= (PI * 3 / 2) Then
                thisAngle = 2 * PI + (PI / 2) - EndAngle
            Else
                thisAngle = EndAngle - PI / 2
            End If
            If thisAngle1 < thisAngle Then
                minAngle = thisAngle1
            Else
                minAngle = thisAngle
            End If
            yMax = CenterY + Radius * Math.Cos(minAngle)
        End If

        ' CalcCompLengths reads StartPoint as the minimum corner and EndPoint as the maximum
        ' corner when it builds the overall box.
        ptPoint = New Point()
        ptPoint.X = xMin
        ptPoint.Y = yMin
        ArcBox.StartPoint = ptPoint

        ptPoint = New Point()
        ptPoint.X = xMax
        ptPoint.Y = yMax
        ArcBox.EndPoint = ptPoint

        Return ArcBox
    End Function

#End Region

#End Region

End Class
