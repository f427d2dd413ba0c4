' Builds surround outlines around a window frame and measures the overall bounding rectangle of a
' frame. DrawSurround passes the frame's segments through GetCompSegments, which pairs each
' segment with an orientation chosen from the window shape and the segment count. It then calls
' CalcCompLengths twice on that same array with two sets of head, side and sill offsets, pairs
' each entry of the first result with one from the second, and closes each pair into a GrilleBar
' outline. If the caller asks for it, one of the two results is also returned as a SegmentList.
' GetOAValues works from a SegmentList and GetOAMeasurements from a CompSegment array; each gives
' a start point and a width and height that enclose every segment end point it examines.
Partial Public Class SharedLibrary
    Inherits VSAPKLibrary

    Partial Public Class CalcComLengthHelpers
        Inherits VSACommon

        ''' <summary>
        ''' Returns one GrilleBar for each entry of the first computed array that finds a partner in
        ''' the second. Entries with no partner are skipped, so the list can be shorter than the
        ''' input. ISSurround works as an opt-in flag and an output at once: it is read and replaced
        ''' only when the caller passes a non-Nothing list. Otherwise it is left untouched.
        ''' </summary>
        Public Shared Function DrawSurround(ByVal oSegList As SegmentList, ByVal Shape As WindowTypes, ByVal SurroundSillOffset As Single, ByVal SurroundSideOffset As Single, ByVal SurroundHeadOffset As Single, ByVal SurroundSillWidth As Single, ByVal SurroundSideWidth As Single, ByVal SurroundHeadWidth As Single, Optional ByRef ISSurround As SegmentList = Nothing) As GrilleBarList

            Dim GrilleBars As New GrilleBarList
            Dim I, idx As Integer
            Dim CompSegArr(oSegList.Count - 1) As CompSegment

            ' The facing is always Outside here. For the shapes where GetCompSegments tells Inside
            ' from Outside, this call always gets the Outside orientations, for example Top,
            ' LeftSide, RightSide for a three-segment circle.
            CompSegArr = CalcComLengthHelpers.GetCompSegments(oSegList, Shape, FacingTypes.Outside)

            If CompSegArr Is Nothing = False Then

                ' CompSettings is assigned field by field without New, so it behaves as a value.
                ' The first pass uses the negated offsets: a head offset of 0.5 gives HeadO =
                ' -0.5, and the same holds for side and sill.
                Dim CompSettings As CompSettings
                CompSettings.HeadO = -SurroundHeadOffset
                CompSettings.SideO = -SurroundSideOffset
                CompSettings.SillO = -SurroundSillOffset

                Dim CompSettingsArr1() As CompSegment = Nothing
                'Load 1st Array with Segments
                Dim CompSettingsArr2() As CompSegment

                ' OSEndAngle is reused for two things. In the line-matching loop it holds the
                ' direction of the current first-array line. In the arc branch it takes a
                ' RadiusStartAngle. Each use assigns it before reading it, so no value carries
                ' over between iterations.
                Dim OSEndAngle As Double

                Dim OSStartAngle As Double
                Dim OSSweepAngle As Double

                Dim CompSegArr3() As CompSegment

                ' The result of this first pass is copied into CompSettingsArr1 below. The second
                ' pass starts again from the original CompSegArr, not from this result.
                CompSegArr3 = CalcCompLengths(CompSegArr, CompSettings)

                ' ReDim Preserve grows CompSettingsArr1 by one slot per pass and keeps the earlier
                ' entries, so it ends with UBound equal to UBound(CompSegArr3). Only the listed
                ' fields are copied, so Seg is left unset in every entry. LineSeg and RadSeg are
                ' object references and are shared with CompSegArr3, not duplicated.
                For I = 0 To UBound(CompSegArr3)
                    ReDim Preserve CompSettingsArr1(I)
                    CompSettingsArr1(I).EndPoint = New Point
                    CompSettingsArr1(I).StartPoint = New Point

                    'copy over first set of data into oCompSegArr1
                    CompSettingsArr1(I).JoineryEndAngle = CompSegArr3(I).JoineryEndAngle
                    CompSettingsArr1(I).EndPoint.X = CompSegArr3(I).EndPoint.X
                    CompSettingsArr1(I).EndPoint.Y = CompSegArr3(I).EndPoint.Y
                    CompSettingsArr1(I).ISRadius = CompSegArr3(I).ISRadius
                    CompSettingsArr1(I).Orientation = CompSegArr3(I).Orientation
                    CompSettingsArr1(I).OSRadius = CompSegArr3(I).OSRadius
                    CompSettingsArr1(I).JoineryStartAngle = CompSegArr3(I).JoineryStartAngle
                    CompSettingsArr1(I).StartPoint.X = CompSegArr3(I).StartPoint.X
                    CompSettingsArr1(I).StartPoint.Y = CompSegArr3(I).StartPoint.Y
                    CompSettingsArr1(I).RadiusEndAngle = CompSegArr3(I).RadiusEndAngle
                    CompSettingsArr1(I).RadiusStartAngle = CompSegArr3(I).RadiusStartAngle
                    CompSettingsArr1(I).RadiusSweepAngle = CompSegArr3(I).RadiusSweepAngle
                    CompSettingsArr1(I).LineSeg = CompSegArr3(I).LineSeg
                    CompSettingsArr1(I).RadSeg = CompSegArr3(I).RadSeg
                Next

                ' The second pass uses width minus offset on each side. With a head width of 3 and
                ' a head offset of 0.5, HeadO becomes 2.5 here against -0.5 in the first pass. The
                ' two results therefore differ by the width of 3 on that side.
                CompSettings.HeadO = SurroundHeadWidth - SurroundHeadOffset
                CompSettings.SideO = SurroundSideWidth - SurroundSideOffset
                CompSettings.SillO = SurroundSillWidth - SurroundSillOffset
                CompSettingsArr2 = CalcComLengthHelpers.CalcCompLengths(CompSegArr, CompSettings)

                ' Each first-array entry looks for its partner in CompSettingsArr2. Arcs are
                ' matched by centre and lines by direction, and in both cases the first qualifying
                ' entry wins. A bar is built only when idx has been set to a real index.
                For I = 0 To UBound(CompSettingsArr1)

                    'GrilleBar declared inside loop so it resets
                    Dim GrilleBar As New GrilleBar
                    ' idx is reset to -1 for every entry, so a match from an earlier iteration can
                    ' never be reused for an entry that finds no partner.
                    idx = -1
                    Dim J As Integer

                    ' Arcs pair only with arcs: a second-array entry with OSRadius > 0 whose
                    ' centre X and Y are each within 0.015625 of this one. For example, centres
                    ' (10, 20) and (10.01, 20) match, while (10.02, 20) does not.
                    If CompSettingsArr1(I).OSRadius > 0 Then

                        'need to match radius grille bars
                        For J = 0 To UBound(CompSettingsArr2)
                            If CompSettingsArr2(J).OSRadius > 0.0! Then
                                If Math.Abs(CompSettingsArr1(I).RadSeg.CenterX - CompSettingsArr2(J).RadSeg.CenterX) <= 0.015625 AndAlso Math.Abs(CompSettingsArr1(I).RadSeg.CenterY - CompSettingsArr2(J).RadSeg.CenterY) <= 0.015625 Then
                                    idx = J
                                    Exit For
                                End If
                            End If
                        Next J

                    Else

                        'need to match line grille bars

                        'get the Angle of the line
                        OSEndAngle = DrawingHelpers.GetAngle(CompSettingsArr1(I).LineSeg)
                        Dim IsEndAngle As Double

                        ' Lines pair only with second-array entries that have no radius. A pair
                        ' matches when their angles differ by at most 0.15625, or by at least 2π −
                        ' 0.15625 (about 6.127), which catches directions on either side of the
                        ' 0/2π wrap. For example, angles 0.05 and 6.25 differ by 6.20 and so
                        ' match.
                        For J = 0 To UBound(CompSettingsArr2)

                            If CompSettingsArr2(J).OSRadius <= 0.0! Then
                                IsEndAngle = DrawingHelpers.GetAngle(CompSettingsArr2(J).LineSeg)

                                If Math.Abs(OSEndAngle - IsEndAngle) <= 0.15625 OrElse Math.Abs(OSEndAngle - IsEndAngle) >= 2 * Math.PI - 0.15625 Then
                                    idx = J
                                    Exit For
                                End If
                            End If

                        Next

                    End If

                    'make sure idx is a real number and less than the UBound for Comp2Array
                    If idx >= 0 And idx <= UBound(CompSettingsArr2) Then

                        'idx points to matching grille bar in CompSettingsArr2
                        'CreateGrillebar

                        If Not CompSettingsArr1(I).RadSeg Is Nothing And Not CompSettingsArr2(idx).RadSeg Is Nothing Then

                            'They are Radius Segments

                            CompSettingsArr2(idx).RadSeg.Radius = CompSettingsArr2(idx).OSRadius
                            ' Both RadSeg objects get their Radius set to their OSRadius. These
                            ' objects are shared with CompSegArr3, and with whatever
                            ' CalcCompLengths returned, so those see the new radius too.
                            CompSettingsArr1(I).RadSeg.Radius = CompSettingsArr1(I).OSRadius

                            ' The start and end angles are deliberately crossed: OSStartAngle
                            ' takes the entry's RadiusEndAngle and OSEndAngle takes its
                            ' RadiusStartAngle. The arc segments below are built from these
                            ' crossed values.
                            OSStartAngle = CompSettingsArr2(idx).RadiusEndAngle
                            OSEndAngle = CompSettingsArr2(idx).RadiusStartAngle
                            OSSweepAngle = CompSettingsArr2(idx).RadiusSweepAngle

                            ' The bar's centre, radius and angles describe the second-array arc.
                            ' Its draw start and end points come from the first-array entry.
                            GrilleBar.CenterX = CompSettingsArr2(idx).RadSeg.CenterX
                            GrilleBar.CenterY = CompSettingsArr2(idx).RadSeg.CenterY

                            GrilleBar.EndRad = OSEndAngle
                            GrilleBar.Radius = CompSettingsArr2(idx).RadSeg.Radius
                            GrilleBar.StartRad = OSStartAngle

                            GrilleBar.DrawEndX = CompSettingsArr1(I).EndPoint.X
                            GrilleBar.DrawEndY = CompSettingsArr1(I).EndPoint.Y

                            GrilleBar.DrawStartX = CompSettingsArr1(I).StartPoint.X
                            GrilleBar.DrawStartY = CompSettingsArr1(I).StartPoint.Y

                            ' A full circle is detected when the end angle is within one degree
                            ' (π/180) of 0 and the sweep is within one degree of 2π. The bar then
                            ' gets two whole circles: one at the second array's OSRadius and one
                            ' at the first array's ISRadius. Both use sweep 6.28144, just under 2π
                            ' (about 6.28319).
                            If Math.Abs(OSEndAngle) < Math.PI / 180 AndAlso Math.Abs(OSSweepAngle - (2 * Math.PI)) < Math.PI / 180 Then
                                'full circle-just add  2 full circles
                                GrilleBar.GrilleBarSegments.Add(New RadiusSegment(CompSettingsArr2(idx).OSRadius, CompSettingsArr2(idx).RadSeg.CenterX, CompSettingsArr2(idx).RadSeg.CenterY, 0, 6.28144!))
                                GrilleBar.GrilleBarSegments.Add(New RadiusSegment(CompSettingsArr1(I).ISRadius, CompSettingsArr1(I).RadSeg.CenterX, CompSettingsArr1(I).RadSeg.CenterY, 0, 6.28144!))
                            End If

                            ' An empty segment list here means no full circle was found. The bar
                            ' is then closed as a loop of four parts: the second-array arc, a line
                            ' joining the end points, the first-array arc run backwards, and a
                            ' line joining the start points.
                            If GrilleBar.GrilleBarSegments.Count = 0 Then

                                'Segment Start to End in the start
                                GrilleBar.GrilleBarSegments.Add(New RadiusSegment(CompSettingsArr2(idx).OSRadius, CompSettingsArr2(idx).RadSeg.CenterX, CompSettingsArr2(idx).RadSeg.CenterY, OSEndAngle, OSSweepAngle))

                                'Draw a line from the end of the first arch to the end of the second arch
                                GrilleBar.GrilleBarSegments.Add(New LineSegment(CompSettingsArr2(idx).EndPoint.X, CompSettingsArr2(idx).EndPoint.Y, CompSettingsArr1(I).EndPoint.X, CompSettingsArr1(I).EndPoint.Y))

                                'Segment End to Start
                                OSStartAngle = CompSettingsArr1(I).RadiusEndAngle
                                OSEndAngle = CompSettingsArr1(I).RadiusStartAngle
                                OSSweepAngle = CompSettingsArr1(I).RadiusSweepAngle


                                ' The negated sweep runs the inner arc in the opposite direction,
                                ' so the outline continues from where the connecting line ended
                                ' instead of jumping back.
                                GrilleBar.GrilleBarSegments.Add(New RadiusSegment(CompSettingsArr1(I).ISRadius, CompSettingsArr1(I).RadSeg.CenterX, CompSettingsArr1(I).RadSeg.CenterY, OSStartAngle, -OSSweepAngle))

                                'Draw a line from the end of arch 1 to the start of arch 2
                                GrilleBar.GrilleBarSegments.Add(New LineSegment(CompSettingsArr1(I).StartPoint.X, CompSettingsArr1(I).StartPoint.Y, CompSettingsArr2(idx).StartPoint.X, CompSettingsArr2(idx).StartPoint.Y))

                            End If

                        Else
                            ' Two lines make a closed quadrilateral: second start to second end,
                            ' then to first end, then to first start, and back to second start. If
                            ' one partner is an arc and the other a line, neither branch adds
                            ' segments, yet the bar is still added below with an empty segment
                            ' list.
                            If Not CompSettingsArr1(I).LineSeg Is Nothing And Not CompSettingsArr2(idx).LineSeg Is Nothing Then

                                'they are line Segments

                                GrilleBar.DrawStartX = CompSettingsArr1(I).LineSeg.StartX
                                GrilleBar.DrawStartY = CompSettingsArr1(I).LineSeg.StartY
                                GrilleBar.DrawEndX = CompSettingsArr1(I).LineSeg.EndX
                                GrilleBar.DrawEndY = CompSettingsArr1(I).LineSeg.EndY

                                'segment 1.Start to 1.End
                                GrilleBar.GrilleBarSegments.Add(New LineSegment(CompSettingsArr2(idx).StartPoint.X, CompSettingsArr2(idx).StartPoint.Y, CompSettingsArr2(idx).EndPoint.X, CompSettingsArr2(idx).EndPoint.Y))

                                'segment 1.End to 2.End
                                GrilleBar.GrilleBarSegments.Add(New LineSegment(CompSettingsArr2(idx).EndPoint.X, CompSettingsArr2(idx).EndPoint.Y, CompSettingsArr1(I).EndPoint.X, CompSettingsArr1(I).EndPoint.Y))

                                'segment 2.End to 2.start
                                GrilleBar.GrilleBarSegments.Add(New LineSegment(CompSettingsArr1(I).EndPoint.X, CompSettingsArr1(I).EndPoint.Y, CompSettingsArr1(I).StartPoint.X, CompSettingsArr1(I).StartPoint.Y))

                                'segment 2.start to 1.start 
                                GrilleBar.GrilleBarSegments.Add(New LineSegment(CompSettingsArr1(I).StartPoint.X, CompSettingsArr1(I).StartPoint.Y, CompSettingsArr2(idx).StartPoint.X, CompSettingsArr2(idx).StartPoint.Y))

                            End If
                        End If

                        ' Every matched pair is tagged IG, whether it is an arc or a line, before
                        ' being added.
                        GrilleBar.GrilleBarType = GrilleBarTypes.IG
                        GrilleBars.Add(GrilleBar)
                    End If

                Next

                'If don't want to draw surround just don't pass in Is segment.
                'doing this keeps lots of code from breaking because they
                'expect an Is surround group to exists when one isn't there
                'If you pass the Is surround to CalcCompLengths with head, side, or sill
                'offsets > 0 you get problems when the Is surround is outside the other frame.
                If Not ISSurround Is Nothing Then

                    ' A new list is built and assigned to ISSurround at the end, so whatever list
                    ' the caller passed is replaced, not appended to.
                    Dim SurroundSegList As New SegmentList
                    Dim CompSegArrSur() As CompSegment
                    Dim RadSegTemp As RadiusSegment

                    ' The sign of SurroundSideWidth picks the array. A negative width uses the
                    ' width-minus-offset pass: width -2 with offset 0.5 gives SideO -2.5.
                    ' Otherwise the negated-offset pass is used, -0.5 in the same example.
                    If SurroundSideWidth < 0 Then
                        CompSegArrSur = CompSettingsArr2
                    Else
                        CompSegArrSur = CompSettingsArr1
                    End If

                    ' Each entry of the chosen array becomes one surround segment, in array order.
                    ' Arcs are rebuilt from their centre, radius and angles, and lines from their
                    ' start and end points.
                    For I = 0 To UBound(CompSegArrSur)
                        If CompSegArrSur(I).OSRadius > 0 Then
                            OSStartAngle = CompSegArrSur(I).RadiusEndAngle
                            OSEndAngle = CompSegArrSur(I).RadiusStartAngle
                            OSSweepAngle = CompSegArrSur(I).RadiusSweepAngle
                            ' The start argument is RadiusEndAngle minus the sweep. For example,
                            ' an end angle of 0 with a sweep of 2π passes -2π, which is the case
                            ' the next test catches.
                            RadSegTemp = New RadiusSegment(CompSegArrSur(I).OSRadius, CompSegArrSur(I).RadSeg.CenterX, CompSegArrSur(I).RadSeg.CenterY, OSStartAngle - OSSweepAngle, OSSweepAngle)
                            ' If the arc's StartAngle is within one degree of -2π and its EndAngle
                            ' is within one degree of 2π, it is reset to 0 and 6.28144, the same
                            ' full-circle values used for the grille bars.
                            If Math.Abs(RadSegTemp.StartAngle * (-1) - 2 * Math.PI) < Math.PI / 180 AndAlso Math.Abs(RadSegTemp.EndAngle - 2 * Math.PI) < Math.PI / 180 Then
                                RadSegTemp.StartAngle = 0
                                RadSegTemp.EndAngle = 6.28144!
                            End If
                            SurroundSegList.Add(RadSegTemp)
                        Else
                            SurroundSegList.Add(New LineSegment(CompSegArrSur(I).StartPoint.X, CompSegArrSur(I).StartPoint.Y, CompSegArrSur(I).EndPoint.X, CompSegArrSur(I).EndPoint.Y))
                        End If
                    Next I

                    ' The assignment goes back to the caller through ByRef and happens only inside
                    ' this block. When the caller passes Nothing, the variable stays Nothing.
                    ISSurround = SurroundSegList

                End If
            End If

            ' If no segments match, the list comes back empty. It is never Nothing.
            Return GrilleBars

        End Function

        ''' <summary>
        ''' Builds one CompSegment per input segment, in the order the list gives them, and returns
        ''' the allocated array even for an empty list. Orientation is set only for the listed
        ''' shapes and segment counts. Any other combination keeps the default Orientation value,
        ''' and an empty list gives UBound -1, which matches no case.
        ''' </summary>
        Public Shared Function GetCompSegments(ByVal oSegList As SegmentList, ByVal SegShape As WindowTypes, ByVal ShapeFacing As FacingTypes) As CompSegment()

            Dim CompSegs(oSegList.Count - 1) As CompSegment
            Dim I As Integer
            Dim oSeg As ISegment

            I = 0

            For Each oSeg In oSegList
                CompSegs(I).Seg = oSeg
                I = I + 1
            Next

            'Start working with segments and orientations
            Select Case SegShape

                ' The circle-like shapes are keyed on UBound, so Case 3 means four segments: Top,
                ' LeftSide, Bottom, RightSide. With three segments, Inside drops Top and Outside
                ' drops Bottom. With two, the order is LeftSide, RightSide.
                Case Is = WindowTypes.Circle, WindowTypes.Circle_Arch, WindowTypes.Circle_Double_Hung,
                          WindowTypes.Circle_Horizontal_Pivot, WindowTypes.Circle_Sash, WindowTypes.Circle_Storm_Panel,
                          WindowTypes.Octagon_Vertical_Pivot, WindowTypes.SegmentedArch
                    Select Case UBound(CompSegs)
                        Case Is = 3
                            CompSegs(0).Orientation = Orientation.Top
                            CompSegs(1).Orientation = Orientation.LeftSide
                            CompSegs(2).Orientation = Orientation.Bottom
                            CompSegs(3).Orientation = Orientation.RightSide
                        Case Is = 2
                            If ShapeFacing = FacingTypes.Inside Then
                                CompSegs(0).Orientation = Orientation.LeftSide
                                CompSegs(1).Orientation = Orientation.Bottom
                                CompSegs(2).Orientation = Orientation.RightSide
                            Else
                                CompSegs(0).Orientation = Orientation.Top
                                CompSegs(1).Orientation = Orientation.LeftSide
                                CompSegs(2).Orientation = Orientation.RightSide
                            End If
                        Case Is = 1
                            CompSegs(0).Orientation = Orientation.LeftSide
                            CompSegs(1).Orientation = Orientation.RightSide
                    End Select

                ' A five-segment fan picture gets two LeftSide entries in a row, between Top and
                ' Bottom. Any other count leaves the defaults.
                Case Is = WindowTypes.Fan_Picture
                    Select Case UBound(CompSegs)
                        Case Is = 4
                            CompSegs(0).Orientation = Orientation.Top
                            CompSegs(1).Orientation = Orientation.LeftSide
                            CompSegs(2).Orientation = Orientation.LeftSide
                            CompSegs(3).Orientation = Orientation.Bottom
                            CompSegs(4).Orientation = Orientation.RightSide
                    End Select

                Case Is = WindowTypes.Pentagon_Bay
                    Select Case UBound(CompSegs)
                        Case Is = 5
                            CompSegs(0).Orientation = Orientation.Top
                            CompSegs(1).Orientation = Orientation.LeftSide
                            CompSegs(2).Orientation = Orientation.LeftSide
                            CompSegs(3).Orientation = Orientation.LeftSide
                            CompSegs(4).Orientation = Orientation.Bottom
                            CompSegs(5).Orientation = Orientation.RightSide
                    End Select

                    'Changed 3/5/13
                Case Is = WindowTypes.Row
                    ' A four-segment row gets three LeftSide entries followed by a single
                    ' RightSide.
                    Select Case UBound(CompSegs)
                        Case Is = 3
                            CompSegs(0).Orientation = Orientation.LeftSide
                            CompSegs(1).Orientation = Orientation.LeftSide
                            CompSegs(2).Orientation = Orientation.LeftSide
                            CompSegs(3).Orientation = Orientation.RightSide
                    End Select

                Case Is = WindowTypes.Row_Pentagon
                    Select Case UBound(CompSegs)
                        Case Is = 5
                            CompSegs(0).Orientation = Orientation.Top
                            CompSegs(1).Orientation = Orientation.LeftSide
                            CompSegs(2).Orientation = Orientation.LeftSide
                            CompSegs(3).Orientation = Orientation.LeftSide
                            CompSegs(4).Orientation = Orientation.Bottom
                            CompSegs(5).Orientation = Orientation.RightSide
                    End Select

                Case Is = WindowTypes.Transom
                    Select Case UBound(CompSegs)
                        Case Is = 1
                            CompSegs(0).Orientation = Orientation.LeftSide
                            CompSegs(1).Orientation = Orientation.RightSide
                    End Select

                ' These shapes mark every segment LeftSide whatever the count. This is the only
                ' branch that does not depend on UBound.
                Case Is = WindowTypes.Diamond, WindowTypes.Gothic, WindowTypes.Octagon_Horizontal_Pivot,
                          WindowTypes.Storm_Panel
                    For I = 0 To UBound(CompSegs)
                        CompSegs(I).Orientation = Orientation.LeftSide
                    Next I

                Case Is = WindowTypes.Octagon_Fixed
                    Select Case UBound(CompSegs)
                        Case Is = 2
                            CompSegs(0).Orientation = Orientation.LeftSide
                            CompSegs(1).Orientation = Orientation.LeftSide
                            CompSegs(2).Orientation = Orientation.RightSide
                    End Select

                Case Is = WindowTypes.Picture
                    Select Case UBound(CompSegs)
                        Case Is = 4
                            CompSegs(0).Orientation = Orientation.Top
                            CompSegs(1).Orientation = Orientation.LeftSide
                            CompSegs(2).Orientation = Orientation.LeftSide
                            CompSegs(3).Orientation = Orientation.Bottom
                            CompSegs(4).Orientation = Orientation.RightSide
                    End Select

                Case Is = WindowTypes.Pentagon_Corner
                    Select Case UBound(CompSegs)
                        Case Is = 4
                            CompSegs(0).Orientation = Orientation.Top
                            CompSegs(1).Orientation = Orientation.LeftSide
                            CompSegs(2).Orientation = Orientation.LeftSide
                            CompSegs(3).Orientation = Orientation.Bottom
                            CompSegs(4).Orientation = Orientation.RightSide
                    End Select

                ' For three segments, the third is always RightSide. The first two are LeftSide,
                ' Bottom when facing Inside and Top, LeftSide when facing Outside.
                Case Is = WindowTypes.Tudor, WindowTypes.Eyebrow
                    Select Case UBound(CompSegs)
                        Case Is = 2
                            If ShapeFacing = FacingTypes.Inside Then
                                CompSegs(0).Orientation = Orientation.LeftSide
                                CompSegs(1).Orientation = Orientation.Bottom
                            Else
                                CompSegs(0).Orientation = Orientation.Top
                                CompSegs(1).Orientation = Orientation.LeftSide
                            End If
                            CompSegs(2).Orientation = Orientation.RightSide
                    End Select

                Case Is = WindowTypes.Trapezoid
                    Select Case UBound(CompSegs)
                        Case Is = 3
                            CompSegs(0).Orientation = Orientation.Top
                            CompSegs(1).Orientation = Orientation.LeftSide
                            CompSegs(2).Orientation = Orientation.Bottom
                            CompSegs(3).Orientation = Orientation.RightSide
                    End Select

                    'Vinyl
                Case Is = WindowTypes.Triangle
                    ' The triangle uses the same three-segment, facing-dependent pattern as Tudor
                    ' and Eyebrow.
                    Select Case UBound(CompSegs)
                        Case Is = 2
                            If ShapeFacing = FacingTypes.Inside Then
                                CompSegs(0).Orientation = Orientation.LeftSide
                                CompSegs(1).Orientation = Orientation.Bottom
                            Else
                                CompSegs(0).Orientation = Orientation.Top
                                CompSegs(1).Orientation = Orientation.LeftSide
                            End If
                            CompSegs(2).Orientation = Orientation.RightSide
                    End Select

                Case Is = WindowTypes.Arch
                    Select Case UBound(CompSegs)
                        Case Is = 1
                            CompSegs(0).Orientation = Orientation.LeftSide
                            CompSegs(1).Orientation = Orientation.RightSide
                    End Select

                Case Is = WindowTypes.Octagon_Arch
                    Select Case UBound(CompSegs)
                        Case Is = 4
                            CompSegs(0).Orientation = Orientation.Top
                            CompSegs(1).Orientation = Orientation.LeftSide
                            CompSegs(2).Orientation = Orientation.LeftSide
                            CompSegs(3).Orientation = Orientation.Bottom
                            CompSegs(4).Orientation = Orientation.RightSide
                    End Select

                Case Is = WindowTypes.Circle_Top_Quarter
                    Select Case UBound(CompSegs)
                        Case Is = 2
                            CompSegs(0).Orientation = Orientation.LeftSide
                            CompSegs(1).Orientation = Orientation.LeftSide
                            CompSegs(2).Orientation = Orientation.RightSide
                    End Select

                ' This shape uses If instead of Select and expects four segments. Inside gives
                ' LeftSide, LeftSide, Bottom and Outside gives Top, LeftSide, LeftSide. The fourth
                ' segment is RightSide in both cases.
                Case Is = WindowTypes.Quarter_Round_Right_Curve

                    If UBound(CompSegs) = 3 Then

                        If ShapeFacing = FacingTypes.Inside Then
                            CompSegs(0).Orientation = Orientation.LeftSide
                            CompSegs(1).Orientation = Orientation.LeftSide
                            CompSegs(2).Orientation = Orientation.Bottom
                        Else
                            CompSegs(0).Orientation = Orientation.Top
                            CompSegs(1).Orientation = Orientation.LeftSide
                            CompSegs(2).Orientation = Orientation.LeftSide
                        End If

                        CompSegs(3).Orientation = Orientation.RightSide

                    End If

            End Select

            Return CompSegs

        End Function

        ''' <summary>
        ''' Outputs the lowest X and lowest Y as the start, and the highest X and highest Y minus
        ''' that start as the width and height. Lines add their two end points. Every other segment
        ''' type is cast to RadiusSegment and adds the two corner points GetArcWidthHeight returns
        ''' for it.
        ''' </summary>
        Public Shared Sub GetOAValues(ByVal SegList As SegmentList, _
        ByRef sngStartX As Single, _
        ByRef sngStartY As Single, _
        ByRef sngWidth As Single, _
        ByRef sngHeight As Single)

            'Created: 6/13/06, this code was taken
            'From check calculation.  It is used to
            'Load the values for WindowWidthDP, WindowHeightDP
            'BottomSashStartXDP, and BottomSashStartYDP

            'This Function passes in a seg list and 4 values by ref.  No segment
            'in this list should be outside of the OA values.  However, the OA
            'values are merely the sides of a rectangle that would encompass all
            'the data in the segment list.  This means all the original code
            'breaks if you do anything other than a rectangle seg list.

            'sngStartX is the left most X value
            'sngStartY is the lowest Y Value
            'sngWidth = sngEndX is the highest X Value
            'sngHeight = sngEndY is the highest Y value

            'load defaults for values passed in by ref
            sngStartX = 0
            ' The zero defaults double as a marker for the "first time" test below. An empty list
            ' therefore returns 0 for all four outputs, since sngWidth and sngHeight come out as 0
            ' − 0.
            sngStartY = 0

            'Set values to first point
            Dim oSeg As ISegment
            Dim oLine As LineSegment
            Dim oArc As RadiusSegment
            Dim StartX As Single
            Dim StartY As Single
            Dim EndX As Single
            Dim EndY As Single

            'used to hold max values
            Dim tempWidth As Single = 0.0!
            Dim tempHeight As Single = 0.0!

            Dim arcBox As RadiusBox

            For Each oSeg In SegList

                'load temp variables based on type of segment
                Select Case oSeg.SegmentType

                    Case SegmentTypes.Line
                        oLine = CType(oSeg, LineSegment)
                        StartX = oLine.StartX
                        StartY = oLine.StartY
                        EndX = oLine.EndX
                        EndY = oLine.EndY

                    Case Else
                        oArc = CType(oSeg, RadiusSegment)
                        ' Any segment that is not a Line is treated as a RadiusSegment. The
                        ' corners of its box are converted from Double to Single before
                        ' comparison.
                        arcBox = CalcComLengthHelpers.GetArcWidthHeight(oArc.CenterX, oArc.CenterY, oArc.Radius, oArc.StartAngle, oArc.EndAngle)

                        StartX = CType(arcBox.StartPoint.X, Single)
                        StartY = CType(arcBox.StartPoint.Y, Single)
                        EndX = CType(arcBox.EndPoint.X, Single)
                        EndY = CType(arcBox.EndPoint.Y, Single)

                End Select

                'First time through load all 4 values
                If sngStartX = 0 And sngStartY = 0 And tempWidth = 0 And tempHeight = 0 Then
                    ' This seeds all four values from the first segment; without it, a frame lying
                    ' entirely at positive coordinates would keep a start of 0. Example: a 36 by
                    ' 48 rectangle whose first line runs from (0,0) to (36,0) seeds 0, 0, 36, 0.
                    ' The next line, (36,0) to (36,48), raises the height to 48. The test also
                    ' fires again on any later segment while all four values are still zero.
                    sngStartX = StartX
                    sngStartY = StartY
                    tempWidth = EndX
                    tempHeight = EndY
                End If

                'Find the Left Most X Value
                If sngStartX > StartX Then sngStartX = StartX
                If sngStartX > EndX Then sngStartX = EndX

                'Find the Highest Y Value
                If tempHeight < StartY Then tempHeight = StartY
                If tempHeight < EndY Then tempHeight = EndY

                'Find the Highest X Value
                If tempWidth < StartX Then tempWidth = StartX
                If tempWidth < EndX Then tempWidth = EndX

                'Find the Lowest Y Value
                If sngStartY > StartY Then sngStartY = StartY
                If sngStartY > EndY Then sngStartY = EndY

            Next

            ' Converts the running maximums into extents measured from the start point. In the
            ' rectangle example this gives a width of 36 and a height of 48.
            sngWidth = tempWidth - sngStartX
            sngHeight = tempHeight - sngStartY

        End Sub

        ''' <summary>
        ''' Entries whose Seg is Nothing are skipped, as are segment types other than Line and
        ''' Radius. If nothing qualifies, the seeds remain, and Width and Height come out as
        ''' Single.MinValue minus Single.MaxValue, a negative value instead of zero.
        ''' </summary>
        Public Shared Function GetOAMeasurements(ByVal SourceCompSegs() As CompSegment) As GeneralMeasurements

            'finds the overall bounding rectangle of the entire frame.
            'If you have a normal (rectangular) window then the OA
            'matches the perimeter rectangle.  However, if the window has
            'an arch, circle, or some other half frame segment then finding
            'the smallest point and largest point on each arch is not as trival
            'as only comparing end points. The logic in this function
            'is to examine each segment in the array.  If the segment is a line
            'we simply compare end points to see if any are the first or last in 
            'each direction (vertical, horizontal).  If the segment is an arc
            'then we perform a loop between the start angle and the end angle
            'and find any points beyond the bounds that may causes us to
            'invalidate the original first or last horizontal or vertical guess.

            Dim MeasurementsToReturn As New GeneralMeasurements
            ' Seeding the start with Single.MaxValue and the end with Single.MinValue means the
            ' first point compared replaces all four. No special first-pass check is needed,
            ' unlike GetOAValues.
            MeasurementsToReturn.StartX = Single.MaxValue
            MeasurementsToReturn.StartY = Single.MaxValue
            MeasurementsToReturn.EndX = Single.MinValue
            MeasurementsToReturn.EndY = Single.MinValue

            Dim CompSeg As CompSegment

            For Each CompSeg In SourceCompSegs
                If Not IsNothing(CompSeg.Seg) Then

                    Select Case CompSeg.Seg.SegmentType

                        Case SegmentTypes.Line
                            Dim TempLine As LineSegment = CType(CompSeg.Seg, LineSegment)

                            'Compare to Start Point vars
                            If TempLine.StartX < MeasurementsToReturn.StartX Then
                                MeasurementsToReturn.StartX = TempLine.StartX
                            End If

                            If TempLine.EndX < MeasurementsToReturn.StartX Then
                                MeasurementsToReturn.StartX = TempLine.EndX
                            End If

                            If TempLine.StartY < MeasurementsToReturn.StartY Then
                                MeasurementsToReturn.StartY = TempLine.StartY
                            End If

                            If TempLine.EndY < MeasurementsToReturn.StartY Then
                                MeasurementsToReturn.StartY = TempLine.EndY
                            End If

                            'compare to End Point Vars
                            If TempLine.StartX > MeasurementsToReturn.EndX Then MeasurementsToReturn.EndX = TempLine.StartX
                            If TempLine.EndX > MeasurementsToReturn.EndX Then MeasurementsToReturn.EndX = TempLine.EndX
                            If TempLine.StartY > MeasurementsToReturn.EndY Then MeasurementsToReturn.EndY = TempLine.StartY
                            If TempLine.EndY > MeasurementsToReturn.EndY Then MeasurementsToReturn.EndY = TempLine.EndY

                        Case SegmentTypes.Radius
                            ' Arcs contribute only the points GetStartPoint and GetEndPoint
                            ' return, and are compared exactly like a line's two ends.
                            Dim TempArc As RadiusSegment = CType(CompSeg.Seg, RadiusSegment)

                            'Compare to Start Point vars
                            If TempArc.GetStartPoint.X < MeasurementsToReturn.StartX Then
                                MeasurementsToReturn.StartX = TempArc.GetStartPoint.X
                            End If

                            If TempArc.GetEndPoint.X < MeasurementsToReturn.StartX Then
                                MeasurementsToReturn.StartX = TempArc.GetEndPoint.X
                            End If

                            If TempArc.GetStartPoint.Y < MeasurementsToReturn.StartY Then
                                MeasurementsToReturn.StartY = TempArc.GetStartPoint.Y
                            End If

                            If TempArc.GetEndPoint.Y < MeasurementsToReturn.StartY Then
                                MeasurementsToReturn.StartY = TempArc.GetEndPoint.Y
                            End If

                            'compare to End Point Vars
                            If TempArc.GetStartPoint.X > MeasurementsToReturn.EndX Then MeasurementsToReturn.EndX = TempArc.GetStartPoint.X
                            If TempArc.GetEndPoint.X > MeasurementsToReturn.EndX Then MeasurementsToReturn.EndX = TempArc.GetEndPoint.X
                            If TempArc.GetStartPoint.Y > MeasurementsToReturn.EndY Then MeasurementsToReturn.EndY = TempArc.GetStartPoint.Y
                            If TempArc.GetEndPoint.Y > MeasurementsToReturn.EndY Then MeasurementsToReturn.EndY = TempArc.GetEndPoint.Y

                    End Select

                End If
            Next CompSeg

            ' Width and Height are derived last, from the final extremes. For example, StartX 2
            ' and EndX 38 give a Width of 36.
            MeasurementsToReturn.Width = MeasurementsToReturn.EndX - MeasurementsToReturn.StartX
            MeasurementsToReturn.Height = MeasurementsToReturn.EndY - MeasurementsToReturn.StartY

            Return MeasurementsToReturn

        End Function

    End Class

End Class
