' Builds grille bar geometry and component lengths for glass shapes, as one part of a partial
' grille pattern class. The two GetGothicGrilleBar overloads ask the main glass for its gothic
' bars. They then lay per-bar segments over that result from the main glass at internal thickness,
' from an optional surround glass and from an optional spacer glass, pairing bars by index.
' CalcCompLengths works on copies of the caller's segments: it trims them and drops side segments
' whose joins give NaN. It then computes joinery angles between neighbours, places offset start
' and end points through GetSettings and GetConnectionLoc, and derives a length for each segment,
' calling itself again when segments with non-positive length are removed. GetArcWidthHeight gives
' the arc bounding boxes that feed the overall extent stored on the first segment.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Runtime.Serialization.Formatters.Binary
Imports WeltaRia
Imports GlassGroup = WeltaRia.Glass
Imports WeltaRia.BIM

Partial Public Class GP3
    Inherits clsGrillePattern

    ''' <summary>
    ''' Gets the main glass's gothic bars at barThickness and returns that list after the merges
    ''' below. Every merge is skipped entirely when the two lists differ in count, because bars are
    ''' matched purely by position.
    ''' </summary>
    Public Function GetGothicGrilleBar(ByVal pointX As Single, ByVal pointY As Single, ByVal centerX As Single, ByVal centerY As Single, ByVal barThickness As Single, ByVal dDirection As Glass.Direction, ByVal gType As Glass.Gothic, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, ByVal JoineryType As JoineryInfo) As GrilleBarList
        Dim i As Integer
        Dim vGrilleBar As GrilleBarList
        Dim vSurroundGrilleBar As GrilleBarList
        Dim vSpacerGrilleBar As GrilleBarList
        Dim vInternalGrilleBar As GrilleBarList
        If JoineryType.InternalBarThickness > 0 Then
            vGrilleBar = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, dDirection, gType)
            ' A second pass at the joinery's internal thickness gives the inner outline of each
            ' bar, stored as GrilleBarSegmentsInternal on the matching bar from the first pass.
            vInternalGrilleBar = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.InternalBarThickness, dDirection, gType)
            If vGrilleBar.Count = vInternalGrilleBar.Count Then
                ' Unlike the overload that takes sprLineBar, this loop copies internal segments
                ' even when a bar's list is empty.
                For i = 0 To vInternalGrilleBar.Count - 1
                    vGrilleBar.Item(i).GrilleBarSegmentsInternal = vInternalGrilleBar.Item(i).GrilleBarSegments
                Next
            End If
        Else
            vGrilleBar = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, dDirection, gType)
        End If
        ' The surround glass replaces outer segments only for bars where it produced segments, so
        ' bars it yields nothing for keep the main glass geometry.
        If Not oSurroundGlass Is Nothing Then
            vSurroundGrilleBar = oSurroundGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, dDirection, gType)
            If vGrilleBar.Count = vSurroundGrilleBar.Count Then
                For i = 0 To vSurroundGrilleBar.Count - 1
                    If vSurroundGrilleBar.Item(i).GrilleBarSegments.Count > 0 Then
                        vGrilleBar.Item(i).GrilleBarSegments = vSurroundGrilleBar.Item(i).GrilleBarSegments
                    End If
                Next
            End If
        End If
        ' Spacer geometry applies only when an internal thickness is set and
        ' InternalDrawn2InsideSpacer is on. It then overrides the internal segments taken from the
        ' main glass, again only for non-empty bars.
        If JoineryType.InternalBarThickness > 0 And JoineryType.InternalDrawn2InsideSpacer = True Then
            If Not oSpacerGlass Is Nothing Then
                vSpacerGrilleBar = oSpacerGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.InternalBarThickness, dDirection, gType)
                If vGrilleBar.Count = vSpacerGrilleBar.Count Then
                    For i = 0 To vSpacerGrilleBar.Count - 1
                        If vSpacerGrilleBar.Item(i).GrilleBarSegments.Count > 0 Then
                            vGrilleBar.Item(i).GrilleBarSegmentsInternal = vSpacerGrilleBar.Item(i).GrilleBarSegments
                        End If
                    Next
                End If
            End If
        End If
        GetGothicGrilleBar = vGrilleBar
    End Function

    ''' <summary>
    ''' Same merge order and rules as the overload above, except that sprLineBar is passed on to
    ''' every glass call, and internal segments from the main glass are copied only when non-empty.
    ''' </summary>
    Public Function GetGothicGrilleBar(ByVal pointX As Single, ByVal pointY As Single, ByVal centerX As Single, ByVal centerY As Single, ByVal barThickness As Single, ByVal dDirection As Glass.Direction, ByVal gType As Glass.Gothic, ByVal sprLineBar As LineSegment, ByVal oGlass As Glass, ByVal oSurroundGlass As Glass, ByVal oSpacerGlass As Glass, ByVal JoineryType As JoineryInfo) As GrilleBarList
        Dim i As Integer
        Dim vGrilleBar As GrilleBarList
        Dim vSurroundGrilleBar As GrilleBarList
        Dim vSpacerGrilleBar As GrilleBarList
        Dim vInternalGrilleBar As GrilleBarList
        If JoineryType.InternalBarThickness > 0 Then
            vGrilleBar = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, dDirection, gType, sprLineBar)
            vInternalGrilleBar = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.InternalBarThickness, dDirection, gType, sprLineBar)
            If vGrilleBar.Count = vInternalGrilleBar.Count Then
                For i = 0 To vInternalGrilleBar.Count - 1
                    If vInternalGrilleBar.Item(i).GrilleBarSegments.Count > 0 Then
                        vGrilleBar.Item(i).GrilleBarSegmentsInternal = vInternalGrilleBar.Item(i).GrilleBarSegments
                    End If
                Next
            End If
        Else
            vGrilleBar = oGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, dDirection, gType, sprLineBar)
        End If
        If Not oSurroundGlass Is Nothing Then
            vSurroundGrilleBar = oSurroundGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, barThickness, dDirection, gType, sprLineBar)
            If vGrilleBar.Count = vSurroundGrilleBar.Count Then
                For i = 0 To vSurroundGrilleBar.Count - 1
                    If vSurroundGrilleBar.Item(i).GrilleBarSegments.Count > 0 Then
                        vGrilleBar.Item(i).GrilleBarSegments = vSurroundGrilleBar.Item(i).GrilleBarSegments
                    End If
                Next
            End If
        End If
        If JoineryType.InternalBarThickness > 0 And JoineryType.InternalDrawn2InsideSpacer = True Then
            If Not oSpacerGlass Is Nothing Then
                vSpacerGrilleBar = oSpacerGlass.GetGothicGrilleBar(pointX, pointY, centerX, centerY, JoineryType.InternalBarThickness, dDirection, gType, sprLineBar)
                If vGrilleBar.Count = vSpacerGrilleBar.Count Then
                    For i = 0 To vSpacerGrilleBar.Count - 1
                        If vSpacerGrilleBar.Item(i).GrilleBarSegments.Count > 0 Then
                            vGrilleBar.Item(i).GrilleBarSegmentsInternal = vSpacerGrilleBar.Item(i).GrilleBarSegments
                        End If
                    Next
                End If
            End If
        End If
        GetGothicGrilleBar = vGrilleBar
    End Function

    ''' <summary>
    ''' Both arguments are ByRef: the first loop writes the typed segment fields back into the
    ''' caller's array, and CS may get its left and right side values filled in. The returned array
    ''' holds new segment objects, so trimming and offsetting never move the caller's geometry.
    ''' </summary>
    Private Function CalcCompLengths(ByRef oCompSegs() As CompSegment, ByRef CS As CompSettings) As CompSegment()
        Dim OsTemp(1) As LineSegment
        Dim LineTemp As LineSegment
        Dim CsegTemp As CompSegment
        Dim VertWidth As Double
        Dim ComboAngleC As Double
        Dim ConnectionLoc As Point
        Dim RadOsTemp(1) As RadiusSegment
        Dim RadTemp As RadiusSegment
        Dim bDelete As Boolean
        Dim asettings(1) As Single
        ' Same bounds as the input. Each entry gets its own new LineSegment or RadiusSegment, so
        ' TrimSegments changes only these copies.
        Dim newcsegs(UBound(oCompSegs)) As CompSegment
        Dim newtempcsegs() As CompSegment
        Dim j As Integer
        Dim i As Integer
        Dim slice As Double
        Dim DeleteC() As Integer
        Dim LeftC As Integer
        Dim rcount As Integer
        Dim X1 As Single
        Dim Y1 As Single
        Dim X0 As Single
        Dim Y0 As Single
        Dim i2 As Integer
        Dim tempcseg As CompSegment
        Dim a As Single
        Dim b As Single
        Dim c As Single
        Dim d As Single
        Dim SideA As Double
        Dim SideB As Double
        Dim SideC As Double
        Dim SegLength As Double
        Dim JoineryAngle As Double
        Dim WallAngle As Double
        For i = 0 To UBound(oCompSegs)
            newcsegs(i).Orientation = oCompSegs(i).Orientation
            ' An entry may carry its geometry in Seg, or only in LineSeg or RadSeg. Each case
            ' syncs Seg and the typed field on the caller's entry and gives the copy a fresh
            ' segment of the same kind.
            If Not oCompSegs(i).Seg Is Nothing Then
                If oCompSegs(i).Seg.SegmentType = SegmentTypes.segLine Then
                    LineTemp = DirectCast(oCompSegs(i).Seg, LineSegment)
                    newcsegs(i).LineSeg = New LineSegment(LineTemp.StartX, LineTemp.StartY, LineTemp.EndX, LineTemp.EndY)
                    newcsegs(i).Seg = newcsegs(i).LineSeg
                    oCompSegs(i).LineSeg = DirectCast(oCompSegs(i).Seg, LineSegment)
                Else
                    RadTemp = DirectCast(oCompSegs(i).Seg, RadiusSegment)
                    newcsegs(i).RadSeg = New RadiusSegment(RadTemp.Radius, RadTemp.CenterX, RadTemp.CenterY, RadTemp.StartAngle, RadTemp.EndAngle)
                    newcsegs(i).Seg = newcsegs(i).RadSeg
                    oCompSegs(i).RadSeg = DirectCast(oCompSegs(i).Seg, RadiusSegment)
                End If
            ElseIf Not oCompSegs(i).LineSeg Is Nothing Then
                newcsegs(i).LineSeg = New LineSegment(oCompSegs(i).LineSeg.StartX, oCompSegs(i).LineSeg.StartY, oCompSegs(i).LineSeg.EndX, oCompSegs(i).LineSeg.EndY)
                newcsegs(i).Seg = newcsegs(i).LineSeg
                oCompSegs(i).Seg = oCompSegs(i).LineSeg
            ElseIf Not oCompSegs(i).RadSeg Is Nothing Then
                newcsegs(i).RadSeg = New RadiusSegment(oCompSegs(i).RadSeg.Radius, oCompSegs(i).RadSeg.CenterX, oCompSegs(i).RadSeg.CenterY, oCompSegs(i).RadSeg.StartAngle, oCompSegs(i).RadSeg.EndAngle)
                newcsegs(i).Seg = newcsegs(i).RadSeg
                oCompSegs(i).Seg = oCompSegs(i).RadSeg
            End If
        Next
        Call TrimSegments(newcsegs)
        rcount = 0
        ' Only LeftSide and RightSide segments are tested. The join with the previous neighbour
        ' (the last one when i is 0) and with the next (the first one at the end) are both
        ' computed, and a NaN coordinate from either marks the index for removal. An index can be
        ' recorded twice; the membership test below handles that.
        For i = 0 To UBound(newcsegs)
            If newcsegs(i).Orientation = CSOrientation.LeftSide Or newcsegs(i).Orientation = CSOrientation.RightSide Then
                If i > 0 Then
                    ConnectionLoc = Me.GetConnectionLoc(newcsegs(i - 1), newcsegs(i), 0, 0)
                Else
                    ConnectionLoc = Me.GetConnectionLoc(newcsegs(UBound(newcsegs)), newcsegs(i), 0, 0)
                End If
                If Not ConnectionLoc Is Nothing Then
                    If Single.IsNaN(ConnectionLoc.X) Or Single.IsNaN(ConnectionLoc.Y) Then
                        ReDim Preserve DeleteC(rcount)
                        DeleteC(rcount) = i
                        rcount = rcount + 1
                    End If
                End If
                If i < UBound(newcsegs) Then
                    ConnectionLoc = Me.GetConnectionLoc(newcsegs(i), newcsegs(i + 1), 0, 0)
                Else
                    ConnectionLoc = Me.GetConnectionLoc(newcsegs(i), newcsegs(0), 0, 0)
                End If
                If Not ConnectionLoc Is Nothing Then
                    If Single.IsNaN(ConnectionLoc.X) Or Single.IsNaN(ConnectionLoc.Y) Then
                        ReDim Preserve DeleteC(rcount)
                        DeleteC(rcount) = i
                        rcount = rcount + 1
                    End If
                End If
            End If
        Next
        ReDim newtempcsegs(0)
        LeftC = 0 ' keep track of how many lines we are keeping.
        ' Rebuilding happens only when something was flagged. Otherwise newcsegs keeps its trimmed
        ' entries unchanged.
        If rcount > 0 Then
            For i = 0 To UBound(newcsegs)
                bDelete = True
                For j = 0 To UBound(DeleteC)
                    If DeleteC(j) = i Then
                        bDelete = False
                    End If
                Next
                ' only retain non-point compsegments
                If bDelete = True Then ' the bDelete stills equals true, we keep this segment, no delete
                    ReDim Preserve newtempcsegs(LeftC)
                    newtempcsegs(LeftC) = newcsegs(i)
                    LeftC = LeftC + 1
                End If
            Next
            newcsegs = newtempcsegs
        End If
        ' Cut angles reset to -1 on every pass. Arcs with a positive EndAngle grow outward by the
        ' head offsets; others shrink. Example: radius 20, HeadO 1, HeadT 2 gives OSRadius 23 and
        ' ISRadius 21, or 17 and 19 for the other direction.
        For i = 0 To UBound(newcsegs)
            newcsegs(i).StartCutAngle = -1
            newcsegs(i).EndCutAngle = -1
            If newcsegs(i).Seg.SegmentType = SegmentTypes.segLine Then
                newcsegs(i).LineSeg = DirectCast(newcsegs(i).Seg, LineSegment)
            Else
                newcsegs(i).RadSeg = DirectCast(newcsegs(i).Seg, RadiusSegment)
                If newcsegs(i).RadSeg.EndAngle > 0 Then
                    newcsegs(i).OSRadius = newcsegs(i).RadSeg.Radius + CS.HeadO + CS.HeadT
                    newcsegs(i).ISRadius = newcsegs(i).RadSeg.Radius + CS.HeadO
                Else
                    newcsegs(i).OSRadius = newcsegs(i).RadSeg.Radius - CS.HeadO - CS.HeadT
                    newcsegs(i).ISRadius = newcsegs(i).RadSeg.Radius - CS.HeadO
                End If
            End If
            ' i2 is the previous segment, wrapping to the last one for i = 0, so the shape is
            ' treated as a closed loop.
            If i = 0 Then
                i2 = UBound(newcsegs)
            Else
                i2 = i - 1
            End If
            tempcseg = newcsegs(i2)
            ' Two lines: law of cosines on the triangle formed by the previous line, the current
            ' line and the chord from the previous start to the current end. Example: (0,0)-(10,0)
            ' then (10,0)-(10,10) gives SideA 10, SideB 10, SideC about 14.14, cosine 0, angle
            ' PI/2. It is stored as the current start angle and the previous end angle.
            If newcsegs(i).Seg.SegmentType = SegmentTypes.segLine And tempcseg.Seg.SegmentType = SegmentTypes.segLine Then
                OsTemp(0) = DirectCast(tempcseg.Seg, LineSegment)
                OsTemp(1) = newcsegs(i).LineSeg
                SideA = Sqrt((OsTemp(0).StartX - OsTemp(0).EndX) ^ 2 + (OsTemp(0).StartY - OsTemp(0).EndY) ^ 2)
                SideB = Sqrt((OsTemp(1).StartX - OsTemp(1).EndX) ^ 2 + (OsTemp(1).StartY - OsTemp(1).EndY) ^ 2)
                SideC = Sqrt((OsTemp(0).StartX - OsTemp(1).EndX) ^ 2 + (OsTemp(0).StartY - OsTemp(1).EndY) ^ 2)
                JoineryAngle = Acos((SideA ^ 2 + SideB ^ 2 - SideC ^ 2) / (2 * SideA * SideB))
                newcsegs(i).JoineryStartAngle = JoineryAngle 'a^2 = b^2 + c^2 - 2bc *Cos(Angle A) = > Acos((b ^ 2 + c ^ 2 - a ^ 2) / (2 * b * c))
                newcsegs(i2).JoineryEndAngle = JoineryAngle
            ElseIf newcsegs(i).Seg.SegmentType = SegmentTypes.segLine Or tempcseg.Seg.SegmentType = SegmentTypes.segLine Then
                If newcsegs(i).Seg.SegmentType = SegmentTypes.segRadius Then
                    RadOsTemp(0) = DirectCast(newcsegs(i).Seg, RadiusSegment)
                    OsTemp(0) = DirectCast(tempcseg.Seg, LineSegment)
                Else
                    RadOsTemp(0) = DirectCast(tempcseg.Seg, RadiusSegment)
                    OsTemp(0) = DirectCast(newcsegs(i).Seg, LineSegment)
                End If
                SideA = Sqrt((OsTemp(0).StartX - OsTemp(0).EndX) ^ 2 + (OsTemp(0).StartY - OsTemp(0).EndY) ^ 2)
                If newcsegs(i).Seg.SegmentType = SegmentTypes.segRadius Then
                    SideB = Sqrt((RadOsTemp(0).CenterX - OsTemp(0).EndX) ^ 2 + (RadOsTemp(0).CenterY - OsTemp(0).EndY) ^ 2)
                    SideC = Sqrt((RadOsTemp(0).CenterX - OsTemp(0).StartX) ^ 2 + (RadOsTemp(0).CenterY - OsTemp(0).StartY) ^ 2)
                    JoineryAngle = Acos((SideA ^ 2 + SideB ^ 2 - SideC ^ 2) / (2 * SideA * SideB))
                    WallAngle = Me.GetAngle(RadOsTemp(0).CenterX, RadOsTemp(0).CenterY, OsTemp(0).EndX, OsTemp(0).EndY)
                    If WallAngle > (PI / 2) Then
                        JoineryAngle = (PI / 2) + JoineryAngle
                    Else
                        JoineryAngle = (PI / 2) - JoineryAngle
                    End If
                Else
                    SideB = Sqrt((RadOsTemp(0).CenterX - OsTemp(0).StartX) ^ 2 + (RadOsTemp(0).CenterY - OsTemp(0).StartY) ^ 2)
                    SideC = Sqrt((RadOsTemp(0).CenterX - OsTemp(0).EndX) ^ 2 + (RadOsTemp(0).CenterY - OsTemp(0).EndY) ^ 2)
                    JoineryAngle = Acos((SideA ^ 2 + SideB ^ 2 - SideC ^ 2) / (2 * SideA * SideB))
                    WallAngle = Me.GetAngle(RadOsTemp(0).CenterX, RadOsTemp(0).CenterY, OsTemp(0).StartX, OsTemp(0).StartY)
                    If WallAngle > (PI / 2) Then
                        JoineryAngle = (PI / 2) - JoineryAngle
                    Else
                        JoineryAngle = (PI / 2) + JoineryAngle
                    End If
                End If
                newcsegs(i).JoineryStartAngle = JoineryAngle
                newcsegs(i2).JoineryEndAngle = JoineryAngle
            End If
        Next
        ' A single generic side offset is copied to both sides only when neither side has its own
        ' value. Because CS is ByRef, the caller and any recursive call see the filled values.
        If CS.SideO <> 0 And CS.LeftSideO = 0 And CS.RightSideO = 0 Then
            CS.LeftSideO = CS.SideO
            CS.RightSideO = CS.SideO
            CS.LeftSideT = CS.SideT
            CS.RightSideT = CS.SideT
        End If
        ' Each segment's start point is its offset join with the previous segment and its end
        ' point the join with the next. In both GetConnectionLoc calls, settings element 0 goes
        ' with the current segment and element 1 with its neighbour, so the order swaps when the
        ' current segment is the second one passed.
        For i = 0 To UBound(newcsegs)
            tempcseg = newcsegs(i)
            If i = 0 Then
                CsegTemp = newcsegs(UBound(newcsegs))
            Else
                CsegTemp = newcsegs(i - 1)
            End If
            asettings = GetSettings(tempcseg, CsegTemp, CS, False)
            ConnectionLoc = Me.GetConnectionLoc(CsegTemp, tempcseg, asettings(1), asettings(0))
            tempcseg.StartPoint = ConnectionLoc
            If tempcseg.Seg.SegmentType = SegmentTypes.segRadius Then
                ' The angle at the start join is kept in RadiusEndAngle and the angle at the end
                ' join in RadiusStartAngle; the sweep logic below relies on that pairing.
                WallAngle = Me.GetAngle(tempcseg.RadSeg.CenterX, tempcseg.RadSeg.CenterY, ConnectionLoc.X, ConnectionLoc.Y)
                tempcseg.RadiusEndAngle = WallAngle
            End If
            If i = UBound(newcsegs) Then
                CsegTemp = newcsegs(0)
            Else
                CsegTemp = newcsegs(i + 1)
            End If
            asettings = GetSettings(tempcseg, CsegTemp, CS, True)
            ConnectionLoc = Me.GetConnectionLoc(tempcseg, CsegTemp, asettings(0), asettings(1))
            tempcseg.EndPoint = ConnectionLoc
            If tempcseg.Seg.SegmentType = SegmentTypes.segRadius Then
                WallAngle = Me.GetAngle(tempcseg.RadSeg.CenterX, tempcseg.RadSeg.CenterY, ConnectionLoc.X, ConnectionLoc.Y)
                tempcseg.RadiusStartAngle = WallAngle
                slice = 0.17453292519943295
                ' And binds tighter than Or, so the first branch means the joins run the same way
                ' as the arc's direction. Inside it, a run from the fourth quadrant into the first
                ' adds a full turn. Example: end 6.0, start 0.3 gives 6.283 - 6.0 + 0.3 = 0.583.
                ' The next two branches catch zero crossings within slice; the fallback is start
                ' minus end.
                If tempcseg.RadiusEndAngle > tempcseg.RadiusStartAngle And tempcseg.RadSeg.EndAngle > 0 Or tempcseg.RadiusEndAngle < tempcseg.RadiusStartAngle And tempcseg.RadSeg.EndAngle <= 0 Then
                    If tempcseg.RadiusEndAngle > (3 * PI / 2) And tempcseg.RadiusEndAngle < (2 * PI) And tempcseg.RadiusStartAngle > 0 And tempcseg.RadiusStartAngle < (PI / 2) Then
                        tempcseg.RadiusSweepAngle = (2 * PI) - tempcseg.RadiusEndAngle + tempcseg.RadiusStartAngle
                    Else
                        tempcseg.RadiusSweepAngle = tempcseg.RadiusEndAngle - tempcseg.RadiusStartAngle
                    End If
                ElseIf tempcseg.RadiusStartAngle >= (3 * PI / 2) - slice And tempcseg.RadiusStartAngle <= (2 * PI) + slice And tempcseg.RadiusEndAngle >= 0 - slice And tempcseg.RadiusEndAngle <= (PI / 2) + slice Then

                    tempcseg.RadiusSweepAngle = (2 * PI) - tempcseg.RadiusStartAngle + tempcseg.RadiusEndAngle
                ElseIf tempcseg.RadiusEndAngle >= (3 * PI / 2) - slice And tempcseg.RadiusEndAngle <= (2 * PI) + slice And tempcseg.RadiusStartAngle >= 0 - slice And tempcseg.RadiusStartAngle <= (PI / 2) + slice Then
                    tempcseg.RadiusSweepAngle = tempcseg.RadiusEndAngle - (2 * PI) - tempcseg.RadiusStartAngle
                Else
                    tempcseg.RadiusSweepAngle = tempcseg.RadiusStartAngle - tempcseg.RadiusEndAngle
                End If
                ' A zero sweep, as when both joins land on the same point, is replaced by the
                ' fixed constant so the arc keeps a non-zero length.
                If tempcseg.RadiusSweepAngle = 0 Then tempcseg.RadiusSweepAngle = 6.2788219840496016
            End If
            ' The distance between the offset join points is projected onto the original line's
            ' direction. Example: original line angle 0, joins (0,0) and (10,1): length about
            ' 10.05, angle difference about 0.0997, cosine about 0.995, CompLength about 10.0.
            If tempcseg.Seg.SegmentType = SegmentTypes.segLine Then
                WallAngle = Me.GetAngle(tempcseg.LineSeg)
                SegLength = Sqrt((tempcseg.EndPoint.X - tempcseg.StartPoint.X) ^ 2 + (tempcseg.EndPoint.Y - tempcseg.StartPoint.Y) ^ 2)
                VertWidth = Abs(Me.GetAngle(tempcseg.StartPoint.X, tempcseg.StartPoint.Y, tempcseg.EndPoint.X, tempcseg.EndPoint.Y) - WallAngle)
                tempcseg.CompLength = SegLength * Cos(VertWidth)
            Else
                ComboAngleC = tempcseg.RadiusSweepAngle
                ' The length is OSRadius times the sweep. It is positive when the sweep's sign
                ' agrees with the arc's direction and negative otherwise, and a negative length
                ' drops the segment in the filter below. Example: OSRadius 23, sweep 0.5 gives
                ' 11.5.
                If tempcseg.RadSeg.EndAngle < 0 And ComboAngleC < 0 Or tempcseg.RadSeg.EndAngle >= 0 And ComboAngleC >= 0 Then
                    tempcseg.CompLength = Abs(tempcseg.OSRadius * ComboAngleC)
                Else
                    tempcseg.CompLength = -Abs(tempcseg.OSRadius * ComboAngleC)
                End If
                ' The bounding box is measured on the outside radius from the end join's angle,
                ' and used for the overall extent below.
                tempcseg.RadiusBox = Me.GetArcWidthHeight(tempcseg.RadSeg.CenterX, tempcseg.RadSeg.CenterY, tempcseg.OSRadius, tempcseg.RadiusStartAngle, ComboAngleC)
            End If
            newcsegs(i) = tempcseg
        Next
        ' Runs after the lengths are computed, so GetSettings above saw the incoming orientations.
        ' Head lines whose ends lie within 1/32 in X become LeftSide when Y rises from start to
        ' end and RightSide otherwise. Every arc becomes Head. A recursive call sees the new
        ' orientations.
        For i = 0 To UBound(newcsegs)
            If newcsegs(i).Seg.SegmentType = SegmentTypes.segLine Then
                If newcsegs(i).Orientation = CSOrientation.Head Then

                    If (newcsegs(i).LineSeg.StartX + (1.0F / 32.0F)) > newcsegs(i).LineSeg.EndX And (newcsegs(i).LineSeg.StartX - (1.0F / 32.0F)) < newcsegs(i).LineSeg.EndX Then
                        If newcsegs(i).LineSeg.StartY < newcsegs(i).LineSeg.EndY Then
                            newcsegs(i).Orientation = CSOrientation.LeftSide
                        Else
                            newcsegs(i).Orientation = CSOrientation.RightSide
                        End If
                    End If

                End If
            ElseIf newcsegs(i).Seg.SegmentType = SegmentTypes.segRadius Then

                newcsegs(i).Orientation = CSOrientation.Head

            End If
        Next
        ' Overall extent: a and b track the minimum X and Y, and c and d the maximum, seeded from
        ' the first segment. Segments with a positive OSRadius contribute their arc box corners;
        ' all others contribute their join points.
        For i = 0 To UBound(newcsegs)
            If newcsegs(i).OSRadius > 0 Then
                X0 = newcsegs(i).RadiusBox.StartPoint.X
                Y0 = newcsegs(i).RadiusBox.StartPoint.Y
                X1 = newcsegs(i).RadiusBox.EndPoint.X
                Y1 = newcsegs(i).RadiusBox.EndPoint.Y
            Else
                X0 = newcsegs(i).StartPoint.X
                Y0 = newcsegs(i).StartPoint.Y
                X1 = newcsegs(i).EndPoint.X
                Y1 = newcsegs(i).EndPoint.Y
            End If
            If i = 0 Then
                a = X0
                b = Y0
                c = X1
                d = Y1
            End If
            If a > X0 Then a = X0
            If a > X1 Then a = X1
            If d < Y0 Then d = Y0
            If d < Y1 Then d = Y1
            If c < X0 Then c = X0
            If c < X1 Then c = X1
            If b > Y0 Then b = Y0
            If b > Y1 Then b = Y1
        Next
        bDelete = False
        For i = 0 To UBound(newcsegs)
            bDelete = True
        Next
        ' The extent is written only on element 0, as origin plus width and height.
        If bDelete = True Then
            newcsegs(0).OAStartX = a
            newcsegs(0).OAStartY = b
            newcsegs(0).OAWidth = c - a
            newcsegs(0).OAHeight = d - b
        End If
        ' Only segments with a positive length are kept. If any were dropped and at least two
        ' remain, the whole calculation reruns on the survivors, because joins and angles depend
        ' on neighbours. With fewer survivors the unfiltered array is returned.
        ReDim newtempcsegs(0)
        LeftC = 0
        For i = 0 To UBound(newcsegs)
            If newcsegs(i).CompLength > 0 Then
                ReDim Preserve newtempcsegs(LeftC)
                newtempcsegs(LeftC) = newcsegs(i)
                LeftC = LeftC + 1
            End If
        Next
        If UBound(newcsegs) <> UBound(newtempcsegs) Then
            If UBound(newtempcsegs) > 0 Then newcsegs = Me.CalcCompLengths(newtempcsegs, CS)
        End If
        CalcCompLengths = newcsegs
    End Function

    ''' <summary>
    ''' Returns the arc's bounding box as StartPoint (min X, min Y) and EndPoint (max X, max Y).
    ''' Angles are in radians from +X, with PI/2 toward +Y, as the yMax case at PI/2 shows.
    ''' </summary>
    Private Function GetArcWidthHeight(ByVal CenterX As Single, ByVal CenterY As Single, ByVal Radius As Single, ByVal StartAngle As Double, ByVal ArcAngle As Double) As RadiusBox
        Dim yPointMin As Single
        Dim xPointMin As Single
        Dim xPointMax As Single
        Dim EndAngle As Double
        Dim yPointMax As Single
        Dim pp As Point
        Dim deltAnglePart5 As Double
        Dim TempStart As Double
        Dim DeltaEnd As Double
        Dim RBox As RadiusBox
        ' A negative sweep is turned into the same arc run forward from its other end, so the rest
        ' of the code only sees positive sweeps.
        If ArcAngle < 0 Then
            StartAngle = StartAngle + ArcAngle
            ArcAngle = Abs(ArcAngle)
        End If
        EndAngle = StartAngle + ArcAngle
        If StartAngle < 0 Then StartAngle = (2 * PI) + StartAngle
        ' An end past 2*PI by more than PI/180 wraps around; a smaller overshoot is clamped to
        ' 2*PI. After this, End < Start marks an arc that passes angle 0.
        If EndAngle > (2 * PI) Then
            If EndAngle > (2 * PI) + (1 * PI / 180) Then
                EndAngle = EndAngle - (2 * PI)
            Else
                EndAngle = (2 * PI)
            End If
        End If
        ' The leftmost point is on the arc when it passes PI; otherwise it is the end nearer to
        ' PI. Example: start 0.5, end 1.0, radius 10: distances 2.64 and 2.14, cos(2.14) about
        ' -0.54, so xMin is about CenterX + 5.4, the end point's X.
        If (StartAngle <= PI And EndAngle >= PI) Or (EndAngle < StartAngle And (StartAngle <= PI Or EndAngle >= PI)) Then 'xmin
            xPointMin = CenterX - Radius
        Else
            TempStart = Abs(PI - StartAngle)
            DeltaEnd = Abs(PI - EndAngle)
            If TempStart < DeltaEnd Then
                deltAnglePart5 = TempStart
            Else
                deltAnglePart5 = DeltaEnd
            End If
            xPointMin = CenterX - Radius * Cos(deltAnglePart5)
        End If
        ' The rightmost point at angle 0 lies on the arc only when it wraps. Otherwise the end
        ' nearer to 0 or 2*PI counts. Example: start 0.5, end 1.0 gives 0.5, so xMax is about
        ' CenterX + 8.78.
        If StartAngle >= EndAngle Then  'xmax
            xPointMax = CenterX + Radius
        Else
            If StartAngle > PI Then
                TempStart = ((2 * PI) - StartAngle)
            Else
                TempStart = StartAngle
            End If
            If EndAngle > PI Then
                DeltaEnd = ((2 * PI) - EndAngle)
            Else
                DeltaEnd = EndAngle
            End If
            If TempStart < DeltaEnd Then
                deltAnglePart5 = TempStart
            Else
                deltAnglePart5 = DeltaEnd
            End If
            xPointMax = CenterX + Radius * Cos(deltAnglePart5)
        End If
        ' End < Start means the arc wrapped past zero, so it also passes 3*PI/2 when it starts at
        ' or before that angle or ends at or after it.
        If (StartAngle <= (3 * PI / 2) And (EndAngle > (3 * PI / 2) Or EndAngle < StartAngle)) Or (EndAngle < StartAngle And EndAngle >= (3 * PI / 2)) Then 'yMin
            yPointMin = CenterY - Radius

        Else
            ' Without passing 3*PI/2, the lowest point comes from an end's angular distance to
            ' 3*PI/2, and the smaller distance is used in the cosine.
            If StartAngle < (PI / 2) Then
                TempStart = (PI / 2) + StartAngle
            ElseIf StartAngle > (3 * PI / 2) Then
                TempStart = StartAngle - (3 * PI / 2)
            Else
                TempStart = (2 * PI) - (StartAngle - (PI / 2))
            End If
            If EndAngle < (PI / 2) Then
                DeltaEnd = (PI / 2) + EndAngle
            ElseIf EndAngle > (3 * PI / 2) Then
                DeltaEnd = EndAngle - (3 * PI / 2)
            Else
                DeltaEnd = (3 * PI / 2) - EndAngle
            End If
            If TempStart < DeltaEnd Then
                deltAnglePart5 = TempStart
            Else
                deltAnglePart5 = DeltaEnd
            End If
            yPointMin = CenterY - Radius * Cos(deltAnglePart5)
        End If
        ' The top point at PI/2 is included when the arc passes it or wraps past it. Otherwise the
        ' end nearer to PI/2 counts, measured across zero for angles at or past 3*PI/2. Example:
        ' start 0.5, end 1.0 gives distances 1.07 and 0.57, so yMax is about CenterY + 8.41.
        If (StartAngle <= (PI / 2) And EndAngle >= (PI / 2)) Or (StartAngle > EndAngle And (StartAngle <= (PI / 2) Or EndAngle >= (PI / 2))) Then  'ymax
            yPointMax = CenterY + Radius
        Else

            If StartAngle <= (PI / 2) Then
                TempStart = (PI / 2) - StartAngle
            ElseIf StartAngle >= (3 * PI / 2) Then
                TempStart = ((2 * PI) + (PI / 2)) - StartAngle
            Else
                TempStart = StartAngle - (PI / 2)
            End If
            If EndAngle <= (PI / 2) Then
                DeltaEnd = (PI / 2) - EndAngle
            ElseIf EndAngle >= (3 * PI / 2) Then
                DeltaEnd = ((2 * PI) + (PI / 2)) - EndAngle
            Else
                DeltaEnd = EndAngle - (PI / 2)
            End If

            If TempStart < DeltaEnd Then
                deltAnglePart5 = TempStart
            Else
                deltAnglePart5 = DeltaEnd
            End If

            yPointMax = CenterY + Radius * Cos(deltAnglePart5)
        End If

        ' Each corner gets its own new Point, and RadiusBox is filled field by field.
        pp = New Point
        pp.X = xPointMin
        pp.Y = yPointMin
        RBox.StartPoint = pp
        pp = New Point
        pp.X = xPointMax
        pp.Y = yPointMax
        RBox.EndPoint = pp
        GetArcWidthHeight = RBox

    End Function

End Class
