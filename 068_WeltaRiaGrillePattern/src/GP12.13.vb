' Builds gothic grille bars for a glass opening, and computes compensation lengths for an outline
' made of line and arc segments. The two GetGothicGrilleBar overloads ask several Glass objects
' for the same bar layout at different thicknesses, then merge the results by index into one list,
' so every source must return its bars in the same order and count. CalcCompLengths copies the
' outline and drops side segments whose neighbour connections have no defined point. It then
' derives joint angles, connection points, arc sweeps, lengths and an overall box, and calls
' itself again while segments with non-positive length are removed. GetArcWidthHeight supplies the
' arc box it needs.
Imports System.Math
Partial Public Class GP12
    Inherits clsGrillePattern

#Region " Grilles "
    ''' <summary>
    ''' Builds the base bars from oGlass at barThickness and overlays data from other glass outlines
    ''' by index, each merge happening only when both lists have the same count. Internal segments
    ''' come from a second call at InternalBarThickness, and unlike the overload that takes a line
    ''' bar, this one copies them even when a bar's list is empty. The surround glass then replaces
    ''' the visible segments and draw endpoints, the spacer glass may replace the internal segments,
    ''' and the exterior grille settings fill the air space segments.
    ''' </summary>
    Public Function GetGothicGrilleBar(ByVal pointX As Single, ByVal pointY As Single, ByVal centerX As Single, ByVal centerY As Single, ByVal barThickness As Single, ByVal dDirection As Glass.Direction, ByVal gType As Glass.Gothic, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, ByRef JoineryType As GP12.JoineryInfo) As GrilleBarList
        Dim i As Integer
        Dim oBar As GrilleBar
        Dim oBars As GrilleBarList
        Dim oBarsNOAS As GrilleBarList
        Dim oBars2 As GrilleBarList
        Dim startRad As Double
        Dim endRad As Double

        ' A positive InternalBarThickness makes oGlass run a second time at that thickness; the
        ' two lists are matched by index, so the copy is skipped entirely when their counts
        ' differ.
        If JoineryType.InternalBarThickness > 0 Then
            oBars = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, dDirection, gType)
            oBars2 = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.InternalBarThickness, dDirection, gType)
            If oBars.Count = oBars2.Count Then
                For i = 0 To oBars2.Count - 1
                    oBars.Item(i).GrilleBarSegmentsInternal = oBars2.Item(i).GrilleBarSegments
                Next
            End If
        Else
            oBars = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, dDirection, gType)
        End If
        ' Surround glass output wins over oGlass for the visible segments and the draw start and
        ' end points, but only for bars that came back with segments, so bars left empty keep the
        ' oGlass values.
        If Not oSurroundGlass Is Nothing Then
            oBarsNOAS = oSurroundGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, dDirection, gType)
            If oBars.Count = oBarsNOAS.Count Then
                For i = 0 To oBarsNOAS.Count - 1
                    If oBarsNOAS.Item(i).GrilleBarSegments.Count > 0 Then
                        oBars.Item(i).GrilleBarSegments = oBarsNOAS.Item(i).GrilleBarSegments
                        oBars.Item(i).DrawStartY = oBarsNOAS.Item(i).DrawStartY
                        oBars.Item(i).DrawEndY = oBarsNOAS.Item(i).DrawEndY
                        oBars.Item(i).DrawStartX = oBarsNOAS.Item(i).DrawStartX
                        oBars.Item(i).DrawEndX = oBarsNOAS.Item(i).DrawEndX
                    End If
                Next
            End If
        End If

        ' Runs only with a positive internal thickness and the inside-spacer flag set; it
        ' overrides the internal segments set above, again skipping bars the spacer glass left
        ' empty.
        If JoineryType.InternalBarThickness > 0 And JoineryType.InternalDrawn2InsideSpacer = True Then
            If Not oSpacerGlass Is Nothing Then
                oBarsNOAS = oSpacerGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.InternalBarThickness, dDirection, gType)
                If oBars.Count = oBarsNOAS.Count Then
                    For i = 0 To oBarsNOAS.Count - 1
                        If oBarsNOAS.Item(i).GrilleBarSegments.Count > 0 Then
                            oBars.Item(i).GrilleBarSegmentsInternal = oBarsNOAS.Item(i).GrilleBarSegments
                        End If
                    Next
                End If
            End If
        End If


        ' Air space segments use the exterior grille bar thickness; the exterior grille glass is
        ' their source only when cut length drawing is on and that glass exists, otherwise oGlass
        ' supplies them.
        If JoineryType.ExteriorGrilles.DrawGrilleBars = True Then
            If JoineryType.ExteriorGrilles.DrawToCutLength = True And JoineryType.ExteriorGrilles.Glass IsNot Nothing Then
                oBarsNOAS = JoineryType.ExteriorGrilles.Glass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.ExteriorGrilles.BarThickness, dDirection, gType)
            Else
                oBarsNOAS = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.ExteriorGrilles.BarThickness, dDirection, gType)
            End If
            If oBars.Count = oBarsNOAS.Count Then
                For i = 0 To oBarsNOAS.Count - 1
                    If oBarsNOAS.Item(i).GrilleBarSegments.Count > 0 Then
                        oBars.Item(i).GrilleBarSegmentsAirSpace = oBarsNOAS.Item(i).GrilleBarSegments
                    End If
                Next
            End If
        End If

        ' Angles are taken from each bar's own centre to its draw points, which are final only
        ' after the surround merge above. StartRad keeps the start angle while EndRad stores end
        ' minus start, a sweep rather than an absolute angle; for example, 0.5 and 2.0 radians
        ' give StartRad 0.5 and EndRad 1.5.
        For Each oBar In oBars
            startRad = GetAngle(oBar.CenterX, oBar.CenterY, oBar.DrawStartX, oBar.DrawStartY)
            endRad = GetAngle(oBar.CenterX, oBar.CenterY, oBar.DrawEndX, oBar.DrawEndY)
            oBar.StartRad = startRad
            oBar.EndRad = endRad - startRad
        Next

        Return oBars
    End Function
    ''' <summary>
    ''' Same merge as the overload above, with sprLineBar passed to every Glass call alongside
    ''' direction and gothic type. Here the internal segments from the second oGlass call are copied
    ''' only for bars that returned segments.
    ''' </summary>
    Public Function GetGothicGrilleBar(ByVal pointX As Single, ByVal pointY As Single, ByVal centerX As Single, ByVal centerY As Single, ByVal barThickness As Single, ByRef dDirection As Glass.Direction, ByRef gType As Glass.Gothic, ByRef sprLineBar As LineSegment, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, ByRef JoineryType As GP12.JoineryInfo) As GrilleBarList
        Dim i As Integer
        Dim oBar As GrilleBar
        Dim oBars As GrilleBarList
        Dim oBarsNOAS As GrilleBarList
        Dim oBars2 As GrilleBarList
        Dim startRad As Double
        Dim endRad As Double
        'determine type of bar
        If JoineryType.InternalBarThickness > 0 Then
            oBars = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, dDirection, gType, sprLineBar)
            oBars2 = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.InternalBarThickness, dDirection, gType, sprLineBar)
            If oBars.Count = oBars2.Count Then
                For i = 0 To oBars2.Count - 1
                    If oBars2.Item(i).GrilleBarSegments.Count > 0 Then
                        oBars.Item(i).GrilleBarSegmentsInternal = oBars2.Item(i).GrilleBarSegments
                    End If
                Next
            End If
        Else
            oBars = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, dDirection, gType, sprLineBar)
        End If
        If Not oSurroundGlass Is Nothing Then
            oBarsNOAS = oSurroundGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, dDirection, gType, sprLineBar)
            If oBars.Count = oBarsNOAS.Count Then
                For i = 0 To oBarsNOAS.Count - 1
                    If oBarsNOAS.Item(i).GrilleBarSegments.Count > 0 Then
                        oBars.Item(i).GrilleBarSegments = oBarsNOAS.Item(i).GrilleBarSegments
                        oBars.Item(i).DrawStartY = oBarsNOAS.Item(i).DrawStartY
                        oBars.Item(i).DrawEndY = oBarsNOAS.Item(i).DrawEndY
                        oBars.Item(i).DrawStartX = oBarsNOAS.Item(i).DrawStartX
                        oBars.Item(i).DrawEndX = oBarsNOAS.Item(i).DrawEndX
                    End If
                Next
            End If
        End If

        If JoineryType.InternalBarThickness > 0 And JoineryType.InternalDrawn2InsideSpacer = True Then
            If Not oSpacerGlass Is Nothing Then
                oBarsNOAS = oSpacerGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.InternalBarThickness, dDirection, gType, sprLineBar)
                If oBars.Count = oBarsNOAS.Count Then
                    For i = 0 To oBarsNOAS.Count - 1
                        If oBarsNOAS.Item(i).GrilleBarSegments.Count > 0 Then
                            oBars.Item(i).GrilleBarSegmentsInternal = oBarsNOAS.Item(i).GrilleBarSegments
                        End If
                    Next
                End If
            End If
        End If

        If JoineryType.ExteriorGrilles.DrawGrilleBars = True Then
            If JoineryType.ExteriorGrilles.DrawToCutLength = True And JoineryType.ExteriorGrilles.Glass IsNot Nothing Then
                oBarsNOAS = JoineryType.ExteriorGrilles.Glass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.ExteriorGrilles.BarThickness, dDirection, gType, sprLineBar)
            Else
                oBarsNOAS = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.ExteriorGrilles.BarThickness, dDirection, gType, sprLineBar)
            End If
            If oBars.Count = oBarsNOAS.Count Then
                For i = 0 To oBarsNOAS.Count - 1
                    If oBarsNOAS.Item(i).GrilleBarSegments.Count > 0 Then
                        oBars.Item(i).GrilleBarSegmentsAirSpace = oBarsNOAS.Item(i).GrilleBarSegments
                    End If
                Next
            End If
        End If
        ' As in the other overload, EndRad holds the sweep from the start angle, not the end angle
        ' itself.
        For Each oBar In oBars
            startRad = GetAngle(oBar.CenterX, oBar.CenterY, oBar.DrawStartX, oBar.DrawStartY)
            endRad = GetAngle(oBar.CenterX, oBar.CenterY, oBar.DrawEndX, oBar.DrawEndY)
            oBar.StartRad = startRad
            oBar.EndRad = endRad - startRad
        Next

        Return oBars
    End Function
#End Region

#Region " Jobsite Compensation "
    ''' <summary>
    ''' Works on a copy of the outline, so the returned array holds new segment objects; the input
    ''' array is only touched to keep each element's Seg and its typed LineSeg or RadSeg pointing at
    ''' the same segment. CS is ByRef, so the side offset defaults filled in below change the
    ''' caller's settings too. Element 0 of the result carries the overall box.
    ''' </summary>
    Private Function CalcCompLengths(ByRef oCompSegs() As GP12.CompSegment, ByRef CS As GP12.CompSettings) As GP12.CompSegment()
        Dim LineSegs(1) As LineSegment
        Dim TempLineSeg As LineSegment
        Dim ConnectionLoc As Point
        Dim RadSegs(1) As RadiusSegment
        Dim b As Double
        Dim c As Double
        Dim a As Double
        Dim booSetting(1) As Single
        Dim TempRadSeg As RadiusSegment
        Dim oCS As GP12.CompSegment
        Dim oAdjCS As GP12.CompSegment
        Dim oCSArray() As GP12.CompSegment
        Dim oCompSegs2() As GP12.CompSegment
        Dim ComplinearIdx() As Integer
        Dim i, x, xStart As Integer
        Dim JAngle As Double
        Dim LineLength As Double
        Dim ComplinearLength As Double
        Dim ComplinearAngle As Double
        Dim OAStartX As Single
        Dim OAStartY As Single
        Dim OAEndX As Single
        Dim OAEndY As Single

        ' The copy has the same size as the input, and each element is filled from whichever of
        ' Seg, LineSeg or RadSeg the input has set, checked in that order.
        ReDim oCompSegs2(UBound(oCompSegs))

        'First Copy Compensation Segments into a new array
        For x = 0 To UBound(oCompSegs)
            oCompSegs2(x).Orientation = oCompSegs(x).Orientation
            ' The SegmentType of Seg decides whether it is rebuilt as a LineSegment or a
            ' RadiusSegment; anything that is not a line is treated as an arc.
            If Not (oCompSegs(x).Seg Is Nothing) Then
                If oCompSegs(x).Seg.SegmentType = SegmentTypes.Line Then
                    TempLineSeg = oCompSegs(x).Seg
                    oCompSegs2(x).LineSeg = New LineSegment(TempLineSeg.StartX, TempLineSeg.StartY, TempLineSeg.EndX, TempLineSeg.EndY)
                    oCompSegs2(x).Seg = oCompSegs2(x).LineSeg
                    oCompSegs(x).LineSeg = oCompSegs(x).Seg
                Else
                    TempRadSeg = oCompSegs(x).Seg
                    oCompSegs2(x).RadSeg = New RadiusSegment(TempRadSeg.Radius, TempRadSeg.CenterX, TempRadSeg.CenterY, TempRadSeg.StartAngle, TempRadSeg.EndAngle)
                    oCompSegs2(x).Seg = oCompSegs2(x).RadSeg
                    oCompSegs(x).RadSeg = oCompSegs(x).Seg
                End If
            ElseIf Not (oCompSegs(x).LineSeg Is Nothing) Then
                oCompSegs2(x).LineSeg = New LineSegment(oCompSegs(x).LineSeg.StartX, oCompSegs(x).LineSeg.StartY, oCompSegs(x).LineSeg.EndX, oCompSegs(x).LineSeg.EndY)
                oCompSegs2(x).Seg = oCompSegs2(x).LineSeg
                oCompSegs(x).Seg = oCompSegs(x).LineSeg
            ElseIf Not (oCompSegs(x).RadSeg Is Nothing) Then
                oCompSegs2(x).RadSeg = New RadiusSegment(oCompSegs(x).RadSeg.Radius, oCompSegs(x).RadSeg.CenterX, oCompSegs(x).RadSeg.CenterY, oCompSegs(x).RadSeg.StartAngle, oCompSegs(x).RadSeg.EndAngle)
                oCompSegs2(x).Seg = oCompSegs2(x).RadSeg
                oCompSegs(x).Seg = oCompSegs(x).RadSeg
            End If
        Next
        'Delete duplicates
        TrimSegments(oCompSegs2)

        ' xStart counts the recorded indices and is the next free slot in ComplinearIdx; it stays
        ' 0 when none are found, which skips the removal step.
        xStart = 0

        'This determines where the complinear segments are
        For i = 0 To UBound(oCompSegs2)
            ' Only left and right side segments are tested. Each is paired with its previous and
            ' next neighbour, wrapping around at both ends of the array, and is recorded when
            ' GetConnectionLoc with zero offsets returns a point with a NaN coordinate. A segment
            ' can be recorded twice, once for each neighbour.
            If oCompSegs2(i).Orientation = GP12.CSOrientation.LeftSide Or oCompSegs2(i).Orientation = GP12.CSOrientation.RightSide Then
                If i > 0 Then
                    ConnectionLoc = GetConnectionLoc(oCompSegs2(i - 1), oCompSegs2(i), 0, 0)
                Else
                    ConnectionLoc = GetConnectionLoc(oCompSegs2(UBound(oCompSegs2)), oCompSegs2(i), 0, 0)
                End If
                If Not (ConnectionLoc Is Nothing) AndAlso (Single.IsNaN(ConnectionLoc.X) Or Single.IsNaN(ConnectionLoc.Y)) Then
                    ReDim Preserve ComplinearIdx(xStart)
                    ComplinearIdx(xStart) = i
                    xStart = xStart + 1
                End If

                If i < UBound(oCompSegs2) Then
                    ConnectionLoc = GetConnectionLoc(oCompSegs2(i), oCompSegs2(i + 1), 0, 0)
                Else
                    ConnectionLoc = GetConnectionLoc(oCompSegs2(i), oCompSegs2(0), 0, 0)
                End If
                If Not (ConnectionLoc Is Nothing) AndAlso (Single.IsNaN(ConnectionLoc.X) Or Single.IsNaN(ConnectionLoc.Y)) Then
                    ReDim Preserve ComplinearIdx(xStart)
                    ComplinearIdx(xStart) = i
                    xStart = xStart + 1
                End If
            End If
        Next
        'This deletes the two complinear segments and the connecting ones
        ReDim oCSArray(0)
        x = 0
        ' Only the indices recorded above are left out; the neighbouring segments stay in the
        ' array.
        If xStart > 0 Then
            For i = 0 To UBound(oCompSegs2)
                Dim booFound As Boolean = True
                Dim j As Integer
                For j = 0 To UBound(ComplinearIdx)
                    If ComplinearIdx(j) = i Then
                        booFound = False
                    End If
                Next
                If booFound = True Then
                    ReDim Preserve oCSArray(x)
                    oCSArray(x) = oCompSegs2(i)
                    x = x + 1
                End If
            Next
            oCompSegs2 = oCSArray
        End If


        For i = 0 To UBound(oCompSegs2)
            ' Cut angles are reset to -1 on every pass, including recursive ones.
            oCompSegs2(i).StartCutAngle = -1
            oCompSegs2(i).EndCutAngle = -1
            If oCompSegs2(i).Seg.SegmentType = SegmentTypes.Line Then
                oCompSegs2(i).LineSeg = oCompSegs2(i).Seg
            Else
                oCompSegs2(i).RadSeg = oCompSegs2(i).Seg
                ' The sign of RadSeg.EndAngle picks the offset direction: with radius 20, HeadO 1
                ' and HeadT 0.5, a positive EndAngle gives OSRadius 21.5 and ISRadius 21,
                ' otherwise 18.5 and 19.
                If oCompSegs2(i).RadSeg.EndAngle > 0 Then
                    oCompSegs2(i).OSRadius = oCompSegs2(i).RadSeg.Radius + CS.HeadO + CS.HeadT
                    oCompSegs2(i).ISRadius = oCompSegs2(i).RadSeg.Radius + CS.HeadO
                Else
                    oCompSegs2(i).OSRadius = oCompSegs2(i).RadSeg.Radius - CS.HeadO - CS.HeadT
                    oCompSegs2(i).ISRadius = oCompSegs2(i).RadSeg.Radius - CS.HeadO
                End If
            End If
            ' The previous segment wraps, so segment 0 is joined to the last one; the joint angle
            ' is written as this segment's start angle and as the previous segment's end angle.
            If i = 0 Then
                x = UBound(oCompSegs2)
            Else
                x = i - 1
            End If
            oAdjCS = oCompSegs2(x)
            ' For two lines, the law of cosines is applied to the triangle formed by the previous
            ' line, this line and the span from the previous start to this end, which assumes the
            ' previous end meets this start. With (0,0)-(10,0) followed by (10,0)-(10,10), b and c
            ' are 10 and a is √200, so the cosine is 0 and JAngle is π/2.
            If oCompSegs2(i).Seg.SegmentType = SegmentTypes.Line And oAdjCS.Seg.SegmentType = SegmentTypes.Line Then
                LineSegs(0) = oAdjCS.Seg
                LineSegs(1) = oCompSegs2(i).LineSeg

                b = Sqrt((LineSegs(0).StartX - LineSegs(0).EndX) ^ 2 + (LineSegs(0).StartY - LineSegs(0).EndY) ^ 2)
                c = Sqrt((LineSegs(1).StartX - LineSegs(1).EndX) ^ 2 + (LineSegs(1).StartY - LineSegs(1).EndY) ^ 2)
                a = Sqrt((LineSegs(0).StartX - LineSegs(1).EndX) ^ 2 + (LineSegs(0).StartY - LineSegs(1).EndY) ^ 2)
                JAngle = Acos((b ^ 2 + c ^ 2 - a ^ 2) / (2 * b * c))
                oCompSegs2(i).JoineryStartAngle = JAngle
                oCompSegs2(x).JoineryEndAngle = JAngle
            ElseIf oCompSegs2(i).Seg.SegmentType = SegmentTypes.Line Or oAdjCS.Seg.SegmentType = SegmentTypes.Line Then
                If oCompSegs2(i).Seg.SegmentType = SegmentTypes.Radius Then
                    RadSegs(0) = oCompSegs2(i).Seg
                    LineSegs(0) = oAdjCS.Seg
                Else
                    RadSegs(0) = oAdjCS.Seg
                    LineSegs(0) = oCompSegs2(i).Seg
                End If
                b = Sqrt((LineSegs(0).StartX - LineSegs(0).EndX) ^ 2 + (LineSegs(0).StartY - LineSegs(0).EndY) ^ 2)
                If oCompSegs2(i).Seg.SegmentType = SegmentTypes.Radius Then
                    c = Sqrt((RadSegs(0).CenterX - LineSegs(0).EndX) ^ 2 + (RadSegs(0).CenterY - LineSegs(0).EndY) ^ 2)
                    a = Sqrt((RadSegs(0).CenterX - LineSegs(0).StartX) ^ 2 + (RadSegs(0).CenterY - LineSegs(0).StartY) ^ 2)
                    JAngle = Acos((b ^ 2 + c ^ 2 - a ^ 2) / (2 * b * c))
                    b = GetAngle(RadSegs(0).CenterX, RadSegs(0).CenterY, LineSegs(0).EndX, LineSegs(0).EndY)
                    If b > PI / 2 Then
                        JAngle = PI / 2 + JAngle
                    Else
                        JAngle = PI / 2 - JAngle
                    End If
                Else
                    c = Sqrt((RadSegs(0).CenterX - LineSegs(0).StartX) ^ 2 + (RadSegs(0).CenterY - LineSegs(0).StartY) ^ 2)
                    a = Sqrt((RadSegs(0).CenterX - LineSegs(0).EndX) ^ 2 + (RadSegs(0).CenterY - LineSegs(0).EndY) ^ 2)
                    JAngle = Acos((b ^ 2 + c ^ 2 - a ^ 2) / (2 * b * c))
                    b = GetAngle(RadSegs(0).CenterX, RadSegs(0).CenterY, LineSegs(0).StartX, LineSegs(0).StartY)
                    If b > PI / 2 Then
                        JAngle = PI / 2 - JAngle
                    Else
                        JAngle = PI / 2 + JAngle
                    End If
                End If
                oCompSegs2(i).JoineryStartAngle = JAngle
                oCompSegs2(x).JoineryEndAngle = JAngle
            End If
        Next

        ' When only the shared side offset is set, it is copied to both left and right together
        ' with SideT; a non-zero left or right offset prevents this.
        If CS.SideO <> 0 And CS.LeftSideO = 0 And CS.RightSideO = 0 Then
            CS.LeftSideO = CS.SideO
            CS.RightSideO = CS.SideO
            CS.LeftSideT = CS.SideT
            CS.RightSideT = CS.SideT
        End If


        ' Start and end points come from GetConnectionLoc with offsets from GetSettings, whose
        ' last argument is False for the joint with the previous segment and True for the joint
        ' with the next. booSetting(0) always goes with this segment and booSetting(1) with the
        ' neighbour, matching the argument order at each joint.
        For i = 0 To UBound(oCompSegs2)
            oCS = oCompSegs2(i)
            If i = 0 Then
                x = UBound(oCompSegs2)
            Else
                x = i - 1
            End If
            oAdjCS = oCompSegs2(x)
            booSetting = GetSettings(oCS, oAdjCS, CS, False)
            ConnectionLoc = GetConnectionLoc(oAdjCS, oCS, booSetting(1), booSetting(0))
            oCS.StartPoint = ConnectionLoc
            ' For an arc, the angle of the start connection is stored in RadiusEndAngle and the
            ' end connection's angle in RadiusStartAngle below; the sweep logic uses that pairing.
            If oCS.Seg.SegmentType = SegmentTypes.Radius Then
                a = GetAngle(oCS.RadSeg.CenterX, oCS.RadSeg.CenterY, ConnectionLoc.X, ConnectionLoc.Y)
                oCS.RadiusEndAngle = a
            End If

            If i = UBound(oCompSegs2) Then
                x = 0
            Else
                x = i + 1
            End If
            oAdjCS = oCompSegs2(x)
            booSetting = GetSettings(oCS, oAdjCS, CS, True)
            ConnectionLoc = GetConnectionLoc(oCS, oAdjCS, booSetting(0), booSetting(1))
            oCS.EndPoint = ConnectionLoc
            If oCS.Seg.SegmentType = SegmentTypes.Radius Then
                b = GetAngle(oCS.RadSeg.CenterX, oCS.RadSeg.CenterY, ConnectionLoc.X, ConnectionLoc.Y)
                oCS.RadiusStartAngle = b
                ' c is a tolerance of 2π/36, ten degrees, that widens the quadrant bounds when
                ' deciding whether the sweep is counted around the zero angle.
                c = 2 * PI / 36

                ' When the two angles are ordered the same way as the sign of RadSeg.EndAngle, the
                ' sweep is their plain difference. The exception is when RadiusEndAngle lies above
                ' the fixed threshold and below 2π while RadiusStartAngle lies between 0 and π/2;
                ' then the difference is taken around 2π.
                If (oCS.RadiusEndAngle > oCS.RadiusStartAngle And oCS.RadSeg.EndAngle > 0) Or (oCS.RadiusEndAngle < oCS.RadiusStartAngle And oCS.RadSeg.EndAngle <= 0) Then
                    If oCS.RadiusEndAngle > 4.71238898038469 And oCS.RadiusEndAngle < (2 * PI) And oCS.RadiusStartAngle > 0 And _
                         oCS.RadiusStartAngle < PI / 2 Then
                        oCS.RadiusSweepAngle = (2 * PI) - oCS.RadiusEndAngle + oCS.RadiusStartAngle
                    Else
                        oCS.RadiusSweepAngle = oCS.RadiusEndAngle - oCS.RadiusStartAngle
                    End If
                ElseIf oCS.RadiusStartAngle >= (3 * PI / 2) - c And oCS.RadiusStartAngle <= (2 * PI) + c And _
                    oCS.RadiusEndAngle >= 0 - c And oCS.RadiusEndAngle <= (PI / 2) + c Then
                    ' With a positive RadSeg.EndAngle, RadiusStartAngle 6.109 (350°) and
                    ' RadiusEndAngle 0.175 (10°) miss the first test and land here: (2π − 6.109) +
                    ' 0.175 gives about 0.349, twenty degrees.
                    oCS.RadiusSweepAngle = ((2 * PI) - oCS.RadiusStartAngle) + oCS.RadiusEndAngle
                ElseIf oCS.RadiusEndAngle >= (3 * PI / 2) - c And oCS.RadiusEndAngle <= (2 * PI) + c And _
                        oCS.RadiusStartAngle >= 0 - c And oCS.RadiusStartAngle <= (PI / 2) + c Then
                    ' The mirrored case gives a negative sweep around 2π; every other case falls
                    ' back to start minus end.
                    oCS.RadiusSweepAngle = (oCS.RadiusEndAngle - 2 * PI) - oCS.RadiusStartAngle
                Else
                    oCS.RadiusSweepAngle = oCS.RadiusStartAngle - oCS.RadiusEndAngle
                End If
                ' A zero sweep, with both connections at the same angle, is taken as a full circle
                ' less π/720, a quarter of a degree.
                If oCS.RadiusSweepAngle = 0 Then
                    oCS.RadiusSweepAngle = (2 * PI) - (PI / 720)
                End If
            End If

            ' For a line, CompLength projects the chord between the two connection points onto the
            ' direction GetAngle reports for the original line, so a chord running against the
            ' line yields a negative length. For example, a 12 unit chord at the line's own angle
            ' gives 12, and one turned by π gives −12.
            If oCS.Seg.SegmentType = SegmentTypes.Line Then
                LineLength = GetAngle(oCS.LineSeg)
                ComplinearLength = Sqrt((oCS.EndPoint.X - oCS.StartPoint.X) ^ 2 + (oCS.EndPoint.Y - oCS.StartPoint.Y) ^ 2)
                ComplinearAngle = Abs(GetAngle(oCS.StartPoint.X, oCS.StartPoint.Y, oCS.EndPoint.X, oCS.EndPoint.Y) - LineLength)
                oCS.CompLength = ComplinearLength * Cos(ComplinearAngle)
            Else
                ' For an arc, CompLength is the outside radius times the sweep, positive when the
                ' sweep's sign agrees with RadSeg.EndAngle and negative otherwise; OSRadius 21.5
                ' with a 0.349 sweep gives about 7.5. RadiusBox is the box of that outside arc,
                ' beginning at RadiusStartAngle.
                JAngle = oCS.RadiusSweepAngle
                If (oCS.RadSeg.EndAngle < 0 And JAngle < 0) Or (oCS.RadSeg.EndAngle >= 0 And JAngle >= 0) Then
                    oCS.CompLength = Abs(oCS.OSRadius * JAngle)
                Else
                    oCS.CompLength = -Abs(oCS.OSRadius * JAngle)
                End If
                oCS.RadiusBox = GetArcWidthHeight(oCS.RadSeg.CenterX, oCS.RadSeg.CenterY, oCS.OSRadius, _
                                                               oCS.RadiusStartAngle, JAngle)
            End If
            ' Writing oCS back stores the points, angles, lengths and box in the array element.
            oCompSegs2(i) = oCS
        Next

        ' Once the lengths are known, a Head line whose ends differ by less than 0.03125 in X
        ' counts as vertical. It becomes LeftSide when it runs toward larger Y and RightSide
        ' otherwise, and arcs with no orientation become Head.
        For i = 0 To UBound(oCompSegs2)
            If oCompSegs2(i).Seg.SegmentType = SegmentTypes.Line Then
                If oCompSegs2(i).Orientation = GP12.CSOrientation.Head Then
                    If oCompSegs2(i).LineSeg.StartX + 0.03125 > oCompSegs2(i).LineSeg.EndX And oCompSegs2(i).LineSeg.StartX - 0.03125 < oCompSegs2(i).LineSeg.EndX Then
                        If oCompSegs2(i).LineSeg.StartY < oCompSegs2(i).LineSeg.EndY Then
                            oCompSegs2(i).Orientation = GP12.CSOrientation.LeftSide
                        Else
                            oCompSegs2(i).Orientation = GP12.CSOrientation.RightSide
                        End If
                    End If
                End If
            ElseIf oCompSegs2(i).Seg.SegmentType = SegmentTypes.Radius Then
                If oCompSegs2(i).Orientation = GP12.CSOrientation.None Then
                    oCompSegs2(i).Orientation = GP12.CSOrientation.Head
                End If
            End If
        Next

        ' Builds the overall box across all segments, seeded from segment 0. Arcs with a positive
        ' OSRadius contribute their RadiusBox corners, which include extreme points reached along
        ' the curve. Lines, which are never given an OSRadius here, and arcs with a non-positive
        ' one contribute their connection points only.
        For i = 0 To UBound(oCompSegs2)
            Dim StartX As Single
            Dim StartY As Single
            Dim EndX As Single
            Dim EndY As Single
            If oCompSegs2(i).OSRadius > 0 Then
                StartX = oCompSegs2(i).RadiusBox.StartPoint.X
                StartY = oCompSegs2(i).RadiusBox.StartPoint.Y
                EndX = oCompSegs2(i).RadiusBox.EndPoint.X
                EndY = oCompSegs2(i).RadiusBox.EndPoint.Y
            Else
                StartX = oCompSegs2(i).StartPoint.X
                StartY = oCompSegs2(i).StartPoint.Y
                EndX = oCompSegs2(i).EndPoint.X
                EndY = oCompSegs2(i).EndPoint.Y
            End If
            If i = 0 Then
                OAStartX = StartX
                OAStartY = StartY
                OAEndX = EndX
                OAEndY = EndY
            End If
            If OAStartX > StartX Then
                OAStartX = StartX
            End If
            If OAStartX > EndX Then
                OAStartX = EndX
            End If
            If OAEndY < StartY Then
                OAEndY = StartY
            End If
            If OAEndY < EndY Then
                OAEndY = EndY
            End If
            If OAEndX < StartX Then
                OAEndX = StartX
            End If
            If OAEndX < EndX Then
                OAEndX = EndX
            End If
            If OAStartY > StartY Then
                OAStartY = StartY
            End If
            If OAStartY > EndY Then
                OAStartY = EndY
            End If
        Next

        Dim booIsMatch As Boolean = False
        For i = 0 To UBound(oCompSegs2)
            booIsMatch = True
        Next
        ' The box is kept on element 0 only, as a start corner plus a width and height.
        If booIsMatch = True Then
            oCompSegs2(0).OAStartX = OAStartX
            oCompSegs2(0).OAStartY = OAStartY
            oCompSegs2(0).OAWidth = OAEndX - OAStartX
            oCompSegs2(0).OAHeight = OAEndY - OAStartY
        End If


        'Remove all complinear segments
        ReDim oCSArray(0)
        x = 0
        ' Segments with a CompLength of zero or below are dropped. When that shrinks the array and
        ' at least two remain, the whole calculation runs again on the survivors, so joint angles
        ' and connection points are recomputed against their new neighbours; each recursion has
        ' fewer segments, which bounds the depth. With one survivor or none, the unfiltered array
        ' from this pass is returned.
        For i = 0 To UBound(oCompSegs2)
            If oCompSegs2(i).CompLength > 0 Then
                ReDim Preserve oCSArray(x)
                oCSArray(x) = oCompSegs2(i)
                x = x + 1
            End If
        Next
        If UBound(oCompSegs2) <> UBound(oCSArray) And UBound(oCSArray) > 0 Then
            oCompSegs2 = CalcCompLengths(oCSArray, CS)
        End If

        Return oCompSegs2
    End Function
    ''' <summary>
    ''' Returns the axis-aligned box of an arc of the given radius from StartAngle through ArcAngle
    ''' radians, with StartPoint holding the smallest X and Y and EndPoint the largest. Each side is
    ''' the full radius from the centre when the arc covers the matching axis angle, otherwise it
    ''' comes from the arc end angularly closest to that angle. For centre (0,0), radius 10, start 0
    ''' and sweep π/2, the box runs from (0,0) to (10,10).
    ''' </summary>
    Private Function GetArcWidthHeight(ByVal CenterX As Single, ByVal CenterY As Single, ByVal Radius As Single, ByVal StartAngle As Double, ByVal ArcAngle As Double) As GP12.RadiusBox
        Dim TempAngle As Double
        Dim StartX As Double
        Dim StartY As Double
        Dim EndX As Double
        Dim EndY As Double
        Dim a As Double
        Dim b As Double
        Dim c As Double

        ' A negative sweep is turned into a positive one starting at the other end, so the rest
        ' only handles arcs of increasing angle from StartAngle to TempAngle.
        If ArcAngle < 0 Then
            StartAngle = StartAngle + ArcAngle
            ArcAngle = Abs(ArcAngle)
        End If
        ' TempAngle is the end angle. A start below zero is moved into 0 to 2π; an end past 2π by
        ' more than π/180, one degree, wraps back by 2π, while one just past is clamped to 2π.
        ' After wrapping, TempAngle below StartAngle marks an arc that passes the zero angle.
        TempAngle = StartAngle + ArcAngle

        If StartAngle < 0 Then
            StartAngle = 2 * PI + StartAngle
        End If
        If TempAngle > 2 * PI Then
            If TempAngle > 2 * PI + PI / 180 Then
                TempAngle = TempAngle - 2 * PI
            Else
                TempAngle = 2 * PI
            End If
        End If

        ' The smallest X is reached at angle π: it is the full radius when the arc covers π,
        ' directly or by wrapping, otherwise it comes from the end nearest π, with the cosine of
        ' that angular distance giving the X offset.
        If (StartAngle <= PI And TempAngle >= PI) Or (TempAngle < StartAngle And (StartAngle <= PI Or TempAngle >= PI)) Then
            StartX = CenterX - Radius
        Else
            a = Abs(PI - StartAngle)
            b = Abs(PI - TempAngle)
            If a < b Then
                c = a
            Else
                c = b
            End If
            StartX = CenterX - (Radius * (Cos(c)))
        End If

        ' The largest X is at angle 0, which is covered whenever the arc wraps; otherwise each
        ' end's distance to 0 or 2π is used.
        If StartAngle >= TempAngle Then
            EndX = CenterX + Radius
        Else
            If StartAngle > PI Then
                a = 2 * PI - StartAngle
            Else
                a = StartAngle
            End If
            If TempAngle > PI Then
                b = 2 * PI - TempAngle
            Else
                b = TempAngle
            End If
            If a < b Then
                c = a
            Else
                c = b
            End If
            EndX = CenterX + (Radius * (Cos(c)))
        End If

        ' The smallest Y is at 3π/2, covered directly or by wrapping; otherwise the end angularly
        ' nearest 3π/2 sets it.
        If (StartAngle <= 3 * PI / 2 And (TempAngle > 3 * PI / 2 Or TempAngle < StartAngle)) Or (TempAngle < StartAngle And TempAngle >= 3 * PI / 2) Then
            StartY = CenterY - Radius
        Else
            If StartAngle < PI / 2 Then
                a = PI / 2 + StartAngle
            ElseIf StartAngle > 3 * PI / 2 Then
                a = StartAngle - 3 * PI / 2
            Else
                a = 2 * PI - (StartAngle - PI / 2)
            End If
            If TempAngle < PI / 2 Then
                b = PI / 2 + TempAngle
            ElseIf TempAngle > (3 * PI / 2) Then
                b = TempAngle - 3 * PI / 2
            Else
                b = 3 * PI / 2 - TempAngle
            End If
            If a < b Then
                c = a
            Else
                c = b
            End If
            StartY = CenterY - (Radius * (Cos(c)))
        End If

        ' The largest Y is at π/2, handled the same way, with distances measured to π/2 going
        ' either way around the circle.
        If (StartAngle <= PI / 2 AndAlso TempAngle >= PI / 2) OrElse (StartAngle > TempAngle AndAlso (StartAngle <= PI / 2 OrElse TempAngle >= PI / 2)) Then
            EndY = CenterY + Radius
        Else
            If StartAngle <= PI / 2 Then
                a = PI / 2 - StartAngle
            ElseIf StartAngle >= 3 * PI / 2 Then
                a = 2.5 * PI - StartAngle
            Else
                a = StartAngle - PI / 2
            End If
            If TempAngle <= PI / 2 Then
                b = PI / 2 - TempAngle
            ElseIf TempAngle >= 3 * PI / 2 Then
                b = 2.5 * PI - TempAngle
            Else
                b = TempAngle - PI / 2
            End If
            If a < b Then
                c = a
            Else
                c = b
            End If
            EndY = CenterY + (Radius * (Cos(c)))
        End If

        Dim p As New Point
        Dim tempCompArc As GP12.RadiusBox
        p.X = StartX
        p.Y = StartY
        tempCompArc.StartPoint = p
        p = New Point
        p.X = EndX
        p.Y = EndY
        tempCompArc.EndPoint = p

        Return tempCompArc
    End Function
#End Region

End Class
