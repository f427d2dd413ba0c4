' Builds grille geometry for the GP13 pattern in two independent parts. GetGothicGrilleBar asks
' several glass layers for the same arched bars and merges their segments into one list by index.
' It then derives each bar's start angle and sweep from its draw points. CalcCompLengths takes an
' outline of line and arc segments, trims copies of them, and works out joinery angles, connection
' points, arc sweeps and a signed length for each piece. It stores the outline's overall box on
' the first element and re-runs itself whenever pieces with no positive length are dropped.
' GetArcWidthHeight supplies each arc's bounding box to that pass.
Imports WeltaRia.Toolkit
Imports WeltaRia.Toolkit.EnumHelper
Partial Public Class GP13
    Inherits clsGrillePattern

    ''' <summary>
    ''' Starts from the bars oGlass returns at barThickness and overlays other layers in a fixed
    ''' order: internal grilles, then surround glass, then spacer glass, then exterior grilles. Each
    ''' overlay is applied only when its list has the same count as the main list, and only to bars
    ''' whose overlay item has segments. Pairing is by index, so both calls must return bars in the
    ''' same order. Because the spacer step runs after the first internal step, spacer segments win
    ''' wherever both exist.
    ''' </summary>
    Public Function GetGothicGrilleBar(ByVal pointX As Single, ByVal pointY As Single, ByVal centerX As Single, ByVal centerY As Single, ByVal barThickness As Single, ByVal dDirection As Glass.Direction, ByVal gType As Glass.Gothic, ByVal sprLineBar As LineSegment, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, ByRef JoineryType As JoineryInfo) As GrilleBarList

        Dim oGrilleBar As GrilleBar
        Dim oGrilleBarList As GrilleBarList
        Dim oISGrilleBarList As GrilleBarList
        Dim oSURGrilleBarList As GrilleBarList
        Dim dEndAngle As Double
        Dim dStartAngle As Double
        Dim X As Integer

        ' A second list is built on the same glass with the internal grille thickness, and its
        ' segments become the internal segments of the matching bar. If the counts differ, nothing
        ' is copied and the internal segments stay as GetGothicGrilleBar left them.
        If JoineryType.InternalGrilles.BarThickness > 0 Then
            oGrilleBarList = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, dDirection, gType, sprLineBar)
            oISGrilleBarList = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.InternalGrilles.BarThickness, dDirection, gType, sprLineBar)
            If oGrilleBarList.Count = oISGrilleBarList.Count Then
                For X = 0 To oISGrilleBarList.Count - 1
                    If oISGrilleBarList.Item(X).GrilleBarSegments.Count > 0 Then
                        oGrilleBarList.Item(X).GrilleBarSegmentsInternal = oISGrilleBarList.Item(X).GrilleBarSegments
                    End If
                Next
            End If
        Else
            ' With no internal grille thickness, only the main list at barThickness is built.
            oGrilleBarList = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, dDirection, gType, sprLineBar)
        End If

        ' Surround glass replaces both the visible segments and the four draw coordinates. The
        ' angle pass at the end therefore measures from the surround's endpoints, not from
        ' oGlass's.
        If Not oSurroundGlass Is Nothing Then
            oSURGrilleBarList = oSurroundGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, dDirection, gType, sprLineBar)
            If oGrilleBarList.Count = oSURGrilleBarList.Count Then
                For X = 0 To oSURGrilleBarList.Count - 1
                    If oSURGrilleBarList.Item(X).GrilleBarSegments.Count > 0 Then
                        oGrilleBarList.Item(X).GrilleBarSegments = oSURGrilleBarList.Item(X).GrilleBarSegments
                        oGrilleBarList.Item(X).DrawStartY = oSURGrilleBarList.Item(X).DrawStartY
                        oGrilleBarList.Item(X).DrawEndY = oSURGrilleBarList.Item(X).DrawEndY
                        oGrilleBarList.Item(X).DrawStartX = oSURGrilleBarList.Item(X).DrawStartX
                        oGrilleBarList.Item(X).DrawEndX = oSURGrilleBarList.Item(X).DrawEndX
                    End If
                Next
            End If
        End If

        ' This block applies only when internal grilles are drawn to cut length and a spacer glass
        ' exists. Its segments overwrite the internal segments set in the first block, at the
        ' internal bar thickness.
        If JoineryType.InternalGrilles.BarThickness > 0 And JoineryType.InternalGrilles.DrawToCutLength And Not oSpacerGlass Is Nothing Then
            oSURGrilleBarList = oSpacerGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.InternalGrilles.BarThickness, dDirection, gType, sprLineBar)
            If oGrilleBarList.Count = oSURGrilleBarList.Count Then
                For X = 0 To oSURGrilleBarList.Count - 1
                    If oSURGrilleBarList.Item(X).GrilleBarSegments.Count > 0 Then
                        oGrilleBarList.Item(X).GrilleBarSegmentsInternal = oSURGrilleBarList.Item(X).GrilleBarSegments
                    End If
                Next
            End If
        End If

        ' Exterior grille segments go into GrilleBarSegmentsAirSpace at the exterior bar
        ' thickness. They are computed on the exterior grille's own glass when drawing to cut
        ' length and that glass is set, and on oGlass otherwise.
        If JoineryType.ExteriorGrilles.DrawGrilleBars Then
            If JoineryType.ExteriorGrilles.DrawToCutLength And Not JoineryType.ExteriorGrilles.Glass Is Nothing Then
                oSURGrilleBarList = JoineryType.ExteriorGrilles.Glass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.ExteriorGrilles.BarThickness, dDirection, gType, sprLineBar)
            Else
                oSURGrilleBarList = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.ExteriorGrilles.BarThickness, dDirection, gType, sprLineBar)
            End If
            If oGrilleBarList.Count = oSURGrilleBarList.Count Then
                For X = 0 To oSURGrilleBarList.Count - 1
                    If oSURGrilleBarList.Item(X).GrilleBarSegments.Count > 0 Then
                        oGrilleBarList.Item(X).GrilleBarSegmentsAirSpace = oSURGrilleBarList.Item(X).GrilleBarSegments
                    End If
                Next
            End If
        End If

        ' dEndAngle holds the angle from the bar centre to the draw start, and dStartAngle the
        ' angle to the draw end. StartRad is therefore the start-point angle and EndRad the sweep
        ' between the two points. For example, a start at 0.5 rad and an end at 2.0 rad give
        ' StartRad 0.5 and EndRad 1.5.
        For Each oGrilleBar In oGrilleBarList
            dEndAngle = GetAngle(oGrilleBar.CenterX, oGrilleBar.CenterY, oGrilleBar.DrawStartX, oGrilleBar.DrawStartY)
            dStartAngle = GetAngle(oGrilleBar.CenterX, oGrilleBar.CenterY, oGrilleBar.DrawEndX, oGrilleBar.DrawEndY)

            oGrilleBar.StartRad = CSng(dEndAngle)
            oGrilleBar.EndRad = CSng(dStartAngle - dEndAngle)
        Next

        Return oGrilleBarList

    End Function

    ''' <summary>
    ''' Both parameters are ByRef and both get changed. Each caller entry has its Seg and typed
    ''' segment field pointed at the same object, and CS may get its left and right side values
    ''' filled in. The returned array holds independent copies, so trimming never moves the caller's
    ''' geometry. An entry whose Seg, LineSeg and RadSeg are all Nothing is copied with only its
    ''' Orientation.
    ''' </summary>
    Private Function CalcCompLengths(ByRef oCompSegs() As CompSegment, ByRef CS As CompSettings) As CompSegment()

        Dim L1, L2, L3, sngAngle As Double
        Dim sngAngle2 As Double
        Dim X, JIndex, I As Integer
        Dim oLineSegs(1) As LineSegment
        Dim oConLine As LineSegment
        Dim oConnectionLocation As Point
        Dim oRadSeg(1) As RadiusSegment
        Dim sngCS(1) As Single
        Dim oCompSeg As CompSegment
        Dim oAdjCompSeg As CompSegment
        Dim oNewCompSegs() As CompSegment
        Dim oKeptCompSegs() As CompSegment
        Dim dClockAngle As Double
        Dim blnAdd As Boolean
        Dim IArray() As Integer

        Dim dStartArc As Double
        Dim dEndArc As Double

        ' Each entry gets a fresh LineSegment or RadiusSegment built from the source values. Seg
        ' and the typed field (LineSeg or RadSeg) are kept pointing at the same object in both
        ' arrays. This lets later code read either field.
        ReDim oNewCompSegs(UBound(oCompSegs))
        For X = 0 To UBound(oCompSegs)
            oNewCompSegs(X).Orientation = oCompSegs(X).Orientation
            If Not oCompSegs(X).Seg Is Nothing Then
                If oCompSegs(X).Seg.SegmentType = SegmentTypes.Line Then
                    oConLine = CType(oCompSegs(X).Seg, LineSegment)
                    oNewCompSegs(X).LineSeg = New LineSegment(oConLine.StartX, oConLine.StartY, oConLine.EndX, oConLine.EndY)
                    oNewCompSegs(X).Seg = oNewCompSegs(X).LineSeg
                    oCompSegs(X).LineSeg = CType(oCompSegs(X).Seg, LineSegment)
                Else
                    oRadSeg(0) = CType(oCompSegs(X).Seg, RadiusSegment)
                    oNewCompSegs(X).RadSeg = New RadiusSegment(oRadSeg(0).Radius, oRadSeg(0).CenterX, oRadSeg(0).CenterY, oRadSeg(0).StartAngle, oRadSeg(0).EndAngle)
                    oNewCompSegs(X).Seg = oNewCompSegs(X).RadSeg
                    oCompSegs(X).RadSeg = CType(oCompSegs(X).Seg, RadiusSegment)
                End If
            Else
                If Not oCompSegs(X).LineSeg Is Nothing Then
                    oNewCompSegs(X).LineSeg = New LineSegment(oCompSegs(X).LineSeg.StartX, oCompSegs(X).LineSeg.StartY, oCompSegs(X).LineSeg.EndX, oCompSegs(X).LineSeg.EndY)
                    oNewCompSegs(X).Seg = oNewCompSegs(X).LineSeg
                    oCompSegs(X).Seg = oCompSegs(X).LineSeg
                ElseIf Not oCompSegs(X).RadSeg Is Nothing Then
                    oNewCompSegs(X).RadSeg = New RadiusSegment(oCompSegs(X).RadSeg.Radius, oCompSegs(X).RadSeg.CenterX, oCompSegs(X).RadSeg.CenterY, oCompSegs(X).RadSeg.StartAngle, oCompSegs(X).RadSeg.EndAngle)
                    oNewCompSegs(X).Seg = oNewCompSegs(X).RadSeg
                    oCompSegs(X).Seg = oCompSegs(X).RadSeg
                End If
            End If
        Next

        ' Trimming runs on the copies only, so the geometry passed in keeps its original
        ' endpoints.
        TrimSegments(oNewCompSegs)

        ' Looks for left and right side segments whose join with the previous or next neighbour
        ' gives a NaN coordinate. Neighbours wrap around, so the first segment pairs with the
        ' last. A segment can be listed twice when both of its joins fail; this does no harm
        ' because the lookup below only tests membership.
        JIndex = 0
        For X = 0 To UBound(oNewCompSegs)
            If oNewCompSegs(X).Orientation = CSOrientation.LeftSide Or oNewCompSegs(X).Orientation = CSOrientation.RightSide Then
                If X > 0 Then
                    oConnectionLocation = GetConnectionLoc(oNewCompSegs(X - 1), oNewCompSegs(X), 0, 0)
                Else
                    oConnectionLocation = GetConnectionLoc(oNewCompSegs(UBound(oNewCompSegs)), oNewCompSegs(X), 0, 0)
                End If
                If Not oConnectionLocation Is Nothing Then
                    If Single.IsNaN(oConnectionLocation.X) Or Single.IsNaN(oConnectionLocation.Y) Then
                        ReDim Preserve IArray(JIndex)
                        IArray(JIndex) = X
                        JIndex += 1
                    End If
                End If
                If X < UBound(oNewCompSegs) Then
                    oConnectionLocation = GetConnectionLoc(oNewCompSegs(X), oNewCompSegs(X + 1), 0, 0)
                Else
                    oConnectionLocation = GetConnectionLoc(oNewCompSegs(X), oNewCompSegs(0), 0, 0)
                End If
                If Not oConnectionLocation Is Nothing Then
                    If Single.IsNaN(oConnectionLocation.X) Or Single.IsNaN(oConnectionLocation.Y) Then
                        ReDim Preserve IArray(JIndex)
                        IArray(JIndex) = X
                        JIndex += 1
                    End If
                End If
            End If
        Next

        ' The array is rebuilt without the flagged indices only when at least one was found.
        ' JIndex is then reused as the loop counter over IArray.
        ReDim oKeptCompSegs(0)
        I = 0
        If JIndex > 0 Then
            For X = 0 To UBound(oNewCompSegs)
                blnAdd = True
                For JIndex = 0 To UBound(IArray)
                    If IArray(JIndex) = X Then blnAdd = False
                Next
                If blnAdd = True Then
                    ReDim Preserve oKeptCompSegs(I)
                    oKeptCompSegs(I) = oNewCompSegs(X)
                    I += 1
                End If
            Next
            oNewCompSegs = oKeptCompSegs
        End If

        'Do For Comp Seg(X)
        For X = 0 To UBound(oNewCompSegs)
            ' Cut angles are reset to -1 on every segment at the start of this pass.
            oNewCompSegs(X).StartCutAngle = -1
            oNewCompSegs(X).EndCutAngle = -1
            If oNewCompSegs(X).Seg.SegmentType = SegmentTypes.Line Then
                oNewCompSegs(X).LineSeg = CType(oNewCompSegs(X).Seg, LineSegment) 'Needed for Line for loop under this
            Else
                oNewCompSegs(X).RadSeg = CType(oNewCompSegs(X).Seg, RadiusSegment) 'Needed for Line for loop under this

                ' A positive arc EndAngle pushes the head offsets outward, and any other value
                ' pulls them inward. For example, with radius 20, HeadO 1 and HeadT 2, OSRadius is
                ' 23 and ISRadius 21. With a non-positive EndAngle they become 17 and 19.
                If oNewCompSegs(X).RadSeg.EndAngle > 0 Then
                    oNewCompSegs(X).OSRadius = oNewCompSegs(X).RadSeg.Radius + CS.HeadO + CS.HeadT
                    oNewCompSegs(X).ISRadius = oNewCompSegs(X).RadSeg.Radius + CS.HeadO
                Else
                    oNewCompSegs(X).OSRadius = oNewCompSegs(X).RadSeg.Radius - CS.HeadO - CS.HeadT
                    oNewCompSegs(X).ISRadius = oNewCompSegs(X).RadSeg.Radius - CS.HeadO
                End If
            End If
            ' JIndex points at the previous segment, wrapping to the last one for the first
            ' segment. This closes the outline.
            If X = 0 Then
                JIndex = UBound(oNewCompSegs)
            Else
                JIndex = X - 1
            End If
            Dim oCompSegB As CompSegment = oNewCompSegs(JIndex)

            '-----------Calculate Joinery Angle--------------------------------------------------------------------------------
            If oNewCompSegs(X).Seg.SegmentType = SegmentTypes.Line And oCompSegB.Seg.SegmentType = SegmentTypes.Line Then
                'Compound Seg Line Both sides lines-------------------------------------
                oLineSegs(0) = CType(oCompSegB.Seg, LineSegment)
                oLineSegs(1) = CType(oNewCompSegs(X).LineSeg, LineSegment)

                ' Law of cosines on the corner the two lines share. L1 and L2 are the line lengths
                ' and L3 spans from the previous start to the current end. For example,
                ' (0,0)-(3,0) followed by (3,0)-(3,4) gives 3, 4 and 5, so the cosine is 0 and the
                ' angle is π/2. This relies on the previous line's end meeting the current line's
                ' start.
                L1 = Math.Sqrt(Math.Pow((oLineSegs(0).StartX - oLineSegs(0).EndX), 2) + Math.Pow((oLineSegs(0).StartY - oLineSegs(0).EndY), 2))
                L2 = Math.Sqrt(Math.Pow((oLineSegs(1).StartX - oLineSegs(1).EndX), 2) + Math.Pow((oLineSegs(1).StartY - oLineSegs(1).EndY), 2))
                L3 = Math.Sqrt(Math.Pow((oLineSegs(0).StartX - oLineSegs(1).EndX), 2) + Math.Pow((oLineSegs(0).StartY - oLineSegs(1).EndY), 2))

                sngAngle = Math.Acos((Math.Pow(L1, 2) + Math.Pow(L2, 2) - Math.Pow(L3, 2)) / (2 * L1 * L2))

                ' The same angle is stored on both sides of the joint: the start of the current
                ' segment and the end of the previous one.
                oNewCompSegs(X).JoineryStartAngle = sngAngle
                oNewCompSegs(JIndex).JoineryEndAngle = sngAngle
            ElseIf oNewCompSegs(X).Seg.SegmentType = SegmentTypes.Line Or oCompSegB.Seg.SegmentType = SegmentTypes.Line Then
                '------------Compound Seg Line Side and Radius Side-----------------------------------------
                If oNewCompSegs(X).Seg.SegmentType = SegmentTypes.Radius Then
                    ' In a line-arc join, the arc goes into oRadSeg(0) and the line into
                    ' oLineSegs(0), whichever of the two comes first.
                    oRadSeg(0) = CType(oNewCompSegs(X).Seg, RadiusSegment)
                    oLineSegs(0) = CType(oCompSegB.Seg, LineSegment)
                Else
                    oRadSeg(0) = CType(oCompSegB.Seg, RadiusSegment)
                    oLineSegs(0) = CType(oNewCompSegs(X).Seg, LineSegment)
                End If

                L1 = Math.Sqrt(Math.Pow((oLineSegs(0).StartX - oLineSegs(0).EndX), 2) + Math.Pow((oLineSegs(0).StartY - oLineSegs(0).EndY), 2))

                If oNewCompSegs(X).Seg.SegmentType = SegmentTypes.Radius Then
                    ' Here the previous line ends on the current arc. The triangle has corners at
                    ' the line's start, the line's end and the arc centre, so the law of cosines
                    ' gives the angle at the line's end between the line and the radius. Adding or
                    ' subtracting that angle from π/2 turns it into an angle against the arc's
                    ' tangent, which is perpendicular to the radius. The side is chosen by whether
                    ' the joint lies above π/2 as seen from the centre.
                    L2 = Math.Sqrt(Math.Pow(oRadSeg(0).CenterX - oLineSegs(0).EndX, 2) + Math.Pow(oRadSeg(0).CenterY - oLineSegs(0).EndY, 2))
                    L3 = Math.Sqrt(Math.Pow(oRadSeg(0).CenterX - oLineSegs(0).StartX, 2) + Math.Pow(oRadSeg(0).CenterY - oLineSegs(0).StartY, 2))

                    sngAngle = Math.Acos((Math.Pow(L1, 2) + Math.Pow(L2, 2) - Math.Pow(L3, 2)) / (2 * L1 * L2))

                    sngAngle2 = GetAngle(oRadSeg(0).CenterX, oRadSeg(0).CenterY, oLineSegs(0).EndX, oLineSegs(0).EndY)
                    If sngAngle2 > 1.5707963267948966 Then
                        sngAngle = 1.5707963267948966 + sngAngle
                    Else
                        sngAngle = 1.5707963267948966 - sngAngle
                    End If
                Else
                    ' Mirror case: the current line starts on the previous arc, so the triangle
                    ' uses the line's start as the joint. The ± choice around π/2 is reversed.
                    L2 = Math.Sqrt(Math.Pow(oRadSeg(0).CenterX - oLineSegs(0).StartX, 2) + Math.Pow(oRadSeg(0).CenterY - oLineSegs(0).StartY, 2))
                    L3 = Math.Sqrt(Math.Pow(oRadSeg(0).CenterX - oLineSegs(0).EndX, 2) + Math.Pow(oRadSeg(0).CenterY - oLineSegs(0).EndY, 2))

                    sngAngle = Math.Acos((Math.Pow(L1, 2) + Math.Pow(L2, 2) - Math.Pow(L3, 2)) / (2 * L1 * L2))
                    sngAngle2 = GetAngle(oRadSeg(0).CenterX, oRadSeg(0).CenterY, oLineSegs(0).StartX, oLineSegs(0).StartY)
                    If sngAngle2 > 1.5707963267948966 Then
                        sngAngle = 1.5707963267948966 - sngAngle
                    Else
                        sngAngle = 1.5707963267948966 + sngAngle
                    End If
                End If

                oNewCompSegs(X).JoineryStartAngle = sngAngle
                oNewCompSegs(JIndex).JoineryEndAngle = sngAngle

            End If
            '----------------------------------------------------------------------------------------------------------
        Next

        ' When only the shared side settings are given, they are copied to both the left and right
        ' fields. Since CS is ByRef, the caller and any recursive call see the filled values.
        If CS.SideO <> 0 And CS.LeftSideO = 0 And CS.RightSideO = 0 Then
            CS.LeftSideO = CS.SideO
            CS.RightSideO = CS.SideO
            CS.LeftSideT = CS.SideT
            CS.RightSideT = CS.SideT
        End If

        ' Second pass. Each segment's start point is its offset join with the previous segment,
        ' and its end point is its offset join with the next one, wrapping at both ends. The
        ' changes are made on oCompSeg and written back at the end of the loop.
        For X = 0 To UBound(oNewCompSegs)
            oCompSeg = oNewCompSegs(X)
            If X = 0 Then
                oAdjCompSeg = oNewCompSegs(UBound(oNewCompSegs))
            Else
                oAdjCompSeg = oNewCompSegs(X - 1)
            End If
            ' The offsets are passed in swapped order here because the neighbour is the first
            ' segment argument. In both calls sngCS(0) goes with oCompSeg and sngCS(1) with its
            ' neighbour.
            sngCS = GetSettings(oCompSeg, oAdjCompSeg, CS, False)
            oConnectionLocation = GetConnectionLoc(oAdjCompSeg, oCompSeg, sngCS(1), sngCS(0)) '12/21/06
            oCompSeg.StartPoint = oConnectionLocation

            ' indentifies the radius point start angle
            If oCompSeg.Seg.SegmentType = SegmentTypes.Radius Then

                ' The angle from the arc centre to the start connection is kept in RadiusEndAngle.
                ' The angle to the end connection is kept in RadiusStartAngle further down.
                dStartArc = GetAngle(oCompSeg.RadSeg.CenterX, oCompSeg.RadSeg.CenterY, oConnectionLocation.X, oConnectionLocation.Y)
                oCompSeg.RadiusEndAngle = dStartArc

            End If

            If X = UBound(oNewCompSegs) Then
                oAdjCompSeg = oNewCompSegs(0)
            Else
                oAdjCompSeg = oNewCompSegs(X + 1)
            End If
            sngCS = GetSettings(oCompSeg, oAdjCompSeg, CS, True)
            oConnectionLocation = GetConnectionLoc(oCompSeg, oAdjCompSeg, sngCS(0), sngCS(1)) '12/21/06

            oCompSeg.EndPoint = oConnectionLocation

            ' indentifies the radius point end angle and the sweep angle
            If oCompSeg.Seg.SegmentType = SegmentTypes.Radius Then

                dEndArc = GetAngle(oCompSeg.RadSeg.CenterX, oCompSeg.RadSeg.CenterY, oConnectionLocation.X, oConnectionLocation.Y)
                oCompSeg.RadiusStartAngle = dEndArc

                ' The tolerance widens the quadrant windows used in the two cross-zero cases
                ' below, but not in the first case.
                Dim epsilon As Double = 0.17453292519943295 '10 degrees
                '3/7/07 added else to the below if statement.
                If (oCompSeg.RadiusEndAngle > oCompSeg.RadiusStartAngle And oCompSeg.RadSeg.EndAngle > 0) Or _
                    (oCompSeg.RadiusEndAngle < oCompSeg.RadiusStartAngle And oCompSeg.RadSeg.EndAngle <= 0) Then

                    ' The plain difference is used when the angle order matches the arc's
                    ' direction. One exception applies: a start point in the fourth quadrant and
                    ' an end point in the first wraps through zero. For example, 5.5 and 0.5 give
                    ' 2π − 5.5 + 0.5 ≈ 1.283.
                    If oCompSeg.RadiusEndAngle > 3 * Math.PI / 2 And oCompSeg.RadiusEndAngle < 2 * Math.PI And _
                        oCompSeg.RadiusStartAngle > 0 And oCompSeg.RadiusStartAngle < Math.PI / 2 Then
                        oCompSeg.RadiusSweepAngle = 2 * Math.PI - oCompSeg.RadiusEndAngle + oCompSeg.RadiusStartAngle
                    Else
                        oCompSeg.RadiusSweepAngle = oCompSeg.RadiusEndAngle - oCompSeg.RadiusStartAngle
                    End If

                ElseIf oCompSeg.RadiusStartAngle >= 3 * Math.PI / 2 - epsilon And oCompSeg.RadiusStartAngle <= 2 * Math.PI + epsilon And _
                oCompSeg.RadiusEndAngle >= 0 - epsilon And oCompSeg.RadiusEndAngle <= Math.PI / 2 + epsilon Then

                    ' The end point is near the fourth quadrant and the start point near the
                    ' first, so the sweep wraps forward through zero. For example,
                    ' RadiusStartAngle 6.0 and RadiusEndAngle 0.3 on a positive arc give about
                    ' 0.583.
                    oCompSeg.RadiusSweepAngle = 2 * Math.PI - oCompSeg.RadiusStartAngle + oCompSeg.RadiusEndAngle

                ElseIf oCompSeg.RadiusEndAngle >= 3 * Math.PI / 2 - epsilon And oCompSeg.RadiusEndAngle <= 2 * Math.PI + epsilon And _
                oCompSeg.RadiusStartAngle >= 0 - epsilon And oCompSeg.RadiusStartAngle <= Math.PI / 2 + epsilon Then

                    ' The opposite layout gives a negative sweep across zero. For example,
                    ' RadiusEndAngle 6.0 and RadiusStartAngle 0.3 give 6.0 − 2π − 0.3 ≈ −0.583.
                    oCompSeg.RadiusSweepAngle = oCompSeg.RadiusEndAngle - 2 * Math.PI - oCompSeg.RadiusStartAngle
                Else
                    ' In the remaining cases the sweep is the complement of the direct difference
                    ' around a full turn. It is made negative for negative arcs whose end-point
                    ' angle is below the start-point angle.
                    If oCompSeg.RadSeg.EndAngle < 0 And oCompSeg.RadiusStartAngle < oCompSeg.RadiusEndAngle Then

                        oCompSeg.RadiusSweepAngle = -(2 * Math.PI - (oCompSeg.RadiusEndAngle - oCompSeg.RadiusStartAngle))

                    Else
                        oCompSeg.RadiusSweepAngle = 2 * Math.PI - (oCompSeg.RadiusStartAngle - oCompSeg.RadiusEndAngle)
                    End If
                End If
                ' A sweep of exactly zero is replaced by the fixed constant. This keeps the arc
                ' length below from being zero.
                If oCompSeg.RadiusSweepAngle = 0.0# Then
                    oCompSeg.RadiusSweepAngle = 6.278821984049601#
                End If
            End If

            '2/3/07 added the sweep angles.
            'calculates the comp. length
            If oCompSeg.Seg.SegmentType = SegmentTypes.Line Then
                ' The length is the distance between the connection points projected onto the
                ' original line direction. For example, points 10 apart along the line give 10. If
                ' the points run opposite to the line, the angle difference is π and the result is
                ' −10, which the final filter drops.
                dClockAngle = GetAngle(oCompSeg.LineSeg)
                L1 = Math.Sqrt(Math.Pow((oCompSeg.EndPoint.X - oCompSeg.StartPoint.X), 2) + Math.Pow((oCompSeg.EndPoint.Y - oCompSeg.StartPoint.Y), 2))
                sngAngle2 = Math.Abs(GetAngle(oCompSeg.StartPoint.X, oCompSeg.StartPoint.Y, oCompSeg.EndPoint.X, oCompSeg.EndPoint.Y) - dClockAngle)

                oCompSeg.CompLength = L1 * Math.Cos(sngAngle2)
            Else
                '2/9/07 sweep angle cannot be higher than 2 pi.
                Dim sweepangle As Double = oCompSeg.RadiusSweepAngle
                ' Arc length is the outer radius times the sweep. It stays positive only when the
                ' sweep's sign agrees with the arc direction given by EndAngle. For example,
                ' OSRadius 23 and sweep 1.5 give 34.5, while a mismatched sign gives −34.5.
                If (oCompSeg.RadSeg.EndAngle < 0 And sweepangle < 0) Or (oCompSeg.RadSeg.EndAngle >= 0 And sweepangle >= 0) Then
                    oCompSeg.CompLength = Math.Abs(oCompSeg.OSRadius * sweepangle)
                Else
                    oCompSeg.CompLength = -Math.Abs(oCompSeg.OSRadius * sweepangle)
                End If
                ' The box is computed on the outer radius, starting from the end-connection angle
                ' with the signed sweep.
                oCompSeg.RadiusBox = GetArcWidthHeight(oCompSeg.RadSeg.CenterX, oCompSeg.RadSeg.CenterY, oCompSeg.OSRadius, oCompSeg.RadiusStartAngle, sweepangle)
            End If
            oNewCompSegs(X) = oCompSeg
        Next


        ' Lengths are computed before this step, so the orientation changes here only affect the
        ' returned array and any recursive call. A head line whose end X values are within 0.03125
        ' of each other becomes LeftSide when its Y rises and RightSide otherwise. An arc with no
        ' orientation becomes a head.
        For X = 0 To UBound(oNewCompSegs)
            If oNewCompSegs(X).Seg.SegmentType = SegmentTypes.Line Then
                If oNewCompSegs(X).Orientation = CSOrientation.Head Then
                    If oNewCompSegs(X).LineSeg.StartX + 0.03125F > oNewCompSegs(X).LineSeg.EndX And oNewCompSegs(X).LineSeg.StartX - 0.03125F < oNewCompSegs(X).LineSeg.EndX Then
                        If oNewCompSegs(X).LineSeg.StartY < oNewCompSegs(X).LineSeg.EndY Then
                            oNewCompSegs(X).Orientation = CSOrientation.LeftSide
                        Else
                            oNewCompSegs(X).Orientation = CSOrientation.RightSide
                        End If
                    End If
                End If
            ElseIf oNewCompSegs(X).Seg.SegmentType = SegmentTypes.Radius Then
                If oNewCompSegs(X).Orientation = CSOrientation.None Then
                    oNewCompSegs(X).Orientation = CSOrientation.Head
                End If
            End If
        Next


        Dim sngX1, sngY1, sngX2, sngY2 As Single
        Dim sngStartX, sngStartY As Single
        Dim sngEndX, sngEndY As Single
        Dim bFound As Boolean
        ' Builds the overall extent. Segments with a positive OSRadius contribute their arc box
        ' corners, and the others contribute their connection points.
        For X = 0 To UBound(oNewCompSegs)
            If oNewCompSegs(X).OSRadius > 0 Then
                'arc segs
                sngX1 = oNewCompSegs(X).RadiusBox.StartPoint.X
                sngY1 = oNewCompSegs(X).RadiusBox.StartPoint.Y
                sngX2 = oNewCompSegs(X).RadiusBox.EndPoint.X
                sngY2 = oNewCompSegs(X).RadiusBox.EndPoint.Y
            Else
                'line segs
                sngX1 = oNewCompSegs(X).StartPoint.X
                sngY1 = oNewCompSegs(X).StartPoint.Y
                sngX2 = oNewCompSegs(X).EndPoint.X
                sngY2 = oNewCompSegs(X).EndPoint.Y
            End If
            ' The first segment seeds the minimum and maximum before the comparisons widen them.
            If X = 0 Then
                sngStartX = sngX1
                sngStartY = sngY1
                sngEndX = sngX2
                sngEndY = sngY2
            End If
            If sngStartX > sngX1 Then sngStartX = sngX1
            If sngStartX > sngX2 Then sngStartX = sngX2

            If sngEndY < sngY1 Then sngEndY = sngY1
            If sngEndY < sngY2 Then sngEndY = sngY2

            If sngEndX < sngX1 Then sngEndX = sngX1
            If sngEndX < sngX2 Then sngEndX = sngX2

            If sngStartY > sngY1 Then sngStartY = sngY1
            If sngStartY > sngY2 Then sngStartY = sngY2
        Next
        ' The flag is set whenever the array has at least one element. The overall box is stored
        ' only on element 0, as the minimum corner plus width and height. For example, extents x
        ' 0..30 and y 5..40 give OAStartX 0, OAStartY 5, OAWidth 30 and OAHeight 35.
        bFound = False
        For X = 0 To UBound(oNewCompSegs)
            bFound = True
        Next
        If bFound = True Then
            oNewCompSegs(0).OAStartX = sngStartX
            oNewCompSegs(0).OAStartY = sngStartY
            oNewCompSegs(0).OAWidth = sngEndX - sngStartX
            oNewCompSegs(0).OAHeight = sngEndY - sngStartY
        End If

        ' Only segments with a positive length are kept. If any were dropped and more than one
        ' remains, the whole calculation reruns on the survivors, because their neighbours and
        ' joins have changed. The survivors keep their trimmed copies and updated orientations.
        ' When no segment is kept, oKeptCompSegs still has one default slot, so its upper bound is
        ' 0 and no recursion happens; the unfiltered array is then returned.
        ReDim oKeptCompSegs(0)
        I = 0
        For X = 0 To UBound(oNewCompSegs)
            If oNewCompSegs(X).CompLength > 0 Then
                ReDim Preserve oKeptCompSegs(I)
                oKeptCompSegs(I) = oNewCompSegs(X)
                I += 1
            End If
        Next
        If UBound(oNewCompSegs) <> UBound(oKeptCompSegs) Then
            If UBound(oKeptCompSegs) > 0 Then
                oNewCompSegs = CalcCompLengths(oKeptCompSegs, CS)
            End If
        End If

        Return oNewCompSegs
    End Function

    ''' <summary>
    ''' Returns the axis-aligned box of an arc, with the minimum corner in StartPoint and the
    ''' maximum corner in EndPoint. Angles are in radians, and π/2 points toward +Y because the
    ''' maximum Y there is CenterY + Radius. A negative sweep is first turned into a positive one
    ''' from an earlier start angle.
    ''' </summary>
    Private Function GetArcWidthHeight(ByVal CenterX As Single, ByVal CenterY As Single, ByVal Radius As Single, _
            ByVal StartAngle As Double, ByVal ArcAngle As Double) As RadiusBox

        ' For example, start 1.0 with sweep −0.5 becomes start 0.5 with sweep 0.5.
        If ArcAngle < 0 Then
            StartAngle = StartAngle + ArcAngle
            ArcAngle = Math.Abs(ArcAngle)
        End If


        ' After the wrap below, an EndAngle smaller than StartAngle means the arc passes through
        ' angle 0. The checks that follow rely on this.
        Dim EndAngle As Double = StartAngle + ArcAngle
        '2/9/07 START CHANGES
        If StartAngle < 0 Then
            StartAngle = 2 * Math.PI + StartAngle
        End If
        ' An end angle just past 2π, within the margin in the comment, is clamped to 2π. An end
        ' angle beyond that margin wraps back by a full turn.
        If EndAngle > 2 * Math.PI Then
            If EndAngle > 6.300638599699529 Then 'added one degree to avoid a rounding problem.
                EndAngle = EndAngle - 2 * Math.PI
            Else
                EndAngle = 2 * Math.PI
            End If
        End If
        '2/9/07 END CHANGES

        Dim dMaxX, dMaxY As Double
        Dim oPoint As Point
        Dim dMinX, dMinY, theta As Double
        Dim oBox As RadiusBox
        Dim dEndDiff, dStartDiff As Double

        'smallest X
        If (StartAngle <= Math.PI And EndAngle >= Math.PI) Or (EndAngle < StartAngle And (StartAngle <= Math.PI Or EndAngle >= Math.PI)) Then
            ' The arc passes through π, its leftmost direction, so the minimum X is a full radius
            ' from the centre.
            dMinX = CenterX - Radius
        Else
            ' Otherwise, the endpoint closest to π sets the minimum X. For example, centre 0,
            ' radius 10 and arc 0.5..1.5 give theta ≈ 1.64 and minimum X ≈ 0.707, which is the x
            ' of the endpoint at 1.5.
            dStartDiff = Math.Abs(Math.PI - StartAngle)
            dEndDiff = Math.Abs(Math.PI - EndAngle)
            If dStartDiff < dEndDiff Then theta = dStartDiff Else theta = dEndDiff
            dMinX = CenterX - Radius * Math.Cos(theta)
        End If

        'largest X
        If StartAngle >= EndAngle Then
            ' A wrapped arc includes angle 0, so the maximum X is a full radius out.
            dMaxX = CenterX + Radius
        Else
            ' Each endpoint's distance to 0 or 2π is measured, and the closer one sets the maximum
            ' X. For the same arc, theta is 0.5 and the maximum X ≈ 8.78.
            If StartAngle > Math.PI Then
                dStartDiff = 2 * Math.PI - StartAngle
            Else
                dStartDiff = StartAngle
            End If
            If EndAngle > Math.PI Then
                dEndDiff = 2 * Math.PI - EndAngle
            Else
                dEndDiff = EndAngle
            End If
            If dStartDiff < dEndDiff Then theta = dStartDiff Else theta = dEndDiff
            dMaxX = CenterX + Radius * Math.Cos(theta)
        End If

        'smallest Y
        If (StartAngle <= 3 * Math.PI / 2 And (EndAngle > 3 * Math.PI / 2 Or EndAngle < StartAngle)) Or (EndAngle < StartAngle And EndAngle >= 3 * Math.PI / 2) Then
            ' The arc covers 3π/2, the lowest direction, so the minimum Y is a full radius below
            ' the centre.
            dMinY = CenterY - Radius
        Else
            ' An angular distance from each endpoint toward 3π/2 is formed, and the smaller one
            ' sets the minimum Y. For arc 0.5..1.5 with radius 10, theta is about 2.07 and the
            ' minimum Y ≈ 4.79.
            If StartAngle < Math.PI / 2 Then
                dStartDiff = Math.PI / 2 + StartAngle
            ElseIf StartAngle > 3 * Math.PI / 2 Then
                dStartDiff = StartAngle - 3 * Math.PI / 2
            Else
                dStartDiff = 2 * Math.PI - (StartAngle - Math.PI / 2)
            End If
            If EndAngle < Math.PI / 2 Then
                dEndDiff = Math.PI / 2 + EndAngle
            ElseIf EndAngle > 3 * Math.PI / 2 Then
                dEndDiff = EndAngle - 3 * Math.PI / 2
            Else
                dEndDiff = 3 * Math.PI / 2 - EndAngle
            End If
            If dStartDiff < dEndDiff Then theta = dStartDiff Else theta = dEndDiff
            dMinY = CenterY - Radius * Math.Cos(theta)
        End If

        'largest Y
        If (StartAngle <= Math.PI / 2 And EndAngle >= Math.PI / 2) Or (StartAngle > EndAngle And (StartAngle <= Math.PI / 2 Or EndAngle >= Math.PI / 2)) Then
            ' The arc covers π/2, so the maximum Y is a full radius above the centre. This also
            ' applies to wrapped arcs that reach π/2 from either side.
            dMaxY = CenterY + Radius
        Else
            ' Distances to π/2 wrap through 5π/2 for angles past 3π/2. For arc 0.5..1.5 with
            ' radius 10, theta is about 0.071 and the maximum Y ≈ 9.975.
            If StartAngle <= Math.PI / 2 Then
                dStartDiff = Math.PI / 2 - StartAngle
            ElseIf StartAngle >= 3 * Math.PI / 2 Then
                dStartDiff = 5 * Math.PI / 2 - StartAngle
            Else
                dStartDiff = StartAngle - Math.PI / 2
            End If
            If EndAngle <= Math.PI / 2 Then
                dEndDiff = Math.PI / 2 - EndAngle
            ElseIf EndAngle >= 3 * Math.PI / 2 Then
                dEndDiff = 5 * Math.PI / 2 - EndAngle
            Else
                dEndDiff = EndAngle - Math.PI / 2
            End If
            If dStartDiff < dEndDiff Then theta = dStartDiff Else theta = dEndDiff
            dMaxY = CenterY + Radius * Math.Cos(theta)
        End If

        ' The double results are narrowed to Single when the two corner points are built.
        oPoint = New Point()
        oPoint.X = CSng(dMinX)
        oPoint.Y = CSng(dMinY)
        oBox.StartPoint = oPoint
        oPoint = New Point()
        oPoint.X = CSng(dMaxX)
        oPoint.Y = CSng(dMaxY)
        oBox.EndPoint = oPoint
        Return oBox

    End Function

End Class
