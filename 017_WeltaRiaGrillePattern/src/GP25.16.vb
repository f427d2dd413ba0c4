Imports System.Xml
Imports System.Math
Imports WeltaRia.ComponentInfo
Imports DorroTo.RenderControl
Imports DorroTo.RenderControl.Primes
Imports DorroTo.RenderControl.Adjunct

Partial Public Class GP25
    Inherits clsGrillePattern

#Region "Draw Grille Surround"
    ''' <summary>
    ''' Draws the surround as one filled region per segment, between two offset copies of oSegs.
    ''' When oGlass is given, it also records the outer outline and its extents on the glass. oSegs
    ''' is ByRef and may be replaced.
    ''' </summary>
    Private Sub DrawSurround(ByRef oSegs() As CompSegment, ByRef oLayer As Primes.LayerContainer, ByRef oFill As Primes.PrimeFill, ByVal SurroundSillOffsetfromDLO As Single, ByVal SurroundSideOffsetfromDLO As Single, _
                                   ByVal SurroundHeadOffsetfromDLO As Single, _
                                   ByVal SurroundSillWidth As Single, _
                                   ByVal SurroundSideWidth As Single, _
                                   ByVal SurroundHeadWidth As Single, _
                                   Optional ByVal oGlass As Glass = Nothing)
        '***************************************************
        'Purpose:
        'Determines outside grille profile then draws grille surround
        'using outside profile
        '***************************************************

        'TFS: 11525
        'Note that the code had to be changed because offsets were being handled incorrectly.
        'It was erroneously assumed that the segments being passed in included offsets and that
        'the only additional offset needed was for the surround (i.e. if passed in segment
        'width was 0 and surround width was 2, total additional was 2). This was incorrect
        'because whether or not the passed in segments included offsets, additional offsets
        'were also being incorrectly added (e.g. if passed in segs included 0 for offset,
        'additional 2 would be added for total combined of 2. If passed in segs had 0 for
        'width and surround width was 2, final total width also ended up being 2. So 2 was
        'added regardless).

        Dim CompWidth As CompSettings
        ' Offsets are negated to reach the first line, e.g. an offset of 0.25 is passed as -0.25.
        CompWidth.HeadO = -SurroundHeadOffsetfromDLO
        CompWidth.LeftSideO = -SurroundSideOffsetfromDLO
        CompWidth.RightSideO = -SurroundSideOffsetfromDLO
        CompWidth.SillO = -SurroundSillOffsetfromDLO

        'get OD segments.  Method passes in daylight opening
        'segments but changes them to outside dimensions
        'note method only changes head/sill/sides
        Dim ODSegs() As CompSegment
        ODSegs = CalcCompLengths(oSegs, CompWidth)

        'Build new grille segments for surround
        Dim iSegs() As CompSegment
        Dim lOuter As DrawRegion
        Dim jSegs() As CompSegment
        Dim intCount As Integer

        Dim tSngRadStartAngle As Double
        Dim tSngRadEndAngle As Double
        Dim tSngRadSweepAngle As Double


        ' iSegs copies the geometry fields of ODSegs. ODSegs must hold at least one segment, since
        ' element 0 is read after the loop.
        For intCount = 0 To UBound(ODSegs)
            ReDim Preserve iSegs(intCount)
            ' Points are created fresh so the X and Y writes below go to this copy, not to a Point
            ' held by ODSegs.
            iSegs(intCount).EndPoint = New Point
            iSegs(intCount).StartPoint = New Point
            iSegs(intCount).JoineryEndAngle = ODSegs(intCount).JoineryEndAngle
            iSegs(intCount).EndPoint.X = ODSegs(intCount).EndPoint.X
            iSegs(intCount).EndPoint.Y = ODSegs(intCount).EndPoint.Y
            iSegs(intCount).ISRadius = ODSegs(intCount).ISRadius
            iSegs(intCount).Orientation = ODSegs(intCount).Orientation
            iSegs(intCount).OSRadius = ODSegs(intCount).OSRadius
            iSegs(intCount).JoineryStartAngle = ODSegs(intCount).JoineryStartAngle
            iSegs(intCount).StartPoint.X = ODSegs(intCount).StartPoint.X
            iSegs(intCount).StartPoint.Y = ODSegs(intCount).StartPoint.Y
            iSegs(intCount).RadiusEndAngle = ODSegs(intCount).RadiusEndAngle
            iSegs(intCount).RadiusStartAngle = ODSegs(intCount).RadiusStartAngle
            iSegs(intCount).RadiusSweepAngle = ODSegs(intCount).RadiusSweepAngle
            iSegs(intCount).LineSeg = ODSegs(intCount).LineSeg
            iSegs(intCount).RadSeg = ODSegs(intCount).RadSeg
        Next intCount


        'setup segments for outer surround
        'NOTE: method returns DO for given segs but we want
        'FO.  In this method FO is referred to as outside
        iSegs(0).OAWidth = ODSegs(0).OAWidth
        ' The copy loop skips the OA fields, and the overall extents are read only from element 0,
        ' so they are set here.
        iSegs(0).OAHeight = ODSegs(0).OAHeight
        iSegs(0).OAStartX = ODSegs(0).OAStartX
        iSegs(0).OAStartY = ODSegs(0).OAStartY

        'TFS 11525
        'Reorganized Head/Side/Sill width/offset code so it worked for
        'the fact that passed in segs do not include width

        'check to see if outside passed in segments were same as DO segs
        'if same then offsets passed into Methods were for DO and we want
        'to pass them back in as FO's
        If UBound(oSegs) = UBound(ODSegs) Then
            ' Width minus offset places the second line. With width 2 and offset 0.5, ODSegs sits
            ' at -0.5 and this line at 1.5, so the lines are 2 apart.
            CompWidth.HeadO = SurroundHeadWidth - SurroundHeadOffsetfromDLO
            CompWidth.LeftSideO = SurroundSideWidth - SurroundSideOffsetfromDLO
            CompWidth.RightSideO = SurroundSideWidth - SurroundSideOffsetfromDLO
            CompWidth.SillO = SurroundSillWidth - SurroundSillOffsetfromDLO
        Else
            'otherwise offsets were to outside passed in segs to get
            'inside segs and now we want to go back to the inside line using
            'the widths alone, since the offsets are already in them
            'and pass back in the new ddos
            CompWidth.HeadO = SurroundHeadWidth
            CompWidth.LeftSideO = SurroundSideWidth
            CompWidth.RightSideO = SurroundSideWidth
            CompWidth.SillO = SurroundSillWidth

            ' oSegs is ByRef, so from here the caller's array also refers to the outside segments.
            ' This makes the inner line come from ODSegs rather than from the segments passed in.
            oSegs = ODSegs
        End If

        'get inside line of surround
        jSegs = CalcCompLengths(oSegs, CompWidth)

        'set outer region points to glass 
        If Not oGlass Is Nothing Then
            ' The glass extents are overwritten with the ODSegs bounds, not those of the segments
            ' passed in.
            oGlass.DOStartX = iSegs(0).OAStartX
            oGlass.DOStartY = iSegs(0).OAStartY
            oGlass.DOWidth = iSegs(0).OAWidth
            oGlass.DOHeight = iSegs(0).OAHeight
        End If

        'draw surround
        For intCount = 0 To UBound(iSegs)

            If Not IsNothing(iSegs) And Not IsNothing(jSegs) Then
                ' jSegs must have at least as many entries as iSegs, since both are indexed by
                ' intCount.
                If jSegs.Length > UBound(iSegs) And _
                    iSegs.Length > UBound(iSegs) Then

                    ' Each segment gets its own region, filled with oFill and added to oLayer as a
                    ' separate prime.
                    lOuter = New DrawRegion(oFill)


                    ' A positive outside radius marks an arc. Zero or negative is drawn as
                    ' straight lines.
                    If iSegs(intCount).OSRadius > 0 Then


                        ' need to set radiusegment radius because
                        ' radius of surround segment is saved as constant in xml file,
                        ' but  should be equal to outside radius of grille profile
                        jSegs(intCount).RadSeg.Radius = jSegs(intCount).OSRadius
                        iSegs(intCount).RadSeg.Radius = iSegs(intCount).OSRadius

                        tSngRadStartAngle = jSegs(intCount).RadiusStartAngle
                        tSngRadEndAngle = jSegs(intCount).RadiusEndAngle
                        tSngRadSweepAngle = jSegs(intCount).RadiusSweepAngle
                        'draw arc for outer segment
                        lOuter.AddArc(jSegs(intCount).RadSeg.CenterX, _
                         jSegs(intCount).RadSeg.CenterY, _
                         jSegs(intCount).OSRadius, _
                         tSngRadStartAngle, _
                          tSngRadSweepAngle)
                        ' Create line
                        lOuter.AddLine(jSegs(intCount).EndPoint.X, _
                                       jSegs(intCount).EndPoint.Y, _
                                       iSegs(intCount).EndPoint.X, _
                                       iSegs(intCount).EndPoint.Y)
                        'draw arc for inner segment
                        tSngRadStartAngle = iSegs(intCount).RadiusStartAngle
                        tSngRadEndAngle = iSegs(intCount).RadiusEndAngle
                        tSngRadSweepAngle = iSegs(intCount).RadiusSweepAngle

                        ' The second arc is traced backwards, from its end angle with a negated
                        ' sweep. The two arcs and two connecting lines then form one closed loop:
                        ' along j, j end to i end, back along i, i start to j start.
                        lOuter.AddArc(iSegs(intCount).RadSeg.CenterX, _
                            iSegs(intCount).RadSeg.CenterY, _
                            iSegs(intCount).OSRadius, _
                            tSngRadEndAngle, _
                            -tSngRadSweepAngle)
                        ' Create line
                        lOuter.AddLine(iSegs(intCount).StartPoint.X, _
                                       iSegs(intCount).StartPoint.Y, _
                                       jSegs(intCount).StartPoint.X, _
                                       jSegs(intCount).StartPoint.Y)

                        'save segments for outer region
                        If Not oGlass Is Nothing Then
                            'TFS 10693
                            'Must change radius segment end angle because Draw region uses different end angle and needs to be changed back for radiuss segment
                            oGlass.DOSegments.AddRadiusSegment(iSegs(intCount).RadSeg.Radius, iSegs(intCount).RadSeg.CenterX, iSegs(intCount).RadSeg.CenterY, tSngRadStartAngle, tSngRadSweepAngle)
                        End If

                    Else
                        'draw surround for line type
                        'changed order of points and added line for connecting dlo pts to surround pts
                        If Not jSegs Is Nothing Then
                            ' Line pieces form a closed quadrilateral: along j, across to the i
                            ' end, back along i, across to the j start.
                            lOuter.AddLine(jSegs(intCount).StartPoint.X, _
                                           jSegs(intCount).StartPoint.Y, _
                                           jSegs(intCount).EndPoint.X, _
                                           jSegs(intCount).EndPoint.Y)

                            lOuter.AddLine(jSegs(intCount).EndPoint.X, _
                                           jSegs(intCount).EndPoint.Y, _
                                           iSegs(intCount).EndPoint.X, _
                                           iSegs(intCount).EndPoint.Y)

                            ' Create line
                            lOuter.AddLine(iSegs(intCount).EndPoint.X, _
                                           iSegs(intCount).EndPoint.Y, _
                                           iSegs(intCount).StartPoint.X, _
                                           iSegs(intCount).StartPoint.Y)

                            lOuter.AddLine(iSegs(intCount).StartPoint.X, _
                                           iSegs(intCount).StartPoint.Y, _
                                           jSegs(intCount).StartPoint.X, _
                                           jSegs(intCount).StartPoint.Y)

                        End If

                        'save line segment to glass profile
                        If Not oGlass Is Nothing Then
                            ' The glass records the iSegs line, the same outline whose extents
                            ' were stored above.
                            oGlass.DOSegments.AddLineSegment(iSegs(intCount).StartPoint.X, iSegs(intCount).StartPoint.Y, iSegs(intCount).EndPoint.X, iSegs(intCount).EndPoint.Y)
                        End If

                    End If
                    'add prime to layer
                    oLayer.AddPrime(lOuter)

                End If
            End If
        Next intCount
    End Sub
    Private Function DrawSurround(ByVal oGlass As Glass, ByVal SurroundSillOffset As Single, _
                                               ByVal SurroundSideOffset As Single, _
                                               ByVal SurroundHeadOffset As Single, _
                                               ByVal SurroundSillWidth As Single, _
                                               ByVal SurroundSideWidth As Single, _
                                               ByVal SurroundHeadWidth As Single, _
                                               Optional ByRef ISSurround As SegmentList = Nothing, Optional ByVal StartPoint As DivisionStartPointEnum = DivisionStartPointEnum.Daylight_Opening) As GrilleBarList

        ' Daylight_Opening draws from the glass opening segments, and any other start point uses
        ' the glass segments. ISSurround passes on ByRef, so the caller receives the outline built
        ' there.
        If StartPoint = DivisionStartPointEnum.Daylight_Opening Then
            DrawSurround = DrawSurround(oGlass.DOSegments, oGlass.GlassShape, SurroundSillOffset, _
                                        SurroundSideOffset, SurroundHeadOffset, SurroundSillWidth, _
                                        SurroundSideWidth, SurroundHeadWidth, ISSurround)
        Else
            DrawSurround = DrawSurround(oGlass.GlassSegments, oGlass.GlassShape, SurroundSillOffset, _
                                       SurroundSideOffset, SurroundHeadOffset, SurroundSillWidth, _
                                       SurroundSideWidth, SurroundHeadWidth, ISSurround)
        End If
    End Function

    ''' <summary>
    ''' Builds one surround bar for each inner segment that finds a matching outer segment.
    ''' Unmatched segments add no bar. The returned list is always a list, empty when nothing
    ''' matched.
    ''' </summary>
    Private Function DrawSurround(ByVal oSegList As SegmentList, _
                                  ByVal Shape As WindowTypes, _
                                  ByVal SurroundSillOffset As Single, _
                                  ByVal SurroundSideOffset As Single, _
                                  ByVal SurroundHeadOffset As Single, _
                                  ByVal SurroundSillWidth As Single, _
                                  ByVal SurroundSideWidth As Single, _
                                  ByVal SurroundHeadWidth As Single, _
                                  Optional ByRef ISSurround As SegmentList = Nothing) As GrilleBarList

        Dim OSegs() As CompSegment
        Dim ISegs() As CompSegment
        Dim RetBars As New GrilleBarList
        Dim i As Integer
        ReDim ISegs(oSegList.Count - 1)
        ' Outward facing is always used here, so shapes whose layout depends on facing get the
        ' left-side-first layout.
        ISegs = GetCompSegments(oSegList, Shape, FacingTypes.OUT)
        If Not ISegs Is Nothing Then
            Dim CompWidth = New CompSettings()
            CompWidth.HeadO = -SurroundHeadOffset
            CompWidth.SideO = -SurroundSideOffset
            CompWidth.SillO = -SurroundSillOffset
            ' kSegs, one edge of the band, is the input outline moved by the negated offsets.
            Dim jSegs() As CompSegment = CalcCompLengths(ISegs, CompWidth)
            Dim kSegs() As CompSegment = Nothing
            If Not IsNothing(jSegs) Then
                For i = 0 To UBound(jSegs)
                    ReDim Preserve kSegs(i)
                    kSegs(i).EndPoint = New Point
                    kSegs(i).StartPoint = New Point
                    kSegs(i).JoineryEndAngle = jSegs(i).JoineryEndAngle
                    kSegs(i).EndPoint.X = jSegs(i).EndPoint.X
                    kSegs(i).EndPoint.Y = jSegs(i).EndPoint.Y
                    kSegs(i).ISRadius = jSegs(i).ISRadius
                    kSegs(i).Orientation = jSegs(i).Orientation
                    kSegs(i).OSRadius = jSegs(i).OSRadius
                    kSegs(i).JoineryStartAngle = jSegs(i).JoineryStartAngle
                    kSegs(i).StartPoint.X = jSegs(i).StartPoint.X
                    kSegs(i).StartPoint.Y = jSegs(i).StartPoint.Y
                    kSegs(i).RadiusEndAngle = jSegs(i).RadiusEndAngle
                    kSegs(i).RadiusStartAngle = jSegs(i).RadiusStartAngle
                    kSegs(i).RadiusSweepAngle = jSegs(i).RadiusSweepAngle
                    kSegs(i).LineSeg = jSegs(i).LineSeg
                    kSegs(i).RadSeg = jSegs(i).RadSeg
                Next
            End If

            'Apply the settings to the CompWidth Structure.
            CompWidth = New CompSettings()
            ' With width 2 and offset 0.5, kSegs uses -0.5 and OSegs 1.5, so the band is 2 wide.
            ' OSegs is built from ISegs, not from kSegs.
            CompWidth.HeadO = SurroundHeadWidth - SurroundHeadOffset
            CompWidth.SideO = SurroundSideWidth - SurroundSideOffset 'This could cause an error if side offsets are different for different sides. User enters only one width though
            CompWidth.SillO = SurroundSillWidth - SurroundSillOffset

            'Get points outside of glass extents
            OSegs = CalcCompLengths(ISegs, CompWidth)
            If Not IsNothing(kSegs) Then
                For i = 0 To UBound(kSegs)
                    Dim GrilleBar As New GrilleBar
                    ' -1 means no match. A segment left at -1 produces no bar.
                    Dim sngAngleNum As Integer = -1
                    Dim iAngle As Double
                    Dim jAngle As Double
                    Dim kAngle As Double

                    'TFS 10107 - There was no special provision made to consider tapered grille segments
                    'in this method.  This is a very different situation than in other grille pattern methods
                    'because an outer segment must be used in conjunction with an inner segment. When tapered
                    'segments are used, the main criterium for "fit" is the center of the radius segment.
                    'First find matching segment for rad segments.
                    'Then if we cannot find the match we should iterate through all the line segments to see which is the closest in angle...

                    If kSegs(i).OSRadius > 0 Then
                        For n = 0 To UBound(OSegs)
                            ' Arcs pair by center alone, each coordinate within 1/64 (0.015625).
                            ' Beyond OSRadius > 0, radius and angles are not compared, and the
                            ' first match wins.
                            If OSegs(n).OSRadius > 0 AndAlso
                            Abs(kSegs(i).RadSeg.CenterX - OSegs(n).RadSeg.CenterX) <= 0.015625 AndAlso
                            Abs(kSegs(i).RadSeg.CenterY - OSegs(n).RadSeg.CenterY) <= 0.015625 Then
                                'Found a good match
                                sngAngleNum = n
                                Exit For
                            End If
                        Next
                    Else
                        'Line Segment; Find closest in angle
                        Dim dAngleThis As Double = GetAngle(kSegs(i).LineSeg)
                        Dim dAngleThat As Double
                        For n = 0 To UBound(OSegs)
                            If OSegs(n).OSRadius <= 0 Then
                                dAngleThat = GetAngle(OSegs(n).LineSeg)
                                ' A line pairs with the first outer line whose GetAngle result is
                                ' within 0.15625 radians, about 9 degrees. Outer arcs are never
                                ' considered for a line.
                                If Abs(dAngleThis - dAngleThat) <= 0.15625 OrElse Abs(dAngleThis - dAngleThat) >= 2 * PI - 0.15625 Then
                                    sngAngleNum = n
                                    Exit For
                                End If
                            End If
                        Next

                    End If

                    'Added End Angle which is set to the jAngle from the RadSeg
                    'TFS 1706
                    If sngAngleNum >= 0 And sngAngleNum <= UBound(OSegs) Then
                        'Make sure we have two segments to work with
                        If Not kSegs(i).RadSeg Is Nothing And Not OSegs(sngAngleNum).RadSeg Is Nothing Then
                            ' Arcs whose radii agree within 0.0001 add no segments, so the bar
                            ' stays empty and is not returned.
                            If Not Abs(OSegs(sngAngleNum).OSRadius - kSegs(i).OSRadius) < 0.0001 Then
                                OSegs(sngAngleNum).RadSeg.Radius = OSegs(sngAngleNum).OSRadius
                                kSegs(i).RadSeg.Radius = kSegs(i).OSRadius
                                jAngle = OSegs(sngAngleNum).RadiusEndAngle
                                iAngle = OSegs(sngAngleNum).RadiusStartAngle
                                kAngle = OSegs(sngAngleNum).RadiusSweepAngle
                                GrilleBar.CenterX = OSegs(sngAngleNum).RadSeg.CenterX
                                GrilleBar.CenterY = OSegs(sngAngleNum).RadSeg.CenterY
                                GrilleBar.EndRad = iAngle
                                GrilleBar.Radius = OSegs(sngAngleNum).RadSeg.Radius
                                GrilleBar.StartRad = jAngle
                                GrilleBar.DrawEndX = kSegs(i).EndPoint.X
                                GrilleBar.DrawEndY = kSegs(i).EndPoint.Y
                                'TFS 12851
                                GrilleBar.DrawStartX = kSegs(i).StartPoint.X
                                GrilleBar.DrawStartY = kSegs(i).StartPoint.Y

                                'TFS 11375
                                'Wasn't working because start angle was  zero and end angle was 6.28144
                                'that did not match the strait arc criteria of 6.28319 and 0.0 angles
                                'so adding this segment was skipped.  SO we just fudge the end angle
                                'to equal 2PI exactly

                                If Abs(iAngle) < 0.01745329251994329576923690768489 AndAlso _
                                    Abs(kAngle - 2 * PI) < 0.01745329251994329576923690768489 Then
                                    Dim tRad As New RadiusSegment(OSegs(sngAngleNum).OSRadius, OSegs(sngAngleNum).RadSeg.CenterX, OSegs(sngAngleNum).RadSeg.CenterY, 0, 6.28144F)
                                    GrilleBar.GrilleBarSegments.Add(tRad)
                                    tRad = New RadiusSegment(kSegs(i).ISRadius, kSegs(i).RadSeg.CenterX, kSegs(i).RadSeg.CenterY, 0, 6.28144F)
                                    GrilleBar.GrilleBarSegments.Add(tRad)
                                End If

                                ' Count is 0 here unless the full-circle case above already filled
                                ' the bar, so the two cases never both add segments.
                                If GrilleBar.GrilleBarSegments.Count = 0 Then
                                    Dim tRad As New RadiusSegment(OSegs(sngAngleNum).OSRadius, OSegs(sngAngleNum).RadSeg.CenterX, OSegs(sngAngleNum).RadSeg.CenterY, iAngle, kAngle)
                                    GrilleBar.GrilleBarSegments.Add(tRad)
                                    Dim tLin As New LineSegment(OSegs(sngAngleNum).EndPoint.X, OSegs(sngAngleNum).EndPoint.Y, kSegs(i).EndPoint.X, kSegs(i).EndPoint.Y)
                                    GrilleBar.GrilleBarSegments.Add(tLin)

                                    jAngle = kSegs(i).RadiusEndAngle
                                    iAngle = kSegs(i).RadiusStartAngle
                                    kAngle = kSegs(i).RadiusSweepAngle
                                    ' The inner arc starts at the kSegs end angle with a negated
                                    ' sweep, so outer arc, connector, inner arc and connector join
                                    ' into one closed outline.
                                    tRad = New RadiusSegment(kSegs(i).ISRadius, kSegs(i).RadSeg.CenterX, kSegs(i).RadSeg.CenterY, jAngle, -kAngle)
                                    GrilleBar.GrilleBarSegments.Add(tRad)
                                    tLin = New LineSegment(kSegs(i).StartPoint.X, kSegs(i).StartPoint.Y, OSegs(sngAngleNum).StartPoint.X, OSegs(sngAngleNum).StartPoint.Y)
                                    GrilleBar.GrilleBarSegments.Add(tLin)
                                End If
                            End If
                        ElseIf Not kSegs(i).LineSeg Is Nothing And Not OSegs(sngAngleNum).LineSeg Is Nothing Then
                            ' For line bars, DrawStart and DrawEnd take the inner line.
                            ' GetAngle(GrilleBar) measures a bar from these points.
                            GrilleBar.DrawStartX = kSegs(i).LineSeg.StartX
                            GrilleBar.DrawStartY = kSegs(i).LineSeg.StartY
                            GrilleBar.DrawEndX = kSegs(i).LineSeg.EndX
                            GrilleBar.DrawEndY = kSegs(i).LineSeg.EndY

                            ' Four lines close the bar: along the outer line, to the inner end,
                            ' back along the inner line, then to the outer start.
                            Dim tLin As New LineSegment(OSegs(sngAngleNum).StartPoint.X, OSegs(sngAngleNum).StartPoint.Y, OSegs(sngAngleNum).EndPoint.X, OSegs(sngAngleNum).EndPoint.Y)
                            GrilleBar.GrilleBarSegments.Add(tLin)

                            tLin = New LineSegment(OSegs(sngAngleNum).EndPoint.X, OSegs(sngAngleNum).EndPoint.Y, kSegs(i).EndPoint.X, kSegs(i).EndPoint.Y)
                            GrilleBar.GrilleBarSegments.Add(tLin)

                            tLin = New LineSegment(kSegs(i).EndPoint.X, kSegs(i).EndPoint.Y, kSegs(i).StartPoint.X, kSegs(i).StartPoint.Y)
                            GrilleBar.GrilleBarSegments.Add(tLin)

                            tLin = New LineSegment(kSegs(i).StartPoint.X, kSegs(i).StartPoint.Y, OSegs(sngAngleNum).StartPoint.X, OSegs(sngAngleNum).StartPoint.Y)
                            GrilleBar.GrilleBarSegments.Add(tLin)
                        End If

                        GrilleBar.GrilleBarType = GrilleBarTypes.Surround
                        ' The type is set either way, but only bars with geometry are returned.
                        If GrilleBar.GrilleBarSegments.Count > 0 Then
                            RetBars.Add(GrilleBar)
                        End If
                    End If
                Next
            End If
            ' ISSurround is built only when the caller passes a list. The list is then replaced,
            ' not appended to.
            If Not ISSurround Is Nothing Then
                Dim tSegList As New SegmentList
                Dim tempArray As CompSegment()

                ' The side width alone picks the source for every segment: negative uses OSegs,
                ' otherwise kSegs.
                If SurroundSideWidth < 0 Then
                    tempArray = OSegs
                Else
                    tempArray = kSegs
                End If

                If Not IsNothing(tempArray) Then
                    For i = 0 To UBound(tempArray)
                        'Modified to check actual radius instead of a boolean TFS:2679
                        If tempArray(i).OSRadius > 0.0 Then
                            'Modified this to capture surround from Rad Seg instead of line
                            'because of small length pieces on top and bottom arc.
                            Dim jAngle As Double = tempArray(i).RadiusEndAngle
                            Dim iAngle As Double = tempArray(i).RadiusStartAngle
                            Dim kAngle As Double = tempArray(i).RadiusSweepAngle
                            ' The arc starts at end minus sweep: end 3.0 with sweep 1.0 starts at
                            ' 2.0.
                            Dim tRad As New RadiusSegment(tempArray(i).OSRadius, tempArray(i).RadSeg.CenterX, tempArray(i).RadSeg.CenterY, jAngle - kAngle, kAngle)

                            'Added the following code because the arc end angle should come back as 6.2832 or 2PI
                            'Radius Segment end angle is 6.28144
                            'If radius segment startangle = 0 thats fine but radius segment end angle = 6.28144 and radseg.sweepangle = 6.2832 causes problems
                            'This code simply fudges the end angle to equal 2 PI so that it returns a full circle if
                            'the angle rounds to 2 PI when the start and end angle are equal to 2PI in case you are wondering

                            If Abs(-tRad.StartAngle - 2 * PI) < 0.01745329251994329576923690768489 AndAlso
                                Abs(tRad.EndAngle - 2 * PI) < 0.01745329251994329576923690768489 Then
                                ' This is the same 0 to 6.28144 form the full-circle bars use
                                ' above.
                                tRad.StartAngle = 0
                                tRad.EndAngle = 6.28144F
                            End If
                            tSegList.Add(tRad)
                        Else
                            tSegList.Add(New LineSegment(tempArray(i).StartPoint.X, tempArray(i).StartPoint.Y, tempArray(i).EndPoint.X, tempArray(i).EndPoint.Y))
                        End If
                    Next
                End If

                ISSurround = tSegList
            End If
        End If
        Return RetBars
    End Function

    ''' <summary>
    ''' Wraps each segment in a CompSegment in list order and sets Orientation by index for the
    ''' shape. Only Seg and Orientation are set. A count the shape does not expect leaves
    ''' Orientation at its default, and an empty list gives an empty array.
    ''' </summary>
    Private Function GetCompSegments(ByVal oSegList As SegmentList, _
                                      ByVal SegShape As WindowTypes, _
                                      ByVal ShapeFacing As FacingTypes) As CompSegment()

        Dim OSegs(oSegList.Count - 1) As CompSegment
        Dim i As Integer
        Dim iSeg As ISegment
        'TFS 13665 - Need to determine which line segments are in sill/head
        'elements based on shape type due to winders, segements will be out of phase (i.e. all segs)
        i = 0
        ' Orientation is assigned by position below, so the list order must match the shape's
        ' layout, e.g. left, head, right, sill for four segments.
        For Each iSeg In oSegList
            OSegs(i).Seg = iSeg
            i += 1
        Next

        Select Case SegShape
            Case WindowTypes.eArchedtop, WindowTypes.eRound, WindowTypes.eEllipse, _
                 WindowTypes.eTriangle, WindowTypes.eSemicircular, WindowTypes.ePentagon, WindowTypes.eCricle, _
                 WindowTypes.ThreeSideBay
                Select Case UBound(OSegs)
                    Case 3
                        OSegs(0).Orientation = CSOrientation.LeftSide     'left side
                        OSegs(1).Orientation = CSOrientation.Head      'head
                        OSegs(2).Orientation = CSOrientation.RightSide   'right side
                        OSegs(3).Orientation = CSOrientation.Sill     'sill
                    Case 2
                        ' With three segments, facing decides whether the side present is the
                        ' right one or the left one.
                        If ShapeFacing = FacingTypes.IN Then
                            OSegs(0).Orientation = CSOrientation.Head      'head
                            OSegs(1).Orientation = CSOrientation.RightSide   'right side
                            OSegs(2).Orientation = CSOrientation.Sill     'sill
                        Else
                            OSegs(0).Orientation = CSOrientation.LeftSide     'left side
                            OSegs(1).Orientation = CSOrientation.Head      'head
                            OSegs(2).Orientation = CSOrientation.Sill     'sill
                        End If
                    Case 1
                        OSegs(0).Orientation = CSOrientation.Head      'head
                        OSegs(1).Orientation = CSOrientation.Sill     'sill
                End Select
            Case WindowTypes.eTrapezoid
                If UBound(OSegs) = 4 Then
                    OSegs(0).Orientation = CSOrientation.LeftSide     'left side
                    OSegs(1).Orientation = CSOrientation.Head      'head
                    OSegs(2).Orientation = CSOrientation.Head      'head
                    OSegs(3).Orientation = CSOrientation.RightSide   'right side
                    OSegs(4).Orientation = CSOrientation.Sill     'sill
                End If
            Case WindowTypes.LJamb
                If UBound(OSegs) = 5 Then
                    OSegs(0).Orientation = CSOrientation.LeftSide     'left side
                    OSegs(1).Orientation = CSOrientation.Head      'head
                    OSegs(2).Orientation = CSOrientation.Head      'head
                    OSegs(3).Orientation = CSOrientation.Head      'head
                    OSegs(4).Orientation = CSOrientation.RightSide   'right side
                    OSegs(5).Orientation = CSOrientation.Sill     'sill
                End If
            Case WindowTypes.HalfCircle
                If UBound(OSegs) = 3 Then
                    OSegs(0).Orientation = CSOrientation.Head      'head
                    OSegs(1).Orientation = CSOrientation.Head      'head
                    OSegs(2).Orientation = CSOrientation.Head      'head
                    OSegs(3).Orientation = CSOrientation.Sill      'sill
                End If
            Case WindowTypes.Unevenoctagon
                If UBound(OSegs) = 5 Then
                    OSegs(0).Orientation = CSOrientation.LeftSide
                    OSegs(1).Orientation = CSOrientation.Head
                    OSegs(2).Orientation = CSOrientation.Head
                    OSegs(3).Orientation = CSOrientation.Head
                    OSegs(4).Orientation = CSOrientation.RightSide
                    OSegs(5).Orientation = CSOrientation.Sill
                End If
            Case WindowTypes.RoundTop
                If UBound(OSegs) = 1 Then
                    OSegs(0).Orientation = CSOrientation.Head        'head
                    OSegs(1).Orientation = CSOrientation.Sill        'Sill
                End If
            Case WindowTypes.eParallelogram, WindowTypes.Hipped, _
                WindowTypes.Picture, WindowTypes.Transom
                ' These shapes mark every segment as head, so only the head offset applies to
                ' them.
                For i = 0 To UBound(OSegs)
                    OSegs(i).Orientation = CSOrientation.Head        'head
                Next
            Case WindowTypes.eBackToBack
                If UBound(OSegs) = 2 Then
                    OSegs(0).Orientation = CSOrientation.Head      'head
                    OSegs(1).Orientation = CSOrientation.Head      'head
                    OSegs(2).Orientation = CSOrientation.Sill     'sill
                End If
            Case WindowTypes.FiveSideBay
                If UBound(OSegs) = 4 Then
                    OSegs(0).Orientation = CSOrientation.LeftSide     'left side
                    OSegs(1).Orientation = CSOrientation.Head      'head
                    OSegs(2).Orientation = CSOrientation.Head      'head
                    OSegs(3).Orientation = CSOrientation.RightSide   'right side
                    OSegs(4).Orientation = CSOrientation.Sill     'sill
                End If
            Case WindowTypes.eDoor
                Select Case UBound(OSegs)
                    Case 1
                        OSegs(0).Orientation = CSOrientation.Head      'head
                        OSegs(1).Orientation = CSOrientation.Sill     'sill
                    Case 3
                        OSegs(0).Orientation = CSOrientation.LeftSide     'left side
                        OSegs(1).Orientation = CSOrientation.Head      'head
                        OSegs(2).Orientation = CSOrientation.RightSide   'right side
                        OSegs(3).Orientation = CSOrientation.Sill     'sill
                End Select
            Case WindowTypes.eGable
                If UBound(OSegs) = 2 Then
                    OSegs(0).Orientation = CSOrientation.Head      'head
                    OSegs(1).Orientation = CSOrientation.Head      'head
                    OSegs(2).Orientation = CSOrientation.Sill     'sill
                End If
            Case WindowTypes.eCShape
                If UBound(OSegs) = 4 Then
                    OSegs(0).Orientation = CSOrientation.LeftSide     'left side
                    OSegs(1).Orientation = CSOrientation.Head      'head
                    OSegs(2).Orientation = CSOrientation.Head      'head
                    OSegs(3).Orientation = CSOrientation.RightSide   'right side
                    OSegs(4).Orientation = CSOrientation.Sill     'sill
                End If
            Case WindowTypes.HalfArchtop
                If UBound(OSegs) = 3 Then 'use to shape facing to dertermine left/right
                    If ShapeFacing = FacingTypes.IN Then
                        OSegs(0).Orientation = CSOrientation.Head      'head
                        OSegs(1).Orientation = CSOrientation.Head      'head
                        OSegs(2).Orientation = CSOrientation.RightSide   'right side
                    Else
                        OSegs(0).Orientation = CSOrientation.LeftSide     'left side
                        OSegs(1).Orientation = CSOrientation.Head      'head
                        OSegs(2).Orientation = CSOrientation.Head      'head
                    End If
                    OSegs(3).Orientation = CSOrientation.Sill     'sill
                End If
            Case WindowTypes.SixSideBay
                If UBound(OSegs) = 4 Then
                    OSegs(0).Orientation = CSOrientation.LeftSide     'left side
                    OSegs(1).Orientation = CSOrientation.Head      'head
                    OSegs(2).Orientation = CSOrientation.Head      'head
                    OSegs(3).Orientation = CSOrientation.RightSide   'right side
                    OSegs(4).Orientation = CSOrientation.Sill     'sill
                End If
            Case WindowTypes.ePentagonCut, WindowTypes.RightTriangle
                If UBound(OSegs) = 2 Then 'use to shape facing to dertermine left/right
                    If ShapeFacing = FacingTypes.IN Then
                        OSegs(0).Orientation = CSOrientation.Head      'head
                        OSegs(1).Orientation = CSOrientation.RightSide   'right side
                    Else
                        OSegs(0).Orientation = CSOrientation.LeftSide     'left side
                        OSegs(1).Orientation = CSOrientation.Head      'head
                    End If
                    OSegs(2).Orientation = CSOrientation.Sill     'sill
                End If
            Case WindowTypes.eBow
                If UBound(OSegs) = 3 Then
                    OSegs(0).Orientation = CSOrientation.LeftSide     'left side
                    OSegs(1).Orientation = CSOrientation.Head      'head
                    OSegs(2).Orientation = CSOrientation.RightSide   'right side
                    OSegs(3).Orientation = CSOrientation.Sill     'sill
                End If
            Case WindowTypes.eQuarterRound
                If UBound(OSegs) = 2 Then 'use to shape facing to dertermine left/right
                    If ShapeFacing = FacingTypes.IN Then
                        OSegs(0).Orientation = CSOrientation.Head      'head
                        OSegs(1).Orientation = CSOrientation.RightSide   'right side
                    Else
                        OSegs(0).Orientation = CSOrientation.LeftSide     'left side
                        OSegs(1).Orientation = CSOrientation.Head      'head
                    End If
                    OSegs(2).Orientation = CSOrientation.Sill     'sill
                End If
            Case WindowTypes.Diamond
                If UBound(OSegs) = 3 Then
                    OSegs(0).Orientation = CSOrientation.Head      'head
                    OSegs(1).Orientation = CSOrientation.Head      'head
                    OSegs(2).Orientation = CSOrientation.Head      'head
                    OSegs(3).Orientation = CSOrientation.Head      'head
                End If
        End Select


        GetCompSegments = OSegs

    End Function

    ''' <summary>
    ''' Computes the bounding box: start is the minimum X and Y, and width and height run to the
    ''' maximum. Arcs contribute the points from GetArcWidthHeight. Lines (1,2)-(5,2) and
    ''' (5,2)-(5,7) give start (1,2), width 4, height 5. An empty list gives all zeros.
    ''' </summary>
    Private Sub GetOAValues(ByVal SegList As SegmentList, ByRef sngStartX As Single, ByRef sngStartY As Single, ByRef sngWidth As Single, ByRef sngHeight As Single)
        'refer to method GetOADimensions in class Glass for parameters
        'SegList should be daylight opening segments

        'setup initial parameters
        sngStartX = 0
        sngStartY = 0

        'get overall width/height
        Dim lSeg As LineSegment
        Dim rseg As RadiusSegment
        Dim tStartX As Single
        Dim tEndX As Single
        Dim tStartY As Single
        Dim tEndY As Single
        Dim tRect As RadiusBox
        Dim tempISegment As ISegment
        Dim tMaxY As Single = 0
        Dim tMaxX As Single = 0


        For Each tempISegment In SegList
            If tempISegment.SegmentType = SegmentTypes.Line Then
                lSeg = tempISegment
                tStartX = lSeg.StartX
                tStartY = lSeg.StartY
                tEndX = lSeg.EndX
                tEndY = lSeg.EndY
            Else
                rseg = tempISegment
                tRect = GetArcWidthHeight(rseg.CenterX, rseg.CenterY, rseg.Radius, rseg.StartAngle, rseg.EndAngle)
                tStartX = tRect.StartPoint.X
                tStartY = tRect.StartPoint.Y
                tEndX = tRect.EndPoint.X
                tEndY = tRect.EndPoint.Y
            End If

            ' All four values at zero is read as "not yet seeded", so the first segment seeds the
            ' box. The check runs on every pass, not only the first.
            If sngStartX = 0 And sngStartY = 0 And tMaxX = 0 And tMaxY = 0 Then
                sngStartX = tStartX
                sngStartY = tStartY
                tMaxX = tEndX
                tMaxY = tEndY
            End If
            If sngStartX > tStartX Then sngStartX = tStartX
            If sngStartX > tEndX Then sngStartX = tEndX
            If tMaxY < tStartY Then tMaxY = tStartY
            If tMaxY < tEndY Then tMaxY = tEndY
            If tMaxX < tStartX Then tMaxX = tStartX
            If tMaxX < tEndX Then tMaxX = tEndX
            If sngStartY > tStartY Then sngStartY = tStartY
            If sngStartY > tEndY Then sngStartY = tEndY

        Next

        sngWidth = tMaxX - sngStartX
        sngHeight = tMaxY - sngStartY
    End Sub

    Private Function GetAngle(oLine As LineSegment) As Double
        'LineSegment Angle
        GetAngle = GetAngle(oLine.StartX, oLine.StartY, oLine.EndX, oLine.EndY)
    End Function

    Private Function GetAngle(oGB As GrilleBar) As Double
        'GrilleBar Angle
        'TFS 12851
        'Changed ot pass in draw stat point and draw end point instead of just start point and endpoint
        GetAngle = GetAngle(oGB.DrawStartX, oGB.DrawStartY, oGB.DrawEndX, oGB.DrawEndY)
    End Function


    ''' <summary>
    ''' Returns the direction from start to end in radians, in [0, 2π), measured from the positive X
    ''' axis toward increasing Y. (0,0)-(1,1) gives π/4, (0,0)-(-1,1) gives 3π/4, and (0,0)-(1,-1)
    ''' gives 7π/4.
    ''' </summary>
    Private Function GetAngle(ByVal TempStartX As Double, ByVal TempStartY As Double, ByVal TempEndX As Double, ByVal TempEndY As Double) As Double
        'Overloaded to get passed angles provided either single or double values
        'TFS 1706
        Dim iAngle As Double
        ' X values equal to 8 decimals count as vertical, which avoids dividing by a zero dx.
        ' Identical points also land here and give 3π/2.
        If Math.Round(TempStartX, 8) = Math.Round(TempEndX, 8) Then
            If TempStartY < TempEndY Then
                iAngle = PI / 2
            Else
                iAngle = 3 * PI / 2
            End If
        Else
            iAngle = Math.Atan(Math.Abs((TempStartY - TempEndY) / (TempStartX - TempEndX)))
            If TempStartX < TempEndX Then
                If TempStartY < TempEndY Then
                    iAngle = iAngle
                Else
                    ' A rightward horizontal line reaches here with Atan = 0 and gives 2π. The
                    ' loop below brings it back to 0, so results stay in [0, 2π).
                    iAngle = 2 * PI - iAngle
                End If
            Else
                If TempStartY < TempEndY Then
                    iAngle = PI - iAngle
                Else
                    iAngle = PI + iAngle
                End If
            End If
        End If
        'added this code for apply neg angles to the header when the end result is 360
        Do While iAngle >= 2 * PI
            iAngle -= 2 * PI
        Loop
        GetAngle = iAngle
    End Function

    ''' <summary>
    ''' Widens Single inputs and defers to the Double version.
    ''' </summary>
    Private Function GetAngle(ByVal TempStartX As Single, ByVal TempStartY As Single, ByVal TempEndX As Single, ByVal TempEndY As Single) As Double
        GetAngle = GetAngle(CDbl(TempStartX), CDbl(TempStartY), CDbl(TempEndX), CDbl(TempEndY))
    End Function
#End Region
End Class
